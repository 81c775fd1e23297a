' Rebuilds the two EVM sheets from the WBS sheet, then reruns the analysis and the chart drawing.
' The WBS rows are read into a shared array, and sheet1 is resized so each WBS item gets a
' three-row block and each report week a column of equal width. The item and week columns are
' cleared, and sheet1 and sheet2 are then loaded into shared arrays for CalcChild and CalcParent.
' When actSet is nonzero and PreFlag is zero, sheet1's header and body are copied onto sheet2 and
' history is recorded after the analysis. The three arrays are released at the end, so anything
' that reads them must run within this call.
Imports System.Windows.Forms
Imports NetOffice
Imports NetOffice.ExcelApi.Enums
Imports NetOffice.ExcelApi

Partial Friend Class ButtonOfSetWbsEvent

    ''' ------------------------------------------------------------------------------------
    ''' <summary>
    ''' Set Wbs data to Evm sheet
    ''' </summary>
    ''' <param name="actSet">
    ''' 0: Not set history, 1: Set history
    ''' </param>
    ''' ------------------------------------------------------------------------------------
    Private Sub SetWbsData(ByVal actSet As Integer)

        ' -------------------------------------------------------------------
        ' Prepare for processing / Set Worksheet
        ' -------------------------------------------------------------------
        SharedCommonClass.StartSpeedup(0)
        Dim sheetW As Worksheet = MyBook.Sheets(WbsSheet)
        Dim sheet1 As Worksheet = MyBook.Sheets(EvmSheet1)
        Dim sheet2 As Worksheet = MyBook.Sheets(EvmSheet2)
        Dim rng1, rng2 As Range
        Dim rowCountW As Integer
        Dim colCountW As Integer
        Dim rowHeight, colWidth As Double

        ' -------------------------------------------------------------------
        ' Get used cells of Wbs
        ' -------------------------------------------------------------------
        rowCountW = CInt((WbsRowEd - WbsRowSt + 1) / StepNo)
        ' The WBS array spans from row 1 to the last WBS row and from column 1 to the progress
        ' column, so array indices match sheet coordinates.
        SheetWRow = WbsRowEd : SheetWCol = WbsPrg
        With sheetW
            SheetWCells = sheetW.Range(.Cells(1, 1), .Cells(SheetWRow, SheetWCol)).Value
        End With

        ' -------------------------------------------------------------------
        ' Copy settings text & color from Wbs
        ' -------------------------------------------------------------------
        ' Adjust Row & Column
        UnProtectSheet(EvmSheet1)
        ' Each WBS item takes three EVM rows, so this is the last row of the last block. For
        ' example, EvmRowSt 10 with 4 items gives 10 + 12 - 1 = 21.
        Dim sRowEvm As Integer = EvmRowSt + 3 * rowCountW - 1
        ' This is the last week column. For example, EvmColSt 8 with 5 report weeks gives column
        ' 12.
        Dim sColEvm As Integer = EvmColSt + ReportWeeks - 1
        With sheet1
            .Cells(2, 4).Value = sheetW.Range(RngNmCnfDate).Value
            ' The first three-row block serves as the template and is copied over every later
            ' block. With a single item there is nothing to copy.
            If rowCountW > 1 Then
                rng1 = .Range(.Cells(EvmRowSt, 1), .Cells(EvmRowSt + 2, sColEvm))
                rng2 = .Range(.Cells(EvmRowSt + 3, 1), .Cells(sRowEvm, sColEvm))
                SharedCommonClass.CopyRangeTask(rng1, rng2)
            End If
        End With
        ' Adjust Height & Width
        With sheet1
            If rowCountW > 1 Then
                ' The template block's height is reused below for the sheet2 blocks, so it is only
                ' set when there is more than one item.
                rowHeight = .Range(.Rows(EvmRowSt), .Rows(EvmRowSt + 2)).RowHeight
                rng2 = .Range(.Rows(EvmRowSt + 3), .Rows(sRowEvm))
                rng2.RowHeight = rowHeight
            End If
            ' Every later week column takes the first week column's width.
            If ReportWeeks > 1 Then
                colWidth = .Columns(EvmColSt).ColumnWidth
                rng2 = .Range(.Columns(EvmColSt + 1), .Columns(EvmColSt + ReportWeeks - 1))
                rng2.ColumnWidth = colWidth
            End If
        End With

        ' -------------------------------------------------------------------
        ' Clear Evm sheet contents before setting Wbs data
        ' -------------------------------------------------------------------
        With sheet1
            ' Columns 2 to 4 of every block are emptied so that values from a previous, longer WBS
            ' do not remain.
            .Range(.Cells(EvmRowSt, 2), .Cells(sRowEvm, 4)).ClearContents()
            ' The last week column is cleared separately from the other week columns.
            .Range(.Cells(EvmRowSt, sColEvm), .Cells(sRowEvm, sColEvm)).ClearContents()
        End With

        ' -------------------------------------------------------------------
        ' Get used cells of Evm1 by SetUsedRange
        ' -------------------------------------------------------------------
        SharedCommonClass.SetUsedRange(sheet1, sRowEvm, sColEvm, Sheet1Row, Sheet1Col)
        With sheet1
            ' The snapshot is taken after clearing, so Sheet1Cells starts from blank item cells.
            Sheet1Cells = .Range(.Cells(1, 1), .Cells(Sheet1Row, Sheet1Col)).Value
        End With
        ProtectSheet(EvmSheet1)

        ' -------------------------------------------------------------------
        ' Get used cells of Evm2 by SetUsedRange
        ' -------------------------------------------------------------------
        SharedCommonClass.SetUsedRange(sheet2, 0, 0, Sheet2Row, Sheet2Col)
        With sheet2
            ' Recorded blocks may lie below sheet1's last block, and sheet1's weeks may reach past
            ' the recorded ones, so the array covers both.
            Sheet2Cells = .Range(.Cells(1, 1), .Cells(Math.Max(Sheet2Row, sRowEvm), Math.Max(Sheet2Col, sColEvm))).Value
        End With

        ' -------------------------------------------------------------------
        ' Set Wbs data to Evm sheet1,2
        ' -------------------------------------------------------------------
        CalcChild()

        ' -------------------------------------------------------------------
        ' Calculate weighted Progress and set sum to Evm sheet1,2
        ' -------------------------------------------------------------------
        CalcParent()

        ' Sheet2 is only synchronised when actSet is nonzero and PreFlag is zero.
        If actSet <> 0 And PreFlag = 0 Then

            ' -------------------------------------------------------------------
            ' Adjust Height & Width
            ' -------------------------------------------------------------------
            UnProtectSheet(EvmSheet1)
            UnProtectSheet(EvmSheet2)
            ' Sheet2 is given at least sheet1's current used size before the copies.
            SharedCommonClass.SetUsedRange(sheet2, Sheet1Row, Sheet1Col, Sheet2Row, Sheet2Col)
            sheet2.Cells(2, 4).Value = sheet1.Cells(2, 4).Value
            With sheet1
                ' The four rows above EvmRowSt, from EvmColSt to sheet1's last column, are copied
                ' as the header area.
                rng1 = .Range(.Cells((EvmRowSt - 4), EvmColSt), .Cells(EvmRowSt - 1, Sheet1Col))
            End With
            With sheet2
                rng2 = .Range(.Cells((EvmRowSt - 4), EvmColSt), .Cells(EvmRowSt - 1, Sheet1Col))
            End With

            SharedCommonClass.CopyRangeTask(rng1, rng2)
            With sheet1
                ' The whole body from EvmRowSt is copied, including the blocks that CalcChild and
                ' CalcParent just filled.
                rng1 = .Range(.Cells(EvmRowSt, 1), .Cells(Sheet1Row, Sheet1Col))
            End With
            With sheet2
                rng2 = .Range(.Cells(EvmRowSt, 1), .Cells(Sheet1Row, Sheet1Col))
            End With

            SharedCommonClass.CopyRangeTask(rng1, rng2)
            With sheet2
                ' rowHeight and colWidth were assigned under these same conditions earlier, so
                ' they are set whenever they are used here.
                If rowCountW > 1 Then
                    rng2 = .Range(.Rows(EvmRowSt + 3), .Rows(Sheet1Row))
                    rng2.RowHeight = rowHeight
                End If
                If ReportWeeks > 1 Then
                    rng2 = .Range(.Columns(EvmColSt + 1), .Columns(Sheet1Col))
                    rng2.ColumnWidth = colWidth
                End If
            End With
            ' Only the ranges last held in rng1 and rng2 are disposed here.
            rng1.Dispose() : rng2.Dispose()
            ProtectSheet(EvmSheet1)
            ProtectSheet(EvmSheet2)

            ' -------------------------------------------------------------------
            ' Set Current Wbs to Evm sheet2 & 4
            ' -------------------------------------------------------------------
            SharedInitializationClass.SetCurrentWbs()
        End If

        ' -------------------------------------------------------------------
        ' Do Analysis and create Gantt and EVM Qraph
        ' -------------------------------------------------------------------
        EvmAnalysis()

        ' History is recorded after EvmAnalysis and under the same condition as the sheet2 copy.
        If actSet <> 0 And PreFlag = 0 Then
            Call SetHistory()
        End If

        ' The charts and the workload analysis run on every call, whether or not history was set.
        DrawGanttChart()
        DrawProgressLine()
        DrawEvmGraph()
        WlAnalysis()
        ' This closes the StartSpeedup(0) made at the start, before the sheet objects are
        ' released.
        SharedCommonClass.EndSpeedup()

        ' -------------------------------------------------------------------
        ' Release
        ' -------------------------------------------------------------------
        sheetW.Dispose() : sheet1.Dispose() : sheet2.Dispose()
        ' The shared arrays are cleared so they are not held between runs.
        SheetWCells = Nothing
        Sheet1Cells = Nothing
        Sheet2Cells = Nothing

    End Sub

End Class
