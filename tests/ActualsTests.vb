' Record and reset actuals, the analysis level filter, the Japanese holiday table.
Imports System.Globalization
Imports System.Reflection
Imports System.Threading
Imports ClosedXML.Excel
Imports StandIn.Host

Public Class ActualsTests

    ' Sample project: No records nothing; Yes: EVM2 snapshot, WBS record numbers, history row 8;
    ' a task's record is still read after an earlier task is deleted.
    <Fact>
    Public Sub RecordActualsFromTheWbsMenu()
        Dim s = StartTrial()
        Try
            EnterSampleProject(s)
            PressMenu(s, "Button2", "Record the actual", "No").AssertDone()
            Assert.Null(Cell(s, "EVM2", "D2"))
            PressMenu(s, "Button2", "Record the actual", "Yes", "rebuilt", "OK").AssertDone()
            Assert.Equal({1.0, #4/10/2024#, 20.0, 30.0, 8.0, 9.0, 7.0}, {"B8", "C8", "E8", "F8", "G8", "H8", "I8"}.Select(Function(a) Cell(s, "History", a)))
            Assert.Equal({#4/1/2024#, #4/26/2024#}, {"D4", "D5"}.Select(Function(a) Cell(s, "History", a)))
            Assert.Equal(#4/10/2024#, Cell(s, "EVM2", "D2"))
            Assert.Equal({5.0, 8.0, 5.625, 9.0, 4.375, 7.0}, {"F8", "G8", "F9", "G9", "F10", "G10"}.Select(Function(a) CDbl(Cell(s, "EVM2", a))))
            Assert.Equal({"0", "1", ""}, {"D7", "D9", "D11"}.Select(Function(a) "" & Cell(s, "WBS", a)))
            ' Task C (block 4) recorded with actuals, then Task B deleted: Task C's record lies
            ' below the new last block of EVM1.
            Dim w = Sheet(s, "WBS")
            w.Unprotect() : w.Range("A11:S12").Copy(w.Range("A13"))
            w.Range("G13").Value = "Task C" : w.Range("P14").Value = #4/8/2024# : w.Range("R14").Value = 2 : w.Protect()
            PressMenu(s, "Button2", "Record the actual", "Yes").AssertDone()
            WbsEditTests.Menu(s, 11, 7, 3)
            Assert.Equal({"Task C", "3"}, {"G11", "D11"}.Select(Function(a) "" & Cell(s, "WBS", a)))
            PressMenu(s, "Button1").AssertDone()
            Assert.Equal(2.0, CDbl(Cell(s, "EVM1", "G15")))
        Finally
            Finish(s)
        End Try
    End Sub

    ' Same date: row overwritten; later date: appended; earlier than the record: refused; after a
    ' reset an earlier date overwrites the first later row and drops the rows after it; a Set WBS
    ' after a provisional one keeps the typed actuals.
    <Fact>
    Public Sub RecordRefusedOrOverwritingHistory()
        Dim s = StartTrial()
        Try
            EnterSampleProject(s)
            PressMenu(s, "Button2", "Record the actual", "Yes", "rebuilt", "OK").AssertDone()
            PressMenu(s, "Button2", "Record the actual", "Yes").AssertDone()
            Assert.Null(Cell(s, "History", "B9"))
            For Each d In {#4/17/2024#, #4/24/2024#}
                SetCnf(s, d)
                PressMenu(s, "Button2", "Record the actual", "Yes").AssertDone()
            Next
            Assert.Equal({1.0, 2.0, 3.0}, {"B8", "B9", "B10"}.Select(Function(a) Cell(s, "History", a)))
            SetCnf(s, #4/12/2024#)
            Dim r = PressMenu(s, "Button2", "recorded up to 4/24/2024", "OK")
            r.AssertDone()
            Assert.Equal(#4/24/2024#, Cell(s, "EVM2", "D2"))
            Assert.Equal(3.0, Cell(s, "History", "B10"))
            PressMenu(s, "Button3", "Clear the recorded", "Yes").AssertDone()
            PressMenu(s, "Button2", "Record the actual", "Yes").AssertDone()
            Assert.Equal({2.0, #4/12/2024#, 10.0}, {"B9", "C9", "G9"}.Select(Function(a) Cell(s, "History", a)))
            Assert.Null(Cell(s, "History", "B10"))
            Assert.Equal(#4/10/2024#, Cell(s, "History", "C8"))
            ' A provisional Set WBS, then one at the record date: the typed actual workload stands.
            SetCnf(s, #4/10/2024#)
            PressMenu(s, "Button1").AssertDone()
            SetCnf(s, #4/12/2024#)
            s.EditCell("WBS", 10, 18, "9.5")
            PressMenu(s, "Button1").AssertDone()
            Assert.Equal(9.5, CDbl(Cell(s, "WBS", "R10")))
        Finally
            Finish(s)
        End Try
    End Sub

    ' No record: no question; No keeps the record; Yes clears WBS D and EVM2 D2, history kept.
    <Fact>
    Public Sub ResetRecordedActuals()
        Dim s = StartTrial()
        Try
            EnterSampleProject(s)
            PressMenu(s, "Button3").AssertDone()
            PressMenu(s, "Button2", "Record the actual", "Yes", "rebuilt", "OK").AssertDone()
            PressMenu(s, "Button3", "Clear the recorded", "No").AssertDone()
            Assert.Equal("1", CStr(Cell(s, "WBS", "D9")))
            Dim d = PressMenu(s, "Button3", "Clear the recorded", "Yes")
            d.AssertDone()
            Assert.Contains("4/10/2024", d.Messages(0))
            Assert.Equal({"", "", ""}, {"D7", "D9", "D11"}.Select(Function(a) "" & Cell(s, "WBS", a)))
            Assert.Null(Cell(s, "EVM2", "D2"))
            Assert.Equal(#4/10/2024#, Cell(s, "History", "C8"))
        Finally
            Finish(s)
        End Try
    End Sub

    ' Task B indented to level 2: item 1 hides its analysis row (10), item 0 shows it again.
    <Fact>
    Public Sub LevelComboFiltersAnalysisRows()
        Dim s = StartTrial()
        Try
            EnterSampleProject(s)
            s.Select("WBS", "G11")
            Press("MenuOfWbsSheetTaskForm", "Button6")
            SetWbs(s, "rebuilt", "OK", "Continue", "Yes").AssertDone()
            s.ActivateSheet("Analysis")
            Dim a = Sheet(s, "Analysis")
            Choose("MenuOfAnlSheetForm", "ComboBoxAnl", 1)
            Assert.Equal({False, False, True}, {8, 9, 10}.Select(Function(r) CBool(a.Rows(r).Hidden)))
            Assert.Equal(1.0, CDbl(a.Range("D6").Value))
            Choose("MenuOfAnlSheetForm", "ComboBoxAnl", 0)
            Assert.False(CBool(a.Rows(10).Hidden))
            Assert.Equal(0.0, CDbl(a.Range("D6").Value))
        Finally
            Finish(s)
        End Try
    End Sub

    ' ja-JP, project 1 Apr - 10 May 2024: 4/29, 5/3-5/5 and the substitute 5/6 for Sunday 5/5.
    <Fact>
    Public Sub JapaneseHolidaysBecomeHolidayColumnsAndRedDays()
        Dim s As HostSession = Nothing
        Try
            s = StartJa(NewCopy())
            Assert.Equal(NetOffice.ExcelApi.Enums.XlSheetVisibility.xlSheetVisible, Sheet(s, "Holidays").Visible)
            EnterSampleProject(s)
            Dates(s, #4/1/2024#, #4/12/2024#, #4/15/2024#, #5/10/2024#, #5/7/2024#)
            SetWbs(s, "rebuilt", "OK").AssertDone()
            Assert.Equal({"4/29", "5/3", "5/4", "5/5", "5/6"}, HolidayMarks(s, #4/29/2024#, #5/7/2024#))
            s.DoubleClick("WBS", 3, 6)
            Assert.Equal("2024年05月:3,4,5,6", RedDays())
        Finally
            Finish(s)
            EndJa()
        End Try
    End Sub

    ' Substitute holiday after walking past two holidays (Sun 5/3/2026 -> Wed 5/6), the
    ' in-between holiday 9/22 between the 3rd Monday 9/21 and the autumn equinox 9/23, and
    ' 12/31 between a company holiday 12/30 in the table's last row and New Year's Day.
    <Fact>
    Public Sub SubstituteInBetweenAndEquinoxHolidays()
        Dim path = NewCopy()
        Using wb As New XLWorkbook(path)
            Dim h = wb.Worksheet("Holidays")
            h.Cell("A41").Value = 12 : h.Cell("B41").Value = 2 : h.Cell("C41").Value = 30 : h.Cell("D41").Value = 0
            h.Cell("G41").Value = "年末休暇" : h.Cell("H41").Value = 2026 : h.Cell("I41").Value = 9999
            wb.Save()
        End Using
        Dim s As HostSession = Nothing
        Try
            s = StartJa(path)
            EnterSampleProject(s)
            Dates(s, #5/1/2026#, #5/15/2026#, #9/16/2026#, #1/8/2027#, #5/12/2026#)
            SetWbs(s, "rebuilt", "OK").AssertDone()
            Assert.Equal({"5/3", "5/4", "5/5", "5/6"}, HolidayMarks(s, #5/3/2026#, #5/7/2026#))
            Assert.Equal({"9/21", "9/22", "9/23"}, HolidayMarks(s, #9/21/2026#, #9/24/2026#))
            Assert.Equal({"12/30", "12/31", "1/1", "1/2", "1/3"}, HolidayMarks(s, #12/28/2026#, #1/4/2027#))
        Finally
            Finish(s)
            EndJa()
        End Try
    End Sub

    ' Bad rows in the copy's table: every row error in the start-up message, and the next Set
    ' WBS marks only the weekends.
    <Fact>
    Public Sub BadHolidayRowsReportedAndTableNotUsed()
        Dim path = NewCopy()
        Using wb As New XLWorkbook(path)
            Dim h = wb.Worksheet("Holidays")
            h.Cell("A3").Value = "x" : h.Cell("A4").Value = 13 : h.Cell("C5").Value = 8 : h.Cell("G6").Value = ""
            wb.Save()
        End Using
        Dim s As HostSession = Nothing
        Try
            s = StartJa(path, "祝日判定処理", "OK")
            Assert.Equal("3行目：「月」が数値ではありません。" & vbNewLine & "4行目：「月」の値が有効範囲外です。" & vbNewLine &
                         "5行目：「[固定値]日」は入力不要です。" & vbNewLine & "6行目：「祝日名」が入力されていません。", startMessages(0))
            EnterSampleProject(s)
            Dates(s, #4/1/2024#, #4/12/2024#, #4/15/2024#, #5/10/2024#, #5/7/2024#)
            SetWbs(s, "rebuilt", "OK").AssertDone()
            Assert.Equal({"5/4", "5/5"}, HolidayMarks(s, #4/29/2024#, #5/7/2024#))
            ' The calendar dialog checks the table again when it opens: same message, no red days.
            Using d As New UserDialogs()
                d.Answer("祝日判定処理", "OK")
                s.DoubleClick("WBS", 3, 6)
                Assert.Equal("2024年05月:", RedDays())
                d.AssertDone()
                Assert.Equal(startMessages(0), d.Messages(0))
            End Using
        Finally
            Finish(s)
            EndJa()
        End Try
    End Sub

    ' Presses a WBS main menu button answering the dialogs given (match, button, ...).
    Private Shared Function PressMenu(s As HostSession, button As String, ParamArray answers As String()) As UserDialogs
        s.ActivateSheet("WBS")
        Dim d As New UserDialogs()
        For i = 0 To answers.Length - 1 Step 2
            d.Answer(answers(i), answers(i + 1))
        Next
        Press("MenuOfWbsSheetMainForm", button)
        d.Dispose()
        Return d
    End Function

    ' The status date F3 (a locked cell), entered with protection lifted.
    Private Shared Sub SetCnf(s As HostSession, d As Date)
        Dim w = Sheet(s, "WBS")
        w.Unprotect() : w.Range("CnfDate").Value = d : w.Protect()
    End Sub

    ' Project and task dates of the sample project moved: Task A st..aEd, Task B bSt..ed, status date cnf.
    Private Shared Sub Dates(s As HostSession, st As Date, aEd As Date, bSt As Date, ed As Date, cnf As Date)
        Dim w = Sheet(s, "WBS")
        w.Unprotect()
        w.Range("P7").Value = st : w.Range("Q7").Value = ed
        For Each a In {"P9", "L9", "P10"} : w.Range(a).Value = st : Next
        For Each a In {"Q9", "M9"} : w.Range(a).Value = aEd : Next
        For Each a In {"P11", "L11"} : w.Range(a).Value = bSt : Next
        For Each a In {"Q11", "M11"} : w.Range(a).Value = ed : Next
        w.Range("CnfDate").Value = cnf
        w.Protect()
    End Sub

    ' A user's choice in a combo: the index changes and the choice is committed.
    ' Gantt days (M/d) between two dates that carry the holiday mark in row 3.
    Private Shared Function HolidayMarks(s As HostSession, fromDay As Date, toDay As Date) As String()
        Dim w = Sheet(s, "WBS")
        Dim st = CDate(w.Range("P7").Value)
        Dim res As New List(Of String)
        For c = 20 To 20 + CInt((toDay - st).TotalDays)
            Dim d = st.AddDays(c - 20)
            If d >= fromDay AndAlso CStr(w.Cells(3, c).Value) = "1" Then res.Add(d.ToString("M/d", CultureInfo.InvariantCulture))
        Next
        Return res.ToArray()
    End Function

    ' The calendar dialog as shown (once activated): its month and the red days of that month.
    Private Shared Function RedDays() As String
        Dim f = OpenForm("CalendarDialogForm")
        Dim ym = f.Controls.Find("LBL_YM", True).First()
        For i = 1 To 100
            System.Windows.Forms.Application.DoEvents()
            If ym.Text <> "" Then Exit For
            Thread.Sleep(20)
        Next
        Dim grey = Drawing.Color.FromArgb(224, 224, 224).ToArgb()
        Return ym.Text & ":" & String.Join(",", Enumerable.Range(1, 42).Select(Function(i) f.Controls.Find("LBL_" & i.ToString("D2"), True).First()).
            Where(Function(l) l.ForeColor.ToArgb() = Drawing.Color.Red.ToArgb() AndAlso l.BackColor.ToArgb() <> grey).Select(Function(l) l.Text))
    End Function

    Private Shared c0, u0 As CultureInfo
    Private Shared startMessages As List(Of String)

    ' Starts under ja-JP (the program reads the thread culture), answering the licence form
    ' and any holiday-table message first.
    Private Shared Function StartJa(path As String, ParamArray first As String()) As HostSession
        c0 = Thread.CurrentThread.CurrentCulture : u0 = Thread.CurrentThread.CurrentUICulture
        ResetHolidayLoad()
        Thread.CurrentThread.CurrentCulture = New CultureInfo("ja-JP")
        Thread.CurrentThread.CurrentUICulture = New CultureInfo("ja-JP")
        Using d As New UserDialogs()
            For i = 0 To first.Length - 1 Step 2
                d.Answer(first(i), first(i + 1))
            Next
            d.Answer("LicenseForm", "Cancel").Answer("30", "OK").Answer("EVMtool Start", "OK")
            Dim s = Open(path)
            startMessages = d.Messages
            d.AssertDone()
            Return s
        End Using
    End Function

    Private Shared Sub EndJa()
        If c0 IsNot Nothing Then Thread.CurrentThread.CurrentCulture = c0 : Thread.CurrentThread.CurrentUICulture = u0
        ResetHolidayLoad()
    End Sub

    ' The holiday table is loaded once per process (a shared flag); a real start is a fresh
    ' process, so the flag is cleared around the ja starts.
    Private Shared Sub ResetHolidayLoad()
        For Each asm In AppDomain.CurrentDomain.GetAssemblies().Where(Function(a) a.GetName().Name = "EVMtool_intl")
            Dim t = asm.GetType("EVMtool_intl.SharedCalendarDialogFunction")
            t?.GetField("g_blnInitAboutCalendar", BindingFlags.Static Or BindingFlags.NonPublic).SetValue(Nothing, False)
        Next
    End Sub

End Class
