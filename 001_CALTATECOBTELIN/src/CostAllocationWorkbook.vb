' Builds a cost-allocation report as a SpreadsheetGear workbook and shows it, with toolbar
' commands for export, printing, page setup, chart and colour toggles, and date-range changes.
' Each build first recalculates the model's rates for the current date range. It then creates a
' fresh workbook whose only sheet is "Final Costs", writes one sheet per allocation center, then
' one per pool, and fills "Final Costs" last. The Refs dictionary maps each written component id
' to its sheet-qualified cell, so later sheets can use formulas that link back to earlier ones;
' this is why the order of sheets matters. ColorTable gives each id the same colour on every sheet
' and across rebuilds.
Imports System.Text
Imports SpreadsheetGear
Imports SpreadsheetGear.Data
Imports SpreadsheetGear.Drawing
Imports SpreadsheetGear.Charts
Imports SpreadsheetGear.Shapes
Imports SpreadsheetGear.Windows.Forms

Public Class CostAllocationWorkbook
    Implements IView

#Region " Member Variables "
    ''' <summary>
    ''' Created again on every build by CreateWorkbook; GetLock and ReleaseLock on this class lock
    ''' this set, so they work only after a build has run.
    ''' </summary>
    Private _Workbookset As IWorkbookSet
    Private _Workbook As IWorkbook
    ''' <summary>
    ''' Loaded lazily through the DateRange property and replaced when the date-range tool closes
    ''' with a different instance.
    ''' </summary>
    Private _DateRange As DateRange
    Private _ShowCharts As Boolean = True
    Private _ShowColors As Boolean = True
    Private _ViewMode As ViewModeEnum = ViewModeEnum.Report
    ''' <summary>
    ''' Name of the sheet that was active before a rebuild. BuildWorkbook reactivates it, or falls
    ''' back to sheet 0 when it is empty or no longer exists.
    ''' </summary>
    Private _SelectedSheet As String = ""
#End Region

