Public Class HelpBar

    Private _URL As String

    Public Property URL() As String
        Get
            Return _URL
        End Get
        Set(ByVal value As String)
            Navigate(value)
        End Set
    End Property

    Public Sub Navigate(ByVal URL As String)
        If URL.StartsWith("help://") = True Then
            URL = My.Resources.HelpURL + URL.Substring(7)
        End If
        _URL = URL
        wb.Navigate(URL)
    End Sub

    Private Sub HelpBar_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Navigate("help://default.htm")
    End Sub
End Class
