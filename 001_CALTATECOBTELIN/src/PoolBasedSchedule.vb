Imports SpreadsheetGear
Imports CALTATEC.OBTELIN.Core
Imports System.Text

''' <summary> This base schedule can be used when the basis of the schedule is a cost pool result.
''' It includes various pool level components, adjustments, etc, and can display allocations and expenses.
''' The development of this base object is based on a schedule such as Schedule 1. 
''' The goal of this class is to separate the 'pool'-specific code from the generic schedule code, both to enhance
''' the generic schedule code and reduce the amount of work involved in creating new pool-based schedules. </summary>
''' <remarks>This object is a work in progress. </remarks>
Public MustInherit Class PoolBasedSchedule
	Inherits Schedule

#Region "Small, simple things"

	Public AccountNumberCol As Integer = FirstCol
	Public AccountNameCol As Integer = FirstCol + 1
	Public AmountCol As Integer = FirstCol + 2
	Public AdjustmentCol As Integer = FirstCol + 3
	Public ClaimedCol As Integer = FirstCol + 4
	Public AllocationCol As Integer = FirstCol + 5

	Public NotesCol As Integer = FirstCol + 6
	Public RefsCol As Integer = FirstCol + 7

	Public TotalRow As Integer = -1

	Public Overrides Property Title() As String
		Get
			' Reading the title requires Pool, and it always returns the pool's short name, never
			' the value set here.
			Return Pool.ShortName
		End Get
		Set(ByVal value As String)
			MyBase.Title = value
		End Set
	End Property
#End Region

#Region "The pool"

	Private _Pool As CostPool
	Public Property Pool() As CostPool
		Get
			Return _Pool
		End Get
		Set(ByVal value As CostPool)
			_Pool = value
		End Set
	End Property

#End Region

#Region "The content"
	Private HasIntermediates As Boolean

#End Region

