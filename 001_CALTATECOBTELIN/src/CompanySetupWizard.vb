''' <summary>
''' Runs a multi-page wizard that sets up a company's accounts from a cost model. The model is
''' either picked from a catalog read from models.xml or loaded from an XML file the user chooses.
''' The wizard shows the model's account tree, where the user picks which accounts to import and
''' edits their names and numbers, then creates those accounts through query objects, saves the
''' edited model and reloads Services.Model. The three buttons' Tags hold the names of public
''' methods, which DoAction invokes by reflection, so each Show... method wires the next step by
''' setting those Tags. The model document _Model and the namespace manager nm are shared by the
''' tree, the edit handlers and the import, and each tree node holds a reference to its Account
''' element, so checks and edits are written straight into the XML. Changing the model choice or the
''' facilities option sets _Model to Nothing and clears the tree, so the next step reloads the model
''' from scratch.
''' </summary>
Public Class CompanySetupWizard
    ''' <summary>
    ''' Set by CancelImport while processing runs, polled by ImportAccount before each account, and
    ''' reset at the start of ProcessImport.
    ''' </summary>
    Private _ImportCancelled As Boolean = False
    ''' <summary>
    ''' Catalog of selectable models; it stays Nothing until the Choose Model page is first shown,
    ''' and ModelOptionCheckChanged ignores events until it is set.
    ''' </summary>
    Private _Models As Xml.XmlDocument
    ''' <summary>
    ''' Model being edited and imported; Nothing means DoLoadModel must load it again.
    ''' </summary>
    Private _Model As Xml.XmlDocument
    ''' <summary>
    ''' Maps the "cm" prefix to CostModel.NAMESPACE_URI for every XPath query against _Model; it is
    ''' rebuilt whenever _Model is loaded.
    ''' </summary>
    Private nm As Xml.XmlNamespaceManager
    Private _BaseModelName As String = ""
    Private _SelectedModelNameX As String = ""
    ''' <summary>
    ''' _TotalAccounts counts the accounts flagged Import='True', and _AccountsDone counts those
    ''' created so far; their ratio drives the progress bar.
    ''' </summary>
    Private _TotalAccounts As Integer = 0
    Private _AccountsDone As Integer = 0

    ''' <summary>
    ''' The selection is stored as the Tag of a radio button in pnlModelOptions; the getter returns
    ''' an empty string when no button is checked.
    ''' </summary>
    Private Property SelectedModel() As String
        Get
            ' Each control is cast to RadioButton, so the panel must hold only radio buttons.
            For Each rb As RadioButton In pnlModelOptions.Controls
                If rb.Checked Then Return rb.Tag
            Next
            Return String.Empty
        End Get
        Set(ByVal value As String)
            For Each rb As RadioButton In pnlModelOptions.Controls
                ' Checking a button raises CheckedChanged, so ModelOptionCheckChanged then updates
                ' BaseModelName, the description and the Next action.
                If rb.Tag = value Then rb.Checked = True
            Next
        End Set
    End Property

    Private Property BaseModelName() As String
        Get
            Return _BaseModelName
        End Get
        Set(ByVal value As String)
            _BaseModelName = value
        End Set
    End Property

    ''' <summary>
    ''' Resource name handed to ResourceLoader: with the facilities box checked, a base name
    ''' "standard" becomes "f_standard"; with no base name it is empty.
    ''' </summary>
    Private ReadOnly Property SelectedModelName() As String
        Get
            If String.IsNullOrEmpty(BaseModelName) Then
                Return String.Empty
            ElseIf chkFacilities.Checked = True Then
                Return "f_" & BaseModelName
            Else
                Return BaseModelName
            End If
        End Get
    End Property

    Private Sub CompanySetupWizard_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ShowStart()
    End Sub

    ''' <summary>
    ''' Builds one auto-sized radio button per Model element, tagged with its Name attribute, and
    ''' selects the first model as the default.
    ''' </summary>
    Private Sub LoadModels()
        Dim DefaultModel As String = ""
        _Models = ResourceLoader.GetConfigFile("models.xml")
        For Each MXML As Xml.XmlElement In _Models.SelectNodes("/CostModels/Model")
            Dim rb As New System.Windows.Forms.RadioButton
            ' A single ampersand in a control caption marks a mnemonic, so it is doubled to show
            ' literally.
            rb.Text = MXML.GetAttribute("Caption").Replace("&", "&&")
            rb.Tag = MXML.GetAttribute("Name")
            rb.AutoSize = True
            rb.Padding = New Padding(0, 0, 0, 0)
            If DefaultModel = "" Then DefaultModel = rb.Tag
            pnlModelOptions.Controls.Add(rb)
            AddHandler rb.CheckedChanged, AddressOf ModelOptionCheckChanged
        Next
        ' Runs after _Models is assigned, so the CheckedChanged handler passes its _Models check
        ' and fills in the description.
        SelectedModel = DefaultModel
    End Sub

