' Stand-in browser engine for Mono's WebBrowser (Mono has none here): a simple, forgiving HTML parser into the
' stand-in DOM (elements, attributes, text). It knows void elements, raw text (script, style), title and
' textarea text, and the usual implied end tags (p, li, dt/dd, tr, td/th, option); comments, doctypes and
' processing instructions are dropped.
Imports System.Net
Imports System.Text

Namespace Mono.WebKit

    Public NotInheritable Class HtmlParser

        Friend Shared ReadOnly VoidElements As New HashSet(Of String)({"area", "base", "br", "col", "embed", "hr", "img", "input", "link", "meta", "param", "source", "track", "wbr"})
        Friend Shared ReadOnly RawText As New HashSet(Of String)({"script", "style"})
        Private Shared ReadOnly EscapableRawText As New HashSet(Of String)({"title", "textarea"})
        Friend Shared ReadOnly HeadElements As New HashSet(Of String)({"title", "meta", "link", "style", "base", "script"})
        Private Shared ReadOnly ClosesP As New HashSet(Of String)({"address", "article", "aside", "blockquote", "center", "div", "dl", "fieldset", "footer", "form", "h1", "h2", "h3", "h4", "h5", "h6", "header", "hr", "nav", "ol", "p", "pre", "section", "table", "ul"})

        Private Sub New()
        End Sub

        Friend Shared Function Escape(Text As String, InAttribute As Boolean) As String
            Dim sb As New StringBuilder(Text.Length)
            For Each C In Text
                Select Case C
                    Case "&"c : sb.Append("&amp;")
                    Case "<"c : sb.Append(If(InAttribute, "<", "&lt;"))
                    Case ">"c : sb.Append(If(InAttribute, ">", "&gt;"))
                    Case """"c : sb.Append(If(InAttribute, "&quot;", """"))
                    Case ChrW(160) : sb.Append("&nbsp;")
                    Case Else : sb.Append(C)
                End Select
            Next
            Return sb.ToString
        End Function

        ''' <summary>Parses Html into a list of top-level nodes (not yet in any document).</summary>
        Public Shared Function Parse(Html As String, Context As String) As List(Of Node)
            ' Context is never read, so a fragment parses the same under any parent; the HTML
            ' fragment parsing algorithm starts from its context element, which changes how tags
            ' such as tr or td are placed.
            Dim Root As New Element("#fragment")
            Dim Stack As New List(Of Element) From {Root}
            Dim I As Integer = 0, N As Integer = Html.Length
            While I < N
                Dim C = Html(I)
                If C = "<"c AndAlso I + 1 < N Then
                    Dim C2 = Html(I + 1)
                    If String.CompareOrdinal(Html, I, "<!--", 0, 4) = 0 Then
                        Dim J = Html.IndexOf("-->", I + 4, StringComparison.Ordinal)
                        I = If(J < 0, N, J + 3)
                        Continue While
                    ElseIf C2 = "!"c OrElse C2 = "?"c Then
                        Dim J = Html.IndexOf(">"c, I)
                        I = If(J < 0, N, J + 1)
                        Continue While
                    ElseIf C2 = "/"c AndAlso I + 2 < N AndAlso Char.IsLetter(Html(I + 2)) Then
                        Dim J = Html.IndexOf(">"c, I)
                        If J < 0 Then J = N
                        Dim Name = ReadName(Html, I + 2).ToLowerInvariant
                        I = Math.Min(N, J + 1)
                        If Name = "br" Then
                            Append(Stack, New Element("br"))
                        Else
                            Dim K = Stack.FindLastIndex(Function(E) E.Name = Name)
                            ' An end tag pops back to the innermost open element of that name,
                            ' closing everything opened after it; an HTML5 parser instead reopens
                            ' misnested formatting elements such as b or i, so the trees can
                            ' differ.
                            If K > 0 Then Stack.RemoveRange(K, Stack.Count - K)
                        End If
                        Continue While
                    ElseIf Char.IsLetter(C2) Then
                        I = ReadStartTag(Html, I + 1, Stack)
                        Continue While
                    End If
                End If
                ' Text up to the next tag.
                Dim Next_ = Html.IndexOf("<"c, I + 1)
                If Next_ < 0 Then Next_ = N
                AppendText(Stack, WebUtility.HtmlDecode(Html.Substring(I, Next_ - I)))
                I = Next_
            End While
            ' The top-level nodes come back as written, with no html, head or body element added
            ' around them, unlike an HTML5 document parse, which always creates those three.
            Dim Result = Root.Kids.ToList
            For Each K In Result
                K.ParentNode = Nothing
            Next
            Return Result
        End Function

        Private Shared Function ReadName(Html As String, Start As Integer) As String
            Dim J = Start
            While J < Html.Length AndAlso Not Char.IsWhiteSpace(Html(J)) AndAlso Html(J) <> ">"c AndAlso Html(J) <> "/"c
                J += 1
            End While
            Return Html.Substring(Start, J - Start)
        End Function

        Private Shared Sub Append(Stack As List(Of Element), Child As Node)
            Dim P = Stack(Stack.Count - 1)
            P.Kids.Add(Child)
            Child.ParentNode = P
        End Sub

        Private Shared Sub AppendText(Stack As List(Of Element), Text As String)
            If Text.Length = 0 Then Return
            Dim P = Stack(Stack.Count - 1)
            Dim Last = TryCast(P.Kids.LastOrDefault, TextNode)
            If Last IsNot Nothing Then Last.Text &= Text Else Append(Stack, New TextNode(Text))
        End Sub

        ''' <summary>Closes the innermost open Names element, unless one of Bounds is open inside it.</summary>
        Private Shared Sub CloseOpen(Stack As List(Of Element), Names As String(), Bounds As String())
            For K As Integer = Stack.Count - 1 To 1 Step -1
                If Names.Contains(Stack(K).Name) Then
                    Stack.RemoveRange(K, Stack.Count - K)
                    Return
                End If
                If Bounds.Contains(Stack(K).Name) Then Return
            Next
        End Sub

        Private Shared Function ReadStartTag(Html As String, Start As Integer, Stack As List(Of Element)) As Integer
            Dim N = Html.Length
            Dim Name = ReadName(Html, Start).ToLowerInvariant
            Dim E As New Element(Name)
            Dim I = Start + Name.Length
            Dim SelfClosing As Boolean = False
            ' Attributes.
            While I < N
                While I < N AndAlso Char.IsWhiteSpace(Html(I))
                    I += 1
                End While
                If I >= N Then Exit While
                If Html(I) = ">"c Then
                    I += 1
                    Exit While
                End If
                If Html(I) = "/"c Then
                    SelfClosing = True
                    I += 1
                    Continue While
                End If
                Dim J = I
                While J < N AndAlso Not Char.IsWhiteSpace(Html(J)) AndAlso Html(J) <> "="c AndAlso Html(J) <> ">"c AndAlso Not (Html(J) = "/"c AndAlso J + 1 < N AndAlso Html(J + 1) = ">"c)
                    J += 1
                End While
                Dim AttrName = Html.Substring(I, J - I)
                If AttrName.Length = 0 Then
                    I = J + 1
                    Continue While
                End If
                I = J
                While I < N AndAlso Char.IsWhiteSpace(Html(I))
                    I += 1
                End While
                Dim AttrValue As String = ""
                If I < N AndAlso Html(I) = "="c Then
                    I += 1
                    While I < N AndAlso Char.IsWhiteSpace(Html(I))
                        I += 1
                    End While
                    If I < N AndAlso (Html(I) = """"c OrElse Html(I) = "'"c) Then
                        Dim Q = Html(I)
                        Dim K = Html.IndexOf(Q, I + 1)
                        If K < 0 Then K = N
                        AttrValue = Html.Substring(I + 1, K - I - 1)
                        I = Math.Min(N, K + 1)
                    Else
                        Dim K = I
                        While K < N AndAlso Not Char.IsWhiteSpace(Html(K)) AndAlso Html(K) <> ">"c
                            K += 1
                        End While
                        AttrValue = Html.Substring(I, K - I)
                        I = K
                    End If
                End If
                If E.FindAttr(AttrName) Is Nothing Then
                    E.Attrs.Add(New AttributeNode(AttrName, WebUtility.HtmlDecode(AttrValue)) With {.OwnerElement = E})
                End If
            End While

            ' Implied end tags.
            If ClosesP.Contains(Name) Then CloseOpen(Stack, {"p"}, {"div", "td", "th", "li", "table", "body", "html", "blockquote"})
            Select Case Name
                Case "li" : CloseOpen(Stack, {"li"}, {"ul", "ol", "table"})
                Case "dt", "dd" : CloseOpen(Stack, {"dt", "dd"}, {"dl", "table"})
                Case "tr" : CloseOpen(Stack, {"tr"}, {"table"})
                Case "td", "th" : CloseOpen(Stack, {"td", "th"}, {"tr", "table"})
                Case "thead", "tbody", "tfoot" : CloseOpen(Stack, {"thead", "tbody", "tfoot"}, {"table"})
                Case "option" : CloseOpen(Stack, {"option"}, {"select"})
            End Select

            Append(Stack, E)
            If VoidElements.Contains(Name) OrElse SelfClosing Then Return I

            If RawText.Contains(Name) OrElse EscapableRawText.Contains(Name) Then
                Dim EndAt = Html.IndexOf("</" & Name, I, StringComparison.OrdinalIgnoreCase)
                If EndAt < 0 Then EndAt = N
                Dim Text = Html.Substring(I, EndAt - I)
                If EscapableRawText.Contains(Name) Then Text = WebUtility.HtmlDecode(Text)
                If Text.Length > 0 Then
                    E.Kids.Add(New TextNode(Text))
                    E.Kids(0).ParentNode = E
                End If
                Dim Close = Html.IndexOf(">"c, EndAt)
                Return If(Close < 0, N, Close + 1)
            End If
            Stack.Add(E)
            Return I
        End Function
    End Class

End Namespace
