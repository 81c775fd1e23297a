' Prepares the workbook when the add-in starts. SetInitialData hides the EVM sheets and reads the
' WBS sheet layout into shared column and row indices. It then fixes the culture to Japanese or US
' English, builds the day-name tables, localizes every sheet, and leaves the WBS sheet locked for
' input. The order matters: GetInitValue sets WbsGntSt, WbsGntEd, CalTotalDays and WbsRowEd, which
' GetCalData, SetCurrentWbs, MakeCultureSheets and the locking loop all read. GetCalData fills the
' holiday and day-number arrays and CalFirstWeekDay, which MakeCultureSheets later uses to rewrite
' the Gantt header. Each sheet is unprotected before it is written and protected again afterwards.
Option Explicit On

Imports System.Threading
Imports System.Globalization

Imports NetOffice.ExcelApi
Imports NetOffice.ExcelApi.Enums
Imports NetOffice.OfficeApi
Imports NetOffice.OfficeApi.Enums
Imports EVMtool_intl.SharedCommonClass


''' <summary>
''' Has only shared members, and most of the state it reads and writes is shared fields imported
''' from SharedCommonClass.
''' </summary>
Class SharedInitializationClass

	'-----Initialization before Addin start-----

	Friend Shared CultureLang As String
	''' <summary>
	''' DayNames holds the culture's seven abbreviated day names, starting with Sunday. DayNames2
	''' holds the same names cut to two characters, and Data4CalendarForm1 holds them in
	''' parentheses. Data4CalendarForm2 holds the three labels chosen by language.
	''' </summary>
	Friend Shared DayNames, DayNames2, Data4CalendarForm1, Data4CalendarForm2 As String()

	''' <summary>
	''' Set by SetInitialData and applied by MakeCultureSheets to the cells of every sheet and to
	''' the chart text.
	''' </summary>
	Friend Shared BaseFont As String
	''' <summary>
	''' CultureLang always ends up holding one of these two values.
	''' </summary>
	Friend Shared ReadOnly Property Lang_ja As String = "ja-JP"
	Friend Shared ReadOnly Property Lang_en As String = "en-US"
	Friend Shared ReadOnly Property ColFont1 As String = "Arial"

	'Initial setting
	Friend Shared Sub SetInitialData()

		Dim tgtSht As Worksheet
		Dim FuncName, LangName As String()
		Dim AppCultureInfo As CultureInfo
		Dim strDay As String
		Dim i As Integer

		' One of these two three-label arrays becomes Data4CalendarForm2, depending on the
		' culture.
		FuncName = New String() {"[yest]", "[2day]", "[2moro]"}
		LangName = New String() {"[昨日]", "[今日]", "[明日]"}

		CharRectBlack = ChrW(UnicodeRectBlack)
		CharRectWhite = ChrW(UnicodeRectWhite)
		' Paired with EndSpeedup at the end of this method, so everything in between runs under
		' the speed-up setting.
		StartSpeedup(0)

		'Hide EVM sheets
		tgtSht = MyBook.Sheets(EvmSheet1)
		' Only a visible sheet is changed, so a sheet that is already hidden keeps its state. Very
		' hidden sheets cannot be unhidden from Excel's own menus.
		If tgtSht.Visible = XlSheetVisibility.xlSheetVisible Then tgtSht.Visible = XlSheetVisibility.xlSheetVeryHidden
		tgtSht = MyBook.Sheets(EvmSheet2)
		If tgtSht.Visible = XlSheetVisibility.xlSheetVisible Then tgtSht.Visible = XlSheetVisibility.xlSheetVeryHidden

		'Initial index to Overview Sheet
		PreFlag = 0
		' Must run before GetCalData, SetCurrentWbs and MakeCultureSheets, because it computes the
		' column and row bounds they use.
		GetInitValue()

		'Calendar setting in CultureLanguage
		CultureLang = CultureInfo.CurrentCulture.Name
		' Any culture other than ja-JP, for example de-DE, is replaced by en-US on the current
		' thread. Day names and date formats read after this point therefore come from en-US.
		If CultureLang <> Lang_ja Then
			CultureLang = Lang_en
			AppCultureInfo = New CultureInfo(Lang_en)
			Thread.CurrentThread.CurrentCulture = AppCultureInfo
			Thread.CurrentThread.CurrentUICulture = AppCultureInfo
		End If

		' AbbreviatedDayNames has seven entries with index 0 for Sunday, which matches the
		' Sunday-based Weekday numbering minus one used in GetCalData and MakeCultureSheets.
		DayNames = CultureInfo.CurrentCulture.DateTimeFormat.AbbreviatedDayNames

		' Upper bound 6 gives seven elements, indices 0 to 6, matching DayNames.
		ReDim DayNames2(6), Data4CalendarForm1(6)
		For i = LBound(DayNames) To UBound(DayNames)
			strDay = DayNames(i)
			' Mid is 1-based, so a three-letter name such as "Wed" becomes "We". Japanese
			' one-character names pass through unchanged.
			If strDay.Length > 2 Then strDay = Mid(strDay, 1, 2)
			DayNames2(i) = strDay
			Data4CalendarForm1(i) = "(" & strDay & ")"
		Next i
		ReDim Data4CalendarForm2(2)
		If CultureLang = Lang_ja Then
			Data4CalendarForm2 = LangName
			BaseFont = "游ゴシック Medium"
		Else
			Data4CalendarForm2 = FuncName
			BaseFont = "Segoe UI"
		End If

		'Search Start_duration and Finish_duraiton for Wbs-Sheet
		Call GetCalData()

		'Initial-setting for WholeSchedule Calendar
		MyCalendarDialogForm = Nothing
		MyCalendarDialogForm = New CalendarDialogForm

		'Set current Wbs to WBS-Sheet
		Call SetCurrentWbs()

		'------------  Change Language in each sheet -------------
		Call MakeCultureSheets()

		'-----Make Holiday Settings Active-----
		tgtSht = MyBook.Sheets(HolidaySettingSheet)
		' Only Japanese keeps the holiday settings sheet visible and sets DoNotSetCalendar to 0.
		' Other cultures set it to 1 and make the sheet very hidden.
		If CultureLang = Lang_ja Then
			DoNotSetCalendar = 0
			If Not (tgtSht.Visible = XlSheetVisibility.xlSheetVisible) Then
				tgtSht.Visible = XlSheetVisibility.xlSheetVisible
			End If
		Else
			DoNotSetCalendar = 1
			If tgtSht.Visible = XlSheetVisibility.xlSheetVisible Then tgtSht.Visible = XlSheetVisibility.xlSheetVeryHidden
		End If

		'-----Set WBS Sheet for input-----
		UnProtectSheet(WbsSheet)
		tgtSht = MyBook.Sheets(WbsSheet)
		With tgtSht
			.Activate()
			' Reads the fill colour of G4 into MenuWbsTColor while the sheet is active and
			' unprotected.
			MenuWbsTColor = .Range("G4").Interior.Color
			' Collapses the column outline to level 1. Passing Nothing for the row levels leaves
			' the row outline as it is.
			.Outline.ShowLevels(Nothing, 1)
			With MyApp.ActiveWindow
				.WindowState = XlWindowState.xlMaximized
				' Any split is cleared and panes unfrozen first, so that the FreezePanes below
				' anchors only at the new selection.
				.SplitColumn = 0
				.SplitRow = 0
				.FreezePanes = False
			End With
			' Selecting the top cell first scrolls the window to the top. Then selecting the first
			' Gantt cell of the first task row makes FreezePanes fix the header rows above
			' WbsRowSt and the columns left of the Gantt area.
			.Cells(1, WbsSeq).Select()
			.Cells(WbsRowSt, WbsGntSt).Select()
			With MyApp.ActiveWindow
				.FreezePanes = True
				.DisplayHeadings = True
				.DisplayHorizontalScrollBar = True
				.DisplayVerticalScrollBar = True
				.DisplayWorkbookTabs = True
			End With
			.EnableOutlining = True
			' Hides every column before WbsSeq, touching only those not already hidden.
			For i = 1 To WbsSeq - 1
				If Not CBool(.Columns(i).Hidden) Then .Columns(i).Hidden = True
			Next i

			'Lock and unlock cells
			.Cells.Locked = True
			.Range(.Cells(1, WbsGntSt), .Cells(WbsRowSt - 4, MaxCols)).Locked = False
			.Range(.Rows(WbsRowEd + 1), .Rows(MaxRows)).Locked = False
			.Range(.Cells(WbsRowSt, WbsTask), .Cells(WbsRowEd, WbsStatus)).Locked = False
			' Each task occupies StepNo rows, and the loop visits the first row of each block. The
			' workload and progress ranges span rows i and i+1, the plan and actual rows labelled
			' in MakeCultureSheets. Blocks whose WbsTop cell is "Y" keep these cells locked.
			For i = WbsRowSt To WbsRowEd Step StepNo
				With .Range(.Cells(i, WbsWl), .Cells(i + 1, WbsWl))
					If CStr(tgtSht.Cells(i, WbsTop).Value) <> "Y" Then .Locked = False
					With .Validation
						.Delete()
						' Workload entries must be decimals of at least 0. Other input is rejected
						' with the resource error title and message.
						.Add(XlDVType.xlValidateDecimal, XlDVAlertStyle.xlValidAlertStop, XlFormatConditionOperator.xlGreaterEqual, "0")
						.IgnoreBlank = True
						.InCellDropdown = True
						.InputTitle = ""
						.InputMessage = ""
						.ErrorTitle = My.Resources.Val_Error_1_1
						.ErrorMessage = My.Resources.Val_Error_1_2
						.IMEMode = XlIMEMode.xlIMEModeNoControl
						.ShowInput = True
						.ShowError = True
					End With
				End With
				With .Range(.Cells(i, WbsPrg), .Cells(i + 1, WbsPrg))
					If CStr(tgtSht.Cells(i, WbsTop).Value) <> "Y" Then .Locked = False
					With .Validation
						.Delete()
						' Progress entries must be decimals between 0 and 1 inclusive.
						.Add(XlDVType.xlValidateDecimal, XlDVAlertStyle.xlValidAlertStop, XlFormatConditionOperator.xlBetween, "0", "1")
						.IgnoreBlank = True
						.InCellDropdown = True
						.InputTitle = ""
						.InputMessage = ""
						.ErrorTitle = My.Resources.Val_Error_1_1
						.ErrorMessage = My.Resources.Val_Error_1_3
						.IMEMode = XlIMEMode.xlIMEModeNoControl
						.ShowInput = True
						.ShowError = True
					End With
				End With
				' Only the first block gets its start and end cells unlocked; GetCalData and the
				' history sheet read these as the project dates. In later non-"Y" blocks the first
				' progress row is locked again, so only row i+1 stays editable.
				If i = WbsRowSt Then
					.Cells(i, WbsSt).Locked = False
					.Cells(i, WbsEd).Locked = False
				Else
					If CStr(.Cells(i, WbsTop).Value) <> "Y" Then .Cells(i, WbsPrg).Locked = True
				End If
			Next i
			.Cells(WbsRowSt, WbsTask).Select()
		End With
		ProtectSheet(WbsSheet)

		' Activates the base sheet so that it is the sheet shown when start-up finishes.
		tgtSht = MyBook.Sheets(BaseSheet)
		tgtSht.Activate()
		tgtSht.Dispose()
		EndSpeedup()

	End Sub

	''' <summary>
	''' Derives the WBS layout from the named cells and the member count. It computes the Gantt
	''' column span from the project dates and the last task row rounded to whole blocks, writes
	''' that row back to the sheet, and counts the history rows.
	''' </summary>
	Private Shared Sub GetInitValue()

		Call UnProtectSheet(WbsSheet)

		'<WBS DataSheet>
		Dim tgtSht As Worksheet = MyBook.Sheets(WbsSheet)
		Dim colDmy, memNo, memEd As Integer
		With tgtSht
			'<WBS DataSheet>
			MaxRows = .Range("A1").EntireColumn.Rows.Count
			MaxCols = .Range("A1").EntireRow.Columns.Count
			WbsRowSt = .Range(RngNmWbsSt).Value

			memNo = .Range(RngNmMemNo).Value
			' Each member takes four columns after WbsMemCol. With WbsMemCol 10 and three members,
			' WbsPlnAct is 23, WbsSt 24, WbsEd 25, WbsWl 26, WbsPrg 27 and the Gantt starts at 28.
			' MakeCultureSheets labels members in the same four-column steps. memEd is reused
			' below for other values.
			memEd = WbsMemCol + 4 * memNo + 1
			WbsPlnAct = memEd
			WbsSt = WbsPlnAct + 1
			WbsEd = WbsSt + 1
			WbsWl = WbsEd + 1
			WbsPrg = WbsWl + 1
			WbsGntSt = WbsPrg + 1

			'Search first_date and finsh_date
			GetProjectDuration(.Range(RngNmPreSt), .Range(RngNmPreEd), CalFirstDate, CalFinishDate, CalTotalDays)

			'Gnt Calendar Start&End position
			If CalTotalDays = -1 Then
				' Without project dates, WbsGntEd is set one below WbsGntSt so that every later
				' test of WbsGntEd >= WbsGntSt fails. With dates 30 days apart, CalTotalDays is 30
				' and the Gantt spans 31 columns.
				WbsGntEd = WbsGntSt - 1
				memEd = WbsGntSt
			Else
				WbsGntEd = WbsGntSt + CalTotalDays
				memEd = WbsGntEd
			End If

			SetUsedRange(tgtSht, 0, memEd, WbsRowMax, colDmy)

			' Enforces a floor of two task blocks. With WbsRowSt 10 and StepNo 2, WbsRowMax
			' becomes at least 13.
			If WbsRowMax < (WbsRowSt + 2 * StepNo - 1) Then WbsRowMax = WbsRowSt + 2 * StepNo - 1
			' Searches upward in the task column from the row below WbsRowMax to the last filled
			' task cell, then extends to the last row of that block. For example, a last task on
			' row 20 with StepNo 2 gives row 21.
			WbsRowEd = .Cells(WbsRowMax + 1, WbsTask).End(XlDirection.xlUp).Row + StepNo - 1

			' An empty task list makes WbsRowEd = WbsRowSt-1. Otherwise the end is rounded up to a
			' whole block: with WbsRowSt 10, WbsRowEd 22 and StepNo 2, 13 Mod 2 = 1 moves WbsRowEd
			' to 23.
			If WbsRowEd < WbsRowSt Then
				WbsRowEd = WbsRowSt - 1
			Else
				memEd = (WbsRowEd - WbsRowSt + 1) Mod StepNo
				If memEd <> 0 Then WbsRowEd = WbsRowEd + StepNo - memEd
			End If
			.Range(RngNmWbsEd).Value = WbsRowEd

			' MaxDays is the number of columns left after the widest possible member area plus
			' five fixed columns. With WbsMemCol 10, WbsMemMax 20 and 16384 columns, memEd is 95
			' and MaxDays is 16288.
			memEd = WbsMemCol + WbsMemMax * 4 + 5
			MaxDays = (MaxCols - memEd) - 1
		End With

		'<Hist DataSheet> Examine upper limit
		UnProtectSheet(HistSheet)
		tgtSht = MyBook.Sheets(HistSheet)
		Dim UsedRowMax As Integer
		SetUsedRange(tgtSht, 0, 0, UsedRowMax, colDmy)
		' Finds the last filled row of column B and counts the rows from HistRowSt onward. With
		' HistRowSt 7 and last row 12 the count is 6. A result of zero or less, when only the
		' header is filled, becomes 0.
		NumHist = tgtSht.Cells(UsedRowMax + 1, 2).End(XlDirection.xlUp).Row
		NumHist = NumHist - HistRowSt + 1
		If NumHist <= 0 Then NumHist = 0
		ProtectSheet(HistSheet)

		tgtSht.Dispose()
		ProtectSheet(WbsSheet)
	End Sub

	'Search first_date and finish_date
	Friend Shared Sub GetProjectDuration(ByVal stRange As Range, ByVal edRange As Range, ByRef firstDate As Date, ByRef finishDate As Date, ByRef duration As Integer)

		'When no assigned Project_duration, return NG
		duration = -1
		' Both cells must hold dates; otherwise duration stays -1 and the two dates are left
		' unchanged.
		If Not (IsDate(stRange.Value) And IsDate(edRange.Value)) Then Exit Sub

		'When assigned, get first_date and finish_date
		firstDate = stRange.Value
		finishDate = edRange.Value

		'Get total_days for Project duration 
		duration = CInt(DateDiff("d", firstDate, finishDate))

	End Sub

	''' <summary>
	''' Reads the report weekday, the calendar start choice and the holiday colour from the base
	''' sheet. It copies the holiday marks and day numbers of the WBS header into the arrays and
	''' computes where the first report week begins and how many report weeks there are.
	''' </summary>
	Private Shared Sub GetCalData()

		'<EVM Base Sheet>
		Dim tgtSht1 As Worksheet = MyBook.Sheets(BaseSheet)

		'<WBS DataSheet>
		Dim tgtSht2 As Worksheet = MyBook.Sheets(WbsSheet)

		'<Latest EVM DataSheet>
		Dim tgtSht3 As Worksheet = MyBook.Sheets(EvmSheet2)

		'Set first_date and final_date for WbsGantt Calendar
		With tgtSht1
			Dim rng1 As Range = .Range(RngNmWeekDay)
			Dim val1 As String = rng1.Value
			Dim str1 As String = rng1.Validation.Formula1
			' The list comes from the weekday cell's validation. MakeCultureSheets rewrites that
			' validation from the Sunday-first DayNames, and it runs after this method, so the
			' list read here is the one left by the previous run.
			Dim DayNames As String() = Split(str1, ",")

			'Get ReportDay
			Dim iDY As Integer
			For iDY = LBound(DayNames) To UBound(DayNames)
				If val1 = DayNames(iDY) Then
					' ReportDay is 1-based, so with a Sunday-first list Sunday is 1, matching
					' Weekday with FirstDayOfWeek.Sunday. If the cell value is not in the list,
					' ReportDay keeps its previous value.
					ReportDay = iDY + 1
					Exit For
				End If
			Next iDY

			rng1 = Nothing

			'Chk in case Default
			If CStr(.Range(RngNmCalFirst).Value) = DayNames(0) Then
				G_cnsStartYobi = 1
			Else
				G_cnsStartYobi = 2
			End If

			CalType = 1
			HolidayColor = .Range(RngNmColorBarH).Interior.Color
		End With

		' The arrays are filled only when the Gantt has at least one column and the first task row
		' holds both a start and an end date. In every other case CalTotalDays becomes -1.
		If WbsGntEd >= WbsGntSt Then
			With tgtSht2
				If IsDate(.Cells(WbsRowSt, WbsSt).Value) And IsDate(.Cells(WbsRowSt, WbsEd).Value) Then

					CalEvlera = CalFirstDate
					' Gives 1 for Sunday through 7 for Saturday.
					CalFirstWeekDay = Weekday(CalFirstDate, FirstDayOfWeek.Sunday)

					' Holiday marks are on row WbsRowSt-4 and day numbers on row WbsRowSt-1. A
					' one-row range's Value is a 1-based two-dimensional array, hence the (1, i+1)
					' indexing.
					Dim HoliRng As Object(,) = .Range(.Cells(WbsRowSt - 4, WbsGntSt), .Cells(WbsRowSt - 4, WbsGntEd)).Value
					Dim DayRng As Object(,) = .Range(.Cells(WbsRowSt - 1, WbsGntSt), .Cells(WbsRowSt - 1, WbsGntEd)).Value

					' Both arrays get CalTotalDays+1 elements, and index 0 is the first project
					' day.
					ReDim CalHolidayArray(CalTotalDays), CalDayNoArray(CalTotalDays)
					Dim TnkCalDayNo, TnkCalNum As Integer
					Dim TnkFirstFlag, TnkCalFstDay As Integer
					TnkFirstFlag = 0
					TnkCalFstDay = 0
					ReportWeek1 = 0

					Dim i As Integer
					Dim d2 As Integer
					For i = 0 To CalTotalDays
						' Any non-blank mark is a holiday (1), as Update WBS takes it.
						TnkCalNum = If(Trim(CStr(HoliRng(1, i + 1))) = "", 0, 1)
						' CalDayNoArray later marks a month start wherever it holds 1.
						TnkCalDayNo = DayRng(1, i + 1)

						CalHolidayArray(i) = TnkCalNum
						CalDayNoArray(i) = TnkCalDayNo

						' Weekday number of day i. For example, a first day of 4 (Wednesday) with
						' i = 3 gives 7 Mod 7 = 0, which is turned into 7 (Saturday).
						d2 = (CalFirstWeekDay + i) Mod 7
						If d2 = 0 Then d2 = 7
						' ReportWeek1 is the index of the first report weekday that comes after at
						' least one working day, since TnkCalFstDay is incremented only after this
						' test. A Wednesday start with a Friday report day and no holidays gives
						' ReportWeek1 = 2. A Friday start skips day 0 and takes day 7.
						If TnkFirstFlag = 0 And d2 = ReportDay Then
							If TnkCalFstDay > 0 Then
								TnkFirstFlag = 1
								ReportWeek1 = i
							End If
						End If
						If CalHolidayArray(i) = 0 Then TnkCalFstDay += 1
					Next i

					HoliRng = Nothing
					DayRng = Nothing

					' Counts the days from ReportWeek1 to the end in 7-day weeks, with an extra
					' week for any remainder and one for the partial week before ReportWeek1. For
					' example, 30 days with ReportWeek1 2 leave 28, which is 4 weeks with
					' remainder 0, so the total is 5 weeks and ReportWeek2 becomes 7.
					d2 = CalTotalDays + 1 - ReportWeek1
					ReportWeeks = d2 \ 7
					ReportWeek2 = d2 Mod 7
					If ReportWeek2 > 0 Then ReportWeeks += 1
					If ReportWeek1 > 0 Then ReportWeeks += 1

					If ReportWeek2 = 0 Then ReportWeek2 = 7

				Else
					' Cancels the calendar even when GetProjectDuration found dates, because the
					' first task row lacks a start or end date.
					CalTotalDays = -1
				End If
			End With
		Else
			CalTotalDays = -1
		End If

		' Without a calendar the previous EVM date is the first task's start date. Otherwise it is
		' read from D2 of the latest EVM sheet.
		If CalTotalDays = -1 Then
			PreEvmDate = tgtSht2.Cells(WbsRowSt, WbsSt).Value
		Else
			PreEvmDate = tgtSht3.Cells(2, 4).Value
		End If

		'Dispose
		tgtSht2.Dispose()
		tgtSht1.Dispose()
		tgtSht3.Dispose()

	End Sub

	'Set Current Task Step_No
	Friend Shared Sub SetCurrentWbs()

		UnProtectSheet(WbsSheet)

		Dim tgtSht As Worksheet = MyBook.Sheets(WbsSheet)
		Dim TnkStep As Integer
		With tgtSht
			For i As Integer = WbsRowSt To WbsRowEd Step StepNo
				TnkStep = i + StepNo - 1

				'Delete
				.Cells(i, WbsPreNo).MergeArea.ClearContents()

				If CDbl(.Cells(TnkStep, WbsWl).Value) > 0 Or CDbl(.Cells(TnkStep, WbsPrg).Value) > 0 Then
					.Cells(i, WbsPreNo).Value = .Cells(i, WbsNo).Value
				End If
			Next i
		End With

		tgtSht.Dispose()
		ProtectSheet(WbsSheet)
	End Sub

	''' <summary>
	''' Rewrites the labels of every sheet from the resources in the current language, using
	''' BaseFont, CultureLang and DayNames set earlier. Each validation list is rebuilt in that
	''' language while keeping the position of the selected entry.
	''' </summary>
	Private Shared Sub MakeCultureSheets()

		'===== Change Language according to a system_culture language =====

		'-----<Constant>-----
		Dim PersonDay() As String = {"Person-day", "Person-month"}
		Dim PersonDayN() As String = {"人日", "人月"}

		Dim tgtSht2, tgtSht3 As Worksheet
		Dim chtObj As ChartObject
		Dim objChart As Chart
		Dim txtRange As TextRange2
		Dim objAxis As Axis
		Dim fontSize As Single
		Dim str1, ValStr, str2 As String
		Dim ValList As String()
		Dim xx, mm, yy, rr As Integer

		'-----Culture setting in Base Sheet-----
		Dim tgtSht As Worksheet = MyBook.Sheets(BaseSheet)
		' When B2 of the base sheet already equals this resource title, the whole method is
		' skipped.
		If CStr(tgtSht.Range("B2").Value) = My.Resources.TitleSht1_1 Then
			tgtSht.Dispose()
			Exit Sub
		End If

		Dim rng1, rng2 As Range
		Dim HoliRng As Object(,)
		Dim rTop, rBase, rDay, holiNo As Integer
		Dim nextdate As Date

		With tgtSht
			Call UnProtectSheet(BaseSheet)
			.Cells.Font.Name = BaseFont

			.Range("B1").Value = My.Resources.TitleSht1_1
			.Range("E2").Value = My.Resources.TitleSht1_1_N

			' Labels are placed by the row of each named cell, so they follow the named cells if
			' rows move.
			mm = .Range(RngNmCalFirst).Row
			.Cells(mm - 1, 2).Value = My.Resources.TitleSht1_2
			.Cells(mm, 2).Value = My.Resources.TitleSht1_2_1
			mm = .Range(RngNmWeekDay).Row
			.Cells(mm, 2).Value = My.Resources.TitleSht1_2_2

			'Change language in first weekday
			ValStr = CStr(.Range(RngNmCalFirst).Value)
			With .Range(RngNmCalFirst).Validation
				str1 = .Formula1
				ValList = Split(str1, ",")
				xx = -1
				For yy = LBound(ValList) To UBound(ValList)
					If ValStr = ValList(yy) Then
						xx = yy
						Exit For
					End If
				Next yy
				If xx = -1 Then xx = 0
				.Delete()
				str1 = DayNames(0) + "," + DayNames(1)
				.Add(XlDVType.xlValidateList, XlDVAlertStyle.xlValidAlertStop, Nothing, str1)
			End With
			.Range(RngNmCalFirst).Value = DayNames(xx)

			'Change language in DayNames
			ValStr = CStr(.Range(RngNmWeekDay).Value)

			With .Range(RngNmWeekDay).Validation
				str1 = .Formula1
				ValList = Split(str1, ",")
				xx = -1
				For yy = LBound(ValList) To UBound(ValList)
					If ValStr = ValList(yy) Then
						xx = yy
						Exit For
					End If
				Next yy
				If xx = -1 Then xx = 0
				.Delete()
				str1 = String.Join(",", DayNames)
				.Add(XlDVType.xlValidateList, XlDVAlertStyle.xlValidAlertStop, Nothing, str1)
			End With
			.Range(RngNmWeekDay).Value = DayNames(xx)

			mm = .Range(RngNmCostUnit).Row
			.Cells(mm, 2).Value = My.Resources.TitleSht1_2_3

			'Change language in Unit
			ValStr = CStr(.Range(RngNmCostUnit).Value)
			With .Range(RngNmCostUnit).Validation
				str1 = .Formula1
				ValList = Split(str1, ",")
				xx = -1
				For yy = LBound(ValList) To UBound(ValList)
					If ValStr = ValList(yy) Then
						xx = yy
						Exit For
					End If
				Next yy
				If xx = -1 Then xx = 0
				.Delete()
				If CultureLang = Lang_ja Then
					str1 = String.Join(",", PersonDayN)
				Else
					str1 = String.Join(",", PersonDay)
				End If
				.Add(XlDVType.xlValidateList, XlDVAlertStyle.xlValidAlertStop, Nothing, str1)
			End With
			If CultureLang = Lang_ja Then
				.Range(RngNmCostUnit).Value = PersonDayN(xx)
			Else
				.Range(RngNmCostUnit).Value = PersonDay(xx)
			End If

			.Cells(mm + 1, 2).Value = My.Resources.TitleSht1_2_4
			.Cells(mm + 2, 2).Value = My.Resources.TitleSht1_2_5
			.Cells(mm + 1, 3).Value = My.Resources.TitleSht1_2_4_1
			.Cells(mm + 2, 3).Value = My.Resources.TitleSht1_2_5_1
			.Cells(mm + 3, 3).Value = My.Resources.TitleSht1_2_5_2

			'Col_Pro. color
			mm = .Range(RngNmColorTL0).Row
			.Cells(mm - 1, 6).Value = My.Resources.TitleSht1_3
			.Range(RngNmColorTL0).Value = My.Resources.TitleSht1_3_1
			.Range(RngNmColorTL1).Value = My.Resources.TitleSht1_3_2
			.Range(RngNmColorTLx).Value = My.Resources.TitleSht1_3_3
			.Range(RngNmColorBarH).Value = My.Resources.TitleSht1_3_4
			.Range(RngNmColorBarP).Value = My.Resources.TitleSht1_3_5
			.Range(RngNmColorBarA).Value = My.Resources.TitleSht1_3_6

			'Resouce Color setting
			mm = ResRowSt - 2
			.Cells(mm, 2).Value = My.Resources.TitleSht1_4
			.Cells(mm, 5).Value = My.Resources.TitleSht1_4_N
			mm = ResRowSt - 1
			.Cells(mm, 3).Value = My.Resources.TitleSht1_4_1
			.Cells(mm, 4).Value = My.Resources.TitleSht1_4_2
			.Cells(mm, 5).Value = My.Resources.TitleSht1_4_3
			.Cells(mm, 6).Value = My.Resources.TitleSht1_4_4
			.Cells(mm, 7).Value = My.Resources.TitleSht1_4_5

			'-------- Culture in Event_Description for WBS-sheet --------
			.Range("I1").Value = My.Resources.TextComboBoxEvent_1
			.Range("I2").Value = My.Resources.TextComboBoxEvent_2
			.Range("I3").Value = My.Resources.TextComboBoxEvent_3
			.Range("I4").Value = My.Resources.TextComboBoxEvent_4
			.Range("I5").Value = My.Resources.TextComboBoxEvent_5
			.Range("I6").Value = My.Resources.TextComboBoxEvent_6
			.Range("I7").Value = My.Resources.TextComboBoxEvent_7
			.Range("I8").Value = My.Resources.TextComboBoxEvent_8

			' Column J repeats I1 and I4 through I8, leaving out I2 and I3.
			.Range("J1").Value = .Range("I1").Value
			.Range("J2").Value = .Range("I4").Value
			.Range("J3").Value = .Range("I5").Value
			.Range("J4").Value = .Range("I6").Value
			.Range("J5").Value = .Range("I7").Value
			.Range("J6").Value = .Range("I8").Value

			Call ProtectSheet(BaseSheet)
		End With

		'-----Culture setting in WBS Sheet-----
		tgtSht2 = MyBook.Sheets(WbsSheet)
		With tgtSht2
			Call UnProtectSheet(WbsSheet)
			.Cells.Font.Name = BaseFont

			.Cells(1, WbsSeq).Value = My.Resources.TitleSht2
			mm = .Range(RngNmCnfDate).Row
			.Cells(mm, WbsSeq).Value = My.Resources.TitleSht2_CD

			' mm is the field header row, three rows above the first task row; the lines above it
			' hold title text in the progress column.
			mm = WbsRowSt - 3
			.Cells(mm - 3, WbsPrg).Value = My.Resources.TitleSht2_C_1
			.Cells(mm - 2, WbsPrg).Value = My.Resources.TitleSht2_C_2
			ValStr = My.Resources.TitleSht2_C_3_1
			' The caption suffix depends on whether the calendar-type cell holds exactly "Day".
			If CStr(.Range(RngNmCalType).Value) = "Day" Then
				str2 = My.Resources.TitleSht2_C_3_2
			Else
				str2 = My.Resources.TitleSht2_C_3_3
			End If
			.Cells(mm - 1, WbsPrg).Value = ValStr & str2

			.Cells(mm, WbsTask).Value = My.Resources.TitleSht2_F1
			.Cells(mm + 1, WbsTask).Value = My.Resources.TitleSht2_F1_1

			.Cells(mm, WbsDoc).Value = My.Resources.TitleSht2_F2_1 & vbLf & My.Resources.TitleSht2_F2_2

			.Cells(mm, WbsStatus).Value = My.Resources.TitleSht2_F3_1 & vbLf & My.Resources.TitleSht2_F3_2

			.Cells(mm, WbsMemCol).Value = My.Resources.TitleSht2_F4

			xx = 0
			' One labelled group per member in four-column steps. With WbsMemCol 10 and WbsPlnAct
			' 23, yy is 11, 15 and 19, giving members 1 to 3.
			For yy = WbsMemCol + 1 To WbsPlnAct - 4 Step 4
				xx += 1
				.Cells(mm, yy).Value = My.Resources.TitleSht2_F4_1 & xx
				.Cells(mm + 1, yy).Value = My.Resources.TitleSht2_F4_2
				.Cells(mm + 1, yy + 1).Value = My.Resources.TitleSht2_F4_3
				.Cells(mm + 1, yy + 2).Value = My.Resources.TitleSht2_F4_4
				.Cells(mm + 1, yy + 3).Value = My.Resources.TitleSht2_F4_5
			Next yy

			ValStr = My.Resources.TitleSht2_F5_1 + vbLf + My.Resources.TitleSht2_F5_2
			.Cells(mm, WbsPlnAct).Value = ValStr

			' Labels the plan and actual rows of the first two blocks; the branch below copies
			' them into blocks three onward.
			.Cells(WbsRowSt, WbsPlnAct).Value = My.Resources.TitleSht2_F5_1
			.Cells(WbsRowSt + StepNo, WbsPlnAct).Value = My.Resources.TitleSht2_F5_1
			.Cells(WbsRowSt + 1, WbsPlnAct).Value = My.Resources.TitleSht2_F5_2
			.Cells(WbsRowSt + StepNo + 1, WbsPlnAct).Value = My.Resources.TitleSht2_F5_2

			.Cells(mm, WbsSt).Value = My.Resources.TitleSht2_F4_3

			.Cells(mm, WbsEd).Value = My.Resources.TitleSht2_F4_4

			ValStr = My.Resources.TitleSht2_F6
			' Spaces in the resource text become line breaks, so the header is split over several
			' lines.
			ValStr = Replace(ValStr, " ", vbLf)
			With .Cells(mm, WbsWl)
				' Appends the cost unit just written on the base sheet, so the header uses the
				' same unit.
				.Value = ValStr & vbLf & "(" & CStr(tgtSht.Range(RngNmCostUnit).Value) & ")"
				If CultureLang = Lang_ja Then
					fontSize = 11
				Else
					fontSize = 9
				End If
				.Font.Size = fontSize
			End With
			.Cells(mm, WbsPrg).Value = My.Resources.TitleSht2_F7
			.Cells(mm + 1, WbsPrg).Value = My.Resources.TitleSht2_F5_1
			.Cells(mm + 2, WbsPrg).Value = My.Resources.TitleSht2_F5_2

			'-----Culture Setting Gantt-Calendar-----
			If WbsRowEd <= WbsRowSt + StepNo - 1 Then
				.Cells(WbsRowSt, WbsTask).Value = My.Resources.TitleSht2_1
			ElseIf WbsRowEd >= WbsRowSt + 3 * StepNo - 1 Then
				For yy = WbsRowSt + 2 * StepNo To WbsRowEd Step StepNo
					.Range(.Cells(yy, WbsPlnAct), .Cells(yy + 1, WbsPlnAct)).Value = .Range(.Cells(WbsRowSt, WbsPlnAct), .Cells(WbsRowSt + 1, WbsPlnAct)).Value
				Next yy
			End If

			'Recovery weekday
			If WbsGntEd >= WbsGntSt Then
				If IsDate(.Cells(WbsRowSt, WbsSt).Value) And IsDate(.Cells(WbsRowSt, WbsEd).Value) Then
					rTop = 3
					rBase = WbsRowSt - 3
					rDay = rBase + 1
					ValStr = CStr(.Cells(rDay, WbsGntSt).Value)
					' The Gantt header is rebuilt only when its first day name differs from the
					' expected two-character name, which is the case when the language has
					' changed.
					If ValStr <> DayNames2(CalFirstWeekDay - 1) Then
						rng1 = .Range(.Cells(rTop, WbsGntSt), .Cells(rDay, WbsGntEd))
						HoliRng = rng1.Value
						' Array row 1 gets the holiday flag (left empty for working days), row 2 a
						' month label, and row 3 the short day name, all in one array written back
						' at once.
						For yy = 1 To WbsGntEd - WbsGntSt + 1
							holiNo = CalHolidayArray(yy - 1)
							If holiNo = 0 Then
								HoliRng(1, yy) = Nothing
							Else
								HoliRng(1, yy) = holiNo
							End If
							rr = (CalFirstWeekDay + yy - 1) Mod 7
							If rr = 0 Then rr = 7
							HoliRng(3, yy) = DayNames2(rr - 1)
							' A month label goes in the first column and wherever the stored day
							' number is 1. The leading apostrophe keeps Excel from turning the
							' text into a date.
							If yy = 1 Or CalDayNoArray(yy - 1) = 1 Then
								nextdate = DateAdd("d", yy - 1, CalFirstDate)
								If CultureLang = Lang_ja Then
									HoliRng(2, yy) = "'" & CStr(Year(nextdate)) & "年" & CStr(Month(nextdate)) & "月"
								Else
									HoliRng(2, yy) = "'" & nextdate.ToString("MMM yyyy")
								End If
							Else
								HoliRng(2, yy) = Nothing
							End If
						Next yy
						rng1.Value = HoliRng
						rng1.Dispose()
						HoliRng = Nothing
					End If
				End If
			End If

			Call ProtectSheet(WbsSheet)
		End With

		tgtSht3 = MyBook.Sheets(GraphSheet)
		With tgtSht3
			Call UnProtectSheet(GraphSheet)
			.Cells.Font.Name = BaseFont

			.Cells(1, GrfColTitle).Value = My.Resources.TitleSht3
			.Cells(2, GrfColTitle + 1).Value = My.Resources.TitleSht3_1

			'-----Culture Setting Evm-Graph-----
			.Cells(GrfRowTitle + 1, GrfColTitle).Value = My.Resources.TitleSht3_2

			'Set Culture for Chart
			If CType(.ChartObjects(), ChartObjects).Count <> 0 Then
				chtObj = CType(.ChartObjects(1), ChartObject)
				objChart = chtObj.Chart
				txtRange = objChart.ChartArea.Format.TextFrame2.TextRange
				With txtRange.Font
					.NameComplexScript = BaseFont
					' The East Asian font is set only for Japanese.
					If CultureLang = Lang_ja Then .NameFarEast = BaseFont
					.Name = BaseFont
				End With

				ValStr = My.Resources.TitleSht3_3 + " ("
				ValStr = ValStr + CStr(tgtSht.Range(RngNmCostUnit).Value) + ")"

				With objChart
					.ChartTitle.Text = My.Resources.TitleSht3
					objAxis = CType(.Axes(XlAxisType.xlValue, XlAxisGroup.xlPrimary), Axis)
					objAxis.AxisTitle.Text = ValStr
					objAxis = CType(.Axes(XlAxisType.xlCategory, XlAxisGroup.xlPrimary), Axis)
					objAxis.AxisTitle.Text = My.Resources.TitleSht3_2
				End With
				txtRange.Dispose()
				objAxis.Dispose()
				objChart.Dispose()
				chtObj.Dispose()
			End If

			Call ProtectSheet(GraphSheet)
		End With

		tgtSht3 = MyBook.Sheets(AnlSheet)
		With tgtSht3
			Call UnProtectSheet(AnlSheet)
			.Cells.Font.Name = BaseFont

			'-----Culture Setting-----
			.Range("B1").Value = My.Resources.TitleSht4
			.Range("C2").Value = My.Resources.TitleSht4_1
			.Range("D4").Value = My.Resources.TitleSht4_3
			.Range("E4").Value = My.Resources.TitleSht4_4
			.Range("E6").Value = My.Resources.TitleSht4_5
			.Range("F6").Value = My.Resources.TitleSht4_6

			.Range("G3").Value = My.Resources.TitleSht45_1
			.Range("G4").Value = My.Resources.TitleSht45_2_1 + vbLf + My.Resources.TitleSht45_2_2

			.Range("H4").Value = My.Resources.TitleSht45_3_1 + vbLf + My.Resources.TitleSht45_3_2

			.Range("I4").Value = My.Resources.TitleSht45_4_1 + vbLf + My.Resources.TitleSht45_4_2

			.Range("J4").Value = My.Resources.TitleSht45_5_1 + vbLf + My.Resources.TitleSht45_5_2

			.Range("K4").Value = My.Resources.TitleSht45_6_1
			' English adds a third caption line to K4, M4 and O4.
			If CultureLang <> Lang_ja Then _
				.Range("K4").Value = CStr(.Range("K4").Value) + vbLf + My.Resources.TitleSht45_6_2

			.Range("L3").Value = My.Resources.TitleSht45_7
			.Range("L4").Value = My.Resources.TitleSht45_8_1 + vbLf + My.Resources.TitleSht45_8_2
			.Range("M4").Value = My.Resources.TitleSht45_9_1 + vbLf + My.Resources.TitleSht45_9_2
			If CultureLang <> Lang_ja Then _
				.Range("M4").Value = CStr(.Range("M4").Value) + vbLf + My.Resources.TitleSht45_9_3

			.Range("N4").Value = My.Resources.TitleSht45_10_1 + vbLf + My.Resources.TitleSht45_10_2
			.Range("O4").Value = My.Resources.TitleSht45_11_1 + vbLf + My.Resources.TitleSht45_11_2
			If CultureLang <> Lang_ja Then
				.Range("O4").Value = CStr(.Range("O4").Value) + vbLf + My.Resources.TitleSht45_11_3
			End If

			.Range("P4").Value = My.Resources.TitleSht45_12
			.Range("P5").Value = My.Resources.TitleSht45_13
			.Range("Q5").Value = My.Resources.TitleSht45_14

			.Range("R3").Value = My.Resources.TitleSht45_15
			.Range("W3").Value = My.Resources.TitleSht45_16
			.Range("AB3").Value = My.Resources.TitleSht45_17

			' yy takes 18, 23 and 28, the columns of R3, W3 and AB3, so each of the three groups
			' gets the same five-column sub-headers.
			For yy = 18 To 28 Step 5
				.Cells(4, yy).Value = My.Resources.TitleSht45_18
				.Cells(4, yy + 3).Value = My.Resources.TitleSht45_19
				.Cells(5, yy).Value = My.Resources.TitleSht45_20
				.Cells(5, yy + 1).Value = My.Resources.TitleSht45_21
				.Cells(5, yy + 2).Value = My.Resources.TitleSht45_22
				.Cells(5, yy + 3).Value = My.Resources.TitleSht45_23
				.Cells(5, yy + 4).Value = My.Resources.TitleSht45_24
			Next yy

			If CultureLang = Lang_ja Then
				.Range("G4:M5").Font.Size = 11
				.Range("N4:O5").Font.Size = 8
			Else
				.Range("G4:H5").Font.Size = 8
				.Range("I4:L5").Font.Size = 11
				.Range("M4:M5").Font.Size = 8
				.Range("N4:N5").Font.Size = 11
				.Range("O4:O5").Font.Size = 8
			End If

			'Header range to copy to Hist-Sheet
			rng1 = .Range("G3:AF5")
			Call ProtectSheet(AnlSheet)
		End With

		'For Hist-Sheet-Data overview
		tgtSht3 = MyBook.Sheets(HistSheet)
		With tgtSht3
			Call UnProtectSheet(HistSheet)
			.Cells.Font.Name = BaseFont

			.Range("B1").Value = My.Resources.TitleSht5

			ValStr = My.Resources.TitleSht5_1
			' The formula joins the localized text with WBS cell G7, quoting the sheet name. It is
			' rewritten only if B2 already holds a formula.
			str2 = "'" + WbsSheet + "'!$G$7"
			If .Range("B2").HasFormula Then
				.Range("B2").Formula = "=""" + ValStr + """ & " + str2
			End If

			.Range("C4").Value = My.Resources.TitleSht5_2
			' The project start and end are copied from the first task row only when they are
			' dates.
			If IsDate(tgtSht2.Cells(WbsRowSt, WbsSt).Value) Then _
				.Range("D4").Value = tgtSht2.Cells(WbsRowSt, WbsSt).Value

			.Range("C5").Value = My.Resources.TitleSht5_3
			If IsDate(tgtSht2.Cells(WbsRowSt, WbsEd).Value) Then _
				.Range("D5").Value = tgtSht2.Cells(WbsRowSt, WbsEd).Value

			.Range("C6").Value = My.Resources.TitleSht5_4
			rng2 = .Range("E3:AD5")
			Call CopyRangeTask(rng1, rng2)
			rng1.Dispose()
			rng2.Dispose()

			Call ProtectSheet(HistSheet)
		End With


		'---------------For Description Sheet---------------
		tgtSht3 = MyBook.Sheets(DescSheet)
		With tgtSht3
			Call UnProtectSheet(DescSheet)
			.Cells.Font.Name = BaseFont

			.Range("B1").Value = My.Resources.TitleSht6
			.Range("B3").Value = My.Resources.TitleSht6_1
			.Range("B7").Value = My.Resources.TitleSht6_2
			.Range("B8").Value = My.Resources.TitleSht6_2_1
			.Range("C8").Value = My.Resources.TitleSht6_2_2
			.Range("F8").Value = My.Resources.TitleSht6_2_3
			.Range("F13").Value = My.Resources.TitleSht6_2_4

			.Range("B15").Value = My.Resources.TitleSht6_3
			.Range("B16").Value = My.Resources.TitleSht6_2_1
			.Range("C16").Value = My.Resources.TitleSht6_2_2
			.Range("F16").Value = My.Resources.TitleSht6_2_3

			.Range("B24").Value = My.Resources.TitleSht6_4
			.Range("B30").Value = My.Resources.TitleSht6_2_1
			.Range("C30").Value = My.Resources.TitleSht6_2_2
			.Range("F30").Value = My.Resources.TitleSht6_2_3

			' Columns D to H are shown, then one of each pair is hidden by language: E and H for
			' Japanese, D and G otherwise.
			.Columns("D:H").Hidden = False
			If CultureLang = Lang_ja Then
				.Columns("E").Hidden = True
				.Columns("H").Hidden = True
			Else
				.Columns("D").Hidden = True
				.Columns("G").Hidden = True
			End If

			Call ProtectSheet(DescSheet)

		End With


		'---------------For WholeSchedule Calendar---------------
		tgtSht3 = MyBook.Sheets(WlSheet)
		With tgtSht3
			Call UnProtectSheet(WlSheet)
			.Cells.Font.Name = BaseFont

			.Range("B1").Value = My.Resources.TitleSht7_1
			.Range("B3").Value = My.Resources.TitleSht7_2
			.Range("D3").Value = My.Resources.TitleSht7_3
			.Range("E3").Value = My.Resources.TitleSht7_4
			.Range("F3").Value = My.Resources.TitleSht7_5
			ValStr = My.Resources.TitleSht7_6
			ValStr = Replace(ValStr, " ", vbLf)
			' Builds the same workload header as on the WBS sheet, with the cost unit appended.
			.Range("G3").Value = ValStr + vbLf + "(" + CStr(tgtSht.Range(RngNmCostUnit).Value) + ")"
			Call ProtectSheet(WlSheet)
		End With

		'---------------For EVM Sheets---------------
		tgtSht3 = MyBook.Sheets(EvmSheet1)
		With tgtSht3
			Call UnProtectSheet(EvmSheet1)
			.Cells.Font.Name = BaseFont

			.Range("B1").Value = My.Resources.TitleSht89_1
			.Range("C2").Value = My.Resources.TitleSht89_2
			.Range("D4").Value = My.Resources.TitleSht89_3
			.Range("E4").Value = My.Resources.TitleSht89_4
			.Range("E7").Value = My.Resources.TitleSht89_5
			Call ProtectSheet(EvmSheet1)
		End With

		tgtSht3 = MyBook.Sheets(EvmSheet2)
		With tgtSht3
			Call UnProtectSheet(EvmSheet2)
			.Cells.Font.Name = BaseFont

			.Range("B1").Value = My.Resources.TitleSht89_1
			.Range("C2").Value = My.Resources.TitleSht89_2
			.Range("D4").Value = My.Resources.TitleSht89_3
			.Range("E4").Value = My.Resources.TitleSht89_4
			.Range("E7").Value = My.Resources.TitleSht89_5
			Call ProtectSheet(EvmSheet2)
		End With

		'Dispose
		tgtSht3.Dispose()
		tgtSht.Dispose()
		tgtSht2.Dispose()

	End Sub

End Class
