' Stand-in for NetOffice.ExcelApi.Validation (a range's data validation): reads and writes the
' ClosedXML data validation rule of the range, so it is saved in the .xlsx.
Imports System.Linq
Imports ClosedXML.Excel

Namespace NetOffice.ExcelApi

    Public Class Validation
        Inherits NetOffice.COMObject

        Private ReadOnly rng As Range

        Public Sub New(r As Range)
            rng = r
        End Sub

        ' The rules covering the range's areas; Excel raises an error when there is none.
        Private Function Rules() As List(Of IXLDataValidation)
            Dim found = rng.Areas.Select(Function(a) a.GetDataValidation()).Where(Function(v) v IsNot Nothing).Distinct().ToList()
            If found.Count = 0 Then Throw New InvalidOperationException("The range has no data validation.")
            Return found
        End Function

        Private Sub SetAll(change As Action(Of IXLDataValidation))
            rng.Sheet.Touch()
            Rules().ForEach(change)
        End Sub

        ' Excel's XlDVType, XlDVAlertStyle and XlFormatConditionOperator numbers in ClosedXML's terms.
        Private Shared ReadOnly Types As XLAllowedValues() = {XLAllowedValues.AnyValue, XLAllowedValues.WholeNumber, XLAllowedValues.Decimal,
            XLAllowedValues.List, XLAllowedValues.Date, XLAllowedValues.Time, XLAllowedValues.TextLength, XLAllowedValues.Custom}
        Private Shared ReadOnly Operators As XLOperator() = {XLOperator.Between, XLOperator.Between, XLOperator.NotBetween, XLOperator.EqualTo,
            XLOperator.NotEqualTo, XLOperator.GreaterThan, XLOperator.LessThan, XLOperator.EqualOrGreaterThan, XLOperator.EqualOrLessThan}

        Public Sub Add(type As NetOffice.ExcelApi.Enums.XlDVType, Optional alertStyle As Object = Nothing, Optional [operator] As Object = Nothing,
                       Optional formula1 As Object = Nothing, Optional formula2 As Object = Nothing)
            rng.Sheet.Touch()
            Dim dv As IXLDataValidation = Nothing
            For Each a In rng.Areas
                If dv Is Nothing Then dv = a.CreateDataValidation() Else dv.AddRange(a)
            Next
            If Types(CInt(type)) = XLAllowedValues.List Then
                dv.List(CStr(formula1), True)
            Else
                dv.AllowedValues = Types(CInt(type))
                dv.Operator = Operators(If([operator] Is Nothing, 1, CInt([operator])))
                ' The leading = is removed before the rule is stored, so a rule added with "=$A$1"
                ' reads back from Formula1 as "$A$1", while Excel keeps the =.
                dv.MinValue = If(CStr(formula1), "").TrimStart("="c)
                dv.MaxValue = If(CStr(formula2), "").TrimStart("="c)
            End If
            dv.ErrorStyle = CType(If(alertStyle Is Nothing, 1, CInt(alertStyle)) - 1, XLErrorStyle)
            dv.IgnoreBlanks = True
            dv.ShowInputMessage = True
            dv.ShowErrorMessage = True
        End Sub

        ' Creating a rule on the areas cuts them out of any older rule; dropping it leaves them free.
        Public Sub Delete()
            rng.Sheet.Touch()
            For Each a In rng.Areas
                Dim dv = a.CreateDataValidation()
                rng.Sheet.XL.DataValidations.Delete(Function(v) v Is dv)
            Next
        End Sub

        ' A literal list reads back as "a,b,c" without the quotes it is saved with.
        Public ReadOnly Property Formula1 As String
            Get
                Dim v = If(Rules()(0).MinValue, "")
                If v.Length > 1 AndAlso v.StartsWith("""") AndAlso v.EndsWith("""") Then v = v.Substring(1, v.Length - 2)
                Return v
            End Get
        End Property

        Public Property IgnoreBlank As Boolean
            Get
                Return Rules()(0).IgnoreBlanks
            End Get
            Set(value As Boolean)
                SetAll(Sub(dv) dv.IgnoreBlanks = value)
            End Set
        End Property

        Public Property InCellDropdown As Boolean
            Get
                Return Rules()(0).InCellDropdown
            End Get
            Set(value As Boolean)
                SetAll(Sub(dv) dv.InCellDropdown = value)
            End Set
        End Property

        Public Property InputTitle As String
            Get
                Return Rules()(0).InputTitle
            End Get
            Set(value As String)
                SetAll(Sub(dv) dv.InputTitle = value)
            End Set
        End Property

        Public Property InputMessage As String
            Get
                Return Rules()(0).InputMessage
            End Get
            Set(value As String)
                SetAll(Sub(dv) dv.InputMessage = value)
            End Set
        End Property

        Public Property ErrorTitle As String
            Get
                Return Rules()(0).ErrorTitle
            End Get
            Set(value As String)
                SetAll(Sub(dv) dv.ErrorTitle = value)
            End Set
        End Property

        Public Property ErrorMessage As String
            Get
                Return Rules()(0).ErrorMessage
            End Get
            Set(value As String)
                SetAll(Sub(dv) dv.ErrorMessage = value)
            End Set
        End Property

        Public Property ShowInput As Boolean
            Get
                Return Rules()(0).ShowInputMessage
            End Get
            Set(value As Boolean)
                SetAll(Sub(dv) dv.ShowInputMessage = value)
            End Set
        End Property

        Public Property ShowError As Boolean
            Get
                Return Rules()(0).ShowErrorMessage
            End Get
            Set(value As Boolean)
                SetAll(Sub(dv) dv.ShowErrorMessage = value)
            End Set
        End Property

        ' The .xlsx rule has no IME mode; only xlIMEModeNoControl (0, no control) is ever set.
        Public Property IMEMode As Integer
            Get
                Rules()
                Return 0
            End Get
            Set(value As Integer)
                ' The assigned value is thrown away, unlike Excel, which keeps the IME mode; the
                ' only effect is the no-rule error, and the getter still returns 0.
                Rules()
            End Set
        End Property

    End Class

End Namespace
