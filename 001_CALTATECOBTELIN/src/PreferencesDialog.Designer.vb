<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PreferencesDialog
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(PreferencesDialog))
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.tpQBLogin = New System.Windows.Forms.TabPage()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.chkAutoLogin = New System.Windows.Forms.CheckBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.cmdBrowseCompany = New System.Windows.Forms.Button()
        Me.txtQBCompany = New System.Windows.Forms.TextBox()
        Me.tpReports = New System.Windows.Forms.TabPage()
        Me.chkRetiredBudgetRateCalcReport = New System.Windows.Forms.CheckBox()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.udFontSize = New System.Windows.Forms.NumericUpDown()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.cmbFont = New Infragistics.Win.UltraWinEditors.UltraFontNameEditor()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.chkReportTime = New System.Windows.Forms.CheckBox()
        Me.chkHideEmptyColumns = New System.Windows.Forms.CheckBox()
        Me.chkZeroValues = New System.Windows.Forms.CheckBox()
        Me.chkDollarSign = New System.Windows.Forms.CheckBox()
        Me.tpUpdates = New System.Windows.Forms.TabPage()
        Me.optUpdateAutoInstall = New System.Windows.Forms.RadioButton()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.optUpdateManual = New System.Windows.Forms.RadioButton()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.tpAdvanced = New System.Windows.Forms.TabPage()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.txtRequestTimeout = New System.Windows.Forms.TextBox()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.txtConnectionTimeout = New System.Windows.Forms.TextBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.cmdOK = New System.Windows.Forms.Button()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.TabControl1.SuspendLayout()
        Me.tpQBLogin.SuspendLayout()
        Me.tpReports.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        CType(Me.udFontSize, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cmbFont, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox1.SuspendLayout()
        Me.tpUpdates.SuspendLayout()
        Me.tpAdvanced.SuspendLayout()
        Me.SuspendLayout()
        '
        'TabControl1
        '
        Me.TabControl1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.TabControl1.Controls.Add(Me.tpQBLogin)
        Me.TabControl1.Controls.Add(Me.tpReports)
        Me.TabControl1.Controls.Add(Me.tpUpdates)
        Me.TabControl1.Controls.Add(Me.tpAdvanced)
        Me.TabControl1.Location = New System.Drawing.Point(15, 18)
        Me.TabControl1.Margin = New System.Windows.Forms.Padding(5, 5, 5, 5)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(822, 475)
        Me.TabControl1.TabIndex = 0
        '
        'tpQBLogin
        '
        Me.tpQBLogin.Controls.Add(Me.Label1)
        Me.tpQBLogin.Controls.Add(Me.chkAutoLogin)
        Me.tpQBLogin.Controls.Add(Me.Label3)
        Me.tpQBLogin.Controls.Add(Me.Label2)
        Me.tpQBLogin.Controls.Add(Me.cmdBrowseCompany)
        Me.tpQBLogin.Controls.Add(Me.txtQBCompany)
        Me.tpQBLogin.Location = New System.Drawing.Point(4, 29)
        Me.tpQBLogin.Margin = New System.Windows.Forms.Padding(5, 5, 5, 5)
        Me.tpQBLogin.Name = "tpQBLogin"
        Me.tpQBLogin.Padding = New System.Windows.Forms.Padding(5, 5, 5, 5)
        Me.tpQBLogin.Size = New System.Drawing.Size(814, 442)
        Me.tpQBLogin.TabIndex = 0
        Me.tpQBLogin.Text = "QuickBooks Login"
        Me.tpQBLogin.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(58, 168)
        Me.Label1.Margin = New System.Windows.Forms.Padding(5, 0, 5, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(658, 45)
        Me.Label1.TabIndex = 8
        Me.Label1.Text = "This option allows you to access your QuickBooks company even when QuickBooks is " & _
            "not running."
        '
        'chkAutoLogin
        '
        Me.chkAutoLogin.AutoSize = True
        Me.chkAutoLogin.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkAutoLogin.Location = New System.Drawing.Point(32, 44)
        Me.chkAutoLogin.Margin = New System.Windows.Forms.Padding(5, 5, 5, 5)
        Me.chkAutoLogin.Name = "chkAutoLogin"
        Me.chkAutoLogin.Size = New System.Drawing.Size(277, 24)
        Me.chkAutoLogin.TabIndex = 7
        Me.chkAutoLogin.Text = "Automatically Login to QuickBooks"
        Me.chkAutoLogin.UseVisualStyleBackColor = True
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(58, 86)
        Me.Label3.Margin = New System.Windows.Forms.Padding(5, 0, 5, 0)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(102, 20)
        Me.Label3.TabIndex = 6
        Me.Label3.Text = "Company File:"
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(58, 228)
        Me.Label2.Margin = New System.Windows.Forms.Padding(5, 0, 5, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(643, 121)
        Me.Label2.TabIndex = 5
        Me.Label2.Text = resources.GetString("Label2.Text")
        '
        'cmdBrowseCompany
        '
        Me.cmdBrowseCompany.Location = New System.Drawing.Point(682, 109)
        Me.cmdBrowseCompany.Margin = New System.Windows.Forms.Padding(5, 5, 5, 5)
        Me.cmdBrowseCompany.Name = "cmdBrowseCompany"
        Me.cmdBrowseCompany.Size = New System.Drawing.Size(28, 29)
        Me.cmdBrowseCompany.TabIndex = 4
        Me.cmdBrowseCompany.Text = "…"
        Me.cmdBrowseCompany.UseVisualStyleBackColor = True
        '
        'txtQBCompany
        '
        Me.txtQBCompany.Location = New System.Drawing.Point(61, 110)
        Me.txtQBCompany.Margin = New System.Windows.Forms.Padding(5, 5, 5, 5)
        Me.txtQBCompany.Name = "txtQBCompany"
        Me.txtQBCompany.Size = New System.Drawing.Size(615, 27)
        Me.txtQBCompany.TabIndex = 3
        '
        'tpReports
        '
        Me.tpReports.Controls.Add(Me.chkRetiredBudgetRateCalcReport)
        Me.tpReports.Controls.Add(Me.GroupBox2)
        Me.tpReports.Controls.Add(Me.GroupBox1)
        Me.tpReports.Location = New System.Drawing.Point(4, 29)
        Me.tpReports.Margin = New System.Windows.Forms.Padding(5, 5, 5, 5)
        Me.tpReports.Name = "tpReports"
        Me.tpReports.Padding = New System.Windows.Forms.Padding(5, 5, 5, 5)
        Me.tpReports.Size = New System.Drawing.Size(814, 442)
        Me.tpReports.TabIndex = 1
        Me.tpReports.Text = "Reports"
        Me.tpReports.UseVisualStyleBackColor = True
        '
        'chkRetiredBudgetRateCalcReport
        '
        Me.chkRetiredBudgetRateCalcReport.AutoSize = True
        Me.chkRetiredBudgetRateCalcReport.Checked = My.MySettings.Default.ShowRetiredReport_BudgetRateCalc
        Me.chkRetiredBudgetRateCalcReport.DataBindings.Add(New System.Windows.Forms.Binding("Checked", My.MySettings.Default, "ShowRetiredReport_BudgetRateCalc", True, System.Windows.Forms.DataSourceUpdateMode.OnPropertyChanged))
        Me.chkRetiredBudgetRateCalcReport.Location = New System.Drawing.Point(32, 336)
        Me.chkRetiredBudgetRateCalcReport.Margin = New System.Windows.Forms.Padding(5, 5, 5, 5)
        Me.chkRetiredBudgetRateCalcReport.Name = "chkRetiredBudgetRateCalcReport"
        Me.chkRetiredBudgetRateCalcReport.Size = New System.Drawing.Size(433, 24)
        Me.chkRetiredBudgetRateCalcReport.TabIndex = 5
        Me.chkRetiredBudgetRateCalcReport.Text = "Show legacy budget rate calculation report (restart required)"
        Me.chkRetiredBudgetRateCalcReport.UseVisualStyleBackColor = True
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.udFontSize)
        Me.GroupBox2.Controls.Add(Me.Label8)
        Me.GroupBox2.Controls.Add(Me.cmbFont)
        Me.GroupBox2.Controls.Add(Me.Label7)
        Me.GroupBox2.Location = New System.Drawing.Point(32, 180)
        Me.GroupBox2.Margin = New System.Windows.Forms.Padding(5, 5, 5, 5)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Padding = New System.Windows.Forms.Padding(5, 5, 5, 5)
        Me.GroupBox2.Size = New System.Drawing.Size(581, 112)
        Me.GroupBox2.TabIndex = 4
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Report Font"
        '
        'udFontSize
        '
        Me.udFontSize.Location = New System.Drawing.Point(389, 66)
        Me.udFontSize.Margin = New System.Windows.Forms.Padding(5, 5, 5, 5)
        Me.udFontSize.Maximum = New Decimal(New Integer() {16, 0, 0, 0})
        Me.udFontSize.Minimum = New Decimal(New Integer() {8, 0, 0, 0})
        Me.udFontSize.Name = "udFontSize"
        Me.udFontSize.Size = New System.Drawing.Size(64, 27)
        Me.udFontSize.TabIndex = 4
        Me.udFontSize.Value = New Decimal(New Integer() {9, 0, 0, 0})
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(385, 41)
        Me.Label8.Margin = New System.Windows.Forms.Padding(5, 0, 5, 0)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(39, 20)
        Me.Label8.TabIndex = 1
        Me.Label8.Text = "Size:"
        '
        'cmbFont
        '
        Me.cmbFont.Location = New System.Drawing.Point(35, 64)
        Me.cmbFont.Margin = New System.Windows.Forms.Padding(5, 5, 5, 5)
        Me.cmbFont.Name = "cmbFont"
        Me.cmbFont.Size = New System.Drawing.Size(325, 29)
        Me.cmbFont.TabIndex = 3
        Me.cmbFont.Text = "UltraFontNameEditor1"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(31, 39)
        Me.Label7.Margin = New System.Windows.Forms.Padding(5, 0, 5, 0)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(52, 20)
        Me.Label7.TabIndex = 0
        Me.Label7.Text = "Name:"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.chkReportTime)
        Me.GroupBox1.Controls.Add(Me.chkHideEmptyColumns)
        Me.GroupBox1.Controls.Add(Me.chkZeroValues)
        Me.GroupBox1.Controls.Add(Me.chkDollarSign)
        Me.GroupBox1.Location = New System.Drawing.Point(32, 31)
        Me.GroupBox1.Margin = New System.Windows.Forms.Padding(5, 5, 5, 5)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Padding = New System.Windows.Forms.Padding(5, 5, 5, 5)
        Me.GroupBox1.Size = New System.Drawing.Size(581, 122)
        Me.GroupBox1.TabIndex = 2
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Report Formatting"
        '
        'chkReportTime
        '
        Me.chkReportTime.AutoSize = True
        Me.chkReportTime.Location = New System.Drawing.Point(249, 74)
        Me.chkReportTime.Margin = New System.Windows.Forms.Padding(5, 5, 5, 5)
        Me.chkReportTime.Name = "chkReportTime"
        Me.chkReportTime.Size = New System.Drawing.Size(212, 24)
        Me.chkReportTime.TabIndex = 3
        Me.chkReportTime.Text = "Show time in report header"
        Me.chkReportTime.UseVisualStyleBackColor = True
        '
        'chkHideEmptyColumns
        '
        Me.chkHideEmptyColumns.AutoSize = True
        Me.chkHideEmptyColumns.Location = New System.Drawing.Point(35, 74)
        Me.chkHideEmptyColumns.Margin = New System.Windows.Forms.Padding(5, 5, 5, 5)
        Me.chkHideEmptyColumns.Name = "chkHideEmptyColumns"
        Me.chkHideEmptyColumns.Size = New System.Drawing.Size(168, 24)
        Me.chkHideEmptyColumns.TabIndex = 2
        Me.chkHideEmptyColumns.Text = "Hide empty columns"
        Me.chkHideEmptyColumns.UseVisualStyleBackColor = True
        '
        'chkZeroValues
        '
        Me.chkZeroValues.AutoSize = True
        Me.chkZeroValues.Location = New System.Drawing.Point(35, 38)
        Me.chkZeroValues.Margin = New System.Windows.Forms.Padding(5, 5, 5, 5)
        Me.chkZeroValues.Name = "chkZeroValues"
        Me.chkZeroValues.Size = New System.Drawing.Size(145, 24)
        Me.chkZeroValues.TabIndex = 0
        Me.chkZeroValues.Text = "Show zero values"
        Me.chkZeroValues.UseVisualStyleBackColor = True
        '
        'chkDollarSign
        '
        Me.chkDollarSign.AutoSize = True
        Me.chkDollarSign.Location = New System.Drawing.Point(249, 38)
        Me.chkDollarSign.Margin = New System.Windows.Forms.Padding(5, 5, 5, 5)
        Me.chkDollarSign.Name = "chkDollarSign"
        Me.chkDollarSign.Size = New System.Drawing.Size(225, 24)
        Me.chkDollarSign.TabIndex = 1
        Me.chkDollarSign.Text = "Show dollar sign for amounts"
        Me.chkDollarSign.UseVisualStyleBackColor = True
        '
        'tpUpdates
        '
        Me.tpUpdates.Controls.Add(Me.optUpdateAutoInstall)
        Me.tpUpdates.Controls.Add(Me.Label5)
        Me.tpUpdates.Controls.Add(Me.optUpdateManual)
        Me.tpUpdates.Controls.Add(Me.Label4)
        Me.tpUpdates.Location = New System.Drawing.Point(4, 29)
        Me.tpUpdates.Margin = New System.Windows.Forms.Padding(5, 5, 5, 5)
        Me.tpUpdates.Name = "tpUpdates"
        Me.tpUpdates.Size = New System.Drawing.Size(814, 442)
        Me.tpUpdates.TabIndex = 2
        Me.tpUpdates.Text = "Software Updates"
        Me.tpUpdates.UseVisualStyleBackColor = True
        '
        'optUpdateAutoInstall
        '
        Me.optUpdateAutoInstall.AutoSize = True
        Me.optUpdateAutoInstall.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optUpdateAutoInstall.Location = New System.Drawing.Point(35, 161)
        Me.optUpdateAutoInstall.Margin = New System.Windows.Forms.Padding(5, 5, 5, 5)
        Me.optUpdateAutoInstall.Name = "optUpdateAutoInstall"
        Me.optUpdateAutoInstall.Size = New System.Drawing.Size(256, 24)
        Me.optUpdateAutoInstall.TabIndex = 5
        Me.optUpdateAutoInstall.TabStop = True
        Me.optUpdateAutoInstall.Text = "Automatically check for updates"
        Me.optUpdateAutoInstall.UseVisualStyleBackColor = True
        '
        'Label5
        '
        Me.Label5.Location = New System.Drawing.Point(58, 75)
        Me.Label5.Margin = New System.Windows.Forms.Padding(5, 0, 5, 0)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(608, 81)
        Me.Label5.TabIndex = 4
        Me.Label5.Text = "OBTELIN will not automatically check for updates.  You will need to use the Help > C" & _
            "heck for Updates menu to get upates for OBTELIN."
        '
        'optUpdateManual
        '
        Me.optUpdateManual.AutoSize = True
        Me.optUpdateManual.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optUpdateManual.Location = New System.Drawing.Point(35, 45)
        Me.optUpdateManual.Margin = New System.Windows.Forms.Padding(5, 5, 5, 5)
        Me.optUpdateManual.Name = "optUpdateManual"
        Me.optUpdateManual.Size = New System.Drawing.Size(222, 24)
        Me.optUpdateManual.TabIndex = 3
        Me.optUpdateManual.TabStop = True
        Me.optUpdateManual.Text = "Manually check for updates"
        Me.optUpdateManual.UseVisualStyleBackColor = True
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(58, 190)
        Me.Label4.Margin = New System.Windows.Forms.Padding(5, 0, 5, 0)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(619, 65)
        Me.Label4.TabIndex = 2
        Me.Label4.Text = "OBTELIN will go online to check for updates and ask if you want to download and inst" & _
            "all."
        '
        'tpAdvanced
        '
        Me.tpAdvanced.Controls.Add(Me.Label9)
        Me.tpAdvanced.Controls.Add(Me.txtRequestTimeout)
        Me.tpAdvanced.Controls.Add(Me.Label11)
        Me.tpAdvanced.Controls.Add(Me.Label10)
        Me.tpAdvanced.Controls.Add(Me.txtConnectionTimeout)
        Me.tpAdvanced.Controls.Add(Me.Label6)
        Me.tpAdvanced.Location = New System.Drawing.Point(4, 29)
        Me.tpAdvanced.Margin = New System.Windows.Forms.Padding(5, 5, 5, 5)
        Me.tpAdvanced.Name = "tpAdvanced"
        Me.tpAdvanced.Size = New System.Drawing.Size(814, 442)
        Me.tpAdvanced.TabIndex = 3
        Me.tpAdvanced.Text = "Advanced"
        Me.tpAdvanced.UseVisualStyleBackColor = True
        '
        'Label9
        '
        Me.Label9.Location = New System.Drawing.Point(26, 219)
        Me.Label9.Margin = New System.Windows.Forms.Padding(5, 0, 5, 0)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(701, 92)
        Me.Label9.TabIndex = 6
        Me.Label9.Text = "The number of seconds OBTELIN will wait when reading data from QuickBooks.  Increase " & _
            "this value if you have a large company file and are experiencing timeout errors w" & _
            "hen running reports."
        '
        'txtRequestTimeout
        '
        Me.txtRequestTimeout.Location = New System.Drawing.Point(191, 177)
        Me.txtRequestTimeout.Margin = New System.Windows.Forms.Padding(5, 5, 5, 5)
        Me.txtRequestTimeout.Name = "txtRequestTimeout"
        Me.txtRequestTimeout.Size = New System.Drawing.Size(69, 27)
        Me.txtRequestTimeout.TabIndex = 5
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label11.Location = New System.Drawing.Point(26, 184)
        Me.Label11.Margin = New System.Windows.Forms.Padding(5, 0, 5, 0)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(133, 20)
        Me.Label11.TabIndex = 4
        Me.Label11.Text = "Request Timeout:"
        '
        'Label10
        '
        Me.Label10.Location = New System.Drawing.Point(26, 69)
        Me.Label10.Margin = New System.Windows.Forms.Padding(5, 0, 5, 0)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(701, 81)
        Me.Label10.TabIndex = 3
        Me.Label10.Text = "The number of seconds OBTELIN will wait when making a connection to QuickBooks.  Inc" & _
            "rease this value if you are on a slow network and are experiencing timeout error" & _
            "s when connecting to QuickBooks."
        '
        'txtConnectionTimeout
        '
        Me.txtConnectionTimeout.Location = New System.Drawing.Point(191, 33)
        Me.txtConnectionTimeout.Margin = New System.Windows.Forms.Padding(5, 5, 5, 5)
        Me.txtConnectionTimeout.Name = "txtConnectionTimeout"
        Me.txtConnectionTimeout.Size = New System.Drawing.Size(69, 27)
        Me.txtConnectionTimeout.TabIndex = 1
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.Location = New System.Drawing.Point(26, 36)
        Me.Label6.Margin = New System.Windows.Forms.Padding(5, 0, 5, 0)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(155, 20)
        Me.Label6.TabIndex = 0
        Me.Label6.Text = "Connection Timeout:"
        '
        'cmdOK
        '
        Me.cmdOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.cmdOK.Location = New System.Drawing.Point(589, 519)
        Me.cmdOK.Margin = New System.Windows.Forms.Padding(5, 5, 5, 5)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(118, 36)
        Me.cmdOK.TabIndex = 1
        Me.cmdOK.TabStop = False
        Me.cmdOK.Text = "&OK"
        Me.cmdOK.UseVisualStyleBackColor = True
        '
        'cmdCancel
        '
        Me.cmdCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Location = New System.Drawing.Point(715, 519)
        Me.cmdCancel.Margin = New System.Windows.Forms.Padding(5, 5, 5, 5)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(118, 36)
        Me.cmdCancel.TabIndex = 2
        Me.cmdCancel.TabStop = False
        Me.cmdCancel.Text = "&Cancel"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'PreferencesDialog
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(120.0!, 120.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(855, 570)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.TabControl1)
        Me.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Margin = New System.Windows.Forms.Padding(5, 5, 5, 5)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "PreferencesDialog"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "OBTELIN Options"
        Me.TabControl1.ResumeLayout(False)
        Me.tpQBLogin.ResumeLayout(False)
        Me.tpQBLogin.PerformLayout()
        Me.tpReports.ResumeLayout(False)
        Me.tpReports.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        CType(Me.udFontSize, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cmbFont, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.tpUpdates.ResumeLayout(False)
        Me.tpUpdates.PerformLayout()
        Me.tpAdvanced.ResumeLayout(False)
        Me.tpAdvanced.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents tpQBLogin As System.Windows.Forms.TabPage
    Friend WithEvents tpReports As System.Windows.Forms.TabPage
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents tpUpdates As System.Windows.Forms.TabPage
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents cmdBrowseCompany As System.Windows.Forms.Button
    Friend WithEvents txtQBCompany As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents chkZeroValues As System.Windows.Forms.CheckBox
    Friend WithEvents chkDollarSign As System.Windows.Forms.CheckBox
    Friend WithEvents cmbFont As Infragistics.Win.UltraWinEditors.UltraFontNameEditor
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents udFontSize As System.Windows.Forms.NumericUpDown
    Friend WithEvents chkAutoLogin As System.Windows.Forms.CheckBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents optUpdateAutoInstall As System.Windows.Forms.RadioButton
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents optUpdateManual As System.Windows.Forms.RadioButton
    Friend WithEvents chkHideEmptyColumns As System.Windows.Forms.CheckBox
    Friend WithEvents tpAdvanced As System.Windows.Forms.TabPage
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents txtConnectionTimeout As System.Windows.Forms.TextBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents txtRequestTimeout As System.Windows.Forms.TextBox
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents chkRetiredBudgetRateCalcReport As System.Windows.Forms.CheckBox
    Friend WithEvents chkReportTime As System.Windows.Forms.CheckBox
End Class