#Region "The worksheet rules"

	Public Overrides Sub BuildWorksheet()

        ' Without a pool nothing is written below the header.
        If _Pool Is Nothing Then
            Return
        End If

        r = CInt(Me.FirstDataRow)

        Dim wr1 As New RowWriter()
        wr1.ChildItemsHandler = New RowWriter.ChildItemsDelegate(AddressOf OnGetChildren)
        wr1.LabelHandler = New RowWriter.LabelDelegate(AddressOf OnLabel)
        wr1.DetailHandler = New RowWriter.DetailDelegate(AddressOf OnDetail)
        wr1.TotalHandler = New RowWriter.TotalDelegate(AddressOf OnTotal)

        ' Intermediate allocations and base groups are worked out only for Monetary and Hybrid
        ' pools. Other pool classes list the pool account directly.
        If Me.Pool.PoolClass = PoolClassEnum.Monetary OrElse Me.Pool.PoolClass = PoolClassEnum.Hybrid Then
            'Hybrid or Monetary pool

            If Me.Pool.PoolComponents.Count > 0 Then
                '   components are assigned directly to pool, so there are intermediate allocations
                HasIntermediates = True
            ElseIf Me.Pool.GetAllocationCenterComponents().Count > 0 Then
                '	components assigned directly to this pool's allocation center output pools
                '	this pool gets some money, so there are intermediate allocations
                HasIntermediates = True
            End If

            GetBaseGroups()

        End If

        Dim count As Integer = 0
        If Me.HasIntermediates Then
            'There are intermediates
            count = wr1.Write((New CellInfo(Me.Pool)), r)
        Else
            'There are no intermediate allocations, so include the account directly
            'write the account line
            count = wr1.Write((New CellInfo(Me.Pool.Account)), r)
        End If
        ' Write returns the row count, so this is the last row of the tree, which is its top-level
        ' total.
        Me.TotalRow = r + count - 1

        ' The base and rate follow only for Monetary pools, starting right after the pool total.
        r = Me.TotalRow + 1
        If Pool.PoolClass = PoolClassEnum.Monetary Then

            'special part for receipt sharing pools:
            'write the base
            r += wr1.Write(New CellInfo("BASE", "Base"), r)

            'write the rate
            r += 2
            wr1.Write(New CellInfo("RATE", "Rate"), r)
        End If
	End Sub


    Private BaseGroups As Dictionary(Of String, List(Of CostComponent))
    Private AllFinal As Boolean = False
    Private Sub GetBaseGroups()
        Dim numFinal As Integer = 0
        Dim numTotal As Integer = 0
        BaseGroups = New Dictionary(Of String, List(Of CostComponent))
        Dim key As String = ""
        ' Base components are grouped by the pool they are allocated to. The key "Final" is used
        ' when GetAllocatedTo holds no pool component.
        For Each c As CostComponent In Pool.BaseComponents
            numTotal += 1
            Dim pool2 As CostPool = GetAllocatedToPoolFromBaseComponent(c)
            If pool2 Is Nothing Then
                key = "Final"
                numFinal += 1
            Else
                key = pool2.id
            End If
            If BaseGroups.ContainsKey(key) = False Then
                BaseGroups.Add(key, New List(Of CostComponent))
            End If
            BaseGroups(key).Add(c)
        Next
        ' AllFinal is set only when there is at least one base component and every one of them is
        ' final. An empty base does not set it.
        If numTotal > 0 AndAlso numTotal = numFinal Then
            AllFinal = True
        End If
    End Sub

    Public Overridable Function OnGetChildren(ByVal Item As CellInfo) As List(Of CellInfo)
        Dim l As New List(Of CellInfo)

        Select Case Item.ValueType
            Case "CostPool"

                ' A pool item always has these two children, so it always gets a total row.
                l.Add(New CellInfo(Me.Pool.Account))
                l.Add(New CellInfo("INTERMEDIATE", "Intermediate Allocations"))

            Case "Account"
                Dim a As Account = DirectCast(Item.Value, Account)
                For Each acc As Account In a.Accounts
                    l.Add(New CellInfo(acc))
                Next

            Case "INTERMEDIATE"

                ' Allocation center components come before the pool's own components, and this
                ' order is the row order.
                For Each c As CostComponent In Me.Pool.GetAllocationCenterComponents
                    l.Add(New CellInfo("Component", c))
                Next


                For Each c As CostComponent In Me.Pool.PoolComponents
                    l.Add(New CellInfo("Component", c))
                Next

            Case "BASE"

                ' When all components are final, "Final" is the only key, so the outer loop runs
                ' once. Those components are listed flat with no group heading.
                If AllFinal Then
                    For Each k As String In BaseGroups.Keys
                        For Each c As CostComponent In BaseGroups("Final")
                            l.Add(New CellInfo("BaseGroupComponent", c))
                        Next
                    Next
                Else
                    For Each k As String In BaseGroups.Keys
                        ' A final group holding more than one component gets its own heading and
                        ' subtotal. A single final component and components going to other pools
                        ' are listed directly, each with a link to its target schedule.
                        If k = "Final" AndAlso BaseGroups(k).Count > 1 Then
                            l.Add(New CellInfo("BaseGroup", k))
                        Else
                            For Each c As CostComponent In BaseGroups(k)
                                l.Add(New CellInfo("BaseComponent", c))
                            Next
                        End If
                    Next
                End If

            Case "BaseGroup"
                Dim s As String = Item.Value
                For Each c As CostComponent In BaseGroups(s)
                    l.Add(New CellInfo("BaseGroupComponent", c))
                Next


        End Select

        Return l
    End Function

    Public Overridable Function OnLabel(ByVal Item As CellInfo, ByVal Row As Integer, ByVal Level As Integer) As Integer
        Select Case Item.ValueType
            ' Returning 0 means the pool takes no heading row, and its first child starts on the
            ' same row.
            Case "CostPool"
                Return 0
            Case "Account"
                Dim acc As Account = DirectCast(Item.Value, Account)
                ws.Cells(Row, 1).Value = acc.AccountNumber
                ws.Cells(Row, 2).Value = Indent(acc.NameWithoutNumber, Level)
                Return 1
            Case "Component"
                Dim c As CostComponent = DirectCast(Item.Value, CostComponent)
                ws.Cells(Row, 2).Value = Indent(c.Name, Level)
            Case "INTERMEDIATE"
                ' Writing one row lower and returning 2 leaves a blank row above the section
                ' heading.
                Row += 1
                ws.Cells(Row, 2).Value = Indent("Intermediate Allocations", Level)
                ws.Cells(Row, 1, Row, 2).Font.Bold = True
                Return 2
            Case "BASE"
                Row += 1
                ws.Cells(Row, 2).Value = Pool.ShortName & " Base"
                ws.Cells(Row, 6).Value = "Allocation"
                ws.Cells(Row, 6).HorizontalAlignment = HAlign.Right
                ws.Cells(Row, 1, Row, 6).Font.Bold = True
                Return 2
            Case "BaseGroup"
                Dim s As String = Item.Value
                If s = "Final" Then
                    ws.Cells(Row, 2).Value = Indent("Allocated to Final Costs", Level)
                Else
                    Dim p As CostPool = Model.CostPools.Find(s)
                    ws.Cells(Row, 2).Value = Indent("Allocated to " + p.ShortName, Level)
                End If
                Return 1

        End Select
    End Function

    Public Overridable Function OnDetail(ByVal Item As CellInfo, ByVal Row As Integer, ByVal Level As Integer, ByVal IsOther As Boolean) As Integer
        Select Case Item.ValueType
            Case "Account"
                Dim acc As Account = DirectCast(Item.Value, Account)
                Dim amount As Double = acc.GetAmount(Builder.DateRange)
                ' In the Other row a parent account's own balance is listed after its
                ' sub-accounts. It is skipped when zero so that a pure roll-up account gets no
                ' empty line.
                If IsOther = True Then
                    If amount = 0 Then
                        Return 0
                    Else
                        ws.Cells(Row, 2).Value = Indent(acc.NameWithoutNumber + " - Other", Level)
                    End If
                Else
                    ws.Cells(Row, 1).Value = acc.AccountNumber
                    ws.Cells(Row, 2).Value = Indent(acc.NameWithoutNumber, Level)
                End If
                ws.Cells(Row, 3).Value = amount
                ' Adjustments start at zero and Claimed is a formula of G/L plus adjustment, so an
                ' adjustment typed later flows into Claimed and every total above it.
                ws.Cells(Row, 4).Value = 0
                ws.Cells(Row, 5).Value = fAdd(Row, 3, Row, 4)
                ws.Cells(Row, 3, Row, 5).NumberFormat = FormatStrings.Currency
                ' These refs let other schedules point at this account's adjustment and claimed
                ' cells.
                AddRef("ACCOUNTADJUSTMENT:" & acc.id, Row, 4)
                AddRef("ACCOUNT:" & acc.id, Row, 5)
                Return 1

            Case "Component"
                Dim comp As CostComponent = DirectCast(Item.Value, CostComponent)

                ws.Cells(Row, 2).Value = Indent(comp.Name, Level)
                If TypeOf comp Is ValueBasedComponent Then
                    ws.Cells(Row, 3).Value = DirectCast(comp, ValueBasedComponent).GetAmount(Builder.DateRange, RateTypeEnum.Actual)
                Else
                    ws.Cells(Row, 3).Value = comp.GetAllocation(Builder.DateRange, RateTypeEnum.Actual)
                End If
                ws.Cells(Row, 4).Value = 0
                ws.Cells(Row, 5).Value = fAdd(Row, 3, Row, 4)
                ws.Cells(Row, 3, Row, 5).NumberFormat = FormatStrings.Currency
                AddRef("POOLCOMP:" & comp.id, Row, 5)
                Return 1

            Case "BaseGroupComponent"
                Dim comp As CostComponent = DirectCast(Item.Value, CostComponent)
                ws.Cells(Row, 2).Value = Indent(comp.Name, Level)
                ws.Cells(Row, 3).Value = comp.GetAmount(Builder.DateRange)
                ws.Cells(Row, 4).Value = 0
                ws.Cells(Row, 5).Value = fAdd(Row, 3, Row, 4)
                ' The allocation is claimed times the named range ClaimedRate<RefName>. That name
                ' is added when the RATE row is written after the base block, and the formula
                ' resolves it by name, so the later write order still works.
                ws.Cells(Row, 6).Formula = String.Format("={0}*ClaimedRate{1}", adr(Row, 5), Pool.RefName)
                ws.Cells(Row, 3, Row, 6).NumberFormat = FormatStrings.Currency
                AddRef("BASECOMP:" & comp.id, Row, 5)
                Return 1

            Case "BaseComponent"
                Dim comp As CostComponent = DirectCast(Item.Value, CostComponent)
                ws.Cells(Row, 2).Value = Indent(comp.Name, Level)
                ws.Cells(Row, 3).Value = comp.GetAmount(Builder.DateRange)
                ws.Cells(Row, 4).Value = 0
                ws.Cells(Row, 5).Value = fAdd(Row, 3, Row, 4)
                ws.Cells(Row, 6).Formula = String.Format("={0}*ClaimedRate{1}", adr(Row, 5), Pool.RefName)
                ws.Cells(Row, 3, Row, 6).NumberFormat = FormatStrings.Currency
                AddRef("BASECOMP:" & comp.id, Row, 5)

                Dim s As Schedule
                Dim allocatedPool As CostPool = GetAllocatedToPoolFromBaseComponent(comp)
                ' A base component with no receiving pool goes to final costs, so the link targets
                ' SchedH. Otherwise it targets the receiving pool's schedule.
                If allocatedPool Is Nothing Then
                    s = Builder.GetSchedule("SchedH", 0)
                Else
                    s = Builder.GetScheduleForPool(allocatedPool, "")
                End If

                ws.Hyperlinks.Add(ws.Cells(Row, 8), "", adr(s), "", s.FullCaption)

                Return 1

            Case "RATE"
                ws.Cells(Row, 2).Value = Pool.ShortName & " Rate"
                If Pool.PoolClass = PoolClassEnum.Monetary Then

                    Dim prefix As String = ""
                    Dim k1 As String = ""
                    Dim k2 As String = ""
                    If Me.HasIntermediates Then
                        prefix = "POOL"
                        k1 = Pool.id
                    Else
                        prefix = "ACCOUNT"
                        k1 = Pool.Account.id
                    End If
                    ' These keys are registered by OnTotal, where ":GL" marks the column 3 total
                    ' and the bare key marks the column 5 total. The POOL or ACCOUNT prefix
                    ' matches whichever root BuildWorksheet wrote. If a ref is not found, that
                    ' rate cell is left empty.
                    Dim f1 As String = Me.GetRef("TOTAL:" & prefix & ":" & k1 & ":GL", True)
                    Dim f2 As String = Me.GetRef("TOTAL:BASE:" & Pool.id & ":GL", True)
                    If Not String.IsNullOrEmpty(f1) AndAlso Not String.IsNullOrEmpty(f2) Then
                        ' A zero base gives a 0% rate instead of a division error.
                        ws.Cells(Row, 3).Formula = String.Format("=if({1}=0,0,{0}/{1})", f1, f2)
                    End If

                    f1 = Me.GetRef("TOTAL:" & prefix & ":" & k1, True)
                    f2 = Me.GetRef("TOTAL:BASE:" & Pool.id, True)
                    If Not String.IsNullOrEmpty(f1) AndAlso Not String.IsNullOrEmpty(f2) Then
                        ' For example, a claimed pool total of 50,000 over a claimed base of
                        ' 400,000 gives 12.5%.
                        ws.Cells(Row, 5).Formula = String.Format("=if({1}=0,0,{0}/{1})", f1, f2)
                    End If
                    ws.Cells(Row, 3).NumberFormat = FormatStrings.Percentage
                    ws.Cells(Row, 5).NumberFormat = FormatStrings.Percentage
                    AddRef("RATE", Row, 5)

                    ' The claimed rate from column 5, not the G/L rate, is what the base
                    ' allocation formulas multiply by.
                    ws.Names.Add(RefKey("ClaimedRate{0}", Pool.RefName), fRef(Row, 5))

                End If
                Return 1
            Case Else
                Return 0
        End Select
    End Function

    ''' <summary> Write total row for items that use it. 
    ''' These are: pools, accounts, intermediate and base section, base pool allocation lines. </summary>
    ''' <param name="Refs"></param>
    ''' <remarks></remarks>
    Public Overridable Function OnTotal(ByVal Item As CellInfo, ByVal Row As Integer, ByVal Level As Integer, ByVal Refs As List(Of Integer)) As Object
        ' rr1 is the last row written before the total. The total always takes exactly one row, so
        ' this returns 1.
        Dim rr1 As Integer = Row - 1
        Dim s As New StringBuilder
        s.Append("Total ")
        Dim key As String = ""
        Select Case Item.ValueType

            Case "CostPool"
                Dim itemPool As CostPool = DirectCast(Item.Value, CostPool)
                s.Append(itemPool.ShortName)
                key = "TOTAL:POOL:" + itemPool.id

            Case "Account"
                Dim acc As Account = DirectCast(Item.Value, Account)
                s.Append(acc.NameWithoutNumber)
                key = "TOTAL:ACCOUNT:" + acc.id

            Case "INTERMEDIATE"
                s.Append("Intermediate Allocations")
                key = "TOTAL:INTERMEDIATE:" & Pool.id

            Case "BASE"
                s.Append("Base")
                key = "TOTAL:BASE:" & Pool.id
                ' Base and group totals also add up the allocation column, using the same child
                ' rows as the amount columns.
                ws.Cells(Row, 6).Formula = fSum(Refs, 6)
                ws.Cells(Row, 6).Font.Bold = True
                ws.Cells(Row, 6).NumberFormat = FormatStrings.Currency
                ws.Cells(rr1, 6).Borders(BordersIndex.EdgeBottom).LineStyle = LineStyle.Continuous
                ws.Cells(Row, 6).Borders(BordersIndex.EdgeBottom).LineStyle = LineStyle.Double
                ' When every base component goes to final costs, or the pool is a final
                ' pass-through, the base total links to SchedH.
                If Me.AllFinal = True OrElse Pool.PoolType = PoolTypeEnum.Pass_Through_Final Then
                    Dim s2 As Schedule
                    s2 = Builder.GetSchedule("SchedH", 0)
                    ws.Hyperlinks.Add(ws.Cells(Row, Me.RefsCol), "", adr(s2), "", s2.FullCaption)
                End If
            Case "BaseGroup"
                Dim s2 As String = Item.Value
                key = "TOTAL:BASEGROUP:" & s2
                ws.Cells(Row, 6).Formula = fSum(Refs, 6)
                ws.Cells(Row, 6).NumberFormat = FormatStrings.Currency
                ws.Cells(rr1, 6).Borders(BordersIndex.EdgeBottom).LineStyle = LineStyle.Continuous

                If s2 = "Final" Then
                    Dim sch As Schedule
                    s.Append("Allocated to Final Costs")
                    sch = Builder.GetSchedule("SchedH", 0)
                    ws.Hyperlinks.Add(ws.Cells(Row, Me.RefsCol), "", adr(sch), "", sch.FullCaption)
                Else
                    Dim p As CostPool = Model.CostPools.Find(s2)
                    s.Append("Allocated to " + p.ShortName)
                    Dim sch As Schedule = Builder.GetScheduleForPool(p, "")
                End If
            ' Other item types get no total row, and Write adds nothing for them.
            Case Else
                Return 0
        End Select
        ' Top-level totals are bold and double-underlined below a rule. Nested subtotals get only
        ' a top border.
        If Level = 0 Then
            ws.Cells(rr1, 3, rr1, 5).Borders(BordersIndex.EdgeBottom).LineStyle = LineStyle.Continuous
            ws.Cells(Row, 1, Row, 5).Font.Bold = True
            ws.Cells(Row, 3, Row, 5).Borders(BordersIndex.EdgeBottom).LineStyle = LineStyle.Double
        Else
            ws.Cells(Row, 3, Row, 5).Borders(BordersIndex.EdgeTop).LineStyle = LineStyle.Continuous
        End If
        ws.Cells(Row, 1).Value = ""
        ws.Cells(Row, 2).Value = Indent(s.ToString, Level)
        ws.Cells(Row, 3).Formula = fSum(Refs, 3)
        ws.Cells(Row, 4).Formula = fSum(Refs, 4)
        ws.Cells(Row, 5).Formula = fSum(Refs, 5)
        ws.Cells(Row, 3, Row, 5).NumberFormat = FormatStrings.Currency
        ' RATE looks up these two keys, so renaming them breaks the rate formulas.
        AddRef(key & ":GL", Row, 3)
        AddRef(key, Row, 5)

        Return Row - rr1

    End Function

    Public Overrides Sub WriteHeader()
        ' These literal columns match the layout used by the handlers: 1 account, 2 description, 3
        ' G/L, 4 adjustments, 5 claimed, 6 allocation, 7 notes, 8 references.
        ws.Cells(CInt(Me.HeaderRow), 1).Value = "Account"
        ws.Cells(CInt(Me.HeaderRow), 2).Value = "Description"
        ws.Cells(CInt(Me.HeaderRow), 3).Value = "Amounts per G/L"
        ws.Cells(CInt(Me.HeaderRow), 4).Value = "Adjustments"
        ws.Cells(CInt(Me.HeaderRow), 5).Value = "Amounts Claimed"
        ws.Cells(CInt(Me.HeaderRow), 7).Value = "Notes"
        ws.Cells(CInt(Me.HeaderRow), 8).Value = "References"
        ws.Cells(CInt(Me.HeaderRow), 1, CInt(Me.HeaderRow), 8).Font.Bold = True
        ws.Cells(CInt(Me.HeaderRow), 1, CInt(Me.HeaderRow), 8).HorizontalAlignment = SpreadsheetGear.HAlign.Center
    End Sub

    Public Overrides Sub FinishFormat()
        AutoFitAll()
        ws.Cells(0, RefsCol).Columns.HorizontalAlignment = SpreadsheetGear.HAlign.Center
    End Sub
