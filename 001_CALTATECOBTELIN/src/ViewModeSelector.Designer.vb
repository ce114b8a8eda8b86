<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ViewModeSelector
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
        Me.components = New System.ComponentModel.Container()
        Me.picReport = New System.Windows.Forms.PictureBox()
        Me.picWorksheet = New System.Windows.Forms.PictureBox()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        CType(Me.picReport, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picWorksheet, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'picReport
        '
        Me.picReport.BackColor = System.Drawing.Color.Orange
        Me.picReport.Image = Global.CALTATEC.OBTELIN.My.Resources.Resources.document_16
        Me.picReport.Location = New System.Drawing.Point(0, 0)
        Me.picReport.Name = "picReport"
        Me.picReport.Size = New System.Drawing.Size(18, 18)
        Me.picReport.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
        Me.picReport.TabIndex = 0
        Me.picReport.TabStop = False
        Me.ToolTip1.SetToolTip(Me.picReport, "Report View")
        '
        'picWorksheet
        '
        Me.picWorksheet.BackColor = System.Drawing.Color.Transparent
        Me.picWorksheet.Image = Global.CALTATEC.OBTELIN.My.Resources.Resources.table2_16
        Me.picWorksheet.Location = New System.Drawing.Point(18, 0)
        Me.picWorksheet.Name = "picWorksheet"
        Me.picWorksheet.Size = New System.Drawing.Size(18, 18)
        Me.picWorksheet.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
        Me.picWorksheet.TabIndex = 1
        Me.picWorksheet.TabStop = False
        Me.ToolTip1.SetToolTip(Me.picWorksheet, "Worksheet View")
        '
        'ViewModeSelector
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.Font = AppStyle.NormalFont
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.BackColor = System.Drawing.Color.Transparent
        Me.Controls.Add(Me.picWorksheet)
        Me.Controls.Add(Me.picReport)
        Me.Name = "ViewModeSelector"
        Me.Size = New System.Drawing.Size(38, 18)
        CType(Me.picReport, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picWorksheet, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents picReport As System.Windows.Forms.PictureBox
    Friend WithEvents picWorksheet As System.Windows.Forms.PictureBox
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip

End Class
