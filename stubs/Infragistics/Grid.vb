' Stand-in for the Infragistics controls (a plain replacement on Windows Forms).
' UltraGrid: a Control wrapping a DataGridView, with the Infragistics object model and events.

Imports Infragistics.Win
Imports System.Globalization
Imports System.Data

Namespace Infragistics.Win.UltraWinGrid

    ''' <summary>
    ''' Grid over a DataGridView. Events mapped: CellBeginEdit -> BeforeEnterEditMode;
    ''' CellValidating (while editing) -> BeforeExitEditMode, BeforeCellUpdate; CellValueChanged -> AfterCellUpdate;
    ''' RowValidated of a changed row -> AfterRowUpdate; entering the template row / Band.AddNew -> AfterRowInsert;
    ''' current row change -> AfterRowActivate; SelectionChanged -> AfterSelectChange; button cell click ->
    ''' ClickCellButton; binding / list add / list item change -> InitializeRow (not re-entrant per row).
    ''' </summary>
    Public Class UltraGrid
        Inherits Control
        Implements ISupportInitialize

        Private ReadOnly _dgv As GridView
        Private ReadOnly _layout As UltraGridLayout
        Private ReadOnly _wrappers As New Dictionary(Of DataGridViewRow, UltraGridRow)
        Private _dataSource As Object
        Private _dataMember As String = ""
        Private _initializing As Boolean
        Private _bindPending As Boolean
        Private _hookedList As IBindingList
        Private _props As PropertyDescriptorCollection
        Private ReadOnly _initializingRows As New HashSet(Of Object)
        Private _lastActiveRow As DataGridViewRow
        Private _dirtyRow As DataGridViewRow
        Private _editText As String
        Private _inExitEdit As Boolean
        Private _hasPending As Boolean
        Private _pendingValue As Object
        Private _pendingCell As UltraGridCell
        Private _applyingFilters As Boolean
        Private _combo As ComboBox
        Private _comboCell As UltraGridCell
        Private _comboItems As ValueListItemsCollection
        Private _suppressEvents As Integer

        Public Event BeforeEnterEditMode(sender As Object, e As CancelEventArgs)
        Public Event BeforeExitEditMode(sender As Object, e As BeforeExitEditModeEventArgs)
        Public Event BeforeCellUpdate(sender As Object, e As BeforeCellUpdateEventArgs)
        Public Event AfterCellUpdate(sender As Object, e As CellEventArgs)
        Public Event AfterRowUpdate(sender As Object, e As RowEventArgs)
        Public Event AfterRowInsert(sender As Object, e As RowEventArgs)
        Public Event AfterRowActivate(sender As Object, e As EventArgs)
        Public Event AfterSelectChange(sender As Object, e As AfterSelectChangeEventArgs)
        Public Event ClickCellButton(sender As Object, e As CellEventArgs)
        Public Event InitializeRow(sender As Object, e As InitializeRowEventArgs)

        Friend Class GridView
            Inherits DataGridView
            Private ReadOnly _owner As UltraGrid
            Public Sub New(owner As UltraGrid)
                _owner = owner
                Me.DoubleBuffered = True
            End Sub
            ''' <summary>
            ''' The current cell entered the template row. Mono's own handling adds the list's item and,
            ''' when that add moves the position, adds a second one and commits the first empty; the grid
            ''' adds the one item itself. A move made while the rows lag behind a list reset is no user's.
            ''' </summary>
            Protected Overrides Sub OnUserAddedRow(e As DataGridViewRowEventArgs)
                Dim cm As CurrencyManager = _owner.GetCurrencyManager()
                If cm Is Nothing Then
                    MyBase.OnUserAddedRow(e)
                ElseIf Rows.Count - 1 = cm.Count Then
                    _owner.AddFromTemplate(CurrentCellAddress.X)
                End If
            End Sub
            Protected Overrides Sub OnPaint(e As PaintEventArgs)
                ' Header alignment follows Header.Appearance, which logic may change at any time.
                For Each gc As DataGridViewColumn In Me.Columns
                    Dim c As UltraGridColumn = TryCast(gc.Tag, UltraGridColumn)
                    If c Is Nothing Then Continue For
                    Dim a As DataGridViewContentAlignment = ToAlignment(c.Header.Appearance.TextHAlign)
                    If gc.HeaderCell.Style.Alignment <> a Then gc.HeaderCell.Style.Alignment = a
                Next
                MyBase.OnPaint(e)
            End Sub
        End Class

        Public Sub New()
            _layout = New UltraGridLayout(Me)
            _rows = New RowsCollection(Me)
            _selected = New Selected(Me)
            _dgv = New GridView(Me)
            _dgv.Dock = DockStyle.Fill
            _dgv.AutoGenerateColumns = False
            _dgv.AllowUserToAddRows = False
            _dgv.AllowUserToDeleteRows = False
            _dgv.AllowUserToResizeRows = False
            _dgv.RowHeadersWidth = 24
            _dgv.SelectionMode = DataGridViewSelectionMode.RowHeaderSelect
            _dgv.EditMode = DataGridViewEditMode.EditOnKeystrokeOrF2
            _dgv.BackgroundColor = SystemColors.Window
            _dgv.ShowCellErrors = True
            _dgv.ShowRowErrors = True
            Me.Controls.Add(_dgv)
            AddHandler _dgv.CellBeginEdit, AddressOf Dgv_CellBeginEdit
            AddHandler _dgv.EditingControlShowing, AddressOf Dgv_EditingControlShowing
            AddHandler _dgv.CellValidating, AddressOf Dgv_CellValidating
            AddHandler _dgv.CellParsing, AddressOf Dgv_CellParsing
            AddHandler _dgv.CellEndEdit, AddressOf Dgv_CellEndEdit
            AddHandler _dgv.CellValueChanged, AddressOf Dgv_CellValueChanged
            AddHandler _dgv.RowValidated, AddressOf Dgv_RowValidated
            AddHandler _dgv.CurrentCellChanged, AddressOf Dgv_CurrentCellChanged
            AddHandler _dgv.SelectionChanged, AddressOf Dgv_SelectionChanged
            AddHandler _dgv.CellContentClick, AddressOf Dgv_CellContentClick
            AddHandler _dgv.CellClick, AddressOf Dgv_CellClick
            AddHandler _dgv.CellFormatting, AddressOf Dgv_CellFormatting
            AddHandler _dgv.CellPainting, AddressOf Dgv_CellPainting
            AddHandler _dgv.DataBindingComplete, AddressOf Dgv_DataBindingComplete
            AddHandler _dgv.DataError, AddressOf Dgv_DataError
            AddHandler _dgv.Scroll, Sub(s, e) CloseCombo(True)
            AddHandler _dgv.ColumnWidthChanged, Sub(s, e) CloseCombo(True)
        End Sub

        Friend ReadOnly Property View As DataGridView
            Get
                Return _dgv
            End Get
        End Property

        ' ------------------------------------------------------------ public surface

        Public ReadOnly Property DisplayLayout As UltraGridLayout
            Get
                Return _layout
            End Get
        End Property
        Public ReadOnly Property Rows As RowsCollection
        Public ReadOnly Property Selected As Selected

        Public Property DataSource As Object
            Get
                Return _dataSource
            End Get
            Set(value As Object)
                _dataSource = value
                Bind()
            End Set
        End Property

        Public Property DataMember As String
            Get
                Return _dataMember
            End Get
            Set(value As String)
                _dataMember = If(value, "")
                Bind()
            End Set
        End Property


        Public Property ActiveRow As UltraGridRow
            Get
                Dim r As DataGridViewRow = _dgv.CurrentRow
                If r Is Nothing Then Return Nothing
                Return Wrap(r)
            End Get
            Set(value As UltraGridRow)
                If value Is Nothing Then Return
                Try
                    Dim col As DataGridViewColumn = FirstVisibleColumn()
                    If col IsNot Nothing AndAlso value.GridRow.Visible Then _dgv.CurrentCell = value.GridRow.Cells(col.Index)
                Catch ex As Exception
                End Try
            End Set
        End Property

        Public Property ActiveCell As UltraGridCell
            Get
                Dim c As DataGridViewCell = _dgv.CurrentCell
                If c Is Nothing Then Return Nothing
                Dim col As UltraGridColumn = ColumnOf(_dgv.Columns(c.ColumnIndex))
                If col Is Nothing Then Return Nothing
                Return Wrap(_dgv.Rows(c.RowIndex)).Cells(col.Key)
            End Get
            Set(value As UltraGridCell)
                If value IsNot Nothing Then ActivateCell(value)
            End Set
        End Property

        ''' <summary>
        ''' displayPrompt is ignored in this stub: the selected rows go without a confirmation
        ''' message and without a BeforeRowsDeleted event. Infragistics asks the user first when the
        ''' prompt is requested.
        ''' </summary>
        Public Sub DeleteSelectedRows(displayPrompt As Boolean)
            For Each r As UltraGridRow In SelectedDataRows()
                DeleteRow(r)
            Next
        End Sub

        ''' <summary>
        ''' This stub's parameterless overload deletes without asking, while the Infragistics
        ''' overload with no argument shows its confirmation prompt.
        ''' </summary>
        Public Sub DeleteSelectedRows()
            DeleteSelectedRows(False)
        End Sub

        Public Sub UpdateData()
            Try
                If _dgv.IsCurrentCellInEditMode Then _dgv.EndEdit()
                CommitDirtyRow()
                Dim cm As CurrencyManager = GetCurrencyManager()
                If cm IsNot Nothing Then cm.EndCurrentEdit()
            Catch ex As Exception
            End Try
        End Sub

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
            _initializing = True
        End Sub

        Protected Overrides Sub Dispose(disposing As Boolean)
            If disposing Then
                UnhookList()
                If _hookedParent IsNot Nothing Then
                    RemoveHandler _hookedParent.ListChanged, AddressOf Parent_Changed
                    RemoveHandler _hookedParent.CurrentChanged, AddressOf Parent_Changed
                    _hookedParent = Nothing
                End If
            End If
            MyBase.Dispose(disposing)
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
            _initializing = False
            If _bindPending OrElse _dataSource IsNot Nothing Then Bind() Else RebuildColumns()
        End Sub

        ' ------------------------------------------------------------ binding and columns

        Private ReadOnly Property Band0 As UltraGridBand
            Get
                Return _layout.Bands(0)
            End Get
        End Property

        Private Sub Bind()
            If _initializing Then
                _bindPending = True
                Return
            End If
            _bindPending = False
            CloseCombo(False)
            UnhookList()
            _wrappers.Clear()
            _props = Nothing
            If _dataSource IsNot Nothing Then
                Try
                    _props = BindingHelper.GetItemProperties(_dataSource, _dataMember)
                Catch ex As Exception
                    _props = Nothing
                End Try
            End If
            MergeColumns()
            _afterBindingQueued = True
            _suppressEvents += 1
            Try
                _dgv.DataSource = Nothing
                BuildGridColumns()
                If _childSource IsNot Nothing Then
                    RemoveHandler _childSource.ListChanged, AddressOf Child_ListChanged
                    _childSource = Nothing
                End If
                If _dataSource IsNot Nothing Then
                    If TypeOf _dataSource Is BindingSource AndAlso _dataMember.Length > 0 Then
                        ' A chained BindingSource follows the parent's data (Mono's related currency
                        ' managers do not when the parent's DataSource is replaced).
                        _childSource = New BindingSource()
                        _childList = Nothing
                        ResolveChildList()
                        AddHandler _childSource.ListChanged, AddressOf Child_ListChanged
                        If _hookedParent IsNot _dataSource Then
                            If _hookedParent IsNot Nothing Then
                                RemoveHandler _hookedParent.ListChanged, AddressOf Parent_Changed
                                RemoveHandler _hookedParent.CurrentChanged, AddressOf Parent_Changed
                            End If
                            _hookedParent = CType(_dataSource, BindingSource)
                            AddHandler _hookedParent.ListChanged, AddressOf Parent_Changed
                            AddHandler _hookedParent.CurrentChanged, AddressOf Parent_Changed
                        End If
                        _dgv.DataSource = _childSource
                    Else
                        _dgv.DataMember = _dataMember
                        _dgv.DataSource = _dataSource
                    End If
                End If
            Finally
                _suppressEvents -= 1
            End Try
            ApplyOverrides()
            If _afterBindingQueued Then
                _afterBindingQueued = False
                If _dgv.DataSource IsNot Nothing AndAlso _dgv.Rows.Count > 0 Then
                    AfterBinding()
                ElseIf _dgv.DataSource IsNot Nothing Then
                    RequestAfterBinding()
                End If
            End If
        End Sub

        ''' <summary>Marks designer columns bound when the data has their key and adds the data's other properties.</summary>
        Private Sub MergeColumns()
            Dim cols As ColumnsCollection = Band0.Columns
            For Each c As UltraGridColumn In cols
                c.IsBound = False
                c.DataType = Nothing
            Next
            If _props Is Nothing Then Return
            For Each pd As PropertyDescriptor In _props
                ' List-valued properties other than byte arrays get no column and no child band in
                ' this stub, which shows a single band. Infragistics shows such properties as
                ' child bands of the row.
                If GetType(IList).IsAssignableFrom(pd.PropertyType) AndAlso pd.PropertyType IsNot GetType(Byte()) Then Continue For
                Dim i As Integer = cols.IndexOf(pd.Name)
                Dim c As UltraGridColumn
                If i < 0 Then
                    c = New UltraGridColumn(pd.Name)
                    cols.AddColumn(c)
                Else
                    c = cols(i)
                End If
                c.IsBound = True
                c.DataType = pd.PropertyType
            Next
        End Sub

        Friend Sub RebuildColumns()
            If _initializing Then Return
            _suppressEvents += 1
            Try
                BuildGridColumns()
            Finally
                _suppressEvents -= 1
            End Try
        End Sub

        Private Sub BuildGridColumns()
            _dgv.Columns.Clear()
            For Each c As UltraGridColumn In Band0.Columns
                Dim gc As DataGridViewColumn
                Dim t As Type = c.DataType
                If t IsNot Nothing AndAlso Nullable.GetUnderlyingType(t) IsNot Nothing Then t = Nullable.GetUnderlyingType(t)
                ' In this stub an unbound column whose key contains "Button" also becomes a button
                ' column. Infragistics does not look at the key; only the column's style makes a
                ' button cell.
                If c.IsButton OrElse (Not c.IsBound AndAlso c.Key.IndexOf("Button", StringComparison.OrdinalIgnoreCase) >= 0) Then
                    Dim bc As New DataGridViewButtonColumn()
                    bc.FlatStyle = FlatStyle.Flat
                    gc = bc
                ElseIf t Is GetType(Boolean) Then
                    gc = New DataGridViewCheckBoxColumn()
                Else
                    gc = New DataGridViewTextBoxColumn()
                End If
                gc.Name = c.Key
                gc.Tag = c
                If c.IsBound Then gc.DataPropertyName = c.Key
                gc.SortMode = DataGridViewColumnSortMode.NotSortable
                _dgv.Columns.Add(gc)
                c.WidthDirty = True
                ApplyColumnCore(c, gc)
            Next
            ApplyDisplayOrder()
        End Sub

        Friend Function GridColumnOf(c As UltraGridColumn) As DataGridViewColumn
            If Not _dgv.Columns.Contains(c.Key) Then Return Nothing
            Return _dgv.Columns(c.Key)
        End Function

        Friend Function ColumnOf(gc As DataGridViewColumn) As UltraGridColumn
            Return TryCast(gc.Tag, UltraGridColumn)
        End Function

        Friend Sub ApplyColumn(c As UltraGridColumn)
            If _initializing Then Return
            Dim gc As DataGridViewColumn = GridColumnOf(c)
            If gc Is Nothing Then Return
            ApplyColumnCore(c, gc)
            ApplyDisplayOrder()
            _dgv.Invalidate()
        End Sub

        Private Sub ApplyColumnCore(c As UltraGridColumn, gc As DataGridViewColumn)
            gc.HeaderText = c.Header.Caption
            Try
                gc.Visible = Not c.Hidden
            Catch ex As InvalidOperationException
                ' The current cell's column cannot be hidden while editing.
            End Try
            If c.MinWidth > 0 Then gc.MinimumWidth = Math.Max(2, c.MinWidth)
            ' Width goes to the grid only when set (or the column is new), so autosized widths stay.
            If c.WidthDirty AndAlso c.DeclaredWidth > 0 Then gc.Width = Math.Max(gc.MinimumWidth, c.DeclaredWidth)
            c.WidthDirty = False
            gc.ReadOnly = c.CellActivation = Activation.NoEdit OrElse c.CellActivation = Activation.Disabled OrElse c.IsButton
            gc.HeaderCell.Style.Alignment = ToAlignment(c.Header.Appearance.TextHAlign)
        End Sub

        Private Sub ApplyDisplayOrder()
            Dim list As New List(Of UltraGridColumn)(Band0.Columns)
            Dim order As New Dictionary(Of UltraGridColumn, Integer)
            For i As Integer = 0 To list.Count - 1
                order(list(i)) = i
            Next
            list.Sort(Function(a, b)
                          Dim pa As Integer = If(a.Header.VisiblePosition < 0, Integer.MaxValue, a.Header.VisiblePosition)
                          Dim pb As Integer = If(b.Header.VisiblePosition < 0, Integer.MaxValue, b.Header.VisiblePosition)
                          Dim r As Integer = pa.CompareTo(pb)
                          If r = 0 Then r = order(a).CompareTo(order(b))
                          Return r
                      End Function)
            Dim n As Integer = 0
            For Each c As UltraGridColumn In list
                Dim gc As DataGridViewColumn = GridColumnOf(c)
                If gc Is Nothing Then Continue For
                Try
                    gc.DisplayIndex = n
                Catch ex As Exception
                End Try
                n += 1
            Next
        End Sub

        Friend Function GetColumnWidth(c As UltraGridColumn) As Integer
            Dim gc As DataGridViewColumn = GridColumnOf(c)
            If gc Is Nothing Then Return 0
            Return gc.Width
        End Function

        Friend Sub AutoResizeColumns(includeHeader As Boolean)
            For Each gc As DataGridViewColumn In _dgv.Columns
                If Not gc.Visible Then Continue For
                Try
                    _dgv.AutoResizeColumn(gc.Index, If(includeHeader, DataGridViewAutoSizeColumnMode.DisplayedCells, DataGridViewAutoSizeColumnMode.DisplayedCellsExceptHeader))
                Catch ex As Exception
                End Try
                Dim c As UltraGridColumn = ColumnOf(gc)
                If c IsNot Nothing AndAlso c.MaxWidth > 0 AndAlso gc.Width > c.MaxWidth Then gc.Width = c.MaxWidth
                If c IsNot Nothing Then c.DeclaredWidth = gc.Width
            Next
        End Sub

        Friend Sub ApplyOverrides()
            If _initializing Then Return
            Dim lo As UltraGridOverride = _layout.Override
            Dim bo As UltraGridOverride = Band0.Override
            Dim addNew As AllowAddNew = If(bo.AllowAddNew <> AllowAddNew.Default, bo.AllowAddNew, lo.AllowAddNew)
            Dim allowDelete As DefaultableBoolean = If(bo.AllowDelete <> DefaultableBoolean.Default, bo.AllowDelete, lo.AllowDelete)
            Dim allowUpdate As DefaultableBoolean = If(bo.AllowUpdate <> DefaultableBoolean.Default, bo.AllowUpdate, lo.AllowUpdate)
            Dim selectors As DefaultableBoolean = If(bo.RowSelectors <> DefaultableBoolean.Default, bo.RowSelectors, lo.RowSelectors)
            Dim sel As SelectType = If(bo.SelectTypeRow <> SelectType.Default, bo.SelectTypeRow, lo.SelectTypeRow)

            Dim canAdd As Boolean = addNew <> AllowAddNew.Default AndAlso addNew <> AllowAddNew.No
            If Band0.MaxRows > 0 AndAlso DataRows().Count >= Band0.MaxRows Then canAdd = False
            Dim bl As IBindingList = TryCast(CurrentList(), IBindingList)
            If bl IsNot Nothing AndAlso Not bl.AllowNew Then canAdd = False
            If CurrentList() Is Nothing Then canAdd = False
            Try
                If _dgv.AllowUserToAddRows <> canAdd Then _dgv.AllowUserToAddRows = canAdd
            Catch ex As Exception
            End Try
            _dgv.AllowUserToDeleteRows = allowDelete = DefaultableBoolean.True
            _dgv.ReadOnly = allowUpdate = DefaultableBoolean.False
            _dgv.RowHeadersVisible = selectors <> DefaultableBoolean.False
            Try
                If sel = SelectType.None Then
                    _dgv.SelectionMode = DataGridViewSelectionMode.CellSelect
                    _dgv.MultiSelect = False
                Else
                    _dgv.SelectionMode = DataGridViewSelectionMode.RowHeaderSelect
                    _dgv.MultiSelect = sel <> SelectType.Single AndAlso sel <> SelectType.SingleAutoDrag
                End If
            Catch ex As Exception
            End Try
        End Sub

        ' ------------------------------------------------------------ list / rows

        Private _childSource As BindingSource
        Private _childList As Object
        Private _hookedParent As BindingSource

        ''' <summary>Points the grid's own BindingSource at parent.Current's DataMember list.</summary>
        Private Function ResolveChildList() As Boolean
            Dim parent As BindingSource = TryCast(_dataSource, BindingSource)
            If parent Is Nothing OrElse _childSource Is Nothing Then Return False
            Dim list As Object = Nothing
            Try
                Dim cur As Object = parent.Current
                If cur IsNot Nothing AndAlso Not TypeOf cur Is Type Then
                    Dim pd As PropertyDescriptor = TypeDescriptor.GetProperties(cur).Find(_dataMember, True)
                    If pd IsNot Nothing Then list = pd.GetValue(cur)
                End If
            Catch ex As Exception
            End Try
            If list Is _childList AndAlso list IsNot Nothing Then Return False
            _childList = list
            _suppressEvents += 1
            Try
                If _dgv.DataSource Is _childSource Then
                    ' Mono's grid does not survive a data source swap under it: unbind, then bind a fresh source.
                    _dgv.DataSource = Nothing
                    RemoveHandler _childSource.ListChanged, AddressOf Child_ListChanged
                    _childSource = New BindingSource()
                    AddHandler _childSource.ListChanged, AddressOf Child_ListChanged
                    BuildGridColumns()
                    _rebindChild = True
                End If
                If list IsNot Nothing Then
                    _childSource.DataSource = list
                Else
                    Dim t As Type = Nothing
                    Try
                        Dim ppd As PropertyDescriptor = TypeDescriptor.GetProperties(If(TryCast(parent.DataSource, Type), GetType(Object))).Find(_dataMember, True)
                        If ppd IsNot Nothing Then t = ListBindingHelper.GetListItemType(ppd.PropertyType)
                    Catch ex As Exception
                    End Try
                    _childSource.DataSource = t
                End If
            Catch ex As Exception
            Finally
                _suppressEvents -= 1
            End Try
            If _rebindChild Then
                _rebindChild = False
                _wrappers.Clear()
                _dgv.DataSource = _childSource
                ApplyOverrides()
            End If
            Return True
        End Function

        Private _rebindChild As Boolean

        Private Sub Parent_Changed(sender As Object, e As EventArgs)
            If _childSource Is Nothing Then Return
            If ResolveChildList() Then
                RequestAfterBinding()
            End If
        End Sub

        Private Sub Child_ListChanged(sender As Object, e As ListChangedEventArgs)
            If e.ListChangedType = ListChangedType.Reset AndAlso Not _afterBindingRunning Then
                If _props Is Nothing OrElse _props.Count = 0 Then
                    _props = BindingHelper.GetItemProperties(_dataSource, _dataMember)
                    If _props IsNot Nothing AndAlso _props.Count > 0 Then
                        MergeColumns()
                        RebuildColumns()
                    End If
                End If
                RequestAfterBinding()
            End If
        End Sub

        Friend Function GetCurrencyManager() As CurrencyManager
            If _childSource IsNot Nothing Then Return _childSource.CurrencyManager
            If _dataSource Is Nothing Then Return Nothing
            Dim bc As BindingContext = _dgv.BindingContext
            If bc Is Nothing Then bc = Me.BindingContext
            If bc Is Nothing Then Return Nothing
            Try
                Return TryCast(bc(_dataSource, _dataMember), CurrencyManager)
            Catch ex As Exception
                Return Nothing
            End Try
        End Function

        Private Function CurrentList() As IList
            Dim cm As CurrencyManager = GetCurrencyManager()
            If cm Is Nothing Then Return Nothing
            Return cm.List
        End Function

        Private Sub HookList()
            Dim bl As IBindingList = TryCast(CurrentList(), IBindingList)
            If bl Is _hookedList Then Return
            UnhookList()
            _hookedList = bl
            If bl IsNot Nothing Then AddHandler bl.ListChanged, AddressOf List_ListChanged
            ' A data view drops the grid's reset when the currency manager throws on it (Mono moves
            ' the current cell to the new position before the grid has the new rows), so the
            ' table's own events start the row count check.
            _hookedTable = If(TypeOf bl Is DataView, DirectCast(bl, DataView).Table, Nothing)
            If _hookedTable IsNot Nothing Then AddHandler _hookedTable.RowChanged, AddressOf Table_RowChanged
        End Sub

        Private _hookedTable As DataTable

        Private Sub Table_RowChanged(sender As Object, e As DataRowChangeEventArgs)
            If e.Action = DataRowAction.Add Then CheckRowCountLater()
        End Sub

        Private Sub UnhookList()
            If _hookedList IsNot Nothing Then RemoveHandler _hookedList.ListChanged, AddressOf List_ListChanged
            _hookedList = Nothing
            If _hookedTable IsNot Nothing Then RemoveHandler _hookedTable.RowChanged, AddressOf Table_RowChanged
            _hookedTable = Nothing
        End Sub

        Private Sub Dgv_DataBindingComplete(sender As Object, e As DataGridViewBindingCompleteEventArgs)
            If e.ListChangedType = ListChangedType.Reset Then RequestAfterBinding()
        End Sub

        Private _afterBindingRunning As Boolean
        ''' <summary>After (re)binding: hook the list, initialize every row, filter, limit add rows.</summary>
        Private _afterBindingQueued As Boolean
        ''' <summary>Runs AfterBinding once after the current burst of list/binding notifications.</summary>
        Private Sub RequestAfterBinding()
            If Not IsHandleCreated Then
                AfterBinding()
                Return
            End If
            If _afterBindingQueued Then Return
            _afterBindingQueued = True
            BeginInvoke(New MethodInvoker(Sub()
                                              If _afterBindingQueued Then AfterBinding()
                                          End Sub))
        End Sub

        Private Sub AfterBinding()
            _afterBindingQueued = False
            If _afterBindingRunning OrElse _initializing Then Return
            _afterBindingRunning = True
            Try
                HookList()
                _wrappers.Clear()
                For Each r As DataGridViewRow In _dgv.Rows
                    If Not r.IsNewRow Then RaiseInitializeRow(r, False)
                Next
                ApplyFilters()
                ApplyOverrides()
                ApplyDisplayOrder()
            Finally
                _afterBindingRunning = False
            End Try
        End Sub

        Private Sub List_ListChanged(sender As Object, e As ListChangedEventArgs)
            Select Case e.ListChangedType
                Case ListChangedType.ItemAdded
                    ' Mono's data view raises ItemAdded again when an added item is committed, and Mono's
                    ' grid appends a row for each one: the row past the list's end goes at once.
                    Dim cm As CurrencyManager = GetCurrencyManager()
                    Dim last As Integer = _dgv.Rows.Count - If(_dgv.AllowUserToAddRows, 2, 1)
                    If cm IsNot Nothing AndAlso last >= cm.Count AndAlso Not _dgv.Rows(last).IsNewRow Then _dgv.Rows.RemoveAt(last)
                    If e.NewIndex >= 0 AndAlso e.NewIndex < _dgv.Rows.Count Then
                        Dim r As DataGridViewRow = _dgv.Rows(e.NewIndex)
                        If Not r.IsNewRow Then RaiseInitializeRow(r, False)
                    End If
                    ApplyFiltersLater()
                    ApplyOverrides()
                    CheckRowCountLater()
                Case ListChangedType.ItemChanged
                    If e.NewIndex >= 0 AndAlso e.NewIndex < _dgv.Rows.Count Then
                        Dim r As DataGridViewRow = _dgv.Rows(e.NewIndex)
                        If Not r.IsNewRow Then RaiseInitializeRow(r, True)
                        _dgv.InvalidateRow(e.NewIndex)
                    End If
                    ApplyFiltersLater()
                Case ListChangedType.ItemDeleted
                    ApplyOverrides()
                    CheckRowCountLater()
                Case ListChangedType.Reset
                    If _suppressEvents = 0 AndAlso Not _afterBindingRunning Then
                        RequestAfterBinding()
                    End If
            End Select
        End Sub

        Private Sub RaiseInitializeRow(r As DataGridViewRow, reInit As Boolean)
            If _suppressEvents > 0 Then Return
            Dim item As Object = Nothing
            Try
                item = r.DataBoundItem
            Catch ex As Exception
            End Try
            Dim key As Object = If(item, r)
            If _initializingRows.Contains(key) Then Return
            _initializingRows.Add(key)
            Try
                RaiseEvent InitializeRow(Me, New InitializeRowEventArgs(Wrap(r), reInit))
            Finally
                _initializingRows.Remove(key)
            End Try
        End Sub

        Friend Function Wrap(r As DataGridViewRow) As UltraGridRow
            Dim w As UltraGridRow = Nothing
            If Not _wrappers.TryGetValue(r, w) Then
                w = New UltraGridRow(Me, r)
                _wrappers(r) = w
            End If
            Return w
        End Function

        Private Function PeekWrapper(r As DataGridViewRow) As UltraGridRow
            Dim w As UltraGridRow = Nothing
            _wrappers.TryGetValue(r, w)
            Return w
        End Function

        Friend Function DataRows() As List(Of UltraGridRow)
            Dim list As New List(Of UltraGridRow)
            For Each r As DataGridViewRow In _dgv.Rows
                If Not r.IsNewRow Then list.Add(Wrap(r))
            Next
            Return list
        End Function

        Friend Function SelectedDataRows() As List(Of UltraGridRow)
            Dim list As New List(Of UltraGridRow)
            For Each r As DataGridViewRow In _dgv.SelectedRows
                If Not r.IsNewRow AndAlso r.Index >= 0 Then list.Add(Wrap(r))
            Next
            list.Sort(Function(a, b) a.Index.CompareTo(b.Index))
            Return list
        End Function

        Friend Sub InvalidateRow(r As DataGridViewRow)
            If r IsNot Nothing AndAlso r.Index >= 0 AndAlso r.DataGridView Is _dgv Then _dgv.InvalidateRow(r.Index)
        End Sub

        Private Function FirstVisibleColumn() As DataGridViewColumn
            Return _dgv.Columns.GetFirstColumn(DataGridViewElementStates.Visible)
        End Function

        Friend Sub ActivateCell(cell As UltraGridCell)
            Dim gc As DataGridViewColumn = GridColumnOf(cell.Column)
            If gc Is Nothing OrElse Not gc.Visible OrElse Not cell.Row.GridRow.Visible Then Return
            Try
                _dgv.CurrentCell = cell.Row.GridRow.Cells(gc.Index)
            Catch ex As Exception
            End Try
        End Sub

        Friend Sub SetRowVisible(r As DataGridViewRow, visible As Boolean)
            If r.IsNewRow OrElse r.Visible = visible Then Return
            Try
                If Not visible AndAlso _dgv.CurrentCell IsNot Nothing AndAlso _dgv.CurrentCell.RowIndex = r.Index Then
                    If _dgv.IsCurrentCellInEditMode Then _dgv.EndEdit()
                    _dgv.CurrentCell = Nothing
                End If
                r.Visible = visible
            Catch ex As Exception
                ' The currency manager's position row cannot be hidden: move the position first.
                Try
                    Dim cm As CurrencyManager = GetCurrencyManager()
                    If cm Is Nothing Then Return
                    Dim other As Integer = -1
                    For i As Integer = 0 To Math.Min(cm.Count, _dgv.Rows.Count) - 1
                        If i <> r.Index AndAlso _dgv.Rows(i).Visible AndAlso Not _dgv.Rows(i).IsNewRow Then other = i : Exit For
                    Next
                    If other >= 0 Then
                        cm.Position = other
                        r.Visible = visible
                    Else
                        cm.SuspendBinding()
                        r.Visible = visible
                        cm.ResumeBinding()
                    End If
                Catch ex2 As Exception
                End Try
            End Try
        End Sub

        ' ------------------------------------------------------------ row operations

        Friend Function AddNewRow() As UltraGridRow
            ' In this stub only AfterRowInsert is raised for the added row. Infragistics also
            ' raises BeforeRowInsert before adding, which can cancel the add.
            Dim cm As CurrencyManager = GetCurrencyManager()
            If cm Is Nothing Then Return Nothing
            CloseCombo(True)
            Try
                If _dgv.IsCurrentCellInEditMode Then _dgv.EndEdit()
                CommitDirtyRow()
                cm.EndCurrentEdit()
            Catch ex As Exception
            End Try
            Try
                cm.AddNew()
            Catch ex As Exception
                ' The view lagged behind its list: resynchronise and go on with the added item.
                Try
                    cm.Refresh()
                Catch ex2 As Exception
                End Try
                AfterBinding()
            End Try
            Dim idx As Integer = cm.Position
            If idx < 0 OrElse idx >= _dgv.Rows.Count Then Return Nothing
            Dim r As DataGridViewRow = _dgv.Rows(idx)
            Dim w As UltraGridRow = Wrap(r)
            ApplyDefaults(w)
            RaiseEvent AfterRowInsert(Me, New RowEventArgs(w))
            ActiveRow = w
            _dirtyRow = r
            ApplyFilters()
            Return w
        End Function

        Private Sub ApplyDefaults(w As UltraGridRow)
            For Each c As UltraGridColumn In Band0.Columns
                If c.DefaultCellValue Is Nothing OrElse Not c.IsBound Then Continue For
                Dim v As Object = GetCellValue(w.Cells(c.Key))
                If v Is Nothing OrElse TypeOf v Is DBNull Then
                    Try
                        SetCellValue(w.Cells(c.Key), c.DefaultCellValue)
                    Catch ex As Exception
                    End Try
                End If
            Next
        End Sub

        Friend Function DeleteRow(w As UltraGridRow) As Boolean
            Dim r As DataGridViewRow = w.GridRow
            If r.IsNewRow OrElse r.Index < 0 Then Return False
            CloseCombo(False)
            Try
                ' An edit in another row is ended as leaving the cell ends it, and begun again once the row
                ' is gone.
                Dim current As Object = If(_dgv.CurrentRow Is r, Nothing, _dgv.CurrentRow?.DataBoundItem)
                Dim col As Integer = _dgv.CurrentCellAddress.X
                Dim editing As Boolean = _dgv.IsCurrentCellInEditMode
                If editing AndAlso current IsNot Nothing Then
                    _dgv.EndEdit()
                ElseIf editing Then
                    _dgv.CancelEdit()
                End If
                Dim cm As CurrencyManager = GetCurrencyManager()
                If cm IsNot Nothing Then
                    ' Removing a row cancels a pending new item elsewhere (Mono), so that one is committed first.
                    If r.Index = cm.Position Then cm.CancelCurrentEdit() Else cm.EndCurrentEdit()
                    ' The moves Mono makes while it removes the row are no user's (the rows lag behind the list),
                    ' and Mono keeps the old current address when a row above it goes: another current row's
                    ' cell is made current again.
                    Dim j As Integer = -1
                    _suppressEvents += 1
                    Try
                        If r.Index < cm.Count Then cm.RemoveAt(r.Index)
                        j = IndexOfItem(current)
                        If j >= 0 AndAlso col >= 0 Then
                            _dgv.CurrentCell = Nothing
                            _dgv.CurrentCell = _dgv.Rows(j).Cells(col)
                        End If
                    Finally
                        _suppressEvents -= 1
                    End Try
                    If editing AndAlso j >= 0 AndAlso col >= 0 Then _dgv.BeginEdit(True)
                Else
                    _dgv.Rows.Remove(r)
                End If
                _wrappers.Remove(r)
                If _dirtyRow Is r Then _dirtyRow = Nothing
                ApplyOverrides()
                Return True
            Catch ex As Exception
                Return False
            End Try
        End Function

        ' ------------------------------------------------------------ filtering

        Private _filterQueued As Boolean
        Private Sub ApplyFiltersLater()
            If Not Band0.ColumnFilters.HasConditions Then Return
            If _filterQueued OrElse Not IsHandleCreated Then
                If Not IsHandleCreated Then ApplyFilters()
                Return
            End If
            _filterQueued = True
            BeginInvoke(New MethodInvoker(Sub()
                                              _filterQueued = False
                                              ApplyFilters()
                                          End Sub))
        End Sub

        ''' <summary>Hides rows for which a filter condition's MeetsCriteria returns False.</summary>
        Friend Sub ApplyFilters()
            If _applyingFilters OrElse _initializing Then Return
            _applyingFilters = True
            Try
                Dim filters As ColumnFiltersCollection = Band0.ColumnFilters
                Dim wanted As New List(Of Boolean)
                Dim anyHidden As Boolean = False
                For i As Integer = 0 To _dgv.Rows.Count - 1
                    Dim r As DataGridViewRow = _dgv.Rows(i)
                    Dim ok As Boolean = True
                    If Not r.IsNewRow Then
                        Try
                            ok = filters.RowPasses(Wrap(r))
                        Catch ex As Exception
                            ok = True
                        End Try
                    End If
                    wanted.Add(ok)
                    If Not ok AndAlso r.Visible Then anyHidden = True
                Next
                Dim cur As DataGridViewCell = _dgv.CurrentCell
                If anyHidden AndAlso cur IsNot Nothing AndAlso cur.RowIndex >= 0 AndAlso cur.RowIndex < wanted.Count AndAlso Not wanted(cur.RowIndex) Then
                    ' The current row is about to be hidden: commit it and move to a row that stays.
                    Try
                        If _dgv.IsCurrentCellInEditMode Then _dgv.EndEdit()
                        If _dirtyRow IsNot Nothing Then CommitDirtyRow()
                        Dim cm As CurrencyManager = GetCurrencyManager()
                        If cm IsNot Nothing Then cm.EndCurrentEdit()
                    Catch ex As Exception
                    End Try
                    If _dgv.Rows.Count <> wanted.Count Then
                        _applyingFilters = False
                        ApplyFilters()
                        Return
                    End If
                    Dim target As Integer = -1
                    For i As Integer = 0 To wanted.Count - 1
                        If wanted(i) AndAlso Not _dgv.Rows(i).IsNewRow Then target = i : Exit For
                    Next
                    Dim col As DataGridViewColumn = FirstVisibleColumn()
                    Try
                        If target >= 0 AndAlso col IsNot Nothing Then
                            _dgv.CurrentCell = _dgv.Rows(target).Cells(col.Index)
                        Else
                            _dgv.CurrentCell = Nothing
                        End If
                    Catch ex As Exception
                    End Try
                End If
                For i As Integer = 0 To Math.Min(wanted.Count, _dgv.Rows.Count) - 1
                    SetRowVisible(_dgv.Rows(i), wanted(i))
                Next
            Finally
                _applyingFilters = False
            End Try
        End Sub

        ' ------------------------------------------------------------ cell values

        Private Function FindProperty(key As String) As PropertyDescriptor
            If _props Is Nothing Then Return Nothing
            Return _props.Find(key, True)
        End Function

        Friend Function GetCellValue(cell As UltraGridCell) As Object
            Dim r As DataGridViewRow = cell.Row.GridRow
            If cell.Column.IsBound AndAlso Not r.IsNewRow Then
                Dim item As Object = r.DataBoundItem
                Dim pd As PropertyDescriptor = FindProperty(cell.Column.Key)
                If item IsNot Nothing AndAlso pd IsNot Nothing Then
                    Try
                        Return pd.GetValue(item)
                    Catch ex As Exception
                        Return Nothing
                    End Try
                End If
            End If
            Dim gc As DataGridViewColumn = GridColumnOf(cell.Column)
            If gc Is Nothing OrElse r.Index < 0 Then Return Nothing
            Return r.Cells(gc.Index).Value
        End Function

        Friend Sub SetCellValue(cell As UltraGridCell, value As Object)
            If _inExitEdit AndAlso _dgv.CurrentCell IsNot Nothing AndAlso IsActive(cell) Then
                ' Set from BeforeExitEditMode: this value is committed instead of the editor text.
                _hasPending = True
                _pendingValue = value
                _pendingCell = cell
                Return
            End If
            WriteValue(cell, value)
        End Sub

        Private Function IsActive(cell As UltraGridCell) As Boolean
            Dim c As DataGridViewCell = _dgv.CurrentCell
            If c Is Nothing Then Return False
            Return c.RowIndex = cell.Row.GridRow.Index AndAlso String.Equals(_dgv.Columns(c.ColumnIndex).Name, cell.Column.Key, StringComparison.OrdinalIgnoreCase)
        End Function

        Private Sub WriteValue(cell As UltraGridCell, value As Object)
            Dim r As DataGridViewRow = cell.Row.GridRow
            If cell.Column.IsBound AndAlso Not r.IsNewRow Then
                Dim item As Object = r.DataBoundItem
                Dim pd As PropertyDescriptor = FindProperty(cell.Column.Key)
                If item IsNot Nothing AndAlso pd IsNot Nothing Then
                    pd.SetValue(item, ConvertTo(value, pd.PropertyType))
                    InvalidateRow(r)
                    Return
                End If
            End If
            Dim gc As DataGridViewColumn = GridColumnOf(cell.Column)
            If gc Is Nothing OrElse r.Index < 0 Then Return
            _suppressEvents += 1
            Try
                r.Cells(gc.Index).Value = value
            Finally
                _suppressEvents -= 1
            End Try
        End Sub

        Friend Shared Function ConvertTo(value As Object, t As Type) As Object
            If t Is Nothing OrElse t Is GetType(Object) Then Return value
            Dim under As Type = Nullable.GetUnderlyingType(t)
            If value Is Nothing OrElse TypeOf value Is DBNull Then
                If under IsNot Nothing OrElse Not t.IsValueType Then Return Nothing
                Return value
            End If
            If under IsNot Nothing Then t = under
            If t.IsInstanceOfType(value) Then Return value
            Try
                If t.IsEnum Then
                    If TypeOf value Is String Then Return [Enum].Parse(t, CStr(value), True)
                    Return [Enum].ToObject(t, Convert.ToInt64(value))
                End If
                If TypeOf value Is String AndAlso t IsNot GetType(String) Then
                    Dim parsed As Object = ParseText(CStr(value), t)
                    If parsed IsNot Nothing Then Return parsed
                End If
                Return Convert.ChangeType(value, t, CultureInfo.CurrentCulture)
            Catch ex As Exception
                Return value
            End Try
        End Function

        ''' <summary>Reads edited text as a number/date/boolean, allowing currency, grouping and percent signs.</summary>
        Friend Shared Function ParseText(text As String, t As Type) As Object
            If t Is Nothing Then Return Nothing
            Dim under As Type = Nullable.GetUnderlyingType(t)
            If under IsNot Nothing Then t = under
            Dim s As String = If(text, "").Trim()
            If t Is GetType(String) Then Return s
            If s.Length = 0 Then Return Nothing
            If t.IsEnum Then
                Try
                    Return [Enum].Parse(t, s, True)
                Catch ex As Exception
                    Return Nothing
                End Try
            End If
            Select Case Type.GetTypeCode(t)
                Case TypeCode.Decimal, TypeCode.Double, TypeCode.Single, TypeCode.Int16, TypeCode.Int32, TypeCode.Int64, TypeCode.Byte, TypeCode.UInt16, TypeCode.UInt32, TypeCode.UInt64
                    Dim pct As Boolean = s.Contains("%")
                    Dim nf As NumberFormatInfo = NumberFormatInfo.CurrentInfo
                    s = s.Replace("%", "").Replace(nf.CurrencySymbol, "").Replace("$", "").Trim()
                    Dim neg As Boolean = s.StartsWith("(") AndAlso s.EndsWith(")")
                    If neg Then s = s.Substring(1, s.Length - 2)
                    Dim d As Decimal
                    If Not Decimal.TryParse(s, NumberStyles.Any, CultureInfo.CurrentCulture, d) Then Return Nothing
                    If neg Then d = -d
                    If pct Then d = d / 100D
                    Return Convert.ChangeType(d, t, CultureInfo.InvariantCulture)
                Case TypeCode.DateTime
                    Dim dt As DateTime
                    If DateTime.TryParse(s, dt) Then Return dt
                    Return Nothing
                Case TypeCode.Boolean
                    Dim b As Boolean
                    If Boolean.TryParse(s, b) Then Return b
                    Return Nothing
            End Select
            Try
                Return Convert.ChangeType(s, t, CultureInfo.CurrentCulture)
            Catch ex As Exception
                Return Nothing
            End Try
        End Function

        Friend Function GetCellText(cell As UltraGridCell) As String
            If IsActive(cell) Then
                If _editText IsNot Nothing Then Return _editText
                If _combo IsNot Nothing AndAlso _comboCell IsNot Nothing Then Return _combo.Text
                If _dgv.IsCurrentCellInEditMode AndAlso _dgv.EditingControl IsNot Nothing Then Return _dgv.EditingControl.Text
            End If
            Return FormatValue(cell, GetCellValue(cell))
        End Function

        Private Function ValueListOf(cell As UltraGridCell) As ValueListItemsCollection
            Dim editor As Control = If(cell IsNot Nothing, cell.EditorComponent, Nothing)
            If editor Is Nothing AndAlso cell IsNot Nothing Then editor = cell.Column.EditorComponent
            Dim ce As Infragistics.Win.UltraWinEditors.UltraComboEditor = TryCast(editor, Infragistics.Win.UltraWinEditors.UltraComboEditor)
            If ce Is Nothing Then Return Nothing
            Return ce.Items
        End Function

        Private Function FormatOf(cell As UltraGridCell) As String
            If cell.Editor IsNot Nothing AndAlso cell.Editor.Owner IsNot Nothing Then
                Dim f As String = cell.Editor.Owner.FormatString
                If Not String.IsNullOrEmpty(f) Then Return f
            End If
            Return cell.Column.Format
        End Function

        Private Function FormatValue(cell As UltraGridCell, value As Object) As String
            If value Is Nothing OrElse TypeOf value Is DBNull Then Return ""
            Dim items As ValueListItemsCollection = ValueListOf(cell)
            If items IsNot Nothing Then
                Dim i As Integer = items.IndexOfValue(value)
                If i >= 0 Then Return items(i).DisplayText
            End If
            Dim fmt As String = FormatOf(cell)
            If Not String.IsNullOrEmpty(fmt) AndAlso TypeOf value Is IFormattable Then
                Try
                    Return CType(value, IFormattable).ToString(fmt, CultureInfo.CurrentCulture)
                Catch ex As Exception
                End Try
            End If
            Return Convert.ToString(value, CultureInfo.CurrentCulture)
        End Function

        Friend Shared Function ToAlignment(h As HAlign) As DataGridViewContentAlignment
            Select Case h
                Case HAlign.Right : Return DataGridViewContentAlignment.MiddleRight
                Case HAlign.Center : Return DataGridViewContentAlignment.MiddleCenter
                Case HAlign.Left : Return DataGridViewContentAlignment.MiddleLeft
            End Select
            Return DataGridViewContentAlignment.NotSet
        End Function

        Friend Sub ApplyCellActivation(cell As UltraGridCell)
            Dim gc As DataGridViewColumn = GridColumnOf(cell.Column)
            Dim r As DataGridViewRow = cell.Row.GridRow
            If gc Is Nothing OrElse r.Index < 0 Then Return
            Dim a As Activation = cell.Activation
            Try
                r.Cells(gc.Index).ReadOnly = a = Activation.NoEdit OrElse a = Activation.Disabled OrElse gc.ReadOnly
                r.Cells(gc.Index).Style.ForeColor = If(a = Activation.Disabled, SystemColors.GrayText, Color.Empty)
            Catch ex As Exception
            End Try
        End Sub

        Private Function CellAt(rowIndex As Integer, colIndex As Integer) As UltraGridCell
            If rowIndex < 0 OrElse colIndex < 0 Then Return Nothing
            Dim c As UltraGridColumn = ColumnOf(_dgv.Columns(colIndex))
            If c Is Nothing Then Return Nothing
            Return Wrap(_dgv.Rows(rowIndex)).Cells(c.Key)
        End Function

        ' ------------------------------------------------------------ DataGridView events

        Private Sub Dgv_CellFormatting(sender As Object, e As DataGridViewCellFormattingEventArgs)
            If e.RowIndex < 0 OrElse e.ColumnIndex < 0 Then Return
            Dim col As UltraGridColumn = ColumnOf(_dgv.Columns(e.ColumnIndex))
            If col Is Nothing Then Return
            Dim r As DataGridViewRow = _dgv.Rows(e.RowIndex)
            Dim w As UltraGridRow = PeekWrapper(r)
            Dim cell As UltraGridCell = If(w IsNot Nothing, w.Cells.Peek(col.Key), Nothing)
            Dim align As DataGridViewContentAlignment = ToAlignment(col.CellAppearance.TextHAlign)
            If align <> DataGridViewContentAlignment.NotSet Then e.CellStyle.Alignment = align
            If TypeOf _dgv.Columns(e.ColumnIndex) Is DataGridViewButtonColumn OrElse TypeOf _dgv.Columns(e.ColumnIndex) Is DataGridViewCheckBoxColumn Then Return
            If e.Value Is Nothing OrElse TypeOf e.Value Is DBNull Then Return
            Dim editor As Control = If(cell IsNot Nothing AndAlso cell.EditorComponent IsNot Nothing, cell.EditorComponent, col.EditorComponent)
            Dim ce As Infragistics.Win.UltraWinEditors.UltraComboEditor = TryCast(editor, Infragistics.Win.UltraWinEditors.UltraComboEditor)
            If ce IsNot Nothing Then
                Dim i As Integer = ce.Items.IndexOfValue(e.Value)
                If i >= 0 Then
                    e.Value = ce.Items(i).DisplayText
                    e.FormattingApplied = True
                    Return
                End If
            End If
            Dim fmt As String = col.Format
            If cell IsNot Nothing AndAlso cell.Editor IsNot Nothing AndAlso cell.Editor.Owner IsNot Nothing AndAlso Not String.IsNullOrEmpty(cell.Editor.Owner.FormatString) Then fmt = cell.Editor.Owner.FormatString
            If Not String.IsNullOrEmpty(fmt) AndAlso TypeOf e.Value Is IFormattable Then
                Try
                    e.Value = CType(e.Value, IFormattable).ToString(fmt, CultureInfo.CurrentCulture)
                    e.FormattingApplied = True
                Catch ex As Exception
                End Try
            End If
        End Sub

        Private Sub Dgv_CellPainting(sender As Object, e As DataGridViewCellPaintingEventArgs)
            If e.RowIndex < 0 OrElse e.ColumnIndex < 0 Then Return
            If Not TypeOf _dgv.Columns(e.ColumnIndex) Is DataGridViewButtonColumn Then Return
            Dim r As DataGridViewRow = _dgv.Rows(e.RowIndex)
            If r.IsNewRow Then
                e.PaintBackground(e.CellBounds, False)
                e.Handled = True
                Return
            End If
            Dim w As UltraGridRow = PeekWrapper(r)
            Dim col As UltraGridColumn = ColumnOf(_dgv.Columns(e.ColumnIndex))
            Dim cell As UltraGridCell = If(w IsNot Nothing AndAlso col IsNot Nothing, w.Cells.Peek(col.Key), Nothing)
            Dim img As Image = Nothing
            If cell IsNot Nothing AndAlso cell.HasButtonAppearance Then img = TryCast(cell.ButtonAppearance.Image, Image)
            If img Is Nothing AndAlso col IsNot Nothing AndAlso col.CellButtonAppearance IsNot Nothing Then img = TryCast(col.CellButtonAppearance.Image, Image)
            e.PaintBackground(e.CellBounds, False)
            If img IsNot Nothing Then
                Dim sz As Integer = Math.Min(Math.Min(e.CellBounds.Width, e.CellBounds.Height) - 2, 16)
                Dim rc As New Rectangle(e.CellBounds.X + (e.CellBounds.Width - sz) \ 2, e.CellBounds.Y + (e.CellBounds.Height - sz) \ 2, sz, sz)
                e.Graphics.DrawImage(img, rc)
            Else
                ControlPaint.DrawButton(e.Graphics, Rectangle.Inflate(e.CellBounds, -1, -1), ButtonState.Normal)
            End If
            e.Handled = True
        End Sub

        Private Sub Dgv_CellClick(sender As Object, e As DataGridViewCellEventArgs)
            If e.RowIndex < 0 OrElse e.ColumnIndex < 0 Then Return
            If TypeOf _dgv.Columns(e.ColumnIndex) Is DataGridViewButtonColumn Then Return
            If Not _dgv.IsCurrentCellInEditMode AndAlso Not _dgv.Columns(e.ColumnIndex).ReadOnly Then
                Try
                    _dgv.BeginEdit(True)
                Catch ex As Exception
                End Try
            End If
        End Sub

        Private Sub Dgv_CellContentClick(sender As Object, e As DataGridViewCellEventArgs)
            If e.RowIndex < 0 OrElse e.ColumnIndex < 0 Then Return
            If Not TypeOf _dgv.Columns(e.ColumnIndex) Is DataGridViewButtonColumn Then Return
            If _dgv.Rows(e.RowIndex).IsNewRow Then Return
            Dim cell As UltraGridCell = CellAt(e.RowIndex, e.ColumnIndex)
            If cell Is Nothing Then Return
            ' Raised after the click completes so the handler may delete the row.
            BeginInvoke(New MethodInvoker(Sub() RaiseEvent ClickCellButton(Me, New CellEventArgs(cell))))
        End Sub

        Private Sub Dgv_CellBeginEdit(sender As Object, e As DataGridViewCellCancelEventArgs)
            If _suppressEvents > 0 Then Return
            Dim cell As UltraGridCell = CellAt(e.RowIndex, e.ColumnIndex)
            If cell Is Nothing Then Return
            If cell.Activation = Activation.NoEdit OrElse cell.Activation = Activation.Disabled Then
                e.Cancel = True
                Return
            End If
            If _dgv.Rows(e.RowIndex).IsNewRow Then Return
            Dim args As New CancelEventArgs()
            RaiseEvent BeforeEnterEditMode(Me, args)
            If args.Cancel Then
                e.Cancel = True
                Return
            End If
            Dim items As ValueListItemsCollection = ValueListOf(cell)
            If items IsNot Nothing Then
                e.Cancel = True
                Dim rowIndex As Integer = e.RowIndex, colIndex As Integer = e.ColumnIndex
                BeginInvoke(New MethodInvoker(Sub() ShowCombo(cell, items, rowIndex, colIndex)))
            End If
        End Sub

        Private Sub Dgv_EditingControlShowing(sender As Object, e As DataGridViewEditingControlShowingEventArgs)
            ' Like the original editor, edit the raw value rather than its formatted text.
            Dim cell As UltraGridCell = ActiveCell
            If cell Is Nothing OrElse Not TypeOf e.Control Is TextBox Then Return
            Dim v As Object = GetCellValue(cell)
            Dim s As String
            If v Is Nothing OrElse TypeOf v Is DBNull Then
                s = ""
            ElseIf TypeOf v Is IFormattable AndAlso Not TypeOf v Is [Enum] Then
                s = CType(v, IFormattable).ToString(Nothing, CultureInfo.CurrentCulture)
            Else
                s = v.ToString()
            End If
            e.Control.Text = s
            CType(e.Control, TextBox).SelectAll()
        End Sub

        Private Sub Dgv_CellValidating(sender As Object, e As DataGridViewCellValidatingEventArgs)
            If _suppressEvents > 0 OrElse Not _dgv.IsCurrentCellInEditMode Then Return
            Dim cell As UltraGridCell = CellAt(e.RowIndex, e.ColumnIndex)
            If cell Is Nothing OrElse _dgv.Rows(e.RowIndex).IsNewRow AndAlso Not _dgv.IsCurrentRowDirty Then Return
            _editText = Convert.ToString(e.FormattedValue)
            _inExitEdit = True
            _hasPending = False
            Try
                Dim args As New BeforeExitEditModeEventArgs(False, False)
                RaiseEvent BeforeExitEditMode(Me, args)
                If args.Cancel Then
                    e.Cancel = True
                    _hasPending = False
                    Return
                End If
                If _dgv.IsCurrentCellDirty OrElse _hasPending Then
                    Dim nv As Object = If(_hasPending, _pendingValue, ParseText(_editText, If(cell.Column.DataType, GetType(String))))
                    Dim bu As New BeforeCellUpdateEventArgs(cell, nv)
                    RaiseEvent BeforeCellUpdate(Me, bu)
                    If bu.Cancel Then
                        _hasPending = False
                        _dgv.CancelEdit()
                    End If
                End If
            Finally
                _inExitEdit = False
                _editText = Nothing
            End Try
        End Sub

        Private Sub Dgv_CellParsing(sender As Object, e As DataGridViewCellParsingEventArgs)
            If _hasPending Then
                _hasPending = False
                e.Value = ConvertTo(_pendingValue, e.DesiredType)
                e.ParsingApplied = True
                Return
            End If
            If e.Value Is Nothing OrElse Not TypeOf e.Value Is String Then Return
            Dim t As Type = e.DesiredType
            If t Is Nothing OrElse t Is GetType(String) OrElse t Is GetType(Object) Then Return
            Dim s As String = CStr(e.Value)
            If s.Trim().Length = 0 Then
                e.Value = If(Nullable.GetUnderlyingType(t) IsNot Nothing OrElse Not t.IsValueType, Nothing, CObj(DBNull.Value))
                e.ParsingApplied = True
                Return
            End If
            Dim parsed As Object = ParseText(s, t)
            If parsed IsNot Nothing Then
                e.Value = parsed
                e.ParsingApplied = True
            End If
        End Sub

        Private Sub Dgv_CellEndEdit(sender As Object, e As DataGridViewCellEventArgs)
            If _hasPending Then
                ' The editor text was unchanged, so no parse ran: write the handler's value now.
                _hasPending = False
                Dim cell As UltraGridCell = _pendingCell
                _pendingCell = Nothing
                If cell IsNot Nothing Then
                    Try
                        WriteValue(cell, _pendingValue)
                    Catch ex As Exception
                    End Try
                End If
            End If
        End Sub

        Private Sub Dgv_CellValueChanged(sender As Object, e As DataGridViewCellEventArgs)
            If _suppressEvents > 0 OrElse e.RowIndex < 0 OrElse e.ColumnIndex < 0 Then Return
            Dim r As DataGridViewRow = _dgv.Rows(e.RowIndex)
            If r.IsNewRow Then Return
            _dirtyRow = r
            Dim cell As UltraGridCell = CellAt(e.RowIndex, e.ColumnIndex)
            If _hasPending AndAlso _pendingCell IsNot Nothing Then
                ' The value set in BeforeExitEditMode wins over the parsed editor text.
                _hasPending = False
                Dim pc As UltraGridCell = _pendingCell
                _pendingCell = Nothing
                Try
                    WriteValue(pc, _pendingValue)
                Catch ex As Exception
                End Try
            End If
            If cell IsNot Nothing Then RaiseEvent AfterCellUpdate(Me, New CellEventArgs(cell))
        End Sub

        Private Sub Dgv_RowValidated(sender As Object, e As DataGridViewCellEventArgs)
            If _suppressEvents > 0 OrElse e.RowIndex < 0 OrElse e.RowIndex >= _dgv.Rows.Count Then Return
            Dim r As DataGridViewRow = _dgv.Rows(e.RowIndex)
            If _dirtyRow IsNot r Then Return
            CommitDirtyRow()
        End Sub

        ''' <summary>Commits the row changed last (if any) to the source and raises AfterRowUpdate.</summary>
        Friend Sub CommitDirtyRow()
            Dim r As DataGridViewRow = _dirtyRow
            _dirtyRow = Nothing
            If r Is Nothing OrElse r.IsNewRow OrElse r.Index < 0 OrElse r.DataGridView IsNot _dgv Then Return
            Try
                Dim cm As CurrencyManager = GetCurrencyManager()
                If cm IsNot Nothing AndAlso cm.Position = r.Index Then cm.EndCurrentEdit()
                Dim drv As DataRowView = TryCast(r.DataBoundItem, DataRowView)
                If drv IsNot Nothing AndAlso (drv.IsEdit OrElse drv.IsNew) Then drv.EndEdit()
            Catch ex As Exception
            End Try
            RaiseEvent AfterRowUpdate(Me, New RowEventArgs(Wrap(r)))
            CheckRowCountLater()
        End Sub

        Private _countCheckQueued As Boolean
        ''' <summary>Mono's DataGridView can show a committed new row twice; rebind rows when counts disagree.</summary>
        Private Sub CheckRowCountLater()
            If _countCheckQueued OrElse Not IsHandleCreated Then Return
            _countCheckQueued = True
            BeginInvoke(New MethodInvoker(Sub()
                                              _countCheckQueued = False
                                              Dim cm As CurrencyManager = GetCurrencyManager()
                                              If cm Is Nothing OrElse _dgv.IsCurrentCellInEditMode Then Return
                                              Dim expected As Integer = cm.Count + If(_dgv.AllowUserToAddRows, 1, 0)
                                              If _dgv.Rows.Count <> expected Then
                                                  Try
                                                      cm.Refresh()
                                                  Catch ex As Exception
                                                  End Try
                                                  If _dgv.Rows.Count <> cm.Count + If(_dgv.AllowUserToAddRows, 1, 0) Then
                                                      ' The failed reset also left a new row begun by the grid.
                                                      Dim drv As DataRowView = TryCast(cm.Current, DataRowView)
                                                      If drv IsNot Nothing AndAlso drv.IsNew Then cm.CancelCurrentEdit()
                                                      Bind()
                                                  Else
                                                      AfterBinding()
                                                  End If
                                              End If
                                          End Sub))
        End Sub

        Private _templateItem As Object
        Private _templateValues As Object()

        ''' <summary>
        ''' Adds the row the user starts in the template row, in the column entered. Like the original
        ''' template, a row the user leaves as it was added is taken back. The row is known by its list
        ''' item, because Mono makes new grid rows when the list resets.
        ''' </summary>
        Friend Sub AddFromTemplate(colIndex As Integer)
            Dim w As UltraGridRow = AddNewRow()
            If w Is Nothing Then Return
            If colIndex >= 0 Then _dgv.CurrentCell = w.GridRow.Cells(colIndex)
            _templateItem = w.GridRow.DataBoundItem
            _templateValues = ItemValues(_templateItem)
        End Sub

        Private Function ItemValues(item As Object) As Object()
            If item Is Nothing OrElse _props Is Nothing Then Return New Object() {}
            Return _props.Cast(Of PropertyDescriptor).Select(Function(pd) pd.GetValue(item)).ToArray
        End Function

        ''' <summary>The item's index in the bound list (a data view's row views by their rows), or -1.</summary>
        Private Function IndexOfItem(item As Object) As Integer
            Dim cm As CurrencyManager = GetCurrencyManager()
            If cm Is Nothing OrElse item Is Nothing Then Return -1
            Dim drv As DataRowView = TryCast(item, DataRowView)
            For i As Integer = 0 To cm.Count - 1
                Dim o As Object = cm.List(i)
                If o Is item OrElse (drv IsNot Nothing AndAlso TypeOf o Is DataRowView AndAlso DirectCast(o, DataRowView).Row Is drv.Row) Then Return i
            Next
            Return -1
        End Function

        Private Sub Dgv_CurrentCellChanged(sender As Object, e As EventArgs)
            If _suppressEvents > 0 OrElse _applyingFilters Then Return
            CloseCombo(True)
            Dim r As DataGridViewRow = _dgv.CurrentRow
            If _templateItem IsNot Nothing AndAlso (r Is Nothing OrElse r.Index <> IndexOfItem(_templateItem)) Then
                ' Taken back once the move that left it is done.
                Dim item As Object = _templateItem, values As Object() = _templateValues
                _templateItem = Nothing
                If IsHandleCreated Then
                    BeginInvoke(New MethodInvoker(Sub()
                                                      Dim i As Integer = IndexOfItem(item)
                                                      If i < 0 OrElse i >= _dgv.Rows.Count OrElse Not ItemValues(item).SequenceEqual(values) Then Return
                                                      If _dgv.CurrentCellAddress.Y <> i Then DeleteRow(Wrap(_dgv.Rows(i)))
                                                  End Sub))
                End If
            End If
            If r IsNot _lastActiveRow Then
                _lastActiveRow = r
                ' Leaving a changed row commits it (Mono raises no RowValidated for moves made in code).
                If _dirtyRow IsNot Nothing AndAlso _dirtyRow IsNot r Then CommitDirtyRow()
                If r IsNot Nothing Then RaiseEvent AfterRowActivate(Me, EventArgs.Empty)
            End If
        End Sub

        Private Sub Dgv_SelectionChanged(sender As Object, e As EventArgs)
            If _suppressEvents > 0 Then Return
            ' The event type is UltraGridRow in this stub even when the selection mode is cell
            ' selection. Infragistics passes the type of the objects whose selection changed, such
            ' as cells or columns.
            RaiseEvent AfterSelectChange(Me, New AfterSelectChangeEventArgs(GetType(UltraGridRow)))
        End Sub

        Private Sub Dgv_DataError(sender As Object, e As DataGridViewDataErrorEventArgs)
            ' In this stub a commit or parse error sets the cell's error text and cancels, with no
            ' message box. Infragistics reports a data error through its Error event and shows a
            ' message by default.
            e.ThrowException = False
            If (e.Context And DataGridViewDataErrorContexts.Commit) <> 0 OrElse (e.Context And DataGridViewDataErrorContexts.Parsing) <> 0 Then
                Try
                    _dgv.Rows(e.RowIndex).Cells(e.ColumnIndex).ErrorText = e.Exception.Message
                Catch ex As Exception
                End Try
                e.Cancel = True
            End If
        End Sub

        ' ------------------------------------------------------------ value-list editor

        Private Sub ShowCombo(cell As UltraGridCell, items As ValueListItemsCollection, rowIndex As Integer, colIndex As Integer)
            CloseCombo(False)
            If rowIndex >= _dgv.Rows.Count OrElse colIndex >= _dgv.Columns.Count Then Return
            Dim rect As Rectangle = _dgv.GetCellDisplayRectangle(colIndex, rowIndex, True)
            If rect.Width <= 0 OrElse rect.Height <= 0 Then Return
            Dim cb As New ComboBox()
            Dim restrict As Boolean = cell.Column.Style = ColumnStyle.DropDownValidate OrElse cell.Column.Style = ColumnStyle.DropDownList
            Dim owner As Infragistics.Win.UltraWinEditors.UltraComboEditor = TryCast(If(cell.EditorComponent, cell.Column.EditorComponent), Infragistics.Win.UltraWinEditors.UltraComboEditor)
            If owner IsNot Nothing AndAlso owner.DropDownStyle = DropDownStyle.DropDownList Then restrict = True
            cb.DropDownStyle = If(restrict, ComboBoxStyle.DropDownList, ComboBoxStyle.DropDown)
            For Each vi As ValueListItem In items
                cb.Items.Add(vi)
            Next
            Dim v As Object = GetCellValue(cell)
            Dim idx As Integer = items.IndexOfValue(v)
            If idx >= 0 Then
                cb.SelectedIndex = idx
            ElseIf Not restrict AndAlso v IsNot Nothing AndAlso Not TypeOf v Is DBNull Then
                cb.Text = v.ToString()
            End If
            cb.Bounds = New Rectangle(rect.X, rect.Y, Math.Max(rect.Width, 60), rect.Height)
            _combo = cb
            _comboCell = cell
            _comboItems = items
            _dgv.Controls.Add(cb)
            AddHandler cb.SelectionChangeCommitted, Sub(s, e) BeginInvoke(New MethodInvoker(Sub() CloseCombo(True)))
            AddHandler cb.Leave, Sub(s, e) CloseCombo(True)
            AddHandler cb.KeyDown, Sub(s, e)
                                       If e.KeyCode = Keys.Escape Then
                                           CloseCombo(False)
                                       ElseIf e.KeyCode = Keys.Enter OrElse e.KeyCode = Keys.Tab Then
                                           CloseCombo(True)
                                       End If
                                   End Sub
            cb.Focus()
            If restrict Then cb.DroppedDown = True
        End Sub

        Private _closingCombo As Boolean
        Private Sub CloseCombo(commit As Boolean)
            If _combo Is Nothing OrElse _closingCombo Then Return
            _closingCombo = True
            Dim cb As ComboBox = _combo
            Dim cell As UltraGridCell = _comboCell
            Try
                If commit AndAlso cell IsNot Nothing AndAlso cell.Row.GridRow.Index >= 0 Then
                    Dim newValue As Object
                    Dim vi As ValueListItem = TryCast(cb.SelectedItem, ValueListItem)
                    If vi IsNot Nothing AndAlso (cb.DropDownStyle = ComboBoxStyle.DropDownList OrElse cb.Text = vi.DisplayText) Then
                        newValue = vi.DataValue
                    Else
                        newValue = cb.Text
                        For Each it As ValueListItem In _comboItems
                            If String.Equals(it.DisplayText, cb.Text, StringComparison.CurrentCultureIgnoreCase) Then newValue = it.DataValue : Exit For
                        Next
                    End If
                    Dim old As Object = GetCellValue(cell)
                    _editText = cb.Text
                    _inExitEdit = True
                    _hasPending = False
                    Dim args As New BeforeExitEditModeEventArgs(False, False)
                    Try
                        RaiseEvent BeforeExitEditMode(Me, args)
                    Finally
                        _inExitEdit = False
                        _editText = Nothing
                    End Try
                    If _hasPending Then newValue = _pendingValue : _hasPending = False
                    If Not args.Cancel AndAlso Not ValueListItemsCollection.ValuesEqual(old, newValue) Then
                        Dim bu As New BeforeCellUpdateEventArgs(cell, newValue)
                        RaiseEvent BeforeCellUpdate(Me, bu)
                        If Not bu.Cancel Then
                            WriteValue(cell, newValue)
                            _dirtyRow = cell.Row.GridRow
                            RaiseEvent AfterCellUpdate(Me, New CellEventArgs(cell))
                        End If
                    End If
                End If
            Finally
                _combo = Nothing
                _comboCell = Nothing
                _comboItems = Nothing
                Try
                    _dgv.Controls.Remove(cb)
                    cb.Dispose()
                Catch ex As Exception
                End Try
                _closingCombo = False
            End Try
            If commit Then _dgv.Focus()
        End Sub

    End Class

End Namespace
