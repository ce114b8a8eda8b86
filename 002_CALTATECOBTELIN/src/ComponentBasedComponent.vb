''' <summary>
''' Represents a component whose amount is another component's allocation, so costs allocated out of
''' one pool can appear in another. The source is kept in the base class's _Source field, which lets
''' SourceId report its id. Every GetAmount overload returns 0 without a source and otherwise asks
''' the source for GetAllocation, so the source's pool rate applies when the source is a base
''' component. The overload that takes only a date range uses the Actual rate type, and the account
''' and allowability checks go straight to the source.
''' </summary>
<Serializable()>
Public Class ComponentBasedComponent
    Inherits CostComponent

    Public Property Source() As CostComponent
        Get
            Return CType(_Source, CostComponent)
        End Get
        Set(ByVal value As CostComponent)
            _Source = value
        End Set
    End Property

    Public Overrides ReadOnly Property SourceType() As ComponentSourceEnum
        Get
            Return ComponentSourceEnum.Component
        End Get
    End Property

    Public Overrides Property Name() As String
        Get
            If Source Is Nothing Then
                Return String.Empty
            End If
            ' A name set from outside is ignored because the setter body is empty, so the name
            ' always follows the source's allocation name.
            Return Source.AllocationName
        End Get
        Set(ByVal value As String)

        End Set
    End Property

    Public Overrides Function GetAmount(ByVal DateRange As CALTATEC.OBTELIN.DateRange) As Double
        Return GetAmount(DateRange, RateTypeEnum.Actual)
    End Function

    Public Overrides Function GetAmount(ByVal DateRange As DateRange, ByVal RateType As RateTypeEnum) As Double
        If Source Is Nothing Then
            Return 0
        End If
        Return Source.GetAllocation(DateRange, RateType)
    End Function

    Public Overrides Function GetAmount(ByVal DateRange As DateRange, ByVal JobId As String) As Double
        If Source Is Nothing Then
            Return 0
        End If

        Return Source.GetAllocation(DateRange, RateTypeEnum.Actual, JobId)
    End Function

    Public Overrides Function GetAmount(ByVal DateRange As DateRange, ByVal RateType As RateTypeEnum, ByVal JobId As String) As Double
        If Source Is Nothing Then
            Return 0
        End If
        Return Source.GetAllocation(DateRange, RateType, JobId)
    End Function

    Public Overrides Function OriginalAccount() As Account
        Return Source.OriginalAccount
    End Function

    Public Overrides Function IsUnallowable() As Boolean
        Return Source.IsUnallowable
    End Function

End Class
