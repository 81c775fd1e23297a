''' <summary>
''' Drop-down calendar form that picks a date and writes it into a text box or into a worksheet
''' range, depending on the entry mode. Each activation reads the target's current value and builds
''' a six-week grid of 42 day labels around it through GP_MakeCalendar. GP_SetForeColor highlights
''' the chosen day and records its grid cell in g_CurPos. Clicks, arrow and paging keys, and the
''' year and month combo boxes all change g_FormDate1; each then either repaints two cells or
''' rebuilds the grid. The caller must set PrpEntMode and the matching PrpTextBox or PrpRange before
''' showing the form, and GP_ClickCalendar hides the form and writes the chosen date back.
''' </summary>
Friend Class CalendarDialogForm

    '定数宣言
    Private Const g_cnsYearFrom As Integer = 1947
    ''' <summary>
    ''' The latest allowed year is the current year plus this many, checked in GP_MakeCalendar and
    ''' used to clamp the year combo.
    ''' </summary>
    Private Const g_cnsYearToAdd As Integer = 3

    Private Const cnsDefaultGuide = "矢印キーで操作できます。"

    ''' <summary>
    ''' Short date pattern of the current culture, used in the guide text of every day cell.
    ''' </summary>
    Private Const g_cnsDateFormat = "d"

    '変数宣言
    Private g_FormDate1 As DateTime

    ''' <summary>
    ''' 1 means the date goes to g_objTextBox; any other value means g_objRange.
    ''' </summary>
    Private g_intEntMode As Integer

    Private g_objRange As NetOffice.ExcelApi.Range
    Private g_objTextBox As TextBox
    ''' <summary>
    ''' Format string for the text box in mode 1; the range is given a DateTime value instead.
    ''' </summary>
    Private g_strDateFormat As String

    ''' <summary>
    ''' Cells 0 to 41 form the six-week grid filled by GP_MakeCalendar; cells 42 to 44 are the
    ''' yesterday, today and tomorrow shortcuts, filled once in CalendarForm_Load.
    ''' </summary>
    Private g_tblDateLabel(44) As CalendarDialogEvent
    ''' <summary>
    ''' Weekday headers, the previous/next arrows and the year/month labels, which carry guide text
    ''' but no date.
    ''' </summary>
    Private g_tblFixLabel(11) As CalendarDialogEvent

    ''' <summary>
    ''' Weekday suffixes indexed by a cell's Yobi value and appended to its guide text.
    ''' </summary>
    Private g_tblYobi(6) As String

    ''' <summary>
    ''' Year and month shown by the grid, copied from g_FormDate1 in GP_MakeCalendar; cells outside
    ''' this month are shaded grey.
    ''' </summary>
    Private g_intCurYear As Integer
    Private g_intCurMonth As Integer
    ''' <summary>
    ''' Grid cell of the selected date; GP_SetForeColor sets it as a side effect when it paints the
    ''' cell that matches the date.
    ''' </summary>
    Private g_CurPos As Integer
    ''' <summary>
    ''' Grid cells holding the first and last day of the shown month, used by the Home and End keys.
    ''' </summary>
    Private g_CurPosF As Integer
    Private g_CurPosT As Integer

    ''' <summary>
    ''' True while a combo box is being refilled, so its SelectedIndexChanged handler ignores the
    ''' index changes made by code.
    ''' </summary>
    Private g_swBatch As Boolean

    ''' <summary>
    ''' Track whether each combo is showing, so the erase routines hide only what is visible.
    ''' </summary>
    Private g_VisibleYear As Boolean
    Private g_VisibleMonth As Boolean

    ' 月の英語表記
    Private monthEn() As String = {"Jan", "Feb", "Mar", "Apr", "May", "Jun", "Jul", "Aug", "Sep", "Oct", "Nov", "Dec"}

    ''' <summary>
    ''' Maps the picked item back to a month number: in Japanese the text is the two-digit number,
    ''' otherwise it is the position of the matching English abbreviation plus one, so Mar gives 3.
    ''' </summary>
    Private Sub CBO_MONTH_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CBO_MONTH.SelectedIndexChanged

        Dim lngMonth As Integer

        ' Ignores the index changes made while LBL_MONTH_Click fills the list.
        If g_swBatch Then Exit Sub

        If CultureLang = Lang_ja Then
            lngMonth = CInt(CBO_MONTH.Text)
        Else
            For lngMonth = 1 To 12
                If CBO_MONTH.Text = monthEn(lngMonth - 1) Then
                    Exit For
                End If
            Next
        End If

        ' The day is reset to 1 so that the date is valid in every month, whatever day was
        ' selected before.
        g_FormDate1 = DateSerial(g_intCurYear, lngMonth, 1)

        GP_EraseYearMonth()

        GP_MakeCalendar() 'Add 2021/04/07

    End Sub

    Private Sub CBO_YEAR_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CBO_YEAR.SelectedIndexChanged

        Dim intYear As Integer

        If g_swBatch Then Exit Sub
        ' Keeps the shown month and moves to day 1 of the picked year.
        intYear = CInt(CBO_YEAR.Text)
        g_FormDate1 = DateSerial(intYear, g_intCurMonth, 1)

        GP_EraseYearMonth()

        GP_MakeCalendar() 'Add 2021/04/07

    End Sub

    Private Sub LBL_PREV_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LBL_PREV.Click

        GP_EraseYearMonth()

        ' DateSerial rolls a month of 0 back into December of the previous year, so January steps
        ' back across the year boundary; month 13 in LBL_NEXT_Click likewise becomes January of
        ' the next year.
        g_FormDate1 = DateSerial(g_intCurYear, g_intCurMonth - 1, 1)

        GP_MakeCalendar()
    End Sub

    Private Sub LBL_NEXT_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LBL_NEXT.Click

        GP_EraseYearMonth()

        g_FormDate1 = DateSerial(g_intCurYear, g_intCurMonth + 1, 1)

        GP_MakeCalendar()

    End Sub

    Private Sub LBL_MONTH_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LBL_MONTH.Click
        Dim inteMonth As Integer
        Dim lngSelectedItem As Integer
        Dim lngAddItem As Integer
        Dim objCBO As ComboBox

        ' Only one combo is open at a time, so the year combo is hidden before the month list
        ' appears.
        GP_EraseYear()  '追加 04/09

        g_swBatch = True

        objCBO = CBO_MONTH
        With objCBO
            .Items.Clear()
            lngAddItem = 0
            For inteMonth = 1 To 12
                If CultureLang = Lang_ja Then
                    .Items.Add(inteMonth.ToString("D2"))
                Else
                    .Items.Add(monthEn(inteMonth - 1))
                End If

                ' Remembers the list index of the shown month so the combo opens on it.
                If inteMonth = g_intCurMonth Then lngSelectedItem = lngAddItem

                lngAddItem = lngAddItem + 1
            Next

            .SelectedIndex = lngSelectedItem

            .Visible = True
        End With
        g_VisibleMonth = True

        g_swBatch = False

    End Sub

    Private Sub LBL_YEAR_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LBL_YEAR.Click
        Dim inteYear As Integer
        Dim inteFrom As Integer
        Dim inteTo As Integer
        Dim lngSelectedItem As Integer
        Dim lngAddItem As Integer
        Dim objCBO As ComboBox

        GP_EraseMonth()  '追加 04/09

        g_swBatch = True

        objCBO = CBO_YEAR
        With objCBO
            .Items.Clear()
            ' Offers ten years either side of the shown year, clamped to g_cnsYearFrom and to the
            ' current year plus g_cnsYearToAdd; with 1950 shown, the list starts at 1947, not
            ' 1940.
            inteFrom = g_intCurYear - 10
            If inteFrom < g_cnsYearFrom Then inteFrom = g_cnsYearFrom
            inteTo = g_intCurYear + 10
            inteYear = Date.Today.Year + g_cnsYearToAdd
            If inteTo > inteYear Then inteTo = inteYear
            lngAddItem = 0
            For inteYear = inteFrom To inteTo
                .Items.Add(inteYear.ToString("D4"))
                If inteYear = g_intCurYear Then lngSelectedItem = lngAddItem

                lngAddItem = lngAddItem + 1
            Next

            .SelectedIndex = lngSelectedItem

            .Visible = True
        End With
        g_VisibleYear = True

        g_swBatch = False

    End Sub

    Private Sub CalendarForm_Activated(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Activated
        Dim swSetDate As Boolean

        ' Each showing starts with both combos closed.
        CBO_YEAR.Visible = False
        CBO_MONTH.Visible = False
        g_VisibleYear = False
        g_VisibleMonth = False

        g_FormDate1 = Nothing

        swSetDate = False

        ' Runs on every activation, so each showing re-reads the target. Mode 1 uses the text box;
        ' other modes use the first cell of the range, then CalEvlera, then today.
        If g_intEntMode = 1 Then
            If IsDate(Trim(g_objTextBox.Text)) Then
                g_FormDate1 = CDate(Trim(g_objTextBox.Text))
                swSetDate = True
            End If
        Else
            ' Only the first cell of the range is read, while GP_ClickCalendar writes the date to
            ' the range as a whole.
            If IsDate(g_objRange.Cells(1).Value) Then
                g_FormDate1 = CDate(g_objRange.Cells(1).Value)
                swSetDate = True
            Else
                If CalEvlera <> Nothing Then
                    g_FormDate1 = CalEvlera
                    swSetDate = True
                End If
            End If
        End If

        If Not swSetDate Then
            g_FormDate1 = Date.Today
        End If

        GP_MakeCalendar()

        LBL_GUIDE.Text = My.Resources.TextCalendarForm_1

        ' Any start position other than Manual is switched to Manual after the first showing, so
        ' later showings use the form's Location instead of the start rule.
        If StartPosition Then StartPosition = FormStartPosition.Manual 'Add 2021/04/07

    End Sub

    ' Mono gives the keyboard back to a hidden combo when the form is activated again (or to no
    ' control at all when that happened while a modal dialog disabled it), and keeps it in a combo
    ' that is hidden. A combo passes each key to the form twice, so the form takes the keyboard.
    Private Sub CalendarForm_TakeKeyboard(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated, Me.EnabledChanged, CBO_YEAR.VisibleChanged, CBO_MONTH.VisibleChanged, CBO_YEAR.GotFocus, CBO_MONTH.GotFocus
        If ActiveControl IsNot Nothing AndAlso Not ActiveControl.Visible Then Focus()
    End Sub

    Private Sub CalendarForm_Deactivate(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Deactivate

        ' Clicking outside the calendar dismisses it without choosing a date.
        HideFormWithoutFlicker(Me)

    End Sub

    Private Sub CalendarForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim inte1 As Integer
        Dim datCurDate As DateTime
        Dim lngCurPos As Integer
        Dim arrSyukuName(2) As String
        Dim intePos As Integer

        Dim typAboutCalendar2() As G_typAboutCalendar2

        ' Binds the day labels by control name: index i wraps LBL_ followed by i+1 in two digits,
        ' so index 0 is LBL_01 and index 44 is LBL_45.
        For inte1 = 0 To 44
            g_tblDateLabel(inte1) = New CalendarDialogEvent()
            g_tblDateLabel(inte1).NewClassDate(CType(Me.Controls("LBL_" & (inte1 + 1).ToString("D2")), Label), inte1)
        Next inte1

        For inte1 = 0 To 11
            g_tblFixLabel(inte1) = New CalendarDialogEvent()
        Next inte1

        ' The seven weekday headers share the default guide text; the arrows and the year/month
        ' labels each get their own.
        g_tblFixLabel(0).NewClassFix(LBL_SUN, My.Resources.TextCalendarForm_1)
        g_tblFixLabel(1).NewClassFix(LBL_MON, My.Resources.TextCalendarForm_1)
        g_tblFixLabel(2).NewClassFix(LBL_TUE, My.Resources.TextCalendarForm_1)
        g_tblFixLabel(3).NewClassFix(LBL_WED, My.Resources.TextCalendarForm_1)
        g_tblFixLabel(4).NewClassFix(LBL_THU, My.Resources.TextCalendarForm_1)
        g_tblFixLabel(5).NewClassFix(LBL_FRI, My.Resources.TextCalendarForm_1)
        g_tblFixLabel(6).NewClassFix(LBL_SAT, My.Resources.TextCalendarForm_1)
        g_tblFixLabel(7).NewClassFix(LBL_PREV, My.Resources.TextCalendarForm_2)
        g_tblFixLabel(8).NewClassFix(LBL_NEXT, My.Resources.TextCalendarForm_3)
        g_tblFixLabel(9).NewClassFix(LBL_YM, My.Resources.TextCalendarForm_4)
        g_tblFixLabel(10).NewClassFix(LBL_YEAR, My.Resources.TextCalendarForm_5)
        g_tblFixLabel(11).NewClassFix(LBL_MONTH, My.Resources.TextCalendarForm_6) '追加 04/07

        ' Japanese order puts the year before the month; other languages swap the two labels and
        ' combos so the month comes first.
        If CultureLang = Lang_ja Then
            CBO_YEAR.Location = New System.Drawing.Point(26, 1)     '変更位置 4/9
            CBO_MONTH.Location = New System.Drawing.Point(106, 1)   '変更位置 4/9
            LBL_YEAR.Location = New System.Drawing.Point(24, 1)     '追加 4/9
            LBL_MONTH.Location = New System.Drawing.Point(124, 1)   '追加 4/9
        Else
            CBO_YEAR.Location = New System.Drawing.Point(106, 1)   '変更位置 4/9
            CBO_MONTH.Location = New System.Drawing.Point(26, 1)     '変更位置 4/9
            LBL_YEAR.Location = New System.Drawing.Point(124, 1)    '追加 4/9
            LBL_MONTH.Location = New System.Drawing.Point(24, 1)   '追加 4/9
        End If

        ' A G_cnsStartYobi of 2 lays the headers out Monday first, with Sunday in the last
        ' 25-pixel column at 152; otherwise Sunday sits first at 2.
        If (G_cnsStartYobi = 2) Then
            LBL_MON.Left = 2
            LBL_MON.Width = 25

            LBL_TUE.Left = 27

            LBL_WED.Left = 52
            LBL_WED.Width = 25

            LBL_THU.Left = 77
            LBL_THU.Width = 25

            LBL_FRI.Left = 102

            LBL_SAT.Left = 127

            LBL_SUN.Left = 152
            LBL_SUN.Width = 25
        Else
            LBL_SUN.Left = 2
            LBL_SUN.Width = 25

            LBL_MON.Left = 27

            LBL_TUE.Left = 52
            LBL_TUE.Width = 25

            LBL_WED.Left = 77
            LBL_WED.Width = 25

            LBL_THU.Left = 102

            LBL_FRI.Left = 127

            LBL_SAT.Left = 152
            LBL_SAT.Width = 25
        End If

        g_tblYobi = Data4CalendarForm1

        'この月の開始位置を検索
        datCurDate = Date.Today
        ReDim typAboutCalendar2(0)
        ' The shortcut dates are looked up in the table for the current month.
        If Not FP_GetCalendarTable3(datCurDate.Year _
                                    , datCurDate.Month _
                                    , typAboutCalendar2 _
                                    , -1 _
                                    , -1 _
                                    , False) Then
            ' Without the holiday table the day shortcuts get no dates, so they are not offered.
            LBL_43.Visible = False : LBL_44.Visible = False : LBL_45.Visible = False
            Exit Sub
        End If

        ' Starts the search from yesterday, so the three shortcut cells take that entry and the
        ' two table entries after it.
        datCurDate = datCurDate.AddDays(-1)

        For lngCurPos = 0 To UBound(typAboutCalendar2)
            If typAboutCalendar2(lngCurPos).Hiduke = datCurDate Then
                Exit For
            End If
        Next

        arrSyukuName = Data4CalendarForm2

        intePos = 0
        ' Each shortcut's guide text is prefixed with the matching entry of arrSyukuName, followed
        ' by the short date, the weekday suffix and any holiday name.
        For inte1 = 42 To 44
            datCurDate = typAboutCalendar2(lngCurPos).Hiduke

            With g_tblDateLabel(inte1)
                .Hiduke = datCurDate
                .Yobi = typAboutCalendar2(lngCurPos).Yobi

                .Syuku = typAboutCalendar2(lngCurPos).Syuku

                .StsGuide = arrSyukuName(intePos) & datCurDate.ToString(g_cnsDateFormat) & g_tblYobi(.Yobi)
                If .Syuku Then .StsGuide = .StsGuide & " " & typAboutCalendar2(lngCurPos).SyukuNm
            End With

            lngCurPos = lngCurPos + 1
            intePos = intePos + 1
        Next

    End Sub

    Private Sub CalendarForm_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown

        Dim swOK As Boolean

        Select Case e.KeyCode
            ' Enter chooses the selected cell exactly as a click would, writing the date and
            ' closing the form.
            Case Keys.Enter, Keys.Execute, Keys.Separator
                GP_ClickCalendar(g_CurPos)

            Case Keys.Escape, Keys.Cancel

                HideFormWithoutFlicker(Me)

            ' PageUp and PageDown reuse the arrow-label handlers and pass the key event through as
            ' their argument.
            Case Keys.PageDown
                LBL_NEXT_Click(sender, e)

            Case Keys.PageUp
                LBL_PREV_Click(sender, e)

            Case Keys.Up, Keys.NumPad8     '矢印キーや数値キー8も使えるよう修正
                GP_MoveDay(-7)

            Case Keys.Down, Keys.NumPad2  '矢印キーや数値キー2も使えるよう修正
                GP_MoveDay(7)

            Case Keys.Right, Keys.NumPad6, Keys.Add 'Add 2021/04/09　プラスキー追加
                GP_MoveDay(1)

            Case Keys.Left, Keys.NumPad4, Keys.Subtract  'マイナスキー2つ使用のため、サブトラクトを追加 2021/04/07
                GP_MoveDay(-1)

            Case Keys.Home
                ' Home and End move by the cell distance to the first or last day of the month;
                ' from cell 10, with the month starting at cell 3, the move is -7.
                GP_MoveDay(g_CurPosF - g_CurPos)

            Case Keys.End
                GP_MoveDay(g_CurPosT - g_CurPos)

            ' Tab moves one day forward, like the right arrow.
            Case Keys.Tab
                swOK = False

                GP_MoveDay(1) 'タブキーは１進める 04/12

            Case Keys.F11
                ' F11 and F12 step a whole year back or forward, keeping the month and resetting
                ' the day to 1.
                g_FormDate1 = DateSerial(g_intCurYear - 1, g_intCurMonth, 1)

                GP_EraseYearMonth()

                GP_MakeCalendar()

            Case Keys.F12
                g_FormDate1 = DateSerial(g_intCurYear + 1, g_intCurMonth, 1)

                GP_EraseYearMonth()

                GP_MakeCalendar()

        End Select

    End Sub

    Private Sub CalendarForm_MouseMove(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.MouseMove
        ' Restores the default guide text whenever the pointer moves over the form itself.
        LBL_GUIDE.Text = My.Resources.TextCalendarForm_1

    End Sub

    ''' <summary>
    ''' Rebuilds all 42 grid cells for the month of g_FormDate1. It checks the year range and sets
    ''' the heading, then fetches the month table with the indexes of the month's first and last
    ''' day. It then walks 42 consecutive entries from the start of the first week, so the table
    ''' must reach at least 41 entries past that start.
    ''' </summary>
    Private Sub GP_MakeCalendar()

        Dim inte1 As Integer
        Dim datCurDate As DateTime
        Dim lngCurPos As Integer
        Dim lngStartPos As Integer
        Dim lngEndPos As Integer
        Dim typAboutCalendar2(0) As G_typAboutCalendar2
        Dim inteDayList As Integer
        Dim inteNowPos As Integer
        Dim inteCountAll As Integer
        Dim yearcur As Integer
        Dim yearmax As Integer

        yearcur = g_FormDate1.Year
        yearmax = Date.Today.Year + g_cnsYearToAdd
        If yearcur < g_cnsYearFrom Or yearcur > yearmax Then '変更 2021/04/09
            MessageOut(My.Resources.MsgCalendarForm_1, MessageBoxButtons.OK, Me.Text, MessageBoxIcon.Exclamation)
            ' An out-of-range date falls back to the date of the selected cell, so the view stays
            ' on the previously chosen day; before the first view it falls back to today.
            g_FormDate1 = If(g_tblDateLabel(g_CurPos).Hiduke = Nothing, Date.Today, g_tblDateLabel(g_CurPos).Hiduke)
        End If

        g_intCurYear = g_FormDate1.Year
        g_intCurMonth = g_FormDate1.Month
        ' The Japanese heading is the year, then the zero-padded month, with 年 and 月; other
        ' cultures use the abbreviated month name and the year.
        If CultureLang = Lang_ja Then
            LBL_YM.Text = g_intCurYear & "年" & g_intCurMonth.ToString("D2") & "月"
        Else
            LBL_YM.Text = g_FormDate1.ToString("MMM yyyy")
        End If

        GP_GetCalendarTable3(g_intCurYear, g_intCurMonth, typAboutCalendar2, lngStartPos, lngEndPos)

        inteCountAll = UBound(typAboutCalendar2)

        lngCurPos = lngStartPos

        ' Backs up from the first of the month by its weekday number to the Sunday that opens the
        ' week; with the 1st at index 10 and Yobi 3, the grid starts at index 7.
        lngCurPos = lngCurPos - typAboutCalendar2(lngStartPos).Yobi '日曜のデータ位置を求める

        '週の初めが月曜の場合
        If G_cnsStartYobi = 2 Then
            ' For a Monday-first week the start moves one day later; if the 1st is itself a Sunday
            ' (Yobi 0) this would pass it, so the start drops back a full week: index 10 gives 11,
            ' then 4.
            lngCurPos = lngCurPos + 1
            If lngCurPos > lngStartPos Then lngCurPos = lngCurPos - 7 '日曜の場合
        End If

        inteDayList = 0
        inteNowPos = -1


        For inte1 = 0 To 41

            inteDayList = inteDayList + 1

            If inteDayList > 7 Then inteDayList = 1

            datCurDate = typAboutCalendar2(lngCurPos).Hiduke

            If datCurDate = g_FormDate1 Then
                inteNowPos = inte1
            End If

            With g_tblDateLabel(inte1)
                .Hiduke = datCurDate
                .Yobi = typAboutCalendar2(lngCurPos).Yobi

                .Syuku = typAboutCalendar2(lngCurPos).Syuku

                ' Guide text is the short date plus the weekday suffix, with the holiday name
                ' added on holidays.
                .StsGuide = datCurDate.ToString(g_cnsDateFormat) & g_tblYobi(.Yobi)
                If .Syuku Then .StsGuide = .StsGuide & " " & typAboutCalendar2(lngCurPos).SyukuNm

            End With

            ' Records which cells hold the first and last day of the month, for Home and End.
            If lngCurPos = lngStartPos Then
                g_CurPosF = inte1
            ElseIf lngCurPos = lngEndPos Then
                g_CurPosT = inte1
            End If

            g_tblDateLabel(inte1).LabelDate.Text = CStr(datCurDate.Day)
            ' Paints the cell; the one that matches g_FormDate1 becomes g_CurPos, which the guide
            ' line after the loop reads.
            GP_SetForeColor(inte1, g_FormDate1)

            lngCurPos = lngCurPos + 1

        Next

        LBL_GUIDE.Text = g_tblDateLabel(g_CurPos).StsGuide

    End Sub

    'Calendar上での選択を移動する
    Private Sub GP_MoveDay(ByVal lngMove As Integer)

        Dim lngNewPos As Integer
        Dim datNewDate As DateTime

        GP_EraseYearMonth()

        ' Inside the 42-cell grid only the old and new cells are repainted, so a move can land on
        ' a greyed day of a neighbouring month without changing the shown month. A move past
        ' either edge rebuilds the grid around the new date: from cell 40, a +7 move gives 47 and
        ' triggers a rebuild.
        lngNewPos = g_CurPos + lngMove

        datNewDate = g_FormDate1.AddDays(lngMove)

        If lngNewPos < 0 Or lngNewPos > 41 Then
            g_FormDate1 = datNewDate
            GP_MakeCalendar()
        Else
            ' The old cell is painted against the new date, so it no longer matches and loses the
            ' highlight.
            GP_SetForeColor(g_CurPos, datNewDate)

            g_FormDate1 = datNewDate
            g_CurPos = lngNewPos
            GP_SetForeColor(g_CurPos, g_FormDate1)
            LBL_GUIDE.Text = g_tblDateLabel(g_CurPos).StsGuide
        End If

    End Sub

    ''' <summary>
    ''' Paints one grid cell: blue text, with a background tinted for Sunday (Yobi 0), Saturday
    ''' (Yobi 6) or other days of the shown month, and grey outside it. A cell whose date equals
    ''' dteCurDate gets the selection colour and becomes g_CurPos. Holidays are then given red text
    ''' on top of this.
    ''' </summary>
    Private Sub GP_SetForeColor(ByVal lngPos As Integer, ByVal dteCurDate As DateTime)
        Dim datDate As DateTime
        Dim inteYear As Integer
        Dim inteMonth As Integer

        With g_tblDateLabel(lngPos)

            datDate = .Hiduke
            inteYear = datDate.Year
            inteMonth = datDate.Month

            .LabelDate.Font = New System.Drawing.Font(.LabelDate.Font, System.Drawing.FontStyle.Regular)

            .LabelDate.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer))

            If datDate = dteCurDate Then
                .LabelDate.BackColor = System.Drawing.Color.FromArgb(CType(CType(51, Byte), Integer), CType(CType(204, Byte), Integer), CType(CType(255, Byte), Integer))
                g_CurPos = lngPos

            ElseIf inteYear = g_intCurYear And inteMonth = g_intCurMonth Then
                Select Case .Yobi
                    Case 0
                        .LabelDate.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(221, Byte), Integer), CType(CType(255, Byte), Integer))

                    Case 6
                        .LabelDate.BackColor = System.Drawing.Color.FromArgb(CType(CType(221, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(221, Byte), Integer))

                    Case Else
                        .LabelDate.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
                End Select
            Else
                .LabelDate.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
            End If

            If .Syuku Then
                .LabelDate.ForeColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
                If inteYear = g_intCurYear And inteMonth = g_intCurMonth Then
                    .LabelDate.Font = New System.Drawing.Font(.LabelDate.Font, System.Drawing.FontStyle.Regular)
                End If

            End If

        End With

    End Sub

    ''' <summary>
    ''' Shows the stored guide text of cell lngPos; it is Friend so that code outside the form can
    ''' call it.
    ''' </summary>
    Friend Sub GP_ShowGuide(ByVal lngPos As Integer)
        LBL_GUIDE.Text = g_tblDateLabel(lngPos).StsGuide

    End Sub

    ''' <summary>
    ''' Takes the date of cell lngPos, which may be a shortcut cell 42 to 44 or a greyed day of
    ''' another month, and writes it to the target of the current mode.
    ''' </summary>
    Friend Sub GP_ClickCalendar(ByVal lngPos As Integer)

        g_FormDate1 = g_tblDateLabel(lngPos).Hiduke

        GP_EraseYearMonth()

        ' Hidden before the target is written: a prompt that the write raises (ResEditForm's
        ' TextChanged) then comes after this form has lost the focus, so the next showing is
        ' activated again and re-reads its target.
        HideFormWithoutFlicker(Me)

        If g_intEntMode = 1 Then
            ' Mode 1 writes formatted text using PrpDateFormat; other modes put the DateTime
            ' itself into the range.
            g_objTextBox.Text = g_FormDate1.ToString(g_strDateFormat)
        Else
            g_objRange.Value = g_FormDate1
        End If

    End Sub

    ''' <summary>
    ''' Closes any open year or month combo; each navigation calls this first so an out-of-date list
    ''' does not stay on screen.
    ''' </summary>
    Private Sub GP_EraseYearMonth()

        GP_EraseYear()
        GP_EraseMonth()

    End Sub

    Private Sub GP_EraseYear()

        If g_VisibleYear Then
            CBO_YEAR.Visible = False
            g_VisibleYear = False
        End If

    End Sub

    Private Sub GP_EraseMonth()

        If g_VisibleMonth Then
            CBO_MONTH.Visible = False
            g_VisibleMonth = False
        End If

    End Sub

    ''' <summary>
    ''' Sets the window caption.
    ''' </summary>
    Friend WriteOnly Property PrpTitle() As String
        Set(ByVal Value As String)
            Me.Text = Value

        End Set

    End Property

    ''' <summary>
    ''' Must be set before the form is activated, together with its target: mode 1 needs PrpTextBox,
    ''' and any other mode needs PrpRange.
    ''' </summary>
    Friend WriteOnly Property PrpEntMode() As Integer
        Set(ByVal Value As Integer)
            g_intEntMode = Value
        End Set
    End Property

    Friend WriteOnly Property PrpRange() As NetOffice.ExcelApi.Range
        Set(ByVal Value As NetOffice.ExcelApi.Range)
            g_objRange = Value
        End Set
    End Property

    Friend WriteOnly Property PrpTextBox() As System.Windows.Forms.TextBox
        Set(ByVal Value As System.Windows.Forms.TextBox)
            g_objTextBox = Value
        End Set
    End Property

    ''' <summary>
    ''' Used only in mode 1, when the chosen date is written to the text box.
    ''' </summary>
    Friend WriteOnly Property PrpDateFormat() As String
        Set(ByVal Value As String)
            g_strDateFormat = Value
        End Set
    End Property

End Class
