' Builds a new budget SQLite database from a cost model. It picks a file name, creates the file
' from an embedded schema script and applies numbered upgrade scripts. It then fills it with
' settings, the account and job trees, active employees, base-period pay and hours, the serialized
' cost model and per-account base totals. Build runs the steps in a fixed order over the shared
' Connection field, and each step uses its own transaction. Later steps depend on state left by
' earlier ones: EmpNameMap, filled by LoadEmployees, turns report names into employee ids in
' LoadEmployeePay, and AdjustWorkingHours reworks the Entries rows that LoadEmployeePay wrote.
' When Build ends with a False result, the file it made is deleted.
Imports System.Data.SQLite
Imports System.IO
Imports System.Reflection
Imports System.Text

Public Class BudgetLoader

    ''' <summary>
    ''' Opened by Build on the budget file and used by every load step. It is closed in Build's
    ''' Finally. CreateBudgetDatabase opens its own local connection instead of this one.
    ''' </summary>
    Private Connection As SQLiteConnection
    ''' <summary>
    ''' Maps employee Name text to its ListID. LoadEmployees rebuilds it and LoadEmployeePay reads
    ''' it. Report rows whose employee name is not a key here get no Entries rows. A duplicate name
    ''' makes Add throw, which rolls back the employee insert and leaves the map partly filled.
    ''' </summary>
    Private EmpNameMap As Dictionary(Of String, String)

#Region " Properties "

    ''' <summary>
    ''' Must be set before Build. EnsureUniqueFilename reads Model.Company.Filename, and the
    ''' account, job and total steps all walk this model.
    ''' </summary>
    Public Property Model As CostModel
    ''' <summary>
    ''' Used in the generated file name and stored as the BudgetYear setting.
    ''' </summary>
    Public Property BudgetYear As Integer
    Public Property Name As String
    Public Property Description As String
    ''' <summary>
    ''' Its working days times 8 give the budget hours used to annualize pay and to cap or top up
    ''' employee hours.
    ''' </summary>
    Public Property BudgetPeriod As DateRange
    ''' <summary>
    ''' Date range passed to the labor reports and used for account totals. If it spans today, only
    ''' the part up to today counts as worked time.
    ''' </summary>
    Public Property BasePeriod As DateRange
    ''' <summary>
    ''' When empty or naming an existing file, it is replaced by a generated free name. After Build
    ''' it holds the path that was actually used.
    ''' </summary>
    Public Property Filename As String

#End Region

