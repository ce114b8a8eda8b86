<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ConnectionTimeoutDialog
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
        Me.Label5 = New System.Windows.Forms.Label()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.cmdExitOBTELIN = New System.Windows.Forms.Button()
        Me.cmdTryAgain = New System.Windows.Forms.Button()
        Me.cmdSystemCheck = New System.Windows.Forms.Button()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.BackColor = System.Drawing.Color.Transparent
        Me.Label5.Font = AppStyle.BoldFont
        Me.Label5.Location = New System.Drawing.Point(75, 33)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(200, 13)
        Me.Label5.TabIndex = 7
        Me.Label5.Text = "Unable to Connect to QuickBooks"
        '
        'PictureBox1
        '
        Me.PictureBox1.BackColor = System.Drawing.Color.Transparent
        Me.PictureBox1.Image = My.Resources.Resources.information_48
        Me.PictureBox1.Location = New System.Drawing.Point(21, 12)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(48, 48)
        Me.PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.PictureBox1.TabIndex = 6
        Me.PictureBox1.TabStop = False
        '
        'Label4
        '
        Me.Label4.BackColor = System.Drawing.Color.Transparent
        Me.Label4.Location = New System.Drawing.Point(18, 128)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(321, 28)
        Me.Label4.TabIndex = 5
        Me.Label4.Text = "If you are still unable to connect, run the OBTELIN system check to diagnose the pro" & _
            "blem."
        '
        'Label3
        '
        Me.Label3.BackColor = System.Drawing.Color.Transparent
        Me.Label3.Location = New System.Drawing.Point(18, 89)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(321, 30)
        Me.Label3.TabIndex = 4
        Me.Label3.Text = "Make sure QuickBooks is running and that OBTELIN has been granted access to the open" & _
            " company file.  Then click ""Try Again"""
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.BackColor = System.Drawing.Color.Transparent
        Me.Label2.Location = New System.Drawing.Point(18, 67)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(266, 13)
        Me.Label2.TabIndex = 3
        Me.Label2.Text = "It's taking a long time to get connected to QuickBooks."
        '
        'cmdExitOBTELIN
        '
        Me.cmdExitOBTELIN.Location = New System.Drawing.Point(270, 180)
        Me.cmdExitOBTELIN.Name = "cmdExitOBTELIN"
        Me.cmdExitOBTELIN.Size = New System.Drawing.Size(69, 23)
        Me.cmdExitOBTELIN.TabIndex = 2
        Me.cmdExitOBTELIN.Text = "Exit OBTELIN"
        Me.cmdExitOBTELIN.UseVisualStyleBackColor = True
        '
        'cmdTryAgain
        '
        Me.cmdTryAgain.Location = New System.Drawing.Point(21, 180)
        Me.cmdTryAgain.Name = "cmdTryAgain"
        Me.cmdTryAgain.Size = New System.Drawing.Size(77, 23)
        Me.cmdTryAgain.TabIndex = 0
        Me.cmdTryAgain.Text = "Try Again"
        Me.cmdTryAgain.UseVisualStyleBackColor = True
        '
        'cmdSystemCheck
        '
        Me.cmdSystemCheck.Location = New System.Drawing.Point(104, 180)
        Me.cmdSystemCheck.Name = "cmdSystemCheck"
        Me.cmdSystemCheck.Size = New System.Drawing.Size(159, 23)
        Me.cmdSystemCheck.TabIndex = 1
        Me.cmdSystemCheck.Text = "Run the OBTELIN System Check"
        Me.cmdSystemCheck.UseVisualStyleBackColor = True
        '
        'ConnectionTimeoutDialog
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.Font = AppStyle.NormalFont
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(368, 224)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.PictureBox1)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.cmdSystemCheck)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.cmdTryAgain)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.cmdExitOBTELIN)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Name = "ConnectionTimeoutDialog"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Connection Timeout"
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents cmdExitOBTELIN As System.Windows.Forms.Button
    Friend WithEvents cmdTryAgain As System.Windows.Forms.Button
    Friend WithEvents cmdSystemCheck As System.Windows.Forms.Button
End Class
