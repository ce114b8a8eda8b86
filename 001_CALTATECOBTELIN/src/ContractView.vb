' Presents a flattened, sorted list of jobs in a list view and edits each job's contract details
' and direct-cost budget estimates in the panel beside it. On load, the form builds one label or
' text box row per direct-cost account, wires the contract-type radio buttons and fills the list.
' Changing the selection calls ShowSelected, which shows a layout for no job, one job or several
' jobs. Validated handlers on the edit controls write values straight into the selected Job, and
' UpdateListView copies contract changes back into the list rows. The filter and search fields are
' shared by the toolbar handlers and UpdateDisplay, and the model is saved when the form is
' deactivated or FileSave is called.
Imports Infragistics.Win.UltraWinToolbars
Imports System.Xml
Imports System.Drawing.Font

Public Class ContractView
    Implements IView

    ''' <summary>
    ''' Built and sorted once in Load; UpdateDisplay only filters this list and never reads the
    ''' model again.
    ''' </summary>
    Private AllJobs As List(Of Job)
    Private _SearchText As String = ""
    ''' <summary>
    ''' UpdateDisplay handles "ActiveCustomers", "VisibleCustomers" and "AllContracts"; any other
    ''' value, such as the "" set by Search, lets every job through.
    ''' </summary>
    Private _Filter As String = "ActiveCustomers"
    ''' <summary>
    ''' Maps contract type values to display text for the list view's second column.
    ''' </summary>
    Private TypeLabels As Dictionary(Of Integer, String)
    ''' <summary>
    ''' Applied by RenderDirectCostEntry to parent account labels, so it must exist before
    ''' LoadDirectCostEntry runs.
    ''' </summary>
    Private _BoldFont As Font

    Private Sub ContractView_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load

        Me.Icon = My.Resources.contract
        Me.BackColor = Color.White
        txtJobName.Font = New Font(Me.Font, Drawing.FontStyle.Bold)

        ' Keys are the integer values of ContractTypeEnum, which is why
        ' TypeLabels(Job.ContractType) works as a lookup.
        TypeLabels = EnumUtil.ToLabelDictionary(GetType(ContractTypeEnum))

        AllJobs = Services.Model.Jobs.Flatten()
        AllJobs.Sort(New JobSorter())

        ' Add handlers for the contract type radio buttons.

        Dim rb As RadioButton
        ' Each radio button's Tag holds a contract type value, which SetContractTypeButton and
        ' SetContractTypeFromButton compare and read.
        For Each rb In gbContractType.Controls
            AddHandler rb.Click, AddressOf ContractTypeOptionClick
        Next

        SplitContainer1.SplitterDistance = 300

        ' Create the "bold" font.
        _BoldFont = New Font(Font, System.Drawing.FontStyle.Bold)
        ' The cost rows are built once, before the first selection, so ShowSingle only needs to
        ' fill the existing text boxes.
        LoadDirectCostEntry()
        UpdateDisplay()

    End Sub

    Private Sub ContractView_Deactivate(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Deactivate
        ' Saves the model whenever the form loses focus; any exception is caught and dropped, so
        ' deactivation always finishes.
        Try
            UpdateSelectedJobs()
            Services.Model.Save()
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Constructs the direct cost entry controls.
    ''' </summary>
    Private Sub LoadDirectCostEntry()

        RenderDirectCostEntry(pnlDirectCosts, Services.Model.Accounts, 16, 10)

    End Sub

    ''' <summary>
    ''' Lays out one row per account flagged as a direct cost and recurses into child accounts,
    ''' returning the next free y. For example, from (16, 10), a parent gets a bold label at (16,
    ''' 10) and its first leaf child gets a label at (32, 39), a text box at left 228 and returns y
    ''' 68. An account without the flag is skipped together with its whole subtree.
    ''' </summary>
    Private Function RenderDirectCostEntry( _
            ByVal container As Control, _
            ByVal list As AccountList, _
            ByVal x As Integer, ByVal y As Integer) As Integer

        Dim xIndent As Integer = 16
        Dim fldHeight As Integer = 29

        For Each acc As Account In list
            If acc.InReportingCategory(ReportingCategoryFlags.DirectCost) Then

                Dim lbl As New Label()
                lbl.Text = acc.Name
                lbl.AutoSize = False
                lbl.Width = 180
                lbl.Height = 18
                lbl.AutoEllipsis = True
                lbl.Left = x
                lbl.Top = y
                container.Controls.Add(lbl)

                If acc.HasChildren Then
                    lbl.Font = _BoldFont
                    ' Children are indented 16 pixels, and the indent is removed after the
                    ' recursive call so siblings keep the parent's x.
                    x += xIndent

                    y += fldHeight
                    y = RenderDirectCostEntry(container, acc.Accounts, x, y)
                    x -= xIndent
                Else
                    Dim txt As New TextBox()
                    ' The account id in Tag is the key ShowSingle uses to look up estimates and
                    ' txtEstimate_Validated uses to store them.
                    txt.Tag = acc.id
                    ' Placed past the 180-pixel label plus one indent, so the text boxes of deeper
                    ' levels shift right with their labels.
                    txt.Left = x + 180 + xIndent
                    txt.Top = y
                    txt.Width = 100
                    txt.Height = fldHeight
                    container.Controls.Add(txt)
                    AddHandler txt.Validated, AddressOf txtEstimate_Validated

                    y += fldHeight
                End If

            End If
        Next

        Return y

    End Function

    ''' <summary>
    ''' Updates the job list, applying filters and search on the contract listview.
    ''' </summary>
    Private Sub UpdateDisplay()
        Dim include As Boolean

        Dim any As Boolean = False
        Dim list As New List(Of ListViewItem)

        ' The filter picks a first value for include, and a search can then replace it.
        For Each Job As Job In AllJobs
            include = True

            Select Case _Filter
                Case "ActiveCustomers"
                    include = Job.IsActive
                Case "VisibleCustomers"
                    include = Not Job.Excluded
                Case "AllContracts"
                    include = (Job.ContractType <> ContractTypeEnum.None)
            End Select

            ' A non-empty search replaces the filter result entirely, so with "abc" a job matching
            ' no filter is still listed if its name contains "ABC" in any case.
            If Not String.IsNullOrEmpty(_SearchText) Then
                include = (Job.Name.IndexOf(_SearchText, StringComparison.CurrentCultureIgnoreCase) >= 0)
            End If

            If include Then
                Dim item As New ListViewItem()
                item.Text = Indent(Job.Name, Job.Level)
                item.Tag = Job
                ' Every row always gets two subitems, so UpdateListView can rely on SubItems(1)
                ' and SubItems(2) existing.
                If Job.ContractType <> ContractTypeEnum.None Then
                    any = True
                    item.SubItems.Add(TypeLabels(Job.ContractType))
                    item.SubItems.Add(Job.ContractNumber)
                Else
                    item.SubItems.Add("")
                    item.SubItems.Add("")
                End If
                list.Add(item)
            End If

        Next Job

        lv.Items.Clear()
        lv.Items.AddRange(list.ToArray())
        ' With no contracts listed, the type and number columns are sized to their headers rather
        ' than to empty content.
        If any Then
            lv.AutoResizeColumns(ColumnHeaderAutoResizeStyle.ColumnContent)
        Else
            lv.Columns(0).AutoResize(ColumnHeaderAutoResizeStyle.ColumnContent)
            lv.Columns(1).AutoResize(ColumnHeaderAutoResizeStyle.HeaderSize)
            lv.Columns(2).AutoResize(ColumnHeaderAutoResizeStyle.HeaderSize)
        End If

        ' Selecting the first row raises SelectedIndexChanged, which fills the edit panel through
        ' ShowSelected.
        If lv.Items.Count > 0 Then
            lv.Items(0).Selected = True
        End If
    End Sub

    ''' <summary>
    ''' Pads four spaces per hierarchy level, so a level-2 job shows with eight leading spaces.
    ''' </summary>
    Private Function Indent(ByVal Text As String, ByVal Level As Integer) As String
        Dim builder As New System.Text.StringBuilder()
        builder.Append(" "c, Level * 4)
        builder.Append(Text)
        Return builder.ToString()
    End Function

    Public ReadOnly Property ConnectionRequired() As Boolean Implements IView.ConnectionRequired
        Get
            Return True
        End Get
    End Property

    Public Sub Display(ByVal Parms As CommandParameterCollection) Implements IView.Display
    End Sub

    Public ReadOnly Property FeatureLevel() As Integer Implements IView.FeatureLevel
        Get
            Return 0
        End Get
    End Property

    ''' <summary>
    ''' Returns Nothing unless exactly one row is selected, so the Validated handlers write to a job
    ''' only when a single job is selected.
    ''' </summary>
    Private ReadOnly Property SelectedJob() As Job
        Get
            If lv.SelectedItems.Count = 1 Then
                Return DirectCast(lv.SelectedItems(0).Tag, Job)
            Else
                Return Nothing
            End If
        End Get
    End Property

    Public Sub Init(ByVal Config As XmlElement) Implements IView.Init
        Dim builder As New ToolbarBuilder()
        builder.Config = UIConfig.SelectSingleNode(Config, "ui:Toolbars")
        builder.Manager = ToolbarManager
        builder.Owner = Me
        builder.ResourceManager = My.Resources.ResourceManager
        builder.Build()
    End Sub

    ''' <summary>
    ''' The search runs when the user leaves the toolbar text box, not on each keystroke.
    ''' </summary>
    Private Sub ToolbarManager_AfterToolExitEditMode(ByVal sender As Object, ByVal e As AfterToolExitEditModeEventArgs) Handles ToolbarManager.AfterToolExitEditMode
        If e.Tool.Key = "ContractViewSearchText" Then
            _SearchText = DirectCast(e.Tool, TextBoxTool).Text
            UpdateDisplay()
        End If
    End Sub

    ''' <summary>
    ''' A tool's Tag holds a command string. For state buttons, "[Value]" is replaced by the checked
    ''' state converted to "True" or "False" before the command runs.
    ''' </summary>
    Private Sub ToolbarManager_ToolClick(ByVal sender As Object, ByVal e As ToolClickEventArgs) Handles ToolbarManager.ToolClick
        Dim Tool As ToolBase = GetTool(e.Tool.Key)
        If Tool IsNot Nothing AndAlso Tool.Tag IsNot Nothing Then
            Dim Cmd As String = CType(Tool.Tag, String)
            If Not String.IsNullOrEmpty(Cmd) Then
                If TypeOf (e.Tool) Is StateButtonTool Then
                    Cmd = Cmd.Replace("[Value]", CType(DirectCast(e.Tool, StateButtonTool).Checked, String))
                End If
                CommandProcessor.Execute(Cmd)
            End If
        End If
    End Sub

    Private Function GetTool(ByVal Key As String) As ToolBase
        Dim Index As Integer = ToolbarManager.Tools.IndexOf(Key)
        If Index >= 0 Then
            Return ToolbarManager.Tools(Index)
        Else
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' The search text is cleared because a non-empty search would otherwise override the new
    ''' filter in UpdateDisplay.
    ''' </summary>
    Public Sub SetFilter(ByVal sender As Object, ByVal e As CommandEventArgs)
        ' Clear the search text.
        DirectCast(GetTool("ContractViewSearchText"), TextBoxTool).Text = ""
        _SearchText = ""

        _Filter = CType(e.Command.Parameters("Value"), String)
        UpdateDisplay()
    End Sub

    Public Sub Search(ByVal sender As Object, ByVal e As CommandEventArgs)
        ' The filter is cleared, so if the search text is empty every job is listed.
        _Filter = ""
        Dim tool As TextBoxTool = DirectCast(GetTool("ContractViewSearchText"), TextBoxTool)
        If tool IsNot Nothing Then
            _SearchText = tool.Text
            UpdateDisplay()
        End If
    End Sub

    Private Sub lv_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lv.SelectedIndexChanged
        ShowSelected()
    End Sub

    Private Sub ShowNone()
        txtJobName.Visible = False
        chkExclude.Visible = False
        gbContractType.Visible = False
        gbDetail.Visible = False
        gbBudget.Visible = False
    End Sub

    ''' <summary>
    ''' Every panel group is made visible again because ShowNone and ShowMultiple may have hidden
    ''' them.
    ''' </summary>
    Private Sub ShowSingle(ByVal Job As Job)
        ' Set up the controls on the right-hand side, where all
        ' the juicy details are entered.

        txtJobName.Visible = True
        txtJobName.Text = Job.Name

        chkExclude.Visible = True
        chkExclude.Checked = Job.Excluded
        ' A job whose parent is excluded cannot be included on its own, so the box is locked.
        If Job.ParentJob IsNot Nothing AndAlso Job.ParentJob.Excluded Then
            chkExclude.Enabled = False
        Else
            chkExclude.Enabled = True
        End If

        gbContractType.Visible = True
        SetContractTypeButton(Job.ContractType)

        gbDetail.Visible = True

        ' A job with no contract type gets blank, disabled detail fields.
        If Job.ContractType = ContractTypeEnum.None Then
            txtContractNumber.Text = ""
            txtJobNumber.Text = ""
            txtContractDescription.Text = ""
            txtFunded.Text = ""
            txtCeiling.Text = ""
            txtInceptionDate.Text = ""
            txtExpirationDate.Text = ""
            gbDetail.Enabled = False
        Else
            txtContractNumber.Text = Job.ContractNumber
            txtJobNumber.Text = Job.JobNumber
            txtContractDescription.Text = Job.ContractDescription
            txtFunded.Text = Converter.FormatCurrency(Job.TotalFundedAmount)
            txtCeiling.Text = Converter.FormatCurrency(Job.ContractCeiling)
            ' Comparing with Nothing tests against the default DateTime, so an unset date shows as
            ' blank.
            If Job.InceptionDate > Nothing Then
                txtInceptionDate.Text = Converter.FormatDate(Job.InceptionDate)
            Else
                txtInceptionDate.Text = ""
            End If
            If Job.ExpirationDate > Nothing Then
                txtExpirationDate.Text = Converter.FormatDate(Job.ExpirationDate)
            Else
                txtExpirationDate.Text = ""
            End If
            gbDetail.Enabled = True

        End If

        ' Now the texboxes for budget direct costs.
        For Each ctrl In pnlDirectCosts.Controls
            If TypeOf (ctrl) Is TextBox Then
                Dim tb As TextBox = CType(ctrl, TextBox)
                ' A zero estimate shows as an empty box, matching what txtEstimate_Validated does
                ' after an edit.
                Dim value As Object = Job.GetAccountEstimate(tb.Tag)
                If value = 0 Then
                    tb.Text = ""
                Else
                    tb.Text = Converter.FormatCurrency(CType(value, Double))
                End If
            End If
        Next

        gbBudget.Visible = True
    End Sub

    ''' <summary>
    ''' Only the contract type and Exclude controls apply to several jobs. The name, detail and
    ''' budget groups are hidden.
    ''' </summary>
    Private Sub ShowMultiple(ByVal Jobs As List(Of Job))
        ' Allow changes in Contract Type tab and Exclude checkbox, but nothing else.

        If Jobs.Count = 0 Then
            ShowNone()
        End If

        txtJobName.Visible = False
        gbDetail.Visible = False
        gbBudget.Visible = False

        ' Compute exclude checkbox.
        Dim allExcluded As Boolean = True

        ' Compute contract type.
        Dim allSameType As Integer = Jobs(0).ContractType

        ' allSameType becomes -1 when the types differ; for types 1, 1, 2 it ends as -1, so no
        ' radio button is checked. The loop stops early once both results are settled.
        For Each Job As Job In Jobs
            allExcluded = allExcluded And Job.Excluded
            If Job.ContractType <> allSameType Then
                allSameType = -1
            End If
            If Not allExcluded AndAlso allSameType < 0 Then
                Exit For
            End If
        Next

        txtJobName.Visible = False
        chkExclude.Visible = True
        chkExclude.Enabled = True
        chkExclude.Checked = allExcluded
        SetContractTypeButton(allSameType)

    End Sub

    ''' <summary>
    ''' Decides between the none, single and multiple layouts from the number of selected rows.
    ''' </summary>
    Private Sub ShowSelected()
        If lv.SelectedItems.Count = 0 Then
            ShowNone()
            Exit Sub
        End If

        If lv.SelectedItems.Count = 1 Then
            ShowSingle(lv.SelectedItems(0).Tag)
            Exit Sub
        End If

        Dim list As New List(Of Job)
        For Each item As ListViewItem In lv.SelectedItems
            list.Add(item.Tag)
        Next

        ShowMultiple(list)
    End Sub

    ''' <summary>
    ''' Checks only the button whose Tag equals the type; the mixed-type value -1 leaves all buttons
    ''' unchecked.
    ''' </summary>
    Private Sub SetContractTypeButton(ByVal ContractType As Integer)
        ' Set the contract type by activating the appropriate button.
        Dim rb As RadioButton
        For Each rb In gbContractType.Controls
            If rb.Tag = ContractType Then
                rb.Checked = True
            Else
                rb.Checked = False
            End If
        Next
    End Sub

    ''' <summary>
    ''' The type is written first, then the panel is redrawn, so the detail group is enabled or
    ''' cleared to match the new type.
    ''' </summary>
    Private Sub ContractTypeOptionClick(ByVal sender As Object, ByVal e As EventArgs)
        SetContractTypeFromButton()
        ShowSelected()
    End Sub

    Private Sub SetContractTypeFromButton()
        If lv.SelectedItems.Count = 0 Then Exit Sub

        ' Stays -1 when no button is checked, and the method then leaves the jobs unchanged.
        Dim ContractType As Integer = -1

        Dim rb As RadioButton
        For Each rb In gbContractType.Controls
            If rb.Checked Then
                ContractType = rb.Tag
                Exit For
            End If
        Next

        If ContractType < 0 Then Exit Sub

        ' Update the jobs.
        Dim item As ListViewItem
        For Each item In lv.SelectedItems
            ' Every selected job gets the same type, and its row text is refreshed right away.
            DirectCast(item.Tag, Job).ContractType = ContractType
            UpdateListView(item.Tag)
        Next

    End Sub

    Private Sub txtContractDescription_Validated(ByVal sender As Object, ByVal e As EventArgs) Handles txtContractDescription.Validated
        If SelectedJob IsNot Nothing Then
            SelectedJob.ContractDescription = Me.txtContractDescription.Text
        End If
    End Sub


    Private Sub txtContractNumber_Validated(ByVal sender As Object, ByVal e As EventArgs) Handles txtContractNumber.Validated
        If SelectedJob IsNot Nothing Then
            SelectedJob.ContractNumber = Me.txtContractNumber.Text
            ' The contract number appears in the list's third column, so the row is refreshed too.
            UpdateListView(SelectedJob)
        End If
    End Sub

    Private Sub txtJobNumber_Validated(ByVal sender As Object, ByVal e As EventArgs) Handles txtJobNumber.Validated
        If SelectedJob IsNot Nothing Then
            SelectedJob.JobNumber = Me.txtJobNumber.Text
        End If
    End Sub

    Public Sub FileSave()
        Services.Model.Save()
    End Sub

    Private Sub txtInceptionDate_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtInceptionDate.Validated
        If SelectedJob IsNot Nothing Then
            ' Text that parses as a date is stored and shown again in the standard format;
            ' anything else clears the stored date to the default and blanks the box.
            If IsDate(Me.txtInceptionDate.Text) Then
                SelectedJob.InceptionDate = DateTime.Parse(Me.txtInceptionDate.Text)
                Me.txtInceptionDate.Text = Converter.FormatDate(SelectedJob.InceptionDate)
            Else
                SelectedJob.InceptionDate = Nothing
                Me.txtInceptionDate.Text = ""
            End If
        End If
    End Sub

    Private Sub txtExpirationDate_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtExpirationDate.Validated
        If SelectedJob IsNot Nothing Then
            If IsDate(Me.txtExpirationDate.Text) Then
                SelectedJob.ExpirationDate = DateTime.Parse(Me.txtExpirationDate.Text)
                Me.txtExpirationDate.Text = Converter.FormatDate(SelectedJob.ExpirationDate)
            Else
                SelectedJob.ExpirationDate = Nothing
                Me.txtExpirationDate.Text = ""
            End If
        End If
    End Sub

    Private Sub txtFunded_Validated(ByVal sender As Object, ByVal e As EventArgs) Handles txtFunded.Validated
        If SelectedJob IsNot Nothing Then
            ' The stored amount is shown again through FormatCurrency, so the box always shows the
            ' normalized value.
            SelectedJob.TotalFundedAmount = Converter.DoubleFromCurrencyString(txtFunded.Text)
            txtFunded.Text = Converter.FormatCurrency(SelectedJob.TotalFundedAmount)
        End If
    End Sub

    Private Sub txtCeiling_Validated(ByVal sender As Object, ByVal e As EventArgs) Handles txtCeiling.Validated
        If SelectedJob IsNot Nothing Then
            SelectedJob.ContractCeiling = Converter.DoubleFromCurrencyString(txtCeiling.Text)
            txtCeiling.Text = Converter.FormatCurrency(SelectedJob.ContractCeiling)
        End If
    End Sub


    ''' <summary>
    ''' Applies the checkbox state to every selected row, which is why ShowMultiple leaves it
    ''' enabled.
    ''' </summary>
    Private Sub chkExclude_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkExclude.Click
        For Each item As ListViewItem In lv.SelectedItems
            DirectCast(item.Tag, Job).Excluded = chkExclude.Checked
        Next
    End Sub

    Private Sub UpdateSelectedJobs()

        '' No action.

    End Sub

    ''' <summary>
    ''' Finds the row by reference to the Job and rewrites both contract columns in the same way
    ''' UpdateDisplay builds them.
    ''' </summary>
    Private Sub UpdateListView(ByVal Job As Job)
        For Each item As ListViewItem In lv.Items
            If item.Tag Is Job Then
                If Job.ContractType = ContractTypeEnum.None Then
                    item.SubItems(1).Text = ""
                    item.SubItems(2).Text = ""
                Else
                    item.SubItems(1).Text = TypeLabels(Job.ContractType)
                    item.SubItems(2).Text = Job.ContractNumber
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Handles every cost text box built by RenderDirectCostEntry; the sender's Tag selects the
    ''' account.
    ''' </summary>
    Private Sub txtEstimate_Validated(sender As Object, e As EventArgs)
        If SelectedJob IsNot Nothing Then
            Dim txt As TextBox = CType(sender, TextBox)
            If Not String.IsNullOrEmpty(txt.Tag) Then

                Dim acctId As String = txt.Tag.ToString()
                Dim val As Double = Converter.DoubleFromCurrencyString(txt.Text)

                ' An existing estimate is overwritten and a new account id is added. The value is
                ' stored as Decimal, and zero is kept as 0 rather than removed.
                If SelectedJob.DirectCostEstimate.ContainsKey(acctId) Then
                    SelectedJob.DirectCostEstimate(acctId) = CDec(val)
                Else
                    SelectedJob.DirectCostEstimate.Add(acctId, CDec(val))
                End If

                If val = 0 Then
                    txt.Text = ""
                Else
                    txt.Text = Converter.FormatCurrency(val)
                End If

            End If
        End If
    End Sub

End Class
