' Opens a SQLite budget file, brings its schema up to date from embedded scripts, and reconciles
' the stored accounts, jobs and employees with a freshly loaded CostModel and an employee query,
' then deletes entries that no longer fit. Typed budget settings live in a name/value dictionary
' that LoadSettings fills from the Settings table and SaveSettings writes back. CalcRates and
' CalcJobAmounts form the calculation path. Escalation entries are ensured in the database,
' Employees and Entries are read into in-memory tables, labor pay, bonuses and payroll tax rows
' are computed, and per-account totals, indirect pool rates and job/account amounts are written to
' the shared DataCache under DateKey. Load must run first, because every query goes through the
' connection it opens and Dispose closes.
Imports System.Data.SQlite
Imports System.Xml
Imports System.Text

''' <summary>
''' Implements IDisposable so that Dispose closes the SQLite connection Load opened.
''' </summary>
Public Class Budget
    Implements IDisposable

    Public Sub New()
        ' Every typed setting property reads from and writes to this dictionary, so before Load,
        ' or when a setting is absent from the file, each property returns its own default.
        _Settings = New Dictionary(Of String, Object)
    End Sub

    ''' <summary>
    ''' Starts as an empty model; Load replaces it with a new CostModel filled by LoadCopy before
    ''' any synchronisation runs.
    ''' </summary>
    Private _Model As New CostModel
    Public Property Model() As CostModel
        Get
            Return _Model
        End Get
        Set(ByVal Value As CostModel)
            _Model = Value
        End Set
    End Property
    Private _Filename As String = ""
    Public Property Filename() As String
        Get
            Return _Filename
        End Get
        Set(ByVal Value As String)
            _Filename = Value
        End Set
    End Property

    Public ReadOnly Property Cache() As DataCache
        Get
            ' Looked up from the service manager under the key "Data" on every access, so all
            ' values written here land in a cache shared with other code rather than in this
            ' object.
            Return ServiceManager.GetService(Of DataCache)("Data")
        End Get
    End Property

    Private _DateKey As DateRange
    Public ReadOnly Property DateKey() As DateRange
        Get
            ' Built on first access from the budget start and end, both shifted forward by the
            ' same fixed number of years, and then kept. A later change to BudgetStart or
            ' BudgetEnd does not change this key. Every cache write in this class (rates, account
            ' totals, job amounts) uses it, while SynchBaseData builds its own unshifted range
            ' from BaseStart and BaseEnd.
            If _DateKey Is Nothing Then
                _DateKey = New DateRange(Me.BudgetStart.AddYears(123), Me.BudgetEnd.AddYears(123))
            End If
            Return _DateKey
        End Get
    End Property

    Public Property Name() As String
        Get
            Return GetSetting("BudgetName", "")
        End Get
        Set(ByVal value As String)
            PutSetting("BudgetName", value)
        End Set
    End Property

    Public Property BudgetYear() As Integer
        Get
            ' Defaults to 0 when the setting has never been stored.
            Return GetSetting("BudgetYear", 0)
        End Get
        Set(ByVal value As Integer)
            PutSetting("BudgetYear", value)
        End Set
    End Property

    Public Property BudgetStart() As Date
        Get
            ' Date.MinValue and Date.MaxValue defaults make an unset budget period span the whole
            ' date range.
            Return GetSetting("BudgetStart", Date.MinValue)
        End Get
        Set(ByVal value As Date)
            PutSetting("BudgetStart", value)
        End Set
    End Property

    Public Property BudgetEnd() As Date
        Get
            Return GetSetting("BudgetEnd", Date.MaxValue)
        End Get
        Set(ByVal value As Date)
            PutSetting("BudgetEnd", value)
        End Set
    End Property

    Public Property BaseStart() As Date
        Get
            Return GetSetting("BaseStart", Date.MinValue)
        End Get
        Set(ByVal value As Date)
            PutSetting("BaseStart", value)
        End Set
    End Property

    Public Property BaseEnd() As Date
        Get
            ' With no stored value, the base period ends where the budget period begins, so only
            ' BaseStart has to be set to get a period that lies before the budget.
            Return GetSetting("BaseEnd", BudgetStart)
        End Get
        Set(ByVal value As Date)
            PutSetting("BaseEnd", value)
        End Set
    End Property

    ''' <summary>
    ''' Number of regular work hours in a full year
    ''' </summary>
    Public Property AnnualHours() As Integer
        Get
            ' Read by GetEffectiveHourlyRate to turn an annual salary into an hourly rate. For
            ' example, a base pay of 52000 over the default 2080 hours gives 25 per hour. A stored
            ' 0 would make that division throw.
            Return GetSetting("AnnualHours", 2080)
        End Get
        Set(ByVal value As Integer)
            PutSetting("AnnualHours", value)
        End Set
    End Property

    ''' <summary>
    ''' Default annual escalation rate for budget items
    ''' </summary>
    Public Property DefaultEscalation() As Decimal
        Get
            ' Rounded to two places on both read and write. The value is a percentage:
            ' EnsureEscalation divides it by 100, so 3.25 becomes a stored rate of 0.0325.
            Return Math.Round(GetSetting("DefaultEscalation", Decimal.Zero), 2)
        End Get
        Set(ByVal value As Decimal)
            PutSetting("DefaultEscalation", Math.Round(value, 2))
        End Set
    End Property

    Public Property DefaultState() As String
        Get
            ' Compared with each employee's State column when payroll taxes are applied, so it is
            ' expected to use the same state codes as the tax rates' Location.
            Return GetSetting("DefaultState", "")
        End Get
        Set(ByVal value As String)
            PutSetting("DefaultState", value)
        End Set
    End Property

    Private _Assumptions As String
    Public Property Assumptions() As String
        Get
            ' Held only in memory. LoadAssumptions fills it from the Documents table and
            ' SaveAssumptions writes it back.
            Return _Assumptions
        End Get
        Set(ByVal value As String)
            _Assumptions = value
        End Set
    End Property

    Private _EmployeeTable As DataTable
    Public Property EmployeeTable() As DataTable
        Get
            ' Read from the Employees table on first access and then kept. SynchEmployees and
            ' CalcRates read their own fresh copies, so this table can lag behind the database
            ' after those run.
            If _EmployeeTable Is Nothing Then LoadEmployees()
            Return _EmployeeTable
        End Get
        Set(ByVal value As DataTable)
            _EmployeeTable = value
        End Set
    End Property

    Private _Connection As SQLiteConnection
    Public ReadOnly Property Connection() As SQLiteConnection
        Get
            ' Nothing until Load opens the file and again after Dispose, so every method that
            ' queries needs Load to have run.
            Return _Connection
        End Get
    End Property

    Private _TaxRates As List(Of TaxRate)
    Public ReadOnly Property TaxRates() As List(Of TaxRate)
        Get
            ' Loaded on first access. LoadTaxRates leaves the field Nothing when there is no
            ' connection, so this returns Nothing before Load.
            If _TaxRates Is Nothing Then LoadTaxRates()
            Return _TaxRates
        End Get
    End Property

    '-------------------------------------------------------------------------------------
    ' ESCALATIONS
    '-------------------------------------------------------------------------------------
    Public Function EnsureEscalation(ByVal AccountId As String) As Boolean
        ' Leaves the account alone when it already has exactly one entry and that entry is a
        ' percent-change entry. Otherwise it replaces every entry of the account with a single
        ' escalation entry whose quantity is the base-period amount and whose rate is
        ' DefaultEscalation / 100. For example, a base amount of 40000 and a default of 3 give
        ' Quantity 40000 and Rate 0.03, which UpdateEntryAmounts turns into 41200. It returns True
        ' or throws.
        Dim AccountEntries As New DataTable
        Using SelectEntries As New SQLiteCommand("select * from Entries where AccountId=@AccountId", Connection)
            SelectEntries.Parameters.AddWithValue("AccountId", AccountId)
            Using EntryAdapter As New SQLiteDataAdapter(SelectEntries)
                EntryAdapter.Fill(AccountEntries)
            End Using
        End Using
        ' The early exit needs both a single row and a comparison result of 0 against
        ' PercentChange. Zero entries, several entries, or one entry of another unit all lead to
        ' the rebuild.
        If AccountEntries.Rows.Count = 1 AndAlso DBUtil.Compare(Of Integer)(AccountEntries.Rows(0), "Unit", BudgetUnitEnum.PercentChange, 0) = 0 Then
            Return True
        Else
            Dim BaseAmount As Double
            Using SelectBase As New SQLiteCommand("select IfNull(Value,0) from BaseData where DataKey=@DataKey;", Connection)
                SelectBase.Parameters.AddWithValue("DataKey", AccountId)
                ' IfNull covers a null Value. When the account has no BaseData row at all,
                ' ExecuteScalar yields Nothing and CDbl turns that into 0, so the escalation is
                ' built on a zero base.
                BaseAmount = CDbl(SelectBase.ExecuteScalar)
            End Using
            Dim EscalationRate As Decimal = DefaultEscalation / 100
            ' The delete and the insert share one transaction, so a failed insert cannot leave the
            ' account with its entries removed. Rollback restores the old entries and the
            ' exception is passed on to the caller.
            Dim Transaction = Connection.BeginTransaction
            Dim DeleteEntries As New SQLiteCommand("delete from Entries where AccountId=@AccountId;", Connection, Transaction)
            DeleteEntries.Parameters.AddWithValue("AccountId", AccountId)
            ' The new entry has Unit 5 (percent change), empty JobId and EmployeeId, and is not
            ' excluded. Because JobId is empty, NormalizeData's job check skips it and
            ' CalcJobAmounts leaves it out of job amounts, so it counts only toward the account
            ' total.
            Dim AddEntry As New SQLiteCommand("insert into Entries(EntryId,AccountId,JobId,EmployeeId,Excluded,Unit,Quantity,Rate,Description) values (@EntryId,@AccountId,'','',0,5,@Quantity,@Rate,@Description);", Connection, Transaction)
            AddEntry.Parameters.AddWithValue("EntryId", StringUtil.NewId)
            AddEntry.Parameters.AddWithValue("AccountId", AccountId)
            AddEntry.Parameters.AddWithValue("Quantity", BaseAmount)
            AddEntry.Parameters.AddWithValue("Rate", EscalationRate)
            AddEntry.Parameters.AddWithValue("Description", "Escalation from Base Period")
            Try
                DeleteEntries.ExecuteNonQuery()
                AddEntry.ExecuteNonQuery()
                Transaction.Commit()
                Return True
            Catch ex As Exception
                Transaction.Rollback()
                Throw
            End Try
        End If
    End Function

    Public Sub UpdateDefaultEscalation(ByVal OldValue As Decimal, ByVal NewValue As Decimal)
        ' Rates within 0.00005 of OldValue are replaced, so entries that differ only by rounding
        ' still match, and entries with other rates are left alone. Both values must be in the
        ' stored form, which EnsureEscalation writes as DefaultEscalation / 100.
        Using UpdateRates As New SQLiteCommand("update Entries set Rate=@NewValue where Unit=5 and abs(Rate - @OldValue) < 0.00005", Connection)
            UpdateRates.Parameters.AddWithValue("NewValue", NewValue)
            UpdateRates.Parameters.AddWithValue("OldValue", OldValue)
            UpdateRates.ExecuteNonQuery()
        End Using
    End Sub

    Public Sub ClearEscalation(ByVal AccountId As String)
        ' Removes only the percent-change entries of the account and keeps its other entries. It
        ' runs outside any transaction.
        Dim DeleteEscalation As New SQLiteCommand("delete from Entries where AccountId=@AccountId and Unit=5;", Connection)
        DeleteEscalation.Parameters.AddWithValue("AccountId", AccountId)
        DeleteEscalation.ExecuteNonQuery()
    End Sub

    ''' <summary>
    ''' Removes escalation entries whose account category forbids escalation. Rows with category 0
    ''' or 16 are filtered out in SQL and so are always kept; every other category goes through the
    ''' flag check. The IDs are collected first and then deleted in one transaction with a single
    ''' prepared command reused for each ID.
    ''' </summary>
    Private Sub ClearBadEscalations()
        Dim RemoveEntries As New List(Of String)
        Dim EscalationEntries As DataTable = DBUtil.GetTable(Connection, "select e.EntryId, a.ReportingCategory from Entries e inner join Accounts a on e.AccountId = a.AccountId where a.ReportingCategory <> 0 and a.ReportingCategory <> 16 and e.Unit = 5;")
        For Each row In EscalationEntries.Rows
            ' Uses the flag-only overload, because this check works from the stored category and
            ' does not look at whether the model account has children; NormalizeData later applies
            ' the leaf test as well.
            If Not CanEscalateAccount(CType(DBUtil.GetRowValue(Of Integer)(row, "ReportingCategory", 0), ReportingCategoryFlags)) Then
                RemoveEntries.Add(DBUtil.GetRowValue(Of String)(row, "EntryId", ""))
            End If
        Next

        If RemoveEntries.Count > 0 Then
            Dim DeleteTransaction = Connection.BeginTransaction
            Try
                Using DeleteEntry As New SQLiteCommand("delete from Entries where EntryId=@EntryId;", Connection, DeleteTransaction)
                    DeleteEntry.Parameters.Add("EntryId", DbType.String)
                    DeleteEntry.Prepare()
                    For Each EntryId In RemoveEntries
                        DeleteEntry.Parameters("EntryId").Value = EntryId
                        DeleteEntry.ExecuteNonQuery()
                    Next
                End Using
                DeleteTransaction.Commit()
            Catch ex As Exception
                ' A failure rolls back every deletion and is not reported, so Load carries on with
                ' the entries unchanged.
                DeleteTransaction.Rollback()
            End Try
        End If
    End Sub

    '-------------------------------------------------------------------------------------
    ' CUSTOM SETTINGS
    '-------------------------------------------------------------------------------------
    Private _Settings As Dictionary(Of String, Object)
    ''' <summary>
    ''' The stored Object is converted to T on return. A value that cannot be converted to T throws
    ''' here rather than falling back to DefaultValue, which is used only when the name is missing.
    ''' </summary>
    Private Function GetSetting(Of T)(ByVal Name As String, ByVal DefaultValue As T) As T
        If _Settings.ContainsKey(Name) Then
            Return _Settings(Name)
        Else
            Return DefaultValue
        End If
    End Function
    Private Sub PutSetting(Of T)(ByVal Name As String, ByVal Value As T)
        ' Adds the name or overwrites it. Keys use the dictionary's default ordinal,
        ' case-sensitive comparison, so names that differ only in case are separate settings.
        If _Settings.ContainsKey(Name) Then
            _Settings(Name) = Value
        Else
            _Settings.Add(Name, Value)
        End If
    End Sub

    '-------------------------------------------------------------------------------------
    ' LOAD
    '-------------------------------------------------------------------------------------
    Public Sub Load(ByVal Filename As String)
        ' Filename is set before the existence check, so a failed Load still changes the property.
        ' The steps after the schema check run in a fixed order: settings first, so BaseStart and
        ' BaseEnd are ready for SynchBaseData; the model before the account, job and employee
        ' synchronisation that compares against it; and those tables brought up to date before
        ' NormalizeData deletes entries that point to missing accounts, jobs or employees.
        Me.Filename = Filename
        If Not IO.File.Exists(Filename) Then
            Throw New Exception("Can't find budget file: " & Filename)
        End If
        _Connection = DBUtil.OpenConnection(Filename, False)
        ' When a schema upgrade fails, CheckSchema has already shown the error. Load then returns
        ' with the connection open but loads none of the budget data and raises no exception.
        If CheckSchema() Then
            LoadSettings()
            _Model = New CostModel
            _Model.LoadCopy()
            SynchAccounts()
            SynchJobs()
            SynchEmployees()
            ClearBadEscalations()
            LoadAssumptions()
            SynchBaseData()
            NormalizeData()
        End If
    End Sub

    Private Sub LoadSettings()
        ' Cleared first so settings from a previously loaded file do not carry over. Add throws if
        ' the table holds two rows with the same Name.
        _Settings.Clear()
        For Each row In DBUtil.GetTable(Connection, "select * from settings;").Rows
            _Settings.Add(row("Name"), row("Value"))
        Next
    End Sub

    Private Sub LoadAssumptions()
        ' IfNull makes a null Text come back as an empty string instead of DBNull.
        Assumptions = DBUtil.GetScalar(Connection, "select IfNull(Text,'') from Documents where DocumentId='Assumptions';")
    End Sub

    ''' <summary>
    ''' Runs in two passes. First, the BudgetingMethod stored in the budget is copied onto each
    ''' matching model account, so the budget's choice overrides the model's. Then every model
    ''' account is inserted when it has no row, taking DefaultBudgetingMethod, or updated when a
    ''' compared field differs. The update never writes BudgetingMethod, so the stored choice
    ''' survives.
    ''' </summary>
    Private Sub SynchAccounts()

        ' Get modified methods from budget
        For Each row In DBUtil.GetTable(Connection, "select AccountId, BudgetingMethod from Accounts;").Rows
            Dim Account = _Model.Accounts.Find(row("AccountId"))
            If Account IsNot Nothing Then
                ' A null column falls back to BudgetingMethodEnum.None.
                Account.BudgetingMethod = DBUtil.GetRowValue(Of BudgetingMethodEnum)(row, "BudgetingMethod", BudgetingMethodEnum.None)
            End If
        Next

        Dim AccountTable As DataTable
        ' Read once, before any insert, so every lookup in the loop below checks this snapshot and
        ' not rows written during the loop.
        AccountTable = DBUtil.GetTable(Connection, "select * from Accounts")
        Dim AddTransaction = Connection.BeginTransaction
        Dim AddAccountsSql As New StringBuilder
        AddAccountsSql.Append("insert into Accounts (AccountId, ParentId, Name, AccountNumber, FullName, AccountType, IsActive, ReportingCategory, BudgetingMethod)")
        AddAccountsSql.Append(" values (@AccountId, @ParentId, @Name, @AccountNumber, @FullName, @AccountType, @IsActive, @ReportingCategory, @BudgetingMethod);")
        Dim AddAccounts As New SQLiteCommand(AddAccountsSql.ToString, Connection, AddTransaction)
        AddAccounts.Parameters.Add("AccountId", DbType.String)
        AddAccounts.Parameters.Add("ParentId", DbType.String)
        AddAccounts.Parameters.Add("Name", DbType.String)
        AddAccounts.Parameters.Add("AccountNumber", DbType.String)
        AddAccounts.Parameters.Add("FullName", DbType.String)
        AddAccounts.Parameters.Add("AccountType", DbType.Int32)
        AddAccounts.Parameters.Add("IsActive", DbType.Boolean)
        AddAccounts.Parameters.Add("ReportingCategory", DbType.Int32)
        AddAccounts.Parameters.Add("BudgetingMethod", DbType.Int32)
        ' Both commands are prepared once and bound to the same transaction, so all inserts and
        ' updates commit or roll back together.
        AddAccounts.Prepare()
        Dim UpdateAccountsSql As New StringBuilder
        UpdateAccountsSql.Append("update Accounts set ParentId=@ParentId, Name=@Name, AccountNumber=@AccountNumber, FullName=@FullName, IsActive=@IsActive, ReportingCategory=@ReportingCategory")
        UpdateAccountsSql.Append("  where AccountId=@AccountId")
        Dim UpdateAccounts As New SQLiteCommand(UpdateAccountsSql.ToString, Connection, AddTransaction)
        UpdateAccounts.Parameters.Add("AccountId", DbType.String)
        UpdateAccounts.Parameters.Add("ParentId", DbType.String)
        UpdateAccounts.Parameters.Add("Name", DbType.String)
        UpdateAccounts.Parameters.Add("AccountNumber", DbType.String)
        UpdateAccounts.Parameters.Add("FullName", DbType.String)
        UpdateAccounts.Parameters.Add("AccountType", DbType.Int32)
        UpdateAccounts.Parameters.Add("IsActive", DbType.Boolean)
        UpdateAccounts.Parameters.Add("ReportingCategory", DbType.Int32)
        UpdateAccounts.Prepare()
        Try
            For Each Account In Model.Accounts.Flatten
                Dim Rows() = AccountTable.Select(String.Format("AccountId='{0}'", Account.id))
                If Rows.Length = 0 Then
                    AddAccounts.Parameters("AccountId").Value = Account.id
                    AddAccounts.Parameters("ParentId").Value = Account.ParentAccountId
                    AddAccounts.Parameters("Name").Value = Account.Name
                    AddAccounts.Parameters("AccountNumber").Value = Account.AccountNumber
                    AddAccounts.Parameters("FullName").Value = Account.FullName
                    AddAccounts.Parameters("AccountType").Value = Account.AccountType
                    AddAccounts.Parameters("IsActive").Value = Account.IsActive
                    AddAccounts.Parameters("ReportingCategory").Value = Account.ReportingCategory
                    AddAccounts.Parameters("BudgetingMethod").Value = Account.DefaultBudgetingMethod
                    AddAccounts.ExecuteNonQuery()
                Else

                    ' Determine if any changes were made to the account
                    Dim AnyChanges As Boolean = False
                    ' The chain stops testing at the first difference. FullName is not compared,
                    ' so a change to FullName alone does not trigger an update, though an update
                    ' for another reason does write it.
                    If Not AnyChanges Then AnyChanges = (Account.ParentAccountId <> DBUtil.GetRowValue(Of String)(Rows(0), "ParentId", ""))
                    If Not AnyChanges Then AnyChanges = (Account.Name <> DBUtil.GetRowValue(Of String)(Rows(0), "Name", ""))
                    If Not AnyChanges Then AnyChanges = (Account.AccountNumber <> DBUtil.GetRowValue(Of String)(Rows(0), "AccountNumber", ""))
                    If Not AnyChanges Then AnyChanges = (Account.AccountType <> DBUtil.GetRowValue(Of Integer)(Rows(0), "AccountType", 0))
                    If Not AnyChanges Then AnyChanges = (Account.IsActive <> DBUtil.GetRowValue(Of Boolean)(Rows(0), "IsActive", True))
                    If Not AnyChanges Then AnyChanges = (Account.ReportingCategory <> DBUtil.GetRowValue(Of Integer)(Rows(0), "ReportingCategory", 0))
                    If AnyChanges Then
                        UpdateAccounts.Parameters("AccountId").Value = Account.id
                        UpdateAccounts.Parameters("ParentId").Value = Account.ParentAccountId
                        UpdateAccounts.Parameters("Name").Value = Account.Name
                        UpdateAccounts.Parameters("AccountNumber").Value = Account.AccountNumber
                        UpdateAccounts.Parameters("FullName").Value = Account.FullName
                        UpdateAccounts.Parameters("AccountType").Value = Account.AccountType
                        UpdateAccounts.Parameters("IsActive").Value = Account.IsActive
                        UpdateAccounts.Parameters("ReportingCategory").Value = Account.ReportingCategory
                        UpdateAccounts.ExecuteNonQuery()
                    End If

                End If
            Next
            AddTransaction.Commit()
        Catch ex As Exception
            ' Rolls back every account change, shows the error and lets Load continue with the
            ' rest of the synchronisation.
            AddTransaction.Rollback()
            ExceptionManager.ShowError(ex, "Error synchronizing QB Chart of Accounts with budget")
        Finally
            AddAccounts.Dispose()
            UpdateAccounts.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Non-provisional job rows push their stored billing method, fee and price into matching model
    ''' jobs. Provisional rows exist only in the budget, so each becomes a new Job added to the
    ''' model. Then every model job is inserted or updated in one transaction, with the provisional
    ''' ones recognised so they are not inserted a second time.
    ''' </summary>
    Private Sub SynchJobs()

        ' Make sure all jobs are up-to-date
        Dim CurrentJobs As DataTable = DBUtil.GetTable(Connection, "select * from Jobs where IfNull(IsProvisional,0) <> 1;")
        For Each row In CurrentJobs.Rows
            Dim JobId As String = DBUtil.GetRowValue(Of String)(row, "JobId", "")
            Dim Job As Job = Model.Jobs.Find(JobId)
            If Job IsNot Nothing Then
                ' Billing method, fee and price are owned by the budget file: the model's values
                ' are overwritten here, and the update further down never writes them back.
                Job.BillingMethod = DBUtil.GetRowValue(Of ContractBillingMethodEnum)(row, "BillingMethod", ContractBillingMethodEnum.TimeAndMaterials)
                Job.Fee = DBUtil.GetRowValue(Of Decimal)(row, "Fee", Decimal.Zero)
                Job.Price = DBUtil.GetRowValue(Of Decimal)(row, "Price", Decimal.Zero)
                Job.IsProvisional = False
            End If
        Next

        ' ParentId is not read for provisional jobs, and each one is added to the model's
        ' top-level job list.
        Dim ProvisionalJobs As DataTable = DBUtil.GetTable(Connection, "select * from Jobs where IfNull(IsProvisional,0) = 1;")
        For Each row In ProvisionalJobs.Rows
            Dim Job As New Job
            Job.id = DBUtil.GetRowValue(Of String)(row, "JobId", "")
            Job.Name = DBUtil.GetRowValue(Of String)(row, "Name", "")
            Job.FullName = DBUtil.GetRowValue(Of String)(row, "FullName", "")
            Job.ContractType = DBUtil.GetRowValue(Of ContractTypeEnum)(row, "ContractType", ContractTypeEnum.None)
            Job.ContractNumber = DBUtil.GetRowValue(Of String)(row, "ContractNumber", "")
            Job.JobNumber = DBUtil.GetRowValue(Of String)(row, "JobNumber", "")
            Job.ContractDescription = DBUtil.GetRowValue(Of String)(row, "ContractDescription", "")
            Job.InceptionDate = DBUtil.GetRowValue(Of Date)(row, "InceptionDate", Date.MinValue)
            Job.TotalFundedAmount = DBUtil.GetRowValue(Of Double)(row, "TotalFundedAmount", 0)
            Job.ContractCeiling = DBUtil.GetRowValue(Of Double)(row, "ContractCeiling", 0)
            Job.IsActive = DBUtil.GetRowValue(Of Boolean)(row, "IsActive", True)
            Job.Sequence = DBUtil.GetRowValue(Of Integer)(row, "Sequence", 0)
            Job.Excluded = DBUtil.GetRowValue(Of Boolean)(row, "Excluded", False)
            Job.BillingMethod = DBUtil.GetRowValue(Of ContractBillingMethodEnum)(row, "BillingMethod", ContractBillingMethodEnum.TimeAndMaterials)
            Job.Fee = DBUtil.GetRowValue(Of Double)(row, "Fee", 0)
            Job.Price = DBUtil.GetRowValue(Of Double)(row, "Price", 0)
            Job.IsProvisional = DBUtil.GetRowValue(Of Boolean)(row, "IsProvisional", True)
            Model.Jobs.Add(Job)
        Next

        Dim AddTransaction = Connection.BeginTransaction
        Dim InsertSql As New StringBuilder
        InsertSql.Append("insert into Jobs (JobId, ParentId, Name, FullName, ContractType, ContractNumber, JobNumber, ContractDescription, InceptionDate, TotalFundedAmount, ContractCeiling, IsActive, Sequence, Excluded, BillingMethod, Fee, Price) ")
        InsertSql.Append("  values (@JobId, @ParentId, @Name, @FullName, @ContractType, @ContractNumber, @JobNumber, @ContractDescription, @InceptionDate, @TotalFundedAmount, @ContractCeiling, @IsActive, @Sequence, @Excluded, @BillingMethod, @Fee, @Price);")
        Dim InsertJobs As New SQLiteCommand(InsertSql.ToString, Connection, AddTransaction)
        InsertJobs.Parameters.Add("JobId", DbType.String)
        InsertJobs.Parameters.Add("ParentId", DbType.String)
        InsertJobs.Parameters.Add("Name", DbType.String)
        InsertJobs.Parameters.Add("FullName", DbType.String)
        InsertJobs.Parameters.Add("ContractType", DbType.Int32)
        InsertJobs.Parameters.Add("ContractNumber", DbType.String)
        InsertJobs.Parameters.Add("JobNumber", DbType.String)
        InsertJobs.Parameters.Add("ContractDescription", DbType.String)
        InsertJobs.Parameters.Add("InceptionDate", DbType.DateTime)
        InsertJobs.Parameters.Add("TotalFundedAmount", DbType.Double)
        InsertJobs.Parameters.Add("ContractCeiling", DbType.Double)
        InsertJobs.Parameters.Add("IsActive", DbType.Boolean)
        InsertJobs.Parameters.Add("Sequence", DbType.Int32)
        InsertJobs.Parameters.Add("Excluded", DbType.Boolean)
        InsertJobs.Parameters.Add("BillingMethod", DbType.Int32)
        InsertJobs.Parameters.Add("Fee", DbType.Double)
        InsertJobs.Parameters.Add("Price", DbType.Double)
        InsertJobs.Prepare()

        Dim UpdateSql As New StringBuilder
        UpdateSql.Append("update Jobs set ")
        UpdateSql.Append(" ParentId=@ParentId, Name=@Name, FullName=@FullName, ContractType=@ContractType, ")
        UpdateSql.Append(" ContractNumber=@ContractNumber, JobNumber=@JobNumber, ContractDescription=@ContractDescription, ")
        UpdateSql.Append(" InceptionDate=@InceptionDate, TotalFundedAmount=@TotalFundedAmount, ContractCeiling=@ContractCeiling, IsActive=@IsActive, Sequence=@Sequence")
        UpdateSql.Append(" where JobId=@JobId")
        Dim UpdateJobs As New SQLiteCommand(UpdateSql.ToString, Connection, AddTransaction)
        UpdateJobs.Parameters.Add("JobId", DbType.String)
        UpdateJobs.Parameters.Add("ParentId", DbType.String)
        UpdateJobs.Parameters.Add("Name", DbType.String)
        UpdateJobs.Parameters.Add("FullName", DbType.String)
        UpdateJobs.Parameters.Add("ContractType", DbType.Int32)
        UpdateJobs.Parameters.Add("ContractNumber", DbType.String)
        UpdateJobs.Parameters.Add("JobNumber", DbType.String)
        UpdateJobs.Parameters.Add("ContractDescription", DbType.String)
        UpdateJobs.Parameters.Add("InceptionDate", DbType.DateTime)
        UpdateJobs.Parameters.Add("TotalFundedAmount", DbType.Double)
        UpdateJobs.Parameters.Add("ContractCeiling", DbType.Double)
        UpdateJobs.Parameters.Add("IsActive", DbType.Boolean)
        UpdateJobs.Parameters.Add("Sequence", DbType.Int32)
        UpdateJobs.Prepare()

        Try

            For Each Job In Model.Jobs.Flatten
                Dim Rows() = CurrentJobs.Select(String.Format("JobId='{0}'", Job.id))
                ' Falls back to the provisional rows, because jobs added to the model from those
                ' rows would otherwise look new and be inserted again.
                If Rows.Length = 0 Then Rows = ProvisionalJobs.Select(String.Format("JobId='{0}'", Job.id))
                If Rows.Length = 0 Then
                    InsertJobs.Parameters("JobId").Value = Job.id
                    InsertJobs.Parameters("ParentId").Value = Job.ParentJobId
                    InsertJobs.Parameters("Name").Value = Job.Name
                    InsertJobs.Parameters("FullName").Value = Job.FullName
                    InsertJobs.Parameters("ContractType").Value = Job.ContractType
                    InsertJobs.Parameters("ContractNumber").Value = Job.ContractNumber
                    InsertJobs.Parameters("JobNumber").Value = Job.JobNumber
                    InsertJobs.Parameters("ContractDescription").Value = Job.ContractDescription
                    InsertJobs.Parameters("InceptionDate").Value = Job.InceptionDate
                    InsertJobs.Parameters("TotalFundedAmount").Value = Job.TotalFundedAmount
                    InsertJobs.Parameters("ContractCeiling").Value = Job.ContractCeiling
                    InsertJobs.Parameters("IsActive").Value = Job.IsActive
                    InsertJobs.Parameters("Sequence").Value = Job.Sequence
                    InsertJobs.Parameters("Excluded").Value = Job.Excluded
                    ' A new job's billing method comes from its contract type: cost-type gives
                    ' CostPlus, firm fixed price gives FixedPrice, and any other type gives
                    ' TimeAndMaterials. The model job is changed as well as the inserted row.
                    Select Case Job.ContractType
                        Case ContractTypeEnum.CostType
                            Job.BillingMethod = ContractBillingMethodEnum.CostPlus
                        Case ContractTypeEnum.FirmFixedPrice
                            Job.BillingMethod = ContractBillingMethodEnum.FixedPrice
                        Case Else
                            Job.BillingMethod = ContractBillingMethodEnum.TimeAndMaterials
                    End Select
                    InsertJobs.Parameters("BillingMethod").Value = Job.BillingMethod
                    InsertJobs.Parameters("Fee").Value = Job.Fee
                    InsertJobs.Parameters("Price").Value = Job.Price
                    InsertJobs.ExecuteNonQuery()
                Else
                    ' Only descriptive fields are compared, and the update writes neither
                    ' Excluded, BillingMethod, Fee nor Price, so values edited in the budget are
                    ' kept. FullName, JobNumber, TotalFundedAmount and ContractCeiling are not
                    ' compared, so a change in only those fields is not written.
                    Dim AnyChanges As Boolean = False
                    If Not AnyChanges Then AnyChanges = (Job.ParentJobId <> DBUtil.GetRowValue(Of String)(Rows(0), "ParentId", ""))
                    If Not AnyChanges Then AnyChanges = (Job.Name <> DBUtil.GetRowValue(Of String)(Rows(0), "Name", ""))
                    If Not AnyChanges Then AnyChanges = (Job.ContractType <> DBUtil.GetRowValue(Of Integer)(Rows(0), "ContractType", 0))
                    If Not AnyChanges Then AnyChanges = (Job.ContractNumber <> DBUtil.GetRowValue(Of String)(Rows(0), "ContractNumber", ""))
                    If Not AnyChanges Then AnyChanges = (Job.ContractDescription <> DBUtil.GetRowValue(Of String)(Rows(0), "ContractDescription", ""))
                    If Not AnyChanges Then AnyChanges = (Job.InceptionDate <> DBUtil.GetRowValue(Of Date)(Rows(0), "InceptionDate", Date.MinValue))
                    If Not AnyChanges Then AnyChanges = (Job.IsActive <> DBUtil.GetRowValue(Of Boolean)(Rows(0), "IsActive", True))
                    If Not AnyChanges Then AnyChanges = (Job.Sequence <> DBUtil.GetRowValue(Of Integer)(Rows(0), "Sequence", 0))
                    If AnyChanges Then
                        UpdateJobs.Parameters("JobId").Value = Job.id
                        UpdateJobs.Parameters("ParentId").Value = Job.ParentJobId
                        UpdateJobs.Parameters("Name").Value = Job.Name
                        UpdateJobs.Parameters("FullName").Value = Job.FullName
                        UpdateJobs.Parameters("ContractType").Value = Job.ContractType
                        UpdateJobs.Parameters("ContractNumber").Value = Job.ContractNumber
                        UpdateJobs.Parameters("JobNumber").Value = Job.JobNumber
                        UpdateJobs.Parameters("ContractDescription").Value = Job.ContractDescription
                        UpdateJobs.Parameters("InceptionDate").Value = Job.InceptionDate
                        UpdateJobs.Parameters("TotalFundedAmount").Value = Job.TotalFundedAmount
                        UpdateJobs.Parameters("ContractCeiling").Value = Job.ContractCeiling
                        UpdateJobs.Parameters("IsActive").Value = Job.IsActive
                        UpdateJobs.Parameters("Sequence").Value = Job.Sequence
                        UpdateJobs.ExecuteNonQuery()
                    End If
                End If
            Next
            AddTransaction.Commit()
        Catch ex As Exception
            AddTransaction.Rollback()
            ExceptionManager.ShowError(ex, "Error synchronizing budget jobs with QB Customers")
        Finally
            InsertJobs.Dispose()
            UpdateJobs.Dispose()
        End Try

    End Sub

    Private Sub SynchEmployees()

        ' GUID-shaped IDs mark employees that were created in the budget. Setting Provisional to 1
        ' happens only in this in-memory table, so the name match below can find them whatever the
        ' stored flag is. Nothing is written back.
        Dim EmployeeTable As DataTable = DBUtil.GetTable(Connection, "select * from Employees;")
        For Each row In EmployeeTable.Rows
            If StringUtil.IsGUIDString(DBUtil.GetRowValue(Of String)(row, "EmployeeId", "")) Then
                row("Provisional") = 1
            End If
        Next

        Dim AddedEmployees As New List(Of BudgetEmployee)
        Dim RenamedEmployees As New List(Of BudgetEmployee)
        Dim ChangedEmployeeIds As New Dictionary(Of String, String)

        Dim Query As New EmployeeQuery
        Query.Execute()
        ' Only active employees from the query response are considered. Inactive or missing
        ' employees are left in the table unchanged.
        For Each ActiveEmployeeElement As XmlElement In Query.Response.SelectNodes("QBXML/QBXMLMsgsRs/EmployeeQueryRs/EmployeeRet[IsActive='true']")
            Dim ListId As String = XMLUtil.NodeValue(ActiveEmployeeElement, "ListID", "")
            Dim DisplayName As String = XMLUtil.NodeValue(ActiveEmployeeElement, "Name", "")
            Dim TaxState As String = XMLUtil.NodeValue(ActiveEmployeeElement, "EmployeeAddress/State", "")

            ' Matching goes by ID first. Failing that, a provisional row with the same name is
            ' matched and given the real ID. With no match at all, the employee is queued for
            ' insertion.
            Dim BudgetEmployeeRow = DBUtil.GetRow(EmployeeTable, "EmployeeId='{0}'", ListId)
            If BudgetEmployeeRow Is Nothing Then
                ' Single quotes are doubled so a name such as O'Brien does not break the DataTable
                ' filter expression.
                BudgetEmployeeRow = DBUtil.GetRow(EmployeeTable, "Name='{0}' and Provisional=1", DisplayName.Replace("'", "''"))
                If BudgetEmployeeRow Is Nothing Then
                    Dim AddEmployee As New BudgetEmployee()
                    AddEmployee.id = ListId
                    AddEmployee.DisplayName = DisplayName
                    AddEmployee.TaxState = TaxState
                    AddedEmployees.Add(AddEmployee)
                Else
                    Dim OldId As String = DBUtil.GetRowValue(Of String)(BudgetEmployeeRow, "EmployeeId", "")
                    ' When two queried employees match the same provisional row by name, only the
                    ' first mapping is kept and the second is neither renamed nor added.
                    If Not ChangedEmployeeIds.ContainsKey(OldId) Then
                        ChangedEmployeeIds.Add(OldId, ListId)
                    End If
                End If
            Else
                If DisplayName <> DBUtil.GetRowValue(Of String)(BudgetEmployeeRow, "Name", "") Then
                    Dim RenameEmployee As New BudgetEmployee()
                    RenameEmployee.id = ListId
                    RenameEmployee.DisplayName = DisplayName
                    RenamedEmployees.Add(RenameEmployee)
                End If
            End If
        Next

        ' Entries and the employee row are re-keyed in the same transaction, so entries keep
        ' pointing at their employee. This has to happen before NormalizeData, which deletes
        ' entries whose EmployeeId is not in Employees.
        If ChangedEmployeeIds.Count > 0 Then
            Using UpdateTransaction = Connection.BeginTransaction
                Try
                    Using UpdateEntries As New SQLiteCommand("update Entries set EmployeeId=@NewId where EmployeeId=@OldId", Connection, UpdateTransaction)
                        Using UpdateEmployees As New SQLiteCommand("update Employees set EmployeeId=@NewId where EmployeeId=@OldId", Connection, UpdateTransaction)
                            UpdateEntries.Parameters.Add("NewId", DbType.String)
                            UpdateEntries.Parameters.Add("OldId", DbType.String)
                            UpdateEmployees.Parameters.Add("NewId", DbType.String)
                            UpdateEmployees.Parameters.Add("OldId", DbType.String)
                            For Each IdPair As KeyValuePair(Of String, String) In ChangedEmployeeIds
                                UpdateEntries.Parameters("OldId").Value = IdPair.Key
                                UpdateEntries.Parameters("NewId").Value = IdPair.Value
                                UpdateEntries.ExecuteNonQuery()
                                UpdateEmployees.Parameters("OldId").Value = IdPair.Key
                                UpdateEmployees.Parameters("NewId").Value = IdPair.Value
                                UpdateEmployees.ExecuteNonQuery()
                            Next
                        End Using
                    End Using
                    UpdateTransaction.Commit()
                Catch ex As Exception
                    ' On failure the rename of IDs is rolled back without a message, and the
                    ' provisional IDs stay as they were.
                    UpdateTransaction.Rollback()
                End Try
            End Using
        End If

        ' Update renamed employees
        If RenamedEmployees.Count > 0 Then
            Using RenameTransaction = Connection.BeginTransaction()
                ' Applies name changes only to employees matched by ID. Other columns, including
                ' State, are not refreshed from the query.
                Using RenameCommand As New SQLiteCommand("update Employees set Name=@Name where EmployeeId=@EmployeeId;", Connection, RenameTransaction)
                    RenameCommand.Parameters.Add("EmployeeId", DbType.String)
                    RenameCommand.Parameters.Add("Name", DbType.String)
                    RenameCommand.Prepare()
                    Try
                        For Each Employee In RenamedEmployees
                            RenameCommand.Parameters("EmployeeId").Value = Employee.id
                            RenameCommand.Parameters("Name").Value = Employee.DisplayName
                            RenameCommand.ExecuteNonQuery()
                        Next
                        RenameTransaction.Commit()
                    Catch ex As Exception
                        RenameTransaction.Rollback()
                    End Try
                End Using
            End Using
        End If

        ' Add new employees
        If AddedEmployees.Count > 0 Then
            Using AddTransaction = Connection.BeginTransaction()
                Dim AddEmployeeSql As New StringBuilder
                AddEmployeeSql.Append("insert into Employees (EmployeeId, SupervisorId, Name, Title, State, BasePay, Hourly, Provisional, PrimaryJob)")
                ' New employees start with zero base pay, empty supervisor, title and primary job,
                ' and Provisional 0. Their pay must be filled in before they contribute labor
                ' cost.
                AddEmployeeSql.Append(" values (@EmployeeId, '', @Name, '', @State, 0, 0, 0, '')")
                Using AddCommand As New SQLiteCommand(AddEmployeeSql.ToString, Connection, AddTransaction)
                    AddCommand.Parameters.Add("EmployeeId", DbType.String)
                    AddCommand.Parameters.Add("Name", DbType.String)
                    AddCommand.Parameters.Add("State", DbType.String)
                    AddCommand.Prepare()
                    Try
                        For Each Employee In AddedEmployees
                            AddCommand.Parameters("EmployeeId").Value = Employee.id
                            AddCommand.Parameters("Name").Value = Employee.DisplayName
                            AddCommand.Parameters("State").Value = Employee.TaxState
                            AddCommand.ExecuteNonQuery()
                        Next
                        AddTransaction.Commit()
                    Catch ex As Exception
                        AddTransaction.Rollback()
                    End Try
                End Using
            End Using
        End If

    End Sub

    Private Sub LoadTaxRates()
        ' Returning before the list is created keeps _TaxRates Nothing, so a later access after
        ' Load tries again.
        If Me.Connection Is Nothing Then Exit Sub
        _TaxRates = New List(Of TaxRate)
        For Each row In DBUtil.GetTable(Connection, "select * from TaxRates;").Rows
            Dim rate As New TaxRate
            rate.id = DBUtil.GetRowValue(Of String)(row, "TaxRateId", "")
            rate.AccountId = DBUtil.GetRowValue(Of String)(row, "AccountId", "")
            rate.Authority = DBUtil.GetRowValue(Of TaxAuthorityEnum)(row, "Authority", TaxAuthorityEnum.Federal)
            rate.Location = DBUtil.GetRowValue(Of String)(row, "Location", "")
            rate.MinWage = DBUtil.GetRowValue(Of Double)(row, "MinWage", 0)
            rate.MaxWage = DBUtil.GetRowValue(Of Double)(row, "MaxWage", 0)
            rate.Name = DBUtil.GetRowValue(Of String)(row, "Name", "")
            rate.Rate = DBUtil.GetRowValue(Of Double)(row, "Rate", 0)
            ' Goes through the property. _TaxRates is already assigned above, so the getter
            ' returns the new list instead of calling LoadTaxRates again.
            TaxRates.Add(rate)
        Next
    End Sub

    Private Sub LoadEmployees()
        ' Fills the cache behind the EmployeeTable property. It is only called from that getter.
        _EmployeeTable = DBUtil.GetTable(Connection, "select * from Employees;")
    End Sub

    ''' <summary>
    ''' Recomputes the base-period amount of every account and rebuilds BaseData from scratch. Each
    ''' amount is also pushed into the Quantity of that account's percent-change entries, so
    ''' escalations always start from the current base period. It does nothing when no "Model"
    ''' service is registered. The service is used late-bound, so its members are resolved at run
    ''' time.
    ''' </summary>
    Public Sub SynchBaseData()

        Dim ModelService = ServiceManager.GetService("Model")
        If ModelService Is Nothing Then Exit Sub
        ' Uses BaseStart and BaseEnd as stored, unlike DateKey, which shifts the budget dates.
        Dim BaseDateKey As New DateRange(Me.BaseStart, Me.BaseEnd)

        Dim DeleteTransaction = Connection.BeginTransaction
        Dim DeleteBaseData As New SQLiteCommand("delete from BaseData;", Connection, DeleteTransaction)
        Dim AddBaseData As New SQLiteCommand("insert into BaseData(DataKey, Value) values (@DataKey, @Value);", Connection, DeleteTransaction)
        AddBaseData.Parameters.Add("DataKey", DbType.String)
        AddBaseData.Parameters.Add("Value", DbType.Double)
        AddBaseData.Prepare()
        Dim UpdateEntry As New SQLiteCommand("update Entries set Quantity=@Amount where AccountId=@AccountId and Unit=5;", Connection, DeleteTransaction)
        UpdateEntry.Parameters.Add("Amount", DbType.Double)
        UpdateEntry.Parameters.Add("AccountId", DbType.String)
        UpdateEntry.Prepare()

        ' Make sure account totals are calculated for the period
        ModelService.CalculateAccountTotals(BaseDateKey)

        Try
            DeleteBaseData.ExecuteNonQuery()
            For Each Account As Account In ModelService.Accounts.Flatten
                ' Accounts with children get a base of 0. This matches CanEscalateAccount, which
                ' never lets a parent account be escalated.
                Dim BaseAmount As Decimal = 0

                ' Get normalized value of account over base period
                If Not Account.HasChildren Then
                    BaseAmount = Account.GetAmount(BaseDateKey)
                End If

                ' Set BaseData for the account
                AddBaseData.Parameters("DataKey").Value = Account.id
                AddBaseData.Parameters("Value").Value = BaseAmount
                AddBaseData.ExecuteNonQuery()

                ' Update any Escalation Entries for the account
                UpdateEntry.Parameters("AccountId").Value = Account.id
                UpdateEntry.Parameters("Amount").Value = BaseAmount
                UpdateEntry.ExecuteNonQuery()
            Next
            DeleteTransaction.Commit()
        Catch ex As Exception
            ' A failure rolls back the delete as well, so the previous BaseData and entry
            ' quantities stay in place, and nothing is reported.
            DeleteTransaction.Rollback()
        End Try

    End Sub

    ''' <summary>
    ''' Collects entry IDs from five independent checks and deletes them together in one
    ''' transaction. An entry caught by several checks is listed more than once, and the repeated
    ''' delete simply affects no rows.
    ''' </summary>
    Private Sub NormalizeData()

        Dim RemoveEntries As New List(Of String)

        ' Remove any entry not associated with an account
        Dim NullAccountEntries As DataTable = DBUtil.GetTable(Connection, "select EntryId from Entries where IfNull(AccountId,'') = '';")
        For Each row In NullAccountEntries.Rows
            RemoveEntries.Add(row("EntryId"))
        Next

        ' Remove any entries not associated with a corresponding account in the model
        Dim InvalidAccountEntries As DataTable = DBUtil.GetTable(Connection, "select EntryId from Entries where AccountId not in (select AccountId from Accounts);")
        For Each row In InvalidAccountEntries.Rows
            RemoveEntries.Add(row("EntryId"))
        Next

        ' Remove any entries not associated with a corresponding job in the model
        Dim InvalidJobEntries As DataTable = DBUtil.GetTable(Connection, "select EntryId from Entries where JobId <> '' and JobId not in (select JobId from Jobs);")
        For Each row In InvalidJobEntries.Rows
            RemoveEntries.Add(row("EntryId"))
        Next

        ' Remove any entries not associated with a corresponding employee in the model
        Dim InvalidEmployeeEntries As DataTable = DBUtil.GetTable(Connection, "select * from Entries where EmployeeId <> '' and EmployeeId not in (select EmployeeId from Employees);")
        For Each row In InvalidEmployeeEntries.Rows
            RemoveEntries.Add(row("EntryId"))
        Next

        ' Remove any entries with Unit=PercentChange (5) that are not associated with Accounts that can be escalated
        Dim CurrentAccount As Account = Nothing
        ' Ordered by AccountId so the model lookup below runs once for each account rather than
        ' once for each entry.
        Dim EscalationEntries As DataTable = DBUtil.GetTable(Connection, "select EntryId, AccountId from Entries where Unit=5 and IfNull(AccountId,'') <> '' order by AccountId;")
        For Each row In EscalationEntries.Rows
            Dim AccountId As String = DBUtil.GetRowValue(Of String)(row, "AccountId", "")
            Dim EntryId As String = DBUtil.GetRowValue(Of String)(row, "EntryId", "")
            If CurrentAccount Is Nothing OrElse CurrentAccount.id <> AccountId Then
                CurrentAccount = _Model.Accounts.Find(AccountId)
            End If
            ' An escalation entry whose account is missing from the model is removed even when the
            ' Accounts table still has that account.
            If CurrentAccount Is Nothing Then
                RemoveEntries.Add(EntryId)
            Else
                If Not CanEscalateAccount(CurrentAccount) Then
                    RemoveEntries.Add(EntryId)
                End If
            End If
        Next

        If RemoveEntries.Count > 0 Then
            Dim DeleteTransaction = Connection.BeginTransaction
            Try
                Using DeleteEntry As New SQLiteCommand("delete from Entries where EntryId=@EntryId;", Connection, DeleteTransaction)
                    DeleteEntry.Parameters.Add("EntryId", DbType.String)
                    DeleteEntry.Prepare()
                    For Each EntryId In RemoveEntries
                        DeleteEntry.Parameters("EntryId").Value = EntryId
                        DeleteEntry.ExecuteNonQuery()
                    Next
                End Using
                DeleteTransaction.Commit()
            Catch ex As Exception
                ' Unlike the other clean-ups in Load, a failure here is shown to the user after
                ' the rollback.
                DeleteTransaction.Rollback()
                ExceptionManager.ShowError(ex)
            End Try
        End If

    End Sub

    Private Function CanEscalateAccount(ByVal Account As Account) As Boolean
        ' Allows escalation only for a leaf account whose category passes the flag test. When the
        ' category fails, the function ends without a Return, and Visual Basic then returns False.
        If CanEscalateAccount(Account.ReportingCategory) Then
            If Account.HasChildren Then
                Return False
            Else
                Return True
            End If
        End If
    End Function

    Private Function CanEscalateAccount(ByVal Flag As ReportingCategoryFlags) As Boolean
        ' Any one of the PayrollTax, GroupBenefit, EmployeeBonus, Labor or Direct bits blocks
        ' escalation, each checked on its own, so a combined category is blocked if it contains
        ' any of them. A category with none of these bits, including 0, can be escalated.
        If (Flag And ReportingCategoryFlags.PayrollTax) = ReportingCategoryFlags.PayrollTax Then
            Return False
        ElseIf (Flag And ReportingCategoryFlags.GroupBenefit) = ReportingCategoryFlags.GroupBenefit Then
            Return False
        ElseIf (Flag And ReportingCategoryFlags.EmployeeBonus) = ReportingCategoryFlags.EmployeeBonus Then
            Return False
        ElseIf (Flag And ReportingCategoryFlags.Labor) = ReportingCategoryFlags.Labor Then
            Return False
        ElseIf (Flag And ReportingCategoryFlags.Direct) = ReportingCategoryFlags.Direct Then
            Return False
        End If
        Return True
    End Function

    Public Sub Save(ByVal Filename As String)
        ' Writes through the connection Load opened; the argument only replaces the Filename
        ' property. Settings are saved first, then assumptions, then tax rates, each with its own
        ' commit, so a later failure does not undo an earlier step.
        Me.Filename = Filename
        SaveSettings()
        SaveAssumptions()
        SaveTaxRates()
    End Sub
    Public Sub SaveSettings()
        Dim Transaction = Connection.BeginTransaction
        ' Insert-or-replace keyed by Name. Every value is bound as a string, so GetSetting relies
        ' on converting back from that form after the next load.
        Dim SaveCommand As New SQLiteCommand("insert or replace into Settings(Name,Value) values (@Name,@Value);", Connection, Transaction)
        SaveCommand.Parameters.Add("Name", DbType.String)
        SaveCommand.Parameters.Add("Value", DbType.String)
        SaveCommand.Prepare()
        Try
            For Each setting In _Settings
                SaveCommand.Parameters("Name").Value = setting.Key
                SaveCommand.Parameters("Value").Value = setting.Value
                SaveCommand.ExecuteNonQuery()
            Next
            Transaction.Commit()
        Catch ex As Exception
            Transaction.Rollback()
            ' The rollback undoes every setting written in this call before the exception reaches
            ' the caller.
            Throw
        End Try
    End Sub
    Public Sub SaveAssumptions()
        ' Runs without a transaction and overwrites the single Assumptions document.
        Dim sql As New SQLiteCommand("insert or replace into Documents(DocumentId,Text) values ('Assumptions',@Text);", Connection)
        sql.Parameters.AddWithValue("Text", Me.Assumptions)
        sql.ExecuteNonQuery()
    End Sub
    Public Sub SaveTaxRates()
        ' Skipped when the rates were never loaded, so the TaxRates table is untouched. Otherwise
        ' the table is cleared and refilled from the list in one transaction.
        If Me._TaxRates IsNot Nothing Then
            Dim Transaction = Connection.BeginTransaction
            Dim DeleteTaxes As New SQLiteCommand("delete from TaxRates;", Connection, Transaction)
            Dim AddTaxRate As New SQLiteCommand("insert into TaxRates(TaxRateId, AccountId, Authority, Location, Name, Rate, MaxWage, MinWage) values (@TaxRateId, @AccountId, @Authority, @Location, @Name, @Rate, @MaxWage, @MinWage);", Connection, Transaction)
            AddTaxRate.Parameters.Add("TaxRateId", DbType.String)
            AddTaxRate.Parameters.Add("AccountId", DbType.String)
            AddTaxRate.Parameters.Add("Authority", DbType.Int32)
            AddTaxRate.Parameters.Add("Location", DbType.String)
            AddTaxRate.Parameters.Add("Name", DbType.String)
            AddTaxRate.Parameters.Add("Rate", DbType.Decimal)
            AddTaxRate.Parameters.Add("MaxWage", DbType.Decimal)
            AddTaxRate.Parameters.Add("MinWage", DbType.Decimal)
            AddTaxRate.Prepare()
            Try
                Dim removeTaxRates As New List(Of TaxRate)
                DeleteTaxes.ExecuteNonQuery()
                For Each rate As TaxRate In _TaxRates
                    ' Rates without an account are neither written nor applied, since
                    ' ApplyPayrollTaxes also skips them. They are dropped from the list only after
                    ' the commit.
                    If String.IsNullOrEmpty(rate.AccountId) Then
                        removeTaxRates.Add(rate)
                    Else
                        AddTaxRate.Parameters("TaxRateId").Value = rate.id
                        AddTaxRate.Parameters("AccountId").Value = rate.AccountId
                        AddTaxRate.Parameters("Authority").Value = rate.Authority
                        AddTaxRate.Parameters("Location").Value = rate.Location
                        AddTaxRate.Parameters("Name").Value = rate.Name
                        ' Rate is stored to four places and wage limits to whole units. For
                        ' example, 0.012345 is saved as 0.0123, and a MaxWage of 142800.4 is saved
                        ' as 142800.
                        AddTaxRate.Parameters("Rate").Value = Math.Round(rate.Rate, 4)
                        AddTaxRate.Parameters("MaxWage").Value = Math.Round(rate.MaxWage, 0)
                        AddTaxRate.Parameters("MinWage").Value = Math.Round(rate.MinWage, 0)
                        AddTaxRate.ExecuteNonQuery()
                    End If
                Next
                Transaction.Commit()
                ' Removing from the list only after Commit means a rollback leaves the list still
                ' matching the restored table.
                For Each remove In removeTaxRates
                    _TaxRates.Remove(remove)
                Next
            Catch ex As Exception
                Transaction.Rollback()
                Throw
            End Try
        End If
    End Sub
    Public Sub DeleteJob(ByVal Job As Job)
        ' Deletes the job, all of its sub-jobs and their entries in one transaction, then removes
        ' the job from its parent's list or from the model's top-level list. Any failure rolls
        ' back the database changes and is passed on to the caller.
        Dim Transaction = Connection.BeginTransaction
        Dim DeleteJobsSql = New SQLiteCommand("delete from Jobs where JobId=@JobId;", Connection, Transaction)
        DeleteJobsSql.Parameters.Add("JobId", DbType.String)
        Dim RemoveJobEntries = New SQLiteCommand("delete from Entries where JobId=@JobId;", Connection, Transaction)
        RemoveJobEntries.Parameters.Add("JobId", DbType.String)
        Try
            ' The entry command comes before the job command, so each job's entries are removed
            ' before its own row.
            DeleteJobRecusive(Job, RemoveJobEntries, DeleteJobsSql)
            If Job.ParentJob Is Nothing Then
                _Model.Jobs.Remove(Job)
            Else
                Job.ParentJob.Jobs.Remove(Job)
            End If
            Transaction.Commit()
        Catch ex As Exception
            Transaction.Rollback()
            Throw
        End Try
    End Sub
    Private Sub DeleteJobRecusive(ByVal Job As Job, ByVal ParamArray Commands As SQLiteCommand())
        ' Recurses depth-first, so the deepest sub-jobs are deleted before their parents. Each
        ' command gets the current job's ID in its JobId parameter, which every command passed in
        ' must therefore have.
        For Each subjob In Job.Jobs
            DeleteJobRecusive(subjob, Commands)
        Next
        For Each Command As SQLiteCommand In Commands
            Command.Parameters("JobId").Value = Job.id
            Command.ExecuteNonQuery()
        Next
    End Sub

    Private Function CheckSchema() As Boolean

        ' The next script number is one past the stored SchemaVersion. A null value counts as 0,
        ' so a new file starts with script 001.
        Dim seq = (CALTATEC.OBTELIN.DBUtil.GetScalar(Me.Connection, "select ifNull(Value,0) from Settings where Name='SchemaVersion'")) + 1
        Dim SqlScript As String = GetSchemaScript(seq)

        ' Applies one script per pass, each in its own transaction together with the version bump,
        ' and stops at the first missing script. For example, a stored version of 4 runs scripts
        ' 005, 006 and so on until no resource is found.
        Do While SqlScript <> ""

            Dim UpdateTransaction = Me.Connection.BeginTransaction
            Dim UpdateSchemaSql As New SQLiteCommand(SqlScript, Me.Connection, UpdateTransaction)
            Dim UpdateVersionSql As New SQLiteCommand("insert or replace into Settings(Name,Value) values ('SchemaVersion',@Value);", Me.Connection, UpdateTransaction)
            UpdateVersionSql.Parameters.AddWithValue("Value", seq)

            SqlScript = ""
            Try
                UpdateSchemaSql.ExecuteNonQuery()
                UpdateVersionSql.ExecuteNonQuery()
                UpdateTransaction.Commit()
                seq = seq + 1
                SqlScript = GetSchemaScript(seq)
            Catch ex As Exception
                UpdateTransaction.Rollback()
                ExceptionManager.ShowError(ex, "Error upgrading the budget database schema")
                ' Scripts committed before the failure stay applied and SchemaVersion records the
                ' last one, so the next Load resumes from the failed script.
                Return False
            End Try

        Loop

        Return True
    End Function

    Private Function GetSchemaScript(ByVal seq As Integer) As String
        ' Numbers are padded to three digits: 7 becomes 007, and the resource name is the class's
        ' namespace plus BudgetDataUpdate_007.sql. A number of 1000 or more is used unpadded.
        Dim ScriptStub As String = seq.ToString.PadLeft(3, "0")
        Dim Resource As String = Me.GetType.Namespace & ".BudgetDataUpdate_" & ScriptStub & ".sql"
        Dim ScriptStream As IO.Stream = Me.GetType.Assembly.GetManifestResourceStream(Resource)
        Dim SqlScript As String = ""
        ' A missing resource gives an empty string, which is what ends the upgrade loop in
        ' CheckSchema.
        If ScriptStream IsNot Nothing Then
            Using Reader As New IO.StreamReader(ScriptStream)
                SqlScript = Reader.ReadToEnd
            End Using
        End If
        Return SqlScript
    End Function

    Public Function CalculateAll(Optional ByVal ds As DataSet = Nothing) As Boolean

        ' Calculate rates
        Dim CalculationTable As DataTable = CalcRates(ds)

        ' Calculate job amounts
        CalcJobAmounts(CalculationTable)

        ' Always returns True; errors surface as exceptions from the steps above.
        Return True
    End Function

    Public Function CalcRates(Optional ByVal ds As DataSet = Nothing) As DataTable

        ' clear current rates
        Cache.ClearDateRange(Me.DateKey)

        ' Adjust escalations
        EnsureAccountEscalations(_Model.Accounts)

        ' Load employees
        Dim EmployeeTable As DataTable = DBUtil.GetTable(Connection, "select * from Employees;")
        ' These result columns exist only in memory and are filled by UpdateEmployeeEntries. The
        ' Entries table gets an Amount column for the same purpose.
        EmployeeTable.Columns.Add("HourlyRate", GetType(Decimal))
        EmployeeTable.Columns.Add("Excluded", GetType(Boolean))
        EmployeeTable.Columns.Add("TotalPay", GetType(Decimal))

        ' Load entries
        Dim EntryTable As DataTable = DBUtil.GetTable(Connection, "select * from Entries;")
        EntryTable.Columns.Add("Amount", GetType(Decimal))

        ' Exclude entries based on model
        ExcludeJobEntries(EntryTable)

        ' Update employee pay totals and entries for applicable taxes
        UpdateEmployeeEntries(EmployeeTable, EntryTable)

        ' Update individual entry amounts and account totals
        UpdateEntryAmounts(EntryTable)

        ' Calculate (escalate) cost pool rates
        _Model.CostPools.Sort()
        For Each CostPool As CostPool In _Model.CostPools
            ' Only indirect pools get a rate. It is the pool total divided by the base total over
            ' DateKey, or 0 when the base is 0. For example, a pool of 150000 over a base of
            ' 1000000 gives 0.15.
            If CostPool.PoolClass = PoolClassEnum.Indirect Then
                Dim PoolTotal As Double = CostPool.PoolComponents.GetTotal(DateKey, RateTypeEnum.Actual)
                Dim BaseTotal As Double = CostPool.BaseComponents.GetTotal(DateKey, RateTypeEnum.Actual)
                Dim PoolRate As Double = 0
                If BaseTotal <> 0 Then
                    PoolRate = PoolTotal / BaseTotal
                End If
                Cache.Rate(DateKey, CostPool.id) = PoolRate
            End If
        Next

        ' The same table objects are added to the DataSet and the entry table is also returned, so
        ' the caller's DataSet reflects any later changes CalcJobAmounts or others make to those
        ' rows.
        If ds IsNot Nothing Then
            EntryTable.TableName = "Entries"
            ds.Tables.Add(EntryTable)
            EmployeeTable.TableName = "Employees"
            ds.Tables.Add(EmployeeTable)
        End If

        Return EntryTable

    End Function

    Public Sub CalcJobAmounts(ByVal CalcTable As DataTable)
        Dim LastAccountId As String = ""
        Dim LastJobId As String = ""
        Dim Amount As Decimal = 0
        ' Only entries with both an account and a job are used, so escalation and payroll tax rows
        ' with an empty JobId never reach job amounts. Sorting by AccountId and then JobId makes
        ' each pair's rows consecutive, and the total is written when the pair changes, plus once
        ' after the loop. For example, rows (A,J1,100), (A,J1,50), (A,J2,20) give 150 for J1/A and
        ' 20 for J2/A.
        Dim Rows() As DataRow = CalcTable.Select("AccountId <> '' and JobId <> ''", "AccountId,JobId")
        For Each Row As DataRow In Rows
            If LastAccountId <> Row.Item("AccountId") OrElse LastJobId <> Row.Item("JobId") Then
                If LastAccountId <> "" AndAlso LastJobId <> "" Then
                    Cache.JobAccountAmount(DateKey, LastJobId, LastAccountId) = Amount
                End If
                LastAccountId = Row.Item("AccountId")
                LastJobId = Row.Item("JobId")
                Amount = 0
            End If
            ' Excluded entries carry an Amount of 0 from UpdateEntryAmounts, and a missing Amount
            ' reads as 0, so neither adds to a job's total.
            Amount += GetRowValue(Of Decimal)(Row, "Amount", Decimal.Zero)
        Next
        If LastAccountId <> "" AndAlso LastJobId <> "" Then
            Cache.JobAccountAmount(DateKey, LastJobId, LastAccountId) = Amount
            Amount = 0
        End If
    End Sub

    Private Sub EnsureAccountEscalations(ByVal Accounts As AccountList)
        ' Recurses down to leaf accounts and acts only on those budgeted by escalation. An account
        ' that may not be escalated loses its percent-change entries, and its method is reset on
        ' the model account.
        For Each Account As Account In Accounts
            If Account.Accounts.Count > 0 Then
                EnsureAccountEscalations(Account.Accounts)
            ElseIf Account.BudgetingMethod = BudgetingMethodEnum.Escalation Then
                If CanEscalateAccount(Account) Then
                    EnsureEscalation(Account.id)
                Else
                    ClearEscalation(Account.id)
                    Account.BudgetingMethod = BudgetingMethodEnum.None
                End If
            End If
        Next
    End Sub

    Private Sub ExcludeJobEntries(ByVal EntryTable As DataTable)
        For Each Job In Model.Jobs.Flatten
            If Job.Excluded Then
                ' Each excluded job marks only the entries whose JobId equals its own ID.
                Dim EntryRows() As DataRow = EntryTable.Select(String.Format("JobId='{0}'", Job.id))
                For Each EntryRow In EntryRows
                    EntryRow.Item("Excluded") = 1
                Next
            End If
        Next
    End Sub

    ''' <summary>
    ''' For each employee this works out the hourly rate, the pay from labor entries, the bonus and
    ''' the payroll-tax base. An employee with no positive-hour labor entry in a non-fringe pool, or
    ''' whose primary job appears in none of their entries, is excluded along with all their
    ''' entries. Everyone else gets computed payroll tax rows appended to the entry table.
    ''' </summary>
    Private Sub UpdateEmployeeEntries(ByVal EmployeeTable As DataTable, ByVal EntryTable As DataTable)

        Dim DirectLaborAccountIds As New List(Of String)
        For Each Account In _Model.Accounts.FindAllFlag(ReportingCategoryFlags.Labor)
            If Account.Pool IsNot Nothing AndAlso Account.Pool.PoolType <> PoolTypeEnum.Fringe Then
                DirectLaborAccountIds.Add(Account.id)
            End If
        Next

        ' Update each employee, calculating their pay and adjusting totals for given tax rates
        For Each Employeerow As DataRow In EmployeeTable.Rows
            Dim EmployeeId As String = GetRowValue(Of String)(Employeerow, "EmployeeId", "")
            Dim BasePay As Decimal = GetRowValue(Of Decimal)(Employeerow, "BasePay", Decimal.Zero)
            Dim HourlyRate As Decimal = Decimal.Zero
            Dim ActualPay As Decimal = Decimal.Zero
            Dim PrimaryJob As String = GetRowValue(Of String)(Employeerow, "PrimaryJob", "")
            ' With no primary job the check is already satisfied, so only an employee who has a
            ' primary job can be excluded for its absence.
            Dim TargetJobFound As Boolean = String.IsNullOrEmpty(PrimaryJob)

            HourlyRate = GetEffectiveHourlyRate(EmployeeId, BasePay, GetRowValue(Of Integer)(Employeerow, "Hourly", 0))

            Dim PayrollTaxRows As New List(Of DataRow)
            Dim EmployeeBonusRows As New List(Of DataRow)
            Dim MoveToElc As Boolean = True

            ' Calculate pay from direct labor accounts, then figure out employee bonus % and magnitude
            Dim EmployeeRows() As DataRow = GetEmployeeEntries(EntryTable, EmployeeId)
            For Each EntryRow As DataRow In EmployeeRows
                ' Excluded entries and entries whose account is not in the model add nothing to
                ' pay and do not count toward finding the primary job.
                If Not GetRowValue(Of Boolean)(EntryRow, "Excluded", False) Then
                    Dim Account As Account = _Model.Accounts.Find(GetRowValue(Of String)(EntryRow, "AccountId", ""))
                    If Account IsNot Nothing Then
                        If (Account.ReportingCategory And ReportingCategoryFlags.Labor) = ReportingCategoryFlags.Labor Then
                            Dim LaborUnits As Decimal = GetRowValue(Of Decimal)(EntryRow, "Quantity", Decimal.Zero)
                            ' Labor pay is hours times the hourly rate, so 80 hours at 25 gives
                            ' 2000. The amount is written to the row, and UpdateEntryAmounts keeps
                            ' it for labor entries that have an employee.
                            Dim EntryPay As Decimal = HourlyRate * LaborUnits
                            EntryRow.Item("Amount") = EntryPay
                            ActualPay += EntryPay
                            ' A single labor entry with positive hours in an account whose pool is
                            ' not fringe is enough to keep the employee in the calculation.
                            If LaborUnits > 0 AndAlso Account.Pool IsNot Nothing AndAlso Account.Pool.PoolType <> PoolTypeEnum.Fringe Then
                                MoveToElc = False
                            End If
                        ElseIf (Account.ReportingCategory And ReportingCategoryFlags.EmployeeBonus) = ReportingCategoryFlags.EmployeeBonus Then
                            EmployeeBonusRows.Add(EntryRow)
                        ElseIf GetRowValue(Of BudgetUnitEnum)(EntryRow, "Unit", BudgetUnitEnum.Dollars) = BudgetUnitEnum.PercentOfPay Then
                            ' assume it's a PayrollTax
                            PayrollTaxRows.Add(EntryRow)
                        End If
                        ' Any included entry with a known account can satisfy the primary job,
                        ' whether or not it is a labor entry.
                        If Not String.IsNullOrEmpty(PrimaryJob) AndAlso PrimaryJob = GetRowValue(Of String)(EntryRow, "JobId", "") Then
                            TargetJobFound = True
                        End If
                    End If
                End If
            Next
            If Not TargetJobFound Then MoveToElc = True

            Employeerow.Item("TotalPay") = ActualPay
            Employeerow.Item("HourlyRate") = HourlyRate

            ' Set the quantity of percent-of-pay bonus entries to the actual pay and total the employee bonus
            Dim BonusAmount As Decimal = 0
            ' A percent-of-pay bonus takes actual pay as its quantity; any other bonus uses
            ' quantity times rate. For example, pay of 50000 with a 0.05 percent-of-pay entry plus
            ' a 1 × 1000 entry gives a bonus of 3500.
            For Each BonusEntry As DataRow In EmployeeBonusRows
                If GetRowValue(Of BudgetUnitEnum)(BonusEntry, "Unit", BudgetUnitEnum.Dollars) = BudgetUnitEnum.PercentOfPay Then
                    BonusEntry.Item("Quantity") = ActualPay
                    BonusAmount += ActualPay * GetRowValue(Of Decimal)(BonusEntry, "Rate", Decimal.Zero)
                Else
                    BonusAmount += GetRowValue(Of Decimal)(BonusEntry, "Quantity", Decimal.Zero) * GetRowValue(Of Decimal)(BonusEntry, "Rate", Decimal.Zero)
                End If
            Next

            ' Set full actual pay as the quantity of all payroll tax entries
            For Each PayrollTaxRow As DataRow In PayrollTaxRows
                ' Payroll tax rows take pay plus bonus as their quantity, 53500 in the example
                ' above, and UpdateEntryAmounts multiplies that by each row's rate.
                PayrollTaxRow("Quantity") = ActualPay + BonusAmount
            Next

            If MoveToElc Then
                ' Marking every entry of the employee as excluded makes UpdateEntryAmounts count
                ' them as 0, and no payroll taxes are generated for the employee.
                Employeerow.Item("Excluded") = True
                For Each EntryRow As DataRow In EmployeeRows
                    EntryRow("Excluded") = 1
                Next
            Else
                ApplyPayrollTaxes(EmployeeId, GetRowValue(Of String)(Employeerow, "State", ""), ActualPay + BonusAmount, EntryTable)
            End If
        Next
    End Sub

    Private Sub ApplyPayrollTaxes(ByVal EmployeeId As String, ByVal StateWorked As String, ByVal TotalPay As Decimal, ByVal EntryTable As DataTable)
        ' A tax applies when it has an account and a nonzero rate, and is either federal or a
        ' state tax whose Location equals the employee's State. An employee with an empty State
        ' gets only federal taxes, plus any state tax with an empty Location.
        Dim ApplicableTaxes = TaxRates.FindAll(Function(x) Not String.IsNullOrEmpty(x.AccountId) AndAlso x.Rate <> 0 AndAlso ((x.Authority = TaxAuthorityEnum.Federal) OrElse (x.Authority = TaxAuthorityEnum.State AndAlso x.Location = StateWorked)))
        For Each TaxRate In ApplicableTaxes
            Dim TaxableWage As Decimal = 0
            ' Pay is capped at MaxWage when MaxWage is positive and below pay, then MinWage is
            ' subtracted. For example, pay of 200000 with MaxWage 160000 taxes 160000, pay of
            ' 30000 with MaxWage 7000 taxes 7000, and a MaxWage of 0 means no cap. A result of
            ' zero or less adds no row.
            If TaxRate.MaxWage > 0 AndAlso TaxRate.MaxWage < TotalPay Then
                TaxableWage = TaxRate.MaxWage
            Else
                TaxableWage = TotalPay
            End If
            TaxableWage -= TaxRate.MinWage
            If TaxableWage > Decimal.Zero Then
                ' The values are positional, so they rely on the Entries columns being EntryId,
                ' AccountId, JobId, EmployeeId, Excluded, Unit, Quantity, Rate and Description,
                ' followed by the Amount column CalcRates appends. The new rows exist only in the
                ' in-memory table and are never saved to the database.
                EntryTable.Rows.Add(StringUtil.NewId, TaxRate.AccountId, "", EmployeeId, 0, 0, TaxableWage, TaxRate.Rate, TaxRate.FullName, TaxableWage * TaxRate.Rate)
            End If
        Next
    End Sub

    Private Function GetEmployeeEntries(ByVal EntryTable As DataTable, ByVal EmployeeId As String) As DataRow()
        ' Returns every entry of the employee, including excluded ones and rows added earlier in
        ' the same run.
        Return EntryTable.Select(String.Format("EmployeeId='{0}'", EmployeeId))
    End Function

    Private Function GetEmployeeRow(ByVal EmployeeId As String) As DataRow
        ' Returns a row only when exactly one employee has the ID. It searches the cached
        ' EmployeeTable property, not the table CalcRates builds.
        If EmployeeId Is Nothing OrElse EmployeeId Is DBNull.Value Then
            Return Nothing
        Else
            Dim Rows() As DataRow = EmployeeTable.Select(String.Format("EmployeeId='{0}'", EmployeeId))
            If Rows.Length = 1 Then
                Return Rows(0)
            Else
                Return Nothing
            End If
        End If
    End Function

    Private Sub UpdateEntryAmounts(ByVal EntryTable As DataTable)
        Dim AccountTotal As Decimal = 0
        Dim EntryAmount As Decimal = 0
        Dim LastAccountId As String = ""
        Dim CurrentAccount As Account = Nothing
        ' Rows are sorted by AccountId so each account's entries are consecutive. The running
        ' total is written to the cache under DateKey and the account ID whenever the account
        ' changes, and once more after the loop. Entries whose account is not in the model get no
        ' amount and no cached total.
        For Each EntryRow As DataRow In EntryTable.Select("", "AccountId")
            If EntryRow.Item("AccountId") <> LastAccountId Then
                If CurrentAccount IsNot Nothing Then
                    Cache(DateKey, CurrentAccount.id) = AccountTotal
                End If
                AccountTotal = 0
                EntryAmount = 0
                LastAccountId = EntryRow.Item("AccountId")
                CurrentAccount = Me.Model.Accounts.Find(LastAccountId)
            End If
            If CurrentAccount IsNot Nothing Then
                ' Excluded entries are forced to 0, which also overrides any labor pay
                ' UpdateEmployeeEntries wrote to them.
                If GetRowValue(Of Boolean)(EntryRow, "Excluded", False) Then
                    EntryAmount = Decimal.Zero
                    EntryRow.Item("Amount") = Decimal.Zero
                ElseIf GetRowValue(Of Integer)(EntryRow, "Unit", 0) = BudgetUnitEnum.PercentChange Then
                    ' A percent-change entry yields its quantity grown by the rate. For example,
                    ' Quantity 10000 and Rate 0.03 give 10300. For an escalation entry the
                    ' quantity is the base-period amount, so this is the escalated base.
                    EntryAmount = GetRowValue(Of Decimal)(EntryRow, "Quantity", Decimal.Zero) * (1 + GetRowValue(Of Decimal)(EntryRow, "Rate", Decimal.Zero))
                    EntryRow.Item("Amount") = EntryAmount
                ElseIf Not String.IsNullOrEmpty(GetRowValue(Of String)(EntryRow, "EmployeeId", "")) AndAlso ((CurrentAccount.ReportingCategory And ReportingCategoryFlags.Labor) <> 0) Then
                    ' budgeted labor amount was already calculated from the employee's hourly rate
                    EntryAmount = GetRowValue(Of Decimal)(EntryRow, "Amount", Decimal.Zero)
                Else
                    ' Covers dollar entries, payroll tax rows and bonus rows alike. For example,
                    ' Quantity 12 and Rate 150 give 1800.
                    EntryAmount = GetRowValue(Of Decimal)(EntryRow, "Quantity", Decimal.Zero) * GetRowValue(Of Decimal)(EntryRow, "Rate", Decimal.Zero)
                    EntryRow.Item("Amount") = EntryAmount
                End If
                AccountTotal += EntryAmount
            End If
        Next
        If CurrentAccount IsNot Nothing Then
            Cache(DateKey, CurrentAccount.id) = AccountTotal
        End If
    End Sub

    ''' <summary>
    ''' Holds a command that is prepared on the first call and reused with a new parameter value
    ''' each time, instead of being rebuilt per employee.
    ''' </summary>
    Private _EmployeeBudgetedHoursCommand As SQLiteCommand
    Public Function GetEmployeeBudgetedHours(ByVal EmployeeId As String) As Decimal
        If _EmployeeBudgetedHoursCommand Is Nothing Then
            ' Sums the quantity of the employee's entries in accounts whose ReportingCategory has
            ' bit 128 set. With no matching rows the sum is NULL, which is returned as 0.
            _EmployeeBudgetedHoursCommand = New SQLiteCommand("select sum(t.quantity) from Entries t inner join Accounts a on t.AccountId = a.AccountId where t.EmployeeId = @EmployeeId and (a.ReportingCategory & 128) = 128", Connection)
            _EmployeeBudgetedHoursCommand.Parameters.Add("EmployeeId", DbType.String)
            _EmployeeBudgetedHoursCommand.Prepare()
        End If
        _EmployeeBudgetedHoursCommand.Parameters("EmployeeId").Value = EmployeeId
        Dim Result As Object = _EmployeeBudgetedHoursCommand.ExecuteScalar
        If Result Is Nothing OrElse Result Is DBNull.Value Then
            Return Decimal.Zero
        Else
            Return CDec(Result)
        End If
    End Function

    Public Function GetEffectiveHourlyRate(ByVal EmployeeId As String, ByVal BasePay As Decimal, ByVal Hourly As Integer) As Decimal
        ' The Hourly column picks the method. For 0, BasePay is annual and is divided by
        ' AnnualHours. For 1, BasePay is already hourly. For 2, BasePay is spread over the
        ' employee's budgeted hours, so 60000 over 1500 hours gives 40, and zero budgeted hours
        ' give 0. Any other value falls out of the Select without a Return, which yields 0.
        Select Case Hourly
            Case 0
                Return BasePay / Me.AnnualHours
            Case 1
                Return BasePay
            Case 2
                Dim budgetedHours = Me.GetEmployeeBudgetedHours(EmployeeId)
                If budgetedHours > Decimal.Zero Then
                    Return BasePay / budgetedHours
                Else
                    Return Decimal.Zero
                End If
        End Select
    End Function

#Region "IDisposable Support"
    Private disposedValue As Boolean ' To detect redundant calls

    ' IDisposable
    Protected Overridable Sub Dispose(disposing As Boolean)
        ' Closes and releases the connection only on the first explicit Dispose. After that
        ' Connection is Nothing, so any further query fails.
        If Not Me.disposedValue Then
            If disposing Then
                If _Connection IsNot Nothing Then
                    _Connection.Close()
                    _Connection = Nothing
                End If
            End If
        End If
        Me.disposedValue = True
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
        Dispose(True)
        ' No finalizer is declared, so this call only follows the standard dispose pattern.
        GC.SuppressFinalize(Me)
    End Sub
#End Region


End Class
