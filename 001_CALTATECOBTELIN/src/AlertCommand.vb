''' <summary>
''' Shows a modal alert dialog over the main form, set up from the command's named parameters. A
''' non-empty Message takes precedence; MessageKey is used only when Message is null or empty, and
''' if both are empty the dialog gets no message. An image is applied only when Image is non-empty.
''' </summary>
<CommandAttribute("Alert")> _
Public Class AlertCommand
    Inherits BaseCommand

    Public Property MessageKey() As String
        Get
            Return Parameters("MessageKey")
        End Get
        Set(ByVal value As String)
            Parameters("MessageKey") = value
        End Set
    End Property

    Public Property Message() As String
        Get
            Return Parameters("Message")
        End Get
        Set(ByVal value As String)
            Parameters("Message") = value
        End Set
    End Property

    Public Property Image() As String
        Get
            Return Parameters("Image")
        End Get
        Set(ByVal value As String)
            Parameters("Image") = value
        End Set
    End Property

    Public Sub New()

    End Sub

    Public Overrides Sub OnExecute()

        Dim dlg As New AlertDialog
        If String.IsNullOrEmpty(Message) Then
            If Not String.IsNullOrEmpty(MessageKey) Then
                dlg.SetMessageKey(MessageKey)
            End If
        Else
            dlg.SetMessage(Message)
        End If
        If Not String.IsNullOrEmpty(Image) Then
            dlg.SetImage(Image)
        End If
        dlg.ShowDialog(My.Forms.MainForm)
        ' A form shown with ShowDialog is not disposed when it closes, so it is disposed here once
        ' the modal call returns.
        dlg.Dispose()
    End Sub

End Class
