<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ContractView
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
        Me.ContractView2_Fill_Panel = New System.Windows.Forms.Panel()
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.lv = New System.Windows.Forms.ListView()
        Me.ColumnHeader1 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader2 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader3 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.gbBudget = New System.Windows.Forms.GroupBox()
        Me.pnlDirectCosts = New System.Windows.Forms.Panel()
        Me.txtJobName = New System.Windows.Forms.TextBox()
        Me.gbContractType = New System.Windows.Forms.GroupBox()
        Me.RadioButton6 = New System.Windows.Forms.RadioButton()
        Me.RadioButton5 = New System.Windows.Forms.RadioButton()
        Me.RadioButton4 = New System.Windows.Forms.RadioButton()
        Me.RadioButton3 = New System.Windows.Forms.RadioButton()
        Me.RadioButton2 = New System.Windows.Forms.RadioButton()
        Me.RadioButton1 = New System.Windows.Forms.RadioButton()
        Me.chkExclude = New System.Windows.Forms.CheckBox()
        Me.gbDetail = New System.Windows.Forms.GroupBox()
        Me.txtInceptionDate = New System.Windows.Forms.TextBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.txtCeiling = New System.Windows.Forms.TextBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.txtJobNumber = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.txtFunded = New System.Windows.Forms.TextBox()
        Me.txtContractDescription = New System.Windows.Forms.TextBox()
        Me.txtContractNumber = New System.Windows.Forms.TextBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me._ContractView2_Toolbars_Dock_Area_Left = New Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea()
        Me.ToolbarManager = New Infragistics.Win.UltraWinToolbars.UltraToolbarsManager(Me.components)
        Me._ContractView2_Toolbars_Dock_Area_Right = New Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea()
        Me._ContractView2_Toolbars_Dock_Area_Top = New Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea()
        Me._ContractView2_Toolbars_Dock_Area_Bottom = New Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea()
        Me.txtExpirationDate = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.ContractView2_Fill_Panel.SuspendLayout()
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        Me.gbBudget.SuspendLayout()
        Me.gbContractType.SuspendLayout()
        Me.gbDetail.SuspendLayout()
        CType(Me.ToolbarManager, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'ContractView2_Fill_Panel
        '
        Me.ContractView2_Fill_Panel.Controls.Add(Me.SplitContainer1)
        Me.ContractView2_Fill_Panel.Cursor = System.Windows.Forms.Cursors.Default
        Me.ContractView2_Fill_Panel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ContractView2_Fill_Panel.Location = New System.Drawing.Point(0, 0)
        Me.ContractView2_Fill_Panel.Margin = New System.Windows.Forms.Padding(5)
        Me.ContractView2_Fill_Panel.Name = "ContractView2_Fill_Panel"
        Me.ContractView2_Fill_Panel.Size = New System.Drawing.Size(1775, 1170)
        Me.ContractView2_Fill_Panel.TabIndex = 0
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer1.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer1.Margin = New System.Windows.Forms.Padding(5)
        Me.SplitContainer1.Name = "SplitContainer1"
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.lv)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.gbBudget)
        Me.SplitContainer1.Panel2.Controls.Add(Me.txtJobName)
        Me.SplitContainer1.Panel2.Controls.Add(Me.gbContractType)
        Me.SplitContainer1.Panel2.Controls.Add(Me.chkExclude)
        Me.SplitContainer1.Panel2.Controls.Add(Me.gbDetail)
        Me.SplitContainer1.Size = New System.Drawing.Size(1775, 1170)
        Me.SplitContainer1.SplitterDistance = 451
        Me.SplitContainer1.SplitterWidth = 7
        Me.SplitContainer1.TabIndex = 0
        '
        'lv
        '
        Me.lv.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1, Me.ColumnHeader2, Me.ColumnHeader3})
        Me.lv.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lv.FullRowSelect = True
        Me.lv.HideSelection = False
        Me.lv.Location = New System.Drawing.Point(0, 0)
        Me.lv.Margin = New System.Windows.Forms.Padding(5)
        Me.lv.Name = "lv"
        Me.lv.Size = New System.Drawing.Size(451, 1170)
        Me.lv.TabIndex = 0
        Me.lv.UseCompatibleStateImageBehavior = False
        Me.lv.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader1
        '
        Me.ColumnHeader1.Text = "Customer"
        '
        'ColumnHeader2
        '
        Me.ColumnHeader2.Text = "Contract Type"
        '
        'ColumnHeader3
        '
        Me.ColumnHeader3.Text = "Contract Number"
        '
        'gbBudget
        '
        Me.gbBudget.Controls.Add(Me.pnlDirectCosts)
        Me.gbBudget.Location = New System.Drawing.Point(655, 152)
        Me.gbBudget.Margin = New System.Windows.Forms.Padding(5)
        Me.gbBudget.Name = "gbBudget"
        Me.gbBudget.Padding = New System.Windows.Forms.Padding(5)
        Me.gbBudget.Size = New System.Drawing.Size(630, 651)
        Me.gbBudget.TabIndex = 21
        Me.gbBudget.TabStop = False
        Me.gbBudget.Text = "Budgeted Direct Costs"
        '
        'pnlDirectCosts
        '
        Me.pnlDirectCosts.AutoScroll = True
        Me.pnlDirectCosts.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlDirectCosts.Location = New System.Drawing.Point(5, 27)
        Me.pnlDirectCosts.Name = "pnlDirectCosts"
        Me.pnlDirectCosts.Size = New System.Drawing.Size(620, 619)
        Me.pnlDirectCosts.TabIndex = 0
        '
        'txtJobName
        '
        Me.txtJobName.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtJobName.BackColor = System.Drawing.Color.White
        Me.txtJobName.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtJobName.Location = New System.Drawing.Point(49, 21)
        Me.txtJobName.Margin = New System.Windows.Forms.Padding(5)
        Me.txtJobName.Name = "txtJobName"
        Me.txtJobName.ReadOnly = True
        Me.txtJobName.Size = New System.Drawing.Size(980, 22)
        Me.txtJobName.TabIndex = 20
        '
        'gbContractType
        '
        Me.gbContractType.Controls.Add(Me.RadioButton6)
        Me.gbContractType.Controls.Add(Me.RadioButton5)
        Me.gbContractType.Controls.Add(Me.RadioButton4)
        Me.gbContractType.Controls.Add(Me.RadioButton3)
        Me.gbContractType.Controls.Add(Me.RadioButton2)
        Me.gbContractType.Controls.Add(Me.RadioButton1)
        Me.gbContractType.Location = New System.Drawing.Point(33, 152)
        Me.gbContractType.Margin = New System.Windows.Forms.Padding(5)
        Me.gbContractType.Name = "gbContractType"
        Me.gbContractType.Padding = New System.Windows.Forms.Padding(5)
        Me.gbContractType.Size = New System.Drawing.Size(587, 175)
        Me.gbContractType.TabIndex = 15
        Me.gbContractType.TabStop = False
        Me.gbContractType.Text = "Contract Type"
        '
        'RadioButton6
        '
        Me.RadioButton6.AutoSize = True
        Me.RadioButton6.Location = New System.Drawing.Point(294, 114)
        Me.RadioButton6.Margin = New System.Windows.Forms.Padding(5)
        Me.RadioButton6.Name = "RadioButton6"
        Me.RadioButton6.Size = New System.Drawing.Size(84, 29)
        Me.RadioButton6.TabIndex = 5
        Me.RadioButton6.TabStop = True
        Me.RadioButton6.Tag = "0"
        Me.RadioButton6.Text = "None"
        Me.RadioButton6.UseVisualStyleBackColor = True
        '
        'RadioButton5
        '
        Me.RadioButton5.AutoSize = True
        Me.RadioButton5.Location = New System.Drawing.Point(294, 74)
        Me.RadioButton5.Margin = New System.Windows.Forms.Padding(5)
        Me.RadioButton5.Name = "RadioButton5"
        Me.RadioButton5.Size = New System.Drawing.Size(141, 29)
        Me.RadioButton5.TabIndex = 4
        Me.RadioButton5.TabStop = True
        Me.RadioButton5.Tag = "1"
        Me.RadioButton5.Text = "Commercial"
        Me.RadioButton5.UseVisualStyleBackColor = True
        '
        'RadioButton4
        '
        Me.RadioButton4.AutoSize = True
        Me.RadioButton4.Location = New System.Drawing.Point(294, 33)
        Me.RadioButton4.Margin = New System.Windows.Forms.Padding(5)
        Me.RadioButton4.Name = "RadioButton4"
        Me.RadioButton4.Size = New System.Drawing.Size(183, 29)
        Me.RadioButton4.TabIndex = 3
        Me.RadioButton4.TabStop = True
        Me.RadioButton4.Tag = "4"
        Me.RadioButton4.Text = "Time && Materials"
        Me.RadioButton4.UseVisualStyleBackColor = True
        '
        'RadioButton3
        '
        Me.RadioButton3.AutoSize = True
        Me.RadioButton3.Location = New System.Drawing.Point(16, 114)
        Me.RadioButton3.Margin = New System.Windows.Forms.Padding(5)
        Me.RadioButton3.Name = "RadioButton3"
        Me.RadioButton3.Size = New System.Drawing.Size(177, 29)
        Me.RadioButton3.TabIndex = 2
        Me.RadioButton3.TabStop = True
        Me.RadioButton3.Tag = "5"
        Me.RadioButton3.Text = "Firm Fixed Price"
        Me.RadioButton3.UseVisualStyleBackColor = True
        '
        'RadioButton2
        '
        Me.RadioButton2.AutoSize = True
        Me.RadioButton2.Location = New System.Drawing.Point(16, 74)
        Me.RadioButton2.Margin = New System.Windows.Forms.Padding(5)
        Me.RadioButton2.Name = "RadioButton2"
        Me.RadioButton2.Size = New System.Drawing.Size(217, 29)
        Me.RadioButton2.TabIndex = 1
        Me.RadioButton2.TabStop = True
        Me.RadioButton2.Tag = "3"
        Me.RadioButton2.Text = "Other Flexibly Priced"
        Me.RadioButton2.UseVisualStyleBackColor = True
        '
        'RadioButton1
        '
        Me.RadioButton1.AutoSize = True
        Me.RadioButton1.Location = New System.Drawing.Point(16, 33)
        Me.RadioButton1.Margin = New System.Windows.Forms.Padding(5)
        Me.RadioButton1.Name = "RadioButton1"
        Me.RadioButton1.Size = New System.Drawing.Size(128, 29)
        Me.RadioButton1.TabIndex = 0
        Me.RadioButton1.TabStop = True
        Me.RadioButton1.Tag = "2"
        Me.RadioButton1.Text = "Cost Type"
        Me.RadioButton1.UseVisualStyleBackColor = True
        '
        'chkExclude
        '
        Me.chkExclude.AutoSize = True
        Me.chkExclude.Location = New System.Drawing.Point(47, 96)
        Me.chkExclude.Margin = New System.Windows.Forms.Padding(5)
        Me.chkExclude.Name = "chkExclude"
        Me.chkExclude.Size = New System.Drawing.Size(425, 29)
        Me.chkExclude.TabIndex = 16
        Me.chkExclude.Text = "Exclude this customer/job from OBTELIN reports."
        Me.chkExclude.UseVisualStyleBackColor = True
        '
        'gbDetail
        '
        Me.gbDetail.Controls.Add(Me.txtExpirationDate)
        Me.gbDetail.Controls.Add(Me.Label1)
        Me.gbDetail.Controls.Add(Me.txtInceptionDate)
        Me.gbDetail.Controls.Add(Me.Label8)
        Me.gbDetail.Controls.Add(Me.txtCeiling)
        Me.gbDetail.Controls.Add(Me.Label7)
        Me.gbDetail.Controls.Add(Me.Label3)
        Me.gbDetail.Controls.Add(Me.txtJobNumber)
        Me.gbDetail.Controls.Add(Me.Label4)
        Me.gbDetail.Controls.Add(Me.txtFunded)
        Me.gbDetail.Controls.Add(Me.txtContractDescription)
        Me.gbDetail.Controls.Add(Me.txtContractNumber)
        Me.gbDetail.Controls.Add(Me.Label6)
        Me.gbDetail.Controls.Add(Me.Label2)
        Me.gbDetail.Location = New System.Drawing.Point(33, 359)
        Me.gbDetail.Margin = New System.Windows.Forms.Padding(5)
        Me.gbDetail.Name = "gbDetail"
        Me.gbDetail.Padding = New System.Windows.Forms.Padding(5)
        Me.gbDetail.Size = New System.Drawing.Size(587, 444)
        Me.gbDetail.TabIndex = 19
        Me.gbDetail.TabStop = False
        Me.gbDetail.Text = "Contract Information"
        '
        'txtInceptionDate
        '
        Me.txtInceptionDate.Location = New System.Drawing.Point(187, 135)
        Me.txtInceptionDate.Margin = New System.Windows.Forms.Padding(5)
        Me.txtInceptionDate.Name = "txtInceptionDate"
        Me.txtInceptionDate.Size = New System.Drawing.Size(359, 29)
        Me.txtInceptionDate.TabIndex = 15
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(9, 287)
        Me.Label8.Margin = New System.Windows.Forms.Padding(5, 0, 5, 0)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(148, 25)
        Me.Label8.TabIndex = 13
        Me.Label8.Text = "Contract Value:"
        '
        'txtCeiling
        '
        Me.txtCeiling.Location = New System.Drawing.Point(187, 287)
        Me.txtCeiling.Margin = New System.Windows.Forms.Padding(5)
        Me.txtCeiling.Name = "txtCeiling"
        Me.txtCeiling.Size = New System.Drawing.Size(359, 29)
        Me.txtCeiling.TabIndex = 14
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(9, 238)
        Me.Label7.Margin = New System.Windows.Forms.Padding(5, 0, 5, 0)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(158, 25)
        Me.Label7.TabIndex = 11
        Me.Label7.Text = "Funded Amount:"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(10, 40)
        Me.Label3.Margin = New System.Windows.Forms.Padding(5, 0, 5, 0)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(166, 25)
        Me.Label3.TabIndex = 3
        Me.Label3.Text = "Contract Number:"
        '
        'txtJobNumber
        '
        Me.txtJobNumber.Location = New System.Drawing.Point(187, 89)
        Me.txtJobNumber.Margin = New System.Windows.Forms.Padding(5)
        Me.txtJobNumber.Name = "txtJobNumber"
        Me.txtJobNumber.Size = New System.Drawing.Size(359, 29)
        Me.txtJobNumber.TabIndex = 6
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(10, 89)
        Me.Label4.Margin = New System.Windows.Forms.Padding(5, 0, 5, 0)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(125, 25)
        Me.Label4.TabIndex = 4
        Me.Label4.Text = "Job Number:"
        '
        'txtFunded
        '
        Me.txtFunded.Location = New System.Drawing.Point(187, 238)
        Me.txtFunded.Margin = New System.Windows.Forms.Padding(5)
        Me.txtFunded.Name = "txtFunded"
        Me.txtFunded.Size = New System.Drawing.Size(359, 29)
        Me.txtFunded.TabIndex = 12
        '
        'txtContractDescription
        '
        Me.txtContractDescription.Location = New System.Drawing.Point(187, 336)
        Me.txtContractDescription.Margin = New System.Windows.Forms.Padding(5)
        Me.txtContractDescription.Multiline = True
        Me.txtContractDescription.Name = "txtContractDescription"
        Me.txtContractDescription.Size = New System.Drawing.Size(359, 67)
        Me.txtContractDescription.TabIndex = 7
        '
        'txtContractNumber
        '
        Me.txtContractNumber.Location = New System.Drawing.Point(187, 40)
        Me.txtContractNumber.Margin = New System.Windows.Forms.Padding(5)
        Me.txtContractNumber.Name = "txtContractNumber"
        Me.txtContractNumber.Size = New System.Drawing.Size(359, 29)
        Me.txtContractNumber.TabIndex = 5
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(10, 138)
        Me.Label6.Margin = New System.Windows.Forms.Padding(5, 0, 5, 0)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(143, 25)
        Me.Label6.TabIndex = 8
        Me.Label6.Text = "Inception Date:"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(10, 336)
        Me.Label2.Margin = New System.Windows.Forms.Padding(5, 0, 5, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(115, 25)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "Description:"
        '
        '_ContractView2_Toolbars_Dock_Area_Left
        '
        Me._ContractView2_Toolbars_Dock_Area_Left.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping
        Me._ContractView2_Toolbars_Dock_Area_Left.BackColor = System.Drawing.SystemColors.Control
        Me._ContractView2_Toolbars_Dock_Area_Left.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Left
        Me._ContractView2_Toolbars_Dock_Area_Left.ForeColor = System.Drawing.SystemColors.ControlText
        Me._ContractView2_Toolbars_Dock_Area_Left.Location = New System.Drawing.Point(0, 0)
        Me._ContractView2_Toolbars_Dock_Area_Left.Margin = New System.Windows.Forms.Padding(5)
        Me._ContractView2_Toolbars_Dock_Area_Left.Name = "_ContractView2_Toolbars_Dock_Area_Left"
        Me._ContractView2_Toolbars_Dock_Area_Left.Size = New System.Drawing.Size(0, 1170)
        Me._ContractView2_Toolbars_Dock_Area_Left.ToolbarsManager = Me.ToolbarManager
        '
        'ToolbarManager
        '
        Me.ToolbarManager.DesignerFlags = 1
        Me.ToolbarManager.DockWithinContainer = Me
        Me.ToolbarManager.DockWithinContainerBaseType = GetType(System.Windows.Forms.Form)
        '
        '_ContractView2_Toolbars_Dock_Area_Right
        '
        Me._ContractView2_Toolbars_Dock_Area_Right.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping
        Me._ContractView2_Toolbars_Dock_Area_Right.BackColor = System.Drawing.SystemColors.Control
        Me._ContractView2_Toolbars_Dock_Area_Right.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Right
        Me._ContractView2_Toolbars_Dock_Area_Right.ForeColor = System.Drawing.SystemColors.ControlText
        Me._ContractView2_Toolbars_Dock_Area_Right.Location = New System.Drawing.Point(1775, 0)
        Me._ContractView2_Toolbars_Dock_Area_Right.Margin = New System.Windows.Forms.Padding(5)
        Me._ContractView2_Toolbars_Dock_Area_Right.Name = "_ContractView2_Toolbars_Dock_Area_Right"
        Me._ContractView2_Toolbars_Dock_Area_Right.Size = New System.Drawing.Size(0, 1170)
        Me._ContractView2_Toolbars_Dock_Area_Right.ToolbarsManager = Me.ToolbarManager
        '
        '_ContractView2_Toolbars_Dock_Area_Top
        '
        Me._ContractView2_Toolbars_Dock_Area_Top.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping
        Me._ContractView2_Toolbars_Dock_Area_Top.BackColor = System.Drawing.SystemColors.Control
        Me._ContractView2_Toolbars_Dock_Area_Top.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Top
        Me._ContractView2_Toolbars_Dock_Area_Top.ForeColor = System.Drawing.SystemColors.ControlText
        Me._ContractView2_Toolbars_Dock_Area_Top.Location = New System.Drawing.Point(0, 0)
        Me._ContractView2_Toolbars_Dock_Area_Top.Margin = New System.Windows.Forms.Padding(5)
        Me._ContractView2_Toolbars_Dock_Area_Top.Name = "_ContractView2_Toolbars_Dock_Area_Top"
        Me._ContractView2_Toolbars_Dock_Area_Top.Size = New System.Drawing.Size(1775, 0)
        Me._ContractView2_Toolbars_Dock_Area_Top.ToolbarsManager = Me.ToolbarManager
        '
        '_ContractView2_Toolbars_Dock_Area_Bottom
        '
        Me._ContractView2_Toolbars_Dock_Area_Bottom.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping
        Me._ContractView2_Toolbars_Dock_Area_Bottom.BackColor = System.Drawing.SystemColors.Control
        Me._ContractView2_Toolbars_Dock_Area_Bottom.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Bottom
        Me._ContractView2_Toolbars_Dock_Area_Bottom.ForeColor = System.Drawing.SystemColors.ControlText
        Me._ContractView2_Toolbars_Dock_Area_Bottom.Location = New System.Drawing.Point(0, 1170)
        Me._ContractView2_Toolbars_Dock_Area_Bottom.Margin = New System.Windows.Forms.Padding(5)
        Me._ContractView2_Toolbars_Dock_Area_Bottom.Name = "_ContractView2_Toolbars_Dock_Area_Bottom"
        Me._ContractView2_Toolbars_Dock_Area_Bottom.Size = New System.Drawing.Size(1775, 0)
        Me._ContractView2_Toolbars_Dock_Area_Bottom.ToolbarsManager = Me.ToolbarManager
        '
        'txtExpirationDate
        '
        Me.txtExpirationDate.Location = New System.Drawing.Point(187, 186)
        Me.txtExpirationDate.Margin = New System.Windows.Forms.Padding(5)
        Me.txtExpirationDate.Name = "txtExpirationDate"
        Me.txtExpirationDate.Size = New System.Drawing.Size(359, 29)
        Me.txtExpirationDate.TabIndex = 17
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(10, 189)
        Me.Label1.Margin = New System.Windows.Forms.Padding(5, 0, 5, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(150, 25)
        Me.Label1.TabIndex = 16
        Me.Label1.Text = "Expiration Date:"
        '
        'ContractView
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(168.0!, 168.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(1775, 1170)
        Me.Controls.Add(Me.ContractView2_Fill_Panel)
        Me.Controls.Add(Me._ContractView2_Toolbars_Dock_Area_Left)
        Me.Controls.Add(Me._ContractView2_Toolbars_Dock_Area_Right)
        Me.Controls.Add(Me._ContractView2_Toolbars_Dock_Area_Top)
        Me.Controls.Add(Me._ContractView2_Toolbars_Dock_Area_Bottom)
        Me.Margin = New System.Windows.Forms.Padding(5)
        Me.Name = "ContractView"
        Me.Text = "Contracts"
        Me.ContractView2_Fill_Panel.ResumeLayout(False)
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        Me.SplitContainer1.Panel2.PerformLayout()
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.ResumeLayout(False)
        Me.gbBudget.ResumeLayout(False)
        Me.gbContractType.ResumeLayout(False)
        Me.gbContractType.PerformLayout()
        Me.gbDetail.ResumeLayout(False)
        Me.gbDetail.PerformLayout()
        CType(Me.ToolbarManager, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents ToolbarManager As Infragistics.Win.UltraWinToolbars.UltraToolbarsManager
    Friend WithEvents ContractView2_Fill_Panel As System.Windows.Forms.Panel
    Friend WithEvents _ContractView2_Toolbars_Dock_Area_Left As Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea
    Friend WithEvents _ContractView2_Toolbars_Dock_Area_Right As Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea
    Friend WithEvents _ContractView2_Toolbars_Dock_Area_Top As Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea
    Friend WithEvents _ContractView2_Toolbars_Dock_Area_Bottom As Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Friend WithEvents lv As System.Windows.Forms.ListView
    Friend WithEvents ColumnHeader1 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader2 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader3 As System.Windows.Forms.ColumnHeader
    Friend WithEvents chkExclude As System.Windows.Forms.CheckBox
    Friend WithEvents gbDetail As System.Windows.Forms.GroupBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents txtCeiling As System.Windows.Forms.TextBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents txtJobNumber As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents txtFunded As System.Windows.Forms.TextBox
    Friend WithEvents txtContractDescription As System.Windows.Forms.TextBox
    Friend WithEvents txtContractNumber As System.Windows.Forms.TextBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents gbContractType As System.Windows.Forms.GroupBox
    Friend WithEvents RadioButton6 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton5 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton4 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton3 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton2 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton1 As System.Windows.Forms.RadioButton
    Friend WithEvents txtJobName As System.Windows.Forms.TextBox
    Friend WithEvents txtInceptionDate As System.Windows.Forms.TextBox
    Friend WithEvents gbBudget As System.Windows.Forms.GroupBox
    Friend WithEvents pnlDirectCosts As System.Windows.Forms.Panel
    Friend WithEvents txtExpirationDate As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
End Class
