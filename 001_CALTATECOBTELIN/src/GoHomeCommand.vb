''' <summary>
''' Opens the home page if not open, or selects it
''' </summary>
<Command("GoHome")> Public Class GoHomeCommand
    Inherits BaseCommand

    Public Overrides Sub OnExecute()
        ' A child named "Home" is reused if open; otherwise a HomeView titled "Start Page" is
        ' created.
        Dim cmd As SetViewCommand = New SetViewCommand()
        cmd.Name = "Home"
        cmd.Type = "HomeView"
        cmd.Parameters("Title") = "Start Page"
        cmd.Execute()
    End Sub

End Class
