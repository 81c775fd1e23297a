' Stand-in for NetOffice.ExcelApi.Window (Excel's workbook window): splits, frozen panes and headings
' go to the active sheet's ClosedXML sheet view; the other settings are kept for the host window.
Namespace NetOffice.ExcelApi

    Public Class Window
        Inherits NetOffice.COMObject

        Private ReadOnly app As Application

        Public Sub New(app As Application)
            Me.app = app
        End Sub

        Private ReadOnly Property Sheet As Worksheet
            Get
                Return CType(app.ActiveSheet, Worksheet)
            End Get
        End Property

        Public Property WindowState As NetOffice.ExcelApi.Enums.XlWindowState = CType(-4143, NetOffice.ExcelApi.Enums.XlWindowState)
        Public Property DisplayHorizontalScrollBar As Boolean = True
        Public Property DisplayVerticalScrollBar As Boolean = True
        Public Property DisplayWorkbookTabs As Boolean = True

        Public Property DisplayHeadings As Boolean
            Get
                Return Sheet.XL.ShowRowColHeaders
            End Get
            Set(value As Boolean)
                Sheet.XL.ShowRowColHeaders = value
            End Set
        End Property

        Public Property SplitRow As Integer
            Get
                Return Sheet.XL.SheetView.SplitRow
            End Get
            Set(value As Integer)
                Sheet.XL.SheetView.SplitRow = value
            End Set
        End Property

        Public Property SplitColumn As Integer
            Get
                Return Sheet.XL.SheetView.SplitColumn
            End Get
            Set(value As Integer)
                Sheet.XL.SheetView.SplitColumn = value
            End Set
        End Property

        ' True freezes the rows above and the columns left of the active cell, as Excel does when
        ' the window shows the sheet from A1; False removes the panes.
        Public Property FreezePanes As Boolean
            Get
                Return SplitRow > 0 OrElse SplitColumn > 0
            End Get
            Set(value As Boolean)
                If Not value Then Sheet.XL.SheetView.Freeze(0, 0) : Return
                Dim cell = CType(app.Selection, Range).Areas(0).FirstCell().Address
                Sheet.XL.SheetView.Freeze(cell.RowNumber - 1, cell.ColumnNumber - 1)
            End Set
        End Property
    End Class

End Namespace
