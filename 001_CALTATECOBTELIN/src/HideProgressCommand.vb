' Hides the main form's progress display.
Imports System.Windows.Forms

<CommandAttribute("HideProgress")> _
Public Class HideProgressCommand
    Inherits BaseCommand

    Public Overrides Sub OnExecute()
        My.Forms.MainForm.HideProgress()
    End Sub
End Class
