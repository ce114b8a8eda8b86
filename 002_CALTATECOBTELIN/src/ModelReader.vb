' Loads a saved cost-model XML document into an existing CostModel, filling in cost pools, job and
' account settings, and the components that make up each pool's pool side and base side. Read
' loads the file, or Read with a document is handed one. ReadDocument builds the namespace manager
' that every XPath query shares. ReadModel then runs the section readers in a fixed order: pools
' come first, because value-based components look up their source pool in the model and components
' attach to pools by id. Jobs and accounts are only updated, never created, and problems that
' don't stop the read are collected in Issues.
Imports System.Xml
Imports System.Xml.XPath
Public Class ModelReader
    Private _Model As CostModel
    Private _Filename As String
    ''' <summary>
    ''' True only while ReadDocument runs ReadModel; during that time the Model and Filename setters
    ''' do nothing, so the target can't change mid-read.
    ''' </summary>
    Private _IsOpen As Boolean
    ''' <summary>
    ''' doc and nm are set by ReadDocument and used by every Read* method, so those methods can only
    ''' run after it.
    ''' </summary>
    Private doc As System.Xml.XmlDocument
    Private nm As XmlNamespaceManager

    ''' <summary>
    ''' Created lazily by Issues and never cleared, so messages build up across several reads with
    ''' the same reader.
    ''' </summary>
    Private _Issues As List(Of String)

    Public Property Model() As CostModel
        Get
            Return _Model
        End Get
        Set(ByVal value As CostModel)
            If (_IsOpen) Then Exit Property
            _Model = value
        End Set
    End Property

    Public Property Filename() As String
        Get
            ' In VB a Nothing string compares equal to "", so both an unset and an empty name fall
            ' back to the model's ModelFile.
            If _Filename = "" Then
                If _Model Is Nothing Then
                    Return String.Empty
                Else
                    Return _Model.ModelFile
                End If
            Else
                Return _Filename
            End If
        End Get
        Set(ByVal value As String)
            If (_IsOpen) Then Exit Property
            _Filename = value
        End Set
    End Property

    Public ReadOnly Property Issues() As List(Of String)
        Get
            If _Issues Is Nothing Then
                _Issues = New List(Of String)
            End If
            Return _Issues
        End Get
    End Property

    Public Sub Read()
        If Model Is Nothing Then
            Throw New Exception("No cost model supplied to cost model reader")
        End If

        If String.IsNullOrEmpty(Filename) Then
            Throw New Exception("Cannot read model - no filename provided")
        End If

        ' A missing file is not an error: the method returns without touching the model or adding
        ' an issue.
        If (IO.File.Exists(Filename)) Then
            Dim d As New System.Xml.XmlDocument
            ' Clearing XmlResolver stops the load from fetching external DTDs or entities the file
            ' refers to.
            d.XmlResolver = Nothing
            d.Load(Filename)
            ReadDocument(d)
        End If
    End Sub

    ''' <summary>
    ''' Skips the file checks. ReadCostPool can delete pool elements, so the caller's document may
    ''' be changed by the read.
    ''' </summary>
    Public Sub Read(ByVal Model As CostModel, ByVal Document As System.Xml.XmlDocument)
        Me.Model = Model
        ReadDocument(Document)

    End Sub

    Public Sub ReadDocument(ByVal Document As System.Xml.XmlDocument)
        doc = Document
        nm = New XmlNamespaceManager(doc.NameTable)

        ' Without this prefix, the cm: in every XPath below is undefined and SelectNodes throws.
        nm.AddNamespace(CostModel.NAMESPACE_PREFIX, CostModel.NAMESPACE_URI)

        _IsOpen = True
        ReadModel()
        _IsOpen = False
    End Sub


    Private Sub ReadModel()

        ' ReadComponents looks pools up in _Model.CostPools, which ReadCostPools has just rebuilt,
        ' so this order must hold.
        ReadCostPools()
        ReadJobs()
        ReadComponents()
        ReadAccounts()

        If Not _Model Is Nothing AndAlso _
           Not _Model.CostPools Is Nothing AndAlso _
           _Model.CostPools.Count > 1 Then
            _Model.CostPools.Sort()
        End If

    End Sub

    Private Sub ReadCostPools()
        ' Pools are rebuilt from scratch, so any pools already in the model are discarded.
        _Model.CostPools.Clear()

        For Each xPool As System.Xml.XmlElement In doc.SelectNodes("/cm:CostModel/cm:CostPools/cm:CostPool", nm)
            ReadCostPool(xPool)
        Next

    End Sub

    Private Sub ReadCostPool(ByVal xPool As System.Xml.XmlElement)
        Dim id As String = xPool.GetAttribute("id")
        Dim accountId As String = xPool.GetAttribute("AccountId")

        ' A pool with no id or no AccountId is skipped silently; one whose account isn't in the
        ' model is recorded as an issue.
        If Not String.IsNullOrEmpty(id) AndAlso _
           Not String.IsNullOrEmpty(accountId) Then
            Dim account As Account = Model.Accounts.Find(accountId)
            If (account Is Nothing) Then
                AddIssue("Unable to find the account referenced by the cost pool {0}.  The pool has been removed from the rate model.", xPool.GetAttribute("Name"))
                ' The element is also deleted from the document, so the later query in
                ' ReadComponents no longer sees it.
                xPool.ParentNode.RemoveChild(xPool)
                Exit Sub
            Else
                Dim pool As CostPool = _Model.CostPools.Add(New CostPool)
                pool.id = id
                pool.Account = account

                ' A missing or unrecognised PoolType falls back to Unallowable instead of failing
                ' the read.
                If (xPool.GetAttribute("PoolType") = "") Then
                    pool.PoolType = PoolTypeEnum.Unallowable
                Else
                    Try
                        pool.PoolType = CInt([Enum].Parse(GetType(PoolTypeEnum), xPool.GetAttribute("PoolType")))
                    Catch ex As Exception
                        pool.PoolType = PoolTypeEnum.Unallowable
                    End Try
                End If

                ' Both attributes feed ProvisionalRate, and ProvisionalRate is applied second, so
                ' it wins: BillingRate "0.2" with ProvisionalRate "0.25" leaves 0.25. Double.Parse
                ' is unguarded, so a non-numeric value ends the read with an exception.
                If Not xPool.GetAttribute("BillingRate") = "" Then pool.ProvisionalRate = Double.Parse(xPool.GetAttribute("BillingRate"))
                If Not xPool.GetAttribute("ProvisionalRate") = "" Then pool.ProvisionalRate = Double.Parse(xPool.GetAttribute("ProvisionalRate"))

                If Not xPool.GetAttribute("ShortName") = "" Then
                    pool.ShortName = xPool.GetAttribute("ShortName")
                End If
                ' Only the exact text "True" enables UseForCOM; "true" or a missing attribute
                ' gives False.
                If (xPool.GetAttribute("UseForCOM") = "True") Then
                    pool.UseForCOM = True
                Else
                    pool.UseForCOM = False
                End If
                ' GetAttribute returns "" for a missing attribute, so AllocationUnits becomes the
                ' empty string.
                pool.AllocationUnits = xPool.GetAttribute("AllocationUnits")


                '------------------ Read Base and Pool Components are read in ReadComponents
            End If
        End If

    End Sub

    Private Sub ReadJobs()
        ' The // step finds Job elements at any depth under Jobs, so both nested and flat layouts
        ' read.
        For Each xJob As System.Xml.XmlElement In doc.SelectNodes("/cm:CostModel/cm:Jobs//cm:Job", nm)
            ReadJob(xJob)
        Next

    End Sub

    Private Sub ReadJob(ByVal xJob As XmlElement)
        Dim id As String = xJob.GetAttribute("id")
        If String.IsNullOrEmpty(id) Then Exit Sub

        ' Only jobs already in the model are updated; unknown ids are ignored.
        Dim job As Job = Model.Jobs.Find(id)
        If job Is Nothing Then Exit Sub
        If Not xJob.GetAttribute("ContractType") = "" Then
            ' An unknown ContractType name is not caught, unlike the dates and amounts below, and
            ' it aborts the read.
            job.ContractType = [Enum].Parse(GetType(ContractTypeEnum), xJob.GetAttribute("ContractType"))
        End If

        ' These three are always assigned, so a missing attribute sets the value to "".
        job.ContractDescription = xJob.GetAttribute("ContractDescription")
        job.ContractNumber = xJob.GetAttribute("ContractNumber")
        job.JobNumber = xJob.GetAttribute("JobNumber")


        ' An unparseable date leaves the job's previous date in place, while a bad amount below
        ' falls back to 0.
        If Not xJob.GetAttribute("InceptionDate") = "" Then
            Try
                job.InceptionDate = Date.Parse(xJob.GetAttribute("InceptionDate"))
            Catch ex As Exception

            End Try
        End If

        If Not xJob.GetAttribute("ExpirationDate") = "" Then
            Try
                job.ExpirationDate = Date.Parse(xJob.GetAttribute("ExpirationDate"))
            Catch ex As Exception

            End Try
        End If

        If Not xJob.GetAttribute("TotalFundedAmount") = "" Then
            Try
                job.TotalFundedAmount = Double.Parse(xJob.GetAttribute("TotalFundedAmount"))
            Catch ex As Exception
                job.TotalFundedAmount = 0
            End Try
        End If

        If Not xJob.GetAttribute("ContractCeiling") = "" Then
            Try
                job.ContractCeiling = Double.Parse(xJob.GetAttribute("ContractCeiling"))
            Catch ex As Exception
                job.ContractCeiling = 0
            End Try
        End If

        ' As with UseForCOM, only "True" marks the job excluded; anything else clears the flag.
        If (xJob.GetAttribute("Excluded") = "True") Then
            job.Excluded = True
        Else
            job.Excluded = False
        End If

        ' Each item adds an account/amount pair; Amount must be present and numeric, since
        ' Decimal.Parse is unguarded.
        For Each xItem As System.Xml.XmlElement In xJob.SelectNodes("cm:Estimate/cm:Item", nm)
            Dim account As String = xItem.GetAttribute("Account")
            Dim amount As Decimal = Decimal.Parse(xItem.GetAttribute("Amount"))
            job.DirectCostEstimate.Add(account, amount)
        Next

    End Sub

    Private Sub ReadAccounts()
        ' Accounts can nest, so // picks up every level.
        For Each xAccount As System.Xml.XmlElement In doc.SelectNodes("/cm:CostModel/cm:Accounts//cm:Account", nm)
            ReadAccount(xAccount)
        Next

    End Sub

    Private Sub ReadAccount(ByVal xAccount As XmlElement)
        Dim id As String = xAccount.GetAttribute("id")
        If String.IsNullOrEmpty(id) Then Exit Sub

        Dim acct As Account = Model.Accounts.Find(id)
        If (acct Is Nothing) Then Exit Sub

        ' ReportingCategory is applied only to expense accounts; on other accounts the attribute
        ' is ignored.
        If (xAccount.HasAttribute("ReportingCategory") AndAlso acct.AccountClass = AccountClassEnum.Expense) Then
            acct.ReportingCategory = Integer.Parse(xAccount.GetAttribute("ReportingCategory"))
        End If
        If (xAccount.HasAttribute("ShowSeparatelyOnScheduleH")) Then
            ' Boolean.Parse accepts "True" or "False" in any case but throws on anything else,
            ' including an empty value.
            acct.ShowSeparatelyOnScheduleH = Boolean.Parse(xAccount.GetAttribute("ShowSeparatelyOnScheduleH"))
        End If
        If (xAccount.HasAttribute("BudgetingMethod")) Then
            acct.BudgetingMethod = [Enum].Parse(GetType(BudgetingMethodEnum), xAccount.GetAttribute("BudgetingMethod"))
        End If

    End Sub


    Private Sub ReadComponents()

        ' Every component is built first and keyed by id, then attached to pools. The same object
        ' goes into every pool list that names its id.
        Dim lComponents As Dictionary(Of String, CostComponent) = GetComponentList()

        Dim pool As CostPool

        For Each xPool As System.Xml.XmlElement In doc.SelectNodes("/cm:CostModel/cm:CostPools/cm:CostPool", nm)
            pool = _Model.CostPools.Item(xPool.GetAttribute("id"))

            ' A pool element with no matching pool in the model has its component lists skipped.
            If Not pool Is Nothing Then
                For Each xPoolComponent As XmlElement In xPool.SelectNodes("cm:PoolComponents/cm:Component", nm)
                    ' Ids that GetComponentList couldn't resolve are dropped here without an
                    ' issue.
                    If lComponents.ContainsKey(xPoolComponent.GetAttribute("id")) Then
                        pool.PoolComponents.Add(lComponents(xPoolComponent.GetAttribute("id")))
                    End If
                Next

                For Each xBaseComponent As XmlElement In xPool.SelectNodes("cm:BaseComponents/cm:Component", nm)
                    If lComponents.ContainsKey(xBaseComponent.GetAttribute("id")) Then
                        pool.BaseComponents.Add(lComponents(xBaseComponent.GetAttribute("id")))
                    End If
                Next
            End If

        Next

    End Sub

    Private Function GetComponentList() As Dictionary(Of String, CostComponent)
        Dim dc As New Dictionary(Of String, CostComponent)

        Dim pool As CostPool
        ' The // queries gather components from every pool's lists at once. Value-based components
        ' take their source pool by SourceId, which is why pools must be read first.
        For Each xComponent As System.Xml.XmlElement In doc.SelectNodes("//cm:Component[@SourceType='Value']", nm)
            pool = _Model.CostPools.Item(xComponent.GetAttribute("SourceId"))
            If (pool Is Nothing) Then
                AddIssue("Can't find cost pool for value based component {0}", xComponent.GetAttribute("Name"))
            Else
                Dim c As New ValueBasedComponent
                c.id = xComponent.GetAttribute("id")
                c.Source = pool
                If xComponent.GetAttribute("Value") <> "" Then
                    c.Value = Double.Parse(xComponent.GetAttribute("Value"))
                End If
                c.Units = xComponent.GetAttribute("Units")
                ' Dictionary.Add throws on a repeated key, so component ids must be unique across
                ' the whole document.
                dc.Add(c.id, c)
            End If
        Next

        Dim account As Account
        For Each xComponent As System.Xml.XmlElement In doc.SelectNodes("//cm:Component[@SourceType='Account']", nm)
            account = _Model.Accounts.Find(xComponent.GetAttribute("SourceId"))
            If (account Is Nothing) Then
                AddIssue("Can't find account for component {0}", xComponent.GetAttribute("Name"))
            Else
                Dim c As New AccountBasedComponent
                c.id = xComponent.GetAttribute("id")
                c.Source = account
                dc.Add(c.id, c)
            End If
        Next

        ' Now get the components that are dependent on  other components.
        ' we need to do this in multiple passes, as the components can be in any order
        Dim l As New List(Of Object)
        ' A component whose source is already in dc is built at once; the others wait in l for the
        ' retry passes.
        For Each xComponent As System.Xml.XmlElement In doc.SelectNodes("//cm:Component[@SourceType='Component']", nm)
            Dim sourceid As String = xComponent.GetAttribute("SourceId")
            If dc.ContainsKey(sourceid) Then
                Dim c As New ComponentBasedComponent
                c.id = xComponent.GetAttribute("id")
                c.Source = dc.Item(sourceid)
                dc.Add(c.id, c)
            Else
                l.Add(xComponent)
            End If
        Next

        If l.Count > 0 Then

            Dim iAttempts As Integer = 0

            ' Makes up to three passes over the waiting list. Each pass builds the entries whose
            ' source has since appeared and sets them to Nothing. foundSource stays True only if
            ' nothing was left unresolved, which ends the loop early. Take components C, B, A
            ' listed in that order, where C's source is B, B's is A, and A's is an account
            ' component: the first scan builds A, pass 1 builds B, and pass 2 builds C and exits.
            ' Anything still waiting after three passes is left out of the result.
            Do Until iAttempts = 3
                iAttempts += 1
                Dim foundSource As Boolean = True

                For i As Integer = 0 To l.Count - 1
                    If Not l(i) Is Nothing Then
                        Dim xComponent As System.Xml.XmlElement = l(i)
                        Dim sourceid As String = xComponent.GetAttribute("SourceId")
                        If dc.ContainsKey(sourceid) Then
                            Dim c As New ComponentBasedComponent

                            c.id = xComponent.GetAttribute("id")
                            c.Source = dc.Item(sourceid)
                            dc.Add(c.id, c)
                            l(i) = Nothing
                        Else
                            foundSource = False
                        End If

                    End If
                Next
                If foundSource Then Exit Do

            Loop

        End If

        Return dc

    End Function

    Private Sub AddIssue(ByVal Message As String, ByVal ParamArray Parms() As Object)
        ' Message uses String.Format placeholders, with {0} taking the first element of Parms.
        Issues.Add(String.Format(Message, Parms))
    End Sub
End Class
