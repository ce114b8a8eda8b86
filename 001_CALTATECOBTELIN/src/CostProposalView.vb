' Hosts a SpreadsheetGear workbook view showing an incurred cost proposal made by a
' CostProposalBuilder. On load the builder gets a fiscal-year date range restored from settings,
' is built, and its workbook is attached to the view; changing the fiscal year end later rebuilds
' it and saves the new range. Toolbar clicks become command strings run by CommandProcessor.
' Export, page setup and pane freezing hold the view's lock while touching the workbook.
Imports Infragistics.Win.UltraWinToolbars
Imports SpreadsheetGear
Imports SpreadsheetGear.Windows.Forms

Public Class CostProposalView
    Implements IView
    ''' <summary>
    ''' Created in the Load handler; calFYE_Validated and RefreshReport check it for Nothing, while
    ''' ToggleHighlight and GetActiveSchedule use it directly.
    ''' </summary>
    Private Builder As CostProposalBuilder
    ''' <summary>
    ''' Created on first use and then reused, keeping the same view, builder and font.
    ''' </summary>
    Private Chooser As ScheduleChooserDialog

    Private Sub CostProposalView_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        Me.Icon = My.Resources.icp_workbook
        Me.fb.Dock = DockStyle.Top
        Me.wv.Dock = DockStyle.Fill

        ' Create the report builder.
        Me.Builder = New CostProposalBuilder
        ' Restores the range that calFYE_Validated saves; the last fiscal year, computed from the
        ' company's fiscal year start, is passed alongside it.
        Me.Builder.DateRange = DateRange.FromStorageString(My.Settings.ICDateRange, _
                                                           DateUtil.LastFiscalYear(Services.Model.Company.FiscalYearStart))
        ' Showing the range's end keeps calFYE_Validated from rebuilding, since the fiscal year of
        ' this date is compared with the builder's range.
        Me.calFYE.Value = Me.Builder.DateRange.End
        Me.Builder.ProposalDate = Now
        Me.Builder.Owner = Me
        ' Build must run before the builder's Workbook is read on the next line.
        Me.Builder.Build()

        ' Connect the work book to the controls.
        Me.wv.ActiveWorkbook = Me.Builder.Workbook
    End Sub

    Public ReadOnly Property ConnectionRequired() As Boolean Implements IView.ConnectionRequired
        Get
            Return True
        End Get
    End Property

    Public Sub Display(ByVal Parms As CommandParameterCollection) Implements IView.Display

    End Sub

    Public ReadOnly Property FeatureLevel() As Integer Implements IView.FeatureLevel
        Get
            Return 20
        End Get
    End Property

    Public Sub Init(ByVal Config As System.Xml.XmlElement) Implements IView.Init
        ' Initialize the toolbars from configuration.
        Dim tb As New ToolbarBuilder
        ' Only the ui:Toolbars child of the configuration element is handed to the toolbar
        ' builder.
        tb.Config = UIConfig.SelectSingleNode(Config, "ui:Toolbars")
        tb.Manager = Me.ToolbarManager
        tb.Owner = Me
        tb.ResourceManager = My.Resources.ResourceManager
        tb.Build()
    End Sub

    Private Sub ToolbarManager_ToolClick(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinToolbars.ToolClickEventArgs) Handles ToolbarManager.ToolClick
        '' Execute the command specified by the tag on the tool.

        Dim tool As ToolBase = GetTool(e.Tool.Key)
        ' Tools without a tag, or with an empty one, are ignored.
        If Not tool Is Nothing AndAlso Not tool.Tag Is Nothing Then
            Dim cmd As String = CType(tool.Tag, String)
            If Not String.IsNullOrEmpty(cmd) Then
                ' For a state button, a tag such as "Toggle [Value]" on a checked tool becomes
                ' "Toggle True" before it runs.
                If TypeOf (e.Tool) Is StateButtonTool Then
                    ' Set value to control as appropriate.
                    cmd = cmd.Replace("[Value]", CStr(CType(e.Tool, StateButtonTool).Checked))
                End If
                CommandProcessor.Execute(cmd)
            End If
        End If

    End Sub

    Public Sub ExportToExcel()
        Dim dlg As New SaveFileDialog
        dlg.Filter = ExcelUtil.FileDialogFilter()
        dlg.FileName = "Incurred Cost Proposal.xlsx"
        If dlg.ShowDialog() = DialogResult.OK Then
            ' The lock is held for the save and released in Finally even if SaveAs throws.
            Me.wv.GetLock()
            Try
                Me.wv.ActiveWorkbook.SaveAs(dlg.FileName, ExcelUtil.FileFormatFromName(dlg.FileName))
            Finally
                Me.wv.ReleaseLock()
            End Try
        End If
    End Sub

    Public Sub FileSave()
        ExportToExcel()
    End Sub

    Public Sub PrintPreview()
        wv.PrintPreview()
    End Sub

    Public Sub Print()
        wv.Print(True)
    End Sub

    Public Sub PageSetup()
        Dim setup As IPageSetup
        Dim pageSettings As System.Drawing.Printing.PageSettings
        Dim dlg As PageSetupDialog

        Me.wv.GetLock()
        ' Only the first worksheet's page setup is read and written, whichever sheet is active.
        setup = Me.wv.ActiveWorkbook.Worksheets(0).PageSetup
        pageSettings = New System.Drawing.Printing.PageSettings
        If setup.Orientation = PageOrientation.Landscape Then
            pageSettings.Landscape = True
        Else
            pageSettings.Landscape = False
        End If
        ' Converts points to hundredths of an inch: a 54-point margin gives 54 * 100 / 72 = 75.
        pageSettings.Margins.Left = CInt(setup.LeftMargin * 100 / 72)
        pageSettings.Margins.Top = CInt(setup.TopMargin * 100 / 72)
        pageSettings.Margins.Right = CInt(setup.RightMargin * 100 / 72)
        pageSettings.Margins.Bottom = CInt(setup.BottomMargin * 100 / 72)

        dlg = New PageSetupDialog
        dlg.PageSettings = pageSettings

        ' The dialog edits pageSettings in place, so the values read back below are the user's
        ' choices; on cancel the worksheet setup is left unchanged.
        If dlg.ShowDialog() = DialogResult.OK Then
            If pageSettings.Landscape Then
                setup.Orientation = PageOrientation.Landscape
            Else
                setup.Orientation = PageOrientation.Portrait
            End If
            ' Reverses the conversion above: 75 hundredths of an inch gives 75 * 72 / 100 = 54
            ' points.
            setup.LeftMargin = pageSettings.Margins.Left * 72 / 100
            setup.TopMargin = pageSettings.Margins.Top * 72 / 100
            setup.RightMargin = pageSettings.Margins.Right * 72 / 100
            setup.BottomMargin = pageSettings.Margins.Bottom * 72 / 100
        End If

        Me.wv.ReleaseLock()

    End Sub

    Public Sub ChooseSchedules()
        If Me.Chooser Is Nothing Then
            Me.Chooser = New ScheduleChooserDialog
            Me.Chooser.View = Me
            Me.Chooser.Builder = Me.Builder
            Me.Chooser.Font = Me.Font
        End If
        ' Reloaded on every opening so the list reflects the builder's current schedules.
        Me.Chooser.LoadSchedules()
        Me.Chooser.ShowDialog(Me)
    End Sub

    Public Sub ToggleHighlight()
        ' Highlight or clear highlighting of mapped cells.
        Dim tool As StateButtonTool = GetTool("pvHighlight")
        If Not tool Is Nothing Then
            ' The tool's current checked state is taken as the wanted state.
            If tool.Checked Then
                Me.Builder.Highlight()
            Else
                Me.Builder.ClearHighlight()
            End If
        End If
    End Sub

    Private Function GetTool(ByVal Key As String) As ToolBase
        Dim index As Integer
        ' IndexOf gives -1 for an unknown key, so GetTool returns Nothing and callers skip their
        ' work.
        index = Me.ToolbarManager.Tools.IndexOf(Key)
        If index >= 0 Then
            Return Me.ToolbarManager.Tools(index)
        Else
            Return Nothing
        End If
    End Function

    Private Sub calFYE_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles calFYE.Validated
        ' Skips when the builder does not exist yet or the control holds no date.
        If Not Me.Builder Is Nothing AndAlso TypeOf (Me.calFYE.Value) Is Date Then
            ' Rebuild if the FYE changed
            Dim dr As DateRange = DateUtil.FiscalYear(CDate(calFYE.Value))
            ' Rebuilding and saving happen only when the fiscal year actually changes, so
            ' validating the same date again does nothing.
            If Not dr.Equals(Me.Builder.DateRange) Then
                Me.Builder.DateRange = dr
                Me.Builder.Rebuild()
                My.Settings.ICDateRange = dr.ToStorageString
                My.Settings.Save()
            End If
        End If
    End Sub

    Public Sub RefreshReport()
        If Not Me.Builder Is Nothing Then
            Me.Builder.Rebuild()
        End If
    End Sub

    Public Sub ToggleFreezePanes()
        ' Freeze or unfreeze panes on the active worksheet, agtoring the state
        ' of the toggle tool.
        Dim tool As StateButtonTool = GetTool("pvFreeze")

        If Not tool Is Nothing Then
            Dim s As Schedule = GetActiveSchedule()
            If Not s Is Nothing Then
                Try
                    Me.wv.GetLock()
                    If tool.Checked Then
                        s.FreezePanes()
                    Else
                        s.UnfreezePanes()
                    End If
                Catch ex As Exception

                Finally
                    ' Released in Finally so that a failed freeze or unfreeze does not leave the
                    ' view locked.
                    Me.wv.ReleaseLock()
                End Try
            End If
        End If
    End Sub

    Private Sub wv_ActiveTabChanged(ByVal sender As Object, ByVal e As SpreadsheetGear.Windows.Forms.ActiveTabChangedEventArgs) Handles wv.ActiveTabChanged
        ' Toggle freeze pane state for the active sheet.
        Dim tool As StateButtonTool = GetTool("pvFreeze")

        If Not tool Is Nothing Then
            Dim s As Schedule = GetActiveSchedule()
            If Not s Is Nothing Then
                ' Syncs the toggle with the newly active sheet so the next click flips that
                ' sheet's pane state the right way.
                If s.PanesFrozen Then
                    tool.Checked = True
                Else
                    tool.Checked = False
                End If
            End If
        End If
    End Sub

    Private Function GetActiveSchedule() As Schedule
        ' Return the schedule corresponding to the active worksheet.

        For Each s As Schedule In Me.Builder.Schedules
            ' Matches by reference to the worksheet object; sheets that belong to no schedule give
            ' Nothing, and callers then do nothing.
            If s.Worksheet Is Me.wv.ActiveSheet Then
                Return s
            End If
        Next
        Return Nothing
    End Function

End Class
