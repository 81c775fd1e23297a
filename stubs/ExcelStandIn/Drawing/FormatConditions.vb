' Stand-in for NetOffice.ExcelApi.FormatConditions and FormatCondition (a range's conditional formats):
' the ClosedXML conditional formats of the sheet that touch the range, so they are saved in the .xlsx.
Imports System.Linq
Imports System.Text.RegularExpressions
Imports ClosedXML.Excel

Namespace NetOffice.ExcelApi

    Public Class FormatConditions
        Inherits NetOffice.COMObject

        Private ReadOnly rng As Range

        Public Sub New(r As Range)
            rng = r
        End Sub

        ' In the order they were added, so Item(Count) is the newest.
        Private Function Rules() As List(Of IXLConditionalFormat)
            Return rng.Sheet.XL.ConditionalFormats.Where(Function(cf) cf.Ranges.Any(Function(x) rng.Areas.Any(Function(a) a.Intersects(x)))).ToList()
        End Function

        Public ReadOnly Property Count As Integer
            Get
                Return Rules().Count
            End Get
        End Property

        Default Public ReadOnly Property Item(index As Object) As FormatCondition
            Get
                Return New FormatCondition(Rules()(CInt(index) - 1))
            End Get
        End Property

        Public Sub Delete()
            rng.Sheet.Touch()
            Dim old = Rules()
            rng.Sheet.XL.ConditionalFormats.Remove(Function(cf) old.Contains(cf))
        End Sub

        ' Only xlExpression (2) is used: formula1 is read in the application's reference style.
        Public Function Add(type As NetOffice.ExcelApi.Enums.XlFormatConditionType, Optional [operator] As Object = Nothing,
                            Optional formula1 As Object = Nothing, Optional formula2 As Object = Nothing) As Object
            If CInt(type) <> 2 Then Throw New NotSupportedException("Only expression conditions are supported.")
            rng.Sheet.Touch()
            Dim first = rng.Areas(0).FirstCell().Address
            Dim f = CStr(formula1)
            If CInt(rng.Sheet.Parent.Application.ReferenceStyle) = -4150 Then f = ToA1(f, first.RowNumber, first.ColumnNumber)
            Dim cf = rng.Areas(0).AddConditionalFormat()
            cf.WhenIsTrue(f)
            For Each a In rng.Areas.Skip(1) : cf.Ranges.Add(a) : Next
            Return New FormatCondition(cf)
        End Function

        ' R1C1 references outside string literals become A1 references seen from (row, col); like
        ' Excel, a relative one that runs off the sheet edge wraps around.
        Private Shared Function ToA1(f As String, row As Integer, col As Integer) As String
            Dim parts = f.Split(""""c)
            For i = 0 To parts.Length - 1 Step 2
                parts(i) = Regex.Replace(parts(i), "(?<![A-Za-z0-9_.$])R(\[-?\d+\]|\d+)?C(\[-?\d+\]|\d+)?(?![A-Za-z0-9_(])",
                    Function(m) Part(m.Groups(2), col, 16384, True) & Part(m.Groups(1), row, 1048576, False))
            Next
            Return String.Join("""", parts)
        End Function

        Private Shared Function Part(g As Group, at As Integer, size As Integer, isColumn As Boolean) As String
            Dim n = at
            Dim absolute = g.Success AndAlso Not g.Value.StartsWith("[")
            If absolute Then
                n = CInt(g.Value)
            ElseIf g.Success Then
                n = ((at - 1 + CInt(g.Value.Trim("["c, "]"c))) Mod size + size) Mod size + 1
            End If
            Return If(absolute, "$", "") & If(isColumn, XLHelper.GetColumnLetterFromNumber(n, False), CStr(n))
        End Function
    End Class

    Public Class FormatCondition
        Inherits NetOffice.COMObject

        Private ReadOnly cf As IXLConditionalFormat

        Friend Sub New(cf As IXLConditionalFormat)
            Me.cf = cf
        End Sub

        Public ReadOnly Property Borders As Borders
            Get
                Return New Borders(cf.Style)
            End Get
        End Property

        Public Property StopIfTrue As Boolean
            Get
                Return cf.StopIfTrue
            End Get
            Set(value As Boolean)
                cf.SetStopIfTrue(value)
            End Set
        End Property
    End Class

End Namespace