#End Region

#Region "Private Stuff"

    ''' <summary>
    ''' The first pool component among the allocation targets decides the receiving pool. Nothing
    ''' means the component goes to final costs.
    ''' </summary>
    Private Function GetAllocatedToPoolFromBaseComponent(ByVal BaseComponent As CostComponent) As CostPool

        For Each c As CostComponent In BaseComponent.GetAllocatedTo
            If c.IsPoolComponent Then
                Return c.Pool
            End If
        Next

        Return Nothing

    End Function
#End Region

End Class

#Region "Classes for writing the worksheet using callbacks"
''' <summary> Information about an item that will be used to define a row. </summary>    
Public Class CellInfo

    Private _Type As CellType
    ''' <summary> The content type of the cell. You should only use Values, PlainText or Total. </summary>
    Public Property Type() As CellType
        Get
            Return _Type
        End Get
        Set(ByVal value As CellType)
            _Type = CellType.Value
        End Set
    End Property

    Private _Key As String
    ''' <summary> The reference key for this cell. </summary>
    ''' <value>If present, this key will be added to the reference list. </value>
    ''' <remarks></remarks>
    Public Property Key() As String
        Get
            Return _Key
        End Get
        Set(ByVal value As String)
            _Key = value
        End Set
    End Property

    ''' <summary> A string that describes the type of value in this cell. </summary>
    ''' <remarks></remarks>
    Private _ValueType As String

    Public Property ValueType() As String
        Get
            Return _ValueType
        End Get
        Set(ByVal value As String)
            _ValueType = value
        End Set
    End Property

    ''' <summary> The content of the cell. It's to the receiving object to deal with the object in the right way.</summary>
    ''' <remarks></remarks>
    Private _Value As Object
    Public Property Value() As Object
        Get
            Return _Value
        End Get
        Set(ByVal value As Object)
            _Value = value
        End Set
    End Property
    Public Sub New(ByVal ValueType As String, ByVal Value As Object)
        _ValueType = ValueType
        _Value = Value
    End Sub
    Public Sub New(ByVal Value As Object)
        ' ValueType comes from the runtime type name, which is how "CostPool" and "Account" match
        ' in the handlers. A subclass gets its own name and would match no case. A Nothing value
        ' throws here.
        Me.New(Value.GetType.Name, Value)
    End Sub
End Class

''' <summary> This class takes a few callbacks and an item as root, and creates rows for it and all children.
''' </summary>
''' <remarks> This class was created to reduce the amount of work involved when setting up a B3.1-style worksheet.
''' The worksheet is built in 2 phases. First, the program structures are converted into a hierarchical list
''' of items. Next, this list is passed to the row writer. </remarks>
Public Class RowWriter

