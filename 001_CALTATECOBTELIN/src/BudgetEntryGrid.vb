' Edits rows of an SQLite Entries table in an Infragistics grid whose columns, dropdowns, new-row
' defaults and query filters change with a named view. A caller sets Budget and the filter
' properties, then calls SetView. SetView saves and clears the previous view through Reset, runs
' the matching SetView_ method found by reflection, builds a parameterized select from the filters
' and fills the bound DataTable. AccountIds, JobId, EmployeeId, Unit, Quantity, Rate and
' Description serve both as query filters and as the values TableNewRow copies into each new row.
' DataTable events are re-raised as public events, and SaveChanges writes pending rows in one
' transaction.
Imports Infragistics.Win.UltraWinGrid
Imports Infragistics.Win

Public Class BudgetEntryGrid

    ''' <summary>
    ''' Created lazily by InitAdapter. Reset sets its SelectCommand to Nothing and SetView rebuilds
    ''' it from the current filters, while its insert, update and delete commands are reused by
    ''' every SaveChanges call.
    ''' </summary>
    Private _Adapter As System.Data.SQLite.SQLiteDataAdapter
    ''' <summary>
    ''' Declared WithEvents so the Handles clauses below bind to whichever table InitAdapter
    ''' assigns. It also carries the Amount and AutoAdded columns, which exist only in memory.
    ''' </summary>
    Private WithEvents _EntryTable As DataTable
    ''' <summary>
    ''' Backing list for AccountIds and AccountId. The employee and contract views replace it with
    ''' the ids of every account in their reporting category, and that list then becomes the
    ''' AccountId condition of the select.
    ''' </summary>
    Private _AccountIds As List(Of String)

    ''' <summary>
    ''' These four editors are shared by all views. Each view clears and reloads the items it needs
    ''' before attaching an editor to a column, so items from an earlier view do not remain.
    ''' </summary>
    Private cmbAccounts As New Infragistics.Win.UltraWinEditors.UltraComboEditor
    Private cmbJobs As New Infragistics.Win.UltraWinEditors.UltraComboEditor
    Private cmbEmployees As New Infragistics.Win.UltraWinEditors.UltraComboEditor
    Private cmbUnits As New Infragistics.Win.UltraWinEditors.UltraComboEditor

#Region " Associated Events "

    Public Event EntryColumnChanged(ByVal sender As Object, ByVal e As DataColumnChangeEventArgs)
    Public Event EntryRowChanged(ByVal sender As Object, ByVal e As DataRowChangeEventArgs)
    Public Event EntryRowDeleted(ByVal sender As Object, ByVal e As DataRowChangeEventArgs)
    ''' <summary>
    ''' EntryDataChanged is raised right after each of EntryColumnChanged, EntryRowChanged and
    ''' EntryRowDeleted, so a single cell edit can raise it more than once.
    ''' </summary>
    Public Event EntryDataChanged(ByVal sender As Object, ByVal e As EventArgs)
    Public Event GridRowActivated(ByVal sender As Object, ByVal e As EventArgs)
    Public Event GridReset(ByVal sender As Object, ByVal e As EventArgs)
#End Region


#Region " Columns and Properties "

    ''' <summary>
    ''' View settings that each SetView_ method fills and ResetGrid clears. StretchCols share spare
    ''' width in ResizeGrid, RequiredCols are checked by CheckRequiredCells, SingleRow caps the band
    ''' at one row, and AutoInsert adds a row when a view loads empty.
    ''' </summary>
    Private StretchCols() As String = {}
    Private RequiredCols() As String = {}
    Private SingleRow As Boolean = False
    Private AutoInsert As Boolean = False


    ''' <summary>
    ''' Supplies the connection and the account, job and employee lists. InitAdapter does nothing
    ''' while it is Nothing, so it must be set before the first Reset, SetView or EntryTable access.
    ''' </summary>
    Public Property Budget As Budget
    Public Property AccountId() As String
        Get
            ' Reads the first id, or an empty string when the list is empty. Setting the property
            ' replaces the whole list with one id, so AccountIds {"A","B"} followed by AccountId =
            ' "C" leaves {"C"}.
            If Me.AccountIds.Count > 0 Then
                Return Me.AccountIds(0)
            End If
            Return String.Empty
        End Get
        Set(ByVal value As String)
            _AccountIds = New List(Of String)
            _AccountIds.Add(value)
        End Set
    End Property
    ''' <summary>
    ''' When non-empty, JobId and EmployeeId each add an equality condition to the select, and both
    ''' are copied into new rows. Views blank the ones they do not filter on.
    ''' </summary>
    Public Property JobId As String
    Public Property EmployeeId As String
    ''' <summary>
    ''' Defaults that TableNewRow writes into each new row. Every view sets them before rows can be
    ''' added, and the filters above are reused as defaults in the same way.
    ''' </summary>
    Public Property Quantity As Single = 0
    Public Property Rate As Single = 0
    Public Property Amount As Single = 0
    Public Property Description As String = ""
    Public Property Unit As Integer = 0

    ''' <summary>
    ''' Holds the name last passed to SetView, stored even when no SetView_ method matched it.
    ''' Nothing is kept as an empty string.
    ''' </summary>
    Public Property ViewMode() As String
        Get
            Return _ViewMode
        End Get
        Set(ByVal value As String)
            If String.IsNullOrEmpty(value) Then
                _ViewMode = String.Empty
            Else
                _ViewMode = value
            End If
        End Set
    End Property
    Private _ViewMode = ""

    ''' <summary>
    ''' Never returns Nothing: a missing list is created empty on first read, and BuildSelectCommand
    ''' treats an empty list as no account filter.
    ''' </summary>
    Public Property AccountIds() As List(Of String)
        Get
            If _AccountIds Is Nothing Then
                _AccountIds = New List(Of String)
            End If
            Return _AccountIds
        End Get
        Set(ByVal value As List(Of String))
            _AccountIds = value
        End Set
    End Property

#End Region

#Region " Data adapter initialization "

    ''' <summary>
    ''' Built on first use. It stays Nothing while Budget is unset, so callers such as Reset, which
    ''' dereference it directly, need Budget set first.
    ''' </summary>
    Private ReadOnly Property Adapter As System.Data.SQLite.SQLiteDataAdapter
        Get
            If _Adapter Is Nothing Then
                InitAdapter()
            End If
            Return _Adapter
        End Get
    End Property

    ''' <summary>
    ''' The first read creates the adapter and the schema-only table, so the grid gets its columns
    ''' before any view runs.
    ''' </summary>
    Public ReadOnly Property EntryTable As DataTable
        Get
            If _EntryTable Is Nothing Then
                InitAdapter()
            End If
            Return _EntryTable
        End Get
    End Property

    ''' <summary>
    ''' Columns of the grid's first band. Every view and layout step looks up columns here by key,
    ''' so an unknown key fails at lookup.
    ''' </summary>
    Public ReadOnly Property Columns As ColumnsCollection
        Get
            Return Grid.DisplayLayout.Bands(0).Columns
        End Get
    End Property


#End Region

#Region " User Controls Events "

    ''' <summary>
    ''' Starts with the message label hidden, and turns off row selection for the band while leaving
    ''' cells editable.
    ''' </summary>
    Private Sub BudgetEntryGrid_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        lblMessage.Visible = False
        lblMessage.Dock = DockStyle.Fill

        Grid.DisplayLayout.Bands(0).Override.SelectTypeRow = SelectType.None
    End Sub

#End Region

#Region " Data Adapter Initialization "

    ''' <summary>
    ''' Rows are loaded by SetView through the adapter. This method leaves the table unchanged.
    ''' </summary>
    Public Sub Fill()
        'nothing is really filled
    End Sub

#End Region

