' Runs a right-click menu over the task sheet WbsSheet, where each task fills a block of StepNo
' rows; its items insert, append or delete task blocks, copy the selection, and paste values.
' Insert and append take their source rows from Excel's copy marquee, which CheckCopiedRange
' resolves through the clipboard's registered "Link" format read by GetCopyAddress; when no copy
' is pending they use the selected rows instead. Row edits are staged in scratch rows below
' WbsRowMax and then copied into place. Once past their checks, the edits run between StartSpeedup
' and EndSpeedup with the sheet unprotected, and update the shared bounds WbsRowEd and WbsRowMax.
Option Explicit On

Imports System.Runtime.InteropServices
Imports System.Text
Imports NetOffice.ExcelApi
Imports NetOffice.ExcelApi.Enums

Friend Class ContextMenuForm
    ''' <summary>
    ''' Raw clipboard and global-memory calls, used by GetCopyAddress to read the "Link" format that
    ''' the NetOffice wrapper does not expose.
    ''' </summary>
    <DllImport("user32.dll", EntryPoint:="RegisterClipboardFormatW", ExactSpelling:=True, CharSet:=CharSet.Unicode, SetLastError:=True)>
    Friend Shared Function RegisterClipboardFormat(ByVal lpString As String) As UInteger
    End Function
    <DllImport("user32.dll", SetLastError:=True)>
    Private Shared Function OpenClipboard(ByVal hWndNewOwner As System.IntPtr) As Boolean
    End Function
    <DllImport("user32.dll", SetLastError:=True)>
    Private Shared Function CloseClipboard() As Boolean
    End Function
    <DllImport("user32.dll", SetLastError:=True)>
    Friend Shared Function EmptyClipboard() As Boolean
    End Function
    <DllImport("user32.dll", SetLastError:=True)>
    Private Shared Function GetClipboardData(ByVal uFormat As UInteger) As System.IntPtr
    End Function
    <DllImport("kernel32.dll", SetLastError:=True)>
    Private Shared Function GlobalLock(ByVal hMem As System.IntPtr) As System.IntPtr
    End Function
    <DllImport("kernel32.dll", SetLastError:=True)>
    Private Shared Function GlobalUnlock(ByVal hMem As System.IntPtr) As Boolean
    End Function
    <DllImport("kernel32.dll", SetLastError:=True)>
    Private Shared Function GlobalSize(ByVal hMem As System.IntPtr) As UIntPtr
    End Function
    ''' <summary>
    ''' Each menu handler runs its action and then closes and disposes the form, so a form instance
    ''' serves one menu choice only.
    ''' </summary>
    Private Sub CBMenuItem1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CBMenuItem1.Click
        Call InsertTask()
        Me.Close()
        Me.Dispose()
    End Sub
    Private Sub CBMenuItem2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CBMenuItem2.Click
        Call AddTask()
        Me.Close()
        Me.Dispose()
    End Sub
    Private Sub CBMenuItem3_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CBMenuItem3.Click
        Call DeleteTask()
        Me.Close()
        Me.Dispose()
    End Sub
    ''' <summary>
    ''' Copies only; the marquee it leaves sets CutCopyMode to xlCopy, which is the state
    ''' CheckCopiedRange needs before Insert and Add will use these rows as their source.
    ''' </summary>
    Private Sub CBMenuItem4_Click(ByVal sender As Object, ByVal e As EventArgs) Handles CBMenuItem4.Click
        Dim selectRange As Range

        selectRange = MyApp.Selection
        selectRange.Copy()
        selectRange.Dispose()
        Me.Close()
        Me.Dispose()
    End Sub
    Private Sub CBMenuItem5_Click(ByVal sender As Object, ByVal e As EventArgs) Handles CBMenuItem5.Click
        Call PasteData()
        Me.Close()
        Me.Dispose()
    End Sub
    ''' <summary>
    ''' Inserts empty task blocks above the selected task row i, sized by the copied rows or, with
    ''' no copy, by the selection. It builds them in scratch rows below WbsRowMax, inserts the rows,
    ''' and moves the scratch rows back.
    ''' </summary>
    Private Sub InsertTask()
        Dim selectRange As Range
        Dim wsWbs As Worksheet
        Dim rngTar As Range, rngSor As Range
        Dim tarSt As Integer, copRowSt As Integer, colEd As Integer, srcLim As Integer
        Dim dfRow As Integer
        Dim i As Integer
        Dim c As Integer
        Dim existsCpy As Boolean

        ' With no copy pending, CheckCopiedRange succeeds and leaves copRowSt at 0, which the
        ' branch below treats as "use the selection".
        If CheckCopiedRange(copRowSt, srcLim) = False Then
            Call MessageOut(My.Resources.TextRClickError_1, MessageBoxButtons.OK, "Confirm", MessageBoxIcon.Exclamation)
            MyApp.CutCopyMode = CType(0, XlCutCopyMode)
            Exit Sub
        End If
        selectRange = MyApp.Selection
        c = selectRange.Cells(1).Column
        i = selectRange.Cells(1).Row
        ' The two empty branches send a selection outside the task column or outside rows
        ' WbsRowSt+1..WbsRowEd straight to Exit_Sub, which only clears the copy mode.
        If c <> WbsTask Then
        ElseIf i <= WbsRowSt Or i > WbsRowEd Then
        Else
            existsCpy = True
            ' The selection is rounded up to whole blocks. With StepNo 2, i 10 and a last selected
            ' row of 12, dfRow is 3, so tarSt becomes 13 and four rows are copied.
            If copRowSt = 0 Then
                existsCpy = False
                tarSt = selectRange.Cells(selectRange.Count).Row
                If tarSt > WbsRowEd Then
                    GoTo Exit_Sub
                Else
                    dfRow = tarSt - i + 1
                    c = dfRow Mod StepNo
                    If c <> 0 Then
                        tarSt = tarSt + StepNo - c
                        dfRow = tarSt - i + 1
                    End If
                    If i > tarSt Then
                        GoTo Exit_Sub
                    Else
                        copRowSt = i
                        srcLim = tarSt
                    End If
                End If
            ElseIf (srcLim - copRowSt + 1) Mod StepNo <> 0 Then
                ' A copy is rounded up to whole blocks likewise.
                srcLim = srcLim + StepNo - (srcLim - copRowSt + 1) Mod StepNo
            End If
            ' An empty Gantt range (WbsGntEd below WbsGntSt) still copies through column WbsGntSt.
            colEd = WbsGntEd
            If colEd < WbsGntSt Then
                colEd = WbsGntSt
            End If

            Call StartSpeedup(0)
            Call UnProtectSheet(WbsSheet)
            Call DeleteProgress()
            wsWbs = MyBook.Sheets(WbsSheet)
            With wsWbs
                ' Staging the copy below WbsRowMax keeps the source intact while rows are inserted
                ' above it, and lets contents be cleared before the block goes into place.
                rngSor = .Range(.Cells(copRowSt, WbsTop), .Cells(srcLim, colEd))
                dfRow = srcLim - copRowSt + 1
                tarSt = WbsRowMax + 1
                srcLim = WbsRowMax + dfRow
                rngTar = .Range(.Cells(tarSt, WbsTop), .Cells(srcLim, colEd))
                Call CopyRangeTask(rngSor, rngTar)
                ' A copied source keeps the columns between WbsNo and WbsMemCol; a selection
                ' source is cleared from WbsTop through WbsPlnAct-1. Either way, the schedule
                ' columns from WbsSt on lose their values and fill.
                If existsCpy = True Then
                    .Range(.Cells(tarSt, WbsTop), .Cells(srcLim, WbsNo)).ClearContents()
                    .Range(.Cells(tarSt, WbsMemCol), .Cells(srcLim, WbsPlnAct - 1)).ClearContents()
                Else
                    .Range(.Cells(tarSt, WbsTop), .Cells(srcLim, WbsPlnAct - 1)).ClearContents()
                End If
                .Range(.Cells(tarSt, WbsSt), .Cells(srcLim, colEd)).ClearContents()
                .Range(.Cells(tarSt, WbsNo), .Cells(srcLim, colEd)).Interior.ColorIndex = XlColorIndex.xlColorIndexAutomatic
                .Range(.Cells(tarSt, WbsNo), .Cells(srcLim, colEd)).Interior.Pattern = XlPattern.xlPatternAutomatic
                ' Within each block, WbsPrg stays locked only on the first row, and WbsWl is
                ' unlocked on both rows. The loop writes row c+1, so it expects blocks of at least
                ' two rows.
                For c = tarSt To srcLim Step StepNo
                    .Cells(c, WbsWl).Locked = False
                    .Cells(c, WbsPrg).Locked = True
                    .Cells(c + 1, WbsWl).Locked = False
                    .Cells(c + 1, WbsPrg).Locked = False
                Next
                ' The insert at row i pushes the scratch rows down by dfRow, so their bounds move
                ' with them before they are copied back and deleted.
                tarSt = tarSt + dfRow
                srcLim = srcLim + dfRow
                .Range(.Rows(i), .Rows(i + dfRow - 1)).Insert()
                rngSor = .Range(.Cells(tarSt, WbsTop), .Cells(srcLim, colEd))
                rngTar = .Range(.Cells(i, WbsTop), .Cells(i + dfRow - 1, colEd))
                Call CopyRangeTask(rngSor, rngTar)
                rngTar.Dispose()
                .Range(.Rows(tarSt), .Rows(srcLim)).Delete()
                ' Update Rows Count
                rngSor = .UsedRange
                rngSor.Dispose()
                ' The new blocks sit inside the task list, so both bounds grow by exactly dfRow,
                ' and the new end is written to the RngNmWbsEd cell.
                WbsRowEd = WbsRowEd + dfRow
                .Range(RngNmWbsEd).Value = WbsRowEd
                WbsRowMax = WbsRowMax + dfRow
                .Cells(i, WbsTask).Select()
            End With
            Call ProtectSheet(WbsSheet)
            wsWbs.Dispose()
            Call EndSpeedup()
        End If
Exit_Sub:
        ' Setting CutCopyMode to 0 drops the marquee, so the same copy cannot feed a second
        ' insert.
        MyApp.CutCopyMode = CType(0, XlCutCopyMode)
        selectRange.Dispose()
    End Sub
    ''' <summary>
    ''' Returns the rows of an xlCopy marquee on WbsSheet through the ByRef arguments, or False when
    ''' the copy lies on another sheet or outside rows WbsRowSt+1..WbsRowEd. A cut, or no copy at
    ''' all, returns True with both rows 0.
    ''' </summary>
    Private Function CheckCopiedRange(ByRef copiedRowSt As Integer, ByRef copiedRowEd As Integer) As Boolean
        Dim copiedSheet As String
        Dim copiedRange As String
        Dim slicedRange() As String
        Dim addrSt As Integer
        Dim addrEd As Integer
        Dim rowAddr As String
        Dim cellRow As Integer
        Dim i As Integer

        copiedRowSt = 0
        copiedRowEd = 0
        ' A cut marquee is ignored, so its rows are never used as a template.
        If MyApp.CutCopyMode = XlCutCopyMode.xlCopy Then
            copiedSheet = ""
            copiedRange = ""
            Call GetCopyAddress(copiedSheet, copiedRange)
            ' An empty address covers a failed clipboard read, and a different sheet name rejects
            ' copies taken from other sheets.
            If copiedRange = "" Or copiedSheet <> WbsSheet Then
                Return False
            End If
            slicedRange = Split(copiedRange, ":")
            addrSt = LBound(slicedRange)
            addrEd = UBound(slicedRange)
            ' Each part looks like "R5C3" and the row is the digits between R and C. For
            ' "R5C3:R8C10" the rows are 5 to 8; a single cell "R5C3" spans one whole block, 5 to 5
            ' + StepNo - 1. Whole rows ("R5:R8") have no C part; whole columns ("C3") give row 0.
            For i = addrSt To addrEd
                rowAddr = slicedRange(i)
                rowAddr = Mid(rowAddr, 1, InStr(rowAddr & "C", "C") - 1)
                rowAddr = Mid(rowAddr, InStr(rowAddr, "R") + 1)
                cellRow = Val(rowAddr)
                If i = addrSt Then
                    copiedRowSt = cellRow
                    copiedRowEd = cellRow + StepNo - 1
                Else
                    copiedRowEd = cellRow
                End If
            Next i
            ' The row-0 result of a whole-column copy fails this check, since 0 is never above
            ' WbsRowSt when that bound is non-negative.
            If copiedRowSt <= WbsRowSt Or copiedRowEd > WbsRowEd Then
                Return False
            End If
        End If
        Return True
    End Function
    ''' <summary>
    ''' Reads the "Link" clipboard data as NUL-separated ANSI text. The second field, cut after its
    ''' last "]", is taken as the sheet name, and the third field is the address. Both outputs stay
    ''' empty when any step fails.
    ''' </summary>
    Private Sub GetCopyAddress(ByRef sheetName As String, ByRef copiedRange As String)
        sheetName = ""
        copiedRange = ""
        ' RegisterClipboardFormat returns the same id for the same name on each call and 0 on
        ' failure.
        Dim format As UInteger = RegisterClipboardFormat("Link")
        If (CInt(format) = 0) Then Exit Sub
        ' The Finally blocks release the lock and close the clipboard even if parsing throws, so
        ' the clipboard is not left held open.
        If (OpenClipboard(System.IntPtr.Zero) = True) Then
            Try
                Dim hData As System.IntPtr = GetClipboardData(format)
                Dim lpData As System.IntPtr
                If hData <> System.IntPtr.Zero Then
                    lpData = GlobalLock(hData)
                    If (lpData <> System.IntPtr.Zero) Then
                        Try
                            ' GlobalSize can exceed the text length; the trailing NULs only add
                            ' empty fields after the split.
                            Dim size As Integer = GlobalSize(hData).ToUInt32
                            Dim byte_data(size - 1) As Byte
                            Runtime.InteropServices.Marshal.Copy(lpData, byte_data, 0, size)
                            Dim str As String = System.Text.Encoding.Default.GetString(byte_data)
                            Dim strAry() As String
                            strAry = str.Split(Chr(0))
                            If strAry.Length >= 3 Then
                                sheetName = strAry(1)
                                sheetName = Mid(sheetName, InStrRev(sheetName, "]") + 1)
                                copiedRange = strAry(2)
                            End If
                        Finally
                            GlobalUnlock(hData)
                        End Try
                    End If
                End If
            Finally
                CloseClipboard()
            End Try
        End If
    End Sub
    ''' <summary>
    ''' Appends copies of the copied or selected task blocks after WbsRowMax and clears them into
    ''' new tasks. Unlike InsertTask, it accepts rows down to WbsRowMax, and the source rows stay
    ''' where they are.
    ''' </summary>
    Private Sub AddTask()
        Dim selectRange As Range
        Dim wsWbs As Worksheet
        Dim rngTar As Range, rngSor As Range
        Dim copRowEd As Integer, copRowSt As Integer
        Dim colEd As Integer, dfRow As Integer
        Dim c As Integer
        Dim existsCpy As Boolean

        ' Set to Nothing so that Exit_Sub can tell whether a selection was taken before disposing
        ' it.
        selectRange = Nothing
        ' copRowEd receives the copied end row; here a selection may reach WbsRowMax, past the limit
        ' InsertTask accepts.
        If CheckCopiedRange(copRowSt, copRowEd) = False Then
            Call MessageOut(My.Resources.TextRClickError_1, MessageBoxButtons.OK, "Confirm", MessageBoxIcon.Exclamation)
            GoTo Exit_Sub
        End If
        existsCpy = True
        ' With no copy, both the first and last selected rows must lie in WbsRowSt+1..WbsRowMax,
        ' and the first cell must be in the task column.
        If copRowSt = 0 Then
            existsCpy = False
            selectRange = MyApp.Selection
            c = selectRange.Cells(1).Column
            If c <> WbsTask Then
                GoTo Exit_Sub
            End If
            copRowSt = selectRange.Cells(1).Row
            If copRowSt <= WbsRowSt Or copRowSt > WbsRowMax Then
                GoTo Exit_Sub
            Else
                copRowEd = selectRange.Cells(selectRange.Count).Row
                If copRowEd > WbsRowMax Then
                    GoTo Exit_Sub
                End If
            End If
        End If
        ' The rows are rounded up to whole blocks: with StepNo 3, rows 7 to 10 give dfRow 4, so
        ' copRowEd becomes 12 and dfRow 6.
        dfRow = copRowEd - copRowSt + 1
        c = dfRow Mod StepNo
        If c <> 0 Then
            copRowEd = copRowEd + StepNo - c
            dfRow = copRowEd - copRowSt + 1
        End If
        If copRowSt > copRowEd Then
            GoTo Exit_Sub
        End If
        ' Here an empty Gantt range ends the copy at WbsGntSt - 1, whereas InsertTask and
        ' DeleteTask use WbsGntSt.
        colEd = WbsGntEd
        If colEd < WbsGntSt Then
            colEd = WbsGntSt - 1
        End If
        Call StartSpeedup(0)
        Call UnProtectSheet(WbsSheet)
        Call DeleteProgress()
        wsWbs = MyBook.Sheets(WbsSheet)
        With wsWbs
            rngSor = .Range(.Cells(copRowSt, WbsTop), .Cells(copRowEd, colEd))
            rngTar = .Range(.Cells(WbsRowMax + 1, WbsTop), .Cells(WbsRowMax + dfRow, colEd))
            Call CopyRangeTask(rngSor, rngTar)
            ' Update Rows Count
            rngSor = .UsedRange
            rngSor.Dispose()
            rngTar.Dispose()
            ' The clearing and fill reset use WbsGntEd directly rather than colEd.
            If existsCpy = True Then
                .Range(.Cells(WbsRowMax + 1, WbsTop), .Cells(WbsRowMax + dfRow, WbsNo)).ClearContents()
                .Range(.Cells(WbsRowMax + 1, WbsMemCol), .Cells(WbsRowMax + dfRow, WbsPlnAct - 1)).ClearContents()
                .Range(.Cells(WbsRowMax + 1, WbsSt), .Cells(WbsRowMax + dfRow, WbsGntEd)).ClearContents()
                With .Range(.Cells(WbsRowMax + 1, WbsNo), .Cells(WbsRowMax + dfRow, WbsGntEd))
                    .Interior.ColorIndex = XlColorIndex.xlColorIndexAutomatic
                    .Interior.Pattern = XlPattern.xlPatternAutomatic
                End With
            Else
                .Range(.Cells(WbsRowMax + 1, WbsTop), .Cells(WbsRowMax + dfRow, WbsPlnAct - 1)).ClearContents()
                .Range(.Cells(WbsRowMax + 1, WbsSt), .Cells(WbsRowMax + dfRow, WbsGntEd)).ClearContents()
                With .Range(.Cells(WbsRowMax + 1, WbsNo), .Cells(WbsRowMax + dfRow, WbsGntEd))
                    .Interior.ColorIndex = XlColorIndex.xlColorIndexAutomatic
                    .Interior.Pattern = XlPattern.xlPatternAutomatic
                End With
            End If
            WbsRowMax = WbsRowMax + dfRow
            ' Update Max End Row of Project List
            WbsRowEd = .Cells(WbsRowMax + 1, WbsTask).End(XlDirection.xlUp).Row + StepNo - 1
            .Range(RngNmWbsEd).Value = WbsRowEd
            .Cells(copRowSt, WbsTask).Select()
        End With
        Call ProtectSheet(WbsSheet)
        wsWbs.Dispose()
        Call EndSpeedup()
