''' <summary>
''' Lays out a tree of keyed items as consecutive numbered lines, leaving the actual output to
''' caller-supplied handlers. Write asks the child handler for an item's children and recurses into
''' each one at the next level. Each handler reports how many lines it used, so the running line
''' number can advance past them. The last line of each non-empty child block is collected so the
''' total handler can refer back to those lines. An unset handler counts as zero lines, and with no
''' child handler every item is treated as a leaf.
''' </summary>
Public Class LineWriter
    Public Delegate Function LabelDelegate(ByVal Key As String, ByVal Item As Object, ByVal Line As Integer, ByVal Level As Integer) As Integer
    Public Delegate Function DetailDelegate(ByVal Key As String, ByVal Item As Object, ByVal Line As Integer, ByVal Level As Integer, ByVal IsOther As Boolean) As Integer
    Public Delegate Function TotalDelegate(ByVal Key As String, ByVal Item As Object, ByVal Line As Integer, ByVal Level As Integer, ByVal Refs As List(Of Integer)) As Integer
    Public Delegate Function ChildItemsDelegate(ByVal Key As String, ByVal Item As Object) As Dictionary(Of String, Object)

    Public Property ChildItemsHandler As ChildItemsDelegate
    Public Property LabelHandler As LabelDelegate
    Public Property DetailHandler As DetailDelegate
    Public Property TotalHandler As TotalDelegate

    Private Function GetChildItems(ByVal Key As String, ByVal Item As Object) As Dictionary(Of String, Object)
        If _ChildItemsHandler Is Nothing Then
            Return Nothing
        Else
            Return _ChildItemsHandler.Invoke(Key, Item)
        End If
    End Function
    Private Function WriteLabel(ByVal Key As String, ByVal Item As Object, ByVal Line As Integer, ByVal Level As Integer) As Integer
        If _LabelHandler Is Nothing Then
            Return 0
        Else
            Return _LabelHandler.Invoke(Key, Item, Line, Level)
        End If
    End Function
    Private Function WriteDetail(ByVal Key As String, ByVal Item As Object, ByVal Line As Integer, ByVal Level As Integer, ByVal IsOther As Boolean) As Integer
        If _DetailHandler Is Nothing Then
            Return 0
        Else
            Return _DetailHandler.Invoke(Key, Item, Line, Level, IsOther)
        End If
    End Function
    Private Function WriteTotal(ByVal Key As String, ByVal Item As Object, ByVal Line As Integer, ByVal Level As Integer, ByVal Refs As List(Of Integer)) As Integer
        If _TotalHandler Is Nothing Then
            Return 0
        Else
            Return _TotalHandler.Invoke(Key, Item, Line, Level, Refs)
        End If
    End Function

    ''' <summary>
    ''' Returns how many lines the item and its descendants took, starting at Line. Example: a
    ''' one-line label at 10 with two one-line children places the children at 11 and 12. An
    ''' other-detail that writes nothing is skipped. The total then goes at 13 with Refs 11 and 12,
    ''' and the method returns 4.
    ''' </summary>
    Public Function Write(ByVal Key As String, ByVal Item As Object, ByVal Line As Integer, Optional ByVal Level As Integer = 0) As Integer
        Dim ln As Integer = Line
        Dim lg As Integer = ln
        Dim ct As Integer = 0
        Dim ch As Dictionary(Of String, Object) = GetChildItems(Key, Item)
        Dim re As List(Of Integer)

        ' With no children or an empty dictionary, the item is a leaf and gets only a detail line
        ' at its own level.
        If ch Is Nothing OrElse ch.Count = 0 Then
            lg += WriteDetail(Key, Item, Line, Level, False)
        Else
            lg += WriteLabel(Key, Item, Line, Level)
            re = New List(Of Integer)()
            For Each k As String In ch.Keys
                ct = Write(k, ch(k), lg, Level + 1)
                ' A child that wrote nothing gets no reference, and the reference of one that did
                ' is the last line of its block, lg + ct - 1.
                If ct > 0 Then
                    re.Add(lg + ct - 1)
                    lg += ct
                End If
            Next
            ' After its children, the parent's own item is written as an IsOther detail one level
            ' deeper, and it counts as one more referenced block.
            ct = WriteDetail(Key, Item, lg, Level + 1, True)
            If ct > 0 Then
                re.Add(lg + ct - 1)
                lg += ct
            End If
            ' No total is written when nothing under the label produced any lines.
            If re.Count > 0 Then
                lg += WriteTotal(Key, Item, lg, Level, re)
            End If
        End If

        Return lg - ln
    End Function
End Class
