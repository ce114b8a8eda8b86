''' <summary>
''' Writes only the title, with automatic formatting off and data starting at row 10.
''' </summary>
Public Class SchedO
    Inherits Schedule

    Public Sub New()

        MyBase.New("")
        _AutoFormat = False
        FirstDataRow = 10

    End Sub

    Public Overrides Sub Build()

        WriteTitle()
        _Built = True

    End Sub

End Class
