' Builds the weekly EVM rows on the first EVM sheet from the WBS sheet, working on the in-memory
' arrays Sheet1Cells, Sheet2Cells and SheetWCells and writing the first and last of them back to
' their sheets at the end. CalcChild walks the WBS in blocks of StepNo rows, using each block's
' first row as plan and the next row as actual. For each task it fills three EVM rows: cumulative
' planned value, actual workload, and planned workload times actual progress. GetEvmPv spreads a
' task's or its members' workload over working days week by week, and CalcEvmBase prorates a
' cumulative weekly value to the cost confirmation date.
Imports NetOffice.ExcelApi.Enums

Partial Friend Class ButtonOfSetWbsEvent

    ''' <summary>
    ''' Also writes plan and actual progress back into SheetWCells while filling Sheet1Cells; both
    ''' arrays are read throughout and must be loaded before this runs.
    ''' </summary>
    Private Sub CalcChild()

        Dim evmRow, evmColV, newColV, closedWeek As Integer
        Dim Row1, Col1, Col2, rc As Integer
        Dim maxStep, newStep As Integer

        Dim valPvArray() As Double
        Dim valPvacev, valPvavc As Double
        Dim diffPc As Integer

        Dim sheetEvm1 As NetOffice.ExcelApi.Worksheet
        Dim sheetEvm2 As NetOffice.ExcelApi.Worksheet
        Dim sheetWbs As NetOffice.ExcelApi.Worksheet

        Dim zRc As NetOffice.ExcelApi.Range
        Dim wbsRow As Integer

        Dim taskSt, taskEd As Date
        Dim diffSt, diffEd, diffBs As Integer
        Dim weekSt, nweek, diffSd As Integer
        Dim jh_found As Integer

        Dim taskWl As Double


        ' Number of task blocks, used only to scale the status-bar progress; e.g. rows 5 to 10
        ' with StepNo 2 give 3.
        maxStep = CInt((WbsRowEd - WbsRowSt + 1) / StepNo)

        Call UnProtectSheet(EvmSheet1)
        sheetEvm1 = MyBook.Sheets(EvmSheet1)

        ' PreFlag 1 marks a provisional run, where the cost confirmation date falls before the
        ' previous EVM date held in row 2, column 4 of the second EVM sheet; diffPc stays 0 when
        ' that cell holds no date.
        PreFlag = 0
        If IsDate(Sheet2Cells(2, 4)) = True Then
            PreEvmDate = CDate(Sheet2Cells(2, 4))
            If CostCnfDate < PreEvmDate Then PreFlag = 1
            diffPc = DateDiff("d", CalFirstDate, PreEvmDate)

        End If
        ' Day offsets from CalFirstDate are the unit passed to GetTaskWeek; evmColV, its week
        ' index for the cost confirmation date, selects the cost-week column for the rest of the
        ' routine, and the second call recomputes it starting from that column's date in header
        ' row EvmRowSt - 3.
        diffBs = DateDiff("d", CalFirstDate, CostCnfDate)
        Call GetTaskWeek(diffBs, diffBs, evmColV, nweek, diffSd)
        newColV = EvmColSt + evmColV - 1
        taskSt = CDate(Sheet1Cells(EvmRowSt - 3, newColV))
        diffSt = DateDiff("d", CalFirstDate, taskSt)
        Call GetTaskWeek(diffSt, diffBs, evmColV, nweek, diffSd)

        newStep = 0
        sheetEvm2 = MyBook.Sheets(EvmSheet2)

        For wbsRow = WbsRowSt To WbsRowEd Step StepNo

            newStep = newStep + 1
            ' Each task takes three EVM rows: evmRow for planned value, evmRow + 1 for actual
            ' workload, evmRow + 2 for planned workload times actual progress; newStep 1, 2, 3
            ' gives offsets 0, 3, 6.
            evmRow = EvmRowSt + (3 * newStep - 3)

            rc = CalcProgress(newStep, maxStep)
            MyApp.StatusBar = My.Resources.TextEVMHandler_1 & StrDup(rc, CharRectBlack) & StrDup(MaxBox - rc, CharRectWhite)

            Sheet1Cells(evmRow, 2) = SheetWCells(wbsRow, WbsSeq)
            Sheet1Cells(evmRow, 4) = SheetWCells(wbsRow, WbsTask)
            ' Weekly cells are cleared first so values from an earlier run or from the copied
            ' first block cannot linger.
            For Row1 = evmRow To evmRow + 2
                For Col1 = EvmColSt To EvmColSt + ReportWeeks - 1
                    Sheet1Cells(Row1, Col1) = Nothing
                Next
            Next
            ' When a predecessor number is given, the row whose column 3 on the second EVM sheet
            ' holds exactly that value supplies starting weekly values for all three rows; the
            ' sheet row number is used directly as an index into Sheet2Cells.
            If CStr(SheetWCells(wbsRow, WbsPreNo)) <> "" Then
                zRc = sheetEvm2.Columns(3).Find(SheetWCells(wbsRow, WbsPreNo), Nothing, Nothing,
                                       XlLookAt.xlWhole)
                If zRc Is Nothing Then
                    jh_found = 0
                Else
                    jh_found = zRc.Row
                    For Row1 = evmRow To evmRow + 2
                        For Col1 = EvmColSt To EvmColSt + ReportWeeks - 1
                            Sheet1Cells(Row1, Col1) = Sheet2Cells(jh_found + Row1 - evmRow, Col1)
                        Next
                    Next
                    ' In this run's provisional mode the highest cumulative value up to the cost
                    ' week is the latest one.
                    If PreFlag = 1 Then
                        valPvacev = 0
                        valPvavc = 0
                        ' Scans from the cost week back to week 1 for the largest values in both
                        ' actual rows and stores them as the actual row's workload and progress,
                        ' progress being relative to the planned workload and left empty when that
                        ' is zero.
                        For Col2 = evmColV To 1 Step -1
                            newColV = EvmColSt + Col2 - 1
                            If CStr(Sheet1Cells(evmRow + 1, newColV)) <> "" Then
                                If CDbl(Sheet1Cells(evmRow + 1, newColV)) > valPvacev Then valPvacev = CDbl(Sheet1Cells(evmRow + 1, newColV))
                            End If
                            If CStr(Sheet1Cells(evmRow + 2, newColV)) <> "" Then
                                If CDbl(Sheet1Cells(evmRow + 2, newColV)) > valPvavc Then valPvavc = CDbl(Sheet1Cells(evmRow + 2, newColV))
                            End If
                        Next
                        SheetWCells(wbsRow + 1, WbsWl) = valPvacev
                        taskWl = SheetWCells(wbsRow, WbsWl)
                        If taskWl <> 0 Then
                            SheetWCells(wbsRow + 1, WbsPrg) = valPvavc / taskWl
                        Else
                            SheetWCells(wbsRow + 1, WbsPrg) = Nothing
                        End If
                    End If
                End If

                ' The Range returned by Find is released once its row has been read.
                If zRc IsNot Nothing Then zRc.Dispose()
            End If
            Sheet1Cells(evmRow, 3) = SheetWCells(wbsRow, WbsNo)

            ' Tasks with no name, top-level rows marked Y, or rows missing either plan date get
            ' identifiers only; the empty branches skip all value calculation.
            If CStr(SheetWCells(wbsRow, WbsTask)) = "" Then
            ElseIf CStr(SheetWCells(wbsRow, WbsTop)) = "Y" Then
            ElseIf IsDate(SheetWCells(wbsRow, WbsSt)) = False Or
                IsDate(SheetWCells(wbsRow, WbsEd)) = False Then
            Else
                taskSt = CDate(SheetWCells(wbsRow, WbsSt))
                taskEd = CDate(SheetWCells(wbsRow, WbsEd))

                ' Tasks starting before CalFirstDate, ending after CalFinishDate, or ending before
                ' they start jump to CalcChild1 without weekly values.
                diffSt = DateDiff("d", CalFirstDate, taskSt)
                If diffSt < 0 Then GoTo CalcChild1
                diffEd = DateDiff("d", CalFinishDate, taskEd)
                If diffEd > 0 Then GoTo CalcChild1
                diffEd = DateDiff("d", CalFirstDate, taskEd)
                If diffEd < diffSt Then GoTo CalcChild1
                ReDim valPvArray(0)
                ' GetEvmPv returns cumulative planned values for nweek weeks from week weekSt;
                ' week k of the task lands in column EvmColSt + weekSt + k - 2, so with weekSt 3
                ' the first value goes to EvmColSt + 2.
                Call GetEvmPv(wbsRow, diffSt, diffEd, weekSt, nweek, valPvArray)

                For rc = 1 To nweek
                    newColV = EvmColSt + weekSt + rc - 2
                    Sheet1Cells(evmRow, newColV) = valPvArray(rc - 1)
                Next

                newColV = EvmColSt + evmColV - 1
                ' Plan progress at the cost date is 0 if the task has not started, 1 if it has
                ' ended, and otherwise the planned value prorated within the cost week by
                ' CalcEvmBase divided by the planned workload.
                If taskSt > CostCnfDate Then
                    Sheet1Cells(evmRow, newColV) = Nothing
                    SheetWCells(wbsRow, WbsPrg) = 0.0
                ElseIf taskEd <= CostCnfDate Then
                    SheetWCells(wbsRow, WbsPrg) = 1.0
                Else
                    Call CalcEvmBase(0, wbsRow, evmRow, evmColV, diffBs, diffPc, valPvacev)
                    Sheet1Cells(evmRow, newColV) = valPvacev
                    taskWl = SheetWCells(wbsRow, WbsWl)
                    If taskWl <> 0 Then
                        SheetWCells(wbsRow, WbsPrg) = valPvacev / taskWl
                    Else
                        SheetWCells(wbsRow, WbsPrg) = Nothing
                    End If
                End If
                ' Columns after the task's last week are cleared; e.g. weekSt 2 and nweek 3 end at
                ' week 4, so clearing starts at EvmColSt + 4, the fifth week's column.
                rc = weekSt + nweek - 1
                If rc < ReportWeeks Then
                    For Col2 = EvmColSt + rc To EvmColSt + ReportWeeks - 1
                        Sheet1Cells(evmRow, Col2) = Nothing
                    Next
                End If

                ' Actual figures come from the next WBS row and need a start date on or after
                ' CalFirstDate; closedWeek starts at the cost week.
                If Not IsDate(SheetWCells(wbsRow + 1, WbsSt)) Then GoTo CalcChild1
                taskSt = CDate(SheetWCells(wbsRow + 1, WbsSt))
                diffSt = DateDiff("d", CalFirstDate, taskSt)
                If diffSt < 0 Then GoTo CalcChild1
                closedWeek = evmColV
                ' Normal mode takes the actual workload from the WBS sheet and writes it, along
                ' with planned workload times actual progress, in the cost-week column; finishing
                ' by the cost date with a positive workload forces progress to 1, and a zero
                ' workload forces the second figure to 0.
                If PreFlag = 0 Then
                    valPvacev = SheetWCells(wbsRow + 1, WbsWl)
                    If taskSt > CostCnfDate Then GoTo CalcChild1
                    If IsDate(SheetWCells(wbsRow + 1, WbsEd)) Then
                        taskEd = CDate(SheetWCells(wbsRow + 1, WbsEd))
                        diffEd = DateDiff("d", CalFirstDate, taskEd)
                        If taskEd <= CostCnfDate And _
                        valPvacev > 0 Then SheetWCells(wbsRow + 1, WbsPrg) = 1.0
                    End If
                    newColV = EvmColSt + evmColV - 1
                    Sheet1Cells(evmRow + 1, newColV) = valPvacev
                    valPvavc = CDbl(SheetWCells(wbsRow, WbsWl)) * CDbl(SheetWCells(wbsRow + 1, WbsPrg))
                    If valPvacev = 0 Then
                        valPvavc = 0
                    End If
                    Sheet1Cells(evmRow + 2, newColV) = valPvavc

                    Call GetEvmIntp(wbsRow, evmRow, evmColV)
                    ' closedWeek moves to the actual end's week only when the task ended before
                    ' the cost date.
                    If IsDate(SheetWCells(wbsRow + 1, WbsEd)) Then
                        If taskEd < CostCnfDate Then
                            Call GetTaskWeek(diffEd, diffEd, closedWeek, nweek, rc)
                        End If
                    End If

                Else
                    ' Provisional mode rebuilds the actual workload as the largest value in the
                    ' actual-workload row up to the cost week, writing it to the WBS sheet as it
                    ' goes.
                    valPvacev = 0
                    For rc = 1 To evmColV
                        If CDbl(Sheet1Cells(evmRow + 1, EvmColSt + rc - 1)) > valPvacev Then _
                        valPvacev = CDbl(Sheet1Cells(evmRow + 1, EvmColSt + rc - 1))
                        SheetWCells(wbsRow + 1, WbsWl) = valPvacev
                    Next
                    ' An actual start after the cost date leaves nothing to report; if it falls in
                    ' the cost week itself, the cost-week cells and the actual workload and
                    ' progress are emptied.
                    If taskSt > CostCnfDate Then
                        Call GetTaskWeek(diffSt, diffSt, weekSt, nweek, rc)
                        If weekSt = evmColV Then
                            newColV = EvmColSt + evmColV - 1
                            Sheet1Cells(evmRow + 1, newColV) = Nothing
                            SheetWCells(wbsRow + 1, WbsWl) = Nothing
                            Sheet1Cells(evmRow + 2, newColV) = Nothing
                            SheetWCells(wbsRow + 1, WbsPrg) = Nothing
                        End If
                        GoTo CalcChild1
                    End If
                    ' Without an actual end date the previous EVM date is used as the end, and any
                    ' end past CalFinishDate is capped to CalFinishDate.
                    If IsDate(SheetWCells(wbsRow + 1, WbsEd)) Then
                        taskEd = CDate(SheetWCells(wbsRow + 1, WbsEd))
                    Else
                        taskEd = PreEvmDate
                    End If
                    If taskEd > CalFinishDate Then taskEd = CalFinishDate
                    diffEd = DateDiff("d", CalFirstDate, taskEd)
                    ' A task that ended before the cost date counts as complete only when its end
                    ' week is not before the cost week; then progress is 1 and the cost-week cell
                    ' of the third row takes the planned workload.
                    If taskEd < CostCnfDate Then
                        Call GetTaskWeek(diffEd, diffEd, closedWeek, nweek, rc)
                        If closedWeek < evmColV Then GoTo CalcChild1
                        SheetWCells(wbsRow + 1, WbsPrg) = 1.0
                        Sheet1Cells(evmRow + 2, newColV) = SheetWCells(wbsRow, WbsWl)
                        GoTo CalcChild1
                    End If
                    ' Otherwise both actual rows are prorated to the cost date by CalcEvmBase, and
                    ' the third-row figure is capped at the planned workload, so with a positive
                    ' workload progress stays at or below 1.
                    Call CalcEvmBase(1, wbsRow, evmRow, evmColV, diffBs, diffPc, valPvacev)
                    Sheet1Cells(evmRow + 1, newColV) = valPvacev
                    SheetWCells(wbsRow + 1, WbsWl) = valPvacev

                    Call CalcEvmBase(2, wbsRow, evmRow, evmColV, diffBs, diffPc, valPvavc)
                    taskWl = SheetWCells(wbsRow, WbsWl)
                    If valPvavc > taskWl Then valPvavc = taskWl
                    Sheet1Cells(evmRow + 2, newColV) = valPvavc
                    If taskWl <> 0 Then
                        SheetWCells(wbsRow + 1, WbsPrg) = valPvavc / taskWl
                    Else
                        SheetWCells(wbsRow + 1, WbsPrg) = Nothing
                    End If
                End If