#Region " Visible Columns "

    ''' <summary>
    ''' Writes pending edits through one transaction on Budget.Connection. The adapter's own Update
    ''' is not used; parameters are copied from the row by name instead. Any exception rolls the
    ''' transaction back and is shown. Because AcceptChanges is then skipped, the rows keep their
    ''' pending states and a later call sends them again.
    ''' </summary>
    Public Sub SaveChanges()
        If _EntryTable Is Nothing Then
            Exit Sub
        End If

        ' Rows are gathered into lists first and changed only after the loop, because removing or
        ' deleting rows while enumerating Rows would alter the collection being walked.
        Dim delEntries As New List(Of DataRow)
        Dim delBlankEntries As New List(Of DataRow)
        For Each dRow As DataRow In _EntryTable.Rows
            Select Case dRow.RowState
            Case DataRowState.Added, DataRowState.Modified
                ' A pending row without an EntryId has no key for update or delete, so it is
                ' removed from the table outright and never reaches the database.
                If String.IsNullOrEmpty(DBUtil.GetRowValue(Of String)(dRow, "EntryId", "")) Then
                    delBlankEntries.Add(dRow)
                Else
                    ' A keyed row that has no AccountId is marked deleted. An Added row then
                    ' vanishes from the table, while a Modified row becomes Deleted and its stored
                    ' copy is removed by the delete command below.
                    If String.IsNullOrEmpty(DBUtil.GetRowValue(Of String)(dRow, "AccountId", "")) Then
                        delEntries.Add(dRow)
                    End If
                End If
            End Select
        Next

        'remove incomplete entries that may exist
        For Each dRow In delBlankEntries
            _EntryTable.Rows.Remove(dRow)
        Next

        'maybe just remove from datatable (via the table)
        For Each dRow In delEntries
            dRow.Delete()
        Next

        ' GetChanges returns Nothing when no row is Added, Modified or Deleted, so an untouched
        ' view opens no transaction.
        Dim changes As DataTable = _EntryTable.GetChanges()
        If changes Is Nothing OrElse changes.Rows.Count = 0 Then
            'exit nothing changed 
            Exit Sub
        End If

        ' Every command was created on Budget.Connection, so all of them run inside this one
        ' transaction and either all take effect or none do.
        Dim sqlTr As System.Data.SQLite.SQLiteTransaction = Budget.Connection.BeginTransaction()
        Try
            Dim cmd As System.Data.SQLite.SQLiteCommand = Nothing
            ' Walks the live table rather than the changes copy, so defaults written into a row
            ' below stay on the row the grid shows. Unchanged rows get no command.
            For ctr As Integer = 0 To EntryTable.Rows.Count - 1
                Dim row As DataRow = EntryTable.Rows(ctr)

                'build appropriate command object
                If row.RowState = DataRowState.Deleted Then
                    ' Deleted rows have no current version, so the key must come from the original
                    ' values.
                    cmd = Adapter.DeleteCommand
                    cmd.Parameters("EntryId").Value = EntryTable.Rows(ctr).Item("EntryId", DataRowVersion.Original)
                ElseIf row.RowState = DataRowState.Added Then
                    ' An added row has no original version, so its key comes from the current
                    ' values.
                    cmd = Adapter.InsertCommand
                    cmd.Parameters("EntryId").Value = EntryTable.Rows(ctr).Item("EntryId", DataRowVersion.Current)
                ElseIf row.RowState = DataRowState.Modified Then
                    ' The original key is used so that the update still finds the stored row if
                    ' EntryId was edited.
                    cmd = Adapter.UpdateCommand
                    cmd.Parameters("EntryId").Value = EntryTable.Rows(ctr).Item("EntryId", DataRowVersion.Original)
                Else
                    cmd = Nothing
                End If

                If cmd IsNot Nothing Then
                    cmd.Transaction = sqlTr

                    'set parameter values in command
                    '(not using adapter to save changes because not all 
                    'columns are available (not visible) in SQL
                    For Each param As System.Data.SQLite.SQLiteParameter In cmd.Parameters
                        ' EntryId was already set from the right row version. Every other
                        ' parameter is taken by name from the row's current value, so each
                        ' parameter name must match a table column.
                        If param.ParameterName <> "EntryId" Then
                            ' Null cells are overwritten in the row itself before binding. A row
                            ' with a blank Rate and a blank JobId is therefore written, and
                            ' afterwards shown, as 0 and an empty string.
                            If row(param.ParameterName) Is DBNull.Value Then
                                'default values -- make numbers zero
                                Select Case param.ParameterName
                                    Case "Rate", "Quantity", "Unit", "Excluded"
                                        row(param.ParameterName) = 0
                                    Case Else
                                        row(param.ParameterName) = String.Empty
                                End Select
                            End If
                            param.Value = row(param.ParameterName)
                        End If
                    Next
                    cmd.ExecuteNonQuery()
                End If
            Next
            sqlTr.Commit()
            ' Deleted rows leave the table and Added or Modified rows become Unchanged, so the
            ' next SaveChanges sends nothing for them.
            Me.EntryTable.AcceptChanges()
        Catch ex As Exception
            sqlTr.Rollback()
            ExceptionManager.ShowError(ex, "Error saving budget entries")
        End Try
    End Sub

#End Region

