' Lets the user add project members to the current task's member list. On load, the list box shows
' each project member whose name is not already among the task's members. On OK, every selected
' name is appended to the shared member arrays with the task's start and end dates and a workload
' of 0. If the member maximum would be exceeded, every addition from that click is rolled back and
' the form stays open.
Imports NetOffice.ExcelApi
Imports NetOffice.ExcelApi.Enums
Imports NetOffice.OfficeApi
Imports System.Windows
Imports System.Windows.Forms

Friend Class ResAddForm


    Private Sub ResAddForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim i, j As Integer

        With Me.LstBoxMEM

            ' Only the first ResTotal entries of PrjMemName and the first MembNo entries of MembNm
            ' are compared.
            For i = 1 To SharedCommonClass.ResTotal

                For j = 1 To SharedWbsFormHandler.MembNo
                    If SharedWbsFormHandler.PrjMemName(i - 1) = SharedWbsFormHandler.MembNm(j - 1) Then
                        ' Jumping to the label skips the Add, so names already on the task are
                        ' left out of the list.
                        GoTo RESLBEND
                    End If
                Next

                .Items.Add(SharedWbsFormHandler.PrjMemName(i - 1))

RESLBEND:

            Next

            .SelectionMode = SelectionMode.MultiExtended

        End With
    End Sub

    Private Sub CmdBtnOK_Click(sender As Object, e As EventArgs) Handles CmdBtnOK.Click

        Dim j As Integer
        Dim wMemNoB As Integer
        ' The member count before this click, kept so an overflow can undo every name added in
        ' this pass.
        wMemNoB = SharedWbsFormHandler.MembNo

        With LstBoxMEM

            If .SelectedItems.Count <= 0 Then
                ' With nothing selected the form stays open and nothing changes.
                Exit Sub
            End If

            For j = 0 To .SelectedItems.Count - 1

                '2015/1/9 メンバ数がWBSメンバー最大値OVER時のエラーハンドリング
                If SharedWbsFormHandler.MembNo + 1 > SharedCommonClass.WbsMemMax Then
                    SharedCommonClass.MessageOut(My.Resources.Resources.MsgResAddForm_1_1 & SharedCommonClass.WbsMemMax & My.Resources.Resources.MsgResAddForm_1_2 & vbNewLine &
                               My.Resources.Resources.MsgResAddForm_1_3, MessageBoxButtons.OK, "Confirm", MessageBoxIcon.Warning)
                    SharedWbsFormHandler.MembNo = wMemNoB
                    ReDim Preserve SharedWbsFormHandler.MembNm(SharedWbsFormHandler.MembNo - 1)
                    ReDim Preserve SharedWbsFormHandler.MembSt(SharedWbsFormHandler.MembNo - 1)
                    ReDim Preserve SharedWbsFormHandler.MembEd(SharedWbsFormHandler.MembNo - 1)
                    ReDim Preserve SharedWbsFormHandler.MembWl(SharedWbsFormHandler.MembNo - 1)
                    Exit Sub
                End If

                SharedWbsFormHandler.MembNo = SharedWbsFormHandler.MembNo + 1
                ' The four arrays are grown together so that index MembNo - 1 refers to the same
                ' member in each.
                ReDim Preserve SharedWbsFormHandler.MembNm(SharedWbsFormHandler.MembNo - 1)
                ReDim Preserve SharedWbsFormHandler.MembSt(SharedWbsFormHandler.MembNo - 1)
                ReDim Preserve SharedWbsFormHandler.MembEd(SharedWbsFormHandler.MembNo - 1)
                ReDim Preserve SharedWbsFormHandler.MembWl(SharedWbsFormHandler.MembNo - 1)

                SharedWbsFormHandler.MembNm(SharedWbsFormHandler.MembNo - 1) = .SelectedItems(j)
                SharedWbsFormHandler.MembSt(SharedWbsFormHandler.MembNo - 1) = SharedWbsFormHandler.TaskSt
                SharedWbsFormHandler.MembEd(SharedWbsFormHandler.MembNo - 1) = SharedWbsFormHandler.TaskEd
                SharedWbsFormHandler.MembWl(SharedWbsFormHandler.MembNo - 1) = 0

            Next
        End With

        ' The form closes only after every selected name was added.
        Me.Close()

    End Sub
End Class
