' Builds spreadsheet reports on a SpreadsheetGear workbook. A derived class supplies the
' parameters, the calculations and the cell content. This class owns the workbook, the layout
' arithmetic, the title block, the formatting pass and the helpers that build formula strings.
' Build runs a fixed pipeline: ValidateParameters, Calculate and CreateWorkbook, then, while
' holding the workbook-set lock, BuildReport, which runs OnBuildReport, stores the final row from
' r and calls FinishFormat. Layout positions chain from FirstRow and FirstCol through the title,
' header and data blocks unless pinned. Setters for selections, dates, rate type and budget year
' call ReBuild (some only once _IsBuilt is set), which clears the sheets and reruns the pipeline.
Imports SpreadsheetGear

''' <summary>
''' Subclasses must implement OnInitParameters, Calculate and OnBuildReport; every other step has an
''' overridable default.
''' </summary>
Public MustInherit Class Report
    ''' <summary>
    ''' Row cursor that a subclass advances while writing in OnBuildReport. BuildReport copies its
    ''' final value into LastDataRow, so it should end on the last data row written.
    ''' </summary>
    Protected r As Integer
    Protected _Workbookset As IWorkbookSet
    ''' <summary>
    ''' Set by CreateWorkbook; until then Worksheet dereferences Nothing and throws a
    ''' NullReferenceException.
    ''' </summary>
    Private _Workbook As IWorkbook

    Protected _Title As String
    ''' <summary>
    ''' WriteTitle prints this as "&lt;basis&gt; Basis" on the second line; an empty string
    ''' suppresses that line.
    ''' </summary>
    Protected _ReportBasis As String = "Accrual"
    Protected _ReportDate As Date 'date report was created
    Protected _DateRange As DateRange
    Protected _SelectedJobs As List(Of Job)
    Protected _SelectedAccounts As List(Of Account)
    Protected _RateType As RateTypeEnum
    Protected _BudgetYear As String
    Protected _EndDate As Date

    Protected _IsBuilt As Boolean
    ''' <summary>
    ''' Assigned only by WriteTitle_OLD, which writes the date and basis into this column.
    ''' </summary>
    Protected _BasisColumn As Integer
    Protected _FeatureLevel As Integer
    Protected _FirstRow As Integer = 1 'row where data starts to be written
    Protected _FirstCol As Integer = 1
    ''' <summary>
    ''' A value of -1 here and in the other layout fields below means unpinned: the matching
    ''' property then derives the position from the block before it.
    ''' </summary>
    Protected _FirstTitleRow As Integer = -1 '1st row of title block
    Protected _TitleRows As Integer = 3 ' number of rows in title block
    Protected _FirstHeaderRow As Integer = -1 '1st row of column headers
    Protected _HeaderRows As Integer = 1 'number of column headers
    Protected _FirstDataRow As Integer = -1 '1st row of data
    Protected _DataRows As Integer = 0 'number of data rows
    Protected _FirstHeaderCol As Integer = -1 '1st col of row headers
    Protected _HeaderCols As Integer = 1 '# of col in row header
    Protected _FirstDataCol As Integer = -1 '1st col of data
    Protected _DataCols As Integer = 0 'number of data columns
    Protected _ReportView As IReportView

    Protected ColTypes As New StyleList
    Protected RowTypes As New StyleList
    Protected _Icon As Icon = My.Resources.document_plain
    Protected _Model As CostModel

#Region "Shared Properties Overridden"
    ''' <summary>
    ''' Falls back to the global Services.Model when no model was assigned. InitParameters and
    ''' ValidateParameters read Services.Model directly.
    ''' </summary>
    Public ReadOnly Property Model As CostModel
        Get
            If _Model Is Nothing Then
                Return Services.Model
            Else
                Return _Model
            End If
        End Get
    End Property

    ''' <summary>row where data starts to be written.</summary>
    Public Property FirstRow() As Integer
        Get
            Return _FirstRow
        End Get
        Set(ByVal value As Integer)
            _FirstRow = value
        End Set
    End Property

    ''' <summary>first col of row headers</summary>
    Public Property FirstCol As Integer
        Get
            Return _FirstCol
        End Get
        Set(ByVal value As Integer)
            _FirstCol = value
        End Set
    End Property

    ''' <summary>1st row of title block</summary>
    Public Property FirstTitleRow() As Integer
        Get
            ' The default leaves FirstRow and FirstRow + 1 for the date and basis lines that
            ' WriteTitle writes there. With FirstRow = 1 the title starts on row 3.
            If _FirstTitleRow < 0 Then Return _FirstRow + 2
            Return _FirstTitleRow
        End Get
        Set(ByVal value As Integer)
            _FirstTitleRow = value
        End Set
    End Property

    ''' <summary>number of rows in title block</summary>
    Public Property TitleRows() As Integer
        Get
            Return _TitleRows
        End Get
        Set(ByVal value As Integer)
            _TitleRows = value
        End Set
    End Property

    ''' <summary>1st row of column headers</summary>
    Public Property FirstHeaderRow() As Integer
        Get
            ' The default leaves one blank row after the title block: 3 + 3 + 1 = 7 with default
            ' settings.
            If _FirstHeaderRow < 0 Then Return FirstTitleRow + TitleRows + 1
            Return _FirstHeaderRow
        End Get
        Set(ByVal value As Integer)
            _FirstHeaderRow = value
        End Set
    End Property

    ''' <summary>number of column headers</summary>
    Public Property HeaderRows() As Integer
        Get
            Return _HeaderRows
        End Get
        Set(ByVal value As Integer)
            _HeaderRows = value
        End Set
    End Property

    ReadOnly Property LastHeaderRow() As Integer
        Get
            ' No 1 is subtracted here, so with defaults this returns 7 + 1 = 8 and FirstDataRow
            ' becomes 9.
            Return FirstHeaderRow + HeaderRows
        End Get
    End Property

    '''<Summary>1st row of data</Summary>
    Public Property FirstDataRow() As Integer
        Get
            If _FirstDataRow < 0 Then Return LastHeaderRow + 1
            Return _FirstDataRow
        End Get
        Set(ByVal value As Integer)
            _FirstDataRow = value
        End Set
    End Property

    '''<summary>number of data rows</summary>
    Public Property DataRows() As Integer
        Get
            Return _DataRows
        End Get
        Set(ByVal value As Integer)
            _DataRows = value
        End Set
    End Property

    Public Property LastDataRow() As Integer
        Get
            ' With no data rows this is one above FirstDataRow (8 by default), so AutoSizeRows'
            ' LastRow < FirstRow guard does not fire.
            Return FirstDataRow + DataRows - 1
        End Get
        Set(ByVal value As Integer)
            ' Stores a count, not a row, so header and title settings must be final first. With
            ' FirstDataRow 9, assigning 20 gives DataRows = 12.
            _DataRows = value - FirstDataRow + 1
        End Set
    End Property

    '''<summary>1st col of row header</summary>
    Public Property FirstHeaderCol() As Integer
        Get
            ' The default skips one column past FirstCol: with FirstCol = 1, row headers start in
            ' column 2 and, with one header column, data starts in column 3.
            If _FirstHeaderCol < 0 Then Return _FirstCol + 1
            Return _FirstHeaderCol
        End Get
        Set(ByVal value As Integer)
            _FirstHeaderCol = value
        End Set
    End Property

    '''<Summary>number of col in row header</Summary>
    Public Property HeaderCols() As Integer
        Get
            Return _HeaderCols
        End Get
        Set(ByVal value As Integer)
            _HeaderCols = value
        End Set
    End Property

    Public Property LastHeaderCol() As Integer
        Get
            Return FirstHeaderCol + HeaderCols - 1
        End Get
        Set(ByVal value As Integer)
            ' Converts a column index into a count: FirstHeaderCol 2 and a value of 4 give 3
            ' header columns.
            _HeaderCols = value - FirstHeaderCol + 1
        End Set
    End Property

    '''<summary>1st col of data</summary>
    Public Property FirstDataCol() As Integer
        Get
            If _FirstDataCol < 0 Then Return LastHeaderCol + 1
            Return _FirstDataCol
        End Get
        Set(ByVal value As Integer)
            _FirstDataCol = value
        End Set
    End Property


    '''<summary>number of data columns</summary>
    Public Property DataCols() As Integer
        Get
            Return _DataCols
        End Get
        Set(ByVal value As Integer)
            _DataCols = value
        End Set
    End Property


    ''' <summary>last col of spreadsheet</summary>
    Public Property LastDataCol() As Integer
        Get
            ' With DataCols = 0 this is FirstDataCol - 1, which equals LastHeaderCol (2 by
            ' default).
            Return FirstDataCol + DataCols - 1
        End Get
        Set(ByVal value As Integer)
            DataCols = value - FirstDataCol + 1
        End Set
    End Property

    ReadOnly Property LastCol() As Integer
        Get
            Return LastDataCol
        End Get
    End Property

    ReadOnly Property LastRow() As Integer
        Get
            Return LastDataRow
        End Get
    End Property

    ReadOnly Property TotalRows() As Integer
        Get
            ' A difference, not a count: rows 1 through 8 give 7. TotalCols works the same way,
            ' and WriteTitle prints the rate type only when it exceeds 3.
            Return LastRow - FirstRow
        End Get
    End Property

    ReadOnly Property TotalCols() As Integer
        Get
            Return LastCol - FirstCol
        End Get
    End Property

    Public Property ReportView As IReportView
        Get
            Return _ReportView
        End Get
        Set(ByVal value As IReportView)
            _ReportView = value
        End Set
    End Property

    'Report properties
    Public Overridable Property Icon As Icon
        Get
            Return _Icon
        End Get
        Set(ByVal value As Icon)
            _Icon = value
        End Set
    End Property

    Private _ReportName As String
    Public Overridable Property ReportName As String
        Get
            ' A report without its own name is listed under its Title.
            If String.IsNullOrEmpty(_ReportName) Then
                Return Title
            End If
            Return _ReportName
        End Get
        Set(ByVal value As String)
            _ReportName = value
        End Set
    End Property

    Public Property Title As String
        Get
            Return _Title
        End Get
        Set(ByVal value As String)
            _Title = value
        End Set
    End Property

    Private _SubTitle As String = ""
    Public Property SubTitle As String
        Get
            Return _SubTitle
        End Get
        Set(ByVal value As String)
            _SubTitle = value
        End Set
    End Property

    ''' <summary>date report was created</summary>
    Public Property ReportDate() As Date
        Get
            Return _ReportDate
        End Get
        Set(ByVal value As Date)
            _ReportDate = value
        End Set
    End Property

    Public ReadOnly Property ReportDateFormat() As String
        Get
            ' Uses a 12-hour clock with an AM/PM marker; WriteTitle applies this format to
            ' ReportDate.
            If My.Settings.ShowReportTime Then
                Return "MM/dd/yyyy hh:mm tt"
            Else
                Return "MM/dd/yyyy"
            End If
        End Get
    End Property

    ''' <summary>use accrual or cash revenue basis.</summary>
    Public Property ReportBasis() As String
        Get
            Return _ReportBasis
        End Get
        Set(ByVal value As String)
            _ReportBasis = value
        End Set
    End Property

    ReadOnly Property FeatureLevel() As Integer
        Get
            Return _FeatureLevel
        End Get
    End Property

    ''' <summary>date range to include in report</summary>
    Public Overridable Property DateRange() As DateRange
        Get
            Return _DateRange
        End Get
        Set(ByVal value As DateRange)
            ' Stored as the application-wide last report date before the change check.
            ' InitParameters of a later report starts from this range.
            Services.Main.LastReportDate = value
            ' Compares references, so an equal but separate DateRange object still triggers a
            ' rebuild once the report is built.
            If value IsNot _DateRange Then
                _DateRange = value
                If _IsBuilt Then ReBuild()
            End If
        End Set
    End Property

    ''' <summary>jobs to include in report</summary>
    Public Overridable Property SelectedJobs() As List(Of Job)
        Get
            ' Lazily creates an empty list so callers need no null check. Adding items to the
            ' returned list does not rebuild; only assigning a list does.
            If _SelectedJobs Is Nothing Then _SelectedJobs = New List(Of Job)
            Return _SelectedJobs
        End Get
        Set(ByVal value As List(Of Job))
            _SelectedJobs = value
            If _IsBuilt Then ReBuild()
        End Set
    End Property

    Public Overridable Property SelectedJob() As Job
        Get
            If _SelectedJobs Is Nothing OrElse _SelectedJobs.Count = 0 Then Return Nothing
            Return _SelectedJobs(0)
        End Get
        Set(ByVal value As Job)
            ' Replaces the selection with exactly this job and calls ReBuild even if the report
            ' was never built. The existing list object is emptied rather than replaced, so any
            ' other holder of the same list sees the change.
            If _SelectedJobs Is Nothing Then
                _SelectedJobs = New List(Of Job)
            Else
                _SelectedJobs.Clear()
            End If
            _SelectedJobs.Add(value)
            ReBuild()
        End Set
    End Property

    Public Overridable Property SelectedAccounts As List(Of Account)
        Get
            If _SelectedAccounts Is Nothing Then _SelectedAccounts = New List(Of Account)
            Return _SelectedAccounts
        End Get
        Set(ByVal value As List(Of Account))
            ' As with jobs, assigning a list rebuilds a built report, while editing the list in
            ' place does not.
            _SelectedAccounts = value
            If _IsBuilt Then ReBuild()
        End Set
    End Property

    Public Overridable Property SelectedAccount As Account
        Get
            If _SelectedAccounts Is Nothing OrElse _SelectedAccounts.Count = 0 Then Return Nothing
            Return _SelectedAccounts(0)
        End Get
        Set(ByVal value As Account)
            ' Same pattern as SelectedJob: the list is emptied in place, refilled with one
            ' account, and the report is rebuilt unconditionally.
            If _SelectedAccounts Is Nothing Then
                _SelectedAccounts = New List(Of Account)
            Else
                _SelectedAccounts.Clear()
            End If
            _SelectedAccounts.Add(value)
            ReBuild()
        End Set
    End Property


    ''' <summary>Default value is Quote rate type, but this may be overridden when the report is viewing a budget.</summary>
    Public Overridable Property RateType As RateTypeEnum
        Get
            Return _RateType
        End Get
        Set(ByVal value As RateTypeEnum)
            ' Assigning the current value returns early, so reselecting the same rate type does
            ' not rebuild.
            If value = _RateType Then Return
            _RateType = value
            If _IsBuilt Then ReBuild()
        End Set
    End Property

    Public Overridable Property BudgetYear As String
        Get
            Return _BudgetYear
        End Get
        Set(ByVal value As String)
            If value = _BudgetYear Then Return
            _BudgetYear = value
            ' The new year is stored even when DateUtil.ParseBudgetYear returns Nothing for it;
            ' only the rebuild is skipped. Otherwise it rebuilds whether or not the report was
            ' built.
            If DateUtil.ParseBudgetYear(_BudgetYear) = Nothing Then Return
            ReBuild()
        End Set
    End Property

    Public Property EndDate As Date
        Get
            ' Defaults lazily to the current moment and keeps it, so later reads return the same
            ' time rather than a fresh Now.
            If _EndDate = Nothing Then _EndDate = Now
            Return _EndDate
        End Get
        Set(ByVal value As Date)
            If value = _EndDate Then Return
            _EndDate = value
            ' Assigning Nothing stores it without rebuilding; the next read then replaces it with
            ' Now.
            If _EndDate = Nothing Then Return
            ReBuild()
        End Set
    End Property

    ''' <summary>
    ''' These capability flags are read by WriteTitle, to choose the third title line, and by
    ''' ValidateParameters, to require jobs.
    ''' </summary>
    Public Overridable ReadOnly Property SupportsDateRange As Boolean
        Get
            Return True
        End Get
    End Property
    Public Overridable ReadOnly Property SupportsRateType As Boolean
        Get
            Return False
        End Get
    End Property

    Public Overridable ReadOnly Property SupportsMultipleJobs() As Boolean
        Get
            Return False
        End Get
    End Property
    Public Overridable ReadOnly Property SupportsSingleJob() As Boolean
        Get
            Return False
        End Get
    End Property
    Public Overridable ReadOnly Property SupportsSingleAccount() As Boolean
        Get
            Return False
        End Get
    End Property
    Public Overridable ReadOnly Property SupportsReportSetup As Boolean
        Get
            Return False
        End Get
    End Property
    Public Overridable ReadOnly Property SupportsBudgetYear() As Boolean
        Get
            Return False
        End Get
    End Property
    Public Overridable ReadOnly Property SupportsEndDate() As Boolean
        Get
            Return False
        End Get
    End Property

    Public Overridable ReadOnly Property ReportSetupCaption
        Get
            Return "Report Setup"
        End Get
    End Property
#End Region

#Region "Shared Properties"
    Public ReadOnly Property Workbook() As IWorkbook
        Get
            Return _Workbook
        End Get
    End Property

    Public ReadOnly Property Worksheet() As IWorksheet
        Get
            ' Reports draw on the first sheet. CreateWorkbook makes new workbooks with a single
            ' sheet.
            Return Workbook.Worksheets(0)
        End Get
    End Property

#End Region

#Region "Shared Methods"

    ''' <summary>
    ''' Assigns fields directly, so no setter-driven rebuild fires. OnInitParameters runs last, so a
    ''' subclass's values override these defaults.
    ''' </summary>
    Public Sub InitParameters()
        _Title = "Report"
        SubTitle = ""
        _ReportBasis = "Accrual"
        _ReportDate = Now
        _DateRange = Services.Main.LastReportDate
        _SelectedJobs = Services.Model.SelectedJobs
        _RateType = RateTypeEnum.QuoteRate
        OnInitParameters()
    End Sub
    Public MustOverride Sub OnInitParameters()

    'builds report calculations
    Public MustOverride Function Calculate() As Boolean

    Public MustOverride Sub OnBuildReport()

    Public Function Build() As Boolean
        ' Stops at the first step that returns False. Calculate runs before the workbook is
        ' created or cleared, so on a first build it cannot use Worksheet.
        If Not ValidateParameters() Then Return False

        If Not Calculate() Then Return False
        If Not CreateWorkbook() Then Return False
        If Not GetLock() Then Return False

        ' BuildReport reports exceptions inside the sheet and still returns True, so a failing
        ' OnBuildReport still reaches ReleaseLock and sets _IsBuilt.
        If Not BuildReport() Then Return False

        ReleaseLock()
        _IsBuilt = True

        Return True
    End Function

    Public Overridable Function ValidateParameters() As Boolean
        ' Only job-based reports are checked: if the model has no jobs, the user gets an alert and
        ' Build stops before Calculate.
        If SupportsMultipleJobs OrElse SupportsSingleJob Then
            If Services.Model.Jobs.Count = 0 Then
                Dim msg = "This is a contract based report.  You will need to create a Customer in QuickBooks for each of your Contracts in order to view this report."
                Dim cmd = New AlertCommand() With {.Message = msg}
                cmd.Execute()
                Return False
            End If
        End If
        Return True
    End Function

    Public Overridable Sub ClearCache()
    End Sub

    Public Overridable Function CreateWorkbook() As Boolean
        ' The workbook set is created once per report instance and reused; later calls only clear
        ' the used range of each sheet.
        If _Workbookset Is Nothing Then
            'Spreadsheet stuff
            _Workbookset = Factory.GetWorkbookSet()
            _Workbookset.SheetsInNewWorkbook = 1
            _Workbookset.DefaultFontName = My.Settings.FontName
            _Workbookset.DefaultFontSize = My.Settings.FontSize
            _Workbook = _Workbookset.Workbooks.Add
            ' Formulas calculate with full stored precision, not with values rounded by number
            ' formats such as currency.
            _Workbook.PrecisionAsDisplayed = False

        End If

        ' Locks around the clear; Build then takes the lock again for BuildReport.
        GetLock()

        For Each WS As IWorksheet In _Workbook.Worksheets
            WS.UsedRange.Clear()
        Next

        ReleaseLock()
        Return True
    End Function

    Public Overridable Function BuildReport() As Boolean
        Try
            OnBuildReport()

            'must call afterwards to save the value of r
            LastDataRow = r

            ' FinishFormat relies on the LastDataRow just stored, because LastRow and the autofit
            ' ranges derive from it.
            FinishFormat()
            Return True
        Catch ex As Exception
            ' On any error the message replaces cell A1 in gray. The method still returns True, so
            ' the error shows in the report instead of as an empty sheet.
            Worksheet.Cells(0, 0).Value = ex.Message
            Worksheet.Cells(0, 0).Font.Color = SpreadsheetGear.Color.FromArgb(128, 128, 128)
            Worksheet.Cells(0, 0).Columns.AutoFit()
            Return True
        End Try
    End Function

    Public Overridable Sub FinishFormat()
        ' Runs before the font reset below, so any font size this hook sets on cells in that block
        ' is overwritten.
        OnFinishFormat()

        ' Resets font name and size across the block, discarding earlier size changes such as
        ' SetStyle's "big" or "small". Sizes meant to survive belong in ApplyStyles or later
        ' steps.
        SetWorksheetFont()
        ApplyStyles()

        ' With the default layout, AutoSizeColumns starts at column 2, so these 1-unit widths for
        ' columns 0 and 1 are not refitted.
        Worksheet.Cells(0, 0).ColumnWidth = 1
        Worksheet.Cells(0, 1).ColumnWidth = 1
        Worksheet.Cells(0, 0).RowHeight = 1

        AutoSizeColumns()
        AutoSizeRows()
        ' Written after SetWorksheetFont, so the enlarged title font set in WriteTitle is kept.
        WriteTitle()
        If My.Settings.HideEmptyColumns Then HideEmptyColumns()
        If My.Settings.HideEmptyRows Then HideEmptyRows()

        WriteNote()

        ' Print titles use LastHeaderRow and LastHeaderCol, so any layout change a subclass makes
        ' must happen before this step.
        SetPageLayout()
        SetViewMode()
    End Sub
    Public Overridable Sub OnFinishFormat()

    End Sub

    Public Overridable Sub SetWorksheetFont()
        ' Spans from A1 through the cell at the used range's row and column counts, so the block
        ' always starts at the sheet origin.
        Worksheet.Cells(0, 0, Worksheet.UsedRange.RowCount, Worksheet.UsedRange.ColumnCount).Font.Name = My.Settings.FontName
        Worksheet.Cells(0, 0, Worksheet.UsedRange.RowCount, Worksheet.UsedRange.ColumnCount).Font.Size = My.Settings.FontSize
    End Sub
    Public Overridable Sub ApplyStyles()
    End Sub


    Public Sub SetStyle(ByVal r1 As Integer, ByVal c1 As Integer, ByVal ParamArray Styles() As String)
        SetStyle(Worksheet.Cells(r1, c1), Styles)
    End Sub

    Public Sub SetStyle(ByVal r1 As Integer, ByVal c1 As Integer, ByVal r2 As Integer, ByVal c2 As Integer, ByVal ParamArray Styles() As String)
        SetStyle(Worksheet.Cells(r1, c1, r2, c2), Styles)
    End Sub

    ''' <summary>apply named styles to cells.</summary>
    Public Sub SetStyle(ByVal Range As IRange, ByVal ParamArray Styles() As String)
        For Each Style As String In Styles
            ' Names match case-insensitively and unknown names are ignored. When two names set the
            ' same attribute the later wins, so "left", "right" ends right-aligned.
            Select Case Style.ToLower
                Case "bold"
                    Range.Font.Bold = True
                Case "underline"
                    Range.Font.Underline = UnderlineStyle.Single
                Case "italic"
                    Range.Font.Italic = True
                Case "subtotal"
                    ' "subtotal" draws a single line above the range and "total" a double line
                    ' below it, so both can apply to one range.
                    Range.Borders(BordersIndex.EdgeTop).LineStyle = LineStyle.Continuous
                Case "total"
                    Range.Borders(BordersIndex.EdgeBottom).LineStyle = LineStyle.Double
                Case "percent"
                    Range.NumberFormat = FormatStrings.Percentage
                Case "currency"
                    Range.NumberFormat = FormatStrings.Currency
                Case "date"
                    Range.NumberFormat = FormatStrings.StandardDate
                Case "rightaligneddate"
                    Range.NumberFormat = FormatStrings.RightAlignedDate
                Case "big"
                    ' Scaled from the workbook set's default size, not the cell's current size.
                    ' With a default of 10, "big" gives 12 and "small" 8, and applying "big" twice
                    ' still gives 12.
                    Range.Font.Size = Workbook.WorkbookSet.DefaultFontSize * 1.2
                Case "small"
                    Range.Font.Size = Workbook.WorkbookSet.DefaultFontSize * 0.8
                Case "left"
                    Range.HorizontalAlignment = HAlign.Left
                Case "right"
                    Range.HorizontalAlignment = HAlign.Right
                Case "center"
                    Range.HorizontalAlignment = HAlign.Center
                Case "integer"
                    Range.NumberFormat = FormatStrings.WholeNumber
            End Select
        Next
    End Sub

    Public Overridable Sub AutoSizeRows()
        ' Skips sizing when LastRow is above FirstRow or LastCol is at most FirstCol. With
        ' defaults LastRow is 8 and LastCol 2, so it proceeds even with no data.
        If FirstHeaderRow < 0 OrElse FirstHeaderCol < 0 OrElse LastRow < FirstRow OrElse LastCol <= FirstCol Then
            Return
        End If

        ' Top alignment covers the whole used range, title block included, before rows are fitted
        ' to their tallest cell.
        Worksheet.UsedRange.VerticalAlignment = VAlign.Top
        Worksheet.Cells(FirstHeaderRow, FirstHeaderCol, LastRow, LastCol).Rows.AutoFit()
    End Sub
    Public Overridable Sub AutoSizeColumns()
        If FirstHeaderRow < 0 OrElse FirstHeaderCol < 0 OrElse LastRow < FirstRow OrElse LastCol <= FirstCol Then
            Return
        End If

        ' Fitting starts at the header row, so title lines above it do not drive column widths.
        Worksheet.Cells(FirstHeaderRow, FirstHeaderCol, LastRow, LastCol).Columns.AutoFit()
    End Sub

    Public Overridable Sub HideEmptyColumns()

    End Sub
    Public Overridable Sub HideEmptyRows()

    End Sub
    ''' <summary>
    ''' Subclasses can override this alone to change orientation while keeping the print titles from
    ''' SetPageLayout.
    ''' </summary>
    Public Overridable Sub SetPageOrientation()
        Worksheet.PageSetup.Orientation = PageOrientation.Landscape
    End Sub
    Public Overridable Sub SetPageLayout()
        SetPageOrientation()
        ' Rows 0 through LastHeaderRow and columns 0 through LastHeaderCol repeat on every printed
        ' page. With defaults that is rows 0–8 and columns 0–2: the title block, headers and row
        ' labels.
        Worksheet.PageSetup.PrintTitleRows = Worksheet.Cells(0, 0, LastHeaderRow, 0).Address
        Worksheet.PageSetup.PrintTitleColumns = Worksheet.Cells(0, 0, 0, LastHeaderCol).Address
    End Sub

    Public Overridable Sub SetViewMode()
        ' Gridlines, headings and tabs show only in worksheet view mode; with no attached view
        ' they are hidden.
        If ReportView IsNot Nothing AndAlso ReportView.ViewMode = ViewModeEnum.Worksheet Then
            Worksheet.WindowInfo.DisplayGridlines = True
            Worksheet.WindowInfo.DisplayHeadings = True
            Workbook.WindowInfo.DisplayWorkbookTabs = True
        Else
            Worksheet.WindowInfo.DisplayGridlines = False
            Worksheet.WindowInfo.DisplayHeadings = False
            Workbook.WindowInfo.DisplayWorkbookTabs = False
        End If
    End Sub
    Public Overridable Sub WriteTitle()
        WriteTitle(Workbook.Worksheets(0), Title)
    End Sub

    Public Overridable Sub WriteTitle(ByVal Worksheet As IWorksheet, ByVal Title As String)
        ' The leading apostrophe stores the date as text in ReportDateFormat rather than as a date
        ' value the cell would format itself.
        Worksheet.Cells(FirstRow, FirstCol).Value = "'" & ReportDate.ToString(ReportDateFormat)
        Worksheet.Cells(FirstRow, FirstCol).HorizontalAlignment = HAlign.Left

        If Not String.IsNullOrEmpty(ReportBasis) Then
            Worksheet.Cells(FirstRow + 1, FirstCol).Value = ReportBasis & " Basis"
        End If

        ' The rate type goes in the top-right cell only when the report spans at least five
        ' columns, e.g. FirstCol 1 to LastCol 5 gives TotalCols 4.
        If SupportsRateType AndAlso TotalCols > 3 Then
            Worksheet.Cells(FirstRow, LastCol).Value = RateType.ToString & " Rates"
        End If

        ' The title block is three lines: Title, the company name, then a third line chosen below.
        Worksheet.Cells(FirstTitleRow, FirstCol).Value = Title
        Worksheet.Cells(FirstTitleRow, FirstCol).Font.Size = Worksheet.WorkbookSet.DefaultFontSize * 1.2
        Worksheet.Cells(FirstTitleRow + 1, FirstCol).Value = Services.Model.Company.Name

        ' Precedence for the third line: SubTitle, then the date range, then "As of" the end date,
        ' then the budget year. If no flag applies, the line stays empty.
        If Not String.IsNullOrEmpty(SubTitle) Then
            Worksheet.Cells(FirstTitleRow + 2, FirstCol).Value = SubTitle
        Else
            If SupportsDateRange Then
                Worksheet.Cells(FirstTitleRow + 2, FirstCol).Value = DateRange.ToString
            ElseIf SupportsEndDate Then
                If DateRange Is Nothing OrElse Not SupportsDateRange Then
                    ' {0:d} uses the current culture's short date pattern.
                    Worksheet.Cells(FirstTitleRow + 2, FirstCol).Value = String.Format("As of {0:d}", EndDate)
                Else
                    Worksheet.Cells(FirstTitleRow + 2, FirstCol).Value = DateRange.ToString
                End If
            ElseIf SupportsBudgetYear Then
                Worksheet.Cells(FirstTitleRow + 2, FirstCol).Value = String.Format("Budget Year {0}", BudgetYear)
            End If
        End If

        For i As Integer = 0 To 2
            ' Each title line is merged from FirstCol to LastCol only when that spans at least
            ' three columns; the first cell is bolded and centred either way.
            If LastCol > FirstCol + 1 Then
                Worksheet.Cells(FirstTitleRow + i, FirstCol, FirstTitleRow + i, LastCol).Merge()
            End If
            Worksheet.Cells(FirstTitleRow + i, FirstCol).Font.Bold = True
            Worksheet.Cells(FirstTitleRow + i, FirstCol).HorizontalAlignment = HAlign.Center
        Next

    End Sub

    ''' <summary>
    ''' Positions come from the used range instead of the layout properties. With six used columns
    ''' li is 5, so the basis column is 5 and title rows merge across columns 0–4. With four, li is
    ''' 3, the basis column is 4, and title rows merge across 0–3.
    ''' </summary>
    Public Overridable Sub WriteTitle_OLD(ByVal Worksheet As IWorksheet, ByVal Title As String)
        Dim li As Integer = Worksheet.UsedRange.ColumnCount - 1

        If li > 1 Then
            If li > 3 Then
                _BasisColumn = li
                li -= 1
            Else
                _BasisColumn = li + 1
            End If

            Worksheet.Cells(FirstTitleRow, FirstCol).Value = Title
            Worksheet.Cells(FirstTitleRow + 1, FirstCol).Value = Services.Model.Company.Name
            Worksheet.Cells(FirstTitleRow + 2, FirstCol).Value = DateRange.ToString
            For i As Integer = 0 To 2
                If li > 2 Then Worksheet.Cells(FirstTitleRow + i, 0, FirstTitleRow + i, li).Merge()
                Worksheet.Cells(FirstTitleRow + i, 0).Font.Bold = True
                Worksheet.Cells(FirstTitleRow + i, 0).HorizontalAlignment = HAlign.Center
            Next
            Worksheet.Cells(0, _BasisColumn).Value = ReportDate.ToString(ReportDateFormat)
            Worksheet.Cells(0, _BasisColumn).HorizontalAlignment = HAlign.Left
            If Not String.IsNullOrEmpty(ReportBasis) Then
                Worksheet.Cells(1, _BasisColumn).Value = ReportBasis & " Basis"
            End If
            Worksheet.Cells(0, _BasisColumn, 1, _BasisColumn).Columns.AutoFit()
        End If
    End Sub

    ''' <summary>
    ''' Both lock helpers always return True and need CreateWorkbook to have run first; each GetLock
    ''' needs a matching ReleaseLock.
    ''' </summary>
    Public Function GetLock() As Boolean
        _Workbookset.GetLock()
        Return True
    End Function

    Public Function ReleaseLock() As Boolean
        _Workbookset.ReleaseLock()
        Return True
    End Function

    Public Overridable Sub ReBuild()
        ' A report never built has no workbook set, so this step is skipped and Build creates one.
        ' Otherwise the sheets are cleared here and again in CreateWorkbook.
        If _Workbookset IsNot Nothing Then
            GetLock()

            For Each WS As IWorksheet In _Workbookset.Workbooks(0).Worksheets
                WS.UsedRange.Clear()
            Next

            ReleaseLock()
        End If

        ' ClearCache runs before Build, so subclass cached results are dropped ahead of the next
        ' Calculate.
        ClearCache()
        Build()
    End Sub

    Public Function Indent(ByVal Text As String, ByVal Level As Integer) As String
        ' Two spaces per level: level 3 prefixes 6 spaces. Zero or negative levels return the text
        ' unchanged.
        If Level <= 0 Then Return Text
        Dim p As System.Text.StringBuilder = New System.Text.StringBuilder
        p.Append(" "c, Level * 2)
        p.Append(Text)
        Return p.ToString
    End Function

    Public Overridable Sub EditReportSetup()
    End Sub

    Public Overridable Sub WriteNote()
    End Sub

    Public Overridable Function GetExportFilename() As String
        ' A Title of "Job Cost" gives "Job Cost.xlsx".
        Return Title & ".xlsx"
    End Function

    Public Sub ToggleFreezePanes()
        GetLock()
        Try
            ' When freezing with the active cell in the first two rows and columns, the first data
            ' cell is selected first; with defaults that is zero-based row 9, column 3 (D10).
            ' Errors are swallowed, and Finally always releases the lock.
            If Worksheet.WindowInfo.FreezePanes Then
                Worksheet.WindowInfo.FreezePanes = False
            Else
                If Worksheet.WindowInfo.ActiveCell.Row < 2 AndAlso Worksheet.WindowInfo.ActiveCell.Column < 2 Then
                    Worksheet.Cells(adr(FirstDataRow, FirstDataCol)).Select()
                End If
                Worksheet.WindowInfo.FreezePanes = True
            End If
        Catch ex As Exception
        Finally
            ReleaseLock()
        End Try

    End Sub
#End Region

#Region "Address Helpers"
    ''' <summary>
    ''' Rows and columns are zero-based, so adr(0, 0) is the address of A1.
    ''' </summary>
    Protected Function adr(ByVal Row As Integer, ByVal Column As Integer) As String
        Return Worksheet.Cells(Row, Column).Address
    End Function

    Protected Function adr(ByVal Sheet As IWorksheet, ByVal Row As Integer, ByVal Column As Integer) As String
        ' Quoting the sheet name keeps the reference valid when the name has spaces: a sheet named
        ' Sheet 1 yields 'Sheet 1'! followed by the cell address.
        Return String.Format("'{0}'!{1}", Sheet.Name, Sheet.Cells(Row, Column).Address)
    End Function


    Protected Function adr(ByVal Sheet As IWorksheet) As String
        ' The top-left cell of the sheet; the Schedule overload below uses the origin of the
        ' schedule's worksheet.
        Return adr(Sheet, 0, 0)
    End Function


    Protected Function adr(ByVal Schedule As Schedule) As String
        Return adr(Schedule.Worksheet)
    End Function

    Protected Function adr(ByVal R1 As Integer, ByVal C1 As Integer, ByVal R2 As Integer, ByVal C2 As Integer) As String
        Return Worksheet.Cells(R1, C1, R2, C2).Address
    End Function

    Protected Function adr(ByVal Sheet As IWorksheet, ByVal Address As String) As String
        Return String.Format("'{0}'!{1}", Sheet.Name, Address)
    End Function

    ''' <summary>
    ''' R2 and C2 default to -1, and any end before the start is clamped to it. fSum(5, 3) yields a
    ''' plain reference to D6, and a reversed range shrinks to its start rather than swapping, while
    ''' fSum(5, 3, 9, 3) yields a SUM over D6 through D10.
    ''' </summary>
    Protected Function fSum(ByVal R1 As Integer, ByVal C1 As Integer, Optional ByVal R2 As Integer = -1, Optional ByVal C2 As Integer = -1) As String
        'return sum of  range with handling when the range is one cell

        If R2 < R1 Then R2 = R1
        If C2 < C1 Then C2 = C1

        If R1 = R2 And C1 = C2 Then
            Return "=" & adr(R1, C1)
        Else
            Return String.Format("=SUM({0})", Worksheet.Cells(R1, C1, R2, C2).Address)
        End If
    End Function

    ''' <summary>
    ''' Ascending contiguous columns such as {3, 4, 5} collapse to one SUM range. Others such as {3,
    ''' 5, 8} become cell references joined by +. A negative row or an empty list returns an empty
    ''' string, not a formula.
    ''' </summary>
    Protected Function fSum(ByVal Row As Integer, ByVal Cols As List(Of Integer)) As String
        If Row < 0 OrElse Cols Is Nothing OrElse Cols.Count = 0 Then Return String.Empty
        If IsContiguous(Cols) Then
            Return fSum(Row, Cols(0), Row, Cols(Cols.Count - 1))
        End If

        Dim p As New Text.StringBuilder
        p.Append("=")
        For i As Integer = 0 To Cols.Count - 1
            If i > 0 Then p.Append("+")
            p.Append(Worksheet.Cells(Row, Cols(i)).Address)
        Next
        Return p.ToString()
    End Function

    Protected Function fSum(ByVal Rows As List(Of Integer), ByVal Col As Integer) As String
        If Col < 0 OrElse Rows Is Nothing OrElse Rows.Count = 0 Then Return String.Empty

        ' A single row returns a plain reference; gaps produce a + chain as in the column
        ' overload.
        If Rows.Count = 1 Then
            Return "=" & adr(Rows(0), Col)
        ElseIf IsContiguous(Rows) Then
            Return fSum(Rows(0), Col, Rows(Rows.Count - 1), Col)
        End If
        Dim p As New Text.StringBuilder
        p.Append("=")
        For i As Integer = 0 To Rows.Count - 1
            If i > 0 Then p.Append("+")
            p.Append(adr(Rows(i), Col))
        Next
        Return p.ToString()
    End Function

    Protected Function fAdd(ByVal R1 As Integer, ByVal C1 As Integer, Optional ByVal R2 As Integer = -1, Optional ByVal C2 As Integer = -1) As String
        ' Only negative values are replaced, so fAdd(r, c) adds a cell to itself. fDiff(4, 2, 4,
        ' 3) gives C5 minus D5.
        If R2 < 0 Then R2 = R1
        If C2 < 0 Then C2 = C1

        Return String.Format("={0}+{1}", Worksheet.Cells(R1, C1).Address, Worksheet.Cells(R2, C2).Address)
    End Function
    Protected Function fDiff(ByVal R1 As Integer, ByVal C1 As Integer, Optional ByVal R2 As Integer = -1, Optional ByVal C2 As Integer = -1) As String
        If R2 < 0 Then R2 = R1
        If C2 < 0 Then C2 = C1

        Return String.Format("={0}-{1}", Worksheet.Cells(R1, C1).Address, Worksheet.Cells(R2, C2).Address)
    End Function
    Protected Function fDiv(ByVal R1 As Integer, ByVal C1 As Integer, ByVal R2 As Integer, ByVal C2 As Integer) As String
        ' The second cell is the divisor; when it is 0 the formula yields 0 instead of a #DIV/0!
        ' error.
        Return String.Format("=if({1}=0,0,{0}/{1})", Worksheet.Cells(R1, C1).Address, Worksheet.Cells(R2, C2).Address)
    End Function

    Protected Function fMult(ByVal R1 As Integer, ByVal C1 As Integer, ByVal R2 As Integer, ByVal C2 As Integer) As String
        Return String.Format("={0}*{1}", Worksheet.Cells(R1, C1).Address, Worksheet.Cells(R2, C2).Address)
    End Function

    ''' <summary>
    ''' Each fRef overload returns the matching adr address prefixed with "=", so the cell mirrors
    ''' another cell or range.
    ''' </summary>
    Protected Function fRef(ByVal Row As Integer, ByVal Column As Integer) As String
        Return "=" & adr(Row, Column)
    End Function

    Protected Function fRef(ByVal Sheet As IWorksheet, ByVal Row As Integer, ByVal Column As Integer) As String
        Return "=" & adr(Sheet, Row, Column)
    End Function

    Protected Function fRef(ByVal R1 As Integer, ByVal C1 As Integer, ByVal R2 As Integer, ByVal C2 As Integer) As String
        Return "=" & adr(R1, C1, R2, C2)
    End Function
    Protected Function fRef(ByVal Sheet As IWorksheet, ByVal Address As String) As String
        Return "=" & adr(Sheet, Address)
    End Function

    ''' <summary>
    ''' True for empty and one-item lists; each item must be exactly one more than the previous. {2,
    ''' 3, 4} passes, while descending {4, 3} or duplicate {2, 2, 3} fail and make fSum fall back to
    ''' + chains.
    ''' </summary>
    Protected Function IsContiguous(ByVal List As List(Of Integer)) As Boolean
        For i As Integer = 1 To List.Count - 1
            If List(i) <> List(i - 1) + 1 Then Return False
        Next
        Return True
    End Function
#End Region

End Class
