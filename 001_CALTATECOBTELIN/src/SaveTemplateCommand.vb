' Asks for a target XML file, defaulting to CompanyTemplate.xml, and saves the current model there
' with its own SaveAs. Cancelling saves nothing.
Imports System.Windows.Forms

''' <summary>
''' Saves the template
''' </summary>
<Command("SaveTemplate")> Public Class SaveTemplateCommand
    Inherits BaseCommand

    Public Overrides Sub OnExecute()
        Dim dlg As SaveFileDialog = New SaveFileDialog()
        dlg.Filter = "XML Files (*.xml)|*.xml|All Files (*.*)|*.*"
        dlg.FileName = "CompanyTemplate.xml"

        If dlg.ShowDialog = Windows.Forms.DialogResult.OK Then
            Services.Model.SaveAs(dlg.FileName)
        End If
    End Sub

End Class
