' Builds a SpreadsheetGear sheet of contract amounts with one column per JobColumnBuilder column.
' OnBuildReport picks the jobs and writes a multi-row header. The subclass's WriteData then writes
' sections downward from the shared row cursor r. Finally, redundant columns are removed and total
' columns are filled with formulas. Each section stores its total row in a field so later sections
' can refer to it by address, which fixes the order in which sections are written.
Imports System.Text


Public MustInherit Class CostReport
  Inherits Report

  Protected ws As SpreadsheetGear.IWorksheet
  ''' <summary>
  ''' Section total rows are set as each section is written and read by WriteTotalCosts and WritePL;
  ''' they stay 0 until then.
  ''' </summary>
  Protected DirectTotalRow As Integer = 0
  Protected IndirectTotalRow As Integer = 0
  Protected CostTotalRow As Integer = 0
  Protected RevenueTotalRow As Integer = 0
  ''' <summary>
  ''' Index i in this list matches sheet column FirstJobCol + i; DeleteEmptyColumns keeps the two in
  ''' step by deleting sheet columns along with list entries.
  ''' </summary>
  Protected JobCols As JobColList


  Public ReadOnly Property NameCol() As Integer
    Get
      Return FirstHeaderCol
    End Get
  End Property

  Public ReadOnly Property RateCol() As Integer
    Get
      Return NameCol + 1
    End Get
  End Property

  ''' <summary>
  ''' Columns run name, rate, then jobs; the HeaderCols = 2 set in OnBuildReport counts the first
  ''' two.
  ''' </summary>
  Public ReadOnly Property FirstJobCol() As Integer
    Get
      Return RateCol + 1
    End Get
  End Property

  Public Overrides Sub OnInitParameters()

  End Sub

  Public Overrides ReadOnly Property SupportsMultipleJobs() As Boolean
    Get
      Return True
    End Get
  End Property

  Public Overrides ReadOnly Property SupportsRateType() As Boolean
    Get
      Return True
    End Get
  End Property


  ''' <summary>
  ''' Computes pool rates for the date range and rate type and loads job account data, then reports
  ''' success unconditionally.
  ''' </summary>
  Public Overrides Function Calculate() As Boolean

    Model.CalculateRates(Me.DateRange, Me.RateType)

    Dim jobquery As New JobAccountQuery With {.DateRange = Me.DateRange}
    jobquery.LoadData()

    Return True

  End Function

  Public Overrides Sub OnBuildReport()

    ws = Workbook.Worksheets(0)

    ' JobCols must exist before the header and data use it, and LastDataRow must be set before the
    ' column passes read rows FirstDataRow..LastDataRow.
    GetJobCols()
    HeaderCols = 2
    DataCols = JobCols.Count

    r = FirstHeaderRow
    WriteHeader()

    WriteData()
    LastDataRow = r

    ' Columns are removed before totals are calculated so the formulas use the final column
    ' positions.
    DeleteEmptyColumns()
    CalculateTotalColumns()

  End Sub

  Protected Overridable Sub GetJobCols()
    Dim jcbuilder As New JobColumnBuilder()

    ' With no jobs selected, falls back to the first active job, or to the first job if none is
    ' active; with an empty model the selection stays empty.
    If SelectedJobs.Count = 0 AndAlso Model.Jobs.Count > 0 Then
      ' Default should be to take the first open job
      For i As Integer = 0 To Model.Jobs.Count - 1
        If Model.Jobs(i).IsActive Then
          SelectedJobs.Add(Model.Jobs(i))
          Exit For
        End If
      Next
      If SelectedJobs.Count = 0 Then
        SelectedJobs.Add(Model.Jobs(0))
      End If
    End If

    JobCols = jcbuilder.Build(SelectedJobs)

  End Sub

  Protected Overridable Sub WriteHeader()
    ' There is one header row per name level. For NameParts {"A","B"}, "A" goes in LastHeaderRow
    ' and "B" one row above, and only that top part gets "Other" or "Total" added.
    HeaderRows = JobCols.MaxLevel + 1
    Dim c As Integer = FirstJobCol
    For Each col As JobCol In JobCols
      If col.Job Is Nothing Then
        ws.Cells(LastHeaderRow, c).Value = "Total"
      Else
        Dim parts As String() = col.Job.NameParts
        For i As Integer = 0 To parts.Length - 1
          If i < parts.Length - 1 Then
            ws.Cells(LastHeaderRow - i, c).Value = StringUtil.ReportText(parts(i), True)
          Else
            If col.Type = "OTHER" Then
              ws.Cells(LastHeaderRow - i, c).Value = String.Format("{0} Other", parts(i))
            Else
              If col.Type = "TOTAL" Then
                ws.Cells(LastHeaderRow - i, c).Value = String.Format("Total {0}", parts(i))
              Else
                ws.Cells(LastHeaderRow - i, c).Value = StringUtil.ReportText(parts(i), False)
              End If
            End If
          End If
        Next
      End If
      c += 1
    Next

    r = LastHeaderRow + 1

    ws.Cells(FirstHeaderRow, FirstJobCol, LastHeaderRow, LastCol).HorizontalAlignment = SpreadsheetGear.HAlign.Center
    ws.Cells(LastHeaderRow, FirstJobCol, LastHeaderRow, LastCol).Font.Underline = SpreadsheetGear.UnderlineStyle.Single

  End Sub

  Public Overridable Sub CalculateTotalColumns()
    For i As Integer = 0 To JobCols.Count - 1
      Dim totalcol As JobCol = JobCols(i)
      ' Range holds offsets from FirstJobCol of the columns that a total adds up; an empty range
      ' gets no formula.
      If totalcol.Type = "TOTAL" AndAlso totalcol.Range.Count <> 0 Then
        Dim wscol As Integer = FirstJobCol + i
        ' This loop's r is a local variable, so the report's row cursor does not move.
        For r As Integer = FirstDataRow To LastDataRow
          Dim formula As New StringBuilder
          ' Offsets {0,1,2} become one SUM over a cell range. Offsets {0,2} become "=first+third",
          ' because a range would also take in the middle column.
          If totalcol.Range.IsContiguous Then
            formula.Append("=SUM(")
            formula.Append(ws.Cells(r, FirstJobCol + totalcol.Range.First).Address)
            formula.Append(":")
            formula.Append(ws.Cells(r, FirstJobCol + totalcol.Range.Last).Address)
            formula.Append(")")
          Else
            For j As Integer = 0 To totalcol.Range.Count - 1
              If j = 0 Then
                formula.Append("=")
              Else
                formula.Append("+")
              End If
              formula.Append(ws.Cells(r, FirstJobCol + totalcol.Range(j)).Address)
            Next
          End If
          ws.Cells(r, wscol).Formula = formula.ToString
        Next
      End If
    Next
  End Sub

  Public Overridable Sub DeleteEmptyColumns()
    ' Each pass removes at most one column and then rescans, since a removal shifts the index of
    ' every later column.
    Dim done As Boolean = False
    While Not done
      done = True
      Dim colindex As Integer = -1
      For i As Integer = 0 To JobCols.Count - 1

        ' Other columns with no nonzero account amounts are removed, as are total columns that add
        ' up nothing.
        If JobCols(i).Type = "OTHER" AndAlso Not JobCols(i).HasData Then
          colindex = i
          Exit For
        End If

        If JobCols(i).Type = "TOTAL" AndAlso JobCols(i).References.Count = 0 Then
          colindex = i
          Exit For
        End If

        ' A total over one column only repeats that column, so its references are pointed at that
        ' column and the total is dropped.
        If JobCols(i).Type = "TOTAL" AndAlso JobCols(i).References.Count = 1 Then
          'Otherwise, we can simply replace the reference
          JobCols.ReplaceReference(JobCols(i), JobCols(i).References(0))
          colindex = i
          Exit For
        End If

      Next
      If colindex >= 0 Then
        JobCols.RemoveAt(colindex)
        ' Row 0 only serves to reach the whole sheet column.
        ws.Cells(0, FirstJobCol + colindex).EntireColumn.Delete()
        done = False
      End If
    End While

    ' Runs once after all removals, before CalculateTotalColumns reads each Range.
    JobCols.UpdateReferenceRanges()

  End Sub


  Public Overrides Sub ApplyStyles()

    If JobCols.Count > 0 Then
      For Each row As Integer In RowTypes.Keys
        SetStyle(row, FirstJobCol, row, FirstJobCol + JobCols.Count - 1, New String() {RowTypes(row)})
      Next
    End If

    ' Rate cells get a percent format, and job cells in the data rows get a currency format.
    SetStyle(FirstDataRow, RateCol, LastDataRow, RateCol, New String() {"percent"})
    SetStyle(FirstDataRow, FirstJobCol, LastDataRow, LastCol, New String() {"currency"})

  End Sub

  Protected Overridable Sub WriteRevenue()
    ws.Cells(r, FirstHeaderCol).Value = "Contract Revenue"
    ws.Cells(r, FirstHeaderCol).Font.Bold = True
    r += 1
    Dim startr As Integer = r
    ' WriteAccountDetail moves r past an account and its children, and the extra step leaves a
    ' blank row after each top-level account. Example: two accounts with one child each fill
    ' startr..startr+4, with blanks at startr+2 and startr+5, and the total goes on startr+6.
    For Each acct As Account In Model.Accounts
      If acct.AccountClass = AccountClassEnum.Revenues Then
        WriteAccountDetail(acct)
        r += 1
      End If
    Next
    ws.Cells(r, FirstHeaderCol).Value = "Contract Revenue"
    ws.Cells(r, FirstHeaderCol).Font.Bold = True
    RevenueTotalRow = r

    For c As Integer = 0 To JobCols.Count - 1
      ' Sums every row written since startr in this column, including the blank separator rows.
      ws.Cells(r, FirstJobCol + c).Formula = String.Format("=SUM({0})", ws.Cells(startr, FirstJobCol + c, r - 1, FirstJobCol + c).Address)
    Next

    RowTypes.Add(r, "SUBTOTAL")

    r += 2
  End Sub

  Protected Overridable Sub WriteDirectCosts()

    ws.Cells(r, FirstHeaderCol).Value = "Direct Costs"
    ws.Cells(r, FirstHeaderCol).Font.Bold = True

    r += 1
    Dim startr As Integer = r
    ' Only direct pools show account detail; indirect pools appear as allocations in
    ' WriteIndirectCosts.
    For Each pool As CostPool In Model.CostPools
      If pool.PoolClass = PoolClassEnum.Direct Then
        WriteAccountDetail(pool.Account)
        r += 1
      End If
    Next

    ws.Cells(r, FirstHeaderCol).Value = "Total Direct Costs"
    ws.Cells(r, FirstHeaderCol).Font.Bold = True
    ' WriteTotalCosts reads this row, so direct costs must be written before it.
    DirectTotalRow = r

    For c As Integer = 0 To JobCols.Count - 1
      ws.Cells(r, FirstJobCol + c).Formula = String.Format("=SUM({0})", ws.Cells(startr, FirstJobCol + c, r - 1, FirstJobCol + c).Address)
    Next

    RowTypes.Add(r, "SUBTOTAL")

    r += 2

  End Sub

  Protected Overridable Sub WriteIndirectCostsHeader()
    ws.Cells(r, FirstHeaderCol).Value = "Indirect Costs"
    ws.Cells(r, FirstHeaderCol).Font.Bold = True
    r += 1
  End Sub
  ''' <summary>
  ''' The overloads that take RateType put its name in the label; their parameter hides the report's
  ''' RateType property.
  ''' </summary>
  Protected Overridable Sub WriteIndirectCostsHeader(ByVal RateType As RateTypeEnum)
    ws.Cells(r, FirstHeaderCol).Value = String.Format("Indirect Costs at {0} Rates", RateType.ToString)
    ws.Cells(r, FirstHeaderCol).Font.Bold = True
    r += 1
  End Sub
  Protected Overridable Sub WriteIndirectCosts()
    WriteIndirectCosts(RateType)
  End Sub
  Protected Overridable Sub WriteIndirectCosts(ByVal RateType As RateTypeEnum)

    ' The caller writes the header first, so the header row stays outside the sum.
    Dim startr As Integer = r
    For Each pool As CostPool In Model.CostPools
      If pool.PoolClass = PoolClassEnum.Indirect Then
        ShowAllocation(pool, RateType)
      End If
    Next

    ws.Cells(r, FirstHeaderCol).Value = "Total Indirect"
    ws.Cells(r, FirstHeaderCol).Font.Bold = True
    IndirectTotalRow = r

    For c As Integer = 0 To JobCols.Count - 1
      ws.Cells(r, FirstJobCol + c).Formula = String.Format("=SUM({0})", ws.Cells(startr, FirstJobCol + c, r - 1, FirstJobCol + c).Address)
    Next

    RowTypes.Add(r, "SUBTOTAL")

    r += 2
  End Sub

  ''' <summary>
  ''' Neither header overload advances r, so the label shares the row that WriteTotalCosts fills
  ''' next.
  ''' </summary>
  Protected Overridable Sub WriteTotalCostHeader(ByVal RateType As RateTypeEnum)
    ws.Cells(r, FirstHeaderCol).Value = String.Format("Total Contract Costs at {0} Rates", RateType.ToString)
    ws.Cells(r, FirstHeaderCol).Font.Bold = True
  End Sub

  Protected Overridable Sub WriteTotalCostHeader()
    ws.Cells(r, FirstHeaderCol).Value = "Total Contract Costs"
    ws.Cells(r, FirstHeaderCol).Font.Bold = True
  End Sub

  Protected Overridable Sub WriteTotalCosts()
    For c As Integer = 0 To JobCols.Count - 1
      ' Each column gets direct total plus indirect total; both sections must already be written,
      ' or these refer to row 0.
      ws.Cells(r, FirstJobCol + c).Formula = String.Format("={0}+{1}", ws.Cells(DirectTotalRow, FirstJobCol + c).Address, ws.Cells(IndirectTotalRow, FirstJobCol + c).Address)
    Next
    RowTypes.Add(r, "TOTAL")
    CostTotalRow = r

    r += 2
  End Sub

  Protected Overridable Sub WritePL()
    ws.Cells(r, FirstHeaderCol).Value = "Contract Profit/Loss"
    ws.Cells(r, FirstHeaderCol).Font.Bold = True
    For c As Integer = 0 To JobCols.Count - 1
      ' Revenue total minus cost total, so WriteRevenue and WriteTotalCosts must run first.
      ws.Cells(r, FirstJobCol + c).Formula = String.Format("={0}-{1}", ws.Cells(RevenueTotalRow, FirstJobCol + c).Address, ws.Cells(CostTotalRow, FirstJobCol + c).Address)
    Next

    RowTypes.Add(r, "TOTAL")

    r += 2

  End Sub

  Protected Overridable Sub WriteAccountDetail(ByVal Account As Account)
    ' The indent deepens with the account level, and children follow their parent depth first.
    ws.Cells(r, NameCol).Value = Indent(Account.Name, Account.Level + 1)
    For c As Integer = 0 To JobCols.Count - 1
      ' Only job columns get amounts; CalculateTotalColumns fills the total columns later.
      If JobCols(c).Job IsNot Nothing Then
        Dim job As Job = JobCols(c).Job
        Dim total As Double = Account.GetJobAmount(Me.DateRange, job.id)
        ws.Cells(r, FirstJobCol + c).Value = total
        ' A nonzero amount marks the column as having data, which keeps Other columns from
        ' deletion and job columns from being hidden.
        If total <> 0 Then
          JobCols(c).HasData = True
        End If
      End If

    Next
    r += 1
    For Each child As Account In Account.Accounts
      WriteAccountDetail(child)
    Next

  End Sub

  Protected Overridable Sub ShowAllocation(ByVal Pool As CostPool, ByVal RateType As RateTypeEnum)

    ws.Cells(r, NameCol).Value = Indent(Pool.ShortName, 1)
    ws.Cells(r, RateCol).Value = Pool.GetRate(Me.DateRange, RateType)

    ' Allocation comes from base components that are neither already allocated nor unallowable.
    Dim comps As New List(Of CostComponent)

    For Each c As CostComponent In Pool.BaseComponents
      If Not c.IsAllocated AndAlso Not c.IsUnallowable Then
        comps.Add(c)
      End If
    Next

    For jobcol As Integer = 0 To JobCols.Count - 1
      If JobCols(jobcol).Job IsNot Nothing Then

        Dim total As Double = 0
        For Each c As CostComponent In comps
          ' Allocations do not set HasData, so a column holding only allocations counts as empty.
          total += c.GetAllocation(Me.DateRange, RateType, JobCols(jobcol).Job.id)
        Next

        ws.Cells(r, FirstJobCol + jobcol).Value = total

      End If
    Next


    r += 1
  End Sub

  Public Overrides Sub HideEmptyColumns()

    For i As Integer = 0 To JobCols.Count - 1
      If JobCols(i).Type = "JOB" AndAlso Not JobCols(i).HasData Then
        ' Hides rather than deletes, so columns keep their positions.
        ws.Cells(0, FirstJobCol + i).EntireColumn.Hidden = True
      End If
    Next

  End Sub

  Public Overrides Sub ClearCache()

    ' Clears the cached account totals, account-by-job data and rates for this date range; the
    ' rates are also keyed by rate type.
    Model.Cache.ClearQuery(Me.DateRange.DateKey, "AccountTotals")
    Model.Cache.ClearQuery("Rates", Me.DateRange.DateKey, RateType)
    Model.Cache.ClearQuery(Me.DateRange.DateKey, "AccountJob")

  End Sub

  ''' <summary>
  ''' Must write its sections from r in dependency order and leave r on the last data row, which
  ''' OnBuildReport stores as LastDataRow.
  ''' </summary>
  Public MustOverride Sub WriteData()

End Class
