<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class BudgetEmployeeView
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
        Dim Tab1 As Infragistics.Win.UltraWinTabControl.UltraTab = New Infragistics.Win.UltraWinTabControl.UltraTab
        Dim Tab2 As Infragistics.Win.UltraWinTabControl.UltraTab = New Infragistics.Win.UltraWinTabControl.UltraTab
        Dim Tab3 As Infragistics.Win.UltraWinTabControl.UltraTab = New Infragistics.Win.UltraWinTabControl.UltraTab
        Dim Tab4 As Infragistics.Win.UltraWinTabControl.UltraTab = New Infragistics.Win.UltraWinTabControl.UltraTab
        Dim Tab5 As Infragistics.Win.UltraWinTabControl.UltraTab = New Infragistics.Win.UltraWinTabControl.UltraTab
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(BudgetEmployeeView))
        Dim UltraToolbar1 As Infragistics.Win.UltraWinToolbars.UltraToolbar = New Infragistics.Win.UltraWinToolbars.UltraToolbar("tb")
        Dim ButtonTool1 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("add")
        Dim ButtonTool2 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("delete")
        Dim ButtonTool3 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("copySettings")
        Dim ButtonTool4 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("copyTransaction")
        Dim ButtonTool5 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("add")
        Dim ButtonTool6 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("delete")
        Dim ButtonTool7 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("copySettings")
        Dim ButtonTool8 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("copyTransaction")
        Me.UltraTabPageControl1 = New Infragistics.Win.UltraWinTabControl.UltraTabPageControl
        Me.UltraTabPageControl2 = New Infragistics.Win.UltraWinTabControl.UltraTabPageControl
        Me.UltraTabPageControl5 = New Infragistics.Win.UltraWinTabControl.UltraTabPageControl
        Me.UltraTabPageControl3 = New Infragistics.Win.UltraWinTabControl.UltraTabPageControl
        Me.UltraTabPageControl4 = New Infragistics.Win.UltraWinTabControl.UltraTabPageControl
        Me.BudgetEmployeeView_Fill_Panel = New System.Windows.Forms.Panel
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer
        Me.lv = New System.Windows.Forms.ListView
        Me.EntryPanel = New System.Windows.Forms.Panel
        Me.Panel3 = New System.Windows.Forms.Panel
        Me.EntryTabs = New Infragistics.Win.UltraWinTabControl.UltraTabControl
        Me.UltraTabSharedControlsPage1 = New Infragistics.Win.UltraWinTabControl.UltraTabSharedControlsPage
        Me.Panel2 = New System.Windows.Forms.Panel
        Me.cmdPickJob = New System.Windows.Forms.Button
        Me.txtPrimaryJob = New System.Windows.Forms.TextBox
        Me.Label7 = New System.Windows.Forms.Label
        Me.chkProrateSalary = New System.Windows.Forms.CheckBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.optHourly = New System.Windows.Forms.RadioButton
        Me.optSalary = New System.Windows.Forms.RadioButton
        Me.Label4 = New System.Windows.Forms.Label
        Me.lblTotalHours = New System.Windows.Forms.Label
        Me.cmbSupervisor = New System.Windows.Forms.ComboBox
        Me.Label6 = New System.Windows.Forms.Label
        Me.txtBasePay = New System.Windows.Forms.TextBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.cmbTitle = New System.Windows.Forms.ComboBox
        Me.txtName = New System.Windows.Forms.TextBox
        Me.Label5 = New System.Windows.Forms.Label
        Me.cmbState = New System.Windows.Forms.ComboBox
        Me.Label2 = New System.Windows.Forms.Label
        Me._BudgetEmployeeView_Toolbars_Dock_Area_Left = New Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea
        Me._BudgetEmployeeView_Toolbars_Dock_Area_Right = New Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea
        Me._BudgetEmployeeView_Toolbars_Dock_Area_Top = New Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea
        Me._BudgetEmployeeView_Toolbars_Dock_Area_Bottom = New Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea
        Me.EntryGrid = New CALTATEC.OBTELIN.BudgetEntryGrid
        Me.ToolbarManager = New Infragistics.Win.UltraWinToolbars.UltraToolbarsManager(Me.components)
        Me.UltraTabPageControl1.SuspendLayout()
        Me.BudgetEmployeeView_Fill_Panel.SuspendLayout()
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        Me.EntryPanel.SuspendLayout()
        Me.Panel3.SuspendLayout()
        CType(Me.EntryTabs, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.EntryTabs.SuspendLayout()
        Me.UltraTabSharedControlsPage1.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.Panel1.SuspendLayout()
        CType(Me.ToolbarManager, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'UltraTabPageControl1
        '
        Me.UltraTabPageControl1.Controls.Add(Me.EntryGrid)
        Me.UltraTabPageControl1.Location = New System.Drawing.Point(1, 23)
        Me.UltraTabPageControl1.Name = "UltraTabPageControl1"
        Me.UltraTabPageControl1.Size = New System.Drawing.Size(813, 448)
        '
        'UltraTabPageControl2
        '
        Me.UltraTabPageControl2.Location = New System.Drawing.Point(-10000, -10000)
        Me.UltraTabPageControl2.Name = "UltraTabPageControl2"
        Me.UltraTabPageControl2.Size = New System.Drawing.Size(813, 471)
        '
        'UltraTabPageControl5
        '
        Me.UltraTabPageControl5.Location = New System.Drawing.Point(-10000, -10000)
        Me.UltraTabPageControl5.Margin = New System.Windows.Forms.Padding(2, 2, 2, 2)
        Me.UltraTabPageControl5.Name = "UltraTabPageControl5"
        Me.UltraTabPageControl5.Size = New System.Drawing.Size(813, 471)
        '
        'UltraTabPageControl3
        '
        Me.UltraTabPageControl3.Location = New System.Drawing.Point(-10000, -10000)
        Me.UltraTabPageControl3.Name = "UltraTabPageControl3"
        Me.UltraTabPageControl3.Size = New System.Drawing.Size(813, 471)
        '
        'UltraTabPageControl4
        '
        Me.UltraTabPageControl4.Location = New System.Drawing.Point(-10000, -10000)
        Me.UltraTabPageControl4.Name = "UltraTabPageControl4"
        Me.UltraTabPageControl4.Size = New System.Drawing.Size(813, 471)
        '
        'BudgetEmployeeView_Fill_Panel
        '
        Me.BudgetEmployeeView_Fill_Panel.Controls.Add(Me.SplitContainer1)
        Me.BudgetEmployeeView_Fill_Panel.Cursor = System.Windows.Forms.Cursors.Default
        Me.BudgetEmployeeView_Fill_Panel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.BudgetEmployeeView_Fill_Panel.Location = New System.Drawing.Point(0, 25)
        Me.BudgetEmployeeView_Fill_Panel.Name = "BudgetEmployeeView_Fill_Panel"
        Me.BudgetEmployeeView_Fill_Panel.Size = New System.Drawing.Size(1146, 640)
        Me.BudgetEmployeeView_Fill_Panel.TabIndex = 0
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer1.FixedPanel = System.Windows.Forms.FixedPanel.Panel1
        Me.SplitContainer1.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer1.Name = "SplitContainer1"
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.lv)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.EntryPanel)
        Me.SplitContainer1.Size = New System.Drawing.Size(1146, 640)
        Me.SplitContainer1.SplitterDistance = 309
        Me.SplitContainer1.TabIndex = 0
        '
        'lv
        '
        Me.lv.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lv.FullRowSelect = True
        Me.lv.HideSelection = False
        Me.lv.Location = New System.Drawing.Point(0, 0)
        Me.lv.MultiSelect = False
        Me.lv.Name = "lv"
        Me.lv.Size = New System.Drawing.Size(309, 640)
        Me.lv.TabIndex = 0
        Me.lv.UseCompatibleStateImageBehavior = False
        Me.lv.View = System.Windows.Forms.View.Details
        '
        'EntryPanel
        '
        Me.EntryPanel.Controls.Add(Me.Panel3)
        Me.EntryPanel.Controls.Add(Me.Panel2)
        Me.EntryPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.EntryPanel.Location = New System.Drawing.Point(0, 0)
        Me.EntryPanel.Name = "EntryPanel"
        Me.EntryPanel.Size = New System.Drawing.Size(833, 640)
        Me.EntryPanel.TabIndex = 10
        '
        'Panel3
        '
        Me.Panel3.Controls.Add(Me.EntryTabs)
        Me.Panel3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel3.Location = New System.Drawing.Point(0, 150)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Padding = New System.Windows.Forms.Padding(8, 8, 8, 8)
        Me.Panel3.Size = New System.Drawing.Size(833, 490)
        Me.Panel3.TabIndex = 14
        '
        'EntryTabs
        '
        Me.EntryTabs.Controls.Add(Me.UltraTabSharedControlsPage1)
        Me.EntryTabs.Controls.Add(Me.UltraTabPageControl1)
        Me.EntryTabs.Controls.Add(Me.UltraTabPageControl2)
        Me.EntryTabs.Controls.Add(Me.UltraTabPageControl3)
        Me.EntryTabs.Controls.Add(Me.UltraTabPageControl4)
        Me.EntryTabs.Controls.Add(Me.UltraTabPageControl5)
        Me.EntryTabs.Dock = System.Windows.Forms.DockStyle.Fill
        Me.EntryTabs.Location = New System.Drawing.Point(8, 8)
        Me.EntryTabs.Name = "EntryTabs"
        Me.EntryTabs.SharedControls.AddRange(New System.Windows.Forms.Control() {Me.EntryGrid})
        Me.EntryTabs.SharedControlsPage = Me.UltraTabSharedControlsPage1
        Me.EntryTabs.Size = New System.Drawing.Size(817, 474)
        Me.EntryTabs.TabIndex = 7
        Tab1.Key = "direct"
        Tab1.TabPage = Me.UltraTabPageControl1
        Tab1.Tag = "EmployeeDirectLabor"
        Tab1.Text = "Direct Labor"
        Tab2.Key = "indirect"
        Tab2.TabPage = Me.UltraTabPageControl2
        Tab2.Tag = "EmployeeIndirectLabor"
        Tab2.Text = "Indirect Labor"
        Tab3.Key = "unallowable"
        Tab3.TabPage = Me.UltraTabPageControl5
        Tab3.Tag = "EmployeeUnallowableLabor"
        Tab3.Text = "Unallowable Labor"
        Tab3.Visible = False
        Tab4.Key = "benefits"
        Tab4.TabPage = Me.UltraTabPageControl3
        Tab4.Tag = "EmployeeGroupBenefits"
        Tab4.Text = "Group Benefits"
        Tab4.Visible = False
        Tab5.Key = "bonus"
        Tab5.TabPage = Me.UltraTabPageControl4
        Tab5.Tag = "EmployeeBonus"
        Tab5.Text = "Bonus"
        Tab5.Visible = False
        Me.EntryTabs.Tabs.AddRange(New Infragistics.Win.UltraWinTabControl.UltraTab() {Tab1, Tab2, Tab3, Tab4, Tab5})
        '
        'UltraTabSharedControlsPage1
        '
        Me.UltraTabSharedControlsPage1.Controls.Add(Me.EntryGrid)
        Me.UltraTabSharedControlsPage1.Location = New System.Drawing.Point(-10000, -10000)
        Me.UltraTabSharedControlsPage1.Name = "UltraTabSharedControlsPage1"
        Me.UltraTabSharedControlsPage1.Size = New System.Drawing.Size(813, 448)
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.cmdPickJob)
        Me.Panel2.Controls.Add(Me.txtPrimaryJob)
        Me.Panel2.Controls.Add(Me.Label7)
        Me.Panel2.Controls.Add(Me.chkProrateSalary)
        Me.Panel2.Controls.Add(Me.Label1)
        Me.Panel2.Controls.Add(Me.Panel1)
        Me.Panel2.Controls.Add(Me.Label4)
        Me.Panel2.Controls.Add(Me.lblTotalHours)
        Me.Panel2.Controls.Add(Me.cmbSupervisor)
        Me.Panel2.Controls.Add(Me.Label6)
        Me.Panel2.Controls.Add(Me.txtBasePay)
        Me.Panel2.Controls.Add(Me.Label3)
        Me.Panel2.Controls.Add(Me.cmbTitle)
        Me.Panel2.Controls.Add(Me.txtName)
        Me.Panel2.Controls.Add(Me.Label5)
        Me.Panel2.Controls.Add(Me.cmbState)
        Me.Panel2.Controls.Add(Me.Label2)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel2.Location = New System.Drawing.Point(0, 0)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(833, 150)
        Me.Panel2.TabIndex = 13
        '
        'cmdPickJob
        '
        Me.cmdPickJob.Location = New System.Drawing.Point(247, 101)
        Me.cmdPickJob.Name = "cmdPickJob"
        Me.cmdPickJob.Size = New System.Drawing.Size(20, 21)
        Me.cmdPickJob.TabIndex = 16
        Me.cmdPickJob.Text = "…"
        Me.cmdPickJob.UseVisualStyleBackColor = True
        '
        'txtPrimaryJob
        '
        Me.txtPrimaryJob.Location = New System.Drawing.Point(82, 101)
        Me.txtPrimaryJob.Name = "txtPrimaryJob"
        Me.txtPrimaryJob.Size = New System.Drawing.Size(163, 20)
        Me.txtPrimaryJob.TabIndex = 15
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(7, 105)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(64, 13)
        Me.Label7.TabIndex = 14
        Me.Label7.Text = "Primary Job:"
        '
        'chkProrateSalary
        '
        Me.chkProrateSalary.AutoSize = True
        Me.chkProrateSalary.Location = New System.Drawing.Point(527, 40)
        Me.chkProrateSalary.Name = "chkProrateSalary"
        Me.chkProrateSalary.Size = New System.Drawing.Size(226, 17)
        Me.chkProrateSalary.TabIndex = 13
        Me.chkProrateSalary.Text = "Prorate annual salary over hours budgeted"
        Me.chkProrateSalary.UseVisualStyleBackColor = True
        Me.chkProrateSalary.Visible = False
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(7, 11)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(38, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Name:"
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.optHourly)
        Me.Panel1.Controls.Add(Me.optSalary)
        Me.Panel1.Location = New System.Drawing.Point(524, 7)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(137, 20)
        Me.Panel1.TabIndex = 3
        '
        'optHourly
        '
        Me.optHourly.AutoSize = True
        Me.optHourly.Location = New System.Drawing.Point(66, 3)
        Me.optHourly.Margin = New System.Windows.Forms.Padding(0)
        Me.optHourly.Name = "optHourly"
        Me.optHourly.Size = New System.Drawing.Size(55, 17)
        Me.optHourly.TabIndex = 1
        Me.optHourly.TabStop = True
        Me.optHourly.Text = "Hourly"
        Me.optHourly.UseVisualStyleBackColor = True
        '
        'optSalary
        '
        Me.optSalary.AutoSize = True
        Me.optSalary.Location = New System.Drawing.Point(3, 3)
        Me.optSalary.Margin = New System.Windows.Forms.Padding(0)
        Me.optSalary.Name = "optSalary"
        Me.optSalary.Size = New System.Drawing.Size(63, 17)
        Me.optSalary.TabIndex = 0
        Me.optSalary.TabStop = True
        Me.optSalary.Text = "Salaried"
        Me.optSalary.UseVisualStyleBackColor = True
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(300, 11)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(54, 13)
        Me.Label4.TabIndex = 6
        Me.Label4.Text = "Pay Rate:"
        '
        'lblTotalHours
        '
        Me.lblTotalHours.AutoSize = True
        Me.lblTotalHours.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTotalHours.Location = New System.Drawing.Point(381, 72)
        Me.lblTotalHours.Name = "lblTotalHours"
        Me.lblTotalHours.Size = New System.Drawing.Size(14, 15)
        Me.lblTotalHours.TabIndex = 12
        Me.lblTotalHours.Text = "0"
        '
        'cmbSupervisor
        '
        Me.cmbSupervisor.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbSupervisor.FormattingEnabled = True
        Me.cmbSupervisor.Location = New System.Drawing.Point(82, 69)
        Me.cmbSupervisor.Name = "cmbSupervisor"
        Me.cmbSupervisor.Size = New System.Drawing.Size(185, 21)
        Me.cmbSupervisor.TabIndex = 6
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(300, 73)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(65, 13)
        Me.Label6.TabIndex = 11
        Me.Label6.Text = "Total Hours:"
        '
        'txtBasePay
        '
        Me.txtBasePay.Location = New System.Drawing.Point(381, 7)
        Me.txtBasePay.Name = "txtBasePay"
        Me.txtBasePay.Size = New System.Drawing.Size(89, 20)
        Me.txtBasePay.TabIndex = 2
        Me.txtBasePay.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(7, 73)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(60, 13)
        Me.Label3.TabIndex = 4
        Me.Label3.Text = "Supervisor:"
        '
        'cmbTitle
        '
        Me.cmbTitle.FormattingEnabled = True
        Me.cmbTitle.Location = New System.Drawing.Point(82, 38)
        Me.cmbTitle.Name = "cmbTitle"
        Me.cmbTitle.Size = New System.Drawing.Size(185, 21)
        Me.cmbTitle.TabIndex = 4
        '
        'txtName
        '
        Me.txtName.Location = New System.Drawing.Point(82, 7)
        Me.txtName.Name = "txtName"
        Me.txtName.Size = New System.Drawing.Size(185, 20)
        Me.txtName.TabIndex = 1
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(300, 42)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(76, 13)
        Me.Label5.TabIndex = 9
        Me.Label5.Text = "State Worked:"
        '
        'cmbState
        '
        Me.cmbState.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbState.FormattingEnabled = True
        Me.cmbState.Location = New System.Drawing.Point(381, 38)
        Me.cmbState.Name = "cmbState"
        Me.cmbState.Size = New System.Drawing.Size(89, 21)
        Me.cmbState.TabIndex = 5
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(7, 42)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(30, 13)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "Title:"
        '
        '_BudgetEmployeeView_Toolbars_Dock_Area_Left
        '
        Me._BudgetEmployeeView_Toolbars_Dock_Area_Left.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping
        Me._BudgetEmployeeView_Toolbars_Dock_Area_Left.BackColor = System.Drawing.SystemColors.Control
        Me._BudgetEmployeeView_Toolbars_Dock_Area_Left.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Left
        Me._BudgetEmployeeView_Toolbars_Dock_Area_Left.ForeColor = System.Drawing.SystemColors.ControlText
        Me._BudgetEmployeeView_Toolbars_Dock_Area_Left.Location = New System.Drawing.Point(0, 25)
        Me._BudgetEmployeeView_Toolbars_Dock_Area_Left.Name = "_BudgetEmployeeView_Toolbars_Dock_Area_Left"
        Me._BudgetEmployeeView_Toolbars_Dock_Area_Left.Size = New System.Drawing.Size(0, 640)
        Me._BudgetEmployeeView_Toolbars_Dock_Area_Left.ToolbarsManager = Me.ToolbarManager
        '
        '_BudgetEmployeeView_Toolbars_Dock_Area_Right
        '
        Me._BudgetEmployeeView_Toolbars_Dock_Area_Right.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping
        Me._BudgetEmployeeView_Toolbars_Dock_Area_Right.BackColor = System.Drawing.SystemColors.Control
        Me._BudgetEmployeeView_Toolbars_Dock_Area_Right.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Right
        Me._BudgetEmployeeView_Toolbars_Dock_Area_Right.ForeColor = System.Drawing.SystemColors.ControlText
        Me._BudgetEmployeeView_Toolbars_Dock_Area_Right.Location = New System.Drawing.Point(1146, 25)
        Me._BudgetEmployeeView_Toolbars_Dock_Area_Right.Name = "_BudgetEmployeeView_Toolbars_Dock_Area_Right"
        Me._BudgetEmployeeView_Toolbars_Dock_Area_Right.Size = New System.Drawing.Size(0, 640)
        Me._BudgetEmployeeView_Toolbars_Dock_Area_Right.ToolbarsManager = Me.ToolbarManager
        '
        '_BudgetEmployeeView_Toolbars_Dock_Area_Top
        '
        Me._BudgetEmployeeView_Toolbars_Dock_Area_Top.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping
        Me._BudgetEmployeeView_Toolbars_Dock_Area_Top.BackColor = System.Drawing.SystemColors.Control
        Me._BudgetEmployeeView_Toolbars_Dock_Area_Top.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Top
        Me._BudgetEmployeeView_Toolbars_Dock_Area_Top.ForeColor = System.Drawing.SystemColors.ControlText
        Me._BudgetEmployeeView_Toolbars_Dock_Area_Top.Location = New System.Drawing.Point(0, 0)
        Me._BudgetEmployeeView_Toolbars_Dock_Area_Top.Name = "_BudgetEmployeeView_Toolbars_Dock_Area_Top"
        Me._BudgetEmployeeView_Toolbars_Dock_Area_Top.Size = New System.Drawing.Size(1146, 25)
        Me._BudgetEmployeeView_Toolbars_Dock_Area_Top.ToolbarsManager = Me.ToolbarManager
        '
        '_BudgetEmployeeView_Toolbars_Dock_Area_Bottom
        '
        Me._BudgetEmployeeView_Toolbars_Dock_Area_Bottom.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping
        Me._BudgetEmployeeView_Toolbars_Dock_Area_Bottom.BackColor = System.Drawing.SystemColors.Control
        Me._BudgetEmployeeView_Toolbars_Dock_Area_Bottom.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Bottom
        Me._BudgetEmployeeView_Toolbars_Dock_Area_Bottom.ForeColor = System.Drawing.SystemColors.ControlText
        Me._BudgetEmployeeView_Toolbars_Dock_Area_Bottom.Location = New System.Drawing.Point(0, 665)
        Me._BudgetEmployeeView_Toolbars_Dock_Area_Bottom.Name = "_BudgetEmployeeView_Toolbars_Dock_Area_Bottom"
        Me._BudgetEmployeeView_Toolbars_Dock_Area_Bottom.Size = New System.Drawing.Size(1146, 0)
        Me._BudgetEmployeeView_Toolbars_Dock_Area_Bottom.ToolbarsManager = Me.ToolbarManager
        '
        'EntryGrid
        '
        Me.EntryGrid.AccountId = ""
        Me.EntryGrid.AccountIds = CType(resources.GetObject("EntryGrid.AccountIds"), System.Collections.Generic.List(Of String))
        Me.EntryGrid.Amount = 0!
        Me.EntryGrid.Budget = Nothing
        Me.EntryGrid.Description = ""
        Me.EntryGrid.Dock = System.Windows.Forms.DockStyle.Fill
        Me.EntryGrid.EmployeeId = Nothing
        Me.EntryGrid.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.EntryGrid.JobId = Nothing
        Me.EntryGrid.Location = New System.Drawing.Point(0, 0)
        Me.EntryGrid.Margin = New System.Windows.Forms.Padding(5)
        Me.EntryGrid.Name = "EntryGrid"
        Me.EntryGrid.Quantity = 0!
        Me.EntryGrid.Rate = 0!
        Me.EntryGrid.Size = New System.Drawing.Size(813, 448)
        Me.EntryGrid.TabIndex = 0
        Me.EntryGrid.Unit = 0
        Me.EntryGrid.ViewMode = ""
        '
        'ToolbarManager
        '
        Me.ToolbarManager.DesignerFlags = 1
        Me.ToolbarManager.DockWithinContainer = Me
        Me.ToolbarManager.DockWithinContainerBaseType = GetType(System.Windows.Forms.Form)
        UltraToolbar1.DockedColumn = 0
        UltraToolbar1.DockedRow = 0
        ButtonTool3.InstanceProps.IsFirstInGroup = True
        UltraToolbar1.NonInheritedTools.AddRange(New Infragistics.Win.UltraWinToolbars.ToolBase() {ButtonTool1, ButtonTool2, ButtonTool3, ButtonTool4})
        UltraToolbar1.Settings.AllowCustomize = Infragistics.Win.DefaultableBoolean.[False]
        UltraToolbar1.Settings.AllowFloating = Infragistics.Win.DefaultableBoolean.[False]
        UltraToolbar1.Settings.GrabHandleStyle = Infragistics.Win.UltraWinToolbars.GrabHandleStyle.[Hidden]
        UltraToolbar1.Text = "tb"
        Me.ToolbarManager.Toolbars.AddRange(New Infragistics.Win.UltraWinToolbars.UltraToolbar() {UltraToolbar1})
        ButtonTool5.SharedPropsInternal.Caption = "Add Employee"
        ButtonTool5.SharedPropsInternal.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.ImageAndText
        ButtonTool6.SharedPropsInternal.Caption = "Delete Employee"
        ButtonTool6.SharedPropsInternal.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.ImageAndText
        ButtonTool7.SharedPropsInternal.Caption = "Copy Settings"
        ButtonTool7.SharedPropsInternal.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.ImageAndText
        ButtonTool8.SharedPropsInternal.Caption = "Copy Transaction"
        ButtonTool8.SharedPropsInternal.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.ImageAndText
        Me.ToolbarManager.Tools.AddRange(New Infragistics.Win.UltraWinToolbars.ToolBase() {ButtonTool5, ButtonTool6, ButtonTool7, ButtonTool8})
        '
        'BudgetEmployeeView
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(1146, 665)
        Me.Controls.Add(Me.BudgetEmployeeView_Fill_Panel)
        Me.Controls.Add(Me._BudgetEmployeeView_Toolbars_Dock_Area_Left)
        Me.Controls.Add(Me._BudgetEmployeeView_Toolbars_Dock_Area_Right)
        Me.Controls.Add(Me._BudgetEmployeeView_Toolbars_Dock_Area_Top)
        Me.Controls.Add(Me._BudgetEmployeeView_Toolbars_Dock_Area_Bottom)
        Me.Name = "BudgetEmployeeView"
        Me.Text = "Personnel"
        Me.UltraTabPageControl1.ResumeLayout(False)
        Me.BudgetEmployeeView_Fill_Panel.ResumeLayout(False)
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.ResumeLayout(False)
        Me.EntryPanel.ResumeLayout(False)
        Me.Panel3.ResumeLayout(False)
        CType(Me.EntryTabs, System.ComponentModel.ISupportInitialize).EndInit()
        Me.EntryTabs.ResumeLayout(False)
        Me.UltraTabSharedControlsPage1.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        Me.Panel2.PerformLayout()
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        CType(Me.ToolbarManager, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents ToolbarManager As Infragistics.Win.UltraWinToolbars.UltraToolbarsManager
    Friend WithEvents BudgetEmployeeView_Fill_Panel As System.Windows.Forms.Panel
    Friend WithEvents _BudgetEmployeeView_Toolbars_Dock_Area_Left As Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea
    Friend WithEvents _BudgetEmployeeView_Toolbars_Dock_Area_Right As Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea
    Friend WithEvents _BudgetEmployeeView_Toolbars_Dock_Area_Top As Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea
    Friend WithEvents _BudgetEmployeeView_Toolbars_Dock_Area_Bottom As Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Friend WithEvents lv As System.Windows.Forms.ListView
    Friend WithEvents cmbState As System.Windows.Forms.ComboBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents txtBasePay As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents cmbSupervisor As System.Windows.Forms.ComboBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents cmbTitle As System.Windows.Forms.ComboBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents txtName As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents EntryPanel As System.Windows.Forms.Panel
    Friend WithEvents EntryTabs As Infragistics.Win.UltraWinTabControl.UltraTabControl
    Friend WithEvents UltraTabSharedControlsPage1 As Infragistics.Win.UltraWinTabControl.UltraTabSharedControlsPage
    Friend WithEvents UltraTabPageControl1 As Infragistics.Win.UltraWinTabControl.UltraTabPageControl
    Friend WithEvents UltraTabPageControl2 As Infragistics.Win.UltraWinTabControl.UltraTabPageControl
    Friend WithEvents UltraTabPageControl3 As Infragistics.Win.UltraWinTabControl.UltraTabPageControl
    Friend WithEvents lblTotalHours As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents optHourly As System.Windows.Forms.RadioButton
    Friend WithEvents optSalary As System.Windows.Forms.RadioButton
    Friend WithEvents EntryGrid As CALTATEC.OBTELIN.BudgetEntryGrid
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents UltraTabPageControl4 As Infragistics.Win.UltraWinTabControl.UltraTabPageControl
    Friend WithEvents chkProrateSalary As System.Windows.Forms.CheckBox
    Friend WithEvents cmdPickJob As System.Windows.Forms.Button
    Friend WithEvents txtPrimaryJob As System.Windows.Forms.TextBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents UltraTabPageControl5 As Infragistics.Win.UltraWinTabControl.UltraTabPageControl
End Class
