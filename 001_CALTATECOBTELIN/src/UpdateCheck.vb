''' <summary>
''' Dialog that drives an Updater through checking, downloading and restarting, showing each status
''' as label text and two buttons. UpdateStatus maps the updater's status to the label and to each
''' button's caption and command string, stored in Tag. HandleButtonClick reads that Tag to cancel,
''' start the download or close the dialog. Status and progress events can arrive off the UI thread
''' and are marshalled with Invoke. The result is OK only when the user confirms the restart, and
''' closing during a check or download cancels it.
''' </summary>
Public Class UpdateCheck

    ''' <summary>
    ''' Because the field is WithEvents, assigning a new Updater here or through UpdateProcessor
    ''' moves the StatusChange and ProgressChange handlers to it.
    ''' </summary>
    Private WithEvents Updater As Updater
    ''' <summary>
    ''' Set this before the form loads to show an updater that is already running instead of
    ''' starting a new check.
    ''' </summary>
    Public Property UpdateProcessor() As Updater
        Get
            Return Me.Updater
        End Get
        Set(ByVal value As Updater)
            Me.Updater = value
        End Set
    End Property


    Private Sub UpdateCheck_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        Button2.Text = "Cancel"
        ' Shows and paints the form before the check starts.
        Me.Show()
        Application.DoEvents()
        If Me.Updater Is Nothing Then
            Me.Updater = New Updater
            Me.Updater.StartCheckForUpdates()
        Else
            ' A supplied updater is not restarted; the form only reflects its current status.
            UpdateStatus()
        End If
    End Sub

    ''' <summary>
    ''' Each case sets both buttons, so no caption or command from an earlier status lingers.
    ''' </summary>
    Private Sub UpdateStatus()
        Select Case Updater.Status
            Case Updater.StatusEnum.None
                lblStatus.Text = "Initializing"
                SetButton1(False)
                SetButton2(True, "Cancel", "CloseDialog")

            Case Updater.StatusEnum.CheckingForUpdates
                lblStatus.Text = "Checking for updates..."
                SetButton1(False)
                SetButton2(True, "Cancel", "CancelUpdate")

            Case Updater.StatusEnum.UpdateNotNeeded
                lblStatus.Text = "OBTELIN is up to date"
                SetButton1(False)
                SetButton2(True, "Close", "CloseDialog")

            Case Updater.StatusEnum.ReadyToDownload
                lblStatus.Text = String.Format("Updates are available for OBTELIN.  The total download size is {0}.  Do you want to download and apply the updates?", FormatStrings.FileSizeToString(Updater.TotalDownloadSize))
                SetButton1(True, "Yes", "DoDownload")
                SetButton2(True, "No", "CloseDialog")

            Case Updater.StatusEnum.Downloading
                lblStatus.Text = "Downloading updates..."
                SetButton1(False)
                SetButton2(True, "Cancel", "CancelUpdate")

            Case Updater.StatusEnum.ReadyToRestart
                lblStatus.Text = "OBTELIN will now restart in order to apply the updates."
                SetButton1(False)
                SetButton2(True, "OK", "ApplyUpdates")

            Case Updater.StatusEnum.Failed
                ' Failed uses the updater's own message when it has one.
                If String.IsNullOrEmpty(Updater.Message) Then
                    lblStatus.Text = "There was an error processing the updates.  Please try again later."
                Else
                    lblStatus.Text = Updater.Message
                End If
                SetButton1(False)
                SetButton2(True, "OK", "CloseDialog")

            Case Updater.StatusEnum.Cancelled
                lblStatus.Text = "Update cancelled"
                SetButton1(False)
                SetButton2(True, "OK", "CloseDialog")

            Case Else
                lblStatus.Text = "There was an error processing the updates.  Please try again later."
                SetButton1(False)
                SetButton2(True, "OK", "CloseDialog")
        End Select
    End Sub

    Private Sub SetButton1(ByVal Visible As Boolean, Optional ByVal Text As String = "", Optional ByVal Command As String = "")
        SetButton(Me.Button1, Visible, Text, Command)
    End Sub

    Private Sub SetButton2(ByVal Visible As Boolean, Optional ByVal Text As String = "", Optional ByVal Command As String = "")
        SetButton(Me.Button2, Visible, Text, Command)
    End Sub

    ''' <summary>
    ''' Visible and Text are assigned only when they differ. Tag is always replaced, and a hidden
    ''' button gets an empty command that HandleButtonClick ignores.
    ''' </summary>
    Private Sub SetButton(ByVal Button As Button, ByVal Visible As Boolean, Optional ByVal Text As String = "", Optional ByVal Command As String = "")
        If Button.Visible <> Visible Then Button.Visible = Visible
        If Button.Text <> Text Then Button.Text = Text
        Button.Tag = Command
    End Sub

    Private Sub Updater_PercentChange(ByVal sender As Object, ByVal e As System.EventArgs) Handles Updater.ProgressChange
        ' Invoke on a disposed form or on one without a handle would throw, so such events are
        ' dropped.
        If Me.IsDisposed OrElse Not Me.IsHandleCreated Then Return
        If Me.InvokeRequired Then
            Me.Invoke(New BasicDelegate(AddressOf UpdateProgress))
        Else
            UpdateProgress()
        End If
    End Sub

    Private Sub UpdateProgress()
        ' Progress must lie within the bar's Minimum and Maximum, or assigning Value throws; zero
        ' hides the bar and any other value shows it.
        Me.pb.Value = Me.Updater.Progress
        If pb.Value = 0 Then
            If pb.Visible Then
                pb.Visible = False
            End If
        Else
            If Not pb.Visible Then
                pb.Visible = True
            End If
        End If

    End Sub

    Private Sub HandleButtonClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button1.Click, Button2.Click
        Dim b As Button = CType(sender, Button)
        If Not b.Tag Is Nothing Then
            Select Case b.Tag.ToString
                Case "CloseDialog"
                    'close without updating
                    Me.DialogResult = Windows.Forms.DialogResult.Cancel
                    Me.Close()

                Case "CancelUpdate"
                    ' Cancel does not close the dialog; the later status change to Cancelled then
                    ' offers OK.
                    Me.Updater.Cancel()

                Case "DoDownload"
                    Me.Updater.StartDownloadUpdates()

                Case "ApplyUpdates"
                    ' Only this command returns OK.
                    Me.DialogResult = Windows.Forms.DialogResult.OK
                    Me.Close()

            End Select
        End If
    End Sub

    Private Delegate Sub BasicDelegate()
    Private Sub Updater_StatusChange(ByVal sender As Object, ByVal e As System.EventArgs) Handles Updater.StatusChange
        ' Invoke blocks until UpdateStatus has run on the UI thread.
        If Me.IsDisposed OrElse Not Me.IsHandleCreated Then Return
        If Me.InvokeRequired Then
            Me.Invoke(New BasicDelegate(AddressOf UpdateStatus))
        Else
            UpdateStatus()
        End If
    End Sub

    Private Sub UpdateCheck_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        If Me.Updater Is Nothing Then Return
        Select Case Me.Updater.Status
            ' Only a running check or download is cancelled; closing in any other state leaves the
            ' updater as it is.
            Case Updater.StatusEnum.CheckingForUpdates, Updater.StatusEnum.Downloading
                Me.Updater.Cancel()
        End Select
    End Sub
End Class
