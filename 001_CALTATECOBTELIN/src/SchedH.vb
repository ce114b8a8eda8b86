''' <summary>
''' One schedule sheet: columns are defined in Calculate, then rows are written through RowWriter
''' callbacks in a tree of contract types, jobs, adjustments and IR&amp;D / B&amp;P.
''' </summary>
Public Class SchedH
    Inherits Schedule

    ' ==========================================================
    ' Private declarations
    ' ==========================================================

    Private Cols As List(Of ColInfo)
    ''' <summary>
    ''' Gathered during CreateColumns without duplicates and appended to Cols after the total
    ''' columns.
    ''' </summary>
    Private AccountColumns As List(Of ColInfo)
    Private ComponentColumns As List(Of ColInfo)
    Private AccountTotalColumns As List(Of ColInfo)
    Private DirectPools As List(Of CostPool)
    Private FirstDataCol As ColInfo
    Private LastDataCol As ColInfo
    Private HaveBP As Boolean = False
    Private HaveRD As Boolean = False
    ''' <summary>
    ''' Index into Cols of the column just before TotalPreGA, taken while TotalPreGA is being added.
    ''' It stays valid only because the account, account-total and component columns are appended
    ''' after all of these. Reordering Cols after CreateColumns would make RD, BP and ROOT rows stop
    ''' at the wrong column.
    ''' </summary>
    Private PGX As Integer = -1

    ''' <summary>
    ''' Sheet column index of the last data column: Grand Total when COM columns exist, otherwise
    ''' Total Costs.
    ''' </summary>
    Public TotalColumn As Integer

    ' ==========================================================
    ' Construction
    ' ==========================================================

    Public Sub New()
        MyBase.New("")
    End Sub

    ' ==========================================================
    ' Calculated values
    ' ==========================================================

    Public JobList As Dictionary(Of ContractTypeEnum, List(Of Job))


    ' ==========================================================
    ' Column definitions
    ' ==========================================================

    Public Overrides Sub Calculate()

        ' Organize Direct Pools and Jobs
        DirectPools = New List(Of CostPool)
        ' DirectPools must be filled before LoadJobList, because JobHasData reads it.
        For Each Pool As CostPool In Model.CostPools
            If Pool.PoolType = PoolTypeEnum.Direct Then
                DirectPools.Add(Pool)
            End If
        Next
        LoadJobList()

        ' Set up all of the column definitions
        SetupColumns()

    End Sub

    Private Sub LoadJobList()
        JobList = New Dictionary(Of ContractTypeEnum, List(Of Job))
        For Each Job As Job In Model.Jobs.Flatten
            If JobHasData(Job) Then
                If Not JobList.ContainsKey(Job.ContractType) Then
                    JobList.Add(Job.ContractType, New List(Of Job))
                End If
                ' Jobs keep their Flatten order within each contract type.
                JobList(Job.ContractType).Add(Job)
            End If
        Next
    End Sub

    ''' <summary>
    ''' A job is kept only if some direct pool account has a non-zero total for it in the date
    ''' range. Jobs with only zero totals never get a row. A contract type with no such job gets no
    ''' group.
    ''' </summary>
    Private Function JobHasData(ByVal Job As Job) As Boolean
        For Each Pool As CostPool In DirectPools
            ' Stops at the first non-zero total. Negative totals also count as data.
            If Pool.Account.GetJobTotal(Builder.DateRange, Job.id) <> 0 Then Return True
        Next
        Return False
    End Function

    Private Sub SetupColumns()

        ' Create the column definitions in the correct order. This is complicated, because they are created in
        ' ordered groups, but need to appear in some choice amongst the other groups--and different company
        ' models can have different numbers of accounts and pools.
        '
        ' To further complicate things, some columns are conditionally visible (hidden by default).
        '
        Cols = New List(Of ColInfo)
        AccountColumns = New List(Of ColInfo)
        ComponentColumns = New List(Of ColInfo)
        AccountTotalColumns = New List(Of ColInfo)

        ' Create all of the column info objects. But as we create them, we will gather the direct account
        '  columns into several groups; they will be combined later in a different order.
        '
        CreateColumns()

        ' Now, append the gathered columns in this order:
        '  1.  Account columns
        '  2.  Account total columns
        '  3.  Component columns for the pool components
        '
        Cols.AddRange(AccountColumns)
        ' Account total columns follow account columns and come before components. All three
        ' groups come after the totals so PGX keeps pointing at the same column.
        Cols.AddRange(AccountTotalColumns)
        Cols.AddRange(ComponentColumns)

        MoveSeparatedDirectColumns(Cols)

        ' Now assign each column an index and a letter
        For i As Integer = 0 To Cols.Count - 1
            ' Sheet column 0 holds the row labels, so list position i maps to sheet column i + 1.
            Cols(i).Index = i + 1               ' Add 1 to skip over the left hand labels column
            Cols(i).Letter = GetColLetter(i + 1)
        Next

        ' Allow all columns to resolve any forward references that they may have
        For Each Col As ColInfo In Cols
            ' Runs only after every column has its Index, and with the full list. ComponentCol and
            ' COMRateCol look up columns appended after them, such as account totals and
            ' components.
            Col.Resolve(Me, Cols)
        Next

        ' Remember the first data column
        FirstDataCol = Cols(3)

        ' And the total column
        TotalColumn = LastDataCol.Index

    End Sub

    Private Sub MoveSeparatedDirectColumns(ByVal Cols As List(Of ColInfo))
    End Sub

    ''' <summary>
    ''' Same precedence as the grouping in CreateDirectColumns, with "ODCs" when no category flag is
    ''' set.
    ''' </summary>
    Private Function CategoryKey(ByVal Flag As ReportingCategoryFlags) As String
        If (Flag And ReportingCategoryFlags.Labor) <> 0 Then
            Return "Labor"
        ElseIf (Flag And ReportingCategoryFlags.Travel) <> 0 Then
            Return "Travel"
        ElseIf (Flag And ReportingCategoryFlags.Material) <> 0 Then
            Return "Material"
        ElseIf (Flag And ReportingCategoryFlags.Subcontracts) <> 0 Then
            Return "Subcontracts"
        Else
            Return "ODCs"
        End If
    End Function

    Private Function FindCol(ByVal Cols As List(Of ColInfo), ByVal Key As String) As ColInfo
        Dim Index As Integer = FindColIndex(Cols, Key)
        If Index >= 0 Then
            Return Cols(Index)
        Else
            Return Nothing
        End If
    End Function

    Private Function FindColIndex(ByVal Cols As List(Of ColInfo), ByVal Key As String) As Integer
        For i As Integer = 0 To Cols.Count - 1
            ' Case-sensitive comparison. Returns the first match, or -1 when no key matches.
            If String.Compare(Cols(i).Key, Key) = 0 Then
                Return i
            End If
        Next
        Return -1
    End Function


    Private Function GetColLetter(ByVal Index As Integer) As String
        ' Address of a zero-based cell is absolute, for example column 3 gives "$D$1". Splitting
        ' on "$" yields "", "D", "1", so element 1 is the letter.
        Return ws.Cells(0, Index).Address.Split("$"c)(1)
    End Function

    Private Sub CreateColumns()

        ' Fixed columns (name/number)
        Cols.Add(New ContractTypeCol())
        Cols.Add(New ContractNumberCol())
        Cols.Add(New JobNumberCol())

        ' Direct cost columns (Labor, Travel, Materials, ODC)
        Dim TotalGrouping As New List(Of ColInfo)
        Dim TotalCol As TotalCol = CType(CreateDirectColumns(), TotalCol)
        TotalGrouping.Add(TotalCol)

        ' Indirect (not G&A) cost columns (Overhead, Fringe, USF)
        For Each Pool As CostPool In Model.CostPools
            If Pool.PoolType = PoolTypeEnum.Indirect_Fringe OrElse Pool.PoolType = PoolTypeEnum.Indirect_Overhead OrElse Pool.PoolType = PoolTypeEnum.SchedB OrElse Pool.PoolType = PoolTypeEnum.SchedCS OrElse Pool.PoolType = PoolTypeEnum.SchedCF Then
                TotalGrouping.Add(CreateIndirectPoolColumns(Pool))
            End If
        Next

        ' Total Pre-G&A column
        PGX = Cols.Count - 1
        Dim TotalPreGA As New TotalCol("TotalPreGA", "Total Costs before G&A", TotalGrouping)
        Cols.Add(TotalPreGA)

        ' G&A cost columns and total column
        TotalGrouping = New List(Of ColInfo)
        TotalGrouping.Add(TotalPreGA)
        For Each Pool As CostPool In Model.CostPools
            If Pool.PoolType = PoolTypeEnum.GandA OrElse Pool.PoolType = PoolTypeEnum.SchedG Then
                TotalGrouping.Add(CreateIndirectPoolColumns(Pool))
            End If
        Next
        Dim TotalCosts As New TotalCol("TotalCosts", "Total Costs", TotalGrouping)
        Cols.Add(TotalCosts)

        ' COM columns and Grand Total column
        Dim COMGrouping As New List(Of ColInfo)
        ' COM columns exist only when Sched F is present. Each refers to a named rate on that
        ' sheet.
        If CType(Builder.GetSchedule("SchedF", 0), SchedF) IsNot Nothing Then
            For Each Pool As CostPool In Model.CostPools
                If Pool.PoolClass = PoolClassEnum.Overhead AndAlso Pool.UseForCOM Then
                    Dim col As New COMRateCol(Pool)
                    Cols.Add(col)
                    COMGrouping.Add(col)
                End If
            Next
        End If
        ' Without COM columns there is no Grand Total, and TotalCosts is the last data column.
        ' TotalColumn and the formatted range follow from this.
        If COMGrouping.Count > 0 Then
            Dim COM As New TotalCol("TotalCOM", "Total COM", COMGrouping)
            Cols.Add(COM)
            Dim GrandTotal As New TotalCol("GrandTotal", "Grand Total", New List(Of ColInfo)(New ColInfo() {TotalCosts, COM}))
            Cols.Add(GrandTotal)
            LastDataCol = GrandTotal
        Else
            LastDataCol = TotalCosts
        End If

    End Sub

    Private Function CreateDirectColumns() As ColInfo

        ' Set up to collect direct account columns into groups based on account type.
        Dim Accounts As New Dictionary(Of String, List(Of ColInfo))
        Accounts.Add("Labor", New List(Of ColInfo))
        Accounts.Add("Travel", New List(Of ColInfo))
        Accounts.Add("Material", New List(Of ColInfo))
        Accounts.Add("ODCs", New List(Of ColInfo))
        Accounts.Add("Subcontracts", New List(Of ColInfo))

        ' Get the list of direct accounts, build a column for each, and sort into the appropriate group
        For Each Account As Account In Model.Accounts.FindAllFlag(ReportingCategoryFlags.Direct)
            ' Flags are tested in a fixed order, so an account with several category flags lands
            ' in the first matching group: Labor, then Travel, Material, Subcontracts, with ODCs
            ' as the fallback.
            If (Account.ReportingCategory And ReportingCategoryFlags.Labor) <> 0 Then
                Accounts("Labor").Add(AddAccountColumn(Account))
            ElseIf (Account.ReportingCategory And ReportingCategoryFlags.Travel) <> 0 Then
                Accounts("Travel").Add(AddAccountColumn(Account))
            ElseIf (Account.ReportingCategory And ReportingCategoryFlags.Material) <> 0 Then
                Accounts("Material").Add(AddAccountColumn(Account))
            ElseIf (Account.ReportingCategory And ReportingCategoryFlags.Subcontracts) <> 0 Then
                Accounts("Subcontracts").Add(AddAccountColumn(Account))
            Else
                Accounts("ODCs").Add(AddAccountColumn(Account))
            End If
        Next

        ' Build the list of totals, create the total columns, and set up the direct refs
        Dim TotalGrouping As New List(Of ColInfo)
        Dim LaborCol As New TotalCol("Labor", "Labor", Accounts("Labor"))
        Cols.Add(LaborCol)
        TotalGrouping.Add(LaborCol)
        Dim TravelCol As New TotalCol("Travel", "Travel", Accounts("Travel"))
        Cols.Add(TravelCol)
        TotalGrouping.Add(TravelCol)
        Dim MatCol As New TotalCol("Material", "Material", Accounts("Material"))
        Cols.Add(MatCol)
        TotalGrouping.Add(MatCol)
        Dim ODCCol As New TotalCol("ODCs", "ODCs", Accounts("ODCs"))
        Cols.Add(ODCCol)
        TotalGrouping.Add(ODCCol)
        Dim SubCol As New TotalCol("Subcontracts", "Subcontracts", Accounts("Subcontracts"))
        Cols.Add(SubCol)
        TotalGrouping.Add(SubCol)

        For Each Total As TotalCol In TotalGrouping
            Dim f As New System.Text.StringBuilder()
            For Each AcctCol As AccountCol In Total.Refs
                Dim r As String = GetAdjustmentRef(AcctCol.Account)
                ' Accounts with no pool or no pool schedule give an empty ref and are left out. If
                ' none remain, the formula is empty and the Adjustments row shows a blank.
                If Not String.IsNullOrEmpty(r) Then
                    If f.Length = 0 Then
                        f.Append("=")
                    Else
                        f.Append("+")
                    End If
                    f.Append(r)
                End If
            Next
            Total.AdjustmentFormula = f.ToString()
        Next

        Dim DirectTotal As New TotalCol("TotalDirect", "Total Direct Costs", TotalGrouping)
        Cols.Add(DirectTotal)

        ' IR&D direct costs to labor, travel, materials, ODCs, and subcontracts.
        ' Note that for R&D accounts, we don't need an account column, just facts from those accounts,
        ' so we don't bother creating a column for the account.
        For Each Account As Account In Model.Accounts.FindAllFlag(ReportingCategoryFlags.DirectRD)
            Dim Type As String = "RD"
            ' Set for every R&D account found, even one whose ref comes back empty and is dropped
            ' by AddIRDBPRef.
            HaveRD = True
            If (Account.ReportingCategory And ReportingCategoryFlags.Labor) <> 0 Then
                LaborCol.AddIRDBPRef(Type, GetAccountRef(Account))
            ElseIf (Account.ReportingCategory And ReportingCategoryFlags.Travel) <> 0 Then
                TravelCol.AddIRDBPRef(Type, GetAccountRef(Account))
            ElseIf (Account.ReportingCategory And ReportingCategoryFlags.Material) <> 0 Then
                MatCol.AddIRDBPRef(Type, GetAccountRef(Account))
            ElseIf (Account.ReportingCategory And ReportingCategoryFlags.Subcontracts) <> 0 Then
                SubCol.AddIRDBPRef(Type, GetAccountRef(Account))
            Else
                ODCCol.AddIRDBPRef(Type, GetAccountRef(Account))
            End If
        Next

        For Each Account As Account In Model.Accounts.FindAllFlag(ReportingCategoryFlags.DirectBP)
            Dim Type As String = "BP"
            HaveBP = True

            ' Add to appropriate column
            If (Account.ReportingCategory And ReportingCategoryFlags.Labor) <> 0 Then
                LaborCol.AddIRDBPRef(Type, GetAccountRef(Account))
            ElseIf (Account.ReportingCategory And ReportingCategoryFlags.Travel) <> 0 Then
                TravelCol.AddIRDBPRef(Type, GetAccountRef(Account))
            ElseIf (Account.ReportingCategory And ReportingCategoryFlags.Material) <> 0 Then
                MatCol.AddIRDBPRef(Type, GetAccountRef(Account))
            ElseIf (Account.ReportingCategory And ReportingCategoryFlags.Subcontracts) <> 0 Then
                SubCol.AddIRDBPRef(Type, GetAccountRef(Account))
            Else
                ODCCol.AddIRDBPRef(Type, GetAccountRef(Account))
            End If
        Next

        ' The direct total groups the five category totals and feeds TotalPreGA.
        Return DirectTotal

    End Function

    Private Function GetAccountRef(ByVal Account As Account) As String
        Dim Pool As CostPool = Account.Pool
        If Pool IsNot Nothing Then
            ' Empty string when the account has no pool or the pool has no schedule. AddIRDBPRef
            ' ignores empty refs.
            Dim Schedule As PoolBasedSchedule = Builder.GetScheduleForPool(Pool, "")
            If Schedule IsNot Nothing Then
                ' The key must match the ACCOUNT key format used by the pool schedule.
                Return Schedule.GetRef("ACCOUNT:" & Account.id, False)
            End If
        End If
        Return String.Empty
    End Function

    Private Function GetAdjustmentRef(ByVal Account As Account) As String
        Dim Pool As CostPool = Account.Pool
        If Pool IsNot Nothing Then
            Dim Schedule As PoolBasedSchedule = Builder.GetScheduleForPool(Pool, "")
            If Schedule IsNot Nothing Then
                ' Separate adjustment key on the same pool schedule.
                Return Schedule.GetRef("ACCOUNTADJUSTMENT:" & Account.id, False)
            End If
        End If
        Return String.Empty
    End Function



    Private Function CreateIndirectPoolColumns(ByVal Pool As CostPool) As ColInfo

        ' First create the column for the pool components using the "allocating to" label
        Dim TotalGrouping As New List(Of ColInfo)
        For Each Component As CostComponent In Pool.BaseComponents
            Dim Col As ComponentCol = AddComponentColumn(Component)

            ' Treat any component not further allocated as being part of an acutal cost item
            If Not Component.IsAllocated() Then
                TotalGrouping.Add(Col)
            End If
        Next

        ' Now create the column for the pool total using the "pool/total" label
        Dim Total As New IndirectPoolCol(Pool, TotalGrouping)
        Cols.Add(Total)

        ' Add in Sched E pro forma reference to IR&D / B&P totals
        Dim SchedE As SchedE = CType(Builder.GetSchedule("SchedE", 0), SchedE)
        If SchedE IsNot Nothing Then
            For Each Component As CostComponent In Pool.BaseComponents
                ' B&P is tested first, so a component whose account carries both flags counts only
                ' as B&P.
                If (Component.OriginalAccount().ReportingCategory And ReportingCategoryFlags.DirectBP) <> 0 Then
                    Total.AddIRDBPRef("BP", SchedE.GetRef("BaseComponent:" & Component.id, False))
                ElseIf (Component.OriginalAccount().ReportingCategory And ReportingCategoryFlags.DirectRD) <> 0 Then
                    Total.AddIRDBPRef("RD", SchedE.GetRef("BaseComponent:" & Component.id, False))
                End If
            Next
        End If
        Return Total

    End Function


    ' ==========================================================
    ' Column lookup and creation
    ' ==========================================================

    Private Function AddAccountColumn(ByVal Account As Account) As ColInfo
        ' See if the column is already in our list
        Dim Col As AccountCol = Nothing
        For Each Col In AccountColumns
            ' Compared by reference: the same Account object reuses its column. A second Account
            ' object with the same id would get its own column but the same key.
            If Col.Account Is Account Then Return Col
        Next

        ' Not there, so create one and add it
        Col = New AccountCol(Account)
        AccountColumns.Add(Col)
        Return Col
    End Function

    Private Function AddAccountTotalColumn(ByVal Account As Account) As ColInfo
        ' See if the column is already in our list
        Dim Col As AccountTotalCol = Nothing
        For Each Col In AccountTotalColumns
            If Col.Account Is Account Then Return Col
        Next

        ' Not there, so create one and add it
        Col = New AccountTotalCol(Account)
        AccountTotalColumns.Add(Col)
        Return Col
    End Function

    Private Function AddComponentColumn(ByVal Component As CostComponent) As ColInfo

        ' First, add our source (if any) to ensure that our parent info is available
        If Component.SourceType = ComponentSourceEnum.Account Then
            ' Creates the source column first, recursing through component chains. This places
            ' parents ahead of the components that read them.
            AddAccountTotalColumn(CType(Component, AccountBasedComponent).Source)
        ElseIf Component.SourceType = ComponentSourceEnum.CostComponent Then
            AddComponentColumn(CType(Component, ComponentBasedComponent).Source)
        End If

        ' See if the column is already in our list
        Dim Col As ComponentCol = Nothing
        For Each Col In ComponentColumns
            ' Identity comparison, so each component gets one column no matter how many components
            ' use it as a source.
            If Col.Component Is Component Then Return Col
        Next

        ' Not there, so create one and add it
        Col = New ComponentCol(Component)
        ComponentColumns.Add(Col)
        Return Col
    End Function

    ' ==========================================================
    ' Worksheet creation and formatting
    ' ==========================================================

    Public Overrides Sub BuildWorksheet()

        ' Set the starting row and then create the row writer and let it write the rows
        r = FirstDataRow
        Dim Writer As New RowWriter()
        With Writer
            .ChildItemsHandler = AddressOf OnGetChildren
            .LabelHandler = AddressOf OnLabel
            .DetailHandler = AddressOf OnDetail
            .TotalHandler = AddressOf OnTotal
        End With
        Writer.Write(r)

    End Sub

    Public Overridable Function OnGetChildren(ByVal Item As CellInfo) As List(Of CellInfo)

        ' Build a list of the items in the given group
        Dim Children As New List(Of CellInfo)
        Select Case Item.ValueType
            Case "ROOT"
                Children.Add(New CellInfo("CONTRACTS", "Contracts"))
                Children.Add(New CellInfo("IRDBP", "IR&D / B&P"))
            Case "CONTRACTS"
                Dim SortedTypes As New List(Of ContractTypeEnum)
                SortedTypes.AddRange(JobList.Keys)
                SortedTypes.Sort(New ContractTypeSorter())
                For Each ContractType As ContractTypeEnum In SortedTypes
                    Children.Add(New CellInfo("ContractType", ContractType))
                Next
                ' The Adjustments row always follows the contract types, even when JobList is
                ' empty.
                Children.Add(New CellInfo("Adjustments", "Adjustments"))
            Case "IRDBP"
                Children.Add(New CellInfo("RD", "IR&D"))
                Children.Add(New CellInfo("BP", "B&P"))
            Case "ContractType"
                Dim Type As ContractTypeEnum = CType(Item.Value, ContractTypeEnum)
                ' Every key in the sorted list came from JobList, so this lookup always finds a
                ' list.
                For Each Job As Job In JobList(Type)
                    Children.Add(New CellInfo(Job))
                Next
        End Select
        Return Children

    End Function

    Public Overridable Function OnLabel(ByVal Item As CellInfo, ByVal Row As Integer, ByVal Level As Integer) As Integer

        ' Print the label for this row
        Dim Count As Integer = 0            ' Number of rows consumed
        Select Case Item.ValueType
            Case "ContractType", "IRDBP"
                ' For the Contract type and BP/RD parent nodes, set the second line
                Row += 1
                Count = 2
            Case Else
                Count = 1
        End Select

        ' Now defer to the columns for details about what to do
        For Each Col As ColInfo In Cols
            ws.Cells(Row, Col.Index).Value = Col.GetLabel(Me, Item, Level)
        Next

        ' Return the count that we consumed (number of rows written)
        Return Count

    End Function

    ''' <summary>
    ''' Generates the detail output for each job.
    ''' </summary>
    ''' <param name="Item"></param>
    ''' <param name="Row"></param>
    ''' <param name="Level"></param>
    ''' <param name="IsOther"></param>
    ''' <returns>The number of rows output.</returns>
    ''' <remarks></remarks>
    Public Overridable Function OnDetail(ByVal Item As CellInfo, ByVal Row As Integer, ByVal Level As Integer, ByVal IsOther As Boolean) As Integer

        ' Jobs are output in groups based on contract type. 
        ' This function outputs a single job line item. 
        If IsOther Then Return 0

        Dim HasData As Boolean = False
        Dim ReturnCount As Integer = 0

        If Item.ValueType = "Adjustments" Then
            ' Adjustments rows are written one row lower, and that skipped row is counted in the
            ' return value.
            Row += 1
            ReturnCount += 1
        End If

        ' For rows within the IRD or BP groups,  only output values up to PGX, for other rows output all cols
        Dim max_column As Integer = 0
        Select Case Item.ValueType
            ' IR&D, B&P and ROOT rows stop at PGX. G&A, cost totals and COM are not carried on
            ' them.
            Case "RD", "BP", "ROOT"
                max_column = PGX
            Case Else
                max_column = Cols.Count - 1
        End Select

        For i As Integer = 0 To max_column
            Dim value As Object = Cols(i).GetValue(Me, Item, Row, Level, IsOther)
            ' Only Nothing is skipped. An empty string counts as written, so a row is counted
            ' whenever any column returns a non-Nothing value.
            If value IsNot Nothing Then
                ws.Cells(Row, Cols(i).Index).Value = value
                HasData = True
            End If
        Next
        If HasData Then ReturnCount += 1

        Return ReturnCount

    End Function

    Public Overridable Function OnTotal(ByVal Item As CellInfo, ByVal Row As Integer, ByVal Level As Integer, ByVal Refs As List(Of Integer)) As Object

        ' Set the return offset to indicate how many rows were written.
        ' (We will write a second row if it is a total row for one of the groups.)
        Dim ReturnOffset As Integer = 1
        Dim lastColumnIndex As Integer = 0

        Select Case Item.ValueType
            Case "ROOT"
                ' Root row - total costs before G&A
                lastColumnIndex = PGX
                ' Add second row with gap
                Row += 1
                ReturnOffset += 1
                ' Needed this for the check print cases
                ws.Cells(Row, FirstDataCol.Index, Row, Cols(lastColumnIndex).Index).Borders(SpreadsheetGear.BordersIndex.EdgeTop).LineStyle = SpreadsheetGear.LineStyle.Continous
                ws.Cells(Row, FirstDataCol.Index, Row, Cols(lastColumnIndex).Index).Font.Bold = True

            Case "IRDBP"
                ' IR&D / B&P total
                lastColumnIndex = PGX
                ws.Cells(Row, FirstDataCol.Index, Row, Cols(lastColumnIndex).Index).Borders(SpreadsheetGear.BordersIndex.EdgeBottom).LineStyle = SpreadsheetGear.LineStyle.Double
            Case "CONTRACTS"
                ' Grand total.  Add additional grand total row.
                ' Add second row with gap
                Row += 1
                ReturnOffset += 1
                ws.Cells(Row, FirstDataCol.Index, Row, LastDataCol.Index).Borders(SpreadsheetGear.BordersIndex.EdgeBottom).LineStyle = SpreadsheetGear.LineStyle.Double
                ' Cols(PGX).Index + 1 is the TotalPreGA column.
                ws.Cells(Row, Cols(PGX).Index + 1, Row, LastDataCol.Index).Borders(SpreadsheetGear.BordersIndex.EdgeTop).LineStyle = SpreadsheetGear.LineStyle.Continous
                ws.Cells(Row, Cols(PGX).Index + 1, Row, LastDataCol.Index).Font.Bold = True
                lastColumnIndex = Cols.Count - 1
            Case Else
                ' totals for contract types are printed here, as well as other rows, if they exist
                ' for now total coloumn is last column.
                ws.Cells(Row, FirstDataCol.Index, Row, LastDataCol.Index).Borders(SpreadsheetGear.BordersIndex.EdgeBottom).LineStyle = SpreadsheetGear.LineStyle.Double
                lastColumnIndex = Cols.Count - 1
        End Select

        ' Output the totals for the row
        For i As Integer = 0 To lastColumnIndex
            ws.Cells(Row, Cols(i).Index).Value = Cols(i).GetTotal(Me, Item, Row, Level, Refs)
        Next

        ' Return the offset that we consumed (number of rows written)
        Return ReturnOffset

    End Function

    ''' <summary>
    ''' Writes the column headings and, below the indirect pool headings, the pool rates.
    ''' </summary>
    ''' <remarks></remarks>
    Public Overrides Sub WriteHeader()
        ' Write the column headings
        For Each Col As ColInfo In Cols
            ws.Cells(HeaderRow, Col.Index).Value = Col.Heading


            ' Now, if we need to the rate for allocated columns, put it in
            If TypeOf Col Is IndirectPoolCol Then
                ' The rate formula sits in the row under the heading, refering to the named rate
                ' on Sched A.
                ws.Cells(HeaderRow + 1, Col.Index).Value = "=" & CType(Col, IndirectPoolCol).RateRef
                ws.Cells(HeaderRow + 1, Col.Index).NumberFormat = FormatStrings.Percentage
                ws.Cells(HeaderRow + 1, Col.Index).HorizontalAlignment = SpreadsheetGear.HAlign.Center
                ws.Cells(HeaderRow + 1, Col.Index).Font.Bold = True

            End If

        Next

        ' Store the first data row
        FirstDataRow = HeaderRow + 2
        ' added addtional space for spacing out rows in fact for sched H greater than one.
    End Sub

    ''' <summary>
    ''' Adds currency format to entire sheet
    ''' Formats the top couple lines with bold and vertical alignment and text wraps.
    ''' Hides columns as desired.
    ''' </summary>
    ''' <remarks></remarks>
    Public Overrides Sub FinishFormat()

        ' Format the first few column labels -- multi line vertically aligned text
        Dim LastCol As Integer = LastDataCol.Index
        ' Header formatting stops at the last data column and never reaches hidden columns beyond
        ' it.
        ws.Cells(HeaderRow, 1, HeaderRow, LastCol).RowHeight = 60
        ws.Cells(HeaderRow, 1, HeaderRow, LastCol).WrapText = True
        ws.Cells(HeaderRow, 1, HeaderRow, LastCol).HorizontalAlignment = SpreadsheetGear.HAlign.Center
        ws.Cells(HeaderRow, 1, HeaderRow, LastCol).Font.Bold = True
        ws.Cells(0, 1).EntireColumn.Font.Bold = True

        ' Setup setting for currency format.
        ws.Cells(FirstDataRow, FirstDataCol.Index, ws.UsedRange.RowCount, LastCol).NumberFormat = FormatStrings.Currency

        ' call base class to set references and common formatting
        MyBase.FinishFormat()

        ' Handle column specific formatting
        ws.Cells(0, 1).ColumnWidth = 4
        ' Handle column visibility based on the column info objects
        For Each Col As ColInfo In Cols
            ' Applies each column's Hidden flag. Account, account-total and component columns are
            ' hidden. A pool column with nothing to sum is hidden too.
            ws.Cells(0, Col.Index).EntireColumn.Hidden = Col.Hidden
        Next
    End Sub

    Protected Overrides Function GetSplitCol() As Integer

        ' The split column is the first column after the job number
        Return 4

    End Function

    ' ==========================================================
    ' ColInfo and derived classes
    ' ==========================================================

    ''' <summary>
    ''' Base class representing the meta data and building logic for a single column
    ''' </summary>
    ''' <remarks></remarks>
    Private Class ColInfo

        Protected _Key As String
        Protected _Index As Integer
        Protected _Letter As String
        Protected _Heading As String
        Protected _Hidden As Boolean
        Protected _Type As CellType

        Public Sub New(ByVal Key As String)
            _Key = Key
        End Sub

        Public ReadOnly Property Key() As String
            Get
                Return _Key
            End Get
        End Property

        Public Property Index() As Integer
            Get
                Return _Index
            End Get
            Set(ByVal value As Integer)
                _Index = value
            End Set
        End Property

        Public Property Letter() As String
            Get
                Return _Letter
            End Get
            Set(ByVal value As String)
                _Letter = value
            End Set
        End Property

        Public Property Heading() As String
            Get
                Return _Heading
            End Get
            Set(ByVal value As String)
                _Heading = value
            End Set
        End Property

        Public Property Hidden() As Boolean
            Get
                Return _Hidden
            End Get
            Set(ByVal value As Boolean)
                _Hidden = value
            End Set
        End Property

        ''' <summary>
        ''' Called once after every column has its Index and Letter.
        ''' </summary>
        Public Overridable Sub Resolve(ByVal Schedule As SchedH, ByVal Cols As List(Of ColInfo))
            ' Most columns do not need to resolve forward references. Override this method for
            ' those columns that do.
        End Sub

        Public Overridable Function GetLabel(ByVal Schedule As SchedH, ByVal Item As CellInfo, ByVal Level As Integer) As String
            Return String.Empty
        End Function

        Public Overridable Function GetValue(ByVal Schedule As SchedH, ByVal Item As CellInfo, ByVal Row As Integer, ByVal Level As Integer, ByVal IsOther As Boolean) As Object
            ' The default empty string is still written by OnDetail and counts as data.
            Return String.Empty
        End Function

        Public Overridable Function GetTotal(ByVal Schedule As SchedH, ByVal Item As CellInfo, ByVal Row As Integer, ByVal Level As Integer, ByVal Refs As List(Of Integer)) As String
            Return String.Empty
        End Function

    End Class

    ''' <summary>
    ''' Column holding the contract type group labels and totals.
    ''' </summary>
    ''' <remarks></remarks>
    Private Class ContractTypeCol
        Inherits ColInfo

        Public Sub New()
            MyBase.New("ContractType")
        End Sub

        Public Overrides Function GetLabel(ByVal Schedule As SchedH, ByVal Item As CellInfo, ByVal Level As Integer) As String
            Select Case Item.ValueType
                Case "IRDBP"
                    Return "IR&D / B&P"
                Case "ContractType"
                    ' Converts the enum value to its name and then to a spaced label.
                    Return ContractTypeToLabel(System.Enum.GetName(GetType(ContractTypeEnum), Item.Value))
                Case Else
                    Return String.Empty
            End Select
        End Function

        Public Overrides Function GetValue(ByVal Schedule As SchedH, ByVal Item As CellInfo, ByVal Row As Integer, ByVal Level As Integer, ByVal IsOther As Boolean) As Object
            Select Case Item.ValueType
                Case "Adjustments"
                    Return Item.Value
                Case Else
                    Return String.Empty
            End Select

        End Function

        Public Overrides Function GetTotal(ByVal Schedule As SchedH, ByVal Item As CellInfo, ByVal Row As Integer, ByVal Level As Integer, ByVal Refs As List(Of Integer)) As String
            Select Case Item.ValueType
                Case "CONTRACTS"
                    Return "Total Contracts"
                Case "IRDBP"
                    Return "Total IR&D / B&P"
                Case "ContractType"
                    Return "Total " & ContractTypeToLabel(System.Enum.GetName(GetType(ContractTypeEnum), Item.Value))
                Case "ROOT"
                    Return "Total Costs"
                Case Else
                    Return String.Empty
            End Select
        End Function

        Private Function ContractTypeToLabel(ByVal ContractType As String) As String
            If String.IsNullOrEmpty(ContractType) Then Return String.Empty
            ' The None contract type is labelled "Other Contracts".
            If ContractType = "None" Then Return "Other Contracts"

            Dim sb As New System.Text.StringBuilder()
            ' Inserts a space before every upper-case letter after the first. For example,
            ' "CostPlus" becomes "Cost Plus" and "FixedPriceFPI" becomes "Fixed Price F P I".
            sb.Append(ContractType(0))
            For i As Integer = 1 To ContractType.Length - 1
                If Char.IsUpper(ContractType(i)) Then sb.Append(" ")
                sb.Append(ContractType(i))
            Next
            Return sb.ToString()
        End Function
    End Class

    Private Class ContractNumberCol
        Inherits ColInfo

        Public Sub New()
            MyBase.New("ContractNumber")
            Me._Heading = "Contract Number"
        End Sub

        Public Overrides Function GetLabel(ByVal Schedule As SchedH, ByVal Item As CellInfo, ByVal Level As Integer) As String
            Dim value As String = ""
            Select Case Item.ValueType
                Case "Job"
                    Dim Job As Job = CType(Item.Value, Job)
                    ' Falls back to the job name when the contract number is empty.
                    If String.IsNullOrEmpty(Job.ContractNumber) Then value = Job.Name Else value = Job.ContractNumber
                Case "IRD", "BP"
                    value = Item.Value.ToString()
            End Select

            Return StringUtil.ReportText(value, False)
        End Function

        Public Overrides Function GetValue(ByVal Schedule As SchedH, ByVal Item As CellInfo, ByVal Row As Integer, ByVal Level As Integer, ByVal IsOther As Boolean) As Object

            Dim value As String = ""

            Select Case Item.ValueType
                Case "Job"
                    Dim Job As Job = CType(Item.Value, Job)
                    If String.IsNullOrEmpty(Job.ContractNumber) Then value = Job.Name Else value = Job.ContractNumber
                Case "IRD", "BP", "RD"
                    value = Item.Value.ToString()
            End Select

            Return StringUtil.ReportText(value, False)

        End Function

        Public Overrides Function GetTotal(ByVal Schedule As SchedH, ByVal Item As CellInfo, ByVal Row As Integer, ByVal Level As Integer, ByVal Refs As List(Of Integer)) As String
            If Item.ValueType = "Job" Then Return "Total " & CType(Item.Value, Job).Name
            Return String.Empty
        End Function
    End Class

    Private Class JobNumberCol
        Inherits ColInfo

        Public Sub New()
            MyBase.New("JobNumber")
            Me._Heading = "Job Order"
        End Sub

        Public Overrides Function GetLabel(ByVal Schedule As SchedH, ByVal Item As CellInfo, ByVal Level As Integer) As String
            If Item.ValueType = "Job" Then Return StringUtil.ReportText(CType(Item.Value, Job).JobNumber, False)
            Return String.Empty
        End Function

        Public Overrides Function GetValue(ByVal Schedule As SchedH, ByVal Item As CellInfo, ByVal Row As Integer, ByVal Level As Integer, ByVal IsOther As Boolean) As Object

            If Item.ValueType = "Job" Then Return StringUtil.ReportText(CType(Item.Value, Job).JobNumber, False)
            Return String.Empty

        End Function

        Public Overrides Function GetTotal(ByVal Schedule As SchedH, ByVal Item As CellInfo, ByVal Row As Integer, ByVal Level As Integer, ByVal Refs As List(Of Integer)) As String
            Return String.Empty
        End Function
    End Class

    Private Class AccountCol
        Inherits ColInfo

        Protected _Account As Account

        Public Sub New(ByVal Account As Account)
            ' The "ACCOUNT:" key is distinct from the "ACCOUNTTOTAL:" key, so both columns for one
            ' account can coexist in Cols.
            MyBase.New("ACCOUNT:" & Account.id)
            _Heading = Account.Name
            _Hidden = True
            _Account = Account
        End Sub

        Public ReadOnly Property Account() As Account
            Get
                Return _Account
            End Get
        End Property

        Public Overrides Function GetValue(ByVal Schedule As SchedH, ByVal Item As CellInfo, ByVal Row As Integer, ByVal Level As Integer, ByVal IsOther As Boolean) As Object

            ' Job amount, as opposed to the job total read by AccountTotalCol.
            If Item.ValueType = "Job" Then Return _Account.GetJobAmount(Schedule.Builder.DateRange, CType(Item.Value, Job).id)
            Return String.Empty

        End Function

        Public Overrides Function GetTotal(ByVal Schedule As SchedH, ByVal Item As CellInfo, ByVal Row As Integer, ByVal Level As Integer, ByVal Refs As List(Of Integer)) As String
            Return Schedule.fSum(Refs, Index)
        End Function
    End Class

    Private Class AccountTotalCol
        Inherits ColInfo
        Protected _Account As Account

        Public Sub New(ByVal Account As Account)
            MyBase.New("ACCOUNTTOTAL:" & Account.id)
            _Heading = Account.Name
            _Hidden = True
            _Account = Account
        End Sub

        Public ReadOnly Property Account() As Account
            Get
                Return _Account
            End Get
        End Property

        Public Overrides Function GetValue(ByVal Schedule As SchedH, ByVal Item As CellInfo, ByVal Row As Integer, ByVal Level As Integer, ByVal IsOther As Boolean) As Object
            If Item.ValueType = "Job" Then Return _Account.GetJobTotal(Schedule.Builder.DateRange, CType(Item.Value, Job).id)
            Return String.Empty
        End Function

        Public Overrides Function GetTotal(ByVal Schedule As SchedH, ByVal Item As CellInfo, ByVal Row As Integer, ByVal Level As Integer, ByVal Refs As List(Of Integer)) As String
            Return Schedule.fSum(Refs, Index)
        End Function

    End Class

    Private Class TotalCol
        Inherits ColInfo

        Private _Refs As List(Of ColInfo)
        Private _IRDBPRefs As Dictionary(Of String, String)         ' We store the ref as a plus-separated string
        Private _AdjustmentFormula As String

        Public Sub New(ByVal Key As String, ByVal Heading As String, ByVal Refs As List(Of ColInfo))
            MyBase.New(Key)
            _Heading = Heading
            _Refs = Refs
        End Sub

        Public ReadOnly Property Refs() As List(Of ColInfo)
            Get
                Return _Refs
            End Get
        End Property

        Public Overrides Function GetValue(ByVal Schedule As SchedH, ByVal Item As CellInfo, ByVal Row As Integer, ByVal Level As Integer, ByVal IsOther As Boolean) As Object
            ' Check for variable length total
            If _IRDBPRefs IsNot Nothing AndAlso (Item.ValueType = "BP" OrElse Item.ValueType = "RD") Then
                ' Same rule as the pool column: 0 when this total has refs of the other type only.
                ' With no refs at all, RD/BP rows get the normal same-row sum.
                If _IRDBPRefs.ContainsKey(Item.ValueType) Then
                    Return "=" & _IRDBPRefs(Item.ValueType)
                Else
                    Return 0
                End If
            End If

            ' Check for adjustments
            If Item.ValueType = "Adjustments" Then
                ' The Adjustments row gets only the adjustment formula built in
                ' CreateDirectColumns, not the sum of refs.
                If Not String.IsNullOrEmpty(_AdjustmentFormula) Then Return AdjustmentFormula
                Return String.Empty
            End If

            ' Run through the refs and add them up
            Dim sb As New System.Text.StringBuilder()
            ' With no refs, the result is an empty string rather than a formula, so an empty
            ' account group shows a blank cell instead of zero.
            For i As Integer = 0 To Refs.Count - 1
                If i = 0 Then sb.Append("=") Else sb.Append("+")
                ' Same-row sum of the referenced columns. For example, refs at sheet columns 4 and
                ' 5 on zero-based row 10 give "=$E$11+$F$11".
                sb.Append(Schedule.Worksheet.Cells(Row, Refs(i).Index).Address)
            Next
            Return sb.ToString()
        End Function

        Public Overrides Function GetTotal(ByVal Schedule As SchedH, ByVal Item As CellInfo, ByVal Row As Integer, ByVal Level As Integer, ByVal Refs As List(Of Integer)) As String
            Return Schedule.fSum(Refs, Index)
        End Function

        Public Property AdjustmentFormula() As String
            Get
                Return _AdjustmentFormula
            End Get
            Set(ByVal value As String)
                _AdjustmentFormula = value
            End Set
        End Property

        Public Sub AddIRDBPRef(ByVal Type As String, ByVal Ref As String)
            ' Empty refs are dropped so the joined formula never contains "++" or a leading "+".
            If String.IsNullOrEmpty(Ref) Then Return
            If _IRDBPRefs Is Nothing Then _IRDBPRefs = New Dictionary(Of String, String)
            If _IRDBPRefs.ContainsKey(Type) Then
                ' Repeated refs of one type are joined into one sum, for example "a+b+c".
                _IRDBPRefs(Type) = _IRDBPRefs(Type) & "+" & Ref
            Else
                _IRDBPRefs.Add(Type, Ref)
            End If
        End Sub
    End Class

    Private Class ComponentCol
        Inherits ColInfo

        Private _Component As CostComponent
        Private _RateRef As String
        Private _SourceCol As ColInfo

        Public Sub New(ByVal Component As CostComponent)
            MyBase.New("COMPONENT:" & Component.id)
            _Component = Component
            _Heading = Component.AllocationName
            _Hidden = True
        End Sub

        Public ReadOnly Property Component() As CostComponent
            Get
                Return _Component
            End Get
        End Property


        Public Overrides Sub Resolve(ByVal Schedule As SchedH, ByVal Cols As List(Of ColInfo))
            ' Link to the rate
            _RateRef = String.Format("'Sched A'!{0}Rate", Component.Pool.RefName)

            ' Now link to the column containing our source information
            Dim SourceKey As String = ""
            If _Component.SourceType = ComponentSourceEnum.Account Then
                ' Account sources link to the ACCOUNTTOTAL column (job total), not the ACCOUNT
                ' column (job amount). AddComponentColumn creates the ACCOUNTTOTAL column for this
                ' reason.
                SourceKey = "ACCOUNTTOTAL:" & CType(_Component, AccountBasedComponent).Source.id
            ElseIf _Component.SourceType = ComponentSourceEnum.CostComponent Then
                SourceKey = "COMPONENT:" & CType(_Component, ComponentBasedComponent).Source.id
            Else
                SourceKey = ""
            End If
            If Not String.IsNullOrEmpty(SourceKey) Then
                For Each Col As ColInfo In Cols
                    If Col.Key = SourceKey Then
                        _SourceCol = Col
                        Exit For
                    End If
                Next
            End If

        End Sub

        Public Overrides Function GetValue(ByVal Schedule As SchedH, ByVal Item As CellInfo, ByVal Row As Integer, ByVal Level As Integer, ByVal IsOther As Boolean) As Object

            If Item.ValueType = "Job" Then
                ' A component whose source column was not found, or whose source type is neither
                ' account nor component, returns Nothing. OnDetail then leaves the cell unwritten.
                If _SourceCol Is Nothing OrElse String.IsNullOrEmpty(_RateRef) Then
                    Return Nothing
                Else
                    ' Per-job component value is the source cell on the same row times the pool
                    ' rate.
                    Return String.Format("={0}*{1}", Schedule.Worksheet.Cells(Row, _SourceCol.Index).Address, _RateRef)
                End If
            Else
                Return 0
            End If

        End Function

        Public Overrides Function GetTotal(ByVal Schedule As SchedH, ByVal Item As CellInfo, ByVal Row As Integer, ByVal Level As Integer, ByVal Refs As List(Of Integer)) As String
            Return Schedule.fSum(Refs, Index)
        End Function

    End Class

    Private Class IndirectPoolCol
        Inherits ColInfo

        Private _Pool As CostPool
        Private _FinalComponents As List(Of ColInfo)
        Private _RateRef As String
        Private _IRDBPRefs As Dictionary(Of String, String)         ' We store the ref as a plus-separated string

        Public Sub New(ByVal Pool As CostPool, ByVal FinalComponents As List(Of ColInfo))
            MyBase.New("POOL:" & Pool.id)
            _Heading = Pool.ShortName
            _Pool = Pool
            _FinalComponents = FinalComponents
            ' A pool with no unallocated components has nothing to sum and stays hidden.
            If _FinalComponents.Count = 0 Then
                _Hidden = True
            Else
                _Hidden = False
            End If
        End Sub

        Public ReadOnly Property Pool() As CostPool
            Get
                Return _Pool
            End Get
        End Property

        Public ReadOnly Property FinalComponent() As List(Of ColInfo)     ' List is used for components that are split across multiple columns
            Get
                Return _FinalComponents
            End Get
        End Property

        Public ReadOnly Property RateRef() As String
            Get
                Return _RateRef
            End Get
        End Property

        Public Overrides Sub Resolve(ByVal Schedule As SchedH, ByVal Cols As List(Of ColInfo))
            _RateRef = String.Format("'Sched A'!{0}Rate", Pool.RefName)
        End Sub

        Public Overrides Function GetValue(ByVal Schedule As SchedH, ByVal Item As CellInfo, ByVal Row As Integer, ByVal Level As Integer, ByVal IsOther As Boolean) As Object
            ' Text rows get no pool formula.
            If Item.Type = CellType.Text Then Return String.Empty

            ' Check for variable length total
            If _IRDBPRefs IsNot Nothing AndAlso (Item.ValueType = "BP" OrElse Item.ValueType = "RD") Then
                ' A pool with refs for only one of RD/BP writes 0 on the other row. A pool with no
                ' refs at all falls through to summing its final components on that row.
                If _IRDBPRefs.ContainsKey(Item.ValueType) Then
                    ' The refs are joined with "+", so the parentheses make the rate apply to
                    ' their whole sum, for example "=R*(a+b)" rather than "=R*a+b".
                    Return String.Format("={0}*({1})", RateRef, _IRDBPRefs(Item.ValueType))
                Else
                    Return 0
                End If
            End If

            Dim sb As New System.Text.StringBuilder()
            For i As Integer = 0 To _FinalComponents.Count - 1
                If i = 0 Then sb.Append("=") Else sb.Append("+")
                sb.Append(Schedule.Worksheet.Cells(Row, _FinalComponents(i).Index).Address)
            Next
            Return sb.ToString()
        End Function

        Public Overrides Function GetTotal(ByVal Schedule As SchedH, ByVal Item As CellInfo, ByVal Row As Integer, ByVal Level As Integer, ByVal Refs As List(Of Integer)) As String
            If Item.ValueType = "ContractType" Then
                ' Defines a name per contract type and pool, for example TotalCostPlus followed by
                ' the pool RefName. The name points at this total cell, built from the enum name
                ' of the contract type.
                Schedule.Worksheet.Names.Add(String.Format("Total{0}{1}", CType(Item.Value, ContractTypeEnum), Pool.RefName), Schedule.fRef(Row, Index))

            ElseIf Item.ValueType = "IRDBP" Then
                ' Name for the IR&D / B&P total of this pool.
                Schedule.Worksheet.Names.Add(String.Format("TotalRDBP{0}", Pool.RefName), Schedule.fRef(Row, Index))

            End If
            Return Schedule.fSum(Refs, Index)
        End Function

        Public Sub AddIRDBPRef(ByVal Type As String, ByVal Ref As String)
            If String.IsNullOrEmpty(Ref) Then Return
            If _IRDBPRefs Is Nothing Then _IRDBPRefs = New Dictionary(Of String, String)
            If _IRDBPRefs.ContainsKey(Type) Then
                ' Same joining rule as TotalCol.AddIRDBPRef.
                _IRDBPRefs(Type) = _IRDBPRefs(Type) & "+" & Ref
            Else
                _IRDBPRefs.Add(Type, Ref)
            End If
        End Sub
    End Class

    Private Class COMRateCol
        Inherits ColInfo

        Private _Pool As CostPool
        Private _RateRef As String
        Private _PoolCol As ColInfo

        Public Sub New(ByVal Pool As CostPool)
            MyBase.New("COM:" & Pool.id)
            _Heading = Pool.ShortName & " COM"
            _Pool = Pool
            ' Named COM rate cell on Sched F for this pool.
            _RateRef = "'Sched F'!COMRate" & Pool.RefName
        End Sub

        Public ReadOnly Property Pool() As CostPool
            Get
                Return _Pool
            End Get
        End Property

        Public Overrides Sub Resolve(ByVal Schedule As SchedH, ByVal Cols As List(Of ColInfo))
            ' Finds the pool column for this pool, keyed "POOL:" plus the pool id. GetValue reads
            ' its Index, so Resolve must run before any row is written.
            Dim SourceKey As String = "POOL:" & _Pool.id
            For Each Col As ColInfo In Cols
                If Col.Key = SourceKey Then
                    _PoolCol = Col
                    Exit For
                End If
            Next
        End Sub

        Public Overrides Function GetValue(ByVal Schedule As SchedH, ByVal Item As CellInfo, ByVal Row As Integer, ByVal Level As Integer, ByVal IsOther As Boolean) As Object
            ' Text rows get no COM formula.
            If Item.Type = CellType.Text Then
                Return String.Empty
            Else
                ' COM for a row is that row's pool amount times the COM rate.
                Return String.Format("={0}*{1}", Schedule.Worksheet.Cells(Row, _PoolCol.Index).Address, _RateRef)
            End If
        End Function

        Public Overrides Function GetTotal(ByVal Schedule As SchedH, ByVal Item As CellInfo, ByVal Row As Integer, ByVal Level As Integer, ByVal Refs As List(Of Integer)) As String
            Return Schedule.fSum(Refs, Index)
        End Function

    End Class

    Private Class ContractTypeSorter
        Implements IComparer(Of ContractTypeEnum)

        ''' <summary>
        ''' One slot per enum member, indexed by the enum value itself. This assumes
        ''' ContractTypeEnum values run from 0 to count-1. Types not set in New keep rank 0 and sort
        ''' level with CostPlus.
        ''' </summary>
        Private SortOrder(System.Enum.GetValues(GetType(ContractTypeEnum)).Length - 1) As Integer

        Public Sub New()
            SortOrder(ContractTypeEnum.CostPlus) = 0
            SortOrder(ContractTypeEnum.FixedPriceFPI) = 1
            SortOrder(ContractTypeEnum.FFP) = 2
            SortOrder(ContractTypeEnum.FixedPriceLOE) = 3
            SortOrder(ContractTypeEnum.TM) = 4
            SortOrder(ContractTypeEnum.None) = 5
        End Sub

        Public Function Compare(ByVal x As ContractTypeEnum, ByVal y As ContractTypeEnum) As Integer Implements System.Collections.Generic.IComparer(Of ContractTypeEnum).Compare
            ' Ranks are small non-negative integers, so the subtraction cannot overflow and keeps
            ' the sign of the comparison.
            Return SortOrder(x) - SortOrder(y)
        End Function
    End Class

End Class
