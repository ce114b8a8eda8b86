''' <summary>
''' Opens the contract editor
''' </summary>
<Command("EditContracts")> Public Class EditContractsCommand
    Inherits OBTELINCommand

    ''' <summary>
    ''' Delegates to SetViewCommand, which reuses an open ContractView child or creates one titled
    ''' Contract Information.
    ''' </summary>
    Public Overrides Sub OnExecute()
        Dim cmd As SetViewCommand = New SetViewCommand()
        cmd.Name = "ContractView"
        cmd.Type = "ContractView"
        cmd.Parameters("Title") = "Contract Information"
        cmd.Execute()
    End Sub

End Class
