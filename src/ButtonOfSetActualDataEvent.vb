' Copies actual data into the WBS sheet once the user confirms. The code runs when the menu button
' is clicked: it first checks for a cell being edited, then checks a date on the EVM sheet against
' the confirmation date. It then asks Yes/No before handing off to ButtonOfSetWbsEvent.SetWbs. The
' Control property must be set first, or no Click handler is attached.
Imports NetOffice.ExcelApi

Friend Class ButtonOfSetActualDataEvent
    Private WithEvents MenuButton As Button

    Friend WriteOnly Property Control() As Control
        Set(ByVal Value As Control)
            ' The cast throws if the control is not a Button; assigning to the WithEvents field is
            ' what attaches MenuButton_Click.
            MenuButton = CType(Value, Button)
        End Set
    End Property

    Private Sub MenuButton_Click(ByVal sender As Object,
                                 ByVal e As EventArgs) Handles MenuButton.Click

        ' An open cell edit stops the run before any sheet is touched.
        If CheckIfCellEdited() Then
            Exit Sub
        End If
        SetActualData()
    End Sub

    Private Sub SetActualData()
        Dim MyWsActual As Worksheet = MyBook.Sheets(WbsSheet)
        Dim MyWsEvm As Worksheet = MyBook.Sheets(EvmSheet2)

        Dim strinf As String
        ' The check runs only when D2 of the EVM sheet parses as a date; otherwise it goes
        ' straight to the confirmation prompt.
        If IsDate(MyWsEvm.Cells(2, 4).Value) Then
            Dim DateHiduke As Date = CDate(MyWsEvm.Cells(2, 4).Value)
            ' Only a later date blocks the run; an equal date passes.
            If DateHiduke > CDate(MyWsActual.Range(RngNmCnfDate).Value) Then
                strinf = My.Resources.MsgEVMHandler_1_1 & CStr(DateHiduke) & My.Resources.MsgEVMHandler_1_2
                MessageOut(strinf, MessageBoxButtons.OK, "Error", MessageBoxIcon.Exclamation)
                ' Jumping to FinishHandle skips the prompt but still disposes both worksheets.
                GoTo FinishHandle
            End If
        End If

        Dim flgSet As DialogResult

        strinf = My.Resources.MsgEVMHandler_2_1 & CStr(CDate(MyWsActual.Range(RngNmCnfDate).Value)) &
            My.Resources.MsgEVMHandler_2_2 & vbNewLine & vbNewLine &
            My.Resources.MsgEVMHandler_2_3 & vbNewLine & vbNewLine &
            My.Resources.MsgEVMHandler_2_4 & vbNewLine &
            My.Resources.MsgEVMHandler_2_5

        flgSet = MessageOut(strinf, MessageBoxButtons.YesNo, "Confirm", MessageBoxIcon.Exclamation)
        If flgSet = DialogResult.Yes Then
            Dim myButtonOfSetWbs As New ButtonOfSetWbsEvent
            myButtonOfSetWbs.SetWbs(1)
            myButtonOfSetWbs = Nothing
        End If
FinishHandle:
        ' Both exit paths reach this point, so the worksheet wrappers are released every time.
        MyWsActual.Dispose()
        MyWsEvm.Dispose()
    End Sub

End Class
