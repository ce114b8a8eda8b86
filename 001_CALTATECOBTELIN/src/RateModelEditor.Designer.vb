<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class RateModelEditor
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
        Me.components = New System.ComponentModel.Container
        Me.pnlTop = New System.Windows.Forms.Panel
        Me.pnlBottom = New System.Windows.Forms.Panel
        Me.SplitterMiddle = New System.Windows.Forms.SplitContainer
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer
        Me.tvAccounts = New System.Windows.Forms.TreeView
        Me.ctxtAccount = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.ctAddAccountToPoolComp = New System.Windows.Forms.ToolStripMenuItem
        Me.ctAddAccountToBaseComp = New System.Windows.Forms.ToolStripMenuItem
        Me.Label1 = New System.Windows.Forms.Label
        Me.tvAllocations = New System.Windows.Forms.TreeView
        Me.ctxtAllocation = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.ctAddAllocationToPoolComp = New System.Windows.Forms.ToolStripMenuItem
        Me.ctAddAllocationToBaseComp = New System.Windows.Forms.ToolStripMenuItem
        Me.Label2 = New System.Windows.Forms.Label
        Me.tbcPools = New System.Windows.Forms.TabControl
        Me.TabPage1 = New System.Windows.Forms.TabPage
        Me.PoolDetail1 = New CALTATEC.OBTELIN.PoolDetailPanel
        Me.TabPage2 = New System.Windows.Forms.TabPage
        Me.Label3 = New System.Windows.Forms.Label
        Me.pnlMiddle = New System.Windows.Forms.Panel
        CType(Me.SplitterMiddle, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitterMiddle.Panel1.SuspendLayout()
        Me.SplitterMiddle.Panel2.SuspendLayout()
        Me.SplitterMiddle.SuspendLayout()
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        Me.ctxtAccount.SuspendLayout()
        Me.ctxtAllocation.SuspendLayout()
        Me.tbcPools.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.pnlMiddle.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlTop
        '
        Me.pnlTop.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlTop.Location = New System.Drawing.Point(0, 0)
        Me.pnlTop.Name = "pnlTop"
        Me.pnlTop.Size = New System.Drawing.Size(897, 10)
        Me.pnlTop.TabIndex = 0
        '
        'pnlBottom
        '
        Me.pnlBottom.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlBottom.Location = New System.Drawing.Point(0, 474)
        Me.pnlBottom.Name = "pnlBottom"
        Me.pnlBottom.Size = New System.Drawing.Size(897, 29)
        Me.pnlBottom.TabIndex = 2
        '
        'SplitterMiddle
        '
        Me.SplitterMiddle.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitterMiddle.Location = New System.Drawing.Point(5, 5)
        Me.SplitterMiddle.Name = "SplitterMiddle"
        '
        'SplitterMiddle.Panel1
        '
        Me.SplitterMiddle.Panel1.Controls.Add(Me.SplitContainer1)
        '
        'SplitterMiddle.Panel2
        '
        Me.SplitterMiddle.Panel2.Controls.Add(Me.tbcPools)
        Me.SplitterMiddle.Panel2.Controls.Add(Me.Label3)
        Me.SplitterMiddle.Size = New System.Drawing.Size(887, 454)
        Me.SplitterMiddle.SplitterDistance = 241
        Me.SplitterMiddle.SplitterWidth = 3
        Me.SplitterMiddle.TabIndex = 3
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer1.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer1.Name = "SplitContainer1"
        Me.SplitContainer1.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.BackColor = System.Drawing.Color.White
        Me.SplitContainer1.Panel1.Controls.Add(Me.tvAccounts)
        Me.SplitContainer1.Panel1.Controls.Add(Me.Label1)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.BackColor = System.Drawing.Color.White
        Me.SplitContainer1.Panel2.Controls.Add(Me.tvAllocations)
        Me.SplitContainer1.Panel2.Controls.Add(Me.Label2)
        Me.SplitContainer1.Size = New System.Drawing.Size(241, 454)
        Me.SplitContainer1.SplitterDistance = 257
        Me.SplitContainer1.SplitterWidth = 3
        Me.SplitContainer1.TabIndex = 0
        '
        'tvAccounts
        '
        Me.tvAccounts.ContextMenuStrip = Me.ctxtAccount
        Me.tvAccounts.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tvAccounts.Location = New System.Drawing.Point(0, 13)
        Me.tvAccounts.Name = "tvAccounts"
        Me.tvAccounts.Size = New System.Drawing.Size(241, 244)
        Me.tvAccounts.TabIndex = 1
        '
        'ctxtAccount
        '
        Me.ctxtAccount.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ctAddAccountToPoolComp, Me.ctAddAccountToBaseComp})
        Me.ctxtAccount.Name = "ctxtAccount"
        Me.ctxtAccount.ShowImageMargin = False
        Me.ctxtAccount.Size = New System.Drawing.Size(219, 48)
        '
        'ctAddAccountToPoolComp
        '
        Me.ctAddAccountToPoolComp.Name = "ctAddAccountToPoolComp"
        Me.ctAddAccountToPoolComp.Size = New System.Drawing.Size(218, 22)
        Me.ctAddAccountToPoolComp.Text = "Add to Pool Components"
        '
        'ctAddAccountToBaseComp
        '
        Me.ctAddAccountToBaseComp.Name = "ctAddAccountToBaseComp"
        Me.ctAddAccountToBaseComp.Size = New System.Drawing.Size(218, 22)
        Me.ctAddAccountToBaseComp.Text = "Add to Base Components"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.BackColor = System.Drawing.Color.Transparent
        Me.Label1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Label1.Font = AppStyle.BoldFont
        Me.Label1.Location = New System.Drawing.Point(0, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.Label1.Size = New System.Drawing.Size(60, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Accounts"
        '
        'tvAllocations
        '
        Me.tvAllocations.ContextMenuStrip = Me.ctxtAllocation
        Me.tvAllocations.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tvAllocations.Location = New System.Drawing.Point(0, 13)
        Me.tvAllocations.Name = "tvAllocations"
        Me.tvAllocations.Size = New System.Drawing.Size(241, 181)
        Me.tvAllocations.TabIndex = 2
        '
        'ctxtAllocation
        '
        Me.ctxtAllocation.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ctAddAllocationToPoolComp, Me.ctAddAllocationToBaseComp})
        Me.ctxtAllocation.Name = "ctxtAccount"
        Me.ctxtAllocation.ShowImageMargin = False
        Me.ctxtAllocation.Size = New System.Drawing.Size(219, 48)
        '
        'ctAddAllocationToPoolComp
        '
        Me.ctAddAllocationToPoolComp.Name = "ctAddAllocationToPoolComp"
        Me.ctAddAllocationToPoolComp.Size = New System.Drawing.Size(218, 22)
        Me.ctAddAllocationToPoolComp.Text = "Add to Pool Components"
        '
        'ctAddAllocationToBaseComp
        '
        Me.ctAddAllocationToBaseComp.Name = "ctAddAllocationToBaseComp"
        Me.ctAddAllocationToBaseComp.Size = New System.Drawing.Size(218, 22)
        Me.ctAddAllocationToBaseComp.Text = "Add to Base Components"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.BackColor = System.Drawing.Color.Transparent
        Me.Label2.Dock = System.Windows.Forms.DockStyle.Top
        Me.Label2.Font = AppStyle.BoldFont
        Me.Label2.Location = New System.Drawing.Point(0, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(69, 13)
        Me.Label2.TabIndex = 1
        Me.Label2.Text = "Allocations"
        '
        'tbcPools
        '
        Me.tbcPools.Controls.Add(Me.TabPage1)
        Me.tbcPools.Controls.Add(Me.TabPage2)
        Me.tbcPools.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tbcPools.Location = New System.Drawing.Point(0, 13)
        Me.tbcPools.Name = "tbcPools"
        Me.tbcPools.SelectedIndex = 0
        Me.tbcPools.Size = New System.Drawing.Size(643, 441)
        Me.tbcPools.TabIndex = 0
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.PoolDetail1)
        Me.TabPage1.Location = New System.Drawing.Point(4, 22)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage1.Size = New System.Drawing.Size(635, 415)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "TabPage1"
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'PoolDetail1
        '
        Me.PoolDetail1.BackColor = System.Drawing.Color.Transparent
        Me.PoolDetail1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PoolDetail1.Location = New System.Drawing.Point(3, 3)
        Me.PoolDetail1.Name = "PoolDetail1"
        Me.PoolDetail1.Pool = Nothing
        Me.PoolDetail1.Size = New System.Drawing.Size(629, 409)
        Me.PoolDetail1.TabIndex = 0
        '
        'TabPage2
        '
        Me.TabPage2.Location = New System.Drawing.Point(4, 22)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage2.Size = New System.Drawing.Size(635, 413)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "TabPage2"
        Me.TabPage2.UseVisualStyleBackColor = True
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.BackColor = System.Drawing.Color.Transparent
        Me.Label3.Dock = System.Windows.Forms.DockStyle.Top
        Me.Label3.Font = AppStyle.BoldFont
        Me.Label3.Location = New System.Drawing.Point(0, 0)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(67, 13)
        Me.Label3.TabIndex = 1
        Me.Label3.Text = "Cost Pools"
        '
        'pnlMiddle
        '
        Me.pnlMiddle.Controls.Add(Me.SplitterMiddle)
        Me.pnlMiddle.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlMiddle.Location = New System.Drawing.Point(0, 10)
        Me.pnlMiddle.Name = "pnlMiddle"
        Me.pnlMiddle.Padding = New System.Windows.Forms.Padding(5)
        Me.pnlMiddle.Size = New System.Drawing.Size(897, 464)
        Me.pnlMiddle.TabIndex = 4
        '
        'RateModelEditor
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.Font = AppStyle.NormalFont
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(897, 503)
        Me.Controls.Add(Me.pnlMiddle)
        Me.Controls.Add(Me.pnlBottom)
        Me.Controls.Add(Me.pnlTop)
        Me.Name = "RateModelEditor"
        Me.Text = "RateModelEditor"
        Me.SplitterMiddle.Panel1.ResumeLayout(False)
        Me.SplitterMiddle.Panel2.ResumeLayout(False)
        Me.SplitterMiddle.Panel2.PerformLayout()
        CType(Me.SplitterMiddle, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitterMiddle.ResumeLayout(False)
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel1.PerformLayout()
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        Me.SplitContainer1.Panel2.PerformLayout()
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.ResumeLayout(False)
        Me.ctxtAccount.ResumeLayout(False)
        Me.ctxtAllocation.ResumeLayout(False)
        Me.tbcPools.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.pnlMiddle.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents pnlTop As System.Windows.Forms.Panel
    Friend WithEvents pnlBottom As System.Windows.Forms.Panel
    Friend WithEvents SplitterMiddle As System.Windows.Forms.SplitContainer
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents tvAccounts As System.Windows.Forms.TreeView
    Friend WithEvents pnlMiddle As System.Windows.Forms.Panel
    Friend WithEvents tbcPools As System.Windows.Forms.TabControl
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents PoolDetail1 As CALTATEC.OBTELIN.PoolDetailPanel
    Friend WithEvents tvAllocations As System.Windows.Forms.TreeView
    Friend WithEvents ctxtAccount As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents ctAddAccountToPoolComp As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ctAddAccountToBaseComp As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ctxtAllocation As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents ctAddAllocationToPoolComp As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ctAddAllocationToBaseComp As System.Windows.Forms.ToolStripMenuItem
End Class
