' Stand-in for Microsoft.Office.Interop.Excel (the Excel primary interop assembly): Application,
' Worksheet, Range and the workbook event delegates. The interop Application owns the state of the
' running Excel (open workbooks, copy mode, status bar, flags); the NetOffice Application and the
' interop Worksheet/Range wrap the same objects.
Imports System.IO
Imports NetOffice.ExcelApi.Enums

Namespace Microsoft.Office.Interop.Excel

    Public Delegate Sub WorkbookEvents_BeforeCloseEventHandler(ByRef Cancel As Boolean)
    Public Delegate Sub WorkbookEvents_SheetBeforeDoubleClickEventHandler(Sh As Object, Target As Range, ByRef Cancel As Boolean)
    Public Delegate Sub WorkbookEvents_SheetBeforeRightClickEventHandler(Sh As Object, Target As Range, ByRef Cancel As Boolean)
    Public Delegate Sub WorkbookEvents_SheetChangeEventHandler(Sh As Object, Target As Range)
    Public Delegate Sub WorkbookEvents_SheetActivateEventHandler(Sh As Object)

    Public Class Application

        Friend ReadOnly Books As New List(Of Global.NetOffice.ExcelApi.Workbook)
        Friend ActiveBook As Global.NetOffice.ExcelApi.Workbook
        Friend CutMode As Integer
        Friend CopySource As Global.NetOffice.ExcelApi.Range
        Friend StatusBar As Object = False
        Friend ScreenUpdating As Boolean = True
        Friend EnableEvents As Boolean = True
        Friend Calculation As XlCalculation = XlCalculation.xlCalculationAutomatic
        Friend ReferenceStyle As XlReferenceStyle = XlReferenceStyle.xlA1
        Friend Editing As Boolean
        Friend Window As Global.NetOffice.ExcelApi.Window
        Private net As Global.NetOffice.ExcelApi.Application

        ' Raised by Quit (interop or NetOffice); the host closes Excel's window.
        Public Event QuitRequested As EventHandler

        Public Sub New()
        End Sub

        ' Loads the .xlsx, adds it to Workbooks and makes it the active workbook.
        Public Function OpenWorkbookFile(path As String) As Global.NetOffice.ExcelApi.Workbook
            Dim full = IO.Path.GetFullPath(path)
            Dim book As New Global.NetOffice.ExcelApi.Workbook(Me, New ClosedXML.Excel.XLWorkbook(full), full)
            Books.Add(book)
            ActiveBook = book
            Global.NetOffice.ExcelApi.DrawingStore.Load(book)
            book.Saved = True
            Return book
        End Function

        Public Sub Quit()
            RaiseEvent QuitRequested(Me, EventArgs.Empty)
        End Sub

        Public ReadOnly Property EnableEventsNow As Boolean
            Get
                Return EnableEvents
            End Get
        End Property

        Friend ReadOnly Property NetApp As Global.NetOffice.ExcelApi.Application
            Get
                If net Is Nothing Then net = New Global.NetOffice.ExcelApi.Application(Nothing, Me)
                Return net
            End Get
        End Property

    End Class

    Public Class Worksheet

        Friend ReadOnly Property NetSheet As Global.NetOffice.ExcelApi.Worksheet

        Public Sub New(sheet As Global.NetOffice.ExcelApi.Worksheet)
            NetSheet = sheet
        End Sub

        Public Property Name As String
            Get
                Return NetSheet.Name
            End Get
            Set(value As String)
                NetSheet.Name = value
            End Set
        End Property

    End Class

    Public Class Range

        Friend ReadOnly Property NetRange As Global.NetOffice.ExcelApi.Range

        Public Sub New(r As Global.NetOffice.ExcelApi.Range)
            NetRange = r
        End Sub

        Public ReadOnly Property Row As Integer
            Get
                Return NetRange.Row
            End Get
        End Property

        Public ReadOnly Property Column As Integer
            Get
                Return NetRange.Column
            End Get
        End Property

        ' Read as a property ("$A$1", or "R1C1" with ReferenceStyle xlR1C1); the other arguments
        ' are not used by the customization.
        Public ReadOnly Property Address(Optional RowAbsolute As Object = Nothing, Optional ColumnAbsolute As Object = Nothing,
                                         Optional ReferenceStyle As Integer = 1, Optional External As Object = Nothing,
                                         Optional RelativeTo As Object = Nothing) As String
            Get
                Return NetRange.AddressText(ReferenceStyle = XlReferenceStyle.xlR1C1)
            End Get
        End Property

    End Class

End Namespace
