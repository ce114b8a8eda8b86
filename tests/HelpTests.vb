Imports System.IO

''' <summary>
''' Help, About, system check and the developer tools (jobs D1-D7), run as their buttons run them.
''' </summary>
Public Class HelpTests
    Implements IDisposable

    ''' <summary>
    ''' xUnit builds a new instance of this class for each test and disposes it afterwards, so every
    ''' AppHost.Start in a test is matched by a Stop here, even when an assertion has already
    ''' failed.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        AppHost.Stop()
    End Sub

    ''' <summary>
    ''' Find with searchAllChildren True searches the whole control tree, and the (0) index throws
    ''' when no control has that name, so a renamed control fails the test at once; DirectCast
    ''' throws when the control is of another type.
    ''' </summary>
    Friend Shared Function Ctl(Of T As Control)(Parent As Control, Name As String) As T
        Return DirectCast(Parent.Controls.Find(Name, True)(0), T)
    End Function

    ''' <summary>
    ''' Looks only at the top-level Items of every ToolStrip anywhere under Parent and needs an
    ''' exact text match, with any "&amp;" mnemonic included; it returns Nothing when no item
    ''' matches, which callers can assert on.
    ''' </summary>
    Friend Shared Function ToolItem(Parent As Control, Caption As String) As ToolStripItem
        For Each S As ToolStrip In AllControls(Parent).OfType(Of ToolStrip)()
            For Each I As ToolStripItem In S.Items
                If I.Text = Caption Then Return I
            Next
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Walks the tree depth first and lists each control before its own children, building the
    ''' whole list eagerly; Parent itself is not in the list.
    ''' </summary>
    Friend Shared Function AllControls(Parent As Control) As IEnumerable(Of Control)
        Dim L As New List(Of Control)
        For Each C As Control In Parent.Controls
            L.Add(C)
            L.AddRange(AllControls(C))
        Next
        Return L
    End Function

    ''' <summary>The text of a message box (Mono draws it; no control holds it).</summary>
    Friend Shared Function MessageText(F As Form) As String
        ' Reads a private field by name through reflection; a form without that field gives an
        ' empty string instead of throwing, so any modal form can be passed in.
        Dim Field As Reflection.FieldInfo = F.GetType.GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
        Return If(Field Is Nothing, "", CStr(Field.GetValue(F)))
    End Function

    ''' <summary>Answers a save dialog with a file name (the dialog is a form under Mono).</summary>
    Friend Shared Sub SaveAs(F As Form, FileName As String)
        ' The file-name box is taken to be the first control of exactly type ComboBox whose text
        ' holds no "(*." filter pattern; First throws if there is none, and the same applies to
        ' the Save button, whose text is compared with "&" removed.
        AllControls(F).OfType(Of ComboBox).First(Function(C) C.GetType Is GetType(ComboBox) AndAlso Not C.Text.Contains("(*.")).Text = FileName
        AllControls(F).OfType(Of Button).First(Function(B) B.Text.Replace("&", "") = "Save").PerformClick()
    End Sub

    <Fact>
    Public Sub HelpAboutShowsTheLicence()
        AppHost.Start()
        Services.License = AppHost.MakeLicense(10, MaxDays:=30, IsTrial:=True, Issued:=#2026-12-01#)
        Dim Seen As New Dictionary(Of String, String)
        ' WithDialog runs the last action and hands each AboutDialog that opens to the handler,
        ' returning how many were seen; closing D lets the modal dialog return so that HelpAbout
        ' finishes, and a hidden control is stored as "(hidden)" so that its visibility is checked
        ' along with its text.
        Dim Count As Integer = AppHost.WithDialog(Of AboutDialog)(Sub(D)
                                                                     For Each N As String In {"lblDescription", "lblVersion", "lblExpiration", "lblTrial", "lblLicensee", "lnkWebSite", "lnkLicense"}
                                                                         Dim C As Control = Ctl(Of Control)(D, N)
                                                                         Seen(N) = If(C.Visible, C.Text, "(hidden)")
                                                                     Next
                                                                     D.Close()
                                                                 End Sub, Sub() AppHost.Run("HelpAbout"))
        Assert.Equal(1, Count)
        Assert.Equal("Test licence", Seen("lblDescription"))
        ' Under the test runner the entry assembly is the runner, so the dialog is expected to
        ' show the runner's version.
        Assert.Equal(Reflection.Assembly.GetEntryAssembly.GetName.Version.ToString, Seen("lblVersion"))
        ' The expiry shown is the issue date plus MaxDays, 30 days after the issue date, in the
        ' current culture's short date form.
        Assert.Equal(#2026-12-31#.ToShortDateString, Seen("lblExpiration"))
        ' This trial licence shows the trial label and hides the licensee label.
        Assert.NotEqual("(hidden)", Seen("lblTrial"))
        Assert.Equal("(hidden)", Seen("lblLicensee"))
        Assert.Equal("http://localhost:18733", Seen("lnkWebSite"))
        Assert.Equal("License Terms", Seen("lnkLicense"))
    End Sub

    ''' <summary>
    ''' A recorder where Mono's shell execute looks first for a "file" named by the URL (a PATH
    ''' entry holding that path), so the start is seen without a browser; Mono 6.8 hands no URL on
    ''' to xdg-open.
    ''' </summary>
    Private Shared Function RecordShellOpen(Dir As String, URL As String) As String
        ' Repeated slashes name the same directory on Unix, so collapsing "://" to ":/" gives the
        ' same file that a lookup of the URL inside Dir resolves to; the nested folders are
        ' created first.
        Dim Recorder As String = Path.Combine(Dir, URL.Replace("://", ":/"))
        Directory.CreateDirectory(Path.GetDirectoryName(Recorder))
        ' The script appends the path it was started by ($0) to one shared log, one line per
        ' launch, so the test can check both the count and the order of launches.
        File.WriteAllText(Recorder, "#!/bin/sh" & vbLf & "echo ""$0"" >> """ & Path.Combine(Dir, "opened.txt") & """" & vbLf)
        ' Waiting for chmod makes sure the script is executable before any command can start it.
        Process.Start("chmod", "+x """ & Recorder & """").WaitForExit()
        Return Path.Combine(Dir, "opened.txt")
    End Function

    <Fact>
    Public Sub ShowHelpOpensTheAddressThroughTheShell()
        AppHost.Start()
        ' A GUID in "N" form gives each run its own folder, so leftover recorders or logs from
        ' another run are never read.
        Dim Dir As String = Path.Combine(Path.GetTempPath, "obtelin_shell_" & Guid.NewGuid.ToString("N"))
        Dim Opened As String = RecordShellOpen(Dir, "http://localhost:18733/help/index.htm")
        ' A second recorder, for the address ShowHelp opens when it is given no URL.
        RecordShellOpen(Dir, "http://www.vellatec.com/icathelp")
        Dim OldPath As String = Environment.GetEnvironmentVariable("PATH")
        ' Prepending Dir with ":", the Unix PATH separator, makes the recorders be found before
        ' any real program.
        Environment.SetEnvironmentVariable("PATH", Dir & ":" & OldPath)
        Try
            AppHost.Run("ShowHelp?URL=http://localhost:18733/help/index.htm")
            ' The launch is asynchronous, so the test polls until the first launch has written the
            ' log.
            Assert.True(AppHost.WaitFor(Function() File.Exists(Opened)))
            AppHost.Run("ShowHelp")
            Assert.True(AppHost.WaitFor(Function() File.ReadAllLines(Opened).Length = 2))
            ' Each line is Dir, "/", and the URL exactly as passed, in the same order as the two
            ' Run calls.
            Assert.Equal({Dir & "/http://localhost:18733/help/index.htm", Dir & "/http://www.vellatec.com/icathelp"}, File.ReadAllLines(Opened))
        Finally
            ' PATH is restored and the folder deleted even on failure, so later tests never start
            ' the recorders.
            Environment.SetEnvironmentVariable("PATH", OldPath)
            Directory.Delete(Dir, True)
        End Try
    End Sub

    <Fact>
    Public Sub HelpViewLoadsTheOnlineContentsAndOpensATopic()
        ' The site the help view reads its contents from is started before the view opens and
        ' stopped in the Finally.
        UpdateTests.StartSite(Path.GetTempPath, Nothing)
        Try
            AppHost.Start()
            AppHost.Run("SetView?Name=HelpView&Type=HelpView&Title=Help")
            Dim V As HelpView = AppHost.Main.MdiChildren.OfType(Of HelpView).Single
            Dim Tree As TreeView = Ctl(Of TreeView)(V, "tvTOC")
            ' The tree first holds a "Loading..." placeholder node, so the wait lasts until the
            ' real contents replace it.
            Assert.True(AppHost.WaitFor(Function() Tree.Nodes.Count > 0 AndAlso Tree.Nodes(0).Text <> "Loading..."))
            Assert.Equal({"Welcome", "Indirect Rates", "Reports"}, Tree.Nodes.Cast(Of TreeNode).Select(Function(N) N.Text).ToArray)
            Assert.Equal("http://localhost:18733/help", V.BaseURL)
            Assert.Equal("index.htm", V.Page)
            ' The Page setter takes a topic id and stores that topic's file: "rates" becomes
            ' "rates.htm", while an unknown id leaves the page unchanged.
            V.Page = "rates"
            Assert.Equal("rates.htm", V.Page)
            V.Page = "nosuchtopic"
            Assert.Equal("rates.htm", V.Page)
            ' Selecting a node runs the view's selection handling; any exception it raised would
            ' show up in AppHost.Errors.
            Tree.SelectedNode = Tree.Nodes(1)
            Assert.Empty(AppHost.Errors)
        Finally
            UpdateTests.StopSite()
        End Try
        ' A help folder beside the program wins over the site, topics nested as in the file.
        Dim Local As String = Path.Combine(ResourceLoader.AppFolder, "help")
        ' The folder is created beside the program and removed in the Finally, so it cannot affect
        ' other tests.
        Directory.CreateDirectory(Local)
        Try
            File.WriteAllText(Path.Combine(Local, "toc.xml"), "<Topics StartPage='a.htm'><Topic id='a' Title='Local A' File='a.htm'><Topic id='b' Title='Local B' File='b.htm'/></Topic></Topics>")
            AppHost.Run("SetView?Name=LocalHelp&Type=HelpView&Title=Help")
            ' The HelpView from the first part is still open because AppHost was not stopped, so
            ' the new one is picked by its BaseURL.
            Dim V As HelpView = AppHost.Main.MdiChildren.OfType(Of HelpView).Single(Function(F) F.BaseURL = Local)
            Dim Tree As TreeView = Ctl(Of TreeView)(V, "tvTOC")
            ' Single shows that the nested topic became a child node rather than a second root.
            Assert.Equal("Local A", Tree.Nodes.Cast(Of TreeNode).Single.Text)
            ' The parent topic, which has a child, carries image index 1.
            Assert.Equal(1, Tree.Nodes(0).ImageIndex)
            Assert.Equal("Local B", Tree.Nodes(0).Nodes(0).Text)
            ' The view opens on the StartPage named in toc.xml.
            Assert.Equal("a.htm", V.Page)
        Finally
            Directory.Delete(Local, True)
        End Try
    End Sub

    <Fact>
    Public Sub BrowserViewOpensAnAddressOrAResourcePage()
        AppHost.Start()
        AppHost.Run("SetView?Name=BrowserView&Type=BrowserView&Title=Web Site&URL=http://localhost:18733/")
        Dim V As BrowserView = AppHost.Main.MdiChildren.OfType(Of BrowserView).Single
        Assert.Equal("http://localhost:18733/", V.URL)
        ' Back and Forward are clicked with no history behind them; any exception they raise is
        ' checked for through AppHost.Errors.
        For Each Caption As String In {"Back", "Forward"}
            Dim Item As ToolStripItem = ToolItem(V, Caption)
            Assert.NotNull(Item)
            Item.PerformClick()
        Next
        ' A SetView with the same Name and no Type loads a resource page into the existing view,
        ' and Same proves that no second view was made.
        AppHost.Run("SetView?Name=BrowserView&ResourceURL=DiagnosticReport.htm")
        Assert.Same(V, AppHost.Main.MdiChildren.OfType(Of BrowserView).Single)
        Assert.Empty(AppHost.Errors)
    End Sub

    <Fact>
    Public Sub BrowserViewTakesThePageTitleAndShowsAPageThatFailed()
        UpdateTests.StartSite(Path.GetTempPath, Nothing)
        Try
            AppHost.Start()
            ' A page load here now and then waits out the browser stand-in's 15 s timeout although the site
            ' is up (Mono's HttpWebRequest in this process; the site answers other clients at once): the
            ' page is asked for again then.
            Dim V As BrowserView = Nothing
            For Attempt As Integer = 1 To 3
                ' Clearing the title keeps the wait below from ending at once on the previous
                ' attempt's failure title.
                If V IsNot Nothing Then V.Text = ""
                AppHost.Run("SetView?Name=Browser&Type=BrowserView&URL=http://localhost:18733/help/rates.htm")
                V = AppHost.Main.MdiChildren.OfType(Of BrowserView).Single
                ' The wait ends on either title, but the loop exits only on the real page title;
                ' if all three attempts fail, the assertion that follows reports the last one.
                If AppHost.WaitFor(Function() V.Text = "Indirect Rates" OrElse V.Text = "Cannot display the page") AndAlso V.Text = "Indirect Rates" Then Exit For
            Next
            Assert.Equal("Indirect Rates", V.Text)
            ' The same Name reuses V, so the failure shows in the view already held.
            AppHost.Run("SetView?Name=Browser&URL=http://localhost:18733/help/missing.htm")
            Assert.True(AppHost.WaitFor(Function() V.Text = "Cannot display the page"))
            ' The failure page is a TextBox inside the browser control, and it names the address
            ' that failed.
            Assert.Contains("http://localhost:18733/help/missing.htm", Ctl(Of WebBrowser)(V, "wb").Controls.OfType(Of TextBox).Single.Text)
            Assert.Empty(AppHost.Errors)
        Finally
            UpdateTests.StopSite()
        End Try
    End Sub

    <Fact>
    Public Sub CommandDebuggerRunsTypedCommandsAndKeepsAHistory()
        AppHost.Start()
        AppHost.Run("CommandDebugger")
        ' The debugger is a non-modal form, so it is found among the open forms rather than
        ' through WithDialog.
        Dim D As CommandDebugger = Application.OpenForms.OfType(Of CommandDebugger).Single
        Try
            Dim Box As TextBox = Ctl(Of TextBox)(D, "txtCommand"), History As ListBox = Ctl(Of ListBox)(D, "lstCommands")
            ' Four commands are run, with the SetView repeated and one empty command; the history
            ' below holds each distinct non-empty command only once.
            For Each C As String In {"SetView?Name=BrowserView&Type=BrowserView&Title=Web&URL=about:blank", "GoHome", "SetView?Name=BrowserView&Type=BrowserView&Title=Web&URL=about:blank", ""}
                Box.Text = C
                Ctl(Of Button)(D, "cmdGo").PerformClick()
            Next
            Assert.Contains(AppHost.Main.MdiChildren, Function(F) TypeOf F Is BrowserView)
            Assert.Contains(AppHost.Main.MdiChildren, Function(F) TypeOf F Is HomeView)
            Assert.Equal({"GoHome", "SetView?Name=BrowserView&Type=BrowserView&Title=Web&URL=about:blank"}, History.Items.Cast(Of String).ToArray)
            History.SelectedIndex = 1
            ' The private double-click handler is called directly with the list as sender; it
            ' copies the selected entry back into the command box.
            AppHost.CallPrivate(D, "lstCommands_DoubleClick", History, EventArgs.Empty)
            Assert.Equal(History.Items(1), Box.Text)
        Finally
            ' Closing in the Finally keeps the non-modal form from outliving a failed test.
            D.Close()
        End Try
    End Sub

    <Fact>
    Public Sub QueryTesterFetchesAndSavesARequestAndItsResponse()
        AppHost.Start()
        AppHost.Run("SetView?Name=QueryTester&Type=QueryTester&Title=Query Tester")
        Dim Q As QueryTester = AppHost.Main.MdiChildren.OfType(Of QueryTester).Single
        Dim Rq As RichTextBox = Ctl(Of RichTextBox)(Q, "rtQuery")
        ' Saved files go into the folder of the test's company copy.
        Dim Dir As String = Path.GetDirectoryName(AppHost.CompanyFile)
        ' The list holds the Query classes of the entry assembly and the CALTATEC assemblies it
        ' references; under the test runner the entry assembly is the runner, so the library's
        ' CompanyQuery is put in as the list would hold it.
        Dim Combo As Infragistics.Win.UltraWinToolbars.ComboBoxTool = ToolbarBuilder.FindComboBoxTool(Q.GetType.GetField("_ToolbarManager", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(Q), "RequestList")
        ' The private toolbar manager is read through reflection to reach the RequestList tool,
        ' and CompanyQuery is added with its type as the value.
        Combo.ValueList.ValueListItems.Add(GetType(CompanyQuery), "CompanyQuery")
        ' The ToolStrip combo is refilled from the tool's value list, and its last item, the
        ' CompanyQuery just added, is selected.
        Dim Cb As ToolStripComboBox = AllControls(Q).OfType(Of ToolStrip).SelectMany(Function(S) S.Items.OfType(Of ToolStripComboBox)).Single
        Cb.ComboBox.Items.Clear()
        Cb.ComboBox.Items.AddRange(Combo.ValueList.ValueListItems.Cast(Of Object).ToArray)
        Cb.SelectedIndex = Cb.Items.Count - 1
        ' DoEvents lets the selection change fill the request box before it is checked.
        Application.DoEvents()
        Assert.Contains("<CompanyQueryRq", Rq.Text)
        ToolItem(Q, "Fetch").PerformClick()
        ' Only modal forms are answered, which are the save dialogs here; each save gets its own
        ' file name.
        AppHost.WithDialog(Of Form)(Sub(F) If F.Modal Then SaveAs(F, Path.Combine(Dir, "request.xml")), Sub() ToolItem(Q, "Save Request").PerformClick())
        AppHost.WithDialog(Of Form)(Sub(F) If F.Modal Then SaveAs(F, Path.Combine(Dir, "response.xml")), Sub() ToolItem(Q, "Save Results").PerformClick())
        Assert.Equal(Rq.Text, File.ReadAllText(Path.Combine(Dir, "request.xml")))
        Dim Response As New XmlDocument
        Response.Load(Path.Combine(Dir, "response.xml"))
        ' The saved response names the same company as the loaded model.
        Assert.Equal(Services.Model.Company.Name, Response.SelectSingleNode("//CompanyRet/CompanyName").InnerText)

        Dim Said As New List(Of String)
        ' Unclosed elements make the request malformed.
        Rq.Text = "<QBXML><QBXMLMsgsRq>"
        ' The error is drawn in a message box, so its text is read through MessageText, and the
        ' box is closed so that Fetch can return.
        AppHost.WithDialog(Of Form)(Sub(F)
                                        If Not F.Modal Then Return
                                        Said.Add(MessageText(F))
                                        F.Close()
                                    End Sub, Sub() ToolItem(Q, "Fetch").PerformClick())
        Assert.Contains(Said, Function(T) T.StartsWith("Error in request xml: "))
    End Sub

    <Fact>
    Public Sub SystemCheckSavesTheStandInResultsAndTheMissingChecks()
        AppHost.Start()
        ' The model file the check reads and writes back, saved as the program saves it.
        AppHost.Run("model:Save")
        Dim Company As New XmlDocument
        Company.Load(AppHost.CompanyFile)
        ' The report is saved beside the company file.
        Dim Saved As String = Path.Combine(Path.GetDirectoryName(AppHost.CompanyFile), "OBTELIN Diagnostic Report.htm")
        ' The whole check runs inside the handler for the check dialog, and exactly one such
        ' dialog must open.
        Assert.Equal(1, AppHost.WithDialog(Of SystemCheckDialog)(Sub(D)
                                                                     Ctl(Of Button)(D, "cmdStart").PerformClick()
                                                                     ' The Save button appears only when the run has
                                                                     ' finished.
                                                                     Assert.True(AppHost.WaitFor(Function() Ctl(Of Button)(D, "cmdSave").Visible))
                                                                     ' The check dialog is itself a modal Form, so F
                                                                     ' IsNot D leaves it alone and only the save dialog
                                                                     ' is answered.
                                                                     AppHost.WithDialog(Of Form)(Sub(F) If F.Modal AndAlso F IsNot D Then SaveAs(F, Saved), Sub() Ctl(Of Button)(D, "cmdSave").PerformClick())
                                                                     ' Closing ends the modal check dialog so that the
                                                                     ' SystemCheck command returns.
                                                                     Ctl(Of Button)(D, "cmdClose").PerformClick()
                                                                 End Sub, Sub() AppHost.Run("SystemCheck")))
        ' Decoding HTML entities lets the expected lines be compared as plain text.
        Dim Report As String = Net.WebUtility.HtmlDecode(File.ReadAllText(Saved))
        For Each Line As String In {"Query for company name returned: " & Company.SelectSingleNode("//CompanyRet/CompanyName").InnerText,
                                    "Checking Cost Model File", AppHost.CompanyFile & ".CostModel.xml", "Tests completed with errors",
                                    "Unable to verify that UAC is enabled.  If OBTELIN cannot connect to QuickBooks, please make sure UAC is enabled"}
            Assert.Contains(Line, Report)
        Next
        ' The TLS check asks an outside address: without a network it cannot tell.
        Assert.True(Report.Contains("Unable to determine supported TLS version, direct activation may be unavailable") OrElse Report.Contains("TLS Version 1."))
        ' The company query and the model file's read and write pass (green); no red line among them.
        Dim QB As String = Report.Substring(Report.IndexOf("Testing QuickBooks Query"))
        ' If either heading were missing, IndexOf would give -1 and Substring would throw, failing
        ' the test.
        QB = QB.Substring(0, QB.IndexOf("Checking TLS Support"))
        Assert.DoesNotContain("#990000", QB)
        ' Splitting on ">OK<" gives one more piece than there are matches; for example
        ' "a>OK<b>OK<c" gives three pieces, so the result here is exactly two OK marks.
        Assert.Equal(2, QB.Split({">OK<"}, StringSplitOptions.None).Length - 1)
        Assert.Empty(AppHost.Errors)
    End Sub
End Class
