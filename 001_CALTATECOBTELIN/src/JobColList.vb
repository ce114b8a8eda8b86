Imports System.Collections.ObjectModel

''' <summary>
''' Keyed by JobCol.Key (Type plus job full name). Adding a second column with the same key throws.
''' The job counterpart of AccountColList.
''' </summary>
Public Class JobColList
    Inherits KeyedCollection(Of String, JobCol)

    ''' <summary>
    ''' Rebuilds each Range from the indexes of its references. Run it again after any insert or
    ''' removal, since indexes shift.
    ''' </summary>
    Public Sub UpdateReferenceRanges()
        For Each Col As JobCol In Me
            Col.Range = New IntegerRange("")

            If Col.References.Count > 0 Then
                For Each Ref As JobCol In Col.References
                    Col.Range.Add(Me.IndexOf(Ref))
                Next
            End If
        Next
    End Sub

    ''' <summary>
    ''' Also removes the column from every other column's References. An index out of range is
    ''' ignored.
    ''' </summary>
    Protected Overrides Sub RemoveItem(index As Integer)
        If index >= 0 AndAlso index < Count Then
            Dim Col As JobCol = Item(index)
            For Each SearchCol As JobCol In Me
                If SearchCol IsNot Col AndAlso
                   SearchCol.References.Contains(Col) Then

                    SearchCol.References.Remove(Col)
                End If
            Next

            MyBase.RemoveItem(index)
        End If
    End Sub

    ''' <summary>
    ''' The new reference is appended at the end rather than placed where the old one was.
    ''' </summary>
    Public Sub ReplaceReference(OldRef As JobCol, NewRef As JobCol)
        For Each Col As JobCol In Me
            If Col.References.Contains(OldRef) Then
                Col.References.Remove(OldRef)
                Col.References.Add(NewRef)
            End If
        Next
    End Sub

    Protected Overrides Function GetKeyForItem(item As JobCol) As String
        Return item.Key
    End Function

    ''' <summary>
    ''' Columns without a job are skipped. The result is at least 1, even for an empty list.
    ''' </summary>
    Public ReadOnly Property MaxLevel As Integer
        Get
            Dim Max As Integer = 1

            For Each Col As JobCol In Me
                If Col.Job IsNot Nothing AndAlso
                   Col.Job.Level > Max Then

                    Max = Col.Job.Level
                End If
            Next

            Return Max
        End Get
    End Property

End Class
