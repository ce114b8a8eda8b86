<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CostAllocationWorkbook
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(CostAllocationWorkbook))
        Me.ToolbarManager = New Infragistics.Win.UltraWinToolbars.UltraToolbarsManager(Me.components)
        Me.RateCalcIllustration_Fill_Panel = New System.Windows.Forms.Panel()
        Me.wv = New SpreadsheetGear.Windows.Forms.WorkbookView()
        Me.fb = New SpreadsheetGear.Windows.Forms.FormulaBar()
        Me.tbDateRange = New CALTATEC.OBTELIN.DateRangeTool()
        Me._RateCalcIllustration_Toolbars_Dock_Area_Left = New Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea()
        Me._RateCalcIllustration_Toolbars_Dock_Area_Right = New Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea()
        Me._RateCalcIllustration_Toolbars_Dock_Area_Top = New Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea()
        Me._RateCalcIllustration_Toolbars_Dock_Area_Bottom = New Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea()
        CType(Me.ToolbarManager, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.RateCalcIllustration_Fill_Panel.SuspendLayout()
        Me.SuspendLayout()
        '
        'ToolbarManager
        '
        Me.ToolbarManager.DesignerFlags = 1
        Me.ToolbarManager.DockWithinContainer = Me
        Me.ToolbarManager.DockWithinContainerBaseType = GetType(System.Windows.Forms.Form)
        '
        'RateCalcIllustration_Fill_Panel
        '
        Me.RateCalcIllustration_Fill_Panel.Controls.Add(Me.wv)
        Me.RateCalcIllustration_Fill_Panel.Controls.Add(Me.fb)
        Me.RateCalcIllustration_Fill_Panel.Controls.Add(Me.tbDateRange)
        Me.RateCalcIllustration_Fill_Panel.Cursor = System.Windows.Forms.Cursors.Default
        Me.RateCalcIllustration_Fill_Panel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.RateCalcIllustration_Fill_Panel.Location = New System.Drawing.Point(0, 0)
        Me.RateCalcIllustration_Fill_Panel.Name = "RateCalcIllustration_Fill_Panel"
        Me.RateCalcIllustration_Fill_Panel.Size = New System.Drawing.Size(492, 377)
        Me.RateCalcIllustration_Fill_Panel.TabIndex = 0
        '
        'wv
        '
        Me.wv.Dock = System.Windows.Forms.DockStyle.Fill
        Me.wv.Location = New System.Drawing.Point(0, 27)
        Me.wv.Name = "wv"
        Me.wv.Size = New System.Drawing.Size(492, 350)
        Me.wv.TabIndex = 1
        Me.wv.WorkbookSetState = resources.GetString("wv.WorkbookSetState")
        '
        'fb
        '
        Me.fb.Dock = System.Windows.Forms.DockStyle.Top
        Me.fb.Location = New System.Drawing.Point(0, 0)
        Me.fb.Name = "fb"
        Me.fb.Size = New System.Drawing.Size(492, 27)
        Me.fb.TabIndex = 2
        Me.fb.TabStop = False
        '
        'tbDateRange
        '
        Me.tbDateRange.Location = New System.Drawing.Point(249, 126)
        Me.tbDateRange.Name = "tbDateRange"
        Me.tbDateRange.Size = New System.Drawing.Size(218, 356)
        Me.tbDateRange.TabIndex = 0
        '
        '_RateCalcIllustration_Toolbars_Dock_Area_Left
        '
        Me._RateCalcIllustration_Toolbars_Dock_Area_Left.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping
        Me._RateCalcIllustration_Toolbars_Dock_Area_Left.BackColor = System.Drawing.SystemColors.Control
        Me._RateCalcIllustration_Toolbars_Dock_Area_Left.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Left
        Me._RateCalcIllustration_Toolbars_Dock_Area_Left.ForeColor = System.Drawing.SystemColors.ControlText
        Me._RateCalcIllustration_Toolbars_Dock_Area_Left.Location = New System.Drawing.Point(0, 0)
        Me._RateCalcIllustration_Toolbars_Dock_Area_Left.Name = "_RateCalcIllustration_Toolbars_Dock_Area_Left"
        Me._RateCalcIllustration_Toolbars_Dock_Area_Left.Size = New System.Drawing.Size(0, 377)
        Me._RateCalcIllustration_Toolbars_Dock_Area_Left.ToolbarsManager = Me.ToolbarManager
        '
        '_RateCalcIllustration_Toolbars_Dock_Area_Right
        '
        Me._RateCalcIllustration_Toolbars_Dock_Area_Right.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping
        Me._RateCalcIllustration_Toolbars_Dock_Area_Right.BackColor = System.Drawing.SystemColors.Control
        Me._RateCalcIllustration_Toolbars_Dock_Area_Right.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Right
        Me._RateCalcIllustration_Toolbars_Dock_Area_Right.ForeColor = System.Drawing.SystemColors.ControlText
        Me._RateCalcIllustration_Toolbars_Dock_Area_Right.Location = New System.Drawing.Point(492, 0)
        Me._RateCalcIllustration_Toolbars_Dock_Area_Right.Name = "_RateCalcIllustration_Toolbars_Dock_Area_Right"
        Me._RateCalcIllustration_Toolbars_Dock_Area_Right.Size = New System.Drawing.Size(0, 377)
        Me._RateCalcIllustration_Toolbars_Dock_Area_Right.ToolbarsManager = Me.ToolbarManager
        '
        '_RateCalcIllustration_Toolbars_Dock_Area_Top
        '
        Me._RateCalcIllustration_Toolbars_Dock_Area_Top.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping
        Me._RateCalcIllustration_Toolbars_Dock_Area_Top.BackColor = System.Drawing.SystemColors.Control
        Me._RateCalcIllustration_Toolbars_Dock_Area_Top.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Top
        Me._RateCalcIllustration_Toolbars_Dock_Area_Top.ForeColor = System.Drawing.SystemColors.ControlText
        Me._RateCalcIllustration_Toolbars_Dock_Area_Top.Location = New System.Drawing.Point(0, 0)
        Me._RateCalcIllustration_Toolbars_Dock_Area_Top.Name = "_RateCalcIllustration_Toolbars_Dock_Area_Top"
        Me._RateCalcIllustration_Toolbars_Dock_Area_Top.Size = New System.Drawing.Size(492, 0)
        Me._RateCalcIllustration_Toolbars_Dock_Area_Top.ToolbarsManager = Me.ToolbarManager
        '
        '_RateCalcIllustration_Toolbars_Dock_Area_Bottom
        '
        Me._RateCalcIllustration_Toolbars_Dock_Area_Bottom.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping
        Me._RateCalcIllustration_Toolbars_Dock_Area_Bottom.BackColor = System.Drawing.SystemColors.Control
        Me._RateCalcIllustration_Toolbars_Dock_Area_Bottom.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Bottom
        Me._RateCalcIllustration_Toolbars_Dock_Area_Bottom.ForeColor = System.Drawing.SystemColors.ControlText
        Me._RateCalcIllustration_Toolbars_Dock_Area_Bottom.Location = New System.Drawing.Point(0, 377)
        Me._RateCalcIllustration_Toolbars_Dock_Area_Bottom.Name = "_RateCalcIllustration_Toolbars_Dock_Area_Bottom"
        Me._RateCalcIllustration_Toolbars_Dock_Area_Bottom.Size = New System.Drawing.Size(492, 0)
        Me._RateCalcIllustration_Toolbars_Dock_Area_Bottom.ToolbarsManager = Me.ToolbarManager
        '
        'CostAllocationWorkbook
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.Font = AppStyle.NormalFont
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(492, 377)
        Me.Controls.Add(Me.RateCalcIllustration_Fill_Panel)
        Me.Controls.Add(Me._RateCalcIllustration_Toolbars_Dock_Area_Left)
        Me.Controls.Add(Me._RateCalcIllustration_Toolbars_Dock_Area_Right)
        Me.Controls.Add(Me._RateCalcIllustration_Toolbars_Dock_Area_Top)
        Me.Controls.Add(Me._RateCalcIllustration_Toolbars_Dock_Area_Bottom)
        Me.Name = "CostAllocationWorkbook"
        Me.Text = "Cost Allocation Workbook"
        CType(Me.ToolbarManager, System.ComponentModel.ISupportInitialize).EndInit()
        Me.RateCalcIllustration_Fill_Panel.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents ToolbarManager As Infragistics.Win.UltraWinToolbars.UltraToolbarsManager
    Friend WithEvents RateCalcIllustration_Fill_Panel As System.Windows.Forms.Panel
    Friend WithEvents _RateCalcIllustration_Toolbars_Dock_Area_Left As Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea
    Friend WithEvents _RateCalcIllustration_Toolbars_Dock_Area_Right As Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea
    Friend WithEvents _RateCalcIllustration_Toolbars_Dock_Area_Top As Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea
    Friend WithEvents _RateCalcIllustration_Toolbars_Dock_Area_Bottom As Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea
    Friend WithEvents fb As SpreadsheetGear.Windows.Forms.FormulaBar
    Friend WithEvents wv As SpreadsheetGear.Windows.Forms.WorkbookView
    Friend WithEvents tbDateRange As DateRangeTool
End Class
