<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class BrowserView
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
        Me.wb = New System.Windows.Forms.WebBrowser
        Me.ToolbarManager = New Infragistics.Win.UltraWinToolbars.UltraToolbarsManager(Me.components)
        Me.BrowserView_Fill_Panel = New System.Windows.Forms.Panel
        Me._BrowserView_Toolbars_Dock_Area_Left = New Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea
        Me._BrowserView_Toolbars_Dock_Area_Right = New Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea
        Me._BrowserView_Toolbars_Dock_Area_Top = New Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea
        Me._BrowserView_Toolbars_Dock_Area_Bottom = New Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea
        CType(Me.ToolbarManager, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.BrowserView_Fill_Panel.SuspendLayout()
        Me.SuspendLayout()
        '
        'wb
        '
        Me.wb.Dock = System.Windows.Forms.DockStyle.Fill
        Me.wb.Location = New System.Drawing.Point(0, 0)
        Me.wb.MinimumSize = New System.Drawing.Size(20, 20)
        Me.wb.Name = "wb"
        Me.wb.Size = New System.Drawing.Size(615, 354)
        Me.wb.TabIndex = 0
        '
        'ToolbarManager
        '
        Me.ToolbarManager.DesignerFlags = 1
        Me.ToolbarManager.DockWithinContainer = Me
        Me.ToolbarManager.DockWithinContainerBaseType = GetType(System.Windows.Forms.Form)
        '
        'BrowserView_Fill_Panel
        '
        Me.BrowserView_Fill_Panel.Controls.Add(Me.wb)
        Me.BrowserView_Fill_Panel.Cursor = System.Windows.Forms.Cursors.Default
        Me.BrowserView_Fill_Panel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.BrowserView_Fill_Panel.Location = New System.Drawing.Point(0, 0)
        Me.BrowserView_Fill_Panel.Name = "BrowserView_Fill_Panel"
        Me.BrowserView_Fill_Panel.Size = New System.Drawing.Size(615, 354)
        Me.BrowserView_Fill_Panel.TabIndex = 0
        '
        '_BrowserView_Toolbars_Dock_Area_Left
        '
        Me._BrowserView_Toolbars_Dock_Area_Left.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping
        Me._BrowserView_Toolbars_Dock_Area_Left.BackColor = System.Drawing.SystemColors.Control
        Me._BrowserView_Toolbars_Dock_Area_Left.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Left
        Me._BrowserView_Toolbars_Dock_Area_Left.ForeColor = System.Drawing.SystemColors.ControlText
        Me._BrowserView_Toolbars_Dock_Area_Left.Location = New System.Drawing.Point(0, 0)
        Me._BrowserView_Toolbars_Dock_Area_Left.Name = "_BrowserView_Toolbars_Dock_Area_Left"
        Me._BrowserView_Toolbars_Dock_Area_Left.Size = New System.Drawing.Size(0, 354)
        Me._BrowserView_Toolbars_Dock_Area_Left.ToolbarsManager = Me.ToolbarManager
        '
        '_BrowserView_Toolbars_Dock_Area_Right
        '
        Me._BrowserView_Toolbars_Dock_Area_Right.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping
        Me._BrowserView_Toolbars_Dock_Area_Right.BackColor = System.Drawing.SystemColors.Control
        Me._BrowserView_Toolbars_Dock_Area_Right.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Right
        Me._BrowserView_Toolbars_Dock_Area_Right.ForeColor = System.Drawing.SystemColors.ControlText
        Me._BrowserView_Toolbars_Dock_Area_Right.Location = New System.Drawing.Point(615, 0)
        Me._BrowserView_Toolbars_Dock_Area_Right.Name = "_BrowserView_Toolbars_Dock_Area_Right"
        Me._BrowserView_Toolbars_Dock_Area_Right.Size = New System.Drawing.Size(0, 354)
        Me._BrowserView_Toolbars_Dock_Area_Right.ToolbarsManager = Me.ToolbarManager
        '
        '_BrowserView_Toolbars_Dock_Area_Top
        '
        Me._BrowserView_Toolbars_Dock_Area_Top.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping
        Me._BrowserView_Toolbars_Dock_Area_Top.BackColor = System.Drawing.SystemColors.Control
        Me._BrowserView_Toolbars_Dock_Area_Top.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Top
        Me._BrowserView_Toolbars_Dock_Area_Top.ForeColor = System.Drawing.SystemColors.ControlText
        Me._BrowserView_Toolbars_Dock_Area_Top.Location = New System.Drawing.Point(0, 0)
        Me._BrowserView_Toolbars_Dock_Area_Top.Name = "_BrowserView_Toolbars_Dock_Area_Top"
        Me._BrowserView_Toolbars_Dock_Area_Top.Size = New System.Drawing.Size(615, 0)
        Me._BrowserView_Toolbars_Dock_Area_Top.ToolbarsManager = Me.ToolbarManager
        '
        '_BrowserView_Toolbars_Dock_Area_Bottom
        '
        Me._BrowserView_Toolbars_Dock_Area_Bottom.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping
        Me._BrowserView_Toolbars_Dock_Area_Bottom.BackColor = System.Drawing.SystemColors.Control
        Me._BrowserView_Toolbars_Dock_Area_Bottom.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Bottom
        Me._BrowserView_Toolbars_Dock_Area_Bottom.ForeColor = System.Drawing.SystemColors.ControlText
        Me._BrowserView_Toolbars_Dock_Area_Bottom.Location = New System.Drawing.Point(0, 354)
        Me._BrowserView_Toolbars_Dock_Area_Bottom.Name = "_BrowserView_Toolbars_Dock_Area_Bottom"
        Me._BrowserView_Toolbars_Dock_Area_Bottom.Size = New System.Drawing.Size(615, 0)
        Me._BrowserView_Toolbars_Dock_Area_Bottom.ToolbarsManager = Me.ToolbarManager
        '
        'BrowserView
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.Font = CType(AppStyle.NormalFont, System.Drawing.Font)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(615, 354)
        Me.Controls.Add(Me.BrowserView_Fill_Panel)
        Me.Controls.Add(Me._BrowserView_Toolbars_Dock_Area_Left)
        Me.Controls.Add(Me._BrowserView_Toolbars_Dock_Area_Right)
        Me.Controls.Add(Me._BrowserView_Toolbars_Dock_Area_Top)
        Me.Controls.Add(Me._BrowserView_Toolbars_Dock_Area_Bottom)
        Me.Name = "BrowserView"
        Me.Text = "Browser"
        CType(Me.ToolbarManager, System.ComponentModel.ISupportInitialize).EndInit()
        Me.BrowserView_Fill_Panel.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents wb As System.Windows.Forms.WebBrowser
    Friend WithEvents ToolbarManager As Infragistics.Win.UltraWinToolbars.UltraToolbarsManager
    Friend WithEvents BrowserView_Fill_Panel As System.Windows.Forms.Panel
    Friend WithEvents _BrowserView_Toolbars_Dock_Area_Left As Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea
    Friend WithEvents _BrowserView_Toolbars_Dock_Area_Right As Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea
    Friend WithEvents _BrowserView_Toolbars_Dock_Area_Top As Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea
    Friend WithEvents _BrowserView_Toolbars_Dock_Area_Bottom As Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea
End Class
