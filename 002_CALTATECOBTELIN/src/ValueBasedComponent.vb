' ValueBasedComponent is a cost component whose amount is a fixed share of its pool. Its Value
' divided by the pool's allocation-center base total gives Percent. GetAmount multiplies the
' pool's component total for a date range by that share, and the job id is ignored.
Option Explicit On
Option Compare Binary
Option Strict On

<Serializable()> _
Public Class ValueBasedComponent
    Inherits CostComponent

    ''' <summary>
    ''' Reads the base's stored source as a CostPool; CType throws if a non-CostPool source was
    ''' stored through the base class.
    ''' </summary>
    Public Shadows Property Source() As CostPool
        Get
            Return CType(_Source, CostPool)
        End Get
        Set(ByVal value As CostPool)
            _Source = value
        End Set
    End Property

    Private _Value As Double
    Public Property Value() As Double
        Get
            Return _Value
        End Get
        Set(ByVal value As Double)
            _Value = value
        End Set
    End Property

    Private _Units As String
    Public Property Units() As String
        Get
            Return _Units
        End Get
        Set(ByVal value As String)
            _Units = value
        End Set
    End Property

    ''' <summary>
    ''' E.g. Value 250 with a base total of 1000 gives 0.25; with no pool or a base total of zero or
    ''' less the share is 0.
    ''' </summary>
    Public ReadOnly Property Percent() As Double
        Get
            If Pool Is Nothing Then
                Return 0.0
            Else
                Dim BaseTotal As Double = Pool.GetAllocationCenterBaseTotal
                If BaseTotal > 0 Then
                    Return _Value / BaseTotal
                Else
                    Return 0.0
                End If
            End If
        End Get
    End Property


    Public Overrides ReadOnly Property SourceType() As ComponentSourceEnum
        Get
            Return ComponentSourceEnum.Value
        End Get
    End Property

    ''' <summary>
    ''' Built from the pool and source names. The setter discards its value, so the name cannot be
    ''' assigned.
    ''' </summary>
    Public Overrides Property Name() As String
        Get
            If _Source Is Nothing Then
                Return String.Empty
            Else
                Return StringUtil.GetAllocationName(Pool.Name, Source.Name)
            End If
        End Get
        Set(ByVal value As String)

        End Set
    End Property

    Public Overrides ReadOnly Property AllocationName() As String
        Get
            Return Name
        End Get
    End Property

    Public Overrides Function GetAmount(ByVal DateRange As DateRange) As Double

        ' E.g. a pool total of 40000 at 0.25 gives 10000. Pool must be set, since it is
        ' dereferenced before Percent checks it.
        Return Pool.PoolComponents.GetTotal(DateRange) * Percent
    End Function

    Public Overrides Function GetAmount(ByVal DateRange As DateRange, ByVal JobId As String) As Double
        ' Every job gets the same amount, because the job id is not used.
        Return GetAmount(DateRange)
    End Function

    ''' <summary>
    ''' A value-based share has no originating account and is never unallowable.
    ''' </summary>
    Public Overloads Overrides Function OriginalAccount() As Account
        Return Nothing
    End Function

    Public Overrides Function IsUnallowable() As Boolean
        Return False
    End Function

End Class
