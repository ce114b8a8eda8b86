' Lets the user pick an XML file, named by default after the company, and writes the current model
' there through ModelWriter. It is marked as not requiring a connection.
Imports System.Windows.Forms

<Command("DumpModel")> Public Class DumpModelCommand
    Inherits OBTELINCommand

    Public Overrides ReadOnly Property RequiresConnection As Boolean
        Get
            Return False
        End Get
    End Property

    Public Overrides Sub OnExecute()
        Dim dlg As SaveFileDialog = New SaveFileDialog()
        dlg.Filter = "XML Files (*.xml)|*.xml|All Files (*.*)|*.*"
        dlg.DefaultExt = ".xml"
        dlg.FileName = Services.Model.Company.Name & ".CostModelDump.xml"

        If dlg.ShowDialog = DialogResult.OK Then
            Dim ModelWriter As ModelWriter = New ModelWriter()
            ModelWriter.Model = Services.Model
            ModelWriter.Filename = dlg.FileName
            ModelWriter.Write()
        End If

        ' The dialog is disposed whether the user saved or cancelled.
        dlg.Dispose()
    End Sub

End Class
