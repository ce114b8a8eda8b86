' Stands in for the update service at My.Resources.UpdateSite: svc.aspx/UpdateInfo and
' svc.aspx/UpdateFile (read by Updater.GetUpdateInfo / CheckLocalFiles / DownloadUpdates) and
' SiteCheck.txt (read by SystemCheckDialog.TestWebSite). It serves the files of one folder.
Imports System.Globalization
Imports System.Security.Cryptography

Public Class UpdateSite
    Private ReadOnly Folder As String
    Private ReadOnly Level As Integer
    Private ReadOnly PreChecks As List(Of String)

    ' Characters that would break the program's "&File=" + name URL, so such files are not offered.
    Private Shared ReadOnly UnsafeChars As Char() = {"&"c, "#"c, "%"c, "?"c}

    Public Sub New(folder As String, level As Integer, preChecks As List(Of String))
        Me.Folder = folder
        Me.Level = level
        Me.PreChecks = preChecks
    End Sub

    Public Sub Answer(ctx As HttpListenerContext)
        Dim p As String = ctx.Request.Url.AbsolutePath
        If p.EndsWith("/svc.aspx/UpdateInfo", StringComparison.OrdinalIgnoreCase) Then
            If Not Directory.Exists(Folder) Then
                Reply(ctx, 404, "text/plain", "Update folder not found: " & Folder)
            Else
                Reply(ctx, 200, "text/xml; charset=utf-8", UpdateInfo(ctx.Request).OuterXml)
            End If
        ElseIf p.EndsWith("/svc.aspx/UpdateFile", StringComparison.OrdinalIgnoreCase) Then
            Dim name As String = RawQueryValue(ctx.Request.RawUrl, "File")
            Dim full As String = If(String.IsNullOrEmpty(name), Nothing, InsideFolder(Folder, name))
            If full Is Nothing OrElse Not File.Exists(full) Then
                Reply(ctx, 404, "text/plain", "No such update file: " & name)
            Else
                Reply(ctx, 200, "application/octet-stream", File.ReadAllBytes(full))
            End If
        ElseIf p.EndsWith("/SiteCheck.txt", StringComparison.OrdinalIgnoreCase) Then
            Reply(ctx, 200, "text/plain", String.Format("OK {0:yyyy-MM-ddTHH:mm:ssZ}", DateTime.UtcNow))
        Else
            Reply(ctx, 404, "text/plain", "Not found")
        End If
    End Sub

    ''' <summary>
    ''' /ProductInfo with PreCheck/Check (from -PreCheck options) and Files/File for each file under
    ''' the folder: Level, Name ("/" between folders), Size (bytes), Hash (base64 MD5 of the bytes,
    ''' as Updater.GetHash) and Modified (UTC write time, whole seconds, no zone, so DateTime.Parse
    ''' gives the value Updater compares with LastWriteTimeUtc).
    ''' </summary>
    Private Function UpdateInfo(req As HttpListenerRequest) As XmlDocument
        Dim doc As New XmlDocument()
        Dim root As XmlElement = doc.AppendChild(doc.CreateElement("ProductInfo"))
        root.SetAttribute("Product", If(req.QueryString("Product"), ""))
        root.SetAttribute("Version", If(req.QueryString("Version"), ""))
        If PreChecks.Count > 0 Then
            Dim pc As XmlElement = root.AppendChild(doc.CreateElement("PreCheck"))
            For Each spec As String In PreChecks
                Dim parts As String() = (spec & "|||||").Split("|"c)
                Dim check As XmlElement = pc.AppendChild(doc.CreateElement("Check"))
                check.SetAttribute("Type", parts(0))
                check.SetAttribute("Hive", parts(1))
                check.SetAttribute("Path", parts(2))
                check.SetAttribute("ValueName", parts(3))
                check.SetAttribute("Value", parts(4))
                check.InnerText = parts(5)
            Next
        End If
        Dim files As XmlElement = root.AppendChild(doc.CreateElement("Files"))
        Dim list As String() = Directory.GetFiles(Folder, "*", SearchOption.AllDirectories)
        Array.Sort(list, StringComparer.Ordinal)
        Using md5 As MD5 = MD5.Create()
            For Each full As String In list
                Dim name As String = RelativeName(Folder, full)
                If name.IndexOfAny(UnsafeChars) >= 0 Then
                    Console.Error.WriteLine("Not offered (unsafe name for the program's URL): " & name)
                    Continue For
                End If
                Dim fi As New FileInfo(full)
                Dim fe As XmlElement = files.AppendChild(doc.CreateElement("File"))
                fe.SetAttribute("Level", Level.ToString(CultureInfo.InvariantCulture))
                fe.SetAttribute("Name", name)
                fe.SetAttribute("Size", fi.Length.ToString(CultureInfo.InvariantCulture))
                Using s As FileStream = fi.OpenRead()
                    fe.SetAttribute("Hash", Convert.ToBase64String(md5.ComputeHash(s)))
                End Using
                fe.SetAttribute("Modified", fi.LastWriteTimeUtc.ToString("yyyy-MM-ddTHH:mm:ss", CultureInfo.InvariantCulture))
            Next
        End Using
        Return doc
    End Function

    ''' <summary>
    ''' A query value decoded as a URI escape only: the program appends the file name unencoded,
    ''' so a "+" in it is a plus, not a space.
    ''' </summary>
    Private Shared Function RawQueryValue(rawUrl As String, key As String) As String
        Dim q As Integer = rawUrl.IndexOf("?"c)
        If q < 0 Then Return Nothing
        For Each pair As String In rawUrl.Substring(q + 1).Split("&"c)
            If pair.StartsWith(key & "=", StringComparison.OrdinalIgnoreCase) Then
                Return Uri.UnescapeDataString(pair.Substring(key.Length + 1))
            End If
        Next
        Return Nothing
    End Function
End Class
