<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class OrgChartView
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
        Dim UltraToolbar1 As Infragistics.Win.UltraWinToolbars.UltraToolbar = New Infragistics.Win.UltraWinToolbars.UltraToolbar("tb")
        Dim ButtonTool1 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("print")
        Dim ButtonTool2 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("preview")
        Dim ButtonTool3 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("setup")
        Dim StateButtonTool1 As Infragistics.Win.UltraWinToolbars.StateButtonTool = New Infragistics.Win.UltraWinToolbars.StateButtonTool("pages", "")
        Dim LabelTool1 As Infragistics.Win.UltraWinToolbars.LabelTool = New Infragistics.Win.UltraWinToolbars.LabelTool("zoomLabel")
        Dim PopupControlContainerTool1 As Infragistics.Win.UltraWinToolbars.PopupControlContainerTool = New Infragistics.Win.UltraWinToolbars.PopupControlContainerTool("slider")
        Dim ButtonTool4 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("print")
        Dim ButtonTool5 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("preview")
        Dim ButtonTool6 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("setup")
        Dim StateButtonTool2 As Infragistics.Win.UltraWinToolbars.StateButtonTool = New Infragistics.Win.UltraWinToolbars.StateButtonTool("pages", "")
        Dim PopupControlContainerTool2 As Infragistics.Win.UltraWinToolbars.PopupControlContainerTool = New Infragistics.Win.UltraWinToolbars.PopupControlContainerTool("slider")
        Dim LabelTool2 As Infragistics.Win.UltraWinToolbars.LabelTool = New Infragistics.Win.UltraWinToolbars.LabelTool("zoomLabel")
        Me.pic = New System.Windows.Forms.PictureBox()
        Me.sZoom = New System.Windows.Forms.TrackBar()
        Me.OrgChartView_Fill_Panel = New System.Windows.Forms.Panel()
        Me._OrgChartView_Toolbars_Dock_Area_Left = New Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea()
        Me._OrgChartView_Toolbars_Dock_Area_Right = New Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea()
        Me._OrgChartView_Toolbars_Dock_Area_Top = New Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea()
        Me._OrgChartView_Toolbars_Dock_Area_Bottom = New Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea()
        Me.ToolbarManager = New Infragistics.Win.UltraWinToolbars.UltraToolbarsManager(Me.components)
        CType(Me.pic, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.sZoom, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.OrgChartView_Fill_Panel.SuspendLayout()
        CType(Me.ToolbarManager, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'pic
        '
        Me.pic.Location = New System.Drawing.Point(23, 23)
        Me.pic.Name = "pic"
        Me.pic.Size = New System.Drawing.Size(782, 433)
        Me.pic.TabIndex = 0
        Me.pic.TabStop = False
        '
        'sZoom
        '
        Me.sZoom.LargeChange = 25
        Me.sZoom.Location = New System.Drawing.Point(835, 23)
        Me.sZoom.Maximum = 200
        Me.sZoom.Name = "sZoom"
        Me.sZoom.Orientation = System.Windows.Forms.Orientation.Vertical
        Me.sZoom.Size = New System.Drawing.Size(45, 294)
        Me.sZoom.TabIndex = 1
        Me.sZoom.TickFrequency = 10
        Me.sZoom.TickStyle = System.Windows.Forms.TickStyle.TopLeft
        Me.sZoom.Value = 100
        '
        'OrgChartView_Fill_Panel
        '
        Me.OrgChartView_Fill_Panel.AutoScroll = True
        Me.OrgChartView_Fill_Panel.BackColor = System.Drawing.Color.White
        Me.OrgChartView_Fill_Panel.Controls.Add(Me.sZoom)
        Me.OrgChartView_Fill_Panel.Controls.Add(Me.pic)
        Me.OrgChartView_Fill_Panel.Cursor = System.Windows.Forms.Cursors.Default
        Me.OrgChartView_Fill_Panel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.OrgChartView_Fill_Panel.Location = New System.Drawing.Point(0, 50)
        Me.OrgChartView_Fill_Panel.Name = "OrgChartView_Fill_Panel"
        Me.OrgChartView_Fill_Panel.Size = New System.Drawing.Size(892, 463)
        Me.OrgChartView_Fill_Panel.TabIndex = 0
        '
        '_OrgChartView_Toolbars_Dock_Area_Left
        '
        Me._OrgChartView_Toolbars_Dock_Area_Left.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping
        Me._OrgChartView_Toolbars_Dock_Area_Left.BackColor = System.Drawing.SystemColors.Control
        Me._OrgChartView_Toolbars_Dock_Area_Left.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Left
        Me._OrgChartView_Toolbars_Dock_Area_Left.ForeColor = System.Drawing.SystemColors.ControlText
        Me._OrgChartView_Toolbars_Dock_Area_Left.Location = New System.Drawing.Point(0, 50)
        Me._OrgChartView_Toolbars_Dock_Area_Left.Name = "_OrgChartView_Toolbars_Dock_Area_Left"
        Me._OrgChartView_Toolbars_Dock_Area_Left.Size = New System.Drawing.Size(0, 463)
        Me._OrgChartView_Toolbars_Dock_Area_Left.ToolbarsManager = Me.ToolbarManager
        '
        '_OrgChartView_Toolbars_Dock_Area_Right
        '
        Me._OrgChartView_Toolbars_Dock_Area_Right.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping
        Me._OrgChartView_Toolbars_Dock_Area_Right.BackColor = System.Drawing.SystemColors.Control
        Me._OrgChartView_Toolbars_Dock_Area_Right.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Right
        Me._OrgChartView_Toolbars_Dock_Area_Right.ForeColor = System.Drawing.SystemColors.ControlText
        Me._OrgChartView_Toolbars_Dock_Area_Right.Location = New System.Drawing.Point(892, 50)
        Me._OrgChartView_Toolbars_Dock_Area_Right.Name = "_OrgChartView_Toolbars_Dock_Area_Right"
        Me._OrgChartView_Toolbars_Dock_Area_Right.Size = New System.Drawing.Size(0, 463)
        Me._OrgChartView_Toolbars_Dock_Area_Right.ToolbarsManager = Me.ToolbarManager
        '
        '_OrgChartView_Toolbars_Dock_Area_Top
        '
        Me._OrgChartView_Toolbars_Dock_Area_Top.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping
        Me._OrgChartView_Toolbars_Dock_Area_Top.BackColor = System.Drawing.SystemColors.Control
        Me._OrgChartView_Toolbars_Dock_Area_Top.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Top
        Me._OrgChartView_Toolbars_Dock_Area_Top.ForeColor = System.Drawing.SystemColors.ControlText
        Me._OrgChartView_Toolbars_Dock_Area_Top.Location = New System.Drawing.Point(0, 0)
        Me._OrgChartView_Toolbars_Dock_Area_Top.Name = "_OrgChartView_Toolbars_Dock_Area_Top"
        Me._OrgChartView_Toolbars_Dock_Area_Top.Size = New System.Drawing.Size(892, 50)
        Me._OrgChartView_Toolbars_Dock_Area_Top.ToolbarsManager = Me.ToolbarManager
        '
        '_OrgChartView_Toolbars_Dock_Area_Bottom
        '
        Me._OrgChartView_Toolbars_Dock_Area_Bottom.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping
        Me._OrgChartView_Toolbars_Dock_Area_Bottom.BackColor = System.Drawing.SystemColors.Control
        Me._OrgChartView_Toolbars_Dock_Area_Bottom.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Bottom
        Me._OrgChartView_Toolbars_Dock_Area_Bottom.ForeColor = System.Drawing.SystemColors.ControlText
        Me._OrgChartView_Toolbars_Dock_Area_Bottom.Location = New System.Drawing.Point(0, 513)
        Me._OrgChartView_Toolbars_Dock_Area_Bottom.Name = "_OrgChartView_Toolbars_Dock_Area_Bottom"
        Me._OrgChartView_Toolbars_Dock_Area_Bottom.Size = New System.Drawing.Size(892, 0)
        Me._OrgChartView_Toolbars_Dock_Area_Bottom.ToolbarsManager = Me.ToolbarManager
        '
        'ToolbarManager
        '
        Me.ToolbarManager.DesignerFlags = 1
        Me.ToolbarManager.DockWithinContainer = Me
        Me.ToolbarManager.DockWithinContainerBaseType = GetType(System.Windows.Forms.Form)
        UltraToolbar1.DockedColumn = 0
        UltraToolbar1.DockedRow = 0
        UltraToolbar1.NonInheritedTools.AddRange(New Infragistics.Win.UltraWinToolbars.ToolBase() {ButtonTool1, ButtonTool2, ButtonTool3, StateButtonTool1, LabelTool1, PopupControlContainerTool1})
        UltraToolbar1.Text = "UltraToolbar1"
        Me.ToolbarManager.Toolbars.AddRange(New Infragistics.Win.UltraWinToolbars.UltraToolbar() {UltraToolbar1})
        ButtonTool4.SharedProps.Caption = "Print"
        ButtonTool4.SharedProps.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.TextOnlyAlways
        ButtonTool5.SharedProps.Caption = "Print Preview"
        ButtonTool5.SharedProps.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.TextOnlyAlways
        ButtonTool6.SharedProps.Caption = "Page Setup"
        ButtonTool6.SharedProps.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.ImageAndText
        StateButtonTool2.SharedProps.Caption = "Show Page Boundaries"
        StateButtonTool2.SharedProps.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.TextOnlyAlways
        PopupControlContainerTool2.ControlName = "sZoom"
        PopupControlContainerTool2.SharedProps.Caption = "100%"
        PopupControlContainerTool2.SharedProps.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.ImageAndText
        LabelTool2.SharedProps.Caption = "Scale:"
        LabelTool2.SharedProps.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.ImageAndText
        Me.ToolbarManager.Tools.AddRange(New Infragistics.Win.UltraWinToolbars.ToolBase() {ButtonTool4, ButtonTool5, ButtonTool6, StateButtonTool2, PopupControlContainerTool2, LabelTool2})
        '
        'OrgChartView
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.Font = CType(AppStyle.NormalFont, System.Drawing.Font)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(892, 513)
        Me.Controls.Add(Me.OrgChartView_Fill_Panel)
        Me.Controls.Add(Me._OrgChartView_Toolbars_Dock_Area_Left)
        Me.Controls.Add(Me._OrgChartView_Toolbars_Dock_Area_Right)
        Me.Controls.Add(Me._OrgChartView_Toolbars_Dock_Area_Top)
        Me.Controls.Add(Me._OrgChartView_Toolbars_Dock_Area_Bottom)
        Me.DoubleBuffered = True
        Me.Name = "OrgChartView"
        Me.Text = "Organization Chart"
        CType(Me.pic, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.sZoom, System.ComponentModel.ISupportInitialize).EndInit()
        Me.OrgChartView_Fill_Panel.ResumeLayout(False)
        Me.OrgChartView_Fill_Panel.PerformLayout()
        CType(Me.ToolbarManager, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents pic As System.Windows.Forms.PictureBox
    Friend WithEvents sZoom As System.Windows.Forms.TrackBar
    Friend WithEvents ToolbarManager As Infragistics.Win.UltraWinToolbars.UltraToolbarsManager
    Friend WithEvents OrgChartView_Fill_Panel As System.Windows.Forms.Panel
    Friend WithEvents _OrgChartView_Toolbars_Dock_Area_Left As Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea
    Friend WithEvents _OrgChartView_Toolbars_Dock_Area_Right As Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea
    Friend WithEvents _OrgChartView_Toolbars_Dock_Area_Top As Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea
    Friend WithEvents _OrgChartView_Toolbars_Dock_Area_Bottom As Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea
End Class
