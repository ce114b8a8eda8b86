' Writes the current model, with no dialog, to the file named by the Filename parameter, using
' ModelWriter. It is marked as not requiring a connection.
Imports System.Windows.Forms

''' <summary>
''' Saves the model to a specified filename
''' </summary>
<Command("SaveModel")> Public Class SaveModelCommand
    Inherits OBTELINCommand

    Public Overrides ReadOnly Property RequiresConnection As Boolean
        Get
            Return False
        End Get
    End Property

    ''' <summary>
    ''' The property reads and writes the Filename parameter directly, so the two are always the
    ''' same value.
    ''' </summary>
    Public Property Filename As String
        Get
            Return Parameters("Filename")
        End Get
        Set(value As String)
            Parameters("Filename") = value
        End Set
    End Property

    Public Overrides Sub OnExecute()
        Dim ModelWriter As ModelWriter = New ModelWriter()
        ModelWriter.Model = Services.Model
        ModelWriter.Filename = Me.Filename
        ModelWriter.Write()
    End Sub

End Class
