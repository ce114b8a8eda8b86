Imports System.IO
Imports System.Reflection
Imports System.Xml.Linq

''' <summary>
''' Answers the stock dialogs the jobs open (Mono's file dialogs and message boxes are forms).
''' </summary>
Friend Module StockDialogs
    Function AllControls(Parent As Control) As IEnumerable(Of Control)
        ' Lazily yields every descendant control, each one followed by its own descendants, so
        ' parents come before children.
        Return Parent.Controls.Cast(Of Control).SelectMany(Function(C) {C}.Concat(AllControls(C)))
    End Function

    Function Ctl(Of T As Control)(Parent As Control, Name As String) As T
        ' Finds a descendant by Name at any depth. No match throws, since the empty result has no
        ' element 0.
        Return CType(Parent.Controls.Find(Name, True)(0), T)
    End Function

    ''' <summary>Is F a file dialog's form; its file name box then holds the suggested name.</summary>
    Function FileNameBox(F As Form) As ComboBox
        ' A file dialog form is recognised by a ComboBox of exactly that type, not a subclass, in
        ' DropDown style. Any other form gives Nothing.
        Return AllControls(F).OfType(Of ComboBox).FirstOrDefault(Function(C) C.GetType Is GetType(ComboBox) AndAlso C.DropDownStyle = ComboBoxStyle.DropDown)
    End Function

    ''' <summary>Types FileName into a file dialog and presses its Save/Open button.</summary>
    Sub AnswerFile(F As Form, FileName As String)
        FileNameBox(F).Text = FileName
        ' Button text is compared with mnemonic ampersands removed, so "&Save" and "Save" both
        ' match.
        AllControls(F).OfType(Of Button).First(Function(B) B.Text.Replace("&", "") = "Save" OrElse B.Text.Replace("&", "") = "Open").PerformClick()
    End Sub

    Function MessageText(F As Form) As String
        ' A message box form is known by its private msgbox_text field. Forms without that field
        ' give Nothing, which WithStockDialogs reads as not a message box.
        Dim Fi As FieldInfo = F.GetType.GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)
        Return If(Fi Is Nothing, Nothing, CStr(Fi.GetValue(F)))
    End Function

    ''' <summary>Runs Body, answering file dialogs with FileName and message boxes with Reply; returns the messages shown.</summary>
    Function WithStockDialogs(FileName As String, Body As Action, Optional Reply As DialogResult = DialogResult.OK, Optional Suggested As List(Of String) = Nothing) As List(Of String)
        Dim Messages As New List(Of String)
        ' Every form opened while Body runs passes through this handler. Message boxes are closed
        ' with Reply, modal file dialogs are answered with FileName, and any other form is left
        ' alone.
        AppHost.WithDialog(Of Form)(Sub(F)
                                        If MessageText(F) IsNot Nothing Then
                                            Messages.Add(MessageText(F))
                                            F.DialogResult = Reply
                                        ElseIf FileNameBox(F) IsNot Nothing AndAlso F.Modal Then
                                            ' The suggested name is recorded before AnswerFile
                                            ' overwrites the box.
                                            If Suggested IsNot Nothing Then Suggested.Add(FileNameBox(F).Text)
                                            AnswerFile(F, FileName)
                                        End If
                                    End Sub, Body)
        Return Messages
    End Function

    Function TempFile(Name As String) As String
        ' Builds a path in the folder that holds the company copy.
        Return Path.Combine(Path.GetDirectoryName(AppHost.CompanyFile), Name)
    End Function
End Module

''' <summary>
''' Tests the rate model editor, the reporting category and labor account editors, and model file
''' writing and reading. Each test starts the host and Dispose stops it, while Reloaded reads the
''' saved model back as a restart would.
''' </summary>
Public Class RateModelTests
    Implements IDisposable

    Public Sub Dispose() Implements IDisposable.Dispose
        AppHost.Stop()
    End Sub

    Private Shared Function Pool(Type As PoolTypeEnum) As CostPool
        ' Returns the first pool of that type; throws if the model has none.
        Return Services.Model.CostPools.Cast(Of CostPool).First(Function(P) P.PoolType = Type)
    End Function

    Friend Shared Function Acct(FullName As String) As Account
        ' Walks a colon-separated path one level at a time by the name without its number. "Direct
        ' Costs:Travel" finds the top-level Direct Costs, then Travel among its sub-accounts; a
        ' missing part throws.
        Dim List As AccountList = Services.Model.Accounts, Found As Account = Nothing
        For Each Part As String In FullName.Split(":"c)
            Found = List.Cast(Of Account).First(Function(A) A.NameWithoutNumber = Part)
            List = Found.Accounts
        Next
        Return Found
    End Function

    Private Shared Function OpenEditor(Shown As CostPool) As RateModelEditor
        ' Runs the editor command, takes the RateModel MDI child and selects the tab whose panel
        ' shows Shown. DoEvents lets the tab change handlers run before the test touches the
        ' panel.
        AppHost.Run("EditRateModel")
        Dim Ed As RateModelEditor = AppHost.Main.GetMDIChild("RateModel")
        Dim Tabs As TabControl = Ctl(Of TabControl)(Ed, "tbcPools")
        Tabs.SelectedTab = Tabs.TabPages.Cast(Of TabPage).First(Function(T) CType(T.Controls(0), PoolDetailPanel).Pool Is Shown)
        Application.DoEvents()
        Return Ed
    End Function

    Private Shared Function Reloaded() As CostModel
        ' A model loaded anew, so what was saved is checked, not what is in memory.
        Dim M As New CostModel
        M.Load()
        Return M
    End Function

    <Fact>
    Public Sub RateModelEditorAddsAnAccountToTheBaseFromTheContextMenuAndSavesTheModelFile()
        AppHost.Start()
        Dim GA As CostPool = Pool(PoolTypeEnum.GA)
        Dim Ed As RateModelEditor = OpenEditor(GA)
        Dim Tree As TreeView = Ctl(Of TreeView)(Ed, "tvAccounts")
        ' Selects the top-level node for Direct Costs. The menu item then adds that account to the
        ' base of the pool on the selected tab.
        Tree.SelectedNode = Tree.Nodes.Cast(Of TreeNode).First(Function(N) N.Tag Is Acct("Direct Costs"))
        Tree.ContextMenuStrip.Items("ctAddAccountToBaseComp").PerformClick()
        Dim Panel As PoolDetailPanel = Ctl(Of TabControl)(Ed, "tbcPools").SelectedTab.Controls(0)
        ' The base list shows the account's Name.
        Assert.Equal({Acct("Direct Costs").Name}, Ctl(Of ListView)(Panel, "lvBaseComponents").Items.Cast(Of ListViewItem).Select(Function(I) I.Text))

        AppHost.Run("view:FileSave")
        Assert.True(File.Exists(Services.Model.ModelFile))
        ' The reloaded pool holds one base component, sourced from Direct Costs' id.
        Dim Saved As CostPool = Reloaded().CostPools.Item(GA.id)
        Assert.Equal({Acct("Direct Costs").id}, Saved.BaseComponents.Cast(Of CostComponent).Select(Function(C) C.SourceId))
    End Sub

    Private Shared Function DragArgs(Text As String) As DragEventArgs
        ' A text payload with no keys pressed, at 0,0, with every effect allowed and None as the
        ' starting effect the handler must change.
        Return New DragEventArgs(New DataObject(Text), 0, 0, 0, DragDropEffects.All, DragDropEffects.None)
    End Function

    Private Shared Sub Raise(Target As Object, Method As String, Args As EventArgs)
        ' Calls a protected On... handler by reflection in place of the real event.
        Target.GetType.GetMethod(Method, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(Target, {Args})
    End Sub

    <Fact>
    Public Sub PoolDetailPanelTakesDroppedAccountsAndComponentsByThePoolsRules()
        AppHost.Start()
        Dim Overhead As CostPool = Pool(PoolTypeEnum.Overhead)
        Dim GA As CostPool = Pool(PoolTypeEnum.GA)
        GA.AddBaseComponentFrom(Acct("Direct Costs"))
        Dim Ed As RateModelEditor = OpenEditor(Overhead)
        Dim Panel As PoolDetailPanel = Ctl(Of TabControl)(Ed, "tbcPools").SelectedTab.Controls(0)
        Dim PoolList As ListView = Ctl(Of ListView)(Panel, "lvPoolComponents")

        ' Its own sub-account is refused; another branch's account is taken, once.
        Dim Over As DragEventArgs = DragArgs("Account:" & Acct("Overhead:Utilities").id)
        Raise(PoolList, "OnDragOver", Over)
        Assert.Equal(DragDropEffects.None, Over.Effect)
        Over = DragArgs("Account:" & Acct("General and Administrative:Office Supplies").id)
        Raise(PoolList, "OnDragOver", Over)
        Assert.Equal(DragDropEffects.Copy, Over.Effect)
        Raise(PoolList, "OnDragDrop", DragArgs("Account:" & Acct("General and Administrative:Office Supplies").id))
        ' Dropped twice, yet the pool list ends with one entry, so a repeated drop is ignored.
        Raise(PoolList, "OnDragDrop", DragArgs("Account:" & Acct("General and Administrative:Office Supplies").id))
        ' GA's base component is offered in the allocations tree and dropped on the base list.
        Dim Allocations As TreeView = Ctl(Of TreeView)(Ed, "tvAllocations")
        ' Takes GA's node in the allocations tree; its first child is the base component added to
        ' GA above.
        Dim BaseNode As TreeNode = Allocations.Nodes.Cast(Of TreeNode).Single(Function(N) N.Tag Is GA).Nodes(0)
        Raise(Ctl(Of ListView)(Panel, "lvBaseComponents"), "OnDragDrop", DragArgs("Component:" & CType(BaseNode.Tag, CostComponent).id))
        ' A pool's own node is no component: its menu adds nothing to either list.
        Allocations.SelectedNode = BaseNode.Parent
        ' With the pool's own node selected, both menu items add nothing.
        Allocations.ContextMenuStrip.Items("ctAddAllocationToPoolComp").PerformClick()
        Allocations.ContextMenuStrip.Items("ctAddAllocationToBaseComp").PerformClick()
        Assert.Equal({Acct("General and Administrative:Office Supplies").Name}, PoolList.Items.Cast(Of ListViewItem).Select(Function(I) I.Text))
        ' The second column marks the dropped base entry as an allocation.
        Assert.Equal("Allocation", Ctl(Of ListView)(Panel, "lvBaseComponents").Items(0).SubItems(1).Text)

        AppHost.Run("view:FileSave")
        Dim Saved As CostPool = Reloaded().CostPools.Item(Overhead.id)
        Assert.Equal({Acct("General and Administrative:Office Supplies").id}, Saved.PoolComponents.Cast(Of CostComponent).Select(Function(C) C.SourceId))
        ' The saved base component is sourced from a component.
        Assert.Equal(ComponentSourceEnum.Component, Saved.BaseComponents.Cast(Of CostComponent).Single.SourceType)
    End Sub

    <Fact>
    Public Sub RateModelContextMenusOpenOnlyOverAnOverheadPool()
        AppHost.Start()
        For Each Shown As CostPool In {Pool(PoolTypeEnum.Direct), Pool(PoolTypeEnum.Fringe)}
            Dim Ed As RateModelEditor = OpenEditor(Shown)
            For Each Tree As String In {"tvAccounts", "tvAllocations"}
                Dim E As New System.ComponentModel.CancelEventArgs
                Raise(Ctl(Of TreeView)(Ed, Tree).ContextMenuStrip, "OnOpening", E)
                ' Opening is cancelled exactly when the shown pool's class is not OverheadPool,
                ' checked on both trees for both pools.
                Assert.Equal(Shown.PoolClass <> PoolClassEnum.OverheadPool, E.Cancel)
            Next
        Next
    End Sub

    <Fact>
    Public Sub AllocationCenterUnitsAndBaseValuesReachTheFileWhenTheEditorIsLeft()
        AppHost.Start()
        Dim Center As CostPool = Pool(PoolTypeEnum.Overhead), Fringe As CostPool = Pool(PoolTypeEnum.Fringe), GA As CostPool = Pool(PoolTypeEnum.GA)
        ' Overhead and Fringe become allocation centers, leaving GA as an indirect pool.
        Center.PoolType = PoolTypeEnum.AllocationCenter
        Fringe.PoolType = PoolTypeEnum.AllocationCenter
        Dim Ed As RateModelEditor = OpenEditor(Center)
        Dim Panel As PoolDetailPanel = Ctl(Of TabControl)(Ed, "tbcPools").SelectedTab.Controls(0)
        ' An allocation center shows a value grid instead of the base component list.
        Assert.False(Ctl(Of ListView)(Panel, "lvBaseComponents").Visible)
        ' Typing the units updates the pool at once and renames the grid's value column.
        Ctl(Of TextBox)(Panel, "txtAllocationUnits").Text = "Square feet"
        Assert.Equal("Square feet", Center.AllocationUnits)
        Dim Grid As DataGridView = Ctl(Of DataGridView)(Panel, "Grid")
        Assert.Equal("Square feet", Grid.Columns(2).HeaderText)
        ' The base lists the indirect pools and other allocation centers, not the direct pool or itself; a value typed there is a base component.
        Assert.Equal({Fringe.ShortName, GA.ShortName}, Grid.Rows.Cast(Of DataGridViewRow).Select(Function(R) CStr(R.Cells(1).Value)))
        ' Row 1 is GA. The 40 typed into its value column is committed by EndEdit and becomes a
        ' value-based base component.
        Grid.CurrentCell = Grid.Rows(1).Cells(2)
        Grid.BeginEdit(True)
        Grid.EditingControl.Text = "40"
        Grid.EndEdit()
        ' Leaving the editor for another window saves the model.
        AppHost.Run("EditContracts")
        Application.DoEvents()
        Dim Saved As CostPool = Reloaded().CostPools.Item(Center.id)
        Assert.Equal("Square feet", Saved.AllocationUnits)
        Dim Base As ValueBasedComponent = Saved.BaseComponents.Cast(Of ValueBasedComponent).Single
        ' The saved component keeps GA's id as its source and 40 as its value.
        Assert.Equal({GA.id, "40"}, {Base.SourceId, CStr(Base.Value)})
        ' An allocation center that already draws on this one is left out.
        Fringe.BaseComponents.Add(New ValueBasedComponent With {.Source = Center, .Value = 1})
        ' Fringe now draws on Center, so setting the editor's Pool again rebuilds the rows without
        ' Fringe.
        AllControls(Panel).OfType(Of AllocationCenterBaseEditor).Single.Pool = Center
        Assert.Equal({GA.ShortName}, Grid.Rows.Cast(Of DataGridViewRow).Select(Function(R) CStr(R.Cells(1).Value)))
    End Sub

    <Fact>
    Public Sub AllocationCenterBaseEditKeepsItsCostsInItsPoolsAfterARestart()
        AppHost.Start()
        ' A new company, set up by the wizard with the facilities option.
        SetupTests.NewCompany()
        Assert.Equal("Company setup completed successfully", SetupTests.RunWizard("Standard", Facilities:=True))
        ' March 2026: 8,000 of facilities costs, 1,000 of utilities (a subaccount of Overhead's account,
        ' counted once) and 10,000 of direct labor.
        Dim Company As XDocument = XDocument.Load(AppHost.CompanyFile)
        ' Three postings dated March 31, 2026 are appended to the company XML.
        Company.Root.Add(XElement.Parse("<Posting date=""2026-03-31"" type=""Bill"" name=""Landlord"" account=""Facilities"" amount=""8000.00""/>"),
                         XElement.Parse("<Posting date=""2026-03-31"" type=""Bill"" name=""Power Co"" account=""Overhead:Utilities"" amount=""1000.00""/>"),
                         XElement.Parse("<Posting date=""2026-03-31"" type=""Paycheck"" name=""Jane Smith"" account=""Direct Costs:Direct Labor"" amount=""10000.00""/>"))
        Company.Save(AppHost.CompanyFile)
        ' The write time moves two minutes ahead so the file counts as changed, and ClearAll drops
        ' data cached before the edit.
        File.SetLastWriteTimeUtc(AppHost.CompanyFile, Date.UtcNow.AddMinutes(2))
        Services.Data.ClearAll()
        Dim Overhead As CostPool = Pool(PoolTypeEnum.Overhead)
        ' Takes the panel of the allocation center pool from the editor.
        Dim Panel As PoolDetailPanel = Ctl(Of TabControl)(OpenEditor(Pool(PoolTypeEnum.AllocationCenter)), "tbcPools").SelectedTab.Controls(0)
        ' Overhead's 4,000 square feet become 3,000; G&A keeps its 1,000.
        Dim Grid As DataGridView = Ctl(Of DataGridView)(Panel, "Grid")
        ' The row is found by pool id in column 0, and its value column, 2, is edited.
        Grid.CurrentCell = Grid.Rows.Cast(Of DataGridViewRow).Single(Function(R) CStr(R.Cells(0).Value) = Overhead.id).Cells(2)
        Grid.BeginEdit(True)
        Grid.EditingControl.Text = "3000"
        Grid.EndEdit()
        ' Leaving the editor saves the edit.
        AppHost.Run("EditContracts")
        ' Lists each pool's components as "pool id:component id", in model order.
        Dim Components As Func(Of CostModel, String()) = Function(M) M.CostPools.Cast(Of CostPool).SelectMany(Function(P) P.PoolComponents.Cast(Of CostComponent).Select(Function(C) P.id & ":" & C.id)).ToArray
        Dim Before As String() = Components(Services.Model)
        ' A restart reads the model from its file; every pool keeps its components.
        Services.Model = Reloaded()
        Services.Data.ClearAll()
        Assert.Equal(Before, Components(Services.Model))
        ' The report period, January to November 2026, which covers the March postings.
        Services.Main.LastReportDate = New DateRange(#1/1/2026#, #11/30/2026#)
        Dim Ws As SpreadsheetGear.IWorksheet = ReportTests.Open("IndirectRateSummary").Builder.Worksheet
        Dim OH As Integer = ReportTests.Find(Ws, "Overhead")(0), GA As Integer = ReportTests.Find(Ws, "General and Administrative")(0)
        ' Facilities costs are split by square feet. Overhead gets 8,000 × 3,000 / 4,000 = 6,000,
        ' plus 1,000 of utilities, for 7,000 and a rate of 7,000 / 10,000 = 0.7. G&A gets 8,000 ×
        ' 1,000 / 4,000 = 2,000.
        Assert.Equal(7000.0, ReportTests.Beside(Ws, "Pool", 1, OH), 2)
        Assert.Equal(0.7, ReportTests.Beside(Ws, "Rate", 1, OH), 6)
        Assert.Equal(2000.0, ReportTests.Beside(Ws, "Pool", 1, GA), 2)
    End Sub

    <Fact>
    Public Sub ModelWriterOutputReadsBackTheSameWithModelReader()
        AppHost.Start()
        Dim M As CostModel = Services.Model
        Pool(PoolTypeEnum.Overhead).AddPoolComponentFrom(Acct("General and Administrative:Office Supplies"))
        Pool(PoolTypeEnum.GA).AddBaseComponentFrom(Acct("Direct Costs"))
        ' The job, estimate and schedule flag changes, along with the added components, make the
        ' round trip cover more than the default model.
        Dim Job As Job = M.FindJobByFullName("Navy:N00024-25-C-4101")
        Job.ContractType = ContractTypeEnum.CostType
        Job.ContractNumber = "N00024-25-C-4101"
        Job.InceptionDate = #1/15/2026#
        Job.TotalFundedAmount = 250000
        Job.DirectCostEstimate.Add(Acct("Direct Costs:Travel").id, 1200D)
        Acct("Overhead:Rent").ShowSeparatelyOnScheduleH = True
        ' WriteDocument returns the model's XML without writing a file. It is the baseline the
        ' reloaded model must match exactly.
        Dim Before As String = New ModelWriter().WriteDocument(M).OuterXml

        Dim W As New ModelWriter With {.Model = M}
        ' Write saves M to its file, which Reloaded then reads.
        W.Write()
        Dim Again As CostModel = Reloaded()
        Assert.Equal(Before, New ModelWriter().WriteDocument(Again).OuterXml)
        Assert.Equal(250000.0, Again.Jobs.Find(Job.id).TotalFundedAmount)
        ' The XML carries the model namespace as its default.
        Assert.Contains("xmlns=""" & CostModel.NAMESPACE_URI & """", Before)
    End Sub

    <Fact>
    Public Sub ModelReaderDropsPoolsAndComponentsWhoseSourcesAreGone()
        AppHost.Start()
        Dim Doc As Xml.XmlDocument = New ModelWriter().WriteDocument(Services.Model)
        Dim Nm As New Xml.XmlNamespaceManager(Doc.NameTable)
        Nm.AddNamespace("cm", CostModel.NAMESPACE_URI)
        Dim Gone As Xml.XmlElement = Doc.SelectSingleNode("//cm:CostPool[@id='" & Pool(PoolTypeEnum.Unallowable).id & "']", Nm)
        ' Points the Unallowable pool at an account that does not exist, so the reader drops that
        ' pool.
        Gone.SetAttribute("AccountId", "no-such-account")
        Dim Bases As Func(Of PoolTypeEnum, Xml.XmlElement) = Function(T) Doc.SelectSingleNode("//cm:CostPool[@id='" & Pool(T).id & "']/cm:BaseComponents", Nm)
        ' A chain (Overhead's A from GA's B from an account) resolves; a component of a missing account does not.
        For Each Spec As Object() In {({PoolTypeEnum.Overhead, "A", "Component", "B"}), ({PoolTypeEnum.GA, "B", "Account", Acct("Direct Costs").id}), ({PoolTypeEnum.GA, "C", "Account", "missing"})}
            Dim C As Xml.XmlElement = Bases(Spec(0)).AppendChild(Doc.CreateElement("Component", CostModel.NAMESPACE_URI))
            C.SetAttribute("id", Spec(1)) : C.SetAttribute("Name", Spec(1)) : C.SetAttribute("SourceType", Spec(2)) : C.SetAttribute("SourceId", Spec(3))
        Next
        Dim M As New CostModel
        M.Load()
        Dim Count As Integer = M.CostPools.Count
        Dim R As New ModelReader
        ' Reads the edited document into a model that is already loaded.
        R.Read(M, Doc)
        Assert.Equal(Count - 1, M.CostPools.Count)
        Dim Ga As CostPool = M.CostPools.Item(Pool(PoolTypeEnum.GA).id)
        ' Only B remains in GA; C is dropped.
        Assert.Equal({"B"}, Ga.BaseComponents.Cast(Of CostComponent).Select(Function(C) C.id))
        ' A's source resolves to the very B object that GA holds.
        Assert.Same(Ga.BaseComponents.Cast(Of CostComponent).Single, CType(M.CostPools.Item(Pool(PoolTypeEnum.Overhead).id).BaseComponents.Cast(Of CostComponent).Single, ComponentBasedComponent).Source)
        Assert.Equal(2, R.Issues.Count)
    End Sub

    <Fact>
    Public Sub SaveModelWritesTheNamedFile()
        AppHost.Start()
        Dim Target As String = TempFile("named.xml")
        ' Saves to the given path. The root carries the model namespace and the company file path
        ' in its Company attribute, with one CostPool element per pool.
        AppHost.Run("SaveModel?Filename=" & Target)
        Dim Doc As New Xml.XmlDocument
        Doc.Load(Target)
        Assert.Equal(CostModel.NAMESPACE_URI, Doc.DocumentElement.NamespaceURI)
        Assert.Equal(Services.Model.CostPools.Count, Doc.GetElementsByTagName("CostPool").Count)
        Assert.Equal(AppHost.CompanyFile, Doc.DocumentElement.GetAttribute("Company"))
    End Sub

    <Fact>
    Public Sub DumpModelWritesTheChosenFile()
        AppHost.Start()
        Dim Target As String = TempFile("dump.xml")
        Dim Suggested As New List(Of String)
        ' DumpModel asks for a file in a save dialog, answered with Target. The dialog suggests
        ' the company name followed by ".CostModelDump.xml".
        WithStockDialogs(Target, Sub() AppHost.Run("DumpModel"), Suggested:=Suggested)
        Assert.Equal({"Meridian Systems Engineering LLC.CostModelDump.xml"}, Suggested)
        Dim Doc As New Xml.XmlDocument
        Doc.Load(Target)
        ' The root element matches what WriteDocument produces for the current model.
        Assert.Equal(New ModelWriter().WriteDocument(Services.Model).DocumentElement.OuterXml, Doc.DocumentElement.OuterXml)
    End Sub
    <Fact>
    Public Sub ReportingCategoriesViewSetsAnAccountsFlagsAndSavesThem()
        AppHost.Start()
        AppHost.Run("EditReportingCategories")
        Dim View As AccountView = AppHost.Main.GetMDIChild("ReportingCategories")
        Dim Tree As TreeView = Ctl(Of TreeView)(View, "tvAccounts")
        Dim Top As TreeNode = Tree.Nodes.Cast(Of TreeNode).First(Function(N) N.Tag Is Acct("Direct Costs"))
        ' Travel's node can be selected only after Direct Costs is expanded.
        Top.Expand()
        Tree.SelectedNode = Top.Nodes.Cast(Of TreeNode).First(Function(N) N.Tag Is Acct("Direct Costs:Travel"))
        ' Travel carries the Direct category, so optDirect shows checked.
        Assert.True(Ctl(Of RadioButton)(View, "optDirect").Checked)
        Ctl(Of RadioButton)(View, "optTravel").Checked = True
        ' Moving the selection commits the radio choice: Travel gains the Travel flag and keeps
        ' Direct.
        Tree.SelectedNode = Top
        Assert.Equal(ReportingCategoryFlags.Direct Or ReportingCategoryFlags.Travel, Acct("Direct Costs:Travel").ReportingCategory)
        ' Leaving the view saves the model.
        AppHost.Run("GoHome")
        ' Leaving the view saved the model, so the reloaded account has both flags.
        Dim Saved As CostModel = Reloaded()
        Assert.Equal(ReportingCategoryFlags.Direct Or ReportingCategoryFlags.Travel, Saved.Accounts.Find(Acct("Direct Costs:Travel").id).ReportingCategory)
    End Sub

    Private Shared Sub Drop(Box As DropBox, Account As Account)
        ' DropBox drops carry the bare account id, without a prefix.
        Raise(Ctl(Of ListBox)(Box, "lst"), "OnDragDrop", DragArgs(Account.id))
    End Sub

    <Fact>
    Public Sub ReportingCategoriesEditorSetsAndClearsCategoryBits()
        AppHost.Start()
        Dim Labor As Account = Acct("Direct Costs:Direct Labor"), Travel As Account = Acct("Direct Costs:Travel")
        Labor.ReportingCategory = ReportingCategoryFlags.Direct
        ' DirectTravel includes the Direct bit, so both accounts appear in the Direct list.
        Travel.ReportingCategory = ReportingCategoryFlags.DirectTravel
        AppHost.Run("SetView?Name=ReportingCategoriesEditor&Type=ReportingCategoriesEditor&Title=Reporting Categories Editor")
        Dim Ed As ReportingCategoriesEditor = AppHost.Main.GetMDIChild("ReportingCategoriesEditor")
        Assert.Contains(Ctl(Of TreeView)(Ed, "tvAccounts").Nodes.Cast(Of TreeNode), Function(N) N.Tag Is Acct("Direct Costs"))
        ' Each list holds the accounts carrying its bit (Tag 8 is the Direct bit).
        Dim ByBit8 As DropBox = Ctl(Of DropBox)(Ed, "dbBPLabor")
        ' Keys are sorted so the comparison does not depend on list order.
        Assert.Equal({Labor.id, Travel.id}, ByBit8.Items.Cast(Of DropBox.ListItem).Select(Function(I) I.Key).OrderBy(Function(K) K))
        ' Tag 4 is the old indirect-labor category, which the account reads as IndirectLabor.
        Drop(Ctl(Of DropBox)(Ed, "dbIndirect"), Labor)
        ' Removing Travel from the Direct list clears its Direct bit.
        ByBit8.Items.Remove(Travel.id)
        AppHost.Run("view:FileSave")
        Dim Saved As CostModel = Reloaded()
        ' After saving, Labor holds only IndirectLabor and Travel only Travel.
        Assert.Equal(ReportingCategoryFlags.IndirectLabor, Saved.Accounts.Find(Labor.id).ReportingCategory)
        Assert.Equal(ReportingCategoryFlags.Travel, Saved.Accounts.Find(Travel.id).ReportingCategory)
    End Sub

    <Fact>
    Public Sub LaborAccountsDialogFromTheLaborDistributionSetupSavesLaborAccounts()
        ' The report window never offers its setup (SupportsReportSetup is never True), so the
        ' dialog is opened as the LaborDistribution builder's EditReportSetup opens it.
        AppHost.Start()
        Dim Direct As Account = Acct("Direct Costs:Direct Labor"), Indirect As Account = Acct("Labor and Fringe:Indirect Labor")
        ' Answers the dialog by dropping one account into each list and pressing OK.
        AppHost.WithDialog(Of LaborAccountsDialog)(Sub(D)
                                                       Drop(Ctl(Of DropBox)(D, "dbDirect"), Direct)
                                                       Drop(Ctl(Of DropBox)(D, "dbIndirect"), Indirect)
                                                       Ctl(Of Button)(D, "cmdOK").PerformClick()
                                                   End Sub, Sub() Call New LaborDistributionReport().EditReportSetup())
        Dim Saved As CostModel = Reloaded()
        ' The direct account saves as ThirdLevel together with DirectLabor.
        Assert.Equal(ReportingCategoryFlags.ThirdLevel Or ReportingCategoryFlags.DirectLabor, Saved.Accounts.Find(Direct.id).ReportingCategory)
        ' Only the IndirectLabor bit is checked; other bits may also be set.
        Assert.NotEqual(0, Saved.Accounts.Find(Indirect.id).ReportingCategory And ReportingCategoryFlags.IndirectLabor)
    End Sub
End Class
