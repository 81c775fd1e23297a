<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ResPlanForm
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ResPlanForm))
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.TxtBoxWL = New System.Windows.Forms.TextBox
        Me.TxtBoxEND = New System.Windows.Forms.TextBox
        Me.TxtBoxSTART = New System.Windows.Forms.TextBox
        Me.TxtBoxTASK = New System.Windows.Forms.TextBox
        Me.TxtBoxWBSNO = New System.Windows.Forms.TextBox
        Me.Label5 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.LstBoxRes = New System.Windows.Forms.ListView
        Me.CmdBtnChange = New System.Windows.Forms.Button
        Me.CmdBtnDelete = New System.Windows.Forms.Button
        Me.CmdBtnAdd = New System.Windows.Forms.Button
        Me.CmdBtnOK = New System.Windows.Forms.Button
        Me.CmdBtnCancel = New System.Windows.Forms.Button
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.TxtBoxWL)
        Me.GroupBox1.Controls.Add(Me.TxtBoxEND)
        Me.GroupBox1.Controls.Add(Me.TxtBoxSTART)
        Me.GroupBox1.Controls.Add(Me.TxtBoxTASK)
        Me.GroupBox1.Controls.Add(Me.TxtBoxWBSNO)
        Me.GroupBox1.Controls.Add(Me.Label5)
        Me.GroupBox1.Controls.Add(Me.Label4)
        Me.GroupBox1.Controls.Add(Me.Label3)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.Label1)
        resources.ApplyResources(Me.GroupBox1, "GroupBox1")
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.TabStop = False
        '
        'TxtBoxWL
        '
        Me.TxtBoxWL.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        resources.ApplyResources(Me.TxtBoxWL, "TxtBoxWL")
        Me.TxtBoxWL.Name = "TxtBoxWL"
        '
        'TxtBoxEND
        '
        Me.TxtBoxEND.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        resources.ApplyResources(Me.TxtBoxEND, "TxtBoxEND")
        Me.TxtBoxEND.Name = "TxtBoxEND"
        '
        'TxtBoxSTART
        '
        Me.TxtBoxSTART.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        resources.ApplyResources(Me.TxtBoxSTART, "TxtBoxSTART")
        Me.TxtBoxSTART.Name = "TxtBoxSTART"
        '
        'TxtBoxTASK
        '
        Me.TxtBoxTASK.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        resources.ApplyResources(Me.TxtBoxTASK, "TxtBoxTASK")
        Me.TxtBoxTASK.Name = "TxtBoxTASK"
        '
        'TxtBoxWBSNO
        '
        Me.TxtBoxWBSNO.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        resources.ApplyResources(Me.TxtBoxWBSNO, "TxtBoxWBSNO")
        Me.TxtBoxWBSNO.Name = "TxtBoxWBSNO"
        '
        'Label5
        '
        resources.ApplyResources(Me.Label5, "Label5")
        Me.Label5.Name = "Label5"
        '
        'Label4
        '
        resources.ApplyResources(Me.Label4, "Label4")
        Me.Label4.Name = "Label4"
        '
        'Label3
        '
        resources.ApplyResources(Me.Label3, "Label3")
        Me.Label3.Name = "Label3"
        '
        'Label2
        '
        resources.ApplyResources(Me.Label2, "Label2")
        Me.Label2.Name = "Label2"
        '
        'Label1
        '
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.Name = "Label1"
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.LstBoxRes)
        Me.GroupBox2.Controls.Add(Me.CmdBtnChange)
        Me.GroupBox2.Controls.Add(Me.CmdBtnDelete)
        Me.GroupBox2.Controls.Add(Me.CmdBtnAdd)
        resources.ApplyResources(Me.GroupBox2, "GroupBox2")
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.TabStop = False
        '
        'LstBoxRes
        '
        Me.LstBoxRes.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.LstBoxRes.HideSelection = False
        resources.ApplyResources(Me.LstBoxRes, "LstBoxRes")
        Me.LstBoxRes.Name = "LstBoxRes"
        Me.LstBoxRes.UseCompatibleStateImageBehavior = False
        '
        'CmdBtnChange
        '
        Me.CmdBtnChange.BackColor = System.Drawing.Color.PapayaWhip
        resources.ApplyResources(Me.CmdBtnChange, "CmdBtnChange")
        Me.CmdBtnChange.Name = "CmdBtnChange"
        Me.CmdBtnChange.UseVisualStyleBackColor = False
        '
        'CmdBtnDelete
        '
        Me.CmdBtnDelete.BackColor = System.Drawing.Color.PapayaWhip
        resources.ApplyResources(Me.CmdBtnDelete, "CmdBtnDelete")
        Me.CmdBtnDelete.Name = "CmdBtnDelete"
        Me.CmdBtnDelete.UseVisualStyleBackColor = False
        '
        'CmdBtnAdd
        '
        Me.CmdBtnAdd.BackColor = System.Drawing.Color.PapayaWhip
        resources.ApplyResources(Me.CmdBtnAdd, "CmdBtnAdd")
        Me.CmdBtnAdd.Name = "CmdBtnAdd"
        Me.CmdBtnAdd.UseVisualStyleBackColor = False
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
        '$this
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Ivory
        Me.Controls.Add(Me.CmdBtnCancel)
        Me.Controls.Add(Me.CmdBtnOK)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "ResPlanForm"
        Me.ShowIcon = False
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents TxtBoxWL As System.Windows.Forms.TextBox
    Friend WithEvents TxtBoxEND As System.Windows.Forms.TextBox
    Friend WithEvents TxtBoxSTART As System.Windows.Forms.TextBox
    Friend WithEvents TxtBoxTASK As System.Windows.Forms.TextBox
    Friend WithEvents TxtBoxWBSNO As System.Windows.Forms.TextBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents CmdBtnChange As System.Windows.Forms.Button
    Friend WithEvents CmdBtnDelete As System.Windows.Forms.Button
    Friend WithEvents CmdBtnAdd As System.Windows.Forms.Button
    Friend WithEvents CmdBtnOK As System.Windows.Forms.Button
    Friend WithEvents CmdBtnCancel As System.Windows.Forms.Button
    Friend WithEvents LstBoxRes As System.Windows.Forms.ListView
End Class
