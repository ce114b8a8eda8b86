''' <summary>
''' Schedule O Revenues from Federally Funded Grants
''' </summary>
Public Class SupplO
    Inherits Schedule
    Public Sub New()
        MyBase.New("")
    End Sub

    Public Overrides ReadOnly Property ShowGridlines() As Boolean
        Get
            Return False
        End Get
    End Property

    ''' <summary>
    ''' Only the built flag is set here, so this schedule writes no title, header or data.
    ''' </summary>
    Public Overrides Sub Build()
        _Built = True
    End Sub
End Class
