' Clears all cached data held by the data service.
Imports System.Windows.Forms

<Command("ClearCache")> _
Public Class ClearCacheCommand
    Inherits BaseCommand

    Public Overrides Sub OnExecute()
        Services.Data.ClearAll()
    End Sub

End Class
