' Start-up, licence and trial, closing, menus that follow the sheet.
' The trial tests start the program on other days: the process's clock is moved (its local time
' zone offset) the way the user's computer date differs between two starts.
Imports System.Globalization
Imports System.Reflection
Imports NetOffice.ExcelApi
Imports NetOffice.ExcelApi.Enums
Imports StandIn.Host

Public Class StartupTests

    Private Const Unregistered = "not registered yet"
    Private Const OtherKey = "valid license key for this computer"
    Private Const Expired = "trial period has expired"
    Private Const ClockBack = "earlier than the date this workbook was last used"
    Private Const Unreadable = "trial information in this workbook cannot be read"
    Private Const OtherMachine = "licensed to another computer"
    Private Const Locked = "protected sheet"

    ' The computer's date moved by `days` from today; 0 puts the real date back.
    Private Shared Sub SetClock(days As Integer)
        TimeZoneInfo.ClearCachedData()
        If days = 0 Then Return
        Const F = BindingFlags.NonPublic Or BindingFlags.Instance Or BindingFlags.Static
        Dim z = TimeZoneInfo.CreateCustomTimeZone("clock", TimeSpan.Zero, "clock", "clock")
        Dim t = GetType(TimeZoneInfo)
        Dim offset = If(t.GetField("_baseUtcOffset", F), t.GetField("m_baseUtcOffset", F))
        offset.SetValue(z, TimeZoneInfo.Local.GetUtcOffset(Date.UtcNow) + TimeSpan.FromDays(days))
        Dim cache = t.GetField("s_cachedData", F).GetValue(Nothing)
        Dim local = If(cache.GetType().GetField("_localTimeZone", F), cache.GetType().GetField("m_localTimeZone", F))
        local.SetValue(cache, z)
    End Sub

    ' Starts the program on the workbook `days` from today, the dialogs answered as given.
    Private Shared Function StartOn(path As String, days As Integer, ParamArray answers As String()) As HostSession
        SetClock(days)
        Try
            Using d As New UserDialogs()
                For i = 0 To answers.Length - 1 Step 2
                    d.Answer(answers(i), answers(i + 1))
                Next
                Dim s = Open(path)
                Try
                    d.AssertDone()
                Catch
                    Finish(s)
                    Throw
                End Try
                Return s
            End Using
        Finally
            SetClock(0)
        End Try
    End Function

    ' Opens the workbook file without the program: reads or changes cells of a closed copy.
    Private Shared Function Book(path As String) As Workbook
        Return New Microsoft.Office.Interop.Excel.Application().OpenWorkbookFile(path)
    End Function

    Private Shared Function FileCell(path As String, sheetName As String, address As String) As Object
        Dim b = Book(path)
        Dim v = CType(b.Sheets(sheetName), Worksheet).Range(address).Value
        b.Close(False)
        Return v
    End Function

    Private Shared Sub SetFileCell(path As String, sheetName As String, address As String, value As Object)
        Dim b = Book(path)
        CType(b.Sheets(sheetName), Worksheet).Range(address).Value = value
        b.Save()
        b.Close(False)
    End Sub

    Private Shared Function Own(s As HostSession, typeName As String, name As String) As Object
        Dim t = s.Customization.GetType().Assembly.GetType("EVMtool_intl." & typeName)
        Const F = BindingFlags.NonPublic Or BindingFlags.Public Or BindingFlags.Static
        Dim m = t.GetMethod(name, F)
        If m IsNot Nothing Then Return m.Invoke(Nothing, {False})
        Return t.GetField(name, F).GetValue(Nothing)
    End Function

    Private Shared Function Shown(typeName As String) As Boolean
        Dim f = OpenForm(typeName)
        Return f IsNot Nothing AndAlso f.Visible
    End Function

    ' The floating menu panels shown, e.g. "WbsMain WbsTask".
    Private Shared Function Panels() As String
        Return String.Join(" ", {"Base", "WbsMain", "WbsTask", "Anl"}.Where(Function(p) Shown(If(p = "Base", "MenuOfBaseSheetForm", If(p = "Anl", "MenuOfAnlSheetForm", "MenuOf" & p.Replace("Wbs", "WbsSheet") & "Form")))))
    End Function

    Private Shared Function Combo(formType As String, name As String) As ComboBox
        Return CType(OpenForm(formType).Controls.Find(name, True).First(), ComboBox)
    End Function

    <Fact>
    Public Sub StartupPreparesTheSheets()
        Dim path = NewCopy()
        Dim b = Book(path)
        CType(b.Sheets("EVM1"), Worksheet).Visible = XlSheetVisibility.xlSheetVisible
        CType(b.Sheets("EVM2"), Worksheet).Visible = XlSheetVisibility.xlSheetVisible
        b.Save()
        b.Close(False)
        Dim s = StartTrial(path)
        Try
            Assert.Equal("WBS", s.ActiveSheet.Name)
            Assert.Equal(XlSheetVisibility.xlSheetVeryHidden, Sheet(s, "EVM1").Visible)
            Assert.Equal(XlSheetVisibility.xlSheetVeryHidden, Sheet(s, "EVM2").Visible)
            Assert.Equal(XlSheetVisibility.xlSheetVeryHidden, Sheet(s, "Holidays").Visible)
            Assert.Equal("Basic settings", Cell(s, "Base", "B1"))
            Assert.NotNull(Own(s, "SharedCommonClass", "MyCalendarDialogForm"))
            Assert.Equal(1, Own(s, "SharedCommonClass", "DoNotSetCalendar"))
            Assert.False(CBool(Own(s, "SharedCalendarDialogFunction", "FP_InitAboutCalendar")))
            Assert.True(CBool(Sheet(s, "WBS").Range("A1").EntireColumn.Hidden) AndAlso CBool(Sheet(s, "WBS").Range("D1").EntireColumn.Hidden))
            ' The one task block (rows 7-8): name and plan dates open, actual dates locked, workload
            ' and progress validated.
            Using d As New UserDialogs()
                d.Answer(Locked, "OK").Answer("workload of 0 or more", "Cancel").Answer("progress between 0 and 1", "Cancel")
                Assert.True(s.EditCell("WBS", 7, 7, "Project X") AndAlso s.EditCell("WBS", 7, 16, "4/1/2024"))
                Assert.False(s.EditCell("WBS", 8, 16, "4/1/2024"))
                Assert.False(s.EditCell("WBS", 7, 18, "-1"))
                Assert.False(s.EditCell("WBS", 8, 19, "1.5"))
                Assert.True(s.EditCell("WBS", 8, 19, "0.5"))
                d.AssertDone()
            End Using
        Finally
            Finish(s)
        End Try
    End Sub

    ' A workbook saved after an English start is relabelled at a Japanese start, and back.
    <Fact>
    Public Sub JapaneseStartShowsTheHolidaySheet()
        Dim before = Threading.Thread.CurrentThread.CurrentCulture
        Dim beforeUI = Threading.Thread.CurrentThread.CurrentUICulture
        Dim path = NewCopy()
        Dim s = StartTrial(path)
        Try
            Finish(s, "Yes")
            Threading.Thread.CurrentThread.CurrentCulture = New CultureInfo("ja-JP")
            Threading.Thread.CurrentThread.CurrentUICulture = New CultureInfo("ja-JP")
            s = StartTrial(path)
            Assert.Equal(XlSheetVisibility.xlSheetVisible, Sheet(s, "Holidays").Visible)
            Assert.Equal(0, Own(s, "SharedCommonClass", "DoNotSetCalendar"))
            Assert.True(CBool(Own(s, "SharedCalendarDialogFunction", "FP_InitAboutCalendar")))
            Assert.Equal("ja-JP", Threading.Thread.CurrentThread.CurrentCulture.Name)
            Assert.Equal({"月", "人日"}, {Cell(s, "Base", "C5"), Cell(s, "Base", "C6")})
            ' The Japanese pair (D, G) is shown again, the English one (E, H) hidden.
            Assert.Equal({False, True, False, True}, {"D1", "E1", "G1", "H1"}.Select(Function(a) CBool(Sheet(s, "Description").Range(a).EntireColumn.Hidden)).ToArray())
            Finish(s, "Yes")
            Threading.Thread.CurrentThread.CurrentCulture = before
            Threading.Thread.CurrentThread.CurrentUICulture = beforeUI
            s = StartTrial(path)
            Assert.Equal({"Mon", "Person-day"}, {Cell(s, "Base", "C5"), Cell(s, "Base", "C6")})
        Finally
            Finish(s)
            Threading.Thread.CurrentThread.CurrentCulture = before
            Threading.Thread.CurrentThread.CurrentUICulture = beforeUI
            ' A new process would start without the Japanese holiday table.
            If s IsNot Nothing Then s.Customization.GetType().Assembly.GetType("EVMtool_intl.SharedCalendarDialogFunction").GetField("g_blnInitAboutCalendar", BindingFlags.NonPublic Or BindingFlags.Static).SetValue(Nothing, False)
        End Try
    End Sub

    ' A wrong (and an empty) key: its message and the dialog again; Cancel then starts the trial.
    <Fact>
    Public Sub WrongKeyThenTrialStarts()
        Dim path = NewCopy()
        Dim s As HostSession = Nothing
        Try
            Using d As New UserDialogs()
                Dim key = Function(k As String) New Action(Of Form)(Sub(f) f.Controls.Find("TextBox1", True)(0).Text = k)
                d.Answer("LicenseForm", "Accept", key("ABCD-1234-EFGH")).Answer("license key is not valid", "OK")
                d.Answer("LicenseForm", "Accept", key("")).Answer("license key is not valid", "OK")
                d.Answer("LicenseForm", "Cancel").Answer("Trial version: 30 days remaining", "OK").Answer("EVMtool Start", "OK")
                s = Open(path)
                d.AssertDone()
                Assert.Contains(Unregistered, d.Seen(0).Text)
                Assert.Contains(OtherKey, d.Seen(2).Text)
            End Using
            Assert.Equal("WBS", s.ActiveSheet.Name)
            Assert.True(Shown("MenuOfWbsSheetMainForm"))
            Dim w = Sheet(s, "WBS")
            Assert.True(w.Range("A1").Value Is Nothing OrElse CStr(w.Range("A1").Value) = "")
            Assert.Equal(24, CStr(w.Range("B1").Value).Length)
            Assert.Equal(CStr(w.Range("C1").Value), CStr(w.Range("D1").Value))
            Assert.NotEqual("", CStr(w.Range("C1").Value))
            Finish(s)
            ' The start saved the trial cells: the same day again still has 30 days.
            s = StartOn(path, 0, "LicenseForm", "Cancel", "30 days remaining", "OK", "EVMtool Start", "OK")
        Finally
            Finish(s)
        End Try
    End Sub

    ' First use 31 days ago: 20 days left on day 10, 0 on day 30 (still runs), expired on day 31;
    ' a start on an earlier date than the last one stops (clock set back). Both stops quit without
    ' a save prompt and leave A1 empty.
    <Fact>
    Public Sub TrialCountsDaysAndStops()
        Dim path = NewCopy()
        Dim s As HostSession = Nothing
        Try
            For Each day In {-31, -21, -1}
                s = StartOn(path, day, "LicenseForm", "Cancel", $"Trial version: {30 - (day + 31)} days", "OK", "EVMtool Start", "OK")
                Finish(s)
            Next
            s = StartOn(path, 0, "LicenseForm", "Cancel", Expired, "OK")
            Assert.True(s.IsClosed)
            s = StartOn(path, -1, "LicenseForm", "Cancel", ClockBack, "OK")
            Assert.True(s.IsClosed)
            Assert.Null(FileCell(path, "WBS", "A1"))
        Finally
            Finish(s)
        End Try
    End Sub

    ' Trial dates that cannot be read (the salt in B1 lost) and a workbook whose A1 belongs to
    ' another machine: their message, then the host quits without a save prompt; A1 is kept.
    <Fact>
    Public Sub UnreadableDatesAndOtherMachineStop()
        Dim path = NewCopy()
        Dim s = StartTrial(path)
        Try
            Finish(s)
            SetFileCell(path, "WBS", "B1", Nothing)
            s = StartOn(path, 0, "LicenseForm", "Cancel", Unreadable, "OK")
            Assert.True(s.IsClosed)

            path = NewCopy()
            SetFileCell(path, "WBS", "A1", "x")
            Using d As New UserDialogs()
                d.Answer("LicenseForm", "Cancel").Answer(OtherMachine, "OK")
                s = Open(path)
                d.AssertDone()
                Assert.Contains(OtherKey, d.Seen(0).Text)
            End Using
            Assert.True(s.IsClosed)
            Assert.Equal("x", FileCell(path, "WBS", "A1"))
        Finally
            Finish(s)
        End Try
    End Sub

    ' Cancel keeps the window, No closes without saving, Yes saves.
    <Fact>
    Public Sub ClosingAsksToSave()
        Dim path = NewCopy()
        Dim s = StartTrial(path)
        Try
            Dim before = FileCell(path, "WBS", "G7")
            Assert.True(s.EditCell("WBS", 7, 7, "Task A2"))
            Using d As New UserDialogs()
                d.Answer("Save the changes to """ & IO.Path.GetFileName(path), "Cancel")
                Assert.False(s.Close())
                d.AssertDone()
            End Using
            Assert.False(s.IsClosed)
            Assert.Equal("Task A2", Cell(s, "WBS", "G7"))
            Finish(s, "No")
            Assert.True(s.IsClosed)
            Assert.Equal(before, FileCell(path, "WBS", "G7"))
            s = StartTrial(path)
            Assert.True(s.EditCell("WBS", 7, 7, "Task A2"))
            Finish(s, "Yes")
            Assert.True(s.IsClosed)
            Assert.Equal("Task A2", FileCell(path, "WBS", "G7"))
        Finally
            Finish(s)
        End Try
    End Sub

    ' Each sheet shows its own panels and hides the others' on every tab change.
    <Fact>
    Public Sub MenusFollowTheSheet()
        Dim s = StartTrial()
        Try
            Assert.Equal("WbsMain WbsTask", Panels())
            Dim main = OpenForm("MenuOfWbsSheetMainForm")
            Assert.Equal({"Update WBS", "Record actuals", "Clear actuals"}, {"Button1", "Button2", "Button3"}.Select(Function(b) main.Controls.Find(b, True)(0).Text).ToArray())
            Dim wbsCombo = Combo("MenuOfWbsSheetTaskForm", "ComboBoxWbs")
            Assert.Equal(8, wbsCombo.Items.Count)
            Assert.Equal(CStr(Cell(s, "Base", "I" & (CInt(Cell(s, "WBS", "G6")) + 1))), wbsCombo.Text)
            s.ActivateSheet("Base")
            Assert.Equal("Base", Panels())
            Assert.Equal("Reset all data", OpenForm("MenuOfBaseSheetForm").Controls.Find("Button1", True)(0).Text)
            s.ActivateSheet("Analysis")
            Assert.Equal("Anl", Panels())
            Dim anlCombo = Combo("MenuOfAnlSheetForm", "ComboBoxAnl")
            Assert.Equal(6, anlCombo.Items.Count)
            Assert.Equal(CStr(Cell(s, "Base", "J" & (CInt(Cell(s, "Analysis", "D6")) + 1))), anlCombo.Text)
            For Each other In {"Graph", "History", "Workload"}
                s.ActivateSheet(other)
                Assert.Equal("", Panels())
            Next
            s.ActivateSheet("WBS")
            Assert.Equal("WbsMain WbsTask", Panels())
            ' Shown again, each panel stays above the workbook window (its owner) and leaves it the keyboard.
            For Each sh In {"Analysis", "WBS", "Base"}
                s.ActivateSheet(sh)
                WaitFor(Function() False, 300)
                Assert.True(s.Window.ContainsFocus)
                Assert.All(System.Windows.Forms.Application.OpenForms.Cast(Of Form)().Where(Function(f) f.Visible AndAlso f.Name.StartsWith("MenuOf")), Sub(f) Assert.Same(s.Window, f.Owner))
            Next
        Finally
            Finish(s)
        End Try
    End Sub

End Class
