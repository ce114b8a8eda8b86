' Stand-in for the QuickBooks SDK's QBXMLRP2 request processor (QuickBooks is a host program
' that cannot run here). It answers qbXML requests from a company data file (an XML file, see
' QBStubCompany.xml); nothing here talks to COM or Windows.
'
' Finding the company data file (BeginSession):
'   1. the file name passed to BeginSession, when not empty;
'   2. otherwise the environment variable QBSTUB_COMPANY_FILE;
'   3. otherwise QBStubCompany.xml beside this assembly;
'   4. otherwise a COMException "no QuickBooks company file is open".
' Optional root attributes of the data file: failOpenConnection="true", authDenied="true",
' delayMs="N", today="yyyy-MM-dd". QBSTUB_LENIENT_MACROS=1 maps the project's non-qbXML macro and
' account type names (ThisYear, LastQuarter, Fixed, ...) to qbXML ones instead of failing.
' QBSTUB_TRACE=<file> appends every request and response (or exception) to that file.
Imports System.IO
Imports System.Runtime.InteropServices

Public Class RequestProcessor2
    ''' <summary>The one lock that serialises every call into the stand-in.</summary>
    Friend Shared ReadOnly Gate As New Object
    Private Shared ReadOnly Sessions As New Dictionary(Of String, String)(StringComparer.Ordinal)

    Private ReadOnly _Prefs As New AuthPreferences
    Private _Connected As Boolean

    Public ReadOnly Property AuthPreferences As AuthPreferences
        Get
            Return _Prefs
        End Get
    End Property

    Public Overridable Sub OpenConnection(appID As String, appName As String)
        SyncLock Gate
            Dim path As String = DefaultCompanyPath()
            If path IsNot Nothing Then
                Dim cf As CompanyFile = CompanyFile.Open(path)
                If cf.Flag("failOpenConnection") Then
                    Throw New COMException("Could not start QuickBooks (failOpenConnection is set in the company data file).")
                End If
            End If
            _Connected = True
        End SyncLock
    End Sub

    Public Overridable Function BeginSession(qbFileName As String, reqFileMode As QBFileMode) As String
        SyncLock Gate
            If Not _Connected Then Throw New COMException("BeginSession was called before OpenConnection.")
            Dim path As String
            If Not String.IsNullOrEmpty(qbFileName) Then
                path = qbFileName
                If Not File.Exists(path) Then Throw New COMException("Could not find the QuickBooks company data file """ & qbFileName & """.")
            Else
                path = DefaultCompanyPath()
                If path Is Nothing Then Throw New COMException("Could not start a session: no QuickBooks company file is open (QBSTUB_COMPANY_FILE=""" & Environment.GetEnvironmentVariable("QBSTUB_COMPANY_FILE") & """ does not exist, and there is no QBStubCompany.xml beside Interop.QBXMLRP2.dll).")
            End If
            Dim cf As CompanyFile = CompanyFile.Open(path)
            If cf.Flag("authDenied") Then
                Throw New COMException("This application is not allowed to log into this QuickBooks company data file automatically. " &
                                       "The QuickBooks administrator must grant permission for an automatic login through the Integrated Application preferences.")
            End If
            Dim ticket As String = Guid.NewGuid.ToString("B").ToUpperInvariant
            Sessions(ticket) = cf.Path
            Return ticket
        End SyncLock
    End Function

    Public Overridable Sub EndSession(ticket As String)
        SyncLock Gate
            If ticket Is Nothing OrElse Not Sessions.Remove(ticket) Then Throw New COMException("Invalid ticket parameter.")
        End SyncLock
    End Sub

    Public Overridable Sub CloseConnection()
        SyncLock Gate
            _Connected = False
        End SyncLock
    End Sub

    Public Overridable Function ProcessRequest(ticket As String, inputRequest As String) As String
        SyncLock Gate
            Dim path As String = Nothing
            If ticket Is Nothing OrElse Not Sessions.TryGetValue(ticket, path) Then Throw New COMException("Invalid ticket parameter.")
            Dim cf As CompanyFile = CompanyFile.Open(path)
            Dim delay As Integer
            If Integer.TryParse(cf.RootAttr("delayMs"), delay) AndAlso delay > 0 Then Threading.Thread.Sleep(delay)
            Dim trace As String = Environment.GetEnvironmentVariable("QBSTUB_TRACE")
            If String.IsNullOrEmpty(trace) Then Return QbxmlAnswer.Answer(cf, inputRequest)
            File.AppendAllText(trace, "=== " & DateTime.Now.ToString("HH:mm:ss.fff") & " request" & vbLf & inputRequest & vbLf)
            Try
                Dim answer As String = QbxmlAnswer.Answer(cf, inputRequest)
                File.AppendAllText(trace, "=== response" & vbLf & answer & vbLf)
                Return answer
            Catch ex As Exception
                File.AppendAllText(trace, "=== " & ex.GetType.Name & ": " & ex.Message & vbLf)
                Throw
            End Try
        End SyncLock
    End Function

    Public Overridable Function GetCurrentCompanyFileName(ticket As String) As String
        SyncLock Gate
            Dim path As String = Nothing
            If ticket IsNot Nothing AndAlso Sessions.TryGetValue(ticket, path) Then Return path
            Return ""
        End SyncLock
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

    ''' <summary>QBSTUB_COMPANY_FILE, else QBStubCompany.xml beside this assembly; Nothing if neither exists.</summary>
    Private Shared Function DefaultCompanyPath() As String
        Dim env As String = Environment.GetEnvironmentVariable("QBSTUB_COMPANY_FILE")
        If Not String.IsNullOrEmpty(env) AndAlso File.Exists(env) Then Return env
        Dim dir As String = Path.GetDirectoryName(GetType(RequestProcessor2).Assembly.Location)
        Dim beside As String = Path.Combine(dir, "QBStubCompany.xml")
        If File.Exists(beside) Then Return beside
        Return Nothing
    End Function
End Class

Public Class RequestProcessor2Class
    Inherits RequestProcessor2
End Class

''' <summary>Records the three preferences; they change nothing in the stand-in.</summary>
Public Class AuthPreferences
    Friend IsReadOnly As Boolean
    Friend PersonalDataPref As QBXMLRPPersonalDataPrefType = QBXMLRPPersonalDataPrefType.pdpOptional
    Friend UnattendedModePref As QBXMLRPUnattendedModePrefType = QBXMLRPUnattendedModePrefType.umpOptional

    Public Sub PutIsReadOnly(value As Boolean)
        IsReadOnly = value
    End Sub
    Public Sub PutPersonalDataPref(value As QBXMLRPPersonalDataPrefType)
        PersonalDataPref = value
    End Sub
    Public Sub PutUnattendedModePref(value As QBXMLRPUnattendedModePrefType)
        UnattendedModePref = value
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
