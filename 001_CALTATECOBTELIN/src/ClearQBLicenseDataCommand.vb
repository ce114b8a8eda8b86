''' <summary>
''' Calls LicenseManager.ClearFromQB; as an OBTELINCommand it first requires a connection and a
''' model.
''' </summary>
<CommandAttribute("ClearQBLicenseData")> _
Public Class ClearQBLicenseDataCommand
    Inherits OBTELINCommand

    Public Sub New()

    End Sub

    Public Overrides Sub OnExecute()
        Dim lm As LicenseManager = New LicenseManager
        lm.ClearFromQB()
    End Sub

End Class
