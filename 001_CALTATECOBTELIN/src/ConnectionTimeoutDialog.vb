''' <summary>
''' Closes with Retry for Try Again, OK to run the system check and Abort for Exit OBTELIN; the caller
''' acts on DialogResult.
''' </summary>
Public Class ConnectionTimeoutDialog
    Private Sub ConnectionTimeoutDialog_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        ' cancel the checking process
        Services.QBConnection.CancelOpen()
    End Sub
    Private Sub cmdExitOBTELIN_Click(sender As System.Object, e As System.EventArgs) Handles cmdExitOBTELIN.Click
        DialogResult = System.Windows.Forms.DialogResult.Abort
        Close()
    End Sub
    Private Sub cmdSystemCheck_Click(sender As System.Object, e As System.EventArgs) Handles cmdSystemCheck.Click
        DialogResult = System.Windows.Forms.DialogResult.OK
        Close()
    End Sub
    Private Sub cmdTryAgain_Click(sender As System.Object, e As System.EventArgs) Handles cmdTryAgain.Click
        DialogResult = System.Windows.Forms.DialogResult.Retry
        Close()
    End Sub
End Class
