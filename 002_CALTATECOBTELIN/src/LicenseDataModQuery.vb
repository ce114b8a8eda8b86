''' <summary>
''' Replaces the stored license value with LicenseData. It uses the same owner, name and object type
''' fields as the add request, and pops both elements it pushed.
''' </summary>
Public Class LicenseDataModQuery
    Inherits LicenseQueryBase

#Region " Properties "

    Public Property LicenseData As String

#End Region

    Public Overrides Function OnBuildRequest() As Boolean

        _Request.PushElement("DataExtModRq")
        _Request.PushElement("DataExtMod")

        _Request.Element("OwnerID", OwnerId)
        _Request.Element("DataExtName", DataExtName)
        _Request.Element("OtherDataExtType", AssignToObject)
        _Request.Element("DataExtValue", LicenseData)

        _Request.PopElement()
        _Request.PopElement()
        Return True

    End Function

End Class
