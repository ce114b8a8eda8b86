' Shows the about dialog modally over the main form and disposes it once it closes.
Imports System.Windows.Forms

''' <summary>
''' Displays the about dialog
''' </summary>
<Command("HelpAbout")> Public Class HelpAboutCommand
    Inherits BaseCommand

    Public Overrides Sub OnExecute()
        Dim dlg As AboutDialog = New AboutDialog()
        dlg.ShowDialog(MainForm)
        dlg.Dispose()
    End Sub

End Class
