' Rolls the child tasks of each parent WBS block up into the parent's dates, workloads, progress
' and weekly cumulative EVM rows, working on the in-memory arrays SheetWCells and Sheet1Cells and
' writing both back to their sheets at the end. Each WBS block spans StepNo rows, with one set of
' dates, workload and progress on its first row and a second set on the row below, and each block
' owns three consecutive EVM rows. CalcParent visits every block and calls GetTaskList to gather
' all descendant blocks through the WbsPSeq column. It then calls GetTaskStEnd to take their
' earliest start, latest end and summed workload, and builds the parent's weekly rows from the
' children's rows. GetEvmIntp separately fills blank weeks in a task's second and third EVM rows
' by spreading the remaining amount in proportion to elapsed time.
Partial Class ButtonOfSetWbsEvent
    'Worksheet Array (input)

    'Worksheet row/column count (input)

    Private Sub GetEvmIntp(ByVal wbs_row As Integer, ByVal evm_row As Integer, ByVal baseWeek As Integer)
        '経過週のＥＶＭ値をＷＢＳの予算影響率にて按分する
        If baseWeek = 1 Then Exit Sub                      '基準週が１週だったら処理しない
        If IsDate(SheetWCells(wbs_row + 1, WbsSt)) = False Then Exit Sub    'タスクが未定の時は処理しない

        ' wkiCnt stays at baseWeek when there is no end date, otherwise it becomes the end week;
        ' the gap search below starts one week before it.
        Dim wkiCnt As Integer = baseWeek
        'まず、先頭日付が基準週にあるかを調べる
        Dim iCol, iBWeek As Integer
        Dim wkTmp As DateTime
        Dim wkFirstDateTmp As Integer
        ' GetTaskWeek takes day offsets from CalFirstDate, here for the start date on the block's
        ' second row.
        Dim wkFirstDay As Integer = DateDiff("d", CalFirstDate, CDate(SheetWCells(wbs_row + 1, WbsSt)))
        Dim wkTaskStWeekNo, wkTaskEdWeekNo, wkcWeekNo, wkDayCnt As Integer
        Dim wk1, wk2, w1, w2, w3 As Double
        GetTaskWeek(wkFirstDay, wkFirstDay, wkTaskStWeekNo, wkTaskEdWeekNo, wkcWeekNo)
        If wkTaskStWeekNo >= baseWeek Then Exit Sub        '週をまたいでいなかったら処理を終わる（このタスクのスタートはps基準週より後）

        'BUG #8970
        If IsDate(SheetWCells(wbs_row + 1, WbsEd)) = False Then
            ' With no end date the span runs to the cost confirmation date.
            wkTmp = CostCnfDate
            wkFirstDateTmp = DateDiff("d", CalFirstDate, CostCnfDate)
        Else
            wkTmp = CDate(SheetWCells(wbs_row + 1, WbsEd))
            ' An end after the cost confirmation date is not reached yet, so the span stops there.
            If wkTmp > CostCnfDate Then wkTmp = CostCnfDate
            wkFirstDateTmp = DateDiff("d", CalFirstDate, wkTmp)
            GetTaskWeek(wkFirstDateTmp, wkFirstDateTmp, wkiCnt, wkTaskEdWeekNo, wkcWeekNo)
            ' A task whose capped end falls before the base week counts as complete: progress 1,
            ' both full workloads at its end week, and the base-week cells emptied.
            If wkiCnt < baseWeek Then
                iCol = EvmColSt + wkiCnt - 1
                SheetWCells(wbs_row + 1, WbsPrg) = 1.0
                Sheet1Cells(evm_row + 1, iCol) = SheetWCells(wbs_row + 1, WbsWl)
                Sheet1Cells(evm_row + 2, iCol) = SheetWCells(wbs_row, WbsWl)

                iCol = EvmColSt + baseWeek - 1
                Sheet1Cells(evm_row + 1, iCol) = Nothing
                Sheet1Cells(evm_row + 2, iCol) = Nothing
            End If

        End If

        Dim iBase1 As Integer = 0
        Dim iBase2 As Integer = 0
        Dim iCnt, iCnt2 As Integer
        ' Walking back from the week before wkiCnt, the loop stops at the first week where both
        ' rows hold values; iBase2 is the latest and iBase1 the earliest week of the run above it.
        ' Example: wkiCnt 6, weeks 5 and 4 blank, week 3 filled give iBase2 5 and iBase1 4.
        For iBWeek = wkiCnt - 1 To wkTaskStWeekNo Step -1
            iCol = EvmColSt + iBWeek - 1
            wk1 = Sheet1Cells(evm_row + 1, iCol)
            wk2 = Sheet1Cells(evm_row + 2, iCol)
            If wk1 <> 0 And wk2 <> 0 Then Exit For
            iBase1 = iBWeek
            If iBase2 = 0 Then iBase2 = iBWeek
        Next iBWeek
        ' No blank week directly before wkiCnt leaves nothing to fill.
        If iBase1 = 0 Then Exit Sub
        ' The values just before the gap are the base the fill adds to; a gap reaching the task's
        ' first week starts from zero.
        If iBase1 = wkTaskStWeekNo Then
            wk1 = 0
            wk2 = 0
        Else
            ' A week's column is EvmColSt + week - 1, so minus 2 is the week before iBase1.
            iCol = EvmColSt + iBase1 - 2
            wk1 = Sheet1Cells(evm_row + 1, iCol)
            wk2 = Sheet1Cells(evm_row + 2, iCol)
        End If

        ' Amount left to spread, clamped at zero; workload 30 with wk1 10 gives w1 20.
        w1 = CDbl(SheetWCells(wbs_row + 1, WbsWl)) - wk1
        If w1 < 0 Then w1 = 0

        '基準週までの出来高を計算する
        w2 = CDbl(SheetWCells(wbs_row, WbsWl)) * CDbl(SheetWCells(wbs_row + 1, WbsPrg)) - wk2
        ' The third row's target is the first-row workload times the second-row progress, less
        ' wk2, clamped the same way.
        If w2 < 0 Then w2 = 0

        ' This call sets wkcWeekNo for the span from the start to the capped end; each gap week's
        ' count is divided by it.
        Call GetTaskWeek(wkFirstDay, wkFirstDateTmp, wkTaskStWeekNo, wkTaskEdWeekNo, wkcWeekNo)
        '先頭を基準にして按分する事は止める
        'このフォームに入ってくる時点で、最後の値は確定を仮定している
        For iCnt2 = iBase1 To iBase2
            iCol = EvmColSt + iCnt2 - 1
            ' Each gap week's date comes from header row EvmRowSt - 2.
            wkTmp = CDate(Sheet1Cells(EvmRowSt - 2, iCol))
            wkFirstDateTmp = DateDiff("d", CalFirstDate, wkTmp)

            Call GetTaskWeek(wkFirstDay, wkFirstDateTmp, wkTaskStWeekNo, wkTaskEdWeekNo, wkDayCnt)
            w3 = wkDayCnt
            ' A zero span count would divide by zero, so the raw count is used then.
            If wkcWeekNo <> 0 Then
                w3 = wkDayCnt / wkcWeekNo
            End If

            ' Linear fill: wk1 10, w1 20 and w3 0.5 give 20 for that week.
            Sheet1Cells(evm_row + 1, iCol) = wk1 + w1 * w3
            Sheet1Cells(evm_row + 2, iCol) = wk2 + w2 * w3

        Next

    End Sub

    Private Sub CalcParent()

        Dim fWSheet, fESheet As NetOffice.ExcelApi.Worksheet
        Dim i, ii, jj, r1, r2, r3, r4, sevm As Integer
        Dim ix, iz, isevm, ieevm, StyLine, iday, StepCnt As Integer
        Dim i1, iWLine, ip, iBlank, iTtlCnt, iFirstDay, iEdDay As Integer
        ' Day offset of the cost confirmation date, the cut-off for progress and for the
        ' second-row spans.
        Dim iSt As Integer = DateDiff("d", CalFirstDate, CostCnfDate)
        ' Number of WBS blocks, which sizes the per-child arrays below.
        Dim WbsMaxCnt As Integer = (WbsRowEd - WbsRowSt + 1) / StepNo
        Dim iPrg As Integer
        Dim aStDay, aEdDay As Object
        Dim iArry() As Integer
        Dim wkiFirstDay, wkiEdDay As Date
        Dim w0, w1, w2, w3, w4 As Double
        Dim s1(), s2() As Double
        GetTaskWeek(iSt, iSt, ii, iWLine, ix)
        Dim wStyLineDay As Date
        Dim iStyLine As Integer
        isevm = EvmColSt + ii - 1
        ' ii is taken again from the header date (row EvmRowSt - 3) of the week holding the cost
        ' confirmation date; its column gives a parent's progress and rows are cleared after it.
        wStyLineDay = CDate(Sheet1Cells(EvmRowSt - 3, isevm))
        iStyLine = DateDiff("d", CalFirstDate, wStyLineDay)
        GetTaskWeek(iStyLine, iSt, ii, iWLine, ix)

        StepCnt = 0
        For i = WbsRowSt To WbsRowEd Step StepNo
            StepCnt += 1
            ' Block 1 maps to EVM row EvmRowSt, block 2 to EvmRowSt + 3.
            ieevm = EvmRowSt + 3 * StepCnt - 3
            iPrg = CalcProgress(StepCnt, WbsMaxCnt)
            MyApp.StatusBar = My.Resources.TextEVMHandler_2 +
                              StrDup(iPrg, CharRectBlack) +
                              StrDup(MaxBox - iPrg, CharRectWhite)
            ' Only blocks with a task name and WbsTop "Y" are processed; others go straight to the
            ' clearing step.
            If CStr(SheetWCells(i, WbsTask)) = "" Then GoTo NextBlock1
            If CStr(SheetWCells(i, WbsTop)) <> "Y" Then GoTo NextBlock1

            'Ｗｈａｔの複数層を考慮する
            ReDim iArry(0)
            ' iArry receives the block numbers of all descendants; nested parents among them are
            ' skipped below so only non-parent values add in.
            GetTaskList(i, iTtlCnt, iArry)

            aStDay = Nothing
            aEdDay = Nothing
            GetTaskStEnd(0, iTtlCnt, iArry, aStDay, aEdDay, w1)

            ' Without a complete first-row span from the children, a parent other than the first
            ' WBS row takes whatever was found, possibly Nothing, and its EVM rows are left as
            ' they are.
            If IsDate(aStDay) = False Or IsDate(aEdDay) = False Then
                If i <> WbsRowSt Then
                    SheetWCells(i, WbsSt) = aStDay
                    SheetWCells(i, WbsEd) = aEdDay

                    SheetWCells(i, WbsWl) = w1
                End If
            Else
                '完成型sisan base
                SheetWCells(i, WbsWl) = w1
                ' Other parents take their children's span; the first WBS row keeps its own dates.
                If i <> WbsRowSt Then
                    SheetWCells(i, WbsSt) = aStDay
                    SheetWCells(i, WbsEd) = aEdDay
                End If
                ' Dates are read back so the first WBS row uses its own span.
                wkiFirstDay = SheetWCells(i, WbsSt)
                wkiEdDay = SheetWCells(i, WbsEd)

                iFirstDay = DateDiff("d", CalFirstDate, wkiFirstDay)
                ' Spans before the calendar, after its finish, or reversed skip the first-row
                ' build.
                If iFirstDay < 0 Then GoTo ChkIntp

                iEdDay = DateDiff("d", CalFinishDate, wkiEdDay)
                If iEdDay > 0 Then GoTo ChkIntp
                iEdDay = DateDiff("d", CalFirstDate, wkiEdDay)
                If iEdDay < iFirstDay Then GoTo ChkIntp

                w1 = 0

                ' s1(ip) holds the largest cumulative value seen so far for child ip.
                ReDim s1(WbsMaxCnt - 1)

                Call GetTaskWeek(iFirstDay, iEdDay, i1, iWLine, iday)
                For iday = 1 To iWLine
                    isevm = EvmColSt + i1 + iday - 2
                    For ip = 0 To iTtlCnt - 1
                        If CStr(SheetWCells(WbsRowSt + (iArry(ip) - 1) * StepNo, WbsTop)) <> "Y" Then
                            w2 = Sheet1Cells(EvmRowSt + (iArry(ip) - 1) * 3, isevm)
                            ' In the final week, and in a week that starts after the child's planned
                            ' end, a blank child cell counts as that child's full workload, so the
                            ' parent ends at the sum of the workloads.
                            If w2 = 0 And (iday = iWLine OrElse (IsDate(SheetWCells(WbsRowSt + (iArry(ip) - 1) * StepNo, WbsEd)) AndAlso CDate(Sheet1Cells(EvmRowSt - 3, isevm)) > CDate(SheetWCells(WbsRowSt + (iArry(ip) - 1) * StepNo, WbsEd)))) Then
                                w2 = SheetWCells(WbsRowSt + (iArry(ip) - 1) * StepNo, WbsWl)
                            End If
                            ' Only a rise over that child's previous maximum adds to the parent:
                            ' weekly values 5, 3, 8 give increments 5, 0, 3, total 8.
                            If w2 > s1(ip) Then
                                w1 = w1 + w2
                                w1 = w1 - s1(ip)
                                s1(ip) = w2
                            End If
                        End If
                    Next ip

                    Sheet1Cells(ieevm, isevm) = w1

                Next iday

                ' The children's second-row span goes to the parent's second row; this call leaves
                ' w1 at zero, and w1 is not read afterwards.
                Call GetTaskStEnd(1, iTtlCnt, iArry, aStDay, aEdDay, w1)
                SheetWCells(i + 1, WbsSt) = aStDay
                SheetWCells(i + 1, WbsEd) = aEdDay
                If wkiFirstDay > CostCnfDate Then
                    SheetWCells(i, WbsPrg) = 0.0
                Else
                    If wkiEdDay <= CostCnfDate Then
                        SheetWCells(i, WbsPrg) = 1.0
                    Else
                        ' Mid-span progress is the parent's first EVM row in the cost confirmation
                        ' week over its workload: 40 of 100 gives 0.4.
                        isevm = EvmColSt + ii - 1
                        w0 = SheetWCells(i, WbsWl)
                        If w0 <> 0 Then
                            SheetWCells(i, WbsPrg) = CDbl(Sheet1Cells(ieevm, isevm)) / w0
                        Else
                            SheetWCells(i, WbsPrg) = Nothing
                        End If
                    End If
                End If
                ' iday becomes the span's last week; columns after it up to ReportWeeks are
                ' emptied.
                iday = i1 + iWLine - 1
                If iday < ReportWeeks Then
                    For iBlank = EvmColSt + iday To EvmColSt + ReportWeeks - 1
                        Sheet1Cells(ieevm, iBlank) = Nothing
                    Next
                End If
