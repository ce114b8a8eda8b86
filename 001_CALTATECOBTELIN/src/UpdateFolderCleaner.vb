' Deletes leftover ICATUPDATE* folders from the temp directory on a background thread after a
' delay, 10 seconds by default. Start runs Execute through the delegate's BeginInvoke, and
' OnExecuteFinished calls EndInvoke on the same delegate, which is passed as the async state.
' Cleanup is skipped while Updater reports busy, and a folder that fails to delete is left in
' place.
Imports System.IO

Public Class UpdateFolderCleaner
    Private Delegate Sub ExecuteDelegate(ByVal Delay As Integer)
    Public Sub Start(Optional ByVal Delay As Integer = 10000)
        Dim d As New ExecuteDelegate(AddressOf Execute)
        Dim cb As AsyncCallback = AddressOf OnExecuteFinished
        d.BeginInvoke(Delay, cb, d)
    End Sub
    Private Sub OnExecuteFinished(ByVal ar As IAsyncResult)
        CType(ar.AsyncState, ExecuteDelegate).EndInvoke(ar)
    End Sub
    Public Sub Execute(ByVal Delay As Integer)
        Threading.Thread.Sleep(Delay)
        If Not Updater.Busy Then
            Dim ti As New DirectoryInfo(My.Computer.FileSystem.SpecialDirectories.Temp)
            If ti.Exists Then
                For Each u As DirectoryInfo In ti.GetDirectories("ICATUPDATE*")
                    Try
                        u.Delete(True)
                    Catch ex As Exception
                        ' errors do nothing
                    End Try
                Next
            End If
        End If
    End Sub
End Class
