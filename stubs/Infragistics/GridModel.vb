' Stand-in for the Infragistics controls (a plain replacement on Windows Forms).
' UltraWinGrid object model: layout, bands, columns, rows, cells, filters, enums and event args.

Imports Infragistics.Win

Namespace Infragistics.Win.UltraWinGrid

    ''' <summary>
    ''' Settings objects here keep their values and, where they are connected to a grid, call back
    ''' into the owning UltraGrid (ApplyOverrides, ApplyColumn, RebuildColumns, ApplyFilters) so
    ''' that the change takes effect. Each UltraGridRow wraps a DataGridViewRow, and every row
    ''' reports the first band as its own. Cell objects are created on first lookup and cached per
    ''' column key. Their values, text, activation and activation changes are all routed through the
    ''' grid. Filtering asks each FilterCondition subclass whether a row passes.
    ''' </summary>
    Public Enum Activation
        AllowEdit = 0
        NoEdit = 2
        Disabled = 3
    End Enum

    Public Enum AllowAddNew
        [Default] = 0
        No = 1
        TemplateOnBottom = 3
    End Enum

    Public Enum AllowColSwapping
        [Default] = 0
        NotAllowed = 1
    End Enum

    Public Enum ButtonDisplayStyle
        [Default] = 0
        Always = 1
    End Enum

    Public Enum CellClickAction
        [Default] = 0
        EditAndSelectText = 4
    End Enum

    Public Enum ColumnStyle
        [Default] = 0
        DropDownList = 5
        DropDownValidate = 6
        Button = 7
    End Enum

    Public Enum EmptyRowStyle
        AlignWithDataRows = 0
    End Enum

    Public Enum HeaderClickAction
        [Default] = 0
        SortMulti = 3
    End Enum

    Public Enum PerformAutoSizeType
        VisibleRows = 1
    End Enum

    Public Enum RowFilterMode
        [Default] = 0
        AllRowsInBand = 1
    End Enum

    Public Enum ScrollBounds
        ScrollToLastItem = 0
        ScrollToFill = 1
    End Enum

    Public Enum ScrollStyle
        [Default] = 0
        Immediate = 1
    End Enum

    Public Enum SelectType
        [Default] = 0
        None = 1
        [Single] = 2
        SingleAutoDrag = 4
    End Enum

    Public Enum SortIndicator
        Ascending = 1
    End Enum

    Public Enum SummaryDisplayAreas
        None = 0
        [Default] = 1
    End Enum

    Public Enum SupportDataErrorInfo
        [Default] = 0
        RowsAndCells = 4
    End Enum

    ' ---------------------------------------------------------------- bags

    Public Class GroupByBox
        Public Property Appearance As Infragistics.Win.Appearance
        Public Property BandLabelAppearance As Infragistics.Win.Appearance
        Public Property BorderStyle As UIElementBorderStyle
        Public Property PromptAppearance As Infragistics.Win.Appearance
        Public Property Hidden As Boolean
    End Class

    Public Class EmptyRowSettings
        Public Property ShowEmptyRows As Boolean
        Public Property Style As EmptyRowStyle
    End Class

    ''' <summary>Band/layout settings. SelectTypeRow, AllowAddNew, AllowDelete, AllowUpdate and RowSelectors are applied.</summary>
    Public Class UltraGridOverride
        Friend Owner As UltraGrid
        Private _selectTypeRow As SelectType
        Private _allowAddNew As AllowAddNew
        Private _allowDelete As DefaultableBoolean
        Private _allowUpdate As DefaultableBoolean
        Private _rowSelectors As DefaultableBoolean
        Private Sub Changed()
            If Owner IsNot Nothing Then Owner.ApplyOverrides()
        End Sub
        Public Property SelectTypeRow As SelectType
            Get
                Return _selectTypeRow
            End Get
            Set(value As SelectType)
                _selectTypeRow = value
                Changed()
            End Set
        End Property
        Public Property AllowAddNew As AllowAddNew
            Get
                Return _allowAddNew
            End Get
            Set(value As AllowAddNew)
                _allowAddNew = value
                Changed()
            End Set
        End Property
        Public Property AllowDelete As DefaultableBoolean
            Get
                Return _allowDelete
            End Get
            Set(value As DefaultableBoolean)
                _allowDelete = value
                Changed()
            End Set
        End Property
        Public Property AllowUpdate As DefaultableBoolean
            Get
                Return _allowUpdate
            End Get
            Set(value As DefaultableBoolean)
                _allowUpdate = value
                Changed()
            End Set
        End Property
        Public Property RowSelectors As DefaultableBoolean
            Get
                Return _rowSelectors
            End Get
            Set(value As DefaultableBoolean)
                _rowSelectors = value
                Changed()
            End Set
        End Property
        Public Property RowFilterMode As RowFilterMode
        Public Property AllowColSwapping As AllowColSwapping
        Public Property AllowRowFiltering As DefaultableBoolean
        Public Property BorderStyleCell As UIElementBorderStyle
        Public Property BorderStyleHeader As UIElementBorderStyle
        Public Property BorderStyleRow As UIElementBorderStyle
        Public Property HeaderAppearance As Infragistics.Win.Appearance
        Public Property RowSelectorStyle As HeaderStyle
        Public Property RowSelectorWidth As Integer
        Public Property ActiveCellAppearance As Infragistics.Win.Appearance
        Public Property ActiveRowAppearance As Infragistics.Win.Appearance
        Public Property ActiveRowCellAppearance As Infragistics.Win.Appearance
        Public Property CardAreaAppearance As Infragistics.Win.Appearance
        Public Property CellAppearance As Infragistics.Win.Appearance
        Public Property CellClickAction As CellClickAction
        Public Property CellPadding As Integer
        Public Property GroupByRowAppearance As Infragistics.Win.Appearance
        Public Property HeaderClickAction As HeaderClickAction
        Public Property HeaderStyle As HeaderStyle
        Public Property ReadOnlyCellAppearance As Infragistics.Win.Appearance
        Public Property RowAlternateAppearance As Infragistics.Win.Appearance
        Public Property RowAppearance As Infragistics.Win.Appearance
        Public Property SelectedCellAppearance As Infragistics.Win.Appearance
        Public Property SelectedRowAppearance As Infragistics.Win.Appearance
        Public Property SummaryDisplayArea As SummaryDisplayAreas
        Public Property SupportDataErrorInfo As SupportDataErrorInfo
        Public Property TemplateAddRowAppearance As Infragistics.Win.Appearance
    End Class

    Public Class UltraGridLayout
        Private ReadOnly _grid As UltraGrid
        Private ReadOnly _override As New UltraGridOverride()
        Private ReadOnly _empty As New EmptyRowSettings()
        Private ReadOnly _groupBy As New GroupByBox()
        Friend Sub New(grid As UltraGrid)
            _grid = grid
            _bands = New BandsCollection(grid)
            _override.Owner = grid
        End Sub
        Public ReadOnly Property Bands As BandsCollection
        Public ReadOnly Property BandsSerializer As BandsCollection
            Get
                Return _bands
            End Get
        End Property
        Public ReadOnly Property Override As UltraGridOverride
            Get
                Return _override
            End Get
        End Property
        Public ReadOnly Property EmptyRowSettings As EmptyRowSettings
            Get
                Return _empty
            End Get
        End Property
        Public ReadOnly Property GroupByBox As GroupByBox
            Get
                Return _groupBy
            End Get
        End Property
        Public Property Appearance As Infragistics.Win.Appearance
        Public Property BorderStyle As UIElementBorderStyle
        Public Property CaptionVisible As DefaultableBoolean
        Public Property MaxColScrollRegions As Integer
        Public Property MaxRowScrollRegions As Integer
        Public Property ScrollBounds As ScrollBounds
        Public Property ScrollStyle As ScrollStyle
    End Class

    Public Class BandsCollection
        Implements IEnumerable(Of UltraGridBand)
        Private ReadOnly _grid As UltraGrid
        Private ReadOnly _list As New List(Of UltraGridBand)
        Friend Sub New(grid As UltraGrid)
            _grid = grid
        End Sub
        Public Sub Add(band As UltraGridBand)
            band.Grid = _grid
            ' A designer band replaces the implicit empty one.
            If _list.Count = 1 AndAlso _list(0).Columns.Count = 0 AndAlso _list(0).IsImplicit Then _list.Clear()
            _list.Add(band)
        End Sub
        Default Public ReadOnly Property Item(index As Integer) As UltraGridBand
            Get
                EnsureBand()
                Return _list(index)
            End Get
        End Property
        Public ReadOnly Property Count As Integer
            Get
                EnsureBand()
                Return _list.Count
            End Get
        End Property
        Friend Sub EnsureBand()
            If _list.Count = 0 Then
                Dim b As New UltraGridBand("Band 0", -1)
                b.IsImplicit = True
                b.Grid = _grid
                _list.Add(b)
            End If
        End Sub
        Public Function GetEnumerator() As IEnumerator(Of UltraGridBand) Implements IEnumerable(Of UltraGridBand).GetEnumerator
            EnsureBand()
            Return _list.GetEnumerator()
        End Function
        Private Function GetEnumerator1() As IEnumerator Implements IEnumerable.GetEnumerator
            Return GetEnumerator()
        End Function
    End Class

    Public Class UltraGridBand
        Private ReadOnly _key As String
        Private ReadOnly _override As New UltraGridOverride()
        Private ReadOnly _filters As ColumnFiltersCollection
        Private _grid As UltraGrid
        Private _maxRows As Integer
        Friend IsImplicit As Boolean

        ''' <summary>
        ''' parentIndex is ignored, so every band is a root band with no parent. In Infragistics the
        ''' designer constructor links the band to its parent band.
        ''' </summary>
        Public Sub New(key As String, parentIndex As Integer)
            _key = key
            _columns = New ColumnsCollection(Me)
            _filters = New ColumnFiltersCollection(Me)
        End Sub

        Friend Property Grid As UltraGrid
            Get
                Return _grid
            End Get
            Set(value As UltraGrid)
                _grid = value
                _override.Owner = value
            End Set
        End Property

        Public ReadOnly Property Key As String
            Get
                Return _key
            End Get
        End Property
        Public ReadOnly Property Columns As ColumnsCollection
        Public ReadOnly Property Override As UltraGridOverride
            Get
                Return _override
            End Get
        End Property
        Public ReadOnly Property ColumnFilters As ColumnFiltersCollection
            Get
                Return _filters
            End Get
        End Property
        ''' <summary>0 means no limit. When the band holds MaxRows rows no add row is offered.</summary>
        Public Property MaxRows As Integer
            Get
                Return _maxRows
            End Get
            Set(value As Integer)
                _maxRows = value
                If _grid IsNot Nothing Then _grid.ApplyOverrides()
            End Set
        End Property
        Public Property MinRows As Integer
        Public Sub ResetMaxRows()
            MaxRows = 0
        End Sub
        Public Sub ResetMinRows()
            MinRows = 0
        End Sub
        ''' <summary>Adds a row to the data source, activates it and raises AfterRowInsert.</summary>
        Public Function AddNew() As UltraGridRow
            If _grid Is Nothing Then Return Nothing
            Return _grid.AddNewRow()
        End Function
        ''' <summary>
        ''' Only includeHeader reaches the grid, and sizeHiddenColumns and autoSizeType are ignored.
        ''' Infragistics uses them to choose which columns and rows are measured.
        ''' </summary>
        Public Sub PerformAutoResizeColumns(sizeHiddenColumns As Boolean, autoSizeType As PerformAutoSizeType, includeHeader As Boolean)
            If _grid IsNot Nothing Then _grid.AutoResizeColumns(includeHeader)
        End Sub
    End Class

    Public Class ColumnsCollection
        Implements IEnumerable(Of UltraGridColumn)
        Private ReadOnly _band As UltraGridBand
        Private ReadOnly _list As New List(Of UltraGridColumn)
        Friend Sub New(band As UltraGridBand)
            _band = band
        End Sub
        Public Sub AddRange(columns As Object())
            For Each o As Object In columns
                Dim c As UltraGridColumn = TryCast(o, UltraGridColumn)
                If c IsNot Nothing Then AddColumn(c)
            Next
        End Sub
        Public Function Add(key As String) As UltraGridColumn
            Dim c As New UltraGridColumn(key, 0)
            AddColumn(c)
            If _band.Grid IsNot Nothing Then _band.Grid.RebuildColumns()
            Return c
        End Function
        Friend Sub AddColumn(c As UltraGridColumn)
            c.Band = _band
            _list.Add(c)
        End Sub
        Public ReadOnly Property Count As Integer
            Get
                Return _list.Count
            End Get
        End Property
        Public Function IndexOf(key As String) As Integer
            For i As Integer = 0 To _list.Count - 1
                If String.Equals(_list(i).Key, key, StringComparison.OrdinalIgnoreCase) Then Return i
            Next
            Return -1
        End Function
        Public Function Exists(key As String) As Boolean
            Return IndexOf(key) >= 0
        End Function
        Default Public ReadOnly Property Item(key As String) As UltraGridColumn
            Get
                Dim i As Integer = IndexOf(key)
                If i < 0 Then Throw New ArgumentException("Key not found: " & key, "key")
                Return _list(i)
            End Get
        End Property
        Default Public ReadOnly Property Item(index As Integer) As UltraGridColumn
            Get
                Return _list(index)
            End Get
        End Property
        Public Function GetEnumerator() As IEnumerator(Of UltraGridColumn) Implements IEnumerable(Of UltraGridColumn).GetEnumerator
            Return New List(Of UltraGridColumn)(_list).GetEnumerator()
        End Function
        Private Function GetEnumerator1() As IEnumerator Implements IEnumerable.GetEnumerator
            Return GetEnumerator()
        End Function
    End Class

    Public Class ColumnHeader
        Private ReadOnly _column As UltraGridColumn
        Private _caption As String
        Private _visiblePosition As Integer = -1
        Friend Sub New(column As UltraGridColumn)
            _column = column
        End Sub
        Public Property Caption As String
            Get
                If _caption Is Nothing Then Return _column.Key
                Return _caption
            End Get
            Set(value As String)
                _caption = value
                _column.Changed()
            End Set
        End Property
        Public Property VisiblePosition As Integer
            Get
                Return _visiblePosition
            End Get
            Set(value As Integer)
                _visiblePosition = value
                _column.Changed()
            End Set
        End Property
        Public ReadOnly Property Appearance As New Infragistics.Win.Appearance()
    End Class

    ''' <summary>A grid column. New(key) is bound; New(key, n) is unbound unless the data has that key.</summary>
    Public Class UltraGridColumn
        Private ReadOnly _key As String
        Private _hidden As Boolean
        Private _width As Integer = 100
        Private _minWidth As Integer
        Private _format As String
        Private _style As ColumnStyle
        Private _editor As Control
        Private _activation As Activation
        Private _cellAppearance As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Friend Band As UltraGridBand
        Friend DeclaredUnbound As Boolean
        Friend IsBound As Boolean
        Friend DataType As Type

        Public Sub New(key As String)
            _key = key
            _header = New ColumnHeader(Me)
        End Sub
        Public Sub New(key As String, index As Integer)
            Me.New(key)
            DeclaredUnbound = True
        End Sub
        ''' <summary>
        ''' valueListId, sortIndex and sortIndicator are ignored, so a column built this way is
        ''' never sorted and has no value list. In Infragistics the designer constructor applies all
        ''' three.
        ''' </summary>
        Public Sub New(key As String, index As Integer, valueListId As Integer?, sortIndex As Integer, sortIndicator As SortIndicator, hidden As Boolean)
            Me.New(key)
            _hidden = hidden
        End Sub

        Friend Sub Changed()
            If Band IsNot Nothing AndAlso Band.Grid IsNot Nothing Then Band.Grid.ApplyColumn(Me)
        End Sub

        Public ReadOnly Property Key As String
            Get
                Return _key
            End Get
        End Property
        Public ReadOnly Property Header As ColumnHeader
        Public Property Hidden As Boolean
            Get
                Return _hidden
            End Get
            Set(value As Boolean)
                _hidden = value
                Changed()
            End Set
        End Property
        Public Property Width As Integer
            Get
                If Band IsNot Nothing AndAlso Band.Grid IsNot Nothing Then
                    Dim w As Integer = Band.Grid.GetColumnWidth(Me)
                    If w > 0 Then Return w
                End If
                Return _width
            End Get
            Set(value As Integer)
                _width = value
                WidthDirty = True
                Changed()
            End Set
        End Property
        Friend WidthDirty As Boolean
        Friend Property DeclaredWidth As Integer
            Get
                Return _width
            End Get
            Set(value As Integer)
                _width = value
            End Set
        End Property
        Public Property MinWidth As Integer
            Get
                Return _minWidth
            End Get
            Set(value As Integer)
                _minWidth = value
                Changed()
            End Set
        End Property
        Public Property MaxWidth As Integer
        Public Property Format As String
            Get
                Return _format
            End Get
            Set(value As String)
                _format = value
                Changed()
            End Set
        End Property
        Public Property Style As ColumnStyle
            Get
                Return _style
            End Get
            Set(value As ColumnStyle)
                Dim rebuild As Boolean = (value = ColumnStyle.Button) <> (_style = ColumnStyle.Button)
                _style = value
                If rebuild AndAlso Band IsNot Nothing AndAlso Band.Grid IsNot Nothing Then Band.Grid.RebuildColumns()
            End Set
        End Property
        Public Property EditorComponent As Control
            Get
                Return _editor
            End Get
            Set(value As Control)
                _editor = value
                Changed()
            End Set
        End Property
        Public Property CellActivation As Activation
            Get
                Return _activation
            End Get
            Set(value As Activation)
                _activation = value
                Changed()
            End Set
        End Property
        Public Property CellAppearance As Infragistics.Win.Appearance
            Get
                Return _cellAppearance
            End Get
            Set(value As Infragistics.Win.Appearance)
                _cellAppearance = If(value, New Infragistics.Win.Appearance())
            End Set
        End Property
        Public Property CellButtonAppearance As Infragistics.Win.Appearance
        Public Property ButtonDisplayStyle As ButtonDisplayStyle
        Public Property DefaultCellValue As Object
        Public Property AutoCompleteMode As AutoCompleteMode
        Public Property MaskInput As String
        Public Property Tag As Object

        Friend ReadOnly Property IsButton As Boolean
            Get
                Return _style = ColumnStyle.Button
            End Get
        End Property
    End Class

    Public Class UltraGridRow
        Private ReadOnly _grid As UltraGrid
        Friend ReadOnly GridRow As DataGridViewRow
        Private ReadOnly _cells As CellsCollection

        Friend Sub New(grid As UltraGrid, row As DataGridViewRow)
            _grid = grid
            GridRow = row
            _cells = New CellsCollection(Me)
        End Sub

        Friend ReadOnly Property Grid As UltraGrid
            Get
                Return _grid
            End Get
        End Property
        Public ReadOnly Property Cells As CellsCollection
            Get
                Return _cells
            End Get
        End Property
        Public ReadOnly Property ListObject As Object
            Get
                If GridRow.IsNewRow OrElse GridRow.Index < 0 Then Return Nothing
                Return GridRow.DataBoundItem
            End Get
        End Property
        ''' <summary>False for the add-row template.</summary>
        Public ReadOnly Property IsDataRow As Boolean
            Get
                Return Not GridRow.IsNewRow AndAlso GridRow.DataBoundItem IsNot Nothing
            End Get
        End Property
        Public ReadOnly Property Index As Integer
            Get
                Return GridRow.Index
            End Get
        End Property
        Public ReadOnly Property Band As UltraGridBand
            Get
                ' Every row reports band 0 whatever data it holds. In Infragistics a row in a
                ' child band returns that child band.
                Return _grid.DisplayLayout.Bands(0)
            End Get
        End Property
        Public Property Hidden As Boolean
            Get
                Return Not GridRow.Visible
            End Get
            Set(value As Boolean)
                _grid.SetRowVisible(GridRow, Not value)
            End Set
        End Property
        ''' <summary>Removes the row's item from the data source (no prompt either way).</summary>
        Public Function Delete(displayPrompt As Boolean) As Boolean
            ' displayPrompt is ignored and no confirmation is ever shown. In Infragistics,
            ' Delete(True) asks the user to confirm before deleting.
            Return _grid.DeleteRow(Me)
        End Function
        Public Function Delete() As Boolean
            Return Delete(False)
        End Function
        Public Sub Activate()
            _grid.ActiveRow = Me
        End Sub
        Public Sub Refresh()
            _grid.InvalidateRow(GridRow)
        End Sub
    End Class

    Public Class CellsCollection
        Private ReadOnly _row As UltraGridRow
        Private ReadOnly _cells As New Dictionary(Of String, UltraGridCell)(StringComparer.OrdinalIgnoreCase)
        Friend Sub New(row As UltraGridRow)
            _row = row
        End Sub
        Default Public ReadOnly Property Item(key As String) As UltraGridCell
            Get
                Dim c As UltraGridCell = Nothing
                If Not _cells.TryGetValue(key, c) Then
                    Dim col As UltraGridColumn = _row.Grid.DisplayLayout.Bands(0).Columns(key)
                    c = New UltraGridCell(_row, col)
                    _cells(key) = c
                End If
                Return c
            End Get
        End Property
        Default Public ReadOnly Property Item(column As UltraGridColumn) As UltraGridCell
            Get
                Return Item(column.Key)
            End Get
        End Property
        Friend Function Peek(key As String) As UltraGridCell
            Dim c As UltraGridCell = Nothing
            _cells.TryGetValue(key, c)
            Return c
        End Function
        Public ReadOnly Property Count As Integer
            Get
                Return _row.Grid.DisplayLayout.Bands(0).Columns.Count
            End Get
        End Property
    End Class

    Public Class UltraGridCell
        Private ReadOnly _row As UltraGridRow
        Private ReadOnly _column As UltraGridColumn
        Private _editorComponent As Control
        Private _editor As EmbeddableEditorBase
        Private _activation As Activation
        Private _activationSet As Boolean
        Private _buttonAppearance As Infragistics.Win.Appearance

        Friend Sub New(row As UltraGridRow, column As UltraGridColumn)
            _row = row
            _column = column
        End Sub

        Public ReadOnly Property Row As UltraGridRow
            Get
                Return _row
            End Get
        End Property
        Public ReadOnly Property Column As UltraGridColumn
            Get
                Return _column
            End Get
        End Property
        ''' <summary>The value in the data source (unbound columns keep it in the grid).</summary>
        Public Property Value As Object
            Get
                Return _row.Grid.GetCellValue(Me)
            End Get
            Set(value As Object)
                _row.Grid.SetCellValue(Me, value)
            End Set
        End Property
        ''' <summary>The editor's text while the cell is being edited, else the displayed text.</summary>
        Public ReadOnly Property Text As String
            Get
                Return _row.Grid.GetCellText(Me)
            End Get
        End Property
        Public Property EditorComponent As Control
            Get
                Return _editorComponent
            End Get
            Set(value As Control)
                _editorComponent = value
                _row.Grid.InvalidateRow(_row.GridRow)
            End Set
        End Property
        ''' <summary>Per-cell editor; its owner's Format is the cell's display format.</summary>
        Public Property Editor As EmbeddableEditorBase
            Get
                Return _editor
            End Get
            Set(value As EmbeddableEditorBase)
                _editor = value
                _row.Grid.InvalidateRow(_row.GridRow)
            End Set
        End Property
        Public Property Activation As Activation
            Get
                If _activationSet Then Return _activation
                Return _column.CellActivation
            End Get
            Set(value As Activation)
                _activation = value
                _activationSet = True
                _row.Grid.ApplyCellActivation(Me)
            End Set
        End Property
        Friend ReadOnly Property ActivationSet As Boolean
            Get
                Return _activationSet
            End Get
        End Property
        Public ReadOnly Property ButtonAppearance As Infragistics.Win.Appearance
            Get
                If _buttonAppearance Is Nothing Then _buttonAppearance = New Infragistics.Win.Appearance()
                Return _buttonAppearance
            End Get
        End Property
        Friend ReadOnly Property HasButtonAppearance As Boolean
            Get
                Return _buttonAppearance IsNot Nothing
            End Get
        End Property
        Public Sub Activate()
            _row.Grid.ActivateCell(Me)
        End Sub
    End Class

    Public Class RowsCollection
        Implements IEnumerable(Of UltraGridRow)
        Private ReadOnly _grid As UltraGrid
        Friend Sub New(grid As UltraGrid)
            _grid = grid
        End Sub
        Public ReadOnly Property Count As Integer
            Get
                Return _grid.DataRows().Count
            End Get
        End Property
        Default Public ReadOnly Property Item(index As Integer) As UltraGridRow
            Get
                Return _grid.DataRows()(index)
            End Get
        End Property
        Public Function GetEnumerator() As IEnumerator(Of UltraGridRow) Implements IEnumerable(Of UltraGridRow).GetEnumerator
            Return _grid.DataRows().GetEnumerator()
        End Function
        Private Function GetEnumerator1() As IEnumerator Implements IEnumerable.GetEnumerator
            Return GetEnumerator()
        End Function
    End Class

    Public Class SelectedRowsCollection
        Implements IEnumerable(Of UltraGridRow)
        Private ReadOnly _grid As UltraGrid
        Friend Sub New(grid As UltraGrid)
            _grid = grid
        End Sub
        Public ReadOnly Property Count As Integer
            Get
                Return _grid.SelectedDataRows().Count
            End Get
        End Property
        Default Public ReadOnly Property Item(index As Integer) As UltraGridRow
            Get
                Return _grid.SelectedDataRows()(index)
            End Get
        End Property
        Public Function GetEnumerator() As IEnumerator(Of UltraGridRow) Implements IEnumerable(Of UltraGridRow).GetEnumerator
            Return _grid.SelectedDataRows().GetEnumerator()
        End Function
        Private Function GetEnumerator1() As IEnumerator Implements IEnumerable.GetEnumerator
            Return GetEnumerator()
        End Function
    End Class

    Public Class Selected
        Friend Sub New(grid As UltraGrid)
            _rows = New SelectedRowsCollection(grid)
        End Sub
        Public ReadOnly Property Rows As SelectedRowsCollection
    End Class

    ' ---------------------------------------------------------------- filters

    ''' <summary>A row filter; subclasses override MeetsCriteria.</summary>
    Public Class FilterCondition
        Protected Sub New()
        End Sub
        ''' <summary>
        ''' The base condition passes every row, and only subclasses that override MeetsCriteria can
        ''' filter anything. In Infragistics a FilterCondition is built with a column, an operator
        ''' and a compare value, and it tests the cell value against them.
        ''' </summary>
        Public Overridable Function MeetsCriteria(row As UltraGridRow) As Boolean
            Return True
        End Function
    End Class

    Public Class FilterConditionsCollection
        Implements IEnumerable(Of FilterCondition)
        Private ReadOnly _list As New List(Of FilterCondition)
        Private ReadOnly _band As UltraGridBand
        Friend Sub New(band As UltraGridBand)
            _band = band
        End Sub
        Private Sub Changed()
            If _band.Grid IsNot Nothing Then _band.Grid.ApplyFilters()
        End Sub
        Public Function Add(condition As FilterCondition) As Integer
            _list.Add(condition)
            Changed()
            Return _list.Count - 1
        End Function
        Public Sub Clear()
            _list.Clear()
            Changed()
        End Sub
        Public ReadOnly Property Count As Integer
            Get
                Return _list.Count
            End Get
        End Property
        Public Function GetEnumerator() As IEnumerator(Of FilterCondition) Implements IEnumerable(Of FilterCondition).GetEnumerator
            Return New List(Of FilterCondition)(_list).GetEnumerator()
        End Function
        Private Function GetEnumerator1() As IEnumerator Implements IEnumerable.GetEnumerator
            Return GetEnumerator()
        End Function
    End Class

    Public Class ColumnFilter
        Private ReadOnly _conditions As FilterConditionsCollection
        Friend Sub New(band As UltraGridBand, key As String)
            _conditions = New FilterConditionsCollection(band)
            Me.Key = key
        End Sub
        Public ReadOnly Property Key As String
        Public ReadOnly Property FilterConditions As FilterConditionsCollection
            Get
                Return _conditions
            End Get
        End Property
    End Class

    Public Class ColumnFiltersCollection
        Implements IEnumerable(Of ColumnFilter)
        Private ReadOnly _band As UltraGridBand
        Private ReadOnly _filters As New Dictionary(Of String, ColumnFilter)(StringComparer.OrdinalIgnoreCase)
        Friend Sub New(band As UltraGridBand)
            _band = band
        End Sub
        Default Public ReadOnly Property Item(key As String) As ColumnFilter
            Get
                Dim f As ColumnFilter = Nothing
                If Not _filters.TryGetValue(key, f) Then
                    f = New ColumnFilter(_band, key)
                    _filters(key) = f
                End If
                Return f
            End Get
        End Property
        Public Sub ClearAllFilters()
            For Each f As ColumnFilter In _filters.Values
                f.FilterConditions.Clear()
            Next
        End Sub
        ''' <summary>True when the row passes every condition of every column filter.</summary>
        Friend Function RowPasses(row As UltraGridRow) As Boolean
            For Each f As ColumnFilter In _filters.Values
                For Each c As FilterCondition In f.FilterConditions
                    If Not c.MeetsCriteria(row) Then Return False
                Next
            Next
            Return True
        End Function
        Friend ReadOnly Property HasConditions As Boolean
            Get
                For Each f As ColumnFilter In _filters.Values
                    If f.FilterConditions.Count > 0 Then Return True
                Next
                Return False
            End Get
        End Property
        Public Function GetEnumerator() As IEnumerator(Of ColumnFilter) Implements IEnumerable(Of ColumnFilter).GetEnumerator
            Return _filters.Values.GetEnumerator()
        End Function
        Private Function GetEnumerator1() As IEnumerator Implements IEnumerable.GetEnumerator
            Return GetEnumerator()
        End Function
    End Class

    ' ---------------------------------------------------------------- event args

    Public Class CellEventArgs
        Inherits EventArgs
        Public Sub New(cell As UltraGridCell)
            Me.Cell = cell
        End Sub
        Public ReadOnly Property Cell As UltraGridCell
    End Class

    Public Class BeforeCellUpdateEventArgs
        Inherits CancelEventArgs
        Public Sub New(cell As UltraGridCell, newValue As Object)
            Me.Cell = cell
            Me.NewValue = newValue
        End Sub
        Public ReadOnly Property Cell As UltraGridCell
        Public ReadOnly Property NewValue As Object
    End Class

    Public Class BeforeExitEditModeEventArgs
        Inherits CancelEventArgs
        Public Sub New(forceExit As Boolean, cancellingEditOperation As Boolean)
            Me.ForceExit = forceExit
            Me.CancellingEditOperation = cancellingEditOperation
        End Sub
        Public ReadOnly Property ForceExit As Boolean
        Public ReadOnly Property CancellingEditOperation As Boolean
    End Class

    Public Class RowEventArgs
        Inherits EventArgs
        Public Sub New(row As UltraGridRow)
            Me.Row = row
        End Sub
        Public ReadOnly Property Row As UltraGridRow
    End Class

    Public Class InitializeRowEventArgs
        Inherits EventArgs
        Public Sub New(row As UltraGridRow, reInitialize As Boolean)
            Me.Row = row
            Me.ReInitialize = reInitialize
        End Sub
        Public ReadOnly Property Row As UltraGridRow
        Public ReadOnly Property ReInitialize As Boolean
    End Class

    Public Class AfterSelectChangeEventArgs
        Inherits EventArgs
        Public Sub New(type As Type)
            Me.Type = type
        End Sub
        Public ReadOnly Property Type As Type
    End Class

End Namespace
