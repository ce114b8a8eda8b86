' Passes exceptions that the Visual Basic application framework reports as unhandled to
' ExceptionManager.ShowError.
Namespace My

Partial Friend Class MyApplication

    Private Sub MyApplication_UnhandledException(ByVal sender As Object, ByVal e As Microsoft.VisualBasic.ApplicationServices.UnhandledExceptionEventArgs) Handles Me.UnhandledException
        ExceptionManager.ShowError(e.Exception)
    End Sub
End Class

End Namespace
