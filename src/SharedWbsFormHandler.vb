''' <summary>
''' Double-click handling on the WBS sheet: the calendar for the date cells and the resource plan
''' dialog for the member cells of a task. Holds the task and member data that ResPlanForm,
''' ResAddForm and ResEditForm read and change.
''' </summary>
Public Class SharedWbsFormHandler

    '-- The task being edited (read only in the dialogs)
    Friend Shared TaskWbs As String
    Friend Shared TaskName As String
    Friend Shared TaskSt As Date
    Friend Shared TaskEd As Date
    Friend Shared TaskWl As Double

    '-- Members of the task, 0-based, MembNo entries
    ' First (plan) row of the task block.
    Friend Shared MembRow As Integer
    Friend Shared MembNo As Integer
    Friend Shared MembNm As String()
    Friend Shared MembSt As Date()
    Friend Shared MembEd As Date()
    Friend Shared MembWl As Double()
    Friend Shared CurrentIndex As Integer = -1

    '-- Resource names of the base sheet, 0 to ResTotal - 1
    Friend Shared PrjMemName As String()

    ' The resource plan dialog while it is shown; ResEditForm reads its FormSel.
    Friend Shared FormResPlan As ResPlanForm

    ''' <summary>
    ''' Returns True when the double-click was handled here, so Excel does not start editing the
    ''' cell. Date cells: the status date (RngNmCnfDate) and the start/end of every task row; the
    ''' actual row of a parent task is computed and refused. Member cells (WbsMemCol to WbsPlnAct
    ''' - 1) of a task open the resource plan dialog.
    ''' </summary>
    Friend Shared Function WbsForm(ByVal Target As Microsoft.Office.Interop.Excel.Range) As Boolean
        Dim row As Integer = Target.Row
        Dim col As Integer = Target.Column
        Dim title As String = Nothing
        Dim handled As Boolean = False
        Dim ws As NetOffice.ExcelApi.Worksheet = CType(SharedCommonClass.MyBook.Sheets(SharedCommonClass.WbsSheet), NetOffice.ExcelApi.Worksheet)
        Dim cnf As NetOffice.ExcelApi.Range = ws.Range(SharedCommonClass.RngNmCnfDate)

        If row = cnf.Row And col = cnf.Column Then
            title = My.Resources.TextWBSFormHandler_1_1                         '基準日
        ElseIf row >= SharedCommonClass.WbsRowSt And row <= SharedCommonClass.WbsRowMax Then
            ' Each task takes StepNo rows: the plan row and then the actual row.
            Dim blockRow As Integer = SharedCommonClass.WbsRowSt + ((row - SharedCommonClass.WbsRowSt) \ SharedCommonClass.StepNo) * SharedCommonClass.StepNo
            Dim isPlan As Boolean = (row = blockRow)
            If col = SharedCommonClass.WbsSt Or col = SharedCommonClass.WbsEd Then
                If Not isPlan And IsParentTask(ws, blockRow) Then
                    ShowRefusal(1)
                    handled = True
                ElseIf blockRow = SharedCommonClass.WbsRowSt Then
                    title = If(col = SharedCommonClass.WbsSt, My.Resources.TextWBSFormHandler_1_6, My.Resources.TextWBSFormHandler_1_7)    'プロジェクト開始／終了
                ElseIf isPlan Then
                    title = If(col = SharedCommonClass.WbsSt, My.Resources.TextWBSFormHandler_1_2, My.Resources.TextWBSFormHandler_1_3)    '計画開始／終了
                Else
                    title = If(col = SharedCommonClass.WbsSt, My.Resources.TextWBSFormHandler_1_4, My.Resources.TextWBSFormHandler_1_5)    '実績開始／終了
                End If
            ElseIf col >= SharedCommonClass.WbsMemCol And col < SharedCommonClass.WbsPlnAct Then
                ShowResPlan(ws, blockRow)
                handled = True
            End If
        End If

        If title IsNot Nothing Then
            ' The calendar keeps the range after this returns, so it gets a sheet object of its own.
            Dim calSheet As NetOffice.ExcelApi.Worksheet = CType(SharedCommonClass.MyBook.Sheets(SharedCommonClass.WbsSheet), NetOffice.ExcelApi.Worksheet)
            SharedCommonClass.ShowCalendarFromRange2(calSheet.Cells(row, col), Cursor.Position.X + 10, Cursor.Position.Y + 10, title)
            handled = True
        End If

        cnf.Dispose()
        ws.Dispose()
        Return handled
    End Function

    ' The first block (the project) is always a parent; other parents are marked "Y" by Set WBS.
    Private Shared Function IsParentTask(ByVal ws As NetOffice.ExcelApi.Worksheet, ByVal blockRow As Integer) As Boolean
        If blockRow = SharedCommonClass.WbsRowSt Then Return True
        Return CStr(ws.Cells(blockRow, SharedCommonClass.WbsTop).Value) = "Y"
    End Function

    ''' <summary>
    ''' Refusal messages: 1 parent task (its values are computed), 2 no task name, 3 no planned
    ''' start or end, 4 no resources on the base sheet.
    ''' </summary>
    Private Shared Sub ShowRefusal(ByVal kind As Integer)
        Dim msg As String
        Select Case kind
            Case 1
                msg = My.Resources.MsgWBSFormHandler_1_1 & vbNewLine & My.Resources.MsgWBSFormHandler_1_2
            Case 2
                msg = My.Resources.MsgWBSFormHandler_2_1 & vbNewLine & My.Resources.MsgWBSFormHandler_2_2
            Case 3
                msg = My.Resources.MsgWBSFormHandler_3_1 & vbNewLine & My.Resources.MsgWBSFormHandler_3_2
            Case Else
                msg = My.Resources.MsgWBSFormHandler_4_1 & vbNewLine & My.Resources.MsgWBSFormHandler_4_2
        End Select
        SharedCommonClass.MessageOut(msg, MessageBoxButtons.OK, "Confirm", MessageBoxIcon.Exclamation)
    End Sub

    ''' <summary>
    ''' Reads the task and its members from the block starting at blockRow and the resource list
    ''' from the base sheet, then shows ResPlanForm modally; its OK writes the members back.
    ''' </summary>
    Private Shared Sub ShowResPlan(ByVal ws As NetOffice.ExcelApi.Worksheet, ByVal blockRow As Integer)
        Dim i As Integer
        Dim c As Integer
        Dim v As Object

        With ws
            If IsParentTask(ws, blockRow) Then
                ShowRefusal(1)
                Exit Sub
            End If
            If Trim(CStr(.Cells(blockRow, SharedCommonClass.WbsTask).Value)) = "" Then
                ShowRefusal(2)
                Exit Sub
            End If
            If Not IsDate(.Cells(blockRow, SharedCommonClass.WbsSt).Value) Or Not IsDate(.Cells(blockRow, SharedCommonClass.WbsEd).Value) Then
                ShowRefusal(3)
                Exit Sub
            End If

            Dim wsBase As NetOffice.ExcelApi.Worksheet = CType(SharedCommonClass.MyBook.Sheets(SharedCommonClass.BaseSheet), NetOffice.ExcelApi.Worksheet)
            SharedCommonClass.ResTotal = CInt(ToDouble(wsBase.Range(SharedCommonClass.RngNmResNo).Value))     '資源の数
            If SharedCommonClass.ResTotal <= 0 Then
                wsBase.Dispose()
                ShowRefusal(4)
                Exit Sub
            End If
            ReDim PrjMemName(SharedCommonClass.ResTotal - 1)
            For i = 0 To SharedCommonClass.ResTotal - 1
                PrjMemName(i) = Trim(CStr(wsBase.Cells(SharedCommonClass.ResRowSt + i, 3).Value))
            Next
            wsBase.Dispose()

            '-- Task
            MembRow = blockRow
            TaskWbs = CStr(.Cells(blockRow, SharedCommonClass.WbsNo).Value)
            TaskName = Trim(CStr(.Cells(blockRow, SharedCommonClass.WbsTask).Value))
            TaskSt = CDate(.Cells(blockRow, SharedCommonClass.WbsSt).Value)
            TaskEd = CDate(.Cells(blockRow, SharedCommonClass.WbsEd).Value)
            TaskWl = ToDouble(.Cells(blockRow, SharedCommonClass.WbsWl).Value)

            '-- Members: name, start, end, workload every 4 columns after WbsMemCol. The count
            '   cannot exceed the member blocks on the sheet.
            MembNo = CInt(ToDouble(.Cells(blockRow, SharedCommonClass.WbsMemCol).Value))
            Dim blocks As Integer = CInt(ToDouble(.Range(SharedCommonClass.RngNmMemNo).Value))
            If MembNo > blocks Then MembNo = blocks
            If MembNo < 0 Then MembNo = 0
            ReDim MembNm(MembNo - 1)
            ReDim MembSt(MembNo - 1)
            ReDim MembEd(MembNo - 1)
            ReDim MembWl(MembNo - 1)
            For i = 0 To MembNo - 1
                c = SharedCommonClass.WbsMemCol + 4 * i + 1
                MembNm(i) = Trim(CStr(.Cells(blockRow, c).Value))
                v = .Cells(blockRow, c + 1).Value
                MembSt(i) = If(IsDate(v), CDate(v), TaskSt)
                v = .Cells(blockRow, c + 2).Value
                MembEd(i) = If(IsDate(v), CDate(v), TaskEd)
                MembWl(i) = ToDouble(.Cells(blockRow, c + 3).Value)
            Next
        End With
        CurrentIndex = -1

        ' The dialog writes the members, and may insert or delete member columns, on OK.
        SharedCommonClass.UnProtectSheet(SharedCommonClass.WbsSheet)
        FormResPlan = New ResPlanForm()
        FormResPlan.ShowDialog()
        FormResPlan.Dispose()
        FormResPlan = Nothing
        SharedCommonClass.ProtectSheet(SharedCommonClass.WbsSheet)
    End Sub

    ' Empty or non-numeric cells count as 0.
    Private Shared Function ToDouble(ByVal v As Object) As Double
        If v Is Nothing OrElse Not IsNumeric(v) Then Return 0
        Return CDbl(v)
    End Function

End Class
