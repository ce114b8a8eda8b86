<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class BudgetContractView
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(BudgetContractView))
        Dim UltraTab1 As Infragistics.Win.UltraWinTabControl.UltraTab = New Infragistics.Win.UltraWinTabControl.UltraTab()
        Dim UltraTab2 As Infragistics.Win.UltraWinTabControl.UltraTab = New Infragistics.Win.UltraWinTabControl.UltraTab()
        Dim UltraTab3 As Infragistics.Win.UltraWinTabControl.UltraTab = New Infragistics.Win.UltraWinTabControl.UltraTab()
        Dim UltraTab4 As Infragistics.Win.UltraWinTabControl.UltraTab = New Infragistics.Win.UltraWinTabControl.UltraTab()
        Dim UltraTab5 As Infragistics.Win.UltraWinTabControl.UltraTab = New Infragistics.Win.UltraWinTabControl.UltraTab()
        Me.UltraTabPageControl1 = New Infragistics.Win.UltraWinTabControl.UltraTabPageControl()
        Me.EntryGrid = New BudgetEntryGrid()
        Me.UltraTabPageControl2 = New Infragistics.Win.UltraWinTabControl.UltraTabPageControl()
        Me.UltraTabPageControl3 = New Infragistics.Win.UltraWinTabControl.UltraTabPageControl()
        Me.UltraTabPageControl4 = New Infragistics.Win.UltraWinTabControl.UltraTabPageControl()
        Me.UltraTabPageControl5 = New Infragistics.Win.UltraWinTabControl.UltraTabPageControl()
        Me.BudgetContractView_Fill_Panel = New System.Windows.Forms.Panel()
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.tv = New System.Windows.Forms.TreeView()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.EntryTabs = New Infragistics.Win.UltraWinTabControl.UltraTabControl()
        Me.UltraTabSharedControlsPage1 = New Infragistics.Win.UltraWinTabControl.UltraTabSharedControlsPage()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.chkExclude = New System.Windows.Forms.CheckBox()
        Me.txtContractName = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.txtFee = New System.Windows.Forms.TextBox()
        Me.txtContractNumber = New System.Windows.Forms.TextBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.txtPrice = New System.Windows.Forms.TextBox()
        Me.txtJobNumber = New System.Windows.Forms.TextBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.optFixedPrice = New System.Windows.Forms.RadioButton()
        Me.optTM = New System.Windows.Forms.RadioButton()
        Me.optCostPlus = New System.Windows.Forms.RadioButton()
        Me.txtDescription = New System.Windows.Forms.TextBox()
        Me.UltraTabPageControl1.SuspendLayout()
        Me.BudgetContractView_Fill_Panel.SuspendLayout()
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        Me.Panel2.SuspendLayout()
        CType(Me.EntryTabs, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.EntryTabs.SuspendLayout()
        Me.UltraTabSharedControlsPage1.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'UltraTabPageControl1
        '
        Me.UltraTabPageControl1.Controls.Add(Me.EntryGrid)
        Me.UltraTabPageControl1.Location = New System.Drawing.Point(1, 23)
        Me.UltraTabPageControl1.Name = "UltraTabPageControl1"
        Me.UltraTabPageControl1.Size = New System.Drawing.Size(733, 347)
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
        Me.EntryGrid.JobId = Nothing
        Me.EntryGrid.Location = New System.Drawing.Point(0, 0)
        Me.EntryGrid.Name = "EntryGrid"
        Me.EntryGrid.Quantity = 0!
        Me.EntryGrid.Rate = 0!
        Me.EntryGrid.Size = New System.Drawing.Size(733, 347)
        Me.EntryGrid.TabIndex = 0
        Me.EntryGrid.Unit = Nothing
        Me.EntryGrid.ViewMode = ""
        '
        'UltraTabPageControl2
        '
        Me.UltraTabPageControl2.Location = New System.Drawing.Point(-10000, -10000)
        Me.UltraTabPageControl2.Name = "UltraTabPageControl2"
        Me.UltraTabPageControl2.Size = New System.Drawing.Size(733, 347)
        '
        'UltraTabPageControl3
        '
        Me.UltraTabPageControl3.Location = New System.Drawing.Point(-10000, -10000)
        Me.UltraTabPageControl3.Name = "UltraTabPageControl3"
        Me.UltraTabPageControl3.Size = New System.Drawing.Size(733, 347)
        '
        'UltraTabPageControl4
        '
        Me.UltraTabPageControl4.Location = New System.Drawing.Point(-10000, -10000)
        Me.UltraTabPageControl4.Name = "UltraTabPageControl4"
        Me.UltraTabPageControl4.Size = New System.Drawing.Size(733, 347)
        '
        'UltraTabPageControl5
        '
        Me.UltraTabPageControl5.Location = New System.Drawing.Point(-10000, -10000)
        Me.UltraTabPageControl5.Name = "UltraTabPageControl5"
        Me.UltraTabPageControl5.Size = New System.Drawing.Size(733, 347)
        '
        'BudgetContractView_Fill_Panel
        '
        Me.BudgetContractView_Fill_Panel.Controls.Add(Me.SplitContainer1)
        Me.BudgetContractView_Fill_Panel.Cursor = System.Windows.Forms.Cursors.Default
        Me.BudgetContractView_Fill_Panel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.BudgetContractView_Fill_Panel.Location = New System.Drawing.Point(0, 0)
        Me.BudgetContractView_Fill_Panel.Name = "BudgetContractView_Fill_Panel"
        Me.BudgetContractView_Fill_Panel.Size = New System.Drawing.Size(1002, 595)
        Me.BudgetContractView_Fill_Panel.TabIndex = 0
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer1.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer1.Name = "SplitContainer1"
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.tv)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.Panel2)
        Me.SplitContainer1.Panel2.Controls.Add(Me.Panel1)
        Me.SplitContainer1.Size = New System.Drawing.Size(1002, 595)
        Me.SplitContainer1.SplitterDistance = 246
        Me.SplitContainer1.SplitterWidth = 3
        Me.SplitContainer1.TabIndex = 0
        '
        'tv
        '
        Me.tv.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tv.FullRowSelect = True
        Me.tv.HideSelection = False
        Me.tv.Location = New System.Drawing.Point(0, 0)
        Me.tv.Name = "tv"
        Me.tv.Size = New System.Drawing.Size(246, 595)
        Me.tv.TabIndex = 0
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.EntryTabs)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel2.Location = New System.Drawing.Point(0, 206)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Padding = New System.Windows.Forms.Padding(8)
        Me.Panel2.Size = New System.Drawing.Size(753, 389)
        Me.Panel2.TabIndex = 14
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
        Me.EntryTabs.Size = New System.Drawing.Size(737, 373)
        Me.EntryTabs.TabIndex = 8
        UltraTab1.Key = "labor"
        UltraTab1.TabPage = Me.UltraTabPageControl1
        UltraTab1.Tag = "ContractLabor"
        UltraTab1.Text = "Labor"
        UltraTab2.Key = "materials"
        UltraTab2.TabPage = Me.UltraTabPageControl2
        UltraTab2.Tag = "ContractMaterials"
        UltraTab2.Text = "Materials"
        UltraTab3.Key = "subcontractors"
        UltraTab3.TabPage = Me.UltraTabPageControl3
        UltraTab3.Tag = "ContractSubcontractor"
        UltraTab3.Text = "Subcontractor Expense"
        UltraTab4.Key = "travel"
        UltraTab4.TabPage = Me.UltraTabPageControl4
        UltraTab4.Tag = "ContractTravel"
        UltraTab4.Text = "Travel"
        UltraTab5.Key = "odc"
        UltraTab5.TabPage = Me.UltraTabPageControl5
        UltraTab5.Tag = "ContractODC"
        UltraTab5.Text = "Other Direct Costs"
        Me.EntryTabs.Tabs.AddRange(New Infragistics.Win.UltraWinTabControl.UltraTab() {UltraTab1, UltraTab2, UltraTab3, UltraTab4, UltraTab5})
        '
        'UltraTabSharedControlsPage1
        '
        Me.UltraTabSharedControlsPage1.Controls.Add(Me.EntryGrid)
        Me.UltraTabSharedControlsPage1.Location = New System.Drawing.Point(-10000, -10000)
        Me.UltraTabSharedControlsPage1.Name = "UltraTabSharedControlsPage1"
        Me.UltraTabSharedControlsPage1.Size = New System.Drawing.Size(733, 347)
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.Label1)
        Me.Panel1.Controls.Add(Me.chkExclude)
        Me.Panel1.Controls.Add(Me.txtContractName)
        Me.Panel1.Controls.Add(Me.Label2)
        Me.Panel1.Controls.Add(Me.txtFee)
        Me.Panel1.Controls.Add(Me.txtContractNumber)
        Me.Panel1.Controls.Add(Me.Label6)
        Me.Panel1.Controls.Add(Me.Label3)
        Me.Panel1.Controls.Add(Me.txtPrice)
        Me.Panel1.Controls.Add(Me.txtJobNumber)
        Me.Panel1.Controls.Add(Me.Label5)
        Me.Panel1.Controls.Add(Me.Label4)
        Me.Panel1.Controls.Add(Me.GroupBox1)
        Me.Panel1.Controls.Add(Me.txtDescription)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel1.Location = New System.Drawing.Point(0, 0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(753, 206)
        Me.Panel1.TabIndex = 13
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 9)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(107, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Customer/Job Name:"
        '
        'chkExclude
        '
        Me.chkExclude.AutoSize = True
        Me.chkExclude.Location = New System.Drawing.Point(474, 28)
        Me.chkExclude.Name = "chkExclude"
        Me.chkExclude.Size = New System.Drawing.Size(124, 17)
        Me.chkExclude.TabIndex = 12
        Me.chkExclude.Text = "Exclude from Budget"
        Me.chkExclude.UseVisualStyleBackColor = True
        '
        'txtContractName
        '
        Me.txtContractName.Location = New System.Drawing.Point(12, 28)
        Me.txtContractName.Name = "txtContractName"
        Me.txtContractName.ReadOnly = True
        Me.txtContractName.Size = New System.Drawing.Size(262, 20)
        Me.txtContractName.TabIndex = 1
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(290, 9)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(90, 13)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "Contract Number:"
        '
        'txtFee
        '
        Me.txtFee.Location = New System.Drawing.Point(293, 170)
        Me.txtFee.Name = "txtFee"
        Me.txtFee.Size = New System.Drawing.Size(105, 20)
        Me.txtFee.TabIndex = 7
        '
        'txtContractNumber
        '
        Me.txtContractNumber.Location = New System.Drawing.Point(290, 28)
        Me.txtContractNumber.Name = "txtContractNumber"
        Me.txtContractNumber.ReadOnly = True
        Me.txtContractNumber.Size = New System.Drawing.Size(164, 20)
        Me.txtContractNumber.TabIndex = 2
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(290, 154)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(28, 13)
        Me.Label6.TabIndex = 11
        Me.Label6.Text = "Fee:"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(290, 60)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(67, 13)
        Me.Label3.TabIndex = 4
        Me.Label3.Text = "Job Number:"
        '
        'txtPrice
        '
        Me.txtPrice.Location = New System.Drawing.Point(293, 127)
        Me.txtPrice.Name = "txtPrice"
        Me.txtPrice.Size = New System.Drawing.Size(105, 20)
        Me.txtPrice.TabIndex = 6
        '
        'txtJobNumber
        '
        Me.txtJobNumber.Location = New System.Drawing.Point(290, 75)
        Me.txtJobNumber.Name = "txtJobNumber"
        Me.txtJobNumber.ReadOnly = True
        Me.txtJobNumber.Size = New System.Drawing.Size(164, 20)
        Me.txtJobNumber.TabIndex = 4
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(290, 112)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(62, 13)
        Me.Label5.TabIndex = 9
        Me.Label5.Text = "Fixed Price:"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(12, 60)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(63, 13)
        Me.Label4.TabIndex = 6
        Me.Label4.Text = "Description:"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.optFixedPrice)
        Me.GroupBox1.Controls.Add(Me.optTM)
        Me.GroupBox1.Controls.Add(Me.optCostPlus)
        Me.GroupBox1.Location = New System.Drawing.Point(12, 112)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(261, 88)
        Me.GroupBox1.TabIndex = 5
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Billing Method"
        '
        'optFixedPrice
        '
        Me.optFixedPrice.AutoSize = True
        Me.optFixedPrice.Location = New System.Drawing.Point(15, 62)
        Me.optFixedPrice.Name = "optFixedPrice"
        Me.optFixedPrice.Size = New System.Drawing.Size(77, 17)
        Me.optFixedPrice.TabIndex = 2
        Me.optFixedPrice.TabStop = True
        Me.optFixedPrice.Text = "Fixed Price"
        Me.optFixedPrice.UseVisualStyleBackColor = True
        '
        'optTM
        '
        Me.optTM.AutoSize = True
        Me.optTM.Location = New System.Drawing.Point(15, 41)
        Me.optTM.Name = "optTM"
        Me.optTM.Size = New System.Drawing.Size(102, 17)
        Me.optTM.TabIndex = 1
        Me.optTM.TabStop = True
        Me.optTM.Text = "Time && Materials"
        Me.optTM.UseVisualStyleBackColor = True
        '
        'optCostPlus
        '
        Me.optCostPlus.AutoSize = True
        Me.optCostPlus.Location = New System.Drawing.Point(15, 19)
        Me.optCostPlus.Name = "optCostPlus"
        Me.optCostPlus.Size = New System.Drawing.Size(118, 17)
        Me.optCostPlus.TabIndex = 0
        Me.optCostPlus.TabStop = True
        Me.optCostPlus.Text = "Cost Plus Fixed Fee"
        Me.optCostPlus.UseVisualStyleBackColor = True
        '
        'txtDescription
        '
        Me.txtDescription.Location = New System.Drawing.Point(12, 75)
        Me.txtDescription.Name = "txtDescription"
        Me.txtDescription.ReadOnly = True
        Me.txtDescription.Size = New System.Drawing.Size(262, 20)
        Me.txtDescription.TabIndex = 3
        '
        'BudgetContractView
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.Font = AppStyle.NormalFont
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(1002, 595)
        Me.Controls.Add(Me.BudgetContractView_Fill_Panel)
        Me.Name = "BudgetContractView"
        Me.Text = "Contracts"
        Me.UltraTabPageControl1.ResumeLayout(False)
        Me.BudgetContractView_Fill_Panel.ResumeLayout(False)
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        CType(Me.EntryTabs, System.ComponentModel.ISupportInitialize).EndInit()
        Me.EntryTabs.ResumeLayout(False)
        Me.UltraTabSharedControlsPage1.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents BudgetContractView_Fill_Panel As System.Windows.Forms.Panel
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Friend WithEvents tv As System.Windows.Forms.TreeView
    Friend WithEvents txtFee As System.Windows.Forms.TextBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents txtPrice As System.Windows.Forms.TextBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents optFixedPrice As System.Windows.Forms.RadioButton
    Friend WithEvents optTM As System.Windows.Forms.RadioButton
    Friend WithEvents optCostPlus As System.Windows.Forms.RadioButton
    Friend WithEvents txtDescription As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents txtJobNumber As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents txtContractNumber As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents txtContractName As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents EntryTabs As Infragistics.Win.UltraWinTabControl.UltraTabControl
    Friend WithEvents UltraTabSharedControlsPage1 As Infragistics.Win.UltraWinTabControl.UltraTabSharedControlsPage
    Friend WithEvents EntryGrid As BudgetEntryGrid
    Friend WithEvents UltraTabPageControl1 As Infragistics.Win.UltraWinTabControl.UltraTabPageControl
    Friend WithEvents UltraTabPageControl2 As Infragistics.Win.UltraWinTabControl.UltraTabPageControl
    Friend WithEvents UltraTabPageControl3 As Infragistics.Win.UltraWinTabControl.UltraTabPageControl
    Friend WithEvents UltraTabPageControl4 As Infragistics.Win.UltraWinTabControl.UltraTabPageControl
    Friend WithEvents UltraTabPageControl5 As Infragistics.Win.UltraWinTabControl.UltraTabPageControl
    Friend WithEvents chkExclude As System.Windows.Forms.CheckBox
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
End Class
