''' <summary>
''' Opens the preferences dialog modally over the main window and disposes it after it closes.
''' </summary>
<CommandAttribute("EditPreferences")> _
Public Class EditPreferencesCommand
    Inherits BaseCommand

    Public Overrides Sub OnExecute()
        Dim Dialog As PreferencesDialog = New PreferencesDialog
        Dim Result As DialogResult = Dialog.ShowDialog(Services.Main)
        Dialog.Dispose()
    End Sub


End Class