#Region "Page Transitions"
    Public Sub ShowStart()
        SetButton1(False)
        SetButton2(True, True, "", "ShowChooseModel")
        SetButton3(True, True, "", "DoCancel")
        tbc.SelectedTab = tbc.Tabs("Start")
    End Sub
    Public Sub ShowChooseModel()
        ' The catalog is read only once; returning to this page reuses the existing buttons.
        If _Models Is Nothing Then LoadModels()
        SetButton1(True, True, "", "ShowStart")
        ' Next leads to the file import page only for the CUSTOM entry; ModelOptionCheckChanged
        ' makes the same switch when the choice changes while this page is shown.
        If SelectedModel = "CUSTOM" Then
            SetButton2(True, True, "", "ShowImportModel")
        Else
            SetButton2(True, True, "", "DoLoadModel")
        End If
        SetButton3(True, True, "", "DoCancel")
        tbc.SelectedTab = tbc.Tabs("ChooseModel")
    End Sub
    Public Sub ShowImportModel()
        SetButton1(True, True, "", "ShowChooseModel")
        ' Next starts enabled only if the path already names an existing file;
        ' txtTemplateFile_TextChanged keeps it in step as the path changes.
        SetButton2(True, System.IO.File.Exists(txtTemplateFile.Text), "", "DoImportModel")
        SetButton3(True, True, "", "DoCancel")
        tbc.SelectedTab = tbc.Tabs("ImportModel")
    End Sub
    Public Sub ShowFinished()
        SetButton1(False)
        SetButton2(False)
        SetButton3(True, True, "Close", "DoCancel")
        lblFinished.Text = "Company setup completed successfully"
        tbc.SelectedTab = tbc.Tabs("Finished")
    End Sub
    Public Sub ShowCancelled()
        SetButton1(False)
        SetButton2(False)
        SetButton3(True, True, "Close", "DoCancel")
        lblFinished.Text = "Company setup was cancelled"
        tbc.SelectedTab = tbc.Tabs("Finished")
    End Sub
#End Region

#Region "Import/Load Model"
    ''' <summary>
    ''' Loads the chosen file into a new _Model and clears the tree so ShowModel rebuilds it from
    ''' this document; any load failure goes to the Error page.
    ''' </summary>
    Public Sub DoImportModel()
        If Not System.IO.File.Exists(txtTemplateFile.Text) Then
            SetError("Can't find file '{0}'", txtTemplateFile.Text)
            Return
        End If
        Try
            _Model = New Xml.XmlDocument
            _Model.Load(txtTemplateFile.Text)
            tvAccounts.Nodes.Clear()
            nm = New Xml.XmlNamespaceManager(_Model.NameTable)
            nm.AddNamespace("cm", CostModel.NAMESPACE_URI)
            ShowModel()
        Catch ex As Exception
            SetError("{0}", ex.Message)
        End Try
    End Sub

    Public Sub DoLoadModel()
        ' An already loaded model is reused, so the user's checks and edits survive moving Back
        ' and Next.
        If _Model IsNot Nothing Then
            ShowModel()
            Return
        End If
        Try
            ' Reads the embedded resource named by SelectedModelName, which depends on both the
            ' model choice and the facilities box.
            Using x As New Xml.XmlTextReader(ResourceLoader.GetResourceStream(Me.SelectedModelName))
                _Model = New Xml.XmlDocument
                _Model.Load(x)
            End Using
            nm = New Xml.XmlNamespaceManager(_Model.NameTable)
            nm.AddNamespace("cm", CostModel.NAMESPACE_URI)
            ShowModel()
        Catch ex As Exception
            SetError("Error loading company template. {0}", ex.Message)
        End Try
    End Sub

    Public Sub DoCancel()
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub
#End Region

