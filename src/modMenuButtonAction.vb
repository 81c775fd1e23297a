Imports System.Windows.Forms
Imports NetOffice.ExcelApi
Imports NetOffice.ExcelApi.Enums
Imports EVMtool_intl.SharedCommonClass
''' <summary>
''' Clears the project data in every sheet and brings the workbook back to one empty WBS step block,
''' run when the bound menu button is clicked.
''' </summary>
Class ButtonOfInitializeEvent
    ''' <summary>
    ''' Set only through the Control property; because the field is declared WithEvents, assigning
    ''' it is what attaches MenuButton_Click to the button.
    ''' </summary>
    WithEvents MenuButton As System.Windows.Forms.Button       'メニューボタン
    ''' <summary>
    ''' The setter stores a general Control in a Button field, so the value passed in must be a
    ''' Button or the implicit conversion throws at run time.
    ''' </summary>
    Friend WriteOnly Property Control As Windows.Forms.Control '対象のコントロール
        Set(ByVal value As Windows.Forms.Control)
            MenuButton = value
        End Set
    End Property
    '----------------------------------------------------------------------------------------
    '   メニューボタンイベント
    '----------------------------------------------------------------------------------------
    Private Sub MenuButton_Click(sender As Object, e As EventArgs) Handles MenuButton.Click
        ' When CheckIfCellEdited returns True the click is dropped and no data is touched.
        If CheckIfCellEdited() Then Return

        InitializeData()

    End Sub
    '----------------------------------------------------------------------------------------
    '   SpeedUp 設定
    '----------------------------------------------------------------------------------------
    Private Sub InitializeData()
        ' StartSpeedup(0) is paired with the EndSpeedup call near the end, and each sheet is
        ' unprotected before its edits and protected again right after them.
        StartSpeedup(0)

        UnProtectSheet(BaseSheet)
        Dim wsBase As Worksheet = CType(MyBook.Sheets(BaseSheet), Worksheet)

        ' An empty cell gives 0 here, which makes rowEd one row above ResRowSt and skips the clear
        ' on the next line.
        ResTotal = CInt(wsBase.Range(RngNmResNo).Value)    'リソースの人数
        ' rowEd is the last resource row, for example ResRowSt 5 with 3 resources gives 7; it is
        ' also passed as the row argument to SetUsedRange for the later sheets.
        Dim rowEd As Integer = ResRowSt + ResTotal - 1 '配置エリアの最終行
        Dim colDmy As Integer

        If rowEd >= ResRowSt Then wsBase.Range(wsBase.Cells(ResRowSt, 3), wsBase.Cells(rowEd, 7)).ClearContents()
        ' Dispose releases the NetOffice proxy for this sheet; the same pattern follows each
        ' worksheet used below.
        wsBase.Dispose()
        ProtectSheet(BaseSheet)

        UnProtectSheet(WbsSheet)

        '■入力エリア-ComboBoxのクリア
        ResetComboBox(ComboBoxWbs)             'ComboBoxクリア

        DeleteProgress()
        DeleteHolidaybox()

        Dim ws As Worksheet = CType(MyBook.Sheets(WbsSheet), Worksheet)
        ' colDmy is passed to every SetUsedRange call and is read back afterwards on the graph
        ' sheet.
        SetUsedRange(ws, WbsRowSt + 2 * StepNo - 1, WbsGntSt - 1, WbsRowMax, colDmy)
        With ws
            ' Both clears use the WbsPlnAct and WbsPrg values from before they are recomputed
            ' further down, so they act on the current layout; the WbsPlnAct column itself is left
            ' out, and the rows cover two step blocks, for example StepNo 2 gives four rows.
            .Range(.Cells(WbsRowSt, WbsTop),
            .Cells(WbsRowSt + 2 * StepNo - 1, WbsPlnAct - 1)).ClearContents()
            .Range(.Cells(WbsRowSt, WbsPlnAct + 1),
            .Cells(WbsRowSt + 2 * StepNo - 1, WbsPrg)).ClearContents()
            Dim bkColor As NetOffice.ExcelApi.Interior = .Range(.Cells(WbsRowSt, WbsTop),
            .Cells(WbsRowSt + 2 * StepNo - 1, WbsPrg)).Interior
            ' Sets the fill of the same block back to automatic so no task colouring remains.
            With bkColor
                .ColorIndex = XlColorIndex.xlColorIndexAutomatic
                .Pattern = XlPattern.xlPatternAutomatic
            End With
        End With

        ' The first row gets the title text as the dummy start task.
        ws.Cells(WbsRowSt, WbsTask).Value = My.Resources.TitleSht2_1  'ダミーの開始行
        ' Leaves exactly one step block, for example WbsRowSt 10 and StepNo 2 give WbsRowEd 11; it
        ' is also written to the named end cell.
        WbsRowEd = WbsRowSt + StepNo - 1                             '終了行
        ws.Range(RngNmWbsEd).Value = WbsRowEd

        '■入力エリア-○cancel()を判定し、日付をクリアする
        ws.Range(RngNmCnfDate).ClearContents()                 'cancel()行の削除

        ' An empty cell converts to 0.
        Dim iColCdtnMax As Integer = ws.Range(RngNmMemNo).Value    '判定条件の個数

        ' Normalises to one member: a count of 0 is written back as 1, and a count of 4 passes the
        ' 3 surplus members to DeleteMembers.
        If iColCdtnMax = 0 Then
            iColCdtnMax = 1                                    'メンバーを１つ追加する
            ws.Range(RngNmMemNo).Value = iColCdtnMax
        ElseIf iColCdtnMax > 1 Then
            DeleteMembers(iColCdtnMax - 1)
        End If

        '■判定メンバーの値ーセルのクリア
        ws.Range(ws.Cells(WbsRowSt, WbsMemCol), ws.Cells(WbsRowMax, WbsMemCol)).ClearContents()

        '■入力エリア-Nodeの先行行をクリア
        ws.Range(RngNmPreSt).ClearContents()
        ws.Range(RngNmPreEd).ClearContents()
        '◆Shared項目の再設定一覧記述（コピーして修正）
        WbsPlnAct = WbsMemCol + 5
        WbsSt = WbsPlnAct + 1
        WbsEd = WbsSt + 1
        WbsWl = WbsEd + 1
        WbsPrg = WbsWl + 1
        WbsGntSt = WbsPrg + 1
        WbsGntEd = WbsGntSt - 1

        ' The calendar arrays end up as Nothing rather than empty arrays, so code that reads them
        ' next must allow for Nothing.
        CalTotalDays = -1
        ReDim CalHolidayArray(0)
        CalHolidayArray = Nothing
        ReDim CalDayNoArray(0)
        CalDayNoArray = Nothing

        CalEvlera = Date.MinValue

        ProtectSheet(WbsSheet)

        '■EVM①シートの計算結果エリアをクリア
        UnProtectSheet(EvmSheet1)

        Dim ws1 As Worksheet = CType(MyBook.Sheets(EvmSheet1), Worksheet)
        ' EVM sheet 1 is cleared in cell D2, in columns 1 to EvmColSt-2 of rows EvmRowSt to
        ' EvmRowSt+2, and in column EvmColSt from row 1 down; column EvmColSt-1 is not touched.
        SetUsedRange(ws1, EvmRowSt + 2, EvmColSt, rowEd, colDmy)
        With ws1
            .Cells(2, 4).ClearContents()
            .Range(.Cells(EvmRowSt, 1), .Cells(EvmRowSt + 2, EvmColSt - 2)).ClearContents()
            .Range(.Cells(1, EvmColSt), .Cells(EvmRowSt + 2, EvmColSt)).ClearContents()
        End With
        ws1.Dispose()

        ProtectSheet(EvmSheet1)

        '■EVM②シートの計算結果エリアをクリア

        UnProtectSheet(EvmSheet2)

        ' EVM sheet 2 gets exactly the same clear as EVM sheet 1.
        Dim ws2 As Worksheet = CType(MyBook.Sheets(EvmSheet2), Worksheet)
        SetUsedRange(ws2, EvmRowSt + 2, EvmColSt, rowEd, colDmy)
        With ws2
            .Cells(2, 4).ClearContents()
            .Range(.Cells(EvmRowSt, 1), .Cells(EvmRowSt + 2, EvmColSt - 2)).ClearContents()
            .Range(.Cells(1, EvmColSt), .Cells(EvmRowSt + 2, EvmColSt)).ClearContents()
        End With
        ws2.Dispose()

        ProtectSheet(EvmSheet2)

        '■WLシートの設定エリア行・結果エリアをクリア
        UnProtectSheet(WlSheet)

        Dim ws3 As Worksheet = CType(MyBook.Sheets(WlSheet), Worksheet)
        ' ClearOutline can throw, for example when the sheet has no outline, and the exception is
        ' swallowed so the reset carries on.
        Try
            'アウトラインが指定されている場合は外す
            ws3.Cells.ClearOutline()
        Catch ex As Exception
        End Try
        SetUsedRange(ws3, WlRowSt + 1, WlColSt, rowEd, colDmy)
        With ws3
            .Range(.Cells(WlRowSt, 1), .Cells(WlRowSt + 1, WlColSt)).ClearContents()
            .Range(.Cells(1, WlColSt), .Cells(WlRowSt - 1, WlColSt)).ClearContents()
        End With
        ws3.Dispose()

        ProtectSheet(WlSheet)

        '■グラフシートの設定エリア行・結果エリアをクリア
        UnProtectSheet(GraphSheet)

        Dim ws4 As Worksheet = CType(MyBook.Sheets(GraphSheet), Worksheet)
        SetUsedRange(ws4, GrfRowTitle + 5, GrfColData + 1, rowEd, colDmy)
        ' Makes sure at least one column to the right of GrfColData takes part in the clear below.
        If colDmy < GrfColData + 1 Then colDmy = GrfColData + 1

        ' The row limit comes from D2: a value of 0 or less is replaced by 20 and written back,
        ' and anything below GrfRowTitle+4 is raised to it, for example GrfRowTitle 3 gives at
        ' least 7.
        Dim iRowMax As Integer = ws4.Cells(2, 4).Value

        If iRowMax <= 0 Then
            iRowMax = 20
            ws4.Cells(2, 4).Value = iRowMax
        End If

        If iRowMax < GrfRowTitle + 4 Then iRowMax = GrfRowTitle + 4

        If colDmy >= GrfColData + 1 Then
            ' Clear removes formats as well as values in the data columns, while the title column
            ' only loses its contents.
            ws4.Range(ws4.Cells(GrfRowTitle, GrfColData + 1), ws4.Cells(iRowMax, colDmy)).Clear()
        End If
        With ws4
            .Range(.Cells(GrfRowTitle, GrfColData), .Cells(GrfRowTitle + 4, GrfColData)).ClearContents()
        End With
        ws4.Dispose()

        ProtectSheet(GraphSheet)

        '■分析シートの表をクリア
        UnProtectSheet(AnlSheet)

        '■入力エリア-ComboBoxのクリア
        ResetComboBox(ComboBoxAnl)             'ComboBoxクリア

        Dim ws5 As Worksheet = CType(MyBook.Sheets(AnlSheet), Worksheet)
        SetUsedRange(ws5, AnlRowSt, 0, rowEd, colDmy)
        With ws5
            .Cells(2, 4).ClearContents()
            ' Only columns 1 to 32 of the first analysis row are cleared.
            .Range(.Cells(AnlRowSt, 1), .Cells(AnlRowSt, 32)).ClearContents()
        End With
        ws5.Dispose()

        ProtectSheet(AnlSheet)

        '■履歴シートの表をクリア
        UnProtectSheet(HistSheet)

        Dim ws6 As Worksheet = CType(MyBook.Sheets(HistSheet), Worksheet)
        SetUsedRange(ws6, HistRowSt, 0, rowEd, colDmy)
        If rowEd < HistRowSt Then rowEd = HistRowSt
        If colDmy < 30 Then colDmy = 30

        ' Resets the history count together with the header cells and the first history row.
        NumHist = 0
        With ws6
            .Cells(2, 2).ClearContents()
            .Cells(HistRowSt - 4, 4).ClearContents()
            .Cells(HistRowSt - 3, 4).ClearContents()
            .Range(.Cells(HistRowSt, 1), .Cells(HistRowSt, 30)).ClearContents()
        End With
        ws6.Dispose()

        ProtectSheet(HistSheet)

        '■データの初期化終了処理
        EndSpeedup()

        ' ★WBSの先頭セルを選択して状態を戻す
        With ws
            ' The sheet is activated and the task cell of the start row selected before the proxy
            ' is released.
            .Activate()
            .Cells(WbsRowSt, WbsTask).Select()
        End With
        ws.Dispose()

    End Sub

