''' <summary>
''' A wizard dialog that either backs up the current rate model to an XML file or restores it from
''' one, then reloads the model and the UI. Each Show method picks a tab and sets up the three
''' buttons, storing in each button's Tag the name of the public method to run on click. ButtonClick
''' finds that name by reflection and invokes it. The flow is Start, then Location, then DoBackup or
''' DoRestore, ending on Finish or on Error, whose Back button returns to Location. The optBackup
''' choice decides which action Next runs and which file dialog Browse opens.
''' </summary>
Public Class BackupRestoreDialog

    Private Sub BackupRestoreDialog_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        ShowStart()
    End Sub

    Private Sub ButtonClick(sender As Object, e As System.EventArgs) Handles Button2.Click, Button1.Click, Button3.Click
        ' The Tag holds a method name set by SetButton1 to SetButton3; a button whose Tag was left
        ' empty does nothing when clicked.
        DoAction(CStr(CType(sender, Button).Tag))
    End Sub

    Private Sub DoAction(Name As String)
        ' GetMethod with just a name only finds public methods, so every action named in a Tag
        ' must be Public. A name with no match gives Nothing, and the click is ignored.
        Dim mi As Reflection.MethodInfo = Me.GetType.GetMethod(Name)
        If mi IsNot Nothing Then
            ' No arguments are passed, so each action method must take no parameters.
            mi.Invoke(Me, Nothing)
        End If
    End Sub

    Public Sub ShowStart()
        SetButton1(False, True, "", "")
        ' On the first page Back is hidden and Next leads to the Location page.
        SetButton2(True, True, "", "ShowLocation")
        SetButton3(True, True, "", "DoCancel")

        Me.tbc.SelectedTab = Me.tbc.Tabs("Start")
    End Sub

    Public Sub ShowLocation()
        SetButton1(True, True, "", "ShowStart")
        ' The option is read when this page is shown, so Next runs the action matching the choice
        ' made on the Start page.
        If optBackup.Checked = True Then
            SetButton2(True, True, "", "DoBackup")
        Else
            SetButton2(True, True, "", "DoRestore")
        End If
        SetButton3(True, True, "", "DoCancel")

        Me.tbc.SelectedTab = Me.tbc.Tabs("Location")
    End Sub

    Public Sub ShowFinished()
        If optBackup.Checked = True Then
            msgFinished.Text = "You rate model has been successfully backed up"
        Else
            msgFinished.Text = "You rate model has been successfully restored"
        End If
        SetButton1(False, True, "", "")
        SetButton2(False, True, "", "")
        ' On the Finish page only the Close button is left visible.
        SetButton3(True, True, "Close", "DoCancel")

        Me.tbc.SelectedTab = Me.tbc.Tabs("Finish")
    End Sub

    Public Sub ShowError()
        SetButton1(False, True, "", "")
        ' Button2 becomes Back here, so the user can pick another file and retry.
        SetButton2(True, True, "< Back", "ShowLocation")
        SetButton3(True, True, "Close", "DoCancel")

        Me.tbc.SelectedTab = Me.tbc.Tabs("Error")
    End Sub

    Public Sub DoBackup()
        Dim Filename As String = Me.txtLocation.Text
        ' An empty path keeps the user on the Location page instead of going to the Error page.
        If String.IsNullOrEmpty(Filename) = True Then
            MessageBox.Show("Please select a backup location")
            ShowLocation()
            Return
        End If

        Try
            ' The writer gets the live model and the chosen path; any exception from Write is
            ' shown on the Error page.
            Dim W As New ModelWriter With {
                .Model = Services.Model,
                .Filename = Filename
            }
            W.Write()

            ShowFinished()

        Catch ex As Exception
            ' The message goes in as an argument, not as the format string, so braces inside
            ' ex.Message cannot break String.Format.
            SetError("{0}", ex.Message)
        End Try

    End Sub

    Public Sub DoRestore()
        Dim Filename As String = Me.txtLocation.Text
        If String.IsNullOrEmpty(Filename) = True Then
            MessageBox.Show("Please select a backup location")
            ShowLocation()
            Return
        End If

        Dim doc As Xml.XmlDocument
        Try
            doc = New Xml.XmlDocument
            ' With no resolver, external DTDs and entities are not fetched while the file loads.
            doc.XmlResolver = Nothing
            doc.Load(Filename)
            ' Only the root element's local name is checked, ignoring its namespace; the rest of
            ' the file is not validated here.
            If doc.DocumentElement.LocalName <> "CostModel" Then
                SetError("The selected file is not a valid rate model file.  Please choose a different file.")
                Return
            End If

        Catch ex As Exception
            SetError("Error restoring rate model. This does not appear to be a valid rate model file. {0}", ex.Message)
            Return
        End Try

        ' The backup is first copied to a temporary file, so the current model file is only
        ' deleted once the backup has been read. If the final copy then fails, no model file
        ' is left, which is why the error asks the user to copy the backup by hand.
        Dim ModelFile As String = Services.Model.ModelFile
        Dim TempFile As String

        Try
            ' GetTempFileName creates an empty file, which is why the copy below passes True to
            ' overwrite it.
            TempFile = System.IO.Path.GetTempFileName()
            System.IO.File.Copy(Filename, TempFile, True)
        Catch ex As Exception
            SetError("Unable to restore your rate model.  Error: {0}", ex.Message)
            Return
        End Try

        Try
            If System.IO.File.Exists(ModelFile) Then
                System.IO.File.Delete(ModelFile)
            End If
        Catch ex As Exception
            SetError("Unable to delete the current rate model.  Please manually copy your backup file to {0}", ModelFile)
            Return
        End Try

        Try
            System.IO.File.Copy(TempFile, ModelFile, True)
        Catch ex As Exception
            SetError("Unable to restore your rate model.  Please close OBTELIN and manually copy your backup file to {0}.  Error: {1}", ModelFile, ex.Message)
            Return
        End Try

        Try
            ' A leftover temp file is ignored, since the model file has already been replaced.
            System.IO.File.Delete(TempFile)
        Catch ex As Exception

        End Try

        Try
            ' Failures here are swallowed, so the model reload below is still attempted.
            Services.Data.ClearAll()
        Catch ex As Exception

        End Try

        Try
            Services.Model.Load()
        Catch ex As Exception
            ' The text shown uses only {1}, the exception message.
            SetError("Unable to reload your rate model. Please restart OBTELIN.  Error: {1}", ModelFile, ex.Message)
            Return
        End Try

        Try
            ' The restore counts as finished even if the UI reload command fails.
            CommandProcessor.Execute("app:ReloadUI")
        Catch ex As Exception

        End Try

        ShowFinished()

    End Sub

    Public Sub DoCancel()
        ' Cancel is also the result after Close on the Finish page.
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub SetError(Message As String, ByVal ParamArray Parms() As Object)
        Me.msgError.Text = String.Format(Message, Parms)
        ShowError()
    End Sub

    Private Sub SetButton1(Optional ByVal Visible As Boolean = True, Optional ByVal Enabled As Boolean = True, Optional ByVal Caption As String = "", Optional ByVal Action As String = "")
        ' An empty caption falls back to the standard wording, which is why callers pass "".
        If Caption = "" Then Caption = "< Back"

        Me.Button1.Visible = Visible
        Me.Button1.Enabled = Enabled
        Me.Button1.Text = Caption
        Me.Button1.Tag = Action
    End Sub

    Private Sub SetButton2(Optional ByVal Visible As Boolean = True, Optional ByVal Enabled As Boolean = True, Optional ByVal Caption As String = "", Optional ByVal Action As String = "")
        If Caption = "" Then Caption = "Next >"

        Me.Button2.Visible = Visible
        Me.Button2.Enabled = Enabled
        Me.Button2.Text = Caption
        Me.Button2.Tag = Action
    End Sub

    Private Sub SetButton3(Optional ByVal Visible As Boolean = True, Optional ByVal Enabled As Boolean = True, Optional ByVal Caption As String = "", Optional ByVal Action As String = "")
        If Caption = "" Then Caption = "Cancel"

        Me.Button3.Visible = Visible
        Me.Button3.Enabled = Enabled
        Me.Button3.Text = Caption
        Me.Button3.Tag = Action
    End Sub

    Private Sub cmdBrowse_Click(sender As System.Object, e As System.EventArgs) Handles cmdBrowse.Click
        If optBackup.Checked = True Then
            Dim Browse As New SaveFileDialog
            Browse.Title = "Backup Location"
            ' The suggested name is the company name plus today's date as year-month-day, so
            ' backups made on different days do not clash.
            Browse.FileName = String.Format("{0}_CostModelBackup_{1:yyyy-MM-dd}.xml", Services.Model.Company.Name, Date.Now)
            Browse.DefaultExt = ".xml"
            Browse.InitialDirectory = My.Computer.FileSystem.SpecialDirectories.MyDocuments
            Browse.Filter = "XML Files (*.xml)|*.xml|All Files (*.*)|*.*"
            If Browse.ShowDialog = Windows.Forms.DialogResult.OK Then
                txtLocation.Text = Browse.FileName
            End If

        Else
            ' For a restore an open dialog is used, so the user picks an existing backup file.
            Dim Browse As New OpenFileDialog
            Browse.Title = "Backup Location"
            Browse.DefaultExt = ".xml"
            Browse.Filter = "XML Files (*.xml)|*.xml|All Files (*.*)|*.*"
            Browse.InitialDirectory = My.Computer.FileSystem.SpecialDirectories.MyDocuments
            If Browse.ShowDialog = Windows.Forms.DialogResult.OK Then
                txtLocation.Text = Browse.FileName
            End If

        End If

    End Sub
End Class
