' Editing the WBS by hand, the calendar and resource dialogs, task levels, the level filter,
' the right-click menu and the holiday marks of the Gantt header.
Imports System.Drawing
Imports System.Reflection
Imports NetOffice.ExcelApi

Public Class WbsEditTests

    Private Shared ReadOnly Picked As Color = Color.FromArgb(51, 204, 255)

    ' Saved and opened again: the start-up prepares the input cells of the tasks and the Gantt header.
    Private Shared Function Reopened(s As StandIn.Host.HostSession) As StandIn.Host.HostSession
        Dim path = s.Workbook.FullName
        Finish(s, "Yes")
        Return StartTrial(path)
    End Function

    Private Shared Function Ctl(Of T As Control)(f As Control, name As String) As T
        Return CType(f.Controls.Find(name, True).First(), T)
    End Function

    ' The user's key presses on the active form f (PostKey); and mouse click or double-click on a control.
    Private Shared Sub Hit(f As Form, ParamArray ks As Keys())
        Assert.Same(f, Form.ActiveForm)
        For Each k In ks
            PostKey(&H100, k)
        Next
    End Sub

    Private Shared Sub Click(c As Control, Optional twice As Boolean = False)
        CallPrivate(c, If(twice, "OnDoubleClick", "OnClick"), EventArgs.Empty)
    End Sub

    ' Runs act on the modal form of that type which open() shows, from a timer of its own: Mono's
    ' timers do not re-enter, so every nested dialog level needs its own (UserDialogs likewise).
    Private Shared Sub OnModal(formType As String, act As Action(Of Form), open As Action)
        Dim err As Exception = Nothing
        Dim seen = False
        Dim waited = 0, active = 0
        Using t As New Timer With {.Interval = 50}
            AddHandler t.Tick, Sub()
                                   Dim f = System.Windows.Forms.Application.OpenForms.Cast(Of Form)().LastOrDefault(Function(x) x.Modal AndAlso x.Visible AndAlso x.GetType().Name = formType)
                                   If f Is Nothing Then Return
                                   waited += 1
                                   If Form.ActiveForm IsNot f Then active = 0 Else active += 1
                                   If active < 3 AndAlso waited < 60 Then Return
                                   t.Stop()
                                   seen = True
                                   Try
                                       act(f)
                                   Catch ex As Exception
                                       err = ex
                                   End Try
                                   If Not f.IsDisposed AndAlso f.Visible Then f.DialogResult = DialogResult.Cancel
                               End Sub
            t.Start()
            open()
        End Using
        If err IsNot Nothing Then Runtime.ExceptionServices.ExceptionDispatchInfo.Capture(err).Throw()
        Assert.True(seen, formType & " was not shown")
    End Sub

    ' Runs act while the dialogs it opens are answered (match, button pairs); their texts.
    Private Shared Function Answering(act As Action, ParamArray answers As String()) As List(Of String)
        Using d As New UserDialogs()
            For i = 0 To answers.Length - 1 Step 2
                d.Answer(answers(i), answers(i + 1))
            Next
            act()
            d.AssertDone()
            Return d.Messages
        End Using
    End Function

    ' A button of a shown dialog pressed, or text put into one of its boxes.
    Private Shared Function PressIn(f As Form, button As String, ParamArray answers As String()) As List(Of String)
        Return Answering(Sub() Ctl(Of Button)(f, button).PerformClick(), answers)
    End Function

    Private Shared Sub Typed(tb As TextBox, text As String, ParamArray answers As String())
        Answering(Sub() tb.Text = text, answers)
    End Sub

    ' Right-click on a WBS cell and a choice from the menu it shows (item 1 insert ... 5 paste).
    Friend Shared Sub Menu(s As StandIn.Host.HostSession, row As Integer, col As Integer, item As Integer, ParamArray answers As String())
        Answering(Sub()
                      Assert.True(s.RightClick("WBS", row, col))
                      Dim strips = CType(GetType(ToolStripManager).GetField("toolstrips", BindingFlags.NonPublic Or BindingFlags.Static).GetValue(Nothing), IEnumerable)
                      Dim strip = strips.Cast(Of WeakReference)().Select(Function(w) TryCast(w.Target, ContextMenuStrip)).Last(Function(m) m IsNot Nothing AndAlso m.Visible)
                      CType(strip.Items("CBMenuItem" & item), ToolStripMenuItem).PerformClick()
                  End Sub, answers)
    End Sub

    ' Change on list row `index`: the edit dialog filled by fill, then its OK.
    Private Shared Sub Edit(f As Form, index As Integer, fill As Action(Of Form))
        Dim list = Ctl(Of ListView)(f, "LstBoxRes")
        For Each it As ListViewItem In list.Items
            it.Selected = (it.Index = index)
        Next
        OnModal("ResEditForm", Sub(e)
                                   fill(e)
                                   PressIn(e, "CmdBtnOK")
                               End Sub, Sub() Ctl(Of Button)(f, "CmdBtnChange").PerformClick())
    End Sub

    Private Shared Function V(s As StandIn.Host.HostSession, address As String) As Object
        Return Cell(s, "WBS", address)
    End Function

    ' Double-click on a WBS date cell: the calendar once the window manager has activated it (a
    ' shown one again: once its Activated handler has read the cell).
    Private Shared Function Calendar(s As StandIn.Host.HostSession, row As Integer, col As Integer, Optional cal As Form = Nothing, Optional message As String = Nothing) As Form
        Dim fired = False
        Dim h As EventHandler = Sub(o, e) fired = True
        If cal IsNot Nothing Then AddHandler cal.Activated, h
        ' The click on the sheet brings the workbook window to the front first.
        s.Window.Activate()
        WaitFor(Function() Form.ActiveForm Is s.Window)
        ' The grid's mouse messages of a double-click: the handler's Cancel leaves no edit and no box.
        Dim g = s.Window.Controls.OfType(Of DataGridView)().Single()
        Dim c = GridCell(s, Sheet(s, "WBS").Cells(row, col).Address.Replace("$", ""))
        Dim r = g.GetCellDisplayRectangle(c.ColumnIndex, c.RowIndex, False)
        Dim f As Form = Nothing
        Using d As New UserDialogs()
            If message IsNot Nothing Then d.Answer(message, "OK")
            For Each clicks In {1, 2}
                Dim m As New MouseEventArgs(MouseButtons.Left, clicks, r.X + 4, r.Y + 4, 0)
                CallPrivate(g, "OnMouseDown", m)
                If clicks = 2 Then CallPrivate(g, "OnMouseDoubleClick", m)
                CallPrivate(g, "OnMouseUp", m)
            Next
            f = If(cal, OpenForm("CalendarDialogForm"))
            WaitFor(Function() If(cal Is Nothing, Form.ActiveForm Is f, fired))
            d.AssertDone()
        End Using
        Assert.False(s.Window.IsEditing)
        If cal IsNot Nothing Then RemoveHandler cal.Activated, h
        Return f
    End Function

    ' The day label highlighted in the calendar, and its month caption.
    Private Shared Function PickedDay(cal As Form) As String
        Return Enumerable.Range(1, 42).Select(Function(i) Ctl(Of Label)(cal, "LBL_" & i.ToString("D2"))).Single(Function(l) l.BackColor.ToArgb() = Picked.ToArgb()).Text & " " & Ctl(Of Label)(cal, "LBL_YM").Text
    End Function

    <Fact>
    Public Sub TypedWbsDataIsValidatedAndLockedCellsRefused()
        Dim s = Reopened(StartSampleProjectAfterSetWbs())
        Try
            Using d As New UserDialogs()
                d.Answer("Enter a workload of 0 or more.", "Cancel").Answer("Enter a progress between 0 and 1", "Cancel").Answer("protected sheet", "OK")
                Assert.True(s.EditCell("WBS", 9, 7, "Task A1"))
                Assert.True(s.EditCell("WBS", 13, 7, "Task C"))     ' below the last block
                Assert.True(s.EditCell("WBS", 9, 18, "12"))
                Assert.True(s.EditCell("WBS", 10, 19, "0.5"))
                Assert.False(s.EditCell("WBS", 9, 18, "-1"))
                Assert.False(s.EditCell("WBS", 10, 19, "1.5"))
                Assert.False(s.EditCell("WBS", 9, 16, "4/2/2024"))
                d.AssertDone()
                Assert.Equal("Invalid value", d.Seen(0).Caption)
            End Using
            Assert.Equal({"Task A1", 12.0, 0.5, #4/1/2024#}, {V(s, "G9"), V(s, "R9"), V(s, "S10"), V(s, "P9")})
        Finally
            Finish(s)
        End Try
    End Sub

    <Fact>
    Public Sub DoubleClickOnDateCellsPicksWithTheCalendar()
        Dim s = StartSampleProjectAfterSetWbs()
        Try
            ' The same calendar shown modally for a member's date, before and after the cells' use.
            Dim memberDate = Sub(box As String, ks As Keys(), answers As String()) OnModal("ResPlanForm", Sub(f) Edit(f, 0, Sub(e) OnModal("CalendarDialogForm", Sub(c)
                                                                                                                     Assert.True(c.Enabled)
                                                                                                                     Answering(Sub() Hit(c, ks), answers)
                                                                                                                     Assert.False(c.Visible)
                                                                                                                 End Sub, Sub() Click(Ctl(Of TextBox)(e, box), True))),
                                             Sub() Assert.True(s.DoubleClick("WBS", 9, 10)))
            memberDate("TxtBoxRStart", {Keys.Enter}, {})
            Dim cal = Calendar(s, 3, 6)
            Assert.True(cal.Visible AndAlso cal.ContainsFocus)
            ' Without the holiday table (en-US) the day shortcuts have no dates and are not offered.
            Assert.False({"LBL_43", "LBL_44", "LBL_45"}.Any(Function(n) Ctl(Of Label)(cal, n).Visible))
            Assert.Equal("Status date", cal.Text)
            Assert.Equal("10 Apr 2024", PickedDay(cal))
            Assert.Equal({Color.FromArgb(221, 255, 221).ToArgb(), Color.FromArgb(255, 221, 255).ToArgb()}, {Ctl(Of Label)(cal, "LBL_07").BackColor.ToArgb(), Ctl(Of Label)(cal, "LBL_08").BackColor.ToArgb()})
            Hit(cal, Keys.Right, Keys.Right, Keys.Enter)
            Assert.False(cal.Visible)
            Assert.Equal(#4/12/2024#, V(s, "F3"))

            ' F12 a year on; Esc leaves the cell as it was.
            Calendar(s, 3, 6, cal)
            Hit(cal, Keys.F12)
            Assert.Equal("1 Apr 2025", PickedDay(cal))
            Hit(cal, Keys.Escape)
            Assert.False(cal.Visible)
            Assert.Equal(#4/12/2024#, V(s, "F3"))

            ' A task's planned end with the mouse: next month, then a day.
            Calendar(s, 11, 17, cal)
            Assert.Equal("Planned end date", cal.Text)
            Click(Ctl(Of Label)(cal, "LBL_NEXT"))
            Assert.Equal("1 May 2024", PickedDay(cal))
            Click(Ctl(Of Label)(cal, "LBL_06"))
            Assert.Equal(#5/3/2024#, V(s, "Q11"))
            memberDate("TxtBoxRStart", {Keys.Escape}, {})

            ' A member's end after the task's, taken back to the task's end on Yes: the cell's
            ' calendar then shows the cell's date again, and a click writes the clicked day.
            memberDate("TxtBoxREnd", {Keys.Right, Keys.Enter}, {"later than the task's end", "Yes"})
            Assert.Equal(#4/12/2024#, V(s, "M9"))
            Calendar(s, 3, 6, cal)
            Assert.Equal("12 Apr 2024", PickedDay(cal))
            Click(Ctl(Of Label)(cal, "LBL_04"))
            Assert.Equal(#4/3/2024#, V(s, "F3"))
        Finally
            Finish(s)
        End Try
    End Sub

    ' Shown first (a new session) for a date before 1947: the range message, then today.
    <Fact>
    Public Sub CalendarFirstShownForADateBefore1947()
        Dim s = StartTrial()
        Try
            Dim w = Sheet(s, "WBS")
            w.Unprotect() : w.Range("F3").Value = #1/1/1940# : w.Protect()
            Assert.Equal(Date.Today.ToString("d MMM yyyy"), PickedDay(Calendar(s, 3, 6, message:="Only dates from 1947")))
        Finally
            Finish(s)
        End Try
    End Sub

    <Fact>
    Public Sub CalendarYearMonthListsAndRangeCheck()
        Dim s = StartSampleProjectAfterSetWbs()
        Try
            Dim cal = Calendar(s, 3, 6)
            Click(Ctl(Of Label)(cal, "LBL_YEAR"))
            Dim years = Ctl(Of ComboBox)(cal, "CBO_YEAR")
            Assert.True(years.Visible)
            Dim last = Math.Min(2034, Date.Today.Year + 3)
            Assert.Equal(Enumerable.Range(2014, last - 2013).Select(Function(y) CStr(y)), years.Items.Cast(Of String)())
            years.SelectedItem = "2020"
            Assert.Equal("1 Apr 2020", PickedDay(cal))
            ' A month picked in its list (which takes the keyboard), then keys.
            Click(Ctl(Of Label)(cal, "LBL_MONTH"))
            Dim months = Ctl(Of ComboBox)(cal, "CBO_MONTH")
            months.Focus()
            months.SelectedItem = "Feb"
            Assert.Equal("1 Feb 2020", PickedDay(cal))
            Hit(cal, Keys.Right)
            Assert.Equal("2 Feb 2020", PickedDay(cal))
            Hit(cal, Keys.End, Keys.Enter)
            Assert.Equal(#2/29/2020#, V(s, "F3"))

            ' Beyond December of this year + 3 the view stays with the range message.
            Calendar(s, 3, 6, cal)
            Using d As New UserDialogs()
                d.Answer("Only dates from 1947", "OK")
                For i = 2020 To Date.Today.Year + 3
                    Hit(cal, Keys.F12)
                Next
                d.AssertDone()
            End Using
            Assert.Equal("1 Feb " & (Date.Today.Year + 3), PickedDay(cal))
            Assert.Equal(#2/29/2020#, V(s, "F3"))
        Finally
            Finish(s)
        End Try
    End Sub

    <Fact>
    Public Sub ResourcePlanDialogAssignsMembers()
        Dim s = StartSampleProjectAfterSetWbs()
        Try
            OnModal("ResPlanForm",
                Sub(f)
                    Assert.Equal({"1", "Task A", "4/1/2024", "4/12/2024", "10.0"}, {"TxtBoxWBSNO", "TxtBoxTASK", "TxtBoxSTART", "TxtBoxEND", "TxtBoxWL"}.Select(Function(n) Ctl(Of TextBox)(f, n).Text))
                    Dim list = Ctl(Of ListView)(f, "LstBoxRes")
                    Assert.Equal({"Alice", "4/1/2024", "4/12/2024", "10.0"}, list.Items(0).SubItems.Cast(Of ListViewItem.ListViewSubItem)().Select(Function(x) x.Text))
                    OnModal("ResAddForm", Sub(a)
                                              Dim lb = Ctl(Of ListBox)(a, "LstBoxMEM")
                                              Assert.Equal({"Bob"}, lb.Items.Cast(Of String)())
                                              lb.SetSelected(0, True)
                                              PressIn(a, "CmdBtnOK")
                                          End Sub, Sub() Ctl(Of Button)(f, "CmdBtnAdd").PerformClick())
                    Assert.Equal({"Bob", "4/1/2024", "4/12/2024", "0.0"}, list.Items(1).SubItems.Cast(Of ListViewItem.ListViewSubItem)().Select(Function(x) x.Text))
                    Edit(f, 0, Sub(e) Ctl(Of TextBox)(e, "TxtBoxRWL").Text = "6")
                    ' Bob's end picked with the text box's calendar: two days back from 4/12.
                    Edit(f, 1, Sub(e)
                                   Ctl(Of TextBox)(e, "TxtBoxRWL").Text = "4"
                                   OnModal("CalendarDialogForm", Sub(c)
                                                                     Assert.Equal("Member end date", c.Text)
                                                                     Hit(c, Keys.Left, Keys.Left, Keys.Enter)
                                                                 End Sub, Sub() Click(Ctl(Of TextBox)(e, "TxtBoxREnd"), True))
                                   Assert.Equal("4/10/2024", Ctl(Of TextBox)(e, "TxtBoxREnd").Text)
                               End Sub)
                    PressIn(f, "CmdBtnOK")
                End Sub,
                Sub() Assert.True(s.DoubleClick("WBS", 9, 10)))
            Assert.Equal({2.0, "Alice", #4/1/2024#, #4/12/2024#, 6.0, "Bob", #4/1/2024#, #4/10/2024#, 4.0},
                         {"J9", "K9", "L9", "M9", "N9", "O9", "P9", "Q9", "R9"}.Select(Function(a) V(s, a)))
            Assert.Equal({"Member 2", 2.0, "Plan", #4/1/2024#, #4/12/2024#, 10.0}, {"O4", "A4", "S9", "T9", "U9", "V9"}.Select(Function(a) V(s, a)))
        Finally
            Finish(s)
        End Try
    End Sub

    <Fact>
    Public Sub ResourceDialogsRefuseBadEntries()
        Dim s = StartSampleProjectAfterSetWbs()
        Try
            Dim bs = Sheet(s, "Base")
            bs.Unprotect()
            For i = 3 To 11
                bs.Cells(12 + i, 3).Value = "M" & i
            Next
            bs.Protect()
            Answering(Sub() Assert.True(s.DoubleClick("WBS", 7, 10)), "calculated from its subtasks", "OK")
            OnModal("ResPlanForm",
                Sub(f)
                    Dim list = Ctl(Of ListView)(f, "LstBoxRes")
                    ' Ten more members than the limit allows: refused as a whole, the dialog stays.
                    OnModal("ResAddForm", Sub(a)
                                              Dim lb = Ctl(Of ListBox)(a, "LstBoxMEM")
                                              For i = 0 To 9
                                                  lb.SetSelected(i, True)
                                              Next
                                              Assert.Equal("A task can have at most 10 members." & vbCrLf & "Select fewer members.", PressIn(a, "CmdBtnOK", "at most 10", "OK").Single())
                                              Assert.True(a.Visible)
                                              For i = 2 To 9
                                                  lb.SetSelected(i, False)
                                              Next
                                              PressIn(a, "CmdBtnOK")
                                          End Sub, Sub() Ctl(Of Button)(f, "CmdBtnAdd").PerformClick())
                    Assert.Equal({"Alice", "Bob", "M3"}, list.Items.Cast(Of ListViewItem)().Select(Function(x) x.Text))
                    ' Member workloads must add up to the task's.
                    Edit(f, 0, Sub(e) Ctl(Of TextBox)(e, "TxtBoxRWL").Text = "6")
                    PressIn(f, "CmdBtnOK", "must add up", "OK")
                    Assert.True(f.Visible)
                    ' Dates: a start before the task's is replaced on Yes, an end before the start is
                    ' refused on OK, a later end is kept on No.
                    Edit(f, 0, Sub(e)
                                   Dim st = Ctl(Of TextBox)(e, "TxtBoxRStart"), ed = Ctl(Of TextBox)(e, "TxtBoxREnd")
                                   Typed(st, "3/29/2024", "earlier than the task's start", "Yes")
                                   Assert.Equal("4/1/2024", st.Text)
                                   Typed(ed, "3/30/2024", "end date is earlier", "OK")
                                   PressIn(e, "CmdBtnOK", "end date is earlier", "OK")
                                   Assert.True(e.Visible)
                                   Typed(ed, "4/15/2024", "later than the task's end", "No")
                                   Assert.Equal("4/15/2024", ed.Text)
                                   ' An empty workload is refused like an unparsable date.
                                   Ctl(Of TextBox)(e, "TxtBoxRWL").Text = ""
                                   PressIn(e, "CmdBtnOK")
                                   Assert.True(e.Visible)
                                   Ctl(Of TextBox)(e, "TxtBoxRWL").Text = "9.7"
                               End Sub)
                    ' 9.7 + 0.1 + 0.2 is the task's 10 although its binary sum is not.
                    Edit(f, 1, Sub(e) Ctl(Of TextBox)(e, "TxtBoxRWL").Text = "0.1")
                    Edit(f, 2, Sub(e) Ctl(Of TextBox)(e, "TxtBoxRWL").Text = "0.2")
                    PressIn(f, "CmdBtnOK", "adjusted to the members' dates", "OK")
                End Sub,
                Sub() s.DoubleClick("WBS", 9, 10))
            Assert.Equal({3.0, "Alice", #4/1/2024#, #4/15/2024#, 9.7, "M3", #4/15/2024#, 3.0}, {"J9", "K9", "L9", "M9", "N9", "S9", "Y9", "A4"}.Select(Function(a) V(s, a)))
            ' Set WBS takes that sum as the task's workload too: no mismatch, J9 not red.
            SetWbs(s).AssertDone()
            Assert.NotEqual(255, CInt(Sheet(s, "WBS").Range("J9").Interior.Color))
            ' Deleting a member: with two left, the unused third block goes from the sheet.
            OnModal("ResPlanForm", Sub(f)
                                       Ctl(Of ListView)(f, "LstBoxRes").Items(2).Selected = True
                                       PressIn(f, "CmdBtnDelete")
                                       Edit(f, 1, Sub(e) Ctl(Of TextBox)(e, "TxtBoxRWL").Text = "0.3")
                                       PressIn(f, "CmdBtnOK")
                                   End Sub, Sub() s.DoubleClick("WBS", 9, 10))
            Assert.Equal({2.0, "Bob", "Plan", #4/15/2024#, 2.0}, {"J9", "O9", "S9", "U9", "A4"}.Select(Function(a) V(s, a)))
            ' Cancel keeps the task as it was.
            OnModal("ResPlanForm", Sub(f)
                                       Ctl(Of ListView)(f, "LstBoxRes").Items(0).Selected = True
                                       PressIn(f, "CmdBtnDelete")
                                       PressIn(f, "CmdBtnCancel")
                                   End Sub, Sub() s.DoubleClick("WBS", 11, 10))
            Assert.Equal({1.0, "Bob"}, {"J11", "K11"}.Select(Function(a) V(s, a)))
        Finally
            Finish(s)
        End Try
    End Sub

    <Fact>
    Public Sub IndentAndOutdentChangeTaskLevels()
        Dim s = StartSampleProjectAfterSetWbs()
        Try
            Dim w = Sheet(s, "WBS")
            s.Select("WBS", "G11")
            Press("MenuOfWbsSheetTaskForm", "Button6")
            Assert.Equal(2, CInt(w.Range("G11").IndentLevel))
            ' Over two blocks: the first row of each, never below level 1.
            s.Select("WBS", "G9:G12")
            Press("MenuOfWbsSheetTaskForm", "Button5")
            Assert.Equal({1, 1}, {CInt(w.Range("G9").IndentLevel), CInt(w.Range("G11").IndentLevel)})
            s.Select("WBS", "G11:G12")
            Press("MenuOfWbsSheetTaskForm", "Button6")
            s.Select("WBS", "G7")
            Press("MenuOfWbsSheetTaskForm", "Button6")
            Assert.Equal({0, 1, 2}, {CInt(w.Range("G7").IndentLevel), CInt(w.Range("G9").IndentLevel), CInt(w.Range("G11").IndentLevel)})
            SetWbs(s, "cover the whole project period", "Yes").AssertDone()
            Assert.Equal({"Y", 2.0, "1.1"}, {V(s, "A9"), V(s, "B11"), V(s, "F11")})
        Finally
            Finish(s)
        End Try
    End Sub

    <Fact>
    Public Sub LevelFilterHidesAndShowsTaskBlocks()
        Dim s = StartSampleProjectAfterSetWbs()
        Try
            Dim w = Sheet(s, "WBS")
            Dim shown = Function() Enumerable.Range(7, 6).Where(Function(r) Not CBool(w.Rows(r).Hidden)).ToArray()
            s.Select("WBS", "G11")
            Press("MenuOfWbsSheetTaskForm", "Button6")
            SetWbs(s, "cover the whole project period", "Yes")
            s.Select("WBS", "R11")
            Choose("MenuOfWbsSheetTaskForm", "ComboBoxWbs", 3)
            Assert.Equal({7, 8, 9, 10}, shown())
            Assert.Equal({3.0, "$G$7"}, {V(s, "G6"), CType(s.Workbook.Application.Selection, Range).Address})
            Choose("MenuOfWbsSheetTaskForm", "ComboBoxWbs", 4)
            Assert.Equal({7, 8, 9, 10, 11, 12}, shown())
            Choose("MenuOfWbsSheetTaskForm", "ComboBoxWbs", 3)
            Choose("MenuOfWbsSheetTaskForm", "ComboBoxWbs", 0)
            Assert.Equal({7, 8, 9, 10, 11, 12}, shown())
            Assert.Equal(0.0, V(s, "G6"))
            ' Needing attention: a task without planned workload.
            Assert.True(s.EditCell("WBS", 11, 18, ""))
            Choose("MenuOfWbsSheetTaskForm", "ComboBoxWbs", 1)
            Assert.Equal({11, 12}, shown())
        Finally
            Finish(s)
        End Try
    End Sub

    <Fact>
    Public Sub InsertBlankOrCopiedBlocks()
        Dim s = StartSampleProjectAfterSetWbs()
        Try
            ' One selected row is rounded up to a whole block.
            s.Select("WBS", "G11")
            Menu(s, 11, 7, 1)
            Assert.Equal({Nothing, Nothing, "Plan", "Actual", "Task B", 14.0}, {V(s, "G11"), V(s, "R11"), V(s, "O11"), V(s, "O12"), V(s, "G13"), V(s, "A3")})
            s.Select("WBS", "G9:G10")
            Menu(s, 9, 7, 4)
            s.Select("WBS", "G11")
            Menu(s, 11, 7, 1)
            Assert.Equal({"Task A", Nothing, Nothing, Nothing, Nothing, Nothing, "Task B", 16.0}, {"G11", "F11", "J11", "K11", "P11", "R11", "G15", "A3"}.Select(Function(a) V(s, a)))
            ' A copy that is not whole task rows of the WBS is refused.
            Sheet(s, "Base").Range("C13").Copy()
            Menu(s, 11, 7, 1, "Copy whole task rows", "OK")
            Sheet(s, "WBS").Range("G7").Copy()
            Menu(s, 11, 7, 1, "Copy whole task rows", "OK")
            Sheet(s, "WBS").Columns(7).Copy()
            Menu(s, 11, 7, 1, "Copy whole task rows", "OK")
            Assert.Equal(16.0, V(s, "A3"))
            ' Whole sheet rows copied; three copied rows are rounded up to whole blocks.
            s.Select("WBS", "9:10")
            Menu(s, 9, 7, 4)
            s.Select("WBS", "G11")
            Menu(s, 11, 7, 1)
            Sheet(s, "WBS").Range("G9:G11").Copy()
            Menu(s, 11, 7, 1)
            Assert.Equal({"Task A", Nothing, "Task A", "Task B", 22.0}, {"G11", "G14", "G15", "G21", "A3"}.Select(Function(a) V(s, a)))
        Finally
            Finish(s)
        End Try
    End Sub

    <Fact>
    Public Sub AppendBlocksAfterTheLastRow()
        Dim s = StartSampleProjectAfterSetWbs()
        Try
            s.Select("WBS", "G9")
            Menu(s, 9, 7, 2)
            Assert.Equal({Nothing, "Plan", "Actual", 12.0}, {V(s, "G13"), V(s, "O13"), V(s, "O14"), V(s, "A3")})
            Assert.Equal(Sheet(s, "WBS").Range("G9").IndentLevel, Sheet(s, "WBS").Range("G13").IndentLevel)
            s.Select("WBS", "G9:G10")
            Menu(s, 9, 7, 4)
            s.Select("WBS", "G9")
            Menu(s, 9, 7, 2)
            Assert.Equal({"Task A", Nothing, Nothing, Nothing, 16.0}, {"G15", "F15", "K15", "P15", "A3"}.Select(Function(a) V(s, a)))
        Finally
            Finish(s)
        End Try
    End Sub

    <Fact>
    Public Sub DeleteBlocksButNotParentsOrTasksWithActuals()
        Dim s = StartSampleProjectAfterSetWbs()
        Try
            s.Select("WBS", "G7")
            Menu(s, 7, 7, 3, "cannot be deleted", "OK")
            s.Select("WBS", "G9:G12")
            Menu(s, 9, 7, 3, "cannot be deleted", "OK")
            Assert.Equal({"Task A", "Task B", 12.0}, {"G9", "G11", "A3"}.Select(Function(a) V(s, a)))
            ' One selected row is rounded up to its block.
            s.Select("WBS", "G11")
            Menu(s, 11, 7, 3)
            Assert.Equal({"Task A", Nothing, Nothing, Nothing, 10.0}, {"G9", "G11", "K11", "O12", "A3"}.Select(Function(a) V(s, a)))
        Finally
            Finish(s)
        End Try
    End Sub

    <Fact>
    Public Sub CopyAndPasteValues()
        Dim s = StartSampleProjectAfterSetWbs()
        Try
            Dim w = Sheet(s, "WBS")
            Dim fmt = w.Range("R13").NumberFormat
            Assert.NotEqual(w.Range("R9").NumberFormat, fmt)
            s.Select("WBS", "R15")
            Menu(s, 15, 18, 5)
            Assert.Null(V(s, "R15"))
            s.Select("WBS", "R9")
            Menu(s, 9, 18, 4)
            s.Select("WBS", "R13")
            Menu(s, 13, 18, 5)
            Assert.Equal(10.0, V(s, "R13"))
            Assert.Equal(fmt, w.Range("R13").NumberFormat)
            ' Copy mode ends with the paste.
            s.Select("WBS", "R15")
            Menu(s, 15, 18, 5)
            Assert.Null(V(s, "R15"))
        Finally
            Finish(s)
        End Try
    End Sub

    <Fact>
    Public Sub HolidayMarksAreTakenByTheNextSetWbs()
        Dim s = StartSampleProjectAfterSetWbs()
        Try
            Answering(Sub() Assert.True(s.EditCell("WBS", 3, 23, "x")))
            ' Saved with the mark and opened again: the start-up takes it as a holiday too.
            s = Reopened(s)
            SetWbs(s).AssertDone()
            Assert.Equal({1.0, 0.7778}, {V(s, "W3"), Math.Round(CDbl(V(s, "S9")), 4)})
            Assert.True(s.EditCell("WBS", 3, 23, ""))
            SetWbs(s).AssertDone()
            Assert.Equal({Nothing, 0.8}, {V(s, "W3"), Math.Round(CDbl(V(s, "S9")), 4)})
        Finally
            Finish(s)
        End Try
    End Sub

End Class

