<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class HomeView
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
        Me.lblCompany = New System.Windows.Forms.Label()
        Me.FlowPanel1 = New System.Windows.Forms.FlowLayoutPanel()
        Me.FlowPanel2 = New System.Windows.Forms.FlowLayoutPanel()
        Me.FlowPanel3 = New System.Windows.Forms.FlowLayoutPanel()
        Me.FlowPanel0 = New System.Windows.Forms.FlowLayoutPanel()
        Me.FlowPanel0.SuspendLayout()
        Me.SuspendLayout()
        '
        'lblCompany
        '
        Me.lblCompany.BackColor = System.Drawing.Color.White
        Me.lblCompany.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblCompany.Font = AppStyle.LargerFont
        Me.lblCompany.Location = New System.Drawing.Point(8, 8)
        Me.lblCompany.Name = "lblCompany"
        Me.lblCompany.Size = New System.Drawing.Size(792, 39)
        Me.lblCompany.TabIndex = 9
        Me.lblCompany.Text = "Company Name"
        Me.lblCompany.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        Me.lblCompany.UseMnemonic = False
        '
        'FlowPanel1
        '
        Me.FlowPanel1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.FlowPanel1.AutoScroll = True
        Me.FlowPanel1.AutoSize = True
        Me.FlowPanel1.BackColor = System.Drawing.Color.White
        Me.FlowPanel1.FlowDirection = System.Windows.Forms.FlowDirection.TopDown
        Me.FlowPanel1.Location = New System.Drawing.Point(13, 3)
        Me.FlowPanel1.Name = "FlowPanel1"
        Me.FlowPanel1.Padding = New System.Windows.Forms.Padding(0, 0, 10, 10)
        Me.FlowPanel1.Size = New System.Drawing.Size(10, 10)
        Me.FlowPanel1.TabIndex = 10
        Me.FlowPanel1.WrapContents = False
        '
        'FlowPanel2
        '
        Me.FlowPanel2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.FlowPanel2.AutoScroll = True
        Me.FlowPanel2.AutoSize = True
        Me.FlowPanel2.BackColor = System.Drawing.Color.White
        Me.FlowPanel2.FlowDirection = System.Windows.Forms.FlowDirection.TopDown
        Me.FlowPanel2.Location = New System.Drawing.Point(29, 3)
        Me.FlowPanel2.Name = "FlowPanel2"
        Me.FlowPanel2.Padding = New System.Windows.Forms.Padding(0, 0, 10, 10)
        Me.FlowPanel2.Size = New System.Drawing.Size(10, 10)
        Me.FlowPanel2.TabIndex = 11
        Me.FlowPanel2.WrapContents = False
        '
        'FlowPanel3
        '
        Me.FlowPanel3.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.FlowPanel3.AutoScroll = True
        Me.FlowPanel3.AutoSize = True
        Me.FlowPanel3.BackColor = System.Drawing.Color.White
        Me.FlowPanel3.FlowDirection = System.Windows.Forms.FlowDirection.TopDown
        Me.FlowPanel3.Location = New System.Drawing.Point(45, 3)
        Me.FlowPanel3.Name = "FlowPanel3"
        Me.FlowPanel3.Padding = New System.Windows.Forms.Padding(0, 0, 10, 10)
        Me.FlowPanel3.Size = New System.Drawing.Size(10, 10)
        Me.FlowPanel3.TabIndex = 12
        Me.FlowPanel3.WrapContents = False
        '
        'FlowPanel0
        '
        Me.FlowPanel0.AutoScroll = True
        Me.FlowPanel0.BackColor = System.Drawing.Color.White
        Me.FlowPanel0.Controls.Add(Me.FlowPanel1)
        Me.FlowPanel0.Controls.Add(Me.FlowPanel2)
        Me.FlowPanel0.Controls.Add(Me.FlowPanel3)
        Me.FlowPanel0.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FlowPanel0.Location = New System.Drawing.Point(8, 47)
        Me.FlowPanel0.Name = "FlowPanel0"
        Me.FlowPanel0.Padding = New System.Windows.Forms.Padding(10, 0, 10, 0)
        Me.FlowPanel0.Size = New System.Drawing.Size(792, 481)
        Me.FlowPanel0.TabIndex = 13
        Me.FlowPanel0.WrapContents = False
        '
        'HomeView
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.Font = AppStyle.NormalFont
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(808, 536)
        Me.Controls.Add(Me.FlowPanel0)
        Me.Controls.Add(Me.lblCompany)
        Me.Name = "HomeView"
        Me.Padding = New System.Windows.Forms.Padding(8)
        Me.Text = "Start Page"
        Me.FlowPanel0.ResumeLayout(False)
        Me.FlowPanel0.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents lblCompany As System.Windows.Forms.Label
    Friend WithEvents FlowPanel1 As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents FlowPanel2 As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents FlowPanel3 As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents FlowPanel0 As System.Windows.Forms.FlowLayoutPanel
End Class
