''' <summary>
''' Deletes the license data extension value from the company record, identified by the owner, name
''' and object type from LicenseQueryBase.
''' </summary>
Public Class LicenseDataDelQuery
    Inherits LicenseQueryBase

    Public Overrides Function OnBuildRequest() As Boolean

        _Request.PushElement("DataExtDelRq")
        _Request.PushElement("DataExtDel")

        _Request.Element("OwnerID", OwnerId)
        _Request.Element("DataExtName", DataExtName)
        _Request.Element("OtherDataExtType", AssignToObject)

        _Request.PopElement()
        _Request.PopElement()
        Return True

    End Function

End Class
