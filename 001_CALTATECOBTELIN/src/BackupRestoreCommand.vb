''' <summary>
''' Opens the backup and restore dialog modally over the main form, then disposes it once it closes.
''' </summary>
<CommandAttribute("BackupRestore")> _
Public Class BackupRestoreCommand
    Inherits BaseCommand

    Public Sub New()

    End Sub

    Public Overrides Sub OnExecute()
        Dim Dialog As BackupRestoreDialog = New BackupRestoreDialog()
        Dim Result As DialogResult = Dialog.ShowDialog(My.Forms.MainForm)
        Dialog.Dispose()
    End Sub


End Class
