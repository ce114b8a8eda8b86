<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class LaborRateCalculator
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
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.lblHourlyBase = New System.Windows.Forms.Label()
        Me.Line1 = New CALTATEC.OBTELIN.Line()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.txtHoursPerYear = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.txtAnnual = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.lnkDateRange = New System.Windows.Forms.LinkLabel()
        Me.optOther = New System.Windows.Forms.RadioButton()
        Me.optProvisional = New System.Windows.Forms.RadioButton()
        Me.optActual = New System.Windows.Forms.RadioButton()
        Me.cmbDirectAccount = New System.Windows.Forms.ComboBox()
        Me.pnlRates = New System.Windows.Forms.TableLayoutPanel()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.drActual = New CALTATEC.OBTELIN.DateRangeTool()
        Me.puDateRange = New Infragistics.Win.Misc.UltraPopupControlContainer(Me.components)
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.lblHourlyBase)
        Me.GroupBox1.Controls.Add(Me.Line1)
        Me.GroupBox1.Controls.Add(Me.Label3)
        Me.GroupBox1.Controls.Add(Me.txtHoursPerYear)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.txtAnnual)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Location = New System.Drawing.Point(10, 20)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(204, 142)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Base Salary"
        '
        'lblHourlyBase
        '
        Me.lblHourlyBase.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblHourlyBase.Location = New System.Drawing.Point(106, 96)
        Me.lblHourlyBase.Name = "lblHourlyBase"
        Me.lblHourlyBase.Size = New System.Drawing.Size(84, 22)
        Me.lblHourlyBase.TabIndex = 6
        Me.lblHourlyBase.Text = "45.34"
        Me.lblHourlyBase.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Line1
        '
        Me.Line1.Location = New System.Drawing.Point(106, 88)
        Me.Line1.Name = "Line1"
        Me.Line1.Size = New System.Drawing.Size(84, 10)
        Me.Line1.TabIndex = 5
        Me.Line1.Text = "Line1"
        Me.Line1.Thickness = 0
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(14, 101)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(73, 15)
        Me.Label3.TabIndex = 4
        Me.Label3.Text = "Hourly Base:"
        '
        'txtHoursPerYear
        '
        Me.txtHoursPerYear.Location = New System.Drawing.Point(147, 57)
        Me.txtHoursPerYear.Name = "txtHoursPerYear"
        Me.txtHoursPerYear.Size = New System.Drawing.Size(43, 23)
        Me.txtHoursPerYear.TabIndex = 3
        Me.txtHoursPerYear.Text = "2080"
        Me.txtHoursPerYear.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(14, 57)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(87, 15)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "Hours per Year:"
        '
        'txtAnnual
        '
        Me.txtAnnual.Location = New System.Drawing.Point(105, 23)
        Me.txtAnnual.Name = "txtAnnual"
        Me.txtAnnual.Size = New System.Drawing.Size(86, 23)
        Me.txtAnnual.TabIndex = 1
        Me.txtAnnual.Text = "$1,000,000.00"
        Me.txtAnnual.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(14, 23)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(82, 15)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Annual Salary:"
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.lnkDateRange)
        Me.GroupBox2.Controls.Add(Me.optOther)
        Me.GroupBox2.Controls.Add(Me.optProvisional)
        Me.GroupBox2.Controls.Add(Me.optActual)
        Me.GroupBox2.Location = New System.Drawing.Point(231, 20)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(237, 142)
        Me.GroupBox2.TabIndex = 1
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Indirect Rates"
        '
        'lnkDateRange
        '
        Me.lnkDateRange.AutoSize = True
        Me.lnkDateRange.Location = New System.Drawing.Point(29, 47)
        Me.lnkDateRange.Name = "lnkDateRange"
        Me.lnkDateRange.Size = New System.Drawing.Size(67, 15)
        Me.lnkDateRange.TabIndex = 3
        Me.lnkDateRange.TabStop = True
        Me.lnkDateRange.Text = "Date Range"
        '
        'optOther
        '
        Me.optOther.AutoSize = True
        Me.optOther.Location = New System.Drawing.Point(13, 98)
        Me.optOther.Name = "optOther"
        Me.optOther.Size = New System.Drawing.Size(55, 19)
        Me.optOther.TabIndex = 2
        Me.optOther.TabStop = True
        Me.optOther.Text = "Other"
        Me.optOther.UseVisualStyleBackColor = True
        '
        'optProvisional
        '
        Me.optProvisional.AutoSize = True
        Me.optProvisional.Location = New System.Drawing.Point(13, 71)
        Me.optProvisional.Name = "optProvisional"
        Me.optProvisional.Size = New System.Drawing.Size(83, 19)
        Me.optProvisional.TabIndex = 1
        Me.optProvisional.TabStop = True
        Me.optProvisional.Text = "Provisional"
        Me.optProvisional.UseVisualStyleBackColor = True
        '
        'optActual
        '
        Me.optActual.AutoSize = True
        Me.optActual.Location = New System.Drawing.Point(13, 25)
        Me.optActual.Name = "optActual"
        Me.optActual.Size = New System.Drawing.Size(59, 19)
        Me.optActual.TabIndex = 0
        Me.optActual.TabStop = True
        Me.optActual.Text = "Actual"
        Me.optActual.UseVisualStyleBackColor = True
        '
        'cmbDirectAccount
        '
        Me.cmbDirectAccount.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbDirectAccount.FormattingEnabled = True
        Me.cmbDirectAccount.Location = New System.Drawing.Point(8, 75)
        Me.cmbDirectAccount.Name = "cmbDirectAccount"
        Me.cmbDirectAccount.Size = New System.Drawing.Size(230, 23)
        Me.cmbDirectAccount.TabIndex = 3
        '
        'pnlRates
        '
        Me.pnlRates.ColumnCount = 6
        Me.pnlRates.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.pnlRates.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 86.0!))
        Me.pnlRates.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 86.0!))
        Me.pnlRates.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 86.0!))
        Me.pnlRates.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 86.0!))
        Me.pnlRates.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.pnlRates.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlRates.Location = New System.Drawing.Point(3, 19)
        Me.pnlRates.Name = "pnlRates"
        Me.pnlRates.RowCount = 2
        Me.pnlRates.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.pnlRates.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.pnlRates.Size = New System.Drawing.Size(810, 421)
        Me.pnlRates.TabIndex = 4
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.Label7)
        Me.GroupBox3.Controls.Add(Me.Label6)
        Me.GroupBox3.Controls.Add(Me.cmbDirectAccount)
        Me.GroupBox3.Location = New System.Drawing.Point(486, 20)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(256, 142)
        Me.GroupBox3.TabIndex = 5
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Direct Labor Account"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(5, 57)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(55, 15)
        Me.Label7.TabIndex = 5
        Me.Label7.Text = "Account:"
        '
        'Label6
        '
        Me.Label6.Location = New System.Drawing.Point(5, 18)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(233, 42)
        Me.Label6.TabIndex = 4
        Me.Label6.Text = "Select the direct labor account that will receive this salary."
        '
        'GroupBox4
        '
        Me.GroupBox4.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.GroupBox4.Controls.Add(Me.pnlRates)
        Me.GroupBox4.Location = New System.Drawing.Point(10, 188)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(816, 443)
        Me.GroupBox4.TabIndex = 9
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "Hourly Rate Calculation"
        '
        'drActual
        '
        Me.drActual.AutoSize = True
        Me.drActual.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.drActual.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.drActual.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.drActual.Location = New System.Drawing.Point(1010, 20)
        Me.drActual.Name = "drActual"
        Me.drActual.Size = New System.Drawing.Size(222, 333)
        Me.drActual.TabIndex = 8
        Me.drActual.Visible = False
        '
        'puDateRange
        '
        Me.puDateRange.PopupControl = Me.drActual
        Me.puDateRange.PreferredDropDownSize = New System.Drawing.Size(0, 0)
        '
        'LaborRateCalculator
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(1252, 641)
        Me.Controls.Add(Me.GroupBox4)
        Me.Controls.Add(Me.drActual)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.KeyPreview = True
        Me.Name = "LaborRateCalculator"
        Me.Text = "LaborRateCalculator"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.GroupBox4.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents lblHourlyBase As System.Windows.Forms.Label
    Friend WithEvents Line1 As Line
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents txtHoursPerYear As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents txtAnnual As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents optOther As System.Windows.Forms.RadioButton
    Friend WithEvents optProvisional As System.Windows.Forms.RadioButton
    Friend WithEvents optActual As System.Windows.Forms.RadioButton
    Friend WithEvents cmbDirectAccount As System.Windows.Forms.ComboBox
    Friend WithEvents pnlRates As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents drActual As DateRangeTool
    Friend WithEvents puDateRange As Infragistics.Win.Misc.UltraPopupControlContainer
    Friend WithEvents lnkDateRange As System.Windows.Forms.LinkLabel
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
End Class
