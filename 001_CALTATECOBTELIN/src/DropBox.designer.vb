<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DropBox
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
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
        Me.components = New System.ComponentModel.Container
        Me.lst = New System.Windows.Forms.ListBox
        Me.DropAdviceLabel = New System.Windows.Forms.Label
        Me.ctxt = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.DeleteToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ctxt.SuspendLayout()
        Me.SuspendLayout()
        '
        'lst
        '
        Me.lst.AllowDrop = True
        Me.lst.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lst.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.lst.ContextMenuStrip = Me.ctxt
        Me.lst.FormattingEnabled = True
        Me.lst.IntegralHeight = False
        Me.lst.Location = New System.Drawing.Point(2, 2)
        Me.lst.Margin = New System.Windows.Forms.Padding(0)
        Me.lst.Name = "lst"
        Me.lst.Size = New System.Drawing.Size(196, 90)
        Me.lst.TabIndex = 0
        '
        'DropAdviceLabel
        '
        Me.DropAdviceLabel.AutoEllipsis = True
        Me.DropAdviceLabel.BackColor = System.Drawing.Color.White
        Me.DropAdviceLabel.ForeColor = System.Drawing.SystemColors.ControlDarkDark
        Me.DropAdviceLabel.Location = New System.Drawing.Point(26, 41)
        Me.DropAdviceLabel.Name = "DropAdviceLabel"
        Me.DropAdviceLabel.Size = New System.Drawing.Size(100, 23)
        Me.DropAdviceLabel.TabIndex = 1
        Me.DropAdviceLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'ctxt
        '
        Me.ctxt.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.DeleteToolStripMenuItem})
        Me.ctxt.Name = "ctxt"
        Me.ctxt.Size = New System.Drawing.Size(153, 48)
        '
        'DeleteToolStripMenuItem
        '
        Me.DeleteToolStripMenuItem.Name = "DeleteToolStripMenuItem"
        Me.DeleteToolStripMenuItem.Size = New System.Drawing.Size(152, 22)
        Me.DeleteToolStripMenuItem.Text = "Delete"
        '
        'Box4
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.Font = AppStyle.NormalFont
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.BackColor = System.Drawing.Color.White
        Me.Controls.Add(Me.DropAdviceLabel)
        Me.Controls.Add(Me.lst)
        Me.Name = "Box4"
        Me.Size = New System.Drawing.Size(200, 100)
        Me.ctxt.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents lst As System.Windows.Forms.ListBox
    Friend WithEvents DropAdviceLabel As System.Windows.Forms.Label
    Friend WithEvents ctxt As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents DeleteToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem

End Class
