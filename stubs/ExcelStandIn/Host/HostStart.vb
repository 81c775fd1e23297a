' Stand-in for the Excel + VSTO runtime start of a document-level customization: opens the workbook,
' creates the class marked StartupObjectAttribute(0) the way the VSTO runtime does, and acts on
' the workbook as Excel does for the user (the workbook events with their Cancel answers).
Imports System.Globalization
Imports System.IO
Imports System.Linq
Imports System.Reflection
Imports System.Windows.Forms
Imports ClosedXML.Excel
Imports Excel = Microsoft.Office.Interop.Excel
Imports Vsto = Microsoft.Office.Tools.Excel

Namespace StandIn.Host

    Public NotInheritable Class HostStart

        Private Sub New()
        End Sub

        ' Opens the workbook and starts its customization (default: EVMtool_intl.dll beside ExcelStandIn.exe).
        Public Shared Function Open(workbookPath As String, Optional assemblyPath As String = Nothing) As HostSession
            Dim app As New Excel.Application()
            Dim book = app.OpenWorkbookFile(Path.GetFullPath(workbookPath))
            If assemblyPath Is Nothing Then
                assemblyPath = Path.Combine(Path.GetDirectoryName(New Uri(GetType(HostStart).Assembly.CodeBase).LocalPath), "EVMtool_intl.dll")
            End If
            Dim asm = Assembly.LoadFrom(Path.GetFullPath(assemblyPath))
            Dim startupType = asm.GetTypes().First(Function(t) t.GetCustomAttributes(GetType(Global.Microsoft.VisualStudio.Tools.Applications.Runtime.StartupObjectAttribute), False).
                Cast(Of Global.Microsoft.VisualStudio.Tools.Applications.Runtime.StartupObjectAttribute)().Any(Function(a) a.Order = 0))
            Dim session As New HostSession(app, book)
            Dim customization = CType(Activator.CreateInstance(startupType, New Vsto.Factory(), New HostServices(app, book)), Vsto.WorkbookBase)
            session.Start(customization)
            Return session
        End Function

    End Class

    ' What the customization asks its host for: the Excel application and its workbook.
    Friend NotInheritable Class HostServices
        Implements IServiceProvider

        Private ReadOnly app As Excel.Application
        Private ReadOnly book As NetOffice.ExcelApi.Workbook

        Friend Sub New(app As Excel.Application, book As NetOffice.ExcelApi.Workbook)
            Me.app = app
            Me.book = book
        End Sub

        Public Function GetService(serviceType As Type) As Object Implements IServiceProvider.GetService
            If serviceType Is GetType(Excel.Application) Then Return app
            If serviceType Is GetType(NetOffice.ExcelApi.Workbook) Then Return book
            Return Nothing
        End Function

    End Class

    ' One open workbook with its customization and window. The user-action methods are what the
    ' window's mouse and keyboard handlers call; tests call them to act as the user.
    Public NotInheritable Class HostSession

        Private Const ProtectedMessage As String = "The cell or chart you're trying to change is on a protected sheet. To make a change, unprotect the sheet. You might be requested to enter a password."
        Private Const DefaultValidationMessage As String = "This value doesn't match the data validation restrictions defined for this cell."

        Private closing As Boolean

        Public ReadOnly Property Application As Excel.Application
        Public ReadOnly Property Workbook As NetOffice.ExcelApi.Workbook
        Public ReadOnly Property Customization As Vsto.WorkbookBase
        Public ReadOnly Property Window As WorkbookWindow
        Public ReadOnly Property IsClosed As Boolean

        Friend Sub New(app As Excel.Application, book As NetOffice.ExcelApi.Workbook)
            Application = app
            Workbook = book
        End Sub

        ' Shows the window, then runs the VSTO start sequence (Startup is raised by FinishInitialization).
        Friend Sub Start(customization As Vsto.WorkbookBase)
            _Customization = customization
            _Window = New WorkbookWindow(Me)
            AddHandler Workbook.SheetActivated, AddressOf OnSheetActivated
            AddHandler Application.QuitRequested, AddressOf OnQuitRequested
            AddHandler Workbook.Closed, Sub() If Not IsClosed Then Shutdown(True)
            AddHandler System.Windows.Forms.Application.Idle, AddressOf OnIdle
            Window.Show()
            Window.RefreshView()
            For Each name In {"Initialize", "InitializeDataBindings", "FinishInitialization"}
                If IsClosed Then Exit For
                Try
                    GetType(Vsto.WorkbookBase).GetMethod(name, BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(customization, Nothing)
                Catch ex As TargetInvocationException
                    System.Runtime.ExceptionServices.ExceptionDispatchInfo.Capture(ex.InnerException).Throw()
                End Try
            Next
            If Not IsClosed Then Window.RefreshView()
        End Sub

        Private ReadOnly Property EventsOn As Boolean
            Get
                Return Not IsClosed AndAlso Application.EnableEventsNow
            End Get
        End Property

        Public ReadOnly Property ActiveSheet As NetOffice.ExcelApi.Worksheet
            Get
                Return CType(Application.NetApp.ActiveSheet, NetOffice.ExcelApi.Worksheet)
            End Get
        End Property

        Friend Function VisibleSheets() As List(Of NetOffice.ExcelApi.Worksheet)
            Return Workbook.WorksheetList.Where(Function(s) s.XL.Visibility = XLWorksheetVisibility.Visible).ToList()
        End Function

        ' Excel raises SheetActivate whenever the active sheet changes, by the user or by code.
        Private Sub OnSheetActivated(sheet As NetOffice.ExcelApi.Worksheet)
            If EventsOn Then Customization.RaiseSheetActivate(New Excel.Worksheet(sheet))
            If Not IsClosed Then Window.RefreshView()
        End Sub

        ' Excel repaints once code run from a menu form, a dialog or the calendar is done, with screen
        ' updating on.
        Private Sub OnIdle(sender As Object, e As EventArgs)
            If Not IsClosed AndAlso Application.ScreenUpdating AndAlso Window.ShownChanges <> Workbook.Changes Then Window.RefreshView()
        End Sub

        ' Excel's Quit closes the workbook (BeforeClose once; its Cancel keeps it open).
        Private Sub OnQuitRequested(sender As Object, e As EventArgs)
            CloseCore(True)
        End Sub

        ' The user clicks a sheet tab.
        Public Sub ActivateSheet(name As String)
            Dim ws = FindSheet(name)
            If ws IsNot ActiveSheet Then ws.Activate()
        End Sub

        ' The user selects cells (address like "A1" or "$B$2:$C$5") on a sheet.
        Public Sub [Select](sheet As String, address As String)
            Dim ws = UserSheet(sheet)
            ws.Range(address).Select()
            Window.RefreshView()
        End Sub

        ' The user types text into a cell and presses Enter. False when Excel refuses the entry.
        Public Function EditCell(sheet As String, row As Integer, col As Integer, text As String) As Boolean
            Dim ws = UserSheet(sheet)
            If IsLockedCell(ws, row, col) Then
                RefuseProtected()
                Return False
            End If
            Dim value = UserValue(If(text, ""))
            If Not PassesValidation(ws, row, col, If(text, ""), value) Then Return False
            Dim target As NetOffice.ExcelApi.Range = ws.Cells(row, col)
            target.Value = value
            If EventsOn Then Customization.RaiseSheetChange(New Excel.Worksheet(ws), New Excel.Range(target))
            If Not IsClosed Then Window.RefreshView()
            Return True
        End Function

        ' The user double-clicks a cell. True when the handler cancelled; otherwise editing starts.
        Public Function DoubleClick(sheet As String, row As Integer, col As Integer) As Boolean
            Dim ws = UserSheet(sheet)
            Dim target As NetOffice.ExcelApi.Range = ws.Cells(row, col)
            target.Select()
            Dim cancel = EventsOn AndAlso Customization.RaiseSheetBeforeDoubleClick(New Excel.Worksheet(ws), New Excel.Range(target))
            If IsClosed Then Return cancel
            Window.RefreshView()
            If Not cancel AndAlso ws Is ActiveSheet Then
                If IsLockedCell(ws, row, col) Then RefuseProtected() Else Window.BeginCellEdit(row, col)
            End If
            Return cancel
        End Function

        ' The user right-clicks a cell: a cell outside the selection is selected first, and the
        ' event's Target is the selection. True when the handler cancelled (Excel's menu is not shown here).
        Public Function RightClick(sheet As String, row As Integer, col As Integer) As Boolean
            Dim ws = UserSheet(sheet)
            If Not SelectionContains(ws, row, col) Then ws.Cells(row, col).Select()
            Dim target = CType(Application.NetApp.Selection, NetOffice.ExcelApi.Range)
            Dim cancel = EventsOn AndAlso Customization.RaiseSheetBeforeRightClick(New Excel.Worksheet(ws), New Excel.Range(target))
            If Not IsClosed Then Window.RefreshView()
            Return cancel
        End Function

        ' The user closes the workbook window. True when it closed (BeforeClose did not cancel).
        Public Function Close() As Boolean
            Return CloseCore(True)
        End Function

        Friend Function CloseCore(closeWindow As Boolean) As Boolean
            If IsClosed Then Return True
            If closing Then Return False
            closing = True
            Try
                Dim cancel = Application.EnableEventsNow AndAlso Customization.RaiseBeforeClose()
                If IsClosed Then Return True
                If cancel Then
                    Window.RefreshView()
                    Return False
                End If
            Finally
                closing = False
            End Try
            Shutdown(closeWindow)
            Return True
        End Function

        ' The workbook is gone: the customization shuts down and its window closes.
        Private Sub Shutdown(closeWindow As Boolean)
            _IsClosed = True
            RemoveHandler System.Windows.Forms.Application.Idle, AddressOf OnIdle
            GetType(Vsto.WorkbookBase).GetMethod("OnShutdown", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(Customization, Nothing)
            ' Unloading the customization takes its open forms with it.
            Dim own = Customization.GetType().Assembly
            For Each f In System.Windows.Forms.Application.OpenForms.Cast(Of Form)().Where(Function(x) x.GetType().Assembly Is own).ToArray()
                f.Close()
                f.Dispose()
            Next
            If closeWindow Then Window.Close()
        End Sub

        Private Function FindSheet(name As String) As NetOffice.ExcelApi.Worksheet
            Return VisibleSheets().First(Function(s) s.Name = name)
        End Function

        ' A user acts on the sheet shown: a click on another sheet's cell means its tab first.
        Private Function UserSheet(name As String) As NetOffice.ExcelApi.Worksheet
            If ActiveSheet.Name <> name Then ActivateSheet(name)
            Return FindSheet(name)
        End Function

        Private Function SelectionContains(ws As NetOffice.ExcelApi.Worksheet, row As Integer, col As Integer) As Boolean
            Dim sel = TryCast(Application.NetApp.Selection, NetOffice.ExcelApi.Range)
            If sel Is Nothing OrElse sel.Sheet IsNot ws Then Return False
            Return sel.Areas.Any(Function(a) a.RangeAddress.FirstAddress.RowNumber <= row AndAlso row <= a.RangeAddress.LastAddress.RowNumber AndAlso
                                     a.RangeAddress.FirstAddress.ColumnNumber <= col AndAlso col <= a.RangeAddress.LastAddress.ColumnNumber)
        End Function

        Friend Function IsLockedCell(ws As NetOffice.ExcelApi.Worksheet, row As Integer, col As Integer) As Boolean
            Return ws.XL.IsProtected AndAlso ws.LockedAt(row, col)
        End Function

        Friend Sub RefuseProtected()
            MessageBox.Show(ProtectedMessage, "Microsoft Excel", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Sub

        ' Excel's reading of typed text: a number, a percentage, TRUE/FALSE, a date of the current
        ' culture, a formula, or else the text itself; empty text clears the cell.
        Private Shared Function UserValue(text As String) As Object
            Dim c = CultureInfo.CurrentCulture
            Dim d As Double
            Dim dt As Date
            If text = "" Then Return Nothing
            If text.StartsWith("=") Then Return text
            If Double.TryParse(text, NumberStyles.Float Or NumberStyles.AllowThousands, c, d) Then Return d
            If text.EndsWith("%") AndAlso Double.TryParse(text.TrimEnd("%"c), NumberStyles.Float Or NumberStyles.AllowThousands, c, d) Then Return d / 100
            If String.Equals(text, "TRUE", StringComparison.OrdinalIgnoreCase) Then Return True
            If String.Equals(text, "FALSE", StringComparison.OrdinalIgnoreCase) Then Return False
            If Date.TryParse(text, c, DateTimeStyles.None, dt) Then Return dt
            Return text
        End Function

        ' The cell's data validation (stop style): list, decimal and whole number with their operator.
        Private Function PassesValidation(ws As NetOffice.ExcelApi.Worksheet, row As Integer, col As Integer, text As String, value As Object) As Boolean
            Dim cell = ws.XL.Cell(row, col)
            If Not cell.HasDataValidation Then Return True
            Dim dv = cell.GetDataValidation()
            If dv Is Nothing OrElse (text = "" AndAlso dv.IgnoreBlanks) Then Return True
            Dim ok As Boolean
            Select Case dv.AllowedValues
                Case XLAllowedValues.List
                    ok = ListItems(ws, dv.Value).Any(Function(i) String.Equals(i, text, StringComparison.OrdinalIgnoreCase))
                Case XLAllowedValues.Decimal, XLAllowedValues.WholeNumber
                    Dim d As Double
                    If TypeOf value Is Double Then
                        d = CDbl(value)
                    ElseIf TypeOf value Is Date Then
                        d = CDate(value).ToOADate()
                    Else
                        d = Double.NaN
                    End If
                    ok = Not Double.IsNaN(d) AndAlso (dv.AllowedValues = XLAllowedValues.Decimal OrElse d = Math.Floor(d)) AndAlso
                        Compare(dv.Operator, d, Bound(ws, dv.MinValue), Bound(ws, dv.MaxValue))
                Case Else
                    ok = True
            End Select
            If ok OrElse Not dv.ShowErrorMessage Then Return True
            MessageBox.Show(If(String.IsNullOrEmpty(dv.ErrorMessage), DefaultValidationMessage, dv.ErrorMessage),
                            If(String.IsNullOrEmpty(dv.ErrorTitle), "Microsoft Excel", dv.ErrorTitle), MessageBoxButtons.RetryCancel, MessageBoxIcon.Error)
            Return False
        End Function

        Private Shared Function Compare(op As XLOperator, d As Double, min As Double, max As Double) As Boolean
            Select Case op
                Case XLOperator.Between : Return min <= d AndAlso d <= max
                Case XLOperator.NotBetween : Return d < min OrElse max < d
                Case XLOperator.EqualTo : Return d = min
                Case XLOperator.NotEqualTo : Return d <> min
                Case XLOperator.GreaterThan : Return d > min
                Case XLOperator.LessThan : Return d < min
                Case XLOperator.EqualOrGreaterThan : Return d >= min
                Case Else : Return d <= min
            End Select
        End Function

        ' A bound is a number or a formula of the sheet.
        Private Shared Function Bound(ws As NetOffice.ExcelApi.Worksheet, s As String) As Double
            Dim d As Double
            s = If(s, "").TrimStart("="c)
            If Double.TryParse(s, NumberStyles.Float, CultureInfo.InvariantCulture, d) Then Return d
            Try
                Dim v = ws.XL.Evaluate(s)
                If v.IsNumber Then Return v.GetNumber()
            Catch ex As Exception
            End Try
            Return Double.NaN
        End Function

        ' A list source is "a,b,c" in quotes, or a reference or name whose cells hold the items.
        Private Shared Function ListItems(ws As NetOffice.ExcelApi.Worksheet, source As String) As IEnumerable(Of String)
            source = If(source, "")
            If source.StartsWith("""") Then Return source.Trim(""""c).Split(","c)
            Dim ref = source.TrimStart("="c)
            Dim r As IXLRange = Nothing
            Try
                r = ws.XL.Workbook.Range(ref)
            Catch ex As Exception
            End Try
            If r Is Nothing Then
                Try
                    r = ws.XL.Range(ref)
                Catch ex As Exception
                End Try
            End If
            If r Is Nothing Then Return source.Split(","c)
            Return r.Cells().Select(Function(c) c.GetFormattedString(CultureInfo.CurrentCulture)).ToList()
        End Function

    End Class

End Namespace
