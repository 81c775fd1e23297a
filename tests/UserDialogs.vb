' Test helper: answers the program's modal dialogs (MessageBox boxes and forms shown with
' ShowDialog) the way a user would, following a script of expected steps. A WinForms timer on the
' test's thread looks at the open dialog while its modal loop runs, matches it by caption, message
' text or form type name, and presses a button by its text. Every dialog seen is recorded.
Imports System.Reflection

Public NotInheritable Class DialogRecord
    Public Property Caption As String
    Public Property Text As String
    Public Property FormType As String
    Public Property Button As String
    Public Property Expected As Boolean
End Class

Public NotInheritable Class UserDialogs
    Implements IDisposable

    Private Class [Step]
        Public Match As String
        Public Button As String
        Public Before As Action(Of Form)
    End Class

    Private ReadOnly steps As New Queue(Of [Step])
    Private ReadOnly timer As New Timer()

    ' The dialogs already open when it starts are the caller's (the one a button is pressed in).
    Private ReadOnly callers As List(Of Form) = Application.OpenForms.Cast(Of Form)().Where(Function(f) f.Modal AndAlso f.Visible).ToList()

    ' Every dialog answered, in order.
    Public ReadOnly Property Seen As New List(Of DialogRecord)

    ' Create it on the thread that will show the dialogs (the test's thread), before the action.
    Public Sub New(Optional intervalMs As Integer = 50)
        timer.Interval = intervalMs
        AddHandler timer.Tick, AddressOf OnTick
        timer.Start()
    End Sub

    ' Expects the next dialog to show `match` in its caption, its message text or its form type
    ' name, and presses the button whose text is `button` ("OK", "Yes", "No", "Cancel", ...).
    ' `before` may fill the form first (a text box, a choice).
    Public Function Answer(match As String, button As String, Optional before As Action(Of Form) = Nothing) As UserDialogs
        steps.Enqueue(New [Step] With {.Match = match, .Button = button, .Before = before})
        Return Me
    End Function

    ' The message texts (a form's caption) of the dialogs seen, in order.
    Public ReadOnly Property Messages As List(Of String)
        Get
            Return Seen.Select(Function(d) If(d.Text <> "", d.Text, d.Caption)).ToList()
        End Get
    End Property

    Public ReadOnly Property Remaining As Integer
        Get
            Return steps.Count
        End Get
    End Property

    ' Fails when a scripted dialog did not come or an unexpected one came.
    Public Sub AssertDone()
        Dim unexpected = Seen.Where(Function(d) Not d.Expected).Select(Function(d) $"'{d.Caption}': {d.Text}").ToList()
        If unexpected.Count > 0 Then Throw New Xunit.Sdk.XunitException("Unexpected dialogs: " & String.Join(" | ", unexpected))
        If steps.Count > 0 Then Throw New Xunit.Sdk.XunitException("Dialogs that did not come: " & String.Join(", ", steps.Select(Function(s) s.Match)))
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        timer.Stop()
        timer.Dispose()
    End Sub

    Private Sub OnTick(sender As Object, e As EventArgs)
        Dim dialog = Application.OpenForms.Cast(Of Form)().LastOrDefault(Function(f) f.Modal AndAlso f.Visible AndAlso Not callers.Contains(f))
        If dialog Is Nothing Then Return
        Dim rec As New DialogRecord With {.Caption = dialog.Text, .Text = MessageText(dialog), .FormType = dialog.GetType().Name}
        Dim [step] = If(steps.Count > 0, steps.Peek(), Nothing)
        If [step] IsNot Nothing AndAlso (rec.Caption.Contains([step].Match) OrElse rec.Text.Contains([step].Match) OrElse rec.FormType = [step].Match) Then
            steps.Dequeue()
            rec.Expected = True
            [step].Before?.Invoke(dialog)
            rec.Button = [step].Button
        Else
            ' Not in the script: closed the safest way so the test does not hang, and reported.
            rec.Button = {"Cancel", "No", "OK"}.FirstOrDefault(Function(b) FindButton(dialog, b) IsNot Nothing)
        End If
        Seen.Add(rec)
        Dim target = If(rec.Button Is Nothing, Nothing, FindButton(dialog, rec.Button))
        If target Is Nothing Then
            rec.Expected = False
            rec.Text &= $" [no button '{rec.Button}']"
            dialog.Close()
        Else
            target.PerformClick()
        End If
    End Sub

    ' A MessageBox's text (Mono draws it from a private field) or a form's labels.
    Private Shared Function MessageText(f As Form) As String
        Dim field = f.GetType().GetField("msgbox_text", BindingFlags.Instance Or BindingFlags.NonPublic)
        If field IsNot Nothing Then Return If(CStr(field.GetValue(f)), "")
        Return String.Join(vbLf, AllControls(f).OfType(Of Label)().Select(Function(l) l.Text))
    End Function

    ' By the text shown, else by the control's name (a form whose texts come from resources).
    Private Shared Function FindButton(f As Form, text As String) As Button
        Dim buttons = AllControls(f).OfType(Of Button)().Where(Function(b) b.Visible).ToList()
        Return If(buttons.FirstOrDefault(Function(b) String.Equals(b.Text.Replace("&", ""), text, StringComparison.OrdinalIgnoreCase)),
                  buttons.FirstOrDefault(Function(b) String.Equals(b.Name, text, StringComparison.OrdinalIgnoreCase)))
    End Function

    Private Shared Iterator Function AllControls(parent As Control) As IEnumerable(Of Control)
        For Each c As Control In parent.Controls
            Yield c
            For Each d In AllControls(c) : Yield d : Next
        Next
    End Function

End Class