CalcChild1:
                If PreFlag = 1 And closedWeek < ReportWeeks Then

                End If

            End If
            ' Unless this is the last block, the next three rows are filled with every column of
            ' the first block, then their columns 2 to 4 and weekly columns are cleared, so only
            ' other columns carry over; e.g. rows 5 to 10 with StepNo 2 treat row 9 as last.
            If wbsRow <> WbsRowEd - StepNo + 1 Then
                For Row1 = evmRow + 3 To evmRow + 5
                    For Col1 = 1 To Sheet1Col
                        Sheet1Cells(Row1, Col1) = Sheet1Cells(EvmRowSt + Row1 - evmRow - 3, Col1)
                    Next
                Next

                For Row1 = evmRow + 3 To evmRow + 5
                    For Col1 = 2 To 4
                        Sheet1Cells(Row1, Col1) = Nothing
                    Next
                Next

                For Row1 = evmRow + 3 To evmRow + 5
                    For Col1 = EvmColSt To EvmColSt + ReportWeeks - 1
                        Sheet1Cells(Row1, Col1) = Nothing
                    Next
                Next
            End If

        Next

        ' Sheet1Cells goes back in one range assignment of Sheet1Row by Sheet1Col cells, and the
        ' EVM sheet, unprotected since the start, is protected right after; the WBS sheet follows
        ' the same pattern with SheetWCells.
        sheetEvm2.Dispose()
        MyApp.StatusBar = False
        sheetEvm1.Range(sheetEvm1.Cells(1, 1), sheetEvm1.Cells(Sheet1Row, Sheet1Col)).Value = Sheet1Cells
        Call ProtectSheet(EvmSheet1)
        sheetEvm1.Dispose()

        sheetWbs = MyBook.Sheets(WbsSheet)
        Call UnProtectSheet(WbsSheet)
        sheetWbs.Range(sheetWbs.Cells(1, 1), sheetWbs.Cells(SheetWRow, SheetWCol)).Value = SheetWCells
        Call ProtectSheet(WbsSheet)
        sheetWbs.Dispose()
        Exit Sub
    End Sub

    ''' <summary>
    ''' Fills pvArray, replaced by ReDim, with cumulative planned workload at the end of each week
    ''' the span covers, counting days whose CalHolidayArray entry is 0 as working days.
    ''' </summary>
    Private Sub GetEvmPv(ByVal rowNo As Integer, ByVal diffSt As Integer, ByVal diffEd As Integer, _
                         ByRef weekSt As Integer, ByRef nweek As Integer, ByRef pvArray() As Double)

        Dim maxDiff As Integer

        Call GetTaskWeek(diffSt, diffEd, weekSt, nweek, maxDiff)
        ReDim pvArray(nweek - 1)

        Dim memNum As Integer
        memNum = SheetWCells(rowNo, WbsMemCol)
        Dim memCol, Row1, Col1, diffSt1, diffEd1, Row2 As Integer
        Dim workDayNum As Integer
        Dim diffEdw As Integer
        Dim diffStep As Double
        Dim memSt, memEd As Date

        ' Without members, each week's count runs from the task start to that week's end, so
        ' values are cumulative; the first week ends at day offset ReportWeek1 - 1 + 7 * (weekSt -
        ' 1), later weeks add 7, and the last week ends at diffEd.
        If memNum = 0 Then
            For Row1 = 1 To nweek
                If Row1 = 1 Then
                    diffSt1 = diffSt
                    diffEd1 = ReportWeek1 - 1 + 7 * (weekSt - 1)
                Else
                    diffEd1 = diffEd1 + 7
                End If
                If Row1 = nweek Then
                    diffEd1 = diffEd
                End If
                workDayNum = 0
                For Col1 = diffSt1 To diffEd1

                    If CalHolidayArray(Col1) = 0 Then workDayNum = workDayNum + 1
                Next
                pvArray(Row1 - 1) = workDayNum
            Next

            ' Counts are scaled by workload per maxDiff day; e.g. workload 10 with maxDiff 5 and
            ' counts 3 and 5 gives 6 and 10, and when maxDiff is 0 the raw workload is the factor.
            diffStep = SheetWCells(rowNo, WbsWl)
            If maxDiff <> 0 Then diffStep = diffStep / maxDiff

            For Row1 = 1 To nweek
                pvArray(Row1 - 1) = pvArray(Row1 - 1) * diffStep
            Next
        Else
            ' Each member uses four columns after WbsMemCol: name, start, end and workload; a
            ' member needs all four filled, a nonzero workload and a span inside the task's, or it
            ' is skipped.
            For Row2 = 1 To memNum
                If CStr(SheetWCells(rowNo, WbsMemCol + 4 * Row2 - 3)) <> "" And
                        IsDate(SheetWCells(rowNo, WbsMemCol + 4 * Row2 - 2)) And
                        IsDate(SheetWCells(rowNo, WbsMemCol + 4 * Row2 - 1)) And
                        CDbl(SheetWCells(rowNo, WbsMemCol + 4 * Row2)) <> 0 Then

                    memSt = CDate(SheetWCells(rowNo, WbsMemCol + 4 * Row2 - 2))
                    memEd = CDate(SheetWCells(rowNo, WbsMemCol + 4 * Row2 - 1))
                    diffSt1 = DateDiff("d", CalFirstDate, memSt)
                    If diffSt1 < diffSt Then GoTo ContinueNo
                    diffEdw = DateDiff("d", CalFirstDate, memEd)
                    If diffEdw > diffEd Then GoTo ContinueNo
                    If diffEdw < diffSt1 Then GoTo ContinueNo

                    Dim wstep2, nweek2 As Integer
                    Call GetTaskWeek(diffSt1, diffEdw, wstep2, nweek2, maxDiff)
                    Dim pvArray2() As Double
                    ReDim pvArray2(nweek - 1)
                    ' Member counts are cumulative from the member's start and placed at the
                    ' member's week offset from the task's first week, leaving earlier weeks at 0.
                    For Row1 = 1 To nweek2
                        If Row1 = 1 Then
                            diffEd1 = ReportWeek1 - 1 + 7 * (wstep2 - 1)
                        Else
                            diffEd1 = diffEd1 + 7
                        End If
                        If Row1 = nweek2 Then
                            diffEd1 = diffEdw
                        End If
                        workDayNum = 0
                        For Col1 = diffSt1 To diffEd1

                            If CalHolidayArray(Col1) = 0 Then workDayNum = workDayNum + 1
                        Next
                        pvArray2(wstep2 - weekSt + Row1 - 1) = workDayNum

                    Next

                    ' Weeks after the member's last week hold maxDiff, so after scaling they keep
                    ' the member's full workload; e.g. workload 4 with maxDiff 2 gives 2 * 2 = 4.
                    If nweek2 < nweek Then
                        Dim calArri As Integer
                        For calArri = wstep2 - weekSt + nweek2 + 1 To nweek
                            pvArray2(calArri - 1) = maxDiff
                        Next
                    End If

                    ' Each member's weekly values are scaled by its own workload per maxDiff day
                    ' and added to the task totals.
                    diffStep = SheetWCells(rowNo, WbsMemCol + 4 * Row2)
                    If maxDiff <> 0 Then diffStep = diffStep / maxDiff

                    For Row1 = 1 To nweek
                        pvArray(Row1 - 1) = pvArray(Row1 - 1) + _
                        pvArray2(Row1 - 1) * diffStep
                    Next
                    pvArray2 = Nothing
                End If
