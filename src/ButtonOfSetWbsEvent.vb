' Routes a Windows Forms button's click to SetWbs, which runs SetWbsData only after the edit
' check, SetWbsCheck and CalTotalDays allow it.
Option Strict Off
Option Explicit On

Imports System.Windows.Forms
Imports Microsoft.Office.Interop

Partial Friend Class ButtonOfSetWbsEvent
	Private WithEvents MenuButton As Button
	''' <summary>
	''' Option Strict Off allows the implicit narrowing, so assigning a non-Button control throws at
	''' runtime.
	''' </summary>
	Friend WriteOnly Property Control() As Control
		Set(ByVal value As Control)
			MenuButton = value
		End Set
	End Property
	Private Sub MenuButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuButton.Click
		If CheckIfCellEdited() = True Then Exit Sub
		SetWbs()
	End Sub
	
	Private Sheet2Cells(,) As Object

	Private SheetWRow As Integer
	Private SheetWCol As Integer
	
	Private Sheet1Row As Integer
	Private Sheet1Col As Integer
	
	Private Sheet2Row As Integer
	Private Sheet2Col As Integer

	
	''' <summary>
	''' The click path always passes the default actSet of 0 through to SetWbsData.
	''' </summary>
	Friend Sub SetWbs(Optional actSet As Integer = 0)
		If SetWbsCheck Then
			' A result of -1 or below halts the update, while 0 still proceeds.
			If CalTotalDays > -1 Then
				SetWbsData(actSet)
			End If
		End If

	End Sub
		
End Class
