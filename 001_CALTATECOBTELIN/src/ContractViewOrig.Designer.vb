<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ContractViewOrig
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
        Me.tvJobs = New System.Windows.Forms.TreeView()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.chkInactive = New System.Windows.Forms.CheckBox()
        Me.chkExclude = New System.Windows.Forms.CheckBox()
        Me.gbDetail = New System.Windows.Forms.GroupBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.txtCeiling = New System.Windows.Forms.TextBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.txtJobNumber = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.txtFunded = New System.Windows.Forms.TextBox()
        Me.txtContractDescription = New System.Windows.Forms.TextBox()
        Me.txtContractNumber = New System.Windows.Forms.TextBox()
        Me.dtInceptionDate = New System.Windows.Forms.DateTimePicker()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.pnlContractType = New System.Windows.Forms.Panel()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.cmbContractType = New System.Windows.Forms.ComboBox()
        Me.lblJob = New System.Windows.Forms.Label()
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.gbDetail.SuspendLayout()
        Me.pnlContractType.SuspendLayout()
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
        Me.SplitContainer1.Panel1.Controls.Add(Me.tvJobs)
        Me.SplitContainer1.Panel1.Controls.Add(Me.Label5)
        Me.SplitContainer1.Panel1.Controls.Add(Me.Panel1)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.chkExclude)
        Me.SplitContainer1.Panel2.Controls.Add(Me.gbDetail)
        Me.SplitContainer1.Panel2.Controls.Add(Me.pnlContractType)
        Me.SplitContainer1.Panel2.Controls.Add(Me.lblJob)
        Me.SplitContainer1.Size = New System.Drawing.Size(1059, 616)
        Me.SplitContainer1.SplitterDistance = 350
        Me.SplitContainer1.TabIndex = 0
        '
        'tvJobs
        '
        Me.tvJobs.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tvJobs.Location = New System.Drawing.Point(0, 25)
        Me.tvJobs.Name = "tvJobs"
        Me.tvJobs.Size = New System.Drawing.Size(350, 556)
        Me.tvJobs.TabIndex = 0
        '
        'Label5
        '
        Me.Label5.AutoEllipsis = True
        Me.Label5.Dock = System.Windows.Forms.DockStyle.Top
        Me.Label5.Font = AppStyle.BoldFont
        Me.Label5.Location = New System.Drawing.Point(0, 0)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(350, 25)
        Me.Label5.TabIndex = 2
        Me.Label5.Text = "Customers/Jobs"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.chkInactive)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel1.Location = New System.Drawing.Point(0, 581)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(350, 35)
        Me.Panel1.TabIndex = 1
        '
        'chkInactive
        '
        Me.chkInactive.AutoSize = True
        Me.chkInactive.Location = New System.Drawing.Point(12, 6)
        Me.chkInactive.Name = "chkInactive"
        Me.chkInactive.Size = New System.Drawing.Size(146, 17)
        Me.chkInactive.TabIndex = 0
        Me.chkInactive.Text = "Show Inactive Customers"
        Me.chkInactive.UseVisualStyleBackColor = True
        '
        'chkExclude
        '
        Me.chkExclude.AutoSize = True
        Me.chkExclude.Location = New System.Drawing.Point(34, 366)
        Me.chkExclude.Name = "chkExclude"
        Me.chkExclude.Size = New System.Drawing.Size(236, 17)
        Me.chkExclude.TabIndex = 0
        Me.chkExclude.Text = "Exclude this customer/job from OBTELIN reports."
        Me.chkExclude.UseVisualStyleBackColor = True
        '
        'gbDetail
        '
        Me.gbDetail.Controls.Add(Me.Label8)
        Me.gbDetail.Controls.Add(Me.txtCeiling)
        Me.gbDetail.Controls.Add(Me.Label7)
        Me.gbDetail.Controls.Add(Me.Label3)
        Me.gbDetail.Controls.Add(Me.txtJobNumber)
        Me.gbDetail.Controls.Add(Me.Label4)
        Me.gbDetail.Controls.Add(Me.txtFunded)
        Me.gbDetail.Controls.Add(Me.txtContractDescription)
        Me.gbDetail.Controls.Add(Me.txtContractNumber)
        Me.gbDetail.Controls.Add(Me.dtInceptionDate)
        Me.gbDetail.Controls.Add(Me.Label6)
        Me.gbDetail.Controls.Add(Me.Label2)
        Me.gbDetail.Location = New System.Drawing.Point(34, 123)
        Me.gbDetail.Name = "gbDetail"
        Me.gbDetail.Size = New System.Drawing.Size(360, 220)
        Me.gbDetail.TabIndex = 15
        Me.gbDetail.TabStop = False
        Me.gbDetail.Text = "Contract Information"
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(5, 135)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(80, 13)
        Me.Label8.TabIndex = 13
        Me.Label8.Text = "Contract Value:"
        '
        'txtCeiling
        '
        Me.txtCeiling.Location = New System.Drawing.Point(107, 135)
        Me.txtCeiling.Name = "txtCeiling"
        Me.txtCeiling.Size = New System.Drawing.Size(207, 20)
        Me.txtCeiling.TabIndex = 14
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(5, 107)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(85, 13)
        Me.Label7.TabIndex = 11
        Me.Label7.Text = "Funded Amount:"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(6, 23)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(90, 13)
        Me.Label3.TabIndex = 3
        Me.Label3.Text = "Contract Number:"
        '
        'txtJobNumber
        '
        Me.txtJobNumber.Location = New System.Drawing.Point(107, 51)
        Me.txtJobNumber.Name = "txtJobNumber"
        Me.txtJobNumber.Size = New System.Drawing.Size(207, 20)
        Me.txtJobNumber.TabIndex = 6
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(6, 51)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(67, 13)
        Me.Label4.TabIndex = 4
        Me.Label4.Text = "Job Number:"
        '
        'txtFunded
        '
        Me.txtFunded.Location = New System.Drawing.Point(107, 107)
        Me.txtFunded.Name = "txtFunded"
        Me.txtFunded.Size = New System.Drawing.Size(207, 20)
        Me.txtFunded.TabIndex = 12
        '
        'txtContractDescription
        '
        Me.txtContractDescription.Location = New System.Drawing.Point(107, 163)
        Me.txtContractDescription.Multiline = True
        Me.txtContractDescription.Name = "txtContractDescription"
        Me.txtContractDescription.Size = New System.Drawing.Size(207, 40)
        Me.txtContractDescription.TabIndex = 7
        '
        'txtContractNumber
        '
        Me.txtContractNumber.Location = New System.Drawing.Point(107, 23)
        Me.txtContractNumber.Name = "txtContractNumber"
        Me.txtContractNumber.Size = New System.Drawing.Size(207, 20)
        Me.txtContractNumber.TabIndex = 5
        '
        'dtInceptionDate
        '
        Me.dtInceptionDate.CalendarTitleBackColor = AppStyle.BackgroundColor
        Me.dtInceptionDate.CalendarTitleForeColor = System.Drawing.Color.Black
        Me.dtInceptionDate.CustomFormat = "MM/dd/yyyy"
        Me.dtInceptionDate.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.dtInceptionDate.Location = New System.Drawing.Point(107, 79)
        Me.dtInceptionDate.Name = "dtInceptionDate"
        Me.dtInceptionDate.Size = New System.Drawing.Size(207, 20)
        Me.dtInceptionDate.TabIndex = 10
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(6, 79)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(80, 13)
        Me.Label6.TabIndex = 8
        Me.Label6.Text = "Inception Date:"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(6, 163)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(63, 13)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "Description:"
        '
        'pnlContractType
        '
        Me.pnlContractType.Controls.Add(Me.Label1)
        Me.pnlContractType.Controls.Add(Me.cmbContractType)
        Me.pnlContractType.Location = New System.Drawing.Point(34, 53)
        Me.pnlContractType.Name = "pnlContractType"
        Me.pnlContractType.Size = New System.Drawing.Size(349, 52)
        Me.pnlContractType.TabIndex = 14
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(3, 14)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(77, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Contract Type:"
        '
        'cmbContractType
        '
        Me.cmbContractType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbContractType.FormattingEnabled = True
        Me.cmbContractType.Location = New System.Drawing.Point(104, 11)
        Me.cmbContractType.Name = "cmbContractType"
        Me.cmbContractType.Size = New System.Drawing.Size(207, 21)
        Me.cmbContractType.TabIndex = 1
        '
        'lblJob
        '
        Me.lblJob.AutoSize = True
        Me.lblJob.Location = New System.Drawing.Point(31, 23)
        Me.lblJob.Name = "lblJob"
        Me.lblJob.Size = New System.Drawing.Size(57, 13)
        Me.lblJob.TabIndex = 8
        Me.lblJob.Text = "[Customer]"
        '
        'ContractViewOrig
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.Font = AppStyle.NormalFont
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(1059, 616)
        Me.Controls.Add(Me.SplitContainer1)
        Me.Name = "ContractViewOrig"
        Me.Text = "ContractView"
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        Me.SplitContainer1.Panel2.PerformLayout()
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.gbDetail.ResumeLayout(False)
        Me.gbDetail.PerformLayout()
        Me.pnlContractType.ResumeLayout(False)
        Me.pnlContractType.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Friend WithEvents tvJobs As System.Windows.Forms.TreeView
    Friend WithEvents lblJob As System.Windows.Forms.Label
    Friend WithEvents txtContractDescription As System.Windows.Forms.TextBox
    Friend WithEvents txtJobNumber As System.Windows.Forms.TextBox
    Friend WithEvents txtContractNumber As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents cmbContractType As System.Windows.Forms.ComboBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents chkInactive As System.Windows.Forms.CheckBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents dtInceptionDate As System.Windows.Forms.DateTimePicker
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents txtFunded As System.Windows.Forms.TextBox
    Friend WithEvents pnlContractType As System.Windows.Forms.Panel
    Friend WithEvents gbDetail As System.Windows.Forms.GroupBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents txtCeiling As System.Windows.Forms.TextBox
    Friend WithEvents chkExclude As System.Windows.Forms.CheckBox
End Class
