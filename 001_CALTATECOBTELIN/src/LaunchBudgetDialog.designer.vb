<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class LaunchBudgetDialog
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
        Me.cmdOK = New System.Windows.Forms.Button()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.lvBudgets = New System.Windows.Forms.ListView()
        Me.lblBudgetYear = New System.Windows.Forms.Label()
        Me.txtBudgetYear = New System.Windows.Forms.TextBox()
        Me.optExisting = New System.Windows.Forms.RadioButton()
        Me.optCopy = New System.Windows.Forms.RadioButton()
        Me.optNew = New System.Windows.Forms.RadioButton()
        Me.optDelete = New System.Windows.Forms.RadioButton()
        Me.SuspendLayout()
        '
        'cmdOK
        '
        Me.cmdOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdOK.Location = New System.Drawing.Point(263, 269)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(75, 23)
        Me.cmdOK.TabIndex = 2
        Me.cmdOK.Text = "&OK"
        Me.cmdOK.UseVisualStyleBackColor = True
        '
        'cmdCancel
        '
        Me.cmdCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdCancel.Location = New System.Drawing.Point(344, 269)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(75, 23)
        Me.cmdCancel.TabIndex = 3
        Me.cmdCancel.Text = "&Cancel"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'lvBudgets
        '
        Me.lvBudgets.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lvBudgets.FullRowSelect = True
        Me.lvBudgets.HideSelection = False
        Me.lvBudgets.Location = New System.Drawing.Point(30, 35)
        Me.lvBudgets.Name = "lvBudgets"
        Me.lvBudgets.Size = New System.Drawing.Size(389, 105)
        Me.lvBudgets.TabIndex = 4
        Me.lvBudgets.UseCompatibleStateImageBehavior = False
        Me.lvBudgets.View = System.Windows.Forms.View.Details
        '
        'lblBudgetYear
        '
        Me.lblBudgetYear.AutoSize = True
        Me.lblBudgetYear.BackColor = System.Drawing.Color.Transparent
        Me.lblBudgetYear.Enabled = False
        Me.lblBudgetYear.Location = New System.Drawing.Point(27, 216)
        Me.lblBudgetYear.Name = "lblBudgetYear"
        Me.lblBudgetYear.Size = New System.Drawing.Size(73, 15)
        Me.lblBudgetYear.TabIndex = 5
        Me.lblBudgetYear.Text = "Budget Year:"
        '
        'txtBudgetYear
        '
        Me.txtBudgetYear.Enabled = False
        Me.txtBudgetYear.Location = New System.Drawing.Point(102, 213)
        Me.txtBudgetYear.Name = "txtBudgetYear"
        Me.txtBudgetYear.Size = New System.Drawing.Size(63, 23)
        Me.txtBudgetYear.TabIndex = 6
        '
        'optExisting
        '
        Me.optExisting.AutoSize = True
        Me.optExisting.BackColor = System.Drawing.Color.Transparent
        Me.optExisting.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optExisting.Location = New System.Drawing.Point(12, 12)
        Me.optExisting.Name = "optExisting"
        Me.optExisting.Size = New System.Drawing.Size(161, 19)
        Me.optExisting.TabIndex = 10
        Me.optExisting.TabStop = True
        Me.optExisting.Text = "Open an existing budget"
        Me.optExisting.UseVisualStyleBackColor = False
        '
        'optCopy
        '
        Me.optCopy.AutoSize = True
        Me.optCopy.BackColor = System.Drawing.Color.Transparent
        Me.optCopy.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optCopy.Location = New System.Drawing.Point(12, 156)
        Me.optCopy.Name = "optCopy"
        Me.optCopy.Size = New System.Drawing.Size(230, 19)
        Me.optCopy.TabIndex = 11
        Me.optCopy.TabStop = True
        Me.optCopy.Text = "Create a copy of the selected budget"
        Me.optCopy.UseVisualStyleBackColor = False
        '
        'optNew
        '
        Me.optNew.AutoSize = True
        Me.optNew.BackColor = System.Drawing.Color.Transparent
        Me.optNew.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optNew.Location = New System.Drawing.Point(12, 188)
        Me.optNew.Name = "optNew"
        Me.optNew.Size = New System.Drawing.Size(141, 19)
        Me.optNew.TabIndex = 12
        Me.optNew.TabStop = True
        Me.optNew.Text = "Create a new budget"
        Me.optNew.UseVisualStyleBackColor = False
        '
        'optDelete
        '
        Me.optDelete.AutoSize = True
        Me.optDelete.BackColor = System.Drawing.Color.Transparent
        Me.optDelete.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optDelete.Location = New System.Drawing.Point(12, 246)
        Me.optDelete.Name = "optDelete"
        Me.optDelete.Size = New System.Drawing.Size(178, 19)
        Me.optDelete.TabIndex = 13
        Me.optDelete.TabStop = True
        Me.optDelete.Text = "Delete the selected budget"
        Me.optDelete.UseVisualStyleBackColor = False
        '
        'LaunchBudgetDialog
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(431, 299)
        Me.Controls.Add(Me.optDelete)
        Me.Controls.Add(Me.optNew)
        Me.Controls.Add(Me.optCopy)
        Me.Controls.Add(Me.optExisting)
        Me.Controls.Add(Me.txtBudgetYear)
        Me.Controls.Add(Me.lblBudgetYear)
        Me.Controls.Add(Me.lvBudgets)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdOK)
        Me.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "LaunchBudgetDialog"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Budgets"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents lvBudgets As System.Windows.Forms.ListView
    Friend WithEvents lblBudgetYear As System.Windows.Forms.Label
    Friend WithEvents txtBudgetYear As System.Windows.Forms.TextBox
    Friend WithEvents optExisting As System.Windows.Forms.RadioButton
    Friend WithEvents optCopy As System.Windows.Forms.RadioButton
    Friend WithEvents optNew As System.Windows.Forms.RadioButton
    Friend WithEvents optDelete As System.Windows.Forms.RadioButton
End Class
