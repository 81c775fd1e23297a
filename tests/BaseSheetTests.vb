' The base sheet (resources, calendar and report weekday, unit, colours, initialize).
Imports NetOffice.ExcelApi.Enums

Public Class BaseSheetTests

    ''' <summary>
    ''' Text matched against the protection message; the test that edits two locked names queues one
    ''' answer for each refused edit.
    ''' </summary>
    Private Const ProtectedMsg As String = "protected sheet"

    ' Record actual (WBS main menu Button2), answering its confirmation Yes.
    Private Shared Sub Record()
        Using d As New UserDialogs()
            ' The answer is queued before Press so it is in place when the confirmation opens
            ' during the button's handler.
            d.Answer("Record the actual", "Yes")
            Press("MenuOfWbsSheetMainForm", "Button2")
            d.AssertDone()
        End Using
    End Sub

    ' A dialog opened from inside another dialog's answer: its own timer acts once it shows.
    Private Shared Sub Nested(formType As String, act As Action(Of Form))
        ' Polls every 50 ms instead of acting at once, because the inner dialog only exists after
        ' the outer answer's own click has started.
        Dim t As New Timer With {.Interval = 50}
        AddHandler t.Tick, Sub()
                               Dim f = OpenForm(formType)
                               ' Not found yet or still hidden: return and try again on the next
                               ' tick.
                               If f Is Nothing OrElse Not f.Visible Then Return
                               ' The timer is stopped and disposed before act runs, so a tick
                               ' during act cannot find the same form and act on it twice.
                               t.Stop() : t.Dispose()
                               act(f)
                           End Sub
        t.Start()
    End Sub

    Private Shared Function Locked(s As StandIn.Host.HostSession, address As String) As Boolean
        ' Range.Locked comes back as Object, hence CBool; the protection tests read this flag to
        ' follow locks as rows move.
        Return CBool(Sheet(s, "Base").Range(address).Locked)
    End Function

    <Fact>
    Public Sub EditingNamesCompactsTheList()
        Dim s = StartTrial()
        Try
            EnterSampleProject(s)
            Using d As New UserDialogs()
                Assert.True(s.EditCell("Base", 15, 4, "Dev"))
                Assert.True(s.EditCell("Base", 17, 4, "X"))
                Assert.True(s.EditCell("Base", 15, 3, "Carol"))
                Assert.True(s.EditCell("Base", 17, 3, " Carol "))   ' a later duplicate after trimming, below a blank row
                Assert.True(s.EditCell("Base", 18, 3, "Dave"))
                d.AssertDone()
            End Using
            ' Rows 13-18 after compaction: the blank row 16 and the trimmed duplicate at 17 are
            ' removed, so Dave moves up to row 16 and rows 17-18 are empty.
            Assert.Equal({"Alice", "Bob", "Carol", "Dave", Nothing, Nothing},
                         Enumerable.Range(13, 6).Select(Function(r) CStr(Sheet(s, "Base").Cells(r, 3).Value)))
            ' Column D travels with its row: Dev stays beside Carol, and the X beside the removed
            ' duplicate is gone.
            Assert.Equal("Dev", Cell(s, "Base", "D15"))
            Assert.Null(Cell(s, "Base", "D16"))
            Assert.Null(Cell(s, "Base", "D17"))
            ' H12 holds the name count: Alice, Bob, Carol, Dave = 4.
            Assert.Equal(4.0, CDbl(Cell(s, "Base", "H12")))
            ' Two names typed in the window's grid, each with Enter: the window repaints between
            ' Enter's key-down and key-up, and the next name goes one row down.
            s.Select("Base", "C17")
            s.Window.Activate()
            Dim g = s.Window.Controls.OfType(Of DataGridView)().Single()
            g.Focus()
            ' Keys are posted to the focused control, so the grid must really have focus before
            ' any are sent.
            WaitFor(Function() g.Focused)
            For Each name In {"Hana", "Kenji"}
                For Each ch In name
                    PostKey(&H102, AscW(ch))   ' the character (Mono makes one of a key-down too)
                Next
                PostKey(&H100, Keys.Return)
                ' Running idle processing between key-down and key-up lets the repaint happen
                ' mid-keystroke, which is the case under test.
                System.Windows.Forms.Application.RaiseIdle(EventArgs.Empty)
                PostKey(&H101, Keys.Return)
            Next
            ' The first name starts at the selected C17, and each Enter moves one row down, so
            ' Kenji lands in C18.
            Assert.Equal({"Hana", "Kenji"}, {Cell(s, "Base", "C17"), Cell(s, "Base", "C18")})
            ' The count goes from 4 to 6 with the two typed names.
            Assert.Equal(6.0, CDbl(Cell(s, "Base", "H12")))
        Finally
            Finish(s)
        End Try
    End Sub

    <Fact>
    Public Sub AssignedNamesAreLockedWhenBaseIsActivated()
        Dim s = StartSampleProjectAfterSetWbs()
        Try
            s.ActivateSheet("Base")
            Using d As New UserDialogs()
                ' One queued answer for each of the two refused edits below, in order.
                d.Answer(ProtectedMsg, "OK").Answer(ProtectedMsg, "OK")
                Assert.False(s.EditCell("Base", 13, 3, "Zed"))
                Assert.False(s.EditCell("Base", 14, 3, "Zed"))
                ' Row 15 holds no assigned name, so it stays editable after activation.
                Assert.True(s.EditCell("Base", 15, 3, "Carol"))
                d.AssertDone()
            End Using
            Assert.Equal({"Alice", "Bob", "Carol"}, {Cell(s, "Base", "C13"), Cell(s, "Base", "C14"), Cell(s, "Base", "C15")})
        Finally
            Finish(s)
        End Try
    End Sub

    ' Unlock of a name no longer assigned, then moving a locked row up with its flag.
    <Fact>
    Public Sub UnassignedNameIsUnlockedAndLocksMoveWithTheirRows()
        Dim s = StartSampleProjectAfterSetWbs()
        Try
            s.ActivateSheet("Base")
            Assert.True(Locked(s, "C13") AndAlso Locked(s, "C14"))
            Using d As New UserDialogs()
                ' Inside the resource form: select the first listed member (Alice), delete it,
                ' then confirm with OK.
                d.Answer("ResPlanForm", "CmdBtnOK", Sub(f)
                                                         Dim lv = CType(f.Controls.Find("LstBoxRes", True)(0), ListView)
                                                         lv.Items(0).Selected = True
                                                         CType(f.Controls.Find("CmdBtnDelete", True)(0), Button).PerformClick()
                                                     End Sub)
                Assert.True(s.DoubleClick("WBS", 9, 10))   ' Task A: remove Alice
                d.AssertDone()
            End Using
            ' With its only member removed, Task A's member cell K9 is empty.
            Assert.Null(Cell(s, "WBS", "K9"))
            s.ActivateSheet("Base")
            ' Reactivating Base refreshes the locks: Alice is now unassigned and unlocked, while
            ' Bob is still assigned.
            Assert.False(Locked(s, "C13"))
            Assert.True(Locked(s, "C14"))
            ' Clearing a name compacts the list, and the lock flag must move up with Bob rather
            ' than stay on row 14.
            Assert.True(s.EditCell("Base", 13, 3, ""))         ' Alice cleared: Bob moves up, locked
            Assert.Equal("Bob", Cell(s, "Base", "C13"))
            Assert.True(Locked(s, "C13"))
            Assert.Null(Cell(s, "Base", "C14"))
            Assert.False(Locked(s, "C14"))
            ' One name left, so H12 counts 1.
            Assert.Equal(1.0, CDbl(Cell(s, "Base", "H12")))
        Finally
            Finish(s)
        End Try
    End Sub

    <Fact>
    Public Sub CalendarFirstWeekdayFollowsTheSetting()
        Dim s = StartTrial()
        Try
            EnterSampleProject(s)
            ' April 2024 starts on a Monday. With Monday first, the first grid cell is the 1st.
            ' With Sunday first, the grid opens on Sunday 31 March. In both cases the first
            ' weekday's label sits at Left 2.
            For Each c In {New With {.Day = "Mon", .First = "LBL_MON", .Cell1 = "1"}, New With {.Day = "Sun", .First = "LBL_SUN", .Cell1 = "31"}}
                Assert.True(s.EditCell("Base", 4, 3, c.Day))
                Assert.True(s.DoubleClick("WBS", 3, 6))        ' status date 2024-04-10: April 2024
                ' Last visible instance, because an earlier loop's calendar is only hidden, not
                ' closed.
                Dim cal = Application.OpenForms.Cast(Of Form)().Last(Function(f) f.GetType().Name = "CalendarDialogForm" AndAlso f.Visible)
                ' The labels are filled only once the window activates, so reading them earlier
                ' would see empty text.
                WaitFor(Function() cal.Controls.Find("LBL_01", True)(0).Text <> "")   ' the grid is laid out when the window activates
                Assert.Equal(2, cal.Controls.Find(c.First, True)(0).Left)
                Assert.Equal(c.Cell1, cal.Controls.Find("LBL_01", True)(0).Text)
                cal.Hide() : Application.DoEvents()
            Next
        Finally
            Finish(s)
        End Try
    End Sub

    <Fact>
    Public Sub ReportWeekdayRecomputesTheWeeks()
        Dim s = StartSampleProjectAfterSetWbs()
        Try
            Assert.True(s.EditCell("Base", 5, 3, "Wed"))
            SetWbs(s).AssertDone()
            Dim wl = Sheet(s, "Workload")
            ' Wednesday-based weeks over Apr 1-26 make five: 1st Apr 1-2, then Apr 3 onward,
            ' ending Fri Apr 26.
            Assert.Equal({"1st", "5th"}, {CStr(wl.Range("H3").Value), CStr(wl.Range("L3").Value)})
            Assert.Equal({#4/1/2024#, #4/2/2024#, #4/3/2024#, #4/26/2024#},
                         {CDate(wl.Range("H4").Value), CDate(wl.Range("H5").Value), CDate(wl.Range("I4").Value), CDate(wl.Range("L5").Value)})
            ' Working days per week: 2 (Mon-Tue), 5 for a full Wed-Tue week, and 3 for the last
            ' (Wed 24 to Fri 26).
            Assert.Equal({2.0, 5.0, 3.0}, {CDbl(wl.Range("H6").Value), CDbl(wl.Range("I6").Value), CDbl(wl.Range("L6").Value)})
        Finally
            Finish(s)
        End Try
    End Sub

    Private Shared Function AxisTitle(s As StandIn.Host.HostSession) As String
        Dim co = CType(Sheet(s, "Graph").ChartObjects(1), NetOffice.ExcelApi.ChartObject)
        ' The value axis title carries the cost unit, which the unit tests check alongside the
        ' sheet headers.
        Return CType(co.Chart.Axes(XlAxisType.xlValue, XlAxisGroup.xlPrimary), NetOffice.ExcelApi.Axis).AxisTitle.Text
    End Function

    <Fact>
    Public Sub CostUnitRewritesTheHeaders()
        Dim s = StartSampleProjectAfterSetWbs()
        Try
            Assert.EndsWith("(Person-day)", CStr(Cell(s, "WBS", "R4")))
            Assert.True(s.EditCell("Base", 6, 3, "Person-month"))
            Dim r4 = CStr(Cell(s, "WBS", "R4"))
            Assert.EndsWith("(Person-month)", r4)
            ' Exactly one "(" shows the unit was replaced, not appended after the old one.
            Assert.Equal(1, r4.Split("("c).Length - 1)
            Assert.Equal(r4, Cell(s, "Workload", "G3"))
            Assert.EndsWith("(Person-month)", AxisTitle(s))
        Finally
            Finish(s)
        End Try
    End Sub

    ' Report weekday and cost unit after a record: both changes are refused and the cells put back.
    <Fact>
    Public Sub WeekdayAndUnitChangesAreRefusedAfterARecord()
        Dim s = StartSampleProjectAfterSetWbs()
        Try
            Record()
            Using d As New UserDialogs()
                d.Answer("report day cannot be changed", "OK").Answer("workload unit cannot be changed", "OK")
                ' EditCell still reports True: the value is typed, then refused and put back after
                ' the message.
                Assert.True(s.EditCell("Base", 5, 3, "Fri"))
                Assert.True(s.EditCell("Base", 6, 3, "Person-month"))
                d.AssertDone()
            End Using
            Assert.Equal({"Mon", "Person-day"}, {Cell(s, "Base", "C5"), Cell(s, "Base", "C6")})
            Assert.EndsWith("(Person-day)", CStr(Cell(s, "WBS", "R4")))
            Assert.EndsWith("(Person-day)", AxisTitle(s))
            ' The refused weekday leaves Monday weeks in place, so the fourth week (column K)
            ' starts Apr 22.
            SetWbs(s).AssertDone()                             ' weeks still Monday-based: W4 Apr 22
            Assert.Equal(#4/22/2024#, CDate(Cell(s, "Workload", "K4")))
        Finally
            Finish(s)
        End Try
    End Sub

    <Fact>
    Public Sub SwatchColoursAreReadBySetWbsAndTheGantt()
        Dim s = StartSampleProjectAfterSetWbs()
        Try
            ' The fills are set directly on the protected sheet, since protection here still
            ' allows formatting.
            Dim b = Sheet(s, "Base")                     ' the user's fill colour on the swatches (protection allows formatting)
            b.Range("F4").Interior.Color = 65535         ' TL0 yellow
            b.Range("F7").Interior.Color = 16711680      ' holidays blue
            b.Range("F8").Interior.Color = 65280         ' plan bars green
            b.Range("F9").Interior.Color = 255           ' actual bars red
            SetWbs(s).AssertDone()
            Dim w = Sheet(s, "WBS")
            ' F7 and S8 belong to the level 0 project rows, which take the TL0 swatch.
            For Each a In {"F7", "S8"} : Assert.Equal(65535, CInt(w.Range(a).Interior.Color)) : Next
            For Each a In {"T9", "X9", "AE9"} : Assert.Equal(65280, CInt(w.Range(a).Interior.Color)) : Next
            ' Y and Z are Saturday and Sunday (T is Mon Apr 1), so they take the holiday swatch,
            ' even under a bar.
            For Each a In {"Y9", "Z10"} : Assert.Equal(16711680, CInt(w.Range(a).Interior.Color)) : Next
            Assert.Equal(255, CInt(w.Range("T10").Interior.Color))
        Finally
            Finish(s)
        End Try
    End Sub

    <Fact>
    Public Sub InitializeClearsTheWorkbook()
        Dim s = StartSampleProjectAfterSetWbs()
        Try
            Record()
            Using d As New UserDialogs()                       ' Bob joins Task A: a second member block
                d.Answer("ResPlanForm", "CmdBtnOK", Sub(f)
                                                         ' Armed before the Add click below, so its timer is
                                                         ' already polling when ResAddForm appears during
                                                         ' that click.
                                                         Nested("ResAddForm", Sub(a)
                                                                                  ' Picks the first entry; the check below expects
                                                                                  ' that to be Bob.
                                                                                  CType(a.Controls.Find("LstBoxMEM", True)(0), ListBox).SelectedIndex = 0
                                                                                  CType(a.Controls.Find("CmdBtnOK", True)(0), Button).PerformClick()
                                                                              End Sub)
                                                         CType(f.Controls.Find("CmdBtnAdd", True)(0), Button).PerformClick()
                                                     End Sub)
                Assert.True(s.DoubleClick("WBS", 9, 10))
                d.AssertDone()
            End Using
            ' MemNo counts member blocks; Bob's block adds the second, with his name in O9.
            Assert.Equal({2.0, "Bob"}, {CDbl(Cell(s, "WBS", "MemNo")), Cell(s, "WBS", "O9")})
            s.ActivateSheet("Base")
            Using d As New UserDialogs()
                Press("MenuOfBaseSheetForm", "Button1")
                d.AssertDone()
            End Using
            Assert.Equal("WBS", s.ActiveSheet.Name)
            ' Each "Sheet!Cell" must be empty after initialize; the address is the assertion
            ' message, so a failure names it.
            For Each a In {"Base!C13", "Base!C14", "WBS!G9", "WBS!G11", "WBS!K9", "WBS!P7", "WBS!Q7", "WBS!F3", "WBS!T4", "WBS!PreSt",
                           "WBS!V4", "EVM2!D2", "Workload!H3", "Workload!H6", "Graph!C4", "Analysis!D2", "Analysis!G8", "History!D4", "History!B8"}
                Dim p = a.Split("!"c)
                Assert.True(Cell(s, p(0), p(1)) Is Nothing, a)
            Next
            Assert.Equal(0.0, CDbl(Cell(s, "Base", "H12")))
            Assert.Equal("Project name", Cell(s, "WBS", "G7"))
            ' Initialize writes these default values back rather than leaving the cells empty.
            Assert.Equal(8.0, CDbl(Cell(s, "WBS", "WbsEd")))
            Assert.Equal(1.0, CDbl(Cell(s, "WBS", "MemNo")))
            Assert.EndsWith("(Person-day)", CStr(Cell(s, "WBS", "R4")))    ' one member block J:N again
            Assert.Equal(20.0, CDbl(Cell(s, "Graph", "D2")))
            ' Initialize also removed the record, so the report weekday change that was refused
            ' after Record is now accepted.
            Assert.True(s.EditCell("Base", 5, 3, "Tue"))       ' no record any more: accepted
            Assert.Equal("Tue", Cell(s, "Base", "C5"))
        Finally
            Finish(s)
        End Try
    End Sub

End Class
