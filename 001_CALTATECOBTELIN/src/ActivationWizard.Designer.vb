<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ActivationWizard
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
        Dim Appearance21 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim UltraTab6 As Infragistics.Win.UltraWinTabControl.UltraTab = New Infragistics.Win.UltraWinTabControl.UltraTab()
        Dim UltraTab7 As Infragistics.Win.UltraWinTabControl.UltraTab = New Infragistics.Win.UltraWinTabControl.UltraTab()
        Dim UltraTab8 As Infragistics.Win.UltraWinTabControl.UltraTab = New Infragistics.Win.UltraWinTabControl.UltraTab()
        Dim UltraTab9 As Infragistics.Win.UltraWinTabControl.UltraTab = New Infragistics.Win.UltraWinTabControl.UltraTab()
        Dim UltraTab10 As Infragistics.Win.UltraWinTabControl.UltraTab = New Infragistics.Win.UltraWinTabControl.UltraTab()
        Me.UltraTabPageControl1 = New Infragistics.Win.UltraWinTabControl.UltraTabPageControl()
        Me.lnkReset = New System.Windows.Forms.LinkLabel()
        Me.lblStart = New System.Windows.Forms.LinkLabel()
        Me.txtActivationKey = New CALTATEC.OBTELIN.ActivationKeyTextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.UltraTabPageControl2 = New Infragistics.Win.UltraWinTabControl.UltraTabPageControl()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.optManual = New System.Windows.Forms.RadioButton()
        Me.optOnline = New System.Windows.Forms.RadioButton()
        Me.Button3 = New System.Windows.Forms.Button()
        Me.Button2 = New System.Windows.Forms.Button()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.lblTitle = New System.Windows.Forms.Label()
        Me.UltraTabPageControl5 = New Infragistics.Win.UltraWinTabControl.UltraTabPageControl()
        Me.lblManualCompanyName = New System.Windows.Forms.Label()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.cmdBrowseLicenseFile = New System.Windows.Forms.Button()
        Me.txtLicenseFile = New System.Windows.Forms.TextBox()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.lblManualSystemKey = New System.Windows.Forms.Label()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.lblManualProductKey = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.lnkManual = New System.Windows.Forms.LinkLabel()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.UltraTabPageControl6 = New Infragistics.Win.UltraWinTabControl.UltraTabPageControl()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.ProgressBar1 = New System.Windows.Forms.ProgressBar()
        Me.UltraTabPageControl4 = New Infragistics.Win.UltraWinTabControl.UltraTabPageControl()
        Me.lblStatus = New System.Windows.Forms.Label()
        Me.tbc = New Infragistics.Win.UltraWinTabControl.UltraTabControl()
        Me.UltraTabSharedControlsPage1 = New Infragistics.Win.UltraWinTabControl.UltraTabSharedControlsPage()
        Me.UltraTabPageControl1.SuspendLayout()
        Me.UltraTabPageControl2.SuspendLayout()
        Me.UltraTabPageControl5.SuspendLayout()
        Me.UltraTabPageControl6.SuspendLayout()
        Me.UltraTabPageControl4.SuspendLayout()
        CType(Me.tbc, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tbc.SuspendLayout()
        Me.UltraTabSharedControlsPage1.SuspendLayout()
        Me.SuspendLayout()
        '
        'UltraTabPageControl1
        '
        Me.UltraTabPageControl1.Controls.Add(Me.lnkReset)
        Me.UltraTabPageControl1.Controls.Add(Me.lblStart)
        Me.UltraTabPageControl1.Controls.Add(Me.txtActivationKey)
        Me.UltraTabPageControl1.Controls.Add(Me.Label4)
        Me.UltraTabPageControl1.Location = New System.Drawing.Point(-10000, -10000)
        Me.UltraTabPageControl1.Name = "UltraTabPageControl1"
        Me.UltraTabPageControl1.Size = New System.Drawing.Size(359, 324)
        '
        'lnkReset
        '
        Me.lnkReset.BackColor = System.Drawing.Color.Transparent
        Me.lnkReset.Location = New System.Drawing.Point(12, 294)
        Me.lnkReset.Name = "lnkReset"
        Me.lnkReset.Size = New System.Drawing.Size(85, 13)
        Me.lnkReset.TabIndex = 9
        Me.lnkReset.TabStop = True
        Me.lnkReset.Text = "Reset Activation"
        '
        'lblStart
        '
        Me.lblStart.BackColor = System.Drawing.Color.Transparent
        Me.lblStart.Location = New System.Drawing.Point(18, 44)
        Me.lblStart.Name = "lblStart"
        Me.lblStart.Size = New System.Drawing.Size(329, 96)
        Me.lblStart.TabIndex = 8
        Me.lblStart.TabStop = True
        Me.lblStart.Text = "Welcome to OBTELIN"
        Me.lblStart.UseMnemonic = False
        '
        'txtActivationKey
        '
        Me.txtActivationKey.Font = New System.Drawing.Font("Courier New", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtActivationKey.Location = New System.Drawing.Point(66, 164)
        Me.txtActivationKey.Name = "txtActivationKey"
        Me.txtActivationKey.Size = New System.Drawing.Size(213, 22)
        Me.txtActivationKey.TabIndex = 7
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.BackColor = System.Drawing.Color.Transparent
        Me.Label4.Font = AppStyle.BoldFont
        Me.Label4.Location = New System.Drawing.Point(63, 148)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(93, 13)
        Me.Label4.TabIndex = 6
        Me.Label4.Text = "Activation Key:"
        '
        'UltraTabPageControl2
        '
        Me.UltraTabPageControl2.Controls.Add(Me.Label5)
        Me.UltraTabPageControl2.Controls.Add(Me.Label3)
        Me.UltraTabPageControl2.Controls.Add(Me.Label2)
        Me.UltraTabPageControl2.Controls.Add(Me.optManual)
        Me.UltraTabPageControl2.Controls.Add(Me.optOnline)
        Me.UltraTabPageControl2.Controls.Add(Me.Button3)
        Me.UltraTabPageControl2.Controls.Add(Me.Button2)
        Me.UltraTabPageControl2.Controls.Add(Me.Button1)
        Me.UltraTabPageControl2.Controls.Add(Me.lblTitle)
        Me.UltraTabPageControl2.Location = New System.Drawing.Point(0, 0)
        Me.UltraTabPageControl2.Name = "UltraTabPageControl2"
        Me.UltraTabPageControl2.Size = New System.Drawing.Size(359, 324)
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.BackColor = System.Drawing.Color.Transparent
        Me.Label5.Location = New System.Drawing.Point(18, 49)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(226, 13)
        Me.Label5.TabIndex = 13
        Me.Label5.Text = "How would you like to process your activation:"
        '
        'Label3
        '
        Me.Label3.BackColor = System.Drawing.Color.Transparent
        Me.Label3.Location = New System.Drawing.Point(45, 183)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(291, 82)
        Me.Label3.TabIndex = 12
        Me.Label3.Text = "Use this option if you are not able to connect to the internet from this computer" & _
            ", or if you have a personal firewall that " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "is blocking direct access fr" & _
            "om this program to the OBTELIN Systems website."
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.Color.Transparent
        Me.Label2.Location = New System.Drawing.Point(45, 91)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(291, 71)
        Me.Label2.TabIndex = 11
        Me.Label2.Text = "Connects directly to the OBTELIN Systems website to activate your software.  Use this" & _
            " option if you have an active internet connection and you allow this program to " & _
            "access the internet directly."
        '
        'optManual
        '
        Me.optManual.AutoSize = True
        Me.optManual.BackColor = System.Drawing.Color.Transparent
        Me.optManual.Font = AppStyle.BoldFont
        Me.optManual.Location = New System.Drawing.Point(32, 165)
        Me.optManual.Name = "optManual"
        Me.optManual.Size = New System.Drawing.Size(209, 17)
        Me.optManual.TabIndex = 10
        Me.optManual.Text = "Activate using your web browser"
        Me.optManual.UseVisualStyleBackColor = False
        '
        'optOnline
        '
        Me.optOnline.AutoSize = True
        Me.optOnline.BackColor = System.Drawing.Color.Transparent
        Me.optOnline.Checked = True
        Me.optOnline.Font = AppStyle.BoldFont
        Me.optOnline.Location = New System.Drawing.Point(32, 73)
        Me.optOnline.Name = "optOnline"
        Me.optOnline.Size = New System.Drawing.Size(120, 17)
        Me.optOnline.TabIndex = 9
        Me.optOnline.TabStop = True
        Me.optOnline.Text = "Direct Activation"
        Me.optOnline.UseVisualStyleBackColor = False
        '
        'Button3
        '
        Me.Button3.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Button3.Location = New System.Drawing.Point(272, 289)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(75, 23)
        Me.Button3.TabIndex = 3
        Me.Button3.Text = "&Cancel"
        Me.Button3.UseVisualStyleBackColor = True
        '
        'Button2
        '
        Me.Button2.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Button2.Location = New System.Drawing.Point(191, 289)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(75, 23)
        Me.Button2.TabIndex = 2
        Me.Button2.Text = "&Next >"
        Me.Button2.UseVisualStyleBackColor = True
        '
        'Button1
        '
        Me.Button1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Button1.Location = New System.Drawing.Point(110, 289)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(75, 23)
        Me.Button1.TabIndex = 1
        Me.Button1.Text = "< &Back"
        Me.Button1.UseVisualStyleBackColor = True
        '
        'lblTitle
        '
        Me.lblTitle.AutoSize = True
        Me.lblTitle.BackColor = System.Drawing.Color.Transparent
        Me.lblTitle.Font = AppStyle.BoldFont
        Me.lblTitle.Location = New System.Drawing.Point(18, 16)
        Me.lblTitle.Name = "lblTitle"
        Me.lblTitle.Size = New System.Drawing.Size(144, 13)
        Me.lblTitle.TabIndex = 0
        Me.lblTitle.Text = "OBTELIN Product Activation"
        '
        'UltraTabPageControl5
        '
        Me.UltraTabPageControl5.Controls.Add(Me.lblManualCompanyName)
        Me.UltraTabPageControl5.Controls.Add(Me.Label11)
        Me.UltraTabPageControl5.Controls.Add(Me.Label7)
        Me.UltraTabPageControl5.Controls.Add(Me.cmdBrowseLicenseFile)
        Me.UltraTabPageControl5.Controls.Add(Me.txtLicenseFile)
        Me.UltraTabPageControl5.Controls.Add(Me.Label13)
        Me.UltraTabPageControl5.Controls.Add(Me.lblManualSystemKey)
        Me.UltraTabPageControl5.Controls.Add(Me.Label12)
        Me.UltraTabPageControl5.Controls.Add(Me.lblManualProductKey)
        Me.UltraTabPageControl5.Controls.Add(Me.Label1)
        Me.UltraTabPageControl5.Controls.Add(Me.Label9)
        Me.UltraTabPageControl5.Controls.Add(Me.lnkManual)
        Me.UltraTabPageControl5.Controls.Add(Me.Label8)
        Me.UltraTabPageControl5.Location = New System.Drawing.Point(-10000, -10000)
        Me.UltraTabPageControl5.Name = "UltraTabPageControl5"
        Me.UltraTabPageControl5.Size = New System.Drawing.Size(359, 324)
        '
        'lblManualCompanyName
        '
        Me.lblManualCompanyName.AutoSize = True
        Me.lblManualCompanyName.BackColor = System.Drawing.Color.Transparent
        Me.lblManualCompanyName.Font = AppStyle.BoldFont
        Me.lblManualCompanyName.Location = New System.Drawing.Point(102, 119)
        Me.lblManualCompanyName.Name = "lblManualCompanyName"
        Me.lblManualCompanyName.Size = New System.Drawing.Size(106, 13)
        Me.lblManualCompanyName.TabIndex = 18
        Me.lblManualCompanyName.Text = "COMPANY NAME"
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.BackColor = System.Drawing.Color.Transparent
        Me.Label11.Location = New System.Drawing.Point(20, 119)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(85, 13)
        Me.Label11.TabIndex = 17
        Me.Label11.Text = "Company Name:"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.BackColor = System.Drawing.Color.Transparent
        Me.Label7.Location = New System.Drawing.Point(20, 243)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(66, 13)
        Me.Label7.TabIndex = 16
        Me.Label7.Text = "License File:"
        '
        'cmdBrowseLicenseFile
        '
        Me.cmdBrowseLicenseFile.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdBrowseLicenseFile.Location = New System.Drawing.Point(327, 256)
        Me.cmdBrowseLicenseFile.Name = "cmdBrowseLicenseFile"
        Me.cmdBrowseLicenseFile.Size = New System.Drawing.Size(19, 21)
        Me.cmdBrowseLicenseFile.TabIndex = 15
        Me.cmdBrowseLicenseFile.Text = "…"
        Me.cmdBrowseLicenseFile.UseVisualStyleBackColor = True
        '
        'txtLicenseFile
        '
        Me.txtLicenseFile.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtLicenseFile.Location = New System.Drawing.Point(20, 256)
        Me.txtLicenseFile.Name = "txtLicenseFile"
        Me.txtLicenseFile.Size = New System.Drawing.Size(301, 20)
        Me.txtLicenseFile.TabIndex = 14
        '
        'Label13
        '
        Me.Label13.BackColor = System.Drawing.Color.Transparent
        Me.Label13.Location = New System.Drawing.Point(18, 193)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(321, 50)
        Me.Label13.TabIndex = 13
        Me.Label13.Text = "You will be instructed to generate a license file and download it to your compute" & _
            "r.  Once you have done so, enter the location of the downloaded license file in t" & _
            "he box below and click 'Next'."
        '
        'lblManualSystemKey
        '
        Me.lblManualSystemKey.AutoSize = True
        Me.lblManualSystemKey.BackColor = System.Drawing.Color.Transparent
        Me.lblManualSystemKey.Font = AppStyle.BoldFont
        Me.lblManualSystemKey.Location = New System.Drawing.Point(102, 171)
        Me.lblManualSystemKey.Name = "lblManualSystemKey"
        Me.lblManualSystemKey.Size = New System.Drawing.Size(67, 13)
        Me.lblManualSystemKey.TabIndex = 12
        Me.lblManualSystemKey.Text = "XXX-XXXX"
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.BackColor = System.Drawing.Color.Transparent
        Me.Label12.Location = New System.Drawing.Point(20, 171)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(75, 13)
        Me.Label12.TabIndex = 11
        Me.Label12.Text = "Product Code:"
        '
        'lblManualProductKey
        '
        Me.lblManualProductKey.AutoSize = True
        Me.lblManualProductKey.BackColor = System.Drawing.Color.Transparent
        Me.lblManualProductKey.Font = AppStyle.BoldFont
        Me.lblManualProductKey.Location = New System.Drawing.Point(102, 145)
        Me.lblManualProductKey.Name = "lblManualProductKey"
        Me.lblManualProductKey.Size = New System.Drawing.Size(179, 13)
        Me.lblManualProductKey.TabIndex = 10
        Me.lblManualProductKey.Text = "XXXXX-XXXXX-XXXXX-XXXXX"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.BackColor = System.Drawing.Color.Transparent
        Me.Label1.Location = New System.Drawing.Point(20, 145)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(78, 13)
        Me.Label1.TabIndex = 8
        Me.Label1.Text = "Activation Key:"
        '
        'Label9
        '
        Me.Label9.BackColor = System.Drawing.Color.Transparent
        Me.Label9.Location = New System.Drawing.Point(18, 81)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(286, 29)
        Me.Label9.TabIndex = 7
        Me.Label9.Text = "You will need to provide the following information to create your license file."
        '
        'lnkManual
        '
        Me.lnkManual.AutoSize = True
        Me.lnkManual.BackColor = System.Drawing.Color.Transparent
        Me.lnkManual.Location = New System.Drawing.Point(42, 60)
        Me.lnkManual.Name = "lnkManual"
        Me.lnkManual.Size = New System.Drawing.Size(259, 13)
        Me.lnkManual.TabIndex = 6
        Me.lnkManual.TabStop = True
        Me.lnkManual.Text = "http://www.activation-portal.example/Activation/Manual.aspx"
        '
        'Label8
        '
        Me.Label8.BackColor = System.Drawing.Color.Transparent
        Me.Label8.Location = New System.Drawing.Point(18, 38)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(331, 14)
        Me.Label8.TabIndex = 4
        Me.Label8.Text = "To activate use your web browser to navigate to:"
        '
        'UltraTabPageControl6
        '
        Me.UltraTabPageControl6.Controls.Add(Me.Label6)
        Me.UltraTabPageControl6.Controls.Add(Me.ProgressBar1)
        Me.UltraTabPageControl6.Location = New System.Drawing.Point(-10000, -10000)
        Me.UltraTabPageControl6.Name = "UltraTabPageControl6"
        Me.UltraTabPageControl6.Size = New System.Drawing.Size(359, 324)
        '
        'Label6
        '
        Me.Label6.BackColor = System.Drawing.Color.Transparent
        Me.Label6.Location = New System.Drawing.Point(18, 56)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(314, 32)
        Me.Label6.TabIndex = 5
        Me.Label6.Text = "Contacting CALTATEC to process your activation.  No personal information will be sent" & _
            " to the server."
        '
        'ProgressBar1
        '
        Me.ProgressBar1.Location = New System.Drawing.Point(85, 143)
        Me.ProgressBar1.MarqueeAnimationSpeed = 33
        Me.ProgressBar1.Name = "ProgressBar1"
        Me.ProgressBar1.Size = New System.Drawing.Size(181, 15)
        Me.ProgressBar1.Style = System.Windows.Forms.ProgressBarStyle.Marquee
        Me.ProgressBar1.TabIndex = 4
        '
        'UltraTabPageControl4
        '
        Me.UltraTabPageControl4.Controls.Add(Me.lblStatus)
        Me.UltraTabPageControl4.Location = New System.Drawing.Point(-10000, -10000)
        Me.UltraTabPageControl4.Name = "UltraTabPageControl4"
        Me.UltraTabPageControl4.Size = New System.Drawing.Size(359, 324)
        '
        'lblStatus
        '
        Me.lblStatus.BackColor = System.Drawing.Color.Transparent
        Me.lblStatus.Location = New System.Drawing.Point(18, 50)
        Me.lblStatus.Name = "lblStatus"
        Me.lblStatus.Size = New System.Drawing.Size(329, 222)
        Me.lblStatus.TabIndex = 4
        Me.lblStatus.Text = "Status"
        '
        'tbc
        '
        Appearance21.BackColor = System.Drawing.Color.White
        Appearance21.BackColor2 = AppStyle.BackgroundColor
        Appearance21.BackGradientStyle = Infragistics.Win.GradientStyle.ForwardDiagonal
        Me.tbc.ClientAreaAppearance = Appearance21
        Me.tbc.Controls.Add(Me.UltraTabSharedControlsPage1)
        Me.tbc.Controls.Add(Me.UltraTabPageControl1)
        Me.tbc.Controls.Add(Me.UltraTabPageControl2)
        Me.tbc.Controls.Add(Me.UltraTabPageControl4)
        Me.tbc.Controls.Add(Me.UltraTabPageControl5)
        Me.tbc.Controls.Add(Me.UltraTabPageControl6)
        Me.tbc.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tbc.Location = New System.Drawing.Point(0, 0)
        Me.tbc.Name = "tbc"
        Me.tbc.SharedControls.AddRange(New System.Windows.Forms.Control() {Me.Button3, Me.Button2, Me.Button1, Me.lblTitle})
        Me.tbc.SharedControlsPage = Me.UltraTabSharedControlsPage1
        Me.tbc.Size = New System.Drawing.Size(359, 324)
        Me.tbc.Style = Infragistics.Win.UltraWinTabControl.UltraTabControlStyle.Wizard
        Me.tbc.TabIndex = 0
        UltraTab6.Key = "Start"
        UltraTab6.TabPage = Me.UltraTabPageControl1
        UltraTab6.Text = "tab1"
        UltraTab7.Key = "ActivationOptions"
        UltraTab7.TabPage = Me.UltraTabPageControl2
        UltraTab7.Text = "tab2"
        UltraTab8.Key = "PasteResponse"
        UltraTab8.TabPage = Me.UltraTabPageControl5
        UltraTab8.Text = "tab5"
        UltraTab9.Key = "Processing"
        UltraTab9.TabPage = Me.UltraTabPageControl6
        UltraTab9.Text = "tab6"
        UltraTab10.Key = "Status"
        UltraTab10.TabPage = Me.UltraTabPageControl4
        UltraTab10.Text = "tab4"
        Me.tbc.Tabs.AddRange(New Infragistics.Win.UltraWinTabControl.UltraTab() {UltraTab6, UltraTab7, UltraTab8, UltraTab9, UltraTab10})
        '
        'UltraTabSharedControlsPage1
        '
        Me.UltraTabSharedControlsPage1.Controls.Add(Me.Button3)
        Me.UltraTabSharedControlsPage1.Controls.Add(Me.Button2)
        Me.UltraTabSharedControlsPage1.Controls.Add(Me.Button1)
        Me.UltraTabSharedControlsPage1.Controls.Add(Me.lblTitle)
        Me.UltraTabSharedControlsPage1.Location = New System.Drawing.Point(-10000, -10000)
        Me.UltraTabSharedControlsPage1.Name = "UltraTabSharedControlsPage1"
        Me.UltraTabSharedControlsPage1.Size = New System.Drawing.Size(359, 324)
        '
        'ActivationWizard
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.Font = AppStyle.NormalFont
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(359, 324)
        Me.Controls.Add(Me.tbc)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Name = "ActivationWizard"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Product Activation"
        Me.UltraTabPageControl1.ResumeLayout(False)
        Me.UltraTabPageControl1.PerformLayout()
        Me.UltraTabPageControl2.ResumeLayout(False)
        Me.UltraTabPageControl2.PerformLayout()
        Me.UltraTabPageControl5.ResumeLayout(False)
        Me.UltraTabPageControl5.PerformLayout()
        Me.UltraTabPageControl6.ResumeLayout(False)
        Me.UltraTabPageControl4.ResumeLayout(False)
        CType(Me.tbc, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tbc.ResumeLayout(False)
        Me.UltraTabSharedControlsPage1.ResumeLayout(False)
        Me.UltraTabSharedControlsPage1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents tbc As Infragistics.Win.UltraWinTabControl.UltraTabControl
    Friend WithEvents UltraTabSharedControlsPage1 As Infragistics.Win.UltraWinTabControl.UltraTabSharedControlsPage
    Friend WithEvents UltraTabPageControl1 As Infragistics.Win.UltraWinTabControl.UltraTabPageControl
    Friend WithEvents UltraTabPageControl2 As Infragistics.Win.UltraWinTabControl.UltraTabPageControl
    Friend WithEvents Button3 As System.Windows.Forms.Button
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents lblTitle As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents optManual As System.Windows.Forms.RadioButton
    Friend WithEvents optOnline As System.Windows.Forms.RadioButton
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents txtActivationKey As CALTATEC.OBTELIN.ActivationKeyTextBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents lblStart As System.Windows.Forms.LinkLabel
    Friend WithEvents UltraTabPageControl4 As Infragistics.Win.UltraWinTabControl.UltraTabPageControl
    Friend WithEvents lblStatus As System.Windows.Forms.Label
    Friend WithEvents UltraTabPageControl5 As Infragistics.Win.UltraWinTabControl.UltraTabPageControl
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents UltraTabPageControl6 As Infragistics.Win.UltraWinTabControl.UltraTabPageControl
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents ProgressBar1 As System.Windows.Forms.ProgressBar
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents lnkManual As System.Windows.Forms.LinkLabel
    Friend WithEvents lblManualSystemKey As System.Windows.Forms.Label
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents lblManualProductKey As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents cmdBrowseLicenseFile As System.Windows.Forms.Button
    Friend WithEvents txtLicenseFile As System.Windows.Forms.TextBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents lnkReset As System.Windows.Forms.LinkLabel
    Friend WithEvents lblManualCompanyName As System.Windows.Forms.Label
    Friend WithEvents Label11 As System.Windows.Forms.Label

End Class
