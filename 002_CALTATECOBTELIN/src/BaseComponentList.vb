''' <summary>
''' Holds a pool's base components. Each added item is marked as a base component, so its allocation
''' is scaled by the pool rate. Removing an item also deletes every component in other pools that
''' draws on it.
''' </summary>
Public Class BaseComponentList
    Inherits CostComponentList

    Public Overrides Function Add(ByVal Item As CostComponent) As CostComponent
        Item.IsPoolComponent = False
        Return MyBase.Add(Item)
    End Function

    Public Overrides Sub OnItemRemoved(ByVal Item As CostComponent)
        Dim PCList As New List(Of CostComponent)
        Dim BCList As New List(Of CostComponent)

        ' Matches are made by id against each component-sourced entry in both lists of every other
        ' pool. The owning pool is skipped.
        For Each mPool As CostPool In Owner.Model.CostPools
            If mPool Is Owner Then Continue For
            For Each mComponent As CostComponent In mPool.PoolComponents
                If mComponent.SourceType = ComponentSourceEnum.Component AndAlso mComponent.SourceId = Item.id Then
                    PCList.Add(mComponent)
                End If
            Next
            For Each mComponent As CostComponent In mPool.BaseComponents
                If mComponent.SourceType = ComponentSourceEnum.Component AndAlso mComponent.SourceId = Item.id Then
                    BCList.Add(mComponent)
                End If
            Next
        Next

        ' Matches are gathered first and removed afterwards, so no list changes while it is being
        ' enumerated. Each match is removed from its own pool's list.
        For Each mComponent As CostComponent In PCList
            mComponent.Pool.PoolComponents.Remove(mComponent)
        Next
        For Each mComponent As CostComponent In BCList
            mComponent.Pool.BaseComponents.Remove(mComponent)
        Next

    End Sub

    Public Sub New(ByVal Owner As ModelElement)
        MyBase.New(Owner)
    End Sub

End Class
