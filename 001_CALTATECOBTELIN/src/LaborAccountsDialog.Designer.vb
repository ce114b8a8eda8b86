<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class LaborAccountsDialog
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
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer
        Me.tvAccounts = New System.Windows.Forms.TreeView
        Me.dbIndirect = New CALTATEC.OBTELIN.DropBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.dbDirect = New CALTATEC.OBTELIN.DropBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.cmdOK = New System.Windows.Forms.Button
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        Me.SuspendLayout()
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SplitContainer1.BackColor = System.Drawing.Color.Transparent
        Me.SplitContainer1.Location = New System.Drawing.Point(10, 10)
        Me.SplitContainer1.Name = "SplitContainer1"
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.tvAccounts)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.BackColor = System.Drawing.Color.White
        Me.SplitContainer1.Panel2.Controls.Add(Me.dbIndirect)
        Me.SplitContainer1.Panel2.Controls.Add(Me.Label2)
        Me.SplitContainer1.Panel2.Controls.Add(Me.dbDirect)
        Me.SplitContainer1.Panel2.Controls.Add(Me.Label1)
        Me.SplitContainer1.Panel2.Padding = New System.Windows.Forms.Padding(3)
        Me.SplitContainer1.Size = New System.Drawing.Size(562, 310)
        Me.SplitContainer1.SplitterDistance = 262
        Me.SplitContainer1.SplitterWidth = 3
        Me.SplitContainer1.TabIndex = 0
        '
        'tvAccounts
        '
        Me.tvAccounts.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tvAccounts.Location = New System.Drawing.Point(0, 0)
        Me.tvAccounts.Name = "tvAccounts"
        Me.tvAccounts.Size = New System.Drawing.Size(262, 310)
        Me.tvAccounts.TabIndex = 0
        '
        'dbIndirect
        '
        Me.dbIndirect.BackColor = System.Drawing.Color.White
        Me.dbIndirect.Dock = System.Windows.Forms.DockStyle.Top
        Me.dbIndirect.DropAdviceMessage = "Drop indirect labor accounts here"
        Me.dbIndirect.ListAdvisor = Nothing
        Me.dbIndirect.Location = New System.Drawing.Point(3, 102)
        Me.dbIndirect.MinHeight = 60
        Me.dbIndirect.Name = "dbIndirect"
        Me.dbIndirect.SelectedIndex = -1
        Me.dbIndirect.SelectedItem = Nothing
        Me.dbIndirect.Size = New System.Drawing.Size(291, 60)
        Me.dbIndirect.TabIndex = 3
        '
        'Label2
        '
        Me.Label2.Dock = System.Windows.Forms.DockStyle.Top
        Me.Label2.Font = AppStyle.BoldFont
        Me.Label2.Location = New System.Drawing.Point(3, 82)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(291, 20)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "Indirect Labor"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'dbDirect
        '
        Me.dbDirect.BackColor = System.Drawing.Color.White
        Me.dbDirect.Dock = System.Windows.Forms.DockStyle.Top
        Me.dbDirect.DropAdviceMessage = "Drop direct labor accounts here"
        Me.dbDirect.ListAdvisor = Nothing
        Me.dbDirect.Location = New System.Drawing.Point(3, 22)
        Me.dbDirect.MinHeight = 60
        Me.dbDirect.Name = "dbDirect"
        Me.dbDirect.SelectedIndex = -1
        Me.dbDirect.SelectedItem = Nothing
        Me.dbDirect.Size = New System.Drawing.Size(291, 60)
        Me.dbDirect.TabIndex = 1
        '
        'Label1
        '
        Me.Label1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Label1.Font = AppStyle.BoldFont
        Me.Label1.Location = New System.Drawing.Point(3, 3)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(291, 19)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Direct Labor"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'cmdOK
        '
        Me.cmdOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.cmdOK.Location = New System.Drawing.Point(508, 326)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(64, 20)
        Me.cmdOK.TabIndex = 1
        Me.cmdOK.Text = "&OK"
        Me.cmdOK.UseVisualStyleBackColor = True
        '
        'LaborAccountsDialog
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.Font = AppStyle.NormalFont
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(583, 356)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.SplitContainer1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.SizableToolWindow
        Me.Name = "LaborAccountsDialog"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Labor Accounts"
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Friend WithEvents tvAccounts As System.Windows.Forms.TreeView
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents dbIndirect As CALTATEC.OBTELIN.DropBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents dbDirect As CALTATEC.OBTELIN.DropBox
    Friend WithEvents cmdOK As System.Windows.Forms.Button
End Class
