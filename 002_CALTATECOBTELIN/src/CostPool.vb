' Models a cost pool tied to an account, holding lists of pool and base components whose use
' depends on the pool's class, which is derived from its type. Components are added through the
' AddPoolComponentFrom and AddBaseComponentFrom overloads, which check CanCreateComponentFrom and
' reject a source already present in the target list. GetReferencedPools gathers the pools this
' one depends on, both from its own component-based components and from allocation centers in the
' model whose base components carry this pool's id. CalcOrder uses that set to rank each pool
' after every pool it references. CostPoolList finds pools by id or through an account's top-level
' account.
Imports System.Linq

<Serializable()> _
Public Class CostPool
    Inherits ModelElement

    Private _PoolType As PoolTypeEnum
    Private _ProvisionalRate As Double
    Private _AllocationUnits As String
    Private _PoolComponents As CostComponentList
    Private _BaseComponents As CostComponentList
    Private _UseForCOM As Boolean
    Private _Account As Account

    Public Property PoolType() As PoolTypeEnum
        Get
            Return Me._PoolType
        End Get
        Set(ByVal value As PoolTypeEnum)
            ' Compare new class with existing class
            Dim newClass As PoolClassEnum = Converter.PoolTypeToPoolClass(value)
            ' Base components are cleared only when the class changes and the new class is
            ' AllocationCenter or Indirect; a change of type within the same class keeps them.
            If newClass <> PoolClass Then
                Select Case newClass
                    Case PoolClassEnum.AllocationCenter
                        BaseComponents.Clear()
                    Case PoolClassEnum.Indirect
                        BaseComponents.Clear()
                End Select
            End If
            Me._PoolType = value
        End Set
    End Property

    Public ReadOnly Property PoolClass() As PoolClassEnum
        Get
            Return Converter.PoolTypeToPoolClass(Me._PoolType)
        End Get
    End Property

    Public Overrides Property Name() As String
        Get
            ' Without an account the literal "CostPool" is returned; the setter ignores its value,
            ' so the name always comes from the account.
            If Me._Account Is Nothing Then Return "CostPool"
            Return Me._Account.NameWithoutNumber
        End Get
        Set(ByVal Value As String)
            ' Do nothing
        End Set
    End Property

    Public Overrides Property ShortName() As String
        Get
            ' An explicitly set short name takes precedence; otherwise the same account-based
            ' fallback as Name applies.
            If String.IsNullOrEmpty(Me._ShortName) Then
                If Me._Account Is Nothing Then
                    Return "CostPool"
                Else
                    Return Me._Account.NameWithoutNumber
                End If
            End If
            Return MyBase.ShortName
        End Get
        Set(ByVal Value As String)
            MyBase.ShortName = Value
        End Set
    End Property

    Public Property Account() As Account
        Get
            Return Me._Account
        End Get
        Set(ByVal value As Account)
            Me._Account = value
            ' Setting the account also points that account's Pool back at this pool, so both sides
            ' stay linked; the value must not be Nothing, since it is dereferenced here.
            Me._Account.Pool = Me
        End Set
    End Property

    Public Property ProvisionalRate() As Double
        Get
            Return Me._ProvisionalRate
        End Get
        Set(ByVal Value As Double)
            Me._ProvisionalRate = Value
        End Set
    End Property

    Public Property AllocationUnits() As String
        Get
            Return Me._AllocationUnits
        End Get
        Set(ByVal Value As String)
            Me._AllocationUnits = Value
        End Set
    End Property

    Public Property UseForCOM() As Boolean
        Get
            Return Me._UseForCOM
        End Get
        Set(ByVal Value As Boolean)
            Me._UseForCOM = Value
        End Set
    End Property

    Public ReadOnly Property PoolComponents() As CostComponentList
        Get
            If Me._PoolComponents Is Nothing Then
                ' Created on first access as a PoolComponentList owned by this pool, so callers
                ' never see Nothing.
                Me._PoolComponents = New PoolComponentList(Me)
            End If
            Return Me._PoolComponents
        End Get
    End Property

    Public ReadOnly Property BaseComponents() As CostComponentList
        Get
            If Me._BaseComponents Is Nothing Then
                Me._BaseComponents = New BaseComponentList(Me)
            End If
            Return Me._BaseComponents
        End Get
    End Property

    Public Function CanCreateComponentFrom(ByVal Source As Account) As Boolean
        ' Only an Indirect pool that is not an allocation center and has an account accepts an
        ' account source. The pool's own account and its sub-accounts are refused, so a pool
        ' cannot draw from itself.
        If Source Is Nothing Then
            Return False
        ElseIf Not PoolClass = PoolClassEnum.Indirect Then
            Return False
        ElseIf PoolType = PoolTypeEnum.AllocationCenter Then
            Return False
        ElseIf Me.Account Is Nothing Then
            Return False
        ElseIf Source Is Me.Account Then
            Return False
        ElseIf Source.IsSubAccountOf(Me.Account) Then
            Return False
        Else
            Return True
        End If
    End Function

    Public Function CanCreateComponentFrom(ByVal Source As CostComponent) As Boolean
        ' Same checks as the account overload, but without the self or sub-account test.
        If Source Is Nothing Then
            Return False
        ElseIf Not PoolClass = PoolClassEnum.Indirect Then
            Return False
        ElseIf PoolType = PoolTypeEnum.AllocationCenter Then
            Return False
        ElseIf Me.Account Is Nothing Then
            Return False
        Else
            Return True
        End If
    End Function

    Public Function AddPoolComponentFrom(ByVal Source As Account) As CostComponent
        If CanCreateComponentFrom(Source) Then

            ' Do not allow duplicates
            For Each Comp As CostComponent In PoolComponents
                ' Duplicates are detected by reference to the same source account. Nothing is
                ' returned both for a rejected source and for a duplicate, so callers cannot tell
                ' these cases apart.
                If Comp.SourceType = ComponentSourceEnum.Account AndAlso CType(Comp, AccountBasedComponent).Source Is Source Then
                    Return Nothing
                End If
            Next

            Dim NewComponent As New AccountBasedComponent()
            NewComponent.Source = Source
            Return PoolComponents.Add(NewComponent)
        End If
        Return Nothing
    End Function

    Public Function AddPoolComponentFrom(ByVal Source As CostComponent) As CostComponent
        If CanCreateComponentFrom(Source) Then

            ' Do not allow duplicates
            For Each Comp As CostComponent In PoolComponents
                If Comp.SourceType = ComponentSourceEnum.Component AndAlso CType(Comp, ComponentBasedComponent).Source Is Source Then
                    Return Nothing
                End If
            Next

            Dim NewComponent As New ComponentBasedComponent()
            NewComponent.Source = Source
            ' The new component copies the source's name at creation; later renames of the source
            ' are not carried over here.
            NewComponent.Name = Source.Name
            Return Me.PoolComponents.Add(NewComponent)
        End If
        Return Nothing
    End Function

    Public Function AddBaseComponentFrom(ByVal Source As Account) As CostComponent
        If CanCreateComponentFrom(Source) Then

            ' Do not allow duplicates
            For Each Comp As CostComponent In BaseComponents
                If Comp.SourceType = ComponentSourceEnum.Account AndAlso CType(Comp, AccountBasedComponent).Source Is Source Then
                    Return Nothing
                End If
            Next

            Dim NewComponent As New AccountBasedComponent()
            NewComponent.Source = Source
            Return BaseComponents.Add(NewComponent)
        End If
        Return Nothing
    End Function

    Public Function AddBaseComponentFrom(ByVal Source As CostComponent) As CostComponent
        If CanCreateComponentFrom(Source) Then

            ' Do not allow duplicates
            For Each Comp As CostComponent In BaseComponents
                If Comp.SourceType = ComponentSourceEnum.Component AndAlso CType(Comp, ComponentBasedComponent).Source Is Source Then
                    Return Nothing
                End If
            Next

            Dim NewComponent As New ComponentBasedComponent()
            NewComponent.Source = Source
            NewComponent.Name = Source.Name
            Return Me.BaseComponents.Add(NewComponent)
        End If
        Return Nothing
    End Function

    Public Function IsDependentOn(ByVal OtherPool As CostPool) As Boolean
        Return GetReferencedPools.Contains(OtherPool)
    End Function

    Public Function GetReferencedPools() As List(Of CostPool)
        Dim referencedPools As New List(Of CostPool)

        ' Only Indirect pools scan their own components; every pool still takes part in the
        ' allocation-center scan below.
        If PoolClass = PoolClassEnum.Indirect Then
            ' Add referenced pools from components to list
            For Each Comp As CostComponent In PoolComponents
                If Comp.SourceType = ComponentSourceEnum.Component Then
                    ' A component-based component contributes the pool that owns its source
                    ' component, added once.
                    Dim Pool As CostPool = CType(Comp, ComponentBasedComponent).Source.Pool
                    If Not referencedPools.Contains(Pool) Then
                        referencedPools.Add(Pool)
                    End If
                End If
            Next
            For Each Comp As CostComponent In BaseComponents
                If Comp.SourceType = ComponentSourceEnum.Component Then
                    Dim Pool As CostPool = CType(Comp, ComponentBasedComponent).Source.Pool
                    If Not referencedPools.Contains(Pool) Then
                        referencedPools.Add(Pool)
                    End If
                End If
            Next
        End If

        ' Allocation centers other than this pool whose base components carry this pool's id also
        ' count as referenced.
        For Each Pool As CostPool In Model.CostPools
            ' Find allocation centers
            If Not Pool Is Me AndAlso Pool.PoolClass = PoolClassEnum.AllocationCenter Then
                ' Add referring pools from base component to list
                For Each Comp As ValueBasedComponent In Pool.BaseComponents
                    If Comp.SourceId = Me.id AndAlso Not referencedPools.Contains(Comp.Source) Then
                        referencedPools.Add(Comp.Pool)
                    End If
                Next
            End If
        Next

        Return referencedPools
    End Function

    Public Function GetRate(ByVal DateRange As DateRange, ByVal RateType As RateTypeEnum) As Double
        ' Actual rates come from Cache for the date range and this pool's id, while provisional
        ' rates are the stored value; any other RateType falls through and returns the default 0.
        Select Case RateType
            Case RateTypeEnum.Actual
                Return Cache.Rate(DateRange, Me.id)
            Case RateTypeEnum.Provisional
                Return Me.ProvisionalRate
        End Select
    End Function

    Public Function GetAllAccounts() As List(Of Account)
        Dim allAccounts As New List(Of Account)
        ' The pool's own account comes first, followed by all its descendant accounts; an account
        ' must be set.
        allAccounts.Add(Me.Account)
        allAccounts.AddRange(Me.Account.Accounts.Flatten)
        Return allAccounts
    End Function

    Public Function GetJobAllocation(ByVal DateRange As DateRange, ByVal RateType As RateTypeEnum, ByVal JobId As String) As Double
        ' Only Indirect pools allocate to jobs; every other class yields 0.
        If PoolClass <> PoolClassEnum.Indirect Then Return 0

        Dim totAlloc As Double = 0
        ' Find the allocation of this pool in the base components 
        For Each comp As CostComponent In BaseComponents
            ' Do not include a base component in the total which is an allocation during simulation
            If Not comp.IsAllocated Then
                ' Each base component's allocation for the job is summed, e.g. 40 and 60 give 100.
                totAlloc += comp.GetAllocation(DateRange, RateType, JobId)
            End If
        Next
        Return totAlloc
    End Function

    Public Function GetAllocationCenterBaseTotal() As Double
        ' The check uses the type rather than the class; for an AllocationCenter pool, base values
        ' of 30 and 70 give 100.
        If PoolType <> PoolTypeEnum.AllocationCenter Then Return 0

        Dim total As Double = 0
        For Each comp As ValueBasedComponent In BaseComponents
            total += comp.Value
        Next
        Return total
    End Function

    Private Sub EnsureAllocationCenterBaseComponents()
    End Sub

    Public Function GetAllocationCenterComponents() As List(Of CostComponent)
        Dim comps As New List(Of CostComponent)
        For Each Pool As CostPool In Model.CostPools
            If Not Pool Is Me AndAlso Pool.PoolClass = PoolClassEnum.AllocationCenter Then
                For Each Comp As ValueBasedComponent In Pool.BaseComponents
                    ' Collects the base components of other allocation centers that point at this
                    ' pool by id.
                    If Comp.SourceId = Me.id Then comps.Add(Comp)
                Next
            End If
        Next
        Return comps
    End Function

    Public ReadOnly Property CalcOrder As Integer
        Get
            ' A pool referencing nothing gets 0; otherwise it gets one more than the highest order
            ' among its referenced pools, so references to orders 0 and 2 give 3. The recursion
            ' relies on references forming no cycle.
            Dim maxCalcOrder As Integer = -1
            For Each pool In GetReferencedPools()
                If pool.CalcOrder > maxCalcOrder Then maxCalcOrder = pool.CalcOrder
            Next
            If maxCalcOrder < 0 Then Return 0 Else Return maxCalcOrder + 1
        End Get
    End Property

End Class

<Serializable()> _
Public Class CostPoolList
    Inherits ModelElementList(Of CostPool)

    Public Sub New(ByVal Owner As ModelElement)
        MyBase.new(Owner)
    End Sub

    Public Function FindPoolForAccount(ByVal Account As Account) As CostPool
        ' The given account is mapped to its top-level account, and pools are matched by that
        ' account's id; every pool in the list must have an account.
        If Account Is Nothing Then Return Nothing

        Dim findAccount = Account.TopLevelAccount
        If findAccount Is Nothing Then
            Return Nothing
        End If

        For i As Integer = 0 To Me.Count - 1
            If Me(i).Account.id = findAccount.id Then
                Return Me(i)
            End If
        Next
        Return Nothing
    End Function

    Public Function Find(ByVal id As String) As CostPool
        For Each Pool As CostPool In Me
            ' Ids match case-insensitively, and the first matching pool is returned.
            If String.Compare(Pool.id, id, True) = 0 Then
                Return Pool
            End If
        Next
        Return Nothing
    End Function

    Public Sub Sort()
        ' Sorts the underlying list in place using PoolSorter.
        Me._List.Sort(New PoolSorter())
    End Sub

End Class
