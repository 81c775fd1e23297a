' Builds an earned-value style analysis table on the analysis sheet from two cached value arrays,
' and records a dated snapshot of it on the history sheet. EvmAnalysis reads plan data from
' SheetWCells and per-task weekly figures from Sheet1Cells at the column of the cost confirmation
' date. It writes values into an in-memory copy of the sheet and writes that copy back in one
' assignment, while font and fill colours are set cell by cell as each task is evaluated.
' SetHistory reads the analysis sheet's G8:AF8 block, so what it records depends on what that row
' holds when it is called. Both fields must be filled before either method runs, and each method
' unprotects its sheet first and protects it again at the end.
Option Explicit On

Imports NetOffice
Imports NetOffice.ExcelApi

Partial Friend Class ButtonOfSetWbsEvent

    ''' <summary>
    ''' WBS sheet values: a task's plan row sits at WbsRow, with its actual end date and workload
    ''' one row below.
    ''' </summary>
    Private SheetWCells As Object(,)
    ''' <summary>
    ''' EVM sheet values, three rows per task starting at EvmRowSt + 3 * (task - 1); EvmAnalysis
    ''' takes analysis columns 9, 10 and 11 from the first, second and third of those rows, at the
    ''' column of the confirmation week.
    ''' </summary>
    Private Sheet1Cells As Object(,)

    ''' <summary>
    ''' Fills one analysis row per task in WBS order. Each row gets columns 2 to 8 from the plan,
    ''' then columns 9 to 11 from actual data or the EVM sheet, then differences, ratios and
    ''' forecasts in columns 12 to 32. TaskFlag selects how far the row goes: 1 marks a finished
    ''' task, 2 a task with zero in column 10, -1 an overdue task whose columns 9 and 11 differ, and
    ''' 0 any other started task. Tasks that have not started stop after column 8.
    ''' </summary>
    Friend Sub EvmAnalysis()

        Dim WbsRow As Integer
        Dim myTaskNum As Integer
        Dim myWeekNum As Integer
        Dim ColorBLACK As Integer = RGB(0, 0, 0)
        Dim ColorRED As Integer = RGB(255, 0, 0)
        Dim ColorYELLOW As Integer = RGB(255, 255, 0)
        Dim TaskNum As Integer
        Dim TaskFlag As Integer
        Dim myCnfDay As Integer
        Dim myDateSt As Date
        Dim myDateEd As Date
        Dim myWeekSt As Integer
        Dim myWeekEd As Integer
        Dim TaskEvmRow As Integer
        Dim TaskEd As Integer
        Dim TaskWeekNow As Integer
        Dim TaskWeekSt As Integer
        Dim TaskWeekEd As Integer
        Dim TaskPro As Integer
        Dim TaskVal As Double
        Dim TaskDiv As Double
        Dim ProgressPercent As Integer
        Dim StCol As Integer
        Dim RN As Integer
        Dim maxCol As Integer
        Dim maxRow As Integer
        Dim AnlSheetW As Worksheet
        Dim AnlArraySheetW As Object(,)
        Dim myRangeW As Range
        Dim myRangeS As Range

        ' Number of tasks, one per StepNo rows of the WBS. For example, rows 10 to 29 with StepNo
        ' 2 give 20 / 2 = 10 tasks, matching the ten passes of the loop below.
        TaskNum = CInt((SharedCommonClass.WbsRowEd - SharedCommonClass.WbsRowSt + 1) / SharedCommonClass.StepNo)
        ' Days from the calendar start to the cost confirmation date. This is the cutoff every
        ' task date is compared against.
        myCnfDay = CInt(DateDiff("d", SharedCommonClass.CalFirstDate, SharedCommonClass.CostCnfDate))
        Call GetTaskWeek(myCnfDay, myCnfDay, myWeekNum, TaskWeekNow, myTaskNum)
        ' The EVM sheet column for the confirmation week. A week number of 1 maps to EvmColSt
        ' itself.
        StCol = SharedCommonClass.EvmColSt + myWeekNum - 1

        ' The sheet stays unprotected only until ProtectSheet at the end of this method, so
        ' formatting and writes must happen in between.
        Call SharedCommonClass.UnProtectSheet(SharedCommonClass.AnlSheet)

        Call SharedCommonClass.ResetComboBox(SharedCommonClass.ComboBoxAnl)

        AnlSheetW = CType(SharedCommonClass.MyBook.Sheets(SharedCommonClass.AnlSheet), Worksheet)
        With AnlSheetW
            ' maxRow and maxCol come back from SetUsedRange. The array code below indexes up to
            ' column 32, so the used range is expected to reach at least that column.
            Call SharedCommonClass.SetUsedRange(AnlSheetW, SharedCommonClass.AnlRowSt, 0, maxRow, maxCol)
            If maxRow < SharedCommonClass.AnlRowSt Then
                maxRow = SharedCommonClass.AnlRowSt
            End If
            .Cells(2, 4).ClearContents()
            ' The first analysis row is cleared of values, fill and font colour. It then serves as
            ' the template that is copied over the remaining task rows, so every row starts blank
            ' before the loop colours some of them again.
            With .Range(.Cells(SharedCommonClass.AnlRowSt, 1), .Cells(SharedCommonClass.AnlRowSt, maxCol))
                .ClearContents()
                .Interior.ColorIndex = NetOffice.ExcelApi.Enums.Constants.xlNone
                .Font.Color = ColorBLACK
            End With
            myRangeW = .Range(.Cells(SharedCommonClass.AnlRowSt, 1), .Cells(SharedCommonClass.AnlRowSt, maxCol))
            myRangeS = .Range(.Cells(SharedCommonClass.AnlRowSt + 1, 1), .Cells(SharedCommonClass.AnlRowSt + TaskNum - 1, maxCol))
            Call SharedCommonClass.CopyRangeTask(myRangeW, myRangeS)
            .Range("D2").Value = SharedCommonClass.CostCnfDate
            ' Range.Value returns a 1-based 2-D array, so AnlArraySheetW(RN, c) corresponds to
            ' cell (RN, c) and to the same position when it is written back.
            AnlArraySheetW = CType(.Range(.Cells(1, 1), .Cells(SharedCommonClass.AnlRowSt + TaskNum - 1, maxCol)).Value, Object(,))

            myCnfDay = CInt(DateDiff("d", SharedCommonClass.CalFirstDate, SharedCommonClass.CostCnfDate))
            Call GetTaskWeek(myCnfDay, myCnfDay, myWeekNum, TaskWeekNow, myTaskNum)

            TaskPro = 0
            For WbsRow = SharedCommonClass.WbsRowSt To SharedCommonClass.WbsRowEd Step SharedCommonClass.StepNo
                TaskFlag = 0
                TaskPro = TaskPro + 1
                ' RN is the task's analysis row and TaskEvmRow its first EVM row. For example,
                ' with EvmRowSt 5 and TaskPro 3, the task reads EVM rows 11, 12 and 13.
                RN = SharedCommonClass.AnlRowSt + TaskPro - 1
                TaskEvmRow = SharedCommonClass.EvmRowSt + 3 * TaskPro - 3
                ProgressPercent = SharedCommonClass.CalcProgress(TaskPro, TaskNum)
                ' CalcProgress gives the count of black boxes. StrDup fails on a negative count,
                ' so ProgressPercent must stay between 0 and MaxBox.
                SharedCommonClass.MyApp.StatusBar = My.Resources.TextAnalysisHandler_1 & _
                            StrDup(ProgressPercent, SharedCommonClass.CharRectBlack) & _
                            StrDup(SharedCommonClass.MaxBox - ProgressPercent, SharedCommonClass.CharRectWhite)

                AnlArraySheetW(RN, 2) = SheetWCells(WbsRow, SharedCommonClass.WbsSeq)
                AnlArraySheetW(RN, 3) = SheetWCells(WbsRow, SharedCommonClass.WbsNo)
                AnlArraySheetW(RN, 4) = SheetWCells(WbsRow, SharedCommonClass.WbsTask)
                AnlArraySheetW(RN, 5) = SheetWCells(WbsRow, SharedCommonClass.WbsSt)
                AnlArraySheetW(RN, 6) = SheetWCells(WbsRow, SharedCommonClass.WbsEd)
                ' A task without both a plan start and a plan end date keeps only columns 2 to 6.
                If IsDate(AnlArraySheetW(RN, 5)) And _
                   IsDate(AnlArraySheetW(RN, 6)) Then

                    myDateSt = CDate(AnlArraySheetW(RN, 5))
                    myDateEd = CDate(AnlArraySheetW(RN, 6))

                    ' Both are day offsets from CalFirstDate, the same unit as myCnfDay, so every
                    ' comparison below is by day.
                    myWeekSt = CInt(DateDiff("d", SharedCommonClass.CalFirstDate, myDateSt))
                    myWeekEd = CInt(DateDiff("d", SharedCommonClass.CalFirstDate, myDateEd))

                    ' Of the values returned by GetTaskWeek, only TaskWeekEd is stored, in column
                    ' 7.
                    Call GetTaskWeek(myWeekSt, myWeekEd, TaskWeekSt, TaskWeekNow, TaskWeekEd)

                    AnlArraySheetW(RN, 7) = TaskWeekEd

                    AnlArraySheetW(RN, 8) = SheetWCells(WbsRow, SharedCommonClass.WbsWl)

                    ' An actual end date in the row below takes precedence over the EVM sheet. If
                    ' it falls on or before the cutoff, columns 9 and 11 both take the planned
                    ' workload, and column 10 takes the actual workload.
                    If IsDate(SheetWCells(WbsRow + 1, SharedCommonClass.WbsEd)) Then
                        TaskEd = CInt(DateDiff("d", SharedCommonClass.CalFirstDate, CDate(SheetWCells(WbsRow + 1, SharedCommonClass.WbsEd))))
                        If TaskEd <= myCnfDay Then
                            TaskFlag = 1
                            AnlArraySheetW(RN, 9) = AnlArraySheetW(RN, 8)
                            AnlArraySheetW(RN, 10) = SheetWCells(WbsRow + 1, SharedCommonClass.WbsWl)
                            If CDbl(AnlArraySheetW(RN, 10)) = 0 Then
                                TaskFlag = 2
                            End If
                            AnlArraySheetW(RN, 11) = AnlArraySheetW(RN, 8)
                            ' Skips the planned-date branches so that they cannot overwrite the
                            ' values set just above.
                            GoTo NextProc1
                        End If
                    End If
                    ' Once the planned end has passed, column 9 falls back to the planned workload
                    ' when the EVM figure is zero. Empty cells convert to 0 through CDbl.
                    If myWeekEd <= myCnfDay Then
                        AnlArraySheetW(RN, 9) = Sheet1Cells(TaskEvmRow, StCol)
                        If CDbl(AnlArraySheetW(RN, 9)) = 0 Then
                            AnlArraySheetW(RN, 9) = AnlArraySheetW(RN, 8)
                        End If
                        AnlArraySheetW(RN, 10) = Sheet1Cells(TaskEvmRow + 1, StCol)
                        AnlArraySheetW(RN, 11) = Sheet1Cells(TaskEvmRow + 2, StCol)
                        If CDbl(AnlArraySheetW(RN, 10)) = 0 Then
                            TaskFlag = 2
                        Else
                            TaskVal = CDbl(AnlArraySheetW(RN, 9)) - CDbl(AnlArraySheetW(RN, 11))
                            ' Values within 0.001 count as equal; the same tolerance guards every
                            ' division below.
                            If Math.Abs(TaskVal) < 0.001 Then
                                TaskFlag = 1
                            Else
                                TaskFlag = -1
                            End If
                        End If
                    ElseIf myWeekSt <= myCnfDay Then
                        AnlArraySheetW(RN, 9) = Sheet1Cells(TaskEvmRow, StCol)
                        AnlArraySheetW(RN, 10) = Sheet1Cells(TaskEvmRow + 1, StCol)
                        If CDbl(AnlArraySheetW(RN, 10)) = 0 Then
                            TaskFlag = 2
                        End If
                        AnlArraySheetW(RN, 11) = Sheet1Cells(TaskEvmRow + 2, StCol)
                    Else
                        ' Not started yet: the row is left with columns 2 to 8 only.
                        Continue For
                    End If
