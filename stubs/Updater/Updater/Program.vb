' Stands in for the vendor's CALTATEC.Updater.exe, started by ManualUpdate with the command line
' Updater.GetUpdaterCommand builds. It waits the delay (the program shuts down meanwhile), copies
' the downloaded update folder into the program folder (keeping the write times the program
' compares), marks the update folder done, and restarts the program when given -Restart; with
' -Monitor the monitor restarts it.
Module Program
    Function Main(args As String()) As Integer
        Dim a As UpdateArgs = UpdateArgs.Parse(args)
        DebugLog = a.Debug
        Log("{0}", String.Join(" ", args))
        If a.SourceFolder = "" OrElse a.TargetFolder = "" Then
            Log("usage: -SourceFolder <folder> -TargetFolder <folder> [-Monitor <exe> | -Restart <exe>] [-Delay ms] [-DEBUG]")
            Return 2
        End If
        Threading.Thread.Sleep(Math.Max(0, a.Delay))

        Dim result As String
        Dim copied As Integer = 0, failed As Integer = 0
        If Not File.Exists(Path.Combine(a.SourceFolder, UpdateArgs.KeyFile)) Then
            result = "FAILED: " & UpdateArgs.KeyFile & " missing, the download is not complete"
        ElseIf Not Directory.Exists(a.TargetFolder) Then
            result = "FAILED: no target folder " & a.TargetFolder
        Else
            For Each rel As String In UpdateFiles(a.SourceFolder)
                If CopyFile(Path.Combine(a.SourceFolder, rel), Path.Combine(a.TargetFolder, rel)) Then copied += 1 Else failed += 1
            Next
            result = String.Format("{0}: {1} copied, {2} failed", If(failed = 0, "OK", "FAILED"), copied, failed)
        End If
        Log("{0}", result)
        Try
            Dim marker As String = Path.Combine(a.SourceFolder, UpdateArgs.DoneFile)
            File.WriteAllText(marker & ".tmp", result)
            If File.Exists(marker) Then File.Delete(marker)
            File.Move(marker & ".tmp", marker)
        Catch ex As Exception
            Log("could not mark the update folder: {0}", ex.Message)
        End Try

        If a.Restart <> "" Then
            StartProgram(a.Restart)
        ElseIf a.Monitor <> "" Then
            Log("restart left to the monitor {0}", a.Monitor)
        End If
        Return If(result.StartsWith("OK"), 0, 1)
    End Function

    ''' <summary>Copies one file, retrying for a while if the target is still in use.</summary>
    Private Function CopyFile(source As String, target As String) As Boolean
        For attempt As Integer = 1 To 10
            Try
                Directory.CreateDirectory(Path.GetDirectoryName(target))
                File.Copy(source, target, True)
                File.SetLastWriteTimeUtc(target, File.GetLastWriteTimeUtc(source))
                Log("copied {0}", target)
                Return True
            Catch ex As Exception When TypeOf ex Is IOException OrElse TypeOf ex Is UnauthorizedAccessException
                If attempt = 10 Then
                    Log("could not copy {0}: {1}", target, ex.Message)
                    Return False
                End If
                Threading.Thread.Sleep(1000)
            End Try
        Next
        Return False
    End Function
End Module