#Region "Callback definition"
    ''' <summary> Callback used to get children for a given item. </summary>
    ''' <param name="Item"></param>
    ''' <returns>List of children as list of CellInfos. Items are added in the order as provided by this function.</returns>
    ''' <remarks></remarks>
    Public Delegate Function ChildItemsDelegate(ByVal Item As CellInfo) As List(Of CellInfo)

    ''' <summary> Callback used to write label information in the spreadsheet for the provided row and level. </summary>
    ''' <param name="Item"></param>
    ''' <param name="Row"></param>
    ''' <param name="Level"></param>
    ''' <returns>Number of rows that were used by this item's label. If it's 0, the detail is not used.</returns>
    ''' <remarks></remarks>
    Public Delegate Function LabelDelegate(ByVal Item As CellInfo, ByVal Row As Integer, ByVal Level As Integer) As Integer

    ''' <summary> Callback used to write detail information in the spreadsheet for the provided row and level.
    ''' </summary>
    ''' <param name="Item"></param>
    ''' <param name="Row"></param>
    ''' <param name="Level"></param>
    ''' <param name="IsOther"></param>
    ''' <returns>Number of rows that was used by the detail. If it's 0, no detail was added.</returns>
    ''' <remarks></remarks>
    Public Delegate Function DetailDelegate(ByVal Item As CellInfo, ByVal Row As Integer, ByVal Level As Integer, ByVal IsOther As Boolean) As Integer

    ''' <summary> Callback for writing the total row </summary>
    ''' <param name="Item"></param>
    ''' <param name="Row"></param>
    ''' <param name="Level"></param>
    ''' <returns>Total number of rows written. If it's 0, no total was written. </returns>
    ''' <remarks></remarks>
    Public Delegate Function TotalDelegate(ByVal Item As CellInfo, ByVal Row As Integer, ByVal Level As Integer, ByVal Refs As List(Of Integer)) As Integer