#Region " Variables "
    ''' <summary>
    ''' Zero-based SpreadsheetGear row and column indexes. Titles use rows 1 to 3 (Excel rows 2 to
    ''' 4), headers start at row 5 (Excel row 6), and column 0 (A) stays empty because names go in
    ''' column B.
    ''' </summary>
    Private rTitle As Integer = 1
    Private rHeader As Integer = 5
    Private cName As Integer = 1
    Private cCost As Integer = 2
    Private cRate As Integer = 3
    Private cAllocation As Integer = 4
    Private cSource As Integer = 5
    Private cDest As Integer = 6
    Private cChart = 7
    ''' <summary>
    ''' Maps a component id to a sheet-qualified address such as "'Sheet'!$C$7". It is reset on each
    ''' build and filled as rows are written; Dictionary.Add throws if the same id is added twice in
    ''' one build.
    ''' </summary>
    Private Refs As New Dictionary(Of String, String)
#End Region

#Region " Charting Variables "
    ''' <summary>
    ''' Keyed by component ids, pool ids and the literal "TotalDirectCosts". Entries are only ever
    ''' added, so colours stay the same across refreshes of this form.
    ''' </summary>
    Private ColorTable As New Dictionary(Of String, Color)
    Private BaseColors As List(Of Color)
    ''' <summary>
    ''' Starts at -1 so the first NextBaseColor call returns index 0.
    ''' </summary>
    Private BaseColorIndex As Integer
#End Region

#Region " Properties "

    Public Property DateRange() As DateRange
        Get
            ' When no range has been set, the range is read from the stored setting, with the
            ' current fiscal month as the fallback.
            If _DateRange Is Nothing Then
                _DateRange = DateRange.FromStorageString(My.Settings.ReportDateRange, New DateRange(DateMacroEnum.CurrentFiscalMonth))
            End If
            Return _DateRange
        End Get
        Set(ByVal value As DateRange)
            _DateRange = value
        End Set
    End Property

    Public ReadOnly Property ConnectionRequired() As Boolean Implements IView.ConnectionRequired
        Get
            Return True
        End Get
    End Property

#End Region

#Region " IView Functions "
    ''' <summary>
    ''' Charts are switched on again each time the form loads, and the workbook is built at once.
    ''' </summary>
    Private Sub CostAllocationWorkbook_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Icon = My.Resources.chart_pie2
        _ShowCharts = True
        BuildWorkbook()
    End Sub
    Public Sub Display(ByVal Parms As CommandParameterCollection) Implements IView.Display
    End Sub

    Public ReadOnly Property FeatureLevel() As Integer Implements IView.FeatureLevel
        Get
            Return 0
        End Get
    End Property
    Public Sub Init(ByVal Config As System.Xml.XmlElement) Implements IView.Init
        ' Toolbars come from the "ui:Toolbars" node of the view's config. The date-range tool is
        ' then seeded with the current range, which may trigger the lazy load in DateRange.
        Dim tb As ToolbarBuilder = New ToolbarBuilder
        tb.Config = UIConfig.SelectSingleNode(Config, "ui:Toolbars")
        tb.Manager = Me.ToolbarManager
        tb.Owner = Me
        tb.ResourceManager = My.Resources.ResourceManager
        tb.Build()
        Me.tbDateRange.DateRange = Me.DateRange
    End Sub

    ''' <summary>
    ''' Each tool's Tag holds a command string. For a state button, the "[Value]" placeholder
    ''' becomes "True" or "False" from its checked state, so a Tag of "Cmd([Value])" runs as
    ''' "Cmd(True)" when the button is checked.
    ''' </summary>
    Private Sub ToolbarManager_ToolClick(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinToolbars.ToolClickEventArgs) Handles ToolbarManager.ToolClick
        Dim Tool As Infragistics.Win.UltraWinToolbars.ToolBase = Me.GetTool(e.Tool.Key)
        If Tool IsNot Nothing AndAlso Tool.Tag IsNot Nothing Then
            Dim Action As String = Tool.Tag
            If Not String.IsNullOrEmpty(Action) Then
                If TypeOf e.Tool Is Infragistics.Win.UltraWinToolbars.StateButtonTool Then
                    Action = Action.Replace("[Value]", DirectCast(e.Tool, Infragistics.Win.UltraWinToolbars.StateButtonTool).Checked.ToString())
                End If
                CommandProcessor.Execute(Action)
            End If
        End If
    End Sub
    Private Function GetTool(ByVal Key As String) As Infragistics.Win.UltraWinToolbars.ToolBase
        ' IndexOf returns a negative index for an unknown key, so the function returns Nothing
        ' instead of throwing.
        Dim ix As Integer = Me.ToolbarManager.Tools.IndexOf(Key)
        If ix >= 0 Then
            Return Me.ToolbarManager.Tools.Item(ix)
        End If
        Return Nothing
    End Function


    Public Sub ExportToExcel()
        Dim fd As New SaveFileDialog
        fd.Filter = ExcelUtil.FileDialogFilter
        fd.FileName = "Cost Allocation.xlsx"
        ' The file format is chosen from the extension the user picks. The lock is released in
        ' Finally even if SaveAs throws.
        If fd.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
            Me.wv.GetLock()
            Try
                Me.wv.ActiveWorkbook.SaveAs(fd.FileName, ExcelUtil.FileFormatFromName(fd.FileName))
            Finally
                Me.wv.ReleaseLock()
            End Try
        End If
    End Sub
    Public Sub RefreshReport()
        Try
            ' The active sheet name is captured under the lock so the rebuild can restore the
            ' user's place. Any failure just clears the name, and the rebuild then starts on sheet
            ' 0.
            Me.wv.GetLock()
            If Me.wv.ActiveWorksheet Is Nothing Then
                Me._SelectedSheet = ""
            Else
                Me._SelectedSheet = Me.wv.ActiveWorksheet.Name
            End If
        Catch ex As Exception
            Me._SelectedSheet = ""
        Finally
            Me.wv.ReleaseLock()
        End Try
        Me.BuildWorkbook()
    End Sub
    Public Sub FileSave()
        Me.ExportToExcel()
    End Sub
    Public Sub PrintPreview()
        Me.wv.PrintPreview()
    End Sub
    Public Sub Print()
        Me.wv.Print(True)
    End Sub
    Public Sub PageSetup()
        Me.wv.GetLock()
        ' Page setup is read from and written to only the first worksheet.
        Dim pgs As IPageSetup = Me.wv.ActiveWorkbook.Worksheets(0).PageSetup
        Dim psvd As New System.Drawing.Printing.PageSettings
        If pgs.Orientation = PageOrientation.Landscape Then
            psvd.Landscape = True
        Else
            psvd.Landscape = False
        End If
        ' SpreadsheetGear margins are in points (1/72 inch), while PageSettings uses hundredths of
        ' an inch. A 36 pt margin becomes 36*100/72 = 50, and 50 is converted back to 50*72/100 =
        ' 36 pt.
        psvd.Margins.Left = CInt(pgs.LeftMargin * 100 / 72)
        psvd.Margins.Top = CInt(pgs.TopMargin * 100 / 72)
        psvd.Margins.Right = CInt(pgs.RightMargin * 100 / 72)
        psvd.Margins.Bottom = CInt(pgs.BottomMargin * 100 / 72)

        Dim dlg As New PageSetupDialog() With {
            .PageSettings = psvd
        }
        If dlg.ShowDialog() = DialogResult.OK Then
            If psvd.Landscape Then
                pgs.Orientation = PageOrientation.Landscape
            Else
                pgs.Orientation = PageOrientation.Portrait
            End If
            pgs.LeftMargin = psvd.Margins.Left * 72 / 100
            pgs.TopMargin = psvd.Margins.Top * 72 / 100
            pgs.RightMargin = psvd.Margins.Right * 72 / 100
            pgs.BottomMargin = psvd.Margins.Bottom * 72 / 100
        End If
        Me.wv.ReleaseLock()
    End Sub
#End Region

#Region " CostAllocation Functions "
    Public Sub TogglePieCharts()
        ' Both toggles take effect only through a full rebuild, because charts and fills are
        ' decided while the sheets are written.
        _ShowCharts = Not _ShowCharts
        Me.RefreshReport()
    End Sub
    Public Sub ToggleColors()
        _ShowColors = Not _ShowColors
        Me.RefreshReport()
    End Sub

    Private Sub BuildWorkbook()
        ' Rates must be calculated for the current date range before any sheet reads allocations
        ' or amounts.
        Call Me.Calculate()
        Call Me.CreateWorkbook()

        wv.GetLock()
        Try
            wv.ActiveWorkbookSet = _Workbookset
            ' Allocation centers are written before pools so their Refs entries already exist when
            ' pool sheets look them up; otherwise those pool rows would get static values instead
            ' of linking formulas.
            For Each Pool As CostPool In Services.Model.CostPools
                If Pool.PoolClass = PoolClassEnum.AllocationCenter Then
                    Me.WriteAllocationCenter(Pool)
                End If
            Next
            For Each Pool As CostPool In Services.Model.CostPools
                If Pool.PoolClass = PoolClassEnum.Pool Then
                    Me.WritePool(Pool)
                End If
            Next
            ' Final Costs is written last because it reads Refs entries for every pool's base
            ' components.
            Me.WriteFinalCosts()
            ' "Final Costs" was created as the workbook's first sheet, so it is moved after the
            ' last sheet to sit at the end.
            _Workbook.Sheets("Final Costs").MoveAfter(_Workbook.Worksheets(_Workbook.Worksheets.Count - 1))
            If Not String.IsNullOrEmpty(_SelectedSheet) Then
                Try
                    wv.ActiveWorksheet = _Workbook.Sheets(_SelectedSheet)
                Catch ex As Exception
                    wv.ActiveWorksheet = _Workbook.Sheets(0)
                End Try
            Else
                wv.ActiveWorksheet = _Workbook.Sheets(0)
            End If
        Catch ex As Exception
            ExceptionManager.ShowError(ex)
        Finally
            wv.ReleaseLock()
        End Try

    End Sub
    ''' <summary>
    ''' Writes one sheet for an allocation center. The top block lists the pool's ledger total and
    ''' its components, and its total cell is named &lt;RefName&gt;Pool. The lower block lists base
    ''' components with their value, percent and allocation, and its total is named
    ''' &lt;RefName&gt;Base. A pie chart of the allocations is placed below the table.
    ''' </summary>
    Private Sub WriteAllocationCenter(ByVal Pool As CostPool)
        ' Table
        Dim ws As IWorksheet = Me._Workbook.Worksheets.Add()
        ws.Name = Pool.WorksheetName
        Dim r As Integer = Me.rHeader
        ' Formats are set on whole columns, so every row in the cost, rate and allocation columns
        ' shares them.
        ws.Cells(r, Me.cCost).EntireColumn.NumberFormat = FormatStrings.Currency
        ws.Cells(r, Me.cRate).EntireColumn.NumberFormat = FormatStrings.Percentage
        ws.Cells(r, Me.cAllocation).EntireColumn.NumberFormat = FormatStrings.Currency
        ws.Cells(r, Me.cCost).Value = "Cost"
        ws.Cells(r, Me.cSource).Value = "Source"
        ws.Cells(r, Me.cCost, r, Me.cDest).Font.Bold = True
        r += 1 ' Skip a row
        ws.Cells(r, Me.cName).Value = "Pool Components"
        ws.Cells(r, Me.cName).Font.Bold = True
        r += 1
        Dim rPoolTotalBegin As Integer = r
        Dim rPoolTotalEnd As Integer = r
        ' The first component row is always the pool's own general-ledger total for the date
        ' range.
        ws.Cells(r, Me.cName).Value = Me.Indent(Pool.ShortName, 1)
        ws.Cells(r, Me.cCost).Value = Pool.Account.GetTotal(Me.DateRange)
        ws.Cells(r, Me.cSource).Value = "General Ledger"
        r += 1
        For Each pc As CostComponent In Pool.PoolComponents
            ws.Cells(r, Me.cName).Value = Me.Indent(pc.ShortName, 1)
            ' A component that draws on another component links to that component's cell when it
            ' was already written in this build. Otherwise it falls back to its computed
            ' allocation as a fixed value.
            If pc.SourceType = ComponentSourceEnum.ComponentBased Then
                Dim c As CostComponent = DirectCast(pc, ComponentBasedComponent).Source
                If Me.Refs.ContainsKey(c.id) Then
                    ws.Cells(r, Me.cCost).Formula = "=" & Me.Refs(pc.SourceId)
                Else
                    ws.Cells(r, Me.cCost).Value = pc.GetAllocation(Me.DateRange, RateTypeEnum.Actual)
                End If
                ws.Cells(r, Me.cCost).Interior.Color = Me.GetComponentCellColor(c)
                ws.Cells(r, Me.cSource).Value = c.Pool.ShortName
                ' The source cell links to the source component's cell when known, or else to A1
                ' of its pool's sheet (see GetSheetRef).
                ws.Hyperlinks.Add(ws.Cells(r, Me.cSource), "", Me.GetSheetRef(c), "", c.Pool.ShortName)
            Else
                ws.Cells(r, Me.cCost).Value = pc.GetAllocation(Me.DateRange, RateTypeEnum.Actual)
                ws.Cells(r, Me.cSource).Value = "General Ledger"
            End If
            ' Later sheets link to this component through its cost cell.
            Me.Refs.Add(pc.id, Me.FullAddr(ws, r, Me.cCost))
            rPoolTotalEnd = r
            r += 1
        Next
        ' rPoolTotalEnd tracks the last written row, so the double underline sits on the last
        ' component, or on the ledger row when there are none.
        ws.Cells(rPoolTotalEnd, Me.cCost).Borders(BordersIndex.EdgeBottom).LineStyle = LineStyle.Double
        ws.Cells(r, Me.cName).Value = "Total Pool Components"
        ws.Cells(r, Me.cCost).Formula = Me.fSum(ws, rPoolTotalBegin, Me.cCost, rPoolTotalEnd, Me.cCost)
        ' Names added through ws.Names are scoped to this sheet. Other sheets must qualify them
        ' with the sheet name, as Final Costs does.
        ws.Names.Add(Pool.RefName & "Pool", Me.fRef(ws, r, Me.cCost))
        ws.Cells(r, Me.cName, r, Me.cDest).Font.Bold = True
        r += 2 ' skip a row

        ' The header of the cost column in the base block shows the pool's allocation units
        ' instead of "Cost".
        ws.Cells(r, Me.cCost).Value = Pool.AllocationUnits
        ws.Cells(r, Me.cRate).Value = "Rate"
        ws.Cells(r, Me.cAllocation).Value = "Allocation"
        ws.Cells(r, Me.cSource).Value = "Allocated To"
        ws.Cells(r, Me.cDest).Value = "Included In"
        ws.Cells(r, Me.cCost, r, Me.cDest).Font.Bold = True
        r += 1
        ws.Cells(r, Me.cName).Value = "Base Components"
        ws.Cells(r, Me.cName).Font.Bold = True
        r += 1
        Dim rBaseTotalBegin As Integer = r
        Dim rBaseTotalEnd As Integer = r
        For Each bc As ValueBasedComponent In Pool.BaseComponents
            ws.Cells(r, Me.cName).Value = Me.Indent(bc.AllocationName, 1)
            ws.Cells(r, Me.cCost).Value = bc.Value
            ws.Cells(r, Me.cSource).Value = bc.Pool.ShortName
            ws.Hyperlinks.Add(ws.Cells(r, Me.cSource), "", String.Format("'{0}'!$A$1", bc.Source.WorksheetName), "", bc.Source.ShortName)
            ws.Cells(r, Me.cRate).Value = bc.Percent
            ws.Cells(r, cAllocation).Formula = bc.GetAmount(Me.DateRange, RateTypeEnum.Actual)
            ' Base components are registered by their allocation cell, so whatever later links to
            ' them picks up the allocated amount, not the base value.
            Me.Refs.Add(bc.id, Me.FullAddr(ws, r, Me.cAllocation))

            ws.Cells(r, Me.cAllocation).Interior.Color = GetComponentCellColor(bc)
            rBaseTotalEnd = r
            r += 1
        Next
        ws.Cells(rBaseTotalEnd, Me.cCost).Borders(BordersIndex.EdgeBottom).LineStyle = LineStyle.Double
        ws.Cells(r, Me.cName).Value = "Total Base Components"
        ws.Cells(r, Me.cCost).Formula = Me.fSum(ws, rBaseTotalBegin, Me.cCost, rBaseTotalEnd, Me.cCost)
        ws.Names.Add(Pool.RefName & "Base", Me.fRef(ws, r, Me.cCost))
        ws.Cells(r, Me.cName, r, Me.cDest).Font.Bold = True

        r += 2 ' skip a row
        Dim rTableEnd As Integer = r

        ' rTableEnd is the row where the chart is anchored, two rows below the base total.
        r = rTableEnd
        ' Fit everything together

        ws.Cells(0, 0, r, cDest).Columns.AutoFit()
        ws.Cells(0, 0, r, cDest).Rows.AutoFit()

        'Chart Section
        If Me._ShowCharts AndAlso rBaseTotalEnd > rBaseTotalBegin Then
            Dim c As IChart
            c = Me.AddChart(ws, rTableEnd, Me.cName)
            c.SetSourceData(ws.Cells(rBaseTotalBegin, cAllocation, rBaseTotalEnd, cAllocation), RowCol.Columns)
            Dim s As ISeries = c.SeriesCollection(0)
            ' Slice labels come from the indented component names in the name column.
            s.XValues = "=" + ws.Cells(rBaseTotalBegin, cName, rBaseTotalEnd, cName).Address
            s.HasDataLabels = True
            s.DataLabels.ShowPercentage = False
            s.DataLabels.ShowValue = True
            s.Explosion = 5
            ' Point ix lines up with row rBaseTotalBegin + ix because exactly one row is written
            ' per base component, in the same order.
            For ix As Integer = 0 To Pool.BaseComponents.Count - 1
                Dim fill As IFillFormat = s.Points(ix).Format.Fill
                fill.ForeColor.RGB = GetComponentColor(Pool.BaseComponents(ix))
                fill.Visible = True
                ' Do not show the data label if the percent is less than 5%
                If PercentOfTotal(ws.Cells(rBaseTotalBegin + ix, Me.cCost).Value, ws.Cells(String.Format("{0}Base", Pool.RefName)).Value) < 0.05 Then
                    s.Points(ix).HasDataLabel = False
                End If

            Next


        End If

        ' The title is written last, into rows 1 to 3 above the table.
        Me.WriteTitle(ws, Pool.ShortName)

    End Sub
    ''' <summary>
    ''' Writes one sheet for a pool. Pool components here also include base components of other
    ''' allocation pools whose source is this pool. Base components are costed, then a rate
    ''' Pool/Base is computed, and each base row's allocation is its cost times that rate. Names
    ''' &lt;RefName&gt;Pool, &lt;RefName&gt;Base and &lt;RefName&gt;Rate are created on this sheet.
    ''' </summary>
    Private Sub WritePool(ByVal Pool As CostPool)
        ' Table
        Dim ws As IWorksheet = Me._Workbook.Worksheets.Add()
        ws.Name = Pool.WorksheetName
        Dim r As Integer = Me.rHeader
        ws.Cells(r, Me.cCost).EntireColumn.NumberFormat = FormatStrings.Currency
        ws.Cells(r, Me.cRate).EntireColumn.NumberFormat = FormatStrings.Percentage
        ws.Cells(r, Me.cAllocation).EntireColumn.NumberFormat = FormatStrings.Currency
        ws.Cells(r, Me.cCost).Value = "Cost"
        ws.Cells(r, Me.cSource).Value = "Source"
        ws.Cells(r, Me.cCost, r, Me.cDest).Font.Bold = True
        r += 1 ' Skip a row
        ws.Cells(r, Me.cName).Value = "Pool Components"
        ws.Cells(r, Me.cName).Font.Bold = True
        r += 1
        Dim rPoolTotalBegin As Integer = r
        Dim rPoolTotalEnd As Integer = r
        ws.Cells(r, Me.cName).Value = Me.Indent(Pool.ShortName, 1)
        ws.Cells(r, Me.cCost).Value = Pool.Account.GetTotal(Me.DateRange)
        ws.Cells(r, Me.cSource).Value = "General Ledger"
        r += 1

        ' Incoming allocations: any other allocation pool's base component that draws on this pool
        ' becomes a pool-component row here. It links by formula when that component was already
        ' written, which depends on the order of sheets.
        For Each p As CostPool In Services.Model.CostPools
            If p IsNot Pool AndAlso p.PoolType = PoolTypeEnum.AllocationPool Then
                For Each Component As ValueBasedComponent In p.BaseComponents
                    If Component.SourceId = Pool.id Then
                        ws.Cells(r, Me.cName).Value = Me.Indent(Component.AllocationName, 1)
                        If Me.Refs.ContainsKey(Component.id) Then
                            ws.Cells(r, Me.cCost).Formula = "=" & Me.Refs(Component.id)
                        Else
                            ws.Cells(r, Me.cCost).Value = Component.GetAmount(Me.DateRange, RateTypeEnum.Actual)
                        End If
                        ws.Cells(r, Me.cCost).Interior.Color = Me.GetComponentCellColor(Component)
                        ws.Cells(r, cSource).Value = Component.Pool.ShortName
                        ' The hyperlink target comes from GetSheetRef, but its display text is the
                        ' source's short name, while the cell value shows the owning pool's short
                        ' name.
                        ws.Hyperlinks.Add(ws.Cells(r, Me.cSource), "", Me.GetSheetRef(Component), "", Component.Source.ShortName)
                        rPoolTotalEnd = r
                        r += 1
                    End If
                Next
            End If
        Next
        ' This pass works the same way as the pool-component loop in WriteAllocationCenter.
        For Each pc As CostComponent In Pool.PoolComponents
            ws.Cells(r, Me.cName).Value = Me.Indent(pc.ShortName, 1)
            If pc.SourceType = ComponentSourceEnum.ComponentBased Then
                Dim c As CostComponent = DirectCast(pc, ComponentBasedComponent).Source
                If Me.Refs.ContainsKey(c.id) Then
                    ws.Cells(r, Me.cCost).Formula = "=" & Me.Refs(pc.SourceId)
                Else
                    ws.Cells(r, Me.cCost).Value = pc.GetAllocation(Me.DateRange, RateTypeEnum.Actual)
                End If
                ws.Cells(r, Me.cCost).Interior.Color = Me.GetComponentCellColor(c)
                ws.Cells(r, Me.cSource).Value = c.Pool.ShortName
                ws.Hyperlinks.Add(ws.Cells(r, Me.cSource), "", Me.GetSheetRef(c), "", c.Pool.ShortName)
            Else
                ws.Cells(r, Me.cCost).Value = pc.GetAllocation(Me.DateRange, RateTypeEnum.Actual)
                ws.Cells(r, Me.cSource).Value = "General Ledger"
            End If
            Me.Refs.Add(pc.id, Me.FullAddr(ws, r, Me.cCost))
            rPoolTotalEnd = r
            r += 1
        Next
        ws.Cells(rPoolTotalEnd, Me.cCost).Borders(BordersIndex.EdgeBottom).LineStyle = LineStyle.Double
        ws.Cells(r, Me.cName).Value = "Total Pool Components"
        ws.Cells(r, Me.cCost).Formula = Me.fSum(ws, rPoolTotalBegin, Me.cCost, rPoolTotalEnd, Me.cCost)
        ws.Names.Add(Pool.RefName & "Pool", Me.fRef(ws, r, Me.cCost))
        ws.Cells(r, Me.cName, r, Me.cDest).Font.Bold = True
        r += 2 ' skip a row

        ws.Cells(r, Me.cCost).Value = "Cost"
        ws.Cells(r, Me.cRate).Value = "Rate"
        ws.Cells(r, Me.cAllocation).Value = "Allocation"
        ws.Cells(r, Me.cSource).Value = "Allocated To"
        ws.Cells(r, Me.cDest).Value = "Included In"
        ws.Cells(r, Me.cCost, r, Me.cDest).Font.Bold = True
        r += 1
        ws.Cells(r, Me.cName).Value = "Base Components"
        ws.Cells(r, Me.cName).Font.Bold = True
        r += 1
        Dim rBaseTotalBegin As Integer = r
        Dim rBaseTotalEnd As Integer = r
        For Each bc As CostComponent In Pool.BaseComponents
            ws.Cells(r, Me.cName).Value = Me.Indent(bc.AllocationName, 1)
            ' A base component whose source was already written takes that cell as its cost,
            ' coloured with the source component's colour. Otherwise it gets a fixed amount.
            If Me.Refs.ContainsKey(bc.SourceId) Then
                ws.Cells(r, Me.cCost).Formula = "=" & Me.Refs(bc.SourceId)
                ws.Cells(r, Me.cCost).Interior.Color = Me.GetComponentCellColor(DirectCast(bc, ComponentBasedComponent).Source)
            Else
                ws.Cells(r, Me.cCost).Value = bc.GetAmount(Me.DateRange)
            End If

            Dim AllocatedTo As List(Of CostComponent) = bc.GetAllocatedTo()
            ' The "Allocated To" column shows one of three things. Unallowable components are only
            ' labelled, components allocated nowhere point to Final Costs, and the rest list the
            ' distinct pools they go to and link to the first target.
            If bc.IsUnallowable() Then
                ws.Cells(r, Me.cSource).Value = "Unallowable"
            ElseIf AllocatedTo.Count = 0 Then
                ws.Cells(r, Me.cSource).Value = "Final Costs"
                ws.Hyperlinks.Add(ws.Cells(r, Me.cSource), "", "'Final Costs'!$A$1", "", "Final Costs")
            Else
                Dim Link As CostComponent = AllocatedTo.Item(0)
                Dim List As String = Me.PoolNameList(AllocatedTo)
                ws.Cells(r, Me.cSource).Value = List
                ws.Hyperlinks.Add(ws.Cells(r, Me.cSource), "", Me.GetSheetRef(Link), "", List)
            End If

            ' "Included In" is filled only when the component is included somewhere; its link goes
            ' to the first entry.
            Dim IncludedIn As List(Of CostComponent) = bc.GetIncludedIn
            If IncludedIn.Count > 0 Then
                Dim Link As CostComponent = IncludedIn.Item(0)
                Dim List As String = Me.PoolNameList(IncludedIn)
                ws.Cells(r, Me.cDest).Value = List
                ws.Hyperlinks.Add(ws.Cells(r, Me.cDest), "", Me.GetSheetRef(Link), "", List)
            End If

            ' As in allocation centers, the Refs entry is the allocation cell, which this method
            ' fills later in the second pass.
            Me.Refs.Add(bc.id, Me.FullAddr(ws, r, Me.cAllocation))
            rBaseTotalEnd = r
            r += 1
        Next
        ws.Cells(rBaseTotalEnd, Me.cCost).Borders(BordersIndex.EdgeBottom).LineStyle = LineStyle.Double
        ws.Cells(r, Me.cName).Value = "Total Base Components"
        ws.Cells(r, Me.cCost).Formula = Me.fSum(ws, rBaseTotalBegin, Me.cCost, rBaseTotalEnd, Me.cCost)
        ws.Names.Add(Pool.RefName & "Base", Me.fRef(ws, r, Me.cCost))
        ws.Cells(r, Me.cName, r, Me.cDest).Font.Bold = True
        r += 2 ' skip a row

        ws.Cells(r, Me.cName).Value = "Rate (Pool/Base)"
        ' The IF guard makes the rate 0 when the base total is 0, so the sheet shows no
        ' divide-by-zero error. For a pool of 500 on a base of 2000 the rate is 0.25.
        ws.Cells(r, Me.cCost).Formula = String.Format("=if({0}Base=0,0,{0}Pool/{0}Base)", Pool.RefName)
        ws.Names.Add(Pool.RefName & "Rate", Me.fRef(ws, r, Me.cCost))
        ws.Cells(r, Me.cCost).NumberFormat = FormatStrings.Percentage
        ws.Cells(r, Me.cName, r, Me.cDest).Font.Bold = True

        r += 2 ' skip a row
        Dim rTableEnd As Integer = r
        ' Second pass over the same base rows. Each row gets the named rate and allocation = cost
        ' × rate, so with cost 800 and rate 0.25 the allocation is 200. This pass runs after the
        ' rate row exists, so the name it refers to is already defined.
        r = rBaseTotalBegin
        For Each component As CostComponent In Pool.BaseComponents
            ws.Cells(r, Me.cRate).Formula = String.Format("={0}Rate", Pool.RefName)
            ws.Cells(r, Me.cAllocation).Formula = String.Format("={0}*{1}", Me.adr(ws, r, Me.cCost), Me.adr(ws, r, Me.cRate))
            ws.Cells(r, Me.cAllocation).Interior.Color = Me.GetComponentCellColor(component)
            r += 1
        Next
        r = rTableEnd

        ' Fit everything together

        ws.Cells(0, 0, r, cDest).Columns.AutoFit()
        ws.Cells(0, 0, r, cDest).Rows.AutoFit()

        'Chart Section
        If Me._ShowCharts AndAlso rBaseTotalEnd > rBaseTotalBegin Then
            Dim c As IChart
            c = Me.AddChart(ws, rTableEnd, Me.cName)
            c.SetSourceData(ws.Cells(rBaseTotalBegin, cAllocation, rBaseTotalEnd, cAllocation), RowCol.Columns)
            Dim s As ISeries = c.SeriesCollection(0)
            s.XValues = "=" + ws.Cells(rBaseTotalBegin, cName, rBaseTotalEnd, cName).Address
            s.HasDataLabels = True
            s.DataLabels.ShowPercentage = False
            s.DataLabels.ShowValue = True
            s.Explosion = 5
            For ix As Integer = 0 To Pool.BaseComponents.Count - 1
                Dim fill As IFillFormat = s.Points(ix).Format.Fill
                fill.ForeColor.RGB = GetComponentColor(Pool.BaseComponents(ix))
                fill.Visible = True
                ' Do not show the data label if the percent is less than 5%
                If PercentOfTotal(ws.Cells(rBaseTotalBegin + ix, Me.cCost).Value, ws.Cells(String.Format("{0}Base", Pool.RefName)).Value) < 0.05 Then
                    s.Points(ix).HasDataLabel = False
                End If

            Next


        End If

        Me.WriteTitle(ws, Pool.ShortName)

    End Sub
    ''' <summary>
    ''' A total of zero or below returns 0, which is under the 5% cut-off, so every label is hidden
    ''' in that case.
    ''' </summary>
    Private Function PercentOfTotal(ByVal Value As Double, ByVal Total As Double) As Double
        If Total <= 0 Then
            PercentOfTotal = 0
        Else
            PercentOfTotal = Value / Total
        End If
    End Function
    ''' <summary>
    ''' Fills the "Final Costs" sheet. It lists direct cost pools from the ledger, then, for each
    ''' pool with unallocated base components, the components that end here with the pool's rate and
    ''' linked cost. It adds one total row per group and a grand total that adds those total rows. A
    ''' pie chart of the group totals is drawn from a helper block below the table.
    ''' </summary>
    Private Sub WriteFinalCosts()
        Dim ws As IWorksheet = Me._Workbook.Worksheets("Final Costs")
        Dim r As Integer = Me.rHeader
        Dim cost As Color
        ' This sheet uses its own layout: rate in column C (cr=2), cost in D (co=3) and source in
        ' E (cs=4), unlike the column fields used by the pool sheets.
        Dim co As Integer = 3
        Dim cr As Integer = 2
        Dim cs As Integer = 4

        Dim TotalRows As New List(Of Integer)
        Dim TotalColors As New List(Of Color)

        ' Set up column formats
        ws.Cells(0, co).EntireColumn.NumberFormat = FormatStrings.Currency
        ws.Cells(0, cr).EntireColumn.NumberFormat = FormatStrings.Percentage

        ws.Cells(r, cr).Value = "Rate"
        ws.Cells(r, co).Value = "Cost"
        ws.Cells(r, cs).Value = "Source"
        ws.Cells(r, cr, r, Me.cSource).Font.Bold = True
        r += 1
        ws.Cells(r, Me.cName).Value = "Direct Costs"
        ws.Cells(r, Me.cName, r, co).Font.Bold = True
        r += 1
        Dim rBegin As Integer = r
        Dim rEnd As Integer = r
        For Each p As CostPool In Services.Model.CostPools
            If p.PoolType = PoolTypeEnum.DirectCostPool Then
                ws.Cells(r, Me.cName).Value = Me.Indent(p.ShortName, 1)
                ws.Cells(r, co).Value = p.Account.GetTotal(Me.DateRange)
                ws.Cells(r, cs).Value = "General Ledger"
                rEnd = r
                r += 1
            End If
        Next
        cost = Me.GetColor("TotalDirectCosts")
        ws.Cells(rEnd, co).Borders(BordersIndex.EdgeBottom).LineStyle = LineStyle.Double
        ws.Cells(r, Me.cName).Value = "Total Direct Costs"
        ws.Cells(r, co).Formula = Me.fSum(ws, rBegin, co, rEnd, co)
        ws.Cells(r, Me.cName, r, co).Font.Bold = True
        If Me._ShowColors Then
            ws.Cells(r, co).Interior.Color = cost
        End If
        ' TotalRows and TotalColors stay in step. Each total row records the colour used for its
        ' cell, so the matching pie slice gets the same colour.
        TotalRows.Add(r)
        TotalColors.Add(cost)
        r += 2
        For Each p As CostPool In Services.Model.CostPools
            ' Only pools (not allocation centers) with at least one unallocated base component get
            ' a group. Within a group, only components that are unallocated, allowable and already
            ' written on a pool sheet are listed.
            If p.PoolClass = PoolClassEnum.Pool AndAlso Me.HasFinalCosts(p) Then
                ws.Cells(r, Me.cName).Value = p.ShortName
                ws.Cells(r, Me.cName, r, cs).Font.Bold = True
                r += 1
                Dim rComponentBegin As Integer = r
                Dim rComponentEnd As Integer = r
                For Each pc As CostComponent In p.BaseComponents
                    If Not pc.IsAllocated AndAlso Not pc.IsUnallowable AndAlso Me.Refs.ContainsKey(pc.id) Then
                        ws.Cells(r, Me.cName).Value = Me.Indent(pc.AllocationName, 1)
                        ' The rate is the pool sheet's sheet-scoped name, qualified as
                        ' '<sheet>'!<RefName>Rate because the name is not visible from this sheet.
                        ws.Cells(r, cr).Formula = String.Format("='{0}'!{1}Rate", p.WorksheetName, p.RefName)
                        ws.Cells(r, co).Formula = String.Format("={0}", Me.Refs(pc.id))
                        ws.Cells(r, co).Interior.Color = Me.GetComponentCellColor(pc)
                        ws.Cells(r, cs).Value = pc.Pool.ShortName
                        ws.Hyperlinks.Add(ws.Cells(r, cs), "", Me.Refs(pc.id), "", pc.Pool.ShortName)
                        rComponentEnd = r
                        r += 1
                    End If
                Next
                ws.Cells(rComponentEnd, co).Borders(BordersIndex.EdgeBottom).LineStyle = LineStyle.Double
                ' Group total colours are keyed by pool id, which shares ColorTable with the
                ' component ids.
                cost = Me.GetColor(p.id)
                ws.Cells(r, Me.cName).Value = "Total " & p.ShortName
                ws.Cells(r, co).Formula = Me.fSum(ws, rComponentBegin, co, rComponentEnd, co)
                ws.Cells(r, Me.cName, r, cs).Font.Bold = True
                If Me._ShowColors Then
                    ws.Cells(r, co).Interior.Color = cost
                End If
                ' Add Totals To List
                TotalRows.Add(r)
                TotalColors.Add(cost)
                r += 2
            End If
        Next
        ws.Cells(r, Me.cName).Value = "Total Contract Costs"
        Dim sb As New StringBuilder
        ' Builds "=a+b+...". With total rows 8 and 13 (zero-based) in column D, the formula is
        ' "=$D$9+$D$14".
        For ix As Integer = 0 To TotalRows.Count - 1
            If ix = 0 Then
                sb.Append("=")
            Else
                sb.Append("+")
            End If
            sb.Append(Me.adr(ws, TotalRows(ix), co))
        Next
        ws.Cells(r, co).Formula = sb.ToString
        ws.Cells(r, co).Borders(BordersIndex.EdgeBottom).LineStyle = LineStyle.SlantDashDot
        ws.Cells(r, Me.cName, r, co).Font.Bold = True

        Dim GrandTotalRow = r
        r += 2
        ' The chart's helper data starts two rows below the grand total, one row per group total,
        ' in that order.
        Dim rChartData As Integer = r

        ' Fit everything together

        ws.Cells(0, 0, r, cs).Columns.AutoFit()
        ws.Cells(0, 0, r, cs).Rows.AutoFit()

        'Write and chart the component cost totals
        If Me._ShowCharts AndAlso TotalRows.Count > 0 Then
            For ix As Integer = 0 To TotalRows.Count - 1
                ' The helper cells get reference strings to each total's name and cost. White text
                ' keeps this helper block from standing out on the sheet while the chart reads it.
                ws.Cells(rChartData + ix, Me.cName).Value = Me.fRef(ws, TotalRows(ix), Me.cName)
                ws.Cells(rChartData + ix, co).Value = Me.fRef(ws, TotalRows(ix), co)
                ws.Cells(rChartData + ix, Me.cName, rChartData + ix, co).Font.Color = Color.FromArgb(255, 255, 255)
            Next
            Dim c As IChart
            c = Me.AddChart(ws, rChartData, Me.cName)
            c.SetSourceData(ws.Cells(rChartData, co, rChartData + TotalRows.Count - 1, co), RowCol.Columns)
            Dim s As ISeries = c.SeriesCollection(0)
            s.XValues = "=" + ws.Cells(rChartData, cName, rChartData + TotalRows.Count - 1, cName).Address
            s.HasDataLabels = True
            s.DataLabels.ShowPercentage = False
            s.DataLabels.ShowValue = True
            s.Explosion = 5
            For ix As Integer = 0 To TotalRows.Count - 1
                Dim fill As IFillFormat = s.Points(ix).Format.Fill
                fill.ForeColor.RGB = TotalColors(ix)
                fill.Visible = True
                ' Do not show the data label if the percent is less than 5%
                If PercentOfTotal(ws.Cells(rChartData + ix, co).Value, ws.Cells(GrandTotalRow, co).Value) < 0.05 Then
                    s.Points(ix).HasDataLabel = False
                End If
            Next

        End If


        Me.WriteTitle(ws, "Final Costs")

    End Sub
    ''' <summary>
    ''' Adds a 600×300-point exploded 2D pie whose top-left corner is at the given row and column,
    ''' turned into points through the sheet's window info. The chart area has a visible border, a
    ''' fully transparent background and a legend.
    ''' </summary>
    Private Function AddChart(ByVal ws As IWorksheet, ByVal TopRow As Double, ByVal LeftColumn As Double) As IChart
        Dim Top As Double, Left As Double
        Dim wwi As IWorksheetWindowInfo = ws.WindowInfo
        Dim chs As IShapes = ws.Shapes
        Left = wwi.ColumnToPoints(LeftColumn)
        Top = wwi.RowToPoints(TopRow)
        AddChart = chs.AddChart(Left, Top, 600, 300).Chart
        AddChart.ChartType = ChartType.Pie2DExploded
        AddChart.ChartArea.Format.Line.Visible = True
        AddChart.ChartArea.Format.Fill.BackColor.RGB = SpreadsheetGear.Color.FromArgb(0, 0, 0, 0)
        AddChart.HasLegend = True
    End Function
    Private Function GetSheetRef(ByVal Component As CostComponent) As String
        ' Links to the component's own written cell when available, or else to A1 of the sheet of
        ' the component's pool.
        If Me.Refs.ContainsKey(Component.id) Then
            Return Me.Refs(Component.id)
        Else
            Return String.Format("'{0}'!$A$1", Component.Pool.WorksheetName)
        End If
    End Function
    ''' <summary>
    ''' Keeps the first appearance of each pool, so components from pools X, Y and X again give "X,
    ''' Y".
    ''' </summary>
    Private Function PoolNameList(ByVal List As List(Of CostComponent)) As String
        Dim Pools As New List(Of CostPool)
        For Each Component As CostComponent In List
            If Not Pools.Contains(Component.Pool) Then
                Pools.Add(Component.Pool)
            End If
        Next
        Dim sb As New StringBuilder
        For ix As Integer = 0 To Pools.Count - 1
            If ix > 0 Then sb.Append(", ")
            sb.Append(Pools(ix).ShortName)
        Next
        Return sb.ToString
    End Function
    ''' <summary>
    ''' Unallowable components still count here, since only IsAllocated is checked; WriteFinalCosts
    ''' filters them out again when listing rows.
    ''' </summary>
    Private Function HasFinalCosts(ByVal Pool As CostPool) As Boolean
        For Each BaseComponent As CostComponent In Pool.BaseComponents
            If Not BaseComponent.IsAllocated Then
                Return True
            End If
        Next
        Return False
    End Function
    ''' <summary>
    ''' Writes three centered rows across columns B to G, starting at rTitle: the title at 1.2 times
    ''' the default font size, the company name, and the date range text.
    ''' </summary>
    Private Sub WriteTitle(ByVal ws As IWorksheet, ByVal Title As String)
        Dim r As Integer = Me.rTitle
        ws.Cells(r, Me.cName).Value = Title
        ws.Cells(r, Me.cName).Font.Size = ws.Workbook.WorkbookSet.DefaultFontSize * 1.2
        ws.Cells(r, Me.cName).Font.Bold = True
        ws.Cells(r, Me.cName, r, Me.cDest).Merge()
        ws.Cells(r, cName).HorizontalAlignment = HAlign.Center
        r += 1
        ws.Cells(r, Me.cName).Value = Services.Model.Company.Name
        ws.Cells(r, Me.cName).Font.Bold = True
        ws.Cells(r, Me.cName, r, Me.cDest).Merge()
        ws.Cells(r, cName).HorizontalAlignment = HAlign.Center
        r += 1
        ws.Cells(r, Me.cName).Value = Me.DateRange.ToString()
        ws.Cells(r, Me.cName).Font.Bold = True
        ws.Cells(r, Me.cName, r, Me.cDest).Merge()
        ws.Cells(r, cName).HorizontalAlignment = HAlign.Center
        r += 1
    End Sub
    ''' <summary>
    ''' Header captions for the full column layout.
    ''' </summary>
    Private Sub WriteHeader(ByVal ws As IWorksheet)
        ws.Cells(Me.rHeader, Me.cCost).Value = "Cost"
        ws.Cells(Me.rHeader, Me.cRate).Value = "Rate"
        ws.Cells(Me.rHeader, Me.cAllocation).Value = "Allocation"
        ws.Cells(Me.rHeader, Me.cSource).Value = "Allocated To"
        ws.Cells(Me.rHeader, Me.cDest).Value = "Included In"
    End Sub


#End Region

#Region " Report Functions "
    Private Function Calculate() As Boolean
        ' Rates are always calculated as actuals for the report's current date range.
        Services.Model.CalculateRates(Me.DateRange, RateTypeEnum.Actual)
        Return True
    End Function
    Private Function CreateWorkbook() As Boolean
        ' Starting Refs empty keeps ids from earlier builds from producing formulas that point
        ' into a discarded workbook.
        Me.Refs = New Dictionary(Of String, String)

        _Workbookset = Factory.GetWorkbookSet()
        ' With one sheet per new workbook, the only starting sheet is the one named "Final Costs"
        ' below, and every other sheet is added by the writers.
        _Workbookset.SheetsInNewWorkbook = 1 ' Start out with only one sheet
        _Workbookset.DefaultFontName = My.Settings.FontName
        _Workbookset.DefaultFontSize = My.Settings.FontSize
        _Workbook = _Workbookset.Workbooks.Add()
        _Workbook.PrecisionAsDisplayed = False
        _Workbook.Worksheets(0).Name = "Final Costs"
        ' Clear all content
        Me.GetLock()
        For Each Sheet As IWorksheet In _Workbook.Worksheets
            Sheet.UsedRange.Clear()
        Next
        Me.ReleaseLock()
        Return True

    End Function
    Public Function GetLock() As Boolean

        Me._Workbookset.GetLock()
        Return True

    End Function
    Public Function ReleaseLock() As Boolean

        Me._Workbookset.ReleaseLock()
        Return True

    End Function
    Public Function Indent(ByVal Text As String, ByVal Level As Integer) As String
        ' Each level adds two leading spaces, so level 1 turns "Rent" into "  Rent". Levels of
        ' zero or below return the text unchanged.
        If Level <= 0 Then Return Text
        Dim sb As New StringBuilder
        sb.Append(" "c, Level * 2)
        sb.Append(Text)
        Return sb.ToString
    End Function

#Region " Color Functions "
    Private Function GetComponentCellColor(ByVal Component As CostComponent) As Color
        ' When colours are off, a fully transparent colour (alpha 0) is returned, so the cell
        ' shows no visible fill.
        If Me._ShowColors Then
            Return GetComponentColor(Component)
        Else
            Return Color.FromArgb(0, 0, 0, 0)
        End If
    End Function
    ''' <summary>
    ''' Assigns a colour on first request and reuses it afterwards, so a component has the same
    ''' colour on every sheet and in every chart.
    ''' </summary>
    Private Function GetComponentColor(ByVal Component As CostComponent) As Color
        If Me.ColorTable.ContainsKey(Component.id) Then
            Return Me.ColorTable(Component.id)
        Else
            Dim Color As Color = Me.NextBaseColor()
            Me.ColorTable.Add(Component.id, Color)
            Return Color
        End If
    End Function
    Private Function GetColor(ByVal id As String) As Color
        If Me.ColorTable.ContainsKey(id) Then
            Return Me.ColorTable(id)
        Else
            Dim Color As Color = Me.NextBaseColor()
            Me.ColorTable.Add(id, Color)
            Return Color
        End If
    End Function
    ''' <summary>
    ''' Fills a fixed palette of 40 colours on first use and resets the cycle position.
    ''' </summary>
    Private Sub LoadBaseColors()
        Me.BaseColors = New List(Of Color)()
        Me.BaseColors.Add(Color.FromArgb(225, 226, 239))
        Me.BaseColors.Add(Color.FromArgb(171, 196, 189))
        Me.BaseColors.Add(Color.FromArgb(255, 188, 66))
        Me.BaseColors.Add(Color.FromArgb(125, 190, 113))
        Me.BaseColors.Add(Color.FromArgb(220, 211, 215))
        Me.BaseColors.Add(Color.FromArgb(149, 196, 201))
        Me.BaseColors.Add(Color.FromArgb(254, 231, 215))
        Me.BaseColors.Add(Color.FromArgb(191, 219, 222))
        Me.BaseColors.Add(Color.FromArgb(223, 237, 238))
        Me.BaseColors.Add(Color.FromArgb(188, 217, 121))
        Me.BaseColors.Add(Color.FromArgb(168, 218, 220))
        Me.BaseColors.Add(Color.FromArgb(151, 204, 216))
        Me.BaseColors.Add(Color.FromArgb(237, 182, 163))
        Me.BaseColors.Add(Color.FromArgb(195, 222, 184))
        Me.BaseColors.Add(Color.FromArgb(251, 238, 242))
        Me.BaseColors.Add(Color.FromArgb(245, 245, 142))
        Me.BaseColors.Add(Color.FromArgb(221, 126, 128))
        Me.BaseColors.Add(Color.FromArgb(237, 155, 64))
        Me.BaseColors.Add(Color.FromArgb(241, 255, 231))
        Me.BaseColors.Add(Color.FromArgb(226, 95, 92))
        Me.BaseColors.Add(Color.FromArgb(159, 217, 150))
        Me.BaseColors.Add(Color.FromArgb(159, 197, 129))
        Me.BaseColors.Add(Color.FromArgb(249, 231, 132))
        Me.BaseColors.Add(Color.FromArgb(117, 181, 200))
        Me.BaseColors.Add(Color.FromArgb(186, 167, 176))
        Me.BaseColors.Add(Color.FromArgb(238, 245, 234))
        Me.BaseColors.Add(Color.FromArgb(250, 250, 198))
        Me.BaseColors.Add(Color.FromArgb(141, 179, 185))
        Me.BaseColors.Add(Color.FromArgb(211, 220, 216))
        Me.BaseColors.Add(Color.FromArgb(211, 174, 170))
        Me.BaseColors.Add(Color.FromArgb(215, 233, 207))
        Me.BaseColors.Add(Color.FromArgb(252, 195, 156))
        Me.BaseColors.Add(Color.FromArgb(164, 197, 201))
        Me.BaseColors.Add(Color.FromArgb(178, 171, 191))
        Me.BaseColors.Add(Color.FromArgb(237, 238, 223))
        Me.BaseColors.Add(Color.FromArgb(212, 197, 199))
        Me.BaseColors.Add(Color.FromArgb(194, 231, 218))
        Me.BaseColors.Add(Color.FromArgb(250, 226, 199))
        Me.BaseColors.Add(Color.FromArgb(224, 203, 209))
        Me.BaseColors.Add(Color.FromArgb(212, 231, 233))
        Me.BaseColorIndex = -1
    End Sub
    Private Function NextBaseColor() As Color
        If Me.BaseColors Is Nothing Then
            Me.LoadBaseColors()
        End If
        ' Cycles through the palette: the first call moves -1 to 0, and after index 39 the next
        ' call wraps to (39+1) Mod 40 = 0. The 41st new id therefore shares the first colour.
        Me.BaseColorIndex = (Me.BaseColorIndex + 1) Mod Me.BaseColors.Count
        Return Me.BaseColors.Item(Me.BaseColorIndex)
    End Function
#End Region

#Region " Spreadsheet Functions "
    ''' <summary>
    ''' Create a column sum formula
    ''' </summary>
    Protected Function fSum(ByVal ws As IWorksheet, ByVal R1 As Integer, ByVal C1 As Integer, _
              Optional ByVal R2 As Integer = -1, Optional ByVal C2 As Integer = -1) As Object
        ' A missing or smaller end row or column collapses to the start, so fSum(ws, 6, 2) gives
        ' "=SUM($C$7)", and fSum(ws, 6, 2, 9, 2) gives "=SUM($C$7:$C$10)".
        If R2 < R1 Then R2 = R1
        If C2 < C1 Then C2 = C1
        fSum = String.Format("=SUM({0})", ws.Cells(R1, C1, R2, C2).Address)
    End Function
    Private Function adr(ByVal ws As IWorksheet, ByVal Row As Integer, ByVal Column As Integer) As String
        adr = ws.Cells(Row, Column).Address
    End Function
    Protected Function FullAddr(ByVal ws As IWorksheet, ByVal Row As Integer, ByVal Column As Integer) As String
        ' The sheet name is always quoted, so names with spaces work in formulas and hyperlinks,
        ' for example "'Final Costs'!$D$9".
        FullAddr = String.Format("'{0}'!{1}", ws.Name, ws.Cells(Row, Column).Address)
    End Function
    Private Function fRef(ByVal ws As IWorksheet, ByVal Row As Integer, ByVal Column As Integer) As String
        fRef = "=" + Me.FullAddr(ws, Row, Column)
    End Function
    'Lighten two times
    Private Function Lighten(ByVal c As Color) As Color
        ' Doubles each channel and caps it at 255, so (100, 150, 30) becomes (200, 255, 60) with
        ' full opacity.
        Lighten = Color.FromArgb(255, Math.Min(c.R * 2, 255), Math.Min(c.G * 2, 255), Math.Min(c.B * 2, 255))
    End Function
    'Darken Two times
    Private Function Darken(ByVal c As Color) As Color
        ' Halves each channel with integer division, so (101, 150, 30) becomes (50, 75, 15).
        Darken = Color.FromArgb(255, Math.Max(c.R \ 2, 0), Math.Max(c.G \ 2, 0), Math.Max(c.B \ 2, 0))
    End Function
#End Region

#End Region

#Region " Take Care Of Date Range Tool Events "
    Private Sub tbDateRange_Closeup(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbDateRange.CloseClicked
        Dim t As Infragistics.Win.UltraWinToolbars.PopupControlContainerTool = GetTool("cawDateRange")
        If t IsNot Nothing Then t.ClosePopup()
        ' The comparison is by reference, so a new DateRange instance from the tool triggers a
        ' relabel and a full rebuild even when it holds the same dates.
        If tbDateRange.DateRange IsNot Me._DateRange Then
            Me._DateRange = tbDateRange.DateRange
            t.SharedProps.Caption = "Dates: " & tbDateRange.DateRange.MacroDescription
            Me.RefreshReport()
        End If
    End Sub

#End Region
End Class
