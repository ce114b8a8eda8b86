Imports System.Threading
Imports System.Xml
Imports System.IO
Imports System.Timers

Imports CP = CALTATEC.OBTELIN.CommandProcessor
Imports EM = CALTATEC.OBTELIN.ExceptionManager

''' <summary>
''' This class creates a layer between qbXMLAX and the rest of the OBTELIN code and makes sure that OBTELIN is only executing one request at a time
''' </summary>
''' <remarks>
''' When opening a session it is set to QBFileMode qbFileOpenDoNotCare.  This will open the currently open company file in QuickBooks.
''' This would work for single company systems, but would cause a problem for a system with more than one QB company file. In this case
''' you would want to open a company file using the QuickBooks API, you can than obtain the full path to the currently open company file
''' using the QBConnection.GetCurrentCompanyFilename method.
''' </remarks>
Public Class QBConnection
    Implements IDisposable
    ''' <summary>
    ''' Shared by every instance, so requests from any QBConnection are serialized against each
    ''' other.
    ''' </summary>
    Private Shared LockObject As New Object
    Public Event WaitingForSession(ByVal Waiting As Boolean)
    Public Event SessionOpened(sender As Object, e As System.EventArgs)
    Public Event RequestStarted(sender As Object, e As System.EventArgs)
    Public Event RequestFinished(sender As Object, e As System.EventArgs)
    Public Event RequestTimeout(sender As Object, e As System.EventArgs)
    Dim _AppId As String = ""
    Dim _AppName As String = "OBTELIN2"
    Dim Processor As Interop.QBXMLRP2.RequestProcessor2
    Dim _Ticket As String = ""
    Dim _IsConnected As Boolean = False
    Dim _IsBusy As Boolean = False
    ''' <summary>
    ''' Environment.TickCount in milliseconds; compared with Math.Abs so a wrap to negative
    ''' still gives a positive age.
    ''' </summary>
    Dim _LastUsed As Integer
    Private SessionPollingInterval As Integer = 2000
    ''' <summary>
    ''' Idle milliseconds after which the cleanup timer closes the connection: 5000 normally,
    ''' 1800000 (30 minutes) after a successful auto-login.
    ''' </summary>
    Private TimeoutInterval As Integer = 5000
    Private WithEvents CleanupTimer As System.Timers.Timer
    Dim _CancelOpen As Boolean
    Dim _AutoLogin As Boolean
    Dim _AutoLoginCompany As String
    Dim _MaxRequestTime As Integer
    Dim _LastError As Exception

    Private disposedValue As Boolean = False        ' To detect redundant calls

    Public Sub New()
        CleanupTimer = New System.Timers.Timer
        CleanupTimer.AutoReset = True
        ' Idle checks happen only on each tick, so with the 5 second timeout an unused
        ' connection is closed at the next tick, up to 10 minutes after last use.
        CleanupTimer.Interval = 600000 '10 Minutes.
        CleanupTimer.Start()
        Processor = New Interop.QBXMLRP2.RequestProcessor2
        ' Set here so they are in place before the first OpenConnection; read-write access is
        ' needed because AccountAddQuery adds accounts.
        Processor.AuthPreferences.PutIsReadOnly(False)
        Processor.AuthPreferences.PutPersonalDataPref(Interop.QBXMLRP2.QBXMLRPPersonalDataPrefType.pdpNotNeeded)
        Processor.AuthPreferences.PutUnattendedModePref(Interop.QBXMLRP2.QBXMLRPUnattendedModePrefType.umpOptional)
    End Sub

    Public Property AppId() As String
        Get
            Return _AppId
        End Get
        Set(ByVal Value As String)
            _AppId = Value
        End Set
    End Property
    Public Property AppName() As String
        Get
            Return _AppName
        End Get
        Set(ByVal Value As String)
            _AppName = Value
        End Set
    End Property
    Public Property AutoLogin() As Boolean
        Get
            Return _AutoLogin
        End Get
        Set(ByVal Value As Boolean)
            _AutoLogin = Value
        End Set
    End Property
    Public Property AutoLoginCompany() As String
        Get
            Return _AutoLoginCompany
        End Get
        Set(ByVal Value As String)
            _AutoLoginCompany = Value
        End Set
    End Property
    Public Property MaxRequestTime() As Integer
        Get
            Return _MaxRequestTime
        End Get
        Set(ByVal Value As Integer)
            _MaxRequestTime = Value
        End Set
    End Property

    Private ReadOnly Property IsConnected() As Boolean
        Get
            Return _IsConnected
        End Get
    End Property

    Private ReadOnly Property Ticket() As String
        Get
            Return _Ticket
        End Get
    End Property
    Private ReadOnly Property IsInSession() As Boolean
        Get
            ' A session exists exactly while a ticket is held; EndSession always clears it.
            Return Not String.IsNullOrEmpty(_Ticket)
        End Get
    End Property
    ReadOnly Property CompanyFilename() As String
        Get
            If Me.IsInSession Then
                ' Asks QuickBooks on every read; empty when no session is open.
                CompanyFilename = Me.Processor.GetCurrentCompanyFileName(Ticket)
            Else
                CompanyFilename = String.Empty
            End If
        End Get
    End Property
    ''' <summary>
    ''' Stops the delay in opening the QB session, for the QB connection to be completed unsucessfully
    ''' </summary>
    Public Sub CancelOpen()
        _CancelOpen = True
    End Sub

    Private Function OpenConnection() As Boolean
        ' Failures are kept in _LastError and reported as False rather than thrown.
        If Me.IsConnected Then Return True
        Try
            Processor.OpenConnection(AppId, AppName)
            _IsConnected = True
        Catch e As Exception
            _LastError = e
            _IsConnected = False
        End Try
        Return _IsConnected
    End Function
    ''' <summary>
    ''' Closes the connection to QuickBooks. This method should always get called after BeginSession
    ''' Note: this will try to close the connection up to 5 times before giving up
    ''' </summary>
    Public Sub CloseConnection()
        If Processor Is Nothing Then Exit Sub
        ' The session has to end before the connection it belongs to is closed.
        If Me.IsInSession Then Me.EndSession()
        Dim i As Integer = 0
        ' Stops on success or after 5 failures 100 ms apart; after 5 failures _IsConnected
        ' stays True and the last exception is in _LastError.
        While i < 5 AndAlso _IsConnected
            Try
                Processor.CloseConnection()
                _IsConnected = False
            Catch e As Exception
                _LastError = e
                i += 1
                Thread.Sleep(100)
                Continue While
            End Try
        End While
    End Sub
    ''' <summary>
    ''' Opens a session with Quickbooks, this needs to be called before we can poll the database for information.
    ''' Tikcet needs to be sent back when we talk to the database.
    ''' </summary>
    ''' <returns>True if it is able to open a session with quickbooks. False if it is unable to find quickbooks.</returns>
    Public Function BeginSession() As Boolean
        If Me.IsInSession Then Return True
        If Not Me.IsConnected Then OpenConnection()
        If Not Me.IsConnected Then Return False
        ' The configured company file is tried first; if that fails, the file currently open
        ' in QuickBooks is used below.
        If Me.AutoLogin Then
            If BackgroundAutoLogin() Then
                Return True
            End If
        End If
        If Processor Is Nothing Then Return False
        Try
            ' An empty file name with qbFileOpenDoNotCare uses whichever company file
            ' QuickBooks has open.
            _Ticket = Processor.BeginSession("", Interop.QBXMLRP2.QBFileMode.qbFileOpenDoNotCare)
        Catch ex As System.Runtime.InteropServices.COMException
            ' Missing authorization is recognised only by the COM message text; other COM
            ' errors propagate, and only non-COM exceptions turn into False.
            If ex.Message.ToLower.Contains("administrator must grant") Then
                Throw New Exception("This version of OBTELIN has not been authorized to access this QuickBooks company file." & _
                                    "  Please log on to QuickBooks as an administrator, then restart OBTELIN in " & _
                                    "order to grant OBTELIN permission to access QuickBooks.  Once permission " & _
                                    "has been granted you may use OBTELIN while logged in to QuickBooks with a " & _
                                    "non-administrator account.")
            Else
                Throw ex
            End If
        Catch e As Exception
            _LastError = e
            _Ticket = ""
            Return False
        End Try
        Return Not String.IsNullOrEmpty(_Ticket)
    End Function

    ''' <summary>
    ''' Runs DoAutoLogin on a pool thread and blocks the caller, refreshing the progress message
    ''' every 500 ms until it finishes.
    ''' </summary>
    Private Function BackgroundAutoLogin() As Boolean
        CP.Execute("ShowProgress?Message=Connecting to QuickBooks")
        Dim CB As New AutoLoginDelegate(AddressOf DoAutoLogin)
        Dim IAR As IAsyncResult = CB.BeginInvoke(Nothing, CB)
        While Not IAR.IsCompleted
            CP.Execute("ShowProgress?Message=Connecting to QuickBooks")
            Thread.Sleep(500)
        End While
        CP.Execute("HideProgress")
        ' The delegate was passed as the async state so it can be recovered here to collect
        ' DoAutoLogin's result.
        Return DirectCast(IAR.AsyncState, AutoLoginDelegate).EndInvoke(IAR)
    End Function
    Private Delegate Function AutoLoginDelegate() As Boolean
    Private Function DoAutoLogin() As Boolean
        If Not Me.AutoLogin Then Return False
        If String.IsNullOrEmpty(AutoLoginCompany) Then Return False
        ' A missing or nonexistent company file skips auto-login without disabling it.
        If Not File.Exists(AutoLoginCompany) Then Return False
        Dim LoggedIn As Boolean = False
        Try
            _Ticket = Processor.BeginSession(Me.AutoLoginCompany, Interop.QBXMLRP2.QBFileMode.qbFileOpenDoNotCare)
            LoggedIn = Not String.IsNullOrEmpty(_Ticket)
        Catch e As Exception
            _LastError = e
            LoggedIn = False
        End Try
        If LoggedIn Then
            ' An auto-login session is kept open through 30 minutes of idleness instead of 5
            ' seconds.
            Me.TimeoutInterval = 1800000
        Else
            ' A failed attempt turns AutoLogin off so later BeginSession calls go straight to
            ' the open company file.
            Me.AutoLogin = False
            Me.TimeoutInterval = 5000
        End If
        Return LoggedIn   ' True or False depending on success
    End Function
    ''' <summary>
    ''' Closes an established connection with Quickbooks.
    ''' Note: this will try to end the session up to 5 times before giving up
    ''' </summary>
    Private Sub EndSession()
        If Me.IsInSession Then
            Dim i As Integer = 0
            While i < 5 AndAlso _Ticket <> ""
                Try
                    Processor.EndSession(Ticket)
                    _Ticket = ""
                Catch e As Exception
                    _LastError = e
                    i += 1
                    Thread.Sleep(100)
                    Continue While
                End Try
                Exit Sub
            End While
        End If
        ' Reached when there was no session or after 5 failed attempts; the ticket is cleared
        ' either way, so IsInSession becomes False.
        _Ticket = ""
    End Sub
    ''' <summary>
    ''' Pauses execution until a succesful session can be started with quickbooks.  This is not advised for the main thread.
    ''' </summary>
    Public Function WaitForSession() As Boolean

        ' The shared lock is held for the whole wait, so other requests and the cleanup timer
        ' are blocked until a session opens or the wait is cancelled.
        SyncLock LockObject
            If BeginSession() Then Return True
            ' Reset only after the first attempt fails, so a CancelOpen made before this call
            ' has no effect.
            _CancelOpen = False
            RaiseEvent WaitingForSession(True)
            Dim Success As Boolean = BeginSession()
            Dim lastcheck As Integer = Environment.TickCount
            While Not Success AndAlso Not _CancelOpen
                ' Lets queued messages, such as a cancel from the UI, run while waiting.
                Application.DoEvents()
                ' Retries BeginSession about every 500 ms.
                If Math.Abs(Environment.TickCount - lastcheck) > 500 Then
                    RaiseEvent WaitingForSession(True)
                    Success = BeginSession()
                    lastcheck = Environment.TickCount
                End If
            End While
            RaiseEvent WaitingForSession(False)
            Return Success
        End SyncLock
    End Function

    Private Delegate Function BackgroundReadDelegate(ByVal RequestXML As String) As System.Xml.XmlReader
    Public Function BackgroundRead(ByVal RequestXML As String) As System.Xml.XmlReader
        Try
            ' _IsBusy keeps the cleanup timer from closing the connection while this request
            ' runs.
            _LastUsed = Environment.TickCount
            _IsBusy = True
            'This should always be called from its own thread and never the main UI Thread.
            If Not WaitForSession() Then Return Nothing
            SyncLock LockObject
                'Only one request can be made to ODBC at a time
                Dim Reader As New XmlTextReader(New StringReader(Processor.ProcessRequest(Ticket, RequestXML)))
                ' No resolver, so DTDs or external entities in the response are not fetched.
                Reader.XmlResolver = Nothing
                Return Reader
            End SyncLock
        Catch e As Exception
            _LastError = e
            EM.ShowError(e)
            Return Nothing
        Finally
            _LastUsed = Environment.TickCount
            _IsBusy = False
        End Try
    End Function

    ''' <summary>
    ''' Sends a request to the ODBC server and returns a XmlReader.
    ''' </summary>
    ''' <param name="RequestXML">The XML request to send to the server.</param>
    ''' <returns>A valid xmltextreader if successful, nothing otherwise.</returns>
    Public Function GetReader(ByVal RequestXML As String) As System.Xml.XmlReader
        ' Runs BackgroundRead on a pool thread while pumping messages here. MaxRequestTime is
        ' in milliseconds and starts at 0, so it must be set before the first request.
        Dim AR As New BackgroundReadDelegate(AddressOf BackgroundRead)
        Dim A As IAsyncResult = AR.BeginInvoke(RequestXML, Nothing, Nothing)
        Dim StartTick As Integer = Environment.TickCount
        Dim Duration As Integer = 0
        RaiseEvent RequestStarted(Me, EventArgs.Empty)
        Do While Not A.IsCompleted AndAlso Duration <= Me.MaxRequestTime
            Duration = Math.Abs(Environment.TickCount - StartTick)
            Application.DoEvents()
        Loop
        ' On timeout the background call is left running, and RequestFinished is not raised.
        If Duration > Me.MaxRequestTime Then Throw New TimeoutException("Request for QuickBooks data timed out.  Please verify that QuickBooks is running.")
        RaiseEvent RequestFinished(Me, EventArgs.Empty)
        Return AR.EndInvoke(A)
    End Function
    Public Function GetDocument(ByVal RequestXML As String) As XmlDocument
        'http://developer.intuit.com/qbsdk-current/doc/html/tg_groups_qbrequest_qbresponse_200k.htm
        Dim rdr As XmlTextReader = GetReader(RequestXML)
        ' Nothing means the request failed and the error was already shown.
        If rdr Is Nothing Then Return Nothing
        Dim doc As New XmlDocument
        doc.Load(rdr)
        rdr.Close()
        Return doc
    End Function

    Public Sub Shutdown()
        ' The timer is stopped first so it cannot try to close the connection while it is
        ' being closed here.
        CleanupTimer.Stop()
        CloseConnection()
        ' Later OpenConnection calls fail, so BeginSession returns False after Shutdown.
        Processor = Nothing
    End Sub

    ' IDisposable
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        If Not Me.disposedValue Then
            Try
                ' Exceptions are swallowed so Dispose never throws.
                Shutdown()
            Catch ex As Exception
            End Try
        End If
        Me.disposedValue = True
    End Sub

#Region " IDisposable Support "
    ' Do not change or add Overridable to these methods.
    ' Put cleanup code in Dispose(ByVal disposing As Boolean).
    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region

    Private Sub CleanupTimer_Elapsed(sender As Object, e As System.Timers.ElapsedEventArgs) Handles CleanupTimer.Elapsed
        ' Runs on a timer thread; a connection is closed only when no request is running and
        ' it has been idle for at least TimeoutInterval.
        If Not _IsBusy AndAlso Math.Abs(Environment.TickCount - _LastUsed) >= Me.TimeoutInterval Then
            If Me.IsInSession Then
                ' Taken so the close cannot interleave with a request holding the lock.
                SyncLock LockObject
                    If Not _IsBusy AndAlso Math.Abs(Environment.TickCount - _LastUsed) >= Me.TimeoutInterval Then CloseConnection()
                End SyncLock
            End If
        End If
    End Sub

End Class
