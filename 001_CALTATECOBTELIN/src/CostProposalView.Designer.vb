<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CostProposalView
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
        Dim CalendarCombo_DateButton1 As Infragistics.Win.UltraWinSchedule.CalendarCombo.DateButton = New Infragistics.Win.UltraWinSchedule.CalendarCombo.DateButton
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(CostProposalView))
        Me.ToolbarManager = New Infragistics.Win.UltraWinToolbars.UltraToolbarsManager(Me.components)
        Me.CostProposalView_Fill_Panel = New System.Windows.Forms.Panel
        Me.calFYE = New Infragistics.Win.UltraWinSchedule.UltraCalendarCombo
        Me.wv = New SpreadsheetGear.Windows.Forms.WorkbookView
        Me.fb = New SpreadsheetGear.Windows.Forms.FormulaBar
        Me._CostProposalView_Toolbars_Dock_Area_Left = New Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea
        Me._CostProposalView_Toolbars_Dock_Area_Right = New Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea
        Me._CostProposalView_Toolbars_Dock_Area_Top = New Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea
        Me._CostProposalView_Toolbars_Dock_Area_Bottom = New Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea
        CType(Me.ToolbarManager, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.CostProposalView_Fill_Panel.SuspendLayout()
        CType(Me.calFYE, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'ToolbarManager
        '
        Me.ToolbarManager.DesignerFlags = 1
        Me.ToolbarManager.DockWithinContainer = Me
        Me.ToolbarManager.DockWithinContainerBaseType = GetType(System.Windows.Forms.Form)
        '
        'CostProposalView_Fill_Panel
        '
        Me.CostProposalView_Fill_Panel.Controls.Add(Me.calFYE)
        Me.CostProposalView_Fill_Panel.Controls.Add(Me.wv)
        Me.CostProposalView_Fill_Panel.Controls.Add(Me.fb)
        Me.CostProposalView_Fill_Panel.Cursor = System.Windows.Forms.Cursors.Default
        Me.CostProposalView_Fill_Panel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.CostProposalView_Fill_Panel.Location = New System.Drawing.Point(0, 0)
        Me.CostProposalView_Fill_Panel.Name = "CostProposalView_Fill_Panel"
        Me.CostProposalView_Fill_Panel.Size = New System.Drawing.Size(797, 556)
        Me.CostProposalView_Fill_Panel.TabIndex = 0
        '
        'calFYE
        '
        Me.calFYE.BackColor = System.Drawing.SystemColors.Window
        Me.calFYE.DateButtons.Add(CalendarCombo_DateButton1)
        Me.calFYE.Location = New System.Drawing.Point(76, 66)
        Me.calFYE.Name = "calFYE"
        Me.calFYE.NonAutoSizeHeight = 21
        Me.calFYE.NullDateLabel = ""
        Me.calFYE.Size = New System.Drawing.Size(173, 21)
        Me.calFYE.TabIndex = 4
        Me.calFYE.Value = ""
        '
        'wv
        '
        Me.wv.Location = New System.Drawing.Point(76, 196)
        Me.wv.Name = "wv"
        Me.wv.Size = New System.Drawing.Size(280, 160)
        Me.wv.TabIndex = 1
        Me.wv.WorkbookSetState = resources.GetString("wv.WorkbookSetState")
        '
        'fb
        '
        Me.fb.Location = New System.Drawing.Point(76, 127)
        Me.fb.Name = "fb"
        Me.fb.Size = New System.Drawing.Size(280, 27)
        Me.fb.TabIndex = 0
        Me.fb.TabStop = False
        '
        '_CostProposalView_Toolbars_Dock_Area_Left
        '
        Me._CostProposalView_Toolbars_Dock_Area_Left.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping
        Me._CostProposalView_Toolbars_Dock_Area_Left.BackColor = System.Drawing.SystemColors.Control
        Me._CostProposalView_Toolbars_Dock_Area_Left.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Left
        Me._CostProposalView_Toolbars_Dock_Area_Left.ForeColor = System.Drawing.SystemColors.ControlText
        Me._CostProposalView_Toolbars_Dock_Area_Left.Location = New System.Drawing.Point(0, 0)
        Me._CostProposalView_Toolbars_Dock_Area_Left.Name = "_CostProposalView_Toolbars_Dock_Area_Left"
        Me._CostProposalView_Toolbars_Dock_Area_Left.Size = New System.Drawing.Size(0, 556)
        Me._CostProposalView_Toolbars_Dock_Area_Left.ToolbarsManager = Me.ToolbarManager
        '
        '_CostProposalView_Toolbars_Dock_Area_Right
        '
        Me._CostProposalView_Toolbars_Dock_Area_Right.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping
        Me._CostProposalView_Toolbars_Dock_Area_Right.BackColor = System.Drawing.SystemColors.Control
        Me._CostProposalView_Toolbars_Dock_Area_Right.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Right
        Me._CostProposalView_Toolbars_Dock_Area_Right.ForeColor = System.Drawing.SystemColors.ControlText
        Me._CostProposalView_Toolbars_Dock_Area_Right.Location = New System.Drawing.Point(797, 0)
        Me._CostProposalView_Toolbars_Dock_Area_Right.Name = "_CostProposalView_Toolbars_Dock_Area_Right"
        Me._CostProposalView_Toolbars_Dock_Area_Right.Size = New System.Drawing.Size(0, 556)
        Me._CostProposalView_Toolbars_Dock_Area_Right.ToolbarsManager = Me.ToolbarManager
        '
        '_CostProposalView_Toolbars_Dock_Area_Top
        '
        Me._CostProposalView_Toolbars_Dock_Area_Top.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping
        Me._CostProposalView_Toolbars_Dock_Area_Top.BackColor = System.Drawing.SystemColors.Control
        Me._CostProposalView_Toolbars_Dock_Area_Top.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Top
        Me._CostProposalView_Toolbars_Dock_Area_Top.ForeColor = System.Drawing.SystemColors.ControlText
        Me._CostProposalView_Toolbars_Dock_Area_Top.Location = New System.Drawing.Point(0, 0)
        Me._CostProposalView_Toolbars_Dock_Area_Top.Name = "_CostProposalView_Toolbars_Dock_Area_Top"
        Me._CostProposalView_Toolbars_Dock_Area_Top.Size = New System.Drawing.Size(797, 0)
        Me._CostProposalView_Toolbars_Dock_Area_Top.ToolbarsManager = Me.ToolbarManager
        '
        '_CostProposalView_Toolbars_Dock_Area_Bottom
        '
        Me._CostProposalView_Toolbars_Dock_Area_Bottom.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping
        Me._CostProposalView_Toolbars_Dock_Area_Bottom.BackColor = System.Drawing.SystemColors.Control
        Me._CostProposalView_Toolbars_Dock_Area_Bottom.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Bottom
        Me._CostProposalView_Toolbars_Dock_Area_Bottom.ForeColor = System.Drawing.SystemColors.ControlText
        Me._CostProposalView_Toolbars_Dock_Area_Bottom.Location = New System.Drawing.Point(0, 556)
        Me._CostProposalView_Toolbars_Dock_Area_Bottom.Name = "_CostProposalView_Toolbars_Dock_Area_Bottom"
        Me._CostProposalView_Toolbars_Dock_Area_Bottom.Size = New System.Drawing.Size(797, 0)
        Me._CostProposalView_Toolbars_Dock_Area_Bottom.ToolbarsManager = Me.ToolbarManager
        '
        'CostProposalView
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.Font = AppStyle.NormalFont
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(797, 556)
        Me.Controls.Add(Me.CostProposalView_Fill_Panel)
        Me.Controls.Add(Me._CostProposalView_Toolbars_Dock_Area_Left)
        Me.Controls.Add(Me._CostProposalView_Toolbars_Dock_Area_Right)
        Me.Controls.Add(Me._CostProposalView_Toolbars_Dock_Area_Top)
        Me.Controls.Add(Me._CostProposalView_Toolbars_Dock_Area_Bottom)
        Me.Name = "CostProposalView"
        Me.Text = "Incurred Cost Proposal Workbook"
        CType(Me.ToolbarManager, System.ComponentModel.ISupportInitialize).EndInit()
        Me.CostProposalView_Fill_Panel.ResumeLayout(False)
        Me.CostProposalView_Fill_Panel.PerformLayout()
        CType(Me.calFYE, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents ToolbarManager As Infragistics.Win.UltraWinToolbars.UltraToolbarsManager
    Friend WithEvents CostProposalView_Fill_Panel As System.Windows.Forms.Panel
    Friend WithEvents _CostProposalView_Toolbars_Dock_Area_Left As Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea
    Friend WithEvents _CostProposalView_Toolbars_Dock_Area_Right As Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea
    Friend WithEvents _CostProposalView_Toolbars_Dock_Area_Top As Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea
    Friend WithEvents _CostProposalView_Toolbars_Dock_Area_Bottom As Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea
    Friend WithEvents wv As SpreadsheetGear.Windows.Forms.WorkbookView
    Friend WithEvents fb As SpreadsheetGear.Windows.Forms.FormulaBar
    Friend WithEvents calFYE As Infragistics.Win.UltraWinSchedule.UltraCalendarCombo

End Class
