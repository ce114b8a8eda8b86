<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class AccountView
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
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.tvAccounts = New System.Windows.Forms.TreeView()
        Me.lblAccounts = New System.Windows.Forms.Label()
        Me.chkShowSeparatelyOnScheduleH = New System.Windows.Forms.CheckBox()
        Me.gbExpenseType = New System.Windows.Forms.GroupBox()
        Me.optUnallowable = New System.Windows.Forms.RadioButton()
        Me.optIndirect = New System.Windows.Forms.RadioButton()
        Me.optDirect = New System.Windows.Forms.RadioButton()
        Me.gbIndirectExpenseType = New System.Windows.Forms.GroupBox()
        Me.optIEOther = New System.Windows.Forms.RadioButton()
        Me.optRD = New System.Windows.Forms.RadioButton()
        Me.optBP = New System.Windows.Forms.RadioButton()
        Me.gbExpenseCategory = New System.Windows.Forms.GroupBox()
        Me.optEmployeeBonus = New System.Windows.Forms.RadioButton()
        Me.optGroupBenefit = New System.Windows.Forms.RadioButton()
        Me.optPayrollTax = New System.Windows.Forms.RadioButton()
        Me.optECOther = New System.Windows.Forms.RadioButton()
        Me.optSubcontractor = New System.Windows.Forms.RadioButton()
        Me.optMaterials = New System.Windows.Forms.RadioButton()
        Me.optTravel = New System.Windows.Forms.RadioButton()
        Me.optLabor = New System.Windows.Forms.RadioButton()
        Me.lblAccount = New System.Windows.Forms.Label()
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        Me.gbExpenseType.SuspendLayout()
        Me.gbIndirectExpenseType.SuspendLayout()
        Me.gbExpenseCategory.SuspendLayout()
        Me.SuspendLayout()
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer1.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer1.Name = "SplitContainer1"
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.tvAccounts)
        Me.SplitContainer1.Panel1.Controls.Add(Me.lblAccounts)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.chkShowSeparatelyOnScheduleH)
        Me.SplitContainer1.Panel2.Controls.Add(Me.gbExpenseType)
        Me.SplitContainer1.Panel2.Controls.Add(Me.gbIndirectExpenseType)
        Me.SplitContainer1.Panel2.Controls.Add(Me.gbExpenseCategory)
        Me.SplitContainer1.Panel2.Controls.Add(Me.lblAccount)
        Me.SplitContainer1.Size = New System.Drawing.Size(908, 621)
        Me.SplitContainer1.SplitterDistance = 302
        Me.SplitContainer1.TabIndex = 0
        '
        'tvAccounts
        '
        Me.tvAccounts.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tvAccounts.Location = New System.Drawing.Point(0, 25)
        Me.tvAccounts.Name = "tvAccounts"
        Me.tvAccounts.Size = New System.Drawing.Size(302, 596)
        Me.tvAccounts.TabIndex = 3
        '
        'lblAccounts
        '
        Me.lblAccounts.AutoEllipsis = True
        Me.lblAccounts.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblAccounts.Font = AppStyle.BoldFont
        Me.lblAccounts.Location = New System.Drawing.Point(0, 0)
        Me.lblAccounts.Name = "lblAccounts"
        Me.lblAccounts.Size = New System.Drawing.Size(302, 25)
        Me.lblAccounts.TabIndex = 4
        Me.lblAccounts.Text = "Accounts"
        Me.lblAccounts.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'chkShowSeparatelyOnScheduleH
        '
        Me.chkShowSeparatelyOnScheduleH.AutoSize = True
        Me.chkShowSeparatelyOnScheduleH.Location = New System.Drawing.Point(16, 292)
        Me.chkShowSeparatelyOnScheduleH.Name = "chkShowSeparatelyOnScheduleH"
        Me.chkShowSeparatelyOnScheduleH.Size = New System.Drawing.Size(302, 17)
        Me.chkShowSeparatelyOnScheduleH.TabIndex = 17
        Me.chkShowSeparatelyOnScheduleH.Text = "Report separately on the Incurred Cost Report Schedule H"
        Me.chkShowSeparatelyOnScheduleH.UseVisualStyleBackColor = True
        Me.chkShowSeparatelyOnScheduleH.Visible = False
        '
        'gbExpenseType
        '
        Me.gbExpenseType.Controls.Add(Me.optUnallowable)
        Me.gbExpenseType.Controls.Add(Me.optIndirect)
        Me.gbExpenseType.Controls.Add(Me.optDirect)
        Me.gbExpenseType.Location = New System.Drawing.Point(16, 59)
        Me.gbExpenseType.Name = "gbExpenseType"
        Me.gbExpenseType.Size = New System.Drawing.Size(239, 91)
        Me.gbExpenseType.TabIndex = 16
        Me.gbExpenseType.TabStop = False
        Me.gbExpenseType.Text = "Expense Type"
        '
        'optUnallowable
        '
        Me.optUnallowable.AutoSize = True
        Me.optUnallowable.Enabled = False
        Me.optUnallowable.Location = New System.Drawing.Point(13, 65)
        Me.optUnallowable.Name = "optUnallowable"
        Me.optUnallowable.Size = New System.Drawing.Size(83, 17)
        Me.optUnallowable.TabIndex = 9
        Me.optUnallowable.TabStop = True
        Me.optUnallowable.Text = "Unallowable"
        Me.optUnallowable.UseVisualStyleBackColor = True
        '
        'optIndirect
        '
        Me.optIndirect.AutoSize = True
        Me.optIndirect.Enabled = False
        Me.optIndirect.Location = New System.Drawing.Point(13, 42)
        Me.optIndirect.Name = "optIndirect"
        Me.optIndirect.Size = New System.Drawing.Size(60, 17)
        Me.optIndirect.TabIndex = 8
        Me.optIndirect.TabStop = True
        Me.optIndirect.Tag = "16"
        Me.optIndirect.Text = "Indirect"
        Me.optIndirect.UseVisualStyleBackColor = True
        '
        'optDirect
        '
        Me.optDirect.AutoSize = True
        Me.optDirect.Enabled = False
        Me.optDirect.Location = New System.Drawing.Point(13, 19)
        Me.optDirect.Name = "optDirect"
        Me.optDirect.Size = New System.Drawing.Size(53, 17)
        Me.optDirect.TabIndex = 7
        Me.optDirect.TabStop = True
        Me.optDirect.Tag = "8"
        Me.optDirect.Text = "Direct"
        Me.optDirect.UseVisualStyleBackColor = True
        '
        'gbIndirectExpenseType
        '
        Me.gbIndirectExpenseType.Controls.Add(Me.optIEOther)
        Me.gbIndirectExpenseType.Controls.Add(Me.optRD)
        Me.gbIndirectExpenseType.Controls.Add(Me.optBP)
        Me.gbIndirectExpenseType.Location = New System.Drawing.Point(16, 170)
        Me.gbIndirectExpenseType.Name = "gbIndirectExpenseType"
        Me.gbIndirectExpenseType.Size = New System.Drawing.Size(240, 95)
        Me.gbIndirectExpenseType.TabIndex = 15
        Me.gbIndirectExpenseType.TabStop = False
        Me.gbIndirectExpenseType.Text = "Indirect Expense Type"
        '
        'optIEOther
        '
        Me.optIEOther.AutoSize = True
        Me.optIEOther.Location = New System.Drawing.Point(13, 65)
        Me.optIEOther.Name = "optIEOther"
        Me.optIEOther.Size = New System.Drawing.Size(51, 17)
        Me.optIEOther.TabIndex = 7
        Me.optIEOther.TabStop = True
        Me.optIEOther.Tag = "0"
        Me.optIEOther.Text = "Other"
        Me.optIEOther.UseVisualStyleBackColor = True
        '
        'optRD
        '
        Me.optRD.AutoSize = True
        Me.optRD.Location = New System.Drawing.Point(13, 42)
        Me.optRD.Name = "optRD"
        Me.optRD.Size = New System.Drawing.Size(146, 17)
        Me.optRD.TabIndex = 6
        Me.optRD.TabStop = True
        Me.optRD.Tag = "64"
        Me.optRD.Text = "Research && Development"
        Me.optRD.UseVisualStyleBackColor = True
        '
        'optBP
        '
        Me.optBP.AutoSize = True
        Me.optBP.Location = New System.Drawing.Point(13, 19)
        Me.optBP.Name = "optBP"
        Me.optBP.Size = New System.Drawing.Size(93, 17)
        Me.optBP.TabIndex = 5
        Me.optBP.TabStop = True
        Me.optBP.Tag = "32"
        Me.optBP.Text = "Bid && Proposal"
        Me.optBP.UseVisualStyleBackColor = True
        '
        'gbExpenseCategory
        '
        Me.gbExpenseCategory.Controls.Add(Me.optEmployeeBonus)
        Me.gbExpenseCategory.Controls.Add(Me.optGroupBenefit)
        Me.gbExpenseCategory.Controls.Add(Me.optPayrollTax)
        Me.gbExpenseCategory.Controls.Add(Me.optECOther)
        Me.gbExpenseCategory.Controls.Add(Me.optSubcontractor)
        Me.gbExpenseCategory.Controls.Add(Me.optMaterials)
        Me.gbExpenseCategory.Controls.Add(Me.optTravel)
        Me.gbExpenseCategory.Controls.Add(Me.optLabor)
        Me.gbExpenseCategory.Location = New System.Drawing.Point(273, 59)
        Me.gbExpenseCategory.Name = "gbExpenseCategory"
        Me.gbExpenseCategory.Size = New System.Drawing.Size(240, 206)
        Me.gbExpenseCategory.TabIndex = 14
        Me.gbExpenseCategory.TabStop = False
        Me.gbExpenseCategory.Text = "Expense Category"
        '
        'optEmployeeBonus
        '
        Me.optEmployeeBonus.AutoSize = True
        Me.optEmployeeBonus.Location = New System.Drawing.Point(15, 157)
        Me.optEmployeeBonus.Name = "optEmployeeBonus"
        Me.optEmployeeBonus.Size = New System.Drawing.Size(104, 17)
        Me.optEmployeeBonus.TabIndex = 7
        Me.optEmployeeBonus.TabStop = True
        Me.optEmployeeBonus.Tag = "8192"
        Me.optEmployeeBonus.Text = "Employee Bonus"
        Me.optEmployeeBonus.UseVisualStyleBackColor = True
        '
        'optGroupBenefit
        '
        Me.optGroupBenefit.AutoSize = True
        Me.optGroupBenefit.Location = New System.Drawing.Point(15, 134)
        Me.optGroupBenefit.Name = "optGroupBenefit"
        Me.optGroupBenefit.Size = New System.Drawing.Size(90, 17)
        Me.optGroupBenefit.TabIndex = 6
        Me.optGroupBenefit.TabStop = True
        Me.optGroupBenefit.Tag = "2048"
        Me.optGroupBenefit.Text = "Group Benefit"
        Me.optGroupBenefit.UseVisualStyleBackColor = True
        '
        'optPayrollTax
        '
        Me.optPayrollTax.AutoSize = True
        Me.optPayrollTax.Location = New System.Drawing.Point(15, 111)
        Me.optPayrollTax.Name = "optPayrollTax"
        Me.optPayrollTax.Size = New System.Drawing.Size(77, 17)
        Me.optPayrollTax.TabIndex = 5
        Me.optPayrollTax.TabStop = True
        Me.optPayrollTax.Tag = "4096"
        Me.optPayrollTax.Text = "Payroll Tax"
        Me.optPayrollTax.UseVisualStyleBackColor = True
        '
        'optECOther
        '
        Me.optECOther.AutoSize = True
        Me.optECOther.Location = New System.Drawing.Point(15, 180)
        Me.optECOther.Name = "optECOther"
        Me.optECOther.Size = New System.Drawing.Size(51, 17)
        Me.optECOther.TabIndex = 4
        Me.optECOther.TabStop = True
        Me.optECOther.Tag = "0"
        Me.optECOther.Text = "Other"
        Me.optECOther.UseVisualStyleBackColor = True
        '
        'optSubcontractor
        '
        Me.optSubcontractor.AutoSize = True
        Me.optSubcontractor.Location = New System.Drawing.Point(15, 88)
        Me.optSubcontractor.Name = "optSubcontractor"
        Me.optSubcontractor.Size = New System.Drawing.Size(141, 17)
        Me.optSubcontractor.TabIndex = 3
        Me.optSubcontractor.TabStop = True
        Me.optSubcontractor.Tag = "1024"
        Me.optSubcontractor.Text = "Subcontractor Expenses"
        Me.optSubcontractor.UseVisualStyleBackColor = True
        '
        'optMaterials
        '
        Me.optMaterials.AutoSize = True
        Me.optMaterials.Location = New System.Drawing.Point(15, 65)
        Me.optMaterials.Name = "optMaterials"
        Me.optMaterials.Size = New System.Drawing.Size(67, 17)
        Me.optMaterials.TabIndex = 2
        Me.optMaterials.TabStop = True
        Me.optMaterials.Tag = "512"
        Me.optMaterials.Text = "Materials"
        Me.optMaterials.UseVisualStyleBackColor = True
        '
        'optTravel
        '
        Me.optTravel.AutoSize = True
        Me.optTravel.Location = New System.Drawing.Point(15, 42)
        Me.optTravel.Name = "optTravel"
        Me.optTravel.Size = New System.Drawing.Size(55, 17)
        Me.optTravel.TabIndex = 1
        Me.optTravel.TabStop = True
        Me.optTravel.Tag = "256"
        Me.optTravel.Text = "Travel"
        Me.optTravel.UseVisualStyleBackColor = True
        '
        'optLabor
        '
        Me.optLabor.AutoSize = True
        Me.optLabor.Location = New System.Drawing.Point(15, 19)
        Me.optLabor.Name = "optLabor"
        Me.optLabor.Size = New System.Drawing.Size(52, 17)
        Me.optLabor.TabIndex = 0
        Me.optLabor.TabStop = True
        Me.optLabor.Tag = "128"
        Me.optLabor.Text = "Labor"
        Me.optLabor.UseVisualStyleBackColor = True
        '
        'lblAccount
        '
        Me.lblAccount.AutoSize = True
        Me.lblAccount.Location = New System.Drawing.Point(13, 25)
        Me.lblAccount.Name = "lblAccount"
        Me.lblAccount.Size = New System.Drawing.Size(47, 13)
        Me.lblAccount.TabIndex = 9
        Me.lblAccount.Text = "Account"
        Me.lblAccount.UseMnemonic = False
        '
        'AccountView
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.Font = AppStyle.NormalFont
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(908, 621)
        Me.Controls.Add(Me.SplitContainer1)
        Me.Name = "AccountView"
        Me.Text = "AccountView"
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        Me.SplitContainer1.Panel2.PerformLayout()
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.ResumeLayout(False)
        Me.gbExpenseType.ResumeLayout(False)
        Me.gbExpenseType.PerformLayout()
        Me.gbIndirectExpenseType.ResumeLayout(False)
        Me.gbIndirectExpenseType.PerformLayout()
        Me.gbExpenseCategory.ResumeLayout(False)
        Me.gbExpenseCategory.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Friend WithEvents tvAccounts As System.Windows.Forms.TreeView
    Friend WithEvents lblAccounts As System.Windows.Forms.Label
    Friend WithEvents lblAccount As System.Windows.Forms.Label
    Friend WithEvents gbIndirectExpenseType As System.Windows.Forms.GroupBox
    Friend WithEvents gbExpenseCategory As System.Windows.Forms.GroupBox
    Friend WithEvents optSubcontractor As System.Windows.Forms.RadioButton
    Friend WithEvents optMaterials As System.Windows.Forms.RadioButton
    Friend WithEvents optTravel As System.Windows.Forms.RadioButton
    Friend WithEvents optLabor As System.Windows.Forms.RadioButton
    Friend WithEvents gbExpenseType As System.Windows.Forms.GroupBox
    Friend WithEvents optIndirect As System.Windows.Forms.RadioButton
    Friend WithEvents optDirect As System.Windows.Forms.RadioButton
    Friend WithEvents optIEOther As System.Windows.Forms.RadioButton
    Friend WithEvents optRD As System.Windows.Forms.RadioButton
    Friend WithEvents optBP As System.Windows.Forms.RadioButton
    Friend WithEvents optECOther As System.Windows.Forms.RadioButton
    Friend WithEvents optUnallowable As System.Windows.Forms.RadioButton
    Friend WithEvents chkShowSeparatelyOnScheduleH As System.Windows.Forms.CheckBox
    Friend WithEvents optGroupBenefit As System.Windows.Forms.RadioButton
    Friend WithEvents optPayrollTax As System.Windows.Forms.RadioButton
    Friend WithEvents optEmployeeBonus As System.Windows.Forms.RadioButton
End Class