ContinueNo:
            Next

        End If

    End Sub


    ''' <summary>
    ''' Prorates the cumulative value in row evm_row + iop at baseWeek to the cost date; iop 0 takes
    ''' dates from the plan row, 1 and 2 from the actual row, and the week's increase over the
    ''' previous week is multiplied by the share of the span elapsed by diffBs.
    ''' </summary>
    Private Sub CalcEvmBase(ByVal iop As Integer, ByVal wbs_row As Integer, _
                            ByVal evm_row As Integer, _
                            ByVal baseWeek As Integer, ByVal diffBs As Integer, _
                            ByVal diffPr As Integer, ByRef valPvacev As Double)

        Dim targetDate, evmDate As Date
        Dim valDate, diffEd, diffSt, maxDiff, ld, evmBase As Integer
        Dim newColV As Integer
        Dim evmWl0 As Double
        Dim rateA As Double

        Dim rowOffset As Integer
        rowOffset = 0
        If iop > 0 Then rowOffset = 1
        newColV = EvmColSt + baseWeek - 1
        valPvacev = Sheet1Cells(evm_row + iop, newColV)

        ' The span starts at the task's start date with a base of 0 when baseWeek is the first
        ' week or the previous week is empty; otherwise it starts at the week's date in header row
        ' EvmRowSt - 3 and the base is the previous week's value.
        If baseWeek = 1 Then
            evmWl0 = 0
            targetDate = CDate(SheetWCells(wbs_row + rowOffset, WbsSt))
        Else
            If CStr(Sheet1Cells(evm_row + iop, newColV - 1)) = "" Then
                evmWl0 = 0
                targetDate = CDate(SheetWCells(wbs_row + rowOffset, WbsSt))
            Else
                evmWl0 = Sheet1Cells(evm_row + iop, newColV - 1)
                targetDate = CDate(Sheet1Cells(EvmRowSt - 3, newColV))
            End If
        End If
        diffSt = DateDiff("d", CalFirstDate, targetDate)
        ' The span ends at the date in header row EvmRowSt - 2, no later than the plan end for iop
        ' 0 and no later than day offset diffPr otherwise.
        evmDate = CDate(Sheet1Cells(EvmRowSt - 2, newColV))

        If iop = 0 Then
            If evmDate > CDate(SheetWCells(wbs_row, WbsEd)) Then _
            evmDate = CDate(SheetWCells(wbs_row, WbsEd))
            diffEd = DateDiff("d", CalFirstDate, evmDate)
        Else
            diffEd = DateDiff("d", CalFirstDate, evmDate)
            If diffPr < diffEd Then diffEd = diffPr

        End If

        ' Both calls share the span start, and their fifth outputs give the denominator and
        ' numerator; e.g. previous 4, current 10, evmBase 2 and maxDiff 5 give 4 + 6 * 0.4 = 6.4,
        ' and maxDiff 0 leaves rateA as evmBase.
        Call GetTaskWeek(diffSt, diffEd, valDate, ld, maxDiff)
        Call GetTaskWeek(diffSt, diffBs, valDate, ld, evmBase)
        rateA = evmBase
        If maxDiff <> 0 Then rateA = rateA / maxDiff
        valPvacev = evmWl0 + (valPvacev - evmWl0) * rateA

    End Sub

End Class
