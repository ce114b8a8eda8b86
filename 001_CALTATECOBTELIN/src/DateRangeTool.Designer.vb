<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DateRangeTool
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
        Dim DateButton4 As Infragistics.Win.UltraWinSchedule.CalendarCombo.DateButton = New Infragistics.Win.UltraWinSchedule.CalendarCombo.DateButton
        Dim DateButton2 As Infragistics.Win.UltraWinSchedule.CalendarCombo.DateButton = New Infragistics.Win.UltraWinSchedule.CalendarCombo.DateButton
        Me.Label2 = New System.Windows.Forms.Label()
        Me.calFrom = New Infragistics.Win.UltraWinSchedule.UltraCalendarCombo()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.calTo = New Infragistics.Win.UltraWinSchedule.UltraCalendarCombo()
        Me.lstMacro = New System.Windows.Forms.ListBox()
        Me.lnkClose = New System.Windows.Forms.LinkLabel()
        CType(Me.calFrom, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.calTo, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(1, 265)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(33, 13)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "From:"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'calFrom
        '
        Me.calFrom.BackColor = System.Drawing.SystemColors.Window
        Me.calFrom.DateButtons.Add(DateButton4)
        Me.calFrom.Location = New System.Drawing.Point(41, 265)
        Me.calFrom.Name = "calFrom"
        Me.calFrom.NonAutoSizeHeight = 21
        Me.calFrom.NullDateLabel = ""
        Me.calFrom.Size = New System.Drawing.Size(173, 21)
        Me.calFrom.TabIndex = 3
        Me.calFrom.Value = ""
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(12, 292)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(23, 13)
        Me.Label3.TabIndex = 4
        Me.Label3.Text = "To:"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'calTo
        '
        Me.calTo.BackColor = System.Drawing.SystemColors.Window
        Me.calTo.DateButtons.Add(DateButton2)
        Me.calTo.Location = New System.Drawing.Point(41, 292)
        Me.calTo.Name = "calTo"
        Me.calTo.NonAutoSizeHeight = 21
        Me.calTo.NullDateLabel = ""
        Me.calTo.Size = New System.Drawing.Size(173, 21)
        Me.calTo.TabIndex = 5
        Me.calTo.Value = ""
        '
        'lstMacro
        '
        Me.lstMacro.FormattingEnabled = True
        Me.lstMacro.Location = New System.Drawing.Point(3, 3)
        Me.lstMacro.Name = "lstMacro"
        Me.lstMacro.Size = New System.Drawing.Size(211, 251)
        Me.lstMacro.TabIndex = 9
        '
        'lnkClose
        '
        Me.lnkClose.AutoSize = True
        Me.lnkClose.Location = New System.Drawing.Point(181, 316)
        Me.lnkClose.Name = "lnkClose"
        Me.lnkClose.Size = New System.Drawing.Size(33, 13)
        Me.lnkClose.TabIndex = 10
        Me.lnkClose.TabStop = True
        Me.lnkClose.Text = "Close"
        '
        'DateRangeTool
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.Font = AppStyle.NormalFont
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.Controls.Add(Me.lnkClose)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.lstMacro)
        Me.Controls.Add(Me.calFrom)
        Me.Controls.Add(Me.calTo)
        Me.Name = "DateRangeTool"
        Me.Size = New System.Drawing.Size(218, 356)
        CType(Me.calFrom, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.calTo, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents calFrom As Infragistics.Win.UltraWinSchedule.UltraCalendarCombo
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents calTo As Infragistics.Win.UltraWinSchedule.UltraCalendarCombo
    Friend WithEvents lstMacro As System.Windows.Forms.ListBox
    Friend WithEvents lnkClose As System.Windows.Forms.LinkLabel

End Class
