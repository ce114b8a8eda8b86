<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class QueryTester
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
        Dim UltraToolbar1 As Infragistics.Win.UltraWinToolbars.UltraToolbar = New Infragistics.Win.UltraWinToolbars.UltraToolbar("UltraToolbar1")
        Dim NewRequest As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("NewRequest")
        Dim RequestList As Infragistics.Win.UltraWinToolbars.ComboBoxTool = New Infragistics.Win.UltraWinToolbars.ComboBoxTool("RequestList")
        Dim Fetch As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("Fetch")
        Dim SaveRequest As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("SaveRequest")
        Dim SaveResults As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("SaveResults")
        Dim NewRequest1 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("NewRequest")
        Dim Appearance1 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance2 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim RequestList1 As Infragistics.Win.UltraWinToolbars.ComboBoxTool = New Infragistics.Win.UltraWinToolbars.ComboBoxTool("RequestList")
        Dim ValueList1 As Infragistics.Win.ValueList = New Infragistics.Win.ValueList(0)
        Dim Fetch1 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("Fetch")
        Dim Appearance3 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance4 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim SaveRequest1 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("SaveRequest")
        Dim Appearance5 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim SaveResults1 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("SaveResults")
        Dim Appearance6 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Me.QueryTester_Fill_Panel = New System.Windows.Forms.Panel()
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.rtQuery = New System.Windows.Forms.RichTextBox()
        Me.wb = New System.Windows.Forms.WebBrowser()
        Me.StatusBar = New Infragistics.Win.UltraWinStatusBar.UltraStatusBar()
        Me._QueryTester_Toolbars_Dock_Area_Left = New Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea()
        Me.ToolbarManager = New Infragistics.Win.UltraWinToolbars.UltraToolbarsManager(Me.components)
        Me._QueryTester_Toolbars_Dock_Area_Right = New Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea()
        Me._QueryTester_Toolbars_Dock_Area_Top = New Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea()
        Me._QueryTester_Toolbars_Dock_Area_Bottom = New Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea()
        Me.QueryTester_Fill_Panel.SuspendLayout()
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        CType(Me.ToolbarManager, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'QueryTester_Fill_Panel
        '
        Me.QueryTester_Fill_Panel.Controls.Add(Me.SplitContainer1)
        Me.QueryTester_Fill_Panel.Cursor = System.Windows.Forms.Cursors.Default
        Me.QueryTester_Fill_Panel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.QueryTester_Fill_Panel.Location = New System.Drawing.Point(0, 25)
        Me.QueryTester_Fill_Panel.Name = "QueryTester_Fill_Panel"
        Me.QueryTester_Fill_Panel.Size = New System.Drawing.Size(613, 433)
        Me.QueryTester_Fill_Panel.TabIndex = 0
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer1.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer1.Name = "SplitContainer1"
        Me.SplitContainer1.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.rtQuery)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.wb)
        Me.SplitContainer1.Size = New System.Drawing.Size(613, 433)
        Me.SplitContainer1.SplitterDistance = 178
        Me.SplitContainer1.SplitterWidth = 3
        Me.SplitContainer1.TabIndex = 0
        '
        'rtQuery
        '
        Me.rtQuery.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.rtQuery.Dock = System.Windows.Forms.DockStyle.Fill
        Me.rtQuery.Font = New System.Drawing.Font("Courier New", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rtQuery.Location = New System.Drawing.Point(0, 0)
        Me.rtQuery.Name = "rtQuery"
        Me.rtQuery.Size = New System.Drawing.Size(613, 178)
        Me.rtQuery.TabIndex = 0
        Me.rtQuery.Text = ""
        '
        'wb
        '
        Me.wb.Dock = System.Windows.Forms.DockStyle.Fill
        Me.wb.Location = New System.Drawing.Point(0, 0)
        Me.wb.MinimumSize = New System.Drawing.Size(17, 19)
        Me.wb.Name = "wb"
        Me.wb.Size = New System.Drawing.Size(613, 252)
        Me.wb.TabIndex = 0
        '
        'StatusBar
        '
        Me.StatusBar.Location = New System.Drawing.Point(0, 458)
        Me.StatusBar.Name = "StatusBar"
        Me.StatusBar.Size = New System.Drawing.Size(613, 22)
        Me.StatusBar.TabIndex = 5
        Me.StatusBar.Text = "UltraStatusBar1"
        '
        '_QueryTester_Toolbars_Dock_Area_Left
        '
        Me._QueryTester_Toolbars_Dock_Area_Left.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping
        Me._QueryTester_Toolbars_Dock_Area_Left.BackColor = System.Drawing.SystemColors.Control
        Me._QueryTester_Toolbars_Dock_Area_Left.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Left
        Me._QueryTester_Toolbars_Dock_Area_Left.ForeColor = System.Drawing.SystemColors.ControlText
        Me._QueryTester_Toolbars_Dock_Area_Left.Location = New System.Drawing.Point(0, 25)
        Me._QueryTester_Toolbars_Dock_Area_Left.Name = "_QueryTester_Toolbars_Dock_Area_Left"
        Me._QueryTester_Toolbars_Dock_Area_Left.Size = New System.Drawing.Size(0, 433)
        Me._QueryTester_Toolbars_Dock_Area_Left.ToolbarsManager = Me.ToolbarManager
        '
        'ToolbarManager
        '
        Me.ToolbarManager.DesignerFlags = 1
        Me.ToolbarManager.DockWithinContainer = Me
        Me.ToolbarManager.DockWithinContainerBaseType = GetType(System.Windows.Forms.Form)
        Me.ToolbarManager.ShowFullMenusDelay = 500
        UltraToolbar1.DockedColumn = 0
        UltraToolbar1.DockedRow = 0
        UltraToolbar1.NonInheritedTools.AddRange(New Infragistics.Win.UltraWinToolbars.ToolBase() {NewRequest, RequestList, Fetch, SaveRequest, SaveResults})
        UltraToolbar1.Settings.ToolDisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.ImageAndText
        UltraToolbar1.Text = "UltraToolbar1"
        Me.ToolbarManager.Toolbars.AddRange(New Infragistics.Win.UltraWinToolbars.UltraToolbar() {UltraToolbar1})
        NewRequest1.SharedProps.AppearancesLarge.Appearance = Appearance1
        NewRequest1.SharedProps.AppearancesSmall.Appearance = Appearance2
        NewRequest1.SharedProps.Caption = "New Request"
        RequestList1.SharedProps.Caption = "Request Object:"
        RequestList1.ValueList = ValueList1
        Fetch1.SharedProps.AppearancesLarge.Appearance = Appearance3
        Fetch1.SharedProps.AppearancesSmall.Appearance = Appearance4
        Fetch1.SharedProps.Caption = "Fetch"
        SaveRequest1.SharedProps.AppearancesSmall.Appearance = Appearance5
        SaveRequest1.SharedProps.Caption = "Save Request"
        SaveResults1.SharedProps.AppearancesSmall.Appearance = Appearance6
        SaveResults1.SharedProps.Caption = "Save Results"
        Me.ToolbarManager.Tools.AddRange(New Infragistics.Win.UltraWinToolbars.ToolBase() {NewRequest1, RequestList1, Fetch1, SaveRequest1, SaveResults1})
        '
        '_QueryTester_Toolbars_Dock_Area_Right
        '
        Me._QueryTester_Toolbars_Dock_Area_Right.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping
        Me._QueryTester_Toolbars_Dock_Area_Right.BackColor = System.Drawing.SystemColors.Control
        Me._QueryTester_Toolbars_Dock_Area_Right.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Right
        Me._QueryTester_Toolbars_Dock_Area_Right.ForeColor = System.Drawing.SystemColors.ControlText
        Me._QueryTester_Toolbars_Dock_Area_Right.Location = New System.Drawing.Point(613, 25)
        Me._QueryTester_Toolbars_Dock_Area_Right.Name = "_QueryTester_Toolbars_Dock_Area_Right"
        Me._QueryTester_Toolbars_Dock_Area_Right.Size = New System.Drawing.Size(0, 433)
        Me._QueryTester_Toolbars_Dock_Area_Right.ToolbarsManager = Me.ToolbarManager
        '
        '_QueryTester_Toolbars_Dock_Area_Top
        '
        Me._QueryTester_Toolbars_Dock_Area_Top.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping
        Me._QueryTester_Toolbars_Dock_Area_Top.BackColor = System.Drawing.SystemColors.Control
        Me._QueryTester_Toolbars_Dock_Area_Top.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Top
        Me._QueryTester_Toolbars_Dock_Area_Top.ForeColor = System.Drawing.SystemColors.ControlText
        Me._QueryTester_Toolbars_Dock_Area_Top.Location = New System.Drawing.Point(0, 0)
        Me._QueryTester_Toolbars_Dock_Area_Top.Name = "_QueryTester_Toolbars_Dock_Area_Top"
        Me._QueryTester_Toolbars_Dock_Area_Top.Size = New System.Drawing.Size(613, 25)
        Me._QueryTester_Toolbars_Dock_Area_Top.ToolbarsManager = Me.ToolbarManager
        '
        '_QueryTester_Toolbars_Dock_Area_Bottom
        '
        Me._QueryTester_Toolbars_Dock_Area_Bottom.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping
        Me._QueryTester_Toolbars_Dock_Area_Bottom.BackColor = System.Drawing.SystemColors.Control
        Me._QueryTester_Toolbars_Dock_Area_Bottom.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Bottom
        Me._QueryTester_Toolbars_Dock_Area_Bottom.ForeColor = System.Drawing.SystemColors.ControlText
        Me._QueryTester_Toolbars_Dock_Area_Bottom.Location = New System.Drawing.Point(0, 458)
        Me._QueryTester_Toolbars_Dock_Area_Bottom.Name = "_QueryTester_Toolbars_Dock_Area_Bottom"
        Me._QueryTester_Toolbars_Dock_Area_Bottom.Size = New System.Drawing.Size(613, 0)
        Me._QueryTester_Toolbars_Dock_Area_Bottom.ToolbarsManager = Me.ToolbarManager
        '
        'QueryTester
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.Font = AppStyle.NormalFont
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(613, 480)
        Me.Controls.Add(Me.QueryTester_Fill_Panel)
        Me.Controls.Add(Me._QueryTester_Toolbars_Dock_Area_Left)
        Me.Controls.Add(Me._QueryTester_Toolbars_Dock_Area_Right)
        Me.Controls.Add(Me._QueryTester_Toolbars_Dock_Area_Top)
        Me.Controls.Add(Me._QueryTester_Toolbars_Dock_Area_Bottom)
        Me.Controls.Add(Me.StatusBar)
        Me.Name = "QueryTester"
        Me.Text = "QueryTester"
        Me.QueryTester_Fill_Panel.ResumeLayout(False)
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.ResumeLayout(False)
        CType(Me.ToolbarManager, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents ToolbarManager As Infragistics.Win.UltraWinToolbars.UltraToolbarsManager
    Friend WithEvents QueryTester_Fill_Panel As System.Windows.Forms.Panel
    Friend WithEvents _QueryTester_Toolbars_Dock_Area_Left As Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea
    Friend WithEvents _QueryTester_Toolbars_Dock_Area_Right As Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea
    Friend WithEvents _QueryTester_Toolbars_Dock_Area_Top As Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea
    Friend WithEvents _QueryTester_Toolbars_Dock_Area_Bottom As Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Friend WithEvents StatusBar As Infragistics.Win.UltraWinStatusBar.UltraStatusBar
    Friend WithEvents rtQuery As System.Windows.Forms.RichTextBox
    Friend WithEvents wb As System.Windows.Forms.WebBrowser
End Class
