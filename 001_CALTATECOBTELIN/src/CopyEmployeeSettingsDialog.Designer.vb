<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CopyEmployeeSettingsDialog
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
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.lblSourceName = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.gbSettings = New System.Windows.Forms.GroupBox
        Me.chkPrimaryJob = New System.Windows.Forms.CheckBox
        Me.chkState = New System.Windows.Forms.CheckBox
        Me.chkPayRate = New System.Windows.Forms.CheckBox
        Me.chkSupervisor = New System.Windows.Forms.CheckBox
        Me.chkTitle = New System.Windows.Forms.CheckBox
        Me.lnkSelectAll = New System.Windows.Forms.LinkLabel
        Me.lnkClearAll = New System.Windows.Forms.LinkLabel
        Me.cmdOK = New System.Windows.Forms.Button
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.lv = New System.Windows.Forms.ListView
        Me.gbSettings.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.BackColor = System.Drawing.Color.Transparent
        Me.Label1.Location = New System.Drawing.Point(10, 8)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(320, 15)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Copies employee data from one employee to several others"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.BackColor = System.Drawing.Color.Transparent
        Me.Label2.Location = New System.Drawing.Point(10, 34)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(69, 15)
        Me.Label2.TabIndex = 1
        Me.Label2.Text = "Copy From:"
        '
        'lblSourceName
        '
        Me.lblSourceName.AutoSize = True
        Me.lblSourceName.BackColor = System.Drawing.Color.Transparent
        Me.lblSourceName.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSourceName.Location = New System.Drawing.Point(75, 34)
        Me.lblSourceName.Name = "lblSourceName"
        Me.lblSourceName.Size = New System.Drawing.Size(97, 15)
        Me.lblSourceName.TabIndex = 2
        Me.lblSourceName.Text = "Employee Name"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.BackColor = System.Drawing.Color.Transparent
        Me.Label3.Location = New System.Drawing.Point(10, 140)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(53, 15)
        Me.Label3.TabIndex = 3
        Me.Label3.Text = "Copy To:"
        '
        'gbSettings
        '
        Me.gbSettings.BackColor = System.Drawing.Color.Transparent
        Me.gbSettings.Controls.Add(Me.chkPrimaryJob)
        Me.gbSettings.Controls.Add(Me.chkState)
        Me.gbSettings.Controls.Add(Me.chkPayRate)
        Me.gbSettings.Controls.Add(Me.chkSupervisor)
        Me.gbSettings.Controls.Add(Me.chkTitle)
        Me.gbSettings.Location = New System.Drawing.Point(13, 60)
        Me.gbSettings.Name = "gbSettings"
        Me.gbSettings.Size = New System.Drawing.Size(317, 69)
        Me.gbSettings.TabIndex = 7
        Me.gbSettings.TabStop = False
        Me.gbSettings.Text = "Settings to Copy"
        '
        'chkPrimaryJob
        '
        Me.chkPrimaryJob.AutoSize = True
        Me.chkPrimaryJob.Location = New System.Drawing.Point(201, 19)
        Me.chkPrimaryJob.Name = "chkPrimaryJob"
        Me.chkPrimaryJob.Size = New System.Drawing.Size(88, 19)
        Me.chkPrimaryJob.TabIndex = 4
        Me.chkPrimaryJob.Text = "Primary Job"
        Me.chkPrimaryJob.UseVisualStyleBackColor = True
        '
        'chkState
        '
        Me.chkState.AutoSize = True
        Me.chkState.Location = New System.Drawing.Point(102, 41)
        Me.chkState.Name = "chkState"
        Me.chkState.Size = New System.Drawing.Size(96, 19)
        Me.chkState.TabIndex = 3
        Me.chkState.Text = "State Worked"
        Me.chkState.UseVisualStyleBackColor = True
        '
        'chkPayRate
        '
        Me.chkPayRate.AutoSize = True
        Me.chkPayRate.Location = New System.Drawing.Point(102, 19)
        Me.chkPayRate.Name = "chkPayRate"
        Me.chkPayRate.Size = New System.Drawing.Size(71, 19)
        Me.chkPayRate.TabIndex = 2
        Me.chkPayRate.Text = "Pay Rate"
        Me.chkPayRate.UseVisualStyleBackColor = True
        '
        'chkSupervisor
        '
        Me.chkSupervisor.AutoSize = True
        Me.chkSupervisor.Location = New System.Drawing.Point(12, 41)
        Me.chkSupervisor.Name = "chkSupervisor"
        Me.chkSupervisor.Size = New System.Drawing.Size(81, 19)
        Me.chkSupervisor.TabIndex = 1
        Me.chkSupervisor.Text = "Supervisor"
        Me.chkSupervisor.UseVisualStyleBackColor = True
        '
        'chkTitle
        '
        Me.chkTitle.AutoSize = True
        Me.chkTitle.Location = New System.Drawing.Point(12, 19)
        Me.chkTitle.Name = "chkTitle"
        Me.chkTitle.Size = New System.Drawing.Size(48, 19)
        Me.chkTitle.TabIndex = 0
        Me.chkTitle.Text = "Title"
        Me.chkTitle.UseVisualStyleBackColor = True
        '
        'lnkSelectAll
        '
        Me.lnkSelectAll.AutoSize = True
        Me.lnkSelectAll.BackColor = System.Drawing.Color.Transparent
        Me.lnkSelectAll.Location = New System.Drawing.Point(12, 348)
        Me.lnkSelectAll.Name = "lnkSelectAll"
        Me.lnkSelectAll.Size = New System.Drawing.Size(55, 15)
        Me.lnkSelectAll.TabIndex = 8
        Me.lnkSelectAll.TabStop = True
        Me.lnkSelectAll.Text = "Select All"
        '
        'lnkClearAll
        '
        Me.lnkClearAll.AutoSize = True
        Me.lnkClearAll.BackColor = System.Drawing.Color.Transparent
        Me.lnkClearAll.Location = New System.Drawing.Point(73, 348)
        Me.lnkClearAll.Name = "lnkClearAll"
        Me.lnkClearAll.Size = New System.Drawing.Size(51, 15)
        Me.lnkClearAll.TabIndex = 9
        Me.lnkClearAll.TabStop = True
        Me.lnkClearAll.Text = "Clear All"
        '
        'cmdOK
        '
        Me.cmdOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdOK.Location = New System.Drawing.Point(174, 348)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(75, 23)
        Me.cmdOK.TabIndex = 10
        Me.cmdOK.Text = "&OK"
        Me.cmdOK.UseVisualStyleBackColor = True
        '
        'cmdCancel
        '
        Me.cmdCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdCancel.Location = New System.Drawing.Point(255, 348)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(75, 23)
        Me.cmdCancel.TabIndex = 11
        Me.cmdCancel.Text = "&Cancel"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'lv
        '
        Me.lv.Location = New System.Drawing.Point(13, 156)
        Me.lv.Name = "lv"
        Me.lv.Size = New System.Drawing.Size(317, 157)
        Me.lv.TabIndex = 12
        Me.lv.UseCompatibleStateImageBehavior = False
        Me.lv.View = System.Windows.Forms.View.Details
        '
        'CopyEmployeeSettingsDialog
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(347, 383)
        Me.Controls.Add(Me.lv)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.lnkClearAll)
        Me.Controls.Add(Me.lnkSelectAll)
        Me.Controls.Add(Me.gbSettings)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.lblSourceName)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "CopyEmployeeSettingsDialog"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Copy Employee Settings"
        Me.gbSettings.ResumeLayout(False)
        Me.gbSettings.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents lblSourceName As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents gbSettings As System.Windows.Forms.GroupBox
    Friend WithEvents chkState As System.Windows.Forms.CheckBox
    Friend WithEvents chkPayRate As System.Windows.Forms.CheckBox
    Friend WithEvents chkSupervisor As System.Windows.Forms.CheckBox
    Friend WithEvents chkTitle As System.Windows.Forms.CheckBox
    Friend WithEvents lnkSelectAll As System.Windows.Forms.LinkLabel
    Friend WithEvents lnkClearAll As System.Windows.Forms.LinkLabel
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents lv As System.Windows.Forms.ListView
    Friend WithEvents chkPrimaryJob As System.Windows.Forms.CheckBox
End Class