#Region " Visible Columns "

    ''' <summary>
    ''' Shows exactly the keys passed, in the order passed. For example,
    ''' ("JobId","Description","Quantity","DeleteButton") hides every other column and gives those
    ''' four positions 0 to 3. Each key must exist in the band.
    ''' </summary>
    Public Sub SetVisibleColumns(ByVal ParamArray VisibleCols() As String)
        'clear the visible property for all columns
        For Each Col As UltraGridColumn In Me.Columns
            Dim ctr As Integer = Array.IndexOf(VisibleCols, Col.Key)
            Col.Hidden = (ctr < 0)
        Next
        'set the visible position based on the array order provided
        For ctr As Integer = VisibleCols.Length - 1 To 0 Step -1
            Me.Columns(VisibleCols(ctr)).Header.VisiblePosition = ctr
        Next
    End Sub

#End Region

#Region " Clean up "

    Private Function BuildSelectCommand() As System.Data.SQLite.SQLiteCommand
        'build where clause
        Dim whereClause As New List(Of String)
        Dim whereParams As New List(Of System.Data.SQLite.SQLiteParameter)
        ' A single account uses equality and several use an IN list of numbered parameters. An
        ' empty list adds no account condition.
        If Me.AccountIds.Count = 1 Then
            whereClause.Add("AccountId=@AccountId0")
            whereParams.Add(New System.Data.SQLite.SQLiteParameter("@AccountId0", Me.AccountIds(0)))
        ElseIf Me.AccountIds.Count > 1 Then
            Dim accountList As New Text.StringBuilder
            ' The loop index is used both for the placeholder text and for the parameter name, so
            ' the nth placeholder always pairs with the nth account id.
            For ctr As Integer = 0 To Me.AccountIds.Count - 1
                If ctr > 0 Then
                    accountList.Append(",")
                End If
                accountList.AppendFormat("@AccountId{0}", ctr)
                whereParams.Add(New System.Data.SQLite.SQLiteParameter("@AccountId" & ctr, Me.AccountIds(ctr)))
            Next
            whereClause.Add(String.Format("AccountId in ({0})", accountList.ToString))
        End If
        If Not String.IsNullOrEmpty(Me.JobId) Then
            whereClause.Add("JobId=@JobId")
            whereParams.Add(New System.Data.SQLite.SQLiteParameter("@JobId", Me.JobId))
        End If
        If Not String.IsNullOrEmpty(Me.EmployeeId) Then
            whereClause.Add("EmployeeId=@EmployeeId")
            whereParams.Add(New System.Data.SQLite.SQLiteParameter("@EmployeeId", Me.EmployeeId))
        End If

        Dim sql As New Text.StringBuilder
        sql.Append("select EntryId, AccountId, JobId, EmployeeId, Excluded, Unit, Quantity, Rate, Description")
        sql.Append("  from Entries ")
        ' The where keyword is written only when at least one condition exists, and conditions
        ' after the first are joined with and.
        If whereClause.Count > 0 Then
            sql.Append(" where ")
        End If
        For ctr As Integer = 0 To whereClause.Count - 1
            If ctr > 0 Then
                sql.Append(" and ")
            End If
            sql.Append(whereClause(ctr))
        Next

        ' The filter parameters are attached to the new command, which replaces the schema-only
        ' select that InitAdapter installed.
        Dim selectCmd As New System.Data.SQLite.SQLiteCommand(sql.ToString, Budget.Connection)
        selectCmd.Parameters.AddRange(whereParams.ToArray)
        Return selectCmd
    End Function

    ''' <summary>
    ''' Creates the adapter, its write commands and an empty table with the Entries schema. It
    ''' leaves all of them unset when Budget is Nothing, so EntryTable then returns Nothing.
    ''' </summary>
    Private Sub InitAdapter()
        If Budget Is Nothing Then
            Exit Sub
        End If

        _Adapter = New System.Data.SQLite.SQLiteDataAdapter
        ' The condition 1=2 matches no row, so the Fill below yields the columns without any data.
        ' SetView later swaps in a filtered select.
        _Adapter.SelectCommand = New System.Data.SQLite.SQLiteCommand("select EntryId,AccountId,JobId,EmployeeId,Excluded,Unit,Quantity,Rate,Description from Entries where 1=2;", Me.Budget.Connection)

        ' Parameter names match row columns because SaveChanges binds values through
        ' row(param.ParameterName). The insert takes every stored column, including EntryId.
        _Adapter.InsertCommand = New System.Data.SQLite.SQLiteCommand("insert into Entries(EntryId, AccountId,JobId,EmployeeId,Excluded,Unit,Quantity,Rate,Description) values (@EntryId, @AccountId,@JobId,@EmployeeId,@Excluded,@Unit,@Quantity,@Rate,@Description);", Budget.Connection)
        _Adapter.InsertCommand.Parameters.Add("EntryId", DbType.String)
        _Adapter.InsertCommand.Parameters.Add("AccountId", DbType.String)
        _Adapter.InsertCommand.Parameters.Add("JobId", DbType.String)
        _Adapter.InsertCommand.Parameters.Add("EmployeeId", DbType.String)
        _Adapter.InsertCommand.Parameters.Add("Excluded", DbType.Int32)
        _Adapter.InsertCommand.Parameters.Add("Unit", DbType.Int32)
        _Adapter.InsertCommand.Parameters.Add("Quantity", DbType.Single)
        _Adapter.InsertCommand.Parameters.Add("Rate", DbType.Single)
        _Adapter.InsertCommand.Parameters.Add("Description", DbType.String)
        _Adapter.InsertCommand.Prepare()

        _Adapter.UpdateCommand = New System.Data.SQLite.SQLiteCommand("update Entries set AccountId=@AccountId,JobId=@JobId,EmployeeId=@EmployeeId,Excluded=@Excluded,Unit=@Unit,Quantity=@Quantity,Rate=@Rate,Description=@Description where EntryId=@EntryId;", Budget.Connection)
        _Adapter.UpdateCommand.Parameters.Add("EntryId", DbType.String)
        ' The Original source version matches SaveChanges, which also reads the original EntryId
        ' for updates and deletes.
        _Adapter.UpdateCommand.Parameters("EntryId").SourceVersion = DataRowVersion.Original
        _Adapter.UpdateCommand.Parameters.Add("AccountId", DbType.String)
        _Adapter.UpdateCommand.Parameters.Add("JobId", DbType.String)
        _Adapter.UpdateCommand.Parameters.Add("EmployeeId", DbType.String)
        _Adapter.UpdateCommand.Parameters.Add("Excluded", DbType.Int32)
        _Adapter.UpdateCommand.Parameters.Add("Unit", DbType.Int32)
        _Adapter.UpdateCommand.Parameters.Add("Quantity", DbType.Single)
        _Adapter.UpdateCommand.Parameters.Add("Rate", DbType.Single)
        _Adapter.UpdateCommand.Parameters.Add("Description", DbType.String)
        _Adapter.UpdateCommand.Prepare()

        ' Needs only the key, so the value-binding loop in SaveChanges skips this command
        ' entirely.
        _Adapter.DeleteCommand = New System.Data.SQLite.SQLiteCommand("delete from Entries where EntryId=@EntryId", Budget.Connection)
        _Adapter.DeleteCommand.Parameters.Add("EntryId", DbType.String)
        _Adapter.DeleteCommand.Parameters("EntryId").SourceVersion = DataRowVersion.Original
        _Adapter.DeleteCommand.Prepare()

        _EntryTable = New DataTable
        ' Fill creates the table's columns from the select. Amount and AutoAdded are added
        ' afterwards, so no command refers to them and they are never written.
        _Adapter.Fill(_EntryTable)
        _EntryTable.Columns.Add("Amount", GetType(Double))
        _EntryTable.Columns.Add("AutoAdded", GetType(Boolean))

        ' Binding here gives the grid the band columns that ResetGrid and the views configure by
        ' key.
        Me.Grid.DataSource = Me.EntryTable
    End Sub

#End Region

#Region " Grid Resets, Views and Data Changed Events "

    Public Sub Reset()
        ' Clearing any earlier message brings the grid back, since a previous view may have
        ' replaced it with a label.
        Me.HideMessage()
        lblMessage.Text = ""

        ' Pending edits are saved before the rows are cleared. Rows.Clear removes rows without
        ' marking them deleted, so unsaved edits would otherwise be lost and nothing would be
        ' deleted in the database.
        Me.SaveChanges()

        If _EntryTable IsNot Nothing Then
            _EntryTable.Rows.Clear()
        End If

        ' SetView checks this for Nothing to know it must rebuild the select from the filters in
        ' effect after the view method has run.
        Me.Adapter.SelectCommand = Nothing 'indicates unset view

        ResetGrid()

        RaiseEvent GridReset(Me, EventArgs.Empty)
    End Sub

    ''' <summary>
    ''' Returns every column to its base caption, format, width and hidden state, so overrides from
    ''' one view, such as the Hours caption on Quantity, do not carry over to the next. It requires
    ''' a DeleteButton column in the band, which the DataTable does not supply.
    ''' </summary>
    Private Sub ResetGrid()

        StretchCols = {}
        RequiredCols = {}
        AutoInsert = False
        SingleRow = False

        ' Removes any one-row cap that an earlier SingleRow view set.
        Grid.DisplayLayout.Bands(0).ResetMinRows()
        Grid.DisplayLayout.Bands(0).ResetMaxRows()

        Me.Columns("Description").MinWidth = 200
        Me.Columns("Quantity").MinWidth = 75
        Me.Columns("Rate").MinWidth = 75
        Me.Columns("Amount").MinWidth = 75

        Me.Columns("EntryId").Header.VisiblePosition = 0
        Me.Columns("EntryId").Header.Caption = "EntryId"
        Me.Columns("EntryId").Hidden = True

        Me.Columns("AccountId").Header.VisiblePosition = 1
        Me.Columns("AccountId").Header.Caption = "Account"
        Me.Columns("AccountId").Hidden = True
        ' DropDownValidate accepts only values from the editor component that a view attaches to
        ' the column.
        Me.Columns("AccountId").Style = ColumnStyle.DropDownValidate

        Me.Columns("JobId").Header.VisiblePosition = 2
        Me.Columns("JobId").Header.Caption = "Contract"
        Me.Columns("JobId").Hidden = True
        Me.Columns("JobId").Style = ColumnStyle.DropDownValidate

        Me.Columns("EmployeeId").Header.VisiblePosition = 3
        Me.Columns("EmployeeId").Header.Caption = "Employee"
        Me.Columns("EmployeeId").Hidden = True
        Me.Columns("EmployeeId").Style = ColumnStyle.DropDownValidate

        Me.Columns("Excluded").Header.VisiblePosition = 4
        Me.Columns("Excluded").Header.Caption = "Exclude"
        Me.Columns("Excluded").Hidden = True

        Me.Columns("Unit").Header.VisiblePosition = 5
        Me.Columns("Unit").Header.Caption = "Units"
        Me.Columns("Unit").Hidden = True

        Me.Columns("Quantity").Header.VisiblePosition = 6
        Me.Columns("Quantity").Header.Caption = "Quantity"
        Me.Columns("Quantity").Hidden = True
        Me.Columns("Quantity").CellAppearance.TextHAlign = HAlign.Right
        ' Two fixed decimals with grouping; the labor views later replace this with a whole-number
        ' format for hours.
        Me.Columns("Quantity").Format = "###,###,##0.00"

        Me.Columns("Rate").Header.VisiblePosition = 7
        Me.Columns("Rate").Header.Caption = "Rate"
        Me.Columns("Rate").Hidden = True
        Me.Columns("Rate").CellAppearance.TextHAlign = HAlign.Right
        Me.Columns("Rate").Format = "$###,###,##0.00"

        Me.Columns("Description").Header.VisiblePosition = 8
        Me.Columns("Description").Header.Caption = "Description"
        Me.Columns("Description").Hidden = True

        Me.Columns("Amount").Header.VisiblePosition = 9
        Me.Columns("Amount").Header.Caption = "Amount"
        Me.Columns("Amount").Hidden = True
        ' Amount is computed by UpdateAmount and never saved, so it is read-only in every view.
        Me.Columns("Amount").CellActivation = Activation.NoEdit
        Me.Columns("Amount").CellAppearance.TextHAlign = HAlign.Right
        Me.Columns("Amount").Format = "$###,###,##0.00"

        Me.Columns("DeleteButton").Header.VisiblePosition = 10
        Me.Columns("DeleteButton").Header.Caption = ""
        Me.Columns("DeleteButton").Hidden = True

        Me.Columns("AutoAdded").Header.VisiblePosition = 11
        Me.Columns("AutoAdded").Hidden = True

        ' set default header alignment to center
        For Each Col As UltraGridColumn In Me.Columns
            ' Header text is centered for every column, including those the views keep hidden.
            Col.Header.Appearance.TextHAlign = HAlign.Center
        Next

    End Sub

    ''' <summary>
    ''' Sizes the visible columns to their content, then spreads the spare width equally over the
    ''' visible StretchCols. With a grid 800 wide, visible columns totalling 500 and two stretch
    ''' columns, each gets Floor((800-500-2-16)/2) = 141 added.
    ''' </summary>
    Private Sub ResizeGrid()

        Me.Grid.DisplayLayout.Bands(0).PerformAutoResizeColumns(False, PerformAutoSizeType.VisibleRows, True)

        If StretchCols IsNot Nothing Then
            Dim vCols As New List(Of String)
            For Each Key As String In StretchCols
                ' Hidden stretch columns get no share, so the spare width is divided only among
                ' the columns that are shown.
                If Not Me.Columns(Key).Hidden Then
                    vCols.Add(Key)
                End If
            Next

            If vCols.Count > 0 Then
                Dim w As Integer = 0
                For Each Col As UltraGridColumn In Me.Grid.DisplayLayout.Bands(0).Columns
                    If Not Col.Hidden Then
                        w += Col.Width
                    End If
                Next
                Dim Adjustment As Double = (Math.Floor((Grid.Width - w - 2 - 16) / vCols.Count))
                ' An adjustment of 2 or less leaves the autosized widths unchanged. This includes
                ' a negative one, when the columns already exceed the grid.
                If Adjustment > 2 Then
                    For Each Key As String In vCols
                        Me.Columns(Key).Width += Adjustment
                    Next
                End If
            End If
        End If
    End Sub

    Private Sub _EntryTable_ColumnChanged(ByVal sender As Object, ByVal e As System.Data.DataColumnChangeEventArgs) Handles _EntryTable.ColumnChanged
        RaiseEvent EntryColumnChanged(sender, e)
        RaiseEvent EntryDataChanged(sender, e)
    End Sub

    ''' <summary>
    ''' Only Quantity and Rate trigger a recalculation here. Every row is also recalculated as it is
    ''' bound, in Grid_InitializeRow.
    ''' </summary>
    Private Sub _EntryTable_ColumnChanging(ByVal sender As Object, ByVal e As System.Data.DataColumnChangeEventArgs) Handles _EntryTable.ColumnChanging
        If e.Column.ColumnName = "Quantity" OrElse e.Column.ColumnName = "Rate" Then
            UpdateAmount(e.Row)
        End If
    End Sub

    ''' <summary>
    ''' Amount is Quantity times Rate, except in percent-change rows, where Rate is a growth
    ''' fraction. Quantity 1000 with Rate 0.03 gives 1000 × 1.03 = 1030, while a dollar row with
    ''' Quantity 4 and Rate 25 gives 100. Missing values count as 0.
    ''' </summary>
    Private Sub UpdateAmount(ByVal Row As DataRow)
        If DBUtil.GetRowValue(Of Integer)(Row, "Unit", 0) = BudgetUnitEnum.PercentChange Then
            Row("Amount") = DBUtil.GetRowValue(Of Double)(Row, "Quantity", 0) * (1 + DBUtil.GetRowValue(Of Double)(Row, "Rate", 0))
        Else
            Row("Amount") = DBUtil.GetRowValue(Of Double)(Row, "Quantity", 0) * DBUtil.GetRowValue(Of Double)(Row, "Rate", 0)
        End If
    End Sub

    Private Sub _EntryTable_RowChanged(ByVal sender As Object, ByVal e As System.Data.DataRowChangeEventArgs) Handles _EntryTable.RowChanged
        RaiseEvent EntryRowChanged(sender, e)
        RaiseEvent EntryDataChanged(sender, e)
    End Sub

    Private Sub _EntryTable_RowDeleted(ByVal sender As Object, ByVal e As System.Data.DataRowChangeEventArgs) Handles _EntryTable.RowDeleted
        RaiseEvent EntryRowDeleted(sender, e)
        RaiseEvent EntryDataChanged(sender, e)
    End Sub


    ''' <summary>
    ''' Each new row, whether from the grid's add-row or from NewRow, gets a fresh EntryId plus the
    ''' filters and defaults the current view set. This is how rows inherit the selected account,
    ''' job or employee.
    ''' </summary>
    Private Sub _EntryTable_TableNewRow(ByVal sender As Object, ByVal e As System.Data.DataTableNewRowEventArgs) Handles _EntryTable.TableNewRow
        e.Row("EntryId") = StringUtil.NewId
        e.Row("AccountId") = Me.AccountId
        e.Row("JobId") = Me.JobId
        e.Row("EmployeeId") = Me.EmployeeId
        e.Row("Excluded") = 0
        e.Row("Unit") = Me.Unit
        e.Row("Quantity") = Me.Quantity
        e.Row("Rate") = Me.Rate
        e.Row("Description") = Me.Description
    End Sub

#End Region

#Region " View and Price Methods "

    ''' <summary>
    ''' Replaces the grid with a label that fills the control. HideMessage, which Reset calls,
    ''' brings the grid back.
    ''' </summary>
    Public Sub ShowMessage(ByVal Message As String)
        Me.lblMessage.Text = Message
        Me.lblMessage.Dock = DockStyle.Fill
        Grid.Visible = False
        lblMessage.Visible = True
    End Sub

    Public Sub HideMessage()
        lblMessage.Visible = False
        Grid.Visible = True
    End Sub

    ''' <summary>
    ''' Order matters here. Reset first saves and clears, then the view method sets filters and
    ''' defaults, and only then is the select built, so the query reflects the view's changes to
    ''' AccountIds, JobId and EmployeeId.
    ''' </summary>
    Public Sub SetView(ByVal ViewMode As String, Optional ByVal ResetBefore As Boolean = True)
        If ResetBefore Then
            Me.Reset()
        End If

        'Call the passed View Method to set up the grid
        Dim ViewMethod As System.Reflection.MethodInfo = Me.GetType().GetMethod("SetView_" & ViewMode)
        If ViewMethod IsNot Nothing Then
            Dim RtnVal As Object = ViewMethod.Invoke(Me, Nothing)
            ' A False result leaves the table empty and skips loading; views return False when a
            ' required id or list is missing. In that case the view method may already have shown
            ' a message instead of the grid.
            If CBool(RtnVal) Then

                ' Rebuilt only after Reset has cleared it. With ResetBefore False, the previous
                ' select and its filters are reused.
                If Adapter.SelectCommand Is Nothing Then
                    Adapter.SelectCommand = BuildSelectCommand()
                End If

                Adapter.Fill(EntryTable)

                ' SingleRow views cap the band at one row and hide the empty filler rows that
                ' other views display.
                If SingleRow Then
                    Grid.DisplayLayout.Bands(0).MaxRows = 1
                    Grid.DisplayLayout.EmptyRowSettings.ShowEmptyRows = False
                Else
                    Grid.DisplayLayout.Bands(0).ResetMaxRows()
                    Grid.DisplayLayout.EmptyRowSettings.ShowEmptyRows = True
                End If

                ' Single-entry views start with one row to type into when the filters matched
                ' nothing.
                If AutoInsert AndAlso Me._EntryTable.Rows.Count = 0 Then
                    Grid.DisplayLayout.Bands(0).AddNew()
                End If

                ResizeGrid()
                Grid.Enabled = CBool(RtnVal)

                ' Marks the loaded rows and any auto-inserted row as Unchanged, so SaveChanges
                ' compares later edits against this point.
                EntryTable.AcceptChanges()
            End If
        End If

        Me.ViewMode = ViewMode

    End Sub

    ''' <summary>
    ''' Filters by the employee and by every direct labor account, and blanks JobId so that no job
    ''' condition applies. New rows take the first of those accounts through AccountId, and the job
    ''' is chosen per row.
    ''' </summary>
    Public Function SetView_EmployeeDirectLabor() As Boolean
        Dim Rtn As Boolean = True

        ' A missing employee makes the view return False so nothing is loaded, although the
        ' columns are still configured.
        If String.IsNullOrEmpty(Me.EmployeeId) Then
            Rtn = False
        End If

        Me.JobId = ""
        Me.Description = ""
        Me.Quantity = 0
        Me.Unit = BudgetUnitEnum.Hours
        Me.Rate = 0

        'set visible columns
        Me.SetVisibleColumns("JobId", "Description", "Quantity", "DeleteButton")
        Me.RequiredCols = {"JobId"}

        'options
        Me.Columns("Quantity").Header.Caption = "Hours"
        Me.Columns("Quantity").Format = "###0"
        Me.StretchCols = {"JobId", "Description"}

        Me._AccountIds = New List(Of String)

        'load account dropdown combo
        Dim Accounts = Me.Budget.Model.Accounts.FindAllFlag(ReportingCategoryFlags.DirectLabor, True, ReportingCategoryFlags.None)
        cmbAccounts.Items.Clear()
        For Each Account As Account In Accounts
            Me._AccountIds.Add(Account.id)
            cmbAccounts.Items.Add(New Infragistics.Win.ValueListItem(Account.id, Account.Name))
        Next
        ' With no account the view shows a message instead. With one account the column stays
        ' hidden because TableNewRow fills it, and with several it becomes a dropdown.
        If Accounts.Count = 0 Then
            Return Me.NoAccountsMessage("Direct Labor")
        ElseIf Accounts.Count = 1 Then
            Columns("AccountId").Hidden = True

        Else
            Columns("AccountId").EditorComponent = cmbAccounts
            Columns("AccountId").Hidden = False
        End If

        'set up job dropdown
        cmbJobs.Items.Clear()
        ' Flatten supplies the jobs for the dropdown. Without any job the view returns False and
        ' loads nothing.
        For Each Job As Job In Me.Budget.Model.Jobs.Flatten
            cmbJobs.Items.Add(New Infragistics.Win.ValueListItem(Job.id, Job.Name))
        Next
        If cmbJobs.Items.Count = 0 Then
            Rtn = False
        End If
        Me.Columns("JobId").EditorComponent = cmbJobs

        Return Rtn
    End Function

    ''' <summary>
    ''' Same flow as the direct labor view, but for indirect labor accounts, with no job column and
    ''' no job filter. AccountId is among the visible columns and is hidden again when only one
    ''' account exists.
    ''' </summary>
    Public Function SetView_EmployeeIndirectLabor() As Boolean
        Dim Rtn As Boolean = True

        If String.IsNullOrEmpty(Me.EmployeeId) Then
            Rtn = False
        End If

        Me.JobId = ""
        Me.Description = ""
        Me.Quantity = 0
        Me.Unit = BudgetUnitEnum.Hours
        Me.Rate = 0

        'set visible columns
        Me.SetVisibleColumns("AccountId", "Description", "Quantity", "DeleteButton")

        'options
        Me.Columns("Quantity").Header.Caption = "Hours"
        Me.Columns("Quantity").Format = "###0"
        Me.StretchCols = {"AccountId", "Description"}

        Me._AccountIds = New List(Of String)
        'load account dropdown combo
        Dim Accounts = Me.Budget.Model.Accounts.FindAllFlag(ReportingCategoryFlags.IndirectLabor, True, ReportingCategoryFlags.None)
        cmbAccounts.Items.Clear()
        For Each Account As Account In Accounts
            Me._AccountIds.Add(Account.id)
            cmbAccounts.Items.Add(New Infragistics.Win.ValueListItem(Account.id, Account.Name))
        Next
        If Accounts.Count = 0 Then
            Return Me.NoAccountsMessage("Indirect Labor")
        ElseIf Accounts.Count = 1 Then
            Columns("AccountId").Hidden = True
        Else
            Columns("AccountId").EditorComponent = cmbAccounts
            Columns("AccountId").Hidden = False
        End If

        Return Rtn
    End Function

    ''' <summary>
    ''' Matches the indirect labor view except that the accounts come from the unallowable labor
    ''' category.
    ''' </summary>
    Public Function SetView_EmployeeUnallowableLabor() As Boolean
        Dim Rtn As Boolean = True

        If String.IsNullOrEmpty(Me.EmployeeId) Then
            Rtn = False
        End If

        Me.JobId = ""
        Me.Description = ""
        Me.Quantity = 0
        Me.Unit = BudgetUnitEnum.Hours
        Me.Rate = 0

        'set visible columns
        Me.SetVisibleColumns("AccountId", "Description", "Quantity", "DeleteButton")

        'options
        Me.Columns("Quantity").Header.Caption = "Hours"
        Me.Columns("Quantity").Format = "###0"
        Me.StretchCols = {"AccountId", "Description"}

        Me._AccountIds = New List(Of String)
        'load account dropdown combo
        Dim Accounts = Me.Budget.Model.Accounts.FindAllFlag(ReportingCategoryFlags.UnallowableLabor, True, ReportingCategoryFlags.None)
        cmbAccounts.Items.Clear()
        For Each Account As Account In Accounts
            Me._AccountIds.Add(Account.id)
            cmbAccounts.Items.Add(New Infragistics.Win.ValueListItem(Account.id, Account.Name))
        Next
        If Accounts.Count = 0 Then
            Return Me.NoAccountsMessage("Unallowable Labor")
        ElseIf Accounts.Count = 1 Then
            Columns("AccountId").Hidden = True
        Else
            Columns("AccountId").EditorComponent = cmbAccounts
            Columns("AccountId").Hidden = False
        End If

        Return Rtn
    End Function

    ''' <summary>
    ''' Benefits are entered as a Unit type plus a value in Rate, which is captioned Amount.
    ''' Quantity defaults to 1, so Amount equals Rate for dollar rows.
    ''' </summary>
    Public Function SetView_EmployeeGroupBenefits() As Boolean
        Dim Rtn As Boolean = True

        If String.IsNullOrEmpty(Me.EmployeeId) Then
            Rtn = False
        End If

        Me.JobId = ""
        Me.Description = ""
        Me.Quantity = 1
        Me.Unit = BudgetUnitEnum.Dollars
        Me.Rate = 0

        'load units combo boxes
        Me.cmbUnits.Items.Clear()
        ' The unit dropdown is rebuilt with two unit values and the labels shown, and it is
        ' attached to the Unit column.
        Me.cmbUnits.Items.Add(New Infragistics.Win.ValueListItem(0, "Dollar Amount"))
        Me.cmbUnits.Items.Add(New Infragistics.Win.ValueListItem(3, "Percent of Salary"))
        Me.Columns("Unit").EditorComponent = cmbUnits

        'set visible columns
        Me.SetVisibleColumns("AccountId", "Description", "Unit", "Rate", "DeleteButton")

        'options
        Me.Columns("Unit").Header.Caption = "Type"
        Me.Columns("Rate").Header.Caption = "Amount"
        ' The column format is cleared because Grid_InitializeRow gives each Rate cell its own
        ' editor, formatted from that row's Unit.
        Me.Columns("Rate").Format = Nothing
        Me.StretchCols = {"AccountId", "Description"}

        Me._AccountIds = New List(Of String)
        'load account dropdown combo
        Dim Accounts = Me.Budget.Model.Accounts.FindAllFlag(ReportingCategoryFlags.GroupBenefits, True, ReportingCategoryFlags.None)
        cmbAccounts.Items.Clear()
        For Each Account As Account In Accounts
            Me._AccountIds.Add(Account.id)
            cmbAccounts.Items.Add(New Infragistics.Win.ValueListItem(Account.id, Account.Name))
        Next
        ' Unlike the labor views, the account column stays visible even when only one account
        ' exists.
        Columns("AccountId").EditorComponent = cmbAccounts
        If Accounts.Count = 0 Then
            Return Me.NoAccountsMessage("Group Benefits")
        End If

        Return Rtn
    End Function

    ''' <summary>
    ''' Same setup as the group benefits view, using accounts in the employee bonus category.
    ''' </summary>
    Public Function SetView_EmployeeBonus()
        Dim Rtn As Boolean = True

        If String.IsNullOrEmpty(Me.EmployeeId) Then
            Rtn = False
        End If

        Me.JobId = ""
        Me.Description = ""
        Me.Quantity = 1
        Me.Unit = BudgetUnitEnum.Dollars
        Me.Rate = 0

        'load units combo boxes
        Me.cmbUnits.Items.Clear()
        Me.cmbUnits.Items.Add(New Infragistics.Win.ValueListItem(0, "Dollar Amount"))
        Me.cmbUnits.Items.Add(New Infragistics.Win.ValueListItem(3, "Percent of Salary"))
        Me.Columns("Unit").EditorComponent = cmbUnits

        'set visible columns
        Me.SetVisibleColumns("AccountId", "Description", "Unit", "Rate", "DeleteButton")

        'options
        Me.Columns("Unit").Header.Caption = "Type"
        Me.Columns("Rate").Header.Caption = "Amount"
        Me.Columns("Rate").Format = Nothing
        Me.StretchCols = {"AccountId", "Description"}

        Me._AccountIds = New List(Of String)
        'load account dropdown combo
        Dim Accounts = Me.Budget.Model.Accounts.FindAllFlag(ReportingCategoryFlags.EmployeeBonus, True, ReportingCategoryFlags.None)
        cmbAccounts.Items.Clear()
        For Each Account As Account In Accounts
            Me._AccountIds.Add(Account.id)
            cmbAccounts.Items.Add(New Infragistics.Win.ValueListItem(Account.id, Account.Name))
        Next
        Columns("AccountId").EditorComponent = cmbAccounts
        If Accounts.Count = 0 Then
            Return Me.NoAccountsMessage("Employee Bonus")
        End If


        Return Rtn
    End Function

    ''' <summary>
    ''' Filters by JobId and by every direct labor account, and blanks EmployeeId so entries for all
    ''' employees of the job are listed.
    ''' </summary>
    Public Function SetView_ContractLabor() As Boolean
        Dim Rtn As Boolean = True

        If String.IsNullOrEmpty(Me.JobId) Then
            Rtn = False
        End If

        Me.EmployeeId = ""
        Me.Description = ""
        Me.Quantity = 0
        Me.Unit = BudgetUnitEnum.Hours
        Me.Rate = 0

        'set visible columns
        Me.SetVisibleColumns("EmployeeId", "AccountId", "Description", "Quantity", "DeleteButton")

        'options
        Me.Columns("Quantity").Header.Caption = "Hours"
        Me.Columns("Quantity").Format = "###0"
        Me.StretchCols = {"EmployeeId", "Description"}

        Me._AccountIds = New List(Of String)
        'load account dropdown combo
        Dim Accounts = Me.Budget.Model.Accounts.FindAllFlag(ReportingCategoryFlags.DirectLabor, True, ReportingCategoryFlags.None)
        cmbAccounts.Items.Clear()
        For Each Account As Account In Accounts
            Me._AccountIds.Add(Account.id)
            cmbAccounts.Items.Add(New Infragistics.Win.ValueListItem(Account.id, Account.Name))
        Next
        If Accounts.Count = 0 Then
            Return Me.NoAccountsMessage("Direct Labor")
        ElseIf Accounts.Count = 1 Then
            Columns("AccountId").Hidden = True
            ' With one account the column is hidden and filled by TableNewRow, so only the
            ' employee is required. With several accounts, the account must be chosen as well.
            Me.RequiredCols = {"EmployeeId"}
        Else
            Columns("AccountId").EditorComponent = cmbAccounts
            Columns("AccountId").Hidden = False
            Me.RequiredCols = {"EmployeeId", "AccountId"}
        End If

        'set up employee combo
        cmbEmployees.Items.Clear()
        ' Dropdown items come from Budget.EmployeeTable, using EmployeeId as the value and Name as
        ' the text. An empty table makes the view return False.
        For Each rowobj In Budget.EmployeeTable.Rows
            cmbEmployees.Items.Add(New Infragistics.Win.ValueListItem( _
              DBUtil.GetRowValue(Of String)(DirectCast(rowobj, DataRow), "EmployeeId", ""), _
              DBUtil.GetRowValue(Of String)(DirectCast(rowobj, DataRow), "Name", "")))
        Next
        Columns("EmployeeId").EditorComponent = cmbEmployees
        If cmbEmployees.Items.Count = 0 Then
            Rtn = False
        End If

        Return Rtn
    End Function

    ''' <summary>
    ''' Each contract non-labor view picks the accounts of its category, and shows a message instead
    ''' of the grid when there are none.
    ''' </summary>
    Public Function SetView_ContractMaterials() As Boolean
        Dim Accounts As List(Of Account) = Me.Budget.Model.Accounts.FindAllFlag(ReportingCategoryFlags.DirectMaterials, True, ReportingCategoryFlags.None)
        If Accounts.Count > 0 Then
            Return Me._SetView_ContractNonLabor(Accounts)
        Else
            Return Me.NoAccountsMessage("Direct Materials")
        End If
    End Function

    Public Function SetView_ContractSubcontractor() As Boolean
        Dim Accounts As List(Of Account) = Me.Budget.Model.Accounts.FindAllFlag(ReportingCategoryFlags.DirectSubcontractors, True, ReportingCategoryFlags.None)
        If Accounts.Count > 0 Then
            Return Me._SetView_ContractNonLabor(Accounts)
        Else
            Return Me.NoAccountsMessage("Direct Subcontractors")
        End If
    End Function

    Public Function SetView_ContractTravel() As Boolean
        Dim Accounts As List(Of Account) = Me.Budget.Model.Accounts.FindAllFlag(ReportingCategoryFlags.DirectTravel, True, ReportingCategoryFlags.None)
        If Accounts.Count > 0 Then
            Return Me._SetView_ContractNonLabor(Accounts)
        Else
            Return Me.NoAccountsMessage("Direct Travel")
        End If
    End Function

    Public Function SetView_ContractODC() As Boolean
        Dim TmpAccounts As List(Of Account) = Me.Budget.Model.Accounts.FindAllFlag(ReportingCategoryFlags.ODC, True, ReportingCategoryFlags.None)
        Dim Accounts As New List(Of Account)
        For Each Acct In TmpAccounts
            ' Keeps only accounts that have none of the LaborMask bits set, so an ODC account that
            ' also carries a labor flag is left out.
            If (Acct.ReportingCategory And ReportingCategoryFlags.LaborMask) = 0 Then
                Accounts.Add(Acct)
            End If
        Next
        If Accounts.Count > 0 Then
            Return Me._SetView_ContractNonLabor(Accounts)
        Else
            Return Me.NoAccountsMessage("Other Direct Costs")
        End If
    End Function

    ''' <summary>
    ''' Shared setup for the contract non-labor views. Each row holds one amount in Rate, and
    ''' Quantity is fixed at 1 so Amount equals Rate. The account is required, and the job filter
    ''' comes from the caller's JobId.
    ''' </summary>
    Public Function _SetView_ContractNonLabor(ByVal Accounts As List(Of Account)) As Boolean
        Dim Rtn As Boolean = True
        If String.IsNullOrEmpty(Me.JobId) Then
            Rtn = False
        End If

        Me.EmployeeId = ""
        Me.Description = ""
        Me.Quantity = 1
        Me.Unit = BudgetUnitEnum.Dollars
        Me.Rate = 0

        'set visible columns
        Me.SetVisibleColumns("AccountId", "Description", "Rate", "DeleteButton")

        'options
        Me.Columns("Rate").Header.Caption = "Amount"
        Me.StretchCols = {"AccountId", "Description"}
        Me.RequiredCols = {"AccountId"}
        Me._AccountIds = New List(Of String)
        'load account dropdown combo
        cmbAccounts.Items.Clear()
        For Each account As Account In Accounts
            Me._AccountIds.Add(account.id)
            cmbAccounts.Items.Add(New Infragistics.Win.ValueListItem(account.id, account.Name))
        Next
        Columns("AccountId").EditorComponent = cmbAccounts
        ' With a single account the column is hidden and TableNewRow supplies the value; otherwise
        ' it is shown with the account dropdown.
        If Accounts.Count = 0 Then
            Rtn = False
        ElseIf Accounts.Count = 1 Then
            Columns("AccountId").Hidden = True
        Else
            Columns("AccountId").EditorComponent = cmbAccounts
            Columns("AccountId").Hidden = False
        End If
        Return Rtn
    End Function

    ''' <summary>
    ''' A single-row view whose entry holds a base amount in Quantity and an escalation fraction in
    ''' Rate. With Unit PercentChange, Amount is Quantity × (1 + Rate), and the edit-mode handlers
    ''' let Rate be typed as a percent. Filtering relies on the AccountId the caller set.
    ''' </summary>
    Public Function SetView_AccountEscalation() As Boolean
        Dim Rtn As Boolean = True

        If String.IsNullOrEmpty(Me.AccountId) Then
            Rtn = False
        End If

        Me.JobId = ""
        Me.EmployeeId = ""
        Me.Description = "Escalation from Base Period"
        Me.Quantity = 0
        Me.Unit = BudgetUnitEnum.PercentChange
        Me.Rate = 0

        'set visible columns
        Me.SetVisibleColumns("Description", "Quantity", "Rate", "Amount")

        'options
        Me.Columns("Quantity").Header.Caption = "Base Amount"
        Me.Columns("Rate").Header.Caption = "Escalation"
        Me.Columns("Rate").Format = "#0.00%"
        Me.StretchCols = {"Description"}

        ' Together these cap the grid at one row and add that row automatically when the account
        ' has no entry yet.
        Me.SingleRow = True
        Me.AutoInsert = True

        Return Rtn
    End Function

    ''' <summary>
    ''' A single fixed-amount row: Quantity 1 and Unit Dollars make Amount equal the Rate typed
    ''' under the Amount caption.
    ''' </summary>
    Public Function SetView_AccountFixed() As Boolean
        Dim Rtn As Boolean = True

        If String.IsNullOrEmpty(Me.AccountId) Then
            Rtn = False
        End If

        Me.JobId = ""
        Me.EmployeeId = ""
        Me.Description = "Budgeted Amount"
        Me.Quantity = 1
        Me.Unit = BudgetUnitEnum.Dollars
        Me.Rate = 0

        'set visible columns
        Me.SetVisibleColumns("Description", "Rate")

        'options
        Me.Columns("Rate").Header.Caption = "Amount"
        Me.StretchCols = {"Description"}

        Me.SingleRow = True
        Me.AutoInsert = True

        Return Rtn
    End Function

    ''' <summary>
    ''' Keeps the caller's AccountIds as the filter and blanks JobId and EmployeeId, so all jobs and
    ''' employees of the account are listed. Each row must name both a job and an employee.
    ''' </summary>
    Public Function SetView_AccountDirectLabor()
        Dim Rtn As Boolean = True

        If String.IsNullOrEmpty(Me.AccountId) Then
            Rtn = False
        End If

        Me.JobId = ""
        Me.EmployeeId = ""
        Me.Description = ""
        Me.Quantity = 0
        Me.Unit = BudgetUnitEnum.Hours
        Me.Rate = 0

        'set visible columns
        Me.SetVisibleColumns("JobId", "EmployeeId", "Description", "Quantity", "DeleteButton")
        Me.RequiredCols = {"JobId", "EmployeeId"}

        'options
        Me.Columns("Quantity").Header.Caption = "Hours"
        Me.Columns("Quantity").Format = "###0"
        Me.StretchCols = {"JobId", "Description"}

        'set up job dropdown
        cmbJobs.Items.Clear()
        For Each Job As Job In Me.Budget.Model.Jobs.Flatten
            cmbJobs.Items.Add(New Infragistics.Win.ValueListItem(Job.id, Job.Name))
        Next
        If cmbJobs.Items.Count = 0 Then
            Rtn = False
        End If
        Me.Columns("JobId").EditorComponent = cmbJobs

        'set up employee combo
        cmbEmployees.Items.Clear()
        For Each rowobj In Budget.EmployeeTable.Rows
            cmbEmployees.Items.Add(New Infragistics.Win.ValueListItem( _
              DBUtil.GetRowValue(Of String)(DirectCast(rowobj, DataRow), "EmployeeId", ""), _
              DBUtil.GetRowValue(Of String)(DirectCast(rowobj, DataRow), "Name", "")))
        Next
        Columns("EmployeeId").EditorComponent = cmbEmployees
        If cmbEmployees.Items.Count = 0 Then
            Rtn = False
        End If

        Return Rtn
    End Function

    ''' <summary>
    ''' Lists hours per employee for the account, with no job column and no job filter.
    ''' </summary>
    Public Function SetView_AccountIndirectLabor()
        Dim Rtn As Boolean = True

        If String.IsNullOrEmpty(Me.AccountId) Then
            Rtn = False
        End If

        Me.JobId = ""
        Me.EmployeeId = ""
        Me.Description = ""
        Me.Quantity = 0
        Me.Unit = BudgetUnitEnum.Hours
        Me.Rate = 0

        'set visible columns
        Me.SetVisibleColumns("EmployeeId", "Description", "Quantity", "DeleteButton")
        Me.RequiredCols = {"EmployeeId"}

        'options
        Me.Columns("Quantity").Header.Caption = "Hours"
        Me.Columns("Quantity").Format = "###0"
        Me.StretchCols = {"EmployeeId", "Description"}

        'set up employee combo
        cmbEmployees.Items.Clear()
        For Each rowobj In Budget.EmployeeTable.Rows
            cmbEmployees.Items.Add(New Infragistics.Win.ValueListItem( _
              DBUtil.GetRowValue(Of String)(DirectCast(rowobj, DataRow), "EmployeeId", ""), _
              DBUtil.GetRowValue(Of String)(DirectCast(rowobj, DataRow), "Name", "")))
        Next
        Me.Columns("EmployeeId").EditorComponent = cmbEmployees
        If cmbEmployees.Items.Count = 0 Then
            Rtn = False
        End If

        Return Rtn
    End Function

    ''' <summary>
    ''' The group benefit account view uses exactly the bonus view's setup.
    ''' </summary>
    Public Function SetView_AccountGroupBenefit()
        Return SetView_AccountEmployeeBonus()
    End Function

    ''' <summary>
    ''' Rows pick a Unit type per employee and enter the value in Rate. Grid_InitializeRow then
    ''' formats each Rate cell from that row's Unit.
    ''' </summary>
    Public Function SetView_AccountEmployeeBonus()
        Dim Rtn As Boolean = True

        If String.IsNullOrEmpty(Me.AccountId) Then
            Rtn = False
        End If

        Me.JobId = ""
        Me.EmployeeId = ""
        Me.Description = ""
        Me.Quantity = 1
        Me.Unit = BudgetUnitEnum.Hours
        Me.Rate = 0

        'load units combo boxes
        Me.cmbUnits.Items.Clear()
        Me.cmbUnits.Items.Add(New Infragistics.Win.ValueListItem(0, "Dollar Amount"))
        Me.cmbUnits.Items.Add(New Infragistics.Win.ValueListItem(3, "Percent of Salary"))
        Me.Columns("Unit").EditorComponent = cmbUnits

        'set visible columns
        Me.SetVisibleColumns("EmployeeId", "Description", "Unit", "Rate", "DeleteButton")
        Me.RequiredCols = {"EmployeeId"}

        'options
        Me.Columns("Rate").Header.Caption = "Amount"
        Me.Columns("Rate").Format = Nothing
        Me.Columns("Unit").Header.Caption = "Type"
        Me.StretchCols = {"EmployeeId", "Description"}

        'set up employee combo
        cmbEmployees.Items.Clear()
        For Each rowobj In Budget.EmployeeTable.Rows
            cmbEmployees.Items.Add(New Infragistics.Win.ValueListItem( _
              DBUtil.GetRowValue(Of String)(DirectCast(rowobj, DataRow), "EmployeeId", ""), _
              DBUtil.GetRowValue(Of String)(DirectCast(rowobj, DataRow), "Name", "")))
        Next
        Me.Columns("EmployeeId").EditorComponent = cmbEmployees
        If cmbEmployees.Items.Count = 0 Then
            Rtn = False
        End If

        Return Rtn
    End Function

    ''' <summary>
    ''' EmployeeId is not blanked here, so an employee filter set by the caller still applies to the
    ''' select.
    ''' </summary>
    Public Function SetView_AccountDirectOther()
        Dim Rtn As Boolean = True

        If String.IsNullOrEmpty(Me.AccountId) Then
            Rtn = False
        End If

        Me.JobId = ""
        Me.Description = ""
        Me.Quantity = 1
        Me.Unit = BudgetUnitEnum.Hours
        Me.Rate = 0

        'set visible columns
        Me.SetVisibleColumns("JobId", "Description", "Rate", "DeleteButton")
        Me.RequiredCols = {"JobId"}

        'options
        Me.StretchCols = {"JobId", "Description"}
        Me.Columns("Rate").Header.Caption = "Amount"
        ' "c" shows Rate as currency under the Amount caption. Quantity stays 1 for new rows, so
        ' Amount equals Rate.
        Me.Columns("Rate").Format = "c"

        'set up job dropdown
        cmbJobs.Items.Clear()
        For Each Job As Job In Me.Budget.Model.Jobs.Flatten
            cmbJobs.Items.Add(New Infragistics.Win.ValueListItem(Job.id, Job.Name))
        Next
        If cmbJobs.Items.Count = 0 Then
            Rtn = False
        End If
        Me.Columns("JobId").EditorComponent = cmbJobs

        Return Rtn

    End Function

    ''' <summary>
    ''' Free line items, where Amount is Quantity × Rate; for example, 3 × 12.50 = 37.50, shown
    ''' read-only beside them.
    ''' </summary>
    Public Function SetView_AccountLineItem() As Boolean
        Dim Rtn As Boolean = True

        If String.IsNullOrEmpty(Me.AccountId) Then
            Rtn = False
        End If

        Me.JobId = ""
        Me.EmployeeId = ""
        Me.Description = ""
        Me.Quantity = 0
        Me.Unit = BudgetUnitEnum.Dollars
        Me.Rate = 0

        'set visible columns
        Me.SetVisibleColumns("Description", "Quantity", "Rate", "Amount", "DeleteButton")


        'options
        Me.Columns("Quantity").Format = "n"
        Me.Columns("Rate").Format = "c"
        Me.StretchCols = {"Description"}


        Return Rtn
    End Function

    ''' <summary>
    ''' Returning False makes SetView skip loading. The grid is hidden here, and Reset shows it
    ''' again through HideMessage.
    ''' </summary>
    Public Function SetView_Calculated() As Boolean
        Grid.Visible = False
        Return False
    End Function

    Public Function SetView_Empty() As Boolean
        Grid.Visible = False
        Return False
    End Function

#End Region

#Region " Grid Events "

    ''' <summary>
    ''' Once a row has every required value, an AutoInsert view clears the row's AutoAdded flag and
    ''' calls EnsureEmptyRow. Views without required columns treat every row as complete.
    ''' </summary>
    Private Sub Grid_AfterCellUpdate(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.CellEventArgs) Handles Grid.AfterCellUpdate
        If Me.CheckRequiredCells(e.Cell.Row.ListObject) Then
            If AutoInsert Then
                e.Cell.Row.Cells("AutoAdded").Value = False
                EnsureEmptyRow()
            End If
        End If
    End Sub

    Private Sub Grid_AfterRowActivate(ByVal sender As Object, ByVal e As System.EventArgs) Handles Grid.AfterRowActivate
        RaiseEvent GridRowActivated(Me, e)
    End Sub

    Private Sub Grid_AfterRowUpdate(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.RowEventArgs) Handles Grid.AfterRowUpdate
        ' Rechecks after the whole row is committed, so missing required values appear as cell
        ' errors.
        CheckRequiredCells(e.Row.ListObject)
    End Sub

    ''' <summary>
    ''' Shows a stored fraction as a percent while editing, so 0.035 becomes 3.5.
    ''' Grid_BeforeExitEditMode divides it back.
    ''' </summary>
    Private Sub Grid_BeforeEnterEditMode(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Grid.BeforeEnterEditMode
        If Me.Grid.ActiveCell.Column.Key = "Rate" AndAlso _
           DBUtil.GetValue(Of Integer)(Grid.ActiveRow.Cells("Unit").Value, 0) = BudgetUnitEnum.PercentChange _
        Then
            'budget is being entered in as percents, but stored as decimals
            Grid.ActiveCell.Value = Grid.ActiveCell.Value * 100
        End If
    End Sub

    ''' <summary>
    ''' When Unit is 5, the typed percent is turned back into a decimal: "3.5" becomes 0.035, "-2"
    ''' becomes -0.02 and "0.5" becomes 0.005. The result is rounded to 4 places, so "3.456" gives
    ''' 0.0346. Text that does not parse leaves the cell value unchanged.
    ''' </summary>
    Private Sub Grid_BeforeExitEditMode(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.BeforeExitEditModeEventArgs) Handles Grid.BeforeExitEditMode
        If Me.Grid.ActiveCell.Column.Key = "Rate" AndAlso _
           DBUtil.GetValue(Of Integer)(Grid.ActiveRow.Cells("Unit").Value, 0) = BudgetUnitEnum.PercentChange _
        Then
            Dim s As String = Grid.ActiveCell.Text
            Dim Pct As Single = 0
            If Single.TryParse(s, Pct) Then
                Dim Dec As Double = Math.Round(Pct / 100, 4)
                Grid.ActiveCell.Value = Dec
            End If
        End If
    End Sub

    ''' <summary>
    ''' False suppresses the grid's confirmation prompt. A saved row becomes Deleted and is removed
    ''' from the database by the next SaveChanges, while a row that was never saved simply
    ''' disappears.
    ''' </summary>
    Private Sub Grid_ClickCellButton(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.CellEventArgs) Handles Grid.ClickCellButton
        If e.Cell.Column.Key = "DeleteButton" Then
            e.Cell.Row.Delete(False)
        End If
    End Sub

    Private Sub Grid_InitializeRow(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.InitializeRowEventArgs) Handles Grid.InitializeRow
        ' When there is only one account, the shared account combo preselects it.
        If Me.cmbAccounts.Items.Count = 1 Then
            Me.cmbAccounts.SelectedIndex = 0
        End If

        If e.Row.IsDataRow Then
            ' Recomputes Amount for each data row as it is bound. This is how loaded rows get an
            ' Amount, since that column is not stored.
            UpdateAmount(DirectCast(e.Row.ListObject, DataRowView).Row)
        End If

        ' Only views showing both Unit and Rate get a per-row Rate editor, formatted by the row's
        ' Unit. The formats are currency for dollar, percent for the escalator and percent units,
        ' whole numbers for hr, and two decimals otherwise.
        If Not Me.Columns("Unit").Hidden AndAlso Not Me.Columns("Rate").Hidden Then
            Dim Owner As New Infragistics.Win.UltraWinEditors.DefaultEditorOwnerSettings
            Owner.DataType = GetType(Decimal)

            Dim Unit As BudgetUnitEnum = DBUtil.GetRowValue(Of BudgetUnitEnum)(DirectCast(e.Row.ListObject, DataRowView).Row, "Unit", 0)
            Select Case Unit
                Case BudgetUnitEnum.dollar
                    Owner.Format = "c"
                Case BudgetUnitEnum.cost_escalator, BudgetUnitEnum.escalator, BudgetUnitEnum.percent
                    Owner.Format = "p"
                Case BudgetUnitEnum.hr
                    Owner.Format = "#,##0"
                Case Else
                    Owner.Format = "#,###,###,##0.00"
            End Select

            Dim Editor As New EditorWithText(New Infragistics.Win.UltraWinEditors.DefaultEditorOwner(Owner))
            e.Row.Cells("Rate").Editor = Editor

        End If

        ' The delete image is set only when the view shows the delete column.
        If Not Me.Columns("DeleteButton").Hidden Then
            e.Row.Cells("DeleteButton").ButtonAppearance.Image = My.Resources.X2
        End If

    End Sub

    ''' <summary>
    ''' Clears the row's errors, then sets one for each missing required column and returns False if
    ''' any is missing. With RequiredCols {"JobId","EmployeeId"} and an empty JobId, the JobId cell
    ''' gets "Contract is required", using the caption from ResetGrid. DBNull and empty strings both
    ''' count as missing. With no required columns it returns True without touching errors.
    ''' </summary>
    Private Function CheckRequiredCells(ByVal RowView As System.Data.DataRowView) As Boolean
        Dim Rtn As Boolean = True

        If Me.RequiredCols IsNot Nothing AndAlso Me.RequiredCols.Length > 0 Then
            RowView.Row.ClearErrors()

            For Each Col As String In Me.RequiredCols
                If RowView.Row(Col) Is DBNull.Value OrElse _
                   String.IsNullOrEmpty(RowView.Row(Col)) Then
                    RowView.Row.SetColumnError(Col, Me.Columns(Col).Header.Caption & " is required")
                    Rtn = False
                End If
            Next

        End If

        Return Rtn
    End Function

    ''' <summary>
    ''' Layout fires when the control is resized, so the stretch columns follow its width.
    ''' </summary>
    Private Sub BudgetEntryGrid_Layout(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LayoutEventArgs) Handles Me.Layout
        Me.ResizeGrid()
    End Sub

