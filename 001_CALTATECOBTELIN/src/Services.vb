''' <summary>
''' Gives typed, shared access to application-wide objects kept in ServiceManager under fixed names.
''' Each property's setter registers an object under a name, and its getter looks up the same name
''' and casts the result, so both halves must use matching names. Shutdown is passed straight
''' through to ServiceManager.
''' </summary>
Public Class Services
    ''' <summary>
    ''' Being Protected, the constructor blocks direct instances, and every member is reached
    ''' through the class name.
    ''' </summary>
    Protected Sub New()
    End Sub
    Public Shared Sub RegisterService(ByVal Name As String, ByVal Service As Object)
        ServiceManager.RegisterService(Name, Service)
    End Sub
    Public Shared Function GetService(ByVal Name As String) As Object
        Return ServiceManager.GetService(Name)
    End Function
    Public Shared Sub Shutdown()
        ServiceManager.Shutdown()
    End Sub
    Public Shared Property Main As MainForm
        Get
            ' CType raises InvalidCastException if something other than a MainForm was registered
            ' under this name.
            Return CType(GetService("Main"), MainForm)
        End Get
        Set(ByVal value As MainForm)
            RegisterService("Main", value)
        End Set
    End Property
    Public Shared Property QBConnection As QBConnection
        Get
            ' Stored under "QB" rather than the property name, so any other code reading this
            ' connection must use that name.
            Return CType(GetService("QB"), QBConnection)
        End Get
        Set(ByVal value As QBConnection)
            RegisterService("QB", value)
        End Set
    End Property
    Public Shared Property Model As CostModel
        Get
            Return CType(GetService("Model"), CostModel)
        End Get
        Set(ByVal value As CostModel)
            RegisterService("Model", value)
        End Set
    End Property
    Public Shared Property Data As DataCache
        Get
            Return CType(GetService("Data"), DataCache)
        End Get
        Set(ByVal value As DataCache)
            RegisterService("Data", value)
        End Set
    End Property
    Public Shared Property License As License
        Get
            Return CType(GetService("License"), License)
        End Get
        Set(ByVal value As License)
            RegisterService("License", value)
        End Set
    End Property
End Class
