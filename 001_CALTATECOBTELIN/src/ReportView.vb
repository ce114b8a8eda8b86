' Hosts a spreadsheet-based report in a form with a configurable toolbar, and keeps that toolbar
' in step with the attached Report builder. Assigning Builder links the builder back to this view
' and initialises its parameters, then UpdateToolbar shows or hides each parameter tool according
' to what that builder supports. Popup and toolbar events push the user's choices (dates, jobs,
' rate type, budget year, end date) back into the builder. BuildReport and RefreshReport produce
' the workbook shown in wv. The export paths either save the displayed workbook or build one sheet
' per chosen job into a new workbook. _ViewMode tracks whether the sheet is dressed as a plain
' report or as an editable worksheet.
Imports SpreadsheetGear
Imports System.Drawing.Printing
Imports System.Text.RegularExpressions
Imports Infragistics.Win.UltraWinToolbars
Imports CALTATEC.OBTELIN.Presentation.UIFramework
Imports CALTATEC.OBTELIN.Services

Public Class ReportView
    Implements IView
    Implements IReportView

    ''' <summary>
    ''' Current display mode; UpdateViewMode sets it, and UpdateToolbar derives it from whether the
    ''' active sheet shows gridlines (gridlines mean Worksheet, none mean Report).
    ''' </summary>
    Private _ViewMode As ViewModeEnum
    Private _Builder As Report
    ''' <summary>
    ''' Matches each run of characters that is not a letter, digit, underscore or whitespace, so
    ''' ToSheetName can strip them out of job names before they become sheet names.
    ''' </summary>
    Private rxBadSheetNameChars As New Regex("[^a-zA-Z0-9_\s]+")

#Region " Public Methods "

    ''' <summary>
    ''' Setting a builder wires it to this view; setting Nothing only stores it, so the form keeps
    ''' its previous title, icon and toolbar state.
    ''' </summary>
    Public Property Builder As Report Implements IReportView.Builder
        Get
            Return _Builder
        End Get
        Set(ByVal Value As Report)
            _Builder = Value

            If Not _Builder Is Nothing Then
                _Builder.ReportView = Me
                ' Parameters are initialised before UpdateToolbar runs, because UpdateToolbar
                ' reads DateRange, RateType, SelectedJobs, BudgetYear and EndDate from the builder
                ' to fill the tools.
                _Builder.InitParameters()
                Me.Text = _Builder.Title
                Me.Icon = _Builder.Icon
                UpdateToolbar()
            End If
        End Set
    End Property

    Private Sub ReportView_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.wv.Dock = DockStyle.Fill
        Me.wv.BringToFront()
    End Sub

    Public Sub BuildReport() Implements IReportView.BuildReport
        If Not _Builder Is Nothing Then
            ' The viewer only switches to the new workbook when Build reports success; the toolbar
            ' is refreshed in either case, so its visibility still matches the builder.
            If _Builder.Build Then
                wv.ActiveWorkbook = _Builder.Workbook
            End If
            UpdateToolbar()
        End If
    End Sub

    Public Sub Display(ByVal Parms As CommandParameterCollection) Implements IReportView.Display
    End Sub

    ''' <summary>
    ''' Creates the toolbar tools from the "ui:Toolbars" node of the configuration, so the tool keys
    ''' looked up elsewhere (rvDateRange, rvJobList and so on) exist only if that configuration
    ''' defines them.
    ''' </summary>
    Public Sub Init(ByVal Config As System.Xml.XmlElement) Implements IReportView.Init
        Dim tbb As New ToolbarBuilder
        tbb.Config = UIConfig.SelectSingleNode(Config, "ui:Toolbars")
        tbb.Manager = Me.ToolbarManager
        tbb.Owner = Me
        tbb.ResourceManager = My.Resources.ResourceManager
        tbb.Build()
    End Sub

    ''' <summary>
    ''' Closes the date range popup, stores the chosen range in the builder and shows the range's
    ''' macro description in the tool caption, for example "Dates: " followed by that description.
    ''' </summary>
    Private Sub tbDateRange_Closeup(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbDateRange.CloseClicked
        Dim tool As PopupControlContainerTool

        tool = GetTool("rvDateRange")

        If Not tool Is Nothing Then
            tool.ClosePopup()
        End If

        If Not _Builder Is Nothing Then
            _Builder.DateRange = tbDateRange.DateRange
        End If

        tool.SharedProps.Caption = "Dates: " & tbDateRange.DateRange.MacroDescription

    End Sub

    ''' <summary>
    ''' Only closes the popup; the selected jobs are copied to the builder in
    ''' ToolbarManager_AfterToolCloseup, once the toolbar reports the dropdown as closed.
    ''' </summary>
    Private Sub tbJobList_CloseUp(ByVal sender As Object, ByVal e As EventArgs) Handles tbJobList.CloseUp
        Dim tool As PopupControlContainerTool

        tool = GetTool("rvJobList")

        If Not tool Is Nothing Then
            tool.ClosePopup()
        End If
  
    End Sub

    ''' <summary>
    ''' Closes the single-job popup and hands the chosen job to the builder.
    ''' </summary>
    Private Sub tbJobChoice_CloseUp(ByVal sender As Object, ByVal e As EventArgs) Handles tbJobChoice.CloseUp
        Dim tool As PopupControlContainerTool

        tool = GetTool("rvJobChoice")

        If Not tool Is Nothing Then
            tool.ClosePopup()
        End If

        If Not _Builder Is Nothing Then
            _Builder.SelectedJob = tbJobChoice.SelectedJob
        End If

    End Sub

    ''' <summary>
    ''' Only a DateTime value is passed on, so an empty or non-date editor value leaves the
    ''' builder's EndDate as it was.
    ''' </summary>
    Private Sub tbEndDate_AfterCloseUp(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbEndDate.AfterCloseUp
        If Not _Builder Is Nothing Then
            If TypeOf tbEndDate.Value Is DateTime Then
                _Builder.EndDate = tbEndDate.Value
            End If
        End If
    End Sub

    ''' <summary>
    ''' Copies the multi-job selection into the builder and persists the job ids to user settings as
    ''' one pipe-separated string, for example ids 12, 17 and 30 become "12|17|30".
    ''' </summary>
    Private Sub ToolbarManager_AfterToolCloseup(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinToolbars.ToolDropdownEventArgs) Handles ToolbarManager.AfterToolCloseup
        If e.Tool.Key = "rvJobList" Then
            If Not _Builder Is Nothing Then
                _Builder.SelectedJobs = tbJobList.SelectedJobs

                ' Update the Settings
                Dim sb As New Text.StringBuilder
                For i As Integer = 0 To tbJobList.SelectedJobs.Count - 1
                    If i > 0 Then sb.Append("|")
                    sb.Append(tbJobList.SelectedJobs.Item(i).id)
                Next


                My.Settings.SelectedJobs = sb.ToString
                My.Settings.Save()
            End If
        End If
    End Sub


    ''' <summary>
    ''' Before a job popup opens, it is preloaded with the builder's current selection so the list
    ''' reflects what the report is using; a Nothing selection leaves the popup as it was.
    ''' </summary>
    Private Sub ToolbarManager_BeforeToolDropdown(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinToolbars.BeforeToolDropdownEventArgs) Handles ToolbarManager.BeforeToolDropdown
        If e.Tool.Key = "rvJobList" Then
            If Not _Builder Is Nothing Then
                If Not _Builder.SelectedJobs Is Nothing Then
                    tbJobList.SelectedJobs = _Builder.SelectedJobs
                End If
            End If
        ElseIf e.Tool.Key = "rvJobChoice" Then
            If Not _Builder Is Nothing Then
                If Not _Builder.SelectedJob Is Nothing Then
                    tbJobChoice.SelectedJob = _Builder.SelectedJob
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Each tool's Tag holds the command text to run. A click looks the tool up by key and hands
    ''' that text to CommandProcessor; tools with no Tag or an empty Tag do nothing.
    ''' </summary>
    Private Sub ToolbarManager_ToolClick(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinToolbars.ToolClickEventArgs) Handles ToolbarManager.ToolClick
        Dim tool As Infragistics.Win.UltraWinToolbars.ToolBase
        Dim cmdText As String

        tool = GetTool(e.Tool.Key)

        If Not tool Is Nothing AndAlso Not tool.Tag Is Nothing Then
            cmdText = CStr(tool.Tag)
            If Not String.IsNullOrEmpty(cmdText) Then
                ' For a state button the "[Value]" placeholder becomes the button's checked state
                ' as text, "True" or "False", so one command string serves both states.
                If TypeOf e.Tool Is Infragistics.Win.UltraWinToolbars.StateButtonTool Then
                    ' We got a state button passed in.  Replace the flag with the value
                    cmdText = cmdText.Replace("[Value]", CStr(DirectCast(e.Tool, StateButtonTool).Checked))
                End If

                CommandProcessor.Execute(cmdText)
            End If
        End If
    End Sub

    ''' <summary>
    ''' The budget year is accepted only when it parses as an integer strictly between 1980 and
    ''' 2050, so 1981 through 2049; any other text is ignored and the builder keeps its previous
    ''' year.
    ''' </summary>
    Private Sub ToolbarManager_AfterToolExitEditMode(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinToolbars.AfterToolExitEditModeEventArgs) Handles ToolbarManager.AfterToolExitEditMode
        If e.Tool.Key = "rvBudgetYear" Then
            Dim tool As Infragistics.Win.UltraWinToolbars.TextBoxTool
            tool = CType(GetTool(e.Tool.Key), Infragistics.Win.UltraWinToolbars.TextBoxTool)

            If IsNumeric(tool.Text) Then
                Dim value As Integer
                If Integer.TryParse(tool.Text, value) AndAlso value > 1980 AndAlso value < 2050 Then
                    _Builder.BudgetYear = value
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' For each known tool key it shows the tool only when the builder supports that parameter, and
    ''' fills it from the builder's current values; tools missing from the toolbar are skipped.
    ''' </summary>
    Private Sub UpdateToolbar()
        Dim tool As ToolBase

        If Not _Builder Is Nothing Then
            tool = Nothing

            ' Update date range tool
            tool = GetTool("rvDateRange")
            If Not tool Is Nothing Then
                If _Builder.SupportsDateRange Then
                    tool.SharedProps.Visible = True
                    tbDateRange.DateRange = _Builder.DateRange
                    tool.SharedProps.Caption = "Dates: " & _Builder.DateRange.MacroDescription
                Else
                    tool.SharedProps.Visible = False
                End If
            End If

            ' Update rate type tool
            tool = GetTool("rvRateType")
            If Not tool Is Nothing Then
                If _Builder.SupportsRateType Then
                    tool.SharedProps.Visible = True
                    tool.SharedProps.Caption = _Builder.RateType.ToString & " Rates"
                    ' Only the Provisional button is checked here; nothing is done for Final.
                    If (_Builder.RateType = RateTypeEnum.Provisional) Then
                        DirectCast(GetTool("rvRateTypeProvisional"), StateButtonTool).Checked = True
                    End If
                Else
                    tool.SharedProps.Visible = False
                End If
            End If

            ' Update multi job tool
            tool = GetTool("rvJobList")
            If Not tool Is Nothing Then
                If _Builder.SupportsMultipleJobs Then
                    tool.SharedProps.Visible = True
                    tbJobList.Model = _Builder.Model
                    tbJobList.SelectedJobs = _Builder.SelectedJobs
                Else
                    tool.SharedProps.Visible = False
                End If
            End If

            ' Update single job tool
            tool = GetTool("rvJobChoice")
            If Not tool Is Nothing Then
                If _Builder.SupportsSingleJob Then
                    tbJobChoice.Model = _Builder.Model
                    tool.SharedProps.Visible = True
                    ' The single-job picker starts on the first of the builder's selected jobs, if
                    ' there are any.
                    If _Builder.SelectedJobs.Count > 0 Then
                        tbJobChoice.SelectedJob = _Builder.SelectedJobs(0)
                    End If
                Else
                    tool.SharedProps.Visible = False
                End If
            End If

            'Update setup tool
            tool = GetTool("rvReportSetup")
            If Not tool Is Nothing Then
                If _Builder.SupportsReportSetup Then
                    tool.SharedProps.Visible = True
                    tool.SharedProps.Caption = _Builder.ReportSetupCaption
                Else
                    tool.SharedProps.Visible = False
                End If
            End If

            'budget year
            tool = GetTool("rvBudgetYear")
            If Not tool Is Nothing Then
                If _Builder.SupportsBudgetYear Then
                    tool.SharedProps.Visible = True
                    CType(tool, TextBoxTool).Text = _Builder.BudgetYear
                Else
                    tool.SharedProps.Visible = False
                End If
            End If

            'end date
            tool = GetTool("rvEndDate")
            If Not tool Is Nothing Then
                If _Builder.SupportsEndDate Then
                    tool.SharedProps.Visible = True
                    tbEndDate.Value = _Builder.EndDate
                Else
                    tool.SharedProps.Visible = False
                End If
            End If

            'employee detail
            tool = GetTool("rvEmpDetail")
            If Not tool Is Nothing Then
                'figure out if the report supports this at all
                If _Builder.GetType.GetProperty("ShowEmployeeDetail") Is Nothing Then
                    tool.SharedProps.Visible = False
                Else
                    tool.SharedProps.Visible = True
                End If
            End If

            ' The view mode is inferred from the active worksheet rather than kept from an earlier
            ' setting, so it follows however the builder formatted the sheet.
            If wv.ActiveWorksheet.WindowInfo.DisplayGridlines Then
                _ViewMode = ViewModeEnum.Worksheet
            Else
                _ViewMode = ViewModeEnum.Report
            End If
        End If
    End Sub

    ''' <summary>
    ''' Looks a tool up by key and returns Nothing when the key is not in the toolbar's tool
    ''' collection (IndexOf gives -1), so callers must check for Nothing.
    ''' </summary>
    Private Function GetTool(ByVal Key As String) As ToolBase
        Dim Index As Integer

        Index = ToolbarManager.Tools.IndexOf(Key)
        If Index >= 0 Then
            Return ToolbarManager.Tools(Index)
        Else
            Return Nothing
        End If

    End Function

    Public Sub RefreshReport() Implements IReportView.RefreshReport
        If Not _Builder Is Nothing Then
            _Builder.ReBuild()
        End If
    End Sub

    ''' <summary>
    ''' Reports that support a single job are exported through MultiJobExport, one sheet per chosen
    ''' job; any other report saves the displayed workbook under the filename the builder suggests.
    ''' </summary>
    Public Sub ExportToExcel() Implements IReportView.ExportToExcel
        If Not _Builder Is Nothing Then
            If _Builder.SupportsSingleJob Then
                MultiJobExport(_Builder)
            Else
                Dim sf As New SaveFileDialog
                sf.Filter = ExcelUtil.FileDialogFilter
                sf.FileName = _Builder.GetExportFilename
                If sf.ShowDialog = Global.System.Windows.Forms.DialogResult.OK Then
                    Me.ExportToExcelFile(sf.FileName)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Lets the user pick several jobs, builds a new instance of the same report type for each job
    ''' with the base report's parameters copied across, and gathers each result sheet into one new
    ''' workbook saved as an Excel 97-2003 (Excel8) file.
    ''' </summary>
    Public Sub MultiJobExport(baseBuilder As Report)
        Dim jd As New JobListDialog
        jd.MultiSelect = True
        If Not baseBuilder.SelectedJob Is Nothing Then
            jd.SelectedJobId = baseBuilder.SelectedJob.id
        End If

        jd.StartPosition = FormStartPosition.CenterParent
        If jd.ShowDialog(Me) = DialogResult.OK Then
            Dim jobIdList As List(Of String) = jd.SelectedJobIds
            ' Count is used as a Boolean here, so an empty selection ends the export before any
            ' file dialog appears.
            If Not jobIdList Is Nothing AndAlso jobIdList.Count Then
                Dim sf As New SaveFileDialog
                sf.Filter = ExcelUtil.FileDialogFilter
                sf.FileName = baseBuilder.Title
                If sf.ShowDialog(Me) = Global.System.Windows.Forms.DialogResult.OK Then
                    Try
                        Me.UseWaitCursor = True
                        Dim fn As String = sf.FileName
                        Dim rType As Type = baseBuilder.GetType()
                        ' Used sheet names are compared without regard to case, since Excel
                        ' rejects two sheets whose names differ only in case.
                        Dim usedSheetNames As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase)

                        Dim workbookSet As IWorkbookSet = Factory.GetWorkbookSet()
                        ' The new workbook starts with exactly one sheet, which acts as the anchor
                        ' the first copied job sheet is placed after and is deleted at the end.
                        workbookSet.SheetsInNewWorkbook = 1
                        workbookSet.DefaultFontName = My.Settings.FontName
                        workbookSet.DefaultFontSize = CDbl(My.Settings.FontSize)

                        Dim newWkBk As IWorkbook = workbookSet.Workbooks.Add
                        newWkBk.PrecisionAsDisplayed = False

                        Dim sourceSh As ISheet = newWkBk.Sheets(0)
                        For Each id As String In jobIdList
                            Dim theJob As Job = Services.Model.Jobs.Find(id)
                            ' Activator.CreateInstance needs the report type to have a public
                            ' parameterless constructor; each job gets a fresh report so builds do
                            ' not share state.
                            Dim theRpt As Report = Activator.CreateInstance(rType)
                            ' InitParameters runs first so that the copied values from the base
                            ' report overwrite the defaults rather than the other way round.
                            theRpt.InitParameters()
                            theRpt.DateRange = baseBuilder.DateRange
                            theRpt.SelectedAccounts = baseBuilder.SelectedAccounts
                            theRpt.RateType = baseBuilder.RateType
                            theRpt.BudgetYear = baseBuilder.BudgetYear
                            theRpt.EndDate = baseBuilder.EndDate

                            theRpt.SelectedJob = theJob
                            theRpt.Build()

                            ' Gridlines and headings are switched on before copying so each
                            ' exported sheet looks like a worksheet rather than a printed report.
                            theRpt.Worksheet.WindowInfo.DisplayGridlines = True
                            theRpt.Worksheet.WindowInfo.DisplayHeadings = True
                            ' Each sheet is copied after the previous one (sourceSh moves forward
                            ' each time), so the sheets keep the order of the selected job ids.
                            Dim targetSh As ISheet = CType(theRpt.Worksheet, ISheet).CopyAfter(sourceSh)

                            Dim newShName = ToSheetName(theJob.Name)
                            Dim cleanName As String = newShName
                            Dim idx As Integer = 0
                            ' Duplicate names get a numeric suffix: if "Alpha" is taken the next
                            ' sheet becomes "Alpha1", then "Alpha2", and so on.
                            Do While usedSheetNames.Contains(cleanName)
                                idx += 1
                                cleanName = newShName & idx
                            Loop
                            targetSh.Name = cleanName
                            usedSheetNames.Add(cleanName)
                            sourceSh = targetSh
                        Next

                        ' Two or more sheets mean at least one job sheet was added, so the
                        ' placeholder at index 0 is removed and the first job sheet selected
                        ' before saving; with only the placeholder, nothing is written.
                        If newWkBk.Sheets.Count >= 2 Then
                            newWkBk.Sheets(0).Delete()
                            newWkBk.Sheets(0).Select()
                            newWkBk.SaveAs(fn, FileFormat.Excel8)
                        End If
                    Catch ex As Exception
                        ExceptionManager.ShowError(ex)
                    Finally
                        Me.UseWaitCursor = False
                    End Try
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Strips disallowed characters and cuts the result to 29 characters, for example "A&amp;B Co."
    ''' becomes "AB Co". The two spare characters under Excel's 31-character sheet name limit leave
    ''' room for the numeric suffix added in MultiJobExport.
    ''' </summary>
    Private Function ToSheetName(name As String) As String
        Dim ShName As String = rxBadSheetNameChars.Replace(name, "")
        If ShName.Length > 29 Then
            Return ShName.Substring(0, 29)
        Else
            Return ShName
        End If
    End Function

    ''' <summary>
    ''' Saves the displayed workbook, in the file format that ExcelUtil derives from the filename,
    ''' while temporarily switching Report mode to Worksheet mode and back.
    ''' </summary>
    Public Sub ExportToExcelFile(ByVal Filename As String)
        If Not _Builder Is Nothing Then
            Dim originalMode As ViewModeEnum = _ViewMode

            ' Force to worksheet mode for smart numeric formatting
            Select Case originalMode
                Case ViewModeEnum.Report
                    UpdateViewMode(ViewModeEnum.Worksheet)
            End Select

            ' Prevent any changes while we save
            Application.DoEvents()
            wv.GetLock()
            Try
                wv.ActiveWorkbook.SaveAs(Filename, ExcelUtil.FileFormatFromName(Filename))
            Finally
                wv.ReleaseLock()
                Application.DoEvents()

                ' Restore original view mode
                Select Case originalMode
                    Case ViewModeEnum.Report
                        UpdateViewMode(ViewModeEnum.Report)
                End Select
            End Try

        End If
    End Sub

    Public Property ViewMode() As ViewModeEnum Implements IReportView.ViewMode
        Get
            Return _ViewMode
        End Get
        Set(ByVal value As ViewModeEnum)
            UpdateViewMode(value)
        End Set
    End Property

    ''' <summary>
    ''' Any Mode parameter other than "Worksheet" selects Report mode.
    ''' </summary>
    Public Sub SetViewMode(ByVal sender As Object, ByVal e As CommandEventArgs) Implements IReportView.SetViewMode
        If e.Command.Parameters("Mode") = "Worksheet" Then
            UpdateViewMode(ViewModeEnum.Worksheet)
        Else
            UpdateViewMode(ViewModeEnum.Report)
        End If
    End Sub

    ''' <summary>
    ''' Worksheet mode shows the formula bar, tabs, gridlines and headings. Report mode hides them,
    ''' and keeps the tabs only when the workbook has more than one worksheet, so the other sheets
    ''' stay reachable.
    ''' </summary>
    Public Sub UpdateViewMode(ByVal Mode As ViewModeEnum) Implements IReportView.UpdateViewMode
        Me.wv.GetLock()
        Me.wv.SuspendLayout()
        If Mode = ViewModeEnum.Worksheet Then
            Me.FormulaBar.Visible = True
            Me.wv.ActiveWorkbook.WindowInfo.DisplayWorkbookTabs = True
            Me.wv.ActiveWorksheet.WindowInfo.DisplayGridlines = True
            Me.wv.ActiveWorksheet.WindowInfo.DisplayHeadings = True
        Else
            Me.FormulaBar.Visible = False
            If Me.wv.ActiveWorkbook.Worksheets.Count = 1 Then
                Me.wv.ActiveWorkbook.WindowInfo.DisplayWorkbookTabs = False
            Else
                Me.wv.ActiveWorkbook.WindowInfo.DisplayWorkbookTabs = True
            End If
            Me.wv.ActiveWorksheet.WindowInfo.DisplayGridlines = False
            Me.wv.ActiveWorksheet.WindowInfo.DisplayHeadings = False
        End If
        ' The lock is released before layout resumes, and only then are _ViewMode and the matching
        ' toolbar state button updated.
        Me.wv.ReleaseLock()
        Me.wv.ResumeLayout()

        _ViewMode = Mode
        If Mode = ViewModeEnum.Report Then
            SetStateButton("rvViewAsReport", True)
        Else
            SetStateButton("rvViewAsWorksheet", True)
        End If
    End Sub

    Public ReadOnly Property ConnectionRequired As Boolean Implements IReportView.ConnectionRequired
        Get
            Return True
        End Get
    End Property

#End Region

#Region "menu options"
    ''' <summary>
    ''' Any Value other than "Provisional" selects Final. The caption changes at once, while the
    ''' builder's RateType is set by reflection only when it differs from the new value.
    ''' </summary>
    Public Sub SetRateType(ByVal sender As Object, ByVal e As CommandEventArgs) Implements IReportView.SetRateType
        If e.Command.Parameters.ContainsKey("Value") Then
            Dim nuRate As RateTypeEnum
            If e.Command.Parameters("Value") = "Provisional" Then
                nuRate = RateTypeEnum.Provisional
            Else
                nuRate = RateTypeEnum.Final
            End If

            Dim tool As PopupMenuTool
            tool = GetTool("rvRateType")
            If Not tool Is Nothing Then
                tool.SharedProps.Caption = nuRate.ToString & " Rates"
            End If

            If Not _Builder Is Nothing Then
                Dim pinfo = _Builder.GetType.GetProperty("RateType")
                If Not pinfo.GetValue(_Builder, Nothing) = nuRate Then
                    pinfo.SetValue(_Builder, nuRate, Nothing)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Flips the builder's ShowEmployeeDetail Boolean through reflection; a builder without that
    ''' property is left untouched.
    ''' </summary>
    Public Sub ToggleEmployeeDetail(ByVal sender As Object, ByVal e As CommandEventArgs) Implements IReportView.ToggleEmployeeDetail
        If Not _Builder Is Nothing Then
            Dim pinfo = _Builder.GetType.GetProperty("ShowEmployeeDetail")
            If Not pinfo Is Nothing Then
                pinfo.SetValue(_Builder, Not pinfo.GetValue(_Builder, Nothing), Nothing)
            End If
        End If
    End Sub

    Public Sub FileSave() Implements IReportView.FileSave
        ExportToExcel()
    End Sub

    Public Sub PrintPreview() Implements IReportView.PrintPreview
        wv.PrintPreview()
    End Sub

    Public Sub Print() Implements IReportView.Print
        wv.Print(True)

    End Sub

    ''' <summary>
    ''' Converts page setup between worksheet 0's margins in points and the dialog's hundredths of
    ''' an inch (72 points per inch). For example, a 54-point margin shows as 75 and converts back
    ''' to 54.
    ''' </summary>
    Public Sub PageSetup() Implements IReportView.PageSetup
        Me.wv.GetLock()
        Dim sh As SpreadsheetGear.IPageSetup = Me.wv.ActiveWorkbook.Worksheets(0).PageSetup
        Dim setup As New PageSettings
        If sh.Orientation = PageOrientation.Landscape Then
            setup.Landscape = True
        Else
            setup.Landscape = False
        End If

        setup.Margins.Left = CInt(sh.LeftMargin * 100 / 72)
        setup.Margins.Top = CInt(sh.TopMargin * 100 / 72)
        setup.Margins.Right = CInt(sh.RightMargin * 100 / 72)
        setup.Margins.Bottom = CInt(sh.BottomMargin * 100 / 72)
        Dim dia As New PageSetupDialog
        dia.PageSettings = setup
        If dia.ShowDialog = Global.System.Windows.Forms.DialogResult.OK Then
            If setup.Landscape Then
                sh.Orientation = PageOrientation.Landscape
            Else
                sh.Orientation = PageOrientation.Portrait
            End If
            sh.LeftMargin = setup.Margins.Left * 72 / 100.0
            sh.TopMargin = setup.Margins.Top * 72 / 100.0
            sh.RightMargin = setup.Margins.Right * 72 / 100.0
            sh.BottomMargin = setup.Margins.Bottom * 72 / 100.0
        End If
        Me.wv.ReleaseLock()
    End Sub

    ''' <summary>
    ''' Only the view buttons follow the newly active sheet's gridline setting; _ViewMode itself is
    ''' not changed here.
    ''' </summary>
    Private Sub wv_ActiveTabChanged(ByVal sender As Object, ByVal e As SpreadsheetGear.Windows.Forms.ActiveTabChangedEventArgs) Handles wv.ActiveTabChanged
        If wv.ActiveWorksheet.WindowInfo.DisplayGridlines Then
            SetStateButton("rvViewAsWorksheet", True)
        Else
            SetStateButton("rvViewAsReport", True)
        End If
    End Sub

    ''' <summary>
    ''' Returns 0 when no builder is attached, otherwise the builder's own level.
    ''' </summary>
    Public ReadOnly Property FeatureLevel As Integer Implements IReportView.FeatureLevel
        Get
            If _Builder Is Nothing Then Return 0
            Return _Builder.FeatureLevel
        End Get
    End Property


    ''' <summary>
    ''' Each parameter key is read as a Boolean, with False passed as the default, and applied to
    ''' the active worksheet; keys other than ZeroValues, Gridlines and Headers are ignored.
    ''' </summary>
    Public Sub SetWorksheetOptions(ByVal sender As Object, ByVal e As CommandEventArgs) Implements IReportView.SetWorksheetOptions
        Dim key As String
        Dim Checked As Boolean

        wv.GetLock()
        For Each key In e.Command.Parameters.Keys
            Checked = CBool(e.Command.Parameters.GetBoolean(key, False))
            Select Case key
                Case "ZeroValues"
                    wv.ActiveWorksheet.WindowInfo.DisplayZeros = Checked
                Case "Gridlines"
                    wv.ActiveWorksheet.WindowInfo.DisplayGridlines = Checked
                Case "Headers"
                    wv.ActiveWorksheet.WindowInfo.DisplayHeadings = Checked
            End Select
        Next
        wv.ReleaseLock()
    End Sub

    ''' <summary>
    ''' Does nothing when the key is not in the toolbar.
    ''' </summary>
    Private Sub SetStateButton(ByVal Key As String, ByVal Value As Boolean)
        Dim tool As StateButtonTool

        tool = CType(GetTool(Key), StateButtonTool)
        If Not tool Is Nothing Then
            tool.Checked = Value
        End If
    End Sub

    ''' <summary>
    ''' The builder's setup editor is opened only when the builder reports that it supports report
    ''' setup.
    ''' </summary>
    Public Sub EditReportSetup() Implements IReportView.EditReportSetup

        If Not _Builder Is Nothing AndAlso _Builder.SupportsReportSetup Then
            _Builder.EditReportSetup()
        End If
    End Sub

    ''' <summary>
    ''' Repeats the close-up handler so that a date typed and then tabbed out of also reaches the
    ''' builder, again only when the value is a DateTime.
    ''' </summary>
    Private Sub tbEndDate_Validated(sender As Object, e As System.EventArgs) Handles tbEndDate.Validated
        If Not _Builder Is Nothing Then
            If TypeOf tbEndDate.Value Is DateTime Then
                _Builder.EndDate = tbEndDate.Value
            End If
        End If
    End Sub

#End Region

    ''' <summary>
    ''' Exposes the viewer's lock so other code can hold it around changes to the workbook,
    ''' releasing it through ReleaseLock.
    ''' </summary>
    Public Sub GetLock() Implements IReportView.GetLock
        wv.GetLock()
    End Sub

    Public Sub ReleaseLock() Implements IReportView.ReleaseLock
        wv.ReleaseLock()
    End Sub

    Public Sub ToggleFreezePanes() Implements IReportView.ToggleFreezePanes
        If Not _Builder Is Nothing Then _Builder.ToggleFreezePanes()
    End Sub
End Class
