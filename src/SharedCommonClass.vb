Imports System.Runtime.InteropServices

''' <summary>
''' Shared state of the add-in: the Excel objects, sheet and name constants, the WBS layout, the
''' calendar and report-week state, the menu forms, and the helpers every handler uses.
''' </summary>
Public Class SharedCommonClass

    '----------------------------------------------------------------------------------------
    '   Win32
    '----------------------------------------------------------------------------------------
    <DllImport("user32.dll", CharSet:=CharSet.Unicode, SetLastError:=True)>
    Friend Shared Function FindWindow(ByVal lpClassName As String, ByVal lpWindowName As String) As IntPtr
    End Function
    <DllImport("user32.dll", SetLastError:=True)>
    Friend Shared Function SetParent(ByVal hWndChild As IntPtr, ByVal hWndNewParent As IntPtr) As IntPtr
    End Function

    '----------------------------------------------------------------------------------------
    '   Excelオブジェクト
    '----------------------------------------------------------------------------------------
    ' Nothing until startup has created them.
    Friend Shared MyApp As NetOffice.ExcelApi.Application
    Friend Shared MyBook As NetOffice.ExcelApi.Workbook

    '----------------------------------------------------------------------------------------
    '   シート名
    '----------------------------------------------------------------------------------------
    Friend Const DescSheet As String = "Description"
    Friend Const BaseSheet As String = "Base"
    Friend Const WbsSheet As String = "WBS"
    Friend Const WlSheet As String = "Workload"
    Friend Const GraphSheet As String = "Graph"
    Friend Const AnlSheet As String = "Analysis"
    Friend Const HistSheet As String = "History"
    Friend Const HolidaySettingSheet As String = "Holidays"
    Friend Const EvmSheet1 As String = "EVM1"
    Friend Const EvmSheet2 As String = "EVM2"

    '----------------------------------------------------------------------------------------
    '   名前定義（ブック単位）
    '----------------------------------------------------------------------------------------
    ' WBS sheet
    Friend Const RngNmCnfDate As String = "CnfDate"
    Friend Const RngNmWbsSt As String = "WbsSt"
    Friend Const RngNmWbsEd As String = "WbsEd"
    Friend Const RngNmMemNo As String = "MemNo"
    Friend Const RngNmPreSt As String = "PreSt"
    Friend Const RngNmPreEd As String = "PreEd"
    Friend Const RngNmCalType As String = "CalType"
    ' Base sheet
    Friend Const RngNmCalFirst As String = "CalFirst"
    Friend Const RngNmWeekDay As String = "WeekDay"
    Friend Const RngNmCostUnit As String = "CostUnit"
    Friend Const RngNmColorTL0 As String = "ColorTL0"
    Friend Const RngNmColorTL1 As String = "ColorTL1"
    Friend Const RngNmColorTLx As String = "ColorTLx"
    Friend Const RngNmColorBarH As String = "ColorBarH"
    Friend Const RngNmColorBarP As String = "ColorBarP"
    Friend Const RngNmColorBarA As String = "ColorBarA"
    Friend Const RngNmResNo As String = "ResNo"

    '----------------------------------------------------------------------------------------
    '   WBSシートの列（固定）
    '----------------------------------------------------------------------------------------
    Friend Const WbsTop As Integer = 1          ' "Y" = parent task
    Friend Const WbsLevel As Integer = 2
    Friend Const WbsPSeq As Integer = 3
    Friend Const WbsPreNo As Integer = 4
    Friend Const WbsSeq As Integer = 5
    Friend Const WbsNo As Integer = 6
    Friend Const WbsTask As Integer = 7
    Friend Const WbsDoc As Integer = 8
    Friend Const WbsStatus As Integer = 9
    Friend Const WbsMemCol As Integer = 10      ' member count; blocks of 4 columns follow
    Friend Const WbsM1Name As Integer = 11
    Friend Const WbsM1Wl As Integer = 14
    Friend Const WbsMemMax As Integer = 10
    Friend Const StepNo As Integer = 2          ' rows per task: plan and actual

    '----------------------------------------------------------------------------------------
    '   WBSシートの行・列（実行時に決まる）
    '----------------------------------------------------------------------------------------
    Friend Shared WbsRowSt As Integer
    Friend Shared WbsRowEd As Integer
    Friend Shared WbsRowMax As Integer
    Friend Shared WbsPlnAct As Integer
    Friend Shared WbsSt As Integer
    Friend Shared WbsEd As Integer
    Friend Shared WbsWl As Integer
    Friend Shared WbsPrg As Integer
    Friend Shared WbsGntSt As Integer
    Friend Shared WbsGntEd As Integer
    Friend Shared MaxRows As Integer
    Friend Shared MaxCols As Integer
    Friend Shared MaxDays As Integer

    '----------------------------------------------------------------------------------------
    '   他シートのレイアウト
    '----------------------------------------------------------------------------------------
    Friend Const EvmRowSt As Integer = 8
    Friend Const EvmColSt As Integer = 6
    Friend Const WlRowSt As Integer = 7
    Friend Const WlColSt As Integer = 8
    Friend Const GrfRowTitle As Integer = 4
    Friend Const GrfRowData As Integer = 6
    Friend Const GrfColTitle As Integer = 2
    Friend Const GrfColData As Integer = 3
    Friend Const AnlRowSt As Integer = 8
    Friend Const HistRowSt As Integer = 8
    Friend Const ResRowSt As Integer = 13
    Friend Const ResMax As Integer = 100

    '----------------------------------------------------------------------------------------
    '   ステータスバーの進捗表示
    '----------------------------------------------------------------------------------------
    Friend Const MaxBox As Integer = 20
    Friend Const UnicodeRectBlack As Integer = &H25A0
    Friend Const UnicodeRectWhite As Integer = &H25A1
    Friend Shared CharRectBlack As String
    Friend Shared CharRectWhite As String

    '----------------------------------------------------------------------------------------
    '   カレンダー・報告週・EVMの状態
    '----------------------------------------------------------------------------------------
    Friend Shared CalFirstDate As Date
    Friend Shared CalFinishDate As Date
    ' Days - 1; -1 means there is no calendar.
    Friend Shared CalTotalDays As Integer = -1
    Friend Shared CalFirstWeekDay As Integer
    ' 0-based by day offset from CalFirstDate; 0 is a working day.
    Friend Shared CalHolidayArray As Integer()
    Friend Shared CalDayNoArray As Integer()
    Friend Shared CalEvlera As Date
    Friend Shared CalTanaka As Date
    Friend Shared CalType As Integer
    Friend Shared ReportDay As Integer
    Friend Shared ReportWeek1 As Integer
    Friend Shared ReportWeek2 As Integer
    Friend Shared ReportWeeks As Integer
    Friend Shared CostCnfDate As Date
    Friend Shared PreEvmDate As Date
    Friend Shared PreFlag As Integer
    Friend Shared G_cnsStartYobi As Integer
    Friend Shared DoNotSetCalendar As Integer
    Friend Shared HolidayColor As Integer
    Friend Shared MenuWbsTColor As Integer
    Friend Shared ResTotal As Integer
    Friend Shared NumHist As Integer

    '----------------------------------------------------------------------------------------
    '   メニューフォーム
    '----------------------------------------------------------------------------------------
    Friend Shared ExcelWindowHandle As IntPtr
    ' Keep the handler objects of the menu controls referenced.
    Friend Shared ButtonEventCollection As Microsoft.VisualBasic.Collection
    Friend Shared ComboEventCollection As Microsoft.VisualBasic.Collection
    Friend Shared InstMenuBase As MenuOfBaseSheetForm
    Friend Shared InstMenuWbsMain As MenuOfWbsSheetMainForm
    Friend Shared InstMenuWbsTask As MenuOfWbsSheetTaskForm
    Friend Shared InstMenuAnl As MenuOfAnlSheetForm
    Friend Shared MyCalendarDialogForm As CalendarDialogForm
    Friend Shared PreFontZoomB As Integer
    Friend Shared PreFontZoomW As Integer
    Friend Shared PreFontZoomT As Integer
    Friend Shared PreFontZoomA As Integer
    Friend Shared PreFontZoom1 As Integer
    Friend Shared PreFontZoom2 As Integer
    Friend Const ComboBoxWbs As String = "ComboBoxWbs"
    Friend Const ComboBoxAnl As String = "ComboBoxAnl"

    ' Gap in pixels between the menu forms and the edge of the workbook window.
    Private Const MenuMargin As Integer = 8
    Private Shared menuHostWindow As Form

    '----------------------------------------------------------------------------------------
    '   SpeedUp 設定
    '----------------------------------------------------------------------------------------
    ''' <summary>
    ''' Screen updating, events and recalculation off. Events must be off because handlers write
    ''' into the cell that raised them. Callers always pass 0.
    ''' </summary>
    Friend Shared Sub StartSpeedup(ByVal mode As Integer)
        If MyApp Is Nothing Then Exit Sub
        MyApp.ScreenUpdating = False
        MyApp.EnableEvents = False
        MyApp.Calculation = NetOffice.ExcelApi.Enums.XlCalculation.xlCalculationManual
    End Sub

    Friend Shared Sub EndSpeedup()
        If MyApp Is Nothing Then Exit Sub
        MyApp.Calculation = NetOffice.ExcelApi.Enums.XlCalculation.xlCalculationAutomatic
        MyApp.EnableEvents = True
        MyApp.ScreenUpdating = True
    End Sub

    '----------------------------------------------------------------------------------------
    '   シート・ブックの保護（パスワードなし）
    '----------------------------------------------------------------------------------------
    ''' <summary>
    ''' UserInterfaceOnly lets code write to the sheet; the Base sheet also allows cell formatting
    ''' so the colour swatches can be recoloured.
    ''' </summary>
    Friend Shared Sub ProtectSheet(ByVal sheetName As String)
        Dim ws As NetOffice.ExcelApi.Worksheet = CType(MyBook.Sheets(sheetName), NetOffice.ExcelApi.Worksheet)
        ws.Protect(Nothing, True, True, True, True, sheetName = BaseSheet)
        ws.Dispose()
    End Sub

    Friend Shared Sub UnProtectSheet(ByVal sheetName As String)
        Dim ws As NetOffice.ExcelApi.Worksheet = CType(MyBook.Sheets(sheetName), NetOffice.ExcelApi.Worksheet)
        ws.Unprotect()
        ws.Dispose()
    End Sub

    ' Structure only: sheets cannot be unhidden, added or removed by the user.
    Friend Shared Sub ProtectMyBook()
        MyBook.Protect(Nothing, True, False)
    End Sub

    Friend Shared Sub UnprotectMyBook()
        MyBook.Unprotect()
    End Sub

    '----------------------------------------------------------------------------------------
    '   メッセージ
    '----------------------------------------------------------------------------------------
    ''' <summary>
    ''' The captions "Confirm", "Error" and "Info" are replaced by their localized texts; any other
    ''' caption is shown as given.
    ''' </summary>
    Friend Shared Function MessageOut(ByVal message As String, ByVal buttons As MessageBoxButtons, ByVal caption As String, ByVal icon As MessageBoxIcon) As DialogResult
        Dim cap As String = Nothing
        Select Case caption
            Case "Confirm"
                cap = My.Resources.Dialog_Confirm
            Case "Error"
                cap = My.Resources.Dialog_Error
            Case "Info"
                cap = My.Resources.Dialog_Info
        End Select
        If String.IsNullOrEmpty(cap) Then cap = caption
        Return MessageBox.Show(message, cap, buttons, icon)
    End Function

    ''' <summary>
    ''' True while a cell is being edited (Excel is not ready); the user is told to finish the
    ''' entry first.
    ''' </summary>
    Friend Shared Function CheckIfCellEdited() As Boolean
        If MyApp Is Nothing Then Return False
        If MyApp.Ready Then Return False
        MessageOut(My.Resources.MsgWBSHandler_1, MessageBoxButtons.OK, "Confirm", MessageBoxIcon.Exclamation)
        Return True
    End Function

    '----------------------------------------------------------------------------------------
    '   UsedRange の設定
    '----------------------------------------------------------------------------------------
    ''' <summary>
    ''' Deletes the rows after rowLimit and the columns after colLimit (0 = no limit), then returns
    ''' the last used row and column. A limit widens the result, so with limits the result is
    ''' exactly the limit.
    ''' </summary>
    Friend Shared Sub SetUsedRange(ByVal sheet As NetOffice.ExcelApi.Worksheet, ByVal rowLimit As Integer, ByVal colLimit As Integer, ByRef lastRow As Integer, ByRef lastCol As Integer)
        GetUsedEnd(sheet, lastRow, lastCol)
        With sheet
            If rowLimit > 0 AndAlso lastRow > rowLimit Then .Range(.Rows(rowLimit + 1), .Rows(lastRow)).Delete()
            If colLimit > 0 AndAlso lastCol > colLimit Then .Range(.Columns(colLimit + 1), .Columns(lastCol)).Delete()
        End With
        GetUsedEnd(sheet, lastRow, lastCol)
        If lastRow < rowLimit Then lastRow = rowLimit
        If lastCol < colLimit Then lastCol = colLimit
    End Sub

    Private Shared Sub GetUsedEnd(ByVal sheet As NetOffice.ExcelApi.Worksheet, ByRef lastRow As Integer, ByRef lastCol As Integer)
        Dim ur As NetOffice.ExcelApi.Range = sheet.UsedRange
        lastRow = ur.Row + ur.Rows.Count - 1
        lastCol = ur.Column + ur.Columns.Count - 1
        ur.Dispose()
    End Sub

    ''' <summary>
    ''' Copies values and formats like an Excel paste: a destination that is a whole multiple of
    ''' the source in both directions is filled by repeating it, otherwise the source is copied once
    ''' at the destination's top-left cell.
    ''' </summary>
    Friend Shared Sub CopyRangeTask(ByVal source As NetOffice.ExcelApi.Range, ByVal destination As NetOffice.ExcelApi.Range)
        Dim sRows As Integer = source.Rows.Count
        Dim sCols As Integer = source.Columns.Count
        Dim dRows As Integer = destination.Rows.Count
        Dim dCols As Integer = destination.Columns.Count
        Dim nRow As Integer = 1
        Dim nCol As Integer = 1
        If dRows Mod sRows = 0 AndAlso dCols Mod sCols = 0 Then
            nRow = dRows \ sRows
            nCol = dCols \ sCols
        End If
        For i As Integer = 0 To nRow - 1
            For j As Integer = 0 To nCol - 1
                Dim cell As NetOffice.ExcelApi.Range = destination.Cells(i * sRows + 1, j * sCols + 1)
                source.Copy(cell)
                cell.Dispose()
            Next
        Next
    End Sub

    ''' <summary>
    ''' Number of black boxes, 0 to MaxBox, for step current of total. For example, 5 of 20 with
    ''' MaxBox 20 gives 5.
    ''' </summary>
    Friend Shared Function CalcProgress(ByVal current As Integer, ByVal total As Integer) As Integer
        If total <= 0 Then Return MaxBox
        Dim n As Integer = CInt(Math.Floor(CDbl(current) * MaxBox / total))
        If n < 0 Then n = 0
        If n > MaxBox Then n = MaxBox
        Return n
    End Function

    '----------------------------------------------------------------------------------------
    '   ComboBox・図形・メンバー列のリセット
    '----------------------------------------------------------------------------------------
    ''' <summary>
    ''' Puts the named filter combo back to item 0 ("all"): every row of its sheet is shown and its
    ''' level cell (G6 or D6) is set to 0. The caller has unprotected the sheet.
    ''' </summary>
    Friend Shared Sub ResetComboBox(ByVal comboName As String)
        If ComboEventCollection Is Nothing Then Exit Sub
        For Each cbo As ComboBoxEvent In ComboEventCollection
            If cbo.NM = comboName Then
                cbo.LI = 0
                Dim ws As NetOffice.ExcelApi.Worksheet = CType(MyBook.Sheets(cbo.SHNM), NetOffice.ExcelApi.Worksheet)
                ws.Rows.Hidden = False
                ws.Range(cbo.RNG).Value = 0
                ws.Dispose()
            End If
        Next
    End Sub

    ''' <summary>
    ''' Removes the progress line from the WBS sheet: the segments prg_n, their group progress_line
    ''' and the delay/lead arrows arrow n.
    ''' </summary>
    Friend Shared Sub DeleteProgress()
        Dim ws As NetOffice.ExcelApi.Worksheet = CType(MyBook.Sheets(WbsSheet), NetOffice.ExcelApi.Worksheet)
        Dim names As New List(Of String)
        For Each shp As NetOffice.ExcelApi.Shape In ws.Shapes
            Dim nm As String = shp.Name
            If nm = "progress_line" OrElse nm Like "prg_*" OrElse nm Like "arrow*" Then names.Add(nm)
            shp.Dispose()
        Next
        For Each nm As String In names
            Try
                ws.Shapes(nm).Delete()
            Catch ex As Exception
                ' Already removed together with its group.
            End Try
        Next
        ws.Dispose()
    End Sub

    ''' <summary>
    ''' Clears the holiday marks that the user typed in the holiday row (WbsRowSt - 4) of the Gantt
    ''' columns.
    ''' </summary>
    Friend Shared Sub DeleteHolidaybox()
        If WbsGntEd < WbsGntSt Then Exit Sub
        Dim ws As NetOffice.ExcelApi.Worksheet = CType(MyBook.Sheets(WbsSheet), NetOffice.ExcelApi.Worksheet)
        With ws
            .Range(.Cells(WbsRowSt - 4, WbsGntSt), .Cells(WbsRowSt - 4, WbsGntEd)).ClearContents()
        End With
        ws.Dispose()
    End Sub

    ''' <summary>
    ''' Deletes the last count member blocks (4 columns each) of the WBS sheet, keeping at least
    ''' one, and moves RngNmMemNo and the column indexes after the blocks back. For example, 3
    ''' blocks and count 2 delete columns O to V and leave WbsPlnAct at 15.
    ''' </summary>
    Friend Shared Sub DeleteMembers(ByVal count As Integer)
        Dim ws As NetOffice.ExcelApi.Worksheet = CType(MyBook.Sheets(WbsSheet), NetOffice.ExcelApi.Worksheet)
        With ws
            Dim memNo As Integer = CInt(.Range(RngNmMemNo).Value)
            If count > memNo - 1 Then count = memNo - 1
            If count > 0 Then
                Dim newNo As Integer = memNo - count
                .Range(.Columns(WbsMemCol + 4 * newNo + 1), .Columns(WbsMemCol + 4 * memNo)).Delete()
                .Range(RngNmMemNo).Value = newNo
                WbsPlnAct = WbsMemCol + 4 * newNo + 1
                WbsSt = WbsPlnAct + 1
                WbsEd = WbsSt + 1
                WbsWl = WbsEd + 1
                WbsPrg = WbsWl + 1
                WbsGntSt = WbsPrg + 1
                WbsGntEd = WbsGntEd - 4 * count
                If WbsGntEd < WbsGntSt Then WbsGntEd = WbsGntSt - 1
            End If
        End With
        ws.Dispose()
    End Sub

    '----------------------------------------------------------------------------------------
    '   メニューフォームの表示／非表示
    '----------------------------------------------------------------------------------------
    ''' <summary>
    ''' Shows the menu forms of the active sheet (Base: InstMenuBase; WBS: InstMenuWbsMain and
    ''' InstMenuWbsTask; Analysis: InstMenuAnl), hides the others and places the shown ones at the
    ''' top right of the workbook window.
    ''' </summary>
    Friend Shared Sub ShowOrHideMenuForm()
        Dim shName As String = ""
        If MyBook IsNot Nothing Then
            Dim ws As NetOffice.ExcelApi.Worksheet = CType(MyBook.ActiveSheet, NetOffice.ExcelApi.Worksheet)
            If ws IsNot Nothing Then
                shName = ws.Name
                ws.Dispose()
            End If
        End If
        ' Other sheets' forms are hidden first, and the forms are placed before they show.
        If shName <> BaseSheet Then HideMenuForm(InstMenuBase)
        If shName <> WbsSheet Then HideMenuForm(InstMenuWbsMain)
        If shName <> WbsSheet Then HideMenuForm(InstMenuWbsTask)
        If shName <> AnlSheet Then HideMenuForm(InstMenuAnl)
        PlaceMenuForms()
        If shName = BaseSheet Then ShowMenuForm(InstMenuBase)
        If shName = WbsSheet Then ShowMenuForm(InstMenuWbsMain)
        If shName = WbsSheet Then ShowMenuForm(InstMenuWbsTask)
        If shName = AnlSheet Then ShowMenuForm(InstMenuAnl)
    End Sub

    Private Shared Sub HideMenuForm(ByVal frm As Form)
        If frm Is Nothing OrElse frm.IsDisposed Then Exit Sub
        If frm.Visible Then frm.Hide()
    End Sub

    ' Showing activates the form; the window that was active gets the focus back. Without an Excel
    ' handle the workbook window owns the form, which keeps it above that window, and keeps the keyboard.
    Private Shared Sub ShowMenuForm(ByVal frm As Form)
        If frm Is Nothing OrElse frm.IsDisposed OrElse frm.Visible Then Exit Sub
        Dim act As Form = Form.ActiveForm
        If ExcelWindowHandle = IntPtr.Zero AndAlso menuHostWindow IsNot Nothing Then
            frm.Owner = menuHostWindow
            act = menuHostWindow
        End If
        frm.Show()
        If act IsNot Nothing AndAlso act IsNot frm AndAlso Not act.IsDisposed Then
            act.Activate()
            ' Mono can leave the keyboard in the shown form while the window is active again.
            If act.ActiveControl IsNot Nothing Then act.ActiveControl.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Right-aligned at the top of the workbook window; the WBS task form sits under the WBS main
    ''' form. Parented forms use Excel's client coordinates.
    ''' </summary>
    Private Shared Sub PlaceMenuForms()
        Dim area As Rectangle = GetMenuArea()
        Dim top As Integer = area.Top + MenuMargin
        If InstMenuBase IsNot Nothing AndAlso Not InstMenuBase.IsDisposed Then
            PlaceMenuForm(InstMenuBase, area.Right - InstMenuBase.InitW - MenuMargin, top)
        End If
        If InstMenuWbsMain IsNot Nothing AndAlso Not InstMenuWbsMain.IsDisposed Then
            PlaceMenuForm(InstMenuWbsMain, area.Right - InstMenuWbsMain.InitW - MenuMargin, top)
            top = top + InstMenuWbsMain.InitH + InstMenuWbsMain.InitGapH
        End If
        If InstMenuWbsTask IsNot Nothing AndAlso Not InstMenuWbsTask.IsDisposed Then
            PlaceMenuForm(InstMenuWbsTask, area.Right - InstMenuWbsTask.InitW - MenuMargin, top)
        End If
        If InstMenuAnl IsNot Nothing AndAlso Not InstMenuAnl.IsDisposed Then
            PlaceMenuForm(InstMenuAnl, area.Right - InstMenuAnl.InitW - MenuMargin, area.Top + MenuMargin)
        End If
    End Sub

    Private Shared Sub PlaceMenuForm(ByVal frm As Form, ByVal left As Integer, ByVal top As Integer)
        frm.StartPosition = FormStartPosition.Manual
        frm.Location = New Point(left, top)
    End Sub

    ''' <summary>
    ''' The client area of the workbook window in screen coordinates. Without an Excel handle the
    ''' workbook window is the host's form in this process; the menu forms follow it when it moves.
    ''' </summary>
    Private Shared Function GetMenuArea() As Rectangle
        If ExcelWindowHandle <> IntPtr.Zero Then Return New Rectangle(Point.Empty, Screen.PrimaryScreen.WorkingArea.Size)
        Dim host As Form = Nothing
        For Each frm As Form In System.Windows.Forms.Application.OpenForms
            If frm.GetType().Assembly IsNot GetType(SharedCommonClass).Assembly Then
                host = frm
                Exit For
            End If
        Next
        If host IsNot Nothing AndAlso host IsNot menuHostWindow Then
            menuHostWindow = host
            AddHandler host.LocationChanged, AddressOf MenuHostWindowMoved
            AddHandler host.SizeChanged, AddressOf MenuHostWindowMoved
        End If
        If host Is Nothing OrElse Not host.IsHandleCreated Then Return Screen.PrimaryScreen.WorkingArea
        Return host.RectangleToScreen(host.ClientRectangle)
    End Function

    Private Shared Sub MenuHostWindowMoved(ByVal sender As Object, ByVal e As EventArgs)
        PlaceMenuForms()
    End Sub

    '----------------------------------------------------------------------------------------
    '   カレンダーダイアログ
    '----------------------------------------------------------------------------------------
    ''' <summary>
    ''' Calendar for a text box (mode 1): the picked date is written as text in dateFormat. Shown
    ''' modally, since the text box belongs to a modal dialog.
    ''' </summary>
    Friend Shared Sub ShowCalendarFromTextBox2(ByVal tb As TextBox, ByVal left As Integer, ByVal top As Integer, ByVal title As String, ByVal dateFormat As String)
        Dim frm As CalendarDialogForm = PrepareCalendar(left, top, title)
        frm.PrpEntMode = 1
        frm.PrpTextBox = tb
        frm.PrpDateFormat = dateFormat
        ' Mono's ShowDialog disables every open form, this one too once it has been shown.
        If frm.IsHandleCreated Then frm.BeginInvoke(New Action(Sub() frm.Enabled = True))
        frm.ShowDialog()
        ' The dialog's owner is closed after this; the shared form must not keep it.
        frm.Owner = Nothing
    End Sub

    ''' <summary>
    ''' Calendar for a cell (mode 2): the picked date is written to the range. Shown modeless like
    ''' the rest of the sheet; it hides itself after a pick, Escape or loss of focus.
    ''' </summary>
    Friend Shared Sub ShowCalendarFromRange2(ByVal target As NetOffice.ExcelApi.Range, ByVal left As Integer, ByVal top As Integer, ByVal title As String)
        Dim frm As CalendarDialogForm = PrepareCalendar(left, top, title)
        frm.PrpEntMode = 2
        frm.PrpRange = target
        frm.Show()
        frm.Activate()
    End Sub

    ' Title and position, kept inside the screen.
    Private Shared Function PrepareCalendar(ByVal left As Integer, ByVal top As Integer, ByVal title As String) As CalendarDialogForm
        If MyCalendarDialogForm Is Nothing OrElse MyCalendarDialogForm.IsDisposed Then MyCalendarDialogForm = New CalendarDialogForm()
        Dim frm As CalendarDialogForm = MyCalendarDialogForm
        If frm.Visible Then frm.Hide()
        ' A modal dialog that is open (ResEditForm) may have disabled this existing window.
        frm.Enabled = True
        frm.PrpTitle = title
        frm.StartPosition = FormStartPosition.Manual
        Dim wa As Rectangle = Screen.FromPoint(New Point(left, top)).WorkingArea
        frm.Location = New Point(Math.Max(wa.Left, Math.Min(left, wa.Right - frm.Width)),
                                 Math.Max(wa.Top, Math.Min(top, wa.Bottom - frm.Height)))
        Return frm
    End Function

    ''' <summary>
    ''' Hides the form while it is fully transparent, so the hiding is not seen as a repaint.
    ''' </summary>
    Friend Shared Sub HideFormWithoutFlicker(ByVal frm As Form)
        If frm Is Nothing OrElse Not frm.Visible Then Exit Sub
        Dim op As Double = frm.Opacity
        frm.Opacity = 0
        ' A modal form ends its dialog, so the forms it disabled are enabled again.
        If frm.Modal Then frm.DialogResult = DialogResult.Cancel
        frm.Hide()
        frm.Opacity = op
    End Sub

End Class
