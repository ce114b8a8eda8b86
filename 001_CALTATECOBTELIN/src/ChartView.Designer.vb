<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ChartView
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
        Dim PaintElement1 As Infragistics.UltraChart.Resources.Appearance.PaintElement = New Infragistics.UltraChart.Resources.Appearance.PaintElement
        Dim ColumnChartAppearance1 As Infragistics.UltraChart.Resources.Appearance.ColumnChartAppearance = New Infragistics.UltraChart.Resources.Appearance.ColumnChartAppearance
        Dim ChartTextAppearance1 As Infragistics.UltraChart.Resources.Appearance.ChartTextAppearance = New Infragistics.UltraChart.Resources.Appearance.ChartTextAppearance
        Dim GradientEffect1 As Infragistics.UltraChart.Resources.Appearance.GradientEffect = New Infragistics.UltraChart.Resources.Appearance.GradientEffect
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ChartView))
        Me.Chart = New Infragistics.Win.UltraWinChart.UltraChart
        Me.ToolbarManager = New Infragistics.Win.UltraWinToolbars.UltraToolbarsManager(Me.components)
        Me.ChartView_Fill_Panel = New System.Windows.Forms.Panel
        Me.tbDateRange = New CALTATEC.OBTELIN.DateRangeTool
        Me.tbJobList = New CALTATEC.OBTELIN.MultiJobPicker
        Me._ChartView_Toolbars_Dock_Area_Left = New Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea
        Me._ChartView_Toolbars_Dock_Area_Right = New Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea
        Me._ChartView_Toolbars_Dock_Area_Top = New Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea
        Me._ChartView_Toolbars_Dock_Area_Bottom = New Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea
        CType(Me.Chart, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ToolbarManager, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ChartView_Fill_Panel.SuspendLayout()
        Me.SuspendLayout()
        '
        'Chart
        '
        Me.Chart.ChartType = Infragistics.UltraChart.Shared.Styles.ChartType.ColumnChart
        Me.Chart.Axis.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(248, Byte), Integer), CType(CType(220, Byte), Integer))
        PaintElement1.ElementType = Infragistics.UltraChart.Shared.Styles.PaintElementType.None
        PaintElement1.Fill = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(248, Byte), Integer), CType(CType(220, Byte), Integer))
        Me.Chart.Axis.PE = PaintElement1
        Me.Chart.Axis.X.Labels.Font = New System.Drawing.Font("Verdana", 7.0!)
        Me.Chart.Axis.X.Labels.FontColor = System.Drawing.Color.DimGray
        Me.Chart.Axis.X.Labels.HorizontalAlign = System.Drawing.StringAlignment.Near
        Me.Chart.Axis.X.Labels.ItemFormatString = "<ITEM_LABEL>"
        Me.Chart.Axis.X.Labels.Layout.Behavior = Infragistics.UltraChart.Shared.Styles.AxisLabelLayoutBehaviors.Auto
        Me.Chart.Axis.X.Labels.Orientation = Infragistics.UltraChart.Shared.Styles.TextOrientation.Horizontal
        Me.Chart.Axis.X.Labels.SeriesLabels.Font = New System.Drawing.Font("Verdana", 7.0!)
        Me.Chart.Axis.X.Labels.SeriesLabels.FontColor = System.Drawing.Color.DimGray
        Me.Chart.Axis.X.Labels.SeriesLabels.HorizontalAlign = System.Drawing.StringAlignment.Center
        Me.Chart.Axis.X.Labels.SeriesLabels.Layout.Behavior = Infragistics.UltraChart.Shared.Styles.AxisLabelLayoutBehaviors.Auto
        Me.Chart.Axis.X.Labels.SeriesLabels.Orientation = Infragistics.UltraChart.Shared.Styles.TextOrientation.VerticalLeftFacing
        Me.Chart.Axis.X.Labels.SeriesLabels.VerticalAlign = System.Drawing.StringAlignment.Center
        Me.Chart.Axis.X.Labels.VerticalAlign = System.Drawing.StringAlignment.Center
        Me.Chart.Axis.X.LineThickness = 1
        Me.Chart.Axis.X.MajorGridLines.AlphaLevel = CType(255, Byte)
        Me.Chart.Axis.X.MajorGridLines.Color = System.Drawing.Color.Gainsboro
        Me.Chart.Axis.X.MajorGridLines.DrawStyle = Infragistics.UltraChart.Shared.Styles.LineDrawStyle.Dot
        Me.Chart.Axis.X.MajorGridLines.Visible = True
        Me.Chart.Axis.X.MinorGridLines.AlphaLevel = CType(255, Byte)
        Me.Chart.Axis.X.MinorGridLines.Color = System.Drawing.Color.LightGray
        Me.Chart.Axis.X.MinorGridLines.DrawStyle = Infragistics.UltraChart.Shared.Styles.LineDrawStyle.Dot
        Me.Chart.Axis.X.MinorGridLines.Visible = False
        Me.Chart.Axis.X.TickmarkIntervalType = Infragistics.UltraChart.Shared.Styles.AxisIntervalType.Auto
        Me.Chart.Axis.X.TickmarkStyle = Infragistics.UltraChart.Shared.Styles.AxisTickStyle.Smart
        Me.Chart.Axis.X.Visible = True
        Me.Chart.Axis.X2.Labels.Font = New System.Drawing.Font("Verdana", 7.0!)
        Me.Chart.Axis.X2.Labels.FontColor = System.Drawing.Color.Gray
        Me.Chart.Axis.X2.Labels.HorizontalAlign = System.Drawing.StringAlignment.Far
        Me.Chart.Axis.X2.Labels.ItemFormatString = "<ITEM_LABEL>"
        Me.Chart.Axis.X2.Labels.Layout.Behavior = Infragistics.UltraChart.Shared.Styles.AxisLabelLayoutBehaviors.Auto
        Me.Chart.Axis.X2.Labels.Orientation = Infragistics.UltraChart.Shared.Styles.TextOrientation.Horizontal
        Me.Chart.Axis.X2.Labels.SeriesLabels.Font = New System.Drawing.Font("Verdana", 7.0!)
        Me.Chart.Axis.X2.Labels.SeriesLabels.FontColor = System.Drawing.Color.Gray
        Me.Chart.Axis.X2.Labels.SeriesLabels.HorizontalAlign = System.Drawing.StringAlignment.Far
        Me.Chart.Axis.X2.Labels.SeriesLabels.Layout.Behavior = Infragistics.UltraChart.Shared.Styles.AxisLabelLayoutBehaviors.Auto
        Me.Chart.Axis.X2.Labels.SeriesLabels.Orientation = Infragistics.UltraChart.Shared.Styles.TextOrientation.Horizontal
        Me.Chart.Axis.X2.Labels.SeriesLabels.VerticalAlign = System.Drawing.StringAlignment.Center
        Me.Chart.Axis.X2.Labels.VerticalAlign = System.Drawing.StringAlignment.Center
        Me.Chart.Axis.X2.Labels.Visible = False
        Me.Chart.Axis.X2.LineThickness = 1
        Me.Chart.Axis.X2.MajorGridLines.AlphaLevel = CType(255, Byte)
        Me.Chart.Axis.X2.MajorGridLines.Color = System.Drawing.Color.Gainsboro
        Me.Chart.Axis.X2.MajorGridLines.DrawStyle = Infragistics.UltraChart.Shared.Styles.LineDrawStyle.Dot
        Me.Chart.Axis.X2.MajorGridLines.Visible = True
        Me.Chart.Axis.X2.MinorGridLines.AlphaLevel = CType(255, Byte)
        Me.Chart.Axis.X2.MinorGridLines.Color = System.Drawing.Color.LightGray
        Me.Chart.Axis.X2.MinorGridLines.DrawStyle = Infragistics.UltraChart.Shared.Styles.LineDrawStyle.Dot
        Me.Chart.Axis.X2.MinorGridLines.Visible = False
        Me.Chart.Axis.X2.TickmarkIntervalType = Infragistics.UltraChart.Shared.Styles.AxisIntervalType.Auto
        Me.Chart.Axis.X2.TickmarkStyle = Infragistics.UltraChart.Shared.Styles.AxisTickStyle.Smart
        Me.Chart.Axis.X2.Visible = False
        Me.Chart.Axis.Y.Labels.Font = New System.Drawing.Font("Verdana", 7.0!)
        Me.Chart.Axis.Y.Labels.FontColor = System.Drawing.Color.DimGray
        Me.Chart.Axis.Y.Labels.HorizontalAlign = System.Drawing.StringAlignment.Far
        Me.Chart.Axis.Y.Labels.ItemFormatString = "<DATA_VALUE:00.##>"
        Me.Chart.Axis.Y.Labels.Layout.Behavior = Infragistics.UltraChart.Shared.Styles.AxisLabelLayoutBehaviors.Auto
        Me.Chart.Axis.Y.Labels.Orientation = Infragistics.UltraChart.Shared.Styles.TextOrientation.VerticalLeftFacing
        Me.Chart.Axis.Y.Labels.SeriesLabels.Font = New System.Drawing.Font("Verdana", 7.0!)
        Me.Chart.Axis.Y.Labels.SeriesLabels.FontColor = System.Drawing.Color.DimGray
        Me.Chart.Axis.Y.Labels.SeriesLabels.FormatString = ""
        Me.Chart.Axis.Y.Labels.SeriesLabels.HorizontalAlign = System.Drawing.StringAlignment.Far
        Me.Chart.Axis.Y.Labels.SeriesLabels.Layout.Behavior = Infragistics.UltraChart.Shared.Styles.AxisLabelLayoutBehaviors.Auto
        Me.Chart.Axis.Y.Labels.SeriesLabels.Orientation = Infragistics.UltraChart.Shared.Styles.TextOrientation.VerticalLeftFacing
        Me.Chart.Axis.Y.Labels.SeriesLabels.VerticalAlign = System.Drawing.StringAlignment.Center
        Me.Chart.Axis.Y.Labels.VerticalAlign = System.Drawing.StringAlignment.Center
        Me.Chart.Axis.Y.LineThickness = 1
        Me.Chart.Axis.Y.MajorGridLines.AlphaLevel = CType(255, Byte)
        Me.Chart.Axis.Y.MajorGridLines.Color = System.Drawing.Color.Gainsboro
        Me.Chart.Axis.Y.MajorGridLines.DrawStyle = Infragistics.UltraChart.Shared.Styles.LineDrawStyle.Dot
        Me.Chart.Axis.Y.MajorGridLines.Visible = True
        Me.Chart.Axis.Y.MinorGridLines.AlphaLevel = CType(255, Byte)
        Me.Chart.Axis.Y.MinorGridLines.Color = System.Drawing.Color.LightGray
        Me.Chart.Axis.Y.MinorGridLines.DrawStyle = Infragistics.UltraChart.Shared.Styles.LineDrawStyle.Dot
        Me.Chart.Axis.Y.MinorGridLines.Visible = False
        Me.Chart.Axis.Y.TickmarkInterval = 200
        Me.Chart.Axis.Y.TickmarkStyle = Infragistics.UltraChart.Shared.Styles.AxisTickStyle.Smart
        Me.Chart.Axis.Y.Visible = True
        Me.Chart.Axis.Y2.Labels.Font = New System.Drawing.Font("Verdana", 7.0!)
        Me.Chart.Axis.Y2.Labels.FontColor = System.Drawing.Color.Gray
        Me.Chart.Axis.Y2.Labels.HorizontalAlign = System.Drawing.StringAlignment.Near
        Me.Chart.Axis.Y2.Labels.ItemFormatString = "<DATA_VALUE:00.##>"
        Me.Chart.Axis.Y2.Labels.Layout.Behavior = Infragistics.UltraChart.Shared.Styles.AxisLabelLayoutBehaviors.Auto
        Me.Chart.Axis.Y2.Labels.Orientation = Infragistics.UltraChart.Shared.Styles.TextOrientation.VerticalLeftFacing
        Me.Chart.Axis.Y2.Labels.SeriesLabels.Font = New System.Drawing.Font("Verdana", 7.0!)
        Me.Chart.Axis.Y2.Labels.SeriesLabels.FontColor = System.Drawing.Color.Gray
        Me.Chart.Axis.Y2.Labels.SeriesLabels.FormatString = ""
        Me.Chart.Axis.Y2.Labels.SeriesLabels.HorizontalAlign = System.Drawing.StringAlignment.Near
        Me.Chart.Axis.Y2.Labels.SeriesLabels.Layout.Behavior = Infragistics.UltraChart.Shared.Styles.AxisLabelLayoutBehaviors.Auto
        Me.Chart.Axis.Y2.Labels.SeriesLabels.Orientation = Infragistics.UltraChart.Shared.Styles.TextOrientation.VerticalLeftFacing
        Me.Chart.Axis.Y2.Labels.SeriesLabels.VerticalAlign = System.Drawing.StringAlignment.Center
        Me.Chart.Axis.Y2.Labels.VerticalAlign = System.Drawing.StringAlignment.Center
        Me.Chart.Axis.Y2.Labels.Visible = False
        Me.Chart.Axis.Y2.LineThickness = 1
        Me.Chart.Axis.Y2.MajorGridLines.AlphaLevel = CType(255, Byte)
        Me.Chart.Axis.Y2.MajorGridLines.Color = System.Drawing.Color.Gainsboro
        Me.Chart.Axis.Y2.MajorGridLines.DrawStyle = Infragistics.UltraChart.Shared.Styles.LineDrawStyle.Dot
        Me.Chart.Axis.Y2.MajorGridLines.Visible = True
        Me.Chart.Axis.Y2.MinorGridLines.AlphaLevel = CType(255, Byte)
        Me.Chart.Axis.Y2.MinorGridLines.Color = System.Drawing.Color.LightGray
        Me.Chart.Axis.Y2.MinorGridLines.DrawStyle = Infragistics.UltraChart.Shared.Styles.LineDrawStyle.Dot
        Me.Chart.Axis.Y2.MinorGridLines.Visible = False
        Me.Chart.Axis.Y2.TickmarkInterval = 200
        Me.Chart.Axis.Y2.TickmarkStyle = Infragistics.UltraChart.Shared.Styles.AxisTickStyle.Smart
        Me.Chart.Axis.Y2.Visible = False
        Me.Chart.Axis.Z.Labels.Font = New System.Drawing.Font("Verdana", 7.0!)
        Me.Chart.Axis.Z.Labels.FontColor = System.Drawing.Color.DimGray
        Me.Chart.Axis.Z.Labels.HorizontalAlign = System.Drawing.StringAlignment.Near
        Me.Chart.Axis.Z.Labels.ItemFormatString = "<DATA_VALUE:00.##>"
        Me.Chart.Axis.Z.Labels.Layout.Behavior = Infragistics.UltraChart.Shared.Styles.AxisLabelLayoutBehaviors.Auto
        Me.Chart.Axis.Z.Labels.Orientation = Infragistics.UltraChart.Shared.Styles.TextOrientation.VerticalLeftFacing
        Me.Chart.Axis.Z.Labels.SeriesLabels.Font = New System.Drawing.Font("Verdana", 7.0!)
        Me.Chart.Axis.Z.Labels.SeriesLabels.FontColor = System.Drawing.Color.DimGray
        Me.Chart.Axis.Z.Labels.SeriesLabels.HorizontalAlign = System.Drawing.StringAlignment.Near
        Me.Chart.Axis.Z.Labels.SeriesLabels.Layout.Behavior = Infragistics.UltraChart.Shared.Styles.AxisLabelLayoutBehaviors.Auto
        Me.Chart.Axis.Z.Labels.SeriesLabels.Orientation = Infragistics.UltraChart.Shared.Styles.TextOrientation.VerticalLeftFacing
        Me.Chart.Axis.Z.Labels.SeriesLabels.VerticalAlign = System.Drawing.StringAlignment.Center
        Me.Chart.Axis.Z.Labels.VerticalAlign = System.Drawing.StringAlignment.Center
        Me.Chart.Axis.Z.Labels.Visible = False
        Me.Chart.Axis.Z.LineThickness = 1
        Me.Chart.Axis.Z.MajorGridLines.AlphaLevel = CType(255, Byte)
        Me.Chart.Axis.Z.MajorGridLines.Color = System.Drawing.Color.Gainsboro
        Me.Chart.Axis.Z.MajorGridLines.DrawStyle = Infragistics.UltraChart.Shared.Styles.LineDrawStyle.Dot
        Me.Chart.Axis.Z.MajorGridLines.Visible = True
        Me.Chart.Axis.Z.MinorGridLines.AlphaLevel = CType(255, Byte)
        Me.Chart.Axis.Z.MinorGridLines.Color = System.Drawing.Color.LightGray
        Me.Chart.Axis.Z.MinorGridLines.DrawStyle = Infragistics.UltraChart.Shared.Styles.LineDrawStyle.Dot
        Me.Chart.Axis.Z.MinorGridLines.Visible = False
        Me.Chart.Axis.Z.TickmarkStyle = Infragistics.UltraChart.Shared.Styles.AxisTickStyle.Smart
        Me.Chart.Axis.Z.Visible = False
        Me.Chart.Axis.Z2.Labels.Font = New System.Drawing.Font("Verdana", 7.0!)
        Me.Chart.Axis.Z2.Labels.FontColor = System.Drawing.Color.Gray
        Me.Chart.Axis.Z2.Labels.HorizontalAlign = System.Drawing.StringAlignment.Near
        Me.Chart.Axis.Z2.Labels.ItemFormatString = ""
        Me.Chart.Axis.Z2.Labels.Layout.Behavior = Infragistics.UltraChart.Shared.Styles.AxisLabelLayoutBehaviors.Auto
        Me.Chart.Axis.Z2.Labels.Orientation = Infragistics.UltraChart.Shared.Styles.TextOrientation.VerticalLeftFacing
        Me.Chart.Axis.Z2.Labels.SeriesLabels.Font = New System.Drawing.Font("Verdana", 7.0!)
        Me.Chart.Axis.Z2.Labels.SeriesLabels.FontColor = System.Drawing.Color.Gray
        Me.Chart.Axis.Z2.Labels.SeriesLabels.HorizontalAlign = System.Drawing.StringAlignment.Near
        Me.Chart.Axis.Z2.Labels.SeriesLabels.Layout.Behavior = Infragistics.UltraChart.Shared.Styles.AxisLabelLayoutBehaviors.Auto
        Me.Chart.Axis.Z2.Labels.SeriesLabels.Orientation = Infragistics.UltraChart.Shared.Styles.TextOrientation.VerticalLeftFacing
        Me.Chart.Axis.Z2.Labels.SeriesLabels.VerticalAlign = System.Drawing.StringAlignment.Center
        Me.Chart.Axis.Z2.Labels.VerticalAlign = System.Drawing.StringAlignment.Center
        Me.Chart.Axis.Z2.Labels.Visible = False
        Me.Chart.Axis.Z2.LineThickness = 1
        Me.Chart.Axis.Z2.MajorGridLines.AlphaLevel = CType(255, Byte)
        Me.Chart.Axis.Z2.MajorGridLines.Color = System.Drawing.Color.Gainsboro
        Me.Chart.Axis.Z2.MajorGridLines.DrawStyle = Infragistics.UltraChart.Shared.Styles.LineDrawStyle.Dot
        Me.Chart.Axis.Z2.MajorGridLines.Visible = True
        Me.Chart.Axis.Z2.MinorGridLines.AlphaLevel = CType(255, Byte)
        Me.Chart.Axis.Z2.MinorGridLines.Color = System.Drawing.Color.LightGray
        Me.Chart.Axis.Z2.MinorGridLines.DrawStyle = Infragistics.UltraChart.Shared.Styles.LineDrawStyle.Dot
        Me.Chart.Axis.Z2.MinorGridLines.Visible = False
        Me.Chart.Axis.Z2.TickmarkStyle = Infragistics.UltraChart.Shared.Styles.AxisTickStyle.Smart
        Me.Chart.Axis.Z2.Visible = False
        Me.Chart.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.Chart.ColorModel.AlphaLevel = CType(150, Byte)
        Me.Chart.ColorModel.ModelStyle = Infragistics.UltraChart.Shared.Styles.ColorModels.CustomSkin
        ChartTextAppearance1.ChartTextFont = New System.Drawing.Font("Arial", 7.0!)
        ChartTextAppearance1.Column = -2
        ChartTextAppearance1.ItemFormatString = "<DATA_VALUE:00.00>"
        ChartTextAppearance1.Row = -2
        ChartTextAppearance1.Visible = True
        ColumnChartAppearance1.ChartText.Add(ChartTextAppearance1)
        Me.Chart.ColumnChart = ColumnChartAppearance1
        Me.Chart.Effects.Effects.Add(GradientEffect1)
        Me.Chart.Legend.Visible = True
        Me.Chart.Location = New System.Drawing.Point(40, 60)
        Me.Chart.Name = "Chart"
        Me.Chart.Size = New System.Drawing.Size(400, 300)
        Me.Chart.TabIndex = 0
        Me.Chart.TitleTop.Text = "Project Costs"
        Me.Chart.Tooltips.HighlightFillColor = System.Drawing.Color.DimGray
        Me.Chart.Tooltips.HighlightOutlineColor = System.Drawing.Color.DarkGray
        '
        'ToolbarManager
        '
        Me.ToolbarManager.DesignerFlags = 1
        Me.ToolbarManager.DockWithinContainer = Me
        Me.ToolbarManager.DockWithinContainerBaseType = GetType(System.Windows.Forms.Form)
        '
        'ChartView_Fill_Panel
        '
        Me.ChartView_Fill_Panel.Controls.Add(Me.Chart)
        Me.ChartView_Fill_Panel.Controls.Add(Me.tbDateRange)
        Me.ChartView_Fill_Panel.Controls.Add(Me.tbJobList)
        Me.ChartView_Fill_Panel.Cursor = System.Windows.Forms.Cursors.Default
        Me.ChartView_Fill_Panel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ChartView_Fill_Panel.Location = New System.Drawing.Point(0, 0)
        Me.ChartView_Fill_Panel.Name = "ChartView_Fill_Panel"
        Me.ChartView_Fill_Panel.Size = New System.Drawing.Size(610, 444)
        Me.ChartView_Fill_Panel.TabIndex = 0
        '
        'tbDateRange
        '
        Me.tbDateRange.Location = New System.Drawing.Point(59, 53)
        Me.tbDateRange.Name = "tbDateRange"
        Me.tbDateRange.Size = New System.Drawing.Size(217, 339)
        Me.tbDateRange.TabIndex = 6
        '
        'tbJobList
        '
        Me.tbJobList.Location = New System.Drawing.Point(311, 53)
        Me.tbJobList.Name = "tbJobList"
        Me.tbJobList.Size = New System.Drawing.Size(241, 299)
        Me.tbJobList.TabIndex = 5
        '
        '_ChartView_Toolbars_Dock_Area_Left
        '
        Me._ChartView_Toolbars_Dock_Area_Left.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping
        Me._ChartView_Toolbars_Dock_Area_Left.BackColor = System.Drawing.SystemColors.Control
        Me._ChartView_Toolbars_Dock_Area_Left.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Left
        Me._ChartView_Toolbars_Dock_Area_Left.ForeColor = System.Drawing.SystemColors.ControlText
        Me._ChartView_Toolbars_Dock_Area_Left.Location = New System.Drawing.Point(0, 0)
        Me._ChartView_Toolbars_Dock_Area_Left.Name = "_ChartView_Toolbars_Dock_Area_Left"
        Me._ChartView_Toolbars_Dock_Area_Left.Size = New System.Drawing.Size(0, 444)
        Me._ChartView_Toolbars_Dock_Area_Left.ToolbarsManager = Me.ToolbarManager
        '
        '_ChartView_Toolbars_Dock_Area_Right
        '
        Me._ChartView_Toolbars_Dock_Area_Right.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping
        Me._ChartView_Toolbars_Dock_Area_Right.BackColor = System.Drawing.SystemColors.Control
        Me._ChartView_Toolbars_Dock_Area_Right.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Right
        Me._ChartView_Toolbars_Dock_Area_Right.ForeColor = System.Drawing.SystemColors.ControlText
        Me._ChartView_Toolbars_Dock_Area_Right.Location = New System.Drawing.Point(610, 0)
        Me._ChartView_Toolbars_Dock_Area_Right.Name = "_ChartView_Toolbars_Dock_Area_Right"
        Me._ChartView_Toolbars_Dock_Area_Right.Size = New System.Drawing.Size(0, 444)
        Me._ChartView_Toolbars_Dock_Area_Right.ToolbarsManager = Me.ToolbarManager
        '
        '_ChartView_Toolbars_Dock_Area_Top
        '
        Me._ChartView_Toolbars_Dock_Area_Top.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping
        Me._ChartView_Toolbars_Dock_Area_Top.BackColor = System.Drawing.SystemColors.Control
        Me._ChartView_Toolbars_Dock_Area_Top.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Top
        Me._ChartView_Toolbars_Dock_Area_Top.ForeColor = System.Drawing.SystemColors.ControlText
        Me._ChartView_Toolbars_Dock_Area_Top.Location = New System.Drawing.Point(0, 0)
        Me._ChartView_Toolbars_Dock_Area_Top.Name = "_ChartView_Toolbars_Dock_Area_Top"
        Me._ChartView_Toolbars_Dock_Area_Top.Size = New System.Drawing.Size(610, 0)
        Me._ChartView_Toolbars_Dock_Area_Top.ToolbarsManager = Me.ToolbarManager
        '
        '_ChartView_Toolbars_Dock_Area_Bottom
        '
        Me._ChartView_Toolbars_Dock_Area_Bottom.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping
        Me._ChartView_Toolbars_Dock_Area_Bottom.BackColor = System.Drawing.SystemColors.Control
        Me._ChartView_Toolbars_Dock_Area_Bottom.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Bottom
        Me._ChartView_Toolbars_Dock_Area_Bottom.ForeColor = System.Drawing.SystemColors.ControlText
        Me._ChartView_Toolbars_Dock_Area_Bottom.Location = New System.Drawing.Point(0, 444)
        Me._ChartView_Toolbars_Dock_Area_Bottom.Name = "_ChartView_Toolbars_Dock_Area_Bottom"
        Me._ChartView_Toolbars_Dock_Area_Bottom.Size = New System.Drawing.Size(610, 0)
        Me._ChartView_Toolbars_Dock_Area_Bottom.ToolbarsManager = Me.ToolbarManager
        '
        'ChartView
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.Font = AppStyle.NormalFont
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(610, 444)
        Me.Controls.Add(Me.ChartView_Fill_Panel)
        Me.Controls.Add(Me._ChartView_Toolbars_Dock_Area_Left)
        Me.Controls.Add(Me._ChartView_Toolbars_Dock_Area_Right)
        Me.Controls.Add(Me._ChartView_Toolbars_Dock_Area_Top)
        Me.Controls.Add(Me._ChartView_Toolbars_Dock_Area_Bottom)
        Me.Name = "ChartView"
        Me.Text = "ChartView"
        CType(Me.Chart, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ToolbarManager, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ChartView_Fill_Panel.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Private WithEvents Chart As Infragistics.Win.UltraWinChart.UltraChart
    Friend WithEvents ToolbarManager As Infragistics.Win.UltraWinToolbars.UltraToolbarsManager
    Friend WithEvents ChartView_Fill_Panel As System.Windows.Forms.Panel
    Friend WithEvents _ChartView_Toolbars_Dock_Area_Left As Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea
    Friend WithEvents _ChartView_Toolbars_Dock_Area_Right As Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea
    Friend WithEvents _ChartView_Toolbars_Dock_Area_Top As Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea
    Friend WithEvents _ChartView_Toolbars_Dock_Area_Bottom As Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea
    Friend WithEvents tbDateRange As CALTATEC.OBTELIN.DateRangeTool
    Friend WithEvents tbJobList As CALTATEC.OBTELIN.MultiJobPicker
End Class
