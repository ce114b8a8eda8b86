' Lets a user type commands and run them through CommandProcessor by button or Enter key, keeping
' a most-recent-first history list whose entries can be copied back for editing.
Option Compare Binary
Option Explicit On
Option Strict On

Public Class CommandDebugger

#Region "Event Procedures"
    Private Sub cmdGo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdGo.Click
        ExecCommand()
    End Sub

    Private Sub txtCommand_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtCommand.KeyUp
        If e.KeyCode = System.Windows.Forms.Keys.Enter Then ExecCommand()
    End Sub

    Private Sub ExecCommand()
        Dim strCommand As String = Me.txtCommand.Text
        ' Empty input is ignored, so it is neither recorded nor executed.
        If String.IsNullOrEmpty(strCommand) Then Exit Sub

        ' New commands go to the top and repeats are neither re-added nor moved, so running "a",
        ' "b", "a" leaves the list as b, a.
        If Me.lstCommands.Items.Contains(strCommand) = False Then
            Me.lstCommands.Items.Insert(0, strCommand)
        End If

        CommandProcessor.Execute(strCommand)
    End Sub

    Private Sub lstCommands_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lstCommands.DoubleClick
        If Me.lstCommands.SelectedIndex < 0 Then Exit Sub

        ' Double-clicking only copies the entry into the text box and does not run it.
        Me.txtCommand.Text = CStr(Me.lstCommands.Items(Me.lstCommands.SelectedIndex))
    End Sub
#End Region
End Class
