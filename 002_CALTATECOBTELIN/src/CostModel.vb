' Holds a cost model for one company: the company details, the account and job trees, the cost
' pools and the job selection, with each list built on first access. Load waits for a session and
' then fills the company, preferences, accounts and jobs from query responses. It then reads a
' saved model file that sits beside the company file, converting an older file if only that
' exists, and reconciles the pools against the expense accounts. Save and SaveAs pass the model to
' ModelWriter. CalculateRates loads account totals first, then stores a rate for each indirect
' pool in Cache; a non-provisional run is recorded there, so a later call for the same range and
' rate type does nothing.
Imports System.IO
Imports System.Text.RegularExpressions
Imports System.Xml

<Serializable()> Public Class CostModel : Inherits ModelElement
    Public Const NAMESPACE_URI As String = "http://schemas.syrofen.com/CostModel"
    Public Const NAMESPACE_PREFIX As String = "cm"
    ''' <summary>
    ''' Cap on how many jobs DefaultJobSelection returns as active jobs before it narrows the
    ''' selection to jobs that have a contract type.
    ''' </summary>
    Public Const MAX_SELECTED_JOBS As Integer = 5000

    Private _Company As Company
    Private _RateType As RateTypeEnum
    Private _CostPools As CostPoolList
    Private _Accounts As AccountList
    Private _Jobs As JobList
    ''' <summary>
    ''' An empty value makes ModelFile fall back to a path derived from the company filename;
    ''' LoadCopy clears this field to force that fallback.
    ''' </summary>
    Private _ModelFile As String
    Private _Version As String = "2.0"
    Private _UseAccountNumbers As Boolean
    ''' <summary>
    ''' Nothing means no selection has been made yet; the SelectedJobs getter then fills it with the
    ''' default, and LoadPreviousSelectedJobs creates it when it restores saved ids.
    ''' </summary>
    Private _SelectedJobs As List(Of Job)

    Public Overrides Property Name() As String
        Get
            ' The model has no name of its own; it reports the company name, and the setter
            ' discards any value it is given.
            Return Company.Name
        End Get
        Set(ByVal value As String)
            ' Nothing
        End Set
    End Property
    Protected ReadOnly Property Connection() As QBConnection
        Get
            ' Looked up from ServiceManager under the key "QB" on every access rather than cached
            ' in a field.
            Return ServiceManager.GetService(Of QBConnection)("QB")
        End Get
    End Property

    Public Property SelectedJobs() As List(Of Job)
        Get
            ' Because the default is computed lazily, setting the property to Nothing makes the
            ' next read rebuild the default from the current Jobs list.
            If _SelectedJobs Is Nothing Then
                _SelectedJobs = DefaultJobSelection()
            End If
            Return _SelectedJobs
        End Get
        Set(ByVal value As List(Of Job))
            _SelectedJobs = value
        End Set
    End Property


    Public Overridable ReadOnly Property ModelFile() As String
        Get
            ' In VB, a Nothing string compares equal to "", so an unset field also takes this
            ' branch. Example: with a company file named Books.dat, the result is
            ' Books.dat.CostModel.xml.
            If _ModelFile = "" Then
                ' The field is tested rather than the Company property so that reading ModelFile
                ' does not create an empty Company as a side effect.
                If Not _Company Is Nothing AndAlso Company.Filename <> "" Then
                    Return Company.Filename & ".CostModel.xml"
                Else
                    Return String.Empty
                End If
            Else
                Return _ModelFile
            End If
        End Get
    End Property


    Public Property RateType() As RateTypeEnum
        Get
            Return _RateType
        End Get
        Set(ByVal Value As RateTypeEnum)
            _RateType = Value
        End Set
    End Property

    Public Overrides Property Parent() As ModelElement
        Get
            ' The cost model is the root of the element tree, so it has no parent and its Model
            ' property returns the model itself.
            Return Nothing
        End Get
        Set(ByVal value As ModelElement)
            ' Parent of a Cost Model makes no sense.
        End Set
    End Property
    Public Overrides ReadOnly Property Model() As CostModel
        Get
            Return Me
        End Get
    End Property

    Public ReadOnly Property UseAccountNumbers() As Boolean
        Get
            Return _UseAccountNumbers
        End Get
    End Property

    ' Properties
    Public ReadOnly Property Company() As Company
        Get
            If _Company Is Nothing Then
                _Company = New Company
            End If
            Return _Company
        End Get
    End Property

    Public ReadOnly Property CostPools() As CostPoolList
        Get
            If _CostPools Is Nothing Then
                _CostPools = New CostPoolList(Me)
            End If
            Return _CostPools
        End Get
    End Property

    Public ReadOnly Property Accounts() As AccountList
        Get
            If _Accounts Is Nothing Then
                _Accounts = New AccountList(Me)
            End If
            Return _Accounts
        End Get
    End Property

    Public ReadOnly Property Jobs() As JobList
        Get
            If _Jobs Is Nothing Then
                _Jobs = New JobList(Me)
            End If
            Return _Jobs
        End Get
    End Property

    ''' <summary>
    ''' The patterns have no word boundaries and the fringe pattern is tried first. "Medical
    ''' Insurance" gives Fringe, and "Admin Salaries" gives GA. Any name containing "ga", such as
    ''' "Legal", also gives GA, and any name that matches neither pattern gives Overhead.
    ''' </summary>
    Public Function GuessIndirectPoolType(ByVal PoolName As String) As String
        ' Examine Pool's Name and try to guess what kind of indirect cost pool it is.
        Dim FringeRE As New Regex("fringe|benefits|vacation|holiday|medical|sick|leave", RegexOptions.IgnoreCase)
        Dim GARE As New Regex("general|ga|g/a|g&a|admin|gen", RegexOptions.IgnoreCase)

        If FringeRE.IsMatch(PoolName) Then
            Return "Fringe"
        ElseIf GARE.IsMatch(PoolName) Then
            Return "GA"
        Else
            Return "Overhead"
        End If

    End Function
    ''' <summary>
    ''' Searches the pools in list order, and within each pool checks its pool components before its
    ''' base components, comparing ids without regard to case. The first match wins, and the method
    ''' returns Nothing when no component has the id.
    ''' </summary>
    Public Function FindComponent(ByVal ComponentId As String) As CostComponent
        For Each pool As CostPool In CostPools
            For Each comp As CostComponent In pool.PoolComponents
                If String.Compare(ComponentId, comp.id, True) = 0 Then
                    Return comp
                End If
            Next
            For Each comp As CostComponent In pool.BaseComponents
                If String.Compare(ComponentId, comp.id, True) = 0 Then
                    Return comp
                End If
            Next

        Next
        Return Nothing
    End Function

    Public ReadOnly Property Version() As String
        Get
            Return _Version
        End Get
    End Property

    ''' <summary>
    ''' When WaitForSession returns False, nothing is loaded. Accounts must exist before
    ''' ReconcileModel runs, and the saved file is read first so that its pools are kept and only
    ''' the missing ones are added.
    ''' </summary>
    Public Overridable Sub Load()

        If Connection.WaitForSession Then
            LoadCompany()
            LoadPreferences()
            LoadAccounts()
            LoadJobs()

            ' The file is located from the connection's company filename, not through the
            ' ModelFile property.
            _ModelFile = FindModelFile(Connection)
            If Not String.IsNullOrEmpty(_ModelFile) Then
                Dim reader As ModelReader
                reader = New ModelReader
                reader.Model = Me
                reader.Filename = _ModelFile
                reader.Read()
            End If
            ' Runs even when no model file was found; in that case a new pool is created for every
            ' top-level expense account.
            ReconcileModel()
        End If
    End Sub

    Public Sub LoadCopy()
        Load()
        ' Clearing the field after loading makes ModelFile, and therefore Save, use the path
        ' derived from Company.Filename instead of the file that was read.
        _ModelFile = ""
    End Sub

    ''' <summary>
    ''' Prefers the current ".CostModel.xml" name. If only the older ".CostModel2.xml" exists, it is
    ''' transformed into the current name and that path is returned. The result is empty when
    ''' neither file exists or the conversion fails.
    ''' </summary>
    Private Function FindModelFile(ByVal Connection As QBConnection) As String
        Dim CurrentFile As String = Connection.CompanyFilename & ".CostModel.xml"
        If File.Exists(CurrentFile) Then
            Return CurrentFile
        End If

        Dim OldFile As String = Connection.CompanyFilename & ".CostModel2.xml"
        If File.Exists(OldFile) AndAlso ConvertOldModel(OldFile, CurrentFile) Then
            Return CurrentFile
        Else
            Return String.Empty
        End If
    End Function

    ''' <summary>
    ''' The company fields are set only when the query succeeds and the response contains a
    ''' CompanyRet element; otherwise they keep their previous values.
    ''' </summary>
    Public Overridable Sub LoadCompany()
        Dim query As CompanyQuery = New CompanyQuery()

        If (query.Execute()) Then
            Dim xe As Xml.XmlElement =
               query.Response.SelectSingleNode( _
                  "/QBXML/QBXMLMsgsRs/CompanyQueryRs/CompanyRet")

            If (xe IsNot Nothing) Then
                Me.Company.Name = NodeValue(xe, "CompanyName")
                Me.Company.Filename = Me.Connection.CompanyFilename
                Me.Company.FiscalYearStart = DateUtil.ParseMonthName(NodeValue(xe, "FirstMonthFiscalYear"), 1)
                Me.Company.AddressBlock = Converter.AddressNodeToBlock(xe.SelectSingleNode("Address"))
                Me.Company.Location = Converter.AddressNodeToLocation(xe.SelectSingleNode("Address"))
                Me.Company.EIN = NodeValue(xe, "EIN")
            End If
        End If
    End Sub

    ''' <summary>
    ''' Only the exact lowercase text "true" turns account numbers on. If the query fails,
    ''' _UseAccountNumbers keeps its previous value.
    ''' </summary>
    Public Overridable Sub LoadPreferences()
        Dim request As PreferencesQuery = New PreferencesQuery()

        If (request.Execute()) Then
            Dim isUsingAccountNumbersX As Xml.XmlElement =
               request.Response.SelectSingleNode("//IsUsingAccountNumbers")

            If (isUsingAccountNumbersX Is Nothing) Then
                _UseAccountNumbers = False
            ElseIf (NodeValue(isUsingAccountNumbersX) = "true") Then
                _UseAccountNumbers = True
            Else
                _UseAccountNumbers = False
            End If
        End If
    End Sub


    ''' <summary>
    ''' Builds the account tree from a flat list and relies on each account following its ancestors
    ''' in the response. The stack holds the chain from the current top-level account down to the
    ''' last account seen. Example: for the order A, A:B, A:B:C, A:D, reaching D pops C and B until
    ''' A is on top, and D is added under A.
    ''' </summary>
    Protected Overridable Sub LoadAccounts()

        Dim request As AllAccountsQuery = New AllAccountsQuery()

        If (request.Execute()) Then
            Dim accountStack As Stack(Of Account) = New Stack(Of Account)()
            For Each xn As Xml.XmlElement In request.Response.SelectNodes(
            "/QBXML/QBXMLMsgsRs/AccountQueryRs/AccountRet")
                Dim account As Account = New Account()
                account.id = NodeValue(xn, "ListID")
                account.Name = NodeValue(xn, "Name")
                account.AccountNumber = NodeValue(xn, "AccountNumber")
                account.IsActive = NodeValueToBoolean(xn, "IsActive")
                account.AccountType = NodeValueToEnum(xn, "AccountType", GetType(AccountTypeEnum), AccountTypeEnum.otherexpense)
                account.FullName = NodeValue(xn, "FullName")
                ' Every account goes into the name index, including one that is never placed in
                ' the tree because its parent was not found on the stack.
                Cache.AccountNameIndex.Add(account)
                Dim ParentID As String = NodeValue(xn, "ParentRef/ListID")

                If ParentID = "" Then
                    ' A top-level account starts a new chain, so the earlier chain can no longer
                    ' be a parent.
                    accountStack.Clear()
                    Accounts.Add(account)
                Else
                    Do While accountStack.Count > 0 AndAlso accountStack.Peek().id <> ParentID
                        accountStack.Pop()
                    Loop
                    ' If the parent is not on the stack, the account is left out of the tree, but
                    ' it is still pushed so that its own children can attach to it.
                    If accountStack.Count > 0 Then
                        Dim ParentAccount As Account = accountStack.Peek()
                        ParentAccount.Accounts.Add(account)
                    End If
                End If

                accountStack.Push(account)
            Next

        End If
    End Sub

    ''' <summary>
    ''' Does not depend on response order. The first pass indexes every job by id and groups child
    ''' ids under their parent id. A depth-first walk then attaches each job's children, sorted with
    ''' JobSorter. A job whose parent id never appears in the response is not attached anywhere. A
    ''' repeated ListID makes Dictionary.Add throw.
    ''' </summary>
    Protected Overridable Sub LoadJobs()
        Dim request As AllJobsQuery = New AllJobsQuery()

        ' Inactive jobs are loaded so the hierarchy is complete; DefaultJobSelection filters them
        ' out later.
        request.IncludeInactive = True

        If (request.Execute()) Then
            Dim seq As Integer = 0
            Dim jobDict As New Dictionary(Of String, Job)
            Dim childDict As New Dictionary(Of String, List(Of String))
            Dim topList As New List(Of Job)

            For Each xn As Xml.XmlElement In request.Response.SelectNodes(
                   "/QBXML/QBXMLMsgsRs/CustomerQueryRs/CustomerRet")

                Dim job As New Job
                job.id = NodeValue(xn, "ListID")
                job.Name = NodeValue(xn, "Name")
                job.IsActive = NodeValueToBoolean(xn, "IsActive")
                job.FullName = NodeValue(xn, "FullName")
                ' Sequence records the job's zero-based position in the response, independent of
                ' the sorted tree order.
                job.Sequence = seq

                jobDict.Add(job.id, job)

                Dim ParentID As String = NodeValue(xn, "ParentRef/ListID")
                If String.IsNullOrEmpty(ParentID) Then
                    topList.Add(job)
                Else
                    If Not childDict.ContainsKey(ParentID) Then
                        childDict.Add(ParentID, New List(Of String))
                    End If
                    childDict(ParentID).Add(job.id)
                End If
                Cache.JobNameIndex.Add(job)
                seq += 1
            Next

            Dim stack As New Stack(Of Job)
            Dim comparer As New JobSorter
            topList.Sort(comparer)
            For Each tjob As Job In topList
                Jobs.Add(tjob)
                stack.Push(tjob)
            Next
            ' Children are pushed in sorted order, so they are processed in reverse, but each
            ' parent's Jobs list is filled before any child is popped and therefore stays sorted.
            Do While stack.Count > 0
                Dim pjob As Job = stack.Pop()
                If childDict.ContainsKey(pjob.id) Then
                    Dim childList As New List(Of Job)
                    For Each cid As String In childDict(pjob.id)
                        Dim cjob As Job = jobDict(cid)
                        If Not cjob Is Nothing Then
                            childList.Add(cjob)
                        End If
                    Next
                    childList.Sort(comparer)
                    For Each cjob As Job In childList
                        pjob.Jobs.Add(cjob)
                        stack.Push(cjob)
                    Next
                End If
            Loop

        End If
    End Sub
    ' Original JobLoad code.
    ' Basically the same algorithm as LoadJobs, which is sped up by using dictionaries.
    Protected Overridable Sub LoadJobs_Orig()
        ' Uses the same parent-chain stack as LoadAccounts, so it depends on children following
        ' their parents in the response, and it does not sort the jobs.
        Dim request As AllJobsQuery = New AllJobsQuery

        request.IncludeInactive = True

        If (request.Execute()) Then
            Dim JobStack As New Stack(Of Job)
            Dim seq As Integer = 0
            For Each xn As Xml.XmlElement In request.Response.SelectNodes( _
               "/QBXML/QBXMLMsgsRs/CustomerQueryRs/CustomerRet")

                Dim job As New Job
                job.id = NodeValue(xn, "ListID")
                job.Name = NodeValue(xn, "Name")
                job.IsActive = NodeValueToBoolean(xn, "IsActive")
                job.FullName = NodeValue(xn, "FullName")
                job.Sequence = seq
                seq += 1

                Cache.JobNameIndex.Add(job)

                Dim ParentID As String = NodeValue(xn, "ParentRef/ListID")

                If String.IsNullOrEmpty(ParentID) Then
                    JobStack.Clear()
                    Jobs.Add(job)
                Else
                    Do While JobStack.Count > 0 AndAlso JobStack.Peek().id <> ParentID
                        JobStack.Pop()
                    Loop
                    If JobStack.Count > 0 Then
                        Dim parent As Job = JobStack.Peek()
                        parent.Jobs.Add(job)
                    End If
                End If

                JobStack.Push(job)
            Next
        End If

    End Sub

    ''' <summary>
    ''' Only top-level expense accounts get a pool, because Accounts holds top-level accounts only.
    ''' </summary>
    Private Sub ReconcileModel()
        ' Make sure we have at least one cost pool for every account.
        For Each acct As Account In Accounts
            If acct.AccountClass = AccountClassEnum.Expense Then
                EnsurePool(acct)
            End If
        Next

        ' Now look for extraneous Accounts (pools with accounts that no longer correspond to accounts)
        ' and remove them.
        Dim redundantPools As New List(Of CostPool)
        ' Pools are removed when they have no account, when their account is a subaccount (Level
        ' above 0) or when the account is no longer an expense. They are collected first because
        ' removing items from CostPools during its For Each would invalidate the enumerator.
        For Each pool As CostPool In CostPools
            If pool.Account Is Nothing OrElse pool.Account.Level > 0 OrElse pool.Account.AccountClass <> AccountClassEnum.Expense Then
                redundantPools.Add(pool)
            End If
        Next

        For Each pool As CostPool In redundantPools
            CostPools.Remove(pool)
        Next

        CostPools.Sort()

    End Sub

    ''' <summary>
    ''' An existing pool for the account is kept unchanged; a new pool takes the account's name and
    ''' a type guessed from that name.
    ''' </summary>
    Private Function EnsurePool(ByVal Account As Account) As CostPool
        Dim pool As CostPool = CostPools.FindPoolForAccount(Account)
        If pool Is Nothing Then
            pool = New CostPool
            pool.Account = Account
            pool.Name = Account.Name
            pool.PoolType = GuessPoolType(Account)
            CostPools.Add(pool)
        End If
        Return pool
    End Function

    ''' <summary>
    ''' Converts the older file with an XSLT stylesheet read from an embedded resource. The resource
    ''' name is built from this type's namespace and Me.Name, which returns the company name. The
    ''' transform is compiled with debugging enabled and with TrustedXslt, which permits the
    ''' document() function and embedded script. Any exception returns False, and the caller then
    ''' treats the model as having no file.
    ''' </summary>
    Private Function ConvertOldModel(ByVal OldFile As String, ByVal NewFile As String) As Boolean
        If (File.Exists(OldFile)) Then

            Try
                ' Load stylesheet from an embedded resource.
                Dim xslhref As String = Me.GetType().Namespace & "." & Me.Name
                Dim asm As System.Reflection.Assembly = System.Reflection.Assembly.GetExecutingAssembly()
                Dim xslstream As IO.Stream = asm.GetManifestResourceStream(xslhref)
                Dim xslreader As XmlTextReader = New XmlTextReader(xslstream)

                Dim x As System.Xml.Xsl.XslCompiledTransform
                x = New Xml.Xsl.XslCompiledTransform(True)
                x.Load(xslreader, Xml.Xsl.XsltSettings.TrustedXslt, New Xml.XmlUrlResolver)
                ' Writes the transformed output to the path of the current-format file.
                x.Transform(OldFile, NewFile)

                Return True
            Catch ex As Exception
                Return False
            End Try
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Does nothing when ModelFile is empty, which happens when no file was found and the company
    ''' has no filename. Write errors are shown to the user instead of being thrown.
    ''' </summary>
    Public Overridable Sub Save()
        If (Not ModelFile = "") Then
            Dim writer As ModelWriter
            Try
                writer = New ModelWriter
                writer.Model = Me
                writer.Filename = ModelFile
                writer.Write()
            Catch ex As Exception
                ExceptionManager.ShowError(ex, "Unable to save the cost mode file.  Please make sure you have permissions to write to the file {0}.", ModelFile)
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Does not change _ModelFile, so a later Save still writes to the previous path.
    ''' </summary>
    Public Overridable Sub SaveAs(ByVal Filename As String)
        Dim writer As ModelWriter
        Try
            writer = New ModelWriter
            writer.Model = Me
            writer.Filename = Filename
            writer.Write()
        Catch ex As Exception
            ExceptionManager.ShowError(ex, "Unable to save the cost mode file.  Please make sure you have permissions to write to the file {0}.", Filename)
        End Try
    End Sub

    ''' <summary>
    ''' The patterns are tried in order with word boundaries, and the first match wins. "Payroll
    ''' Taxes" gives Direct, and "Rent Expense" gives AllocationCenter. A name that matches no
    ''' pattern gives Direct for a cost-of-goods-sold account and Overhead for any other account.
    ''' </summary>
    Private Function GuessPoolType(ByVal Account As Account) As PoolTypeEnum
        ' Guess type for pool based on name of corresponding account.
        If Regex.IsMatch(Account.Name, "\b(?:direct|payroll)\b", RegexOptions.IgnoreCase) Then
            Return PoolTypeEnum.Direct
        ElseIf Regex.IsMatch(Account.Name, "\b(?:fringe|benefits|vacation|holiday|sick|leave)\b", RegexOptions.IgnoreCase) Then
            Return PoolTypeEnum.Fringe
        ElseIf Regex.IsMatch(Account.Name, "\b(?:overhead|oh|o\\h|o/h|other|misc)\b", RegexOptions.IgnoreCase) Then
            Return PoolTypeEnum.Overhead
        ElseIf Regex.IsMatch(Account.Name, "\b(?:facilities|rent|building|physical)\b", RegexOptions.IgnoreCase) Then
            Return PoolTypeEnum.AllocationCenter
        ElseIf Regex.IsMatch(Account.Name, "\b(?:general|administrative|admin|ga|g\\a|g/a|g\s*&\s*a)\b", RegexOptions.IgnoreCase) Then
            Return PoolTypeEnum.GA
        ElseIf Regex.IsMatch(Account.Name, "\b(?:unallowable|unallowed|not\s+allowed|advertising|gift)\b", RegexOptions.IgnoreCase) Then
            Return PoolTypeEnum.Unallowable
        ElseIf Account.AccountType = AccountTypeEnum.costofgoodssold Then
            Return PoolTypeEnum.Direct
        Else
            Return PoolTypeEnum.Overhead
        End If
    End Function
    ''' <summary>
    ''' Collects the id of each pool's own account and the source id of every account-based
    ''' component in its pool and base lists. Duplicates are skipped with List.Contains, and ids are
    ''' kept in the order they are first seen.
    ''' </summary>
    Public Function GetAccountsUsedInRateCalculation() As List(Of String)
        Dim accountList As New List(Of String)
        For Each pool As CostPool In CostPools
            If Not accountList.Contains(pool.Account.id) Then
                accountList.Add(pool.Account.id)
            End If

            For Each comp As CostComponent In pool.PoolComponents
                If TypeOf comp Is AccountBasedComponent Then
                    Dim srcId As String = DirectCast(comp, AccountBasedComponent).SourceId
                    If Not accountList.Contains(srcId) Then
                        accountList.Add(srcId)
                    End If
                End If
            Next

            For Each comp As CostComponent In pool.BaseComponents
                If TypeOf comp Is AccountBasedComponent Then
                    Dim srcId As String = DirectCast(comp, AccountBasedComponent).SourceId
                    If Not accountList.Contains(srcId) Then
                        accountList.Add(srcId)
                    End If
                End If
            Next
        Next
        Return accountList

    End Function
    ''' <summary>
    ''' Resolves the name to an id through the cache's name index, then looks the id up in the
    ''' account tree.
    ''' </summary>
    Public Function FindAccount(ByVal Name As String) As Account
        Dim AccountID As String = Cache.AccountNameIndex.Find(Name)
        If String.IsNullOrEmpty(AccountID) Then
            Return Nothing
        Else
            Return Accounts.Find(AccountID)
        End If
    End Function

    ''' <summary>
    ''' Walks the tree one colon-separated segment at a time, searching only the children of the
    ''' previous match. Example: "Expenses:Rent" finds Expenses at the top level, then Rent under
    ''' it. A segment that is not found returns Nothing at once.
    ''' </summary>
    Public Function FindAccountByFullName(ByVal Name As String) As Account
        Dim Segments As String() = Name.Split(":"c)
        Dim prevList As AccountList = Accounts
        Dim retval As Account = Nothing
        For i As Integer = 0 To Segments.Length - 1
            retval = prevList.FindByName(Segments(i))
            If Not retval Is Nothing Then
                prevList = retval.Accounts
            Else
                Return Nothing
            End If
        Next
        Return retval
    End Function

    ''' <summary>
    ''' Walks the job tree the same way as FindAccountByFullName.
    ''' </summary>
    Public Function FindJobByFullName(ByVal Name As String) As Job
        Dim Segments As String() = Name.Split(":"c)
        Dim prevList As JobList = Jobs
        Dim retval As Job = Nothing
        For i As Integer = 0 To Segments.Length - 1
            retval = prevList.FindByName(Segments(i))
            If Not retval Is Nothing Then
                prevList = retval.Jobs
            Else
                Return Nothing
            End If
        Next
        Return retval
    End Function

    ''' <summary>
    ''' Starts from every job in the flattened tree and keeps the active jobs that are not excluded.
    ''' At most MAX_SELECTED_JOBS of them are returned as they are, even if the list is empty.
    ''' Example: with 6000 active jobs, of which 300 have a contract type above Unassigned, the
    ''' result is those 300. If none qualify, or more than the cap do, the result is a single-item
    ''' list holding the first flattened job.
    ''' </summary>
    Public Function DefaultJobSelection() As List(Of Job)
        Dim OrigList As List(Of Job) = Jobs.Flatten()
        Dim ActiveList As New List(Of Job)
        For Each job As CALTATEC.OBTELIN.Job In OrigList
            If job.IsActive AndAlso Not job.Excluded Then
                ActiveList.Add(job)
            End If
        Next

        If ActiveList.Count <= CostModel.MAX_SELECTED_JOBS Then
            Return ActiveList
        Else
            Dim SignificantList As List(Of Job) = New List(Of Job)
            For Each job As CALTATEC.OBTELIN.Job In ActiveList
                If job.ContractType > ContractTypeEnum.Unassigned Then
                    SignificantList.Add(job)
                End If
            Next
            If SignificantList.Count > 0 AndAlso SignificantList.Count <= CostModel.MAX_SELECTED_JOBS Then
                Return SignificantList
            Else
                Return New List(Of Job) From {OrigList(0)}
            End If
        End If
    End Function

    ''' <summary>
    ''' Takes job ids separated by "|". Ids that are unknown or belong to excluded jobs are skipped,
    ''' and matches are appended to any existing selection without duplicates and then sorted with
    ''' JobSorter. If no id matches and no selection existed, the field stays Nothing, so
    ''' SelectedJobs falls back to the default.
    ''' </summary>
    Public Sub LoadPreviousSelectedJobs(ByVal JobList As String)
        If Not String.IsNullOrEmpty(JobList) Then
            Dim JobIDs As String() = JobList.Split("|"c)
            For Each strJobId As String In JobIDs
                Dim job As Job = Jobs.Find(strJobId)
                If Not job Is Nothing Then
                    ' Excluded jobs are not included in the job selection.
                    If Not job.Excluded Then
                        If _SelectedJobs Is Nothing Then
                            _SelectedJobs = New List(Of Job)()
                        End If
                        If Not _SelectedJobs.Contains(job) Then
                            _SelectedJobs.Add(job)
                        End If
                    End If
                End If
            Next
            If Not (_SelectedJobs Is Nothing) Then
                _SelectedJobs.Sort(New JobSorter())
            End If
        End If
    End Sub
    ''' <summary>
    ''' Loads the account totals for the range through AccountTotalsQuery; CalculateRates calls it
    ''' before reading any component totals.
    ''' </summary>
    Public Overridable Sub CalculateAccountTotals(ByVal DateRange As DateRange)
        Dim accountQuery As New AccountTotalsQuery
        accountQuery.DateRange = DateRange
        accountQuery.LoadData()
    End Sub

    ''' <summary>
    ''' The cache check covers the range and the rate type. For a provisional rate type, totals are
    ''' loaded but no rates are computed and nothing is recorded, so every provisional call reloads
    ''' the totals.
    ''' </summary>
    Public Sub CalculateRates(ByVal DateRange As DateRange, ByVal RateType As RateTypeEnum)
        If Not Cache.QueryExecuted("Rates", DateRange.DateKey, RateType) Then
            CostPools.Sort()
            CalculateAccountTotals(DateRange)
            If RateType <> RateTypeEnum.provisional Then
                For Each pool As CostPool In CostPools
                    If pool.PoolClass = PoolClassEnum.Indirect Then
                        ' Rate is the pool total divided by the base total. Example: 30000 over
                        ' 100000 gives 0.3. A zero base leaves the rate at 0 instead of dividing.
                        Dim numerator As Double = pool.PoolComponents.GetTotal(DateRange, RateType)
                        Dim denominator As Double = pool.BaseComponents.GetTotal(DateRange, RateType)
                        Dim rate As Double = 0
                        If denominator <> 0 Then
                            rate = numerator / denominator
                        End If
                        ' The rate is stored by date range and pool id only, so runs for different
                        ' rate types over the same range write to the same entry.
                        Cache.Rate(DateRange, pool.id) = rate
                    End If
                Next
                Cache.RecordQuery("Rates", DateRange.DateKey, RateType)
            End If
        End If
    End Sub

End Class
