<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ScheduleChooserDialog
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
		Me.cmdClose = New System.Windows.Forms.Button()
		Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
		Me.lv = New System.Windows.Forms.ListView()
		Me.fpActions = New System.Windows.Forms.FlowLayoutPanel()
		Me.lnkAdd = New System.Windows.Forms.LinkLabel()
		Me.lnkRemove = New System.Windows.Forms.LinkLabel()
		Me.lnkSettings = New System.Windows.Forms.LinkLabel()
		Me.lblGuidance = New System.Windows.Forms.Label()
		Me.lblDescription = New System.Windows.Forms.Label()
		Me.lblName = New System.Windows.Forms.Label()
		CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.SplitContainer1.Panel1.SuspendLayout()
		Me.SplitContainer1.Panel2.SuspendLayout()
		Me.SplitContainer1.SuspendLayout()
		Me.fpActions.SuspendLayout()
		Me.SuspendLayout()
		'
		'cmdClose
		'
		Me.cmdClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right),System.Windows.Forms.AnchorStyles)
		Me.cmdClose.DialogResult = System.Windows.Forms.DialogResult.Cancel
		Me.cmdClose.Location = New System.Drawing.Point(703, 485)
		Me.cmdClose.Margin = New System.Windows.Forms.Padding(5)
		Me.cmdClose.Name = "cmdClose"
		Me.cmdClose.Size = New System.Drawing.Size(118, 36)
		Me.cmdClose.TabIndex = 0
		Me.cmdClose.Text = "&Close"
		Me.cmdClose.UseVisualStyleBackColor = true
		'
		'SplitContainer1
		'
		Me.SplitContainer1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right,System.Windows.Forms.AnchorStyles)
		Me.SplitContainer1.BackColor = System.Drawing.Color.Transparent
		Me.SplitContainer1.IsSplitterFixed = true
		Me.SplitContainer1.Location = New System.Drawing.Point(19, 19)
		Me.SplitContainer1.Margin = New System.Windows.Forms.Padding(5)
		Me.SplitContainer1.Name = "SplitContainer1"
		'
		'SplitContainer1.Panel1
		'
		Me.SplitContainer1.Panel1.Controls.Add(Me.lv)
		'
		'SplitContainer1.Panel2
		'
		Me.SplitContainer1.Panel2.Controls.Add(Me.fpActions)
		Me.SplitContainer1.Panel2.Controls.Add(Me.lblGuidance)
		Me.SplitContainer1.Panel2.Controls.Add(Me.lblDescription)
		Me.SplitContainer1.Panel2.Controls.Add(Me.lblName)
		Me.SplitContainer1.Size = New System.Drawing.Size(800, 456)
		Me.SplitContainer1.SplitterDistance = 264
		Me.SplitContainer1.SplitterWidth = 6
		Me.SplitContainer1.TabIndex = 1
		'
		'lv
		'
		Me.lv.Dock = System.Windows.Forms.DockStyle.Fill
		Me.lv.FullRowSelect = true
		Me.lv.HideSelection = false
		Me.lv.Location = New System.Drawing.Point(0, 0)
		Me.lv.Margin = New System.Windows.Forms.Padding(5)
		Me.lv.Name = "lv"
		Me.lv.Size = New System.Drawing.Size(264, 456)
		Me.lv.TabIndex = 0
		Me.lv.UseCompatibleStateImageBehavior = false
		Me.lv.View = System.Windows.Forms.View.Tile
		'
		'fpActions
		'
		Me.fpActions.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right),System.Windows.Forms.AnchorStyles)
		Me.fpActions.Controls.Add(Me.lnkAdd)
		Me.fpActions.Controls.Add(Me.lnkRemove)
		Me.fpActions.Controls.Add(Me.lnkSettings)
		Me.fpActions.Location = New System.Drawing.Point(28, 361)
		Me.fpActions.Margin = New System.Windows.Forms.Padding(5)
		Me.fpActions.Name = "fpActions"
		Me.fpActions.Size = New System.Drawing.Size(469, 46)
		Me.fpActions.TabIndex = 3
		'
		'lnkAdd
		'
		Me.lnkAdd.AutoSize = true
		Me.lnkAdd.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
		Me.lnkAdd.Location = New System.Drawing.Point(5, 0)
		Me.lnkAdd.Margin = New System.Windows.Forms.Padding(5, 0, 5, 0)
		Me.lnkAdd.Name = "lnkAdd"
		Me.lnkAdd.Padding = New System.Windows.Forms.Padding(5)
		Me.lnkAdd.Size = New System.Drawing.Size(111, 25)
		Me.lnkAdd.TabIndex = 0
		Me.lnkAdd.TabStop = true
		Me.lnkAdd.Text = "Add to Workbook"
		Me.lnkAdd.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
		Me.lnkAdd.Visible = false
		'
		'lnkRemove
		'
		Me.lnkRemove.AutoSize = true
		Me.lnkRemove.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
		Me.lnkRemove.Location = New System.Drawing.Point(126, 0)
		Me.lnkRemove.Margin = New System.Windows.Forms.Padding(5, 0, 5, 0)
		Me.lnkRemove.Name = "lnkRemove"
		Me.lnkRemove.Padding = New System.Windows.Forms.Padding(5)
		Me.lnkRemove.Size = New System.Drawing.Size(147, 25)
		Me.lnkRemove.TabIndex = 1
		Me.lnkRemove.TabStop = true
		Me.lnkRemove.Text = "Remove from Workbook"
		Me.lnkRemove.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
		Me.lnkRemove.Visible = false
		'
		'lnkSettings
		'
		Me.lnkSettings.AutoSize = true
		Me.lnkSettings.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
		Me.lnkSettings.Location = New System.Drawing.Point(283, 0)
		Me.lnkSettings.Margin = New System.Windows.Forms.Padding(5, 0, 5, 0)
		Me.lnkSettings.Name = "lnkSettings"
		Me.lnkSettings.Padding = New System.Windows.Forms.Padding(5)
		Me.lnkSettings.Size = New System.Drawing.Size(110, 25)
		Me.lnkSettings.TabIndex = 2
		Me.lnkSettings.TabStop = true
		Me.lnkSettings.Text = "Schedule Settings"
		Me.lnkSettings.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
		Me.lnkSettings.Visible = false
		'
		'lblGuidance
		'
		Me.lblGuidance.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right),System.Windows.Forms.AnchorStyles)
		Me.lblGuidance.Location = New System.Drawing.Point(28, 114)
		Me.lblGuidance.Margin = New System.Windows.Forms.Padding(5, 0, 5, 0)
		Me.lblGuidance.Name = "lblGuidance"
		Me.lblGuidance.Size = New System.Drawing.Size(469, 216)
		Me.lblGuidance.TabIndex = 2
		Me.lblGuidance.Text = "Guidance"
		'
		'lblDescription
		'
		Me.lblDescription.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right),System.Windows.Forms.AnchorStyles)
		Me.lblDescription.Location = New System.Drawing.Point(28, 52)
		Me.lblDescription.Margin = New System.Windows.Forms.Padding(5, 0, 5, 0)
		Me.lblDescription.Name = "lblDescription"
		Me.lblDescription.Size = New System.Drawing.Size(469, 61)
		Me.lblDescription.TabIndex = 1
		Me.lblDescription.Text = "Description"
		'
		'lblName
		'
		Me.lblName.AutoSize = true
		Me.lblName.Location = New System.Drawing.Point(28, 14)
		Me.lblName.Margin = New System.Windows.Forms.Padding(5, 0, 5, 0)
		Me.lblName.Name = "lblName"
		Me.lblName.Size = New System.Drawing.Size(39, 15)
		Me.lblName.TabIndex = 0
		Me.lblName.Text = "Name"
		'
		'ScheduleChooserDialog
		'
		Me.AutoScaleDimensions = New System.Drawing.SizeF(96!, 96!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
		Me.CancelButton = Me.cmdClose
		Me.ClientSize = New System.Drawing.Size(838, 539)
		Me.Controls.Add(Me.SplitContainer1)
		Me.Controls.Add(Me.cmdClose)
		Me.Font = New System.Drawing.Font("Segoe UI", 9!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
		Me.Margin = New System.Windows.Forms.Padding(5)
		Me.MaximizeBox = false
		Me.MinimizeBox = false
		Me.Name = "ScheduleChooserDialog"
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
		Me.Text = "Incurred Cost Schedules"
		Me.SplitContainer1.Panel1.ResumeLayout(false)
		Me.SplitContainer1.Panel2.ResumeLayout(false)
		Me.SplitContainer1.Panel2.PerformLayout
		CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).EndInit
		Me.SplitContainer1.ResumeLayout(false)
		Me.fpActions.ResumeLayout(false)
		Me.fpActions.PerformLayout
		Me.ResumeLayout(false)

End Sub
    Friend WithEvents cmdClose As Button
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Friend WithEvents lv As System.Windows.Forms.ListView
    Friend WithEvents fpActions As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents lblGuidance As System.Windows.Forms.Label
    Friend WithEvents lblDescription As System.Windows.Forms.Label
    Friend WithEvents lblName As System.Windows.Forms.Label
    Friend WithEvents lnkAdd As System.Windows.Forms.LinkLabel
    Friend WithEvents lnkRemove As System.Windows.Forms.LinkLabel
    Friend WithEvents lnkSettings As System.Windows.Forms.LinkLabel
End Class
