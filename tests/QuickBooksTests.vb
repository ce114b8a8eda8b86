Imports System.IO

''' <summary>
''' The library's own classes against QuickBooks: the queries, CostModel.Load and CalculateRates
''' answer from a copy of the sample company. Expected values are read from that company XML.
''' </summary>
Public Class QuickBooksTests
    Implements IDisposable

    ''' <summary>
    ''' The sample company's XML, loaded afresh for each test. Every expected value is read from it
    ''' rather than written into the test.
    ''' </summary>
    ReadOnly Company As New XmlDocument
    ''' <summary>
    ''' January 1 to November 30, 2026, with both ends counted, since Posted compares with &gt;= and
    ''' &lt;=.
    ''' </summary>
    Shared ReadOnly Period As New DateRange(#1/1/2026#, #11/30/2026#)

    ''' <summary>
    ''' Starts the host first, then loads the company file the host works from.
    ''' </summary>
    Public Sub New()
        AppHost.Start()
        Company.Load(AppHost.CompanyFile)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        AppHost.Stop()
    End Sub

    ''' <summary>
    ''' Returns the inner text of every node matching XPath, in document order.
    ''' </summary>
    Private Function Texts(XPath As String, Doc As XmlNode) As List(Of String)
        Return Doc.SelectNodes(XPath).Cast(Of XmlNode).Select(Function(N) N.InnerText).ToList
    End Function

    ''' <summary>The company file's full name of a list element (account or job).</summary>
    Private Function FullName(ListID As String) As String
        ' Climbs the ParentRef links to build the colon-joined path: an account Travel whose
        ' parent is Direct Costs gives "Direct Costs:Travel". A ListID matching no element leaves
        ' E as Nothing, and the call fails.
        Dim E As XmlNode = Company.SelectSingleNode("//*[ListID='" & ListID & "']")
        Dim Parent As XmlNode = E.SelectSingleNode("ParentRef/ListID")
        Return If(Parent Is Nothing, "", FullName(Parent.InnerText) & ":") & E("Name").InnerText
    End Function

    ''' <summary>The sum of the Posting lines to the account or its sub-accounts (and the job, when given) in Period.</summary>
    Private Function Posted(AccountId As String, Optional JobId As String = Nothing) As Double
        Dim Account As String = FullName(AccountId), Job As String = If(JobId Is Nothing, Nothing, FullName(JobId))
        ' Adding ":" to both sides makes the prefix test match whole name segments. "Overhead"
        ' matches "Overhead" and "Overhead:Utilities" but not "Overhead Two". Amounts parse with
        ' the invariant culture, so "8000.00" reads the same under any locale.
        Return Company.SelectNodes("//Posting").Cast(Of XmlElement).
            Where(Function(P) (P.GetAttribute("account") & ":").StartsWith(Account & ":") AndAlso (Job Is Nothing OrElse P.GetAttribute("job") = Job) AndAlso
                       Date.Parse(P.GetAttribute("date")) >= Period.Start AndAlso Date.Parse(P.GetAttribute("date")) <= Period.End).
            Sum(Function(P) Double.Parse(P.GetAttribute("amount"), Globalization.CultureInfo.InvariantCulture))
    End Function

    ''' <summary>
    ''' Runs a query, requires success with status "Info" and returns the response XML.
    ''' </summary>
    Private Shared Function Run(Q As Query) As XmlDocument
        Assert.True(Q.Execute)
        Assert.Equal("Info", Q.ResponseStatus)
        Return Q.Response
    End Function

    <Fact>
    Public Sub ListQueriesAnswerTheCompanyListsActiveOnlyUnlessAskedAndParentsFirst()
        Assert.Equal(Texts("//CompanyRet/CompanyName", Company), Texts("//CompanyRet/CompanyName", Run(New CompanyQuery)))

        Dim Accounts As XmlDocument = Run(New AllAccountsQuery)
        ' Exactly the active accounts come back. Both sides are sorted here, so order is checked
        ' separately below.
        Assert.Equal(Texts("//AccountRet[IsActive='true']/ListID", Company).OrderBy(Function(S) S), Texts("//AccountRet/ListID", Accounts).OrderBy(Function(S) S))
        Dim Ids As List(Of String) = Texts("//AccountRet/ListID", Accounts)
        For Each A As XmlElement In Accounts.SelectNodes("//AccountRet[ParentRef]")
            ' Each sub-account must come after its parent in the response.
            Assert.True(Ids.IndexOf(A.SelectSingleNode("ParentRef/ListID").InnerText) < Ids.IndexOf(A("ListID").InnerText))
        Next

        Assert.Equal(Texts("//CustomerRet[IsActive='true']/ListID", Company), Texts("//CustomerRet/ListID", Run(New AllJobsQuery)))
        ' By default only active jobs come back, in the company's order; with IncludeInactive,
        ' every customer does.
        Assert.Equal(Texts("//CustomerRet/ListID", Company), Texts("//CustomerRet/ListID", Run(New AllJobsQuery With {.IncludeInactive = True})))
        Assert.Equal(Texts("//EmployeeRet[IsActive='true']/Name", Company), Texts("//EmployeeRet/Name", Run(New EmployeeQuery)))
    End Sub

    <Fact>
    Public Sub ReportQueriesGiveTheJobAndLaborAmountsOfThePostings()
        Dim Labor As Account = Services.Model.Accounts.Flatten.First(Function(A) A.AccountNumber = "5010")
        Dim Job As Job = Services.Model.Jobs.Flatten.First(Function(J) J.FullName = "Navy:N00024-25-F-0207")
        Dim Q As New JobAccountQuery With {.DateRange = Period}
        Q.LoadData()
        Dim Expected As Double = Posted(Labor.id, Job.id)
        Assert.NotEqual(0.0, Expected)
        ' The job's labor amount loaded into Services.Data must equal the posting sum, to 2
        ' decimal places.
        Assert.Equal(Expected, Services.Data.JobAccountAmount(Period, Job.id, Labor.id), 2)

        ' Direct labor by customer: the report's total is every posting to the flagged account.
        Labor.ReportingCategory = ReportingCategoryFlags.DirectLabor
        ' Once flagged as direct labor, the account's whole posted amount appears in the report
        ' total.
        Dim R As XmlDocument = Run(New LaborDistDirectQuery With {.DateRange = Period})
        Dim Total As XmlElement = R.SelectSingleNode("//ReportData/TotalRow")
        ' The amount column is found by its type in ColDesc, and its value is then read from the
        ' total row by that column id.
        Dim AmountCol As String = R.SelectSingleNode("//ColDesc[ColType='Amount']/@colID").Value
        Assert.Equal(Posted(Labor.id), CDbl(Total.SelectSingleNode("ColData[@colID='" & AmountCol & "']/@value").Value), 2)
    End Sub

    <Fact>
    Public Sub CostModelLoadGivesTheCompanyItsAccountTreeAndJobs()
        ' A fresh model rather than Services.Model, so the load is checked from a clean start.
        Dim M As New CostModel
        M.Load()
        Assert.Equal(Company.SelectSingleNode("//CompanyRet/CompanyName").InnerText, M.Company.Name)
        Dim Accounts As List(Of Account) = M.Accounts.Flatten
        Assert.Equal(Texts("//AccountRet[IsActive='true']/ListID", Company).OrderBy(Function(S) S), Accounts.Select(Function(A) A.id).OrderBy(Function(S) S))
        For Each A As XmlElement In Company.SelectNodes("//AccountRet[ParentRef and IsActive='true']")
            Dim Child As Account = Accounts.Single(Function(X) X.id = A("ListID").InnerText)
            Assert.Equal(A.SelectSingleNode("ParentRef/ListID").InnerText, Child.ParentAccountId)
            ' Flatten lists each parent before its children.
            Assert.True(Accounts.IndexOf(Child.ParentAccount) < Accounts.IndexOf(Child))
        Next
        Dim Jobs As List(Of Job) = M.Jobs.Flatten
        For Each C As XmlElement In Company.SelectNodes("//CustomerRet[IsActive='true']")
            Dim J As Job = Jobs.Single(Function(X) X.id = C("ListID").InnerText)
            ' A top-level job may give Nothing or "" as its parent id; both count as no parent.
            Assert.Equal(If(C.SelectSingleNode("ParentRef/ListID")?.InnerText, ""), If(J.ParentJobId, ""))
        Next
    End Sub

    <Fact>
    Public Sub CalculateRatesGivesPoolTotalOverBaseTotalFromThePostings()
        Dim M As CostModel = Services.Model
        Dim Labor As Account = M.Accounts.Flatten.First(Function(A) A.AccountNumber = "5010")
        Dim Fringe As CostPool = M.CostPools.Cast(Of CostPool).First(Function(P) P.PoolType = PoolTypeEnum.Fringe)
        ' Labor becomes Fringe's base component here.
        Fringe.AddBaseComponentFrom(Labor)
        ' The pool is its account's subtree plus its components (none in the sample's default model).
        Dim PoolTotal As Double = Posted(Fringe.Account.id) + Fringe.PoolComponents.Cast(Of CostComponent).Sum(Function(C) Posted(C.OriginalAccount.id))
        M.CalculateRates(Period, RateTypeEnum.Actual)
        Assert.NotEqual(0.0, PoolTotal)
        ' The rate is the pool total over the base total: a pool of 3,000 over labor of 10,000
        ' gives 0.3. It is checked to 9 decimal places.
        Assert.Equal(PoolTotal / Posted(Labor.id), Fringe.GetRate(Period, RateTypeEnum.Actual), 9)
    End Sub

    ''' <summary>
    ''' An unknown ListID: QuickBooks refuses the add, AddAccount gives no id and ResponseMessage
    ''' says why (what the setup wizard shows), and the company file is unchanged.
    ''' </summary>
    <Fact>
    Public Sub AnUnknownListIdReachesTheErrorPath()
        ' The file text before and after is compared to show that the refused add wrote nothing.
        Dim Before As String = File.ReadAllText(AppHost.CompanyFile)
        Dim Q As New AccountAddQuery With {.ParentId = "DEADBEEF-0000000000", .AccountName = "Orphan", .AccountNumber = "9999", .AccountType = "Expense"}
        ' AddAccount returns "" when the add is refused.
        Assert.Equal("", Q.AddAccount)
        Assert.Equal("Error", Q.ResponseStatus)
        Assert.Contains("DEADBEEF-0000000000", Q.ResponseMessage)
        Assert.Equal(Before, File.ReadAllText(AppHost.CompanyFile))
    End Sub
End Class
