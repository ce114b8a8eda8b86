''' <summary>
''' Copies the saved application settings into the form's controls when it loads, and writes them
''' back only when OK is clicked; Cancel just closes the form, so edits are dropped. The auto-login
''' checkbox decides whether the company path box and its browse button can be edited, both at load
''' and each time it is toggled. Saving also pushes the currency format and a changed request
''' timeout into shared runtime objects. The request timeout is shown in seconds but stored in
''' milliseconds.
''' </summary>
Public Class PreferencesDialog

    Private Sub PreferencesDialog_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        Call LoadSettings()
    End Sub

    Private Sub LoadSettings()
        Me.txtQBCompany.Text = My.Settings.QBCompany
        If My.Settings.AutoLogin Then
            Me.chkAutoLogin.Checked = True
            Me.txtQBCompany.Enabled = True
            Me.cmdBrowseCompany.Enabled = True
        Else
            Me.chkAutoLogin.Checked = False
            Me.txtQBCompany.Enabled = False
            Me.cmdBrowseCompany.Enabled = False
        End If
        Me.chkZeroValues.Checked = My.Settings.ZeroValues
        Me.chkDollarSign.Checked = My.Settings.DollarSign
        Me.chkHideEmptyColumns.Checked = My.Settings.HideEmptyColumns
        Me.chkReportTime.Checked = My.Settings.ShowReportTime

        ' FindString matches by prefix and returns -1 when nothing matches. The code then falls
        ' back to the form's own font, and after that to the first list entry.
        Dim index As Integer = Me.cmbFont.FindString(My.Settings.FontName)
        If index >= 0 Then
            Me.cmbFont.SelectedIndex = index
        Else
            index = Me.cmbFont.FindString(Me.Font.Name)
            If index >= 0 Then
                Me.cmbFont.SelectedIndex = index
            Else
                Me.cmbFont.SelectedIndex = 0
            End If
        End If

        ' Clamps the stored size into the spinner's range, since a Value outside Minimum to
        ' Maximum throws. For example, a stored 72 with a Maximum of 20 shows as 20.
        Me.udFontSize.Value = Math.Min(Math.Max(Me.udFontSize.Minimum, CDec(My.Settings.FontSize)), Me.udFontSize.Maximum)

        Me.txtConnectionTimeout.Text = CStr(My.Settings.ConnectionTimeout)
        ' Integer division turns milliseconds into whole seconds, so a stored 45500 shows as 45.
        Me.txtRequestTimeout.Text = CStr(My.Settings.MaxRequestTime \ 1000)

        If My.Settings.AutoUpdateCheck Then
            Me.optUpdateManual.Checked = False
            Me.optUpdateAutoInstall.Checked = True
        Else
            Me.optUpdateManual.Checked = True
            Me.optUpdateAutoInstall.Checked = False
        End If

    End Sub

    Private Sub SaveSettings()
        My.Settings.AutoLogin = Me.chkAutoLogin.Checked
        My.Settings.QBCompany = Me.txtQBCompany.Text
        My.Settings.ZeroValues = Me.chkZeroValues.Checked
        My.Settings.DollarSign = Me.chkDollarSign.Checked
        My.Settings.HideEmptyColumns = Me.chkHideEmptyColumns.Checked
        My.Settings.ShowReportTime = Me.chkReportTime.Checked

        ' Sets the shared currency format at once, so later formatting follows the new choice.
        If Me.chkDollarSign.Checked Then
            FormatStrings.Currency = FormatStrings.DollarCurrency
        Else
            FormatStrings.Currency = FormatStrings.NumericCurrency
        End If

        ' With no selected font, the previously saved font name is kept.
        If Me.cmbFont.SelectedItem IsNot Nothing Then
            My.Settings.FontName = CStr(Me.cmbFont.SelectedItem.DataValue)
        End If

        My.Settings.FontSize = Convert.ToInt32(Me.udFontSize.Value)

        Dim tempInt As Integer

        If Me.optUpdateManual.Checked Then
            My.Settings.AutoUpdateCheck = False
        Else
            My.Settings.AutoUpdateCheck = True
        End If

        ' Empty, non-numeric or overflowing text falls back to 20.
        Try
            My.Settings.ConnectionTimeout = Integer.Parse(Me.txtConnectionTimeout.Text)
        Catch ex As Exception
            My.Settings.ConnectionTimeout = 20
        End Try

        tempInt = 30000  'default max time
        Try
            ' Converts seconds to milliseconds, so "45" becomes 45000. Input above about 2147483
            ' overflows when multiplied and falls back to 30000.
            tempInt = Integer.Parse(Me.txtRequestTimeout.Text) * 1000
        Catch ex As Exception
            tempInt = 30000  'default max time
        End Try
        ' The live connection is updated only when the value actually changed.
        If tempInt <> My.Settings.MaxRequestTime Then
            My.Settings.MaxRequestTime = tempInt
            Services.QBConnection.MaxRequestTime = tempInt
        End If

        ' Without Save, the changes last only for the current session.
        My.Settings.Save()
    End Sub

    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        Call SaveSettings()
        Me.Close()
    End Sub

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        Me.Close()
    End Sub

    Private Sub cmdBrowseCompany_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdBrowseCompany.Click
        Dim dlgOpenFile As OpenFileDialog
        dlgOpenFile = New OpenFileDialog
        dlgOpenFile.Title = "QuickBooks Company"
        dlgOpenFile.Filter = "QuickBooks Files (*.qbw)|*.qbw|All Files (*.*)|*.*"
        ' Opens the dialog at the current company's file.
        dlgOpenFile.FileName = Services.Model.Company.Filename
        If dlgOpenFile.ShowDialog() = DialogResult.OK Then
            Me.txtQBCompany.Text = dlgOpenFile.FileName
        End If
        dlgOpenFile.Dispose()
        dlgOpenFile = Nothing
    End Sub

    Private Sub chkAutoLogin_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkAutoLogin.CheckedChanged
        If Me.chkAutoLogin.Checked Then
            Me.txtQBCompany.Enabled = True
            Me.cmdBrowseCompany.Enabled = True
        Else
            Me.txtQBCompany.Enabled = False
            Me.cmdBrowseCompany.Enabled = False
        End If
    End Sub

    Private Sub txtConnectionTimeout_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txtConnectionTimeout.Validating
        ' IsNumeric accepts text such as "2.5", which Integer.Parse later rejects, so the fallback
        ' in SaveSettings is still needed.
        If Not IsNumeric(Me.txtConnectionTimeout.Text) Then
            Me.txtConnectionTimeout.Text = "20"
        End If
    End Sub

    Private Sub txtRequestTimeout_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txtRequestTimeout.Validating
        If Not IsNumeric(Me.txtRequestTimeout.Text) Then
            ' The 30 seconds here matches the 30000 ms default used in SaveSettings.
            Me.txtRequestTimeout.Text = "30"
        End If
    End Sub

End Class
