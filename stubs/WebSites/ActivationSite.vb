' Stands in for the activation service at My.Resources.ActivationSite (svc.aspx/Activate, called
' by ActivationWizard.ProcessOnline, and the manual activation page its link opens).
' It always refuses: whatever it is sent, it answers <Error Message="..."/>, which the wizard shows
' on its error page. It issues no licence, key or licence file.
Public Class ActivationSite
    Private Const Refusal As String = "Activation is not available: this activation service is a local stand-in and issues no licences."

    Public Sub Answer(ctx As HttpListenerContext)
        Dim doc As New XmlDocument()
        Dim root As XmlElement = doc.CreateElement("Error")
        root.SetAttribute("Message", Refusal)
        doc.AppendChild(root)
        Reply(ctx, 200, "text/xml; charset=utf-8", doc.OuterXml)
    End Sub
End Class
