Imports System.Configuration
Imports System.IO
Imports System.Xml.Linq

''' <summary>
''' Each test calls AppHost.Start itself and changes the sample company or model files on disk.
''' Tests that change persisted user settings put every value they touch back in a Finally block, so
''' later tests and runs see the old preferences.
''' </summary>
Public Class SetupTests
    Implements IDisposable

    Public Sub Dispose() Implements IDisposable.Dispose
        ' xUnit disposes the test class instance after every test, so the host is stopped even
        ' when an assertion throws midway.
        AppHost.Stop()
    End Sub

    ''' <summary>
    ''' Turns the open company into a new QuickBooks company holding only its default payroll
    ''' accounts (the wizard's starting point), and reloads the model from it.
    ''' </summary>
    Friend Shared Sub NewCompany()
        ' Replaces the whole company file, dropping every account, job and transaction it held.
        ' Only two accounts remain, with ListIDs 10-1 and 20-1. Account numbers are switched on,
        ' and the template test later reads an AccountNumber back from this file.
        File.WriteAllText(AppHost.CompanyFile, "<QBStubCompany>
  <CompanyRet><CompanyName>New Contractor LLC</CompanyName><FirstMonthFiscalYear>January</FirstMonthFiscalYear></CompanyRet>
  <PreferencesRet><AccountingPreferences><IsUsingAccountNumbers>true</IsUsingAccountNumbers></AccountingPreferences></PreferencesRet>
  <AccountRet><ListID>10-1</ListID><EditSequence>1</EditSequence><Name>Payroll Liabilities</Name><IsActive>true</IsActive><AccountType>OtherCurrentLiability</AccountType></AccountRet>
  <AccountRet><ListID>20-1</ListID><EditSequence>1</EditSequence><Name>Payroll Expenses</Name><IsActive>true</IsActive><AccountType>Expense</AccountType></AccountRet>
</QBStubCompany>")
        ' Puts the write time a minute ahead, so it is later than the time of any earlier write to
        ' the file.
        File.SetLastWriteTimeUtc(AppHost.CompanyFile, Date.UtcNow.AddMinutes(1))
        ' Cached data is cleared before the new CostModel loads, so Load reads from the rewritten
        ' file rather than from rows kept for the old company.
        Services.Data.ClearAll()
        Services.Model = New CostModel
        Services.Model.Load()
    End Sub

    ''' <summary>
    ''' Reads the file straight from disk, so assertions see what the setup actually wrote. It
    ''' returns every AccountRet, active or not.
    ''' </summary>
    Private Shared Function CompanyAccounts() As List(Of XElement)
        Return XDocument.Load(AppHost.CompanyFile).Root.Elements("AccountRet").ToList
    End Function

    ''' <summary>
    ''' PerformClick raises Click; DoEvents then runs any messages the handlers posted, so the next
    ''' step sees the page the click led to.
    ''' </summary>
    Private Shared Sub Click(F As Form, Button As String)
        Ctl(Of Button)(F, Button).PerformClick()
        Application.DoEvents()
    End Sub

    Private Shared Function Node(W As CompanySetupWizard, Name As String) As TreeNode
        ' All starts as Nothing and is assigned afterwards, so the lambda can call itself. It
        ' yields each node before its children, so a tree Overhead > Rent gives Overhead, then
        ' Rent.
        Dim All As Func(Of TreeNodeCollection, IEnumerable(Of TreeNode)) = Nothing
        All = Function(Nodes) Nodes.Cast(Of TreeNode).SelectMany(Function(N) {N}.Concat(All(N.Nodes)))
        ' First throws if no node's XmlElement tag has that Name attribute; CType throws if a tag
        ' is not an XmlElement.
        Return All(Ctl(Of TreeView)(W, "tvAccounts").Nodes).First(Function(N) CType(N.Tag, Xml.XmlElement).GetAttribute("Name") = Name)
    End Function

    ''' <summary>
    ''' Runs DoCompanySetupWizard: picks Model (and Facilities), then for CUSTOM names Template, lets
    ''' Edit change the account tree, imports, and returns the last page's message.
    ''' </summary>
    Friend Shared Function RunWizard(Model As String, Optional Template As String = Nothing, Optional Edit As Action(Of CompanySetupWizard) = Nothing, Optional Facilities As Boolean = False) As String
        ' Set inside the dialog callback, which runs while AppHost.Run is showing the wizard. It
        ' is read only after Run returns.
        Dim Result As String = Nothing
        ' The first lambda drives the wizard once it is shown; the second is the action that opens
        ' it.
        AppHost.WithDialog(Of CompanySetupWizard)(
            Sub(W)
                ' Button2 is Next and Button1 is Back, as the Back/Next edit in the first test
                ' uses them; Button3 closes the wizard.
                Click(W, "Button2")
                ' First throws when no model option carries that Tag, so Model must be an existing
                ' tag such as "Standard" or "CUSTOM".
                Ctl(Of FlowLayoutPanel)(W, "pnlModelOptions").Controls.OfType(Of RadioButton).First(Function(R) CStr(R.Tag) = Model).Checked = True
                Ctl(Of CheckBox)(W, "chkFacilities").Checked = Facilities
                Click(W, "Button2")
                ' Only custom setups type a template path. DoImportModel is called directly to
                ' load the file into the account tree.
                If Template IsNot Nothing Then
                    Ctl(Of TextBox)(W, "txtTemplateFile").Text = Template
                    W.DoImportModel()
                End If
                ' The edit and the two Next clicks run only while Next is still shown. Otherwise
                ' the wizard is read as it stands, such as after a template that could not be
                ' found.
                If Ctl(Of Button)(W, "Button2").Visible Then
                    ' The edit runs on the account tree before Next is pressed, so its unchecked
                    ' boxes and renames are what gets imported.
                    If Edit IsNot Nothing Then Edit(W)
                    Click(W, "Button2")
                    Click(W, "Button2")
                End If
                ' The failure label wins when visible. A run therefore returns either a failure
                ' such as "No accounts were selected to import" or the finished text.
                Result = If(Ctl(Of Label)(W, "lblFailure").Visible, Ctl(Of Label)(W, "lblFailure").Text, Ctl(Of Label)(W, "lblFinished").Text)
                ' Closing the wizard lets AppHost.Run return, so RunWizard does not block.
                Click(W, "Button3")
            End Sub, Sub() AppHost.Run("DoCompanySetupWizard"))
        Return Result
    End Function

    <Fact>
    Public Sub SetupWizardImportsTheBuiltInTemplateWithFacilities()
        AppHost.Start()
        NewCompany()
        ' The accounts page left with Back and entered again with Next keeps the template's tree.
        Assert.Equal("Company setup completed successfully", RunWizard("Standard", Edit:=Sub(W)
                                                                                             Click(W, "Button1")
                                                                                             Click(W, "Button2")
                                                                                         End Sub, Facilities:=True))
        Dim Accounts As List(Of XElement) = CompanyAccounts()
        Dim Template As XDocument = XDocument.Load(GetType(MainForm).Assembly.GetManifestResourceStream("CALTATEC.OBTELIN.f_Standard"))
        ' The two payroll accounts NewCompany wrote, plus one per Account element in the built-in
        ' template. A template with 30 Account elements must leave 32 AccountRet entries.
        Assert.Equal(2 + Template.Descendants.Count(Function(E) E.Name.LocalName = "Account"), Accounts.Count)
        ' Single fails unless exactly one allocation-center pool exists after the facilities
        ' option was picked.
        Dim Facilities As CostPool = Services.Model.CostPools.Cast(Of CostPool).Single(Function(P) P.PoolType = PoolTypeEnum.AllocationCenter)
        ' The pool's account id must be the ListID the company file gave that account, not an id
        ' from the template.
        Assert.Equal(CStr(Accounts.Single(Function(A) CStr(A.Element("Name")) = Facilities.Account.NameWithoutNumber).Element("ListID")), Facilities.Account.id)
        ' Names are sorted before comparing, so the order of the base components does not matter.
        Assert.Equal({"General and Administrative", "Overhead"}, Facilities.BaseComponents.Cast(Of CostComponent).Select(Function(C) CType(C, ValueBasedComponent).Source.Name).OrderBy(Function(N) N))
        Assert.Empty(AppHost.Errors)
    End Sub

    <Fact>
    Public Sub BuiltInTemplateTakesContractEstimatesIntoTheCostSummary()
        AppHost.Start()
        ' The sample company already has accounts of three of the template's names: they are renamed.
        Assert.Equal("Company setup completed successfully", RunWizard("Standard", Edit:=Sub(W)
                                                                                              ' These three names already exist in the sample
                                                                                              ' company. Renaming them with a "Contract " prefix
                                                                                              ' avoids the name-in-use refusal that the stop test
                                                                                              ' expects.
                                                                                              For Each Name As String In {"Direct Costs", "Overhead", "General and Administrative"}
                                                                                                  Ctl(Of TreeView)(W, "tvAccounts").SelectedNode = Node(W, Name)
                                                                                                  Ctl(Of TextBox)(W, "txtAccountName").Text = "Contract " & Name
                                                                                              Next
                                                                                          End Sub))
        ' The labor rate worksheet (F12) finds the template's direct labor.
        Assert.Empty(ReportTests.Alerts(Sub() ReportTests.Open("LaborRateWorksheet")))
        Dim Job As Job = Services.Model.FindJobByFullName("Navy:N00024-25-C-4101")
        ' The full name goes through the renamed parent, which proves the rename reached the
        ' loaded model.
        Dim Labor As Account = Services.Model.Accounts.Flatten.Single(Function(A) A.FullName = "Contract Direct Costs:Direct Labor")
        Dim V As ContractView = OpenContract(Job)
        ' The estimate box is found by a Tag equal to the account id. Single fails if the panel
        ' holds none or several boxes for it.
        Dim Estimate As TextBox = AllControls(Ctl(Of Panel)(V, "pnlDirectCosts")).OfType(Of TextBox).Single(Function(T) CStr(T.Tag) = Labor.id)
        Estimate.Text = "120,000"
        ' Validation reformats the text as currency, so "120,000" becomes "$120,000.00" under an
        ' en-US culture.
        V.ValidateChildren()
        ' In the users' culture (en-US, as start.sh runs it).
        Assert.Equal("$120,000.00", Estimate.Text)
        AppHost.Run("view:FileSave")

        ' After a restart the cost summary (F10) reads the estimate back as the Budget amount.
        Services.Data.ClearAll()
        Services.Model = New CostModel
        Services.Model.Load()
        Dim R As ReportView = ReportTests.Open("ContractStatusCPFF")
        R.Builder.SelectedJob = Services.Model.FindJobByFullName("Navy:N00024-25-C-4101")
        ' From is the row of the direct costs heading. Later Finds start there, so they hit the
        ' Direct Labor row under that heading.
        Dim Ws = R.Builder.Worksheet, From As Integer = ReportTests.Find(Ws, "5000 · Contract Direct Costs")(0)
        ' The budget figure sits one column right of the cell found for "Budget", on the Direct
        ' Labor row.
        Assert.Equal(120000.0, CDbl(Ws.Cells(ReportTests.Find(Ws, "5010 · Direct Labor", From)(0), ReportTests.Find(Ws, "Budget")(1) + 1).Value))
        ' Balance is budget minus inception-to-date cost; an ITD of 45,000 would leave 75,000.
        Assert.Equal(120000.0 - ReportTests.Fig(Ws, "5010 · Direct Labor", "ITD", From), ReportTests.Fig(Ws, "5010 · Direct Labor", "Balance", From))
        Assert.Empty(AppHost.Errors)
    End Sub

    <Fact>
    Public Sub SavedCompanyTemplateSetsUpANewCompany()
        AppHost.Start()
        Dim Template As String = TempFile("CompanyTemplate.xml"), Suggested As New List(Of String)
        ' The stock save dialog is answered with the temp path, and the file name the program
        ' suggests is recorded in Suggested.
        WithStockDialogs(Template, Sub() AppHost.Run("SaveTemplate"), Suggested:=Suggested)
        Assert.Equal({"CompanyTemplate.xml"}, Suggested)
        ' Counted before NewCompany wipes the company, so it can be compared with the pools after
        ' setup from the template.
        Dim PoolCount As Integer = Services.Model.CostPools.Count
        NewCompany()

        ' Unchecking Payroll Liabilities keeps it from being used. Selecting Payroll Expenses and
        ' typing into the name and number boxes renames it to Salaries, number 6601.
        Dim Message As String = RunWizard("CUSTOM", Template, Sub(W)
                                                                 Node(W, "Payroll Liabilities").Checked = False
                                                                 Ctl(Of TreeView)(W, "tvAccounts").SelectedNode = Node(W, "Payroll Expenses")
                                                                 Ctl(Of TextBox)(W, "txtAccountName").Text = "Salaries"
                                                                 Ctl(Of TextBox)(W, "txtAccountNumber").Text = "6601"
                                                             End Sub)
        Assert.Equal("Company setup completed successfully", Message)
        Dim Accounts As List(Of XElement) = CompanyAccounts()
        ' Any account still named after either original payroll account must be inactive.
        Assert.All(Accounts.Where(Function(A) {"Payroll Expenses", "Payroll Liabilities"}.Contains(CStr(A.Element("Name")))), Sub(A) Assert.Equal("false", CStr(A.Element("IsActive"))))
        Dim Rent As XElement = Accounts.Single(Function(A) CStr(A.Element("Name")) = "Rent")
        ' Rent must hang under Overhead by ListID, so the template's hierarchy reached the company
        ' file.
        Assert.Equal(CStr(Accounts.Single(Function(A) CStr(A.Element("Name")) = "Overhead").Element("ListID")), CStr(Rent.Element("ParentRef").Element("ListID")))
        Assert.Equal("6601", CStr(Accounts.Single(Function(A) CStr(A.Element("Name")) = "Salaries").Element("AccountNumber")))
        ' The saved model names the new accounts and reloads with every pool.
        Assert.Equal("New Contractor LLC", Services.Model.Company.Name)
        Assert.Equal(PoolCount, Services.Model.CostPools.Count)
        Dim Ids As List(Of String) = Accounts.Select(Function(A) CStr(A.Element("ListID"))).ToList
        ' Every CostPool in the saved model file must point at an AccountId that exists among the
        ' company file's ListIDs.
        Assert.All(XDocument.Load(Services.Model.ModelFile).Descendants.Where(Function(E) E.Name.LocalName = "CostPool"), Sub(P) Assert.Contains(CStr(P.Attribute("AccountId")), Ids))
        Assert.Empty(AppHost.Errors)
    End Sub

    <Fact>
    Public Sub SetupWizardStopsOnAMissingFileNoAccountsARefusalAndCancel()
        AppHost.Start()
        ' A missing template ends the run on the failure label.
        Assert.StartsWith("Can't find file", RunWizard("CUSTOM", TempFile("nothing.xml")))

        Dim Lone As String = TempFile("lone.xml")
        File.WriteAllText(Lone, "<CostModel xmlns=""" & CostModel.NAMESPACE_URI & """><Accounts><Account id=""1"" Name=""Spare"" AccountType=""Expense""/></Accounts></CostModel>")
        ' The template holds a single account, and unchecking it leaves nothing to import.
        Assert.Equal("No accounts were selected to import", RunWizard("CUSTOM", Lone, Sub(W) Node(W, "Spare").Checked = False))

        ' The sample company already holds the template's accounts: QuickBooks refuses the first add.
        AppHost.Run("SaveModel?Filename=" & TempFile("own.xml"))
        Assert.Equal("The name ""Checking"" of the list element is already in use.", RunWizard("CUSTOM", TempFile("own.xml")))

        ' Cancel pressed while the first account is being added stops before its sub-accounts.
        NewCompany()
        Dim Before As Integer = CompanyAccounts.Count
        Assert.Equal("Company setup was cancelled", RunWizard("CUSTOM", TempFile("own.xml"), Sub(W)
                                                                                                 ' Cancel is clicked as soon as the import status
                                                                                                 ' label first changes, which is while the first
                                                                                                 ' account is being added.
                                                                                                 AddHandler Ctl(Of Label)(W, "lblImportStatus").TextChanged, Sub() Click(W, "Button3")
                                                                                             End Sub))
        ' Exactly one account was added before the cancel took effect.
        Assert.Equal(Before + 1, CompanyAccounts.Count)
        ' No model file is saved next to the company file after a cancelled setup.
        Assert.False(File.Exists(AppHost.CompanyFile & ".CostModel.xml"))
    End Sub

    Private Shared Function Settings() As ApplicationSettingsBase
        ' The generated My.MySettings class is Friend to the program assembly, so it is reached
        ' through reflection; Default is shared, hence GetValue(Nothing).
        Return GetType(MainForm).Assembly.GetType("CALTATEC.OBTELIN.My.MySettings").GetProperty("Default").GetValue(Nothing)
    End Function

    <Fact>
    Public Sub PreferencesAreSavedAndTheRequestTimeoutReachesTheConnection()
        AppHost.Start()
        Dim S As ApplicationSettingsBase = Settings()
        ' These are every setting the dialog can change, snapshotted so the Finally block can
        ' restore them.
        Dim Names As String() = {"AutoLogin", "QBCompany", "DollarSign", "HideEmptyColumns", "ShowReportTime", "FontSize", "ConnectionTimeout", "MaxRequestTime", "AutoUpdateCheck", "ZeroValues", "FontName"}
        Dim Saved As Object() = Names.Select(Function(N) S(N)).ToArray
        Dim Font As String = Nothing
        Try
            AppHost.WithDialog(Of PreferencesDialog)(Sub(D)
                                                         Ctl(Of CheckBox)(D, "chkAutoLogin").Checked = True
                                                         Ctl(Of TextBox)(D, "txtQBCompany").Text = AppHost.CompanyFile
                                                         ' Flipping the saved value proves the checkbox is
                                                         ' really written, whatever the machine had before.
                                                         Ctl(Of CheckBox)(D, "chkDollarSign").Checked = Not CBool(Saved(2))
                                                         Ctl(Of CheckBox)(D, "chkHideEmptyColumns").Checked = True
                                                         Ctl(Of NumericUpDown)(D, "udFontSize").Value = 12
                                                         ' Declared as Object, so the late-bound DataValue of
                                                         ' the selected item can be read.
                                                         Dim Fonts As Object = Ctl(Of ComboBox)(D, "cmbFont")
                                                         Fonts.SelectedIndex = Fonts.Items.Count - 1
                                                         Font = Fonts.SelectedItem.DataValue
                                                         ' A non-numeric connection timeout is not kept; the
                                                         ' assertion below expects 20 to be saved instead.
                                                         Ctl(Of TextBox)(D, "txtConnectionTimeout").Text = "soon"
                                                         ' Seconds are typed here, and the setting and
                                                         ' connection store 45000 milliseconds.
                                                         Ctl(Of TextBox)(D, "txtRequestTimeout").Text = "45"
                                                         Ctl(Of RadioButton)(D, "optUpdateManual").Checked = True
                                                         Click(D, "cmdOK")
                                                     End Sub, Sub() AppHost.Run("EditPreferences"))
            ' Reload rereads the stored values, so the asserts prove the dialog saved them and did
            ' not only change them in memory.
            S.Reload()
            Assert.Equal({True, AppHost.CompanyFile, Not CBool(Saved(2)), True, 12, 20, 45000, False}, {S("AutoLogin"), S("QBCompany"), S("DollarSign"), S("HideEmptyColumns"), S("FontSize"), S("ConnectionTimeout"), S("MaxRequestTime"), S("AutoUpdateCheck")})
            Assert.Equal(45000, Services.QBConnection.MaxRequestTime)
            Assert.Equal(Font, S("FontName"))
            ' The currency format follows the flipped DollarSign: if it was on before, numeric
            ' currency is now expected.
            Assert.Equal(If(CBool(Saved(2)), FormatStrings.NumericCurrency, FormatStrings.DollarCurrency), FormatStrings.Currency)
            ' A restart logs in to the saved company file with the saved timeout.
            Dim Company As String = AppHost.CompanyFile
            ' A second Start simulates a restart, which must log in to the saved company with the
            ' saved timeout.
            AppHost.Start()
            Assert.True(Services.QBConnection.AutoLogin)
            Assert.Equal(Company, Services.QBConnection.AutoLoginCompany)
            Assert.Equal(45000, Services.QBConnection.MaxRequestTime)
        Finally
            For i As Integer = 0 To Names.Length - 1
                ' All settings are written back and saved even when an assertion failed.
                S(Names(i)) = Saved(i)
            Next
            S.Save()
        End Try
    End Sub

    Private Shared Function BackupRestore(Restore As Boolean, Location As String, Optional Suggested As List(Of String) = Nothing) As String
        Dim Result As String = Nothing
        Dim Messages As List(Of String) = WithStockDialogs(Location, Sub()
                                                                         AppHost.WithDialog(Of BackupRestoreDialog)(Sub(D)
                                                                                                                        Ctl(Of RadioButton)(D, If(Restore, "optRestore", "optBackup")).Checked = True
                                                                                                                        Click(D, "Button2")
                                                                                                                        ' With a Suggested list, Browse is clicked so the
                                                                                                                        ' stock dialog answers with Location and records the
                                                                                                                        ' suggested name. Otherwise the path is typed.
                                                                                                                        If Suggested Is Nothing Then Ctl(Of TextBox)(D, "txtLocation").Text = Location Else Click(D, "cmdBrowse")
                                                                                                                        Click(D, "Button2")
                                                                                                                        ' The error label wins when visible; otherwise the
                                                                                                                        ' finished text is taken.
                                                                                                                        Result = If(Ctl(Of Label)(D, "msgError").Visible, Ctl(Of Label)(D, "msgError").Text, Ctl(Of Label)(D, "msgFinished").Text)
                                                                                                                        Click(D, "Button3")
                                                                                                                    End Sub, Sub() AppHost.Run("BackupRestore"))
                                                                     End Sub, Suggested:=Suggested)
        ' Stock dialog messages come first, then the page text, joined by "|". An empty location
        ' gives "Please select a backup location|" followed by the page result.
        Return String.Join("|", Messages.Concat({Result}))
    End Function

    <Fact>
    Public Sub BackupThenRestoreBringsTheModelBack()
        AppHost.Start()
        Dim Backup As String = TempFile("backup.xml"), Suggested As New List(Of String)
        Assert.Equal("You rate model has been successfully backed up", BackupRestore(False, Backup, Suggested))
        ' The suggested file name is the company name, "_CostModelBackup_", and today's date as
        ' yyyy-MM-dd.
        Assert.Equal({"Meridian Systems Engineering LLC_CostModelBackup_" & Today.ToString("yyyy-MM-dd") & ".xml"}, Suggested)
        Dim Written As New Xml.XmlDocument
        Written.Load(Backup)
        ' The backup must equal a fresh write of the loaded model, element for element.
        Assert.Equal(New ModelWriter().WriteDocument(Services.Model).DocumentElement.OuterXml, Written.DocumentElement.OuterXml)

        Dim Job As Job = Services.Model.FindJobByFullName("Navy:N00024-25-C-4101")
        ' Changed and saved after the backup, so the restore can be seen to undo it.
        Job.ContractType = ContractTypeEnum.CostType
        Services.Model.Save()
        Dim Accounts As Integer = Services.Model.Accounts.Flatten.Count
        Assert.Equal("You rate model has been successfully restored", BackupRestore(True, Backup))
        Assert.Equal(File.ReadAllText(Backup), File.ReadAllText(Services.Model.ModelFile))
        Assert.Equal(ContractTypeEnum.None, Services.Model.FindJobByFullName("Navy:N00024-25-C-4101").ContractType)
        Assert.Equal(Accounts, Services.Model.Accounts.Flatten.Count)
        ' After a restore the home view is open again among the main window's children.
        Assert.Contains(AppHost.Main.MdiChildren, Function(F) TypeOf F Is HomeView)
        ' The current model file chosen as the backup is restored, not deleted.
        Assert.Equal("You rate model has been successfully restored", BackupRestore(True, Services.Model.ModelFile))
        Assert.Equal(File.ReadAllText(Backup), File.ReadAllText(Services.Model.ModelFile))
    End Sub

    <Fact>
    Public Sub BackupAndRestoreRefuseNoLocationAndFilesThatAreNotRateModels()
        AppHost.Start()
        Assert.StartsWith("Please select a backup location|", BackupRestore(False, ""))
        Dim Other As String = TempFile("other.xml"), Junk As String = TempFile("junk.xml")
        ' Well-formed XML with the wrong root gives the invalid-file message; text that is not XML
        ' gives the restore error.
        File.WriteAllText(Other, "<Budget/>")
        File.WriteAllText(Junk, "not xml")
        Assert.Equal("The selected file is not a valid rate model file.  Please choose a different file.", BackupRestore(True, Other))
        Assert.StartsWith("Error restoring rate model. This does not appear to be a valid rate model file.", BackupRestore(True, Junk))
    End Sub
    Private Shared Function Items(Lv As ListView) As List(Of String)
        ' Item text is trimmed, so padding in the list does not affect comparisons.
        Return Lv.Items.Cast(Of ListViewItem).Select(Function(I) I.Text.Trim).ToList
    End Function

    ''' <summary>
    ''' Contract Information with the job selected and typed cost type, as a user picks them.
    ''' </summary>
    Private Shared Function OpenContract(Job As Job) As ContractView
        AppHost.Run("EditContracts")
        Dim V As ContractView = AppHost.Main.GetMDIChild("ContractView")
        Dim Lv As ListView = Ctl(Of ListView)(V, "lv")
        ' The first item starts out selected; it is cleared so that only the job's item is
        ' selected.
        Lv.Items(0).Selected = False
        ' Items are matched by reference to the Job object, not by name.
        Lv.Items.Cast(Of ListViewItem).First(Function(I) I.Tag Is Job).Selected = True
        ' PerformClick raises the button's Click event, as a user's click would.
        Ctl(Of RadioButton)(V, "RadioButton1").PerformClick()
        Return V
    End Function

    <Fact>
    Public Sub ContractViewEditsAJobsContractFiltersSearchesAndSaves()
        AppHost.Start()
        Dim Job As Job = Services.Model.FindJobByFullName("Navy:N00024-25-C-4101")
        Dim Travel As Account = RateModelTests.Acct("Direct Costs:Travel")
        ' Both accounts are flagged Direct before the view opens, and Travel is also flagged
        ' Travel.
        RateModelTests.Acct("Direct Costs").ReportingCategory = ReportingCategoryFlags.Direct
        Travel.ReportingCategory = ReportingCategoryFlags.Direct Or ReportingCategoryFlags.Travel
        Dim V As ContractView = OpenContract(Job)
        Dim Lv As ListView = Ctl(Of ListView)(V, "lv")
        ' "someday" is not a date; validation clears it, and it saves as Date.MinValue.
        ' "$1,250,000.50" is read back as 1250000.5.
        For Each Field As String() In {({"txtContractNumber", "N00024-25-C-4101"}), ({"txtJobNumber", "J-7"}), ({"txtFunded", "$1,250,000.50"}), ({"txtCeiling", "2000000"}), ({"txtInceptionDate", "01/15/2026"}), ({"txtExpirationDate", "someday"})}
            Ctl(Of TextBox)(V, Field(0)).Text = Field(1)
        Next
        AllControls(Ctl(Of Panel)(V, "pnlDirectCosts")).OfType(Of TextBox).Single(Function(T) CStr(T.Tag) = Travel.id).Text = "12,000"
        V.ValidateChildren()
        V.ValidateChildren()
        Assert.Equal("", Ctl(Of TextBox)(V, "txtExpirationDate").Text)

        ' With this filter only the job just given a contract is listed.
        AppHost.Run("view:SetFilter?Value=AllContracts")
        Assert.Equal({"N00024-25-C-4101"}, Items(Lv))
        ' ToolbarManager is not public, so it is read by reflection and used late-bound to set the
        ' search text.
        Dim Tools As Object = V.GetType.GetProperty("ToolbarManager", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(V)
        ' "F-0" matches two contract numbers, which are sorted before comparing.
        Tools.Tools("ContractViewSearchText").Text = "F-0"
        AppHost.Run("view:Search")
        Assert.Equal({"N00024-25-F-0207", "W912DY-25-F-0012"}, Items(Lv).OrderBy(Function(T) T))

        AppHost.Run("view:FileSave")
        ' The saved file is reloaded into a separate model, so the asserts see what FileSave
        ' wrote.
        Dim Saved As Job = RateModelTestsReload().Jobs.Find(Job.id)
        Assert.Equal(ContractTypeEnum.CostType, Saved.ContractType)
        Assert.Equal({"N00024-25-C-4101", "J-7"}, {Saved.ContractNumber, Saved.JobNumber})
        Assert.Equal({1250000.5, 2000000.0}, {Saved.TotalFundedAmount, Saved.ContractCeiling})
        Assert.Equal({#1/15/2026#, Date.MinValue}, {Saved.InceptionDate, Saved.ExpirationDate})
        Assert.Equal(12000D, Saved.DirectCostEstimate(Travel.id))
    End Sub

    Private Shared Function RateModelTestsReload() As CostModel
        ' A new CostModel loaded from disk, separate from Services.Model.
        Dim M As New CostModel
        M.Load()
        Return M
    End Function

    <Fact>
    Public Sub ClassicContractViewEditsAJobAndSaves()
        AppHost.Start()
        Dim S As ApplicationSettingsBase = Settings()
        ' SelectedJobs is restored afterwards, since selecting in the classic view can change it.
        Dim Selected As Object = S("SelectedJobs")
        Try
            Dim Job As Job = Services.Model.FindJobByFullName("Army Corps of Engineers:W912DY-25-F-0012")
            AppHost.Run("SetView?Name=ContractViewOrig&Type=ContractViewOrig&Title=Contracts")
            Dim V As ContractViewOrig = AppHost.Main.GetMDIChild("ContractViewOrig")
            Dim Tree As TreeView = Ctl(Of TreeView)(V, "tvJobs")
            ' The first child under the root node whose Tag is the job's parent; Single fails if
            ' that parent appears twice at the root.
            Tree.SelectedNode = Tree.Nodes.Cast(Of TreeNode).Single(Function(N) N.Tag Is Job.ParentJob).Nodes(0)
            Dim Types As ComboBox = Ctl(Of ComboBox)(V, "cmbContractType")
            ' The combo lists enum descriptions, so the item is picked by the description of
            ' FirmFixedPrice.
            Types.SelectedItem = EnumUtil.ToDescription(GetType(ContractTypeEnum), ContractTypeEnum.FirmFixedPrice)
            Ctl(Of TextBox)(V, "txtContractNumber").Text = "W912DY-25-F-0012"
            Ctl(Of TextBox)(V, "txtFunded").Text = "$80,000"
            V.ValidateChildren()
            AppHost.Run("view:FileSave")
            Dim Saved As Job = RateModelTestsReload().Jobs.Find(Job.id)
            Assert.Equal(ContractTypeEnum.FirmFixedPrice, Saved.ContractType)
            Assert.Equal("W912DY-25-F-0012", Saved.ContractNumber)
            Assert.Equal(80000.0, Saved.TotalFundedAmount)
        Finally
            S("SelectedJobs") = Selected
            S.Save()
        End Try
    End Sub
End Class
