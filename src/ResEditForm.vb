' Lets the user edit one resource row of the plan, the row at index FormResPlan.FormSel in the
' shared MembNm, MembSt, MembEd and MembWl arrays. Load fills a name list from the project members
' and shows the row's current dates and workload. OK validates the inputs and writes them back
' into the same row. Double-clicking a date box opens a calendar popup. Each date edit is checked
' against the other date and against TaskSt and TaskEd.
Option Explicit On
Friend Class ResEditForm
    '基本部分
    Const g_cnsAddLeft = 3  'メンバー間の距離
    Const g_cnsAddTop = 30

    Const g_cnsAddLeft2 = 4  'メンバー間の距離
    Const g_cnsAddTop2 = 25

    Private Sub ResEditForm_Load(sender As Object, e As EventArgs) Handles Me.Load
        'メンバー選択コンボボックスリスト設定   
        Dim lopPrj As Integer
        Dim lopMemb As Integer
        Dim intMemb As Integer
        Dim intSel As Integer

        ' intMemb counts the items added so far, so starting at -1 gives the first item index 0;
        ' intSel stays 0 if the row's current name is never added.
        intMemb = -1
        With CmbBoxRes
            For lopPrj = 1 To ResTotal '1(0)番目の要素はタスク名となる
                ' Skips a project name when some other row already uses it, while the edited row's
                ' own name stays available. Example: MembNm {A,B}, FormSel 1, PrjMemName {A,B,C}
                ' gives the list {B,C} with B selected.
                For lopMemb = 1 To MembNo
                    If (lopMemb - 1) <> FormResPlan.FormSel Then
                        If PrjMemName(lopPrj - 1) = MembNm(lopMemb - 1) Then
                            GoTo NextPrj
                        End If
                    End If
                Next
                intMemb = intMemb + 1
                If PrjMemName(lopPrj - 1) = MembNm(FormResPlan.FormSel) Then
                    intSel = intMemb
                End If
                .Items.Add(PrjMemName(lopPrj - 1))
