' Adapts CaseInsensitiveComparer to IComparer(Of String), so strings sort ignoring case under the
' current culture's casing rules.
Imports System.Collections

Public Class CaseInsensitiveStringComparer
    Implements IComparer(Of String)

    Private InnerComparer As CaseInsensitiveComparer

    Public Sub New()
        InnerComparer = New CaseInsensitiveComparer()
    End Sub

    Public Function Compare(x As String, y As String) As Integer Implements System.Collections.Generic.IComparer(Of String).Compare
        Return InnerComparer.Compare(x, y)
    End Function
End Class
