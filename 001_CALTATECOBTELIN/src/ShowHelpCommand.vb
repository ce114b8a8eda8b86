''' <summary>
''' Displays help topics if the user has a connection to the internet
''' </summary>
<Command("ShowHelp")> Public Class ShowHelpCommand
    Inherits BaseCommand

    Public Property URL As String
        Get
            Return Parameters("URL")
        End Get
        Set(value As String)
            Parameters("URL") = value
        End Set
    End Property

    ''' <summary>
    ''' Hands the URL to the shell so the system's default handler opens it. An empty URL falls back
    ''' to a fixed help address.
    ''' </summary>
    Public Overrides Sub OnExecute()
        If String.IsNullOrEmpty(URL) Then
            URL = "http://www.vellatec.com/icathelp"
        End If

        Dim psi As System.Diagnostics.ProcessStartInfo = New System.Diagnostics.ProcessStartInfo(URL)
        psi.UseShellExecute = True
        psi.WindowStyle = ProcessWindowStyle.Normal
        System.Diagnostics.Process.Start(psi)
    End Sub

    ''' <summary>
    ''' Shows the URL inside the application instead. The first BrowserView child is navigated and
    ''' activated, or else a new one titled Help is created. An empty URL uses the HelpURL resource.
    ''' </summary>
    Public Sub OnExecute_OLD()
        If URL = "" Then URL = My.Resources.HelpURL

        For Each frm As Form In Services.Main.MdiChildren
            If TypeOf frm Is BrowserView Then
                DirectCast(frm, BrowserView).URL = URL
                frm.Activate()
                Return
            End If
        Next

        Dim child As BrowserView = New BrowserView()
        child.URL = URL
        child.MdiParent = Services.Main
        child.Text = "Help"
        child.Show()
    End Sub
End Class