' Also reached from the skips above, in which case the second-row dates are those already in the
' array.
ChkIntp:

                'ＰＳ基準情報処理(予算情報取得)
                If IsDate(SheetWCells(i + 1, WbsSt)) Then
                    wkiFirstDay = SheetWCells(i + 1, WbsSt)
                    iFirstDay = DateDiff("d", CalFirstDate, wkiFirstDay)
                    If iFirstDay >= 0 Then
                        ' An unfinished actual span, or one ending after the cost confirmation
                        ' date, runs to that date, capped at the calendar finish.
                        If IsDate(SheetWCells(i + 1, WbsEd)) = False Then
                            wkiEdDay = CostCnfDate
                        Else
                            wkiEdDay = SheetWCells(i + 1, WbsEd)
                        End If
                        If wkiEdDay > CostCnfDate Then wkiEdDay = CostCnfDate

                        If wkiEdDay > CalFinishDate Then wkiEdDay = CalFinishDate

                        iEdDay = DateDiff("d", CalFirstDate, wkiEdDay)

                        ' w3 and w4 cumulate the children's second and third EVM rows by the same
                        ' running-maximum rule, tracked apart in s1 and s2.
                        w3 = 0
                        w4 = 0
                        ReDim s1(WbsMaxCnt - 1)
                        ReDim s2(WbsMaxCnt - 1)

                        Call GetTaskWeek(iFirstDay, iEdDay, i1, iWLine, iday)
                        For iday = 1 To iWLine
                            isevm = EvmColSt + i1 + iday - 2
                            For ip = 0 To iTtlCnt - 1
                                If CStr(SheetWCells(WbsRowSt + (iArry(ip) - 1) * StepNo, WbsTop)) <> "Y" Then
                                    w2 = Sheet1Cells(EvmRowSt + (iArry(ip) - 1) * 3 + 1, isevm)
                                    If w2 > s1(ip) Then
                                        w3 = w3 + w2
                                        w3 = w3 - s1(ip)
                                        s1(ip) = w2
                                    End If
                                    w2 = Sheet1Cells(EvmRowSt + (iArry(ip) - 1) * 3 + 2, isevm)
                                    If w2 > s2(ip) Then
                                        w4 = w4 + w2
                                        w4 = w4 - s2(ip)
                                        s2(ip) = w2
                                    End If
                                End If
                            Next ip
                            Sheet1Cells(ieevm + 1, isevm) = w3
                            Sheet1Cells(ieevm + 2, isevm) = w4
                        Next iday

                        ' The final cumulative second-row total becomes the second-row workload,
                        ' and w4 over the first-row workload its progress, Nothing when that
                        ' workload is zero.
                        SheetWCells(i + 1, WbsWl) = w3
                        w0 = SheetWCells(i, WbsWl)
                        If w0 <> 0 Then
                            SheetWCells(i + 1, WbsPrg) = w4 / w0
                        Else
                            SheetWCells(i + 1, WbsPrg) = Nothing
                        End If
                    End If
                End If
            End If
