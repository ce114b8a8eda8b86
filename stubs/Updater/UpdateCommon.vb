' Shared part of the stand-ins for the vendor's CALTATEC.Updater.exe and CALTATEC.UpdateMonitor.exe:
' reads the command lines Updater.GetUpdaterCommand / GetMonitorCommand and ManualUpdate build
' (-SourceFolder "<temp>" -TargetFolder "<app>" -Monitor "<monitor exe>" | -Restart "<program exe>"
' -Delay <ms> [-DEBUG]), logs, and restarts the program.
Public Class UpdateArgs
    Public SourceFolder As String = ""
    Public TargetFolder As String = ""
    Public Monitor As String = ""
    Public Restart As String = ""
    Public Delay As Integer = 0
    Public Debug As Boolean = False

    ''' <summary>The key file Updater.WriteKeyFile leaves once every file has downloaded.</summary>
    Public Const KeyFile As String = "update.dat"
    ''' <summary>Written into the source folder by the updater when it has finished copying.</summary>
    Public Const DoneFile As String = "update.done"

    Public Shared Function Parse(args As String()) As UpdateArgs
        Dim a As New UpdateArgs()
        Dim i As Integer = 0
        While i < args.Length
            Dim name As String = args(i).TrimStart("-"c, "/"c).ToUpperInvariant()
            Dim value As String = If(i + 1 < args.Length, args(i + 1).Trim().TrimEnd(""""c), "")
            Select Case name
                Case "DEBUG" : a.Debug = True : i -= 1
                Case "SOURCEFOLDER" : a.SourceFolder = value
                Case "TARGETFOLDER" : a.TargetFolder = value
                Case "MONITOR" : a.Monitor = value
                Case "RESTART" : a.Restart = value
                Case "DELAY" : Integer.TryParse(value, a.Delay)
                Case Else : i -= 1
            End Select
            i += 2
        End While
        Return a
    End Function
End Class

Public Module UpdateCommon
    Public DebugLog As Boolean = False

    ''' <summary>Writes to standard output, and with -DEBUG also to "<assembly name>.log" in the temp folder.</summary>
    Public Sub Log(format As String, ParamArray args As Object())
        Dim exeName As String = Reflection.Assembly.GetEntryAssembly().GetName().Name
        Dim line As String = String.Format("{0:HH:mm:ss.fff} {1}: {2}", DateTime.Now, exeName, String.Format(format, args))
        Console.WriteLine(line)
        If DebugLog Then
            Try
                File.AppendAllText(Path.Combine(Path.GetTempPath(), exeName & ".log"), line & Environment.NewLine)
            Catch
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Starts the program again from its own folder. Under Mono on Unix a .NET exe is started
    ''' through the runtime that runs this program, so it keeps the same runtime and environment.
    ''' </summary>
    Public Function StartProgram(exe As String) As Boolean
        Try
            Dim psi As ProcessStartInfo
            If Type.GetType("Mono.Runtime") IsNot Nothing AndAlso Environment.OSVersion.Platform = PlatformID.Unix Then
                psi = New ProcessStartInfo(Process.GetCurrentProcess().MainModule.FileName, """" & exe & """")
            Else
                psi = New ProcessStartInfo(exe)
            End If
            psi.UseShellExecute = False
            psi.WorkingDirectory = Path.GetDirectoryName(Path.GetFullPath(exe))
            Dim p As Process = Process.Start(psi)
            Log("restarted {0} (process {1})", exe, p.Id)
            Return True
        Catch ex As Exception
            Log("could not restart {0}: {1}", exe, ex.Message)
            Return False
        End Try
    End Function

    ''' <summary>The files of the update folder, as names relative to it, without the updater's own marker files.</summary>
    Public Function UpdateFiles(source As String) As List(Of String)
        Dim root As String = Path.GetFullPath(source).TrimEnd(Path.DirectorySeparatorChar)
        Dim list As New List(Of String)
        For Each f As String In Directory.GetFiles(root, "*", SearchOption.AllDirectories)
            Dim rel As String = f.Substring(root.Length + 1)
            If rel <> UpdateArgs.KeyFile AndAlso rel <> UpdateArgs.DoneFile Then list.Add(rel)
        Next
        Return list
    End Function
End Module