Exit_Sub:
        MyApp.CutCopyMode = CType(0, XlCutCopyMode)
        If selectRange IsNot Nothing Then
            selectRange.Dispose()
        End If
    End Sub
    ''' <summary>
    ''' Deletes the selected task blocks unless one is marked "Y" in WbsTop or has a positive WbsWl
    ''' on its last row. Blocks within the first two are cleared and re-indented instead of removed.
    ''' </summary>
    Private Sub DeleteTask()
        Dim selectRange As Range
        Dim wsWbs As Worksheet
        Dim wsEvm As Worksheet
        Dim rngTar As Range, rngSor As Range
        Dim tarSt As Integer, tarEd As Integer
        Dim colEd As Integer, srcEd As Integer, dfRow As Integer
        Dim dpRowSt As Integer, dpRowEd As Integer, deltRow As Integer
        Dim c As Integer
        Dim i As Integer
        Dim existsPrg As Boolean
        Dim existsAch As Boolean
        Dim hasPreTask As Boolean

        selectRange = MyApp.Selection
        c = selectRange.Cells(1).Column
        If c <> WbsTask Then
            GoTo Exit_Sub
        End If
        tarSt = selectRange.Cells(1).Row
        ' The selection may start at WbsRowSt itself, unlike in the insert check.
        If tarSt < WbsRowSt Then
            GoTo Exit_Sub
        End If
        tarEd = selectRange.Cells(selectRange.Count).Row
        ' Clamping to WbsRowMax before rounding keeps the range from reaching into empty rows by
        ' more than one partial block.
        If tarEd > WbsRowMax Then
            tarEd = WbsRowMax
        End If
        dfRow = tarEd - tarSt + 1
        c = dfRow Mod StepNo
        If c <> 0 Then
            tarEd = tarEd + StepNo - c
            dfRow = tarEd - tarSt + 1
        End If
        If tarSt > tarEd Then
            GoTo Exit_Sub
        End If
        colEd = WbsGntEd
        If colEd < WbsGntSt Then
            colEd = WbsGntSt
        End If
        deltRow = WbsRowEd - tarSt + 1
        If deltRow < 0 Then
            deltRow = 0
        End If
        Call StartSpeedup(0)
        Call UnProtectSheet(WbsSheet)
        dpRowSt = 0
        existsPrg = False
        existsAch = False
        hasPreTask = False
        wsWbs = MyBook.Sheets(WbsSheet)
        With wsWbs
            ' The scan stops at the first protected block. Any head blocks already cleared stay
            ' cleared, even though the message is then shown and nothing is deleted.
            For i = tarSt To tarEd Step StepNo
                srcEd = i + StepNo - 1
                If CStr(.Cells(i, WbsTop).Value) = "Y" Then
                    existsPrg = True
                    Exit For
                ElseIf CDbl(.Cells(srcEd, WbsWl).Value) > 0 Then
                    existsAch = True
                    Exit For
                ElseIf i <= WbsRowSt + StepNo Then
                    .Range(.Cells(i, WbsTop), .Cells(srcEd, WbsPlnAct - 1)).ClearContents()
                    .Range(.Cells(i, WbsPlnAct + 1), .Cells(srcEd, colEd)).ClearContents()
                    .Range(.Cells(i, WbsSeq), .Cells(srcEd, colEd)).Interior.ColorIndex = XlColorIndex.xlColorIndexAutomatic
                    If i = WbsRowSt Then
                        .Range(.Cells(i, WbsTask), .Cells(srcEd, WbsTask)).IndentLevel = 0
                    Else
                        .Range(.Cells(i, WbsTask), .Cells(srcEd, WbsTask)).IndentLevel = 1
                    End If
                Else
                    If CStr(.Cells(i, WbsPreNo).Value) <> "" Then
                        hasPreTask = True
                    End If
                    ' The removable blocks are gathered into one run, dpRowSt..dpRowEd, that the
                    ' code below deletes.
                    If dpRowSt = 0 Then
                        dpRowSt = i
                        dpRowEd = srcEd
                    Else
                        If i = dpRowEd + 1 Then
                            dpRowEd = srcEd
                        Else
                            Exit For
                        End If
                    End If
                End If
            Next i
            If existsPrg = True Or existsAch = True Then
                Call MessageOut(My.Resources.TextRClickError_2, MessageBoxButtons.OK, "Confirm", MessageBoxIcon.Exclamation)
            ElseIf dpRowSt <> 0 Then
                Call DeleteProgress()
                ' srcEd counts the rows below the run. With WbsRowMax 30 and a run of rows 11 to
                ' 14, rows 15 to 30 are staged at 31 to 46 and copied back starting at row 11.
                srcEd = WbsRowMax - dpRowEd
                If srcEd > 0 Then
                    rngSor = .Range(.Cells(dpRowEd + 1, WbsTop), .Cells(WbsRowMax, colEd))
                    rngTar = .Range(.Cells(WbsRowMax + 1, WbsTop), .Cells(WbsRowMax + srcEd, colEd))
                    Call CopyRangeTask(rngSor, rngTar)
                    rngSor = .Range(.Cells(dpRowSt, WbsTop), .Cells(dpRowSt + srcEd, colEd))
                    Call CopyRangeTask(rngTar, rngSor)
                    rngTar.Dispose()
                End If
                ' This deletes the now-duplicated tail of the list together with the scratch rows;
                ' in the example, rows 27 to 46.
                tarSt = WbsRowMax + 1 - (dpRowEd - dpRowSt + 1)
                tarEd = WbsRowMax + srcEd
                .Range(.Rows(tarSt), .Rows(tarEd)).Delete()
                rngSor = .UsedRange
                ' WbsRowMax becomes the last row of the used range; WbsRowEd is then recomputed
                ' from the last filled task cell.
                WbsRowMax = rngSor.Rows.Count + rngSor.Row - 1
                WbsRowEd = .Cells(WbsRowMax + 1, WbsTask).End(XlDirection.xlUp).Row + StepNo - 1   ' Update Max End Line of Project List
                .Range(RngNmWbsEd).Value = WbsRowEd
                rngSor.Dispose()
                ' When any deleted block had a WbsPreNo value, cell D2 of EvmSheet2 is cleared,
                ' with that sheet unprotected only for the write.
                If hasPreTask = True Then
                    Call UnProtectSheet(EvmSheet2)
                    wsEvm = MyBook.Sheets(EvmSheet2)
                    With wsEvm
                        .Cells(2, 4).ClearContents()
                    End With
                    wsEvm.Dispose()
                    Call ProtectSheet(EvmSheet2)
                End If
                .Cells(dpRowSt, WbsTask).Select()
            End If
        End With
        Call ProtectSheet(WbsSheet)
        wsWbs.Dispose()
        Call EndSpeedup()
Exit_Sub:
        MyApp.CutCopyMode = CType(0, XlCutCopyMode)
        selectRange.Dispose()
    End Sub
    ''' <summary>
    ''' Pastes only values, at the row and column of the selection's first cell but always on
    ''' WbsSheet. It does nothing when no copy or cut is pending.
    ''' </summary>
    Private Sub PasteData()
        Dim selectRange As Range
        Dim cpyRange As Range
        Dim rowSt As Integer
        Dim colSt As Integer

        selectRange = MyApp.Selection
        If MyApp.CutCopyMode = 0 Then
            selectRange.Dispose()
            Exit Sub
        End If
        rowSt = selectRange.Cells(1).Row
        colSt = selectRange.Cells(1).Column
        ' Only the top-left target cell is given; Excel's paste then covers as many cells as the
        ' copied range.
        cpyRange = MyBook.Sheets(WbsSheet).Cells(rowSt, colSt)
        cpyRange.PasteSpecial(XlPasteType.xlPasteValues)
        MyApp.CutCopyMode = CType(0, XlCutCopyMode)
        selectRange.Dispose()
    End Sub
End Class