#Region " Public Interface "

    ''' <summary>
    ''' Each step runs only while Good is still True, so the first step returning False stops the
    ''' ones after it. Steps from InitSettings on run inside the Try, where a thrown exception is
    ''' shown to the user and turns the result to False.
    ''' </summary>
    Public Function Build() As Boolean

        Dim Good As Boolean = True

        If Good Then
            Good = EnsureUniqueFilename()
        End If

        If Good Then
            Good = CreateBudgetDatabase()
        End If

        If Good Then
            ' Opened only after CreateBudgetDatabase has built the schema and closed its own
            ' connection on the same file.
            Connection = DBUtil.OpenConnection(Filename, False)
            Try
                If Good Then
                    Good = InitSettings()
                End If

                If Good Then
                    Good = LoadAccounts()
                End If

                '' load jobs
                If Good Then
                    Good = LoadJobs()
                End If

                'load employees,
                If Good Then
                    Good = LoadEmployees()
                End If

                '' base-period pay and hours; a failure is shown and the budget goes on without them
                If Good AndAlso LoadEmployeePay() Then
                    ' Runs only when pay entries were stored, since it reworks those Entries rows.
                    ' Its own result is not checked.
                    AdjustWorkingHours()
                End If

                '' save the cost model

                If Good Then
                    ' The model is stored after LoadJobs because LoadJob rewrites each job's
                    ' BillingMethod in the model before it is serialized.
                    Good = StoreCostModel()
                End If

                '' populate base data

                If Good Then
                    ' On failure it shows its own message and returns False.
                    Good = LoadBaseData()
                End If

                Good = True

            Catch ex As Exception
                ExceptionManager.ShowError(ex)
                Good = False
            Finally
                ' Closing here releases the file before the deletion below can try to remove it.
                If Connection IsNot Nothing Then
                    Connection.Close()
                End If
            End Try
        End If

        If Good = False Then
            ' A failed build removes the file so no half-filled budget remains. Errors while
            ' deleting are swallowed, so the False result is still returned.
            If File.Exists(Filename) Then
                Try
                    File.Delete(Filename)
                Catch ex As Exception

                End Try
            End If
        End If

        Return Good
    End Function

#End Region

#Region " Utility Methods "

    ''' <summary>
    ''' Keeps a caller-supplied Filename only when it is non-empty and no file by that name exists.
    ''' Otherwise it builds a name in the company file's folder. It always returns True.
    ''' </summary>
    Private Function EnsureUniqueFilename() As Boolean

        If String.IsNullOrEmpty(Filename) OrElse File.Exists(Filename) Then

            '' create a unique filename for the new budget database
            Dim CompanyFilename As String = Me.Model.Company.Filename
            Dim DirectoryName As String = Path.GetDirectoryName(CompanyFilename)
            ' The suffix is appended to the whole company file name, extension included. For
            ' example, Co.dat with year 2024 becomes Co.dat.OBTELINBudget_2024.db.
            Dim BaseFilename As String = Path.GetFileName(CompanyFilename) & ".OBTELINBudget_" & Me.BudgetYear
            Dim Extension As String = ".db"
            Dim Index As Integer = 0

            Dim TestFilename As String = Path.Combine(DirectoryName, BaseFilename & Extension)
            While File.Exists(TestFilename)
                Index = Index + 1
                ' For a company file C and budget year Y, this tries C.OBTELINBudget_Y.db first,
                ' then C.OBTELINBudget_Y_1.db, _2 and so on until a name is free.
                TestFilename = Path.Combine(DirectoryName, BaseFilename & "_" & Index & Extension)
            End While

            Filename = TestFilename

        End If

        Return True

    End Function

    ''' <summary>
    ''' Creates the file, runs the base script in one transaction and, after committing, lets
    ''' CheckSchema apply any numbered upgrade scripts. CheckSchema's result is not checked here. It
    ''' returns False only when the script is empty or the file cannot be created.
    ''' </summary>
    Private Function CreateBudgetDatabase() As Boolean

        '' get the base schema script
        Dim BaseSchemaScript As String = GetBaseSchemaScript()
        ' GetBaseSchemaScript throws rather than returning empty when the resource is missing, so
        ' this check only catches an empty script.
        If String.IsNullOrEmpty(BaseSchemaScript) Then
            Return False
        End If

        '' create the database and populate the schema
        If Not DBUtil.CreateDataFile(Filename) Then
            Return False
        End If

        ' A local connection that shadows the Connection field. It is closed in the Finally below
        ' before Build opens the field's connection.
        Using Connection As SQLiteConnection = DBUtil.OpenConnection(Filename, False)
            Using Transaction As SQLiteTransaction = Connection.BeginTransaction

                Try

                    DBUtil.ExecTransacted(Connection, Transaction, BaseSchemaScript)

                    Transaction.Commit()

                    ' Runs after the commit, so the base tables exist even if an upgrade script
                    ' later fails.
                    CheckSchema(Connection)

                    Return True

                Catch ex As Exception
                    Transaction.Rollback()
                    Throw ex
                Finally
                    Connection.Close()
                End Try

            End Using
        End Using

    End Function

    ''' <summary>
    ''' Writes the budget's identity, periods and defaults as Name/Value text rows in one
    ''' transaction. Any failure rolls back and is rethrown with context for Build to catch.
    ''' </summary>
    Private Function InitSettings() As Boolean

        Using Transaction As SQLiteTransaction = Connection.BeginTransaction
            Try

                ' Every value becomes text. Numbers and dates are converted implicitly when added,
                ' because the dictionary holds strings.
                Dim Settings As New Dictionary(Of String, String)

                Settings.Add("BudgetName", Name)
                Settings.Add("Description", Description)
                Settings.Add("Filename", Filename)

                Settings.Add("BudgetYear", BudgetYear)
                Settings.Add("BudgetStart", BudgetPeriod.Start)
                Settings.Add("BudgetEnd", BudgetPeriod.End)

                Settings.Add("BaseStart", BasePeriod.Start)
                Settings.Add("BaseEnd", BasePeriod.End)

                ' 8 hours a day times 260 days gives 2080.
                Settings.Add("AnnualHours", 8 * 260)

                '' default escalation is 0 (base year rates)
                Settings.Add("DefaultEscalation", 0)

                ' A single prepared command is reused, changing only the two parameter values for
                ' each setting.
                Using Cmd As New SQLiteCommand("insert into settings(Name,Value) values (@Name,@Value);", Connection, Transaction)
                    Cmd.Parameters.Add("Name", DbType.String)
                    Cmd.Parameters.Add("Value", DbType.String)
                    Cmd.Prepare()

                    For Each Entry As KeyValuePair(Of String, String) In Settings
                        Cmd.Parameters("Name").Value = Entry.Key
                        Cmd.Parameters("Value").Value = Entry.Value
                        Cmd.ExecuteNonQuery()
                    Next

                End Using

                Transaction.Commit()

                Return True

            Catch ex As Exception
                Transaction.Rollback()
                Throw New Exception("BudgetLoader: Failed to initialize budget settings", ex)
            End Try
        End Using

    End Function

    ''' <summary>
    ''' Inserts the whole account tree in one transaction. Top-level accounts get an empty ParentId.
    ''' </summary>
    Private Function LoadAccounts()

        Using Transaction As SQLiteTransaction = Connection.BeginTransaction
            Try
                Dim SQL As New StringBuilder
                SQL.Append("insert into Accounts (AccountId, ParentId, Name, AccountNumber, FullName, AccountType, IsActive, ReportingCategory, BudgetingMethod)")
                SQL.Append(" values (@AccountId, @ParentId, @Name, @AccountNumber, @FullName, @AccountType, @IsActive, @ReportingCategory, @BudgetingMethod);")

                Using cmd As New SQLiteCommand(SQL.ToString, Me.Connection, Transaction)
                    cmd.Parameters.Add("AccountId", DbType.String)
                    cmd.Parameters.Add("ParentId", DbType.String)
                    cmd.Parameters.Add("SourceId", DbType.String)
                    cmd.Parameters.Add("Name", DbType.String)
                    cmd.Parameters.Add("AccountNumber", DbType.String)
                    cmd.Parameters.Add("FullName", DbType.String)
                    cmd.Parameters.Add("AccountType", DbType.Int32)
                    cmd.Parameters.Add("IsActive", DbType.Boolean)
                    cmd.Parameters.Add("ReportingCategory", DbType.Int32)
                    cmd.Parameters.Add("BudgetingMethod", DbType.Int32)
                    cmd.Prepare()

                    For Each Account In Me.Model.Accounts
                        ' Each top-level account is written depth-first by LoadAccount, parent
                        ' before children.
                        LoadAccount(Account, "", cmd)
                    Next
                End Using

                Transaction.Commit()

                Return True

            Catch ex As Exception
                Transaction.Rollback()
                Throw ex
            End Try
        End Using

    End Function

    ''' <summary>
    ''' Writes one account row, then recurses into its subaccounts with this account's id as their
    ''' ParentId. A Nothing account is skipped.
    ''' </summary>
    Private Sub LoadAccount(Account As Account, ParentId As String, Command As SQLiteCommand)

        If Account IsNot Nothing Then
            Try
                Command.Parameters("AccountId").Value = Account.id
                Command.Parameters("ParentId").Value = ParentId
                Command.Parameters("Name").Value = Account.Name
                Command.Parameters("AccountNumber").Value = Account.AccountNumber
                Command.Parameters("FullName").Value = Account.FullName
                Command.Parameters("AccountType").Value = Account.AccountType
                Command.Parameters("IsActive").Value = Account.IsActive
                Command.Parameters("ReportingCategory").Value = Account.ReportingCategory
                ' Any of the Labor, Direct, PayrollTax or GroupBenefit bits makes the method
                ' Calculated, and every other category gets Escalation, so None is never stored.
                ' For example, a category with only PayrollTax set is Calculated, and a category
                ' of 0 is Escalation.
                Dim method As BudgetingMethodEnum = BudgetingMethodEnum.None
                If (Account.ReportingCategory And ReportingCategoryFlags.Labor) <> 0 Then
                    method = BudgetingMethodEnum.Calculated
                ElseIf (Account.ReportingCategory And ReportingCategoryFlags.Direct) <> 0 Then
                    method = BudgetingMethodEnum.Calculated
                ElseIf (Account.ReportingCategory And ReportingCategoryFlags.PayrollTax) <> 0 Then
                    method = BudgetingMethodEnum.Calculated
                ElseIf (Account.ReportingCategory And ReportingCategoryFlags.GroupBenefit) <> 0 Then
                    method = BudgetingMethodEnum.Calculated
                Else
                    method = BudgetingMethodEnum.Escalation
                End If

                Command.Parameters("BudgetingMethod").Value = method

                Command.ExecuteNonQuery()

                For Each subaccount In Account.Accounts
                    LoadAccount(subaccount, Account.id, Command)
                Next

            Catch ex As Exception
                ' Each recursion level wraps the error again, so a failure in a deep subaccount
                ' comes out nested once per ancestor, with each level naming its account.
                Throw New Exception(String.Format("Budget Loader: Error loading account {0}", Account.FullName), ex)
            End Try
        End If

    End Sub

    ''' <summary>
    ''' Inserts the whole job tree in one transaction, using the same depth-first pattern as
    ''' LoadAccounts.
    ''' </summary>
    Private Function LoadJobs() As Boolean

        Using Transaction As SQLiteTransaction = Connection.BeginTransaction
            Try
                Dim sql As New StringBuilder
                sql.Append("insert into Jobs (JobId, ParentId, Name, FullName, ContractType, ContractNumber, JobNumber, ContractDescription, InceptionDate, TotalFundedAmount, ContractCeiling, IsActive, Sequence, Excluded, BillingMethod, Fee, Price) ")
                sql.Append("  values (@JobId, @ParentId, @Name, @FullName, @ContractType, @ContractNumber, @JobNumber, @ContractDescription, @InceptionDate, @TotalFundedAmount, @ContractCeiling, @IsActive, @Sequence, @Excluded, @BillingMethod, @Fee, @Price);")
                Using cmd As New SQLiteCommand(sql.ToString, Me.Connection, Transaction)
                    cmd.Parameters.Add("JobId", DbType.String)
                    cmd.Parameters.Add("ParentId", DbType.String)
                    cmd.Parameters.Add("Name", DbType.String)
                    cmd.Parameters.Add("FullName", DbType.String)
                    cmd.Parameters.Add("ContractType", DbType.Int32)
                    cmd.Parameters.Add("ContractNumber", DbType.String)
                    cmd.Parameters.Add("JobNumber", DbType.String)
                    cmd.Parameters.Add("ContractDescription", DbType.String)
                    cmd.Parameters.Add("InceptionDate", DbType.DateTime)
                    cmd.Parameters.Add("TotalFundedAmount", DbType.Double)
                    cmd.Parameters.Add("ContractCeiling", DbType.Double)
                    cmd.Parameters.Add("IsActive", DbType.Boolean)
                    cmd.Parameters.Add("Sequence", DbType.Int32)
                    cmd.Parameters.Add("Excluded", DbType.Boolean)
                    cmd.Parameters.Add("BillingMethod", DbType.Int32)
                    cmd.Parameters.Add("Fee", DbType.Double)
                    cmd.Parameters.Add("Price", DbType.Double)
                    cmd.Prepare()


                    For Each Job In Me.Model.Jobs
                        LoadJob(Job, "", cmd)
                    Next
                End Using

                Transaction.Commit()

                Return True

            Catch ex As Exception
                Transaction.Rollback()
                Throw ex
            End Try
        End Using

    End Function

    ''' <summary>
    ''' Writes one job row and its subjobs, recursing with this job's id as ParentId. Unlike
    ''' LoadAccount, it has no Nothing check.
    ''' </summary>
    Private Sub LoadJob(Job As Job, ParentId As String, Command As SQLiteCommand)
        Try
            Command.Parameters("JobId").Value = Job.id
            Command.Parameters("ParentId").Value = ParentId
            Command.Parameters("Name").Value = Job.Name
            Command.Parameters("FullName").Value = Job.FullName
            Command.Parameters("ContractType").Value = Job.ContractType
            Command.Parameters("ContractNumber").Value = Job.ContractNumber
            Command.Parameters("JobNumber").Value = Job.JobNumber
            Command.Parameters("ContractDescription").Value = Job.ContractDescription
            Command.Parameters("InceptionDate").Value = Job.InceptionDate
            Command.Parameters("TotalFundedAmount").Value = Job.TotalFundedAmount
            Command.Parameters("ContractCeiling").Value = Job.ContractCeiling
            Command.Parameters("IsActive").Value = Job.IsActive
            Command.Parameters("Sequence").Value = Job.Sequence
            Command.Parameters("Excluded").Value = Job.Excluded

            '' set billing method
            Select Case Job.ContractType
                Case ContractTypeEnum.CostType
                    Job.BillingMethod = ContractBillingMethodEnum.CostPlus
                Case ContractTypeEnum.FirmFixedPrice
                    Job.BillingMethod = ContractBillingMethodEnum.FixedPrice
                Case Else
                    Job.BillingMethod = ContractBillingMethodEnum.TimeAndMaterials
            End Select
            Command.Parameters("BillingMethod").Value = Job.BillingMethod

            Command.Parameters("Fee").Value = Job.Fee
            Command.Parameters("Price").Value = Job.Price

            Command.ExecuteNonQuery()

            For Each subJob In Job.Jobs
                LoadJob(subJob, Job.id, Command)
            Next
        Catch ex As Exception
            Throw New Exception(String.Format("Budget Loader: Failed to load job {0}", Job.FullName), ex)
        End Try
    End Sub

    ''' <summary>
    ''' Inserts one row per active employee, with blank supervisor, title and primary job and zero
    ''' pay. LoadEmployeePay later fills Title and BasePay by matching on Name. On any failure it
    ''' rolls back and shows a message but still returns True, so Build carries on with an empty
    ''' employee table.
    ''' </summary>
    Private Function LoadEmployees() As Boolean

        Using Transaction As SQLiteTransaction = Connection.BeginTransaction
            Try

                EmpNameMap = New Dictionary(Of String, String)

                Dim SQL As New StringBuilder
                SQL.Append("insert into Employees (EmployeeId, SupervisorId, Name, Title, State, BasePay, Hourly, Provisional, PrimaryJob)")
                ' Only EmployeeId, Name and State are parameters. The other columns are fixed
                ' literals in the statement.
                SQL.Append(" values (@EmployeeId, '', @Name, '', @State, 0, 0, 0, '')")

                Using cmd As New SQLiteCommand(SQL.ToString, Me.Connection, Transaction)

                    cmd.Parameters.Add("EmployeeId", DbType.String)
                    cmd.Parameters.Add("Name", DbType.String)
                    cmd.Parameters.Add("State", DbType.String)
                    cmd.Prepare()

                    '' for each employee that is currently active
                    Dim empQuery As New EmployeeQuery
                    empQuery.Execute()

                    ' The filter keeps only EmployeeRet elements whose IsActive child text is
                    ' exactly true.
                    For Each empRet As Xml.XmlElement In empQuery.Response.SelectNodes("QBXML/QBXMLMsgsRs/EmployeeQueryRs/EmployeeRet[IsActive='true']")

                        '' the ListID is the employee id
                        cmd.Parameters("EmployeeId").Value = XMLUtil.NodeValue(empRet, "ListID", "")

                        '' name
                        cmd.Parameters("Name").Value = XMLUtil.NodeValue(empRet, "Name", "")
                        EmpNameMap.Add(XMLUtil.NodeValue(empRet, "Name", ""), XMLUtil.NodeValue(empRet, "ListID", ""))

                        '' state
                        Dim state As String = XMLUtil.NodeValue(empRet, "EmployeeAddress/State", "")
                        ' A state of none in any letter case is stored as empty.
                        If state.ToLower = "none" Then state = ""
                        cmd.Parameters("State").Value = state

                        cmd.ExecuteNonQuery()

                    Next

                End Using

                Transaction.Commit()

            Catch ex As Exception
                Transaction.Rollback()
                ExceptionManager.ShowError(ex, "Unable to load employee list from QuickBooks.  Employees will have to be added to be budget manually")
            End Try
        End Using

        Return True

    End Function

    ''' <summary>
    ''' Reads the direct and indirect labor reports for BasePeriod. It totals each employee's pay
    ''' and hours, guesses a title from the job path, then writes titles, annualized base pay and
    ''' hour Entries rows in one transaction. Any exception rolls back, shows a message and returns
    ''' False, so Build skips AdjustWorkingHours.
    ''' </summary>
    Private Function LoadEmployeePay() As Boolean
        Using Transaction As SQLiteTransaction = Connection.BeginTransaction
            Try

                '' get the number of working hours in the period
                Dim BudgetHours As Integer = DateUtil.GetWorkingDays(Me.BudgetPeriod) * 8

                '' get a list of service items
                Dim serviceItemNames As List(Of String) = GetServiceItemNames()
                ' Maps each employee name to the first service item name found in a job path.
                Dim titleMap As New Dictionary(Of String, String)

                '' get a dictionary of pay by employee
                Dim basePay As New Dictionary(Of String, Decimal)
                ' Holds only hours that were matched to a job and account, or to an account. These
                ' hours are the divisor for the pay rate below.
                Dim workedHours As New Dictionary(Of String, Decimal)

                '' get a list of non-summary jobs
                Me.Model.Accounts.Flatten()
                Dim allJobs As List(Of Job) = Me.Model.Jobs.Flatten
                Me.Model.Accounts.FindAllFlag(ReportingCategoryFlags.DirectLabor)

                '' get a list of employees that joined by job directly
                Dim empJobAcctHours As New Dictionary(Of String, Dictionary(Of String, Dictionary(Of String, Decimal)))
                Dim dirPayQuery As New LaborDistDirectWithAccountQuery With {.DateRange = Me.BasePeriod}
                dirPayQuery.Execute()
                Dim payDoc As Xml.XmlDocument = dirPayQuery.Response
                For Each row As Xml.XmlElement In payDoc.SelectNodes("//ReportData/DataRow")

                    ' employee full name
                    Dim fullname As String = XMLUtil.NodeValue(row, "ColData[@colID='4']/@value", "")

                    ' pay amount
                    Dim amount As Decimal = 0
                    ' An unparseable amount leaves 0, yet the employee still gets a basePay key.
                    Decimal.TryParse(XMLUtil.NodeValue(row, "ColData[@colID='7']/@value", "0"), amount)

                    '' increment total pay amount for the employee
                    If basePay.ContainsKey(fullname) Then
                        basePay(fullname) += amount
                    Else
                        basePay.Add(fullname, amount)
                    End If

                    ' job name
                    Dim jobFullname As String = XMLUtil.NodeValue(row, "ColData[@colID='5']/@value", "")
                    ' The path segments are searched from the last one back, and the first row
                    ' that yields a match sets the title. For Client:Project:Engineer, Engineer is
                    ' tried first, then Project, then Client. BinarySearch relies on
                    ' GetServiceItemNames returning a list sorted by the same default comparer.
                    If Not titleMap.ContainsKey(fullname) Then
                        Dim jobTreeNames() As String = jobFullname.Split(":")
                        For i = jobTreeNames.Length - 1 To 0 Step -1
                            If serviceItemNames.BinarySearch(jobTreeNames(i)) >= 0 Then
                                titleMap.Add(fullname, jobTreeNames(i))
                                Exit For
                            End If
                        Next
                    End If

                    ' hours worked
                    Dim hours As Decimal = 0
                    ' Only rows whose hours parse are considered for job and account matching.
                    ' Their pay was already counted above either way.
                    If Decimal.TryParse(XMLUtil.NodeValue(row, "ColData[@colID='6']/@value", "0"), hours) Then

                        '' find the job
                        Dim jobName As String = XMLUtil.NodeValue(row, "RowData/@value", "")
                        If Not String.IsNullOrEmpty(jobName) Then
                            Dim thisjob As Job = Nothing
                            ' A name containing a colon after its first character is matched on
                            ' FullName. Any other name is matched on Name, and the first match in
                            ' the flattened list wins.
                            If jobName.IndexOf(":") > 0 Then
                                thisjob = allJobs.Find(Function(x) x.FullName = jobName)
                            Else
                                thisjob = allJobs.Find(Function(x) x.Name = jobName)
                            End If

                            If thisjob IsNot Nothing Then

                                '' find the account
                                Dim accountName As String = XMLUtil.NodeValue(row, "ColData[@colID='8']/@value", "")
                                ' If the job or account is not found, the row's hours are dropped
                                ' from both Entries and workedHours, although its pay still
                                ' counts. That raises the computed hourly rate.
                                Dim account As Account = Me.Model.FindAccount(accountName)
                                If account IsNot Nothing Then

                                    '' add the job entry to the empjob list
                                    If Not empJobAcctHours.ContainsKey(fullname) Then
                                        empJobAcctHours.Add(fullname, New Dictionary(Of String, Dictionary(Of String, Decimal)))
                                    End If
                                    If Not empJobAcctHours(fullname).ContainsKey(thisjob.id) Then
                                        empJobAcctHours(fullname).Add(thisjob.id, New Dictionary(Of String, Decimal))
                                    End If
                                    If Not empJobAcctHours(fullname)(thisjob.id).ContainsKey(account.id) Then
                                        empJobAcctHours(fullname)(thisjob.id).Add(account.id, 0)
                                    End If
                                    empJobAcctHours(fullname)(thisjob.id)(account.id) += hours

                                    '' set worked hours
                                    If workedHours.ContainsKey(fullname) Then
                                        workedHours(fullname) += hours
                                    Else
                                        workedHours.Add(fullname, hours)
                                    End If
                                End If
                            End If
                        End If
                    End If

                Next

                '' import indirect pay data
                Dim empAcctHours As New Dictionary(Of String, Dictionary(Of String, Decimal))
                Dim indirPayQuery As New LaborDistIndirectQuery With {.DateRange = Me.BasePeriod}
                indirPayQuery.Execute()
                Dim payIndirDoc As Xml.XmlDocument = indirPayQuery.Response
                ' Indirect rows have no job. The account is taken from the row's RowData value and
                ' matched by full name.
                For Each row As Xml.XmlElement In payIndirDoc.SelectNodes("//ReportData/DataRow")
                    ' employee full name
                    Dim fullname As String = XMLUtil.NodeValue(row, "ColData[@colID='4']/@value", "")
                    ' pay amount
                    Dim amount As Decimal = 0
                    Decimal.TryParse(XMLUtil.NodeValue(row, "ColData[@colID='7']/@value", "0"), amount)

                    '' increment total pay amount for the employee
                    If basePay.ContainsKey(fullname) Then
                        basePay(fullname) += amount
                    Else
                        basePay.Add(fullname, amount)
                    End If

                    ' hours worked
                    Dim hours As Decimal = 0
                    If Decimal.TryParse(XMLUtil.NodeValue(row, "ColData[@colID='6']/@value", "0"), hours) Then

                        '' find the account
                        Dim accountName As String = XMLUtil.NodeValue(row, "RowData/@value", "")
                        If Not String.IsNullOrEmpty(accountName) Then

                            '' find the account by name
                            Dim account As Account = Me.Model.FindAccountByFullName(accountName)
                            If account IsNot Nothing Then

                                '' add the account entry to the employee list
                                If Not empAcctHours.ContainsKey(fullname) Then
                                    empAcctHours.Add(fullname, New Dictionary(Of String, Decimal))
                                End If
                                If Not empAcctHours(fullname).ContainsKey(account.id) Then
                                    empAcctHours(fullname).Add(account.id, 0)
                                End If
                                empAcctHours(fullname)(account.id) += hours

                                '' set worked hours
                                If workedHours.ContainsKey(fullname) Then
                                    workedHours(fullname) += hours
                                Else
                                    workedHours.Add(fullname, hours)
                                End If
                            End If
                        End If
                    End If

                Next

                '' update the worked job titles in the model
                If titleMap.Count > 0 Then
                    ' Rows whose report name matches no employee Name update nothing.
                    Using cmd As New SQLiteCommand("update Employees set Title=@Title where Name=@Name;", Connection, Transaction)
                        cmd.Parameters.Add("Name", DbType.String)
                        cmd.Parameters.Add("Title", DbType.String)
                        cmd.Prepare()

                        For Each NameTitlePair In titleMap
                            cmd.Parameters("Name").Value = NameTitlePair.Key
                            cmd.Parameters("Title").Value = NameTitlePair.Value
                            cmd.ExecuteNonQuery()
                        Next
                    End Using
                End If

                '' update the base pay for everyone who has some
                If basePay.Count > 0 Then
                    Using cmd As New SQLiteCommand("update Employees set BasePay=@BasePay where Name=@Name;", Connection, Transaction)
                        cmd.Parameters.Add("Name", DbType.String)
                        cmd.Parameters.Add("BasePay", DbType.Decimal)
                        cmd.Prepare()

                        '' the pay divided by the number of hours worked 
                        '' in the evaluation period times the number of hours in the budget period
                        Dim BasePayAmount As Decimal = 0
                        ' Pay is divided by matched hours and scaled to budget hours. For example,
                        ' 52,000 over 1,040 hours is 50 an hour, times 2088 gives 104,400. With no
                        ' matched hours the raw base-period pay is kept. Math.Round on Decimal
                        ' rounds half to even.
                        For Each IDAmountPair In basePay
                            If workedHours.ContainsKey(IDAmountPair.Key) AndAlso workedHours(IDAmountPair.Key) > 0 Then
                                BasePayAmount = (IDAmountPair.Value / workedHours(IDAmountPair.Key)) * BudgetHours
                            Else
                                BasePayAmount = IDAmountPair.Value
                            End If
                            cmd.Parameters("Name").Value = IDAmountPair.Key
                            cmd.Parameters("BasePay").Value = Math.Round(BasePayAmount)
                            cmd.ExecuteNonQuery()
                        Next
                    End Using
                End If

                '' store base year employee hours by job and account
                Using cmd As New SQLiteCommand("insert into Entries values (@EntryId, @AccountId, @JobId, @EmployeeId, @Excluded, @Unit, @Quantity, @Rate, @Description);", Connection, Transaction)
                    cmd.Parameters.Add("EntryId", DbType.String)
                    cmd.Parameters.Add("AccountId", DbType.String)
                    cmd.Parameters.Add("JobId", DbType.String)
                    cmd.Parameters.Add("EmployeeId", DbType.String)
                    cmd.Parameters.Add("Excluded", DbType.Int32)
                    cmd.Parameters.Add("Unit", DbType.Int32)
                    cmd.Parameters.Add("Quantity", DbType.Decimal)
                    cmd.Parameters.Add("Rate", DbType.Decimal)
                    cmd.Parameters.Add("Description", DbType.String)
                    cmd.Prepare()

                    '' now add new data
                    If empJobAcctHours.Count > 0 Then

                        For Each fullname In empJobAcctHours.Keys
                            ' Direct hours get the job id. Names missing from EmpNameMap, such as
                            ' inactive employees, are skipped.
                            If EmpNameMap.ContainsKey(fullname) Then
                                Dim employeeId = EmpNameMap(fullname)
                                For Each JobId In empJobAcctHours(fullname).Keys
                                    For Each AccountId In empJobAcctHours(fullname)(JobId).Keys
                                        cmd.Parameters("EntryId").Value = StringUtil.NewId
                                        cmd.Parameters("AccountId").Value = AccountId
                                        cmd.Parameters("JobId").Value = JobId
                                        cmd.Parameters("EmployeeId").Value = employeeId
                                        cmd.Parameters("Excluded").Value = 0
                                        cmd.Parameters("Unit").Value = CInt(BudgetUnitEnum.Hours)
                                        cmd.Parameters("Quantity").Value = empJobAcctHours(fullname)(JobId)(AccountId)
                                        cmd.Parameters("Rate").Value = 0D
                                        cmd.Parameters("Description").Value = ""
                                        cmd.ExecuteNonQuery()
                                    Next
                                Next
                            End If
                        Next

                    End If

                    If empAcctHours.Count > 0 Then

                        For Each fullname In empAcctHours.Keys
                            If EmpNameMap.ContainsKey(fullname) Then
                                Dim employeeId = EmpNameMap(fullname)
                                For Each acctId In empAcctHours(fullname).Keys
                                    cmd.Parameters("EntryId").Value = StringUtil.NewId
                                    cmd.Parameters("AccountId").Value = acctId
                                    ' Indirect hours are stored with an empty JobId.
                                    cmd.Parameters("JobId").Value = ""
                                    cmd.Parameters("EmployeeId").Value = employeeId
                                    cmd.Parameters("Excluded").Value = 0
                                    cmd.Parameters("Unit").Value = CInt(BudgetUnitEnum.Hours)
                                    cmd.Parameters("Quantity").Value = empAcctHours(fullname)(acctId)
                                    cmd.Parameters("Rate").Value = 0D
                                    cmd.Parameters("Description").Value = ""
                                    cmd.ExecuteNonQuery()
                                Next
                            End If
                        Next

                    End If

                End Using

                Transaction.Commit()

                Return True

            Catch ex As Exception
                Transaction.Rollback()
                ExceptionManager.ShowError(ex, "Unable to read employee pay from QuickBooks.  Pay rates will have to entered manually")
                Return False
            End Try
        End Using


    End Function

    ''' <summary>
    ''' In two passes, caps each employee's hour entries at the budget hours, then tops up employees
    ''' who worked at least half of the elapsed base period. Both passes change only one entry per
    ''' employee, the largest one. Any exception rolls back and returns False without a message.
    ''' </summary>
    Private Function AdjustWorkingHours() As Boolean

        Using Transaction As SQLiteTransaction = Connection.BeginTransaction
            Try

                '' flag if we don't need to do what would normally happen
                Dim DoNothing As Boolean = False

                '' figure out how many hours should be entered into the budget
                Dim BudgetHours As Integer = DateUtil.GetWorkingDays(Me.BudgetPeriod) * 8

                '' get a command to find the largest entry for an employee
                Dim MaxEntryCmd As New SQLiteCommand("select EntryId from Entries where EmployeeId = @EmployeeId and Quantity = (select max(Quantity) from Entries where EmployeeId = @EmployeeId and Unit=1 and Quantity > @Adjustment) limit 1;", Connection, Transaction)
                MaxEntryCmd.Parameters.Add("EmployeeId", DbType.String)
                MaxEntryCmd.Parameters.Add("Adjustment", DbType.Decimal)
                MaxEntryCmd.Prepare()

                Dim UpdateHourCmd As New SQLiteCommand("update Entries set Quantity=Quantity + @Adjustment where EntryId=@EntryId;", Connection, Transaction)
                UpdateHourCmd.Parameters.Add("EntryId", DbType.String)
                UpdateHourCmd.Parameters.Add("Adjustment", DbType.Decimal)
                UpdateHourCmd.Prepare()

                '' if there are any employees that are working more than the budget hours, 
                '' find the largest entry and adjust it by the number of overage hours
                Dim SQL As New StringBuilder
                SQL.Append("select e.EmployeeId, sum(t.Quantity) as 'TotalHours' ")
                SQL.Append("  from Employees e inner join Entries t on e.EmployeeId = t.EmployeeId")
                SQL.Append(" where t.Unit = 1 ")
                SQL.AppendFormat(" group by e.EmployeeId having sum(t.Quantity) > {0};", BudgetHours)

                Dim Table As DataTable = DBUtil.GetTable(Connection, Transaction, SQL.ToString)
                For Each Row As DataRow In Table.Rows
                    ' For example, a total of 2,200 against 2088 budget hours gives an excess of
                    ' 112.
                    Dim ExcessHours As Integer = DBUtil.GetRowValue(Of Integer)(Row, "TotalHours", 0) - BudgetHours

                    '' get the name of the entry with the largest number of hours
                    MaxEntryCmd.Parameters("EmployeeId").Value = Row("EmployeeId")
                    ' The largest entry must exceed the excess so that subtracting it cannot go
                    ' below zero. If no single entry is that large, the employee is left
                    ' unchanged.
                    MaxEntryCmd.Parameters("Adjustment").Value = ExcessHours
                    Dim EntryId As String = MaxEntryCmd.ExecuteScalar

                    If Not String.IsNullOrEmpty(EntryId) Then
                        UpdateHourCmd.Parameters("EntryId").Value = EntryId
                        UpdateHourCmd.Parameters("Adjustment").Value = -1 * ExcessHours
                        UpdateHourCmd.ExecuteNonQuery()
                    End If
                Next

                '' next calculate the working days for the period worked in the base year
                '' adjust base hours to only count the number of working days worked
                Dim WorkedPeriod As DateRange
                ' When today falls inside the base period, only the days up to today count as
                ' worked.
                If Me.BasePeriod.End > Date.Today AndAlso Me.BasePeriod.Start <= Date.Today Then
                    '' this is a hack to compensate QB not updating records with dates in the future
                    WorkedPeriod = New DateRange(Me.BasePeriod.Start, Date.Today)
                Else
                    WorkedPeriod = Me.BasePeriod
                End If
                Dim WorkedHours As Integer = DateUtil.GetWorkingDays(WorkedPeriod) * 8
                ' No top-up when the elapsed base period already covers the budget hours.
                If WorkedHours >= BudgetHours Then
                    DoNothing = True
                End If

                '' nothing to do if no hours were worked in the base period
                If WorkedHours = 0 Then
                    DoNothing = True
                End If

                Dim AdjustedBudgetHours As Integer = BudgetHours - WorkedHours

                If Not DoNothing Then

                    '' come up with a list of employees that have at least 50% of their base hours
                    SQL = New StringBuilder
                    SQL.Append("select e.EmployeeId, sum(t.Quantity) as 'TotalHours' ")
                    SQL.Append("  from Employees e inner join Entries t on e.EmployeeId = t.EmployeeId")
                    SQL.Append(" where t.Unit = 1 ")
                    ' An employee qualifies when their hours are at least 50 percent of
                    ' WorkedHours. For example, 600 of 1,040 gives 57, which qualifies.
                    SQL.AppendFormat(" group by e.EmployeeId having sum(t.Quantity) * 100 / {0} >= 50;", WorkedHours)

                    Dim EmpList As DataTable = DBUtil.GetTable(Connection, Transaction, SQL.ToString)

                    '' for each of these employees, make sure that they have at least as many hours as the budget period
                    For Each Row As DataRow In EmpList.Rows

                        '' try to find the employee's largest entry
                        MaxEntryCmd.Parameters("EmployeeId").Value = Row("EmployeeId")
                        ' A threshold of 0 picks the employee's largest positive entry.
                        MaxEntryCmd.Parameters("Adjustment").Value = 0
                        Dim EntryId As String = MaxEntryCmd.ExecuteScalar

                        '' if we have an entry, increment it by the hours difference
                        If Not String.IsNullOrEmpty(EntryId) Then
                            UpdateHourCmd.Parameters("EntryId").Value = EntryId
                            ' Raises the total to exactly the budget hours. For example, 600 hours
                            ' plus 1,488 gives 2088.
                            UpdateHourCmd.Parameters("Adjustment").Value = BudgetHours - Row("TotalHours")
                            UpdateHourCmd.ExecuteNonQuery()
                        End If
                    Next
                End If

                Transaction.Commit()

                Return True

            Catch ex As Exception
                Transaction.Rollback()
                Return False
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Returns the service item names with duplicates dropped, kept sorted by inserting each at its
    ''' BinarySearch position.
    ''' </summary>
    Private Function GetServiceItemNames() As List(Of String)

        Dim Query As New ServiceItemNamesQuery
        Query.Execute()
        Dim ItemNames As New List(Of String)
        For Each NameNode As Xml.XmlElement In Query.Response.SelectNodes("//ItemServiceRet/Name")
            Dim Name As String = XMLUtil.NodeValue(NameNode, "", "")
            Dim Index As Integer = ItemNames.BinarySearch(Name)
            If Index < 0 Then
                ' A miss returns the bitwise complement of the insert point. For example,
                ' searching B in A,C returns -2, and Not -2 is 1.
                ItemNames.Insert(Not Index, Name)
            End If
        Next

        Return ItemNames
    End Function

    ''' <summary>
    ''' Serializes the model with ModelWriter, then stores the XML as the Documents row CostModel.
    ''' The Accounts and Jobs elements are removed first, as those trees are already in their
    ''' tables. Failure rolls back and rethrows with context.
    ''' </summary>
    Private Function StoreCostModel() As Boolean

        Using Transaction As SQLiteTransaction = Connection.BeginTransaction
            Try

                '' copy cost model into the budget
                Dim writer As New ModelWriter
                Dim doc As Xml.XmlDocument = writer.WriteDocument(Me.Model)

                Dim root As Xml.XmlElement = doc.DocumentElement
                Dim nsman As New Xml.XmlNamespaceManager(doc.NameTable)
                ' Binding the root's namespace to a prefix lets the XPath match namespaced child
                ' elements. An unprefixed name would match only elements with no namespace.
                nsman.AddNamespace("cm", root.NamespaceURI)

                '' remove the accounts and job lists
                Dim accountsnode As Xml.XmlNode = root.SelectSingleNode("cm:Accounts", nsman)
                If accountsnode IsNot Nothing Then
                    root.RemoveChild(accountsnode)
                End If

                Dim jobsnode As Xml.XmlNode = root.SelectSingleNode("cm:Jobs", nsman)
                If jobsnode IsNot Nothing Then
                    root.RemoveChild(jobsnode)
                End If

                '' store the cost model in the budget
                Using command As New SQLiteCommand("insert into Documents(DocumentId,Text) Values('CostModel', @Text);", Connection, Transaction)
                    command.Parameters.AddWithValue("Text", doc.OuterXml)
                    command.ExecuteNonQuery()
                End Using

                Transaction.Commit()

                Return True

            Catch ex As Exception
                Transaction.Rollback()
                Throw New Exception("Budget Loader: Unable to load the current cost model into the budget", ex)
            End Try
        End Using

    End Function

    ''' <summary>
    ''' Computes account totals for the base period, then writes one BaseData row per account in the
    ''' flattened tree. On failure it shows a message and returns False.
    ''' </summary>
    Private Function LoadBaseData() As Boolean

        Using Transaction As SQLiteTransaction = Connection.BeginTransaction
            Dim Cmd As SQLiteCommand = Nothing
            Try
                Cmd = New SQLiteCommand("insert into BaseData(DataKey, Value) values (@DataKey, @Value);", Me.Connection, Transaction)
                Cmd.Parameters.Add("DataKey", DbType.String)
                Cmd.Parameters.Add("Value", DbType.Double)
                Cmd.Prepare()

                '' calculate hard-number accout balances for non-account based totals
                Me.Model.CalculateAccountTotals(Me.BasePeriod)

                '' insert the total base amounts for each account that has no children of its own
                For Each Account In Me.Model.Accounts.Flatten
                    Dim Total As Decimal = 0

                    ' Only accounts without children get their base-period amount. Parent accounts
                    ' are stored with 0.
                    If Not Account.HasChildren Then
                        Total = Account.GetAmount(Me.BasePeriod)
                    End If

                    Cmd.Parameters("DataKey").Value = Account.id
                    Cmd.Parameters("Value").Value = Total

                    Cmd.ExecuteNonQuery()
                Next
                Transaction.Commit()

                Return True

            Catch ex As Exception
                Transaction.Rollback()
                ExceptionManager.ShowError(ex, "Unable to load base year data from QuickBooks.  Default account escalation will not be available")
                Return False
            Finally
                If Cmd IsNot Nothing Then Cmd.Dispose()
            End Try
        End Using
    End Function

#End Region

#Region " Scripting Methods "

    ''' <summary>
    ''' Reads the embedded resource named by this class's namespace plus BudgetData.sql. A missing
    ''' resource makes the StreamReader throw, and the error is rethrown with context.
    ''' </summary>
    Private Function GetBaseSchemaScript() As String

        '' get the base budget schema
        Try
            Dim BaseResourceName As String = Me.GetType().Namespace + ".BudgetData.sql"
            Dim SchemaStream As Stream = Me.GetType().Assembly.GetManifestResourceStream(BaseResourceName)
            Dim SchemaScript As String = ""
            Using Reader As New StreamReader(SchemaStream)
                SchemaScript = Reader.ReadToEnd
            End Using

            Return SchemaScript
        Catch ex As Exception
            Throw New Exception("Budget Loader: Unable to load budget database schema", ex)
        End Try

    End Function

    ''' <summary>
    ''' Starts at the stored SchemaVersion plus one, with a null value counted as 0. Each script
    ''' runs with its version record in one transaction, and the loop stops at the first version
    ''' with no resource. For example, a stored 2 tries 003, then 004, and so on.
    ''' </summary>
    Private Function CheckSchema(Connection As SQLiteConnection) As Boolean
        Dim SchemaVersion As Object
        SchemaVersion = DBUtil.GetScalar(Connection, "select ifNull(Value,0) from Settings where Name='SchemaVersion'") + 1
        Dim SchemaScript As String = GetSchemaScript(SchemaVersion)
        While Not String.IsNullOrEmpty(SchemaScript)

            Dim Transaction As SQLiteTransaction = Connection.BeginTransaction
            Dim Cmd As New SQLiteCommand(SchemaScript, Connection, Transaction)
            Dim UpdateCmd As New SQLiteCommand("insert or replace into Settings(Name,Value) values ('SchemaVersion',@Value);", Connection, Transaction)
            UpdateCmd.Parameters.AddWithValue("Value", SchemaVersion)

            SchemaScript = ""
            Try
                Cmd.ExecuteNonQuery()
                UpdateCmd.ExecuteNonQuery()
                Transaction.Commit()

                SchemaVersion = SchemaVersion + 1
                SchemaScript = GetSchemaScript(SchemaVersion)

            Catch ex As Exception
                ' Only the failing script is undone. Versions applied before it stay committed.
                Transaction.Rollback()
                ExceptionManager.ShowError(ex, "Error upgrading the budget database schema")
                Return False
            End Try
        End While
        Return True
    End Function

    Private Function GetSchemaScript(seq As Integer) As String

        ' Pads the version to three digits, so 7 becomes 007, while 1000 stays 1000.
        Dim BaseName As String = seq.ToString().PadLeft(3, "0")

        '' look in the embedded resources of the assembly
        Dim _resourceName As String = Me.GetType().Namespace + ".BudgetDataUpdate_" + BaseName + ".sql"
        Dim _stream As Stream = Me.GetType().Assembly.GetManifestResourceStream(_resourceName)

        '' make sure we actually got the migration file
        Dim Script As String = ""
        If _stream IsNot Nothing Then
            Using Reader As New StreamReader(_stream)
                Script = Reader.ReadToEnd
            End Using
        End If


        ' Empty when no resource exists for this version, which ends CheckSchema's loop.
        Return Script

    End Function


#End Region

End Class
