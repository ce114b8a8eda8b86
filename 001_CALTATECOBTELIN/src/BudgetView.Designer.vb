<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class BudgetView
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
        Me.BudgetView_Fill_Panel = New System.Windows.Forms.Panel()
        Me.tbc = New Infragistics.Win.UltraWinTabControl.UltraTabControl()
        Me.UltraTabSharedControlsPage1 = New Infragistics.Win.UltraWinTabControl.UltraTabSharedControlsPage()
        Me._BudgetView_Toolbars_Dock_Area_Left = New Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea()
        Me.ToolbarManager = New Infragistics.Win.UltraWinToolbars.UltraToolbarsManager(Me.components)
        Me._BudgetView_Toolbars_Dock_Area_Right = New Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea()
        Me._BudgetView_Toolbars_Dock_Area_Top = New Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea()
        Me._BudgetView_Toolbars_Dock_Area_Bottom = New Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea()
        Me.BudgetView_Fill_Panel.SuspendLayout()
        CType(Me.tbc, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tbc.SuspendLayout()
        CType(Me.ToolbarManager, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'BudgetView_Fill_Panel
        '
        Me.BudgetView_Fill_Panel.Controls.Add(Me.tbc)
        Me.BudgetView_Fill_Panel.Cursor = System.Windows.Forms.Cursors.Default
        Me.BudgetView_Fill_Panel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.BudgetView_Fill_Panel.Location = New System.Drawing.Point(0, 0)
        Me.BudgetView_Fill_Panel.Name = "BudgetView_Fill_Panel"
        Me.BudgetView_Fill_Panel.Size = New System.Drawing.Size(626, 421)
        Me.BudgetView_Fill_Panel.TabIndex = 0
        '
        'tbc
        '
        Me.tbc.CloseButtonLocation = Infragistics.Win.UltraWinTabs.TabCloseButtonLocation.Tab
        Me.tbc.Controls.Add(Me.UltraTabSharedControlsPage1)
        Me.tbc.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tbc.Location = New System.Drawing.Point(0, 0)
        Me.tbc.Name = "tbc"
        Me.tbc.SharedControlsPage = Me.UltraTabSharedControlsPage1
        Me.tbc.Size = New System.Drawing.Size(626, 421)
        Me.tbc.TabIndex = 0
        Me.tbc.TabOrientation = Infragistics.Win.UltraWinTabs.TabOrientation.TopLeft
        '
        'UltraTabSharedControlsPage1
        '
        Me.UltraTabSharedControlsPage1.Location = New System.Drawing.Point(1, 20)
        Me.UltraTabSharedControlsPage1.Name = "UltraTabSharedControlsPage1"
        Me.UltraTabSharedControlsPage1.Size = New System.Drawing.Size(622, 398)
        '
        '_BudgetView_Toolbars_Dock_Area_Left
        '
        Me._BudgetView_Toolbars_Dock_Area_Left.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping
        Me._BudgetView_Toolbars_Dock_Area_Left.BackColor = System.Drawing.SystemColors.Control
        Me._BudgetView_Toolbars_Dock_Area_Left.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Left
        Me._BudgetView_Toolbars_Dock_Area_Left.ForeColor = System.Drawing.SystemColors.ControlText
        Me._BudgetView_Toolbars_Dock_Area_Left.Location = New System.Drawing.Point(0, 0)
        Me._BudgetView_Toolbars_Dock_Area_Left.Name = "_BudgetView_Toolbars_Dock_Area_Left"
        Me._BudgetView_Toolbars_Dock_Area_Left.Size = New System.Drawing.Size(0, 421)
        Me._BudgetView_Toolbars_Dock_Area_Left.ToolbarsManager = Me.ToolbarManager
        '
        'ToolbarManager
        '
        Me.ToolbarManager.DesignerFlags = 1
        Me.ToolbarManager.DockWithinContainer = Me
        Me.ToolbarManager.DockWithinContainerBaseType = GetType(System.Windows.Forms.Form)
        '
        '_BudgetView_Toolbars_Dock_Area_Right
        '
        Me._BudgetView_Toolbars_Dock_Area_Right.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping
        Me._BudgetView_Toolbars_Dock_Area_Right.BackColor = System.Drawing.SystemColors.Control
        Me._BudgetView_Toolbars_Dock_Area_Right.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Right
        Me._BudgetView_Toolbars_Dock_Area_Right.ForeColor = System.Drawing.SystemColors.ControlText
        Me._BudgetView_Toolbars_Dock_Area_Right.Location = New System.Drawing.Point(626, 0)
        Me._BudgetView_Toolbars_Dock_Area_Right.Name = "_BudgetView_Toolbars_Dock_Area_Right"
        Me._BudgetView_Toolbars_Dock_Area_Right.Size = New System.Drawing.Size(0, 421)
        Me._BudgetView_Toolbars_Dock_Area_Right.ToolbarsManager = Me.ToolbarManager
        '
        '_BudgetView_Toolbars_Dock_Area_Top
        '
        Me._BudgetView_Toolbars_Dock_Area_Top.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping
        Me._BudgetView_Toolbars_Dock_Area_Top.BackColor = System.Drawing.SystemColors.Control
        Me._BudgetView_Toolbars_Dock_Area_Top.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Top
        Me._BudgetView_Toolbars_Dock_Area_Top.ForeColor = System.Drawing.SystemColors.ControlText
        Me._BudgetView_Toolbars_Dock_Area_Top.Location = New System.Drawing.Point(0, 0)
        Me._BudgetView_Toolbars_Dock_Area_Top.Name = "_BudgetView_Toolbars_Dock_Area_Top"
        Me._BudgetView_Toolbars_Dock_Area_Top.Size = New System.Drawing.Size(626, 0)
        Me._BudgetView_Toolbars_Dock_Area_Top.ToolbarsManager = Me.ToolbarManager
        '
        '_BudgetView_Toolbars_Dock_Area_Bottom
        '
        Me._BudgetView_Toolbars_Dock_Area_Bottom.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping
        Me._BudgetView_Toolbars_Dock_Area_Bottom.BackColor = System.Drawing.SystemColors.Control
        Me._BudgetView_Toolbars_Dock_Area_Bottom.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Bottom
        Me._BudgetView_Toolbars_Dock_Area_Bottom.ForeColor = System.Drawing.SystemColors.ControlText
        Me._BudgetView_Toolbars_Dock_Area_Bottom.Location = New System.Drawing.Point(0, 421)
        Me._BudgetView_Toolbars_Dock_Area_Bottom.Name = "_BudgetView_Toolbars_Dock_Area_Bottom"
        Me._BudgetView_Toolbars_Dock_Area_Bottom.Size = New System.Drawing.Size(626, 0)
        Me._BudgetView_Toolbars_Dock_Area_Bottom.ToolbarsManager = Me.ToolbarManager
        '
        'BudgetView
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.Font = AppStyle.NormalFont
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(626, 421)
        Me.Controls.Add(Me.BudgetView_Fill_Panel)
        Me.Controls.Add(Me._BudgetView_Toolbars_Dock_Area_Left)
        Me.Controls.Add(Me._BudgetView_Toolbars_Dock_Area_Right)
        Me.Controls.Add(Me._BudgetView_Toolbars_Dock_Area_Top)
        Me.Controls.Add(Me._BudgetView_Toolbars_Dock_Area_Bottom)
        Me.Name = "BudgetView"
        Me.Text = "BudgetView"
        Me.BudgetView_Fill_Panel.ResumeLayout(False)
        CType(Me.tbc, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tbc.ResumeLayout(False)
        CType(Me.ToolbarManager, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents ToolbarManager As Infragistics.Win.UltraWinToolbars.UltraToolbarsManager
    Friend WithEvents BudgetView_Fill_Panel As System.Windows.Forms.Panel
    Friend WithEvents tbc As Infragistics.Win.UltraWinTabControl.UltraTabControl
    Friend WithEvents UltraTabSharedControlsPage1 As Infragistics.Win.UltraWinTabControl.UltraTabSharedControlsPage
    Friend WithEvents _BudgetView_Toolbars_Dock_Area_Left As Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea
    Friend WithEvents _BudgetView_Toolbars_Dock_Area_Right As Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea
    Friend WithEvents _BudgetView_Toolbars_Dock_Area_Top As Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea
    Friend WithEvents _BudgetView_Toolbars_Dock_Area_Bottom As Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea
End Class
