Imports Infragistics.Win.UltraWinToolbars

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class BudgetAccountView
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(BudgetAccountView))
        Me.BudgetAccountView_Fill_Panel = New System.Windows.Forms.Panel()
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.tvAccounts = New System.Windows.Forms.TreeView()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.EntryGrid = New CALTATEC.OBTELIN.BudgetEntryGrid()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.gbBudgetMethod = New System.Windows.Forms.GroupBox()
        Me.optBMCalculated = New System.Windows.Forms.RadioButton()
        Me.optBMDetailed = New System.Windows.Forms.RadioButton()
        Me.optBMFixed = New System.Windows.Forms.RadioButton()
        Me.optBMEscalation = New System.Windows.Forms.RadioButton()
        Me.lblCategory = New System.Windows.Forms.Label()
        Me.lblAccount = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.lblExpenseType = New System.Windows.Forms.Label()
        Me._BudgetAccountView_Toolbars_Dock_Area_Left = New Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea()
        Me.ToolbarManager = New Infragistics.Win.UltraWinToolbars.UltraToolbarsManager(Me.components)
        Me._BudgetAccountView_Toolbars_Dock_Area_Right = New Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea()
        Me._BudgetAccountView_Toolbars_Dock_Area_Top = New Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea()
        Me._BudgetAccountView_Toolbars_Dock_Area_Bottom = New Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea()
        Me.BudgetAccountView_Fill_Panel.SuspendLayout()
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.gbBudgetMethod.SuspendLayout()
        CType(Me.ToolbarManager, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'BudgetAccountView_Fill_Panel
        '
        Me.BudgetAccountView_Fill_Panel.Controls.Add(Me.SplitContainer1)
        Me.BudgetAccountView_Fill_Panel.Cursor = System.Windows.Forms.Cursors.Default
        Me.BudgetAccountView_Fill_Panel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.BudgetAccountView_Fill_Panel.Location = New System.Drawing.Point(0, 0)
        Me.BudgetAccountView_Fill_Panel.Name = "BudgetAccountView_Fill_Panel"
        Me.BudgetAccountView_Fill_Panel.Size = New System.Drawing.Size(940, 489)
        Me.BudgetAccountView_Fill_Panel.TabIndex = 0
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer1.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer1.Name = "SplitContainer1"
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.tvAccounts)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.Panel2)
        Me.SplitContainer1.Panel2.Controls.Add(Me.Panel1)
        Me.SplitContainer1.Size = New System.Drawing.Size(940, 489)
        Me.SplitContainer1.SplitterDistance = 245
        Me.SplitContainer1.SplitterWidth = 3
        Me.SplitContainer1.TabIndex = 0
        '
        'tvAccounts
        '
        Me.tvAccounts.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tvAccounts.FullRowSelect = True
        Me.tvAccounts.HideSelection = False
        Me.tvAccounts.Location = New System.Drawing.Point(0, 0)
        Me.tvAccounts.Name = "tvAccounts"
        Me.tvAccounts.Size = New System.Drawing.Size(245, 489)
        Me.tvAccounts.TabIndex = 4
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.EntryGrid)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel2.Location = New System.Drawing.Point(0, 82)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Padding = New System.Windows.Forms.Padding(8)
        Me.Panel2.Size = New System.Drawing.Size(692, 407)
        Me.Panel2.TabIndex = 27
        '
        'EntryGrid
        '
        Me.EntryGrid.AccountId = ""
        Me.EntryGrid.AccountIds = CType(resources.GetObject("EntryGrid.AccountIds"), System.Collections.Generic.List(Of String))
        Me.EntryGrid.Amount = CType(0.0!, Single)
        Me.EntryGrid.Budget = Nothing
        Me.EntryGrid.Description = ""
        Me.EntryGrid.Dock = System.Windows.Forms.DockStyle.Fill
        Me.EntryGrid.EmployeeId = Nothing
        Me.EntryGrid.JobId = Nothing
        Me.EntryGrid.Location = New System.Drawing.Point(8, 8)
        Me.EntryGrid.Margin = New System.Windows.Forms.Padding(8)
        Me.EntryGrid.Name = "EntryGrid"
        Me.EntryGrid.Quantity = CType(0.0!, Single)
        Me.EntryGrid.Rate = CType(0.0!, Single)
        Me.EntryGrid.Size = New System.Drawing.Size(676, 391)
        Me.EntryGrid.TabIndex = 21
        Me.EntryGrid.Unit = 0
        Me.EntryGrid.ViewMode = ""
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.gbBudgetMethod)
        Me.Panel1.Controls.Add(Me.lblCategory)
        Me.Panel1.Controls.Add(Me.lblAccount)
        Me.Panel1.Controls.Add(Me.Label3)
        Me.Panel1.Controls.Add(Me.Label1)
        Me.Panel1.Controls.Add(Me.lblExpenseType)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel1.Location = New System.Drawing.Point(0, 0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Padding = New System.Windows.Forms.Padding(8)
        Me.Panel1.Size = New System.Drawing.Size(692, 82)
        Me.Panel1.TabIndex = 26
        '
        'gbBudgetMethod
        '
        Me.gbBudgetMethod.Controls.Add(Me.optBMCalculated)
        Me.gbBudgetMethod.Controls.Add(Me.optBMDetailed)
        Me.gbBudgetMethod.Controls.Add(Me.optBMFixed)
        Me.gbBudgetMethod.Controls.Add(Me.optBMEscalation)
        Me.gbBudgetMethod.Location = New System.Drawing.Point(326, 11)
        Me.gbBudgetMethod.Name = "gbBudgetMethod"
        Me.gbBudgetMethod.Size = New System.Drawing.Size(255, 62)
        Me.gbBudgetMethod.TabIndex = 19
        Me.gbBudgetMethod.TabStop = False
        Me.gbBudgetMethod.Text = "Budgeting Method"
        '
        'optBMCalculated
        '
        Me.optBMCalculated.AutoSize = True
        Me.optBMCalculated.Location = New System.Drawing.Point(133, 36)
        Me.optBMCalculated.Name = "optBMCalculated"
        Me.optBMCalculated.Size = New System.Drawing.Size(75, 17)
        Me.optBMCalculated.TabIndex = 8
        Me.optBMCalculated.TabStop = True
        Me.optBMCalculated.Tag = "4"
        Me.optBMCalculated.Text = "Calculated"
        Me.optBMCalculated.UseVisualStyleBackColor = True
        '
        'optBMDetailed
        '
        Me.optBMDetailed.AutoSize = True
        Me.optBMDetailed.Location = New System.Drawing.Point(133, 16)
        Me.optBMDetailed.Name = "optBMDetailed"
        Me.optBMDetailed.Size = New System.Drawing.Size(101, 17)
        Me.optBMDetailed.TabIndex = 7
        Me.optBMDetailed.TabStop = True
        Me.optBMDetailed.Tag = "3"
        Me.optBMDetailed.Text = "Detailed Budget"
        Me.optBMDetailed.UseVisualStyleBackColor = True
        '
        'optBMFixed
        '
        Me.optBMFixed.AutoSize = True
        Me.optBMFixed.Location = New System.Drawing.Point(11, 36)
        Me.optBMFixed.Name = "optBMFixed"
        Me.optBMFixed.Size = New System.Drawing.Size(89, 17)
        Me.optBMFixed.TabIndex = 6
        Me.optBMFixed.TabStop = True
        Me.optBMFixed.Tag = "2"
        Me.optBMFixed.Text = "Fixed Amount"
        Me.optBMFixed.UseVisualStyleBackColor = True
        '
        'optBMEscalation
        '
        Me.optBMEscalation.AutoSize = True
        Me.optBMEscalation.Location = New System.Drawing.Point(11, 16)
        Me.optBMEscalation.Name = "optBMEscalation"
        Me.optBMEscalation.Size = New System.Drawing.Size(114, 17)
        Me.optBMEscalation.TabIndex = 5
        Me.optBMEscalation.TabStop = True
        Me.optBMEscalation.Tag = "1"
        Me.optBMEscalation.Text = "Escalation Percent"
        Me.optBMEscalation.UseVisualStyleBackColor = True
        '
        'lblCategory
        '
        Me.lblCategory.AutoEllipsis = True
        Me.lblCategory.AutoSize = True
        Me.lblCategory.Location = New System.Drawing.Point(95, 50)
        Me.lblCategory.Name = "lblCategory"
        Me.lblCategory.Size = New System.Drawing.Size(33, 13)
        Me.lblCategory.TabIndex = 25
        Me.lblCategory.Text = "Other"
        Me.lblCategory.Visible = False
        '
        'lblAccount
        '
        Me.lblAccount.AutoEllipsis = True
        Me.lblAccount.AutoSize = True
        Me.lblAccount.Font = AppStyle.BoldFont
        Me.lblAccount.Location = New System.Drawing.Point(11, 11)
        Me.lblAccount.Name = "lblAccount"
        Me.lblAccount.Size = New System.Drawing.Size(54, 13)
        Me.lblAccount.TabIndex = 17
        Me.lblAccount.Text = "Account"
        Me.lblAccount.UseMnemonic = False
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(11, 50)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(52, 13)
        Me.Label3.TabIndex = 24
        Me.Label3.Text = "Category:"
        Me.Label3.Visible = False
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(11, 29)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(78, 13)
        Me.Label1.TabIndex = 22
        Me.Label1.Text = "Expense Type:"
        '
        'lblExpenseType
        '
        Me.lblExpenseType.AutoEllipsis = True
        Me.lblExpenseType.AutoSize = True
        Me.lblExpenseType.Location = New System.Drawing.Point(95, 29)
        Me.lblExpenseType.Name = "lblExpenseType"
        Me.lblExpenseType.Size = New System.Drawing.Size(35, 13)
        Me.lblExpenseType.TabIndex = 23
        Me.lblExpenseType.Text = "Direct"
        '
        '_BudgetAccountView_Toolbars_Dock_Area_Left
        '
        Me._BudgetAccountView_Toolbars_Dock_Area_Left.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping
        Me._BudgetAccountView_Toolbars_Dock_Area_Left.BackColor = System.Drawing.SystemColors.Control
        Me._BudgetAccountView_Toolbars_Dock_Area_Left.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Left
        Me._BudgetAccountView_Toolbars_Dock_Area_Left.ForeColor = System.Drawing.SystemColors.ControlText
        Me._BudgetAccountView_Toolbars_Dock_Area_Left.Location = New System.Drawing.Point(0, 0)
        Me._BudgetAccountView_Toolbars_Dock_Area_Left.Name = "_BudgetAccountView_Toolbars_Dock_Area_Left"
        Me._BudgetAccountView_Toolbars_Dock_Area_Left.Size = New System.Drawing.Size(0, 489)
        Me._BudgetAccountView_Toolbars_Dock_Area_Left.ToolbarsManager = Me.ToolbarManager
        '
        'ToolbarManager
        '
        Me.ToolbarManager.DesignerFlags = 1
        Me.ToolbarManager.DockWithinContainer = Me
        Me.ToolbarManager.DockWithinContainerBaseType = GetType(System.Windows.Forms.Form)
        '
        '_BudgetAccountView_Toolbars_Dock_Area_Right
        '
        Me._BudgetAccountView_Toolbars_Dock_Area_Right.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping
        Me._BudgetAccountView_Toolbars_Dock_Area_Right.BackColor = System.Drawing.SystemColors.Control
        Me._BudgetAccountView_Toolbars_Dock_Area_Right.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Right
        Me._BudgetAccountView_Toolbars_Dock_Area_Right.ForeColor = System.Drawing.SystemColors.ControlText
        Me._BudgetAccountView_Toolbars_Dock_Area_Right.Location = New System.Drawing.Point(940, 0)
        Me._BudgetAccountView_Toolbars_Dock_Area_Right.Name = "_BudgetAccountView_Toolbars_Dock_Area_Right"
        Me._BudgetAccountView_Toolbars_Dock_Area_Right.Size = New System.Drawing.Size(0, 489)
        Me._BudgetAccountView_Toolbars_Dock_Area_Right.ToolbarsManager = Me.ToolbarManager
        '
        '_BudgetAccountView_Toolbars_Dock_Area_Top
        '
        Me._BudgetAccountView_Toolbars_Dock_Area_Top.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping
        Me._BudgetAccountView_Toolbars_Dock_Area_Top.BackColor = System.Drawing.SystemColors.Control
        Me._BudgetAccountView_Toolbars_Dock_Area_Top.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Top
        Me._BudgetAccountView_Toolbars_Dock_Area_Top.ForeColor = System.Drawing.SystemColors.ControlText
        Me._BudgetAccountView_Toolbars_Dock_Area_Top.Location = New System.Drawing.Point(0, 0)
        Me._BudgetAccountView_Toolbars_Dock_Area_Top.Name = "_BudgetAccountView_Toolbars_Dock_Area_Top"
        Me._BudgetAccountView_Toolbars_Dock_Area_Top.Size = New System.Drawing.Size(940, 0)
        Me._BudgetAccountView_Toolbars_Dock_Area_Top.ToolbarsManager = Me.ToolbarManager
        '
        '_BudgetAccountView_Toolbars_Dock_Area_Bottom
        '
        Me._BudgetAccountView_Toolbars_Dock_Area_Bottom.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping
        Me._BudgetAccountView_Toolbars_Dock_Area_Bottom.BackColor = System.Drawing.SystemColors.Control
        Me._BudgetAccountView_Toolbars_Dock_Area_Bottom.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Bottom
        Me._BudgetAccountView_Toolbars_Dock_Area_Bottom.ForeColor = System.Drawing.SystemColors.ControlText
        Me._BudgetAccountView_Toolbars_Dock_Area_Bottom.Location = New System.Drawing.Point(0, 489)
        Me._BudgetAccountView_Toolbars_Dock_Area_Bottom.Name = "_BudgetAccountView_Toolbars_Dock_Area_Bottom"
        Me._BudgetAccountView_Toolbars_Dock_Area_Bottom.Size = New System.Drawing.Size(940, 0)
        Me._BudgetAccountView_Toolbars_Dock_Area_Bottom.ToolbarsManager = Me.ToolbarManager
        '
        'BudgetAccountView
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.Font = AppStyle.NormalFont
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(940, 489)
        Me.Controls.Add(Me.BudgetAccountView_Fill_Panel)
        Me.Controls.Add(Me._BudgetAccountView_Toolbars_Dock_Area_Left)
        Me.Controls.Add(Me._BudgetAccountView_Toolbars_Dock_Area_Right)
        Me.Controls.Add(Me._BudgetAccountView_Toolbars_Dock_Area_Top)
        Me.Controls.Add(Me._BudgetAccountView_Toolbars_Dock_Area_Bottom)
        Me.Name = "BudgetAccountView"
        Me.Text = "Accounts"
        Me.BudgetAccountView_Fill_Panel.ResumeLayout(False)
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.gbBudgetMethod.ResumeLayout(False)
        Me.gbBudgetMethod.PerformLayout()
        CType(Me.ToolbarManager, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents ToolbarManager As Infragistics.Win.UltraWinToolbars.UltraToolbarsManager
    Friend WithEvents BudgetAccountView_Fill_Panel As System.Windows.Forms.Panel
    Friend WithEvents _BudgetAccountView_Toolbars_Dock_Area_Left As Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea
    Friend WithEvents _BudgetAccountView_Toolbars_Dock_Area_Right As Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea
    Friend WithEvents _BudgetAccountView_Toolbars_Dock_Area_Top As Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea
    Friend WithEvents _BudgetAccountView_Toolbars_Dock_Area_Bottom As Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Friend WithEvents tvAccounts As System.Windows.Forms.TreeView
    Friend WithEvents gbBudgetMethod As System.Windows.Forms.GroupBox
    Friend WithEvents optBMDetailed As System.Windows.Forms.RadioButton
    Friend WithEvents optBMFixed As System.Windows.Forms.RadioButton
    Friend WithEvents optBMEscalation As System.Windows.Forms.RadioButton
    Friend WithEvents lblAccount As System.Windows.Forms.Label
    Friend WithEvents EntryGrid As CALTATEC.OBTELIN.BudgetEntryGrid
    Friend WithEvents lblExpenseType As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents optBMCalculated As System.Windows.Forms.RadioButton
    Friend WithEvents lblCategory As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
End Class