End Class
''' <summary>
''' Changes the indent of task cells in the WBS by one level, choosing the direction from the number
''' in the button's name.
''' </summary>
Class ButtonOfLevelUpDownEvent
    WithEvents MenuButton As System.Windows.Forms.Button             'メニューボタン
    ''' <summary>
    ''' Holds the same object as MenuButton, kept as a Control so IX can read its Name.
    ''' </summary>
    Private myCtrl As System.Windows.Forms.Control
    Friend WriteOnly Property Control As Windows.Forms.Control '対象のコントロール
        Set(ByVal value As Windows.Forms.Control)
            MenuButton = value
            myCtrl = value
        End Set
    End Property
    '----------------------------------------------------------------------------------------
    '   Buttonの名前からインデックスを取得
    '----------------------------------------------------------------------------------------
    Friend ReadOnly Property IX As Integer
        Get
            ' Removes every occurrence of "Button" from the name and reads what remains as a
            ' number, for example Button5 gives 5; a non-numeric remainder such as ButtonA gives
            ' 0.
            Dim str As String = myCtrl.Name
            str = Replace(str, "Button", "")
            Dim idx As Integer = 0

            If str <> "" Then
                If IsNumeric(str) = True Then
                    idx = CInt(str)
                End If
            End If

            Return idx
        End Get
    End Property
    '----------------------------------------------------------------------------------------
    '   メニューボタンイベント
    '----------------------------------------------------------------------------------------
    Private Sub MenuButton_Click(sender As Object, e As EventArgs) Handles MenuButton.Click

        If CheckIfCellEdited() Then Return

        ' Only indexes 5 and 6 act; any other button does nothing.
        Select Case IX
            Case 5
                LevelUp()
            Case 6
                LevelDown()
        End Select

    End Sub
    '----------------------------------------------------------------------------------------
    '   レベルアップ
    '----------------------------------------------------------------------------------------
    Private Sub LevelUp()   '-1
        StartSpeedup(0)

        UnProtectSheet(WbsSheet)

        ' TryCast yields Nothing when the selection is not a cell range, for example a shape.
        Dim rngSel As Range = TryCast(MyApp.Selection, Range)

        ' Column and Row give the top-left cell of the selection, so it must start in the task
        ' column below the WBS start row.
        If rngSel Is Nothing OrElse (rngSel.Column <> WbsTask Or rngSel.Row <= WbsRowSt) Then
            'タスクエリア以外はコントロールを戻す
        Else
            Dim iCnt As Integer = 0
            ' For Each walks the cells row by row, and the Mod test changes only the first cell of
            ' each group of StepNo cells, for example cells 1, 3 and 5 when StepNo is 2; with
            ' StepNo 1 the remainder is always 0 and no cell changes.
            For Each selCell As Range In rngSel
                iCnt += 1
                If iCnt Mod StepNo = 1 Then
                    With selCell
                        ' An indent of 1 is never lowered further, and cells at 0 stay as they
                        ' are.
                        If CInt(.IndentLevel) > 1 Then .IndentLevel = CInt(.IndentLevel) - 1
                    End With
                End If
            Next
        End If

        ' The null-conditional call covers the case where the selection was not a range.
        rngSel?.Dispose()

        ProtectSheet(WbsSheet)

        EndSpeedup()

    End Sub
    '----------------------------------------------------------------------------------------
    '   レベルダウン
    '----------------------------------------------------------------------------------------
    Private Sub LevelDown()   '+1
        StartSpeedup(0)

        UnProtectSheet(WbsSheet)

        Dim rngSel As Range = TryCast(MyApp.Selection, Range)

        If rngSel Is Nothing OrElse (rngSel.Column <> WbsTask Or rngSel.Row <= WbsRowSt) Then
            'タスクエリア以外はコントロールを戻す
        Else
            Dim iCnt As Integer = 0
            For Each selCell As Range In rngSel
                iCnt += 1
                If iCnt Mod StepNo = 1 Then
                    With selCell
                        ' The indent is kept at 15 or below.
                        If CInt(.IndentLevel) < 15 Then .IndentLevel = CInt(.IndentLevel) + 1
                    End With
                End If
            Next
        End If

        rngSel?.Dispose()

        ProtectSheet(WbsSheet)

        EndSpeedup()

    End Sub

End Class
''' <summary>
''' Removes the predecessor links and the actual-data date after the user confirms in a dialog.
''' </summary>
Class ButtonOfResetActualDataEvent
    WithEvents MenuButton As System.Windows.Forms.Button       'メニューボタン
    Friend WriteOnly Property Control As Windows.Forms.Control '対象のコントロール
        Set(ByVal value As Windows.Forms.Control)
            MenuButton = value
        End Set
    End Property
    '----------------------------------------------------------------------------------------
    '   メニューボタンイベント
    '----------------------------------------------------------------------------------------
    Private Sub MenuButton_Click(sender As Object, e As EventArgs) Handles MenuButton.Click
        If CheckIfCellEdited() Then Return

        ResetActualData()

    End Sub
    '----------------------------------------------------------------------------------------
    '   実績データのリセット
    '----------------------------------------------------------------------------------------
    Private Sub ResetActualData()
        StartSpeedup(0)

        Dim wsWbs As Worksheet = CType(MyBook.Sheets(WbsSheet), Worksheet)
        Dim wsEvm As Worksheet = CType(MyBook.Sheets(EvmSheet2), Worksheet)  '実績基準日取得のため

        ' Without a date in D2 of EVM sheet 2 no dialog appears and nothing changes, so a second
        ' click after a reset does nothing.
        If IsDate(wsEvm.Cells(2, 4).Value) = True Then
            Dim dtDateLast As Date = wsEvm.Cells(2, 4).Value
            Dim res As DialogResult
            ' The date is joined into the message by implicit string conversion, and the dialog
            ' offers Yes and No.
            res = MessageOut _
            (My.Resources.MsgEVMHandler_3_1 & dtDateLast & My.Resources.MsgEVMHandler_3_2 & vbCrLf _
            & My.Resources.MsgEVMHandler_3_3 & vbCrLf _
            & My.Resources.MsgEVMHandler_3_4 & vbCrLf & vbCrLf _
            & My.Resources.MsgEVMHandler_3_5, MessageBoxButtons.YesNo, "Confirm", MessageBoxIcon.Exclamation)

            ' Only on Yes are the two sheets unprotected, and the protect calls stay inside the
            ' same branch.
            If res = DialogResult.Yes Then
                UnProtectSheet(WbsSheet)
                UnProtectSheet(EvmSheet2)
                'WBS先行工程の削除
                With wsWbs
                    ' The predecessor column is cleared only from WbsRowSt to the current
                    ' WbsRowEd.
                    .Range(.Cells(WbsRowSt, WbsPreNo), .Cells(WbsRowEd, WbsPreNo)).ClearContents()
                End With
                'EVMの日付クリア
                With wsEvm
                    .Cells(2, 4).ClearContents()
                End With
                ProtectSheet(WbsSheet)
                ProtectSheet(EvmSheet2)
            End If
        End If

        ' Both proxies are released whether or not anything was cleared.
        wsWbs.Dispose()
        wsEvm.Dispose()

        EndSpeedup()
    End Sub

End Class
