''' <summary>
''' Shows an image and a message, looking either one up by key in the project's resources or taking
''' the message text as given.
''' </summary>
Public Class AlertDialog

    Public Sub SetImage(ByVal Key As String)
        Me.PictureBox1.Image = My.Resources.ResourceManager.GetObject(Key)
    End Sub

    Public Sub SetMessageKey(ByVal Key As String)
        Me.Label1.Text = My.Resources.ResourceManager.GetString(Key)
    End Sub

    Public Sub SetMessage(ByVal Value As String)
        Me.Label1.Text = Value
    End Sub
End Class
