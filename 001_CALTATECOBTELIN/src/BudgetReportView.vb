' Shows a spreadsheet produced by a Report builder and lets the user steer that builder from
' toolbar popups and commands. Assigning Builder links the builder back to this view, loads its
' parameters and syncs the toolbar; BuildReport then runs the build and shows the resulting
' workbook in wv. Each picker is refilled from the builder just before it drops down, and its
' choice is pushed back into the builder when it closes. Report and Worksheet view modes differ in
' gridlines, headings, tabs and formula bar, and the current mode is read back from the active
' sheet's gridlines. Workbook changes are made between wv.GetLock and wv.ReleaseLock.
Option Explicit On

Imports Infragistics.Win.UltraWinToolbars
Imports Infragistics.Win.UltraWinSchedule
Imports SpreadsheetGear

Public Class BudgetReportView
    Implements IView, IReportView, IBudgetSubView

    ''' <summary>
    ''' Report or Worksheet; written by UpdateViewMode and recomputed by UpdateToolbar from the
    ''' active sheet's gridlines, and ExportToExcel reads it to decide whether to switch modes
    ''' around a save.
    ''' </summary>
    Private _ViewMode As ViewModeEnum
    Private _Builder As Report
    Private _Budget As Budget
    Private _BudgetView As BudgetView

    ''' <summary>
    ''' The setter assigns ReportView before InitParameters, so the builder can already reach this
    ''' view while it initializes. UpdateToolbar runs last because it reads the builder's Supports
    ''' flags and selections. Assigning Nothing only clears the field and leaves caption, icon and
    ''' toolbar as they were.
    ''' </summary>
    Public Property Builder() As Report Implements IReportView.Builder
        Get
            Return _Builder
        End Get
        Set(ByVal value As Report)
            _Builder = value
            If _Builder IsNot Nothing Then
                _Builder.ReportView = Me
                _Builder.InitParameters()
                Me.Text = _Builder.Title
                Me.Icon = _Builder.Icon
                UpdateToolbar()
            End If
        End Set
    End Property

    ''' <summary>
    ''' In WinForms, docking is resolved from back to front, so bringing the fill-docked workbook
    ''' view to the front lets it take only the space left over by the other docked controls.
    ''' </summary>
    Private Sub BudgetReportView_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        wv.Dock = DockStyle.Fill
        wv.BringToFront()
    End Sub

    ''' <summary>
    ''' The displayed workbook is replaced only when Build reports success, so a failed build leaves
    ''' the previous sheet on screen. The toolbar is refreshed in both cases.
    ''' </summary>
    Public Sub BuildReport() Implements IReportView.BuildReport
        If (_Builder IsNot Nothing) Then
            If (_Builder.Build()) Then
                wv.ActiveWorkbook = _Builder.Workbook
            End If

            UpdateToolbar()
        End If
    End Sub

    Public Sub Display(ByVal Parms As CommandParameterCollection) Implements IView.Display

    End Sub

    ''' <summary>
    ''' Builds the tools from the ui:Toolbars element. GetTool later finds them by key (brvJobList,
    ''' brvDateRange and so on), and a key missing from this config simply makes the related code
    ''' skip that tool.
    ''' </summary>
    Public Sub Init(ByVal Config As System.Xml.XmlElement) Implements IView.Init
        Dim tb As ToolbarBuilder

        tb = New ToolbarBuilder
        tb.Config = UIConfig.SelectSingleNode(Config, "ui:Toolbars")
        tb.Manager = ToolbarManager
        tb.Owner = Me
        tb.ResourceManager = My.Resources.ResourceManager
        tb.Build()
    End Sub

    '
    ' Occurs when the popup window for job-list picker is closed.
    ' Close the drop-down selector.
    '
    Private Sub tbJobList_CloseUp(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbJobList.CloseUp
        ' This handler only closes the popup. The chosen jobs are copied into the builder by
        ' ToolbarManager_AfterToolCloseup.
        Dim Tool As PopupControlContainerTool = CType(GetTool("brvJobList"), PopupControlContainerTool)

        If (Tool IsNot Nothing) Then
            Tool.ClosePopup()
        End If
    End Sub

    '
    ' Occurs when the popup window for job-choice picker is closed.
    ' Close the drop-down selector.
    '
    Private Sub tbJobChoice_CloseUp(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbJobChoice.CloseUp
        Dim Tool As PopupControlContainerTool = CType(GetTool("brvJobChoice"), PopupControlContainerTool)

        If (Tool IsNot Nothing) Then
            Tool.ClosePopup()
        End If

        If (_Builder IsNot Nothing) Then
            ' The single-job choice is copied to the builder as is, even when nothing is selected.
            _Builder.SelectedJob = tbJobChoice.SelectedJob
        End If
    End Sub

    '
    ' Occurs when the popup window for account-choice picker is closed.
    ' Close the drop-down selector.
    '
    Private Sub tbAccountChoice_CloseUp(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbAccountChoice.CloseUp
        Dim Tool As PopupControlContainerTool = CType(GetTool("brvAccountChoice"), PopupControlContainerTool)

        If (Tool IsNot Nothing) Then
            Tool.ClosePopup()

            If (tbAccountChoice.SelectedAccount Is Nothing) Then
                Tool.SharedProps.Caption = "Account"
            Else
                ' In toolbar captions a single & marks the access key, so each & is doubled to
                ' display it literally: a short name "R&D" becomes "R&&D" and shows as "R&D".
                Tool.SharedProps.Caption = "Account: " & tbAccountChoice.SelectedAccount.ShortName.Replace("&", "&&")
            End If
        End If

        If (_Builder IsNot Nothing) Then
            _Builder.SelectedAccount = tbAccountChoice.SelectedAccount
        End If
    End Sub

    ''' <summary>
    ''' The job list is the only multi-select picker, and its selection also goes into Budget.Model.
    ''' That requires Budget to be assigned whenever a builder is present.
    ''' </summary>
    Private Sub ToolbarManager_AfterToolCloseup(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinToolbars.ToolDropdownEventArgs) Handles ToolbarManager.AfterToolCloseup
        '
        ' Update the selected jobs from the popup tool.
        '
        If (e.Tool.Key = "brvJobList") Then
            If (_Builder IsNot Nothing) Then
                _Builder.SelectedJobs = tbJobList.SelectedJobs
                Budget.Model.SelectedJobs = tbJobList.SelectedJobs
            End If
        End If
    End Sub

    ''' <summary>
    ''' Each picker is reloaded from the builder's current selection before it opens, so changes
    ''' made elsewhere show up. If the builder's selection is Nothing, the picker is not reloaded
    ''' and keeps its last state.
    ''' </summary>
    Private Sub ToolbarManager_BeforeToolDropdown(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinToolbars.BeforeToolDropdownEventArgs) Handles ToolbarManager.BeforeToolDropdown
        '
        ' Update the job-list picker to match builder's selected jobs.
        '
        If (e.Tool.Key = "brvJobList") Then
            If (_Builder IsNot Nothing) Then
                If (_Builder.SelectedJobs IsNot Nothing) Then
                    tbJobList.SelectedJobs = _Builder.SelectedJobs
                    tbJobList.LoadJobs()
                End If
            End If

        ElseIf (e.Tool.Key = "brvJobChoice") Then
            If (_Builder IsNot Nothing) Then
                If (_Builder.SelectedJob IsNot Nothing) Then
                    tbJobChoice.SelectedJob = _Builder.SelectedJob
                    tbJobChoice.LoadJobs()
                End If
            End If

        ElseIf (e.Tool.Key = "brvAccountChoice") Then
            If (_Builder IsNot Nothing) Then
                If (_Builder.SelectedAccount IsNot Nothing) Then
                    tbAccountChoice.SelectedAccount = _Builder.SelectedAccount
                    tbAccountChoice.LoadAccounts()
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Wired to CloseClicked, not CloseUp. The caption gets the range's MacroDescription, so the
    ''' chosen range stays visible while the popup is closed.
    ''' </summary>
    Private Sub tbDateRange_Closeup(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbDateRange.CloseClicked
        Dim Tool As PopupControlContainerTool = CType(GetTool("brvDateRange"), PopupControlContainerTool)

        If (Tool IsNot Nothing) Then
            Tool.ClosePopup()
            Tool.SharedProps.Caption = "Dates: " & tbDateRange.DateRange.MacroDescription
        End If

        If (_Builder IsNot Nothing) Then
            _Builder.DateRange = tbDateRange.DateRange
        End If
    End Sub

    ''' <summary>
    ''' A tool's Tag holds the command macro it runs. For a state button, every "[Value]" is
    ''' replaced by the button's new Checked state as text, so "Cmd Value=[Value]" becomes "Cmd
    ''' Value=True". Tools with no Tag or an empty one do nothing.
    ''' </summary>
    Private Sub ToolbarManager_ToolClick(ByVal sender As Object, ByVal e As ToolClickEventArgs) Handles ToolbarManager.ToolClick
        Dim Tool As ToolBase = GetTool(e.Tool.Key)
        Dim Macro As String

        If (Tool IsNot Nothing) Then
            If (Tool.Tag IsNot Nothing) Then
                Macro = CType(Tool.Tag, String)
                If Not String.IsNullOrEmpty(Macro) Then
                    If (TypeOf (e.Tool) Is StateButtonTool) Then
                        Macro = Macro.Replace("[Value]", CStr(DirectCast(e.Tool, StateButtonTool).Checked))
                    End If
                    CommandProcessor.Execute(Macro)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Shows each optional tool only when the builder supports that feature, and points the picker
    ''' controls at the builder's Model and selections. Tools not found by GetTool are skipped.
    ''' </summary>
    Private Sub UpdateToolbar()
        If (_Builder IsNot Nothing) Then
            Dim Tool As ToolBase = Nothing

            Tool = GetTool("brvJobList")
            If (Tool IsNot Nothing) Then
                If (_Builder.SupportsMultipleJobs) Then
                    Tool.SharedProps.Visible = True
                    tbJobList.Model = _Builder.Model
                    tbJobList.SelectedJobs = _Builder.SelectedJobs
                Else
                    Tool.SharedProps.Visible = False
                End If
            End If

            Tool = GetTool("brvJobChoice")
            If (Tool IsNot Nothing) Then
                If (_Builder.SupportsSingleJob) Then
                    tbJobChoice.Model = _Builder.Model
                    Tool.SharedProps.Visible = True
                    ' The single-job picker starts on the first of the builder's selected jobs.
                    ' This reads SelectedJobs.Count, so SelectedJobs must not be Nothing here.
                    If (_Builder.SelectedJobs.Count > 0) Then
                        tbJobChoice.SelectedJob = _Builder.SelectedJobs(0)
                    End If
                Else
                    Tool.SharedProps.Visible = False
                End If
            End If

            Tool = GetTool("brvAccountChoice")
            If (Tool IsNot Nothing) Then
                If (_Builder.SupportsSingleAccount) Then
                    tbAccountChoice.Model = _Builder.Model
                    Tool.SharedProps.Visible = True
                    ' Same idea for accounts: the first selected account is used and the caption
                    ' shows its short name. With no accounts selected, the caption is plain
                    ' "Account".
                    If (_Builder.SelectedAccounts.Count > 0) Then
                        tbAccountChoice.SelectedAccount = _Builder.SelectedAccounts(0)
                        Tool.SharedProps.Caption = "Account: " & tbAccountChoice.SelectedAccount.ShortName.Replace("&", "&&")
                    Else
                        Tool.SharedProps.Caption = "Account"
                    End If
                Else
                    Tool.SharedProps.Visible = False
                End If
            End If

            Tool = GetTool("brvEndDate")
            If (Tool IsNot Nothing) Then
                If (_Builder.SupportsEndDate) Then
                    Tool.SharedProps.Visible = True
                    tbEndDate.Value = _Builder.EndDate
                Else
                    Tool.SharedProps.Visible = False
                End If
            End If

            Tool = GetTool("brvDateRange")
            If (Tool IsNot Nothing) Then
                If (_Builder.SupportsDateRange) Then
                    Tool.SharedProps.Visible = True
                    tbDateRange.DateRange = _Builder.DateRange
                    Tool.SharedProps.Caption = "Dates: " & tbDateRange.DateRange.MacroDescription
                Else
                    Tool.SharedProps.Visible = False
                End If
            End If

            ' UpdateViewMode turns gridlines on only in Worksheet mode, so gridlines on the active
            ' sheet are taken to mean Worksheet mode.
            If (wv.ActiveWorksheet.WindowInfo.DisplayGridlines) Then
                _ViewMode = ViewModeEnum.Worksheet
            Else
                _ViewMode = ViewModeEnum.Report
            End If
        End If
    End Sub

    ''' <summary>
    ''' Returns Nothing for a key the toolbar does not hold instead of throwing. Every caller checks
    ''' for that.
    ''' </summary>
    Private Function GetTool(ByVal Key As String) As ToolBase
        Dim Index As Integer
        Index = ToolbarManager.Tools.IndexOf(Key)
        If (Index >= 0) Then
            Return ToolbarManager.Tools(Index)
        Else
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' Unlike BuildReport, this does not reassign wv.ActiveWorkbook and does not refresh the
    ''' toolbar.
    ''' </summary>
    Public Sub RefreshReport() Implements IReportView.RefreshReport
        If (_Builder IsNot Nothing) Then
            _Builder.ReBuild()

        End If
    End Sub

    ''' <summary>
    ''' The builder proposes the file name. After the dialog, the sheet is switched to Worksheet
    ''' mode for the save and then put back in its earlier mode.
    ''' </summary>
    Public Sub ExportToExcel() Implements IReportView.ExportToExcel
        If (_Builder IsNot Nothing) Then
            Dim ofd As SaveFileDialog = New SaveFileDialog
            Dim OldMode As ViewModeEnum

            ofd.Filter = ExcelUtil.FileDialogFilter
            ofd.FileName = _Builder.GetExportFilename()

            If (ofd.ShowDialog() = DialogResult.OK) Then
                ' Export only works in Worksheet viewmode, otherwise 
                OldMode = _ViewMode
                Select Case _ViewMode
                    Case ViewModeEnum.Report
                        UpdateViewMode(ViewModeEnum.Worksheet)

                    Case ViewModeEnum.Worksheet
                        'Nothing

                End Select

                ' Lets the pending repaint from the mode switch finish before the workbook is
                ' locked for saving.
                Application.DoEvents()

                ' Save workbook
                wv.GetLock()
                Try
                    ' The file format is chosen from the name the user picked, so the extension
                    ' decides how the workbook is written.
                    wv.ActiveWorkbook.SaveAs(ofd.FileName, ExcelUtil.FileFormatFromName(ofd.FileName))
                Finally
                    ' The Finally block releases the lock and restores Report mode even if SaveAs
                    ' throws.
                    wv.ReleaseLock()

                    Application.DoEvents()

                    Select Case OldMode
                        Case ViewModeEnum.Report
                            UpdateViewMode(ViewModeEnum.Report) ' Back to report view

                        Case ViewModeEnum.Worksheet
                            'Nothing

                    End Select
                End Try
            End If
        End If
    End Sub

#Region " ReportView Interface "

    ''' <summary>
    ''' The setter goes through UpdateViewMode, so the sheet display and toolbar buttons change
    ''' along with the field.
    ''' </summary>
    Public Property ViewMode() As ViewModeEnum Implements IReportView.ViewMode
        Get
            Return _ViewMode
        End Get
        Set(ByVal value As ViewModeEnum)
            UpdateViewMode(value)
        End Set
    End Property

    Public Sub SetViewMode(ByVal sender As System.Object, ByVal e As CommandEventArgs) Implements IReportView.SetViewMode
        ' The match is exact: only "Worksheet" selects Worksheet mode, and any other value,
        ' including a misspelling, gives Report mode.
        If (e.Command.Parameters("Mode") = "Worksheet") Then
            UpdateViewMode(ViewModeEnum.Worksheet)
        Else
            UpdateViewMode(ViewModeEnum.Report)
        End If
    End Sub

    ''' <summary>
    ''' Changes gridlines and headings on the active sheet only, so other sheets keep their own
    ''' settings. wv_ActiveTabChanged relies on that to read the mode per sheet.
    ''' </summary>
    Public Sub UpdateViewMode(ByVal Mode As ViewModeEnum) Implements IReportView.UpdateViewMode
        wv.GetLock()
        wv.SuspendLayout()

        ' Adjust control
        If (Mode = ViewModeEnum.Worksheet) Then
            FormulaBar.Visible = True
            wv.ActiveWorkbook.WindowInfo.DisplayWorkbookTabs = True
            wv.ActiveWorksheet.WindowInfo.DisplayGridlines = True
            wv.ActiveWorksheet.WindowInfo.DisplayHeadings = True
        Else
            FormulaBar.Visible = False
            ' In Report mode the tabs are hidden only for a one-sheet workbook, so multi-sheet
            ' reports can still be browsed.
            If (wv.ActiveWorkbook.Worksheets.Count = 1) Then
                wv.ActiveWorkbook.WindowInfo.DisplayWorkbookTabs = False
            Else
                wv.ActiveWorkbook.WindowInfo.DisplayWorkbookTabs = True
            End If
            wv.ActiveWorksheet.WindowInfo.DisplayGridlines = False
            wv.ActiveWorksheet.WindowInfo.DisplayHeadings = False
        End If

        wv.ReleaseLock()
        wv.ResumeLayout()

        _ViewMode = Mode
        ' Only the button for the new mode is set to checked. Unchecking the other is left to the
        ' toolbar.
        If (_ViewMode = ViewModeEnum.Report) Then
            SetStateButton("brvViewAsReport", True)
        Else
            SetStateButton("brvViewAsWorksheet", True)
        End If
    End Sub

    Public ReadOnly Property ConnectionRequired() As Boolean Implements IReportView.ConnectionRequired
        Get
            Return True
        End Get
    End Property

#End Region

#Region " Office Support "

    ''' <summary>
    ''' Saving is the same as ExportToExcel, including the temporary switch to Worksheet mode.
    ''' </summary>
    Public Sub FileSave() Implements IReportView.FileSave
        ' NOTE Only useful in worksheet mode
        ExportToExcel()
    End Sub

    Public Sub PrintPreview() Implements IReportView.PrintPreview
        wv.PrintPreview()
    End Sub

    Public Sub Print() Implements IReportView.Print
        wv.Print(True)
    End Sub

    ''' <summary>
    ''' Always edits the first worksheet, whichever sheet is active. The dialog changes settings in
    ''' place, and the sheet is updated only on OK.
    ''' </summary>
    Public Sub PageSetup() Implements IReportView.PageSetup
        Dim ws As SpreadsheetGear.IWorksheet
        Dim psd As System.Windows.Forms.PageSetupDialog
        Dim settings As System.Drawing.Printing.PageSettings

        wv.GetLock()

        ws = wv.ActiveWorkbook.Worksheets(0)

        settings = New System.Drawing.Printing.PageSettings()
        If (ws.PageSetup.Orientation = SpreadsheetGear.PageOrientation.Landscape) Then
            settings.Landscape = True
        Else
            settings.Landscape = False
        End If
        ' Sheet margins are in points (1/72 inch) and PageSettings margins are in hundredths of an
        ' inch. For example, 54 points times 100/72 gives 75, that is 0.75 inch. CInt rounds, so
        ' 50 points becomes 69 and comes back as 49.68.
        settings.Margins.Left = CInt(ws.PageSetup.LeftMargin * 100 / 72)
        settings.Margins.Top = CInt(ws.PageSetup.TopMargin * 100 / 72)
        settings.Margins.Right = CInt(ws.PageSetup.RightMargin * 100 / 72)
        settings.Margins.Bottom = CInt(ws.PageSetup.BottomMargin * 100 / 72)

        psd = New System.Windows.Forms.PageSetupDialog
        psd.PageSettings = settings
        If (psd.ShowDialog() = DialogResult.OK) Then
            If (settings.Landscape) Then
                ws.PageSetup.Orientation = PageOrientation.Landscape
            Else
                ws.PageSetup.Orientation = PageOrientation.Portrait
            End If
            ' Converts back by multiplying by 72/100: 75 hundredths gives 54 points.
            ws.PageSetup.LeftMargin = settings.Margins.Left * 72 / 100
            ws.PageSetup.TopMargin = settings.Margins.Top * 72 / 100
            ws.PageSetup.RightMargin = settings.Margins.Right * 72 / 100
            ws.PageSetup.BottomMargin = settings.Margins.Bottom * 72 / 100
        End If

        wv.ReleaseLock()
    End Sub

    ''' <summary>
    ''' Only the toolbar button is changed here; _ViewMode keeps its value until UpdateToolbar or
    ''' UpdateViewMode runs.
    ''' </summary>
    Private Sub wv_ActiveTabChanged(ByVal sender As Object, ByVal e As SpreadsheetGear.Windows.Forms.ActiveTabChangedEventArgs) Handles wv.ActiveTabChanged
        ' Check if view mode was changed using tabs as this is the
        ' only way to change the active worksheet in the workbook
        ' from the ui.
        If (wv.ActiveWorksheet.WindowInfo.DisplayGridlines) Then
            SetStateButton("brvViewAsWorksheet", True)
        Else
            SetStateButton("brvViewAsReport", True)
        End If
    End Sub

    ''' <summary>
    ''' Returns 0 when there is no builder.
    ''' </summary>
    Public ReadOnly Property FeatureLevel() As Integer Implements IReportView.FeatureLevel
        Get
            If (_Builder Is Nothing) Then
                Return 0
            Else
                Return _Builder.FeatureLevel
            End If
        End Get
    End Property

    ''' <summary>
    ''' Each parameter key is read as a Boolean that defaults to False, and unknown keys are
    ''' ignored. Only the active sheet is affected. Turning gridlines on here also makes
    ''' UpdateToolbar and wv_ActiveTabChanged treat the sheet as being in Worksheet mode.
    ''' </summary>
    Public Sub SetWorksheetOptions(ByVal sender As System.Object, ByVal e As CommandEventArgs) Implements IReportView.SetWorksheetOptions
        Dim Value As Boolean

        wv.GetLock()
        For Each Key As String In e.Command.Parameters.Keys
            Value = e.Command.Parameters.GetBoolean(Key, False)
            Select Case Key
                Case "ZeroValues"
                    wv.ActiveWorksheet.WindowInfo.DisplayZeros = Value

                Case "Gridlines"
                    wv.ActiveWorksheet.WindowInfo.DisplayGridlines = Value

                Case "Headers"
                    wv.ActiveWorksheet.WindowInfo.DisplayHeadings = Value

            End Select
        Next
        wv.ReleaseLock()
    End Sub

    Private Sub SetStateButton(ByVal Key As String, ByVal Value As Boolean)
        Dim Tool As StateButtonTool

        ' The key must name a StateButtonTool, because CType throws for any other tool type. A
        ' missing key is ignored.
        Tool = CType(GetTool(Key), StateButtonTool)
        If (Tool IsNot Nothing) Then
            Tool.Checked = Value
        End If
    End Sub

#End Region

    Public Sub EditReportSetup() Implements IReportView.EditReportSetup
        If (_Builder IsNot Nothing) Then
            ' Does nothing unless the builder declares SupportsReportSetup.
            If (_Builder.SupportsReportSetup) Then
                _Builder.EditReportSetup()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Lets other code, such as the builder through ReportView, hold the same workbook lock this
    ''' view uses.
    ''' </summary>
    Public Sub GetLock() Implements IReportView.GetLock
        wv.GetLock()
    End Sub

    Public Sub ReleaseLock() Implements IReportView.ReleaseLock
        wv.ReleaseLock()
    End Sub

    '
    ' Change date range display when user chooses an EndDate from dropdown calendar.
    '
    Private Sub tbEndDate_AfterCloseUp(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbEndDate.AfterCloseUp
        If (_Builder IsNot Nothing) Then
            ' A value that is not a DateTime, such as an empty or unparsed entry, leaves the
            ' builder's EndDate unchanged.
            If (TypeOf (tbEndDate.Value) Is DateTime) Then
                _Builder.EndDate = CDate(tbEndDate.Value)
            End If
        End If
    End Sub

    '
    ' Change date range display when user types in an EndDate in edit field of combo.
    '
    Private Sub tbEndDate_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbEndDate.Validated
        ' Same update as tbEndDate_AfterCloseUp, so both a picked date and a typed date reach the
        ' builder.
        If (_Builder IsNot Nothing) Then
            If (TypeOf (tbEndDate.Value) Is DateTime) Then
                _Builder.EndDate = CDate(tbEndDate.Value)
            End If
        End If
    End Sub

    Public Sub ToggleFreezePanes() Implements IReportView.ToggleFreezePanes
        If (_Builder IsNot Nothing) Then
            _Builder.ToggleFreezePanes()
        End If
    End Sub

    ''' <summary>
    ''' Command handler: "Provisional" selects provisional rates, any other Value final rates. The
    ''' choice is handed on to the builder, whose RateType ignores an unchanged value.
    ''' </summary>
    Public Sub SetRateType(ByVal sender As Object, ByVal e As CommandEventArgs) Implements IReportView.SetRateType
        ' Without a "Value" parameter, or without a builder, the rate type stays as it is. The
        ' comparison with "Provisional" is case-sensitive.
        If (e.Command.Parameters.ContainsKey("Value")) Then
            If (_Builder IsNot Nothing) Then
                If (e.Command.Parameters("Value") = "Provisional") Then
                    _Builder.RateType = RateTypeEnum.Provisional
                Else
                    _Builder.RateType = RateTypeEnum.Final
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Command handler: flips the builder's ShowEmployeeDetail, for builders that have one.
    ''' </summary>
    Public Sub ToggleEmployeeDetail(ByVal sender As Object, ByVal e As CommandEventArgs) Implements IReportView.ToggleEmployeeDetail
        If (_Builder IsNot Nothing) Then
            ' The property is looked up by exact name on the builder's runtime type, so builders
            ' without it are unaffected. It must be both readable and writable, since its current
            ' value is read and then negated.
            Dim Prop As Reflection.PropertyInfo = _Builder.GetType.GetProperty("ShowEmployeeDetail")
            If (Prop IsNot Nothing) Then
                Prop.SetValue(_Builder, Not CBool(Prop.GetValue(_Builder, Nothing)), Nothing)
            End If
        End If
    End Sub

#Region "IBudgetSubView Members"

    ''' <summary>
    ''' Its Model receives the job list selection in ToolbarManager_AfterToolCloseup.
    ''' </summary>
    Public Property Budget() As Budget Implements IBudgetSubView.Budget
        Get
            Return _Budget
        End Get
        Set(ByVal value As Budget)
            _Budget = value
        End Set
    End Property

    Public Property BudgetView() As BudgetView Implements IBudgetSubView.BudgetView
        Get
            Return _BudgetView
        End Get
        Set(ByVal value As BudgetView)
            _BudgetView = value
        End Set
    End Property

    Public Sub InitView() Implements IBudgetSubView.InitView

    End Sub

#End Region


    ''' <summary>
    ''' Refreshing the display means rebuilding the report through RefreshReport.
    ''' </summary>
    Public Sub UpdateDisplay() Implements IBudgetSubView.UpdateDisplay
        RefreshReport()
    End Sub

    Public Sub ApplyChanges() Implements IBudgetSubView.ApplyChanges
        Return
    End Sub


End Class
