''' <summary>
''' Writes only the title, with no automatic formatting, and marks the schedule built.
''' </summary>
Public Class SchedJ
    Inherits Schedule

    Public Sub New()

        MyBase.New("")
        _AutoFormat = False

    End Sub

    Public Overrides Sub Build()

        WriteTitle()
        _Built = True

    End Sub

End Class
