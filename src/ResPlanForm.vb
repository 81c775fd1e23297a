' Dialog for planning the people assigned to one WBS task, working on member arrays held in
' SharedWbsFormHandler (MembNm, MembSt, MembEd, MembWl, with MembNo as the count) and writing them
' back to the WBS worksheet. Load and DrawMemList show the task read-only and list the members,
' and the Add, Change and Delete buttons edit the shared arrays through child dialogs or directly,
' redrawing the list where needed. OK checks that the member workloads add up to the task
' workload, widens the sheet with AddMembers when more member column blocks are needed, and
' rewrites the task's member cells. It then pulls the task dates to the members' earliest start
' and latest end and drops surplus member blocks. AddMembers also moves the shared column indexes
' (WbsSt, WbsEd, WbsWl…), so any code reading them must run after it.
Option Explicit On
Option Strict On

Imports NetOffice
Imports NetOffice.ExcelApi.Tools
Imports NetOffice.ExcelApi

Friend Class ResPlanForm

    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Read-only view of myFormSel, the list position most recently set by the Change or Delete
    ''' buttons.
    ''' </summary>
    Friend ReadOnly Property FormSel() As Integer
        Get

            Return myFormSel

        End Get
    End Property

    ''' <summary>
    ''' Friend as well as exposed by FormSel, so other code in the assembly can read it directly; it
    ''' holds a zero-based index into the member arrays, matching the list row order that
    ''' DrawMemList builds.
    ''' </summary>
    Friend myFormSel As Integer


    ''' <summary>
    ''' Created fresh for each selected row in CmdBtnChange_Click and disposed after its modal
    ''' display.
    ''' </summary>
    Private FormResEdit As ResEditForm
    ''' <summary>
    ''' Created fresh on each Add click and disposed after its modal display.
    ''' </summary>
    Private FormResAdd As ResAddForm

    ''' <summary>
    ''' Fills the read-only task header from SharedWbsFormHandler and then draws the member list.
    ''' </summary>
    Private Sub ResPlanForm_Load(ByVal _
            sender As System.Object, ByVal _
            e As System.EventArgs) Handles MyBase.Load


        Dim strSDate As String
        Dim strEDate As String

        '-- Make TextBoxes Uneditable  -----------------------------------------------
        TxtBoxWBSNO.Text = SharedWbsFormHandler.TaskWbs
        TxtBoxTASK.Text = SharedWbsFormHandler.TaskName
        If SharedInitializationClass.CultureLang = SharedInitializationClass.Lang_ja Then
            ' Japanese culture gets a fixed yyyy/MM/dd pattern; other cultures use the current
            ' short-date pattern "d".
            strSDate = SharedWbsFormHandler.TaskSt.ToString("yyyy/MM/dd")
            strEDate = SharedWbsFormHandler.TaskEd.ToString("yyyy/MM/dd")
        Else
            strSDate = SharedWbsFormHandler.TaskSt.ToString("d")
            strEDate = SharedWbsFormHandler.TaskEd.ToString("d")
        End If
        TxtBoxSTART.Text = strSDate
        TxtBoxEND.Text = strEDate
        ' "#,0.0" groups thousands and keeps one decimal, e.g. 1234.56 shows as "1,234.6"; the
        ' member list uses the same format.
        TxtBoxWL.Text = SharedWbsFormHandler.TaskWl.ToString("#,0.0")

        TxtBoxWBSNO.Enabled = False
        TxtBoxTASK.Enabled = False
        TxtBoxSTART.Enabled = False
        TxtBoxEND.Enabled = False
        TxtBoxWL.Enabled = False

        TxtBoxWL.Enabled = False

        TxtBoxWBSNO.TextAlign = HorizontalAlignment.Left
        TxtBoxTASK.TextAlign = HorizontalAlignment.Left

        TxtBoxSTART.TextAlign = HorizontalAlignment.Center
        TxtBoxEND.TextAlign = HorizontalAlignment.Center
        TxtBoxWL.TextAlign = HorizontalAlignment.Center

        ' Resetting to -1 means the first DrawMemList call selects no row.
        SharedWbsFormHandler.CurrentIndex = -1

        DrawMemList()

    End Sub

    ''' <summary>
    ''' Rebuilds the ListView from scratch from the shared member arrays, so it can be called after
    ''' any change to them; row i shows member i (zero-based) with name, start, end and workload.
    ''' </summary>
    Private Sub DrawMemList()

        Dim myRow As Integer

        With LstBoxRes

            '-- Clear List box
            .Items.Clear()
            .Columns.Clear()

            '-- Define List Box
            .View = View.Details
            .LabelEdit = False
            .HideSelection = False
            .AllowColumnReorder = False
            .FullRowSelect = True
            .GridLines = True

            '-- Give focus to Listview
            .Select()

            '-- set column header
            .Columns.Add(My.Resources.TextResPlanForm_1, 155, HorizontalAlignment.Left)
            .Columns.Add(My.Resources.TextResPlanForm_2, 90, HorizontalAlignment.Center)
            .Columns.Add(My.Resources.TextResPlanForm_3, 90, HorizontalAlignment.Center)
            .Columns.Add(My.Resources.TextResPlanForm_4, 60, HorizontalAlignment.Right)

            '-- Draw member list
            For myRow = 1 To SharedWbsFormHandler.MembNo

                ' Rows are added in array order, so a ListView item's Index equals its position in
                ' the Memb* arrays, which Change and Delete rely on.
                .Items.Add(SharedWbsFormHandler.MembNm(myRow - 1), myRow - 1)

                If SharedInitializationClass.CultureLang = SharedInitializationClass.Lang_ja Then
                    .Items(myRow - 1).SubItems.Add(SharedWbsFormHandler.MembSt(myRow - 1).ToString("yyyy/MM/dd"))
                    .Items(myRow - 1).SubItems.Add(SharedWbsFormHandler.MembEd(myRow - 1).ToString("yyyy/MM/dd"))
                Else
                    .Items(myRow - 1).SubItems.Add(SharedWbsFormHandler.MembSt(myRow - 1).ToString("d"))
                    .Items(myRow - 1).SubItems.Add(SharedWbsFormHandler.MembEd(myRow - 1).ToString("d"))
                End If
                .Items(myRow - 1).SubItems.Add(SharedWbsFormHandler.MembWl(myRow - 1).ToString("#,0.0"))

            Next

            ' Multi-select lets Change edit several members in turn and Delete remove several at
            ' once.
            .MultiSelect = True

            '-- Select Current Member
            If SharedWbsFormHandler.CurrentIndex >= 0 Then .Items(SharedWbsFormHandler.CurrentIndex).Selected = True

        End With

    End Sub

    Private Sub CmdBtnCancel_Click(ByVal _
            sender As System.Object, ByVal _
            e As System.EventArgs) Handles CmdBtnCancel.Click

        Me.Close()

    End Sub

    ''' <summary>
    ''' Validates the plan, then writes it to the task's row on the WBS sheet; on a workload
    ''' mismatch it shows a message and leaves the sheet and form untouched.
    ''' </summary>
    Private Sub CmdBtnOK_Click(ByVal _
            sender As System.Object, ByVal _
            e As System.EventArgs) Handles CmdBtnOK.Click

        Dim MySheet As NetOffice.ExcelApi.Worksheet
        Dim maxMem As Integer
        Dim myCol As Integer
        Dim myRow As Integer
        Dim totalMem As Integer
        Dim oldMem As Integer
        Dim MemSt As Date
        Dim MemEd As Date
        Dim Tempd As Date
        Dim oldWl As Double
        Dim totalWl As Double
        Dim myVarst As Boolean
        Dim myVaried As Boolean

        MySheet = CType(SharedCommonClass.MyBook.Sheets(SharedCommonClass.WbsSheet), NetOffice.ExcelApi.Worksheet)

        With MySheet

            oldWl = CType(.Cells(SharedWbsFormHandler.MembRow, SharedCommonClass.WbsWl).Value, Double)
            ' With no members, totalWl stays equal to oldWl, so the workload check passes and the
            ' member cells are cleared below.
            totalWl = oldWl

            ' Number of member column blocks currently laid out on the sheet, read from the named
            ' range before any columns are inserted.
            oldMem = CType(.Range(SharedCommonClass.RngNmMemNo).Value, Integer)

            '-- Get Latest Date
            If SharedWbsFormHandler.MembNo > 0 Then

                ' Seeds the range with member 0 and then widens it to the earliest start and
                ' latest end over all members, while summing their workloads.
                MemSt = SharedWbsFormHandler.MembSt(0)
                MemEd = SharedWbsFormHandler.MembEd(0)

                '-- Get Current Wl
                totalWl = 0
                For myRow = 1 To SharedWbsFormHandler.MembNo
                    Tempd = SharedWbsFormHandler.MembSt(myRow - 1)
                    If Tempd < MemSt Then MemSt = Tempd
                    Tempd = SharedWbsFormHandler.MembEd(myRow - 1)
                    If Tempd > MemEd Then MemEd = Tempd
                    totalWl = totalWl + SharedWbsFormHandler.MembWl(myRow - 1)
                Next

            End If

            '-- Check work force if entered wh is over than basic
            '-- schedule (to 6 decimals: a sum of decimal fractions is rarely exact in binary)
            If Math.Round(totalWl - oldWl, 6) <> 0 Then
                ' Example: members of 0.1 and 0.2 sum to 0.30000000000000004 against a task of
                ' 0.3; the difference rounds to 0 at six places, so it passes.
                SharedCommonClass.MessageOut(My.Resources.MsgResPlanForm_1, _
                        MessageBoxButtons.OK, "Confirm", _
                        MessageBoxIcon.Exclamation)
                MySheet.Dispose()
                Exit Sub
            End If

            '-- Check current number of members
            '-- If increased, insert coulmns
            If SharedWbsFormHandler.MembNo > oldMem Then
                ' Must run before WbsSt/WbsEd are used below, because inserting columns shifts
                ' those shared indexes.
                Call AddMembers(oldMem, SharedWbsFormHandler.MembNo)
            End If

            '-- reassign Meber holder for monthly Budget
            totalMem = CType(.Range(SharedCommonClass.RngNmMemNo).Value, Integer)

            '-- Reset entire members data
            For myRow = 1 To totalMem
                ' Member k's block starts at WbsMemCol + 4k − 3, e.g. with WbsMemCol = 10 member 1
                ' spans 11–14 and member 2 spans 15–18; WbsMemCol itself holds the member count.
                myCol = SharedCommonClass.WbsMemCol + 4 * myRow - 3
                ' Clears every block on both the task row and the row below, so members removed in
                ' this dialog leave no stale values.
                .Range(.Cells(SharedWbsFormHandler.MembRow, myCol), .Cells(SharedWbsFormHandler.MembRow + 1, myCol + 3)).ClearContents()
            Next

            '-- Check if Current Member is 0
            If SharedWbsFormHandler.MembNo <= 0 Then
                ' No members: the count cell and the cell below it are emptied as well.
                .Range( _
                        .Cells(SharedWbsFormHandler.MembRow, SharedCommonClass.WbsMemCol), _
                        .Cells(SharedWbsFormHandler.MembRow + 1, SharedCommonClass.WbsMemCol)).ClearContents()
            Else

                .Cells(SharedWbsFormHandler.MembRow, SharedCommonClass.WbsMemCol).Value = SharedWbsFormHandler.MembNo

                For myRow = 1 To SharedWbsFormHandler.MembNo

                    myCol = SharedCommonClass.WbsMemCol + 4 * myRow - 3
                    ' Each block is written as name, start, end, workload in consecutive columns,
                    ' on the task row only.
                    .Cells(SharedWbsFormHandler.MembRow, myCol).Value = SharedWbsFormHandler.MembNm(myRow - 1)
                    myCol = myCol + 1
                    .Cells(SharedWbsFormHandler.MembRow, myCol).Value = SharedWbsFormHandler.MembSt(myRow - 1)
                    myCol = myCol + 1
                    .Cells(SharedWbsFormHandler.MembRow, myCol).Value = SharedWbsFormHandler.MembEd(myRow - 1)
                    myCol = myCol + 1
                    .Cells(SharedWbsFormHandler.MembRow, myCol).Value = SharedWbsFormHandler.MembWl(myRow - 1)

                Next

                ' Compares the task's stored dates with the members' range; if either differs, the
                ' user is told and the task dates are overwritten with the member range.
                myVarst = CType(.Cells(SharedWbsFormHandler.MembRow, SharedCommonClass.WbsSt).Value, Date) <> _
                        MemSt
                myVaried = (myVarst Or _
                        CType(.Cells(SharedWbsFormHandler.MembRow, SharedCommonClass.WbsEd).Value, Date) <> _
                        MemEd)
                If myVaried Then
                    SharedCommonClass.MessageOut(My.Resources.MsgResPlanForm_2, _
                            MessageBoxButtons.OK, "Confirm", _
                            MessageBoxIcon.Exclamation)
                    .Cells(SharedWbsFormHandler.MembRow, SharedCommonClass.WbsSt).Value = MemSt
                    .Cells(SharedWbsFormHandler.MembRow, SharedCommonClass.WbsEd).Value = MemEd
                End If

            End If

            .Cells(SharedWbsFormHandler.MembRow, SharedCommonClass.WbsMemCol).Select()

        End With
        ' The form closes before the column cleanup below; MySheet stays in use until it is
        ' disposed at the end.
        Me.Close()

        ' Only checked when 2 or more members remain and the sheet has more blocks than this task
        ' now uses.
        If SharedWbsFormHandler.MembNo > 1 And SharedWbsFormHandler.MembNo < totalMem Then

            maxMem = SharedWbsFormHandler.MembNo

            For myRow = SharedCommonClass.WbsRowSt To SharedCommonClass.WbsRowEd Step SharedCommonClass.StepNo
                ' myCol is reused here to hold each task row's member count from WbsMemCol, so
                ' maxMem becomes the largest count any task still needs.
                myCol = CType(MySheet.Cells(myRow, SharedCommonClass.WbsMemCol).Value, Integer)
                If myCol > maxMem Then maxMem = myCol
            Next

            ' Removes only the blocks that no task row uses.
            If maxMem < totalMem Then SharedCommonClass.DeleteMembers(totalMem - maxMem)

        End If

        MySheet.Dispose()

    End Sub

    ''' <summary>
    ''' Inserts 4-column blocks for members curMem+1 to totalMem after the last existing block,
    ''' copying the first member's block as a template, then updates the member count and the shared
    ''' column indexes that follow the blocks.
    ''' </summary>
    Private Sub AddMembers(ByVal curMem As Integer, ByVal totalMem As Integer)

        Dim MySheet As NetOffice.ExcelApi.Worksheet
        Dim SrcRange As NetOffice.ExcelApi.Range
        Dim DstRange As NetOffice.ExcelApi.Range
        Dim ColWidth(3) As Double
        Dim N As Integer
        Dim LastCol As Integer
        Dim MemCol As Integer
        Dim myCol As Integer

        MySheet = CType(SharedCommonClass.MyBook.Sheets(SharedCommonClass.WbsSheet), NetOffice.ExcelApi.Worksheet)

        With MySheet

            For N = 1 To 3
                ' Expands column outline levels 1 to 3 so the grouped columns are visible while
                ' columns are inserted and copied.
                .Outline.ShowLevels(Nothing, N)
            Next

            '-- Save row data
            For N = 0 To 3
                ' Widths of the first member's four columns, applied to every new block.
                ColWidth(N) = CType(.Columns(SharedCommonClass.WbsM1Name + N).ColumnWidth(), Double)
            Next

            ' Template: the first member's block from three rows above WbsRowSt (header rows) down
            ' to WbsRowMax.
            SrcRange = .Range( _
                    .Cells(SharedCommonClass.WbsRowSt - 3, SharedCommonClass.WbsM1Name), _
                    .Cells(SharedCommonClass.WbsRowMax, SharedCommonClass.WbsM1Wl))

            ' Example: WbsMemCol = 10, curMem = 2, totalMem = 3 gives LastCol = 4 and MemCol = 18,
            ' the last column of member 2; columns 19–22 are inserted.
            LastCol = 4 * (totalMem - curMem)
            MemCol = SharedCommonClass.WbsMemCol + 4 * curMem

            .Range( _
                    .Columns(MemCol + 1), _
                    .Columns(MemCol + LastCol)).Insert()

            ' The old grouping around the insert point is removed, and the last existing member's
            ' start, end and workload columns (16–18 in the example) are grouped again, leaving
            ' its name column outside the group.
            .Range( _
            .Columns(MemCol - 2), _
            .Columns(MemCol + LastCol)).Ungroup()

            .Range( _
            .Columns(MemCol - 2), _
            .Columns(MemCol)).Group()

            DstRange = Nothing

            ' N = 1, 5, 9, … steps through the new blocks; each is formatted from the template,
            ' has its data rows cleared while keeping the copied header rows, gets a numbered
            ' title, and has its last three columns grouped.
            For N = 1 To LastCol Step 4
                For myCol = 0 To 3
                    .Columns(MemCol + N + myCol).ColumnWidth = ColWidth(myCol)
                Next
                DstRange = .Range(.Cells(SharedCommonClass.WbsRowSt - 3, MemCol + N), .Cells(SharedCommonClass.WbsRowMax, MemCol + N + 3))
                Call SharedCommonClass.CopyRangeTask(SrcRange, DstRange)
                DstRange = .Range(.Cells(SharedCommonClass.WbsRowSt, MemCol + N), .Cells(SharedCommonClass.WbsRowMax, MemCol + N + 3))
                DstRange.ClearContents()
                ' Fix(N / 4) is the zero-based block offset: N = 1 gives 0, so the title number is
                ' curMem + 1; N = 5 gives 1, so it is curMem + 2.
                .Cells(SharedCommonClass.WbsRowSt - 3, MemCol + N).Value = _
                        My.Resources.TitleSht2_F4_1 & CStr(curMem + Fix(N / 4) + 1)
                .Range(.Columns(MemCol + N + 1), .Columns(MemCol + N + 3)).Group()
            Next

            SrcRange.Dispose()
            DstRange.Dispose()

            ' Collapses columns to outline level 1, which hides each block's grouped columns and
            ' leaves the name columns showing.
            .Outline.ShowLevels(Nothing, 1)
            .Range(SharedCommonClass.RngNmMemNo).Value = totalMem
            ' The per-task columns sit directly after the last member block, so their indexes are
            ' rebuilt from the new block count: plan/actual, start, end, workload, progress, then
            ' the Gantt start.
            MemCol = SharedCommonClass.WbsMemCol + 4 * totalMem
            SharedCommonClass.WbsPlnAct = MemCol + 1
            SharedCommonClass.WbsSt = SharedCommonClass.WbsPlnAct + 1
            SharedCommonClass.WbsEd = SharedCommonClass.WbsSt + 1
            SharedCommonClass.WbsWl = SharedCommonClass.WbsEd + 1
            SharedCommonClass.WbsPrg = SharedCommonClass.WbsWl + 1
            SharedCommonClass.WbsGntSt = SharedCommonClass.WbsPrg + 1
            ' The Gantt end moves right by the inserted column count; if that lands before the
            ' Gantt start, it is set to one column before it.
            SharedCommonClass.WbsGntEd = SharedCommonClass.WbsGntEd + LastCol
            If SharedCommonClass.WbsGntEd < SharedCommonClass.WbsGntSt Then SharedCommonClass.WbsGntEd = SharedCommonClass.WbsGntSt - 1


        End With

        MySheet.Dispose()

    End Sub

    ''' <summary>
    ''' Opens the add dialog modally beside this form, then redraws the list from the shared arrays.
    ''' </summary>
    Private Sub CmdBtnAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdBtnAdd.Click
        '-- Display List Child Form --
        FormResAdd = New ResAddForm()
        With FormResAdd
            '-- Put Formが表示される位置を指定する --
            .StartPosition = FormStartPosition.Manual
            .Left = Me.Left + 100
            .Top = Me.Top
            .ShowDialog()
        End With
        FormResAdd.Dispose()

        DrawMemList()

    End Sub

    ''' <summary>
    ''' Opens the edit dialog once for each selected row in turn, setting myFormSel to that row's
    ''' index first; the list is redrawn only after the last dialog closes.
    ''' </summary>
    Private Sub CmdBtnChange_Click(ByVal _
            sender As System.Object, ByVal _
            e As System.EventArgs) Handles CmdBtnChange.Click

        Dim myCount As Integer
        Dim myRow As Integer
        Dim myIndex As Integer

        '-- Get Selected total
        With LstBoxRes
            myCount = .SelectedItems.Count()
        End With
        If myCount = 0 Then Exit Sub

        '-- Get Index in SelectedItems
        With LstBoxRes
            For myRow = 1 To myCount
                '-- Get Ungrouped Capex Index
                myIndex = .SelectedItems(myRow - 1).Index
                '-- Get Index in the Main Form List
                myFormSel = myIndex
                '-- Display Edit Form --
                FormResEdit = New ResEditForm()
                With FormResEdit
                    '-- Put Formが表示される位置を指定する --
                    .StartPosition = FormStartPosition.Manual
                    .Left = Me.Left + 10
                    .Top = Me.Top
                    .ShowDialog()
                End With
                FormResEdit.Dispose()
            Next
        End With
        DrawMemList()

    End Sub

    ''' <summary>
    ''' Removes the selected members from the list and the shared arrays, working from the highest
    ''' selected index down so that lower indexes stay valid after each removal.
    ''' </summary>
    Private Sub CmdBtnDelete_Click(ByVal _
            sender As System.Object, ByVal _
            e As System.EventArgs) Handles CmdBtnDelete.Click

        Dim myCount As Integer
        Dim myRow As Integer
        Dim curMembRow As Integer

        '-- Get Selected total
        With LstBoxRes
            myCount = .SelectedItems.Count()
        End With
        If myCount = 0 Then Exit Sub

        '-- Get Index in SelectedItems
        With LstBoxRes
            For curMembRow = 1 To myCount
                '-- Get Ungrouped Capex Index
                myFormSel = .SelectedItems(myCount - curMembRow).Index
                '-- Remove index from the list
                .Items.RemoveAt(myFormSel)
                '-- Reduce member number
                SharedWbsFormHandler.MembNo = SharedWbsFormHandler.MembNo - 1
                ' Once the count reaches 0, the method returns before shifting or resizing the
                ' arrays.
                If SharedWbsFormHandler.MembNo <= 0 Then Exit Sub
                '-- Re-number members and budget number
                For myRow = myFormSel To SharedWbsFormHandler.MembNo - 1
                    SharedWbsFormHandler.MembNm(myRow) = SharedWbsFormHandler.MembNm(myRow + 1)
                    SharedWbsFormHandler.MembSt(myRow) = SharedWbsFormHandler.MembSt(myRow + 1)
                    SharedWbsFormHandler.MembEd(myRow) = SharedWbsFormHandler.MembEd(myRow + 1)
                    SharedWbsFormHandler.MembWl(myRow) = SharedWbsFormHandler.MembWl(myRow + 1)
                Next
                ReDim Preserve SharedWbsFormHandler.MembNm(0 To SharedWbsFormHandler.MembNo - 1)
                ReDim Preserve SharedWbsFormHandler.MembSt(0 To SharedWbsFormHandler.MembNo - 1)
                ReDim Preserve SharedWbsFormHandler.MembEd(0 To SharedWbsFormHandler.MembNo - 1)
                ReDim Preserve SharedWbsFormHandler.MembWl(0 To SharedWbsFormHandler.MembNo - 1)
            Next
        End With

    End Sub

End Class
