Imports System.IO
Imports System.Net
Imports System.Reflection

''' <summary>
''' The update check at start (C1), the manual update (C2), the temp-folder cleanup (C3) and the
''' Updater's rules, against the site stand-in started for each test on the program's ports.
''' </summary>
Public Class UpdateTests
    Implements IDisposable

    ''' <summary>
    ''' Each test gets its own temp folder, named with a GUID without dashes, which is handed to the
    ''' site as its update folder; Dispose deletes it recursively.
    ''' </summary>
    Private Served As String = Path.Combine(Path.GetTempPath, "obtelin_site_" & Guid.NewGuid.ToString("N"))
    ''' <summary>
    ''' The one file the tests place in the served folder; the download tests compare its bytes and
    ''' its modification time after download.
    ''' </summary>
    Private Const NoteName As String = "UpdateNote.txt"

    ''' <summary>
    ''' xUnit builds a new instance for every test, so this constructor and Dispose bracket each
    ''' test: the folder exists before the test writes to it, and Updater's shared status starts at
    ''' None.
    ''' </summary>
    Public Sub New()
        Directory.CreateDirectory(Served)
        ' Updater keeps its status in a shared field, so a state left by an earlier test, such as
        ' Downloading, would change what the cleaner or a new check does.
        SetStatus(Updater.StatusEnum.None)
    End Sub

    ''' <summary>
    ''' The order matters: the program stops first so no check is still talking to the site, then
    ''' the site process is killed so it lets go of the folder before the folder is deleted.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        AppHost.Stop()
        StopSite()
        Directory.Delete(Served, True)
        SetStatus(Updater.StatusEnum.None)
    End Sub

    ''' <summary>
    ''' Shared so that StartSite and StopSite, both Friend Shared and callable from other test
    ''' classes, act on the same process; at most one site runs at a time.
    ''' </summary>
    Private Shared Site As Process

    ''' <summary>
    ''' Starts the site stand-in (update folder, help folder, options) on the ports the program's
    ''' resources name, and waits until it answers.
    ''' </summary>
    Friend Shared Sub StartSite(UpdateFolder As String, HelpFolder As String, ParamArray Options() As String)
        ' Starting always kills a running site first, which lets a test restart the site with
        ' other options partway through, as the licence-level test does.
        StopSite()
        ' Four levels up from the test assembly's folder is taken as the root that holds the stubs
        ' folder.
        Dim Root As String = Path.GetFullPath(Path.Combine(Path.GetDirectoryName(GetType(UpdateTests).Assembly.Location), "..", "..", "..", ".."))
        Dim Exe As String = Path.Combine(Root, "stubs", "WebSites", "bin", "Debug", "net48", "CALTATEC.WebSites.exe")
        If HelpFolder Is Nothing Then HelpFolder = Path.Combine(Root, "stubs", "WebSites", "HelpPages")
        ' Each path is quoted so spaces survive. Options are appended with single spaces, so an
        ' option that holds spaces must bring its own quotes, as the pre-check test's argument
        ' does.
        Dim Args As String = String.Format("""{0}"" ""{1}"" ""{2}"" ", Exe, UpdateFolder, HelpFolder) & String.Join(" ", Options)
        ' A port still held by a site stopped a moment ago makes the new one exit at once: retry.
        Dim Until As Date = Now.AddSeconds(30)
        ' Each attempt runs the site under mono with output and error redirected; the asynchronous
        ' reads drain both pipes so a chatty process cannot stall on a full buffer.
        Do
            Site = Process.Start(New ProcessStartInfo("mono", Args) With {.UseShellExecute = False, .RedirectStandardOutput = True, .RedirectStandardError = True})
            Site.BeginOutputReadLine()
            Site.BeginErrorReadLine()
            ' The probe also returns True when the process has exited, which ends the wait early
            ' so the loop can retry at once instead of waiting out the full limit.
            Dim Ready As Boolean = AppHost.WaitFor(Function()
                                                       If Site.HasExited Then Return True
                                                       ' A request the new site leaves unanswered is given up after two seconds and asked again.
                                                       Dim Rq As HttpWebRequest = WebRequest.Create("http://localhost:18732/SiteCheck.txt")
                                                       Rq.Timeout = 2000
                                                       Try
                                                           ' Only a WebException counts as "not ready yet"; any
                                                           ' other exception escapes the probe.
                                                           Using Rs As WebResponse = Rq.GetResponse(), Rd As New StreamReader(Rs.GetResponseStream())
                                                               Return Rd.ReadToEnd.StartsWith("OK")
                                                           End Using
                                                       Catch ex As WebException
                                                           Return False
                                                       End Try
                                                   End Function)
            ' Ready alone is not enough, because an exited process also makes the probe return
            ' True.
            If Ready AndAlso Not Site.HasExited Then Return
            StopSite()
            ' After a failed attempt, the site is killed and the loop pauses half a second so the
            ' old port can free up; attempts go on until 30 seconds after the first one.
            Threading.Thread.Sleep(500)
        Loop While Now < Until
        ' Reached only when no attempt answered within the deadline, and fails the test with that
        ' message.
        Assert.True(False, "the site stand-in did not start")
    End Sub

    ''' <summary>
    ''' Does nothing when no site is running; otherwise kills a live process, waits up to five
    ''' seconds for it to end, and clears the field so the next StartSite starts fresh.
    ''' </summary>
    Friend Shared Sub StopSite()
        If Site IsNot Nothing Then
            If Not Site.HasExited Then Site.Kill()
            Site.WaitForExit(5000)
            Site.Dispose()
            Site = Nothing
        End If
    End Sub

    Private Shared Sub SetStatus(Value As Updater.StatusEnum)
        ' Writes Updater's private shared _Status field by reflection, which puts the updater into
        ' a state such as Downloading without running a download.
        GetType(Updater).GetField("_Status", BindingFlags.NonPublic Or BindingFlags.Static).SetValue(Nothing, Value)
    End Sub

    Private Shared Function Ctl(Of T As Control)(Parent As Control, Name As String) As T
        ' Searches every descendant control; if none has the name, indexing the empty result
        ' throws.
        Return DirectCast(Parent.Controls.Find(Name, True)(0), T)
    End Function

    ''' <summary>
    ''' Runs Body and answers the UpdateCheck dialogs it opens: waits for a settled state, notes the
    ''' status text, and presses the button whose caption is in Press (in order), else closes.
    ''' </summary>
    Private Function RunUpdateCheck(Body As Action, ParamArray Press() As String) As List(Of String)
        ' Seen gets one status text for each settled state of the dialog, in the order the states
        ' appear.
        Dim Seen As New List(Of String)
        AppHost.WithDialog(Of UpdateCheck)(Sub(D)
                                               Dim B1 As Button = Ctl(Of Button)(D, "Button1"), B2 As Button = Ctl(Of Button)(D, "Button2")
                                               Dim Pressed As Integer = 0
                                               Do While Not D.IsDisposed AndAlso D.Visible
                                                   ' A state is settled when Button1 is visible with
                                                   ' Yes, Close or OK, or when Button2 shows Close or
                                                   ' OK. Because AndAlso binds tighter than OrElse, the
                                                   ' visibility test applies only to Button1.
                                                   AppHost.WaitFor(Function() D.IsDisposed OrElse {"Yes", "Close", "OK"}.Contains(B1.Text) AndAlso B1.Visible OrElse {"Close", "OK"}.Contains(B2.Text), 30)
                                                   If D.IsDisposed Then Exit Do
                                                   Dim Status As String = Ctl(Of Label)(D, "lblStatus").Text
                                                   Seen.Add(Status)
                                                   ' Button1 is pressed only when it is visible and its
                                                   ' caption is the next entry of Press; otherwise
                                                   ' Button2 is pressed. With Press ("Yes", "OK"), Yes
                                                   ' then OK go to Button1, and every state after Press
                                                   ' is used up presses Button2, which closes.
                                                   Dim B As Button = If(B1.Visible AndAlso Pressed < Press.Length AndAlso B1.Text = Press(Pressed), B1, B2)
                                                   If Pressed < Press.Length AndAlso B.Text = Press(Pressed) Then Pressed += 1
                                                   B.PerformClick()
                                                   ' Waiting for the status text to change keeps the
                                                   ' next pass from recording the same state twice.
                                                   AppHost.WaitFor(Function() D.IsDisposed OrElse Not D.Visible OrElse Ctl(Of Label)(D, "lblStatus").Text <> Status, 30)
                                               Loop
                                           End Sub, Body)
        Return Seen
    End Function

    Private Function NewestUpdateFolder() As DirectoryInfo
        ' Picks the most recently created ICATUPDATE_ folder in the temp path, or Nothing when
        ' there is none.
        Return New DirectoryInfo(Path.GetTempPath).GetDirectories("ICATUPDATE_*").OrderByDescending(Function(D) D.CreationTimeUtc).FirstOrDefault
    End Function

    <Fact>
    Public Sub ManualUpdateDownloadsANewerFileIntoTheTempFolder()
        File.WriteAllText(Path.Combine(Served, NoteName), "release notes 2.1" & vbLf)
        StartSite(Served, Nothing)
        AppHost.Start(10)
        ' "Yes" accepts the offered download and "OK" answers the restart notice, so Seen(0) holds
        ' the offer and Seen(1) holds the restart message.
        Dim Seen As List(Of String) = RunUpdateCheck(Sub() AppHost.Run("ManualUpdate"), "Yes", "OK")
        Assert.StartsWith("Updates are available for OBTELIN.  The total download size is", Seen(0))
        Assert.Equal("OBTELIN will now restart in order to apply the updates.", Seen(1))
        Dim Folder As DirectoryInfo = NewestUpdateFolder()
        Assert.Equal(File.ReadAllBytes(Path.Combine(Served, NoteName)), File.ReadAllBytes(Path.Combine(Folder.FullName, NoteName)))
        Assert.True(File.Exists(Path.Combine(Folder.FullName, "update.dat")))
        ' The "s" format compares the times to the second, which checks that the download kept the
        ' served file's modification time.
        Assert.Equal(File.GetLastWriteTimeUtc(Path.Combine(Served, NoteName)).ToString("s"), File.GetLastWriteTimeUtc(Path.Combine(Folder.FullName, NoteName)).ToString("s"))
        Folder.Delete(True)
    End Sub

    <Fact>
    Public Sub DailyCheckAtStartOffersTheUpdateOnceADay()
        File.WriteAllText(Path.Combine(Served, NoteName), "release notes 2.1" & vbLf)
        StartSite(Served, Nothing)
        AppHost.Start(10)
        Dim Settings As System.Configuration.ApplicationSettingsBase = GetType(MainForm).Assembly.GetType("CALTATEC.OBTELIN.My.MySettings").GetProperty("Default", BindingFlags.Public Or BindingFlags.NonPublic Or BindingFlags.Static).GetValue(Nothing)
        ' The user's values are saved here so the Finally block can restore and save them whatever
        ' the test's outcome.
        Dim Auto As Boolean = Settings("AutoUpdateCheck"), Last As Date = Settings("LastUpdateCheck")
        Try
            Settings("AutoUpdateCheck") = True
            ' Twenty hours ago is within a day, so the check returns False without opening a
            ' dialog; two days ago, set below, passes the once-a-day rule.
            Settings("LastUpdateCheck") = Now.AddHours(-20)
            Assert.False(AppHost.CallPrivate(AppHost.Main, "CheckForUpdates"))
            Settings("LastUpdateCheck") = Now.AddDays(-2)
            Dim Seen As List(Of String) = RunUpdateCheck(Sub()
                                                            Assert.True(AppHost.CallPrivate(AppHost.Main, "CheckForUpdates"))
                                                            ' Waits inside Body for the dialog to open, so
                                                            ' RunUpdateCheck has a dialog to answer.
                                                            AppHost.WaitFor(Function() Application.OpenForms.OfType(Of UpdateCheck).Any, 30)
                                                        End Sub)
            Assert.StartsWith("Updates are available for OBTELIN.", Seen.Single)
            ' The check stamps LastUpdateCheck with the current time; five minutes covers the
            ' test's own run time.
            Assert.True(Now.Subtract(Settings("LastUpdateCheck")).TotalMinutes < 5)
        Finally
            Settings("AutoUpdateCheck") = Auto
            Settings("LastUpdateCheck") = Last
            Settings.Save()
        End Try
    End Sub

    <Fact>
    Public Sub CleanerRemovesOldUpdateFoldersUnlessAnUpdateIsUnderWay()
        ' The folder uses the prefix the cleaner looks for and holds a nested file, so removing it
        ' needs a recursive delete.
        Dim Old As String = Path.Combine(Path.GetTempPath, "ICATUPDATE_" & Guid.NewGuid.ToString("N"))
        Directory.CreateDirectory(Path.Combine(Old, "sub"))
        File.WriteAllText(Path.Combine(Old, "sub", NoteName), "x")
        ' While the status is Downloading the folder must survive the cleaner; once the status is
        ' None, the same call removes it.
        SetStatus(Updater.StatusEnum.Downloading)
        Call New UpdateFolderCleaner().Execute(0)
        Assert.True(Directory.Exists(Old))
        SetStatus(Updater.StatusEnum.None)
        Call New UpdateFolderCleaner().Execute(0)
        Assert.False(Directory.Exists(Old))
    End Sub

    <Fact>
    Public Sub NothingToUpdateWhenTheFolderIsEmptyOrAboveTheLicenceLevel()
        StartSite(Served, Nothing)
        AppHost.Start(10)
        ' With the served folder still empty, the check finds nothing to offer.
        Assert.Equal({"OBTELIN is up to date"}, RunUpdateCheck(Sub() AppHost.Run("ManualUpdate")))
        File.WriteAllText(Path.Combine(Served, NoteName), "for level 20 only")
        ' With -Level 20 the file is offered only to licence level 20, so the default licence
        ' still sees nothing until Services.License is replaced by a level-20 licence.
        StartSite(Served, Nothing, "-Level", "20")
        Assert.Equal({"OBTELIN is up to date"}, RunUpdateCheck(Sub() AppHost.Run("ManualUpdate")))
        Services.License = AppHost.MakeLicense(20)
        Assert.StartsWith("Updates are available", RunUpdateCheck(Sub() AppHost.Run("ManualUpdate")).Single)
    End Sub

    <Fact>
    Public Sub FailedPreCheckCancelsTheUpdateWithItsMessage()
        File.WriteAllText(Path.Combine(Served, NoteName), "release notes 2.1")
        ' The whole pre-check spec is quoted so its pipes and spaces reach the site as one option;
        ' it asks for an HKLM registry key the test expects to be absent.
        StartSite(Served, Nothing, "-PreCheck", """RegPathExists|HKLM|Software\NoSuchVendor\NoSuchKey|||Please install the prerequisite first.""")
        AppHost.Start(10)
        Dim Messages As New List(Of String)
        Dim Seen As List(Of String) = Nothing
        ' Every other dialog, such as the pre-check's message box, has its text recorded and is
        ' closed. UpdateCheck and MainForm are left alone, so RunUpdateCheck answers the update
        ' dialog.
        AppHost.WithDialog(Of Form)(Sub(F)
                                        If TypeOf F Is UpdateCheck OrElse TypeOf F Is MainForm Then Return
                                        Messages.Add(HelpTests.MessageText(F))
                                        F.Close()
                                    End Sub, Sub() Seen = RunUpdateCheck(Sub() AppHost.Run("ManualUpdate")))
        Assert.Contains("Please install the prerequisite first.", String.Join("|", Messages))
        Assert.Equal({"Update cancelled"}, Seen)
    End Sub

    <Fact>
    Public Sub FileThatChangesBeforeDownloadFailsTheHashCheck()
        Dim Note As String = Path.Combine(Served, NoteName)
        File.WriteAllText(Note, "release notes 2.1")
        StartSite(Served, Nothing)
        AppHost.Start(10)
        ' Same size, other bytes: the size check passes and the MD5 check fails on every try.
        Dim Updater As New Updater
        ' The check runs in the background; the test waits for ReadyToDownload before changing the
        ' file, so the size and hash the check recorded describe the old bytes.
        Updater.StartCheckForUpdates()
        AppHost.WaitFor(Function() Updater.Status = Updater.StatusEnum.ReadyToDownload, 30)
        File.WriteAllText(Note, "RELEASE NOTES 2.1")
        Updater.StartDownloadUpdates()
        Assert.True(AppHost.WaitFor(Function() Updater.Status = Updater.StatusEnum.Failed, 30))
        Assert.Equal("Unable to download updates at this time.  Please try again later.", Updater.Message)
        Assert.Null(Updater.GetUpdaterCommand)
        ' A failed download leaves no updater command and an empty temp folder; deleting that
        ' folder stops NewestUpdateFolder from finding it in the second half.
        Assert.Empty(NewestUpdateFolder.GetFiles)
        NewestUpdateFolder.Delete(True)
        ' A file gone from the site before its download fails the download with the reason.
        Updater = New Updater
        Updater.StartCheckForUpdates()
        AppHost.WaitFor(Function() Updater.Status = Updater.StatusEnum.ReadyToDownload, 30)
        File.Delete(Note)
        Updater.StartDownloadUpdates()
        Assert.True(AppHost.WaitFor(Function() Updater.Status = Updater.StatusEnum.Failed, 30))
        ' This message differs from the one above: it ends with " - " followed by the reason the
        ' download failed.
        Assert.StartsWith("Unable to download updates at this time.  Please try again later - ", Updater.Message)
        NewestUpdateFolder.Delete(True)
    End Sub
End Class