#Region "Edit Model"
    Public Sub ShowReady()
        SetButton1(True, True, "", "ShowModel")
        ' Next on the Ready page starts the actual import.
        SetButton2(True, True, "", "ProcessImport")
        SetButton3(True, True, "", "DoCancel")
        tbc.SelectedTab = tbc.Tabs("Ready")
    End Sub
    Public Sub ShowError()
        SetButton1(False)
        SetButton2(False)
        SetButton3(True, True, "Close", "DoCancel")
        tbc.SelectedTab = tbc.Tabs("Error")
    End Sub
    Public Sub ShowModel()
        SetButton1(True, True, "", "ShowChooseModel")
        SetButton2(True, True, "", "ShowReady")
        SetButton3(True, True, "", "DoCancel")
        ' The tree is rebuilt only when empty; loaders and option changes clear it, so it survives
        ' Back and Next.
        If tvAccounts.Nodes.Count = 0 Then LoadTree()
        tbc.SelectedTab = tbc.Tabs("ModifyAccounts")
    End Sub

    ''' <summary>
    ''' First marks every account in the model for import, then adds the top-level accounts, and
    ''' AddAccountNode recurses into their children.
    ''' </summary>
    Private Sub LoadTree()
        tvAccounts.Nodes.Clear()

        'Everything gets imported by default
        For Each Xe As Xml.XmlElement In _Model.SelectNodes("//cm:Account", nm)
            ' SetAttribute takes a string, so True is stored as "True", the exact text that
            ' ProcessImport and ImportAccount compare against.
            Xe.SetAttribute("Import", True)
        Next

        For Each xAct As Xml.XmlElement In _Model.SelectNodes("/cm:CostModel/cm:Accounts/cm:Account", nm)
            AddAccountNode(Nothing, xAct)
        Next
    End Sub

    ''' <summary>
    ''' Labels the node "number · name", or just the name when there is no number, and keeps the
    ''' element in Tag so later handlers write back to it.
    ''' </summary>
    Private Sub AddAccountNode(ByVal tParent As TreeNode, ByVal xNode As Xml.XmlElement)
        Dim t As New TreeNode()

        If String.IsNullOrEmpty(xNode.GetAttribute("AccountNumber")) Then
            t.Text = xNode.GetAttribute("Name")
        Else
            t.Text = xNode.GetAttribute("AccountNumber") & " " & "·" & " " & xNode.GetAttribute("Name")
        End If
        ' The blue colour marks an in-use account, and IsRequiredTreeNode later reads that colour
        ' to lock the node's check box.
        If Me.AccountInUse(xNode) Then
            t.ForeColor = Color.Blue
        Else
            t.ForeColor = Color.Black
        End If
        ' Matches the Import='True' that LoadTree already set on every account.
        t.Checked = True
        t.Tag = xNode
        If tParent Is Nothing Then
            tvAccounts.Nodes.Add(t)
        Else
            tParent.Nodes.Add(t)
        End If
        For Each Xe As Xml.XmlElement In xNode.SelectNodes("cm:Accounts/cm:Account", nm)
            AddAccountNode(t, Xe)
        Next
    End Sub

    ''' <summary>
    ''' An account is in use when any CostPool's AccountId or any Component's SourceId equals its id
    ''' attribute.
    ''' </summary>
    Private Function AccountInUse(ByVal xAccount As Xml.XmlElement) As Boolean
        Dim AccountId As String = xAccount.GetAttribute("id")
        If _Model.SelectSingleNode(String.Format("//cm:CostPool[@AccountId='{0}']", AccountId), nm) IsNot Nothing Then
            Return True
        ElseIf _Model.SelectSingleNode(String.Format("//cm:Component[@SourceId='{0}']", AccountId), nm) IsNot Nothing Then
            Return True
        Else
            Return False
        End If
    End Function
