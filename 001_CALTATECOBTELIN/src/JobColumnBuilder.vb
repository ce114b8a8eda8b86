''' <summary>
''' Turns an ordered job list into columns in post-order. Each job's sub-jobs come before it. A
''' parent with sub-jobs also gets an "OTHER" column and then becomes a "TOTAL" column. The job
''' counterpart of AccountColumnBuilder.
''' </summary>
Public Class JobColumnBuilder

    Public Function Build(Input As List(Of Job)) As JobColList

        Dim Cols As New JobColList()

        ' A single job becomes one column with no grand total.
        If Input Is Nothing OrElse Input.Count = 0 Then
            Return Cols
        ElseIf Input.Count = 1 Then
            Cols.Add(New JobCol(Input(0)))
            Return Cols
        End If

        ' The stack holds the current ancestry path. The root "TOTAL" column accepts any job,
        ' which ends the loop below. A parent must precede its sub-jobs in Input.
        Dim RefStack As New Stack(Of JobCol)

        RefStack.Push(New JobCol("TOTAL"))

        For Each Job As Job In Input

            Dim L3 As JobCol = RefStack.Pop()

            Do Until L3.IsParentOf(Job)
                If L3.References.Count = 0 Then
                    Cols.Add(L3)
                Else
                    Dim OtherCol As New JobCol(L3.Job, "OTHER")
                    L3.References.Add(OtherCol)
                    Cols.Add(OtherCol)

                    ' Type must be set before Add, because the collection key includes Type.
                    L3.Type = "TOTAL"
                    Cols.Add(L3)
                End If

                L3 = RefStack.Pop()
            Loop

            Dim L4 As New JobCol(Job)
            L3.References.Add(L4)

            RefStack.Push(L3)
            RefStack.Push(L4)

        Next

        Do While RefStack.Count > 0
            Dim Col As JobCol = RefStack.Pop()
            If Col.References.Count = 0 Then
                Cols.Add(Col)
            Else
                ' Only the root has no Job, so it becomes the grand total without an OTHER column.
                If Col.Job IsNot Nothing Then
                    Dim OtherCol As New JobCol(Col.Job, "OTHER")
                    Col.References.Add(OtherCol)
                    Cols.Add(OtherCol)
                End If

                Col.Type = "TOTAL"
                Cols.Add(Col)
            End If
        Loop

        ' This must run after all columns are added, because ranges are indexes into Cols.
        Cols.UpdateReferenceRanges()

        Return Cols
    End Function

End Class
