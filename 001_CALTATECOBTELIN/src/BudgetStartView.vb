''' <summary>
''' Builds a budget start page: once Budget is set, InitView shows the budget name, fills two
''' flow-panel columns with bold headings and icon links whose command strings open other views or
''' reports, and then narrows or widens each column to fit its longest entry. UpdateDisplay only
''' refreshes the title, and ApplyChanges does nothing, so the page keeps no editable state.
''' InitView reads Budget.Name first, so Budget must be assigned before it runs.
''' </summary>
Public Class BudgetStartView
    Implements IBudgetSubView

#Region " Properties "

    Public Property Budget() As Budget Implements IBudgetSubView.Budget
    Public Property BudgetView() As BudgetView Implements IBudgetSubView.BudgetView

#End Region

#Region " Constants "

    ''' <summary>
    ''' Starting width for headings, links and dividers; SizeColumn later overwrites the width of
    ''' every control in a column.
    ''' </summary>
    Private LabelWidth As Integer = 266
    Private ItemHeight As Integer = 36
    Private IconSize As Integer = 32

#End Region

#Region " Methods "

    Public Sub InitView() Implements IBudgetSubView.InitView

        Me.lblTitle.Text = Me.Budget.Name

        LoadControls()

        SizeColumns()

    End Sub

    Public Sub UpdateDisplay() Implements IBudgetSubView.UpdateDisplay

        Me.lblTitle.Text = Me.Budget.Name

    End Sub

    Public Sub ApplyChanges() Implements IBudgetSubView.ApplyChanges

    End Sub

#End Region

#Region " Control Logic "

    Private Sub LoadControls()

        ' The doubled ampersand shows one literal "&", since a single one would mark a mnemonic in
        ' the label.
        AddHeading(Me.FlowPanel1, "Setup && Configuration")
        ' Commands take the form "view:Action?Name=Target", and AddLink turns each image name into
        ' a 32-pixel resource key.
        AddLink(Me.FlowPanel1, "Parameters", "preferences", "view:OpenView?Name=Settings")
        AddLink(Me.FlowPanel1, "Tax Rates", "tax_rate", "view:OpenView?Name=TaxRates")
        AddLink(Me.FlowPanel1, "Personnel", "businesspeople", "view:OpenView?Name=Personnel")
        AddLink(Me.FlowPanel1, "Contracts", "contract", "view:OpenView?Name=Contracts")
        AddLink(Me.FlowPanel1, "Accounts", "text_tree", "view:OpenView?Name=Accounts")
        AddLink(Me.FlowPanel1, "Proposed Contracts", "document", "view:OpenView?Name=Proposals")

        AddHeading(Me.FlowPanel2, "Reports")
        AddLink(Me.FlowPanel2, "Provisional Rate Calculation", "document_plain", "view:OpenReport?Name=IndirectRates")
        AddLink(Me.FlowPanel2, "Labor and Benefits by Employee", "document_plain", "view:OpenReport?Name=BudgetEmployeeExpense")
        AddLink(Me.FlowPanel2, "Budget to Actual Summary", "document_plain", "view:OpenReport?Name=BudgetAccountSummary")
        AddLink(Me.FlowPanel2, "Budget to Actual Detail", "document_plain", "view:OpenReport?Name=BudgetAccountDetail")
        AddLink(Me.FlowPanel2, "Contract Budget", "document_plain", "view:OpenReport?Name=BudgetJobSummary")
        AddLink(Me.FlowPanel2, "Contract Budget to Actual", "document_plain", "view:OpenReport?Name=BudgetJobToActual")
        AddLink(Me.FlowPanel2, "Billing Rates by Job Title", "document_plain", "view:OpenReport?Name=HourlyCostByJobTitle")

        ' This link sits in the Reports column but uses OpenView rather than OpenReport.
        AddLink(Me.FlowPanel2, "Organization Chart", "org_chart", "view:OpenView?Name=OrgChart")

    End Sub

    Private Sub AddHeading(ByVal Panel As FlowLayoutPanel, ByVal Text As String, Optional ByVal NodeTest As String = "")

        ' A count of zero converts to False and hides the heading; every call here omits NodeTest,
        ' so each heading is shown.
        If String.IsNullOrEmpty(NodeTest) OrElse UIConfig.SelectNodes(NodeTest).Count Then

            Dim Label As New Label
            Label.AutoSize = True
            Label.Font = New Font(Me.Font, FontStyle.Bold)
            Label.Text = Text
            Label.Size = New Size(LabelWidth, Me.ItemHeight)
            ' The 16-pixel top padding with bottom-left alignment sets the heading text down
            ' against the divider that follows.
            Label.Padding = New Padding(0, 16, 0, 0)
            Label.TextAlign = ContentAlignment.BottomLeft
            Panel.Controls.Add(Label)

            ' Both ends share one colour, so the divider is a flat green rule.
            Dim Line As New Line
            Line.Size = New Size(LabelWidth, 3)
            Line.Thickness = 1
            Line.StartColor = AppStyle.Green1
            Line.EndColor = AppStyle.Green1
            Panel.Controls.Add(Line)

        End If

    End Sub

    Private Sub AddLink(ByVal Panel As FlowLayoutPanel, ByVal Text As String, ByVal Image As String, ByVal Command As String)

        Dim Link As New ImageLink
        Link.Text = Text
        Link.Command = Command
        ' For example "tax_rate" loads "tax_rate_32"; an empty image name leaves the link without
        ' an icon.
        If Not String.IsNullOrEmpty(Image) Then Link.Image = My.Resources.ResourceManager.GetObject(Image & "_32")
        Link.Size = New Size(LabelWidth, Me.ItemHeight)

        Panel.Controls.Add(Link)

    End Sub

    ''' <summary>
    ''' FlowPanel3 receives no controls here, so its width comes only from measuring an empty string
    ''' plus the fixed margins.
    ''' </summary>
    Private Sub SizeColumns()

        SizeColumn(Me.FlowPanel1)
        SizeColumn(Me.FlowPanel2)
        SizeColumn(Me.FlowPanel3)

    End Sub

    Private Sub SizeColumn(ByVal Panel As FlowLayoutPanel)

        ' The longest text is chosen by character count, not drawn width; on a tie the earlier
        ' control wins.
        Dim ItemText As String = ""
        For Each Item As Control In Panel.Controls

            If TypeOf Item Is ImageLink Then

                If CType(Item, ImageLink).Text.Length > ItemText.Length Then ItemText = CType(Item, ImageLink).Text

            ElseIf TypeOf Item Is Label Then

                If CType(Item, Label).Text.Length > ItemText.Length Then ItemText = CType(Item, Label).Text

            End If

        Next

        Dim ItemTextSize As SizeF = StringSize(ItemText)
        ' If the text measures 200 pixels, controls become 200 + 32 + 16 = 248 wide and the column
        ' 264.
        Dim ControlWidth As Integer = ItemTextSize.Width + Me.IconSize + 16
        Dim ColumnWidth As Integer = ControlWidth + 16

        ' Divider lines are resized too, so they span the same width as the links.
        For Each Item As Control In Panel.Controls
            Item.Width = ControlWidth
        Next

        Panel.Width = ColumnWidth

    End Sub

    Private Function StringSize(ByVal s As String) As SizeF

        ' Text is measured in the bold heading font, with a 1000-pixel wrap width.
        Dim G As Graphics = Me.CreateGraphics
        Dim F As New Font(Me.Font, FontStyle.Bold)
        Dim Size As SizeF = G.MeasureString(s, F, 1000)
        F.Dispose()
        G.Dispose()
        Return Size

    End Function

#End Region

End Class
