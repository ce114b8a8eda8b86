' Stands in for the vendor's CALTATEC.UpdateMonitor.exe, started by ManualUpdate before the updater
' with the command line Updater.GetMonitorCommand builds. It waits the delay, then waits for the
' updater to mark the update folder done, reports which program files still differ from the update,
' and restarts the program (-Restart).
Module Program
    Private Const MaxWaitSeconds As Integer = 180

    Function Main(args As String()) As Integer
        Dim a As UpdateArgs = UpdateArgs.Parse(args)
        DebugLog = a.Debug
        Log("{0}", String.Join(" ", args))
        If a.SourceFolder = "" OrElse a.TargetFolder = "" OrElse a.Restart = "" Then
            Log("usage: -SourceFolder <folder> -TargetFolder <folder> -Restart <exe> [-Delay ms] [-DEBUG]")
            Return 2
        End If
        Threading.Thread.Sleep(Math.Max(0, a.Delay))

        Dim marker As String = Path.Combine(a.SourceFolder, UpdateArgs.DoneFile)
        Dim deadline As DateTime = DateTime.UtcNow.AddSeconds(MaxWaitSeconds)
        While Not File.Exists(marker) AndAlso DateTime.UtcNow < deadline
            Threading.Thread.Sleep(500)
        End While
        Dim ok As Boolean = False
        If File.Exists(marker) Then
            Dim result As String = File.ReadAllText(marker)
            Log("updater finished: {0}", result)
            ok = result.StartsWith("OK")
        Else
            Log("the updater did not finish within {0} s", MaxWaitSeconds)
        End If

        If Directory.Exists(a.SourceFolder) Then
            Dim differ As Integer = 0
            For Each rel As String In UpdateFiles(a.SourceFolder)
                Dim s As New FileInfo(Path.Combine(a.SourceFolder, rel))
                Dim t As New FileInfo(Path.Combine(a.TargetFolder, rel))
                If Not t.Exists OrElse t.Length <> s.Length OrElse t.LastWriteTimeUtc < s.LastWriteTimeUtc Then
                    Log("not updated: {0}", t.FullName)
                    differ += 1
                End If
            Next
            If differ > 0 Then ok = False
        End If

        Return If(StartProgram(a.Restart) AndAlso ok, 0, 1)
    End Function
End Module
