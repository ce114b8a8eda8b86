<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MainForm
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
        Dim Appearance2 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance3 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance5 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance1 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim UltraStatusPanel1 As Infragistics.Win.UltraWinStatusBar.UltraStatusPanel = New Infragistics.Win.UltraWinStatusBar.UltraStatusPanel
        Dim UltraStatusPanel2 As Infragistics.Win.UltraWinStatusBar.UltraStatusPanel = New Infragistics.Win.UltraWinStatusBar.UltraStatusPanel
        Dim Appearance4 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(MainForm))
        Me.pb = New System.Windows.Forms.ProgressBar
        Me.MDIManager = New Infragistics.Win.UltraWinTabbedMdi.UltraTabbedMdiManager(Me.components)
        Me.DockManager = New Infragistics.Win.UltraWinDock.UltraDockManager(Me.components)
        Me._MainFormUnpinnedTabAreaLeft = New Infragistics.Win.UltraWinDock.UnpinnedTabArea
        Me._MainFormUnpinnedTabAreaRight = New Infragistics.Win.UltraWinDock.UnpinnedTabArea
        Me._MainFormUnpinnedTabAreaTop = New Infragistics.Win.UltraWinDock.UnpinnedTabArea
        Me._MainFormUnpinnedTabAreaBottom = New Infragistics.Win.UltraWinDock.UnpinnedTabArea
        Me._MainFormAutoHideControl = New Infragistics.Win.UltraWinDock.AutoHideControl
        Me.StatusBar = New Infragistics.Win.UltraWinStatusBar.UltraStatusBar
        Me._MainForm_Toolbars_Dock_Area_Left = New Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea
        Me.ToolbarManager = New Infragistics.Win.UltraWinToolbars.UltraToolbarsManager(Me.components)
        Me._MainForm_Toolbars_Dock_Area_Right = New Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea
        Me._MainForm_Toolbars_Dock_Area_Top = New Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea
        Me._MainForm_Toolbars_Dock_Area_Bottom = New Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea
        Me.SessionWaitPanel1 = New SessionWaitPanel
        CType(Me.MDIManager, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DockManager, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.StatusBar.SuspendLayout()
        CType(Me.ToolbarManager, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'pb
        '
        Me.pb.Location = New System.Drawing.Point(663, 523)
        Me.pb.MarqueeAnimationSpeed = 33
        Me.pb.Name = "pb"
        Me.pb.Size = New System.Drawing.Size(86, 20)
        Me.pb.TabIndex = 12
        '
        'MDIManager
        '
        Me.MDIManager.MdiParent = Me
        Me.MDIManager.TabGroupSettings.InterTabSpacing = New Infragistics.Win.DefaultableInteger(2)
        Appearance2.BackColor = System.Drawing.SystemColors.Control
        Me.MDIManager.TabGroupSettings.TabAreaAppearance = Appearance2
        Me.MDIManager.TabGroupSettings.TabPadding = New System.Drawing.Size(5, 5)
        Appearance3.BackColor = System.Drawing.Color.White
        Appearance3.ForeColor = System.Drawing.Color.Black
        Me.MDIManager.TabSettings.ActiveTabAppearance = Appearance3
        Me.MDIManager.TabSettings.DisplayFormIcon = Infragistics.Win.DefaultableBoolean.[True]
        Appearance5.BackColor = System.Drawing.Color.FromArgb(CType(CType(135, Byte), Integer), CType(CType(190, Byte), Integer), CType(CType(113, Byte), Integer))
        Appearance5.BorderColor = System.Drawing.Color.Transparent
        Appearance5.BorderColor2 = System.Drawing.Color.Transparent
        Appearance5.BorderColor3DBase = System.Drawing.Color.Transparent
        Appearance5.ForeColor = System.Drawing.Color.White
        Me.MDIManager.TabSettings.TabAppearance = Appearance5
        '
        'DockManager
        '
        Me.DockManager.HostControl = Me
        '
        '_MainFormUnpinnedTabAreaLeft
        '
        Me._MainFormUnpinnedTabAreaLeft.Dock = System.Windows.Forms.DockStyle.Left
        Me._MainFormUnpinnedTabAreaLeft.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._MainFormUnpinnedTabAreaLeft.Location = New System.Drawing.Point(0, 0)
        Me._MainFormUnpinnedTabAreaLeft.Name = "_MainFormUnpinnedTabAreaLeft"
        Me._MainFormUnpinnedTabAreaLeft.Owner = Me.DockManager
        Me._MainFormUnpinnedTabAreaLeft.Size = New System.Drawing.Size(0, 614)
        Me._MainFormUnpinnedTabAreaLeft.TabIndex = 1
        '
        '_MainFormUnpinnedTabAreaRight
        '
        Me._MainFormUnpinnedTabAreaRight.Dock = System.Windows.Forms.DockStyle.Right
        Me._MainFormUnpinnedTabAreaRight.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._MainFormUnpinnedTabAreaRight.Location = New System.Drawing.Point(871, 0)
        Me._MainFormUnpinnedTabAreaRight.Name = "_MainFormUnpinnedTabAreaRight"
        Me._MainFormUnpinnedTabAreaRight.Owner = Me.DockManager
        Me._MainFormUnpinnedTabAreaRight.Size = New System.Drawing.Size(0, 614)
        Me._MainFormUnpinnedTabAreaRight.TabIndex = 2
        '
        '_MainFormUnpinnedTabAreaTop
        '
        Me._MainFormUnpinnedTabAreaTop.Dock = System.Windows.Forms.DockStyle.Top
        Me._MainFormUnpinnedTabAreaTop.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._MainFormUnpinnedTabAreaTop.Location = New System.Drawing.Point(0, 0)
        Me._MainFormUnpinnedTabAreaTop.Name = "_MainFormUnpinnedTabAreaTop"
        Me._MainFormUnpinnedTabAreaTop.Owner = Me.DockManager
        Me._MainFormUnpinnedTabAreaTop.Size = New System.Drawing.Size(871, 0)
        Me._MainFormUnpinnedTabAreaTop.TabIndex = 3
        '
        '_MainFormUnpinnedTabAreaBottom
        '
        Me._MainFormUnpinnedTabAreaBottom.Dock = System.Windows.Forms.DockStyle.Bottom
        Me._MainFormUnpinnedTabAreaBottom.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._MainFormUnpinnedTabAreaBottom.Location = New System.Drawing.Point(0, 614)
        Me._MainFormUnpinnedTabAreaBottom.Name = "_MainFormUnpinnedTabAreaBottom"
        Me._MainFormUnpinnedTabAreaBottom.Owner = Me.DockManager
        Me._MainFormUnpinnedTabAreaBottom.Size = New System.Drawing.Size(871, 0)
        Me._MainFormUnpinnedTabAreaBottom.TabIndex = 4
        '
        '_MainFormAutoHideControl
        '
        Me._MainFormAutoHideControl.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._MainFormAutoHideControl.Location = New System.Drawing.Point(0, 0)
        Me._MainFormAutoHideControl.Name = "_MainFormAutoHideControl"
        Me._MainFormAutoHideControl.Owner = Me.DockManager
        Me._MainFormAutoHideControl.Size = New System.Drawing.Size(0, 0)
        Me._MainFormAutoHideControl.TabIndex = 5
        '
        'StatusBar
        '
        Appearance1.BackColor = System.Drawing.SystemColors.Control
        Me.StatusBar.Appearance = Appearance1
        Me.StatusBar.Controls.Add(Me.pb)
        Me.StatusBar.Location = New System.Drawing.Point(0, 614)
        Me.StatusBar.Name = "StatusBar"
        UltraStatusPanel1.Key = "Message"
        UltraStatusPanel1.SizingMode = Infragistics.Win.UltraWinStatusBar.PanelSizingMode.Spring
        UltraStatusPanel2.Control = Me.pb
        UltraStatusPanel2.Key = "Progress"
        UltraStatusPanel2.Padding = New System.Drawing.Size(0, 4)
        UltraStatusPanel2.Style = Infragistics.Win.UltraWinStatusBar.PanelStyle.Control
        UltraStatusPanel2.Visible = False
        Me.StatusBar.Panels.AddRange(New Infragistics.Win.UltraWinStatusBar.UltraStatusPanel() {UltraStatusPanel1, UltraStatusPanel2})
        Me.StatusBar.Size = New System.Drawing.Size(871, 22)
        Me.StatusBar.TabIndex = 10
        Me.StatusBar.ViewStyle = Infragistics.Win.UltraWinStatusBar.ViewStyle.VisualStudio2005
        '
        '_MainForm_Toolbars_Dock_Area_Left
        '
        Me._MainForm_Toolbars_Dock_Area_Left.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping
        Me._MainForm_Toolbars_Dock_Area_Left.BackColor = System.Drawing.Color.White
        Me._MainForm_Toolbars_Dock_Area_Left.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Left
        Me._MainForm_Toolbars_Dock_Area_Left.ForeColor = System.Drawing.SystemColors.ControlText
        Me._MainForm_Toolbars_Dock_Area_Left.Location = New System.Drawing.Point(0, 0)
        Me._MainForm_Toolbars_Dock_Area_Left.Name = "_MainForm_Toolbars_Dock_Area_Left"
        Me._MainForm_Toolbars_Dock_Area_Left.Size = New System.Drawing.Size(0, 614)
        Me._MainForm_Toolbars_Dock_Area_Left.ToolbarsManager = Me.ToolbarManager
        '
        'ToolbarManager
        '
        Appearance4.BackColor = System.Drawing.Color.White
        Appearance4.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical
        Me.ToolbarManager.Appearance = Appearance4
        Me.ToolbarManager.DesignerFlags = 1
        Me.ToolbarManager.DockWithinContainer = Me
        Me.ToolbarManager.DockWithinContainerBaseType = GetType(System.Windows.Forms.Form)
        Me.ToolbarManager.ShowFullMenusDelay = 500
        Me.ToolbarManager.UseOsThemes = Infragistics.Win.DefaultableBoolean.[True]
        '
        '_MainForm_Toolbars_Dock_Area_Right
        '
        Me._MainForm_Toolbars_Dock_Area_Right.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping
        Me._MainForm_Toolbars_Dock_Area_Right.BackColor = System.Drawing.Color.White
        Me._MainForm_Toolbars_Dock_Area_Right.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Right
        Me._MainForm_Toolbars_Dock_Area_Right.ForeColor = System.Drawing.SystemColors.ControlText
        Me._MainForm_Toolbars_Dock_Area_Right.Location = New System.Drawing.Point(871, 0)
        Me._MainForm_Toolbars_Dock_Area_Right.Name = "_MainForm_Toolbars_Dock_Area_Right"
        Me._MainForm_Toolbars_Dock_Area_Right.Size = New System.Drawing.Size(0, 614)
        Me._MainForm_Toolbars_Dock_Area_Right.ToolbarsManager = Me.ToolbarManager
        '
        '_MainForm_Toolbars_Dock_Area_Top
        '
        Me._MainForm_Toolbars_Dock_Area_Top.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping
        Me._MainForm_Toolbars_Dock_Area_Top.BackColor = System.Drawing.Color.White
        Me._MainForm_Toolbars_Dock_Area_Top.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Top
        Me._MainForm_Toolbars_Dock_Area_Top.ForeColor = System.Drawing.SystemColors.ControlText
        Me._MainForm_Toolbars_Dock_Area_Top.Location = New System.Drawing.Point(0, 0)
        Me._MainForm_Toolbars_Dock_Area_Top.Name = "_MainForm_Toolbars_Dock_Area_Top"
        Me._MainForm_Toolbars_Dock_Area_Top.Size = New System.Drawing.Size(871, 0)
        Me._MainForm_Toolbars_Dock_Area_Top.ToolbarsManager = Me.ToolbarManager
        '
        '_MainForm_Toolbars_Dock_Area_Bottom
        '
        Me._MainForm_Toolbars_Dock_Area_Bottom.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping
        Me._MainForm_Toolbars_Dock_Area_Bottom.BackColor = System.Drawing.Color.White
        Me._MainForm_Toolbars_Dock_Area_Bottom.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Bottom
        Me._MainForm_Toolbars_Dock_Area_Bottom.ForeColor = System.Drawing.SystemColors.ControlText
        Me._MainForm_Toolbars_Dock_Area_Bottom.Location = New System.Drawing.Point(0, 614)
        Me._MainForm_Toolbars_Dock_Area_Bottom.Name = "_MainForm_Toolbars_Dock_Area_Bottom"
        Me._MainForm_Toolbars_Dock_Area_Bottom.Size = New System.Drawing.Size(871, 0)
        Me._MainForm_Toolbars_Dock_Area_Bottom.ToolbarsManager = Me.ToolbarManager
        '
        'SessionWaitPanel1
        '
        Me.SessionWaitPanel1.BackColor = System.Drawing.Color.RoyalBlue
        Me.SessionWaitPanel1.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SessionWaitPanel1.Location = New System.Drawing.Point(200, 204)
        Me.SessionWaitPanel1.Margin = New System.Windows.Forms.Padding(4)
        Me.SessionWaitPanel1.Name = "SessionWaitPanel1"
        Me.SessionWaitPanel1.Size = New System.Drawing.Size(379, 210)
        Me.SessionWaitPanel1.TabIndex = 12
        Me.SessionWaitPanel1.Visible = False
        '
        'MainForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(871, 636)
        Me.Controls.Add(Me._MainFormAutoHideControl)
        Me.Controls.Add(Me.SessionWaitPanel1)
        Me.Controls.Add(Me._MainFormUnpinnedTabAreaTop)
        Me.Controls.Add(Me._MainFormUnpinnedTabAreaBottom)
        Me.Controls.Add(Me._MainFormUnpinnedTabAreaLeft)
        Me.Controls.Add(Me._MainFormUnpinnedTabAreaRight)
        Me.Controls.Add(Me._MainForm_Toolbars_Dock_Area_Left)
        Me.Controls.Add(Me._MainForm_Toolbars_Dock_Area_Right)
        Me.Controls.Add(Me._MainForm_Toolbars_Dock_Area_Top)
        Me.Controls.Add(Me._MainForm_Toolbars_Dock_Area_Bottom)
        Me.Controls.Add(Me.StatusBar)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.IsMdiContainer = True
        Me.Name = "MainForm"
        Me.Text = "OBTELIN"
        CType(Me.MDIManager, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DockManager, System.ComponentModel.ISupportInitialize).EndInit()
        Me.StatusBar.ResumeLayout(False)
        CType(Me.ToolbarManager, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
