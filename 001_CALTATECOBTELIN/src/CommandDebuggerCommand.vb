''' <summary>
''' Opens a CommandDebugger window modelessly, so OnExecute returns at once.
''' </summary>
<CommandAttribute("CommandDebugger")> _
Public Class CommandDebuggerCommand
    Inherits BaseCommand

    Public Overrides Sub OnExecute()
        Dim dbg As New CommandDebugger
        dbg.Show()
    End Sub
End Class
