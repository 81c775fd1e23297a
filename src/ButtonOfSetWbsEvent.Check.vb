' Checks and renumbers the WBS task sheet, and returns True only when no blocking problem was
' found. The first pass walks the task blocks, each StepNo rows tall. It reads each task's outline
' depth from its cell indent and writes the sequence, level and parent-sequence columns, builds
' dotted outline numbers, and marks parents with "Y". The second pass checks dates against the
' calendar range, checks workload against progress and the cost confirmation date, and checks
' member workloads against the task total, colouring bad cells and setting warning flags. Once
' SetCalendarCell succeeds, the WBS sheet is unprotected and screen speedup is started, and both
' are undone at the shared SetWbsCheckEnd exit that every later path reaches.
Option Strict Off
Option Explicit On

Imports System
Imports NetOffice.ExcelApi.Tools
Imports NetOffice.ExcelApi
Imports NetOffice.ExcelApi.Enums
Imports EVMtool_intl.SharedCommonClass

Partial Friend Class ButtonOfSetWbsEvent

    ''' <summary>
    ''' Returns False at once when SetCalendarCell fails, before anything is unprotected. Otherwise
    ''' the result is the negation of flags 1, 2, 4, 5, 6 and 7. Flag 3 only marks the current row
    ''' inside the second pass, so it never decides the result.
    ''' </summary>
    Private Function SetWbsCheck() As Boolean

        Dim TmpWbs As Worksheet
        Dim TmpDate1 As Date
        Dim TmpDate2 As Date
        Dim StartDateFilled As Boolean
        Dim FinishDateFilled As Boolean
        Dim LowerLimitDateFilled As Boolean
        Dim UpperLimitDateFilled As Boolean
        Dim LowerLimitDate As Date
        Dim UpperLimitDate As Date
        Dim TmpCnt3 As Integer
        Dim TmpCnt4 As Integer
        Dim TmpCnt5 As Integer
        Dim TmpCnt7 As Integer
        Dim TmpCnt8 As Integer
        Dim TmpDbl1 As Double
        Dim LevelColor0 As Integer
        Dim LevelColor1 As Integer
        Dim LevelColorx As Integer
        Dim TmpLvlx As Integer
        Dim LvlMax As Integer
        Dim NoArray() As Integer
        Dim PreLvl As Integer
        Dim SetWbsWarning1 As Boolean
        Dim SetWbsWarning2 As Boolean
        Dim SetWbsWarning3 As Boolean
        Dim SetWbsWarning4 As Boolean
        Dim SetWbsWarning5 As Boolean
        Dim SetWbsWarning6 As Boolean
        Dim SetWbsWarning7 As Boolean
        Dim TmpState As Integer
        Dim TmpStr1 As String
        Dim TmpStr2 As String
        Dim TmpCnt1 As Integer
        Dim TmpCnt2 As Integer
        Dim TmpCnt6 As Integer
        Dim TmpMsg As DialogResult
        Dim TmpMsg1 As String
        Dim MsgBoxFlg As Boolean
        ' Red marks errors. Orange marks dated tasks for which GetTaskWeek leaves TmpCnt2 at zero.
        Dim BlackColor0 As Integer = RGB(0, 0, 0)
        Dim RedColor1 As Integer = RGB(255, 0, 0)
        Dim OrangeColor1 As Integer = RGB(255, 140, 0)

        SetWbsCheck = False

        If SetCalendarCell() = False Then Exit Function

        ' The level colours are read from named sample cells on BaseSheet, so changing those cells
        ' restyles the WBS rows on the next check.
        TmpWbs = CType(MyBook.Sheets(BaseSheet), Worksheet)
        With TmpWbs
            LevelColor0 = CType(.Range(RngNmColorTL0).Interior.Color, Integer)
            LevelColor1 = CType(.Range(RngNmColorTL1).Interior.Color, Integer)
            LevelColorx = CType(.Range(RngNmColorTLx).Interior.Color, Integer)
        End With

        SetWbsWarning1 = False
        SetWbsWarning2 = False
        SetWbsWarning4 = False
        SetWbsWarning5 = False
        SetWbsWarning6 = False
        SetWbsWarning7 = False
        LowerLimitDateFilled = False
        UpperLimitDateFilled = False

        ' NoArray(k) holds the last number issued at depth k. It starts with depths 0 and 1 and
        ' grows one depth at a time. That is enough because a jump of more than one level is
        ' rejected before any growth is needed.
        LvlMax = 1
        ReDim NoArray(LvlMax)
        NoArray(0) = 0
        NoArray(1) = 0
        PreLvl = 0

        UnProtectSheet(WbsSheet)

        TmpWbs = CType(MyBook.Sheets(WbsSheet), Worksheet)
        With TmpWbs
            .Cells(WbsRowSt, WbsTask).IndentLevel = 0
            .Range(.Cells(WbsRowSt, WbsNo), .Cells(WbsRowSt + StepNo - 1, WbsPrg)).Interior.Color = LevelColor0

            If IsDate(.Range(RngNmCnfDate).Value) = False Then
                CostCnfDate = CalFirstDate
            Else
                CostCnfDate = CType(.Range(RngNmCnfDate).Value, Date)
            End If
            ' DateDiff "d" gives the second date minus the first in days, so the cost confirmation
            ' date is clamped into the calendar and written back. With a calendar of Apr 1 to Sep
            ' 30, a cell holding Mar 20 gives -12 and becomes Apr 1. A blank or non-date cell also
            ' becomes CalFirstDate.
            TmpCnt1 = CType(DateDiff("d", CalFirstDate, CostCnfDate, FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1), Integer)
            If TmpCnt1 < 0 Then CostCnfDate = CalFirstDate
            TmpCnt1 = CType(DateDiff("d", CalFinishDate, CostCnfDate, FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1), Integer)
            If TmpCnt1 > 0 Then CostCnfDate = CalFinishDate
            .Range(RngNmCnfDate).Value = CostCnfDate

            ' MsgBoxFlg (set just below) records that EndSpeedup is still owed. That lets the
            ' early GoTo exits end the speedup at SetWbsCheckEnd, while the normal path calls
            ' EndSpeedup itself and clears the flag.
            Call StartSpeedup(0)

            '20150131 Start
            MsgBoxFlg = True
            ResetComboBox(ComboBoxWbs)
            '20150131 End

            Call SetUsedRange(TmpWbs, 0, 0, WbsRowMax, TmpCnt5)
            ' The last Gantt column is the first one plus the calendar length in days.
            WbsGntEd = WbsGntSt + CalTotalDays

            ' The upward search always starts at least below the second task block.
            If WbsRowMax < WbsRowSt + 2 * StepNo - 1 Then WbsRowMax = WbsRowSt + 2 * StepNo - 1

            ' Searching up from just below WbsRowMax finds the last filled task cell. Adding
            ' StepNo - 1 moves to the last row of that task's block. A result above the first task
            ' row is stored as WbsRowSt - 1, which means the sheet is empty.
            WbsRowEd = .Cells(WbsRowMax + 1, WbsTask).End(XlDirection.xlUp).Row + StepNo - 1
            If WbsRowEd < WbsRowSt Then WbsRowEd = WbsRowSt - 1
            .Range(RngNmWbsEd).Value = WbsRowEd

            ' With no tasks, no flag is set, so the function returns True after the common
            ' cleanup.
            If WbsRowEd < WbsRowSt Then GoTo SetWbsCheckEnd

            ' TmpCnt2 is the first row of the previous valid non-empty task, used to find parents
            ' and siblings. TmpCnt6 issues 1-based sequence numbers to every block, blank ones
            ' included.
            TmpCnt2 = WbsRowSt
            TmpCnt6 = 0
            For TmpCnt1 = WbsRowSt To WbsRowEd Step StepNo
                .Range(.Cells(TmpCnt1, WbsTop), .Cells(TmpCnt1 + StepNo - 1, WbsPSeq)).ClearContents()
                .Range(.Cells(TmpCnt1, WbsSeq), .Cells(TmpCnt1 + StepNo - 1, WbsSeq)).ClearContents()

                TmpCnt6 = TmpCnt6 + 1

                .Cells(TmpCnt1, WbsSeq).Value = TmpCnt6

                .Range(.Cells(TmpCnt1, WbsNo), .Cells(TmpCnt1 + StepNo - 1, WbsNo)).ClearContents()

                .Range(.Cells(TmpCnt1, WbsNo), .Cells(TmpCnt1 + StepNo - 1, WbsNo)).Font.Color = BlackColor0

                ' Every block gets the plan/actual labels copied from the first block.
                .Range(.Cells(TmpCnt1, WbsPlnAct), .Cells(TmpCnt1 + StepNo - 1, WbsPlnAct)).Value = .Range(.Cells(WbsRowSt, WbsPlnAct), .Cells(WbsRowSt + StepNo - 1, WbsPlnAct)).Value

                .Range(.Cells(TmpCnt1, WbsNo), .Cells(TmpCnt1 + StepNo - 1, WbsPrg)).Interior.ColorIndex = XlColorIndex.xlColorIndexAutomatic


                TmpStr1 = Trim(.Cells(TmpCnt1, WbsTask).Value)

                ' A blank task is forced to indent 1, except on the first row. It receives no
                ' number and its level and parent columns stay cleared.
                If TmpStr1 = "" Then
                    If TmpCnt1 > WbsRowSt Then
                        .Cells(TmpCnt1, WbsTask).IndentLevel = 1
                    End If
                Else

                    ' The outline depth comes only from the cell's indent level.
                    TmpLvlx = .Cells(TmpCnt1, WbsTask).IndentLevel
                    .Cells(TmpCnt1, WbsLevel).Value = TmpLvlx
                    .Cells(TmpCnt1, WbsPSeq).Value = 0
                    .Cells(TmpCnt1, WbsTask).Value = TmpStr1


                    If TmpLvlx = 0 Then
                        .Range(.Cells(TmpCnt1, WbsNo), .Cells(TmpCnt1 + StepNo - 1, WbsPrg)).Interior.Color = LevelColor0
                    End If

                    If TmpLvlx = 1 Then
                        .Range(.Cells(TmpCnt1, WbsNo), .Cells(TmpCnt1 + StepNo - 1, WbsPrg)).Interior.Color = LevelColor1
                    End If

                    ' Only the first task may sit at depth 0, and a task may go at most one level
                    ' deeper than the previous valid task. A breaking row gets "ERROR" and does
                    ' not update PreLvl or TmpCnt2, so the next row is compared with the last
                    ' valid task.
                    If (TmpCnt1 > WbsRowSt And TmpLvlx = 0) Or (TmpLvlx - PreLvl) > 1 Then
                        .Range(.Cells(TmpCnt1, WbsPSeq), .Cells(TmpCnt1 + StepNo - 1, WbsPSeq)).ClearContents()
                        With .Cells(TmpCnt1, WbsNo)
                            .Value = "ERROR"
                            .Font.Color = RedColor1
                        End With
                        SetWbsWarning1 = True
                    Else
                        ' Going one level deeper makes the previous task a parent. The new row
                        ' takes its sequence as PSeq, and the parent is marked "Y" and has the
                        ' member cells on its first two rows cleared. Its workload-to-progress
                        ' cells are locked unless it is the first row, and a parent above level 1
                        ' takes LevelColorx.
                        If TmpLvlx > PreLvl Then
                            If TmpLvlx > LvlMax Then
                                LvlMax = LvlMax + 1
                                ReDim Preserve NoArray(LvlMax)
                                NoArray(LvlMax) = 0
                            End If
                            NoArray(TmpLvlx) = NoArray(TmpLvlx) + 1
                            .Cells(TmpCnt1, WbsPSeq).Value = .Cells(TmpCnt2, WbsSeq).Value

                            .Cells(TmpCnt2, WbsTop).Value = "Y"

                            .Range(.Cells(TmpCnt2, WbsMemCol), .Cells(TmpCnt2 + 1, WbsPlnAct - 1)).ClearContents()

                            If TmpCnt2 <> WbsRowSt Then
                                .Range(.Cells(TmpCnt2, WbsWl), .Cells(TmpCnt2 + 1, WbsPrg)).Locked = True
                            End If

                            If CInt(.Cells(TmpCnt2, WbsLevel).Value) > 1 Then
                                .Range(.Cells(TmpCnt2, WbsNo), .Cells(TmpCnt2 + StepNo - 1, WbsPrg)).Interior.Color = LevelColorx
                            End If
                        Else

                            ' A task at the same depth is a sibling, so it takes the previous
                            ' task's parent.
                            If PreLvl = TmpLvlx Then
                                If TmpLvlx <= LvlMax Then
                                    NoArray(TmpLvlx) = NoArray(TmpLvlx) + 1
                                End If
                                .Cells(TmpCnt1, WbsPSeq).Value = .Cells(TmpCnt2, WbsPSeq).Value
                            Else
                                ' When climbing back up, the counter at this depth advances and
                                ' deeper counters reset, so the next child starts again from 1.
                                ' The parent is copied from the nearest earlier "Y" row at the
                                ' same depth.
                                If TmpLvlx <= LvlMax Then
                                    NoArray(TmpLvlx) = NoArray(TmpLvlx) + 1
                                End If
                                For TmpCnt4 = TmpLvlx + 1 To LvlMax
                                    NoArray(TmpCnt4) = 0
                                Next

                                For TmpCnt5 = TmpCnt2 To WbsRowSt Step -StepNo
                                    If (CStr(.Cells(TmpCnt5, WbsTop).Value) = "Y") And (CInt(.Cells(TmpCnt5, WbsLevel).Value) = TmpLvlx) Then
                                        .Cells(TmpCnt1, WbsPSeq).Value = .Cells(TmpCnt5, WbsPSeq).Value
                                        Exit For
                                    End If
                                Next
                            End If
                        End If

                        '".Cells(TmpCnt1, WbsNo).Value ="を切り直し
                        TmpStr2 = NoArray(1)
                        ' Numbers always start from NoArray(1). Depths 0, 1, 1, 2, 1 give 0, 1, 2,
                        ' 2.1, 3, where the depth-0 row shows NoArray(1), which is still 0 at that
                        ' point.
                        For TmpCnt4 = 2 To TmpLvlx
                            TmpStr2 = TmpStr2 & "." & NoArray(TmpCnt4)
                        Next

                        .Cells(TmpCnt1, WbsNo).Value = TmpStr2

                        TmpCnt2 = TmpCnt1
                        PreLvl = TmpLvlx
                    End If
                End If
            Next

            Erase NoArray
            ' Outline errors stop the check before any date test. Speedup is ended at the exit
            ' through MsgBoxFlg.
            If SetWbsWarning1 = True Then
                MessageOut(My.Resources.MsgWBSHandler_3_1 + vbCrLf + vbCrLf + My.Resources.MsgWBSHandler_3_2 _
                    , MessageBoxButtons.OK, "Confirm", MessageBoxIcon.Exclamation)
                GoTo SetWbsCheckEnd
            End If

            TmpCnt6 = WbsRowSt
            For TmpCnt1 = WbsRowSt To WbsRowEd Step StepNo
                ' The status bar shows TmpState black boxes, padded with white boxes to MaxBox.
                TmpState = CalcProgress(TmpCnt1 - WbsRowSt + 1, WbsRowEd - WbsRowSt + 1)
                MyApp.StatusBar = My.Resources.TextWBSHandler_1 + StrDup(TmpState, CharRectBlack) + StrDup((MaxBox - TmpState), CharRectWhite)

                TmpStr1 = Trim(.Cells(TmpCnt1, WbsTask).Value)

                If TmpStr1 = "" Then
                    GoTo SkipToCheckLoopEnd
                End If

                '20150806
                SetWbsWarning3 = False

                ' Dates come from the block's first row. TmpDate1 and TmpDate2 are meaningful only
                ' while their Filled flag is True, because they may still hold an earlier row's
                ' values.
                StartDateFilled = IsDate(.Cells(TmpCnt1, WbsSt).Value)
                FinishDateFilled = IsDate(.Cells(TmpCnt1, WbsEd).Value)
                If StartDateFilled = True Then TmpDate1 = CType(.Cells(TmpCnt1, WbsSt).Value, Date)
                If FinishDateFilled = True Then TmpDate2 = CType(.Cells(TmpCnt1, WbsEd).Value, Date)

                ' The first row skips these checks, though it can still reach the week check
                ' below.
                If TmpCnt1 > WbsRowSt Then

                    If CStr(.Cells(TmpCnt1, WbsTop).Value) <> "Y" Then
                        If StartDateFilled = True Then
                            ' The limits track the earliest start and latest finish over
                            ' non-summary tasks, for the range message and the final prompt.
                            If LowerLimitDateFilled = True Then
                                TmpCnt4 = CType(DateDiff("d", LowerLimitDate, TmpDate1, FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1), Integer)
                                If TmpCnt4 < 0 Then LowerLimitDate = TmpDate1
                            Else
                                LowerLimitDateFilled = True
                                LowerLimitDate = TmpDate1
                            End If

                            TmpCnt4 = CType(DateDiff("d", CalFirstDate, TmpDate1, FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1), Integer)

                            If TmpCnt4 < 0 Then

                                SetWbsWarning4 = True
                                SetWbsWarning3 = True
                                .Cells(TmpCnt1, WbsSt).Interior.Color = RedColor1
                            End If
                        End If

                        If FinishDateFilled = True Then
                            If UpperLimitDateFilled = True Then
                                TmpCnt4 = CType(DateDiff("d", UpperLimitDate, TmpDate2, FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1), Integer)
                                If TmpCnt4 > 0 Then UpperLimitDate = TmpDate2
                            Else
                                UpperLimitDateFilled = True
                                UpperLimitDate = TmpDate2
                            End If

                            TmpCnt4 = CType(DateDiff("d", CalFinishDate, TmpDate2, FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1), Integer)

                            If TmpCnt4 > 0 Then
                                SetWbsWarning4 = True
                                SetWbsWarning3 = True
                                .Cells(TmpCnt1, WbsEd).Interior.Color = RedColor1
                            End If
                        End If


                        ' The block's second row is range-checked separately, and its dates never
                        ' feed the limits.
                        If IsDate(.Cells(TmpCnt1 + 1, WbsSt).Value) Then
                            TmpCnt4 = CType(DateDiff("d", CalFirstDate, CType(.Cells(TmpCnt1 + 1, WbsSt).Value, Date), FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1), Integer)
                            If TmpCnt4 < 0 Then
                                SetWbsWarning4 = True
                                SetWbsWarning3 = True
                                .Cells(TmpCnt1 + 1, WbsSt).Interior.Color = RedColor1
                            End If
                        End If

                        If IsDate(.Cells(TmpCnt1 + 1, WbsEd).Value) Then
                            TmpCnt4 = CType(DateDiff("d", CalFinishDate, CType(.Cells(TmpCnt1 + 1, WbsEd).Value, Date), FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1), Integer)
                            If TmpCnt4 > 0 Then
                                SetWbsWarning4 = True
                                SetWbsWarning3 = True
                                .Cells(TmpCnt1 + 1, WbsEd).Interior.Color = RedColor1
                            Else
                                ' A second-row finish on or before the cost confirmation date with
                                ' zero workload sets flag 6. A finish after that date is not
                                ' checked.
                                TmpCnt4 = CType(DateDiff("d", CostCnfDate, CType(.Cells(TmpCnt1 + 1, WbsEd).Value, Date), FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1), Integer)
                                If TmpCnt4 > 0 Then
                                    'Nothing
                                Else
                                    TmpDbl1 = CType(.Cells(TmpCnt1 + 1, WbsWl).Value, Double)
                                    If TmpDbl1 = 0 Then
                                        SetWbsWarning6 = True
                                        .Cells(TmpCnt1 + 1, WbsWl).Interior.Color = RedColor1
                                    End If
                                End If
                            End If
                        End If

                        ' Only positive progress with zero workload sets flag 7.
                        If CType(.Cells(TmpCnt1 + 1, WbsPrg).Value, Double) <> 0 Then

                            '20170108
                            If CType(.Cells(TmpCnt1 + 1, WbsPrg).Value, Double) > 0 Then
                                TmpDbl1 = CType(.Cells(TmpCnt1 + 1, WbsWl).Value, Double)
                                If TmpDbl1 = 0 Then
                                    SetWbsWarning7 = True
                                    .Cells(TmpCnt1 + 1, WbsPrg).Interior.Color = RedColor1
                                End If
                            End If
                        End If

                        ' WbsMemCol holds the member count, and each member's workload lies 4
                        ' columns after the previous one. A count of 3 reads WbsM1Wl, WbsM1Wl+4
                        ' and WbsM1Wl+8, and a count of zero or less skips the check.
                        TmpCnt2 = CType(.Cells(TmpCnt1, WbsMemCol).Value, Integer)

                        If TmpCnt2 > 0 Then
                            TmpDbl1 = 0
                            For TmpCnt3 = 1 To TmpCnt2
                                TmpDbl1 = TmpDbl1 + CType(.Cells(TmpCnt1, WbsM1Wl + (TmpCnt3 - 1) * 4).Value, Double)
                            Next
                            ' The sum is compared with a small tolerance, since decimal fractions
                            ' such as 0.1 + 0.2 do not add up exactly in binary.
                            If Math.Abs(TmpDbl1 - CDbl(.Cells(TmpCnt1, WbsWl).Value)) > 0.001 Then
                                .Cells(TmpCnt1, WbsMemCol).Interior.Color = RedColor1
                                SetWbsWarning2 = True
                            End If

                        End If

                    Else
                        ' Summary rows are excluded from the week check below.
                        StartDateFilled = False
                        FinishDateFilled = False
                    End If
                End If

                ' The week check runs only when this row raised no range error and both dates are
                ' present.
                If SetWbsWarning3 = False Then
                    If StartDateFilled = True And FinishDateFilled = True Then
                    Else
                        GoTo SkipToCheckLoopEnd
                    End If
                Else
                    GoTo SkipToCheckLoopEnd
                End If


                ' The range guard is still needed because the first row was never range-checked.
                ' TmpCnt5 is then recomputed from the calendar start, so both offsets share one
                ' origin. When TmpCnt2 comes back from GetTaskWeek as zero, both date cells turn
                ' orange and flag 5 is set.
                TmpCnt4 = CType(DateDiff("d", CalFirstDate, TmpDate1, FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1), Integer)
                TmpCnt5 = CType(DateDiff("d", CalFinishDate, TmpDate2, FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1), Integer)

                '20140924 Start
                If TmpCnt4 >= 0 And TmpCnt5 <= 0 Then
                    TmpCnt5 = CType(DateDiff("d", CalFirstDate, TmpDate2, FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1), Integer)
                    Call GetTaskWeek(TmpCnt4, TmpCnt5, TmpCnt8, TmpCnt7, TmpCnt2)
                    If TmpCnt2 = 0 Then
                        SetWbsWarning5 = True
                        .Cells(TmpCnt1, WbsSt).Interior.Color = OrangeColor1
                        .Cells(TmpCnt1, WbsEd).Interior.Color = OrangeColor1

                    End If

                End If
SkipToCheckLoopEnd:
            Next
            ' Assigning False hands the status bar back to Excel.
            MyApp.StatusBar = False

        End With

        ' Speedup ends before any message is shown, and clearing MsgBoxFlg stops a second
        ' EndSpeedup at the exit.
        Call EndSpeedup()

        MsgBoxFlg = False

        If SetWbsWarning5 = True Then
            MessageOut(My.Resources.MsgWBSHandler_4_1 + vbCrLf + My.Resources.MsgWBSHandler_4_2, MessageBoxButtons.OK, "Confirm", MessageBoxIcon.Exclamation)
        End If

        ' The message includes the earliest start and latest finish collected above.
        If SetWbsWarning4 = True Then
            MessageOut(My.Resources.MsgWBSHandler_5_1 + vbCrLf + My.Resources.MsgWBSHandler_5_2 + vbCrLf + My.Resources.MsgWBSHandler_5_3 + vbCrLf + My.Resources.MsgWBSHandler_5_4 + vbCrLf + My.Resources.MsgWBSHandler_5_5 _
                        & CStr(LowerLimitDate) & My.Resources.MsgWBSHandler_5_6 & CStr(UpperLimitDate) & My.Resources.MsgWBSHandler_5_7 + vbCrLf + My.Resources.MsgWBSHandler_5_8 _
                        , MessageBoxButtons.OK, "Confirm", MessageBoxIcon.Exclamation)
        End If

        If SetWbsWarning2 = True Then
            MessageOut(My.Resources.MsgWBSHandler_6_1 + vbCrLf + My.Resources.MsgWBSHandler_6_2, MessageBoxButtons.OK, "Confirm", MessageBoxIcon.Exclamation)
        End If

        If SetWbsWarning6 = True Then
            MessageOut(My.Resources.MsgWBSHandler_7_1 + vbCrLf + My.Resources.MsgWBSHandler_6_2, MessageBoxButtons.OK, "Confirm", MessageBoxIcon.Exclamation)
        End If

        If SetWbsWarning7 = True Then
            MessageOut(My.Resources.MsgWBSHandler_8_1 + vbCrLf + My.Resources.MsgWBSHandler_6_2, MessageBoxButtons.OK, "Confirm", MessageBoxIcon.Exclamation)
        End If

        '20150806
        If SetWbsWarning4 = False Then
            ' When nothing is out of range, the user is asked whether to continue if the earliest
            ' start or latest finish differs from the calendar bounds. With a calendar starting
            ' Apr 1 and an earliest start of Apr 8, TmpCnt4 is 7, so the prompt appears with the
            ' start line. Yes clears flag 4 and No leaves it set. No dated tasks means both
            ' offsets are 0 and there is no prompt.
            TmpCnt4 = 0
            TmpCnt5 = 0
            If LowerLimitDateFilled = True Then
                TmpCnt4 = CType(DateDiff("d", CalFirstDate, LowerLimitDate, FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1), Integer)
            End If
            If UpperLimitDateFilled = True Then
                TmpCnt5 = CType(DateDiff("d", CalFinishDate, UpperLimitDate, FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1), Integer)
            End If
            If (TmpCnt4 <> 0) Or (TmpCnt5 <> 0) Then
                TmpMsg1 = My.Resources.MsgWBSHandler_9_1 + vbCrLf
                If TmpCnt4 <> 0 Then TmpMsg1 = TmpMsg1 + My.Resources.MsgWBSHandler_9_2 + vbCrLf
                If TmpCnt5 <> 0 Then TmpMsg1 = TmpMsg1 + My.Resources.MsgWBSHandler_9_3 + vbCrLf
                TmpMsg1 = TmpMsg1 + My.Resources.MsgWBSHandler_9_4 + vbCrLf
                TmpMsg1 = TmpMsg1 + My.Resources.MsgWBSHandler_9_5 + vbCrLf
                TmpMsg1 = TmpMsg1 + My.Resources.MsgWBSHandler_9_6
                TmpMsg = MessageOut(TmpMsg1, MessageBoxButtons.YesNo, "Confirm", MessageBoxIcon.Exclamation)
                SetWbsWarning4 = True
                '20150806
                If TmpMsg = DialogResult.Yes Then SetWbsWarning4 = False
            End If

        End If

SetWbsCheckEnd:

        ' The worksheet wrapper is released before the sheet is protected again.
        TmpWbs.Dispose()

        ' Every path after the unprotect step ends here and restores protection.
        Call ProtectSheet(WbsSheet)

        '20150131 Start
        If (MsgBoxFlg = True) Then Call EndSpeedup()
        '20150131 End

        SetWbsCheck = Not (SetWbsWarning1 Or SetWbsWarning2 Or SetWbsWarning4 Or SetWbsWarning5 Or SetWbsWarning6 Or SetWbsWarning7)

    End Function

End Class