#End Region

#Region "Handlers"

    Private _ChildItemsHandler As ChildItemsDelegate
    Public Property ChildItemsHandler() As ChildItemsDelegate
        Get
            Return _ChildItemsHandler
        End Get
        Set(ByVal value As ChildItemsDelegate)
            _ChildItemsHandler = value
        End Set
    End Property

    Private _LabelHandler As LabelDelegate
    Public Property LabelHandler() As LabelDelegate
        Get
            Return _LabelHandler
        End Get
        Set(ByVal value As LabelDelegate)
            _LabelHandler = value
        End Set
    End Property

    Private _DetailHandler As DetailDelegate
    Public Property DetailHandler() As DetailDelegate
        Get
            Return _DetailHandler
        End Get
        Set(ByVal value As DetailDelegate)
            _DetailHandler = value
        End Set
    End Property

    Private _TotalHandler As TotalDelegate
    Public Property TotalHandler() As TotalDelegate
        Get
            Return _TotalHandler
        End Get
        Set(ByVal value As TotalDelegate)
            _TotalHandler = value
        End Set
    End Property

#End Region

#Region "Calling the callbacks"
    Private Function GetChildItems(ByVal Item As CellInfo) As List(Of CellInfo)
        ' When a handler is missing, the call returns Nothing or 0, so items are treated as leaves
        ' and the matching rows are skipped.
        If _ChildItemsHandler Is Nothing Then
            Return Nothing
        Else
            Return _ChildItemsHandler(Item)
        End If
    End Function

    Private Function WriteLabel(ByVal Item As CellInfo, ByVal Row As Integer, ByVal Level As Integer) As Integer
        If _LabelHandler Is Nothing Then
            Return 0
        Else
            Return _LabelHandler(Item, Row, Level)
        End If
    End Function

    Private Function WriteDetail(ByVal Item As CellInfo, ByVal Row As Integer, ByVal Level As Integer, ByVal IsOther As Boolean) As Integer
        If _DetailHandler Is Nothing Then
            Return 0
        Else
            Return _DetailHandler(Item, Row, Level, IsOther)
        End If
    End Function

    Private Function WriteTotal(ByVal Item As CellInfo, ByVal Row As Integer, ByVal Level As Integer, ByVal Refs As List(Of Integer)) As Integer
        If _TotalHandler Is Nothing Then
            Return 0
        Else
            Return _TotalHandler(Item, Row, Level, Refs)
        End If
    End Function