NextPrj:
            Next
            .SelectedIndex = intSel
        End With

        '現在選択されている情報を設定    
        If CultureLang = Lang_ja Then
            TxtBoxRStart.Text = MembSt(FormResPlan.FormSel).ToString("yyyy/MM/dd")
            TxtBoxREnd.Text = MembEd(FormResPlan.FormSel).ToString("yyyy/MM/dd")
        Else
            TxtBoxRStart.Text = MembSt(FormResPlan.FormSel).ToString("d")
            TxtBoxREnd.Text = MembEd(FormResPlan.FormSel).ToString("d")
        End If
        TxtBoxRWL.Text = MembWl(FormResPlan.FormSel).ToString("#,0.0")
    End Sub
    Private Sub CmdBtnCancel_Click(sender As Object, e As EventArgs) Handles CmdBtnCancel.Click
        Me.Close()
    End Sub

    Private Sub CmdBtnOK_Click(sender As Object, e As EventArgs) Handles CmdBtnOK.Click
        Dim dtmSt As DateTime
        Dim dtmEd As DateTime

        ' With no name selected, the dialog closes without saving anything.
        If CmbBoxRes.SelectedIndex >= 0 Then
            If IsDate(TxtBoxRStart.Text) = False Or IsDate(TxtBoxREnd.Text) = False Or IsNumeric(TxtBoxRWL.Text) = False Then
                ' Unparsable dates or workload leave the dialog open with no message.
                Exit Sub
            End If

            ' VB converts the text to a date implicitly; the IsDate checks above keep this
            ' conversion from failing.
            dtmSt = TxtBoxRStart.Text
            dtmEd = TxtBoxREnd.Text

            If dtmEd < dtmSt Then
                MessageOut(My.Resources.MsgResEditForm_1, MessageBoxButtons.OK, "Confirm", MessageBoxIcon.Warning)
                Exit Sub
            End If

            ' The row is written only after every check has passed, so a rejected entry leaves the
            ' shared arrays unchanged.
            MembNm(FormResPlan.FormSel) = CmbBoxRes.Text
            MembSt(FormResPlan.FormSel) = dtmSt
            MembEd(FormResPlan.FormSel) = dtmEd
            MembWl(FormResPlan.FormSel) = TxtBoxRWL.Text
        End If
        Me.Close()
    End Sub
    
    Private Sub TxtBoxRStart_DoubleClick(sender As Object, e As EventArgs) Handles TxtBoxRStart.DoubleClick
        Dim lngLeft As Integer  '入力フィールドの左上座標
        Dim lngTop As Integer

        ' Adds the form and control offsets to get the popup's screen position beneath the text
        ' box.
        lngLeft = Me.Left + TxtBoxRStart.Left + g_cnsAddLeft
        lngTop = Me.Top + TxtBoxRStart.Top + TxtBoxRStart.Height + g_cnsAddTop
        ' An empty box is filled with today's date first, so the calendar has a date to start
        ' from.
        If TxtBoxRStart.Text = "" Then
            If CultureLang = Lang_ja Then
                TxtBoxRStart.Text = Today.ToString("yyyy/MM/dd")
            Else
                TxtBoxRStart.Text = Today.ToString("d")
            End If
        End If
        ShowCalendarFromTextBox2(TxtBoxRStart, lngLeft, lngTop, My.Resources.TextResEditForm_1, "d")
    End Sub

    Private Sub TxtBoxREnd_DoubleClick(sender As Object, e As EventArgs) Handles TxtBoxREnd.DoubleClick
        Dim lngLeft As Integer  '入力フィールドの左上座標
        Dim lngTop As Integer

        lngLeft = Me.Left + TxtBoxREnd.Left + g_cnsAddLeft
        lngTop = Me.Top + TxtBoxREnd.Top + TxtBoxREnd.Height + g_cnsAddTop
        If TxtBoxREnd.Text = "" Then
            If CultureLang = Lang_ja Then
                TxtBoxREnd.Text = Today.ToString("yyyy/MM/dd")
            Else
                TxtBoxREnd.Text = Today.ToString("d")
            End If
        End If
        ShowCalendarFromTextBox2(TxtBoxREnd, lngLeft, lngTop, My.Resources.TextResEditForm_2, "d")
    End Sub
    Private Sub TxtBoxRStart_TextChanged(sender As Object, e As EventArgs) Handles TxtBoxRStart.TextChanged
        ' Start-date edits run the same cross-check as end-date edits.
        TxtBoxREnd_TextChanged(sender, e)
    End Sub
    
    Private Sub TxtBoxREnd_TextChanged(sender As Object, e As EventArgs) Handles TxtBoxREnd.TextChanged
        Dim dtmSt As DateTime
        Dim dtmEd As DateTime
        Dim msgboxRtn As DialogResult

        ' Nothing is checked until both boxes hold valid dates, so partial typing raises no
        ' warnings.
        If IsDate(TxtBoxRStart.Text) = True And IsDate(TxtBoxREnd.Text) = True Then
            dtmSt = TxtBoxRStart.Text
            dtmEd = TxtBoxREnd.Text

            If dtmEd < dtmSt Then
                MessageOut(My.Resources.MsgResEditForm_1, MessageBoxButtons.OK, "Confirm", MessageBoxIcon.Warning)
                Exit Sub
            End If

            ' Only one task bound is checked per pass. Answering Yes rewrites a box, which raises
            ' TextChanged again and reruns these checks, so the end bound is tested on that next
            ' pass. Answering No keeps the date the user entered.
            If dtmSt < TaskSt Then
                msgboxRtn = MessageOut(My.Resources.MsgResEditForm_2 & vbNewLine & My.Resources.MsgResEditForm_3, MessageBoxButtons.YesNo, "Confirm", MessageBoxIcon.Warning)
                If msgboxRtn = DialogResult.Yes Then
                    If CultureLang = Lang_ja Then
                        TxtBoxRStart.Text = TaskSt.ToString("yyyy/MM/dd")
                    Else
                        TxtBoxRStart.Text = TaskSt.ToString("d")
                    End If
                End If
            ElseIf dtmEd > TaskEd Then
                msgboxRtn = MessageOut(My.Resources.MsgResEditForm_4 & vbNewLine & My.Resources.MsgResEditForm_3, MessageBoxButtons.YesNo, "Confirm", MessageBoxIcon.Warning)
                If msgboxRtn = DialogResult.Yes Then
                    If CultureLang = Lang_ja Then
                        TxtBoxREnd.Text = TaskEd.ToString("yyyy/MM/dd")
                    Else
                        TxtBoxREnd.Text = TaskEd.ToString("d")
                    End If
                End If
            End If
        End If
    End Sub
End Class
