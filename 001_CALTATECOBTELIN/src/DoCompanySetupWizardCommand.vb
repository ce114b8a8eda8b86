' Shows the company setup wizard modally over the main window; Using disposes it afterwards.
Imports System.Windows.Forms

<CommandAttribute("DoCompanySetupWizard")> _
Public Class DoCompanySetupWizardCommand
    Inherits BaseCommand


    Public Overrides Sub OnExecute()
        Using wiz As New CompanySetupWizard
            wiz.ShowDialog(Services.Main)
        End Using
    End Sub
End Class
