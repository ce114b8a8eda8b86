''' <summary>
''' Shows the activation wizard over the main form. Only when it returns OK and the license feature
''' level has changed does it show a restart alert and restart the application.
''' </summary>
<Command("DoActivation")> Public Class DoActivationCommand
    Inherits BaseCommand

    Public Overrides Sub OnExecute()
        Dim lic As Integer = Services.License.FeatureLevel

        Dim wiz As ActivationWizard = New ActivationWizard()
        wiz.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent

        If wiz.ShowDialog(MainForm) = System.Windows.Forms.DialogResult.OK AndAlso Services.License.FeatureLevel <> lic Then
            CommandProcessor.Execute("Alert?MessageKey=AppRestart")
            Services.Main.Restart(Nothing)
        End If
    End Sub
End Class
