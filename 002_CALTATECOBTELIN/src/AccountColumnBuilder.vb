''' <summary>
''' Turns an ordered account list into report columns in post-order, so each child comes before the
''' TOTAL column that sums it. A stack holds the chain of open ancestors under a root TOTAL column.
''' Each account pops columns until one is its parent, and each popped column is closed as a leaf
''' or, if it has children, as an OTHER column plus a TOTAL. A single account gives one plain column
''' and no totals.
''' </summary>
Public Class AccountColumnBuilder

    Public Function Build(Input As List(Of Account)) As AccountColList

        Dim Cols As New AccountColList()

        If Input Is Nothing OrElse Input.Count = 0 Then
            Return Cols
        ElseIf Input.Count = 1 Then
            Cols.Add(New AccountCol(Input(0)))
            Return Cols
        End If

        Dim RefStack As New Stack(Of AccountCol)

        RefStack.Push(New AccountCol("TOTAL"))

        For Each Account As Account In Input

            Dim L3 As AccountCol = RefStack.Pop()

            ' For A, its child A1, then a top-level B, the keys come out as Account:A1, OTHER:A,
            ' TOTAL:A, Account:B, TOTAL.
            Do Until L3.IsParentOf(Account)
                If L3.References.Count = 0 Then
                    Cols.Add(L3)
                Else
                    Dim OtherCol As New AccountCol(L3.Account, "OTHER")
                    L3.References.Add(OtherCol)
                    Cols.Add(OtherCol)

                    L3.Type = "TOTAL"
                    Cols.Add(L3)
                End If

                L3 = RefStack.Pop()
            Loop

            Dim L4 As New AccountCol(Account)
            L3.References.Add(L4)

            RefStack.Push(L3)
            RefStack.Push(L4)

        Next

        Do While RefStack.Count > 0
            Dim Col As AccountCol = RefStack.Pop()
            If Col.References.Count = 0 Then
                Cols.Add(Col)
            Else
                If Col.Account IsNot Nothing Then
                    Dim OtherCol As New AccountCol(Col.Account, "OTHER")
                    Col.References.Add(OtherCol)
                    Cols.Add(OtherCol)
                End If

                Col.Type = "TOTAL"
                Cols.Add(Col)
            End If
        Loop

        Cols.UpdateReferenceRanges()

        Return Cols
    End Function

End Class
