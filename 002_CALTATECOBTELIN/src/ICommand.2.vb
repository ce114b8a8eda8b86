Public Interface ICommand
    Property Caller As Object
    Property Target As Object
    ReadOnly Property Parameters As CommandParameterCollection
    ReadOnly Property Result As CommandResult
    ReadOnly Property CanUndo As Boolean
    Sub Execute()
    Sub Undo()
    Sub Redo()
End Interface

''' <summary>
''' Resolves a name to an object. Each implementer decides what an unknown name returns.
''' </summary>
Public Interface ICommandTarget
    Function GetTarget(ByVal Name As String) As Object
End Interface
