' Passes the Message parameter to the main form's progress indicator. The command holds no other
' state.
Imports CALTATEC.OBTELIN.Core

''' <summary>
''' Shows the progress indicator with a message
''' </summary>
<Command("ShowProgress")> Public Class ShowProgressCommand
    Inherits BaseCommand

    Public Property Message As String
        Get
            Return Parameters("Message")
        End Get
        Set(value As String)
            Parameters("Message") = value
        End Set
    End Property

    Public Overrides Sub OnExecute()
        MainForm.ShowProgress(Message)
    End Sub

End Class
