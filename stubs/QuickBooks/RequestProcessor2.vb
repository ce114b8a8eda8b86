' Stand-in for the QuickBooks SDK's QBXMLRP2 request processor (QuickBooks is a host program
' that cannot run here). It answers qbXML requests from a company data file.
Public Class RequestProcessor2
    Private ReadOnly _Prefs As New AuthPreferences

    Public ReadOnly Property AuthPreferences As AuthPreferences
        Get
            Return _Prefs
        End Get
    End Property

    Public Overridable Sub OpenConnection(appID As String, appName As String)
    End Sub

    Public Overridable Function BeginSession(qbFileName As String, reqFileMode As QBFileMode) As String
        Return Guid.NewGuid.ToString
    End Function

    Public Overridable Sub EndSession(ticket As String)
    End Sub

    Public Overridable Sub CloseConnection()
    End Sub

    Public Overridable Function ProcessRequest(ticket As String, inputRequest As String) As String
        Throw New NotImplementedException
    End Function

    Public Overridable Function GetCurrentCompanyFileName(ticket As String) As String
        Return ""
    End Function

    Public ReadOnly Property MajorVersion As Short
        Get
            Return 13
        End Get
    End Property

    Public ReadOnly Property MinorVersion As Short
        Get
            Return 0
        End Get
    End Property

    Public ReadOnly Property ConnectionType As QBXMLRPConnectionType
        Get
            Return QBXMLRPConnectionType.localQBD
        End Get
    End Property
End Class

Public Class RequestProcessor2Class
    Inherits RequestProcessor2
End Class

Public Class AuthPreferences
    Public Sub PutIsReadOnly(value As Boolean)
    End Sub
    Public Sub PutPersonalDataPref(value As QBXMLRPPersonalDataPrefType)
    End Sub
    Public Sub PutUnattendedModePref(value As QBXMLRPUnattendedModePrefType)
    End Sub
End Class

Public Enum QBFileMode
    qbFileOpenSingleUser
    qbFileOpenMultiUser
    qbFileOpenDoNotCare
End Enum

Public Enum QBXMLRPPersonalDataPrefType
    pdpOptional
    pdpRequired
    pdpNotNeeded
End Enum

Public Enum QBXMLRPUnattendedModePrefType
    umpOptional
    umpRequired
End Enum

Public Enum QBXMLRPConnectionType
    unknownType
    localQBD
    remoteQBD
    localQBDLaunchUI
    remoteQBOE
End Enum