#End Region

#Region "Utility Methods"
    Private Sub ButtonClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button1.Click, Button2.Click, Button3.Click
        DoAction(CType(sender, Button).Tag)
    End Sub

    Private Sub DoAction(ByVal Name As String)
        ' GetMethod with only a name finds public methods, so each action in a Tag must be a
        ' Public Sub with no parameters; an empty or unknown name does nothing.
        Dim mi As Reflection.MethodInfo = Me.GetType().GetMethod(Name)
        If (mi IsNot Nothing) Then mi.Invoke(Me, Nothing)
    End Sub

    Private Sub SetError(ByVal Message As String, ByVal ParamArray Parms() As Object)
        ' Message is a composite format string, e.g. ("Can't find file '{0}'", "a.xml") shows
        ' "Can't find file 'a.xml'".
        lblFailure.Text = String.Format(Message, Parms)
        ShowError()
    End Sub

    Private Sub SetButton1(Optional ByVal Visible As Boolean = True, Optional ByVal Enabled As Boolean = True, _
        Optional ByVal Caption As String = "", Optional ByVal Action As String = "")
        ' An empty caption falls back to the default label; SetButton1(False) hides the button and
        ' clears its Tag, so a click would do nothing.
        If Caption = "" Then Caption = "< Back"
        Button1.Visible = Visible
        Button1.Enabled = Enabled
        Button1.Text = Caption
        Button1.Tag = Action
    End Sub

    Private Sub SetButton2(Optional ByVal Visible As Boolean = True, Optional ByVal Enabled As Boolean = True, _
        Optional ByVal Caption As String = "", Optional ByVal Action As String = "")
        If Caption = "" Then Caption = "Next >"
        Button2.Visible = Visible
        Button2.Enabled = Enabled
        Button2.Text = Caption
        Button2.Tag = Action
    End Sub

    Private Sub SetButton3(Optional ByVal Visible As Boolean = True, Optional ByVal Enabled As Boolean = True, _
        Optional ByVal Caption As String = "", Optional ByVal Action As String = "")
        If Caption = "" Then Caption = "Cancel"
        Button3.Visible = Visible
        Button3.Enabled = Enabled
        Button3.Text = Caption
        Button3.Tag = Action
    End Sub

#End Region