#End Region


    ''' <summary>
    ''' Acts only when no row is flagged AutoAdded, and in a SingleRow view only while the table is
    ''' empty. NewRow raises TableNewRow, which fills in the view's defaults.
    ''' </summary>
    Private Sub EnsureEmptyRow()
        If _EntryTable IsNot Nothing Then
            If Me.SingleRow And _EntryTable.Rows.Count > 0 Then
                'no new rows 
            ElseIf _EntryTable.Select("AutoAdded=True").Length = 0 Then
                Dim row As DataRow = _EntryTable.NewRow
                row("AutoAdded") = True
            End If
        End If
    End Sub


    ''' <summary>
    ''' Returns the DataRowView behind the active grid row, or Nothing when there is no active row
    ''' or it is not a data row.
    ''' </summary>
    Public Function GetActiveEntryRow() As DataRowView
        If Me.Grid.ActiveRow Is Nothing Then
            Return Nothing
        End If
        If Not Me.Grid.ActiveRow.IsDataRow Then
            Return Nothing
        End If
        Return DirectCast(Me.Grid.ActiveRow.ListObject, DataRowView)
    End Function

    ''' <summary>
    ''' Shows the message in place of the grid and returns False. Views return this value directly,
    ''' so SetView loads nothing.
    ''' </summary>
    Private Function NoAccountsMessage(AccountDesc As String) As Boolean
        Me.ShowMessage(String.Format("There are no accounts associated with the '{0}' reporting category.", AccountDesc))
        Return False
    End Function

End Class
