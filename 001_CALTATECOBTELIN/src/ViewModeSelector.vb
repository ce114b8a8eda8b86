''' <summary>
''' Uses two pictures as toggles between Report and Worksheet view. The chosen picture is coloured
''' orange and the other made transparent. ViewModeChanged is raised only when the mode really
''' changes.
''' </summary>
Public Class ViewModeSelector

    Public Event ViewModeChanged(ByVal sender As Object, ByVal e As EventArgs)

    Public Property ViewMode() As ViewModeEnum
        Get
            Return _ViewMode
        End Get
        Set(ByVal value As ViewModeEnum)
            ' Setting the current value again does nothing, so clicking the already chosen picture
            ' raises no event.
            If value <> _ViewMode Then
                _ViewMode = value
                If _ViewMode = ViewModeEnum.Report Then
                    picReport.BackColor = Color.Orange
                    picWorksheet.BackColor = Color.Transparent
                Else
                    picReport.BackColor = Color.Transparent
                    picWorksheet.BackColor = Color.Orange
                End If
                RaiseEvent ViewModeChanged(Me, EventArgs.Empty)
            End If
        End Set
    End Property
    ''' <summary>
    ''' There is no initializer, so this starts at the enum's zero value, and a first assignment of
    ''' that value changes no colours.
    ''' </summary>
    Private _ViewMode As ViewModeEnum

    ''' <summary>
    ''' This changes only the stored mode: the pictures keep their colours, no event is raised, and
    ''' later ViewMode assignments compare against this value.
    ''' </summary>
    Public Sub UpdateMode(ByVal Mode As ViewModeEnum)
        _ViewMode = Mode
    End Sub

    Private Sub picReport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles picReport.Click
        Me.ViewMode = ViewModeEnum.Report
    End Sub

    Private Sub picWorksheet_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles picWorksheet.Click
        Me.ViewMode = ViewModeEnum.Worksheet
    End Sub
End Class
