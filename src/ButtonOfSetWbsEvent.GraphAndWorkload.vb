' Fills the EVM graph sheet and the workload sheet from the calendar rows in Sheet1Cells and the
' WBS rows in SheetWCells. DrawEvmGraph copies a start column plus one column per report week of
' plan and progress figures into a grid, shows CostCnfDate as the date of its week when it falls
' inside that week, and repoints the sheet's first chart at the grid. WlAnalysis groups WBS task
' assignments by member and writes each member's task rows. WlSetArray spreads each task's effort
' over week columns, and a formula summary row follows each member's tasks, which are outlined
' above it. Both routines unprotect their sheet first and protect it again before returning, and
' both rely on GetTaskWeek to turn day offsets into week positions.
Option Explicit On

Imports System.Runtime.InteropServices
Imports System.Xml.Schema
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel

Imports NetOffice
Imports NetOfficeApi = NetOffice.ExcelApi
Imports Enums = NetOffice.ExcelApi.Enums
Imports ListObject = NetOffice.ExcelApi.ListObject

Partial Friend Class ButtonOfSetWbsEvent

#Region "EVMグラフ処理の実装"

    ''' <summary>
    ''' Rebuilds the graph table as a grid with a zero baseline column at week one's start date,
    ''' then ReportWeeks columns of week dates and three figure rows, and sets that grid as the
    ''' source of the sheet's first chart object.
    ''' </summary>
    Private Sub DrawEvmGraph()

        Dim wEvm As NetOfficeApi.Worksheet ' EVMSheet情報参照用
        Dim wRangeToMod As NetOfficeApi.Range
        Dim wSourceRng As NetOfficeApi.Range
        Dim wChObj As NetOfficeApi.ChartObject
        Dim wChart As NetOfficeApi.Chart
        Dim WTmp As Integer
        Dim wAddDateS As Date
        Dim wAddDateE As Date
        Dim wAddDateS0 As Date '①行用ワーク日付（開始）
        Dim wAddDateE0 As Date '     　〃      （終了）
        Dim wAddDateS1 As Date '②行用ワーク日付（開始）
        Dim wAddDateE1 As Date '     　〃      （終了）
        Dim wTotalPg As Integer '進捗率計
        Dim wTotalWeightB As Integer '個別重み計１
        Dim wTotalPlanB As Integer   '  〃     　計（端数調整）
        Dim wLastWeekPg As Integer                '合計計画進捗率用
        Dim wLastWeekWeightB As Integer            '個別重み計１
        Dim wLastWeekPlanB As Integer              '  〃     　計（端数調整）

        Dim wCharWidth As Double              'デフォルトの文字幅

        Dim re As NetOfficeApi.Shape

        '計画進捗集計期間のSTARTDAY～ENDDAY終日の期間（日数）を求める
        Dim wRetIntDays As Integer = DateDiff("d", CalFirstDate, CostCnfDate)

        'STARTDAY, ENDDAY週の週内期間の開始、終了日を求める（週内経過日数）
        Dim wObjWeekNo As Integer

        Dim wObjOfsDaysS As Integer
        Dim wObjOfsDaysE As Integer
        ' The same day offset is passed as both start and end, and wObjOfsDaysS is then used below
        ' as the 1-based week index that holds CostCnfDate.
        Call GetTaskWeek(wRetIntDays, wRetIntDays, wObjOfsDaysS, wObjOfsDaysE, wObjWeekNo)

        '集計中のシートのロック解除
        Call UnProtectSheet(GraphSheet)

        ' Every write below needs the sheet unprotected, hence the call above.
        wEvm = MyBook.Sheets(GraphSheet) 'EVMグラフSheet参照

        '最終週の終了日の考慮が必要かのチェック
        With wEvm
            ' Column GrfColData is the baseline point: period 1, week one's start date from row
            ' EvmRowSt-3, and zero in all three figure rows.
            .Cells(GrfRowTitle, GrfColData).Value = 1 '期間番号
            .Cells(GrfRowTitle + 1, GrfColData).Value = Sheet1Cells(EvmRowSt - 3, EvmColSt) '「計画等」日付を転記する
            .Cells(GrfRowData, GrfColData).Value = 0.0 '当週進捗率
            .Cells(GrfRowData + 1, GrfColData).Value = 0.0
            .Cells(GrfRowData + 2, GrfColData).Value = 0.0

            ' wLastWeek stays 1 only when CostCnfDate equals neither the start nor the end date of
            ' its own week; the loop then shows CostCnfDate as that week's date. Example:
            ' CostCnfDate falls between week 3's two dates, so column GrfColData+3 shows
            ' CostCnfDate instead of week 3's end date.
            Dim wLastWeek As Integer = 1 '最終週の終了日の考慮が必要か（不要）
            Dim wlastDate As Date = Sheet1Cells(EvmRowSt - 3, EvmColSt + wObjOfsDaysS - 1)
            If CostCnfDate = wlastDate Then
                wLastWeek = 0  '最終週の終了日の考慮が必要（不要）
            Else
                wlastDate = Sheet1Cells(EvmRowSt - 2, EvmColSt + wObjOfsDaysS - 1)
                If CostCnfDate = wlastDate Then
                    wLastWeek = 0  '最終週の終了日の考慮が必要（不要）
                End If
            End If

            '計画等
            wRangeToMod = .Range(.Cells(GrfRowTitle, GrfColData), .Cells(GrfRowData + 2, GrfColData)) 'ヘッダー３行
            ' The baseline column, from the title row through the last figure row, is handed to
            ' CopyRangeTask with the ReportWeeks columns to its right.
            wSourceRng = .Range(.Cells(GrfRowTitle, GrfColData + 1), .Cells(GrfRowData + 2,
                                GrfColData + ReportWeeks))
            Call CopyRangeTask(wRangeToMod, wSourceRng)
            wRangeToMod.Dispose()

            ' The week columns take the baseline column's width, so all plotted columns match.
            wCharWidth = CDbl(.Columns(GrfColData).ColumnWidth)

            wSourceRng = .Range(.Columns(GrfColData + 1), .Columns(GrfColData + ReportWeeks))
            wSourceRng.ColumnWidth = wCharWidth
            wSourceRng.Dispose()

            For WTmp = 1 To ReportWeeks
                .Cells(GrfRowTitle, GrfColData + WTmp).Value = WTmp + 1 '期間番号

                ' Graph column GrfColData+n reads Sheet1 column EvmColSt+n-1, so week n's end date
                ' and figures land one column after the baseline, and period numbers run from 2 to
                ' ReportWeeks+1.
                wAddDateE = Sheet1Cells(EvmRowSt - 2, EvmColSt + WTmp - 1) '開始毎週金曜日を求める

                If wLastWeek = 1 And WTmp = wObjOfsDaysS Then
                    wAddDateE = CostCnfDate
                End If
                .Cells(GrfRowTitle + 1, GrfColData + WTmp).Value = wAddDateE
                .Cells(GrfRowData, GrfColData + WTmp).Value = Sheet1Cells(EvmRowSt, EvmColSt + WTmp - 1)
                .Cells(GrfRowData + 1, GrfColData + WTmp).Value = Sheet1Cells(EvmRowSt + 1, EvmColSt + WTmp - 1)
                .Cells(GrfRowData + 2, GrfColData + WTmp).Value = Sheet1Cells(EvmRowSt + 2, EvmColSt + WTmp - 1)
            Next WTmp

            Dim mWk1 As NetOfficeApi.Range
            Dim mWk2 As NetOfficeApi.Range
            Dim MyRange As NetOfficeApi.Range


            ' The chart source is the date row plus the three figure rows, each starting at
            ' GrfColTitle; Union joins the two blocks and leaves out the row between them.
            mWk1 = .Range(.Cells(GrfRowTitle + 1, GrfColTitle), .Cells(GrfRowTitle + 1,
                          GrfColData + ReportWeeks))
            mWk2 = .Range(.Cells(GrfRowData, GrfColTitle), .Cells(GrfRowData + 2, GrfColData + ReportWeeks))
            MyRange = MyApp.Union(mWk1, mWk2)

            ' Only the first chart object on the sheet is repointed.
            wChObj = .ChartObjects(1)
            wChart = wChObj.Chart
            wChart.SetSourceData(MyRange)
            ' Cell D2 holds the sheet row where the chart is placed; zero or less, including an
            ' empty cell, falls back to row 20.
            WTmp = CInt(.Cells(2, 4).Value)

            If WTmp <= 0 Then
                WTmp = 20
            End If
            ' Only the first chart-type shape is moved, to the top-left of column B on that row.
            For Each re In .Shapes
                If re.Type = NetOffice.OfficeApi.Enums.MsoShapeType.msoChart Then
                    re.Top = .Cells(WTmp, 2).Top
                    re.Left = .Cells(WTmp, 2).Left
                    Exit For
                End If
            Next

            wChart.Dispose()

            wChObj.Dispose()
            mWk1.Dispose()
            mWk2.Dispose()
            MyRange.Dispose()

        End With

        Call wEvm.Dispose()

        Call ProtectSheet(GraphSheet)

    End Sub

#End Region

#Region "WL全体シート処理"
    ''' <summary>
    ''' Lists each member's task assignments from the WBS, then rewrites the workload sheet from row
    ''' WlRowSt. Each member gets its task rows with weekly effort, then one summary row of
    ''' formulas, and its task rows are grouped into an outline level.
    ''' </summary>
    Private Sub WlAnalysis()
        ' wMemTasks grows by one entry per new member name; wNowMemNo is its last used index, -1
        ' while no member has been found.
        Dim wMemTasks(0) As MemTask
        Dim wNowMemNo As Integer

        wNowMemNo = -1

        Dim wObjWeekNo As Integer

        Dim wObjOfsDaysS As Integer
        Dim wObjOfsDaysE As Integer

        Dim wWl As NetOfficeApi.Worksheet 'WlSheet参照用
        Dim wRangeToMod As NetOfficeApi.Range
        Dim wSourceRng As NetOfficeApi.Range
        Dim wIntRow As Integer
        Dim wIntCol As Integer

        Dim wAddDateS As Date
        Dim wAddDateE As Date

        Dim wColWidth As Double              'デフォルトの列幅

        'UsedRange用 
        Dim wLastRow As Integer
        Dim wLastCol As Integer

        Dim wStartDate As Date '表示期間開始日
        Dim wEndDate As Date   '表示期間終了日

        Dim I As Integer

        Dim wMemberCnt As Integer 'タスクの作業メンバー数
        Dim wMemName As String    '作業メンバー名
        Dim wMemIdx As Integer    '作業メンバー番号
        Dim wTaskIdx As Integer   'タスク番号
        Dim wFound As Boolean     '登録済みメンバー

        'WL項目表作成の前処理
        '対象期間のTask作業メンバー一覧表作成
        If (CalTotalDays + 1) / 7 + 1 + WlColSt <= MaxCols Then
            For wIntRow = WbsRowSt To WbsRowEd Step StepNo
                wMemberCnt = CInt(SheetWCells(wIntRow, WbsMemCol))
                If wMemberCnt > 0 Then
                    ' Rows flagged Y in WbsTop are skipped, as are empty name cells.
                    If CStr(SheetWCells(wIntRow, WbsTop)) <> "Y" Then
                        For wIntCol = 1 To wMemberCnt
                            ' Member blocks are 4 columns wide and start one column after
                            ' WbsMemCol: member 1's name is at WbsMemCol+1, member 2's at
                            ' WbsMemCol+5, each followed by start date, end date and effort.
                            wMemName = CStr(SheetWCells(wIntRow, WbsMemCol + 4 * wIntCol - 3))
                            If wMemName <> "" Then
                                wFound = False
                                ' A name already listed reuses its entry, found by a linear
                                ' search.
                                If Not (wNowMemNo < 0) Then
                                    For wMemIdx = 0 To wNowMemNo
                                        If wMemName = wMemTasks(wMemIdx).MEMNAME Then
                                            wFound = True
                                            Exit For
                                        End If
                                    Next wMemIdx
                                End If
                                If Not wFound Then
                                    '新しい作業メンバーを追加する
                                    wNowMemNo = wNowMemNo + 1
                                    ' The first member replaces the one-element starter array
                                    ' without Preserve; later members extend it.
                                    If wNowMemNo = 0 Then
                                        ReDim wMemTasks(wNowMemNo)
                                    Else
                                        ReDim Preserve wMemTasks(wNowMemNo)
                                    End If
                                    wMemTasks(wNowMemNo).MEMNAME = wMemName
                                    wMemTasks(wNowMemNo).NUMTASK = -1
                                    wMemIdx = wNowMemNo
                                End If
                                ' NUMTASK is the last used index into NUMROW and NUMCOL, so a
                                ' member's first task moves it from -1 to 0 and allocates fresh
                                ' arrays.
                                wTaskIdx = wMemTasks(wMemIdx).NUMTASK + 1
                                wMemTasks(wMemIdx).NUMTASK = wTaskIdx
                                If wTaskIdx = 0 Then
                                    ReDim wMemTasks(wMemIdx).NUMROW(wTaskIdx)
                                    ReDim wMemTasks(wMemIdx).NUMCOL(wTaskIdx)
                                Else
                                    ReDim Preserve wMemTasks(wMemIdx).NUMROW(wTaskIdx)
                                    ReDim Preserve wMemTasks(wMemIdx).NUMCOL(wTaskIdx)
                                End If
                                ' Each assignment records the WBS row and the member's name
                                ' column, from which start, end and effort are read later at +1,
                                ' +2 and +3.
                                wMemTasks(wMemIdx).NUMROW(wTaskIdx) = wIntRow
                                wMemTasks(wMemIdx).NUMCOL(wTaskIdx) = WbsMemCol + 4 * wIntCol - 3
                            End If
                        Next wIntCol
                    End If
                End If
            Next wIntRow
        End If

        '集計中のシートのロック解除
        Call UnProtectSheet(WlSheet)

        wWl = MyBook.Sheets(WlSheet) 'WL全体Sheet参照

        If wNowMemNo < 0 Then
            '対象メンバーの該当Taskが無い場合
            With wWl
                ' Any failure while clearing the outline is ignored on this path.
                Try
                    .Cells.ClearOutline() 'すべてのアウトラインをクリアする
                Catch ex As Exception
                End Try
            End With

            'UsedRangeの設定
            Call SetUsedRange(wWl, WlRowSt + 1, WlColSt, wLastRow, wLastCol)
            'Taskデータをクリアする
            wWl.Range(wWl.Cells(WlRowSt, 1),
                           wWl.Cells(WlRowSt + 1, WlColSt)).ClearContents()

            '期間情報等をクリアする
            wWl.Range(wWl.Cells(1, WlColSt),
                           wWl.Cells(WlRowSt - 1, WlColSt)).ClearContents()

            Call wWl.Dispose()

            Call ProtectSheet(WlSheet)
            Exit Sub
        End If
        '空白行追加の無い場合の印刷範囲の設定
        With wWl
            ' With members to show, the old outline and hidden rows are removed before the new
            ' layout.
            .Cells.ClearOutline() 'すべてのアウトラインをクリアする

            'UsedRangeの設定
            Call SetUsedRange(wWl, WlRowSt + 1, WlColSt, wLastRow, wLastCol)
            ' The used-range bounds are raised to at least WlRowSt+1 and WlColSt+1, so the unhide
            ' range below never runs backwards.
            If wLastRow < (WlRowSt + 1) Then
                wLastRow = WlRowSt + 1
            End If

            If wLastCol < (WlColSt + 1) Then
                wLastCol = WlColSt + 1
            End If

            'Taskデータをクリアする
            wWl.Range(wWl.Cells(WlRowSt, 1),
                           wWl.Cells(WlRowSt + 1, WlColSt)).ClearContents()

            '期間情報等をクリアする
            wWl.Range(wWl.Cells(1, WlColSt),
                           wWl.Cells(WlRowSt - 1, WlColSt)).ClearContents()

            'データクリア後の行の再表示
            Dim wRowsW As NetOfficeApi.Range
            wRowsW = .Range(.Rows(WlRowSt), .Rows(wLastRow))

            '終了を行を再表示する
            wRowsW.Rows.Hidden = False

            wRowsW = Nothing

        End With
        '書式の元の範囲を設定する
        wRangeToMod = wWl.Range(wWl.Cells(WlRowSt - 4, WlColSt),
                           wWl.Cells(WlRowSt + 1, WlColSt))

        ' The first week column, from four rows above WlRowSt down to WlRowSt+1, is passed with
        ' the remaining week columns WlColSt+1 to WlColSt+ReportWeeks-1 to CopyRangeTask.
        wSourceRng = wWl.Range(wWl.Cells(WlRowSt - 4, WlColSt + 1),
                           wWl.Cells(WlRowSt + 1,
                                     WlColSt + ReportWeeks - 1))
        Call CopyRangeTask(wRangeToMod, wSourceRng)

        ' With a single report week there are no extra columns and the range would run backwards,
        ' so widths are set only when ReportWeeks is above 1.
        If ReportWeeks > 1 Then
            wColWidth = CDbl(wWl.Columns(WlColSt).ColumnWidth)
            wSourceRng = wWl.Range(wWl.Columns(WlColSt + 1),
                           wWl.Columns(WlColSt + ReportWeeks - 1))
            wSourceRng.ColumnWidth = wColWidth
        End If

        wRangeToMod = wWl.Range(wWl.Cells(WlRowSt - 4, WlColSt),
                           wWl.Cells(WlRowSt - 1, WlColSt + ReportWeeks - 1))


        '期間情報を設定する

        Dim oWSheetLcells(,) As Object =
                                wRangeToMod.Value  'Cellの値を配列で取得

        ' Range.Value returns a 1-based 2D array, so array row r maps to sheet row WlRowSt-5+r and
        ' Sheet1 row EvmRowSt-5+r; the four period rows are filled in memory and written back in
        ' one assignment.
        For wIntRow = 1 To 4
            For wIntCol = 1 To ReportWeeks
                oWSheetLcells(wIntRow, wIntCol) = Sheet1Cells(EvmRowSt - 5 + wIntRow,
                                                EvmColSt + wIntCol - 1)
            Next wIntCol
        Next wIntRow
        wRangeToMod.Value = oWSheetLcells 'Cellへ値をセットする 

        'StartYMD, EndYMD期間の日付を求める
        wStartDate = CDate(wWl.Cells(WlRowSt - 3, WlColSt).Value) '表示期間開始日
        ' wStartDate is week one's start and wEndDate the last week's end, the same Sheet1 rows
        ' the graph uses; WlSetArray measures task dates against them.
        wEndDate = CDate(wWl.Cells(WlRowSt - 2, WlColSt + ReportWeeks - 1).Value)     '表示期間終了日

        Dim MemToTTasks As Integer = 0

        For wIntCol = 0 To wNowMemNo
            wIntRow = wMemTasks(wIntCol).NUMTASK
            ' Each member needs NUMTASK+1 task rows and one summary row. Example: members with 3
            ' and 1 tasks give (2+2)+(0+2) = 6 rows.
            MemToTTasks = MemToTTasks + wIntRow + 2  'タスク数+ヘッダー エンドマーク
        Next wIntCol
        ' From here wLastRow is a row count, not a sheet row, and wLastCol is the last week
        ' column.
        wLastRow = MemToTTasks
        wLastCol = WlColSt + ReportWeeks - 1

        'ヘッダーを設定する
        wRangeToMod = wWl.Range(wWl.Cells(WlRowSt + 1, 2),
                           wWl.Cells(WlRowSt + 1,
                                     WlColSt + ReportWeeks - 1))
        '書式をデータ行に複写する
        wSourceRng = wWl.Range(wWl.Cells(WlRowSt + 2, 2),
                           wWl.Cells(WlRowSt + wLastRow - 1,
                                     wLastCol))

        ' The layout of row WlRowSt+1, from column B to the last week column, is copied down to
        ' the last output row.
        Call CopyRangeTask(wRangeToMod, wSourceRng)

        wRangeToMod = Nothing
        wSourceRng = Nothing

        'データのみの取得
        oWSheetLcells = wWl.Range(wWl.Cells(WlRowSt, 1),
                           wWl.Cells(WlRowSt + wLastRow - 1, wLastCol)).Value

        'Task数の集計値
        Dim wTaskData As Integer
        Dim wRowBase As Integer '配列の行→シート行の補正値
        wTaskData = 0
        wRowBase = WlRowSt - 1

        Dim wProgress As Integer '進捗度
        For wIntCol = 0 To wNowMemNo

            ' The status bar shows MaxBox characters, wProgress of them filled, with wProgress
            ' from CalcProgress given the 1-based member number and the member count.
            wProgress = CalcProgress(wIntCol + 1, wNowMemNo + 1)
            MyApp.StatusBar = My.Resources.TextWorkLoadHandler_1 & StrDup(wProgress, CharRectBlack) &
                StrDup(MaxBox - wProgress, CharRectWhite)

            wIntRow = wMemTasks(wIntCol).NUMTASK

            For I = 0 To wIntRow

                wTaskData = wTaskData + 1

                Dim wTaskNoW As Integer '検索行
                Dim wStartRowW As Integer '開始行
                wTaskNoW = wMemTasks(wIntCol).NUMROW(I)
                wStartRowW = wMemTasks(wIntCol).NUMCOL(I)

                ' Columns C to G get the WBS number, task name, start date, end date and effort;
                ' WlSetArray then reads E to G back from the array to fill the week columns.
                oWSheetLcells(wTaskData, 3) = SheetWCells(wTaskNoW, WbsNo)
                oWSheetLcells(wTaskData, 4) = SheetWCells(wTaskNoW, WbsTask)
                oWSheetLcells(wTaskData, 5) =
                        SheetWCells(wTaskNoW, wStartRowW + 1)
                oWSheetLcells(wTaskData, 6) =
                        SheetWCells(wTaskNoW, wStartRowW + 2)
                oWSheetLcells(wTaskData, 7) =
                        SheetWCells(wTaskNoW, wStartRowW + 3)
                Call WlSetArray(wStartDate, wEndDate, oWSheetLcells,
                                wTaskData) '日付配列に数量をセット
            Next I

            ' After the inner loop wTaskData is the member's last task row, so the group spans
            ' NUMTASK+1 rows. Example: a first member with 3 tasks groups sheet rows WlRowSt to
            ' WlRowSt+2, and its summary row is WlRowSt+3.
            wWl.Range(wWl.Rows(wRowBase + wTaskData - wIntRow),
                      wWl.Rows(wRowBase + wTaskData)).Rows.Group() '行をグループ化する

            wTaskData = wTaskData + 1

            Dim wNameCell As NetOfficeApi.Range

            wNameCell = wWl.Cells(wRowBase + wTaskData, 2)
            ' The name and summary cells are formatted directly on the sheet; only values go
            ' through the array, so writing it back later keeps this formatting.
            wNameCell.Interior.ColorIndex = 34

            wNameCell.Borders(Enums.XlBordersIndex.xlEdgeBottom).LineStyle =
                Enums.XlLineStyle.xlContinuous
            wNameCell.Borders(Enums.XlBordersIndex.xlEdgeBottom).Weight =
                Enums.XlBorderWeight.xlThin
            wNameCell = Nothing

            Dim wSumRange As NetOfficeApi.Range

            wSumRange = wWl.Range(wWl.Cells(wRowBase + wTaskData, 3),
                            wWl.Cells(wRowBase + wTaskData,
                                WlColSt + ReportWeeks - 1))
            wSumRange.Interior.ColorIndex = 34

            wSumRange.Borders(Enums.XlBordersIndex.xlEdgeBottom).LineStyle =
                Enums.XlLineStyle.xlContinuous
            wSumRange.Borders(Enums.XlBordersIndex.xlEdgeBottom).Weight =
                Enums.XlBorderWeight.xlThin
            wSumRange = Nothing

            oWSheetLcells(wTaskData, 2) = wMemTasks(wIntCol).MEMNAME 'ヘッダー行テキスト

            Dim wAlphabet As String '配列→文字変換
            Dim wAddressTop As String
            Dim wAddressEnd As String
            Dim wString As String

            oWSheetLcells(wTaskData, 4) = My.Resources.TextWorkLoadHandler_2 '計

            For I = 5 To 7 '開始日、終了日、工数
                wAlphabet = IntToAlphabet(I)
                ' The formulas use absolute sheet rows built from wRowBase, which match only
                ' because the array is written back starting at WlRowSt; in the example above they
                ' span WlRowSt to WlRowSt+2.
                wAddressTop = wAlphabet & CStr(wRowBase + wTaskData - wIntRow - 1)
                wAddressEnd = wAlphabet & CStr(wRowBase + wTaskData - 1)
                wString = "=" & "if(sum(" &
                            wAddressTop & ":" & wAddressEnd & ")" & "=0.0," & Chr(34) & Chr(34) & "," &
                            "sum(" & wAddressTop & ":" & wAddressEnd & ")" & ")"

                ' Start takes the earliest date and end the latest; effort keeps the sum formula,
                ' which shows an empty string when the total is zero.
                If I = 5 Then
                    wString = "=min(" &
                        wAddressTop & ":" & wAddressEnd & ")"
                ElseIf I = 6 Then
                    wString = "=max(" &
                        wAddressTop & ":" & wAddressEnd & ")"
                End If
                oWSheetLcells(wTaskData, I) = wString

            Next I

            ' Each week column of the summary row sums the member's task rows the same way and is
            ' blank when the total is zero.
            For I = WlColSt To WlColSt + ReportWeeks - 1 '総合計～（最後のWブロック）までの期待工数
                wAlphabet = IntToAlphabet(I)
                wAddressTop = wAlphabet & CStr(wRowBase + wTaskData - wMemTasks(wIntCol).NUMTASK - 1)
                wAddressEnd = wAlphabet & CStr(wRowBase + wTaskData - 1)
                wString = "=" & "if(sum(" &
                            wAddressTop & ":" & wAddressEnd & ")" & "=0.0," & Chr(34) & Chr(34) & "," &
                            "sum(" & wAddressTop & ":" & wAddressEnd & ")" & ")"
                oWSheetLcells(wTaskData, I) = wString

            Next I
        Next wIntCol
        ' Assigning False returns the status bar to Excel's default text.
        MyApp.StatusBar = False ''ステータスバーを初期化する

        wMemTasks = Nothing

        'オリジナルシートへのデータ転記
        wWl.Range(wWl.Cells(WlRowSt, 1),
                             wWl.Cells(WlRowSt + wLastRow - 1, wLastCol)).Value = oWSheetLcells

        oWSheetLcells = Nothing

        Call wWl.Dispose()

        Call ProtectSheet(WlSheet)
    End Sub

    'セルのアルファベット変換 (例.1→A, 27→AA)
    Private Function IntToAlphabet(intValue As Integer) As String
        Dim dChar As Char
        Dim str As String = ""
        Dim intParam As Integer

        intParam = intValue

        ' Bijective base 26: subtracting 1 before each step makes 26 map to Z and 27 to AA.
        ' Example: 28 becomes 27, 27 Mod 26 = 1 gives B, 27 \ 26 = 1 becomes 0 and gives A, so the
        ' result is AB; 0 or less gives an empty string.
        While intParam > 0
            intParam = intParam - 1
            dChar = Chr(intParam Mod 26 + Asc("A"))
            str = dChar & str
            intParam = intParam \ 26
        End While
        Return str
    End Function

    ''' <summary>
    ''' Puts effort into the week columns of array row rowNo, in proportion to working days, only
    ''' for a task whose start and end both lie between wStDate and wEdDate; other tasks get no week
    ''' values here.
    ''' </summary>
    Private Sub WlSetArray(wStDate As Date, wEdDate As Date, ByRef SheetLcells(,) As Object, rowNo As Integer)
        Dim WTmp As Integer
        Dim WDbl As Double

        Dim WTStDate As Date
        Dim WTEdDate As Date
        Dim WTaskSt As Integer
        Dim WTaskEd As Integer
        Dim WTaskDays As Integer '対象作業工数
        Dim WTDaysOfWeek As Integer '対象作業日数

        WTStDate = SheetLcells(rowNo, 5) '作業開始日
        WTEdDate = SheetLcells(rowNo, 6) '作業終了日

        '作業日数の算定
        WTaskSt = DateDiff("d", wStDate, WTStDate)
        If WTaskSt < 0 Then
            Exit Sub
        End If
        WTaskEd = DateDiff("d", wEdDate, WTEdDate)
        If WTaskEd > 0 Then
            Exit Sub
        End If
        WTaskEd = DateDiff("d", wStDate, WTEdDate)
        If WTaskEd < WTaskSt Then '対象タスクの開始日が期間終了日以降
            Exit Sub
        End If

        '計画等の開始日、終了日を求める
        Dim wObjWeekNo As Integer
        Dim wObjOfsDaysS As Integer
        Dim wObjOfsDaysE As Integer
        ' The results are used as follows: wObjOfsDaysS is the 1-based week of the task's start,
        ' wObjOfsDaysE the number of weeks to fill, and wObjWeekNo the divisor for the effort.
        Call GetTaskWeek(WTaskSt, WTaskEd, wObjOfsDaysS, wObjOfsDaysE, wObjWeekNo)

        WDbl = SheetLcells(rowNo, 7) '作業所要工数

        ' Effort is left whole when wObjWeekNo is 0; otherwise it is divided, then multiplied by
        ' each week's working-day count.
        If wObjWeekNo <> 0 Then
            WDbl = WDbl / wObjWeekNo
        End If

        Dim wDayCal As Integer
        Dim wStartDayW As Integer
        Dim wEndDayW As Integer
        Dim J As Integer

        For WTmp = 1 To wObjOfsDaysE '開始～終了週の分
            ' The first chunk runs from the task's start to the end of its starting week, offset
            ' ReportWeek1-1+7*(S-1); later chunks are 7 days each, and the last is cut at the
            ' task's end. Example: ReportWeek1 5 and S 2 give a first chunk ending at offset 11,
            ' then 18.
            If WTmp = 1 Then
                wStartDayW = WTaskSt
                wEndDayW = ReportWeek1 - 1 + 7 * (wObjOfsDaysS - 1)
            Else
                wStartDayW = wEndDayW + 1
                wEndDayW = wEndDayW + 7
            End If

            If WTmp = wObjOfsDaysE Then
                wEndDayW = WTaskEd
            End If
            wDayCal = 0
            For J = wStartDayW To wEndDayW 'Start To End Day Count
                ' CalHolidayArray is indexed with these same day offsets; only entries equal to 0
                ' count as working days.
                If CalHolidayArray(J) = 0 Then
                    wDayCal = wDayCal + 1
                End If
            Next J
            ' Week k of the task lands in column WlColSt+S+k-2; with S 2, its first week goes to
            ' WlColSt+1.
            J = WlColSt + wObjOfsDaysS + WTmp - 2
            SheetLcells(rowNo, J) = WDbl * wDayCal
        Next WTmp
    End Sub

#End Region

    ''' <summary>作業メンバーの実体域(MR)</summary>
    Private Structure MemTask
        Friend MEMNAME As String    '作業メンバー名
        ''' <summary>
        ''' Holds the last used index of NUMROW and NUMCOL, -1 for none, so the task count is
        ''' NUMTASK+1.
        ''' </summary>
        Friend NUMTASK As Integer   '作業メンバーにアサインされているタスク数
        ''' <summary>
        ''' Holds the WBS sheet row numbers as scanned, used directly with SheetWCells.
        ''' </summary>
        Friend NUMROW() As Integer  '作業メンバーにアサインされているタスクがある行番号(ゼロ開始)
        ''' <summary>
        ''' Holds the column of the member's name cell in that row.
        ''' </summary>
        Friend NUMCOL() As Integer  'アサインされている最初の列番号(ゼロ開始)
    End Structure

End Class
