''' <summary>
''' Passes cmdClose clicks on to listeners as CancelClicked, with the panel as sender.
''' </summary>
Public Class SessionWaitPanel

    Public Event CancelClicked(ByVal sender As Object, ByVal e As EventArgs)

    Private Sub cmdClose_Click(sender As Object, e As EventArgs) Handles cmdClose.Click
        RaiseEvent CancelClicked(Me, EventArgs.Empty)
    End Sub
End Class
