Imports System.IO

Public Class StartTests
    Implements IDisposable

    Public Sub Dispose() Implements IDisposable.Dispose
        AppHost.Stop()
    End Sub

    <Fact>
    Public Sub StartsOnTheSampleCompanyAndGoesHome()
        Dim Main As MainForm = AppHost.Start()
        Assert.Equal("OBTELIN - " & Services.Model.Company.Name, Main.Text)
        Assert.NotEqual("", Services.Model.Company.Name)
        AppHost.Run("GoHome")
        Assert.Contains(Main.MdiChildren, Function(F) TypeOf F Is HomeView)
    End Sub

    ''' <summary>
    ''' The start as the program runs it (Form_Load): with no licence stored in the company it
    ''' stops at the activation wizard, and Cancel closes the program, saving the model beside
    ''' the company file.
    ''' </summary>
    <Fact>
    Public Sub StartWithNoLicenceStoredEndsAtTheWizardAndCancelSavesTheModel()
        AppHost.Stop()
        AppHost.CopyCompany()
        Services.License = Nothing
        Dim Main As New MainForm
        AppHost.Main = Main
        Dim StartText As String = Nothing
        Dim Title As String = Nothing
        Dim n As Integer = AppHost.WithDialog(Of ActivationWizard)(
            Sub(w)
                Title = Main.Text
                StartText = LicenceTests.Find(w, "lblStart").Text
                CType(LicenceTests.Find(w, "Button3"), Button).PerformClick()
            End Sub, Sub() Main.Show())
        Assert.Equal(1, n)
        Dim Doc As New XmlDocument
        Doc.Load(AppHost.CompanyFile)
        Assert.Equal("OBTELIN - " & Doc.SelectSingleNode("//CompanyRet/CompanyName").InnerText, Title)
        Assert.Equal(LicenceTests.Res("ActivationTrialNotAllowed"), StartText)
        Assert.Null(Services.License)
        Assert.True(Main.IsDisposed OrElse Not Main.Visible)
        Assert.Empty(Main.MdiChildren)
        Assert.True(File.Exists(AppHost.CompanyFile & ".CostModel.xml"))
    End Sub

    ''' <summary>
    ''' The saved job selection and report dates belong to the company last opened: another
    ''' company's are cleared at the start.
    ''' </summary>
    <Fact>
    Public Sub SettingsOfAnotherCompanyAreClearedAtTheStart()
        Dim S As Configuration.ApplicationSettingsBase = Settings()
        S("CompanyName") = "Another Company Inc"
        S("SelectedJobs") = "80000099-1735689600"
        S("ICDateRange") = "Custom|2020-01-01|2020-12-31"
        AppHost.Start()
        Assert.Equal(Services.Model.Company.Name, S("CompanyName"))
        Assert.Equal("", S("SelectedJobs"))
        Assert.Equal("", S("ICDateRange"))
    End Sub

    Friend Shared Function Settings() As Configuration.ApplicationSettingsBase
        Return GetType(MainForm).Assembly.GetType("CALTATEC.OBTELIN.My.MySettings").GetProperty("Default", Reflection.BindingFlags.Public Or Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Static).GetValue(Nothing)
    End Function
End Class
