<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class BudgetReportView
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
        Dim DateButton1 As Infragistics.Win.UltraWinSchedule.CalendarCombo.DateButton = New Infragistics.Win.UltraWinSchedule.CalendarCombo.DateButton()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(BudgetReportView))
        Me.ToolbarManager = New Infragistics.Win.UltraWinToolbars.UltraToolbarsManager(Me.components)
        Me.BudgetReportView_Fill_Panel = New System.Windows.Forms.Panel
        Me.tbAccountChoice = New ExpenseAccountPicker
        Me.tbEndDate = New Infragistics.Win.UltraWinSchedule.UltraCalendarCombo
        Me.wv = New SpreadsheetGear.Windows.Forms.WorkbookView
        Me.FormulaBar = New SpreadsheetGear.Windows.Forms.FormulaBar
        Me.tbJobChoice = New SingleJobPicker
        Me.tbJobList = New MultiJobPicker
        Me._BudgetReportView_Toolbars_Dock_Area_Left = New Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea
        Me._BudgetReportView_Toolbars_Dock_Area_Right = New Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea
        Me._BudgetReportView_Toolbars_Dock_Area_Top = New Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea
        Me._BudgetReportView_Toolbars_Dock_Area_Bottom = New Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea
        Me.tbDateRange = New DateRangeTool
        CType(Me.ToolbarManager, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.BudgetReportView_Fill_Panel.SuspendLayout()
        CType(Me.tbEndDate, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'ToolbarManager
        '
        Me.ToolbarManager.DesignerFlags = 1
        Me.ToolbarManager.DockWithinContainer = Me
        Me.ToolbarManager.DockWithinContainerBaseType = GetType(System.Windows.Forms.Form)
        Me.ToolbarManager.ShowFullMenusDelay = 500
        '
        'BudgetReportView_Fill_Panel
        '
        Me.BudgetReportView_Fill_Panel.Controls.Add(Me.tbDateRange)
        Me.BudgetReportView_Fill_Panel.Controls.Add(Me.tbAccountChoice)
        Me.BudgetReportView_Fill_Panel.Controls.Add(Me.tbEndDate)
        Me.BudgetReportView_Fill_Panel.Controls.Add(Me.wv)
        Me.BudgetReportView_Fill_Panel.Controls.Add(Me.tbJobChoice)
        Me.BudgetReportView_Fill_Panel.Controls.Add(Me.tbJobList)
        Me.BudgetReportView_Fill_Panel.Controls.Add(Me.FormulaBar)
        Me.BudgetReportView_Fill_Panel.Cursor = System.Windows.Forms.Cursors.Default
        Me.BudgetReportView_Fill_Panel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.BudgetReportView_Fill_Panel.Location = New System.Drawing.Point(0, 0)
        Me.BudgetReportView_Fill_Panel.Name = "BudgetReportView_Fill_Panel"
        Me.BudgetReportView_Fill_Panel.Size = New System.Drawing.Size(1133, 525)
        Me.BudgetReportView_Fill_Panel.TabIndex = 0
        '
        'tbAccountChoice
        '
        Me.tbAccountChoice.Location = New System.Drawing.Point(518, 37)
        Me.tbAccountChoice.Model = Nothing
        Me.tbAccountChoice.Name = "tbAccountChoice"
        Me.tbAccountChoice.Size = New System.Drawing.Size(290, 405)
        Me.tbAccountChoice.TabIndex = 15
        '
        'tbEndDate
        '
        Me.tbEndDate.BackColor = System.Drawing.SystemColors.Window
        Me.tbEndDate.DateButtons.Add(DateButton1)
        Me.tbEndDate.Location = New System.Drawing.Point(320, 411)
        Me.tbEndDate.Name = "tbEndDate"
        Me.tbEndDate.NonAutoSizeHeight = 21
        Me.tbEndDate.NullDateLabel = ""
        Me.tbEndDate.Size = New System.Drawing.Size(125, 21)
        Me.tbEndDate.TabIndex = 14
        Me.tbEndDate.Value = ""
        '
        'wv
        '
        Me.wv.FormulaBar = Me.FormulaBar
        Me.wv.Location = New System.Drawing.Point(10, 350)
        Me.wv.Name = "wv"
        Me.wv.Size = New System.Drawing.Size(272, 105)
        Me.wv.TabIndex = 7
        Me.wv.WorkbookSetState = resources.GetString("wv.WorkbookSetState")
        '
        'FormulaBar
        '
        Me.FormulaBar.Dock = System.Windows.Forms.DockStyle.Top
        Me.FormulaBar.Location = New System.Drawing.Point(0, 0)
        Me.FormulaBar.Name = "FormulaBar"
        Me.FormulaBar.Size = New System.Drawing.Size(1133, 27)
        Me.FormulaBar.TabIndex = 6
        Me.FormulaBar.TabStop = False
        Me.FormulaBar.Visible = False
        '
        'tbJobChoice
        '
        Me.tbJobChoice.Location = New System.Drawing.Point(262, 37)
        Me.tbJobChoice.Model = Nothing
        Me.tbJobChoice.Name = "tbJobChoice"
        Me.tbJobChoice.Size = New System.Drawing.Size(241, 299)
        Me.tbJobChoice.TabIndex = 9
        '
        'tbJobList
        '
        Me.tbJobList.Location = New System.Drawing.Point(10, 37)
        Me.tbJobList.Model = Nothing
        Me.tbJobList.Name = "tbJobList"
        Me.tbJobList.Size = New System.Drawing.Size(241, 299)
        Me.tbJobList.TabIndex = 8
        '
        '_BudgetReportView_Toolbars_Dock_Area_Left
        '
        Me._BudgetReportView_Toolbars_Dock_Area_Left.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping
        Me._BudgetReportView_Toolbars_Dock_Area_Left.BackColor = System.Drawing.SystemColors.Control
        Me._BudgetReportView_Toolbars_Dock_Area_Left.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Left
        Me._BudgetReportView_Toolbars_Dock_Area_Left.ForeColor = System.Drawing.SystemColors.ControlText
        Me._BudgetReportView_Toolbars_Dock_Area_Left.Location = New System.Drawing.Point(0, 0)
        Me._BudgetReportView_Toolbars_Dock_Area_Left.Name = "_BudgetReportView_Toolbars_Dock_Area_Left"
        Me._BudgetReportView_Toolbars_Dock_Area_Left.Size = New System.Drawing.Size(0, 525)
        Me._BudgetReportView_Toolbars_Dock_Area_Left.ToolbarsManager = Me.ToolbarManager
        '
        '_BudgetReportView_Toolbars_Dock_Area_Right
        '
        Me._BudgetReportView_Toolbars_Dock_Area_Right.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping
        Me._BudgetReportView_Toolbars_Dock_Area_Right.BackColor = System.Drawing.SystemColors.Control
        Me._BudgetReportView_Toolbars_Dock_Area_Right.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Right
        Me._BudgetReportView_Toolbars_Dock_Area_Right.ForeColor = System.Drawing.SystemColors.ControlText
        Me._BudgetReportView_Toolbars_Dock_Area_Right.Location = New System.Drawing.Point(1133, 0)
        Me._BudgetReportView_Toolbars_Dock_Area_Right.Name = "_BudgetReportView_Toolbars_Dock_Area_Right"
        Me._BudgetReportView_Toolbars_Dock_Area_Right.Size = New System.Drawing.Size(0, 525)
        Me._BudgetReportView_Toolbars_Dock_Area_Right.ToolbarsManager = Me.ToolbarManager
        '
        '_BudgetReportView_Toolbars_Dock_Area_Top
        '
        Me._BudgetReportView_Toolbars_Dock_Area_Top.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping
        Me._BudgetReportView_Toolbars_Dock_Area_Top.BackColor = System.Drawing.SystemColors.Control
        Me._BudgetReportView_Toolbars_Dock_Area_Top.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Top
        Me._BudgetReportView_Toolbars_Dock_Area_Top.ForeColor = System.Drawing.SystemColors.ControlText
        Me._BudgetReportView_Toolbars_Dock_Area_Top.Location = New System.Drawing.Point(0, 0)
        Me._BudgetReportView_Toolbars_Dock_Area_Top.Name = "_BudgetReportView_Toolbars_Dock_Area_Top"
        Me._BudgetReportView_Toolbars_Dock_Area_Top.Size = New System.Drawing.Size(1133, 0)
        Me._BudgetReportView_Toolbars_Dock_Area_Top.ToolbarsManager = Me.ToolbarManager
        '
        '_BudgetReportView_Toolbars_Dock_Area_Bottom
        '
        Me._BudgetReportView_Toolbars_Dock_Area_Bottom.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping
        Me._BudgetReportView_Toolbars_Dock_Area_Bottom.BackColor = System.Drawing.SystemColors.Control
        Me._BudgetReportView_Toolbars_Dock_Area_Bottom.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Bottom
        Me._BudgetReportView_Toolbars_Dock_Area_Bottom.ForeColor = System.Drawing.SystemColors.ControlText
        Me._BudgetReportView_Toolbars_Dock_Area_Bottom.Location = New System.Drawing.Point(0, 525)
        Me._BudgetReportView_Toolbars_Dock_Area_Bottom.Name = "_BudgetReportView_Toolbars_Dock_Area_Bottom"
        Me._BudgetReportView_Toolbars_Dock_Area_Bottom.Size = New System.Drawing.Size(1133, 0)
        Me._BudgetReportView_Toolbars_Dock_Area_Bottom.ToolbarsManager = Me.ToolbarManager
        '
        'tbDateRange
        '
        Me.tbDateRange.Location = New System.Drawing.Point(833, 37)
        Me.tbDateRange.Name = "tbDateRange"
        Me.tbDateRange.Size = New System.Drawing.Size(217, 339)
        Me.tbDateRange.TabIndex = 16
        '
        'BudgetReportView
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.Font = AppStyle.NormalFont
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(1133, 525)
        Me.Controls.Add(Me.BudgetReportView_Fill_Panel)
        Me.Controls.Add(Me._BudgetReportView_Toolbars_Dock_Area_Left)
        Me.Controls.Add(Me._BudgetReportView_Toolbars_Dock_Area_Right)
        Me.Controls.Add(Me._BudgetReportView_Toolbars_Dock_Area_Top)
        Me.Controls.Add(Me._BudgetReportView_Toolbars_Dock_Area_Bottom)
        Me.Name = "BudgetReportView"
        Me.Text = "BudgetReportView"
        CType(Me.ToolbarManager, System.ComponentModel.ISupportInitialize).EndInit()
        Me.BudgetReportView_Fill_Panel.ResumeLayout(False)
        Me.BudgetReportView_Fill_Panel.PerformLayout()
        CType(Me.tbEndDate, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents ToolbarManager As Infragistics.Win.UltraWinToolbars.UltraToolbarsManager
    Friend WithEvents BudgetReportView_Fill_Panel As System.Windows.Forms.Panel
    Friend WithEvents _BudgetReportView_Toolbars_Dock_Area_Left As Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea
    Friend WithEvents _BudgetReportView_Toolbars_Dock_Area_Right As Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea
    Friend WithEvents _BudgetReportView_Toolbars_Dock_Area_Top As Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea
    Friend WithEvents _BudgetReportView_Toolbars_Dock_Area_Bottom As Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea
    Friend WithEvents FormulaBar As SpreadsheetGear.Windows.Forms.FormulaBar
    Friend WithEvents wv As SpreadsheetGear.Windows.Forms.WorkbookView
    Friend WithEvents tbJobChoice As CALTATEC.OBTELIN.SingleJobPicker
    Friend WithEvents tbJobList As CALTATEC.OBTELIN.MultiJobPicker
    Friend WithEvents tbEndDate As Infragistics.Win.UltraWinSchedule.UltraCalendarCombo
    Friend WithEvents tbAccountChoice As ExpenseAccountPicker
    Friend WithEvents tbDateRange As CALTATEC.OBTELIN.DateRangeTool
End Class
