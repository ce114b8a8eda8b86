<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class AboutDialog
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.cmdOK = New System.Windows.Forms.Button()
        Me.lblVersion = New System.Windows.Forms.Label()
        Me.lblCopyright = New System.Windows.Forms.Label()
        Me.lnkWebSite = New System.Windows.Forms.LinkLabel()
        Me.lblDescription = New System.Windows.Forms.Label()
        Me.lblTrial = New System.Windows.Forms.Label()
        Me.lblActivationKey = New System.Windows.Forms.Label()
        Me.lblExpiration = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.lblLicensedTo = New System.Windows.Forms.Label()
        Me.lblLicensee = New System.Windows.Forms.Label()
        Me.lnkLicense = New System.Windows.Forms.LinkLabel()
        Me.SuspendLayout()
        '
        'cmdOK
        '
        Me.cmdOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdOK.Location = New System.Drawing.Point(560, 235)
        Me.cmdOK.Margin = New System.Windows.Forms.Padding(5, 5, 5, 5)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(114, 36)
        Me.cmdOK.TabIndex = 1
        Me.cmdOK.Text = "&OK"
        Me.cmdOK.UseVisualStyleBackColor = True
        '
        'lblVersion
        '
        Me.lblVersion.AutoSize = True
        Me.lblVersion.BackColor = System.Drawing.Color.Transparent
        Me.lblVersion.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblVersion.Location = New System.Drawing.Point(354, 56)
        Me.lblVersion.Margin = New System.Windows.Forms.Padding(5, 0, 5, 0)
        Me.lblVersion.Name = "lblVersion"
        Me.lblVersion.Size = New System.Drawing.Size(66, 20)
        Me.lblVersion.TabIndex = 2
        Me.lblVersion.Text = "2.0.25.0"
        '
        'lblCopyright
        '
        Me.lblCopyright.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblCopyright.AutoSize = True
        Me.lblCopyright.BackColor = System.Drawing.Color.Transparent
        Me.lblCopyright.Location = New System.Drawing.Point(6, 242)
        Me.lblCopyright.Margin = New System.Windows.Forms.Padding(5, 0, 5, 0)
        Me.lblCopyright.Name = "lblCopyright"
        Me.lblCopyright.Size = New System.Drawing.Size(297, 17)
        Me.lblCopyright.TabIndex = 3
        Me.lblCopyright.Text = "© 2015 OBTELIN Systems Inc.  All rights reserved."
        '
        'lnkWebSite
        '
        Me.lnkWebSite.AutoSize = True
        Me.lnkWebSite.BackColor = System.Drawing.Color.Transparent
        Me.lnkWebSite.Location = New System.Drawing.Point(6, 155)
        Me.lnkWebSite.Margin = New System.Windows.Forms.Padding(5, 0, 5, 0)
        Me.lnkWebSite.Name = "lnkWebSite"
        Me.lnkWebSite.Size = New System.Drawing.Size(142, 17)
        Me.lnkWebSite.TabIndex = 4
        Me.lnkWebSite.TabStop = True
        Me.lnkWebSite.Text = "www.icatsystems.example"
        '
        'lblDescription
        '
        Me.lblDescription.AutoSize = True
        Me.lblDescription.BackColor = System.Drawing.Color.Transparent
        Me.lblDescription.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDescription.Location = New System.Drawing.Point(215, 14)
        Me.lblDescription.Margin = New System.Windows.Forms.Padding(5, 0, 5, 0)
        Me.lblDescription.Name = "lblDescription"
        Me.lblDescription.Size = New System.Drawing.Size(194, 20)
        Me.lblDescription.TabIndex = 5
        Me.lblDescription.Text = "OBTELIN 2.0 Advanced Edition"
        '
        'lblTrial
        '
        Me.lblTrial.BackColor = System.Drawing.Color.Red
        Me.lblTrial.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTrial.ForeColor = System.Drawing.Color.White
        Me.lblTrial.Location = New System.Drawing.Point(16, 189)
        Me.lblTrial.Margin = New System.Windows.Forms.Padding(5, 0, 5, 0)
        Me.lblTrial.Name = "lblTrial"
        Me.lblTrial.Size = New System.Drawing.Size(151, 42)
        Me.lblTrial.TabIndex = 6
        Me.lblTrial.Text = "Trial Version"
        Me.lblTrial.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.lblTrial.Visible = False
        '
        'lblActivationKey
        '
        Me.lblActivationKey.AutoSize = True
        Me.lblActivationKey.BackColor = System.Drawing.Color.Transparent
        Me.lblActivationKey.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblActivationKey.Location = New System.Drawing.Point(354, 91)
        Me.lblActivationKey.Margin = New System.Windows.Forms.Padding(5, 0, 5, 0)
        Me.lblActivationKey.Name = "lblActivationKey"
        Me.lblActivationKey.Size = New System.Drawing.Size(227, 20)
        Me.lblActivationKey.TabIndex = 7
        Me.lblActivationKey.Text = "XXXXX-XXXXX-XXXXX-XXXXX"
        '
        'lblExpiration
        '
        Me.lblExpiration.AutoSize = True
        Me.lblExpiration.BackColor = System.Drawing.Color.Transparent
        Me.lblExpiration.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblExpiration.Location = New System.Drawing.Point(354, 124)
        Me.lblExpiration.Margin = New System.Windows.Forms.Padding(5, 0, 5, 0)
        Me.lblExpiration.Name = "lblExpiration"
        Me.lblExpiration.Size = New System.Drawing.Size(95, 20)
        Me.lblExpiration.TabIndex = 8
        Me.lblExpiration.Text = "12/31/2010"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.BackColor = System.Drawing.Color.Transparent
        Me.Label1.Location = New System.Drawing.Point(215, 56)
        Me.Label1.Margin = New System.Windows.Forms.Padding(5, 0, 5, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(113, 17)
        Me.Label1.TabIndex = 9
        Me.Label1.Text = "Product Version:"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.BackColor = System.Drawing.Color.Transparent
        Me.Label2.Location = New System.Drawing.Point(215, 91)
        Me.Label2.Margin = New System.Windows.Forms.Padding(5, 0, 5, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(101, 17)
        Me.Label2.TabIndex = 10
        Me.Label2.Text = "Activation Key:"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.BackColor = System.Drawing.Color.Transparent
        Me.Label3.Location = New System.Drawing.Point(215, 124)
        Me.Label3.Margin = New System.Windows.Forms.Padding(5, 0, 5, 0)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(111, 17)
        Me.Label3.TabIndex = 11
        Me.Label3.Text = "License Expires:"
        '
        'lblLicensedTo
        '
        Me.lblLicensedTo.AutoSize = True
        Me.lblLicensedTo.BackColor = System.Drawing.Color.Transparent
        Me.lblLicensedTo.Location = New System.Drawing.Point(215, 156)
        Me.lblLicensedTo.Margin = New System.Windows.Forms.Padding(5, 0, 5, 0)
        Me.lblLicensedTo.Name = "lblLicensedTo"
        Me.lblLicensedTo.Size = New System.Drawing.Size(90, 17)
        Me.lblLicensedTo.TabIndex = 13
        Me.lblLicensedTo.Text = "Licensed To:"
        '
        'lblLicensee
        '
        Me.lblLicensee.AutoEllipsis = True
        Me.lblLicensee.BackColor = System.Drawing.Color.Transparent
        Me.lblLicensee.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblLicensee.Location = New System.Drawing.Point(354, 156)
        Me.lblLicensee.Margin = New System.Windows.Forms.Padding(5, 0, 5, 0)
        Me.lblLicensee.Name = "lblLicensee"
        Me.lblLicensee.Size = New System.Drawing.Size(324, 20)
        Me.lblLicensee.TabIndex = 12
        Me.lblLicensee.Text = "asdlkj asdlfkj asdlfk jasdfoy asdlfkjha sdflkah sdfasdf"
        Me.lblLicensee.UseMnemonic = False
        '
        'lnkLicense
        '
        Me.lnkLicense.AutoSize = True
        Me.lnkLicense.BackColor = System.Drawing.Color.Transparent
        Me.lnkLicense.Location = New System.Drawing.Point(354, 189)
        Me.lnkLicense.Margin = New System.Windows.Forms.Padding(5, 0, 5, 0)
        Me.lnkLicense.Name = "lnkLicense"
        Me.lnkLicense.Size = New System.Drawing.Size(101, 17)
        Me.lnkLicense.TabIndex = 14
        Me.lnkLicense.TabStop = True
        Me.lnkLicense.Text = "License Terms"
        '
        'AboutDialog
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(120.0!, 120.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(690, 288)
        Me.Controls.Add(Me.lnkLicense)
        Me.Controls.Add(Me.lblLicensedTo)
        Me.Controls.Add(Me.lblLicensee)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.lblExpiration)
        Me.Controls.Add(Me.lblActivationKey)
        Me.Controls.Add(Me.lblTrial)
        Me.Controls.Add(Me.lblDescription)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.lnkWebSite)
        Me.Controls.Add(Me.lblVersion)
        Me.Controls.Add(Me.lblCopyright)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Margin = New System.Windows.Forms.Padding(5, 5, 5, 5)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "AboutDialog"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "About OBTELIN"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents lblVersion As System.Windows.Forms.Label
    Friend WithEvents lblCopyright As System.Windows.Forms.Label
    Friend WithEvents lnkWebSite As System.Windows.Forms.LinkLabel
    Friend WithEvents lblDescription As System.Windows.Forms.Label
    Friend WithEvents lblTrial As System.Windows.Forms.Label
    Friend WithEvents lblActivationKey As System.Windows.Forms.Label
    Friend WithEvents lblExpiration As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents lblLicensedTo As System.Windows.Forms.Label
    Friend WithEvents lblLicensee As System.Windows.Forms.Label
    Friend WithEvents lnkLicense As System.Windows.Forms.LinkLabel
End Class
