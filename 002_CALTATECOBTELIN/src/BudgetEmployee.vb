' Holds the budget's data objects: an employee record, a budget line item, and a bindable list of
' line items that is read from and written to the Entries table through the budget's SQLite
' connection. An entry stores account and job ids, looks up the matching objects in its budget's
' model the first time they are read, and keeps them until the id changes. The list hands its own
' Budget to every entry it loads, so those lookups use the same model as the connection.
' LoadFromDB and SaveToDB both need the list's Budget set first and do nothing without it; saving
' replaces the whole table in one transaction.
Imports System.ComponentModel
Imports System.Data.SQLite

''' <summary>
''' Plain property holder with no validation or database code of its own.
''' </summary>
Public Class BudgetEmployee

    Private _id As String
    Private _LastName As String
    Private _FirstName As String
    Private _DisplayName As String
    Private _Title As String
    Private _SupervisorId As String
    Private _HourlyRate As Double
    Private _TaxState As String
    Private _Exempt As Boolean
    Private _PrimaryJob As String


    Public Property id() As String
        Get
            Return _id
        End Get
        Set(ByVal value As String)
            _id = value
        End Set
    End Property

    Public Property LastName() As String
        Get
            Return _LastName
        End Get
        Set(ByVal value As String)
            _LastName = value
        End Set
    End Property

    Public Property FirstName() As String
        Get
            Return _FirstName
        End Get
        Set(ByVal value As String)
            _FirstName = value
        End Set
    End Property

    Public Property DisplayName() As String
        Get
            Return _DisplayName
        End Get
        Set(ByVal value As String)
            _DisplayName = value
        End Set
    End Property

    Public Property Title() As String
        Get
            Return _Title
        End Get
        Set(ByVal value As String)
            _Title = value
        End Set
    End Property

    Public Property SupervisorId() As String
        Get
            Return _SupervisorId
        End Get
        Set(ByVal value As String)
            _SupervisorId = value
        End Set
    End Property

    Public Property HourlyRate() As Double
        Get
            Return _HourlyRate
        End Get
        Set(ByVal value As Double)
            _HourlyRate = value
        End Set
    End Property

    Public Property TaxState() As String
        Get
            Return _TaxState
        End Get
        Set(ByVal value As String)
            _TaxState = value
        End Set
    End Property

    Public Property Exempt() As Boolean
        Get
            Return _Exempt
        End Get
        Set(ByVal value As Boolean)
            _Exempt = value
        End Set
    End Property

    Public Property PrimaryJob() As String
        Get
            Return _PrimaryJob
        End Get
        Set(ByVal value As String)
            _PrimaryJob = value
        End Set
    End Property

End Class

''' <summary>
''' One budget line item, priced as quantity times rate and linked by id to an account, a job and an
''' employee.
''' </summary>
Public Class BudgetEntry
    Private _Budget As Budget
    Private _AccountId As String
    Private _JobId As String
    Private _EmployeeId As String
    ''' <summary>
    ''' Cached results of the id lookups; each id setter clears its own cache so the next read looks
    ''' the object up again.
    ''' </summary>
    Private _Account As Account
    Private _Job As Job
    Private _Employee As BudgetEmployee

    Private _EntryId As String
    Private _Unit As Integer
    Private _Description As String
    Private _Quantity As Double
    Private _Rate As Double
    ''' <summary>
    ''' Makes Amount zero, but the entry is still saved and loaded.
    ''' </summary>
    Private _Excluded As Boolean
    ''' <summary>
    ''' Never loaded from the database and skipped by SaveToDB, so a temporary entry lasts only in
    ''' memory.
    ''' </summary>
    Private _Temporary As Boolean


    Public Property Budget() As Budget
        Get
            ' With no budget assigned, the entry uses the service registered as "CurrentBudget"
            ' and keeps it from then on. If the service returns Nothing, it is asked again on the
            ' next read.
            If _Budget Is Nothing Then
                _Budget = ServiceManager.GetService(Of Budget)("CurrentBudget")
            End If
            Return _Budget
        End Get
        Set(ByVal value As Budget)
            _Budget = value
        End Set
    End Property

    Public Property EntryId() As String
        Get
            Return _EntryId
        End Get
        Set(ByVal value As String)
            _EntryId = value
        End Set
    End Property


    Public Property Unit() As Integer
        Get
            Return _Unit
        End Get
        Set(ByVal value As Integer)
            _Unit = value
        End Set
    End Property

    Public Property Description() As String
        Get
            Return _Description
        End Get
        Set(ByVal value As String)
            _Description = value
        End Set
    End Property

    Public Property Quantity() As Double
        Get
            Return _Quantity
        End Get
        Set(ByVal value As Double)
            _Quantity = value
        End Set
    End Property

    Public Property Rate() As Double
        Get
            Return _Rate
        End Get
        Set(ByVal value As Double)
            _Rate = value
        End Set
    End Property

    Public Property Excluded() As Boolean
        Get
            Return _Excluded
        End Get
        Set(ByVal value As Boolean)
            _Excluded = value
        End Set
    End Property

    Public Property Temporary() As Boolean
        Get
            Return _Temporary
        End Get
        Set(ByVal value As Boolean)
            _Temporary = value
        End Set
    End Property

  
    Public Property AccountId() As String
        Get
            Return _AccountId
        End Get
        Set(ByVal value As String)
            _AccountId = value
            ' Drops the cached Account so it is not left pointing at the old id.
            _Account = Nothing
        End Set
    End Property

    Public Property JobId() As String
        Get
            Return _JobId
        End Get
        Set(ByVal value As String)
            _JobId = value
            _Job = Nothing
        End Set
    End Property

    Public Property EmployeeId() As String
        Get
            Return _EmployeeId
        End Get
        Set(ByVal value As String)
            _EmployeeId = value
            _Employee = Nothing
        End Set
    End Property

    Public ReadOnly Property Amount() As Double
        Get
            ' For example, Quantity 2.5 and Rate 40 give 100, but the same entry gives 0 while
            ' Excluded is set.
            If Excluded Then Return 0

            Return Quantity * Rate
        End Get
    End Property

    Public ReadOnly Property Account() As Account
        Get
            ' The lookup runs only when nothing is cached, the id is not empty and a budget is
            ' available. If Find returns Nothing, nothing is cached and the lookup repeats on
            ' every read.
            If _Account Is Nothing Then
                If Not String.IsNullOrEmpty(_AccountId) AndAlso Budget IsNot Nothing Then
                    _Account = Budget.Model.Accounts.Find(_AccountId)
                End If
            End If
            Return _Account
        End Get
    End Property

    Public ReadOnly Property Job() As Job
        Get
            If _Job Is Nothing Then
                If Not String.IsNullOrEmpty(_JobId) AndAlso Budget IsNot Nothing Then
                    _Job = Budget.Model.Jobs.Find(_JobId)
                End If
            End If
            Return _Job
        End Get
    End Property

