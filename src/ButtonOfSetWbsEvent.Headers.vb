' Builds the date headers for the WBS Gantt sheet and the EVM report sheet, and turns a task's day
' span into report week numbers. SetDailyCalendar formats the Gantt header and the task grid, then
' fills a four-row header block (holiday, month label, weekday name, day number). Its data comes
' from the shared per-day arrays CalHolidayArray and CalDayNoArray, indexed by day offset from
' CalFirstDate, and from CalFirstWeekDay. EvmHeader splits the same span into ReportWeeks weeks:
' the first has ReportWeek1 days, the last ReportWeek2 and the rest seven. For each week it writes
' a label, the start and end dates and a working-day count. GetTaskWeek applies the same week
' split, so its week numbers line up with EvmHeader's columns.
Option Strict Off
Option Explicit On

Imports NetOffice.ExcelApi
Imports NetOffice.ExcelApi.Enums
Imports Microsoft.VisualBasic.FileIO

Partial Friend Class ButtonOfSetWbsEvent

    '***************************************************************
    '*  Subroutine Name : SetDailyCalendar
    '*  Function        : Create a daily calendar for WBS Gantt
    '***************************************************************
    Private Sub SetDailyCalendar()

        Dim myWbsSheet As Worksheet
        Dim HeaderRows As Range
        Dim ArrayCal As Object(,)
        Dim MaxRow As Integer
        Dim MaxCol As Integer
        Dim CellColor As Integer
        Dim ProgRate As Integer
        Dim ProgPos As Integer
        Dim ProgMax As Integer
        Dim i As Integer
        Dim j As Integer
        Dim Dt2 As Date
        Dim yearNo As Integer
        Dim monthNo As Integer
        Dim holDay As Integer

        'Font color settings
        Dim colorBlack As Integer = RGB(0, 0, 0)
        Dim colorRed As Integer = RGB(255, 0, 0)
        Dim AryRow As Integer
        Dim ProgBox As Integer
        Dim topRow As Integer
        Dim holRow As Integer
        Dim startRow As Integer, endRow As Integer

        '入力エリアの定義
        If WbsGntEd < WbsGntSt Then Exit Sub

        'リボンの見出し行のセル背景色を取得。
        'Retrieve cell background colors for GanttChart header
        myWbsSheet = MyBook.Sheets(WbsSheet)
        With myWbsSheet
            '固定行の設定
            '3行固定 Fixed rows to three lines
            'startRow check
            If Not (IsDate(.Cells(WbsRowSt, WbsSt).Value)) Or Not (IsDate(.Cells(WbsRowSt, WbsEd).Value)) Then
                ' The sheet proxy is released before this early exit as well, because no calendar
                ' is drawn unless both the start and end cells of the first task row hold dates.
                myWbsSheet.Dispose()
                Exit Sub
            End If
            'Return color value of WBS Seq 
            CellColor = .Cells(WbsRowSt - 3, WbsSeq).Interior.Color
            ' The header rows are placed relative to WbsRowSt: startRow is three rows above the
            ' first task row, AryRow and endRow follow it, while topRow and holRow are fixed. The
            ' block from holRow to endRow is later read as ArrayCal, whose row k maps to sheet row
            ' holRow + k - 1, so array rows 1 to 4 hold holiday, month label, weekday and day
            ' number.
            topRow = 1
            holRow = 3
            startRow = WbsRowSt - 3
            AryRow = startRow + 1
            endRow = startRow + 2
            ' Set Column width
            .Range(.Columns(WbsGntSt), .Columns(WbsGntEd)).ColumnWidth = 2.0

            'セルの初期化（罫線と行頭）
            SetUsedRange(myWbsSheet, WbsRowMax, WbsGntEd, MaxRow, MaxCol)

            ' ------- Initialize GanttCalendar section -------
            'セルの背景色設定（日付上部）
            With .Range(.Cells(topRow, WbsGntSt), .Cells(startRow, WbsGntEd))
                ' The band from topRow to startRow gets an outer box and horizontal rules but no
                ' vertical rules, and it is left aligned without shrinking, so a month label
                ' written in one cell can run across the empty day cells to its right.
                .HorizontalAlignment = XlHAlign.xlHAlignLeft
                .VerticalAlignment = XlVAlign.xlVAlignCenter
                .ShrinkToFit = False
                .Interior.ColorIndex = XlColorIndex.xlColorIndexAutomatic
                .Borders.ColorIndex = XlColorIndex.xlColorIndexAutomatic
                '上罫線
                With .Borders(XlBordersIndex.xlEdgeTop)
                    .LineStyle = XlLineStyle.xlContinuous
                    .Weight = XlBorderWeight.xlThin
                End With
                '下罫線
                With .Borders(XlBordersIndex.xlInsideHorizontal)
                    .LineStyle = XlLineStyle.xlContinuous
                    .Weight = XlBorderWeight.xlThin
                End With
                '下罫線
                With .Borders(XlBordersIndex.xlEdgeBottom)
                    .LineStyle = XlLineStyle.xlContinuous
                    .Weight = XlBorderWeight.xlThin
                End With
                '左罫線
                With .Borders(XlBordersIndex.xlEdgeLeft)
                    .LineStyle = XlLineStyle.xlContinuous
                    .Weight = XlBorderWeight.xlThin
                End With
                '右罫線
                With .Borders(XlBordersIndex.xlEdgeRight)
                    .LineStyle = XlLineStyle.xlContinuous
                    .Weight = XlBorderWeight.xlThin
                End With
                .Borders(XlBordersIndex.xlInsideVertical).LineStyle = NetOffice.ExcelApi.Enums.Constants.xlNone
            End With

            'セルの背景色設定（日付部分）
            With .Range(.Cells(holRow, WbsGntSt), .Cells(holRow, WbsGntEd))
                .HorizontalAlignment = XlHAlign.xlHAlignCenter
            End With

            'セルの背景色設定（祝日部分）
            With .Range(.Cells(startRow, WbsGntSt), .Cells(startRow, WbsGntEd))
                ' The startRow band takes the background read from the WBS Seq header cell, so the
                ' calendar header matches the task table header.
                .Interior.Color = CellColor
            End With

            'セルの背景色設定（日付下部）
            With .Range(.Cells(AryRow, WbsGntSt), .Cells(endRow, WbsGntEd))
                ' Weekday and day-number rows shrink their text to fit the narrow day columns and
                ' get a hairline grid between days.
                .HorizontalAlignment = XlHAlign.xlHAlignCenter
                .VerticalAlignment = XlVAlign.xlVAlignCenter
                .ShrinkToFit = True
                .Interior.ColorIndex = XlColorIndex.xlColorIndexAutomatic
                .Borders.ColorIndex = XlColorIndex.xlColorIndexAutomatic
                '上罫線
                With .Borders(XlBordersIndex.xlEdgeTop)
                    .LineStyle = XlLineStyle.xlContinuous
                    .Weight = XlBorderWeight.xlThin
                End With
                '下罫線
                With .Borders(XlBordersIndex.xlEdgeBottom)
                    .LineStyle = XlLineStyle.xlContinuous
                    .Weight = XlBorderWeight.xlThin
                End With
                With .Borders(XlBordersIndex.xlInsideHorizontal)
                    .LineStyle = XlLineStyle.xlContinuous
                    .Weight = XlBorderWeight.xlHairline
                End With
                '左罫線
                With .Borders(XlBordersIndex.xlEdgeLeft)
                    .LineStyle = XlLineStyle.xlContinuous
                    .Weight = XlBorderWeight.xlThin
                End With
                With .Borders(XlBordersIndex.xlEdgeRight)
                    .LineStyle = XlLineStyle.xlContinuous
                    .Weight = XlBorderWeight.xlThin
                End With
                With .Borders(XlBordersIndex.xlInsideVertical)
                    .LineStyle = XlLineStyle.xlContinuous
                    .Weight = XlBorderWeight.xlHairline
                End With
            End With

            'ガントチャート部分（①の罫線）
            For i = WbsRowSt To WbsRowMax Step StepNo
                ' Each block of StepNo task rows is bordered as one unit: a thin bottom edge and
                ' hairline inner rules in palette index 15, and thin automatic left and right
                ' edges framing the whole Gantt width. Example: with StepNo 2, rows WbsRowSt and
                ' WbsRowSt + 1 form the first box.
                With .Range(.Cells(i, WbsGntSt), .Cells(i + StepNo - 1, WbsGntEd))
                    .HorizontalAlignment = XlHAlign.xlHAlignLeft
                    .VerticalAlignment = XlVAlign.xlVAlignCenter
                    .ShrinkToFit = False
                    .Interior.ColorIndex = XlColorIndex.xlColorIndexAutomatic
                    .Interior.Pattern = XlPattern.xlPatternAutomatic
                    '下罫線
                    With .Borders(XlBordersIndex.xlEdgeBottom)
                        .LineStyle = XlLineStyle.xlContinuous
                        .Weight = XlBorderWeight.xlThin
                        .ColorIndex = 15
                    End With
                    With .Borders(XlBordersIndex.xlInsideHorizontal)
                        .LineStyle = XlLineStyle.xlContinuous
                        .Weight = XlBorderWeight.xlHairline
                        .ColorIndex = 15
                    End With
                    '左罫線
                    With .Borders(XlBordersIndex.xlEdgeLeft)
                        .LineStyle = XlLineStyle.xlContinuous
                        .Weight = XlBorderWeight.xlThin
                        .ColorIndex = XlColorIndex.xlColorIndexAutomatic
                    End With
                    '右罫線
                    With .Borders(XlBordersIndex.xlEdgeRight)
                        .LineStyle = XlLineStyle.xlContinuous
                        .Weight = XlBorderWeight.xlThin
                        .ColorIndex = XlColorIndex.xlColorIndexAutomatic
                    End With
                End With
            Next i

            '日付部分のデータ作成
            HeaderRows = .Range(.Cells(holRow, WbsGntSt), .Cells(endRow, WbsGntEd))
            ' The whole header block is read into an array once and written back once after the
            ' loop, which avoids one worksheet call per cell; ArrayCal is 1-based in both
            ' dimensions, and its column ProgRate matches sheet column i.
            ArrayCal = HeaderRows.Value
            ProgRate = 0
            ProgMax = WbsGntEd - WbsGntSt + 1
            ProgPos = WbsGntSt
            For i = WbsGntSt To WbsGntEd
                ' Calculate for StatusBar
                ProgRate = i - WbsGntSt + 1
                ' ProgBox is the filled part of the status bar gauge and MaxBox - ProgBox the
                ' empty part, so together they make MaxBox characters.
                ProgBox = CalcProgress(ProgRate, ProgMax)
                ' Update statusbar
                MyApp.StatusBar = My.Resources.Resources.TextCalendarHandler_1 & StrDup(ProgBox, CharRectBlack) & StrDup(MaxBox - ProgBox, CharRectWhite)

                ' CalHolidayArray and CalDayNoArray are 0-based by day offset, so column i reads
                ' index i - WbsGntSt and both arrays must cover WbsGntEd - WbsGntSt + 1 days. A
                ' nonzero value marks a holiday and is itself written into the holiday row.
                holDay = CalHolidayArray(ProgRate - 1)
                If holDay = 0 Then
                    'Clear holiday value
                    ArrayCal(1, ProgRate) = Nothing
                Else
                    'Set holiday value
                    ArrayCal(1, ProgRate) = holDay
                End If
                '
                If holDay <> 0 Then
                    'Set cell color if the date is holiday
                    With .Range(.Cells(AryRow, i), .Cells(WbsRowEd, i))
                        ' A holiday column is shaded with HolidayColor from the weekday row down
                        ' to the last task row, and its header text turns red.
                        .Interior.Pattern = XlPattern.xlPatternAutomatic
                        .Interior.Color = HolidayColor
                        .Font.Color = colorBlack
                    End With
                    'Set font color for holiday
                    With .Range(.Cells(AryRow, i), .Cells(endRow, i))
                        .Font.Color = colorRed
                    End With
                Else
                    'Clear contents of holiday
                    .Cells(holRow, i).ClearContents()
                    'If formerly holiday, reset the interior
                    If CInt(.Cells(AryRow, i).Font.Color) = colorRed Then
                        ' Red font in the weekday row is the marker this code uses for a column
                        ' that was a holiday on an earlier run. Such a column gets its automatic
                        ' fill and black header text back; columns that were not red are left
                        ' untouched.
                        With .Range(.Cells(AryRow, i), .Cells(WbsRowEd, i))
                            .Interior.Pattern = XlPattern.xlPatternAutomatic
                            .Interior.ColorIndex = XlColorIndex.xlColorIndexAutomatic
                        End With
                        ' Set font color to black for non-holiday
                        With .Range(.Cells(AryRow, i), .Cells(endRow, i))
                            .Font.Color = colorBlack
                        End With
                    End If
                End If
                ' The weekday index cycles 1 to 7 starting from CalFirstWeekDay, and Mod 7 yields
                ' 0 for the seventh day, which is mapped to 7 before the 0-based DayNames2 lookup.
                ' Example: CalFirstWeekDay 3 at offset 4 gives 7 Mod 7 = 0, so j = 7 and
                ' DayNames2(6); offset 0 gives DayNames2(2).
                j = (CalFirstWeekDay + i - WbsGntSt) Mod 7
                If j = 0 Then j = 7
                ArrayCal(3, ProgRate) = DayNames2(j - 1)
                ' Store Date number to string array of period.
                ArrayCal(4, ProgRate) = CalDayNoArray(i - WbsGntSt)
                'First date of month
                If i = WbsGntSt Or CalDayNoArray(i - WbsGntSt) = 1 Then
                    ' Make Month year string to the first date of each month.
                    Dt2 = DateAdd("d", i - WbsGntSt, CalFirstDate)
                    ' The leading apostrophe makes Excel keep the label as text rather than
                    ' convert it to a date; the non-Japanese form uses the abbreviated month name
                    ' and a four-digit year.
                    If CultureLang = Lang_ja Then
                        yearNo = Year(Dt2)
                        monthNo = Month(Dt2)
                        ArrayCal(2, ProgRate) = "'" & yearNo & "年" & monthNo & "月"
                    Else
                        ArrayCal(2, ProgRate) = "'" & Dt2.ToString("MMM yyyy")
                    End If
                    'Set border at the start of month
                    If i > WbsGntSt And i <= WbsGntEd Then
                        ' A thin left border from the top row down to WbsRowMax marks each month
                        ' change; the first column is skipped because the header and body boxes
                        ' already give it a left edge.
                        With .Range(.Cells(topRow, i), .Cells(WbsRowMax, i)).Borders(XlBordersIndex.xlEdgeLeft)
                            .LineStyle = XlLineStyle.xlContinuous
                            .Weight = XlBorderWeight.xlThin
                            .ColorIndex = XlColorIndex.xlColorIndexAutomatic
                        End With
                    End If
                Else
                    ' Month is empty in the period 
                    ArrayCal(2, ProgRate) = Nothing
                End If
            Next i
            ' Setting StatusBar to False returns the status bar to Excel's own text.
            MyApp.StatusBar = False

            'ワークシートへの値設定 Set daily calendar to worksheet
            HeaderRows.Value = ArrayCal
            HeaderRows.Dispose()

            'オブジェクトの後始末
            Erase ArrayCal
        End With 'End Sheets(WBS_SHEET)
        myWbsSheet.Dispose()

    End Sub

    ' ***************************************************
    ' *  Subroutine : EvmHeader
    ' *  Function : Create a date header to EVM Report
    ' ***************************************************
    Private Sub EvmHeader()

        Dim WorkSheet1 As Worksheet
        Dim mRange As Range        'セルポインタ
        Dim mRange2 As Range       'セルポインタ
        Dim mOfsLabel As String
        Dim i As Integer
        Dim j As Integer

        Dim Dst As Integer         '日付開始
        Dim Ded As Integer         '日付終了
        Dim DivLb As String = "第"
        Dim wColWdh As Double      '年月部分の列幅を保持

        ' check for total number of days
        If ((CalTotalDays + 1) / 7 + 1 + EvmColSt) > MaxCols Then Exit Sub

        'Access the EVM report sheet
        UnProtectSheet(EvmSheet1)
        ' The guard above estimates the needed columns as (CalTotalDays + 1) / 7 + 1 past
        ' EvmColSt, using floating division. Example: CalTotalDays 69 and EvmColSt 10 give 70 / 7
        ' + 1 + 10 = 21, so the header is skipped when MaxCols is below 21. That exit happens
        ' before the sheet is unprotected.
        WorkSheet1 = MyBook.Sheets(EvmSheet1)
        With WorkSheet1
            ' Initialize Daily calendar area
            i = EvmColSt + ReportWeeks - 1
            ' Here i holds the last week column; Dst and Ded are passed as outputs, but both are
            ' reassigned before they serve as day offsets below.
            Call SetUsedRange(WorkSheet1, EvmRowSt + 2, i, Dst, Ded)

            ' Copy column1 to column2 - last column depending on the actual number of weeks
            mRange = .Range(.Cells(4, EvmColSt), .Cells(EvmRowSt + 2, EvmColSt))
            ' The first week column, rows 4 to EvmRowSt + 2, is cleared and passed to
            ' CopyRangeTask together with the other week columns, which then also take its column
            ' width.
            mRange.ClearContents()
            If ReportWeeks > 1 Then
                mRange2 = .Range(.Cells(4, EvmColSt + 1), .Cells(EvmRowSt + 2, EvmColSt + ReportWeeks - 1))
                Call CopyRangeTask(mRange, mRange2)
                wColWdh = .Columns(EvmColSt).ColumnWidth
                mRange2 = .Range(.Columns(EvmColSt + 1), .Columns(EvmColSt + ReportWeeks - 1))
                mRange2.ColumnWidth = wColWdh
                mRange2.Dispose()
            End If
            mRange.Dispose()

            ' Set labels and working day count for the duration
            Dst = 0
            '
            If CultureLang = Lang_ja Then DivLb = "第" Else DivLb = ""
            ' Dst is the 0-based day offset from CalFirstDate where the current week begins; each
            ' pass moves it to the day after that week's end.
            For i = 1 To ReportWeeks
                Ded = 7
                mOfsLabel = DivLb & i
                If CultureLang = Lang_ja Then
                    mOfsLabel = mOfsLabel & "週"
                Else
                    ' The Mod 100 tests keep 11, 12 and 13 on "th". Example: 21 gives 21st, 11
                    ' gives 11th, 112 gives 112th.
                    If i Mod 10 = 1 And i Mod 100 <> 11 Then
                        mOfsLabel = mOfsLabel & "st"
                    ElseIf i Mod 10 = 2 And i Mod 100 <> 12 Then
                        mOfsLabel = mOfsLabel & "nd"
                    ElseIf i Mod 10 = 3 And i Mod 100 <> 13 Then
                        mOfsLabel = mOfsLabel & "rd"
                    Else
                        mOfsLabel = mOfsLabel & "th"
                    End If
                End If
                ' Label week 
                .Cells(4, EvmColSt + i - 1).Value = mOfsLabel
                ' The first week has ReportWeek1 days, the last ReportWeek2 and every other week
                ' seven; with a single week the last-week rule runs second and wins. Example:
                ' ReportWeek1 3 gives week 1 offsets 0 to 2 and week 2 offsets 3 to 9.
                If i = 1 Then
                    Ded = ReportWeek1
                Else
                    Ded = 7
                End If
                ' Create end of the calendar of the last week
                If i = ReportWeeks Then
                    Ded = ReportWeek2
                End If
                ' Ded becomes the inclusive end offset of the week.
                Ded = Dst + Ded - 1
                Dim workDays As Integer = 0
                ' A day counts as working when its CalHolidayArray entry is 0, so the array must
                ' reach offset Ded of the last week.
                For j = Dst To Ded
                    If CalHolidayArray(j) = 0 Then
                        workDays = workDays + 1
                    End If
                Next j
                ' Rows 5, 6 and 7 of each week column receive the start date, the end date and the
                ' working-day count.
                .Cells(5, EvmColSt + i - 1).Value = DateAdd("d", Dst, CalFirstDate)
                .Cells(6, EvmColSt + i - 1).Value = DateAdd("d", Ded, CalFirstDate)
                .Cells(7, EvmColSt + i - 1).Value = workDays
                Dst = Ded + 1
            Next i

        End With  ' End of WorkSheet1
        WorkSheet1.Dispose()

        ' The sheet is protected again only on this path, after all edits are done.
        ProtectSheet(EvmSheet1)
    End Sub

    ' ******************************************************
    ' *  Subroutine : GetTaskWeek
    ' *  Function   : Calculate start and end weeks for a task 
    ' ******************************************************
    Private Sub GetTaskWeek(ByVal dst As Integer, ByVal ded As Integer, ByRef weekSt As Integer, ByRef nweek As Integer, ByRef actDay As Integer)

        Dim wMod As Integer

        Dim eWk As Integer
        Dim dDay As Integer

        ' Calculate Start week and end week
        If ReportWeeks = 1 Then
            ' dst and ded are 0-based day offsets from CalFirstDate; with a single report week,
            ' every task falls in week 1.
            weekSt = 1
            nweek = 1
        Else
            ' Calculate Start week
            dDay = dst + 1 - ReportWeek1
            ' dDay counts days past the end of the first week, and zero or less means week 1.
            ' Otherwise the week is the ceiling of dDay / 7, plus one when the first week is not
            ' empty. Example: ReportWeek1 3 and dst 3 give dDay 1, so 0 + 1 + 1 = week 2; dst 10
            ' gives dDay 8, so week 3, matching EvmHeader's columns.
            If dDay <= 0 Then
                weekSt = 1
            Else
                weekSt = dDay \ 7
                wMod = dDay Mod 7
                If wMod > 0 Then weekSt = weekSt + 1
                If ReportWeek1 > 0 Then weekSt = weekSt + 1
            End If
            ' Calculate End week
            dDay = ded + 1 - ReportWeek1
            ' The end week follows the same rule on ded, so nweek is the inclusive count of week
            ' columns the task spans. Example: dst 3 and ded 10 give weeks 2 and 3, so nweek is 2.
            If dDay <= 0 Then
                eWk = 1
            Else
                eWk = dDay \ 7
                wMod = dDay Mod 7
                If wMod > 0 Then eWk = eWk + 1
                If ReportWeek1 > 0 Then eWk = eWk + 1
            End If
            nweek = eWk - weekSt + 1
        End If
        '
        ' Calculate no of days in the task 
        actDay = 0
        ' actDay counts non-holiday days from dst to ded inclusive, and it stays 0 when ded is
        ' before dst.
        For dDay = dst To ded
            If CalHolidayArray(dDay) = 0 Then actDay = actDay + 1
        Next dDay

    End Sub

End Class
