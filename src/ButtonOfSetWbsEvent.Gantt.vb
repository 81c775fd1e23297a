' Paints a Gantt chart onto the WBS sheet, reading bar and holiday colours from named ranges on
' the base sheet. DrawGanttChart unprotects the sheet, walks the task blocks of StepNo rows,
' clears each block's chart area, shows a text progress bar in the status bar and calls
' DrawGanttDay for blocks with a task. It then shades the holiday columns and protects the sheet
' again. DrawGanttDay draws the plan bar on a block's first row and the actual bar on its second,
' with actuals clipped to CostCnfDate.
Option Explicit On

Imports System.Runtime.CompilerServices
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Tools.Ribbon
Imports Microsoft.VisualBasic.FileIO
Imports Microsoft.VisualBasic.Logging
Imports Microsoft.Office
Imports OfficeApi.ControlCollection
Imports NetOffice.ExcelApi
Imports NetOffice.ExcelApi.Enums
Imports System.Drawing
Imports System.Resources
Imports NetOffice.OfficeApi.Tools

Partial Class ButtonOfSetWbsEvent

    ''' <summary>
    ''' WBSシートにガントチャートを描画する
    ''' </summary>
    Private Sub DrawGanttChart()
        SharedCommonClass.UnProtectSheet(SharedCommonClass.WbsSheet)
        Dim BasSheet As Worksheet = MyBook.Sheets(SharedCommonClass.BaseSheet)
        Dim WbsSheetW As Worksheet = MyBook.Sheets(SharedCommonClass.WbsSheet)
        'ガントチャート休日の書式関連
        HolidayColor = BasSheet.Range(SharedCommonClass.RngNmColorBarH).Interior.Color
        ResetComboBox(SharedCommonClass.ComboBoxWbs)


        Dim wRow As Integer
        Dim DrawedTask As Integer = 0
        ' Task count used for the progress bar; for example, rows 10 to 29 with StepNo 2 give 20 /
        ' 2 = 10 tasks.
        Dim TaskAll As Integer = CInt((WbsRowEd - WbsRowSt + 1) / StepNo)
        Dim ProgCt As Integer
        For wRow = WbsRowSt To WbsRowEd Step StepNo
            With WbsSheetW
                ' The whole chart area of the block is cleared first so that bars from an earlier
                ' drawing do not remain when dates change or a task is emptied.
                With .Range(.Cells(wRow, WbsGntSt), .Cells(wRow + StepNo - 1, WbsGntEd))
                    .ClearContents()
                    .Interior.ColorIndex = XlColorIndex.xlColorIndexAutomatic
                    .Interior.Pattern = XlPattern.xlPatternAutomatic
                End With
            End With
            DrawedTask += 1
            ProgCt = CalcProgress(DrawedTask, TaskAll)
            MyApp.StatusBar = My.Resources.TextGanttHandler_1 &
                StrDup(ProgCt, CharRectBlack) & StrDup(MaxBox - ProgCt, CharRectWhite)

            If CStr(SheetWCells(wRow, WbsTask)) <> "" Then DrawGanttDay(wRow)
        Next wRow
        ' Assigning False hands the status bar back to Excel.
        MyApp.StatusBar = False

        '休日の表示
        For colNo As Integer = WbsGntSt To WbsGntEd
            ' CalHolidayArray is indexed by the column's offset from WbsGntSt, and a nonzero entry
            ' marks a holiday.
            If CalHolidayArray(colNo - WbsGntSt) = 0 Then Continue For
            ' Starts two rows above WbsRowSt so the header rows are shaded too. This runs after
            ' the bars, so holiday fill replaces bar fill in those columns.
            With WbsSheetW.Range(WbsSheetW.Cells(WbsRowSt - 2, colNo), WbsSheetW.Cells(WbsRowEd, colNo)).Interior
                .Color = HolidayColor
                .Pattern = XlPattern.xlPatternAutomatic
            End With
        Next colNo

        ' Releases the NetOffice proxies for both sheets before the sheet is protected again.
        WbsSheetW.Dispose()
        BasSheet.Dispose()
        SharedCommonClass.ProtectSheet(SharedCommonClass.WbsSheet)
    End Sub

    ''' <summary>
    ''' ガントチャートのバーを描画する
    ''' </summary>
    ''' <param name="rowNo">描画するタスクの先頭行番号</param>
    Private Sub DrawGanttDay(rowNo As Integer)

        Dim ColorCode(1) As Integer
        Dim ColorPatt(1) As Integer
        Dim BasSheet As Worksheet = MyBook.Sheets(SharedCommonClass.BaseSheet)
        Dim WbsSheetW As Worksheet = MyBook.Sheets(SharedCommonClass.WbsSheet)

        ColorCode(0) = BasSheet.Range(SharedCommonClass.RngNmColorBarP).Interior.Color '計画(塗りつぶし色はパターンから指定) 
        ColorCode(1) = BasSheet.Range(SharedCommonClass.RngNmColorBarA).Interior.Color '実績

        ColorPatt(0) = ColorCode(0)
        ColorPatt(1) = ColorCode(1)

        With WbsSheetW
            For i As Integer = 0 To 1
                ' Index 0 is the plan row and index 1 is the actual row. A row without a start
                ' date gets no bar.
                If Not IsDate(SheetWCells(rowNo + i, WbsSt)) Then Continue For
                Dim SDay As Date = CDate(SheetWCells(rowNo + i, WbsSt))
                Dim FDay As Date
                ' Without an end date, the plan bar is skipped. The actual bar is treated as still
                ' running and ends at CostCnfDate.
                If Not IsDate(SheetWCells(rowNo + i, WbsEd)) Then
                    If i = 0 Then
                        Continue For
                    Else
                        FDay = CostCnfDate
                    End If
                Else
                    FDay = CDate(SheetWCells(rowNo + i, WbsEd))
                    If i = 1 And FDay > CostCnfDate Then FDay = CostCnfDate
                End If
                Dim SCol As Integer
                ' Day offset from the calendar start; for example, a start date three days after
                ' CalFirstDate gives column offset 3. Bars that begin before the calendar or end
                ' after CalFinishDate are skipped, not clipped.
                SCol = DateDiff(DateInterval.Day, CalFirstDate, SDay)
                If SCol < 0 Then Continue For
                Dim FCol As Integer
                FCol = DateDiff(DateInterval.Day, CalFinishDate, FDay)
                If FCol > 0 Then Continue For
                If i = 1 Then
                    Dim n As Integer
                    ' An actual bar whose start is after CostCnfDate is not drawn.
                    n = DateDiff(DateInterval.Day, SDay, CostCnfDate)
                    If n < 0 Then Continue For
                    n = DateDiff(DateInterval.Day, FDay, CostCnfDate)
                    If n < 0 Then Continue For
                End If
                FCol = DateDiff(DateInterval.Day, CalFirstDate, FDay)
                If FCol < SCol Then Continue For
                ' Width counts from zero, so SCol 3 and FCol 5 fill the three cells at offsets 3,
                ' 4 and 5.
                Dim Width As Integer = FCol - SCol
                ' The flag is read from the task's first row and applies to both bars. "Y" draws a
                ' criss-cross pattern; any other value draws a solid fill.
                If CStr(SheetWCells(rowNo, WbsTop)) = "Y" Then '計画を上にする
                    For k = 0 To Width
                        With .Cells(rowNo + i, WbsGntSt + SCol + k).Interior
                            .Pattern = XlPattern.xlPatternCrissCross
                            .PatternColor = ColorPatt(i)
                        End With
                    Next
                Else '実績を上にする
                    For k = 0 To Width
                        With .Cells(rowNo + i, WbsGntSt + SCol + k).Interior
                            .Pattern = XlPattern.xlPatternAutomatic
                            .Color = ColorCode(i)
                        End With
                    Next
                End If

                If i = 1 Then '実績の進捗テキスト
                    ' The progress ratio is scaled and rounded to one decimal, so 0.456 becomes
                    ' 45.6 and is written as "45.6%" in the cell just after the bar. The cell is
                    ' set to text format so Excel keeps the label as written.
                    Dim pg As Double = Math.Round(CDbl(SheetWCells(rowNo + i, WbsPrg)) * 100, 1)
                    If pg < 100 Then
                        .Cells(rowNo + i, WbsGntSt + FCol + 1).NumberFormat = "@"
                        .Cells(rowNo + i, WbsGntSt + FCol + 1).Value = pg & "%"
                    End If
                End If
            Next
        End With
        BasSheet.Dispose()
        WbsSheetW.Dispose()
    End Sub

End Class
