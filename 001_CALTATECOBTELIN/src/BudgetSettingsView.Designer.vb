<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class BudgetSettingsView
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
        Me.components = New System.ComponentModel.Container()
        Dim DateButton1 As Infragistics.Win.UltraWinSchedule.CalendarCombo.DateButton = New Infragistics.Win.UltraWinSchedule.CalendarCombo.DateButton()
        Dim DateButton2 As Infragistics.Win.UltraWinSchedule.CalendarCombo.DateButton = New Infragistics.Win.UltraWinSchedule.CalendarCombo.DateButton()
        Dim DateButton3 As Infragistics.Win.UltraWinSchedule.CalendarCombo.DateButton = New Infragistics.Win.UltraWinSchedule.CalendarCombo.DateButton()
        Dim DateButton4 As Infragistics.Win.UltraWinSchedule.CalendarCombo.DateButton = New Infragistics.Win.UltraWinSchedule.CalendarCombo.DateButton()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.txtName = New System.Windows.Forms.TextBox()
        Me.BudgetSource = New System.Windows.Forms.BindingSource(Me.components)
        Me.txtYear = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.calBudgetFrom = New Infragistics.Win.UltraWinSchedule.UltraCalendarCombo()
        Me.calBudgetTo = New Infragistics.Win.UltraWinSchedule.UltraCalendarCombo()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.calBaseFrom = New Infragistics.Win.UltraWinSchedule.UltraCalendarCombo()
        Me.calBaseTo = New Infragistics.Win.UltraWinSchedule.UltraCalendarCombo()
        Me.txtAnnualHours = New System.Windows.Forms.TextBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.txtDefaultEscalation = New System.Windows.Forms.TextBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.cmbDefaultState = New System.Windows.Forms.ComboBox()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.rtAssumptions = New System.Windows.Forms.RichTextBox()
        CType(Me.BudgetSource, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox1.SuspendLayout()
        CType(Me.calBudgetFrom, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.calBudgetTo, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox2.SuspendLayout()
        CType(Me.calBaseFrom, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.calBaseTo, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox3.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(13, 22)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(83, 15)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Budget Name:"
        '
        'txtName
        '
        Me.txtName.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.BudgetSource, "Name", True))
        Me.txtName.Location = New System.Drawing.Point(13, 38)
        Me.txtName.Name = "txtName"
        Me.txtName.Size = New System.Drawing.Size(266, 23)
        Me.txtName.TabIndex = 1
        '
        'BudgetSource
        '
        Me.BudgetSource.DataSource = GetType(Budget)
        '
        'txtYear
        '
        Me.txtYear.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.BudgetSource, "BudgetYear", True))
        Me.txtYear.Location = New System.Drawing.Point(293, 39)
        Me.txtYear.Name = "txtYear"
        Me.txtYear.Size = New System.Drawing.Size(66, 23)
        Me.txtYear.TabIndex = 2
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(290, 22)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(73, 15)
        Me.Label3.TabIndex = 4
        Me.Label3.Text = "Budget Year:"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Label4)
        Me.GroupBox1.Controls.Add(Me.Label5)
        Me.GroupBox1.Controls.Add(Me.calBudgetFrom)
        Me.GroupBox1.Controls.Add(Me.calBudgetTo)
        Me.GroupBox1.Location = New System.Drawing.Point(13, 71)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(161, 79)
        Me.GroupBox1.TabIndex = 3
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Budget Period"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(19, 40)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(22, 15)
        Me.Label4.TabIndex = 8
        Me.Label4.Text = "To:"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(9, 16)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(38, 15)
        Me.Label5.TabIndex = 6
        Me.Label5.Text = "From:"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'calBudgetFrom
        '
        Me.calBudgetFrom.DataBindings.Add(New System.Windows.Forms.Binding("Value", Me.BudgetSource, "BudgetStart", True))
        Me.calBudgetFrom.DateButtons.Add(DateButton1)
        Me.calBudgetFrom.Location = New System.Drawing.Point(48, 16)
        Me.calBudgetFrom.Name = "calBudgetFrom"
        Me.calBudgetFrom.NonAutoSizeHeight = 21
        Me.calBudgetFrom.NullDateLabel = ""
        Me.calBudgetFrom.Size = New System.Drawing.Size(93, 22)
        Me.calBudgetFrom.TabIndex = 4
        Me.calBudgetFrom.Value = ""
        '
        'calBudgetTo
        '
        Me.calBudgetTo.DataBindings.Add(New System.Windows.Forms.Binding("Value", Me.BudgetSource, "BudgetEnd", True))
        Me.calBudgetTo.DateButtons.Add(DateButton2)
        Me.calBudgetTo.Location = New System.Drawing.Point(48, 40)
        Me.calBudgetTo.Name = "calBudgetTo"
        Me.calBudgetTo.NonAutoSizeHeight = 21
        Me.calBudgetTo.NullDateLabel = ""
        Me.calBudgetTo.Size = New System.Drawing.Size(93, 22)
        Me.calBudgetTo.TabIndex = 5
        Me.calBudgetTo.Value = ""
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.Label6)
        Me.GroupBox2.Controls.Add(Me.Label7)
        Me.GroupBox2.Controls.Add(Me.calBaseFrom)
        Me.GroupBox2.Controls.Add(Me.calBaseTo)
        Me.GroupBox2.Location = New System.Drawing.Point(206, 71)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(153, 79)
        Me.GroupBox2.TabIndex = 6
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Base Period"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(19, 40)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(22, 15)
        Me.Label6.TabIndex = 8
        Me.Label6.Text = "To:"
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(9, 16)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(38, 15)
        Me.Label7.TabIndex = 6
        Me.Label7.Text = "From:"
        Me.Label7.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'calBaseFrom
        '
        Me.calBaseFrom.DataBindings.Add(New System.Windows.Forms.Binding("Value", Me.BudgetSource, "BaseStart", True))
        Me.calBaseFrom.DateButtons.Add(DateButton3)
        Me.calBaseFrom.Location = New System.Drawing.Point(48, 16)
        Me.calBaseFrom.Name = "calBaseFrom"
        Me.calBaseFrom.NonAutoSizeHeight = 21
        Me.calBaseFrom.NullDateLabel = ""
        Me.calBaseFrom.Size = New System.Drawing.Size(93, 22)
        Me.calBaseFrom.TabIndex = 7
        Me.calBaseFrom.Value = ""
        '
        'calBaseTo
        '
        Me.calBaseTo.DataBindings.Add(New System.Windows.Forms.Binding("Value", Me.BudgetSource, "BaseEnd", True))
        Me.calBaseTo.DateButtons.Add(DateButton4)
        Me.calBaseTo.Location = New System.Drawing.Point(48, 40)
        Me.calBaseTo.Name = "calBaseTo"
        Me.calBaseTo.NonAutoSizeHeight = 21
        Me.calBaseTo.NullDateLabel = ""
        Me.calBaseTo.Size = New System.Drawing.Size(93, 22)
        Me.calBaseTo.TabIndex = 8
        Me.calBaseTo.Value = ""
        '
        'txtAnnualHours
        '
        Me.txtAnnualHours.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.BudgetSource, "AnnualHours", True))
        Me.txtAnnualHours.Location = New System.Drawing.Point(122, 47)
        Me.txtAnnualHours.Name = "txtAnnualHours"
        Me.txtAnnualHours.Size = New System.Drawing.Size(59, 23)
        Me.txtAnnualHours.TabIndex = 11
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(9, 50)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(83, 15)
        Me.Label8.TabIndex = 11
        Me.Label8.Text = "Annual Hours:"
        '
        'txtDefaultEscalation
        '
        Me.txtDefaultEscalation.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.BudgetSource, "DefaultEscalation", True, System.Windows.Forms.DataSourceUpdateMode.OnValidation, Nothing, "N2"))
        Me.txtDefaultEscalation.Location = New System.Drawing.Point(122, 20)
        Me.txtDefaultEscalation.Name = "txtDefaultEscalation"
        Me.txtDefaultEscalation.Size = New System.Drawing.Size(59, 23)
        Me.txtDefaultEscalation.TabIndex = 10
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(9, 23)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(106, 15)
        Me.Label9.TabIndex = 13
        Me.Label9.Text = "Escalation Percent:"
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.cmbDefaultState)
        Me.GroupBox3.Controls.Add(Me.Label10)
        Me.GroupBox3.Controls.Add(Me.Label9)
        Me.GroupBox3.Controls.Add(Me.txtAnnualHours)
        Me.GroupBox3.Controls.Add(Me.txtDefaultEscalation)
        Me.GroupBox3.Controls.Add(Me.Label8)
        Me.GroupBox3.Location = New System.Drawing.Point(13, 166)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(338, 114)
        Me.GroupBox3.TabIndex = 9
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Default Settings"
        '
        'cmbDefaultState
        '
        Me.cmbDefaultState.DataBindings.Add(New System.Windows.Forms.Binding("SelectedItem", Me.BudgetSource, "DefaultState", True))
        Me.cmbDefaultState.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbDefaultState.FormattingEnabled = True
        Me.cmbDefaultState.Location = New System.Drawing.Point(122, 71)
        Me.cmbDefaultState.Name = "cmbDefaultState"
        Me.cmbDefaultState.Size = New System.Drawing.Size(59, 23)
        Me.cmbDefaultState.TabIndex = 12
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(9, 75)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(80, 15)
        Me.Label10.TabIndex = 15
        Me.Label10.Text = "State Worked:"
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(13, 293)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(79, 15)
        Me.Label11.TabIndex = 16
        Me.Label11.Text = "Assumptions:"
        '
        'rtAssumptions
        '
        Me.rtAssumptions.AcceptsTab = True
        Me.rtAssumptions.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.rtAssumptions.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.rtAssumptions.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.BudgetSource, "Assumptions", True))
        Me.rtAssumptions.Location = New System.Drawing.Point(13, 309)
        Me.rtAssumptions.Name = "rtAssumptions"
        Me.rtAssumptions.Size = New System.Drawing.Size(940, 216)
        Me.rtAssumptions.TabIndex = 13
        Me.rtAssumptions.Text = ""
        '
        'BudgetSettingsView
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(964, 527)
        Me.Controls.Add(Me.rtAssumptions)
        Me.Controls.Add(Me.Label11)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.txtYear)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.txtName)
        Me.Controls.Add(Me.Label1)
        Me.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Name = "BudgetSettingsView"
        Me.Padding = New System.Windows.Forms.Padding(8)
        Me.Text = "Parameters"
        CType(Me.BudgetSource, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        CType(Me.calBudgetFrom, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.calBudgetTo, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        CType(Me.calBaseFrom, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.calBaseTo, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtName As System.Windows.Forms.TextBox
    Friend WithEvents txtYear As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents calBudgetFrom As Infragistics.Win.UltraWinSchedule.UltraCalendarCombo
    Friend WithEvents calBudgetTo As Infragistics.Win.UltraWinSchedule.UltraCalendarCombo
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents calBaseFrom As Infragistics.Win.UltraWinSchedule.UltraCalendarCombo
    Friend WithEvents calBaseTo As Infragistics.Win.UltraWinSchedule.UltraCalendarCombo
    Friend WithEvents txtAnnualHours As System.Windows.Forms.TextBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents txtDefaultEscalation As System.Windows.Forms.TextBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents cmbDefaultState As System.Windows.Forms.ComboBox
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents rtAssumptions As System.Windows.Forms.RichTextBox
    Friend WithEvents BudgetSource As System.Windows.Forms.BindingSource
End Class
