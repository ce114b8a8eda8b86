Imports System.Text
Imports System.Reflection
Imports System.Xml
Imports System.IO
Imports System.Net
Imports System.Security
Imports System.Security.Cryptography

''' <summary>
''' Runs an update check and a download on thread-pool delegates and reports progress through the
''' StatusChange and ProgressChange events, the shared Status and Message. The expected order is
''' StartCheckForUpdates, then StartDownloadUpdates once Status is ReadyToDownload, then
''' GetUpdaterCommand or GetMonitorCommand to launch the process that applies the files.
''' </summary>
Public Class Updater
    ''' <summary>
    ''' Shared, so every Updater instance reads and writes the same status. Cancel on one instance
    ''' stops loops running in any other, and Busy reflects whichever instance changed it last.
    ''' </summary>
    Private Shared _Status As StatusEnum = StatusEnum.None
    Private _Message As String
    Private _Progress As Integer
    Private _TotalDownloadFiles As Integer
    Private _TotalDownloadSize As Long
    ''' <summary>
    ''' The server's product XML, changed in place as work proceeds. CheckLocalFiles sets Download
    ''' to True on the File elements it needs, and DownloadUpdates switches each one to Done once it
    ''' has been validated.
    ''' </summary>
    Private _UpdateInfo As XmlDocument = Nothing
    ''' <summary>
    ''' A single MD5 instance reused by GetHash. The result is compared as a Base64 string with the
    ''' Hash attribute from the server.
    ''' </summary>
    Private Hasher As MD5 = MD5.Create()

    ''' <summary>
    ''' Matches the parameterless CheckForUpdates and DownloadUpdates so they can run through
    ''' BeginInvoke.
    ''' </summary>
    Private Delegate Sub BasicDelegate()

    Public Enum StatusEnum
        None = 0
        CheckingForUpdates = 1
        ReadyToDownload = 2
        UpdateNotNeeded = 3
        Downloading = 4
        ReadyToRestart = 5
        Failed = 9
        Cancelled = 10
    End Enum

    Public Event StatusChange(sender As Object, e As EventArgs)
    Public Event ProgressChange(sender As Object, e As EventArgs)

    Public Sub New()
    End Sub

    Public Shared ReadOnly Property Status As StatusEnum
        Get
            Return _Status
        End Get
    End Property

    Public Property Message As String
        Get
            Return _Message
        End Get
        Private Set(ByVal value As String)
            _Message = value
        End Set
    End Property

    Public Property Progress As Integer
        Get
            Return _Progress
        End Get
        Private Set(ByVal value As Integer)
            ' The event fires only when the value MinMax yields for bounds 0 and 100 differs from
            ' the stored one, so repeated equal percentages raise nothing.
            If MathUtil.MinMax(0, value, 100) <> _Progress Then
                _Progress = MathUtil.MinMax(0, value, 100)
                RaiseEvent ProgressChange(Me, EventArgs.Empty)
            End If
        End Set
    End Property

    ''' <summary>
    ''' Polled between files and between buffer reads, so Cancel takes effect at the next chunk
    ''' rather than at once.
    ''' </summary>
    Private Shared ReadOnly Property Cancelled As Boolean
        Get
            Return _Status = StatusEnum.Cancelled
        End Get
    End Property

    Public Shared ReadOnly Property Busy As Boolean
        Get
            ' Any status other than None counts as busy, including end states such as Failed,
            ' UpdateNotNeeded and ReadyToRestart.
            Return _Status <> StatusEnum.None
        End Get
    End Property

    Public ReadOnly Property TotalDownloadSize As Long
        Get
            Return _TotalDownloadSize
        End Get

    End Property

    Public ReadOnly Property TotalDownloadFiles
        Get
            Return _TotalDownloadFiles
        End Get

    End Property
    Public ReadOnly Property UpdateInfo As XmlDocument
        Get
            Return _UpdateInfo
        End Get
    End Property


    Private _TempFolder As String
    Private ReadOnly Property TempFolder As String
        Get
            If String.IsNullOrEmpty(_TempFolder) Then
                ' Created lazily and kept for the life of the instance, so the download, the
                ' command builders and the cleanup all use one folder. The GUID in N format makes
                ' the name unique for each instance.
                _TempFolder = Path.Combine(My.Computer.FileSystem.SpecialDirectories.Temp, "ICATUPDATE_" & Guid.NewGuid.ToString("N"))
            End If
            Return _TempFolder
        End Get
    End Property


    Public Sub Cancel()
        ' Only sets the shared status; the worker loops notice it on their next check.
        SetStatus(StatusEnum.Cancelled)
    End Sub

    '*********************************************************************
    '* Check For Updates
    '*********************************************************************
    Public Sub StartCheckForUpdates()
        ' Runs CheckForUpdates on a thread-pool thread, passing the delegate as the state so the
        ' callback can call EndInvoke. Events are therefore raised on that worker thread, not on
        ' the caller's thread.
        Dim Dele As New BasicDelegate(AddressOf CheckForUpdates)
        Dele.BeginInvoke(New AsyncCallback(AddressOf CheckForUpdatesFinished), Dele)
    End Sub

    Private Sub CheckForUpdatesFinished(ByVal ar As IAsyncResult)
        ' Completes the asynchronous call; CheckForUpdates catches its own exceptions and turns
        ' them into a Failed status.
        DirectCast(ar.AsyncState, BasicDelegate).EndInvoke(ar)
    End Sub

    Private Sub CheckForUpdates()
        Dim ex As Exception
        Try
            ' The time of the attempt is saved before contacting the server, so it is recorded
            ' even when the check fails.
            My.Settings.LastUpdateCheck = Now
            My.Settings.Save()

            SetStatus(StatusEnum.CheckingForUpdates)
            ' GetUpdateInfo sets the Failed status itself, so this only stops.
            If Not GetUpdateInfo() Then
                Exit Sub
            End If

            If Not PreCheckSuccess() Then
                ' A failed precheck is reported as Cancelled, which also makes both command
                ' builders return Nothing.
                SetStatus(StatusEnum.Cancelled)
                Exit Sub
            End If

            CheckLocalFiles()

            ' The count comes from CheckLocalFiles; zero files means the local install is already
            ' current.
            If TotalDownloadFiles > 0 Then
                SetStatus(StatusEnum.ReadyToDownload)
            Else
                SetStatus(StatusEnum.UpdateNotNeeded)
            End If

        Catch ex
            SetStatus(StatusEnum.Failed, ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Each Check element is tested in document order; the first one that fails shows its own inner
    ''' text and ends the loop with False. A Type not listed below is ignored, and a missing
    ''' PreCheck element passes.
    ''' </summary>
    Private Function PreCheckSuccess() As Boolean
        Dim PreCheck As XmlElement = Me._UpdateInfo.SelectSingleNode("/ProductInfo/PreCheck")
        If PreCheck Is Nothing Then
            Return True
        Else
            For Each cn As XmlElement In PreCheck.SelectNodes("Check")
                Select Case cn.GetAttribute("Type")
                    Case "RegPathExists"
                        If Not RegistryUtil.KeyExists(cn.GetAttribute("Hive"), cn.GetAttribute("Path")) Then
                            MessageBox.Show(cn.InnerText)
                            Return False
                        End If
                    Case "RegValueExists"
                        If Not RegistryUtil.ValueExists(cn.GetAttribute("Hive"), cn.GetAttribute("Path"), cn.GetAttribute("ValueName")) Then
                            MessageBox.Show(cn.InnerText)
                            Return False
                        End If
                    Case "RegValueCheck"
                        If Not RegistryUtil.ValueCheck(cn.GetAttribute("Hive"), cn.GetAttribute("Path"), cn.GetAttribute("ValueName"), cn.GetAttribute("Value")) Then
                            MessageBox.Show(cn.InnerText)
                            Return False
                        End If
                End Select
            Next
        End If
        Return True
    End Function

    '*********************************************************************
    '* Do Updates
    '*********************************************************************
    Public Sub StartDownloadUpdates()
        Dim Dele As New BasicDelegate(AddressOf DownloadUpdates)
        Dele.BeginInvoke(New AsyncCallback(AddressOf DownloadUpdatesFinished), Dele)
    End Sub

    Private Sub DownloadUpdatesFinished(ByVal ar As IAsyncResult)
        DirectCast(ar.AsyncState, BasicDelegate).EndInvoke(ar)
    End Sub

    Private Sub DownloadUpdates()
        ' Without a completed check there is nothing to fetch, and the method returns without any
        ' status change.
        If _UpdateInfo Is Nothing Then Return
        If _TotalDownloadFiles = 0 Then Return

        SetStatus(StatusEnum.Downloading)

        If Not Directory.Exists(Me.TempFolder) Then
            Try
                Directory.CreateDirectory(Me.TempFolder)

            Catch ex As Exception
                SetStatus(StatusEnum.Failed, ex.Message)
                Exit Sub

            End Try
        End If

        Dim lic As License = Services.License
        ' The file name is appended to this base for each download, e.g. File=lib\a.dll.
        Dim UpdateURL As String = String.Format("{0}/svc.aspx/UpdateFile?Product={1}&Version={2}&ProductKey={3}&File=",
                       My.Resources.UpdateSite,
                       lic.ProductName,
                       lic.Version,
                       lic.ProductKey)

        Dim wc As New System.Net.WebClient

        Dim TotalBytesDownloaded As Long = 0
        Dim nRetry As Integer = 0
        Dim MaxRetry As Integer = 2
        Dim BufferSize As Integer = 4096
        Dim nFilesDownLoaded As Integer = 0
        ' Makes up to MaxRetry + 1 = 3 passes. Each pass selects only elements still marked True,
        ' because validated files become Done, so later passes retry only the failures. The loop
        ' stops early once every counted file has arrived or after a cancel.
        Do While Not Cancelled AndAlso nRetry <= MaxRetry AndAlso nFilesDownLoaded < TotalDownloadFiles
            For Each fe As XmlElement In _UpdateInfo.SelectNodes("/ProductInfo/Files/File[@Download='True']")
                If Cancelled Then
                    Exit Sub
                End If
                '********** Open a temp file and save the stream to it
                Dim BytesDownloaded As Long = 0I
                Dim FileName As String = fe.GetAttribute("Name")
                Dim fileSize As Long = Long.Parse(fe.GetAttribute("Size"))
                Dim fileHash As String = fe.GetAttribute("Hash")
                Dim fileModified As DateTime = DateTime.Parse(fe.GetAttribute("Modified"))
                Dim FileTarget As String = Path.Combine(Me.TempFolder, FileName)
                ' A name that resolves outside the temp folder, such as ..\x.dll, is skipped. It
                ' is never counted, so the total is not reached and the run ends as Failed after
                ' three passes.
                If Not IsInsideFolder(Me.TempFolder, FileTarget) Then
                    Continue For
                End If
                Dim DirTarget As New DirectoryInfo(Path.GetDirectoryName(FileTarget))
                If Not DirTarget.Exists Then DirTarget.Create()
                Dim TargetFileInfo As New FileInfo(FileTarget)
                Dim FileSource As String = UpdateURL & FileName
                Dim br As BinaryReader = Nothing
                Dim bw As BinaryWriter = Nothing
                Try
                    br = New BinaryReader(wc.OpenRead(FileSource))
                    bw = New BinaryWriter(TargetFileInfo.OpenWrite)
                    Dim buffer() As Byte = Array.CreateInstance(GetType(Byte), BufferSize)
                    Dim bytesRead As Integer = br.Read(buffer, 0, BufferSize)
                    Do While bytesRead > 0 AndAlso Not Cancelled
                        bw.Write(buffer, 0, bytesRead)
                        BytesDownloaded += bytesRead
                        TotalBytesDownloaded += bytesRead
                        ' Integer percentage of all bytes planned, e.g. 500,000 of 2,000,000 gives
                        ' 500,000 * 100 \ 2,000,000 = 25.
                        Me.Progress = CInt(TotalBytesDownloaded * 100 \ Me.TotalDownloadSize)
                        bytesRead = br.Read(buffer, 0, BufferSize)
                    Loop
                Catch ex As Exception
                    ' An exception on any single file ends the whole download at once, with no
                    ' retry pass.
                    SetStatus(StatusEnum.Failed, String.Format("Unable to download updates at this time.  Please try again later - {0}", ex.Message))
                    Exit Sub
                Finally
                    If bw IsNot Nothing Then bw.Close()
                    If br IsNot Nothing Then br.Close()
                End Try
                ' On cancel the partial file is left in the temp folder; DeleteTempFiles removes
                ' it.
                If Cancelled Then Exit Sub

                '********** Validate the received file
                Dim bOK As Boolean = True
                ' The checks run in order: the file must exist, its length must equal the Size
                ' attribute, and the MD5 must match when a Hash is given.
                If bOK AndAlso Not TargetFileInfo.Exists Then
                    bOK = False
                End If
                If bOK AndAlso TargetFileInfo.Length <> fileSize Then
                    bOK = False
                End If
                If bOK AndAlso Not String.IsNullOrEmpty(fileHash) Then
                    If String.Compare(fileHash, GetHash(TargetFileInfo)) <> 0 Then
                        bOK = False
                    End If
                End If

                If bOK Then
                    '********** File successfully received
                    fe.SetAttribute("Download", "Done")
                    nFilesDownLoaded += 1
                    ' Gives the downloaded file the server's Modified time instead of the time it
                    ' was written.
                    TargetFileInfo.LastWriteTimeUtc = fileModified
                Else
                    '********** Download bad, remove the file
                    TotalBytesDownloaded -= BytesDownloaded
                    DeleteTempFile(TargetFileInfo)
                End If
            Next

            nRetry += 1
        Loop

        If Not Cancelled Then
            ' Succeeds only when every counted file validated; the update.dat marker is written
            ' before ReadyToRestart is reported.
            If nFilesDownLoaded = TotalDownloadFiles Then
                If WriteKeyFile() Then
                    SetStatus(StatusEnum.ReadyToRestart)
                Else
                    SetStatus(StatusEnum.Failed, "Unable apply updates this time.  Please try again later.")
                End If
            Else
                SetStatus(StatusEnum.Failed, "Unable to download updates at this time.  Please try again later.")
            End If
        End If

    End Sub

    ''' <summary>
    ''' Writes a marker file holding the download time. Any I/O exception returns False instead of
    ''' propagating.
    ''' </summary>
    Private Function WriteKeyFile() As Boolean
        Try
            Dim target As String = Path.Combine(Me.TempFolder, "update.dat")
            Dim sw As New StreamWriter(target)
            sw.WriteLine("Downloaded {0}", Now())
            sw.Close()

            Return True

        Catch ex As Exception
            Return False

        End Try

    End Function


    ''' <summary>
    ''' Prefers an updater executable that arrived in the download, and otherwise uses the one in
    ''' the application folder. It passes the source and target folders, then either the monitor
    ''' path when that exists or this assembly's path to restart, and a 3000 delay. It reads
    ''' _TempFolder directly, so it returns Nothing if the folder was never created.
    ''' </summary>
    Public Function GetUpdaterCommand() As ProcessStartInfo
        If Cancelled Then
            Return Nothing
        ElseIf String.IsNullOrEmpty(_TempFolder) Then
            Return Nothing
        End If

        Dim di As New DirectoryInfo(_TempFolder)
        If Not di.Exists Then Return Nothing
        ' An empty temp folder means nothing was downloaded, so there is nothing to apply.
        If di.GetFiles().Length = 0 AndAlso di.GetDirectories().Length = 0 Then Return Nothing

        Dim pathExe As String = ""
        If di.GetFiles("CALTATEC.Updater.exe").Length > 0 Then
            pathExe = di.FullName
        Else
            pathExe = ResourceLoader.AppFolder
        End If

        Dim fiExe As String = Path.Combine(pathExe, "CALTATEC.Updater.exe")
        If Not File.Exists(fiExe) Then Return Nothing

        Dim pathMonitor As String = Path.Combine(ResourceLoader.AppFolder, "CALTATEC.UpdateMonitor.exe")

        Dim sbCmdLine As New Text.StringBuilder
        sbCmdLine.AppendFormat("-SourceFolder ""{0}"" ", _TempFolder)
        sbCmdLine.AppendFormat("-TargetFolder ""{0}"" ", ResourceLoader.AppFolder)
        If File.Exists(pathMonitor) Then
            sbCmdLine.AppendFormat("-Monitor ""{0}"" ", pathMonitor)
        Else
            sbCmdLine.AppendFormat("-Restart ""{0}"" ", System.Reflection.Assembly.GetExecutingAssembly().Location())
        End If
        sbCmdLine.AppendFormat("-Delay 3000 ")

        Dim si As New ProcessStartInfo(fiExe, sbCmdLine.ToString)
        si.UseShellExecute = True
        Return si
    End Function

    ''' <summary>
    ''' Same preconditions as GetUpdaterCommand, but it launches the monitor executable itself,
    ''' always passes the restart path and uses a 4000 delay. It returns Nothing when no monitor
    ''' exists.
    ''' </summary>
    Public Function GetMonitorCommand() As ProcessStartInfo
        If Cancelled Then
            Return Nothing
        ElseIf String.IsNullOrEmpty(_TempFolder) Then
            Return Nothing
        End If

        Dim di As New DirectoryInfo(_TempFolder)
        If Not di.Exists Then Return Nothing
        If di.GetFiles().Length = 0 AndAlso di.GetDirectories().Length = 0 Then Return Nothing

        Dim pathMonitor As String = Path.Combine(ResourceLoader.AppFolder, "CALTATEC.UpdateMonitor.exe")
        If Not File.Exists(pathMonitor) Then Return Nothing

        Dim sbCmdLine As New Text.StringBuilder
        sbCmdLine.AppendFormat("-SourceFolder ""{0}"" ", _TempFolder)
        sbCmdLine.AppendFormat("-TargetFolder ""{0}"" ", ResourceLoader.AppFolder)
        sbCmdLine.AppendFormat("-Restart ""{0}"" ", System.Reflection.Assembly.GetExecutingAssembly().Location())
        sbCmdLine.AppendFormat("-Delay 4000 ")

        Dim si As New ProcessStartInfo(pathMonitor, sbCmdLine.ToString)
        si.UseShellExecute = True
        Return si
    End Function


    '*********************************************************************
    '* Get update info from web site, determine which files need updated
    '*********************************************************************
    Private Function GetUpdateInfo() As Boolean
        Dim ex As Exception
        Try
            ' Cleared first so a failed fetch leaves no earlier product info for DownloadUpdates
            ' to act on.
            Me._UpdateInfo = Nothing

            ' ORs every value of SecurityProtocolType into the process-wide setting, so all
            ' protocols the enum defines are enabled for every later connection in the process,
            ' not just this one.
            For Each ProtocolOption In System.Enum.GetValues(GetType(System.Net.SecurityProtocolType))
                System.Net.ServicePointManager.SecurityProtocol = (System.Net.ServicePointManager.SecurityProtocol Or ProtocolOption)
            Next


            Dim lic As License = Services.License
            Dim UpdateURL As String = String.Format("{0}/svc.aspx/UpdateInfo?Product={1}&Version={2}&ProductKey={3}",
                           My.Resources.UpdateSite,
                           lic.ProductName,
                           lic.Version,
                           lic.ProductKey)
            Dim sxmlUpdateInfo As String
            Dim wc As New System.Net.WebClient
            sxmlUpdateInfo = wc.DownloadString(New System.Uri(UpdateURL))
            ' An empty response is treated as the server having nothing for this product and key.
            If String.IsNullOrEmpty(sxmlUpdateInfo) Then
                SetStatus(StatusEnum.Failed, "No updates available for this product.")
                Return False
            Else
                Me._UpdateInfo = New XmlDocument
                ' Malformed XML throws here and is reported as Failed by the Catch below.
                Me._UpdateInfo.LoadXml(sxmlUpdateInfo)
                Return True
            End If
        Catch ex
            SetStatus(StatusEnum.Failed, String.Format("Unable to contact the update server.  Please try again later - {0}", ex.Message))
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Recounts the files and bytes from zero on each call, so a second check does not add to the
    ''' first one's totals.
    ''' </summary>
    Private Sub CheckLocalFiles()
        If _UpdateInfo Is Nothing Then
            Exit Sub
        End If

        _TotalDownloadSize = 0
        _TotalDownloadFiles = 0

        Dim AppFolder As String = ResourceLoader.AppFolder

        For Each fEl As XmlElement In _UpdateInfo.SelectNodes("/ProductInfo/Files/File")
            ' Files whose Level is above the license's feature level are left unmarked. A missing
            ' or non-numeric Level throws, and CheckForUpdates reports it as Failed.
            If Integer.Parse(fEl.GetAttribute("Level")) > Services.License.FeatureLevel Then
                Continue For
            End If
            Dim fi As New FileInfo(Path.Combine(AppFolder, fEl.GetAttribute("Name")))
            Dim fileModified As DateTime = DateTime.Parse(fEl.GetAttribute("Modified"))
            Dim fileSize As Long = Long.Parse(fEl.GetAttribute("Size"))
            Dim fileHash As String = fEl.GetAttribute("Hash")
            Dim DownloadFile As Boolean = False
            ' A file is needed when it is absent locally or when the server's Modified time is
            ' later than the local LastWriteTimeUtc.
            If Not fi.Exists Then
                DownloadFile = True
            ElseIf fileModified > fi.LastWriteTimeUtc Then
                DownloadFile = True
            End If
            If DownloadFile Then
                ' The Boolean is stored as the text True, which is what the download XPath
                ' [@Download='True'] matches.
                fEl.SetAttribute("Download", True)
                _TotalDownloadFiles += 1
                ' Example: marked files of 300,000 and 700,000 bytes give a total of 1,000,000,
                ' the divisor for Progress.
                _TotalDownloadSize += Long.Parse(fEl.GetAttribute("Size"))
            End If
        Next
    End Sub


    ''' <summary>
    ''' Status and message are both set before the event, so handlers read a matching Message. Any
    ''' call without a message clears the previous one.
    ''' </summary>
    Private Sub SetStatus(ByVal Value As StatusEnum, Optional ByVal Message As String = "")
        _Status = Value
        _Message = Message
        RaiseEvent StatusChange(Me, EventArgs.Empty)
    End Sub

    Public Sub DeleteTempFiles()
        Dim di As New DirectoryInfo(Me.TempFolder)
        If Not di.Exists Then
            Exit Sub
        Else
            DeleteTempFolder(di)
        End If
    End Sub

    ''' <summary>
    ''' Depth-first so each folder is already empty before its own Delete. Errors are swallowed, so
    ''' locked items simply remain.
    ''' </summary>
    Private Sub DeleteTempFolder(ByVal Folder As DirectoryInfo)
        '********** Recurse through any subfolders
        For Each diChild As DirectoryInfo In Folder.GetDirectories
            DeleteTempFolder(diChild)
        Next

        '********** Delete all of the files in the folder
        For Each fi As FileInfo In Folder.GetFiles
            DeleteTempFile(fi)
        Next

        '********** Delete the folder
        Try
            Folder.Delete()
        Catch ex As Exception
        End Try
    End Sub

    Private Sub DeleteTempFile(ByVal File As FileInfo)
        Try
            File.Delete()
        Catch ex As Exception
        End Try
    End Sub

    Private Shared Function IsInsideFolder(ByVal baseFolder As String, ByVal candidate As String) As Boolean
        Try
            ' The trailing separator stops a sibling such as C:\Temp\AB2 from matching the base
            ' C:\Temp\AB by prefix alone.
            Dim fullBase As String = Path.GetFullPath(baseFolder).TrimEnd(Path.DirectorySeparatorChar, Path.AltDirectorySeparatorChar) & Path.DirectorySeparatorChar
            Dim fullCandidate As String = Path.GetFullPath(candidate)
            Return fullCandidate.StartsWith(fullBase, StringComparison.OrdinalIgnoreCase)
        Catch ex As Exception
            ' A path that cannot be resolved counts as outside the folder.
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Returns an empty string when the file cannot be read. That never equals a non-empty Hash
    ''' attribute, so the file is rejected and retried.
    ''' </summary>
    Private Function GetHash(FileInfo As FileInfo) As String
        Dim FileReader As FileStream = Nothing
        Dim sResult As String = String.Empty
        Try
            FileReader = FileInfo.Open(FileMode.Open, FileAccess.Read, FileShare.Read)
            sResult = Convert.ToBase64String(Hasher.ComputeHash(FileReader))

        Catch ex As Exception

        Finally
            If FileReader IsNot Nothing Then
                FileReader.Close()
            End If
        End Try

        Return sResult

    End Function

End Class
