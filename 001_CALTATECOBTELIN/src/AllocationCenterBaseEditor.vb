''' <summary>
''' Edits a cost pool's base as a grid of candidate source pools, each with one numeric value.
''' Setting Pool rebuilds a backing DataTable keyed by pool id: it adds a zero row for each pool
''' that CanAllocateTo accepts, then overlays the pool's existing base component values by source
''' id. Each finished cell edit rewrites the pool's BaseComponents from the table and keeps only
''' rows with a positive value. The table and its grid columns are created on the first display and
''' reused for later pools.
''' </summary>
Public Class AllocationCenterBaseEditor

    Private BaseTable As DataTable
    Private _Pool As CostPool

    Public Property Pool() As CostPool
        Get
            Return _Pool
        End Get
        Set(ByVal value As CostPool)
            _Pool = value
            ' Assigning Nothing skips the refresh, so the grid keeps showing the previous pool's
            ' rows.
            If _Pool IsNot Nothing Then UpdateDisplay()
        End Set
    End Property

    Public Sub UpdateAllocationUnits()
        ' The columns exist only after UpdateDisplay has bound the table, so before the first
        ' display this call does nothing.
        If Grid.Columns.Count < 3 Then Exit Sub
        Grid.Columns(2).HeaderText = Pool.AllocationUnits
        Grid.AutoResizeColumns()
    End Sub

    Private Sub UpdateDisplay()
        If BaseTable Is Nothing Then
            InitTable()
            Grid.DataSource = BaseTable  'must follow column initialization
        End If

        'Display data
        BaseTable.Rows.Clear()

        If _Pool Is Nothing Then Exit Sub

        'insert one row for each potential source
        For Each OtherPool As CostPool In Services.Model.CostPools
            If CanAllocateTo(OtherPool) = True Then
                Dim row As DataRow = BaseTable.NewRow
                row.Item("id") = OtherPool.id
                row.Item("Pool") = OtherPool.ShortName
                row.Item("Value") = 0
                BaseTable.Rows.Add(row)
            End If
        Next

        'Overlay existing values
        For Each bc As ValueBasedComponent In Pool.BaseComponents
            ' Find works because id is the table's primary key. A component whose source is not a
            ' listed candidate finds no row, so it is not shown, and the next WriteTable drops it.
            Dim row As DataRow = BaseTable.Rows.Find(bc.SourceId)
            If row IsNot Nothing Then row.Item("Value") = bc.Value
        Next

        'format grid
        Grid.Columns(0).Visible = False
        Grid.Columns(1).ReadOnly = True
        Grid.Columns(1).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill

        Grid.Columns(2).HeaderText = Pool.AllocationUnits
        Grid.Columns(2).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        Grid.Columns(2).HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleRight
        Grid.Columns(2).AutoSizeMode = DataGridViewAutoSizeColumnMode.AllCells
        Grid.Columns(2).MinimumWidth = 150
        Grid.Columns(1).DefaultCellStyle.SelectionForeColor = Color.Black
        Grid.Columns(1).DefaultCellStyle.SelectionBackColor = Color.White

        Grid.AllowUserToAddRows = False
        Grid.AllowUserToDeleteRows = False
        Grid.RowHeadersVisible = False
    End Sub

    Private Function CanAllocateTo(ByVal OtherPool As CostPool) As Boolean
        If OtherPool Is Pool Then Return False 'can't allocate to self
        If OtherPool.PoolClass = PoolClassEnum.Direct Then Return False 'no point in inflating direct pools
        If OtherPool.PoolClass = PoolClassEnum.Lump Then Return False 'Lump pools aren't allocated into.
        If OtherPool.PoolClass = PoolClassEnum.Indirect Then Return True 'Revenue pools can accept allocations from all pools.
        ' A base pool is offered only if it does not already take this pool as a source, so two
        ' base pools cannot feed each other directly.
        If OtherPool.PoolClass = PoolClassEnum.Base Then
            For Each bc As ValueBasedComponent In OtherPool.BaseComponents
                If bc.SourceId = Pool.id Then Return False 'Not available if already is a component of the base.
            Next
            Return True
        End If
        ' Any pool class not handled above is never offered as a target.
        Return False
    End Function

    Private Sub InitTable()
        BaseTable = New DataTable

        'define columns - ID, Pool, and factor
        BaseTable.Columns.Add("id", GetType(String))
        BaseTable.Columns.Add("Pool", GetType(String))
        BaseTable.Columns.Add("Value", GetType(Double))

        'define primary key
        BaseTable.PrimaryKey = New DataColumn() {BaseTable.Columns("id")}

    End Sub

    Private Sub Grid_CellEndEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles Grid.CellEndEdit
        WriteTable()
    End Sub

    Private Sub WriteTable()

        ' The list is rebuilt from the whole table, so zero, negative or empty values remove a
        ' component. For example, rows A=5 and B=0 leave only a component for A with value 5.
        Pool.BaseComponents.Clear()


        For Each row As DataRow In BaseTable.Rows
            If Not IsDBNull(row.Item("Value")) AndAlso row.Item("Value") > 0 Then
                Dim BaseComponent As New ValueBasedComponent
                ' The row's id string is looked up again in the model's pool collection to get the
                ' source pool object.
                BaseComponent.Source = Services.Model.CostPools.Item(row.Item("id"))
                BaseComponent.Value = row.Item("Value")
                Pool.BaseComponents.Add(BaseComponent)
            End If
        Next
    End Sub

    Private Sub Grid_DataError(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewDataErrorEventArgs) Handles Grid.DataError
        ' Invalid input, such as text in the numeric Value column, is reverted to the cell's
        ' previous value instead of raising the grid's error dialog.
        Grid.CancelEdit()
    End Sub

End Class
