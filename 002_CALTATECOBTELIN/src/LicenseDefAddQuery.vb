Public Class LicenseDefAddQuery
    Inherits LicenseQueryBase

    ''' <summary>
    ''' Defines the OBTELINLicense string field on Company. It is needed once per company file before
    ''' any value can be added.
    ''' </summary>
    Public Overrides Function OnBuildRequest() As Boolean

        _Request.PushElement("DataExtDefAddRq")
        _Request.PushElement("DataExtDefAdd")

        _Request.Element("OwnerID", OwnerId)
        _Request.Element("DataExtName", DataExtName)
        _Request.Element("DataExtType", DataExtType)
        _Request.Element("AssignToObject", AssignToObject)

        _Request.PopElement()
        _Request.PopElement()
        Return True

    End Function

End Class
