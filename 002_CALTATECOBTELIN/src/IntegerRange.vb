''' <summary>
''' A named list of row or column indexes, such as a subtotal group. When the indexes run
''' without gaps, callers write =SUM(First:Last); otherwise they add the cells one by one.
''' </summary>
Public Class IntegerRange
    Inherits List(Of Integer)

    Public Property Name As String

    Public Sub New()
    End Sub

    Public Sub New(Name As String)
        Me.Name = Name
    End Sub

    Public ReadOnly Property First As Integer
        Get
            Return Me(0)
        End Get
    End Property

    Public ReadOnly Property Last As Integer
        Get
            Return Me(Count - 1)
        End Get
    End Property

    ''' <summary>An empty list is not contiguous: it has no First or Last to sum between.</summary>
    Public ReadOnly Property IsContiguous As Boolean
        Get
            If Count = 0 Then Return False
            For i As Integer = 1 To Count - 1
                If Me(i) <> Me(i - 1) + 1 Then Return False
            Next
            Return True
        End Get
    End Property

    Public Function Clone() As IntegerRange
        Dim R As New IntegerRange(Name)
        R.AddRange(Me)
        Return R
    End Function
End Class
