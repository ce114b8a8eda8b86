''' <summary>
''' Holds a pool's own components. Each added item is marked as a pool component, so its amount is
''' taken without a rate, and the list totals the pool's cost from several sources.
''' </summary>
Public Class PoolComponentList
    Inherits CostComponentList

    Public Overrides Function Add(ByVal Item As CostComponent) As CostComponent
        Item.IsPoolComponent = True
        Return MyBase.Add(Item)
    End Function

    Public Overrides Function GetTotal(DateRange As DateRange, RateType As RateTypeEnum) As Double
        Dim Result As Double = 0
        For C As Integer = 0 To Me.Count - 1
            Result += Me(C).GetAmount(DateRange, RateType)
        Next
        ' Adds the owner pool's account total. This takes no rate type, so it is the same for
        ' every rate type.
        Dim SourcePool As CostPool = CType(Owner, CostPool)
        Result += SourcePool.Account.GetTotal(DateRange)

        ' Each allocation-center pool adds the amount of its first base component whose SourceId
        ' is this pool's id. That component is cast to ValueBasedComponent.
        For Each Pool As CostPool In Model.CostPools
            If Pool.PoolType = PoolTypeEnum.AllocationCenter Then
                Dim SourceComponent As ValueBasedComponent = Nothing
                For Each Comp As CostComponent In Pool.BaseComponents
                    If Comp.SourceId = SourcePool.id Then
                        SourceComponent = CType(Comp, ValueBasedComponent)
                        Exit For
                    End If
                Next
                If Not SourceComponent Is Nothing Then
                    Result += SourceComponent.GetAmount(DateRange, RateType)
                End If
            End If
        Next

        Return Result
    End Function

    Public Sub New(ByVal Owner As ModelElement)
        MyBase.New(Owner)
    End Sub

End Class
