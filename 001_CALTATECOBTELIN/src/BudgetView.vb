Imports Infragistics.Win.UltraWinToolbars
Imports Infragistics.Win.UltraWinTabControl
Imports Infragistics.Win.UltraWinTabs

Partial Public Class BudgetView
    Private _BudgetFile As String
    Dim CurrentView As IBudgetSubView

    ' Public Property represents the underlying Budget itself.
    Private _Budget As Budget
    Public Property Budget() As Budget
        Get
            Return _Budget
        End Get
        Set(ByVal value As Budget)
            _Budget = value
        End Set
    End Property

    ' Setting the BudgetFile property loads the budget through the Open method of the BudgetManager class.

    ''' <summary>
    ''' Get/Set to Budget File
    ''' </summary>
    ''' <value>String value {file path/filename}</value>
    ''' <remarks></remarks>
    Public Property BudgetFile() As String
        Get
            Return _BudgetFile

        End Get
        Set(ByVal value As String)

            ' _BudgetFile must be assigned before LoadBudget, which reads it back through the
            ' property. A Nothing or empty path loads nothing and keeps any budget already held.
            _BudgetFile = value
            LoadBudget()


        End Set
    End Property

    ' The view needs to clean itself up when it is closed.
    ''' <summary>
    ''' BudgetView Form Closing Method
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub BudgetView_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Save any updates from the open views.
        Try
            ' Apply any unapplied changes and close all open tabs.
            If Budget IsNot Nothing Then
                ' Only tabs tagged "BudgetSubView" get ApplyChanges. Report tabs are left alone.
                For Each tb In tbc.Tabs
                    If tb.Key <> "start" AndAlso (tb.Tag = "BudgetSubView") Then

                        CType(tb.TabPage.Controls(0), IBudgetSubView).ApplyChanges()

                        tb.Close()
                    End If
                Next
            End If

        Catch ex As Exception
            ' If something goes wrong, display an error message and cancel the form close event.
            ' This will prevent the user from continuing to use the budget without resolving the issue.
            ExceptionManager.ShowError(ex, "Error saving the budget file")
            ' Cancelling keeps the window open, and the Return skips disposing the budget so the
            ' user can still work with it after the error.
            e.Cancel = True
            Return
        End Try

        ' Dipose of the Budget object and set it to nothing.
        Try
            ' Budget is Nothing when no file was ever loaded. The empty Catch below also covers
            ' that case.
            Budget.Dispose()
            Budget = Nothing
        Catch ex As Exception

            ' ignore any errors while disposing of the budget - we're about to shut down anyway.
        End Try


    End Sub


    ''' <summary>
    ''' Handle the form load event to display the start view for the budget.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub BudgetView_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        Me.Icon = My.Resources.budget
        ' The Start view is handed the current Budget, so BudgetFile has to be set before the form
        ' is shown. Otherwise the view gets Nothing.
        SetView("Start")

    End Sub
    Private Sub LoadBudget()
        ' Nothing or an empty path leaves Budget and the window title unchanged.
        If Not String.IsNullOrEmpty(BudgetFile) Then

            Dim Mgr As New BudgetManager
            Budget = Mgr.Open(BudgetFile)

            ' Finally, let's set the title of this window to reflect the name of the budget it is viewing.
            Me.Text = Budget.Name
        End If
    End Sub

    ''' <summary>
    ''' Command handler for the "OpenView" command.  This shows one of the secondary views under the main budget view.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Public Sub OpenView(ByVal sender As Object, ByVal e As CommandEventArgs)

        ' A missing or empty "Name" parameter makes the command do nothing.
        Dim ViewName As String = CStr(e.Command.Parameters("Name"))
        If Not String.IsNullOrEmpty(ViewName) Then
            SetView(ViewName)
        End If

    End Sub
    ''' <summary>
    ''' Command handler for the "OpenReport" command.  This shows one of the reports under the main budget view.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Public Sub OpenReport(ByVal sender As Object, ByVal e As CommandEventArgs)

        ' A missing or empty "Name" parameter makes the command do nothing.
        Dim ReportName As String = CStr(e.Command.Parameters("Name"))
        If Not String.IsNullOrEmpty(ReportName) Then
            ShowReport(ReportName)
        End If

    End Sub

    ' This method simply shows the form by its name.  It is called from the "OpenView" command handler above,
    ' and also from the "StartView" view by the buttons displayed on that view.

    ''' <summary>
    '''  This method simply shows the form by its name.  It is called from the "OpenView" command handler, and also from the "StartView" view by the buttons displayed on that view.
    ''' </summary>
    ''' <param name="ViewName"></param>
    ''' <remarks></remarks>
    Public Sub SetView(ByVal ViewName As String)


        ' Views and reports share one key space, so each name has at most one tab. Asking again
        ' selects the existing tab instead of building a second one.
        If tbc.Tabs.IndexOf(ViewName) >= 0 Then
            ' hmm, already there. 
            tbc.Visible = True
            tbc.SelectedTab = tbc.Tabs.Item(ViewName)
            Return
        End If

        Dim frm As Form = Nothing
        Dim tab As UltraTab
        ' An unrecognised name leaves frm as Nothing, and nothing is added.
        Select Case ViewName
            Case "Start"
                frm = New BudgetStartView
            Case "Accounts"
                frm = New BudgetAccountView
            Case "Settings"
                frm = New BudgetSettingsView
            Case "TaxRates"
                frm = New BudgetTaxRatesView
            Case "Personnel"
                frm = New BudgetEmployeeView
            Case "Contracts"
                frm = New BudgetContractView
            Case "Proposals"

                frm = New BudgetProposedContractView
            Case "OrgChart"

                frm = New OrgChartView

        End Select ' Each of these views implements IBudgetSubView.
        ' The first step is to set the BudgetView (this parent view) and Budget properties of the form.
        ' This enables any automatic updates of the display to happen when the form is initialized.
        If frm IsNot Nothing Then
            ' The parent and Budget must be set before InitView, which builds the display from
            ' them.
            CType(frm, IBudgetSubView).BudgetView = Me
            CType(frm, IBudgetSubView).Budget = Budget

            ' Next, we call InitView.  This method is where each subview will do anything that it needs
            ' to complete the model/view methodology that BudgetView implemente.
            CType(frm, IBudgetSubView).InitView()

            ' Now, create the Tab to hold the sub view.
            tab = tbc.Tabs.Add(ViewName)
            ' The key is what IndexOf matches on, so it must equal the name SetView is called
            ' with.
            tab.Key = ViewName
            tab.Text = frm.Text

            ' Configure the window to be docked in tab which is added.
            frm.TopLevel = False
            frm.Dock = DockStyle.Fill
            frm.FormBorderStyle = FormBorderStyle.None
            ' Tab handlers and the close loop reach the subview as Controls(0), so the form must
            ' be the first control on the page.
            tab.TabPage.Controls().Add(frm)


            ' Set tabs closing attributes when deciding to close a tab.

            If ViewName = "Start" Then tab.AllowClosing = Infragistics.Win.DefaultableBoolean.False : tab.CloseButtonVisibility = Infragistics.Win.UltraWinTabs.TabCloseButtonVisibility.Never Else tab.AllowClosing = Infragistics.Win.DefaultableBoolean.True : tab.CloseButtonVisibility = Infragistics.Win.UltraWinTabs.TabCloseButtonVisibility.WhenSelectedOrHotTracked

            ' A form with TopLevel False is not shown with its container, so Show is needed.
            frm.Show()

            ' Set the subview at the tag level of the tab.
            tab.Tag = ""
            tbc.SelectedTab = tab
            tab.Tag = "BudgetSubView"


        End If

    End Sub

    Private Sub ShowReport(ByVal ReportName As String)


        ' Report names are checked against the same keys as view names.
        If tbc.Tabs.IndexOf(ReportName) >= 0 Then
            ' hmm, already there. 
            tbc.Visible = True
            tbc.SelectedTab = tbc.Tabs.Item(ReportName)

            Return
        End If

        Dim rpt As Report = Nothing
        Select Case ReportName
            ' Each builder receives the budget when it is constructed. An unknown name leaves rpt
            ' as Nothing and no tab is created.
            Case "IndirectRates" : rpt = New BudgetRates2(Budget)
            Case "ContractCosts" : rpt = New BudgetContractCosts(Budget)
            Case "BudgetJobSummary" : rpt = New BudgetJobSummary(Budget)
            Case "BudgetJobToActual" : rpt = New BudgetJobToActual(Budget)
            Case "LaborDistribution" : rpt = New BudgetLaborDistribution(Budget)
            Case "BudgetEmployeeExpense" : rpt = New BudgetEmployeeExpense(Budget)
            Case "BudgetAccountSummary" : rpt = New BudgetAccountSummary(Budget)
            Case "BudgetAccountDetail" : rpt = New BudgetAccountDetail(Budget)
            Case "HourlyCostByJobTitle" : rpt = New HourlyCostByJobTitle(Budget)
        End Select

        If rpt IsNot Nothing Then
            ' Create the Tab to hold the new Report
            Dim Tab As UltraTab = tbc.Tabs.Add(ReportName)
            Tab.Key = ReportName
            Dim ReportView As New BudgetReportView
            ReportView.Budget = Budget
            ReportView.Name = "Budget_" + ReportName

            ' Configure the window to be docked in tab which is added.
            ReportView.TopLevel = False
            ReportView.Dock = DockStyle.Fill
            ReportView.FormBorderStyle = FormBorderStyle.None

            ' Init the view from the user interface settings.
            Dim ViewConfig As System.Xml.XmlElement = UIConfig.SelectSingleNode("/ui:UI/ui:Views/ui:View[@Name='BudgetReportView']")
            ' Without a matching UI config node, the report view keeps its defaults.
            If ViewConfig IsNot Nothing Then
                CType(ReportView, IView).Init(ViewConfig)
            End If

            ' The view is placed in the tab before BuildReport, which runs with the view already
            ' hosted.
            Tab.TabPage.Controls().Add(ReportView)

            ReportView.Builder = rpt
            ReportView.BuildReport()
            ReportView.Show()
            ' The tab text comes from the builder's ReportName, not from ReportName, the key.
            Tab.Text = rpt.ReportName

            ' Tag is blank during selection so SelectedTabChanged does not call RefreshReport on a
            ' report BuildReport has only just built. The "Report" tag is set once selection is
            ' done.
            Tab.Tag = ""
            Tab.AllowClosing = Infragistics.Win.DefaultableBoolean.True
            Tab.CloseButtonVisibility = TabCloseButtonVisibility.WhenSelectedOrHotTracked
            tbc.SelectedTab = Tab
            Tab.Tag = "Report"
        End If

    End Sub


    ' The subviews are displayed in a tab control.  
    ' The tab control is the data - define the events which 
    ' will help maintain the on screen display of information.
    Private Sub tbc_SelectedTabChanged(ByVal sender As Object, ByVal e As SelectedTabChangedEventArgs) Handles tbc.SelectedTabChanged
        ' e.Tab can be Nothing, for example when the last tab is removed.
        If e.Tab Is Nothing Then Return
        If e.Tab.TabPage.Controls.Count > 0 Then
            If e.Tab.Tag = "BudgetSubView" Then
                ' refresh the view which is moving to the front
                CType(tbc.SelectedTab.TabPage.Controls(0), IBudgetSubView).UpdateDisplay()
            ElseIf e.Tab.Tag = "Report" Then
                ' refresh the report
                CType(tbc.SelectedTab.TabPage.Controls(0), BudgetReportView).RefreshReport()
            End If
        End If

    End Sub

    Private Sub tbc_SelectedTabChanging(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinTabControl.SelectedTabChangingEventArgs) Handles tbc.SelectedTabChanging
        ' Here SelectedTab is still the outgoing tab, so its changes are applied before the
        ' switch. On the first selection there is no outgoing tab.
        If tbc.SelectedTab Is Nothing Then Return
        ' Tabs tagged "Report" or blank have nothing applied.
        If tbc.SelectedTab.Tag = "BudgetSubView" Then
            If tbc.SelectedTab.TabPage.Controls.Count > 0 Then
                ' updates any changes in the form which is moving to the background
                CType(tbc.SelectedTab.TabPage.Controls(0), IBudgetSubView).ApplyChanges()
            End If
        End If

    End Sub

    'The underlying data in this new tab should be removed whenever a tab is closed.  
    ' Otherwise, old data will persist, leading to random behavior.
    Private Sub tbc_TabClosed(ByVal sender As Object, ByVal e As TabClosedEventArgs) Handles tbc.TabClosed

        ' Removing the closed tab frees its key, so the next SetView or ShowReport builds a fresh
        ' view instead of selecting stale data.
        tbc.Tabs.Remove(e.Tab)

    End Sub

    Private Sub tbc_TabClosing(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinTabControl.TabClosingEventArgs) Handles tbc.TabClosing
        ' Any changes in the tab that is being closed must be applied before it is closed.
        If e.Tab.TabPage.Controls.Count > 0 Then


            ' Changes are applied here even when the close comes from the close button rather than
            ' from FormClosing.
            If e.Tab.Tag = "BudgetSubView" Then

                CType(e.Tab.TabPage.Controls(0), IBudgetSubView).ApplyChanges()
            End If

        End If

    End Sub

    ''' <summary>
    ''' This returns Nothing when the selected tab hosts a subview, so report-only commands do
    ''' nothing there.
    ''' </summary>
    Private Function GetReportView() As BudgetReportView

        If tbc.SelectedTab IsNot Nothing Then
            If tbc.SelectedTab.TabPage.Controls.Count > 0 Then
                Return TryCast(tbc.SelectedTab.TabPage.Controls(0), BudgetReportView)
            End If
        End If
        Return Nothing

    End Function


    ''' <summary>
    ''' Any hosted form that implements IPrintableView qualifies, whether it is a subview or a
    ''' report.
    ''' </summary>
    Private Function GetPrintableView() As IPrintableView

        If tbc.SelectedTab IsNot Nothing Then
            If tbc.SelectedTab.TabPage.Controls.Count > 0 Then
                Return TryCast(tbc.SelectedTab.TabPage.Controls(0), IPrintableView)
            End If
        End If

        Return Nothing

    End Function

    ''' <summary>
    ''' With no report tab selected this command does nothing.
    ''' </summary>
    Public Sub RefreshReport()

        ' RefreshReport command handler.  This command is handle by the view shown in the currently selected tab.
        Dim rptView = GetReportView()
        If rptView IsNot Nothing Then
            rptView.RefreshReport()
        End If
    End Sub

    Public Sub ExportToExcel()

        ' ExportToExcel command handler.  This command is handle by the view shown in the currently selected tab.
        Dim rptView = GetReportView()
        If rptView IsNot Nothing Then
            rptView.ExportToExcel()
        End If
    End Sub

    ''' <summary>
    ''' With no printable view selected this command does nothing.
    ''' </summary>
    Public Sub Print()

        ' Print command handler.  This command is handle by the view shown in the currently selected tab.
        Dim view = GetPrintableView()
        If view IsNot Nothing Then
            view.Print()
        End If
    End Sub

    Public Sub PrintPreview()

        ' Print Preview command handler.  This command is handle by the view shown in the currently selected tab.
        Dim view = GetPrintableView()
        If view IsNot Nothing Then
            view.PrintPreview()
        End If
    End Sub

    Public Sub PageSetup()


        ' PageSetup command handler.  This command is handle by the view shown in the currently selected tab.
        Dim view = GetPrintableView()
        If view IsNot Nothing Then
            view.PageSetup()
        End If
    End Sub

    ''' <summary>
    ''' The sender and arguments are passed through unchanged, so the report view reads the mode
    ''' from the command itself.
    ''' </summary>
    Public Sub SetViewMode(ByVal sender As Object, ByVal e As CommandEventArgs)
        ' SetViewMode command handler.  This command is handle by the view shown in the currently selected tab.
        Dim rptView = GetReportView()
        If rptView IsNot Nothing Then
            rptView.SetViewMode(sender, e)
        End If
    End Sub

    Public Sub ToggleFreezePanes()
        ' ToggleFreezePanes command handler.  This command is handle by the view shown in the currently selected tab.
        Dim rptView = GetReportView()
        If rptView IsNot Nothing Then
            rptView.ToggleFreezePanes()
        End If
    End Sub

End Class
