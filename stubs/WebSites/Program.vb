' Stands in for the three outside web sites the program's resources point at (ActivationSite,
' UpdateSite, HelpURL/WebSite/FullURL/TermsURL): one HttpListener on localhost, one port each.
' Usage: CALTATEC.WebSites.exe <UpdateFolder> [<HelpFolder>] [-Level n]
'        [-PreCheck "Type|Hive|Path|ValueName|Value|Message"]... [-Ports 18731,18732,18733]
' UpdateFolder and HelpFolder default to the current folder. Stops on Ctrl+C or when killed.
Imports System.Threading

Module Program
    Private Activation As ActivationSite
    Private Update As UpdateSite
    Private Help As HelpSite
    Private Ports As Integer() = {18731, 18732, 18733}

    Function Main(args As String()) As Integer
        Dim folders As New List(Of String)
        Dim level As Integer = 0
        Dim preChecks As New List(Of String)
        Dim i As Integer = 0
        While i < args.Length
            Dim a As String = args(i)
            Dim hasValue As Boolean = i + 1 < args.Length
            If a.Equals("-Level", StringComparison.OrdinalIgnoreCase) AndAlso hasValue Then
                i += 1 : level = Integer.Parse(args(i))
            ElseIf a.Equals("-PreCheck", StringComparison.OrdinalIgnoreCase) AndAlso hasValue Then
                i += 1 : preChecks.Add(args(i))
            ElseIf a.Equals("-Ports", StringComparison.OrdinalIgnoreCase) AndAlso hasValue Then
                i += 1 : Ports = Array.ConvertAll(args(i).Split(","c), Function(s) Integer.Parse(s.Trim()))
            ElseIf a.StartsWith("-") Then
                Console.Error.WriteLine("Unknown or incomplete option: " & a)
                Return 2
            Else
                folders.Add(Path.GetFullPath(a))
            End If
            i += 1
        End While
        Dim updateFolder As String = If(folders.Count > 0, folders(0), Environment.CurrentDirectory)
        Dim helpFolder As String = If(folders.Count > 1, folders(1), Environment.CurrentDirectory)

        Activation = New ActivationSite()
        Update = New UpdateSite(updateFolder, level, preChecks)
        Help = New HelpSite(helpFolder)

        Dim listener As New HttpListener()
        For Each p As Integer In Ports
            listener.Prefixes.Add(String.Format("http://localhost:{0}/", p))
        Next
        Try
            listener.Start()
        Catch ex As Exception
            Console.Error.WriteLine("Cannot listen on ports {0}: {1}", String.Join(",", Ports), ex.Message)
            Return 1
        End Try
        Console.WriteLine("Activation site http://localhost:{0} (always refuses)", Ports(0))
        Console.WriteLine("Update site     http://localhost:{0} serving {1}", Ports(1), updateFolder)
        Console.WriteLine("Help site       http://localhost:{0} serving {1}", Ports(2), helpFolder)
        Do
            Dim ctx As HttpListenerContext = listener.GetContext()
            ThreadPool.QueueUserWorkItem(AddressOf Answer, ctx)
        Loop
    End Function

    Private Sub Answer(state As Object)
        Dim ctx As HttpListenerContext = DirectCast(state, HttpListenerContext)
        Try
            Dim port As Integer = ctx.Request.LocalEndPoint.Port
            If port = Ports(0) Then
                Activation.Answer(ctx)
            ElseIf port = Ports(1) Then
                Update.Answer(ctx)
            Else
                Help.Answer(ctx)
            End If
            Console.WriteLine("{0} {1} -> {2}", ctx.Request.HttpMethod, ctx.Request.Url, ctx.Response.StatusCode)
        Catch ex As Exception
            Console.Error.WriteLine("{0}: {1}", ctx.Request.Url, ex.Message)
            Try
                Reply(ctx, 500, "text/plain", ex.Message)
            Catch
            End Try
        End Try
    End Sub

    ''' <summary>Sends a text body (UTF-8) and closes the response.</summary>
    Public Sub Reply(ctx As HttpListenerContext, status As Integer, contentType As String, body As String)
        Reply(ctx, status, contentType, Text.Encoding.UTF8.GetBytes(body))
    End Sub

    Public Sub Reply(ctx As HttpListenerContext, status As Integer, contentType As String, body As Byte())
        ctx.Response.StatusCode = status
        ' Each connection closes after its reply: a client keeps no idle connection to a site that is
        ' stopped and started again (Mono can hang on one until the request times out).
        ctx.Response.KeepAlive = False
        ctx.Response.ContentType = contentType
        ctx.Response.ContentLength64 = body.Length
        If ctx.Request.HttpMethod <> "HEAD" Then ctx.Response.OutputStream.Write(body, 0, body.Length)
        ctx.Response.Close()
    End Sub

    ''' <summary>The full path of a relative name inside a folder, or Nothing if it leaves it.</summary>
    Public Function InsideFolder(folder As String, relative As String) As String
        Dim root As String = Path.GetFullPath(folder).TrimEnd(Path.DirectorySeparatorChar) & Path.DirectorySeparatorChar
        Dim full As String = Path.GetFullPath(Path.Combine(root, relative.Replace("\"c, "/"c).TrimStart("/"c)))
        If full.StartsWith(root, StringComparison.Ordinal) OrElse full & Path.DirectorySeparatorChar = root Then Return full
        Return Nothing
    End Function

    ''' <summary>A name relative to a folder, with "/" between folder names.</summary>
    Public Function RelativeName(folder As String, full As String) As String
        Return full.Substring(Path.GetFullPath(folder).TrimEnd(Path.DirectorySeparatorChar).Length + 1).Replace(Path.DirectorySeparatorChar, "/"c)
    End Function
End Module
