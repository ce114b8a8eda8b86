''' <summary>
''' Base for pool components. It turns an amount that subclasses compute into an allocation, and it
''' finds where a component is reused by other pools. A component's list sets IsPoolComponent when
''' the component is added, and Pool is the component's Parent. GetAllocation returns the raw amount
''' for pool components and multiplies a base component's amount by its pool's rate. IsAllocated,
''' GetAllocatedTo and GetIncludedIn scan the model's other indirect pools for component-sourced
''' entries that point to this instance.
''' </summary>
<Serializable()>
Public MustInherit Class CostComponent
    Inherits ModelElement

#Region " Properties "

    ''' <summary>
    ''' The element the amount derives from, or Nothing. SourceId reads its id, and subclasses
    ''' expose it under their own type.
    ''' </summary>
    Protected _Source As ModelElement

    Public MustOverride ReadOnly Property SourceType() As ComponentSourceEnum
    Public MustOverride Function GetAmount(ByVal DateRange As DateRange) As Double
    Public MustOverride Function GetAmount(ByVal DateRange As DateRange, ByVal JobId As String) As Double
    Public MustOverride Function OriginalAccount() As Account
    Public MustOverride Function IsUnallowable() As Boolean

    Protected Sub New()
    End Sub

    ''' <summary>
    ''' PoolComponentList.Add sets this to True and BaseComponentList.Add sets it to False. It
    ''' decides whether GetAllocation applies a rate.
    ''' </summary>
    Private _IsPoolComponent As Boolean
    Public Property IsPoolComponent() As Boolean
        Get
            Return _IsPoolComponent
        End Get
        Set(ByVal value As Boolean)
            _IsPoolComponent = value
        End Set
    End Property
#End Region

    ''' <summary>
    ''' Parent is cast to CostPool, so any parent that is set must be a pool.
    ''' </summary>
    Public ReadOnly Property Pool() As CostPool
        Get
            If Parent Is Nothing Then
                Return Nothing
            Else
                Return CType(Parent, CostPool)
            End If
        End Get
    End Property

    ''' <summary>
    ''' Returns an empty string rather than Nothing when there is no source, so id comparisons need
    ''' no null check.
    ''' </summary>
    Public ReadOnly Property SourceId() As String
        Get
            If _Source Is Nothing Then
                Return String.Empty
            Else
                Return _Source.id
            End If
        End Get
    End Property

    Public Overridable ReadOnly Property AllocationName() As String
        Get
            If Pool Is Nothing Then
                Return Name
            End If
            Return StringUtil.GetAllocationName(Pool, Me)
        End Get
    End Property

    ''' <summary>
    ''' By default the rate type is ignored and the abstract date-range overload decides the amount.
    ''' Subclasses such as ComponentBasedComponent override this.
    ''' </summary>
    Public Overridable Function GetAmount(ByVal DateRange As CALTATEC.OBTELIN.DateRange, ByVal RateType As CALTATEC.OBTELIN.RateTypeEnum) As Double
        Return GetAmount(DateRange)
    End Function

    Public Overridable Function GetAmount(ByVal DateRange As CALTATEC.OBTELIN.DateRange, ByVal RateType As CALTATEC.OBTELIN.RateTypeEnum, ByVal JobId As String) As Double
        Return GetAmount(DateRange, JobId)
    End Function

    Public Overridable Function GetAllocation(ByVal DateRange As DateRange, ByVal RateType As RateTypeEnum) As Double
        If IsPoolComponent Then
            Return GetAmount(DateRange, RateType)
        Else
            Dim A As Double = GetAmount(DateRange, RateType)

            ' A zero amount returns before the pool's rate is looked up.
            If A = 0 Then
                Return 0
            End If

            ' Example: an amount of 1000 with an actual rate of 0.25 returns 250. Budget rate
            ' types, and any others not listed, reach End Function without a Return, so the result
            ' is Double's default, 0.
            Select Case RateType
                Case RateTypeEnum.Actual
                    Return Pool.GetRate(DateRange, RateType) * A
                Case RateTypeEnum.Budget, RateTypeEnum.Budget_LE, RateTypeEnum.Budget_Std

                Case RateTypeEnum.Provisional
                    Return Pool.ProvisionalRate * A
            End Select
        End If
    End Function

    ''' <summary>
    ''' Works like the overload above, but is narrowed to one job through the job-aware GetAmount.
    ''' </summary>
    Public Overridable Function GetAllocation(ByVal DateRange As DateRange, ByVal RateType As RateTypeEnum, ByVal JobId As String) As Double
        If IsPoolComponent Then
            Return GetAmount(DateRange, RateType, JobId)
        Else

            Dim A As Double = GetAmount(DateRange, RateType, JobId)

            If A = 0 Then
                Return 0
            End If

            Select Case RateType
                Case RateTypeEnum.Actual
                    Return Pool.GetRate(DateRange, RateType) * A
                Case RateTypeEnum.Budget, RateTypeEnum.Budget_LE, RateTypeEnum.Budget_Std

                Case RateTypeEnum.Provisional
                    Return Pool.ProvisionalRate * A
            End Select

        End If
    End Function

    ''' <summary>
    ''' A match is decided by reference identity, not by id. The component's own pool and
    ''' non-indirect pools are skipped, and the first match ends the search.
    ''' </summary>
    Public Function IsAllocated() As Boolean
        For Each OtherPool As CostPool In Model.CostPools
            If OtherPool.PoolClass = PoolClassEnum.Indirect Then
                If OtherPool Is Pool Then Continue For
                For Each mComponent As CostComponent In OtherPool.PoolComponents
                    If mComponent.SourceType = ComponentSourceEnum.Component Then
                        ' Any entry that reports a Component source type is assumed to be a
                        ' ComponentBasedComponent for this cast.
                        If CType(mComponent, ComponentBasedComponent).Source Is Me Then
                            Return True
                        End If
                    End If
                Next
            End If
        Next
        Return False
    End Function

    Public Function GetAllocatedTo() As List(Of CostComponent)
        Dim mComponents As New List(Of CostComponent)
        For Each OtherPool As CostPool In Model.CostPools
            If OtherPool.PoolClass = PoolClassEnum.Indirect Then
                If OtherPool Is Pool Then Continue For
                For Each mComponent As CostComponent In OtherPool.PoolComponents
                    If mComponent.SourceType = ComponentSourceEnum.Component Then
                        If CType(mComponent, ComponentBasedComponent).Source Is Me Then
                            mComponents.Add(mComponent)
                        End If
                    End If
                Next
            End If
        Next
        Return mComponents
    End Function

    ''' <summary>
    ''' Works like GetAllocatedTo, but searches the other indirect pools' base components instead of
    ''' their pool components.
    ''' </summary>
    Public Function GetIncludedIn() As List(Of CostComponent)
        Dim mComponents As New List(Of CostComponent)
        For Each OtherPool As CostPool In Model.CostPools
            If OtherPool.PoolClass = PoolClassEnum.Indirect Then
                If OtherPool Is Pool Then Continue For
                For Each mComponent As CostComponent In OtherPool.BaseComponents
                    If mComponent.SourceType = ComponentSourceEnum.Component Then
                        If CType(mComponent, ComponentBasedComponent).Source Is Me Then
                            mComponents.Add(mComponent)
                        End If
                    End If
                Next
            End If
        Next
        Return mComponents
    End Function

End Class
