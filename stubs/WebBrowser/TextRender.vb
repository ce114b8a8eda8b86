' Stand-in browser engine for Mono's WebBrowser (Mono has none here): turns a DOM subtree into plain text lines
' for the read-only view and for innerText. Headings, paragraphs, line breaks, lists and table rows become lines;
' white space collapses outside pre; head, script and style are not shown. No styles, fonts or colours.
Imports System.Text

Namespace Mono.WebKit

    Public NotInheritable Class TextRender

        Private Shared ReadOnly Hidden As New HashSet(Of String)({"head", "script", "style", "title", "template", "select", "option"})
        Private Shared ReadOnly Blocks As New HashSet(Of String)({"address", "article", "aside", "blockquote", "body", "center", "dd", "div", "dl", "dt", "fieldset", "footer", "form", "header", "html", "main", "nav", "section", "caption", "tr", "table", "thead", "tbody", "tfoot"})

        Private ReadOnly Out As New StringBuilder
        Private PendingLines As Integer
        Private PendingSpace As Boolean
        Private Pre As Integer
        Private ReadOnly Lists As New Stack(Of Integer)   ' -1 for ul, else the next number of an ol
        Private ReadOnly FirstCell As New Stack(Of Boolean)

        Private Sub New()
        End Sub

        Public Shared Function Render(N As Node) As String
            Dim R As New TextRender
            If TypeOf N Is Element Then R.Walk(DirectCast(N, Element)) Else R.WalkKids(N)
            Return R.Out.ToString.TrimEnd
        End Function

        Private Shared Function RenderKids(N As Node) As String
            Dim R As New TextRender
            R.WalkKids(N)
            Return R.Out.ToString.Trim
        End Function

        Private Function TrailingNewlines() As Integer
            Dim C As Integer = 0
            For I As Integer = Out.Length - 1 To 0 Step -1
                If Out(I) = vbLf Then C += 1 Else Exit For
            Next
            Return C
        End Function

        Private Sub Lines(Count As Integer)
            PendingLines = Math.Max(PendingLines, Count)
        End Sub

        ''' <summary>Writes the pending line breaks or space before new text.</summary>
        Private Sub Flush()
            If Out.Length > 0 AndAlso PendingLines > 0 Then
                For I As Integer = TrailingNewlines() To PendingLines - 1
                    Out.Append(vbLf)
                Next
                PendingSpace = False
            ElseIf PendingSpace AndAlso Out.Length > 0 AndAlso Out(Out.Length - 1) <> vbLf AndAlso Out(Out.Length - 1) <> " "c Then
                Out.Append(" "c)
            End If
            PendingLines = 0
            PendingSpace = False
        End Sub

        Private Sub Write(Text As String)
            If Text.Length = 0 Then Return
            Flush()
            Out.Append(Text)
        End Sub

        Private Sub WriteText(Text As String)
            If Pre > 0 Then
                Write(Text.Replace(vbCrLf, vbLf))
                Return
            End If
            For Each C In Text
                If Char.IsWhiteSpace(C) AndAlso C <> ChrW(160) Then
                    PendingSpace = True
                Else
                    Flush()
                    Out.Append(If(C = ChrW(160), " "c, C))
                End If
            Next
        End Sub

        Private Sub WalkKids(N As Node)
            For Each K In N.Kids
                If TypeOf K Is TextNode Then
                    WriteText(DirectCast(K, TextNode).Text)
                ElseIf TypeOf K Is Element Then
                    Walk(DirectCast(K, Element))
                End If
            Next
        End Sub

        Private Sub Walk(E As Element)
            Dim Name = E.Name
            If Hidden.Contains(Name) Then Return
            Select Case Name
                Case "br"
                    PendingSpace = False
                    PendingLines = 0
                    Out.Append(vbLf)
                ' A rule becomes a line of 40 dashes. A browser's innerText gives no text for hr.
                Case "hr"
                    Lines(1)
                    Write(New String("-"c, 40))
                    Lines(1)
                Case "h1", "h2", "h3", "h4", "h5", "h6"
                    Lines(2)
                    Dim Text = RenderKids(E)
                    Write(Text)
                    ' h1 and h2 get a line of = or - under them, as long as their longest line up
                    ' to 60 characters. A browser's innerText adds no such line.
                    If Name = "h1" OrElse Name = "h2" Then
                        Out.Append(vbLf)
                        Out.Append(New String(If(Name = "h1", "="c, "-"c), Math.Min(60, Text.Split(ChrW(10)).Max(Function(L) L.Length))))
                    End If
                    Lines(2)
                Case "p"
                    Lines(2)
                    WalkKids(E)
                    Lines(2)
                Case "pre", "xmp", "listing"
                    Lines(1)
                    Pre += 1
                    WalkKids(E)
                    Pre -= 1
                    Lines(1)
                Case "ul", "ol", "menu", "dir"
                    Lines(1)
                    Lists.Push(If(Name = "ol", 1, -1))
                    WalkKids(E)
                    Lists.Pop()
                    Lines(1)
                ' Each item starts with "* " or its number, indented two spaces per list level. A
                ' browser's innerText gives list items no marker.
                Case "li"
                    Lines(1)
                    Dim Depth = Math.Max(1, Lists.Count)
                    Dim Bullet As String = "* "
                    If Lists.Count > 0 AndAlso Lists.Peek > 0 Then
                        Dim Number = Lists.Pop()
                        Bullet = Number & ". "
                        Lists.Push(Number + 1)
                    End If
                    Write(New String(" "c, 2 * (Depth - 1)) & Bullet)
                    WalkKids(E)
                    Lines(1)
                Case "tr"
                    Lines(1)
                    FirstCell.Push(True)
                    WalkKids(E)
                    FirstCell.Pop()
                    Lines(1)
                ' Cells in a row are joined with " | ", where a browser's innerText puts a tab
                ' between cells.
                Case "td", "th"
                    If FirstCell.Count > 0 Then
                        If Not FirstCell.Peek Then
                            PendingSpace = False
                            Write(" | ")
                        End If
                        FirstCell.Pop()
                        FirstCell.Push(False)
                    End If
                    WalkKids(E)
                ' An image with alt text shows that text in brackets. A browser's innerText leaves
                ' images out.
                Case "img"
                    Dim Alt = E.GetAttribute("alt")
                    If Alt.Length > 0 Then WriteText("[" & Alt & "]")
                Case "input"
                    WriteText("[" & E.GetAttribute("value") & "]")
                Case "textarea"
                    Lines(1)
                    Pre += 1
                    WalkKids(E)
                    Pre -= 1
                    Lines(1)
                Case Else
                    If Blocks.Contains(Name) Then
                        Lines(1)
                        WalkKids(E)
                        Lines(1)
                    Else
                        WalkKids(E)
                    End If
            End Select
        End Sub
    End Class

End Namespace
