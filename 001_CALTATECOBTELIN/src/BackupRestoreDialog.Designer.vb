<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class BackupRestoreDialog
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
        Dim Appearance1 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim TabItem1 As Infragistics.Win.UltraWinTabControl.UltraTab = New Infragistics.Win.UltraWinTabControl.UltraTab()
        Dim TabItem2 As Infragistics.Win.UltraWinTabControl.UltraTab = New Infragistics.Win.UltraWinTabControl.UltraTab()
        Dim TabItem3 As Infragistics.Win.UltraWinTabControl.UltraTab = New Infragistics.Win.UltraWinTabControl.UltraTab()
        Dim TabItem4 As Infragistics.Win.UltraWinTabControl.UltraTab = New Infragistics.Win.UltraWinTabControl.UltraTab()
        Me.UltraTabPageControl1 = New Infragistics.Win.UltraWinTabControl.UltraTabPageControl()
        Me.optRestore = New System.Windows.Forms.RadioButton()
        Me.optBackup = New System.Windows.Forms.RadioButton()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.Button3 = New System.Windows.Forms.Button()
        Me.Button2 = New System.Windows.Forms.Button()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.UltraTabPageControl2 = New Infragistics.Win.UltraWinTabControl.UltraTabPageControl()
        Me.cmdBrowse = New System.Windows.Forms.Button()
        Me.txtLocation = New System.Windows.Forms.TextBox()
        Me.msgLocation = New System.Windows.Forms.Label()
        Me.lblLocation = New System.Windows.Forms.Label()
        Me.UltraTabPageControl3 = New Infragistics.Win.UltraWinTabControl.UltraTabPageControl()
        Me.msgFinished = New System.Windows.Forms.Label()
        Me.lblFinished = New System.Windows.Forms.Label()
        Me.UltraTabPageControl4 = New Infragistics.Win.UltraWinTabControl.UltraTabPageControl()
        Me.msgError = New System.Windows.Forms.Label()
        Me.lblError = New System.Windows.Forms.Label()
        Me.tbc = New Infragistics.Win.UltraWinTabControl.UltraTabControl()
        Me.UltraTabSharedControlsPage1 = New Infragistics.Win.UltraWinTabControl.UltraTabSharedControlsPage()
        Me.UltraTabPageControl1.SuspendLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.UltraTabPageControl2.SuspendLayout()
        Me.UltraTabPageControl3.SuspendLayout()
        Me.UltraTabPageControl4.SuspendLayout()
        CType(Me.tbc, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tbc.SuspendLayout()
        Me.UltraTabSharedControlsPage1.SuspendLayout()
        Me.SuspendLayout()
        '
        'UltraTabPageControl1
        '
        Me.UltraTabPageControl1.Controls.Add(Me.optRestore)
        Me.UltraTabPageControl1.Controls.Add(Me.optBackup)
        Me.UltraTabPageControl1.Controls.Add(Me.Label1)
        Me.UltraTabPageControl1.Location = New System.Drawing.Point(-10000, -10000)
        Me.UltraTabPageControl1.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.UltraTabPageControl1.Name = "UltraTabPageControl1"
        Me.UltraTabPageControl1.Size = New System.Drawing.Size(369, 136)
        '
        'optRestore
        '
        Me.optRestore.AutoSize = True
        Me.optRestore.BackColor = System.Drawing.Color.Transparent
        Me.optRestore.Location = New System.Drawing.Point(64, 57)
        Me.optRestore.Name = "optRestore"
        Me.optRestore.Size = New System.Drawing.Size(279, 19)
        Me.optRestore.TabIndex = 6
        Me.optRestore.Text = "Restore your rate model from a previous backup"
        Me.optRestore.UseVisualStyleBackColor = False
        '
        'optBackup
        '
        Me.optBackup.AutoSize = True
        Me.optBackup.BackColor = System.Drawing.Color.Transparent
        Me.optBackup.Checked = True
        Me.optBackup.Location = New System.Drawing.Point(64, 36)
        Me.optBackup.Name = "optBackup"
        Me.optBackup.Size = New System.Drawing.Size(252, 19)
        Me.optBackup.TabIndex = 5
        Me.optBackup.TabStop = True
        Me.optBackup.Text = "Create a backup of your current rate model"
        Me.optBackup.UseVisualStyleBackColor = False
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.BackColor = System.Drawing.Color.Transparent
        Me.Label1.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(53, 10)
        Me.Label1.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(145, 15)
        Me.Label1.TabIndex = 4
        Me.Label1.Text = "What do you want to do?"
        '
        'PictureBox1
        '
        Me.PictureBox1.BackColor = System.Drawing.Color.Transparent
        Me.PictureBox1.Image = Global.CALTATEC.OBTELIN.My.Resources.Resources.data_48
        Me.PictureBox1.InitialImage = Global.CALTATEC.OBTELIN.My.Resources.Resources.data_48
        Me.PictureBox1.Location = New System.Drawing.Point(9, 10)
        Me.PictureBox1.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(48, 51)
        Me.PictureBox1.TabIndex = 5
        Me.PictureBox1.TabStop = False
        '
        'Button3
        '
        Me.Button3.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Button3.Location = New System.Drawing.Point(283, 101)
        Me.Button3.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(75, 23)
        Me.Button3.TabIndex = 2
        Me.Button3.Text = "Button3"
        Me.Button3.UseVisualStyleBackColor = True
        '
        'Button2
        '
        Me.Button2.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Button2.Location = New System.Drawing.Point(204, 101)
        Me.Button2.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(75, 23)
        Me.Button2.TabIndex = 1
        Me.Button2.Text = "Button2"
        Me.Button2.UseVisualStyleBackColor = True
        '
        'Button1
        '
        Me.Button1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Button1.Location = New System.Drawing.Point(125, 101)
        Me.Button1.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(75, 23)
        Me.Button1.TabIndex = 0
        Me.Button1.Text = "Button1"
        Me.Button1.UseVisualStyleBackColor = True
        '
        'UltraTabPageControl2
        '
        Me.UltraTabPageControl2.Controls.Add(Me.cmdBrowse)
        Me.UltraTabPageControl2.Controls.Add(Me.txtLocation)
        Me.UltraTabPageControl2.Controls.Add(Me.msgLocation)
        Me.UltraTabPageControl2.Controls.Add(Me.lblLocation)
        Me.UltraTabPageControl2.Location = New System.Drawing.Point(-10000, -10000)
        Me.UltraTabPageControl2.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.UltraTabPageControl2.Name = "UltraTabPageControl2"
        Me.UltraTabPageControl2.Size = New System.Drawing.Size(369, 136)
        '
        'cmdBrowse
        '
        Me.cmdBrowse.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdBrowse.Location = New System.Drawing.Point(291, 47)
        Me.cmdBrowse.Name = "cmdBrowse"
        Me.cmdBrowse.Size = New System.Drawing.Size(75, 23)
        Me.cmdBrowse.TabIndex = 9
        Me.cmdBrowse.Text = "Browse..."
        Me.cmdBrowse.UseVisualStyleBackColor = True
        '
        'txtLocation
        '
        Me.txtLocation.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtLocation.Location = New System.Drawing.Point(64, 47)
        Me.txtLocation.Name = "txtLocation"
        Me.txtLocation.Size = New System.Drawing.Size(223, 23)
        Me.txtLocation.TabIndex = 8
        '
        'msgLocation
        '
        Me.msgLocation.AutoSize = True
        Me.msgLocation.BackColor = System.Drawing.Color.Transparent
        Me.msgLocation.Location = New System.Drawing.Point(62, 31)
        Me.msgLocation.Name = "msgLocation"
        Me.msgLocation.Size = New System.Drawing.Size(209, 15)
        Me.msgLocation.TabIndex = 7
        Me.msgLocation.Text = "Select the location of your backup file."
        '
        'lblLocation
        '
        Me.lblLocation.AutoSize = True
        Me.lblLocation.BackColor = System.Drawing.Color.Transparent
        Me.lblLocation.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblLocation.Location = New System.Drawing.Point(61, 10)
        Me.lblLocation.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lblLocation.Name = "lblLocation"
        Me.lblLocation.Size = New System.Drawing.Size(76, 15)
        Me.lblLocation.TabIndex = 6
        Me.lblLocation.Text = "File Location"
        '
        'UltraTabPageControl3
        '
        Me.UltraTabPageControl3.Controls.Add(Me.msgFinished)
        Me.UltraTabPageControl3.Controls.Add(Me.lblFinished)
        Me.UltraTabPageControl3.Controls.Add(Me.PictureBox1)
        Me.UltraTabPageControl3.Controls.Add(Me.Button3)
        Me.UltraTabPageControl3.Controls.Add(Me.Button2)
        Me.UltraTabPageControl3.Controls.Add(Me.Button1)
        Me.UltraTabPageControl3.Location = New System.Drawing.Point(0, 0)
        Me.UltraTabPageControl3.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.UltraTabPageControl3.Name = "UltraTabPageControl3"
        Me.UltraTabPageControl3.Size = New System.Drawing.Size(369, 136)
        '
        'msgFinished
        '
        Me.msgFinished.BackColor = System.Drawing.Color.Transparent
        Me.msgFinished.Location = New System.Drawing.Point(54, 30)
        Me.msgFinished.Name = "msgFinished"
        Me.msgFinished.Size = New System.Drawing.Size(285, 47)
        Me.msgFinished.TabIndex = 8
        Me.msgFinished.Text = "Backup finished"
        '
        'lblFinished
        '
        Me.lblFinished.AutoSize = True
        Me.lblFinished.BackColor = System.Drawing.Color.Transparent
        Me.lblFinished.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblFinished.Location = New System.Drawing.Point(53, 10)
        Me.lblFinished.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lblFinished.Name = "lblFinished"
        Me.lblFinished.Size = New System.Drawing.Size(52, 15)
        Me.lblFinished.TabIndex = 7
        Me.lblFinished.Text = "Finished"
        '
        'UltraTabPageControl4
        '
        Me.UltraTabPageControl4.Controls.Add(Me.msgError)
        Me.UltraTabPageControl4.Controls.Add(Me.lblError)
        Me.UltraTabPageControl4.Location = New System.Drawing.Point(-10000, -10000)
        Me.UltraTabPageControl4.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.UltraTabPageControl4.Name = "UltraTabPageControl4"
        Me.UltraTabPageControl4.Size = New System.Drawing.Size(369, 136)
        '
        'msgError
        '
        Me.msgError.BackColor = System.Drawing.Color.Transparent
        Me.msgError.Location = New System.Drawing.Point(54, 31)
        Me.msgError.Name = "msgError"
        Me.msgError.Size = New System.Drawing.Size(285, 47)
        Me.msgError.TabIndex = 10
        '
        'lblError
        '
        Me.lblError.AutoSize = True
        Me.lblError.BackColor = System.Drawing.Color.Transparent
        Me.lblError.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblError.Location = New System.Drawing.Point(53, 11)
        Me.lblError.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lblError.Name = "lblError"
        Me.lblError.Size = New System.Drawing.Size(35, 15)
        Me.lblError.TabIndex = 9
        Me.lblError.Text = "Error"
        '
        'tbc
        '
        Appearance1.BackColor = System.Drawing.SystemColors.Control
        Appearance1.BackGradientStyle = Infragistics.Win.GradientStyle.None
        Me.tbc.Appearance = Appearance1
        Me.tbc.Controls.Add(Me.UltraTabSharedControlsPage1)
        Me.tbc.Controls.Add(Me.UltraTabPageControl1)
        Me.tbc.Controls.Add(Me.UltraTabPageControl2)
        Me.tbc.Controls.Add(Me.UltraTabPageControl3)
        Me.tbc.Controls.Add(Me.UltraTabPageControl4)
        Me.tbc.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tbc.Location = New System.Drawing.Point(0, 0)
        Me.tbc.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.tbc.Name = "tbc"
        Me.tbc.SharedControls.AddRange(New System.Windows.Forms.Control() {Me.PictureBox1, Me.Button3, Me.Button2, Me.Button1})
        Me.tbc.SharedControlsPage = Me.UltraTabSharedControlsPage1
        Me.tbc.Size = New System.Drawing.Size(369, 136)
        Me.tbc.Style = Infragistics.Win.UltraWinTabControl.UltraTabControlStyle.Wizard
        Me.tbc.TabIndex = 0
        TabItem1.Key = "Start"
        TabItem1.TabPage = Me.UltraTabPageControl1
        TabItem1.Text = "Start"
        TabItem2.Key = "Location"
        TabItem2.TabPage = Me.UltraTabPageControl2
        TabItem2.Text = "Location"
        TabItem3.Key = "Finish"
        TabItem3.TabPage = Me.UltraTabPageControl3
        TabItem3.Text = "Finish"
        TabItem4.Key = "Error"
        TabItem4.TabPage = Me.UltraTabPageControl4
        TabItem4.Text = "Error"
        Me.tbc.Tabs.AddRange(New Infragistics.Win.UltraWinTabControl.UltraTab() {TabItem1, TabItem2, TabItem3, TabItem4})
        '
        'UltraTabSharedControlsPage1
        '
        Me.UltraTabSharedControlsPage1.Controls.Add(Me.PictureBox1)
        Me.UltraTabSharedControlsPage1.Controls.Add(Me.Button3)
        Me.UltraTabSharedControlsPage1.Controls.Add(Me.Button2)
        Me.UltraTabSharedControlsPage1.Controls.Add(Me.Button1)
        Me.UltraTabSharedControlsPage1.Location = New System.Drawing.Point(-10000, -10000)
        Me.UltraTabSharedControlsPage1.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.UltraTabSharedControlsPage1.Name = "UltraTabSharedControlsPage1"
        Me.UltraTabSharedControlsPage1.Size = New System.Drawing.Size(369, 136)
        '
        'BackupRestoreDialog
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(369, 136)
        Me.Controls.Add(Me.tbc)
        Me.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "BackupRestoreDialog"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Backup / Restore Rate Model"
        Me.UltraTabPageControl1.ResumeLayout(False)
        Me.UltraTabPageControl1.PerformLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.UltraTabPageControl2.ResumeLayout(False)
        Me.UltraTabPageControl2.PerformLayout()
        Me.UltraTabPageControl3.ResumeLayout(False)
        Me.UltraTabPageControl3.PerformLayout()
        Me.UltraTabPageControl4.ResumeLayout(False)
        Me.UltraTabPageControl4.PerformLayout()
        CType(Me.tbc, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tbc.ResumeLayout(False)
        Me.UltraTabSharedControlsPage1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents tbc As Infragistics.Win.UltraWinTabControl.UltraTabControl
    Friend WithEvents UltraTabSharedControlsPage1 As Infragistics.Win.UltraWinTabControl.UltraTabSharedControlsPage
    Friend WithEvents Button3 As System.Windows.Forms.Button
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents UltraTabPageControl1 As Infragistics.Win.UltraWinTabControl.UltraTabPageControl
    Friend WithEvents UltraTabPageControl2 As Infragistics.Win.UltraWinTabControl.UltraTabPageControl
    Friend WithEvents UltraTabPageControl3 As Infragistics.Win.UltraWinTabControl.UltraTabPageControl
    Friend WithEvents UltraTabPageControl4 As Infragistics.Win.UltraWinTabControl.UltraTabPageControl
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents optBackup As System.Windows.Forms.RadioButton
    Friend WithEvents optRestore As System.Windows.Forms.RadioButton
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents txtLocation As System.Windows.Forms.TextBox
    Friend WithEvents msgLocation As System.Windows.Forms.Label
    Friend WithEvents lblLocation As System.Windows.Forms.Label
    Friend WithEvents cmdBrowse As System.Windows.Forms.Button
    Friend WithEvents msgFinished As System.Windows.Forms.Label
    Friend WithEvents lblFinished As System.Windows.Forms.Label
    Friend WithEvents msgError As System.Windows.Forms.Label
    Friend WithEvents lblError As System.Windows.Forms.Label
End Class
