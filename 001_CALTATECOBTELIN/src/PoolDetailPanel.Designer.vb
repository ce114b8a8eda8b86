<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PoolDetailPanel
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
        Me.components = New System.ComponentModel.Container()
        Me.lblPool = New System.Windows.Forms.Label()
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.lvPoolComponents = New System.Windows.Forms.ListView()
        Me.chPoolName = New System.Windows.Forms.ColumnHeader()
        Me.chPoolSource = New System.Windows.Forms.ColumnHeader()
        Me.ctxtComponent = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.ctRemoveComponent = New System.Windows.Forms.ToolStripMenuItem()
        Me.lblPoolComponents = New System.Windows.Forms.Label()
        Me.lvBaseComponents = New System.Windows.Forms.ListView()
        Me.chBaseName = New System.Windows.Forms.ColumnHeader()
        Me.chBaseSource = New System.Windows.Forms.ColumnHeader()
        Me.pnlAllocationCenter = New System.Windows.Forms.Panel()
        Me.AllocationCenterBaseEditor1 = New CALTATEC.OBTELIN.AllocationCenterBaseEditor()
        Me.pnlUnits = New System.Windows.Forms.Panel()
        Me.txtAllocationUnits = New System.Windows.Forms.TextBox()
        Me.lblAllocationUnits = New System.Windows.Forms.Label()
        Me.lblBaseComponents = New System.Windows.Forms.Label()
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        Me.ctxtComponent.SuspendLayout()
        Me.pnlAllocationCenter.SuspendLayout()
        Me.pnlUnits.SuspendLayout()
        Me.SuspendLayout()
        '
        'lblPool
        '
        Me.lblPool.AutoSize = True
        Me.lblPool.BackColor = System.Drawing.Color.Transparent
        Me.lblPool.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblPool.Font = AppStyle.BoldFont
        Me.lblPool.Location = New System.Drawing.Point(0, 0)
        Me.lblPool.Name = "lblPool"
        Me.lblPool.Padding = New System.Windows.Forms.Padding(0, 0, 0, 5)
        Me.lblPool.Size = New System.Drawing.Size(0, 18)
        Me.lblPool.TabIndex = 0
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer1.Location = New System.Drawing.Point(0, 18)
        Me.SplitContainer1.Name = "SplitContainer1"
        Me.SplitContainer1.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.lvPoolComponents)
        Me.SplitContainer1.Panel1.Controls.Add(Me.lblPoolComponents)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.lvBaseComponents)
        Me.SplitContainer1.Panel2.Controls.Add(Me.pnlAllocationCenter)
        Me.SplitContainer1.Panel2.Controls.Add(Me.lblBaseComponents)
        Me.SplitContainer1.Size = New System.Drawing.Size(629, 391)
        Me.SplitContainer1.SplitterDistance = 190
        Me.SplitContainer1.SplitterWidth = 3
        Me.SplitContainer1.TabIndex = 1
        '
        'lvPoolComponents
        '
        Me.lvPoolComponents.AllowDrop = True
        Me.lvPoolComponents.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.chPoolName, Me.chPoolSource})
        Me.lvPoolComponents.ContextMenuStrip = Me.ctxtComponent
        Me.lvPoolComponents.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lvPoolComponents.FullRowSelect = True
        Me.lvPoolComponents.HideSelection = False
        Me.lvPoolComponents.Location = New System.Drawing.Point(0, 13)
        Me.lvPoolComponents.Name = "lvPoolComponents"
        Me.lvPoolComponents.Size = New System.Drawing.Size(629, 177)
        Me.lvPoolComponents.TabIndex = 1
        Me.lvPoolComponents.UseCompatibleStateImageBehavior = False
        Me.lvPoolComponents.View = System.Windows.Forms.View.Details
        '
        'chPoolName
        '
        Me.chPoolName.Text = "Component"
        Me.chPoolName.Width = 400
        '
        'chPoolSource
        '
        Me.chPoolSource.Text = "Source"
        Me.chPoolSource.Width = 150
        '
        'ctxtComponent
        '
        Me.ctxtComponent.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ctRemoveComponent})
        Me.ctxtComponent.Name = "ctxtComponent"
        Me.ctxtComponent.ShowImageMargin = False
        Me.ctxtComponent.Size = New System.Drawing.Size(118, 26)
        '
        'ctRemoveComponent
        '
        Me.ctRemoveComponent.Name = "ctRemoveComponent"
        Me.ctRemoveComponent.Size = New System.Drawing.Size(117, 22)
        Me.ctRemoveComponent.Text = "Remove"
        '
        'lblPoolComponents
        '
        Me.lblPoolComponents.AutoSize = True
        Me.lblPoolComponents.BackColor = System.Drawing.Color.Transparent
        Me.lblPoolComponents.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblPoolComponents.Font = AppStyle.BoldFont
        Me.lblPoolComponents.Location = New System.Drawing.Point(0, 0)
        Me.lblPoolComponents.Name = "lblPoolComponents"
        Me.lblPoolComponents.Size = New System.Drawing.Size(107, 13)
        Me.lblPoolComponents.TabIndex = 0
        Me.lblPoolComponents.Text = "Pool Components"
        '
        'lvBaseComponents
        '
        Me.lvBaseComponents.AllowDrop = True
        Me.lvBaseComponents.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.chBaseName, Me.chBaseSource})
        Me.lvBaseComponents.ContextMenuStrip = Me.ctxtComponent
        Me.lvBaseComponents.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lvBaseComponents.FullRowSelect = True
        Me.lvBaseComponents.HideSelection = False
        Me.lvBaseComponents.Location = New System.Drawing.Point(0, 13)
        Me.lvBaseComponents.Name = "lvBaseComponents"
        Me.lvBaseComponents.Size = New System.Drawing.Size(629, 185)
        Me.lvBaseComponents.TabIndex = 1
        Me.lvBaseComponents.UseCompatibleStateImageBehavior = False
        Me.lvBaseComponents.View = System.Windows.Forms.View.Details
        '
        'chBaseName
        '
        Me.chBaseName.Text = "Component"
        Me.chBaseName.Width = 400
        '
        'chBaseSource
        '
        Me.chBaseSource.Text = "Source"
        Me.chBaseSource.Width = 150
        '
        'pnlAllocationCenter
        '
        Me.pnlAllocationCenter.Controls.Add(Me.AllocationCenterBaseEditor1)
        Me.pnlAllocationCenter.Controls.Add(Me.pnlUnits)
        Me.pnlAllocationCenter.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlAllocationCenter.Location = New System.Drawing.Point(0, 13)
        Me.pnlAllocationCenter.Name = "pnlAllocationCenter"
        Me.pnlAllocationCenter.Size = New System.Drawing.Size(629, 185)
        Me.pnlAllocationCenter.TabIndex = 2
        Me.pnlAllocationCenter.Visible = False
        '
        'AllocationCenterBaseEditor1
        '
        Me.AllocationCenterBaseEditor1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.AllocationCenterBaseEditor1.Location = New System.Drawing.Point(0, 27)
        Me.AllocationCenterBaseEditor1.Name = "AllocationCenterBaseEditor1"
        Me.AllocationCenterBaseEditor1.Size = New System.Drawing.Size(629, 158)
        Me.AllocationCenterBaseEditor1.TabIndex = 1
        '
        'pnlUnits
        '
        Me.pnlUnits.Controls.Add(Me.txtAllocationUnits)
        Me.pnlUnits.Controls.Add(Me.lblAllocationUnits)
        Me.pnlUnits.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlUnits.Location = New System.Drawing.Point(0, 0)
        Me.pnlUnits.Name = "pnlUnits"
        Me.pnlUnits.Size = New System.Drawing.Size(629, 27)
        Me.pnlUnits.TabIndex = 0
        '
        'txtAllocationUnits
        '
        Me.txtAllocationUnits.Location = New System.Drawing.Point(100, 3)
        Me.txtAllocationUnits.Name = "txtAllocationUnits"
        Me.txtAllocationUnits.Size = New System.Drawing.Size(200, 20)
        Me.txtAllocationUnits.TabIndex = 1
        '
        'lblAllocationUnits
        '
        Me.lblAllocationUnits.AutoSize = True
        Me.lblAllocationUnits.Location = New System.Drawing.Point(3, 6)
        Me.lblAllocationUnits.Name = "lblAllocationUnits"
        Me.lblAllocationUnits.Size = New System.Drawing.Size(83, 13)
        Me.lblAllocationUnits.TabIndex = 0
        Me.lblAllocationUnits.Text = "Allocation units:"
        '
        'lblBaseComponents
        '
        Me.lblBaseComponents.AutoSize = True
        Me.lblBaseComponents.BackColor = System.Drawing.Color.Transparent
        Me.lblBaseComponents.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblBaseComponents.Font = AppStyle.BoldFont
        Me.lblBaseComponents.Location = New System.Drawing.Point(0, 0)
        Me.lblBaseComponents.Name = "lblBaseComponents"
        Me.lblBaseComponents.Size = New System.Drawing.Size(108, 13)
        Me.lblBaseComponents.TabIndex = 0
        Me.lblBaseComponents.Text = "Base Components"
        '
        'PoolDetailPanel
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.Font = AppStyle.NormalFont
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.Controls.Add(Me.SplitContainer1)
        Me.Controls.Add(Me.lblPool)
        Me.Name = "PoolDetailPanel"
        Me.Size = New System.Drawing.Size(629, 409)
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel1.PerformLayout()
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        Me.SplitContainer1.Panel2.PerformLayout()
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.ResumeLayout(False)
        Me.ctxtComponent.ResumeLayout(False)
        Me.pnlAllocationCenter.ResumeLayout(False)
        Me.pnlUnits.ResumeLayout(False)
        Me.pnlUnits.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblPool As System.Windows.Forms.Label
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Friend WithEvents lblPoolComponents As System.Windows.Forms.Label
    Friend WithEvents lvPoolComponents As System.Windows.Forms.ListView
    Friend WithEvents chPoolName As System.Windows.Forms.ColumnHeader
    Friend WithEvents chPoolSource As System.Windows.Forms.ColumnHeader
    Friend WithEvents lblBaseComponents As System.Windows.Forms.Label
    Friend WithEvents lvBaseComponents As System.Windows.Forms.ListView
    Friend WithEvents chBaseName As System.Windows.Forms.ColumnHeader
    Friend WithEvents chBaseSource As System.Windows.Forms.ColumnHeader
    Friend WithEvents pnlAllocationCenter As System.Windows.Forms.Panel
    Friend WithEvents pnlUnits As System.Windows.Forms.Panel
    Friend WithEvents lblAllocationUnits As System.Windows.Forms.Label
    Friend WithEvents txtAllocationUnits As System.Windows.Forms.TextBox
    Friend WithEvents AllocationCenterBaseEditor1 As CALTATEC.OBTELIN.AllocationCenterBaseEditor
    Friend WithEvents ctxtComponent As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents ctRemoveComponent As System.Windows.Forms.ToolStripMenuItem

End Class
