<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ReportingCategoriesEditor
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ReportingCategoriesEditor))
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.tvAccounts = New System.Windows.Forms.TreeView()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.pnlLists = New System.Windows.Forms.Panel()
        Me.dbOtherDirect = New CALTATEC.OBTELIN.DropBox()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.dbSubcontractor = New CALTATEC.OBTELIN.DropBox()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.dbBPOther = New CALTATEC.OBTELIN.DropBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.dbBPLabor = New CALTATEC.OBTELIN.DropBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.dbIndirect = New CALTATEC.OBTELIN.DropBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.dbOtherDirectLabor = New CALTATEC.OBTELIN.DropBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.dbDirectLaborCompanySite = New CALTATEC.OBTELIN.DropBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.Label2 = New System.Windows.Forms.Label()
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        Me.pnlLists.SuspendLayout()
        Me.Panel1.SuspendLayout()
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
        Me.SplitContainer1.Panel1.Controls.Add(Me.tvAccounts)
        Me.SplitContainer1.Panel1.Controls.Add(Me.Label1)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.pnlLists)
        Me.SplitContainer1.Panel2.Controls.Add(Me.Panel1)
        Me.SplitContainer1.Size = New System.Drawing.Size(725, 548)
        Me.SplitContainer1.SplitterDistance = 241
        Me.SplitContainer1.SplitterWidth = 3
        Me.SplitContainer1.TabIndex = 0
        '
        'tvAccounts
        '
        Me.tvAccounts.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tvAccounts.Location = New System.Drawing.Point(0, 22)
        Me.tvAccounts.Name = "tvAccounts"
        Me.tvAccounts.Size = New System.Drawing.Size(241, 526)
        Me.tvAccounts.TabIndex = 1
        '
        'Label1
        '
        Me.Label1.AutoEllipsis = True
        Me.Label1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Label1.Font = AppStyle.BoldFont
        Me.Label1.Location = New System.Drawing.Point(0, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(241, 22)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Account"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'pnlLists
        '
        Me.pnlLists.AutoScroll = True
        Me.pnlLists.BackColor = System.Drawing.Color.Transparent
        Me.pnlLists.Controls.Add(Me.dbOtherDirect)
        Me.pnlLists.Controls.Add(Me.Label11)
        Me.pnlLists.Controls.Add(Me.dbSubcontractor)
        Me.pnlLists.Controls.Add(Me.Label10)
        Me.pnlLists.Controls.Add(Me.dbBPOther)
        Me.pnlLists.Controls.Add(Me.Label7)
        Me.pnlLists.Controls.Add(Me.dbBPLabor)
        Me.pnlLists.Controls.Add(Me.Label8)
        Me.pnlLists.Controls.Add(Me.Label9)
        Me.pnlLists.Controls.Add(Me.dbIndirect)
        Me.pnlLists.Controls.Add(Me.Label6)
        Me.pnlLists.Controls.Add(Me.dbOtherDirectLabor)
        Me.pnlLists.Controls.Add(Me.Label5)
        Me.pnlLists.Controls.Add(Me.dbDirectLaborCompanySite)
        Me.pnlLists.Controls.Add(Me.Label4)
        Me.pnlLists.Controls.Add(Me.Label3)
        Me.pnlLists.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlLists.Location = New System.Drawing.Point(0, 72)
        Me.pnlLists.Name = "pnlLists"
        Me.pnlLists.Size = New System.Drawing.Size(481, 476)
        Me.pnlLists.TabIndex = 9
        '
        'dbOtherDirect
        '
        Me.dbOtherDirect.BackColor = System.Drawing.Color.White
        Me.dbOtherDirect.Dock = System.Windows.Forms.DockStyle.Top
        Me.dbOtherDirect.Indent = 8
        Me.dbOtherDirect.ListAdvisor = Nothing
        Me.dbOtherDirect.Location = New System.Drawing.Point(0, 318)
        Me.dbOtherDirect.MinHeight = 22
        Me.dbOtherDirect.Name = "dbOtherDirect"
        Me.dbOtherDirect.SelectedIndex = -1
        Me.dbOtherDirect.SelectedItem = Nothing
        Me.dbOtherDirect.Size = New System.Drawing.Size(481, 19)
        Me.dbOtherDirect.TabIndex = 15
        Me.dbOtherDirect.Tag = "64"
        '
        'Label11
        '
        Me.Label11.Dock = System.Windows.Forms.DockStyle.Top
        Me.Label11.Font = AppStyle.BoldFont
        Me.Label11.Location = New System.Drawing.Point(0, 290)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(481, 28)
        Me.Label11.TabIndex = 14
        Me.Label11.Text = "Other Direct Costs"
        Me.Label11.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'dbSubcontractor
        '
        Me.dbSubcontractor.BackColor = System.Drawing.Color.White
        Me.dbSubcontractor.Dock = System.Windows.Forms.DockStyle.Top
        Me.dbSubcontractor.Indent = 8
        Me.dbSubcontractor.ListAdvisor = Nothing
        Me.dbSubcontractor.Location = New System.Drawing.Point(0, 271)
        Me.dbSubcontractor.MinHeight = 22
        Me.dbSubcontractor.Name = "dbSubcontractor"
        Me.dbSubcontractor.SelectedIndex = -1
        Me.dbSubcontractor.SelectedItem = Nothing
        Me.dbSubcontractor.Size = New System.Drawing.Size(481, 19)
        Me.dbSubcontractor.TabIndex = 13
        Me.dbSubcontractor.Tag = "32"
        '
        'Label10
        '
        Me.Label10.Dock = System.Windows.Forms.DockStyle.Top
        Me.Label10.Font = AppStyle.BoldFont
        Me.Label10.Location = New System.Drawing.Point(0, 243)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(481, 28)
        Me.Label10.TabIndex = 12
        Me.Label10.Text = "Subcontractor Expenses"
        Me.Label10.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'dbBPOther
        '
        Me.dbBPOther.BackColor = System.Drawing.Color.White
        Me.dbBPOther.Dock = System.Windows.Forms.DockStyle.Top
        Me.dbBPOther.Indent = 32
        Me.dbBPOther.ListAdvisor = Nothing
        Me.dbBPOther.Location = New System.Drawing.Point(0, 224)
        Me.dbBPOther.MinHeight = 22
        Me.dbBPOther.Name = "dbBPOther"
        Me.dbBPOther.SelectedIndex = -1
        Me.dbBPOther.SelectedItem = Nothing
        Me.dbBPOther.Size = New System.Drawing.Size(481, 19)
        Me.dbBPOther.TabIndex = 11
        Me.dbBPOther.Tag = "16"
        '
        'Label7
        '
        Me.Label7.Dock = System.Windows.Forms.DockStyle.Top
        Me.Label7.Font = AppStyle.BoldFont
        Me.Label7.Location = New System.Drawing.Point(0, 208)
        Me.Label7.Name = "Label7"
        Me.Label7.Padding = New System.Windows.Forms.Padding(21, 0, 0, 0)
        Me.Label7.Size = New System.Drawing.Size(481, 16)
        Me.Label7.TabIndex = 10
        Me.Label7.Text = "Other B&&P"
        Me.Label7.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'dbBPLabor
        '
        Me.dbBPLabor.BackColor = System.Drawing.Color.White
        Me.dbBPLabor.Dock = System.Windows.Forms.DockStyle.Top
        Me.dbBPLabor.Indent = 32
        Me.dbBPLabor.ListAdvisor = Nothing
        Me.dbBPLabor.Location = New System.Drawing.Point(0, 189)
        Me.dbBPLabor.MinHeight = 22
        Me.dbBPLabor.Name = "dbBPLabor"
        Me.dbBPLabor.SelectedIndex = -1
        Me.dbBPLabor.SelectedItem = Nothing
        Me.dbBPLabor.Size = New System.Drawing.Size(481, 19)
        Me.dbBPLabor.TabIndex = 9
        Me.dbBPLabor.Tag = "8"
        '
        'Label8
        '
        Me.Label8.Dock = System.Windows.Forms.DockStyle.Top
        Me.Label8.Font = AppStyle.BoldFont
        Me.Label8.Location = New System.Drawing.Point(0, 173)
        Me.Label8.Name = "Label8"
        Me.Label8.Padding = New System.Windows.Forms.Padding(21, 0, 0, 0)
        Me.Label8.Size = New System.Drawing.Size(481, 16)
        Me.Label8.TabIndex = 8
        Me.Label8.Text = "B&&P Labor"
        Me.Label8.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'Label9
        '
        Me.Label9.Dock = System.Windows.Forms.DockStyle.Top
        Me.Label9.Font = AppStyle.BoldFont
        Me.Label9.Location = New System.Drawing.Point(0, 145)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(481, 28)
        Me.Label9.TabIndex = 7
        Me.Label9.Text = "Bid && Proposal Expenses"
        Me.Label9.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'dbIndirect
        '
        Me.dbIndirect.BackColor = System.Drawing.Color.White
        Me.dbIndirect.Dock = System.Windows.Forms.DockStyle.Top
        Me.dbIndirect.Indent = 8
        Me.dbIndirect.ListAdvisor = Nothing
        Me.dbIndirect.Location = New System.Drawing.Point(0, 126)
        Me.dbIndirect.MinHeight = 22
        Me.dbIndirect.Name = "dbIndirect"
        Me.dbIndirect.SelectedIndex = -1
        Me.dbIndirect.SelectedItem = Nothing
        Me.dbIndirect.Size = New System.Drawing.Size(481, 19)
        Me.dbIndirect.TabIndex = 6
        Me.dbIndirect.Tag = "4"
        '
        'Label6
        '
        Me.Label6.Dock = System.Windows.Forms.DockStyle.Top
        Me.Label6.Font = AppStyle.BoldFont
        Me.Label6.Location = New System.Drawing.Point(0, 98)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(481, 28)
        Me.Label6.TabIndex = 5
        Me.Label6.Text = "Indirect Labor"
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'dbOtherDirectLabor
        '
        Me.dbOtherDirectLabor.BackColor = System.Drawing.Color.White
        Me.dbOtherDirectLabor.Dock = System.Windows.Forms.DockStyle.Top
        Me.dbOtherDirectLabor.Indent = 32
        Me.dbOtherDirectLabor.ListAdvisor = Nothing
        Me.dbOtherDirectLabor.Location = New System.Drawing.Point(0, 79)
        Me.dbOtherDirectLabor.MinHeight = 22
        Me.dbOtherDirectLabor.Name = "dbOtherDirectLabor"
        Me.dbOtherDirectLabor.SelectedIndex = -1
        Me.dbOtherDirectLabor.SelectedItem = Nothing
        Me.dbOtherDirectLabor.Size = New System.Drawing.Size(481, 19)
        Me.dbOtherDirectLabor.TabIndex = 4
        Me.dbOtherDirectLabor.Tag = "2"
        '
        'Label5
        '
        Me.Label5.Dock = System.Windows.Forms.DockStyle.Top
        Me.Label5.Font = AppStyle.BoldFont
        Me.Label5.Location = New System.Drawing.Point(0, 63)
        Me.Label5.Name = "Label5"
        Me.Label5.Padding = New System.Windows.Forms.Padding(21, 0, 0, 0)
        Me.Label5.Size = New System.Drawing.Size(481, 16)
        Me.Label5.TabIndex = 3
        Me.Label5.Text = "Other Direct Labor"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'dbDirectLaborCompanySite
        '
        Me.dbDirectLaborCompanySite.BackColor = System.Drawing.Color.White
        Me.dbDirectLaborCompanySite.Dock = System.Windows.Forms.DockStyle.Top
        Me.dbDirectLaborCompanySite.Indent = 32
        Me.dbDirectLaborCompanySite.ListAdvisor = Nothing
        Me.dbDirectLaborCompanySite.Location = New System.Drawing.Point(0, 44)
        Me.dbDirectLaborCompanySite.MinHeight = 22
        Me.dbDirectLaborCompanySite.Name = "dbDirectLaborCompanySite"
        Me.dbDirectLaborCompanySite.SelectedIndex = -1
        Me.dbDirectLaborCompanySite.SelectedItem = Nothing
        Me.dbDirectLaborCompanySite.Size = New System.Drawing.Size(481, 19)
        Me.dbDirectLaborCompanySite.TabIndex = 2
        Me.dbDirectLaborCompanySite.Tag = "1"
        '
        'Label4
        '
        Me.Label4.Dock = System.Windows.Forms.DockStyle.Top
        Me.Label4.Font = AppStyle.BoldFont
        Me.Label4.Location = New System.Drawing.Point(0, 28)
        Me.Label4.Name = "Label4"
        Me.Label4.Padding = New System.Windows.Forms.Padding(21, 0, 0, 0)
        Me.Label4.Size = New System.Drawing.Size(481, 16)
        Me.Label4.TabIndex = 1
        Me.Label4.Text = "Company Site"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'Label3
        '
        Me.Label3.Dock = System.Windows.Forms.DockStyle.Top
        Me.Label3.Font = AppStyle.BoldFont
        Me.Label3.Location = New System.Drawing.Point(0, 0)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(481, 28)
        Me.Label3.TabIndex = 0
        Me.Label3.Text = "Direct Labor Expenses"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.Color.Transparent
        Me.Panel1.Controls.Add(Me.Label2)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel1.Location = New System.Drawing.Point(0, 0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(481, 72)
        Me.Panel1.TabIndex = 8
        '
        'Label2
        '
        Me.Label2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label2.Location = New System.Drawing.Point(10, 22)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(448, 48)
        Me.Label2.TabIndex = 0
        Me.Label2.Text = resources.GetString("Label2.Text")
        '
        'ReportingCategoriesEditor
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.Font = AppStyle.NormalFont
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(725, 548)
        Me.Controls.Add(Me.SplitContainer1)
        Me.Name = "ReportingCategoriesEditor"
        Me.Text = "Account Information"
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.ResumeLayout(False)
        Me.pnlLists.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Friend WithEvents tvAccounts As System.Windows.Forms.TreeView
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents pnlLists As System.Windows.Forms.Panel
    Friend WithEvents dbDirectLaborCompanySite As CALTATEC.OBTELIN.DropBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents dbOtherDirectLabor As CALTATEC.OBTELIN.DropBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents dbIndirect As CALTATEC.OBTELIN.DropBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents dbBPOther As CALTATEC.OBTELIN.DropBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents dbBPLabor As CALTATEC.OBTELIN.DropBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents dbOtherDirect As CALTATEC.OBTELIN.DropBox
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents dbSubcontractor As CALTATEC.OBTELIN.DropBox
    Friend WithEvents Label10 As System.Windows.Forms.Label

End Class
