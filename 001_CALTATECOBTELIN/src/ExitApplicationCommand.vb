Imports System.Windows.Forms

''' <summary>
''' Exits the application
''' </summary>
<Command("ExitApplication")> Public Class ExitApplicationCommand
    Inherits BaseCommand

    Public Overrides Sub OnExecute()
        ' Shutdown is left to the main form; no confirmation is asked here.
        Services.Main.Shutdown()
    End Sub

End Class
