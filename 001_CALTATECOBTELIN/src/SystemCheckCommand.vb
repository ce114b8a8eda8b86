' Shows the system check dialog modally over the main window and disposes it after it closes.
Imports System.Management
Imports System.Windows.Forms
Imports System.Data.SQLite

Imports CALTATEC.OBTELIN.Core

<Command("SystemCheck")> Public Class SystemCheckCommand
    Inherits BaseCommand

    Public Overrides Sub OnExecute()
        Dim dlg As SystemCheckDialog = New SystemCheckDialog()
        dlg.ShowDialog(Services.Main)
        dlg.Dispose()
    End Sub

End Class
