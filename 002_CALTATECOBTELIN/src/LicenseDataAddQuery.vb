''' <summary>
''' Adds LicenseData as a custom data extension value on the company record. It uses the owner, name
''' and object type from LicenseQueryBase, and pops both pushed elements before returning.
''' </summary>
Public Class LicenseDataAddQuery
    Inherits LicenseQueryBase

#Region " Properties "

    Public Property LicenseData As String

#End Region

    Public Overrides Function OnBuildRequest() As Boolean

        _Request.PushElement("DataExtAddRq")
        _Request.PushElement("DataExtAdd")

        _Request.Element("OwnerID", OwnerId)
        _Request.Element("DataExtName", DataExtName)
        _Request.Element("OtherDataExtType", AssignToObject)
        _Request.Element("DataExtValue", LicenseData)

        _Request.PopElement()
        _Request.PopElement()
        Return True

    End Function

End Class
