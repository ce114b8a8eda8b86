''' <summary>
''' Abstract list of cost components tied to an owning model element. It gives access to the owner's
''' model and a summed amount over a date range.
''' </summary>
<Serializable()>
Public MustInherit Class CostComponentList
    Inherits ModelElementList(Of CostComponent)

    Public Overridable Function GetTotal(ByVal DateRange As DateRange) As Double
        Return GetTotal(DateRange, RateTypeEnum.Actual)
    End Function

    Public ReadOnly Property Model() As CostModel
        Get
            If _Owner Is Nothing Then
                Return Nothing
            End If
            Return _Owner.Model
        End Get
    End Property

    Public Overridable Function GetTotal(ByVal DateRange As DateRange, ByVal RateType As RateTypeEnum) As Double
        Dim Result As Double = 0
        ' Sums raw GetAmount values, not allocations, so no pool rates are applied here. An empty
        ' list gives 0.
        For C As Integer = 0 To Me.Count - 1
            Result += Me(C).GetAmount(DateRange, RateType)
        Next
        Return Result
    End Function

    Public Sub New(ByVal Owner As ModelElement)
        MyBase.New(Owner)
    End Sub
End Class
