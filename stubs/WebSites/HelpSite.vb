' Stands in for the vendor web site under My.Resources.HelpURL / WebSite / FullURL / TermsURL:
' the online help read by HelpView ({HelpURL}/toc.xml, then {HelpURL}/{File}) and the pages the
' About dialog, the activation wizard and BrowserView open. The URL path maps onto a folder.
' A toc.xml that is not in the folder is made from the folder's .htm/.html pages
' (/Topics[@StartPage]/Topic[@id,@Title,@File], a Topic per subfolder holding its pages); a
' folder address gets its index.htm/default.htm, else a made list of links.
Imports System.Text.RegularExpressions

''' <summary>
''' Each request path is resolved inside the served folder and tried in turn: a path that leaves the
''' folder gets 404, an existing file is sent as it is, a toc.xml that is not there is built from
''' the pages of its folder, a folder gets the first page found in IndexNames order or else a made
''' listing, and anything else gets 404.
''' </summary>
Public Class HelpSite
    Private ReadOnly Folder As String
    Private Shared ReadOnly IndexNames As String() = {"index.htm", "index.html", "default.htm", "default.html"}

    Public Sub New(folder As String)
        Me.Folder = folder
    End Sub

    Public Sub Answer(ctx As HttpListenerContext)
        Dim rel As String = Uri.UnescapeDataString(ctx.Request.Url.AbsolutePath)
        Dim full As String = InsideFolder(Folder, rel)
        If full Is Nothing Then
            Reply(ctx, 404, "text/plain", "Not found")
        ElseIf File.Exists(full) Then
            Reply(ctx, 200, ContentType(full), File.ReadAllBytes(full))
        ElseIf Path.GetFileName(full).Equals("toc.xml", StringComparison.OrdinalIgnoreCase) AndAlso Directory.Exists(Path.GetDirectoryName(full)) Then
            Reply(ctx, 200, "text/xml; charset=utf-8", MakeToc(Path.GetDirectoryName(full)).OuterXml)
        ElseIf Directory.Exists(full) Then
            For Each n As String In IndexNames
                If File.Exists(Path.Combine(full, n)) Then
                    Reply(ctx, 200, "text/html; charset=utf-8", File.ReadAllBytes(Path.Combine(full, n)))
                    Return
                End If
            Next
            Reply(ctx, 200, "text/html; charset=utf-8", MakeListing(full, rel))
        Else
            Reply(ctx, 404, "text/plain", "Not found")
        End If
    End Sub

    Private Function MakeToc(dir As String) As XmlDocument
        Dim doc As New XmlDocument()
        Dim root As XmlElement = doc.AppendChild(doc.CreateElement("Topics"))
        AddTopics(doc, root, dir, dir)
        Dim first As XmlElement = doc.SelectSingleNode("//Topic[@File!='']")
        Dim start As XmlElement = Nothing
        For Each n As String In IndexNames
            If start Is Nothing Then start = doc.SelectSingleNode(String.Format("/Topics/Topic[@File='{0}']", n))
        Next
        If start Is Nothing Then start = first
        root.SetAttribute("StartPage", If(start Is Nothing, "", start.GetAttribute("File")))
        Return doc
    End Function

    Private Sub AddTopics(doc As XmlDocument, parent As XmlElement, tocDir As String, dir As String)
        Dim pages As New List(Of String)(Directory.GetFiles(dir, "*.htm*"))
        pages.RemoveAll(Function(f) Not Regex.IsMatch(f, "\.html?$", RegexOptions.IgnoreCase))
        pages.Sort(StringComparer.OrdinalIgnoreCase)
        For Each f As String In pages
            Dim t As XmlElement = parent.AppendChild(doc.CreateElement("Topic"))
            t.SetAttribute("id", Path.GetFileNameWithoutExtension(f))
            t.SetAttribute("Title", PageTitle(f))
            t.SetAttribute("File", RelativeName(tocDir, f))
        Next
        Dim subs As String() = Directory.GetDirectories(dir)
        Array.Sort(subs, StringComparer.OrdinalIgnoreCase)
        For Each d As String In subs
            Dim t As XmlElement = doc.CreateElement("Topic")
            t.SetAttribute("id", RelativeName(tocDir, d))
            t.SetAttribute("Title", Path.GetFileName(d))
            t.SetAttribute("File", "")
            AddTopics(doc, t, tocDir, d)
            If t.HasChildNodes Then parent.AppendChild(t)
        Next
    End Sub

    Private Shared Function PageTitle(file As String) As String
        Dim m As Match = Regex.Match(IO.File.ReadAllText(file), "<title[^>]*>(.*?)</title>", RegexOptions.IgnoreCase Or RegexOptions.Singleline)
        If m.Success AndAlso m.Groups(1).Value.Trim() <> "" Then Return Net.WebUtility.HtmlDecode(m.Groups(1).Value.Trim())
        Return Path.GetFileNameWithoutExtension(file)
    End Function

    Private Function MakeListing(dir As String, urlPath As String) As String
        Dim base As String = urlPath.TrimEnd("/"c) & "/"
        Dim sb As New Text.StringBuilder()
        sb.AppendFormat("<html><head><title>{0}</title></head><body><h1>{0}</h1><ul>", Net.WebUtility.HtmlEncode(base))
        For Each e As String In Directory.GetFileSystemEntries(dir)
            Dim n As String = Path.GetFileName(e) & If(Directory.Exists(e), "/", "")
            sb.AppendFormat("<li><a href=""{0}"">{1}</a></li>", base & Uri.EscapeDataString(n.TrimEnd("/"c)) & If(n.EndsWith("/"), "/", ""), Net.WebUtility.HtmlEncode(n))
        Next
        Return sb.Append("</ul></body></html>").ToString()
    End Function

    Private Shared Function ContentType(file As String) As String
        Select Case Path.GetExtension(file).ToLowerInvariant()
            Case ".htm", ".html" : Return "text/html; charset=utf-8"
            Case ".xml" : Return "text/xml; charset=utf-8"
            Case ".txt" : Return "text/plain; charset=utf-8"
            Case ".css" : Return "text/css"
            Case ".js" : Return "application/javascript"
            Case ".png" : Return "image/png"
            Case ".gif" : Return "image/gif"
            Case ".jpg", ".jpeg" : Return "image/jpeg"
            Case ".pdf" : Return "application/pdf"
            Case Else : Return "application/octet-stream"
        End Select
    End Function
End Class
