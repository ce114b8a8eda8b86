Imports System.IO
Imports System.Reflection

''' <summary>
''' The licence check's rules (B1-B6): LicenseManager's status for the licence data stored in the
''' company, the activation wizard's start page for each status, the activation refusals, and
''' clearing the stored data. Licence data is stored only in the test's own company copy, which
''' is deleted afterwards.
''' </summary>
Public Class LicenceTests
    Implements IDisposable

    ''' <summary>
    ''' Stops the program and deletes the test's company copy together with its folder; clearing
    ''' CompanyFile keeps a later Dispose from deleting it again.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        AppHost.Stop()
        If AppHost.CompanyFile IsNot Nothing Then Directory.Delete(Path.GetDirectoryName(AppHost.CompanyFile), True)
        AppHost.CompanyFile = Nothing
    End Sub

    ''' <summary>
    ''' Stores licence data in the company copy as the wizard stores an activation: LoadDocument,
    ''' then SaveToQB (replacing what Load found).
    ''' </summary>
    Private Shared Sub Store(DaysAgo As Integer, MaxDays As Integer, Optional IsTrial As Boolean = False, Optional Company As String = Nothing, Optional SystemKey As String = Nothing)
        Dim Doc As New XmlDocument
        Dim E As XmlElement = Doc.AppendChild(Doc.CreateElement("License"))
        E.SetAttribute("id", "test")
        E.SetAttribute("FeatureLevel", "10")
        E.SetAttribute("ProductName", "OBTELIN")
        E.SetAttribute("Version", "2")
        ' Issued is set DaysAgo days before today, in yyyy-MM-dd form; the company defaults to the
        ' current company and the system key to this computer's key.
        E.SetAttribute("Issued", Today.AddDays(-DaysAgo).ToString("yyyy-MM-dd"))
        E.SetAttribute("MaxDays", MaxDays)
        E.SetAttribute("IsTrial", IsTrial.ToString)
        E.SetAttribute("CompanyName", If(Company, Services.Model.Company.Name))
        E.SetAttribute("SystemKey", If(SystemKey, SystemKeyGenerator.CreateKey))
        Dim lm As New LicenseManager
        lm.Load()
        lm.SaveOldLicense()
        lm.LoadDocument(Doc)
        ' The manager's last error becomes the failure message if the save fails.
        Assert.True(lm.SaveToQB, lm.LastErrorMessage)
    End Sub

    Friend Shared Function Res(Key As String) As String
        ' The program's resource strings are read through reflection; the binding flags cover both
        ' public and non-public access.
        Dim T As Type = GetType(MainForm).Assembly.GetType("CALTATEC.OBTELIN.My.Resources.Resources")
        Dim RM As Resources.ResourceManager = T.GetProperty("ResourceManager", BindingFlags.NonPublic Or BindingFlags.Public Or BindingFlags.Static).GetValue(Nothing)
        Return RM.GetString(Key)
    End Function

    Friend Shared Function Find(F As Form, Name As String) As Control
        Return F.Controls.Find(Name, True)(0)
    End Function

    ''' <summary>
    ''' Opens the wizard as DoActivation does; Steps works the open wizard, then it is cancelled.
    ''' </summary>
    Private Shared Sub InWizard(Steps As Action(Of ActivationWizard))
        ' Button3 closes the wizard once Steps is done, and exactly one wizard must have opened.
        Dim n As Integer = AppHost.WithDialog(Of ActivationWizard)(
            Sub(w)
                Steps(w)
                CType(Find(w, "Button3"), Button).PerformClick()
            End Sub, Sub() AppHost.Run("DoActivation"))
        Assert.Equal(1, n)
    End Sub

    Private Shared Function StartText() As String
        Dim Text As String = Nothing
        InWizard(Sub(w) Text = Find(w, "lblStart").Text)
        Return Text
    End Function

    <Fact>
    Public Sub StoredLicenceDataGivesItsStatusAndTheWizardItsStartPage()
        AppHost.Start()
        Dim Company As String = Services.Model.Company.Name
        Dim lm As New LicenseManager

        ' With no licence data stored, the status is TrialNotAllowed.
        Assert.Equal(LicenseManager.StatusEnum.TrialNotAllowed, lm.Load)
        Assert.Equal(Res("ActivationTrialNotAllowed"), StartText)

        ' Expired: a trial, a licence issued within 90 days, an older one.
        Store(40, 30, IsTrial:=True)
        Assert.Equal(LicenseManager.StatusEnum.TrialExpired, lm.Load)
        Assert.Equal(Res("ActivationTrialExpired"), StartText)
        Store(40, 30)
        Assert.Equal(LicenseManager.StatusEnum.TrialExpired, lm.Load)
        Assert.Equal(Res("ActivationLicenseExpired"), StartText)
        ' Issued 400 days ago with 365 days allowed, it expired 35 days ago, but it was issued
        ' more than 90 days ago, so the wizard starts on the new-activation page.
        Store(400, 365)
        Assert.Equal(Res("ActivationNew"), StartText)

        Store(10, 365, Company:="Another Company Inc")
        Assert.Equal(LicenseManager.StatusEnum.WrongCompany, lm.Load)
        ' The message names the stored company first and the open company second.
        Assert.Equal(String.Format(Res("ActivationWrongCompany"), "Another Company Inc", Company), StartText)

        ' A licence activated on another computer (another system key) is not this one's.
        Store(10, 365, SystemKey:="ZZZ-ZZZZ")
        Assert.Equal(LicenseManager.StatusEnum.TrialNotAllowed, lm.Load)
        Assert.Equal(Res("ActivationTrialNotAllowed"), StartText)
        Assert.Equal("The OBTELIN activation in this company file is for another product or computer.", lm.LastErrorMessage)
    End Sub

    <Fact>
    Public Sub OnlineActivationShowsTheServicesRefusalAndShortKeysKeepNextDisabled()
        Dim Site As String = Path.GetFullPath(Path.Combine(Path.GetDirectoryName(GetType(LicenceTests).Assembly.Location), "../../../../stubs/WebSites/bin/Debug/net48/CALTATEC.WebSites.exe"))
        ' The sites program is started with the temporary folder as its argument, and its output
        ' is redirected so that it can be read.
        Dim Sites As Process = Process.Start(New ProcessStartInfo("mono", """" & Site & """ " & Path.GetTempPath) With {.UseShellExecute = False, .RedirectStandardOutput = True})
        Try
            ' Blocks until the program writes its first line, which the test takes as the sign
            ' that it is ready.
            Sites.StandardOutput.ReadLine()
            AppHost.Start()
            Dim Title As String = Nothing, Status As String = Nothing
            InWizard(Sub(w)
                         Dim Key As ActivationKeyTextBox = Find(w, "txtActivationKey")
                         Dim NextButton As Button = Find(w, "Button2")
                         ' An empty key, a short key and a key one character short all leave Next
                         ' disabled.
                         For Each K As String In {"", "ABCDE-12345", "ABCDE12345FGHIJ6789"}
                             Key.Text = K
                             Assert.False(NextButton.Enabled, K)
                         Next
                         Key.Text = "abcde12345fghij67890"
                         ' Twenty characters are upper-cased and grouped by the box into four
                         ' blocks of five.
                         Assert.Equal("ABCDE-12345-FGHIJ-67890", Key.Text)
                         NextButton.PerformClick()
                         NextButton.PerformClick()
                         ' The wait's result is not asserted; the title check that follows reports
                         ' a timeout.
                         AppHost.WaitFor(Function() Find(w, "lblTitle").Text = "Activation Failed")
                         Title = Find(w, "lblTitle").Text
                         Status = Find(w, "lblStatus").Text
                     End Sub)
            Assert.Equal("Activation Failed", Title)
            Assert.Equal("Activation is not available: this activation service is a local stand-in and issues no licences.", Status)
            ' A failed activation leaves no licence data stored.
            Assert.Equal(LicenseManager.StatusEnum.TrialNotAllowed, New LicenseManager().Load)
        Finally
            If Not Sites.HasExited Then Sites.Kill()
            ' The wait for exit is capped at five seconds, so a stuck process cannot hang the
            ' test.
            Sites.WaitForExit(5000)
        End Try
    End Sub

    <Fact>
    Public Sub ManualActivationShowsWhatLoadFileRejects()
        AppHost.Start()
        Dim Dir As String = Path.GetDirectoryName(AppHost.CompanyFile)
        Dim Refused As String = Path.Combine(Dir, "refused.xml")
        ' There are three replies: a refusal carrying a message, text that is not XML, and XML
        ' that holds no licence.
        File.WriteAllText(Refused, "<Error Message=""Key not recognised"" />")
        Dim Broken As String = Path.Combine(Dir, "broken.xml")
        File.WriteAllText(Broken, "not xml")
        Dim Empty As String = Path.Combine(Dir, "empty.xml")
        File.WriteAllText(Empty, "<Reply Status=""OK"" />")

        Dim Shown As New List(Of String)
        For Each F As String In {Refused, Broken, Empty}
            InWizard(Sub(w)
                         ' A full twenty-character key lets Next move past the key page.
                         CType(Find(w, "txtActivationKey"), TextBox).Text = "ABCDE12345FGHIJ67890"
                         CType(Find(w, "Button2"), Button).PerformClick()
                         ' Choosing manual activation leads to a page that shows the open
                         ' company's name.
                         CType(Find(w, "optManual"), RadioButton).Checked = True
                         CType(Find(w, "Button2"), Button).PerformClick()
                         Assert.Equal(Services.Model.Company.Name, Find(w, "lblManualCompanyName").Text)
                         ' The licence file path is entered, and the next click loads it.
                         Find(w, "txtLicenseFile").Text = F
                         CType(Find(w, "Button2"), Button).PerformClick()
                         Assert.Equal("Activation Failed", Find(w, "lblTitle").Text)
                         Shown.Add(Find(w, "lblStatus").Text)
                     End Sub)
        Next
        Assert.Equal("Key not recognised", Shown(0))
        ' Only the prefix is checked, because the rest is the parser's own message.
        Assert.StartsWith("Unable to process your license file.  Please try the activation again. (Error: LicenseCheckFailed - ", Shown(1))
        Assert.Equal("Unable to process your license file.  Please try the activation again. (Error: LicenseCheckFailed - The activation reply holds no license.)", Shown(2))
        Assert.Equal(LicenseManager.StatusEnum.TrialNotAllowed, New LicenseManager().Load)
    End Sub

    <Fact>
    Public Sub EachLoadGivesItsOwnReason()
        AppHost.Start()
        Dim lm As New LicenseManager
        Assert.Equal(LicenseManager.StatusEnum.TrialNotAllowed, lm.Load)
        Assert.Equal("This company file holds no OBTELIN activation.", lm.LastErrorMessage)
        ' A licence file the service refused has that refusal alone, not the reason left from before.
        Dim Refused As String = Path.Combine(Path.GetDirectoryName(AppHost.CompanyFile), "refused.xml")
        File.WriteAllText(Refused, "<Error Message=""Key not recognised"" />")
        ' The refusal text goes into ResponseMessage, and LastErrorMessage from the earlier Load
        ' is cleared.
        Assert.Equal(LicenseManager.StatusEnum.LicenseCheckFailed, lm.LoadFile(Refused))
        Assert.Equal({"Key not recognised", ""}, {lm.ResponseMessage, lm.LastErrorMessage})
        ' A file that is not XML, loaded next, has its own reason and no refusal left from before.
        Dim Broken As String = Path.Combine(Path.GetDirectoryName(AppHost.CompanyFile), "broken.xml")
        File.WriteAllText(Broken, "not xml")
        Assert.Equal(LicenseManager.StatusEnum.LicenseCheckFailed, lm.LoadFile(Broken))
        ' Loading the broken file clears both response fields and sets a reason of its own.
        Assert.Equal({"", ""}, {lm.ResponseStatus, lm.ResponseMessage})
        Assert.NotEqual("", lm.LastErrorMessage)
    End Sub

    <Fact>
    Public Sub ClearingRemovesTheStoredLicenceData()
        AppHost.Start()
        ' Another company's data is stored so that there is something to clear.
        Store(10, 365, Company:="Another Company Inc")
        AppHost.Run("ClearQBLicenseData")
        Assert.Equal(LicenseManager.StatusEnum.TrialNotAllowed, New LicenseManager().Load)
        ' ClearQBLicenseData clears the data and leaves the program running.
        Assert.True(AppHost.Main.Visible)

        Store(10, 365, Company:="Another Company Inc")
        Dim Message As String = Nothing
        AppHost.WithDialog(Of Form)(Sub(f)
                                        If f Is AppHost.Main Then Return
                                        ' The removal message is drawn rather than held by a
                                        ' control, so it is found in the form's private string
                                        ' fields; the form is then closed so the command can go
                                        ' on.
                                        For Each Fi As FieldInfo In f.GetType.GetFields(BindingFlags.NonPublic Or BindingFlags.Instance)
                                            If Fi.FieldType Is GetType(String) AndAlso CStr(Fi.GetValue(f)) Like "*removed*" Then Message = Fi.GetValue(f)
                                        Next
                                        f.Close()
                                    End Sub, Sub() AppHost.Run("ClearActivation"))
        Assert.Equal("The OBTELIN Activation key has been removed from your company file", Message)
        ' The program exits; the company file holds no licence value any more.
        Assert.True(AppHost.Main.IsDisposed OrElse Not AppHost.Main.Visible)
        Dim Doc As New XmlDocument
        Doc.Load(AppHost.CompanyFile)
        ' The XPath counts the company's data-extension entries with the licence name.
        Assert.Equal(0, Doc.SelectNodes("//CompanyRet/DataExtRet[DataExtName='OBTELINLicense']").Count)
    End Sub

    ''' <summary>
    ''' The expiry warnings after an OK check: a trial at most daily in its last 5 days, a licence
    ''' every 5 days in its last 30, none for a licence that never expires.
    ''' </summary>
    <Fact>
    Public Sub ExpiryWarningsFollowTheDaysLeftAndTheLastWarning()
        AppHost.Start()
        Dim S As Configuration.ApplicationSettingsBase = StartTests.Settings()
        ' The setting is saved here and restored in the Finally, so later tests see its original
        ' value.
        Dim Last As Date = S("LastLicenseWarning")
        Try
            ' Each case is MaxDays, days since issue, trial flag, days since the last warning, and
            ' expected dialogs; for example 30 days from 27 days ago leaves 3, and a trial warned
            ' 2 days ago warns again, while one warned today does not; 20 days left is outside a
            ' trial's last 5 days; a licence warned 6 days ago warns, one warned 2 days ago does
            ' not; MaxDays 0 never warns.
            Dim Cases = {({30, 27, 1, 2, 1}), ({30, 27, 1, 0, 0}), ({30, 10, 1, 10, 0}), ({30, 10, 0, 6, 1}), ({30, 10, 0, 2, 0}), ({0, 400, 0, 100, 0})}
            For Each C As Integer() In Cases
                Services.License = AppHost.MakeLicense(10, C(0), C(2) = 1, Today.AddDays(-C(1)))
                S("LastLicenseWarning") = Today.AddDays(-C(3))
                Dim Shown As String = Nothing
                Dim n As Integer = AppHost.WithDialog(Of AlertDialog)(Sub(d)
                                                                         Shown = Find(d, "Label1").Text
                                                                         d.Close()
                                                                     End Sub, Sub() AppHost.CallPrivate(AppHost.Main, "ProcessLicenseWarning"))
                Assert.True(C(4) = n, String.Join(",", C))
                ' A warning shows the trial or licence text filled in with the licence's days
                ' left.
                If n = 1 Then Assert.Equal(String.Format(Res(If(C(2) = 1, "ActivationTrialWarning", "ActivationLicenseWarning")), Services.License.DaysLeft), Shown)
            Next
        Finally
            S("LastLicenseWarning") = Last
        End Try
    End Sub
End Class
