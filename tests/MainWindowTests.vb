Imports System.IO
Imports System.Reflection
Imports Infragistics.Win.UltraWinToolbars
Imports Infragistics.Win.UltraWinStatusBar

''' <summary>
''' The main window's own jobs (A3-A12), run as the user starts them behind the licence check.
''' </summary>
Public Class MainWindowTests
    Implements IDisposable

    ''' <summary>
    ''' xUnit builds a new instance of the class for each test and disposes it afterwards, so
    ''' AppHost.Stop ends every test here, whether the host was started with or without a feature
    ''' level.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        AppHost.Stop()
    End Sub

    ''' <summary>
    ''' Depth-first walk of the control tree that returns every descendant whose type is T or
    ''' derives from it, each parent ahead of its own children. Parent itself is never included, and
    ''' a tree with no match gives an empty list.
    ''' </summary>
    Private Shared Function All(Of T As Control)(Parent As Control) As List(Of T)
        Dim L As New List(Of T)
        For Each C As Control In Parent.Controls
            If TypeOf C Is T Then L.Add(C)
            L.AddRange(All(Of T)(C))
        Next
        Return L
    End Function

    ''' <summary>
    ''' Returns the first open MDI child whose caption equals Title exactly, or Nothing. The tests
    ''' rely on Nothing to show that a command opened no window.
    ''' </summary>
    Private Shared Function Child(Title As String) As Form
        Return AppHost.Main.MdiChildren.FirstOrDefault(Function(F) F.Text = Title)
    End Function

    ''' <summary>Sets (or removes) a root attribute of the company copy, as the stand-in reads it.</summary>
    Private Shared Sub CompanyFlag(Name As String, Value As String)
        Dim Doc As New XmlDocument
        Doc.Load(AppHost.CompanyFile)
        ' A Value of Nothing removes the attribute, so a test can put the company back the way it
        ' found it.
        If Value Is Nothing Then Doc.DocumentElement.RemoveAttribute(Name) Else Doc.DocumentElement.SetAttribute(Name, Value)
        Doc.Save(AppHost.CompanyFile)
        ' Pushes the write time forward by a random 1 to 999 seconds. The file's timestamp then
        ' moves on after every edit, and two edits made within the same second are unlikely to
        ' share one.
        File.SetLastWriteTimeUtc(AppHost.CompanyFile, Date.UtcNow.AddSeconds(New Random().Next(1, 1000)))
    End Sub

    <Fact>
    Public Sub CommandLineCommandRunsInsteadOfTheStartPage()
        ' Form_Load runs the -cmd= value through the command processor in place of GoHome.
        AppHost.Start()
        AppHost.Run("EditContracts")
        Assert.NotNull(Child("Contract Information"))
        ' With no HomeView among the children, the start page was skipped rather than opened
        ' behind the contracts view.
        Assert.DoesNotContain(AppHost.Main.MdiChildren, Function(F) TypeOf F Is HomeView)
    End Sub

    <Fact>
    Public Sub GoHomeShowsTheStartPageWithItsLinkColumns()
        ' Starts with a licence feature level of 10, the level against which start-page entries
        ' with FeatureLevel 20 are held back.
        AppHost.Start(10)
        AppHost.Run("GoHome")
        ' The second GoHome must bring back the existing start page; Single below fails if it
        ' opened another.
        AppHost.Run("GoHome")
        Dim Home As HomeView = AppHost.Main.MdiChildren.OfType(Of HomeView).Single
        Assert.Equal("Start Page", Home.Text)
        Assert.Equal(Services.Model.Company.Name, LicenceTests.Find(Home, "lblCompany").Text)
        ' Column gives the texts of a panel's direct children in control order, so element 0 is
        ' the column's heading and the rest are its entries.
        Dim Column = Function(n As String) LicenceTests.Find(Home, n).Controls.Cast(Of Control).Select(Function(c) c.Text).ToList
        Assert.Equal("Reports", Column("FlowPanel1")(0))
        Assert.True(All(Of ImageLink)(LicenceTests.Find(Home, "FlowPanel1")).All(Function(l) l.Command.StartsWith("ShowReport?Name=")))
        ' All over an empty list is True, so without this check the report links would pass with
        ' none there at all.
        Assert.NotEmpty(All(Of ImageLink)(LicenceTests.Find(Home, "FlowPanel1")))
        Dim Setup As List(Of String) = Column("FlowPanel2")
        ' A doubled ampersand is how a WinForms label shows one literal "&", and Text keeps both
        ' characters.
        Assert.Contains("Setup && Configuration", Setup)
        Assert.Contains("Tools", Setup)
        Assert.Contains("Rate Model", Setup)
        Assert.Contains("Cost Allocation Workbook", Setup)
        Assert.DoesNotContain("Incurred Cost Proposal", Setup) ' FeatureLevel 20 above the licence's 10
        Assert.DoesNotContain("Reload Toolbars", Setup)       ' ShowOnStartPage="false"
        Assert.Equal("Help && Support", Column("FlowPanel3")(0))
        Assert.Contains("System Check", Column("FlowPanel3"))

        Dim Link As ImageLink = All(Of ImageLink)(Home).First(Function(l) l.Text = "Contract Information")
        ' OnClick is protected, so reflection calls it on the link to raise Click as a mouse click
        ' would. DoEvents then lets anything the click queued on the message loop run before the
        ' window is looked for.
        GetType(Control).GetMethod("OnClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(Link, {EventArgs.Empty})
        Application.DoEvents()
        Assert.NotNull(Child("Contract Information"))
    End Sub

    <Fact>
    Public Sub SetViewOpensReusesAndRefusesViews()
        AppHost.Start(10)
        ' Name keys the view, Type chooses its class, Title becomes the caption and ShowIcon=false
        ' hides the window icon.
        AppHost.Run("SetView?Name=Second&Type=Home&Title=Second Page&ShowIcon=false")
        Dim Second As Form = Child("Second Page")
        Assert.IsType(Of HomeView)(Second)
        Assert.False(Second.ShowIcon)
        ' The same Name with Type given as HomeView rather than Home returns the same form with
        ' the new caption, and the main window still holds one child.
        AppHost.Run("SetView?Name=Second&Type=HomeView&Title=Again")
        Assert.Same(Second, Child("Again"))
        Assert.Single(AppHost.Main.MdiChildren)

        ' An unknown type opens nothing; a view above the licence's feature level stays hidden.
        AppHost.Run("SetView?Name=Nothing&Type=NoSuchView")
        Assert.Single(AppHost.Main.MdiChildren)
        AppHost.Run("SetView?Name=CostProposalView&Type=CostProposalView&Title=Incurred Cost Proposal")
        ' The view is created, since Child finds it, but is left hidden because its feature level
        ' is above the licence's.
        Assert.False(Child("Incurred Cost Proposal").Visible)
    End Sub

    <Fact>
    Public Sub ToolbarClicksRunTheirCommandWithValueAndText()
        AppHost.Start()
        ' Searches every ToolStrip in the main window for the Start Page item; PerformClick raises
        ' the same Click event a user's click would.
        Dim Button As ToolStripItem = All(Of ToolStrip)(AppHost.Main).SelectMany(Function(s) s.Items.Cast(Of ToolStripItem)).First(Function(i) i.Text = "Start Page")
        Button.PerformClick()
        Application.DoEvents()
        Assert.Contains(AppHost.Main.MdiChildren, Function(F) TypeOf F Is HomeView)

        ' [Value] and [Text] in a tool's Tag are filled from the tool. A text box supplies its
        ' text for both, so the one word lands in both places.
        Dim Box As New TextBoxTool("Search") With {.Tag = "view:Search?Value=[Value]&Text=[Text]"}
        Box.Text = "Navy"
        Assert.Equal("view:Search?Value=Navy&Text=Navy", AppHost.CallPrivate(AppHost.Main, "GetToolCommand", Box))
        Dim Combo As New ComboBoxTool("Reports") With {.Tag = "ShowReport?Name=[Value]&Title=[Text]"}
        Combo.ValueList = New Infragistics.Win.ValueList
        Combo.ValueList.ValueListItems.Add("ContractPL", "Contract P&L")
        ' With nothing selected, both placeholders become empty strings rather than staying in the
        ' command.
        Assert.Equal("ShowReport?Name=&Title=", AppHost.CallPrivate(AppHost.Main, "GetToolCommand", Combo))
        Combo.SelectedIndex = 0
        ' Once item 0 is selected, [Value] takes the item's data value and [Text] its display
        ' text, with the ampersand left as it is.
        Assert.Equal("ShowReport?Name=ContractPL&Title=Contract P&L", AppHost.CallPrivate(AppHost.Main, "GetToolCommand", Combo))
    End Sub

    <Fact>
    Public Sub SessionWaitPanelAndConnectionTimeoutDialog()
        AppHost.Start()
        Dim S As Configuration.ApplicationSettingsBase = StartTests.Settings()
        ' The setting outlives this test, so its value is kept here and put back in Finally.
        Dim Timeout As Integer = S("ConnectionTimeout")
        Dim Panel As SessionWaitPanel = All(Of SessionWaitPanel)(AppHost.Main).Single
        Try
            Services.QBConnection.CloseConnection()
            ' With the connection closed and opening made to fail, the next command has to
            ' reconnect and goes into the wait path.
            CompanyFlag("failOpenConnection", "true")

            ' The wait panel shows; its Cancel ends the wait and the command does not run.
            S("ConnectionTimeout") = 0
            Dim Seen As Boolean = False
            ' A WinForms Timer ticks on the UI thread, so these ticks run only while Run waits and
            ' pumps messages. Every 300 ms the handler checks the panel and clicks its cmdClose,
            ' which is what lets Run return.
            Dim T As New Timer With {.Interval = 300}
            AddHandler T.Tick, Sub()
                                   If Panel.Visible Then
                                       Seen = True
                                       CType(Panel.Controls.Find("cmdClose", True)(0), Button).PerformClick()
                                   End If
                               End Sub
            T.Start()
            AppHost.Run("EditContracts")
            ' Stopped at once, so the handler cannot click a later panel.
            T.Stop()
            Assert.True(Seen)
            Assert.False(Panel.Visible)
            Assert.Null(Child("Contract Information"))

            ' After the timeout the dialog offers Try Again, System Check and Exit.
            S("ConnectionTimeout") = 1
            ' Answer builds a dialog handler that first clears the failure flag, so the next open
            ' succeeds, and then clicks the named button.
            Dim Answer = Function(ButtonName As String) New Action(Of ConnectionTimeoutDialog)(
                Sub(d)
                    CompanyFlag("failOpenConnection", Nothing)
                    CType(LicenceTests.Find(d, ButtonName), Button).PerformClick()
                End Sub)
            ' WithDialog returns how many dialogs it answered, here exactly one timeout dialog.
            Assert.Equal(1, AppHost.WithDialog(Answer("cmdTryAgain"), Sub() AppHost.Run("EditContracts")))
            ' With the failure flag now cleared, running the command again opens the contracts
            ' view.
            AppHost.Run("EditContracts")
            Assert.NotNull(Child("Contract Information"))

            For Each Name As String In {"cmdSystemCheck", "cmdExitOBTELIN"}
                Services.QBConnection.CloseConnection()
                CompanyFlag("failOpenConnection", "true")
                Dim Checks As Integer = 0
                ' Two handlers nest here. The outer answers the timeout dialog with the button,
                ' while the inner counts and closes any system check dialog opened while the
                ' command runs.
                Assert.Equal(1, AppHost.WithDialog(Answer(Name),
                    Sub() Checks = AppHost.WithDialog(Of SystemCheckDialog)(Sub(d) d.Close(), Sub() AppHost.Run("EditContracts"))))
                ' Only the System Check button opens the system check dialog; Exit opens none.
                Assert.Equal(If(Name = "cmdSystemCheck", 1, 0), Checks)
            Next
            ' Exit leaves the main window disposed or hidden and the connection service gone.
            Assert.True(AppHost.Main.IsDisposed OrElse Not AppHost.Main.Visible)
            Assert.Null(Services.QBConnection)
        Finally
            S("ConnectionTimeout") = Timeout
        End Try
    End Sub

    <Fact>
    Public Sub ProgressShowsForCommandsAndRequestsAndARequestTimesOut()
        AppHost.Start()
        Dim Bar As UltraStatusBar = All(Of UltraStatusBar)(AppHost.Main).Single
        ' ShowProgress writes Message into the Message panel and shows the Progress panel;
        ' HideProgress empties the text and hides the bar again.
        AppHost.Run("ShowProgress?Message=Working")
        Assert.Equal("Working", Bar.Panels("Message").Text)
        Assert.True(Bar.Panels("Progress").Visible)
        AppHost.Run("HideProgress")
        Assert.Equal("", Bar.Panels("Message").Text)
        Assert.False(Bar.Panels("Progress").Visible)

        Dim During As String = Nothing
        ' The handler captures the status text at the moment the request starts. This proves the
        ' request sets its own message, which is cleared again once it ends.
        AddHandler Services.QBConnection.RequestStarted, Sub() During = Bar.Panels("Message").Text
        Assert.True(New CompanyQuery().Execute)
        Assert.Equal("Reading data from QuickBooks...", During)
        Assert.Equal("", Bar.Panels("Message").Text)

        Dim Max As Integer = Services.QBConnection.MaxRequestTime
        ' The company answers 1500 ms late while a request may take only 200 ms, so Execute throws
        ' TimeoutException.
        CompanyFlag("delayMs", "1500")
        Services.QBConnection.MaxRequestTime = 200
        Try
            Assert.Throws(Of TimeoutException)(Function() New CompanyQuery().Execute)
        Finally
            Services.QBConnection.MaxRequestTime = Max
            CompanyFlag("delayMs", Nothing)
            ' Waits out the 1500 ms delay so the late request has ended before the host is
            ' stopped.
            Threading.Thread.Sleep(1500)
        End Try
    End Sub

    <Fact>
    Public Sub ExitAndClosingSaveTheModelAndTheWindowSize()
        AppHost.Start()
        ' The model file sits beside the company file with ".CostModel.xml" appended. Deleting it
        ' first proves that closing is what writes it.
        Dim Model As String = AppHost.CompanyFile & ".CostModel.xml"
        File.Delete(Model)
        AppHost.Main.Size = New Size(900, 640)
        AppHost.Main.Close()
        Assert.True(File.Exists(Model))
        Dim S As Configuration.ApplicationSettingsBase = StartTests.Settings()
        Assert.Equal(New Size(900, 640), S("WindowSize"))

        ' The saved size comes back at the next start, unless it does not fit the screen.
        Assert.Equal(New Size(900, 640), AppHost.Start().Size)
        S("WindowSize") = New Size(5000, 600)
        ' A 5000-pixel width does not fit the screen, so the saved size is not used as it is.
        Assert.NotEqual(New Size(5000, 600), AppHost.Start().Size)

        Model = AppHost.CompanyFile & ".CostModel.xml"
        ' Deleted again, so ExitApplication rather than the earlier close must be what writes it.
        File.Delete(Model)
        AppHost.Run("ExitApplication")
        Assert.True(File.Exists(Model))
        Assert.True(AppHost.Main.IsDisposed OrElse Not AppHost.Main.Visible)
    End Sub

    <Fact>
    Public Sub ReloadUIClosesTheViewsRebuildsTheToolbarAndGoesHome()
        AppHost.Start()
        AppHost.Run("GoHome")
        AppHost.Run("EditContracts")
        Dim OldHome As Form = AppHost.Main.MdiChildren.OfType(Of HomeView).Single
        ' The app: prefix sends the command to a method of the main window. ReloadUI leaves a new
        ' start page as the only child, with the toolbar built again.
        AppHost.Run("app:ReloadUI")
        Dim Home As HomeView = AppHost.Main.MdiChildren.OfType(Of HomeView).Single
        Assert.NotSame(OldHome, Home)
        Assert.Single(AppHost.Main.MdiChildren)
        Assert.Contains(All(Of ToolStrip)(AppHost.Main).SelectMany(Function(s) s.Items.Cast(Of ToolStripItem)), Function(i) i.Text = "Start Page")
    End Sub

    <Fact>
    Public Sub AlertShowsAMessageOrAResourceMessageAndImage()
        AppHost.Start()
        Dim Shown As New List(Of String)
        Dim Images As New List(Of Boolean)
        ' Every AlertDialog opened while the four commands run is read and checked for an image.
        ' It is then closed so Run can return.
        AppHost.WithDialog(Of AlertDialog)(
            Sub(d)
                Shown.Add(LicenceTests.Find(d, "Label1").Text)
                Images.Add(CType(LicenceTests.Find(d, "PictureBox1"), PictureBox).Image IsNot Nothing)
                d.Close()
            End Sub,
            Sub()
                AppHost.Run("Alert?Message=Hello there")
                AppHost.Run("Alert?MessageKey=AppRestart&Image=information_32")
                AppHost.Run("Alert?Message=Literal wins&MessageKey=AppRestart")
                AppHost.Run("Alert?MessageKey=NoSuchKey")
            End Sub)
        ' A literal Message wins over MessageKey, and an unknown key shows an empty text. Only the
        ' second alert, which names an image, is checked for one.
        Assert.Equal({"Hello there", LicenceTests.Res("AppRestart"), "Literal wins", ""}, Shown)
        Assert.True(Images(1))
    End Sub

    <Fact>
    Public Sub ClearCacheMakesTheNextReportQueryAgain()
        AppHost.Start()
        Dim Requests As Integer = 0
        AddHandler Services.QBConnection.RequestStarted, Sub() Requests += 1
        Dim Range As New DateRange(DateMacroEnum.All)
        Dim Income As String = Services.Data.AccountNameIndex.Find("Time and Materials Revenue")
        For i As Integer = 1 To 2
            Dim Q As New AccountTotalsQuery With {.DateRange = Range}
            Q.LoadData()
        Next
        ' Two loads over the same range send one request, because the second is answered from
        ' Services.Data.
        Assert.Equal(1, Requests)
        ' Services.Data indexed by range and account name returns the cached total, which is
        ' non-zero for this revenue account in the sample company.
        Dim Cached As Double = Services.Data(Range, Income)
        Assert.NotEqual(0.0, Cached)
        AppHost.Run("ClearCache")
        ' ClearCache empties the cache, so the lookup reads 0 until the next load queries again
        ' and gets the same total back.
        Assert.Equal(0.0, Services.Data(Range, Income))
        Dim Again As New AccountTotalsQuery With {.DateRange = Range}
        Again.LoadData()
        Assert.Equal(2, Requests)
        Assert.Equal(Cached, Services.Data(Range, Income))
    End Sub

    <Fact>
    Public Sub ErrorsShowInTheErrorDialog()
        AppHost.Start()
        AppHost.Run("RaiseError?Message=Something failed")
        ' Errors reach the dialog asynchronously, so the test polls for up to 5 seconds. The text
        ' starts with the message, followed by a line with the exception's own text.
        Assert.True(AppHost.WaitFor(Function() AppHost.Errors.Count = 1, 5))
        Assert.StartsWith("Something failed" & vbLf & "Test Exception", AppHost.Errors(0))

        ' Unknown commands do nothing; a method called with the wrong parameters shows its error.
        AppHost.Run("NoSuchCommand")
        AppHost.Run("app:NoSuchMethod")
        ' A predicate that is never true makes WaitFor simply wait one second. This gives any late
        ' error from the two unknown commands time to arrive before Single.
        AppHost.WaitFor(Function() False, 1)
        Assert.Single(AppHost.Errors)
        ' Called with no parameters, GetMDIChild fails, and its error is the second one shown.
        AppHost.Run("app:GetMDIChild")
        Assert.True(AppHost.WaitFor(Function() AppHost.Errors.Count = 2, 5))

        ' An exception nothing catches reaches the dialog through My.Application.
        Dim App As Object = GetType(MainForm).Assembly.GetType("CALTATEC.OBTELIN.My.MyProject").GetProperty("Application", BindingFlags.NonPublic Or BindingFlags.Static).GetValue(Nothing)
        ' The application object is not public, so it is reached by reflection. Its protected
        ' OnUnhandledException is then called with these arguments, as the runtime would call it
        ' for an exception nothing caught.
        Dim Args As New Microsoft.VisualBasic.ApplicationServices.UnhandledExceptionEventArgs(True, New InvalidOperationException("Unexpected failure"))
        App.GetType.GetMethod("OnUnhandledException", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(App, {Args})
        Assert.True(AppHost.WaitFor(Function() AppHost.Errors.Count = 3, 5))
        ' The dialog text begins with the exception message, followed by a line that again starts
        ' with it.
        Assert.StartsWith("Unexpected failure" & vbLf & "Unexpected failure", AppHost.Errors(2))
    End Sub
End Class
