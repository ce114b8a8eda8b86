<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class RateChooser
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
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
        Me.optActual = New System.Windows.Forms.RadioButton()
        Me.optProvisional = New System.Windows.Forms.RadioButton()
        Me.SuspendLayout()
        '
        'optActual
        '
        Me.optActual.AutoSize = True
        Me.optActual.Checked = True
        Me.optActual.Location = New System.Drawing.Point(3, 3)
        Me.optActual.Name = "optActual"
        Me.optActual.Size = New System.Drawing.Size(55, 17)
        Me.optActual.TabIndex = 0
        Me.optActual.TabStop = True
        Me.optActual.Text = "Actual"
        Me.optActual.UseVisualStyleBackColor = True
        '
        'optProvisional
        '
        Me.optProvisional.AutoSize = True
        Me.optProvisional.Location = New System.Drawing.Point(3, 26)
        Me.optProvisional.Name = "optProvisional"
        Me.optProvisional.Size = New System.Drawing.Size(52, 17)
        Me.optProvisional.TabIndex = 1
        Me.optProvisional.Text = "Provisional"
        Me.optProvisional.UseVisualStyleBackColor = True
        '
        'RateChooser
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.Font = AppStyle.NormalFont
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.Controls.Add(Me.optProvisional)
        Me.Controls.Add(Me.optActual)
        Me.Name = "RateChooser"
        Me.Size = New System.Drawing.Size(113, 53)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents optActual As System.Windows.Forms.RadioButton
    Friend WithEvents optProvisional As System.Windows.Forms.RadioButton

End Class
