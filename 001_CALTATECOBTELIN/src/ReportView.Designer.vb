Imports CALTATEC.OBTELIN.Presentation.UIFramework
Imports SpreadsheetGear

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ReportView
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
        Dim ReportToolbar As Infragistics.Win.UltraWinToolbars.UltraToolbar = New Infragistics.Win.UltraWinToolbars.UltraToolbar("ReportToolbar")
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ReportView))
        Dim DateButton1 As Infragistics.Win.UltraWinSchedule.CalendarCombo.DateButton = New Infragistics.Win.UltraWinSchedule.CalendarCombo.DateButton
        Me.ToolbarManager = New Infragistics.Win.UltraWinToolbars.UltraToolbarsManager(Me.components)
        Me._IncurredCostWorksheet_Toolbars_Dock_Area_Top = New Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea
        Me._IncurredCostWorksheet_Toolbars_Dock_Area_Bottom = New Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea
        Me._IncurredCostWorksheet_Toolbars_Dock_Area_Left = New Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea
        Me._IncurredCostWorksheet_Toolbars_Dock_Area_Right = New Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea
        Me.IncurredCostWorksheet_Fill_Panel = New System.Windows.Forms.Panel
        Me.wv = New SpreadsheetGear.Windows.Forms.WorkbookView
        Me.tbJobChoice = New CALTATEC.OBTELIN.SingleJobPicker
        Me.FormulaBar = New SpreadsheetGear.Windows.Forms.FormulaBar
        Me.tbDateRange = New CALTATEC.OBTELIN.DateRangeTool
        Me.tbJobList = New CALTATEC.OBTELIN.MultiJobPicker
        Me._ReportView_Toolbars_Dock_Area_Left = New Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea
        Me._ReportView_Toolbars_Dock_Area_Right = New Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea
        Me._ReportView_Toolbars_Dock_Area_Top = New Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea
        Me._ReportView_Toolbars_Dock_Area_Bottom = New Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea
        Me.tbEndDate = New Infragistics.Win.UltraWinSchedule.UltraCalendarCombo
        CType(Me.ToolbarManager, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.IncurredCostWorksheet_Fill_Panel.SuspendLayout()
        CType(Me.tbEndDate, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'ToolbarManager
        '
        Me.ToolbarManager.DesignerFlags = 1
        Me.ToolbarManager.DockWithinContainer = Me
        Me.ToolbarManager.DockWithinContainerBaseType = GetType(System.Windows.Forms.Form)
        Me.ToolbarManager.MdiMergeable = False
        Me.ToolbarManager.ShowFullMenusDelay = 500
        ReportToolbar.DockedColumn = 0
        ReportToolbar.DockedRow = 0
        ReportToolbar.Text = "ReportToolbar"
        Me.ToolbarManager.Toolbars.AddRange(New Infragistics.Win.UltraWinToolbars.UltraToolbar() {ReportToolbar})
        '
        '_IncurredCostWorksheet_Toolbars_Dock_Area_Top
        '
        Me._IncurredCostWorksheet_Toolbars_Dock_Area_Top.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping
        Me._IncurredCostWorksheet_Toolbars_Dock_Area_Top.BackColor = System.Drawing.SystemColors.Control
        Me._IncurredCostWorksheet_Toolbars_Dock_Area_Top.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Top
        Me._IncurredCostWorksheet_Toolbars_Dock_Area_Top.ForeColor = System.Drawing.SystemColors.ControlText
        Me._IncurredCostWorksheet_Toolbars_Dock_Area_Top.Location = New System.Drawing.Point(0, 23)
        Me._IncurredCostWorksheet_Toolbars_Dock_Area_Top.Name = "_IncurredCostWorksheet_Toolbars_Dock_Area_Top"
        Me._IncurredCostWorksheet_Toolbars_Dock_Area_Top.Size = New System.Drawing.Size(1090, 23)
        Me._IncurredCostWorksheet_Toolbars_Dock_Area_Top.ToolbarsManager = Me.ToolbarManager
        '
        '_IncurredCostWorksheet_Toolbars_Dock_Area_Bottom
        '
        Me._IncurredCostWorksheet_Toolbars_Dock_Area_Bottom.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping
        Me._IncurredCostWorksheet_Toolbars_Dock_Area_Bottom.BackColor = System.Drawing.SystemColors.Control
        Me._IncurredCostWorksheet_Toolbars_Dock_Area_Bottom.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Bottom
        Me._IncurredCostWorksheet_Toolbars_Dock_Area_Bottom.ForeColor = System.Drawing.SystemColors.ControlText
        Me._IncurredCostWorksheet_Toolbars_Dock_Area_Bottom.Location = New System.Drawing.Point(0, 531)
        Me._IncurredCostWorksheet_Toolbars_Dock_Area_Bottom.Name = "_IncurredCostWorksheet_Toolbars_Dock_Area_Bottom"
        Me._IncurredCostWorksheet_Toolbars_Dock_Area_Bottom.Size = New System.Drawing.Size(1090, 0)
        Me._IncurredCostWorksheet_Toolbars_Dock_Area_Bottom.ToolbarsManager = Me.ToolbarManager
        '
        '_IncurredCostWorksheet_Toolbars_Dock_Area_Left
        '
        Me._IncurredCostWorksheet_Toolbars_Dock_Area_Left.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping
        Me._IncurredCostWorksheet_Toolbars_Dock_Area_Left.BackColor = System.Drawing.SystemColors.Control
        Me._IncurredCostWorksheet_Toolbars_Dock_Area_Left.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Left
        Me._IncurredCostWorksheet_Toolbars_Dock_Area_Left.ForeColor = System.Drawing.SystemColors.ControlText
        Me._IncurredCostWorksheet_Toolbars_Dock_Area_Left.Location = New System.Drawing.Point(0, 46)
        Me._IncurredCostWorksheet_Toolbars_Dock_Area_Left.Name = "_IncurredCostWorksheet_Toolbars_Dock_Area_Left"
        Me._IncurredCostWorksheet_Toolbars_Dock_Area_Left.Size = New System.Drawing.Size(0, 485)
        Me._IncurredCostWorksheet_Toolbars_Dock_Area_Left.ToolbarsManager = Me.ToolbarManager
        '
        '_IncurredCostWorksheet_Toolbars_Dock_Area_Right
        '
        Me._IncurredCostWorksheet_Toolbars_Dock_Area_Right.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping
        Me._IncurredCostWorksheet_Toolbars_Dock_Area_Right.BackColor = System.Drawing.SystemColors.Control
        Me._IncurredCostWorksheet_Toolbars_Dock_Area_Right.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Right
        Me._IncurredCostWorksheet_Toolbars_Dock_Area_Right.ForeColor = System.Drawing.SystemColors.ControlText
        Me._IncurredCostWorksheet_Toolbars_Dock_Area_Right.Location = New System.Drawing.Point(1090, 46)
        Me._IncurredCostWorksheet_Toolbars_Dock_Area_Right.Name = "_IncurredCostWorksheet_Toolbars_Dock_Area_Right"
        Me._IncurredCostWorksheet_Toolbars_Dock_Area_Right.Size = New System.Drawing.Size(0, 485)
        Me._IncurredCostWorksheet_Toolbars_Dock_Area_Right.ToolbarsManager = Me.ToolbarManager
        '
        'IncurredCostWorksheet_Fill_Panel
        '
        Me.IncurredCostWorksheet_Fill_Panel.Controls.Add(Me.wv)
        Me.IncurredCostWorksheet_Fill_Panel.Controls.Add(Me.tbJobChoice)
        Me.IncurredCostWorksheet_Fill_Panel.Controls.Add(Me.FormulaBar)
        Me.IncurredCostWorksheet_Fill_Panel.Controls.Add(Me.tbDateRange)
        Me.IncurredCostWorksheet_Fill_Panel.Controls.Add(Me.tbJobList)
        Me.IncurredCostWorksheet_Fill_Panel.Cursor = System.Windows.Forms.Cursors.Default
        Me.IncurredCostWorksheet_Fill_Panel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.IncurredCostWorksheet_Fill_Panel.Location = New System.Drawing.Point(0, 46)
        Me.IncurredCostWorksheet_Fill_Panel.Name = "IncurredCostWorksheet_Fill_Panel"
        Me.IncurredCostWorksheet_Fill_Panel.Size = New System.Drawing.Size(1090, 485)
        Me.IncurredCostWorksheet_Fill_Panel.TabIndex = 4
        '
        'wv
        '
        Me.wv.Location = New System.Drawing.Point(553, 352)
        Me.wv.Name = "wv"
        Me.wv.Size = New System.Drawing.Size(317, 121)
        Me.wv.TabIndex = 2
        Me.wv.WorkbookSetState = resources.GetString("wv.WorkbookSetState")
        '
        'tbJobChoice
        '
        Me.tbJobChoice.Location = New System.Drawing.Point(757, 33)
        Me.tbJobChoice.Model = Nothing
        Me.tbJobChoice.Name = "tbJobChoice"
        Me.tbJobChoice.Size = New System.Drawing.Size(241, 299)
        Me.tbJobChoice.TabIndex = 6
        '
        'FormulaBar
        '
        Me.FormulaBar.Dock = System.Windows.Forms.DockStyle.Top
        Me.FormulaBar.Location = New System.Drawing.Point(0, 0)
        Me.FormulaBar.Name = "FormulaBar"
        Me.FormulaBar.Size = New System.Drawing.Size(1090, 27)
        Me.FormulaBar.TabIndex = 5
        Me.FormulaBar.TabStop = False
        Me.FormulaBar.Visible = False
        '
        'tbDateRange
        '
        Me.tbDateRange.Location = New System.Drawing.Point(28, 29)
        Me.tbDateRange.Name = "tbDateRange"
        Me.tbDateRange.Size = New System.Drawing.Size(217, 339)
        Me.tbDateRange.TabIndex = 4
        '
        'tbJobList
        '
        Me.tbJobList.Location = New System.Drawing.Point(280, 29)
        Me.tbJobList.Model = Nothing
        Me.tbJobList.Name = "tbJobList"
        Me.tbJobList.Size = New System.Drawing.Size(241, 299)
        Me.tbJobList.TabIndex = 3
        '
        '_ReportView_Toolbars_Dock_Area_Left
        '
        Me._ReportView_Toolbars_Dock_Area_Left.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping
        Me._ReportView_Toolbars_Dock_Area_Left.BackColor = System.Drawing.SystemColors.Control
        Me._ReportView_Toolbars_Dock_Area_Left.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Left
        Me._ReportView_Toolbars_Dock_Area_Left.ForeColor = System.Drawing.SystemColors.ControlText
        Me._ReportView_Toolbars_Dock_Area_Left.Location = New System.Drawing.Point(0, 46)
        Me._ReportView_Toolbars_Dock_Area_Left.Name = "_ReportView_Toolbars_Dock_Area_Left"
        Me._ReportView_Toolbars_Dock_Area_Left.Size = New System.Drawing.Size(0, 485)
        Me._ReportView_Toolbars_Dock_Area_Left.ToolbarsManager = Me.ToolbarManager
        '
        '_ReportView_Toolbars_Dock_Area_Right
        '
        Me._ReportView_Toolbars_Dock_Area_Right.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping
        Me._ReportView_Toolbars_Dock_Area_Right.BackColor = System.Drawing.SystemColors.Control
        Me._ReportView_Toolbars_Dock_Area_Right.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Right
        Me._ReportView_Toolbars_Dock_Area_Right.ForeColor = System.Drawing.SystemColors.ControlText
        Me._ReportView_Toolbars_Dock_Area_Right.Location = New System.Drawing.Point(1090, 46)
        Me._ReportView_Toolbars_Dock_Area_Right.Name = "_ReportView_Toolbars_Dock_Area_Right"
        Me._ReportView_Toolbars_Dock_Area_Right.Size = New System.Drawing.Size(0, 485)
        Me._ReportView_Toolbars_Dock_Area_Right.ToolbarsManager = Me.ToolbarManager
        '
        '_ReportView_Toolbars_Dock_Area_Top
        '
        Me._ReportView_Toolbars_Dock_Area_Top.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping
        Me._ReportView_Toolbars_Dock_Area_Top.BackColor = System.Drawing.SystemColors.Control
        Me._ReportView_Toolbars_Dock_Area_Top.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Top
        Me._ReportView_Toolbars_Dock_Area_Top.ForeColor = System.Drawing.SystemColors.ControlText
        Me._ReportView_Toolbars_Dock_Area_Top.Location = New System.Drawing.Point(0, 0)
        Me._ReportView_Toolbars_Dock_Area_Top.Name = "_ReportView_Toolbars_Dock_Area_Top"
        Me._ReportView_Toolbars_Dock_Area_Top.Size = New System.Drawing.Size(1090, 23)
        Me._ReportView_Toolbars_Dock_Area_Top.ToolbarsManager = Me.ToolbarManager
        '
        '_ReportView_Toolbars_Dock_Area_Bottom
        '
        Me._ReportView_Toolbars_Dock_Area_Bottom.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping
        Me._ReportView_Toolbars_Dock_Area_Bottom.BackColor = System.Drawing.SystemColors.Control
        Me._ReportView_Toolbars_Dock_Area_Bottom.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Bottom
        Me._ReportView_Toolbars_Dock_Area_Bottom.ForeColor = System.Drawing.SystemColors.ControlText
        Me._ReportView_Toolbars_Dock_Area_Bottom.Location = New System.Drawing.Point(0, 531)
        Me._ReportView_Toolbars_Dock_Area_Bottom.Name = "_ReportView_Toolbars_Dock_Area_Bottom"
        Me._ReportView_Toolbars_Dock_Area_Bottom.Size = New System.Drawing.Size(1090, 0)
        Me._ReportView_Toolbars_Dock_Area_Bottom.ToolbarsManager = Me.ToolbarManager
        '
        'tbEndDate
        '
        Me.tbEndDate.BackColor = System.Drawing.SystemColors.Window
        Me.tbEndDate.DateButtons.Add(DateButton1)
        Me.tbEndDate.Location = New System.Drawing.Point(459, 255)
        Me.tbEndDate.Name = "tbEndDate"
        Me.tbEndDate.NonAutoSizeHeight = 21
        Me.tbEndDate.NullDateLabel = ""
        Me.tbEndDate.Size = New System.Drawing.Size(125, 21)
        Me.tbEndDate.TabIndex = 13
        Me.tbEndDate.Value = ""
        '
        'ReportView
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.Font = AppStyle.NormalFont
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(1090, 531)
        Me.Controls.Add(Me.tbEndDate)
        Me.Controls.Add(Me.IncurredCostWorksheet_Fill_Panel)
        Me.Controls.Add(Me._IncurredCostWorksheet_Toolbars_Dock_Area_Left)
        Me.Controls.Add(Me._IncurredCostWorksheet_Toolbars_Dock_Area_Right)
        Me.Controls.Add(Me._ReportView_Toolbars_Dock_Area_Left)
        Me.Controls.Add(Me._ReportView_Toolbars_Dock_Area_Right)
        Me.Controls.Add(Me._IncurredCostWorksheet_Toolbars_Dock_Area_Top)
        Me.Controls.Add(Me._IncurredCostWorksheet_Toolbars_Dock_Area_Bottom)
        Me.Controls.Add(Me._ReportView_Toolbars_Dock_Area_Top)
        Me.Controls.Add(Me._ReportView_Toolbars_Dock_Area_Bottom)
        Me.Name = "ReportView"
        Me.Text = "ReportView"
        CType(Me.ToolbarManager, System.ComponentModel.ISupportInitialize).EndInit()
        Me.IncurredCostWorksheet_Fill_Panel.ResumeLayout(False)
        CType(Me.tbEndDate, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents ToolbarManager As Infragistics.Win.UltraWinToolbars.UltraToolbarsManager
    Friend WithEvents _IncurredCostWorksheet_Toolbars_Dock_Area_Top As Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea
    Friend WithEvents _IncurredCostWorksheet_Toolbars_Dock_Area_Bottom As Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea
    Friend WithEvents _IncurredCostWorksheet_Toolbars_Dock_Area_Left As Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea
    Friend WithEvents _IncurredCostWorksheet_Toolbars_Dock_Area_Right As Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea
    Friend WithEvents IncurredCostWorksheet_Fill_Panel As System.Windows.Forms.Panel
    Friend WithEvents _ReportView_Toolbars_Dock_Area_Left As Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea
    Friend WithEvents _ReportView_Toolbars_Dock_Area_Right As Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea
    Friend WithEvents _ReportView_Toolbars_Dock_Area_Top As Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea
    Friend WithEvents _ReportView_Toolbars_Dock_Area_Bottom As Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea
    Friend WithEvents wv As SpreadsheetGear.Windows.Forms.WorkbookView
    Friend WithEvents tbJobList As MultiJobPicker
    Friend WithEvents tbDateRange As DateRangeTool
    Friend WithEvents FormulaBar As SpreadsheetGear.Windows.Forms.FormulaBar
    Friend WithEvents tbJobChoice As SingleJobPicker
    Friend WithEvents tbEndDate As Infragistics.Win.UltraWinSchedule.UltraCalendarCombo
End Class
