''' <summary>
''' Opens the rate model editor
''' </summary>
<Command("EditRateModel")> Public Class EditRateModelCommand
    Inherits OBTELINCommand

    ''' <summary>
    ''' Delegates to SetViewCommand, which reuses the RateModel view if it is open or otherwise
    ''' builds it from type RateModelEditor.
    ''' </summary>
    Public Overrides Sub OnExecute()
        Dim cmd As SetViewCommand = New SetViewCommand()
        cmd.Name = "RateModel"
        cmd.Type = "RateModelEditor"
        cmd.Parameters("Title") = "Rate Model Editor"
        cmd.Execute()
    End Sub

End Class
