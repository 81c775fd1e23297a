<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ContextMenuForm
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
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

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ContextMenuForm))
        Me.ContextMenuStrip1 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.CBMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.CBMenuItem2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.CBMenuItem3 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.CBMenuItem4 = New System.Windows.Forms.ToolStripMenuItem()
        Me.CBMenuItem5 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ContextMenuStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'ContextMenuStrip1
        '
        resources.ApplyResources(Me.ContextMenuStrip1, "ContextMenuStrip1")
        Me.ContextMenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.CBMenuItem1, Me.CBMenuItem2, Me.CBMenuItem3, Me.ToolStripSeparator1, Me.CBMenuItem4, Me.CBMenuItem5})
        Me.ContextMenuStrip1.Name = "ContextMenuStrip1"
        '
        'CBMenuItem1
        '
        Me.CBMenuItem1.Name = "CBMenuItem1"
        resources.ApplyResources(Me.CBMenuItem1, "CBMenuItem1")
        '
        'CBMenuItem2
        '
        Me.CBMenuItem2.Name = "CBMenuItem2"
        resources.ApplyResources(Me.CBMenuItem2, "CBMenuItem2")
        '
        'CBMenuItem3
        '
        Me.CBMenuItem3.Name = "CBMenuItem3"
        resources.ApplyResources(Me.CBMenuItem3, "CBMenuItem3")
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        resources.ApplyResources(Me.ToolStripSeparator1, "ToolStripSeparator1")
        '
        'CBMenuItem4
        '
        Me.CBMenuItem4.Name = "CBMenuItem4"
        resources.ApplyResources(Me.CBMenuItem4, "CBMenuItem4")
        '
        'CBMenuItem5
        '
        Me.CBMenuItem5.Name = "CBMenuItem5"
        resources.ApplyResources(Me.CBMenuItem5, "CBMenuItem5")
        '
        'ContextMenuForm
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Ivory
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "ContextMenuForm"
        Me.ShowIcon = False
        Me.ContextMenuStrip1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents ContextMenuStrip1 As ContextMenuStrip
    Friend WithEvents CBMenuItem1 As ToolStripMenuItem
    Friend WithEvents CBMenuItem2 As ToolStripMenuItem
    Friend WithEvents CBMenuItem3 As ToolStripMenuItem
    Friend WithEvents ToolStripSeparator1 As ToolStripSeparator
    Friend WithEvents CBMenuItem4 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CBMenuItem5 As System.Windows.Forms.ToolStripMenuItem
End Class
