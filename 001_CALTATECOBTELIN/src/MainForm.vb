' Main MDI window that starts the application, hosts its toolbar and child windows, and reports
' connection activity. Form_Load runs the prechecks, registers services and the cost model,
' verifies the license, adds report and chart buttons to the UIConfig XML, builds the toolbar from
' that XML, then runs a startup command through CommandProcessor. Toolbar clicks become command
' strings taken from each tool's Tag. QB connection events may arrive on other threads and are
' marshalled onto the UI thread to drive the status-bar progress and the session wait panel.
' Shutdown, Restart and closing all pass through ShutdownQB, which saves the model and detaches
' the connection handlers.
Imports System.Xml
Imports Infragistics.Win
Imports Infragistics.Win.UltraWinToolbars

Public Class MainForm

    Friend WithEvents MDIManager As Infragistics.Win.UltraWinTabbedMdi.UltraTabbedMdiManager
    Friend WithEvents _MainFormAutoHideControl As Infragistics.Win.UltraWinDock.AutoHideControl
    Friend WithEvents DockManager As Infragistics.Win.UltraWinDock.UltraDockManager
    Friend WithEvents _MainFormUnpinnedTabAreaTop As Infragistics.Win.UltraWinDock.UnpinnedTabArea
    Friend WithEvents _MainFormUnpinnedTabAreaBottom As Infragistics.Win.UltraWinDock.UnpinnedTabArea
    Friend WithEvents _MainFormUnpinnedTabAreaLeft As Infragistics.Win.UltraWinDock.UnpinnedTabArea
    Friend WithEvents _MainFormUnpinnedTabAreaRight As Infragistics.Win.UltraWinDock.UnpinnedTabArea
    Friend WithEvents _MainForm_Toolbars_Dock_Area_Left As Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea
    Friend WithEvents ToolbarManager As Infragistics.Win.UltraWinToolbars.UltraToolbarsManager
    Friend WithEvents _MainForm_Toolbars_Dock_Area_Right As Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea
    Friend WithEvents _MainForm_Toolbars_Dock_Area_Top As Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea
    Friend WithEvents _MainForm_Toolbars_Dock_Area_Bottom As Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea
    Friend WithEvents StatusBar As Infragistics.Win.UltraWinStatusBar.UltraStatusBar
    Friend WithEvents pb As System.Windows.Forms.ProgressBar
    Friend WithEvents SessionWaitPanel1 As SessionWaitPanel

    ''' <summary>
    ''' Cached report range. The getter creates a ReportTaxYear range if nothing has been loaded
    ''' yet. The setter writes the storage string into My.Settings but does not save the settings
    ''' file.
    ''' </summary>
    Private _LastReportDate As DateRange
    Public Property LastReportDate() As DateRange
        Get
            If _LastReportDate Is Nothing Then _LastReportDate = New DateRange(DateMacroEnum.ReportTaxYear)
            Return _LastReportDate
        End Get
        Set(ByVal value As DateRange)
            _LastReportDate = value
            My.Settings.ReportDateRange = value.ToStorageString()
        End Set
    End Property

    ''' <summary>
    ''' Each startup step runs only while Success is still True, so the first failing check skips
    ''' everything after it and closes the form. LoadServices does not change Success.
    ''' </summary>
    Private Sub Form_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim Success As Boolean = True

        Services.Main = Me

        ' The license is verified first so the check dialog can see Services.License. End then
        ' stops the process at once, so the closing handlers and ShutdownQB never run on this
        ' path.
        If Environment.CommandLine.Contains("-syscheck") Then
            VerifyLicense()
            Dim dialog As New SystemCheckDialog
            dialog.ShowDialog()
            End
        End If

        If Success Then Success = QuickBooksPreCheck()

        If Success Then Success = SpreadsheetGearPrecheck()

        If Success Then LoadServices()

        ' The model is already loaded at this point, so a failed license check still closes the
        ' form, and Form_Closing then runs ShutdownQB.
        If Success Then Success = VerifyLicense()

        If Success Then
            ' LoadReports and LoadCharts edit the UIConfig XML, so they must run before
            ' LoadToolbar, which builds the toolbars from that XML.
            LoadSettings()

            LoadReports()
            LoadCharts()
            LoadToolbar()

            ' Showing the form and pumping messages paints the window before the startup command
            ' runs.
            Show()
            Application.DoEvents()

            ' For example, the argument "-cmd=ShowReport?Name=Sales" gives
            ' "ShowReport?Name=Sales". The last matching argument wins. A "-cmd" argument without
            ' "=" leaves GoHome.
            Dim CommandToRun As String = "GoHome"
            If Environment.CommandLine.Contains("-cmd") Then
                Dim Args() As String = Environment.GetCommandLineArgs()
                For Each Arg As String In Args
                    If Arg.StartsWith("-cmd=") Then
                        CommandToRun = Arg.Substring(5)
                    End If
                Next
            End If
            CommandProcessor.Execute(CommandToRun)

            ' CheckForUpdates returns True only when it started a check, so temp cleanup runs only
            ' on starts where no update check begins.
            If Not CheckForUpdates() Then
                CleanupTempFiles()
            End If
        Else
            Close()
        End If
    End Sub

    ''' <summary>
    ''' Registers the report service, then fills the Reports menu node with one button per report
    ''' flagged for the start page or the menu. If there are no reports, the node is removed so the
    ''' toolbar gets no empty menu.
    ''' </summary>
    Private Sub LoadReports()
        Dim ReportManager As New ReportManager()
        Services.RegisterService("ReportManager", ReportManager)

        Dim ListNode As XmlElement = UIConfig.SelectSingleNode("//ui:Menu[@id='Reports']")
        If ListNode IsNot Nothing Then
            If ReportManager.ReportList.Count = 0 Then
                ListNode.ParentNode.RemoveChild(ListNode)
                Return
            End If

            ' A button gets BeginGroup when its report's group differs from the last added
            ' button's group. Groups 0,0,1,1,2 set it on the third and fifth buttons. The first
            ' button gets it only if its group is not 0.
            Dim Group As Integer = 0
            For Each Report As ReportAttribute In ReportManager.ReportList
                If Report.ShowOnStartPage OrElse Report.ShowOnMenu Then
                    Dim BtnReport As XmlElement = UIConfig.AddElement(ListNode, "Button")
                    BtnReport.SetAttribute("FeatureLevel", Report.FeatureLevel)
                    BtnReport.SetAttribute("Caption", Report.Title)
                    BtnReport.SetAttribute("Image", Report.ImageKey)
                    ' Builds the command string that CommandProcessor runs when the button is
                    ' clicked.
                    BtnReport.SetAttribute("Command", String.Format("ShowReport?Name={0}", Report.Name))
                    If Report.Group <> Group Then BtnReport.SetAttribute("BeginGroup", "true")
                    BtnReport.SetAttribute("ShowOnStartPage", Report.ShowOnStartPage.ToString().ToLower())
                    BtnReport.SetAttribute("ShowOnMenu", Report.ShowOnMenu.ToString().ToLower())
                    Group = Report.Group
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Same pattern as LoadReports, except every chart gets a button and no start-page or menu
    ''' flags are written.
    ''' </summary>
    Private Sub LoadCharts()
        Dim ChartManager As New ChartManager()
        Services.RegisterService("ChartManager", ChartManager)

        Dim ListNode As XmlElement = UIConfig.SelectSingleNode("//ui:Menu[@id='Charts']")
        If ListNode IsNot Nothing Then
            If ChartManager.ChartList.Count = 0 Then
                ListNode.ParentNode.RemoveChild(ListNode)
                Return
            End If

            Dim Group As Integer = 0
            For Each Chart As ChartAttribute In ChartManager.ChartList
                Dim btnChart As XmlElement = UIConfig.AddElement(ListNode, "Button")
                btnChart.SetAttribute("FeatureLevel", Chart.FeatureLevel)
                btnChart.SetAttribute("Caption", Chart.Title)
                btnChart.SetAttribute("Image", Chart.ImageKey)
                btnChart.SetAttribute("Command", String.Format("ShowChart?Name={0}", Chart.Name))
                If Chart.Group <> Group Then btnChart.SetAttribute("BeginGroup", "true")
                Group = Chart.Group
            Next
        End If
    End Sub

    ''' <summary>
    ''' Settings are migrated first so the values read below come from the upgraded store.
    ''' LoadServices runs earlier, so a ReportDateRange it cleared reaches FromStorageString as an
    ''' empty string, alongside a LastTaxYear range.
    ''' </summary>
    Private Sub LoadSettings()
        MigrateUserSettings()

        If My.Settings.DollarSign Then
            FormatStrings.Currency = FormatStrings.DollarCurrency
        Else
            FormatStrings.Currency = FormatStrings.NumericCurrency
        End If

        ' Load the last report date from settings
        _LastReportDate = DateRange.FromStorageString(My.Settings.ReportDateRange, New DateRange(DateMacroEnum.LastTaxYear))

        Try
            ' The saved size is applied only when both sides are positive and strictly smaller
            ' than the current screen. On a 1920x1080 screen, a saved 1920x1000 is rejected
            ' because the width is not less. Any exception leaves the designer size.
            Dim s As Screen = Screen.FromControl(Me)
            If s IsNot Nothing Then
                Dim sr As Rectangle = s.Bounds

                Dim windSize As Size = My.Settings.WindowSize
                ' Comparing a Size with Nothing compares it with the empty 0x0 size.
                If Not windSize = Nothing Then
                    If windSize.Width > 0 AndAlso windSize.Height > 0 AndAlso windSize.Width < sr.Width AndAlso windSize.Height < sr.Height Then
                        Me.Size = windSize
                    End If
                End If
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' While FirstRun is True, Upgrade pulls values from a previous version's settings. The flag is
    ''' then cleared and saved, so later starts skip this. Errors are ignored so startup continues.
    ''' </summary>
    Private Sub MigrateUserSettings()
        Try
            If My.Settings.FirstRun Then
                My.Settings.Upgrade()
                My.Settings.FirstRun = False
                My.Settings.Save()
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Builds the connection from user settings and registers it under "QB". The three handlers
    ''' attached here are removed in ShutdownQB.
    ''' </summary>
    Private Sub LoadServices()
        Dim QBConnection As New QBConnection()
        QBConnection.AutoLogin = My.Settings.AutoLogin
        QBConnection.AutoLoginCompany = My.Settings.QBCompany
        QBConnection.MaxRequestTime = My.Settings.MaxRequestTime
        ServiceManager.RegisterService("QB", QBConnection)

        AddHandler Services.QBConnection.WaitingForSession, AddressOf OnSessionWait
        AddHandler Services.QBConnection.RequestStarted, AddressOf OnRequestStarted
        AddHandler Services.QBConnection.RequestFinished, AddressOf OnRequestFinished

        Services.Data = New DataCache
        Services.Model = New CostModel
        Services.Model.Load()

        ' Stored job selections are restored only when no company was recorded or the same company
        ' is loaded. For a different company, the per-company selections and date ranges are
        ' cleared. The current name is then stored for the next start.
        If My.Settings.CompanyName = "" OrElse My.Settings.CompanyName = Services.Model.Company.Name Then
            Services.Model.LoadPreviousSelectedJobs(My.Settings.SelectedJobs)
        Else
            My.Settings.SelectedJobs = ""
            My.Settings.ReportDateRange = ""
            My.Settings.ICDateRange = ""
        End If
        My.Settings.CompanyName = Services.Model.Company.Name

        If String.IsNullOrEmpty(Services.Model.Company.Name) Then
            Me.Text = "OBTELIN"
        Else
            Me.Text = String.Format("OBTELIN - {0}", Services.Model.Company.Name)
        End If
    End Sub


    ''' <summary>
    ''' Rebuilds the toolbars from the Toolbars node of UIConfig. Used at startup and by ReloadUI.
    ''' </summary>
    Private Sub LoadToolbar()
        Dim Builder As New ToolbarBuilder()
        Builder.Owner = Me
        Builder.Manager = Me.ToolbarManager
        Builder.Config = UIConfig.SelectSingleNode("/ui:UI/ui:Toolbars")
        Builder.ResourceManager = My.Resources.ResourceManager
        Builder.Build()
    End Sub

    Private Sub LoadToolWindows()
        Dim Builder As New ToolWindowBuilder(Me.DockManager)
        Builder.Build()
    End Sub

    ''' <summary>
    ''' Closes every MDI child and rebuilds the toolbar inside a suspended layout, then returns to
    ''' the home view.
    ''' </summary>
    Public Sub ReloadUI()
        Me.SuspendLayout()

        For Each Child As Form In Me.MdiChildren
            Child.Close()
        Next

        LoadToolbar()

        Me.ResumeLayout()

        CommandProcessor.Execute("GoHome")
    End Sub

    ''' <summary>
    ''' The model is saved while the connection still exists, and save errors are swallowed so
    ''' shutdown continues. Handlers are removed before Shutdown so no late events reach the form.
    ''' Clearing the reference makes a second call, for example the FormClosing raised after
    ''' Shutdown's Application.Exit, skip the connection part, though the model save runs on each
    ''' call.
    ''' </summary>
    Private Sub ShutdownQB()
        If Services.Model IsNot Nothing Then
            Try
                Services.Model.Save()
            Catch

            End Try
        End If

        If Services.QBConnection IsNot Nothing Then
            RemoveHandler Services.QBConnection.WaitingForSession, AddressOf OnSessionWait
            RemoveHandler Services.QBConnection.RequestStarted, AddressOf OnRequestStarted
            RemoveHandler Services.QBConnection.RequestFinished, AddressOf OnRequestFinished
            Services.QBConnection.Shutdown()
            Services.QBConnection = Nothing
        End If


    End Sub

    ''' <summary>
    ''' The size is stored only in the Normal state, so maximized or minimized bounds never replace
    ''' the restored size that LoadSettings reads.
    ''' </summary>
    Private Sub Form_Closing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ShutdownQB()

        Try
            If Me.WindowState = FormWindowState.Normal Then
                My.Settings.WindowSize = Me.Size
            End If
        Catch ex As Exception
        End Try
    End Sub

    Public Sub Shutdown()
        ShutdownQB()
        Application.Exit()
    End Sub

    ''' <summary>
    ''' With no start info, the application restarts itself. Otherwise the given process is launched
    ''' and this one exits.
    ''' </summary>
    Public Sub Restart(Optional ByVal si As ProcessStartInfo = Nothing)
        ShutdownQB()
        If si Is Nothing Then
            Application.Restart()
        Else
            Process.Start(si)
            Application.Exit()
        End If
    End Sub

    Private Sub ToolbarManager_ToolClick(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinToolbars.ToolClickEventArgs) Handles ToolbarManager.ToolClick
        ' The tool is looked up in the manager's collection by key, and its Tag holds the command
        ' string.
        Dim Tool As ToolBase = ToolbarManager.Tools(e.Tool.Key)
        Dim Command As String = GetToolCommand(Tool)
        If Not String.IsNullOrEmpty(Command) Then
            CommandProcessor.Execute(Command)
        End If
    End Sub

    ''' <summary>
    ''' Placeholders in the Tag are filled from the tool's current state. A Tag
    ''' "Filter?Id=[Value]&amp;Name=[Text]" on a combo whose selected item has DataValue "7" and
    ''' DisplayText "Jobs" gives "Filter?Id=7&amp;Name=Jobs". With no valid selection, or any other
    ''' tool type, both placeholders become empty strings.
    ''' </summary>
    Private Function GetToolCommand(ByVal Tool As ToolBase) As String
        If Tool.Tag Is Nothing OrElse String.IsNullOrEmpty(Tool.Tag) Then Return String.Empty

        Dim Command As String = Tool.Tag
        ' A Tag with neither placeholder is returned unchanged.
        If Not Command.IndexOf("[Value]") >= 0 AndAlso Not Command.IndexOf("[Text]") >= 0 Then Return Command

        Dim Value As String = ""
        Dim Text As String = ""
        If TypeOf Tool Is ComboBoxTool Then
            Dim cbTool As ComboBoxTool = CType(Tool, ComboBoxTool)
            Dim Index As Integer = cbTool.SelectedIndex
            Dim Items As ValueList = cbTool.ValueList
            If Index >= 0 AndAlso Index < Items.ValueListItems.Count Then
                Value = CType(Items.ValueListItems(Index).DataValue, String)
                Text = Items.ValueListItems(Index).DisplayText
            End If
        ElseIf TypeOf Tool Is TextBoxTool Then
            Dim tbTool As TextBoxTool = CType(Tool, TextBoxTool)
            Value = tbTool.Text
            Text = Value
        End If

        Return Command.Replace("[Value]", Value).Replace("[Text]", Text)
    End Function

    Public Sub FileSave()
        Services.Model.Save()
    End Sub

    ''' <summary>
    ''' Case-insensitive match on the form name. Returns the first match, or Nothing.
    ''' </summary>
    Public Function GetMDIChild(ByVal Name As String) As Form
        For Each Child As Form In Me.MdiChildren
            If String.Compare(Child.Name, Name, True) = 0 Then
                Return Child
            End If
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' DoEvents lets the status bar repaint before long synchronous work on the UI thread.
    ''' HideProgress reverses each change.
    ''' </summary>
    Public Sub ShowProgress(ByVal Message As String)
        pb.Style = ProgressBarStyle.Marquee
        StatusBar.Panels("Message").Text = Message
        StatusBar.Panels("Progress").Visible = True
        Application.DoEvents()
    End Sub

    Public Sub HideProgress()
        pb.Style = ProgressBarStyle.Blocks
        StatusBar.Panels("Message").Text = ""
        StatusBar.Panels("Progress").Visible = False
        Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Checks at most once per day: Days is at least 1 only after 24 hours have passed. The
    ''' timestamp is saved before the check starts, so a failed check is not retried until the next
    ''' day. The progress shown here is hidden by HandleUpdateStatusChange.
    ''' </summary>
    Private Function CheckForUpdates() As Boolean
        If My.Settings.AutoUpdateCheck Then
            If Now.Subtract(My.Settings.LastUpdateCheck).Days >= 1 Then
                My.Settings.LastUpdateCheck = Now
                My.Settings.Save()

                ShowProgress("Checking for updates...")
                Dim Updater As New Updater
                AddHandler Updater.StatusChange, AddressOf HandleUpdateStatusChange
                Updater.StartCheckForUpdates()
                Return True
            End If
        End If
        Return False
    End Function

    Private Delegate Sub BasicDelegate()
    Private Delegate Sub PromptToApplyUpdatesDelegate(ByVal Updater As Updater)

    ''' <summary>
    ''' The updater can raise this off the UI thread, so UI work goes through Invoke. Any status
    ''' other than CheckingForUpdates hides the progress, and only ReadyToDownload leads to the
    ''' update prompt.
    ''' </summary>
    Private Sub HandleUpdateStatusChange(ByVal sender As Object, ByVal e As EventArgs)
        Dim Updater As Updater = CType(sender, Updater)
        If Updater.Status <> Updater.StatusEnum.CheckingForUpdates Then
            If Me.InvokeRequired Then
                Me.Invoke(New BasicDelegate(AddressOf HideProgress))
            Else
                HideProgress()
            End If
            If Updater.Status = Updater.StatusEnum.ReadyToDownload Then
                If Me.InvokeRequired Then
                    Me.Invoke(New PromptToApplyUpdatesDelegate(AddressOf PromptToApplyUpdates), Updater)
                Else
                    PromptToApplyUpdates(Updater)
                End If
            End If
        End If
    End Sub

    Private Sub PromptToApplyUpdates(ByVal Updater As Updater)
        Dim mu As New ManualUpdate()
        mu.Updater = Updater
        mu.Execute()
    End Sub

    ''' <summary>
    ''' OK stores the license and may show an expiry warning. LicenseCheckFailed shows the server
    ''' message and stops startup. Any other status opens the activation wizard, and only an OK
    ''' result lets startup continue.
    ''' </summary>
    Private Function VerifyLicense() As Boolean
        Dim lm As New LicenseManager()
        Dim result As LicenseManager.StatusEnum = lm.Load()
        If result = LicenseManager.StatusEnum.OK Then
            Services.License = lm.License
            ProcessLicenseWarning()
            Return True
        ElseIf result = LicenseManager.StatusEnum.LicenseCheckFailed Then
            ExceptionManager.ShowError(lm.ResponseMessage)
            Return False
        Else
            Dim dlg As New ActivationWizard
            Dim dlgResult As DialogResult = dlg.ShowDialog()
            If dlgResult = Windows.Forms.DialogResult.OK Then
                Return True
            Else
                Return False
            End If
        End If
    End Function

    ''' <summary>
    ''' Applies only to licenses with MaxDays above 0 and at most 30 days left. Trials warn when 5
    ''' or fewer days remain and DaysSinceWarning is at least 1. Other licenses warn when
    ''' DaysSinceWarning is at least 5, or at least 1 once 5 days or fewer remain. For example, a
    ''' full license with 20 days left and DaysSinceWarning 3 shows nothing, while a trial with 10
    ''' days left never warns.
    ''' </summary>
    Private Sub ProcessLicenseWarning()
        Dim lic As License = Services.License
        If lic.MaxDays > 0 AndAlso lic.DaysLeft <= 30 Then
            Dim DaysSinceWarning As Integer = DateTime.Today.Subtract(My.Settings.LastLicenseWarning).Days
            Dim ShowWarning As Boolean = False
            If lic.DaysLeft <= 5 AndAlso DaysSinceWarning >= 1 Then
                ShowWarning = True
            End If
            If Not lic.IsTrial AndAlso lic.DaysLeft <= 30 AndAlso DaysSinceWarning >= 5 Then
                ShowWarning = True
            End If

            If ShowWarning Then
                My.Settings.LastLicenseWarning = DateTime.Now
                My.Settings.Save()

                Dim cmd As New AlertCommand()
                If lic.IsTrial Then
                    cmd.Message = String.Format(My.Resources.ActivationTrialWarning, lic.DaysLeft)
                Else
                    cmd.Message = String.Format(My.Resources.ActivationLicenseWarning, lic.DaysLeft)
                End If

                cmd.Execute()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Creating the QBXMLRP2 request processor proves the COM component can be instantiated. An
    ''' exception shows the minimum-version error and stops startup.
    ''' </summary>
    Private Function QuickBooksPreCheck() As Boolean
        Try
            Dim QBReq As New Interop.QBXMLRP2.RequestProcessor2Class
            If QBReq Is Nothing Then
                ExceptionManager.ShowError(String.Format(My.Resources.QBCheckError, My.Resources.MinQBVersion))
                Return False
            Else
                Return True
            End If
        Catch ex As Exception
            ExceptionManager.ShowError(ex, String.Format(My.Resources.QBCheckError, My.Resources.MinQBVersion))
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Constructing a WorkbookView shows whether the spreadsheet control can be created. If it
    ''' cannot, a message is shown, but True is returned either way, so startup continues.
    ''' </summary>
    Private Function SpreadsheetGearPrecheck() As Boolean
        Try
            Dim wbv As New SpreadsheetGear.Windows.Forms.WorkbookView()
            Return True
        Catch ex As Exception
            ExceptionManager.ShowError("OBTELIN now requires the .Net Framework version 2.0 SP1 or higher.  Please check Windows Update or the Microsoft Download Center to get the latest version of the Microsoft .Net Framework.")
            Return True
        End Try
    End Function

    ''' <summary>
    ''' Routes the waiting flag to HandleWaiting or HandleWaitingFinished on the UI thread.
    ''' </summary>
    Public Sub OnSessionWait(ByVal Waiting As Boolean)
        If Waiting Then
            If Me.InvokeRequired Then
                Me.Invoke(New BasicDelegate(AddressOf HandleWaiting))
            Else
                HandleWaiting()
            End If
        Else
            If Me.InvokeRequired Then
                Me.Invoke(New BasicDelegate(AddressOf HandleWaitingFinished))
            Else
                HandleWaitingFinished()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Nothing here is Date.MinValue. The real start time is set when the wait panel first appears.
    ''' </summary>
    Private StartWait As Date = Nothing
    ''' <summary>
    ''' The first call, while the panel is hidden, records the start, closes all child windows, and
    ''' centres and shows the panel. Later calls compare elapsed seconds against ConnectionTimeout,
    ''' where 0 disables the check. With a 60-second timeout, a call 65 seconds after the start
    ''' hides the panel and shows the timeout dialog.
    ''' </summary>
    Public Sub HandleWaiting()
        If SessionWaitPanel1.Visible Then
            If My.Settings.ConnectionTimeout > 0 Then
                If Now.Subtract(StartWait).TotalSeconds >= My.Settings.ConnectionTimeout Then
                    SessionWaitPanel1.Visible = False
                    Application.DoEvents()

                    Select Case ConnectionTimeoutDialog.ShowDialog(Me)
                        Case Windows.Forms.DialogResult.Cancel
                            'Already cancelled in HandleWaitingFinished
                            Return
                        Case Windows.Forms.DialogResult.Retry
                            ' Retry asks the connection to wait again, which leads back here
                            ' through OnSessionWait.
                            Services.QBConnection.WaitForSession()
                        Case Windows.Forms.DialogResult.Abort
                            CommandProcessor.Execute("ExitApplication")
                        Case Windows.Forms.DialogResult.OK
                            CommandProcessor.Execute("SystemCheck")
                    End Select
                    Return
                End If
            End If
        Else
            'Only close charts on start of wait
            StartWait = Now

            For Each Child As Form In Me.MdiChildren
                Child.Close()
            Next

            ' Centred only when the form is larger than the panel. An 800-wide form and a 300-wide
            ' panel give Left = 400 - 150 = 250.
            If Me.Width > SessionWaitPanel1.Width Then
                SessionWaitPanel1.Left = Me.Width / 2 - SessionWaitPanel1.Width / 2
            End If
            If Me.Height > SessionWaitPanel1.Height Then
                SessionWaitPanel1.Top = Me.Height / 2 - SessionWaitPanel1.Height / 2
            End If
            SessionWaitPanel1.Visible = True
            Application.DoEvents()
        End If
    End Sub

    ''' <summary>
    ''' Resets the timer so the next wait starts a fresh timeout.
    ''' </summary>
    Public Sub HandleWaitingFinished()
        StartWait = Nothing
        SessionWaitPanel1.Visible = False
    End Sub

    ''' <summary>
    ''' Connection events may be raised on another thread, so the status-bar update is marshalled
    ''' with Invoke.
    ''' </summary>
    Public Sub OnRequestStarted(ByVal sender As Object, ByVal e As EventArgs)
        If Me.InvokeRequired Then
            Me.Invoke(New BasicDelegate(AddressOf HandleRequestStarted))
        Else
            HandleRequestStarted()
        End If
    End Sub

    Public Sub HandleRequestStarted()
        ShowProgress("Reading data from QuickBooks...")
    End Sub

    Public Sub OnRequestFinished(ByVal sender As Object, ByVal e As EventArgs)
        If Me.InvokeRequired Then
            Me.Invoke(New BasicDelegate(AddressOf HandleRequestFinished))
        Else
            HandleRequestFinished()
        End If
    End Sub

    Public Sub HandleRequestFinished()
        HideProgress()
    End Sub

    ''' <summary>
    ''' Cancels the pending open on the connection and hides the wait panel.
    ''' </summary>
    Private Sub SessionWaitPanel1_CancelClicked(ByVal sender As Object, ByVal e As System.EventArgs) Handles SessionWaitPanel1.CancelClicked
        Services.QBConnection.CancelOpen()
        HandleWaitingFinished()
    End Sub

    ''' <summary>
    ''' Re-centres the wait panel while it is shown, using the same rule as HandleWaiting. Skipped
    ''' when the form is minimized.
    ''' </summary>
    Private Sub MainForm_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        If Me.WindowState <> FormWindowState.Minimized Then
            If SessionWaitPanel1.Visible Then
                If Me.Width > SessionWaitPanel1.Width Then
                    SessionWaitPanel1.Left = Me.Width / 2 - SessionWaitPanel1.Width / 2
                End If
                If Me.Height > SessionWaitPanel1.Height Then
                    SessionWaitPanel1.Top = Me.Height / 2 - SessionWaitPanel1.Height / 2
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Runs only on starts where no update check began; see Form_Load.
    ''' </summary>
    Private Sub CleanupTempFiles()
        Dim ufc As New UpdateFolderCleaner()
        ufc.Start(10000)
    End Sub


End Class
