<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MenuOfEvmSheet2Form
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
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(MenuOfEvmSheet2Form))
        Me.ComboBoxEvm2 = New System.Windows.Forms.ComboBox()
        Me.SuspendLayout()
        '
        'ComboBoxEvm2
        '
        Me.ComboBoxEvm2.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.ComboBoxEvm2.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        resources.ApplyResources(Me.ComboBoxEvm2, "ComboBoxEvm2")
        Me.ComboBoxEvm2.FormattingEnabled = True
        Me.ComboBoxEvm2.Name = "ComboBoxEvm2"
        '
        'MenuOfEvmSheet2Form
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.ComboBoxEvm2)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Name = "MenuOfEvmSheet2Form"
        Me.ShowIcon = False
        Me.ResumeLayout(False)

	End Sub
	Friend WithEvents ComboBoxEvm2 As ComboBox
End Class
