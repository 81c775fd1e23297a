' Stand-in for NetOffice.ExcelApi.Application and Workbooks (the running Excel as NetOffice wraps
' it): a view on the state that the interop Application owns.
Imports System.Linq
Imports NetOffice.ExcelApi.Enums

Namespace NetOffice.ExcelApi

    Public Class Application
        Inherits NetOffice.COMObject

        Friend ReadOnly Host As Microsoft.Office.Interop.Excel.Application

        ' comProxy is the interop Application whose state this object shares.
        Public Sub New(parentObject As NetOffice.ICOMObject, comProxy As Object)
            Host = DirectCast(comProxy, Microsoft.Office.Interop.Excel.Application)
        End Sub

        Public ReadOnly Property ActiveWorkbook As Workbook
            Get
                Return Host.ActiveBook
            End Get
        End Property

        Public ReadOnly Property ActiveSheet As Object
            Get
                Return If(Host.ActiveBook Is Nothing, Nothing, Host.ActiveBook.ActiveSheet)
            End Get
        End Property

        Public ReadOnly Property ActiveWindow As Window
            Get
                If Host.Window Is Nothing Then Host.Window = New Window(Me)
                Return Host.Window
            End Get
        End Property

        Public ReadOnly Property Workbooks As Workbooks
            Get
                Return New Workbooks(Host)
            End Get
        End Property

        ' The selection of the active sheet (each sheet keeps its own, as in Excel).
        Public ReadOnly Property Selection As Object
            Get
                Dim ws = TryCast(ActiveSheet, Worksheet)
                Return If(ws Is Nothing, Nothing, ws.Selection)
            End Get
        End Property

        Public ReadOnly Property Cells As Range
            Get
                Return DirectCast(ActiveSheet, Worksheet).Cells
            End Get
        End Property

        ' 0 (False), xlCopy or xlCut. Setting 0 ends copy mode and empties the clipboard.
        Public Property CutCopyMode As XlCutCopyMode
            Get
                Return CType(Host.CutMode, XlCutCopyMode)
            End Get
            Set(value As XlCutCopyMode)
                If CInt(value) <> 0 Then Exit Property
                Host.CutMode = 0
                Host.CopySource = Nothing
                LinkClipboard.Clear()
            End Set
        End Property

        ' Nothing when the ranges do not overlap; both must be on one sheet.
        Public Function Intersect(arg1 As Range, arg2 As Range) As Range
            If arg1.Sheet IsNot arg2.Sheet Then Throw New ArgumentException("Intersect method of Application class failed")
            Dim parts As New List(Of Area)
            For Each a In arg1.Blocks
                For Each b In arg2.Blocks
                    Dim r1 = Math.Max(a.R1, b.R1), c1 = Math.Max(a.C1, b.C1), r2 = Math.Min(a.R2, b.R2), c2 = Math.Min(a.C2, b.C2)
                    If r1 <= r2 AndAlso c1 <= c2 Then parts.Add(New Area(r1, c1, r2, c2))
                Next
            Next
            Return If(parts.Count = 0, Nothing, New Range(arg1.Sheet, RangeKind.Cells, parts.ToArray()))
        End Function

        ' The areas of both ranges, kept as separate areas as Excel does.
        Public Function Union(arg1 As Range, arg2 As Range) As Range
            If arg1.Sheet IsNot arg2.Sheet Then Throw New ArgumentException("Union method of Application class failed")
            Return New Range(arg1.Sheet, RangeKind.Cells, arg1.Blocks.Concat(arg2.Blocks).ToArray())
        End Function

        Public Sub Quit()
            Host.Quit()
        End Sub

        Public Property ReferenceStyle As XlReferenceStyle
            Get
                Return Host.ReferenceStyle
            End Get
            Set(value As XlReferenceStyle)
                Host.ReferenceStyle = value
            End Set
        End Property

        ' A text shown in the status bar, or False when Excel shows its own.
        Public Property StatusBar As Object
            Get
                Return Host.StatusBar
            End Get
            Set(value As Object)
                Host.StatusBar = If(TypeOf value Is Boolean, CObj(False), value)
            End Set
        End Property

        Public Property ScreenUpdating As Boolean
            Get
                Return Host.ScreenUpdating
            End Get
            Set(value As Boolean)
                Host.ScreenUpdating = value
            End Set
        End Property

        Public Property EnableEvents As Boolean
            Get
                Return Host.EnableEvents
            End Get
            Set(value As Boolean)
                Host.EnableEvents = value
            End Set
        End Property

        ' Kept only: every cell read evaluates its formula.
        Public Property Calculation As XlCalculation
            Get
                Return Host.Calculation
            End Get
            Set(value As XlCalculation)
                Host.Calculation = value
            End Set
        End Property

        ' False while the user is editing a cell.
        Public ReadOnly Property Ready As Boolean
            Get
                Return Not Host.Editing
            End Get
        End Property

    End Class

    Public Class Workbooks
        Inherits NetOffice.COMObject

        Private ReadOnly host As Microsoft.Office.Interop.Excel.Application

        Friend Sub New(host As Microsoft.Office.Interop.Excel.Application)
            Me.host = host
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return host.Books.Count
            End Get
        End Property

    End Class

End Namespace