NextProc1:

                    ' TaskVal is the planned workload minus column 11. It becomes the numerator of
                    ' every ratio and forecast that follows.
                    TaskVal = CDbl(AnlArraySheetW(RN, 8)) - CDbl(AnlArraySheetW(RN, 11))
                    AnlArraySheetW(RN, 12) = CDbl(AnlArraySheetW(RN, 11)) - CDbl(AnlArraySheetW(RN, 10))
                    ' Columns 13 and 15 are column 11 divided by column 10 and by column 9. Each
                    ' is skipped when its divisor is near zero, and shown in red below 1.
                    If Math.Abs(CDbl(AnlArraySheetW(RN, 10))) > 0.001 Then
                        AnlArraySheetW(RN, 13) = CDbl(AnlArraySheetW(RN, 11)) / CDbl(AnlArraySheetW(RN, 10))
                        If CDbl(AnlArraySheetW(RN, 13)) < 1 Then
                            .Cells(RN, 13).Font.Color = ColorRED
                        End If
                    End If
                    AnlArraySheetW(RN, 14) = CDbl(AnlArraySheetW(RN, 11)) - CDbl(AnlArraySheetW(RN, 9))
                    If Math.Abs(CDbl(AnlArraySheetW(RN, 9))) > 0.001 Then
                        AnlArraySheetW(RN, 15) = CDbl(AnlArraySheetW(RN, 11)) / CDbl(AnlArraySheetW(RN, 9))
                        If CDbl(AnlArraySheetW(RN, 15)) < 1 Then
                            .Cells(RN, 15).Font.Color = ColorRED
                        End If
                    End If
                    ' Overdue tasks get fixed texts in columns 16 and 17, and the task name in
                    ' column 4 is highlighted in yellow.
                    If TaskFlag = -1 Then
                        AnlArraySheetW(RN, 16) = My.Resources.TextAnalysisHandler_2
                        .Cells(RN, 16).Font.Color = ColorRED
                        .Cells(RN, 16).Interior.Color = ColorYELLOW
                        .Cells(RN, 4).Interior.Color = ColorYELLOW
                        AnlArraySheetW(RN, 17) = My.Resources.TextAnalysisHandler_3
                        .Cells(RN, 17).Font.Color = ColorRED
                        .Cells(RN, 17).Interior.Color = ColorYELLOW
                    ElseIf TaskFlag = 1 Then
                        If CDbl(AnlArraySheetW(RN, 12)) < 0 Then
                            AnlArraySheetW(RN, 16) = My.Resources.TextAnalysisHandler_4
                            .Cells(RN, 16).Font.Color = ColorRED
                            .Cells(RN, 16).Interior.Color = ColorYELLOW
                            .Cells(RN, 4).Interior.Color = RGB(217, 217, 217)
                            AnlArraySheetW(RN, 17) = My.Resources.TextAnalysisHandler_5
                            .Range(.Cells(RN, 17), .Cells(RN, 32)).Interior.Color = RGB(217, 217, 217)
                        Else
                            AnlArraySheetW(RN, 16) = My.Resources.TextAnalysisHandler_6
                            .Cells(RN, 16).Interior.Color = RGB(217, 217, 217)
                            .Cells(RN, 4).Interior.Color = RGB(217, 217, 217)
                            AnlArraySheetW(RN, 17) = My.Resources.TextAnalysisHandler_5
                            .Range(.Cells(RN, 17), .Cells(RN, 32)).Interior.Color = RGB(217, 217, 217)
                        End If
                        Continue For
                    ElseIf TaskFlag = 2 Then
                        AnlArraySheetW(RN, 16) = My.Resources.TextAnalysisHandler_7
                        .Cells(RN, 16).Interior.Color = ColorYELLOW
                        .Cells(RN, 4).Interior.Color = ColorYELLOW
                        AnlArraySheetW(RN, 17) = My.Resources.TextAnalysisHandler_7
                        .Cells(RN, 17).Interior.Color = ColorYELLOW
                    End If

                    ' Worked example with columns 8 to 11 at 100, 60, 50 and 40: TaskVal is 60.
                    ' Column 16 = 60 / (100 - 50) = 1.2 and column 17 = 60 / (100 - 60) = 1.5, and
                    ' both are shown in red. A negative column 16 is replaced by text.
                    If TaskFlag = 0 Then
                        TaskDiv = CDbl(AnlArraySheetW(RN, 8)) - CDbl(AnlArraySheetW(RN, 10))
                        If Math.Abs(TaskDiv) > 0.001 Then
                            AnlArraySheetW(RN, 16) = TaskVal / TaskDiv
                            If CDbl(AnlArraySheetW(RN, 16)) > 1 Then
                                .Cells(RN, 16).Font.Color = ColorRED
                            End If
                            If CDbl(AnlArraySheetW(RN, 16)) < 0 Then
                                AnlArraySheetW(RN, 16) = My.Resources.TextAnalysisHandler_4
                                .Cells(RN, 16).Font.Color = ColorRED
                                .Cells(RN, 16).Interior.Color = ColorYELLOW
                                .Cells(RN, 4).Interior.Color = ColorYELLOW
                            End If
                        End If

                        TaskDiv = CDbl(AnlArraySheetW(RN, 8)) - CDbl(AnlArraySheetW(RN, 9))
                        If Math.Abs(TaskDiv) > 0.001 Then
                            AnlArraySheetW(RN, 17) = TaskVal / TaskDiv
                            If CDbl(AnlArraySheetW(RN, 17)) > 1 Then
                                .Cells(RN, 17).Font.Color = ColorRED
                            End If
                        End If
                    End If

                    ' Continuing the example, column 18 is 60, column 19 = 50 + 60 = 110, and
                    ' column 20 = 100 - 110 = -10.
                    AnlArraySheetW(RN, 18) = TaskVal
                    AnlArraySheetW(RN, 19) = CDbl(AnlArraySheetW(RN, 10)) + CDbl(AnlArraySheetW(RN, 18))
                    AnlArraySheetW(RN, 20) = CDbl(AnlArraySheetW(RN, 8)) - CDbl(AnlArraySheetW(RN, 19))

                    If TaskFlag = 2 Then
                        Continue For
                    End If
                    If TaskFlag = 0 Then
                        TaskDiv = CDbl(AnlArraySheetW(RN, 19)) - CDbl(AnlArraySheetW(RN, 10))
                        If Math.Abs(TaskDiv) > 0.001 Then
                            AnlArraySheetW(RN, 21) = TaskVal / TaskDiv
                            If CDbl(AnlArraySheetW(RN, 21)) > 1 Then
                                .Cells(RN, 21).Font.Color = ColorRED
                            End If
                            If CDbl(AnlArraySheetW(RN, 21)) < 0 Then
                                AnlArraySheetW(RN, 21) = My.Resources.TextAnalysisHandler_4
                                .Cells(RN, 21).Font.Color = ColorRED
                            End If
                        End If

                        TaskDiv = CDbl(AnlArraySheetW(RN, 19)) - CDbl(AnlArraySheetW(RN, 9))
                        If Math.Abs(TaskDiv) > 0.001 Then
                            AnlArraySheetW(RN, 22) = TaskVal / TaskDiv
                            If CDbl(AnlArraySheetW(RN, 22)) > 1 Then
                                .Cells(RN, 22).Font.Color = ColorRED
                            End If
                        End If
                    End If

                    ' Column 13 is empty when column 10 was near zero, and CDbl of an empty cell
                    ' is 0. This check therefore also prevents the division by column 13 that
                    ' follows.
                    If Math.Abs(CDbl(AnlArraySheetW(RN, 13))) < 0.001 Then
                        Continue For
                    End If

                    ' With column 13 at 0.8 in the example, column 23 = 60 / 0.8 = 75, column 24 =
                    ' 50 + 75 = 125, and column 25 = 100 - 125 = -25.
                    AnlArraySheetW(RN, 23) = TaskVal / CDbl(AnlArraySheetW(RN, 13))
                    AnlArraySheetW(RN, 24) = CDbl(AnlArraySheetW(RN, 10)) + CDbl(AnlArraySheetW(RN, 23))
                    AnlArraySheetW(RN, 25) = CDbl(AnlArraySheetW(RN, 8)) - CDbl(AnlArraySheetW(RN, 24))

                    ' TaskDiv is computed for every flag, but it is used only for in-progress
                    ' tasks. In the example, column 26 = 60 / 75 = 0.8 and column 27 = 60 / 65 ≈
                    ' 0.92.
                    TaskDiv = CDbl(AnlArraySheetW(RN, 24)) - CDbl(AnlArraySheetW(RN, 10))
                    If TaskFlag = 0 Then
                        If Math.Abs(TaskDiv) > 0.001 Then
                            AnlArraySheetW(RN, 26) = TaskVal / TaskDiv
                            If CDbl(AnlArraySheetW(RN, 26)) > 1 Then
                                .Cells(RN, 26).Font.Color = ColorRED
                            End If
                            If CDbl(AnlArraySheetW(RN, 26)) < 0 Then
                                AnlArraySheetW(RN, 26) = My.Resources.TextAnalysisHandler_4
                                .Cells(RN, 26).Font.Color = ColorRED
                            End If

                            TaskDiv = CDbl(AnlArraySheetW(RN, 24)) - CDbl(AnlArraySheetW(RN, 9))
                            If Math.Abs(TaskDiv) > 0.001 Then
                                AnlArraySheetW(RN, 27) = TaskVal / TaskDiv
                                If CDbl(AnlArraySheetW(RN, 27)) > 1 Then
                                    .Cells(RN, 27).Font.Color = ColorRED
                                End If
                            End If
                        End If
                    End If

                    ' As with column 13, an empty or zero column 15 stops the row before it is
                    ' used as a divisor.
                    If Math.Abs(CDbl(AnlArraySheetW(RN, 15))) < 0.001 Then
                        Continue For
                    End If

                    ' Column 28 divides column 23 by column 15. In the example, column 15 is 40 /
                    ' 60 ≈ 0.667, so column 28 = 112.5, column 29 = 162.5 and column 30 = -62.5.
                    AnlArraySheetW(RN, 28) = CDbl(AnlArraySheetW(RN, 23)) / CDbl(AnlArraySheetW(RN, 15))
                    AnlArraySheetW(RN, 29) = CDbl(AnlArraySheetW(RN, 10)) + CDbl(AnlArraySheetW(RN, 28))
                    AnlArraySheetW(RN, 30) = CDbl(AnlArraySheetW(RN, 8)) - CDbl(AnlArraySheetW(RN, 29))

                    If TaskFlag = 0 Then
                        TaskDiv = CDbl(AnlArraySheetW(RN, 29)) - CDbl(AnlArraySheetW(RN, 10))
                        If Math.Abs(TaskDiv) > 0.001 Then
                            AnlArraySheetW(RN, 31) = TaskVal / TaskDiv
                            If CDbl(AnlArraySheetW(RN, 31)) > 1 Then
                                .Cells(RN, 31).Font.Color = ColorRED
                            End If
                            If CDbl(AnlArraySheetW(RN, 31)) < 0 Then
                                AnlArraySheetW(RN, 31) = My.Resources.TextAnalysisHandler_4
                                .Cells(RN, 31).Font.Color = ColorRED
                            End If
                        End If

                        TaskDiv = CDbl(AnlArraySheetW(RN, 29)) - CDbl(AnlArraySheetW(RN, 9))
                        If Math.Abs(TaskDiv) > 0.001 Then
                            AnlArraySheetW(RN, 32) = TaskVal / TaskDiv
                            If CDbl(AnlArraySheetW(RN, 32)) > 1 Then
                                .Cells(RN, 32).Font.Color = ColorRED
                            End If
                        End If
                    End If
                End If
            Next WbsRow

            ' Setting StatusBar to False hands the status bar back to Excel's default text.
            SharedCommonClass.MyApp.StatusBar = False
            ' One assignment writes the whole array, header rows included, to columns 1 to 32.
            ' None of the values computed in the loop reach the sheet until this line runs.
            .Range(.Cells(1, 1), .Cells(SharedCommonClass.AnlRowSt + TaskNum - 1, 32)).Value = AnlArraySheetW
            AnlArraySheetW = Nothing
        End With
        ' Releases the NetOffice wrapper before the sheet is protected again.
        AnlSheetW.Dispose()
        Call SharedCommonClass.ProtectSheet(SharedCommonClass.AnlSheet)

    End Sub

    ''' <summary>
    ''' Adds or replaces one dated row on the history sheet. Entries start at HistRowSt and are
    ''' numbered in column B and dated in column C. NumHist holds their count and is updated here.
    ''' </summary>
    Private Sub SetHistory()

        Dim ColorBLACK As Integer = RGB(0, 0, 0)
        Dim cnt As Integer
        Dim i As Integer
        Dim RN As Integer
        Dim myISTDateW As Date
        Dim myISTDateS As Date
        Dim HistSheetW As Worksheet
        Dim AnlSheetW As Worksheet
        Dim myRangeTemp As Range
        Dim myRangeHist As Range

        Call SharedCommonClass.UnProtectSheet(SharedCommonClass.HistSheet)

        ' The snapshot date comes from cell (3, 6) of the WBS values, so SheetWCells must be
        ' loaded before this method runs.
        myISTDateW = CDate(SheetWCells(3, 6))

        '履歴シートにデータをセット
        HistSheetW = CType(SharedCommonClass.MyBook.Sheets(SharedCommonClass.HistSheet), Worksheet)
        With HistSheetW
            ' With no history yet, the snapshot becomes entry 1.
            If SharedCommonClass.NumHist = 0 Then
                SharedCommonClass.NumHist += 1
            Else
                cnt = 0
                ' Finds the first entry dated on or after the snapshot. If none is found, cnt
                ' stays 0 and the snapshot is appended.
                For i = 1 To SharedCommonClass.NumHist
                    myISTDateS = CDate(.Cells(SharedCommonClass.HistRowSt + i - 1, 3).Value)
                    If myISTDateS >= myISTDateW Then
                        cnt = i
                        Exit For
                    End If
                Next i
                If cnt = 0 Then
                    SharedCommonClass.NumHist += 1
                Else
                    ' An earlier-or-equal match drops every later entry and reuses entry cnt. For
                    ' example, with 4 entries and a match at entry 2, the rows of entries 3 and 4
                    ' are deleted, NumHist becomes 2, and entry 2 is overwritten.
                    If cnt < SharedCommonClass.NumHist Then
                        .Range(.Rows(SharedCommonClass.HistRowSt + cnt), .Rows(SharedCommonClass.HistRowSt + SharedCommonClass.NumHist - 1)).Delete()
                    End If
                    SharedCommonClass.NumHist = cnt
                End If
            End If
            RN = SharedCommonClass.HistRowSt + SharedCommonClass.NumHist - 1
            ' Rows after the first copy their height and columns B to AD from the first history
            ' row, then are cleared of values, fill and font colour.
            If SharedCommonClass.NumHist > 1 Then
                .Rows(RN).RowHeight = .Rows(SharedCommonClass.HistRowSt).RowHeight
                myRangeTemp = .Range(.Cells(SharedCommonClass.HistRowSt, 2), .Cells(SharedCommonClass.HistRowSt, 30))
                myRangeHist = .Range(.Cells(RN, 2), .Cells(RN, 30))
                Call SharedCommonClass.CopyRangeTask(myRangeTemp, myRangeHist)
                With myRangeHist
                    .ClearContents()
                    .Interior.ColorIndex = NetOffice.ExcelApi.Enums.Constants.xlNone
                    .Font.Color = ColorBLACK
                End With
            Else
                ' For entry 1, the first WBS task's planned start and end are written in column D,
                ' four and three rows above the history rows.
                .Cells(SharedCommonClass.HistRowSt - 4, 4).Value = SheetWCells(SharedCommonClass.WbsRowSt, SharedCommonClass.WbsSt)
                .Cells(SharedCommonClass.HistRowSt - 3, 4).Value = SheetWCells(SharedCommonClass.WbsRowSt, SharedCommonClass.WbsEd)
            End If
            .Cells(RN, 2).Value = SharedCommonClass.NumHist
            .Cells(RN, 3).Value = myISTDateW

            AnlSheetW = CType(SharedCommonClass.MyBook.Sheets(SharedCommonClass.AnlSheet), Worksheet)
            ' Analysis columns G to AF (26 cells) go to history columns E to AD, the same width as
            ' the B to AD range prepared above.
            myRangeTemp = AnlSheetW.Range("G8:AF8")
            myRangeHist = .Range("E" & RN)
            Call SharedCommonClass.CopyRangeTask(myRangeTemp, myRangeHist)
            ' The NetOffice wrappers are released before the sheet is protected again.
            myRangeTemp.Dispose()
            myRangeHist.Dispose()
            AnlSheetW.Dispose()
        End With
        HistSheetW.Dispose()
        Call SharedCommonClass.ProtectSheet(SharedCommonClass.HistSheet)
    End Sub

End Class
