''' <summary>
''' Form class whose Load event handler runs no code of its own.
''' </summary>
Public Class LicenseForm

	Private Sub LicenseForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load

	End Sub
End Class