End Class

''' <summary>
''' BindingList raises list-change notifications, so bound controls follow Add and Clear. Budget
''' supplies both the connection and the model for entries.
''' </summary>
Public Class BudgetEntryList
    Inherits BindingList(Of BudgetEntry)
    Private _Budget As Budget

    Public Property Budget() As Budget
        Get
            Return _Budget
        End Get
        Set(ByVal value As Budget)
            _Budget = value
        End Set
    End Property

    Public Sub LoadFromDB()
        ' Without a budget there is no connection, so the current contents stay as they are.
        If Budget Is Nothing Then Return
        ' Clearing first makes each load replace the list instead of appending duplicates.
        Me.Clear()
        Dim dtEntries As DataTable = DBUtil.GetTable(Budget.Connection, "select * from Entries;")
        For Each DR As DataRow In dtEntries.Rows
            Dim Entry As New BudgetEntry
            ' Assigning the list's budget keeps the entry from falling back to the "CurrentBudget"
            ' service in its Budget getter.
            Entry.Budget = Budget
            Entry.EntryId = DBUtil.GetRowValue(Of String)(DR, "EntryId", "")
            Entry.AccountId = DBUtil.GetRowValue(Of String)(DR, "AccountId", "")
            Entry.JobId = DBUtil.GetRowValue(Of String)(DR, "JobId", "")
            Entry.EmployeeId = DBUtil.GetRowValue(Of String)(DR, "EmployeeId", "")
            Entry.Excluded = DBUtil.GetRowValue(Of Boolean)(DR, "Excluded", False)
            Entry.Unit = DBUtil.GetRowValue(Of Integer)(DR, "Unit", 0)
            Entry.Quantity = DBUtil.GetRowValue(Of Double)(DR, "Quantity", 0)
            Entry.Rate = DBUtil.GetRowValue(Of Double)(DR, "Rate", 0)
            Entry.Description = DBUtil.GetRowValue(Of String)(DR, "Description", "")

            ' Temporary is never set here, so every loaded entry will be written back by SaveToDB.
            Me.Add(Entry)
        Next


    End Sub

    Public Sub SaveToDB()
        If Budget Is Nothing Then Return
        ' The delete and all inserts share this transaction, so a failed save leaves the previous
        ' rows in place.
        Dim Trans As SQLiteTransaction = Budget.Connection.BeginTransaction
        ' Saving is a full replace: any row whose entry is no longer in the list, or is temporary,
        ' disappears.
        Dim CmdClear As New SQLiteCommand("delete from Entries;", Budget.Connection, Trans)
        Dim Cmd As New SQLiteCommand("insert into Entries(EntryId,AccountId,JobId,EmployeeId,Excluded,Unit,Quantity,Rate,Description) values (@EntryId,@AccountId,@JobId,@EmployeeId,@Excluded,@Unit,@Quantity,@Rate,@Description);", Budget.Connection, Trans)
        Cmd.Parameters.Add("EntryId", DbType.String)
        Cmd.Parameters.Add("AccountId", DbType.String)
        Cmd.Parameters.Add("JobId", DbType.String)
        Cmd.Parameters.Add("EmployeeId", DbType.String)
        ' Excluded is stored as an integer, converted by DBUtil.b2i when saving.
        Cmd.Parameters.Add("Excluded", DbType.Int32)
        Cmd.Parameters.Add("Unit", DbType.Int32)
        Cmd.Parameters.Add("Quantity", DbType.Double)
        Cmd.Parameters.Add("Rate", DbType.Double)
        Cmd.Parameters.Add("Description", DbType.String)
        ' The command is prepared once and reused for every row, with only the parameter values
        ' changing.
        Cmd.Prepare()

        Try
            CmdClear.ExecuteNonQuery()

            For Each Entry In Me
                ' Temporary entries are left out, but the rows deleted above are still removed.
                If Entry.Temporary Then Continue For

                Cmd.Parameters("EntryId").Value = Entry.EntryId
                Cmd.Parameters("AccountId").Value = Entry.AccountId
                Cmd.Parameters("JobId").Value = Entry.JobId
                Cmd.Parameters("EmployeeId").Value = Entry.EmployeeId
                Cmd.Parameters("Excluded").Value = DBUtil.b2i(Entry.Excluded)
                Cmd.Parameters("Unit").Value = Entry.Unit
                Cmd.Parameters("Quantity").Value = Entry.Quantity
                Cmd.Parameters("Rate").Value = Entry.Rate
                Cmd.Parameters("Description").Value = Entry.Description

                Cmd.ExecuteNonQuery()
            Next

            Trans.Commit()
        Catch ex As Exception
            ' The rollback undoes the delete as well as any rows already inserted. The exception
            ' is then rethrown so the caller sees that the save failed.
            Trans.Rollback()
            Throw ex
        End Try
    End Sub
End Class
