''' <summary>
''' Holds the data extension owner, name, type and target object shared by the license requests.
''' GetStatusCode reads the reply status from the response each request gets back.
''' </summary>
Public Class LicenseQueryBase
    Inherits Query

    Protected OwnerId As String = "{OWNER-ID-GUID-PLACEHOLDER}"
    Protected DataExtName As String = "OBTELINLicense"
    Protected DataExtType As String = "STR1024TYPE"
    Protected AssignToObject As String = "Company"

    ''' <summary>
    ''' Returns the statusCode attribute of the first element inside QBXMLMsgsRs. It returns empty
    ''' when there is no response, no QBXMLMsgsRs or no reply element.
    ''' </summary>
    Public Function GetStatusCode() As String
        If Response Is Nothing Then
            Return String.Empty
        End If

        Dim status As Xml.XmlElement = Response.DocumentElement.SelectSingleNode("QBXMLMsgsRs")
        If Not status Is Nothing Then
            Dim reply As Xml.XmlElement = status.SelectSingleNode("*")
            If Not reply Is Nothing Then
                Return reply.GetAttribute("statusCode")
            End If
        End If

        Return String.Empty
    End Function

End Class
