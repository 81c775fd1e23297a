' The WBS main menu's "Set WBS" button on the sample project and its variants; figures
' hand-computed beforehand or below.
Imports System.Reflection
Imports NetOffice.ExcelApi
Imports StandIn.Host

Public Class SetWbsTests

    Private Const Rebuilt = "have been rebuilt"
    Private Const Red = 255                          ' RGB(255, 0, 0)
    Private Const Yellow = 65535                     ' RGB(255, 255, 0)
    Private Const Grey = 14277081                    ' RGB(217, 217, 217): BarH and finished rows
    Private Const BarP = 13998939                    ' RGB(91, 155, 213)
    Private Const BarA = 3243501                     ' RGB(237, 125, 49)

    ' Writes cells the user fills through the date dialogs (locked cells), as the fixture does.
    Private Shared Sub Put(s As HostSession, sheetName As String, ParamArray pairs As Object())
        Dim ws = Sheet(s, sheetName)
        ws.Unprotect()
        For i = 0 To pairs.Length - 1 Step 2
            ws.Range(CStr(pairs(i))).Value = pairs(i + 1)
        Next
        ws.Protect()
    End Sub

    Private Shared Sub Near(expected As Double, actual As Object)
        Assert.True(actual IsNot Nothing AndAlso Math.Abs(expected - CDbl(actual)) < 0.0006, $"expected {expected}, got {actual}")
    End Sub

    Private Shared Sub Row(s As HostSession, sheetName As String, first As String, ParamArray expected As Object())
        Dim ws = Sheet(s, sheetName)
        Dim r = ws.Range(first).Row, c = ws.Range(first).Column
        For i = 0 To expected.Length - 1
            Dim v = ws.Cells(r, c + i).Value
            If expected(i) Is Nothing Then
                Assert.True(v Is Nothing OrElse CStr(v) = "", $"{sheetName}!{first}+{i} = {v}")
            ElseIf TypeOf expected(i) Is String Then
                Assert.Equal(expected(i), CStr(v))
            ElseIf TypeOf expected(i) Is Date Then
                Assert.Equal(expected(i), CDate(v))
            Else
                Near(CDbl(expected(i)), v)
            End If
        Next
    End Sub

    Private Shared Function Fill(s As HostSession, sheetName As String, address As String) As Integer
        Return CInt(Sheet(s, sheetName).Range(address).Interior.Color)
    End Function

    Private Shared Function FontColor(s As HostSession, sheetName As String, address As String) As Integer
        Return CInt(Sheet(s, sheetName).Range(address).Font.Color)
    End Function

    ' The stand-in keeps a shape's size, kind and line ends as internal data.
    Private Shared Function Internal(o As Object, name As String, ParamArray args As Object()) As Object
        Dim m = o.GetType().GetMember(name, BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public).First()
        If TypeOf m Is FieldInfo Then Return CType(m, FieldInfo).GetValue(o)
        If TypeOf m Is PropertyInfo Then Return CType(m, PropertyInfo).GetValue(o)
        Return CType(m, MethodInfo).Invoke(o, args)
    End Function

    Private Shared Function Left(s As HostSession, address As String) As Double
        Return CDbl(Sheet(s, "WBS").Range(address).Left)
    End Function

    Private Shared Function Top(s As HostSession, address As String) As Double
        Return CDbl(Sheet(s, "WBS").Range(address).Top)
    End Function

    <Fact>
    Public Sub StructureCheckNumbersTasksAndStopsOnError()
        Dim s = StartSampleProjectAfterSetWbs()
        Try
            Row(s, "WBS", "A7", "Y", 0, 0, Nothing, 1, "0", "Project X")
            Row(s, "WBS", "A9", Nothing, 1, 1, Nothing, 2, "1", "Task A")
            Row(s, "WBS", "A11", Nothing, 1, 1, Nothing, 3, "2", "Task B")
            Assert.Equal(13431551, Fill(s, "WBS", "S8"))          ' level 0 = Base TL0 swatch
            Assert.Equal(16247773, Fill(s, "WBS", "F12"))         ' level 1 = TL1 swatch
            ' Task B two levels deeper (the task menu's right arrow twice) and a status date
            ' before the project: the date is clamped, then the structure error stops the run.
            s.Select("WBS", "G11")
            Press("MenuOfWbsSheetTaskForm", "Button6") : Press("MenuOfWbsSheetTaskForm", "Button6")
            Assert.Equal(3, CInt(Sheet(s, "WBS").Range("G11").IndentLevel))
            Put(s, "WBS", "F3", #3/15/2024#)
            Dim d = SetWbs(s, "structure is invalid", "OK")
            d.AssertDone()
            Assert.Equal("ERROR", Cell(s, "WBS", "F11"))
            Assert.Equal(Red, FontColor(s, "WBS", "F11"))
            Assert.Equal(#4/1/2024#, CDate(Cell(s, "WBS", "F3")))
            Assert.Equal(#4/10/2024#, CDate(Cell(s, "Analysis", "D2")))     ' nothing recomputed
            s.Select("WBS", "G11")
            Press("MenuOfWbsSheetTaskForm", "Button5") : Press("MenuOfWbsSheetTaskForm", "Button5")
            Assert.Equal("ERROR", Shown(s, "F11"))
            SetWbs(s).AssertDone()
            Assert.Equal("2", Shown(s, "F11"))                   ' the window shows it after the button
            Assert.Equal("2", Cell(s, "WBS", "F11"))
            Assert.Equal(0, FontColor(s, "WBS", "F11"))
            Assert.Equal(#4/1/2024#, CDate(Cell(s, "Analysis", "D2")))
        Finally
            Finish(s)
        End Try
    End Sub

    <Fact>
    Public Sub DateAndWorkloadChecksMarkCellsAndStop()
        Dim s = StartTrial()
        Try
            EnterSampleProject(s)
            ' Member workloads (8) no longer add up to the task's 10.
            Put(s, "WBS", "N9", 8)
            SetWbs(s, Rebuilt, "OK", "do not add up", "OK").AssertDone()
            Assert.Equal(Red, Fill(s, "WBS", "J9"))
            Put(s, "WBS", "N9", 10, "R10", Nothing)
            ' Progress without actual workload.
            SetWbs(s, "Progress is entered", "OK").AssertDone()
            Assert.Equal(Red, Fill(s, "WBS", "S10"))
            Assert.Equal(16247773, Fill(s, "WBS", "J9"))                 ' last run's mark gone
            ' Finished by the status date with no actual workload.
            Put(s, "WBS", "Q10", #4/9/2024#, "S10", Nothing)
            SetWbs(s, "actual workload of 0", "OK").AssertDone()
            Assert.Equal(Red, Fill(s, "WBS", "R10"))
            ' Task B on a weekend only: no working day (orange), and the tasks now end before the
            ' project, so the question follows; Yes does not lift the first warning.
            Put(s, "WBS", "Q10", Nothing, "R10", 9, "S10", 0.7,
                "P11", #4/13/2024#, "Q11", #4/14/2024#, "L11", #4/13/2024#, "M11", #4/14/2024#)
            Dim d = SetWbs(s, "no working day", "OK", "do not cover the whole project period", "Yes")
            d.AssertDone()
            Assert.Contains("latest task does not end", d.Messages(1))
            Assert.DoesNotContain("earliest task", d.Messages(1))
            Assert.Equal(36095, Fill(s, "WBS", "P11"))                    ' RGB(255, 140, 0)
            Assert.Equal(36095, Fill(s, "WBS", "Q11"))
            Assert.Null(Cell(s, "Analysis", "H8"))                       ' no run got through
            Put(s, "WBS", "P11", #4/15/2024#, "Q11", #4/26/2024#, "L11", #4/15/2024#, "M11", #4/26/2024#)
            SetWbs(s).AssertDone()
            Near(0.8, Cell(s, "WBS", "S9"))
            Near(30, Cell(s, "Analysis", "H8"))
        Finally
            Finish(s)
        End Try
    End Sub

    <Fact>
    Public Sub ProjectCalendarBuildsGanttHeaderAndReportWeeks()
        Dim s = StartSampleProjectAfterSetWbs()
        Try
            Assert.Equal("Apr 2024", Cell(s, "WBS", "T4"))
            Assert.Null(Cell(s, "WBS", "U4"))
            Row(s, "WBS", "T5", "Mo", "Tu", "We", "Th", "Fr", "Sa", "Su", "Mo")
            Row(s, "WBS", "T6", 1, 2, 3, 4, 5, 6, 7, 8)
            Near(26, Cell(s, "WBS", "AS6"))
            Assert.Null(Cell(s, "WBS", "AT6"))
            For Each c In {"Y", "Z", "AF", "AG", "AM", "AN"}
                Near(1, Cell(s, "WBS", c & "3"))
                Assert.Equal(Grey, Fill(s, "WBS", c & "5"))
                Assert.Equal(Grey, Fill(s, "WBS", c & "12"))
                Assert.Equal(Red, FontColor(s, "WBS", c & "6"))
            Next
            Assert.Null(Cell(s, "WBS", "X3"))
            Assert.Equal(0, FontColor(s, "WBS", "X6"))
            Assert.Equal(#4/1/2024#, CDate(Cell(s, "WBS", "A5")))
            Assert.Equal(#4/26/2024#, CDate(Cell(s, "WBS", "A6")))
            ' Report weeks (Mon-based) on EVM1: label, start, end, working days.
            Row(s, "EVM1", "F4", "1st", "2nd", "3rd", "4th", Nothing)
            Row(s, "EVM1", "F5", #4/1/2024#, #4/8/2024#, #4/15/2024#, #4/22/2024#)
            Row(s, "EVM1", "F6", #4/7/2024#, #4/14/2024#, #4/21/2024#, #4/26/2024#)
            Row(s, "EVM1", "F7", 5, 5, 5, 5)
            ' No start date, then a period longer than the sheet holds: refused, calendar kept.
            Assert.True(s.EditCell("WBS", 7, 16, ""))
            SetWbs(s, "Enter the project start and end dates", "OK").AssertDone()
            s.EditCell("WBS", 7, 16, "1/1/2024") : s.EditCell("WBS", 7, 17, "1/1/2070")
            Dim d = SetWbs(s, "cannot be longer than 16328 days", "OK")
            d.AssertDone()
            Near(26, Cell(s, "WBS", "AS6"))
            Assert.Equal(#4/1/2024#, CDate(Cell(s, "WBS", "A5")))
            ' Back to the old period: unchanged, so no rebuild and no message.
            s.EditCell("WBS", 7, 16, "4/1/2024") : s.EditCell("WBS", 7, 17, "4/26/2024")
            SetWbs(s).AssertDone()
            Near(0.2667, Cell(s, "WBS", "S7"))
            ' A one-day project, run again once its calendar is built.
            s.EditCell("WBS", 7, 16, "4/26/2024")
            SetWbs(s, Rebuilt, "OK", "outside the project period", "OK").AssertDone()
            SetWbs(s, "outside the project period", "OK").AssertDone()
        Finally
            Finish(s)
        End Try
    End Sub

    <Fact>
    Public Sub WeeklyEvmValuesAndProgress()
        Dim s = StartSampleProjectAfterSetWbs()
        Try
            ' EVM1 blocks of 3 rows (PV, AC, EV) from row 8, weeks from F: project, Task A, Task B.
            ' Task A ends after the status date but in its week: the weeks after count its full 10.
            Row(s, "EVM1", "F8", 5, 8, 20, 30)
            Row(s, "EVM1", "F9", 5.625, 9, Nothing, Nothing)
            Row(s, "EVM1", "F10", 4.375, 7, Nothing, Nothing)
            Row(s, "EVM1", "B11", 2, "1", "Task A", "PV", 5, 8, Nothing)
            Row(s, "EVM1", "F14", Nothing, Nothing, 10, 20)
            Assert.Null(Cell(s, "EVM1", "F15"))
            Near(0.2667, Cell(s, "WBS", "S7"))
            Near(30, Cell(s, "WBS", "R7"))
            Near(0.8, Cell(s, "WBS", "S9"))
            Near(0, Cell(s, "WBS", "S11"))
            Assert.Equal(#4/1/2024#, CDate(Cell(s, "WBS", "P8")))
            Assert.Null(Cell(s, "WBS", "Q8"))
            Near(9, Cell(s, "WBS", "R8"))
            Near(0.2333, Cell(s, "WBS", "S8"))
            Near(0.7, Cell(s, "WBS", "S10"))
            ' Task A finished (actual end before the status date): progress becomes 100 %,
            ' EV = 10, project actual progress 10 / 30.
            Put(s, "WBS", "Q10", #4/9/2024#)
            SetWbs(s).AssertDone()
            Near(1, Cell(s, "WBS", "S10"))
            Near(10, Cell(s, "EVM1", "G13"))
            Near(0.3333, Cell(s, "WBS", "S8"))
            Assert.Null(Cell(s, "WBS", "Q8"))                            ' Task B not finished
            ' Actual ends after the status date: the weekly actuals stop at the status week, for
            ' Task A (interpolated before it) and for the project once all its tasks have ends.
            Put(s, "WBS", "Q10", #4/22/2024#, "P12", #4/8/2024#, "Q12", #4/9/2024#, "R12", 2)
            SetWbs(s).AssertDone()
            Row(s, "EVM1", "F12", 5.625, 9, Nothing, Nothing)
            Row(s, "EVM1", "F9", 5.625, 11, Nothing, Nothing)
        Finally
            Finish(s)
        End Try
    End Sub

    <Fact>
    Public Sub GanttBars()
        Dim s = StartSampleProjectAfterSetWbs()
        Try
            For Each c In {"T", "X", "AA", "AE"}
                Assert.Equal(BarP, Fill(s, "WBS", c & "9"))              ' Task A plan Apr 1-12
            Next
            For Each c In {"T", "X", "AA", "AC"}
                Assert.Equal(BarA, Fill(s, "WBS", c & "10"))             ' actual to the status date
            Next
            Assert.Equal(Grey, Fill(s, "WBS", "Y9"))                     ' weekends stay shaded
            Assert.Equal(Grey, Fill(s, "WBS", "Z10"))
            Assert.Equal("70%", Cell(s, "WBS", "AD10"))
            Assert.NotEqual(BarA, Fill(s, "WBS", "AD10"))
            For Each c In {"AH", "AL", "AO", "AS"}
                Assert.Equal(BarP, Fill(s, "WBS", c & "11"))             ' Task B Apr 15-26
            Next
            Assert.NotEqual(BarP, Fill(s, "WBS", "AE11"))
            Assert.Null(Cell(s, "WBS", "AD12"))
            ' The project (parent): crisscross pattern in the plan / actual colours.
            Dim w = Sheet(s, "WBS")
            Assert.Equal(16, CInt(w.Range("T7").Interior.Pattern))       ' xlPatternCrissCross
            Assert.Equal(BarP, CInt(w.Range("AS7").Interior.PatternColor))
            Assert.Equal(16, CInt(w.Range("AC8").Interior.Pattern))
            Assert.Equal(BarA, CInt(w.Range("T8").Interior.PatternColor))
            Assert.NotEqual(16, CInt(w.Range("AD8").Interior.Pattern))
            Assert.Equal("23.3%", Cell(s, "WBS", "AD8"))
        Finally
            Finish(s)
        End Try
    End Sub

    <Fact>
    Public Sub ProgressLineWithDelayAndLeadArrows()
        Dim s = StartSampleProjectAfterSetWbs()
        Try
            Dim shapes = Sheet(s, "WBS").Shapes
            ' Delay of 1.0 working day for the project (row 8) and Task A (row 10): PV 8, EV 7,
            ' PV rose 5 -> 8 over Apr 8-10, so EV 7 was planned 1 day before the status date.
            For Each n In {"arrow1", "arrow2"}
                Dim a = shapes(n)
                Assert.Equal("-1.0", CStr(Internal(a.TextFrame, "Text")))
                Assert.Equal(34, CInt(Internal(a, "AutoShapeType")))    ' msoShapeLeftArrow
                Assert.Equal(Left(s, "AD7"), a.Left + CDbl(Internal(a, "Width")), 2)
            Next
            Dim line = shapes("progress_line")
            Dim pts = Function(n As String) CType(Internal(shapes(n), "LinePoints"), Single())
            Assert.Equal(4, CType(Internal(line, "Items"), IList).Count)
            Assert.Equal({CSng(Left(s, "AD7")), CSng(Top(s, "AD7")), CSng(Left(s, "AC7")), CSng(Top(s, "AC8") + 7.5)}, pts("prg_0"))
            Assert.Equal(CSng(Left(s, "AC7")), pts("prg_1")(2))          ' Task A: bent 1 column
            Assert.Equal(CSng(Left(s, "AD7")), pts("prg_2")(2))          ' Task B not started
            Assert.Equal(CSng(Top(s, "AD13")), pts("prg_3")(3))          ' closes at row 12's bottom
            ' Ahead instead: EV 9 > PV 8. Task A: PV reaches 10 at its end, 2 working days after
            ' the status date -> +1.0; project: PV 20 after 7 days -> 7 / 12 * 1 = +0.6.
            Assert.True(s.EditCell("WBS", 10, 19, "0.9"))
            SetWbs(s).AssertDone()
            Assert.Equal("+0.6", CStr(Internal(shapes("arrow1").TextFrame, "Text")))
            Assert.Equal("+1.0", CStr(Internal(shapes("arrow2").TextFrame, "Text")))
            Assert.Equal(33, CInt(Internal(shapes("arrow2"), "AutoShapeType")))    ' right arrow
            Assert.Equal(3, CType(Internal(shapes, "List"), IList).Count)          ' old ones gone
        Finally
            Finish(s)
        End Try
    End Sub

    <Fact>
    Public Sub EvmGraphTableAndChart()
        Dim s = StartSampleProjectAfterSetWbs()
        Try
            Row(s, "Graph", "C4", 1, 2, 3, 4, 5, Nothing)
            Row(s, "Graph", "C5", #4/1/2024#, #4/7/2024#, #4/10/2024#, #4/21/2024#, #4/26/2024#)
            Row(s, "Graph", "C6", 0, 5, 8, 20, 30)
            Row(s, "Graph", "C7", 0, 5.625, 9, Nothing, Nothing)
            Row(s, "Graph", "C8", 0, 4.375, 7, Nothing, Nothing)
            Dim g = Sheet(s, "Graph")
            Assert.Equal("$B$5:$G$5,$B$6:$G$8", CStr(Internal(g.ChartObjects(1).Chart, "Source")))
            Dim chart = g.Shapes(1)
            Assert.Equal(CDbl(g.Range("B20").Top), chart.Top, 2)
            Assert.Equal(CDbl(g.Range("B20").Left), chart.Left, 2)
            Assert.True(s.EditCell("Graph", 2, 4, "12"))
            SetWbs(s).AssertDone()
            Assert.Equal(CDbl(g.Range("B12").Top), chart.Top, 2)
        Finally
            Finish(s)
        End Try
    End Sub

    <Fact>
    Public Sub WorkloadByMemberAndWeek()
        Dim s = StartSampleProjectAfterSetWbs()
        Try
            Row(s, "Workload", "H3", "1st", "2nd", "3rd", "4th", Nothing)
            Row(s, "Workload", "H4", #4/1/2024#, #4/8/2024#, #4/15/2024#, #4/22/2024#)
            Row(s, "Workload", "H6", 5, 5, 5, 5)
            Row(s, "Workload", "B7", Nothing, "1", "Task A", #4/1/2024#, #4/12/2024#, 10, 5, 5, Nothing, Nothing)
            Row(s, "Workload", "B8", "Alice", Nothing, "Total", #4/1/2024#, #4/12/2024#, 10, 5, 5, Nothing, Nothing)
            Row(s, "Workload", "B9", Nothing, "2", "Task B", #4/15/2024#, #4/26/2024#, 20, Nothing, Nothing, 10, 10)
            Row(s, "Workload", "B10", "Bob", Nothing, "Total", #4/15/2024#, #4/26/2024#, 20, Nothing, Nothing, 10, 10)
            Dim wl = Sheet(s, "Workload")
            Assert.Equal("=min(E7:E7)", CStr(wl.Range("E8").Formula))
            Assert.Equal("=if(sum(K9:K9)=0.0,"""",sum(K9:K9))", CStr(wl.Range("K10").Formula))
            Assert.Equal(16777164, Fill(s, "Workload", "B8"))           ' colour index 34
            Assert.Null(Cell(s, "Workload", "B11"))
            ' Each member's task rows form their own group: level 1 collapsed hides them only.
            wl.Outline.ShowLevels(1)
            Assert.Equal({True, False, True, False}, {7, 8, 9, 10}.Select(Function(r) CBool(wl.Rows(r).Hidden)).ToArray())
        Finally
            Finish(s)
        End Try
    End Sub

    <Fact>
    Public Sub AnalysisTable()
        Dim s = StartSampleProjectAfterSetWbs()
        Try
            Assert.Equal(#4/10/2024#, CDate(Cell(s, "Analysis", "D2")))
            ' Project: BAC 30, PV 8, AC 9, EV 7; CV -2, CPI 7/9, SV -1, SPI 7/8, TCPI 23/21, 23/22;
            ' ETC 23, EAC 32, VAC -2, 23/23, 23/24; ETC/CPI 29.57; ETC/(CPI*SPI) 33.80.
            Row(s, "Analysis", "B8", 1, "0", "Project X", #4/1/2024#, #4/26/2024#, 20, 30, 8, 9, 7,
                -2, 0.7778, -1, 0.875, 1.0952, 1.0455, 23, 32, -2, 1, 0.9583, 29.5714, 38.5714, -8.5714)
            Row(s, "Analysis", "AB8", 33.7959, 42.7959)
            For Each c In {"M8", "O8", "P8", "Q8"}
                Assert.Equal(Red, FontColor(s, "Analysis", c))
            Next
            Assert.Equal(0, FontColor(s, "Analysis", "U8"))
            Row(s, "Analysis", "G9", 10, 10, 8, 9, 7, -2, 0.7778, -1, 0.875, 3, 1.5, 3, 12)
            Row(s, "Analysis", "B10", 3, "2", "Task B", #4/15/2024#, #4/26/2024#, 10, 20, Nothing, Nothing, Nothing, Nothing)
            Assert.Null(Cell(s, "Analysis", "AF10"))
            Assert.Null(Cell(s, "Analysis", "B11"))
        Finally
            Finish(s)
        End Try
    End Sub

    ' Rule: status texts. At Apr 17 Task A (plan end Apr 12, EV 7 of PV 10) is late and Task B
    ' (started Apr 15, PV 6 after 3 of its 10 days) has no actuals; once Task A has finished it
    ' is completed (PV = BAC = 10, SV 0, SPI 1), over budget when AC exceeds BAC.
    <Fact>
    Public Sub Rules_AnalysisStatusOfLateIdleAndFinishedTasks()
        Dim s = StartTrial()
        Try
            EnterSampleProject(s)
            Put(s, "WBS", "F3", #4/17/2024#)
            SetWbs(s, Rebuilt, "OK").AssertDone()
            Row(s, "Analysis", "H9", 10, 10, 9, 7, -2, 0.7778, -3, 0.7, "Late", "Late", 3, 12, -2)
            Assert.Equal(Red, FontColor(s, "Analysis", "P9"))
            Assert.Equal(Yellow, Fill(s, "Analysis", "Q9"))
            Assert.Equal(Yellow, Fill(s, "Analysis", "D9"))
            Row(s, "Analysis", "H10", 20, 6, Nothing, Nothing, 0, Nothing, -6, 0, "No actuals", "No actuals", 20, 20, 0, Nothing)
            Assert.Equal(Yellow, Fill(s, "Analysis", "P10"))
            Assert.Equal(Yellow, Fill(s, "Analysis", "D10"))
            Put(s, "WBS", "Q10", #4/12/2024#)
            SetWbs(s).AssertDone()
            Row(s, "Analysis", "H9", 10, 10, 9, 10, 1, 1.1111, 0, 1, "Completed", "Completed", Nothing)
            Assert.Equal(Grey, Fill(s, "Analysis", "D9"))
            Assert.Equal(Grey, Fill(s, "Analysis", "AF9"))
            Put(s, "WBS", "R10", 11)
            SetWbs(s).AssertDone()
            Row(s, "Analysis", "L9", -1, 0.9091)
            Assert.Equal("Over budget", Cell(s, "Analysis", "P9"))
            Assert.Equal(Yellow, Fill(s, "Analysis", "P9"))
        Finally
            Finish(s)
        End Try
    End Sub

    ' Rule: a status date in the first week interpolates from the task start (Apr 1-3: 3 of
    ' Task A's 5 first-week days -> PV 3); later weeks keep the plan; actuals stay in week 1.
    <Fact>
    Public Sub Rules_StatusDateInFirstWeekInterpolatesFromTaskStart()
        Dim s = StartTrial()
        Try
            EnterSampleProject(s)
            Put(s, "WBS", "F3", #4/3/2024#)
            SetWbs(s, Rebuilt, "OK").AssertDone()
            Row(s, "EVM1", "F11", 3, 10, Nothing)
            Row(s, "EVM1", "F12", 9, Nothing)
            Row(s, "EVM1", "F13", 7, Nothing)
            Row(s, "EVM1", "F8", 3, 10, 20, 30)
            Near(0.3, Cell(s, "WBS", "S9"))
            Near(0.1, Cell(s, "WBS", "S7"))
            Near(0.2333, Cell(s, "WBS", "S8"))
            Row(s, "Analysis", "I8", 3, 9, 7)
        Finally
            Finish(s)
        End Try
    End Sub

    ' Rule: parents roll up their children. A "Phase" (level 1, no dates of its own) holds Task A
    ' and Task B (level 2): numbers 1, 1.1, 1.2, its member cells are cleared, and its dates and
    ' figures equal the sample project's project row.
    <Fact>
    Public Sub Rules_ParentRollsUpChildren()
        Dim s = StartTrial()
        Try
            EnterSampleProject(s)
            Dim w = Sheet(s, "WBS")
            w.Unprotect()
            w.Range("A11:S12").Copy(w.Range("A13")) : w.Range("A9:S10").Copy(w.Range("A11"))
            w.Range("G9").Value = "Phase" : w.Range("P9:Q9").ClearContents()
            w.Range("G11").IndentLevel = 2 : w.Range("G13").IndentLevel = 2
            w.Protect()
            SetWbs(s, Rebuilt, "OK").AssertDone()
            Row(s, "WBS", "A9", "Y", 1, 1, Nothing, 2, "1", "Phase", Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, "Plan",
                #4/1/2024#, #4/26/2024#, 30, 0.2667)
            Row(s, "WBS", "A10", Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, "Actual",
                #4/1/2024#, Nothing, 9, 0.2333)
            Row(s, "WBS", "A11", Nothing, 2, 2, Nothing, 3, "1.1", "Task A")
            Row(s, "WBS", "A13", Nothing, 2, 2, Nothing, 4, "1.2", "Task B")
            Row(s, "EVM1", "F11", 5, 8, 20, 30)
            Row(s, "EVM1", "F12", 5.625, 9, Nothing)
            Row(s, "EVM1", "F13", 4.375, 7, Nothing)
            Row(s, "EVM1", "F8", 5, 8, 20, 30)
            Near(30, Cell(s, "WBS", "R7"))
            Row(s, "Analysis", "H9", 30, 8, 9, 7)
        Finally
            Finish(s)
        End Try
    End Sub

    ' Rule: a task ending after the project is refused: red end date, the message names the
    ' task span, nothing is computed.
    <Fact>
    Public Sub Rules_TaskOutsideProjectIsRefused()
        Dim s = StartTrial()
        Try
            EnterSampleProject(s)
            Put(s, "WBS", "Q11", #4/30/2024#, "M11", #4/30/2024#)
            Dim d = SetWbs(s, Rebuilt, "OK", "outside the project period", "OK")
            d.AssertDone()
            Assert.Contains("range from 4/1/2024 to 4/30/2024.", d.Messages(1))
            Assert.Equal(Red, Fill(s, "WBS", "Q11"))
            Assert.NotEqual(Red, Fill(s, "WBS", "P11"))
            Assert.Null(Cell(s, "Analysis", "H8"))
            Assert.Null(Cell(s, "WBS", "S9"))
        Finally
            Finish(s)
        End Try
    End Sub

    ' Rule: tasks that do not span the project ask Yes/No; No stops after the calendar rebuild,
    ' Yes runs through with the longer period.
    <Fact>
    Public Sub Rules_TasksNotSpanningProjectAskFirst()
        Dim s = StartSampleProjectAfterSetWbs()
        Try
            Assert.True(s.EditCell("WBS", 7, 17, "4/30/2024"))
            Dim d = SetWbs(s, Rebuilt, "OK", "do not cover the whole project period", "No")
            d.AssertDone()
            Assert.Contains("latest task does not end", d.Messages(1))
            Near(30, Cell(s, "WBS", "AW6"))                               ' calendar rebuilt
            Assert.Equal(#4/26/2024#, CDate(Cell(s, "Analysis", "F8")))   ' nothing else
            Assert.Null(Cell(s, "Graph", "H4"))
            SetWbs(s, "do not cover the whole project period", "Yes").AssertDone()
            Row(s, "Analysis", "F8", #4/30/2024#, 22, 30)
            Row(s, "Graph", "C4", 1, 2, 3, 4, 5, 6)
            Near(30, Cell(s, "EVM1", "J8"))
        Finally
            Finish(s)
        End Try
    End Sub

End Class
