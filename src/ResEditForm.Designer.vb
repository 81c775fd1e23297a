<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ResEditForm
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

    'Windows フォーム デザイナで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。  
    'コード エディタを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ResEditForm))
        Me.Label1 = New System.Windows.Forms.Label()
        Me.CmbBoxRes = New System.Windows.Forms.ComboBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.TxtBoxRStart = New System.Windows.Forms.TextBox()
        Me.TxtBoxREnd = New System.Windows.Forms.TextBox()
        Me.TxtBoxRWL = New System.Windows.Forms.TextBox()
        Me.CmdBtnOK = New System.Windows.Forms.Button()
        Me.CmdBtnCancel = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'Label1
        '
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.Name = "Label1"
        '
        'CmbBoxRes
        '
        Me.CmbBoxRes.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        resources.ApplyResources(Me.CmbBoxRes, "CmbBoxRes")
        Me.CmbBoxRes.FormattingEnabled = True
        Me.CmbBoxRes.Name = "CmbBoxRes"
        '
        'Label2
        '
        resources.ApplyResources(Me.Label2, "Label2")
        Me.Label2.Name = "Label2"
        '
        'Label3
        '
        resources.ApplyResources(Me.Label3, "Label3")
        Me.Label3.Name = "Label3"
        '
        'Label4
        '
        resources.ApplyResources(Me.Label4, "Label4")
        Me.Label4.Name = "Label4"
        '
        'TxtBoxRStart
        '
        Me.TxtBoxRStart.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        resources.ApplyResources(Me.TxtBoxRStart, "TxtBoxRStart")
        Me.TxtBoxRStart.Name = "TxtBoxRStart"
        '
        'TxtBoxREnd
        '
        Me.TxtBoxREnd.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        resources.ApplyResources(Me.TxtBoxREnd, "TxtBoxREnd")
        Me.TxtBoxREnd.Name = "TxtBoxREnd"
        '
        'TxtBoxRWL
        '
        Me.TxtBoxRWL.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        resources.ApplyResources(Me.TxtBoxRWL, "TxtBoxRWL")
        Me.TxtBoxRWL.Name = "TxtBoxRWL"
        '
        'CmdBtnOK
        '
        Me.CmdBtnOK.BackColor = System.Drawing.Color.PapayaWhip
        resources.ApplyResources(Me.CmdBtnOK, "CmdBtnOK")
        Me.CmdBtnOK.Name = "CmdBtnOK"
        Me.CmdBtnOK.UseVisualStyleBackColor = False
        '
        'CmdBtnCancel
        '
        Me.CmdBtnCancel.BackColor = System.Drawing.Color.PapayaWhip
        resources.ApplyResources(Me.CmdBtnCancel, "CmdBtnCancel")
        Me.CmdBtnCancel.Name = "CmdBtnCancel"
        Me.CmdBtnCancel.UseVisualStyleBackColor = False
        '
        'ResEditForm
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Ivory
        Me.Controls.Add(Me.CmdBtnCancel)
        Me.Controls.Add(Me.CmdBtnOK)
        Me.Controls.Add(Me.TxtBoxRWL)
        Me.Controls.Add(Me.TxtBoxREnd)
        Me.Controls.Add(Me.TxtBoxRStart)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.CmbBoxRes)
        Me.Controls.Add(Me.Label1)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "ResEditForm"
        Me.ShowIcon = False
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As Label
    Friend WithEvents CmbBoxRes As ComboBox
    Friend WithEvents Label2 As Label
    Friend WithEvents Label3 As Label
    Friend WithEvents Label4 As Label
    Friend WithEvents TxtBoxRStart As TextBox
    Friend WithEvents TxtBoxREnd As TextBox
    Friend WithEvents TxtBoxRWL As TextBox
    Friend WithEvents CmdBtnOK As Button
    Friend WithEvents CmdBtnCancel As Button
End Class
