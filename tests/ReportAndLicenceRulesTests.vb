Imports System.IO
Imports SpreadsheetGear

''' <summary>
''' The rules the report and licence classes carry for their callers: JobColumnBuilder's columns
''' for a job tree and the total formulas CostReport writes from their ranges, SubtotalStack's
''' ranges for a report's subtotals, and LicenseManager's LicenseCheckFailed for licence data it
''' cannot read (the other statuses are in LicenceTests).
''' </summary>
Public Class ReportAndLicenceRulesTests
    Implements IDisposable

    Public Sub New()
        AppHost.Start()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        AppHost.Stop()
    End Sub

    ''' <summary>
    ''' The sample's job tree (parents first) in post-order: each job's sub-jobs, then a parent's
    ''' OTHER and TOTAL; the grand TOTAL last. A TOTAL's range indexes the columns it adds up.
    ''' </summary>
    <Fact>
    Public Sub JobColumnBuilderGivesSubJobsThenOtherAndTotalWithTheirRanges()
        Dim Cols As JobColList = New JobColumnBuilder().Build(Services.Model.Jobs.Flatten)
        Assert.Equal({"JOB:Acme Aerospace:Proposal Support", "JOB:Acme Aerospace:Subcontract 2025-07", "OTHER:Acme Aerospace", "TOTAL:Acme Aerospace",
                      "JOB:Army Corps of Engineers:W912DY-25-F-0012", "OTHER:Army Corps of Engineers", "TOTAL:Army Corps of Engineers",
                      "JOB:Navy:N00024-25-C-4101:Option 1", "OTHER:Navy:N00024-25-C-4101", "TOTAL:Navy:N00024-25-C-4101",
                      "JOB:Navy:N00024-25-F-0207", "OTHER:Navy", "TOTAL:Navy", "TOTAL"}, Cols.Select(Function(C) C.Key))
        Assert.Equal({0, 1, 2}, Cols("TOTAL:Acme Aerospace").Range)
        Assert.Equal({7, 8}, Cols("TOTAL:Navy:N00024-25-C-4101").Range)
        Assert.Equal({9, 10, 11}, Cols("TOTAL:Navy").Range)
        Assert.Equal({3, 6, 12}, Cols("TOTAL").Range)
        Assert.False(Cols("TOTAL").Range.IsContiguous)

        ' A single job is one column, with no total.
        Dim Navy As Job = Services.Model.Jobs.Flatten.First(Function(J) J.FullName = "Navy")
        Assert.Equal({"JOB:Navy"}, New JobColumnBuilder().Build(New List(Of Job) From {Navy}).Select(Function(C) C.Key))
    End Sub

    ''' <summary>
    ''' Contract Costs for every job: a total column over adjacent columns gets =SUM(first:last),
    ''' the grand total over scattered ones adds the cells, and both give the row's sum.
    ''' </summary>
    <Fact>
    Public Sub CostReportTotalsUseSumForAdjacentColumnsAndAddsScatteredOnes()
        ReportTests.SetUpModel()
        Services.Model.SelectedJobs = Services.Model.Jobs.Flatten
        Dim Ws As IWorksheet = ReportTests.Open("ContractCosts").Builder.Worksheet
        Dim Row As Integer = ReportTests.Find(Ws, "5010 · Direct Labor")(0)
        Dim Col = Function(Header As String) ReportTests.Find(Ws, Header)(1)
        Dim Cell = Function(Header As String) Ws.Cells(Row, Col(Header))

        Assert.Equal(String.Format("=SUM({0}:{1})", Cell("Total N00024-25-C-4101").Address, Cell("N00024-25-F-0207").Address), Cell("Total Navy").Formula)
        Dim Total As String = Cell("Total").Formula
        Assert.StartsWith("=", Total)
        Assert.DoesNotContain("SUM", Total)
        Assert.Equal({Cell("Total Acme Aerospace").Address, Cell("Total Navy").Address, Cell("W912DY-25-F-0012").Address}.OrderBy(Function(A) A),
                     Total.Substring(1).Split("+"c).OrderBy(Function(A) A))
        Dim Navy As Double = CDbl(Cell("N00024-25-F-0207").Value) + CDbl(Ws.Cells(Row, Col("Option 1")).Value) + CDbl(Cell("N00024-25-C-4101 Other").Value)
        Assert.Equal(Navy, CDbl(Cell("Total Navy").Value), 2)
        Assert.Equal(Navy + CDbl(Cell("Total Acme Aerospace").Value) + CDbl(Cell("W912DY-25-F-0012").Value), CDbl(Cell("Total").Value), 2)
    End Sub

    ''' <summary>
    ''' A nested group's range is its own rows; the enclosing group also takes the row where the
    ''' inner subtotal closes, so it is not contiguous and the report adds its cells one by one.
    ''' </summary>
    <Fact>
    Public Sub SubtotalStackGivesEachGroupItsRowsAndTheOuterOneTheInnerSubtotal()
        Dim St As New SubtotalStack
        St.BeginGroup("Payroll", 5)
        St.ContinueGroup(6)
        St.BeginGroup("Direct Labor")
        St.ContinueGroup(8)
        St.ContinueGroup(9)
        Dim Inner As IntegerRange = St.EndGroup(10)
        Assert.Equal("Direct Labor", Inner.Name)
        Assert.Equal({8, 9}, Inner)
        Assert.True(Inner.IsContiguous)
        Dim Outer As IntegerRange = St.EndGroup(12)
        Assert.Equal("Payroll", Outer.Name)
        Assert.Equal({5, 6, 10}, Outer)
        Assert.False(Outer.IsContiguous)
        ' With no group open a row is dropped.
        St.ContinueGroup(13)
        St.BeginGroup("Next", 14)
        Assert.Equal({14}, St.EndGroup(15))
    End Sub

    ''' <summary>
    ''' Licence data in the company that does not parse is LicenseCheckFailed, with no licence and
    ''' the message the program shows.
    ''' </summary>
    <Fact>
    Public Sub UnreadableLicenceDataIsLicenseCheckFailed()
        Dim Doc As New XmlDocument
        Doc.LoadXml("<License id=""test"" FeatureLevel=""10"" ProductName=""OBTELIN"" SystemKey=""" & SystemKeyGenerator.CreateKey & """ Version=""2"" IsTrial=""False"" MaxDays=""365"" Issued=""" &
                    Today.ToString("yyyy-MM-dd") & """ CompanyName=""" & Services.Model.Company.Name & """/>")
        Dim lm As New LicenseManager
        lm.Load()
        lm.SaveOldLicense()
        lm.LoadDocument(Doc)
        Assert.True(lm.SaveToQB, lm.LastErrorMessage)
        Assert.Equal(LicenseManager.StatusEnum.OK, lm.Load)

        Dim Company As New XmlDocument
        Company.Load(AppHost.CompanyFile)
        Dim Value As XmlNode = Company.SelectSingleNode("//CompanyRet/DataExtRet[DataExtName='OBTELINLicense']/DataExtValue")
        Value.InnerText = Value.InnerText.Replace("FeatureLevel=10", "FeatureLevel=ten")
        Company.Save(AppHost.CompanyFile)
        File.SetLastWriteTimeUtc(AppHost.CompanyFile, Date.UtcNow.AddSeconds(5))

        Assert.Equal(LicenseManager.StatusEnum.LicenseCheckFailed, lm.Load)
        Assert.Null(lm.License)
        Assert.Equal("Unable to read the OBTELIN activation from the QuickBooks company file.", lm.ResponseMessage)
    End Sub
End Class