#End Region

  
    Public Function Write(ByVal Row As Integer) As Integer
        ' The root item has type "ROOT" and an empty value, so the handlers must recognise that
        ' type to write anything.
        Return Write(New CellInfo("ROOT", ""), Row, 0)
    End Function

    ''' <summary>
    ''' Rows are laid out depth-first. A leaf writes only its detail row. An item with children
    ''' writes its label, then each child one level deeper, then an optional "Other" detail row,
    ''' then its total. Returns the number of rows used. For example, a label at row 10 returning 1,
    ''' a child of 1 row at 11 and a child of 3 rows at 12-14 put rows 11 and 14 into the refs; the
    ''' total goes at 15 and Write returns 6.
    ''' </summary>
    Public Function Write(ByVal Item As CellInfo, ByVal Row As Integer, Optional ByVal Level As Integer = 0) As Integer
        Dim r As Integer = Row
        Dim r2 As Integer = r
        Dim x As Integer = 0

        Dim l1 As List(Of CellInfo) = GetChildItems(Item)
        If l1 Is Nothing OrElse l1.Count = 0 Then
            '   there are no children (and no label)
            r2 += WriteDetail(Item, Row, Level, False)
        Else
            '   item has children
            r2 += WriteLabel(Item, r2, Level)
            Dim l2 As New List(Of Integer)
            For Each child In l1
                x = Write(child, r2, Level + 1)
                If x > 0 Then
                    ' Only the last row of each child is kept, which is its total row or its
                    ' single detail row. Parent totals therefore add child subtotals and never
                    ' count nested rows twice.
                    l2.Add(r2 + x - 1)
                    r2 += x
                End If
            Next

            '   after the children, someone may want to write another row (an 'Other' row)
            x = WriteDetail(Item, r2, Level + 1, True)
            If x > 0 Then
                l2.Add(r2 + x - 1)
                r2 += x
            End If


            ' No total is written when every child and the Other row wrote nothing, so such an
            ' item keeps only its label.
            If l2.Count > 0 Then
                r2 += WriteTotal(Item, r2, Level, l2)
            End If


        End If
        Return r2 - r
    End Function

End Class

#End Region
