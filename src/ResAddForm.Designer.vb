<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ResAddForm
    Inherits System.Windows.Forms.Form

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ResAddForm))
        Me.LstBoxMEM = New System.Windows.Forms.ListBox()
        Me.CmdBtnOK = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'LstBoxMEM
        '
        Me.LstBoxMEM.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        resources.ApplyResources(Me.LstBoxMEM, "LstBoxMEM")
        Me.LstBoxMEM.FormattingEnabled = True
        Me.LstBoxMEM.Name = "LstBoxMEM"
        '
        'CmdBtnOK
        '
        Me.CmdBtnOK.BackColor = System.Drawing.Color.PapayaWhip
        resources.ApplyResources(Me.CmdBtnOK, "CmdBtnOK")
        Me.CmdBtnOK.Name = "CmdBtnOK"
        Me.CmdBtnOK.UseVisualStyleBackColor = False
        '
        'ResAddForm
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Ivory
        Me.Controls.Add(Me.CmdBtnOK)
        Me.Controls.Add(Me.LstBoxMEM)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "ResAddForm"
        Me.ShowIcon = False
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents LstBoxMEM As ListBox
    Friend WithEvents CmdBtnOK As Button
End Class