NextBlock1:

            ' Runs for every block, processed or not, emptying the second and third rows from the
            ' week after ii.
            If PreFlag = 1 And ii < ReportWeeks Then        '暫定計画の時のみ空白行をクリアする
                For StyLine = ieevm + 1 To ieevm + 2
                    For iBlank = EvmColSt + ii To EvmColSt + ReportWeeks - 1
                        Sheet1Cells(StyLine, iBlank) = Nothing
                    Next iBlank
                Next StyLine
            End If

        Next

        MyApp.StatusBar = False

        'simagaeindatasyuetsu
        fWSheet = MyBook.Sheets(WbsSheet)
        ' Each sheet is unprotected only around its single bulk write.
        UnProtectSheet(WbsSheet)

        ' One Range assignment writes the whole array back at once.
        fWSheet.Range(fWSheet.Cells(1, 1),
                              fWSheet.Cells(SheetWRow, SheetWCol)).Value = SheetWCells
        ProtectSheet(WbsSheet)
        fWSheet.Dispose()

        fESheet = MyBook.Sheets(EvmSheet1)
        UnProtectSheet(EvmSheet1)

        fESheet.Range(fESheet.Cells(1, 1),
                              fESheet.Cells(Sheet1Row, Sheet1Col)).Value = Sheet1Cells
        ProtectSheet(EvmSheet1)
        fESheet.Dispose()

        Exit Sub

    End Sub
    ''' <summary>
    ''' Collects every block under the block at rowNo level by level: a block is a child when its
    ''' WbsPSeq equals a block number in the level above. tArray receives the block numbers in level
    ''' order and tCnt their count; tCnt stays 0 for a row without a task name or without WbsTop
    ''' "Y".
    ''' </summary>
    Private Sub GetTaskList(ByVal rowNo As Integer, ByRef tCnt As Integer, ByRef tArray() As Integer)
        Dim ip, j, ipr, ix, iday, vtask, rc, ic, ixx, k As Integer
        Dim iTemp(), iTSeq() As Integer

        tCnt = 0
        If CStr(SheetWCells(rowNo, WbsTask)) = "" Then Exit Sub
        If CStr(SheetWCells(rowNo, WbsTop)) <> "Y" Then Exit Sub

        '開始と終了日をＷｈａｔの複数層を考慮する
        '複数層の内容を格納する Ｗｈａｔだぶった時に最大の所要期間とするため
        ipr = 1       '上位のＰＳ数が取得できる数をカウント
        vtask = 1
        ic = 0
        ReDim iTemp(0)
        ReDim iTSeq(0)

        ' Row to block number: with WbsRowSt 10 and StepNo 2, row 14 is block 3.
        iTemp(0) = (rowNo - WbsRowSt) / StepNo + 1

        Dim j1, j2 As Integer
        Dim ps1 As Integer
        Do While ipr = 1

            For j1 = 0 To vtask - 1
                For j2 = WbsRowSt To WbsRowEd Step StepNo
                    ps1 = SheetWCells(j2, WbsPSeq)
                    If ps1 = iTemp(j1) Then
                        If ic = 0 Then
                            ReDim iTSeq(ic)
                        Else
                            ReDim Preserve iTSeq(ic)
                        End If
                        iTSeq(ic) = (j2 - WbsRowSt) / StepNo + 1
                        ic = ic + 1
                    End If
                Next j2
            Next j1
            If ic > 0 Then
                ' iTemp only grows; vtask limits reading to the current level's entries.
                If ic > vtask Then ReDim Preserve iTemp(ic - 1)
                vtask = ic
                For j1 = 0 To ic - 1
                    iTemp(j1) = iTSeq(j1)
                    If tCnt = 0 Then
                        ReDim tArray(tCnt)
                    Else
                        ReDim Preserve tArray(tCnt)
                    End If
                    tArray(tCnt) = iTSeq(j1)
                    tCnt = tCnt + 1
                    iTSeq(j1) = 0
                Next j1
                ic = 0
            Else
                ' A level with no children ends the search.
                ipr = 0
            End If
        Loop

    End Sub
    ''' <summary>
    ''' Scans the non-parent blocks in tArray on their first row (iop 0) or the row below (iop 1)
    ''' for the earliest start and latest end, returning Nothing for a date when no usable one was
    ''' found; only iop 0 sums workloads.
    ''' </summary>
    Private Sub GetTaskStEnd(ByVal iop As Integer, ByVal tCnt As Integer, ByRef tArray() As Integer, ByRef oStDay As Object, ByRef oEdDay As Object, ByRef workLoad As Double)
        Dim ix, j, jG As Integer
        Dim sDay, OriDay, wDay As DateTime
        ' Sentinels one day outside the calendar, so any real date replaces them and an unchanged
        ' sentinel means nothing was found.
        Dim targetDay As DateTime = DateAdd("d", -1, CalFirstDate)
        Dim StrDay As DateTime = DateAdd("d", 1, CalFinishDate)
        Dim StrDay1 As DateTime       'jisshi
        Dim StrDay2 As DateTime       'yoteisi
        StrDay1 = StrDay
        StrDay2 = targetDay
        workLoad = 0

        '３つ以上のレベルに複数のタスクがはいっていた時には
        '（開始日・・・最小の開始日（最初に見つかった開始日）
        '　終了日・・・最大の終了日（後に見つかった終了日）で処理
        '三の段階みつかたら最小、初の段階が三だったなら最大
        '最大、最小を取り出す為には、ソートと違い、加減で取り出す。
        '加算と減算を適所でコントロールして暫定データを予実に入れ込む
        'ここではそれをさぐり当てる。入れ込みは別の処理で行う。
        ix = 1

        jG = 1


        For j = 0 To tCnt - 1
            If CStr(SheetWCells(WbsRowSt + (tArray(j) - 1) * StepNo, WbsTop)) <> "Y" Then
                '1つだけの時にそれを取得する.
                If IsDate(SheetWCells(WbsRowSt + (tArray(j) - 1) * StepNo + iop, WbsSt)) Then
                    sDay = SheetWCells(WbsRowSt + (tArray(j) - 1) * StepNo + iop, WbsSt)
                    If sDay < StrDay1 Then
                        StrDay1 = sDay
                        ix = 1
                    End If
                Else
                    ' For iop 0, a child without a start clears ix only while no start has been
                    ' seen, and the next dated child sets it again, so ix ends at 1 when any child
                    ' has a start.
                    If iop = 0 Then
                        If ix = 1 And StrDay1 = StrDay Then ix = 0
                    End If
                End If
                If IsDate(SheetWCells(WbsRowSt + (tArray(j) - 1) * StepNo + iop, WbsEd)) Then
                    OriDay = SheetWCells(WbsRowSt + (tArray(j) - 1) * StepNo + iop, WbsEd)
                    If OriDay > StrDay2 Then
                        StrDay2 = OriDay
                        jG = 1
                    End If
                Else
                    ' For iop 1, any child without an end clears jG, and only a later child that
                    ' extends the latest end sets it back.
                    If iop = 0 Then
                        If jG = 1 And StrDay2 = targetDay Then
                            jG = 0
                        End If
                    Else
                        jG = 0
                    End If
                End If
                ' A child's workload counts only when a start and an end have both been seen among
                ' the children scanned so far, this one included.
                If iop = 0 And (ix + jG) = 2 Then
                    workLoad = workLoad + CDbl(SheetWCells(WbsRowSt + (tArray(j) - 1) * StepNo + iop, WbsWl))
                End If

            End If
        Next j

        If StrDay1 <> StrDay And ix = 1 Then
            oStDay = StrDay1
        Else
            oStDay = Nothing
        End If
        If StrDay2 <> targetDay And jG = 1 Then
            oEdDay = StrDay2
        Else
            oEdDay = Nothing
        End If

    End Sub
End Class
