<CommandAttribute("ClearActivation")> _
Public Class ClearActivation
    Inherits OBTELINCommand

    Public Sub New()
    End Sub

    ''' <summary>
    ''' Removes the key from the company file, then exits the application. As an OBTELINCommand, a
    ''' session is required first.
    ''' </summary>
    Public Overrides Sub OnExecute()
        Dim lm As LicenseManager = New LicenseManager
        lm.ClearFromQB()

        MessageBox.Show("The OBTELIN Activation key has been removed from your company file")
        System.Windows.Forms.Application.Exit()
    End Sub
End Class
