' Shows the error display for a fixed test exception, passing the Message parameter along.
Imports System.Windows.Forms

<CommandAttribute("RaiseError")> _
Public Class RaiseErrorCommand
    Inherits BaseCommand

    Public Property Message As String
        Get
            Return Parameters("Message")
        End Get
        Set(ByVal value As String)
            Parameters("Message") = value
        End Set
    End Property

    Public Overrides Sub OnExecute()
        ' The exception is created but never thrown, so the error display runs without unwinding
        ' the command.
        ExceptionManager.ShowError(New Exception("Test Exception"), Message)
    End Sub


End Class
