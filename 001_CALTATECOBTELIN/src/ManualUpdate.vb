' Runs an update check dialog. If the user confirms, it starts the updater and an optional monitor
' process, then shuts the main form down. If the updater throws while starting, any running
' monitor is killed, the error is shown, and the application stays open.
Imports System.Windows.Forms

Imports CALTATEC.OBTELIN.Core

<Command("ManualUpdate")> Public Class ManualUpdate
    Inherits BaseCommand

    ''' <summary>
    ''' When set, this replaces the dialog's own update processor.
    ''' </summary>
    Public Property Updater As Updater

    Public Property Debug As String
        Get
            Return Parameters("Debug")
        End Get
        Set(value As String)
            Parameters("Debug") = value
        End Set
    End Property

    Public Overrides Sub OnExecute()
        Dim monitorStart As ProcessStartInfo = Nothing
        Dim updaterStart As ProcessStartInfo = Nothing
        Dim monitorProcess As Process = Nothing

        Dim dlg As UpdateCheck = New UpdateCheck()
        If Updater IsNot Nothing Then
            dlg.UpdateProcessor = Updater
        End If
        If dlg.ShowDialog(Services.Main) = System.Windows.Forms.DialogResult.OK Then
            monitorStart = dlg.UpdateProcessor.GetMonitorCommand()
            updaterStart = dlg.UpdateProcessor.GetUpdaterCommand()
        End If
        dlg.Dispose()

        If updaterStart IsNot Nothing Then
            If monitorStart IsNot Nothing Then
                ' Only the presence of a Debug key matters, not its value. It appends -DEBUG to
                ' both command lines.
                If Parameters.ContainsKey("Debug") Then
                    monitorStart.Arguments &= " -DEBUG"
                    updaterStart.Arguments &= " -DEBUG"
                End If
                monitorProcess = Process.Start(monitorStart)
            End If

            Try
                ' A Nothing return means no new process was started, so the application is left
                ' running.
                If Process.Start(updaterStart) Is Nothing Then
                    Return
                End If
            Catch ex As Exception
                If monitorProcess IsNot Nothing AndAlso Not monitorProcess.HasExited Then
                    monitorProcess.Kill()
                End If
                MessageBox.Show(Services.Main, ex.Message)
                Return
            End Try

            ' Shutdown is reached only after the updater process has started.
            MainForm.Shutdown()
        End If
    End Sub

End Class