#Region "Import Model Page"
    Private Sub ModelOptionCheckChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim rb As RadioButton = CType(sender, RadioButton)
        ' Only the button gaining the check is handled, and only after the catalog is loaded.
        If _Models IsNot Nothing AndAlso rb.Checked AndAlso rb.Tag IsNot Nothing Then
            Me.BaseModelName = rb.Tag
            Dim xModel As Xml.XmlElement = _Models.SelectSingleNode(String.Format("/CostModels/Model[@Name='{0}']", Me.BaseModelName))
            If xModel Is Nothing Then
                lblModelDescription.Text = ""
            Else
                lblModelDescription.Text = CleanText(xModel.SelectSingleNode("Description").InnerText)
            End If

            ' Keeps Next pointing at the right step while this page is showing, because
            ' ShowChooseModel set the Tag only on entry.
            If _BaseModelName = "CUSTOM" Then
                Button2.Tag = "ShowImportModel"
            Else
                Button2.Tag = "DoLoadModel"
            End If

            ' Discarding the loaded model and the tree forces DoLoadModel and ShowModel to load
            ' and rebuild for the new choice.
            _Model = Nothing
            tvAccounts.Nodes.Clear()
        End If
    End Sub

    ''' <summary>
    ''' Collapses each whitespace run to one space, drops leading whitespace and doubles a lone
    ''' ampersand for label display; e.g. "  Cost\n  pools &amp; rates " becomes "Cost pools
    ''' &amp;&amp; rates ".
    ''' </summary>
    Private Function CleanText(ByVal Text As String) As String
        Dim sb As New System.Text.StringBuilder
        Dim Prev As Char = " "c
        For i As Integer = 0 To Text.Length - 1
            If Char.IsWhiteSpace(Text(i)) Then
                If Prev <> " "c Then sb.Append(" ")
                Prev = " "c
            ElseIf Text(i) = "&"c Then
                sb.Append("&"c)
                If Prev <> "&"c Then sb.Append("&"c)
                Prev = "&"c
            Else
                sb.Append(Text(i))
                Prev = Text(i)
            End If
        Next
        Return sb.ToString
    End Function

    Private Sub txtTemplateFile_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtTemplateFile.TextChanged
        ' Next stays enabled only while the text names an existing file.
        If String.IsNullOrEmpty(txtTemplateFile.Text) OrElse Not System.IO.File.Exists(txtTemplateFile.Text) Then
            Button2.Enabled = False
        Else
            Button2.Enabled = True
        End If
    End Sub

    Private Sub cmdBrowseTemplateFile_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdBrowseTemplateFile.Click
        Dim dlgOpen As New OpenFileDialog
        dlgOpen.Filter = "XML Files (*.xml)|*.xml|All Files (*.*)|*.*"
        If dlgOpen.ShowDialog = Windows.Forms.DialogResult.OK Then
            txtTemplateFile.Text = dlgOpen.FileName
        End If
        dlgOpen.Dispose()
    End Sub
#End Region

#Region "Modify Accounts Page"
    Private Sub tvAccounts_AfterCheck(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles tvAccounts.AfterCheck
        ' Only user changes propagate: checking a node also checks its ancestors, and any change
        ' is copied to its descendants. Checks set by code raise this handler again, but those
        ' calls only update their own element.
        If e.Action = TreeViewAction.ByKeyboard Or e.Action = TreeViewAction.ByMouse Then
            If e.Node.Checked Then PropogateCheckUp(e.Node, True)
            PropogateCheckDown(e.Node, e.Node.Checked)
        End If
        ' Each check change, whether made by the user or by code, is written to the element's
        ' Import attribute as "True" or "False".
        If e.Node.Tag IsNot Nothing Then
            CType(e.Node.Tag, Xml.XmlElement).SetAttribute("Import", e.Node.Checked)
        End If

    End Sub

    Private Sub tvAccounts_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles tvAccounts.AfterSelect
        If e.Node.Tag IsNot Nothing Then
            Dim xAct As Xml.XmlElement = e.Node.Tag
            txtAccountName.Text = xAct.GetAttribute("Name")
            txtAccountNumber.Text = xAct.GetAttribute("AccountNumber")
        End If
    End Sub

    Private Sub tvAccounts_BeforeCheck(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewCancelEventArgs) Handles tvAccounts.BeforeCheck
        ' Cancels any check change, including ones made by propagation, on a node that is in use
        ' or has an in-use descendant, so those accounts stay selected.
        If IsRequiredTreeNode(e.Node) Then e.Cancel = True
    End Sub

    Private Function IsRequiredTreeNode(ByVal Node As TreeNode) As Boolean
        ' Recursive test: the node itself is blue, or any node below it is.
        If Node.ForeColor = Color.Blue Then
            Return True
        Else
            For Each n As TreeNode In Node.Nodes
                If IsRequiredTreeNode(n) Then Return True
            Next
            Return False
        End If
    End Function

    ''' <summary>
    ''' Checking a child checks every ancestor up to the root, because ImportAccount never visits
    ''' the children of an unselected account.
    ''' </summary>
    Private Sub PropogateCheckUp(ByVal Node As TreeNode, ByVal Value As Boolean)
        If Node.Parent IsNot Nothing Then
            Node.Parent.Checked = Value
            PropogateCheckUp(Node.Parent, Value)
        End If
    End Sub

    Private Sub PropogateCheckDown(ByVal Node As TreeNode, ByVal Value As Boolean)
        ' Applies the value to every descendant, depth-first.
        For Each n As TreeNode In Node.Nodes
            n.Checked = Value
            PropogateCheckDown(n, Value)
        Next
    End Sub

    ''' <summary>
    ''' Writes the edited name into the selected account element and redraws its label in the same
    ''' format AddAccountNode uses.
    ''' </summary>
    Private Sub txtAccountName_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtAccountName.TextChanged
        If tvAccounts.SelectedNode Is Nothing OrElse tvAccounts.SelectedNode.Tag Is Nothing Then Return
        Dim xAct As Xml.XmlElement = tvAccounts.SelectedNode.Tag
        xAct.SetAttribute("Name", txtAccountName.Text)
        If String.IsNullOrEmpty(xAct.GetAttribute("AccountNumber")) Then
            tvAccounts.SelectedNode.Text = xAct.GetAttribute("Name")
        Else
            tvAccounts.SelectedNode.Text = xAct.GetAttribute("AccountNumber") & " " & "·" & " " & xAct.GetAttribute("Name")
        End If
    End Sub

    ''' <summary>
    ''' Same as the name handler, but for the account number; clearing the number drops the "number
    ''' ·" prefix from the label.
    ''' </summary>
    Private Sub txtAccountNumber_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtAccountNumber.TextChanged
        If tvAccounts.SelectedNode Is Nothing OrElse tvAccounts.SelectedNode.Tag Is Nothing Then Return
        Dim xAct As Xml.XmlElement = tvAccounts.SelectedNode.Tag
        xAct.SetAttribute("AccountNumber", txtAccountNumber.Text)
        If String.IsNullOrEmpty(xAct.GetAttribute("AccountNumber")) Then
            tvAccounts.SelectedNode.Text = xAct.GetAttribute("Name")
        Else
            tvAccounts.SelectedNode.Text = xAct.GetAttribute("AccountNumber") & " " & "·" & " " & xAct.GetAttribute("Name")
        End If
    End Sub
#End Region

#Region "Process Import"
    Public Sub CancelImport()
        ' Takes effect during processing only because ImportAccount pumps messages with DoEvents
        ' between accounts.
        _ImportCancelled = True
    End Sub

    ''' <summary>
    ''' Runs the whole import in order: count the selected accounts, deactivate two default
    ''' accounts, create accounts depth-first, save the model, then reload Services.Model. Each
    ''' failure shows the Error page and skips the later steps.
    ''' </summary>
    Public Sub ProcessImport()
        SetButton1(False)
        SetButton2(False)
        SetButton3(True, True, "", "CancelImport")
        tbc.SelectedTab = tbc.Tabs("Processing")
        _ImportCancelled = False

        ' A zero count is rejected here, which also keeps ImportAccount's progress division from
        ' dividing by zero.
        _TotalAccounts = _Model.SelectNodes("//cm:Account[@Import='True']", nm).Count
        If _TotalAccounts = 0 Then
            SetError("No accounts were selected to import")
            Return
        End If

        SetDefaultAccountsInactive()

        _AccountsDone = 0
        Dim Result As Boolean = True

        ' Stops at the first failure. A cancel also makes ImportAccount return False, so the
        ' cancel check must come before the Result checks.
        For Each xAccount As Xml.XmlElement In _Model.SelectNodes("/cm:CostModel/cm:Accounts/cm:Account", nm)
            Result = ImportAccount(xAccount)
            If Not Result Then Exit For
        Next

        If _ImportCancelled Then
            ShowCancelled()
            Return
        End If

        If Result Then
            'Save the model file
            Dim fn As String = Services.QBConnection.CompanyFilename & ".CostModel.xml"
            Try
                _Model.Save(fn)
            Catch ex As Exception
                SetError("Error saving model file - {0}", ex.Message)
                Result = False
            End Try
        End If

        If Result Then
            Try
                ' Replaces the shared model only after a successful save, so Finished is shown
                ' only when the new model has loaded.
                Services.Model = New CostModel
                Services.Model.Load()
            Catch ex As Exception
                SetError("Error loading cost model - {0}", ex.Message)
                Result = False
            End Try
        End If

        If Result Then ShowFinished()
    End Sub

    ''' <summary>
    ''' Creates the account under ParentId, then its children under the new id. Returns False on
    ''' cancel or failure so callers stop, and True for an unselected account without visiting its
    ''' children.
    ''' </summary>
    Private Function ImportAccount(ByVal xAccount As Xml.XmlElement, Optional ByVal ParentId As String = "") As Boolean
        If _ImportCancelled Then Return False
        If xAccount.GetAttribute("Import") <> "True" Then Return True

        lblImportStatus.Text = String.Format("Importing {0}", xAccount.GetAttribute("Name"))
        Application.DoEvents()

        Dim AccountId As String = xAccount.GetAttribute("id")
        Dim aa As New AccountAddQuery
        aa.ParentId = ParentId
        aa.AccountName = xAccount.GetAttribute("Name")
        aa.AccountNumber = xAccount.GetAttribute("AccountNumber")
        aa.AccountType = xAccount.GetAttribute("AccountType")
        aa.Description = xAccount.GetAttribute("Description")

        Dim qba As String = aa.AddAccount()
        If String.IsNullOrEmpty(qba) Then
            SetError("{0}", aa.ResponseMessage)
            Return False
        End If

        ' The old id kept in AccountId is used below to repoint CostPool and Component references
        ' to the created account, and the saved model carries those links.
        xAccount.SetAttribute("id", qba)

        For Each CP As Xml.XmlElement In _Model.SelectNodes(String.Format("//cm:CostPool[@AccountId='{0}']", AccountId), nm)
            CP.SetAttribute("AccountId", qba)
        Next
        For Each CP As Xml.XmlElement In _Model.SelectNodes(String.Format("//cm:Component[@SourceId='{0}']", AccountId), nm)
            CP.SetAttribute("SourceId", qba)
        Next

        _AccountsDone += 1
        ' E.g. 3 of 8 done gives 300 / 8 = 37.5, which CInt rounds to 38.
        pb.Value = CInt(_AccountsDone * 100 / _TotalAccounts)
        Application.DoEvents()

        Dim Result As Boolean = True
        For Each xa As Xml.XmlElement In xAccount.SelectNodes("cm:Accounts/cm:Account", nm)
            Result = ImportAccount(xa, qba)
            If Not Result Then Exit For
        Next

        Return Result
    End Function

    ''' <summary>
    ''' For each named account that is currently active, sends SetAccountInactiveQuery with its
    ''' ListID and EditSequence. A failed lookup ends the method, and exceptions are swallowed, so
    ''' the import always continues.
    ''' </summary>
    Private Sub SetDefaultAccountsInactive()
        Try
            For Each AccountName As String In {"Payroll Expenses", "Payroll Liabilities"}
                Dim q As New SingleAccountQuery
                q.FullName = AccountName
                If Not q.Execute Then Return
                Dim xAccount As Xml.XmlElement = q.Response.SelectSingleNode("//AccountRet")
                If xAccount IsNot Nothing Then
                    ' "true", "1" or "yes" in any case counts as active; a missing IsActive gives
                    ' "" and leaves the account alone.
                    Select Case StringUtil.NodeValue(xAccount.SelectSingleNode("IsActive"), "").ToLower()
                        Case "true", "1", "yes"
                            Dim Id As String = StringUtil.NodeValue(xAccount.SelectSingleNode("ListID"), "")
                            Dim Sequence As String = StringUtil.NodeValue(xAccount.SelectSingleNode("EditSequence"), "")
                            Dim q2 As New SetAccountInactiveQuery() With {.AccountId = Id, .EditSequence = Sequence}
                            q2.Execute()
                    End Select
                End If
            Next
        Catch ex As Exception

        End Try
    End Sub
#End Region

#Region "Change Facilities option"
    Private Sub chkFacilities_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkFacilities.CheckedChanged
        ' The facilities box changes the resource name, so the loaded model and tree are dropped
        ' and rebuilt from the other resource.
        _Model = Nothing
        tvAccounts.Nodes.Clear()
    End Sub

#End Region

End Class
