<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MenuOfAnlSheetForm
	Inherits System.Windows.Forms.Form

	'フォームがデータをクリーンアップするために dispose をオーバーライドします。
	<System.Diagnostics.DebuggerNonUserCode()> _
	Protected Overrides Sub Dispose(ByVal disposing As Boolean)
		Try
			If disposing AndAlso components IsNot Nothing Then
				components.Dispose()
			End If
		Finally
			MyBase.Dispose(disposing)
		End Try
	End Sub

	'Windows フォーム デザイナーで必要です。
	Private components As System.ComponentModel.IContainer

	'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
	'Windows フォーム デザイナーを使用して変更できます。  
	'コード エディターを使って変更しないでください。
	<System.Diagnostics.DebuggerStepThrough()>
	Private Sub InitializeComponent()
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(MenuOfAnlSheetForm))
		Me.ComboBoxAnl = New System.Windows.Forms.ComboBox()
		Me.SuspendLayout()
		'
		'ComboBoxAnl
		'
		Me.ComboBoxAnl.BackColor = System.Drawing.SystemColors.Window
		Me.ComboBoxAnl.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
		Me.ComboBoxAnl.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		resources.ApplyResources(Me.ComboBoxAnl, "ComboBoxAnl")
		Me.ComboBoxAnl.FormattingEnabled = True
		Me.ComboBoxAnl.Name = "ComboBoxAnl"
		'
		'MenuOfAnlSheetForm
		'
		resources.ApplyResources(Me, "$this")
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.Controls.Add(Me.ComboBoxAnl)
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
		Me.Name = "MenuOfAnlSheetForm"
		Me.ShowIcon = False
		Me.ResumeLayout(False)

	End Sub
	Friend WithEvents ComboBoxAnl As ComboBox
End Class
