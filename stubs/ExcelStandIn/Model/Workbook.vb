' Stand-in for NetOffice.ExcelApi.Workbook and Sheets (an open Excel workbook): a ClosedXML
' XLWorkbook loaded from and saved to its .xlsx file.
Imports System.IO
Imports System.Linq
Imports ClosedXML.Excel

Namespace NetOffice.ExcelApi

    Public Class Workbook
        Inherits NetOffice.COMObject

        Friend ReadOnly Host As Microsoft.Office.Interop.Excel.Application
        Private active As Worksheet

        Friend ReadOnly Property XL As XLWorkbook
        Public ReadOnly Property FullName As String
        ' The worksheets in tab order.
        Public ReadOnly Property WorksheetList As New List(Of Worksheet)
        ' False after any change made by code; True after Save.
        Public Property Saved As Boolean
        ' Counts the changes, for the window to show the workbook as it is.
        Friend Changes As Integer

        ' Raised when Worksheet.Activate makes another sheet the active one.
        Public Event SheetActivated(sheet As Worksheet)
        ' Raised by Close.
        Public Event Closed As EventHandler

        Friend Sub New(host As Microsoft.Office.Interop.Excel.Application, book As XLWorkbook, path As String)
            Me.Host = host
            XL = book
            FullName = path
            For Each ws In book.Worksheets.OrderBy(Function(w) w.Position)
                WorksheetList.Add(New Worksheet(Me, ws))
            Next
            active = WorksheetList.FirstOrDefault(Function(w) w.XL.TabActive AndAlso w.XL.Visibility = XLWorksheetVisibility.Visible)
            If active Is Nothing Then active = WorksheetList.FirstOrDefault(Function(w) w.XL.Visibility = XLWorksheetVisibility.Visible)
        End Sub

        Public ReadOnly Property Name As String
            Get
                Return Path.GetFileName(FullName)
            End Get
        End Property

        Public ReadOnly Property Application As Application
            Get
                Return Host.NetApp
            End Get
        End Property

        Public ReadOnly Property ActiveSheet As Object
            Get
                Return active
            End Get
        End Property

        Public ReadOnly Property Sheets As Sheets
            Get
                Return New Sheets(Me)
            End Get
        End Property

        Public ReadOnly Property Worksheets As Sheets
            Get
                Return New Sheets(Me)
            End Get
        End Property

        ' Makes sheet the active sheet of this workbook and the workbook the active one; the tab
        ' state goes into the file.
        Friend Sub ActivateSheet(sheet As Worksheet)
            If sheet.XL.Visibility <> XLWorksheetVisibility.Visible Then Throw New InvalidOperationException("Activate method of Worksheet class failed")
            Host.ActiveBook = Me
            If sheet Is active Then Exit Sub
            For Each ws In WorksheetList
                ws.XL.TabActive = ws Is sheet
                ws.XL.TabSelected = ws Is sheet
            Next
            active = sheet
            RaiseEvent SheetActivated(sheet)
        End Sub

        ' Hiding the active sheet activates the next visible one, as Excel does.
        Friend Sub SheetHidden(sheet As Worksheet)
            If sheet IsNot active Then Exit Sub
            Dim i = WorksheetList.IndexOf(sheet)
            Dim nextSheet = WorksheetList.Skip(i + 1).Concat(WorksheetList.Take(i)).FirstOrDefault(Function(w) w.XL.Visibility = XLWorksheetVisibility.Visible)
            If nextSheet IsNot Nothing Then ActivateSheet(nextSheet)
        End Sub

        Public Sub Save()
            DrawingStore.Save(Me)
            XL.SaveAs(FullName)
            Saved = True
        End Sub

        Public Sub Close(Optional saveChanges As Object = Nothing)
            If saveChanges IsNot Nothing AndAlso Not TypeOf saveChanges Is Reflection.Missing AndAlso CBool(saveChanges) Then Save()
            Host.Books.Remove(Me)
            If Host.ActiveBook Is Me Then Host.ActiveBook = Host.Books.LastOrDefault()
            RaiseEvent Closed(Me, EventArgs.Empty)
        End Sub

        ' Structure protection: sheets cannot be added, removed, renamed or unhidden by the user.
        Public Sub Protect(Optional password As Object = Nothing, Optional [structure] As Object = Nothing, Optional windows As Object = Nothing)
            If XL.IsProtected Then XL.Unprotect()
            Dim allowed = XLWorkbookProtectionElements.Everything
            If Flag([structure], False) Then allowed = allowed And Not XLWorkbookProtectionElements.Structure
            If Flag(windows, False) Then allowed = allowed And Not XLWorkbookProtectionElements.Windows
            Dim pw = If(Flag(password), CStr(password), "")
            If pw = "" Then XL.Protect(allowed) Else XL.Protect(pw, XLProtectionAlgorithm.Algorithm.SHA512, allowed)
            Saved = False
        End Sub

        Public Sub Unprotect(Optional password As Object = Nothing)
            If Not XL.IsProtected Then Exit Sub
            If Flag(password) Then XL.Unprotect(CStr(password)) Else XL.Unprotect()
            Saved = False
        End Sub

        ' An optional argument's value; missing when Nothing or Missing.
        Friend Shared Function Flag(arg As Object, Optional missing As Boolean = False) As Boolean
            If arg Is Nothing OrElse TypeOf arg Is Reflection.Missing Then Return missing
            If TypeOf arg Is String Then Return CStr(arg) <> ""
            Return CBool(arg)
        End Function

    End Class

    Public Class Sheets
        Inherits NetOffice.COMObject

        Private ReadOnly book As Workbook

        Friend Sub New(book As Workbook)
            Me.book = book
        End Sub

        ' By name (case-insensitive) or by 1-based tab position.
        Default Public ReadOnly Property Item(index As Object) As Object
            Get
                Dim ws As Worksheet
                If TypeOf index Is String Then
                    ws = book.WorksheetList.FirstOrDefault(Function(w) String.Equals(w.Name, CStr(index), StringComparison.OrdinalIgnoreCase))
                Else
                    Dim i = CInt(index)
                    ws = If(i >= 1 AndAlso i <= book.WorksheetList.Count, book.WorksheetList(i - 1), Nothing)
                End If
                If ws Is Nothing Then Throw New IndexOutOfRangeException("Subscript out of range")
                Return ws
            End Get
        End Property

    End Class

End Namespace
