' Draws a red progress line down the Gantt area of the WBS sheet at the cost confirmation date.
' The line bends left by the delay of each task whose planned value exceeds its earned value, and
' right by the lead of each task where earned value is higher. DrawProgressLine walks the task
' blocks one StepNo-row block at a time and reads each task's weekly values from its three-row
' block on the EVM sheet. It turns the value gap into working days by linear interpolation between
' week dates, and CalcPvPrePost finds the neighbouring week that brackets the earned value. Each
' task adds one line segment, chained from the previous end point, plus a labelled arrow when the
' offset is non-zero. The segments are grouped at the end, all while the sheet is unprotected.
Imports System.Math
Imports NetOffice
Imports NetOffice.ExcelApi
Imports NetOffice.ExcelApi.Enums
Imports NetOffice.OfficeApi.Enums
Partial Friend Class ButtonOfSetWbsEvent

    ''' <summary>
    ''' One vertex is placed per task block, on the row after the block's first row. Its horizontal
    ''' distance from the confirmation-day column is the local day, in columns, and a positive day
    ''' moves the vertex left.
    ''' </summary>
    Private Sub DrawProgressLine()
        Dim j, w As Integer
        Dim ed As Integer
        Dim curDay, curWeekNo, ganttCol As Integer
        Dim loopCnt, strIndex, prgss As Integer
        Dim sw, sd As Integer
        Dim day As Double
        Dim colWidth, rowHeight, offsetX, weekStep As Double
        Dim pxStart, pyStart, pxEnd, pyEnd As Double
        Dim px, py, pw, ph As Double
        Dim valCmp, cmpSt, delayWidth As Double
        Dim maxLines As Integer
        Dim pvStr, arrowhead As String
        Dim pvCmp As Double
        Dim pvSt, validDay, isst As Integer
        Dim weekOfSt, weekOfEd As Integer
        Dim pvStTime, pvEdTime As System.DateTime
        Dim firstPrgDdot, lastPrgDot As Double
        Dim oShape As Shape
        Dim tempRedColor As Integer = RGB(255, 0, 0)

        'Delete all items first
        'シートプロテクトを解除
        Call SharedCommonClass.UnProtectSheet(SharedCommonClass.WbsSheet)

        ' The sheet is unprotected before this point and protected again after the With block,
        ' including when no line is drawn.
        Dim WbsSheetW As Worksheet = SharedCommonClass.MyBook.Sheets(SharedCommonClass.WbsSheet)
        With WbsSheetW
            ' Runs before any shape is added, because the names prg_n and arrowN given below are
            ' the same on every run.
            Call SharedCommonClass.DeleteProgress()

            ' Without a date in row 3, column 6, nothing is drawn and the sheet is only
            ' unprotected and protected again.
            If IsDate(SheetWCells(3, 6)) = False Then
            Else
                ' Number of task blocks. With 30 rows and StepNo 3 it is 10. groupArray gets slots
                ' 0 to maxLines: one per task segment plus the closing segment.
                maxLines = CInt((SharedCommonClass.WbsRowEd - SharedCommonClass.WbsRowSt + 1) / SharedCommonClass.StepNo)


                Dim groupArray(maxLines) As Object
                colWidth = .Cells(SharedCommonClass.WbsRowSt, SharedCommonClass.WbsGntSt).Width
                rowHeight = .Cells(SharedCommonClass.WbsRowSt, SharedCommonClass.WbsGntSt).Height

                ' Zero-based day index of the confirmation date. Each Gantt column is one day, so
                ' it is also the column offset from WbsGntSt and the index into CalHolidayArray.
                curDay = CType(DateDiff("d", SharedCommonClass.CalFirstDate, SharedCommonClass.CostCnfDate), Integer)
                ' curWeekNo, validDay and isst are read afterwards as the results of this call for
                ' the confirmation day.
                Call GetTaskWeek(curDay, curDay, curWeekNo, validDay, isst)

                ganttCol = curDay
                weekStep = 1
                offsetX = colWidth

                ' The line starts at the right edge of the confirmation-day column, at the top of
                ' the first task row.
                pxStart = CType(.Cells(SharedCommonClass.WbsRowSt, SharedCommonClass.WbsGntSt + ganttCol).Left, Double) + offsetX
                pyStart = CType(.Cells(SharedCommonClass.WbsRowSt, SharedCommonClass.WbsGntSt + ganttCol).Top, Double)

                loopCnt = 0
                For j = SharedCommonClass.WbsRowSt To SharedCommonClass.WbsRowEd Step SharedCommonClass.StepNo
                    loopCnt = loopCnt + 1

                    ' Each task owns three EVM rows, starting at EvmRowSt. For loopCnt 2 the block
                    ' starts at EvmRowSt+3; its first row is read as PV and its third as EV.
                    strIndex = (SharedCommonClass.EvmRowSt + 3 * loopCnt - 3)

                    prgss = SharedCommonClass.CalcProgress(loopCnt, maxLines)
                    ' The status bar shows MaxBox boxes, of which prgss are black.
                    SharedCommonClass.MyApp.StatusBar = My.Resources.TextGanttHandler_2 + StrDup(prgss, SharedCommonClass.CharRectBlack) + StrDup(SharedCommonClass.MaxBox - prgss, SharedCommonClass.CharRectWhite)

                    day = 0
                    ' A task with no name keeps day 0, so its vertex sits on the confirmation
                    ' column.
                    If CType(SheetWCells(j, SharedCommonClass.WbsTask), String) = "" Then
                    Else
                        If IsDate(SheetWCells(j, SharedCommonClass.WbsSt)) = False Then GoTo DrawLine
                        If IsDate(SheetWCells(j, SharedCommonClass.WbsEd)) = False Then GoTo DrawLine

                        ' A task planned to start after the confirmation date bends only if the
                        ' row below has a start date not after that date and a non-zero WbsPrg.
                        ' Tasks starting exactly on the confirmation date pass both tests and are
                        ' always measured.
                        If CType(SheetWCells(j, SharedCommonClass.WbsSt), Date) > SharedCommonClass.CostCnfDate Then
                            If IsDate(SheetWCells(j + 1, SharedCommonClass.WbsSt)) = False Then GoTo DrawLine
                            If CType(SheetWCells(j + 1, SharedCommonClass.WbsSt), Date) > SharedCommonClass.CostCnfDate Then GoTo DrawLine
                            If CType(SheetWCells(j + 1, SharedCommonClass.WbsPrg), Double) = 0 Then GoTo DrawLine
                        ElseIf CType(SheetWCells(j, SharedCommonClass.WbsSt), Date) < SharedCommonClass.CostCnfDate Then
                            ' A task started before the confirmation date stays straight when both
                            ' end dates are on or before it, with the lower row's end strictly
                            ' before, or when the lower row's WbsPrg is 1 and the planned end is
                            ' not after it.
                            If IsDate(SheetWCells(j + 1, SharedCommonClass.WbsEd)) = True Then
                                If CType(SheetWCells(j + 1, SharedCommonClass.WbsEd), Date) < SharedCommonClass.CostCnfDate And _
                                    CType(SheetWCells(j, SharedCommonClass.WbsEd), Date) <= SharedCommonClass.CostCnfDate Then GoTo DrawLine
                            End If
                            If CType(SheetWCells(j + 1, SharedCommonClass.WbsPrg), Double) = 1 And _
                               CType(SheetWCells(j, SharedCommonClass.WbsEd), Date) <= SharedCommonClass.CostCnfDate Then GoTo DrawLine
                        End If

                        sw = 0 : sd = 0
                        valCmp = 0 : cmpSt = 0 : delayWidth = 0
                        ' Searches back from the current week for the latest non-empty PV week
                        ' (sw) and EV week (sd), each on its own, and stops once both are found. A
                        ' missing PV becomes 0 at curWeekNo, and a missing EV becomes 0 at PV's
                        ' week.
                        For w = curWeekNo To 1 Step -1
                            'Check current week valid
                            If sw = 0 Then
                                If ((CType(Sheet1Cells(strIndex, SharedCommonClass.EvmColSt + w - 1), String)) <> "") Then
                                    valCmp = (CType(Sheet1Cells(strIndex, SharedCommonClass.EvmColSt + w - 1), Double)) : sw = w
                                End If
                            End If

                            If sd = 0 Then
                                If ((CType(Sheet1Cells(strIndex + 2, SharedCommonClass.EvmColSt + w - 1), String)) <> "") Then
                                    cmpSt = (CType(Sheet1Cells(strIndex + 2, SharedCommonClass.EvmColSt + w - 1), Double)) : sd = w
                                End If
                            End If

                            If (sw * sd) > 0 Then Exit For
                        Next
                        If sw = 0 Then
                            valCmp = 0 : sw = curWeekNo
                        End If
                        If sd = 0 Then
                            cmpSt = 0 : sd = sw
                        End If

                        'if Value of PV and EV in a week are zero, skip the delay calculation
                        If (valCmp = 0 And cmpSt = 0) Then GoTo DrawLine

                        ' PV above EV means the task is behind, so the offset is a delay.
                        If valCmp > cmpSt Then
                            'Start LinePoint = End point of Delay progress line    '[Calc PV]
                            If cmpSt = 0 Then
                                ' With no EV yet, the delay is the whole span from the planned
                                ' start to the confirmation day, as returned in w, floored at 0.
                                pvStTime = (CType(SheetWCells(j, SharedCommonClass.WbsSt), Date))
                                weekOfSt = CType(DateDiff("d", SharedCommonClass.CalFirstDate, pvStTime), Integer)
                                Call GetTaskWeek(weekOfSt, curDay, pvSt, validDay, w)
                                delayWidth = w
                                If delayWidth < 0 Then delayWidth = 0
                            Else
                                ' Otherwise the base delay runs from the date heading of PV's week
                                ' (row EvmRowSt-2) to the confirmation day. That date is capped at
                                ' the task's planned end and at the confirmation date.
                                pvEdTime = CType(Sheet1Cells(SharedCommonClass.EvmRowSt - 2, SharedCommonClass.EvmColSt + sw - 1), Date)
                                If pvEdTime > (CType(SheetWCells(j, SharedCommonClass.WbsEd), Date)) Then _
                                    pvEdTime = (CType(SheetWCells(j, SharedCommonClass.WbsEd), Date))
                                If pvEdTime > SharedCommonClass.CostCnfDate Then pvEdTime = SharedCommonClass.CostCnfDate
                                weekOfEd = CType(DateDiff("d", SharedCommonClass.CalFirstDate, pvEdTime), Integer)
                                Call GetTaskWeek(weekOfEd, weekOfEd, pvSt, validDay, sd)
                                Call GetTaskWeek(weekOfEd, curDay, pvSt, validDay, w)
                                delayWidth = w - sd
                                If delayWidth < 0 Then delayWidth = 0

                                w = -1
                                ' Walks back to the latest earlier week whose PV does not exceed
                                ' EV. pvCmp gets that PV and pvStTime the day after that week's
                                ' date. ed then holds the day count from there to pvEdTime.
                                Call CalcPvPrePost(w, j, strIndex, sw, cmpSt, pvCmp, pvStTime) '[Calc PV]
                                weekOfSt = CType(DateDiff("d", SharedCommonClass.CalFirstDate, pvStTime), Integer)
                                Call GetTaskWeek(weekOfSt, weekOfEd, pvSt, validDay, ed)

                                firstPrgDdot = valCmp - pvCmp
                                ' Differences that round to 0.0 count as zero, which skips the
                                ' interpolation and its division.
                                If Abs(Round(firstPrgDdot, 1)) = 0 Then firstPrgDdot = 0
                                If firstPrgDdot <> 0 Then
                                    lastPrgDot = cmpSt - pvCmp
                                    ' Linear interpolation finds where in the span PV equalled EV.
                                    ' With ed 5, valCmp 100, pvCmp 50 and cmpSt 80, the result is
                                    ' 5 - round(5/50*30) = 2 extra days of delay.
                                    firstPrgDdot = ed - Round((ed / firstPrgDdot) * lastPrgDot, 1)
                                End If
                                delayWidth = delayWidth + firstPrgDdot

                            End If

                            ' The comparison is >=, so a whole number is bumped too. With 3.0, sd
                            ' is 4, the loop stops at curDay-3, and day works out to 3.0-4+3+1 =
                            ' 3.
                            sd = CType(Fix(delayWidth), Integer)
                            If delayWidth - sd >= 0 Then sd = sd + 1
                            w = 0
                            ' Counts working days back from the confirmation day itself, skipping
                            ' entries of CalHolidayArray that are non-zero.
                            For ed = curDay To 0 Step -1
                                If SharedCommonClass.CalHolidayArray(ed) = 0 Then w = w + 1
                                If w >= sd Then Exit For
                            Next
                            ' Converts the working-day delay into calendar columns. With
                            ' delayWidth 2.5 and sd 3 the loop stops at the third working day
                            ' counting back from curDay. With no holidays ed is curDay-2 and day
                            ' is 2.5. With two holidays in between, ed is curDay-4 and day is
                            ' 4.5.
                            day = delayWidth - sd + curDay - ed + 1

                            'Draw delay arrow
                            If delayWidth <> 0 Then
                                ' The label has one decimal. A delay that rounds to 0.0 gets no
                                ' arrow, but the line still bends by day.
                                pvStr = delayWidth.ToString("0.0")
                                If pvStr <> "0.0" Then
                                    ' The arrow is two day-columns wide and ends at the right edge
                                    ' of the confirmation column on the vertex row. It spans from
                                    ' 0.2 rows above that row to 1.2 rows, so it is centred on the
                                    ' vertex height.
                                    px = CType(.Cells(j + 1, SharedCommonClass.WbsGntSt + ganttCol).Left, Double) + offsetX - 2 * colWidth * weekStep

                                    py = CType(.Cells(j + 1, SharedCommonClass.WbsGntSt + ganttCol).Top, Double) - rowHeight * 0.2
                                    pw = 2 * colWidth * weekStep
                                    ph = 1.4 * rowHeight

                                    'Draw the leftend arrowhead
                                    oShape = .Shapes.AddShape(MsoAutoShapeType.msoShapeLeftArrow, CType(px, Single), CType(py, Single), CType(pw, Single), CType(ph, Single))
                                    ' Named arrow plus the block number, so every task gets its
                                    ' own name. The shape is then addressed by that name, and the
                                    ' NetOffice wrapper is disposed when done.
                                    oShape.Name = "arrow" & (CType(loopCnt, String))
                                    arrowhead = oShape.Name
                                    .Shapes(arrowhead).Fill.ForeColor.SchemeColor = 1
                                    .Shapes(arrowhead).TextFrame.Characters.Text = "-" & pvStr
                                    With .Shapes(arrowhead).TextFrame.Characters.Font
                                        .Name = SharedInitializationClass.ColFont1
                                        .Size = 8
                                        .Color = tempRedColor
                                    End With
                                    .Shapes(arrowhead).Fill.Transparency = 0.3
                                    .Shapes(arrowhead).Line.Weight = 0.25
                                    With .Shapes(arrowhead).TextFrame
                                        .HorizontalAlignment = XlHAlign.xlHAlignRight
                                        .MarginLeft = 0
                                        .MarginRight = 2
                                        .MarginTop = 0
                                        .MarginBottom = 0
                                    End With
                                    oShape.Dispose()
                                End If
                            End If
                        ElseIf valCmp < cmpSt Then
                            ' EV above PV means the task is ahead. The lead is measured from the
                            ' confirmation date.
                            pvStTime = SharedCommonClass.CostCnfDate
                            weekOfSt = CType(DateDiff("d", SharedCommonClass.CalFirstDate, pvStTime), Integer)
                            ' When there is no PV up to now and the planned start is after the
                            ' confirmation date, the working days between the two count as lead (w
                            ' - isst - 1). sw and pvEdTime then move to the first later week with
                            ' a PV entry, with the date capped at the planned end.
                            If valCmp = 0 Then
                                pvStTime = CType(SheetWCells(j, SharedCommonClass.WbsSt), Date)
                                If pvStTime > SharedCommonClass.CostCnfDate Then
                                    weekOfSt = CType(DateDiff("d", SharedCommonClass.CalFirstDate, pvStTime), Integer)
                                    Call GetTaskWeek(curDay, weekOfSt, pvSt, validDay, w)
                                    delayWidth = w - isst - 1
                                    If delayWidth < 0 Then delayWidth = 0

                                    For w = curWeekNo + 1 To SharedCommonClass.ReportWeeks
                                        If CType(Sheet1Cells(strIndex, SharedCommonClass.EvmColSt + w - 1), String) <> "" Then
                                            sw = w : pvEdTime = CType(Sheet1Cells(SharedCommonClass.EvmRowSt - 2, SharedCommonClass.EvmColSt + w - 1), Date)
                                            If pvEdTime > (CType(SheetWCells(j, SharedCommonClass.WbsEd), Date)) Then _
                                                pvEdTime = (CType(SheetWCells(j, SharedCommonClass.WbsEd), Date))
                                            Exit For
                                        End If
                                    Next
                                End If
                            End If
                            w = 1
                            ' Walks forward from the week after sw to the first week whose PV
                            ' reaches EV. pvCmp gets that PV and pvEdTime its date, capped at the
                            ' planned end; a week with no entry gives WbsWl and the planned end
                            ' instead.
                            Call CalcPvPrePost(w, j, strIndex, sw, cmpSt, pvCmp, pvEdTime) '[Calc PV]
                            weekOfEd = CType(DateDiff("d", SharedCommonClass.CalFirstDate, pvEdTime), Integer)
                            Call GetTaskWeek(weekOfSt, weekOfEd, pvSt, validDay, ed)
                            ' When counting starts at the confirmation date, isst is removed from
                            ' the span. When counting starts from an earlier planned start, one
                            ' day is removed.
                            If pvStTime = SharedCommonClass.CostCnfDate Then
                                ed = ed - isst
                            ElseIf pvStTime < SharedCommonClass.CostCnfDate Then
                                ed = ed - 1
                            End If

                            firstPrgDdot = pvCmp - valCmp
                            If Abs(Round(firstPrgDdot, 1)) = 0 Then firstPrgDdot = 0
                            If firstPrgDdot <> 0 Then
                                lastPrgDot = cmpSt - valCmp
                                ' With ed 10, valCmp 20, pvCmp 70 and cmpSt 45, the lead is
                                ' round(10/50*25) = 5 days.
                                firstPrgDdot = Round((ed / firstPrgDdot) * lastPrgDot, 1)
                            End If
                            delayWidth = delayWidth + firstPrgDdot

                            ' The comparison is strict here, so a whole number such as 4.0 keeps
                            ' sd at 4.
                            sd = CType(Fix(delayWidth), Integer)
                            If delayWidth - sd > 0 Then sd = sd + 1
                            w = 0
                            For ed = curDay + 1 To SharedCommonClass.CalTotalDays
                                If SharedCommonClass.CalHolidayArray(ed) = 0 Then w = w + 1
                                ' Counts working days forward from the day after the confirmation
                                ' date. With 4.0 and no holidays, ed is curDay+4 and day is 4. If
                                ' the calendar runs out first, day stays 0.
                                If w >= sd Then day = delayWidth - sd + ed - curDay : Exit For
                            Next

                            'Draw lead arrow
                            If delayWidth <> 0 Then
                                pvStr = delayWidth.ToString("0.0")
                                If pvStr <> "0.0" Then
                                    px = CType(.Cells(j + 1, SharedCommonClass.WbsGntSt + ganttCol).Left, Double) + offsetX - 2 * colWidth * weekStep

                                    py = CType(.Cells(j + 1, SharedCommonClass.WbsGntSt + ganttCol).Top, Double) - rowHeight * 0.2
                                    pw = 2 * colWidth * weekStep
                                    ph = 1.4 * rowHeight

                                    'Draw the rightend arrowhead
                                    oShape = .Shapes.AddShape(MsoAutoShapeType.msoShapeRightArrow, CType(px, Single), CType(py, Single), CType(pw, Single), CType(ph, Single))
                                    oShape.Name = "arrow" & (CType(loopCnt, String))
                                    arrowhead = oShape.Name
                                    .Shapes(arrowhead).Fill.ForeColor.SchemeColor = 1
                                    .Shapes(arrowhead).TextFrame.Characters.Text = "+" & pvStr
                                    With .Shapes(arrowhead).TextFrame.Characters.Font
                                        .Name = SharedInitializationClass.ColFont1
                                        .Size = 8
                                        .ColorIndex = NetOffice.ExcelApi.Enums.Constants.xlAutomatic
                                    End With
                                    .Shapes(arrowhead).Fill.Transparency = 0.3
                                    .Shapes(arrowhead).Line.Weight = 0.25
                                    With .Shapes(arrowhead).TextFrame
                                        .HorizontalAlignment = XlHAlign.xlHAlignLeft
                                        .MarginLeft = 2
                                        .MarginRight = 0
                                        .MarginTop = 0
                                        .MarginBottom = 0
                                    End With
                                    oShape.Dispose()

                                End If
                            End If

                            ' Negated so that the subtraction in pxEnd moves the vertex right of
                            ' the confirmation column.
                            day = -(day)
                        End If
                    End If  '[PV measurement line]
DrawLine:
                    ' The vertex sits at the vertical middle of the row after the block's first
                    ' row. With day 2.5 and colWidth 12, it lies 30 points left of the column's
                    ' right edge.
                    pxEnd = CType(.Cells(j + 1, SharedCommonClass.WbsGntSt + ganttCol).Left, Double) + offsetX - (day * colWidth * weekStep)
                    pyEnd = CType(.Cells(j + 1, SharedCommonClass.WbsGntSt + ganttCol).Top, Double) + rowHeight / 2

                    'draw progress line
                    Dim ashape As Shape = .Shapes.AddLine(CType(pxStart, Single), CType(pyStart, Single), CType(pxEnd, Single), CType(pyEnd, Single))
                    ' Each segment's name is kept in groupArray so the segments can be grouped by
                    ' name afterwards.
                    groupArray(loopCnt - 1) = "prg_" & (CType(loopCnt - 1, String))
                    ashape.Name = CType(groupArray(loopCnt - 1), String)
                    ashape.Line.Weight = 2
                    ashape.Line.ForeColor.RGB = tempRedColor
                    ashape = Nothing

                    ' The next segment starts where this one ended, which keeps the line
                    ' continuous.
                    pxStart = pxEnd : pyStart = pyEnd
                Next

                ' Setting StatusBar to False hands the status bar back to Excel.
                SharedCommonClass.MyApp.StatusBar = False

                ' The closing segment runs back to the confirmation column at the bottom edge of
                ' the last WBS row and fills the last slot of groupArray.
                pxEnd = CType(.Cells(SharedCommonClass.WbsRowEd, SharedCommonClass.WbsGntSt + ganttCol).Left, Double) + offsetX
                pyEnd = CType(.Cells(SharedCommonClass.WbsRowEd, SharedCommonClass.WbsGntSt + ganttCol).Top, Double) + rowHeight
                Dim ashape1 As Shape = .Shapes.AddLine(CType(pxStart, Single), CType(pyStart, Single), CType(pxEnd, Single), CType(pyEnd, Single))
                groupArray(maxLines) = "prg_" & (CType(maxLines, String))
                ashape1.Name = CType(groupArray(maxLines), String)
                ashape1.Line.Weight = 2
                ashape1.Line.ForeColor.RGB = tempRedColor
                ashape1 = Nothing
                ' Grouping happens only with more than one task block, and the group is named
                ' progress_line.
                If maxLines > 1 Then
                    .Shapes.Range(groupArray).Group().Name = "progress_line"
                End If
                Erase groupArray
            End If
        End With
        WbsSheetW.Dispose()

        'シートプロテクト
        Call SharedCommonClass.ProtectSheet(SharedCommonClass.WbsSheet)
    End Sub

    ''' <summary>
    ''' Starting next to curWeek, steps through the weeks in direction iop (-1 back, 1 forward)
    ''' until a week's PV in row evmRow crosses valCmp. It returns that PV in pvValue and a matching
    ''' date in theDay.
    ''' </summary>
    Private Sub CalcPvPrePost(ByVal iop As Integer, ByVal wbsRow As Integer, ByVal evmRow As Integer, ByVal curWeek As Integer, ByVal valCmp As Double, ByRef pvValue As Double, ByRef theDay As System.DateTime)
        Dim st, e, m As Integer

        ' Week 1 has no earlier week, so PV is 0 at the planned start.
        If iop = -1 Then
            If curWeek = 1 Then
                pvValue = 0
                theDay = (CType(SheetWCells(wbsRow, SharedCommonClass.WbsSt), Date))
                Exit Sub
            End If
            st = curWeek - 1
            e = 1
        Else
            ' The last report week has no later week, so the whole WbsWl is returned at the
            ' planned end.
            If curWeek = SharedCommonClass.ReportWeeks Then
                pvValue = (CType(SheetWCells(wbsRow, SharedCommonClass.WbsWl), Double))
                theDay = (CType(SheetWCells(wbsRow, SharedCommonClass.WbsEd), Date))
                Exit Sub
            End If
            st = curWeek + 1
            e = SharedCommonClass.ReportWeeks
        End If

        For m = st To e Step iop
            ' A week with no entry gives PV 0 and the planned start when going back, or WbsWl and
            ' the planned end when going forward.
            If (CType(Sheet1Cells(evmRow, SharedCommonClass.EvmColSt + m - 1), String)) = "" Then
                If iop = -1 Then
                    pvValue = 0
                    theDay = (CType(SheetWCells(wbsRow, SharedCommonClass.WbsSt), Date))
                Else
                    pvValue = (CType(SheetWCells(wbsRow, SharedCommonClass.WbsWl), Double))
                    theDay = (CType(SheetWCells(wbsRow, SharedCommonClass.WbsEd), Date))
                End If
            Else
                ' The date comes from the week's heading row. Going back, it moves one day later
                ' so the span begins after that week; going forward, it is capped at the planned
                ' end.
                pvValue = (CType(Sheet1Cells(evmRow, SharedCommonClass.EvmColSt + m - 1), Double))
                theDay = (CType(Sheet1Cells(SharedCommonClass.EvmRowSt - 2, SharedCommonClass.EvmColSt + m - 1), Date))
                If iop = -1 Then
                    theDay = theDay.AddDays(1)
                Else
                    If theDay > (CType(SheetWCells(wbsRow, SharedCommonClass.WbsEd), Date)) Then _
                        theDay = (CType(SheetWCells(wbsRow, SharedCommonClass.WbsEd), Date))
                End If
            End If
            ' The walk stops at the first PV not above valCmp going back, or not below it going
            ' forward. If none qualifies, the values from week 1 or from ReportWeeks remain.
            If iop = -1 Then
                If pvValue <= valCmp Then Exit Sub
            Else
                If pvValue >= valCmp Then Exit Sub
            End If
        Next
    End Sub

End Class
