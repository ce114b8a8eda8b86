' A Windows Forms wizard that checks the current license state, then activates the product either
' online through an activation web service or manually from a license file. On load it restricts
' TLS to 1.2 and newer, and InitWizard builds a LicenseManager whose load status picks the
' start-page message. Navigation is driven by the three buttons. Each Show method sets the
' buttons' text and visibility and puts the name of the next public method in each button's Tag,
' and DoAction calls that method by reflection. Online requests finish in the WebClient completion
' handler and then ProcessResponse. Both online and manual paths save through
' LicenseManager.SaveToQB before setting Services.License.
Imports System.Xml
Imports System.Net
Imports System.IO
Imports System.Text
Imports System.Web

Public Class ActivationWizard

    ''' <summary>
    ''' Replaced with a fresh instance by every InitWizard call, including after a reset, and shared
    ''' by the online and manual processing methods.
    ''' </summary>
    Dim LicenseManager As LicenseManager

    Private Sub ActivationWizard_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        ' Clears the SSL 3.0, TLS 1.0 and TLS 1.1 bits but keeps any other flags already set. The
        ' loop then ORs in every enum member whose numeric value is at least Tls12, such as Tls12
        ' (3072) and Tls13 (12288), so newer protocols are enabled without naming them.
        Dim protocols As SecurityProtocolType = System.Net.ServicePointManager.SecurityProtocol And Not (SecurityProtocolType.Ssl3 Or SecurityProtocolType.Tls Or SecurityProtocolType.Tls11)
        For Each spt As SecurityProtocolType In [Enum].GetValues(GetType(SecurityProtocolType))
            If spt >= SecurityProtocolType.Tls12 Then
                protocols = protocols Or spt
            End If
        Next
        System.Net.ServicePointManager.SecurityProtocol = protocols

        InitWizard()

    End Sub
    Private Sub InitWizard()
        LicenseManager = New LicenseManager
        ' Load must run before SaveOldLicense, and the status it returns decides which start
        ' message is shown below.
        Dim Status As LicenseManager.StatusEnum = LicenseManager.Load
        LicenseManager.SaveOldLicense()
        txtActivationKey.Text = ""
        lnkManual.Text = My.Resources.ActivationSite & "/" & My.Resources.ManualActivationPage
        lnkReset.Visible = False

        If Status = LicenseManager.StatusEnum.OK Then
            ' Only a license with a positive MaxDays pre-fills its key, so the user can
            ' re-activate without retyping it.
            If LicenseManager.License.MaxDays > 0 Then
                txtActivationKey.Text = LicenseManager.License.ProductKey
            End If
            SetStartLabel(My.Resources.ActivationAlreadyActivated)

        ElseIf Status = LicenseManager.StatusEnum.TrialExpired Then

            If LicenseManager.License.IsTrial Then
                SetStartLabel(My.Resources.ActivationTrialExpired)
            ElseIf Now.Subtract(LicenseManager.License.Issued).TotalDays > 90 Then
                SetStartLabel(My.Resources.ActivationNew)
            Else
                SetStartLabel(My.Resources.ActivationLicenseExpired)
            End If

        ElseIf Status = LicenseManager.StatusEnum.WrongCompany Then
            SetStartLabel(My.Resources.ActivationWrongCompany, LicenseManager.License.CompanyName, Services.Model.Company.Name)

        ElseIf Status = LicenseManager.StatusEnum.TrialNotAllowed Then
            SetStartLabel(My.Resources.ActivationTrialNotAllowed)

        Else
            SetStartLabel(My.Resources.ActivationNew)
        End If
        ShowStart()

    End Sub

    Private ReadOnly Property ProductKey As String
        Get
            Return txtActivationKey.CleanText
        End Get
    End Property

    Private ReadOnly Property SystemKey As String
        Get
            ' Generated once and cached in _SystemKey, so the manual page and the manual link
            ' reuse the same key within this form's lifetime.
            If String.IsNullOrEmpty(_SystemKey) Then
                _SystemKey = SystemKeyGenerator.CreateKey()
            End If
            Return _SystemKey
        End Get
    End Property

    Private Sub lblStart_LinkClicked(sender As System.Object, e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lblStart.LinkClicked
        OpenWebsite()
    End Sub
    ''' <summary>
    ''' Message is a format string filled from Parms. Only the first occurrence of the website text
    ''' becomes the clickable span. If that text is absent, LinkArea(0, 0) leaves the label with no
    ''' active link.
    ''' </summary>
    Public Sub SetStartLabel(Message As String, ParamArray Parms As Object())
        lblStart.Text = String.Format(Message, Parms)

        Dim pos As Integer = lblStart.Text.IndexOf(My.Resources.WebSite)
        If pos >= 0 Then
            lblStart.LinkArea = New System.Windows.Forms.LinkArea(pos, My.Resources.WebSite.Length)
        Else
            lblStart.LinkArea = New System.Windows.Forms.LinkArea(0, 0)
        End If
        lblStart.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
    End Sub
    Private Sub OpenWebsite()
        OpenWebsite(My.Resources.FullURL)
    End Sub
    ''' <summary>
    ''' UseShellExecute lets the shell open a URL in the default browser. Any failure to launch is
    ''' swallowed, so a click that cannot open the page has no effect.
    ''' </summary>
    Private Sub OpenWebsite(URL As String)
        Try
            Dim pi As New ProcessStartInfo(URL)
            pi.UseShellExecute = True

            pi.WindowStyle = ProcessWindowStyle.Normal
            Process.Start(pi)

        Catch ex As Exception
        End Try
    End Sub
    Private Sub Button1_Click(sender As System.Object, e As System.EventArgs) Handles Button1.Click
        DoAction(Button1.Tag)
    End Sub
    Private Sub Button2_Click(sender As System.Object, e As System.EventArgs) Handles Button2.Click
        DoAction(Button2.Tag)
    End Sub
    Private Sub Button3_Click(sender As System.Object, e As System.EventArgs) Handles Button3.Click
        DoAction(Button3.Tag)
    End Sub
    ''' <summary>
    ''' The Tag holds a method name. GetMethod with no binding flags finds only public members,
    ''' which is why every wizard step is declared Public, and Invoke with Nothing requires that
    ''' step to take no parameters. An empty tag or a name with no matching method does nothing.
    ''' </summary>
    Private Sub DoAction(Value As String)
        If Not String.IsNullOrEmpty(Value) Then
            Dim mi As System.Reflection.MethodInfo = Me.GetType.GetMethod(Value)
            If mi IsNot Nothing Then mi.Invoke(Me, Nothing)
        End If
    End Sub
    ''' <summary>
    ''' Lazily filled cache behind the SystemKey property.
    ''' </summary>
    Dim _SystemKey As String

    ''' <summary>
    ''' Declared WithEvents so each new WebClient assigned in ProcessOnline is wired to
    ''' WebClient_DownloadStringCompleted.
    ''' </summary>
    Private WithEvents WebClient As System.Net.WebClient


    Public Sub ShowStart()                                      'tab1
        lblTitle.Text = "OBTELIN Product Activation"

        Button1.Visible = False
        Button2.Visible = True
        Button3.Visible = True
        Button1.Enabled = False
        ' Next starts enabled only for a key that passes IsValidKey. txtActivationKey_TextChanged
        ' keeps it in sync afterwards.
        Button2.Enabled = txtActivationKey.IsValidKey
        Button3.Enabled = True
        Button1.Text = "&Back"
        Button2.Text = "&Next"
        Button3.Text = "&Cancel"
        Button1.Tag = ""
        Button2.Tag = "ShowActivationOptions"
        Button3.Tag = "CancelActivation"
        tbc.SelectedTab = tbc.Tabs("Start")
    End Sub
    Public Sub ShowActivationOptions()                          'tab2
        lblTitle.Text = "Activation Options"

        Button1.Visible = True
        Button2.Visible = True
        Button3.Visible = True
        Button1.Enabled = True
        Button2.Enabled = True
        Button3.Enabled = True
        Button1.Text = "&Back"
        Button2.Text = "&Next"
        Button3.Text = "&Cancel"
        Button1.Tag = "ShowStart"
        ' The Next target depends on the radio button chosen on entry.
        ' ActivationOptionCheckedChanged updates it when the choice changes.
        If optOnline.Checked Then
            Button2.Tag = "ProcessOnline"
        Else
            Button2.Tag = "ShowManualActivation"
        End If
        Button3.Tag = "CancelActivation"
        tbc.SelectedTab = tbc.Tabs("ActivationOptions")
    End Sub

    Public Sub ShowManualActivation()
        lblTitle.Text = "Browser Activation"

        lblManualCompanyName.Text = Services.Model.Company.Name
        lblManualProductKey.Text = txtActivationKey.Text
        lblManualSystemKey.Text = SystemKey

        Button1.Visible = True
        Button2.Visible = True
        Button3.Visible = True
        Button1.Enabled = True
        Button2.Enabled = True
        Button3.Enabled = True
        Button1.Text = "&Back"
        Button2.Text = "&Next"
        Button3.Text = "&Cancel"
        Button1.Tag = "ShowActivationOptions"
        Button2.Tag = "ProcessManualResponse"
        Button3.Tag = "CancelActivation"
        tbc.SelectedTab = tbc.Tabs("PasteResponse")
    End Sub

    Public Sub CancelActivation()
        DialogResult = DialogResult.Cancel
        Me.Close()
    End Sub

    Public Sub FinishActivation()
        DialogResult = DialogResult.OK
        Me.Close()
    End Sub
    Public Sub ProcessOnline()
        lblTitle.Text = "OBTELIN Product Activation"
        lblStatus.Text = My.Resources.ActivationContactingServer
        Button1.Visible = False
        Button2.Visible = False
        Button3.Visible = True
        Button1.Enabled = False
        Button2.Enabled = False
        Button3.Enabled = True
        Button1.Text = "&Back"
        Button2.Text = "&Next"
        Button3.Text = "&Cancel"

        Button1.Tag = "ActivationOptions"
        Button2.Tag = ""
        Button3.Tag = "Start"
        tbc.SelectedTab = tbc.Tabs("Processing")

        ' Lets the Processing tab repaint before the request is built and sent.
        Application.DoEvents()
        WebClient = New System.Net.WebClient()
        Dim CompanyName As String = ""
        ' With no loaded model the company name is sent empty. It is URL-encoded so spaces and
        ' ampersands cannot break the query string.
        If Services.Model IsNot Nothing Then
            CompanyName = Services.Model.Company.Name
        End If
        ' The nonce is a new GUID in "N" format (32 hex digits, no hyphens), so every request URL
        ' differs.
        Dim URL As String = String.Format("{0}/svc.aspx/Activate?ActivationKey={1}&SystemKey={2}&ProductName=OBTELIN&Version=2&Nonce={3}&CompanyName={4}", My.Resources.ActivationSite, txtActivationKey.CleanText, SystemKeyGenerator.CreateKey(), Guid.NewGuid().ToString("N"), HttpUtility.UrlEncode(CompanyName))

        ' Returns at once. The result arrives in WebClient_DownloadStringCompleted, which decides
        ' between ShowError and ProcessResponse.
        WebClient.DownloadStringAsync(New Uri(URL))

    End Sub
    Public Sub ProcessManual()
        lblTitle.Text = "OBTELIN Product Activation"
        tbc.SelectedTab = tbc.Tabs("Status")
    End Sub

    Public Sub ShowError()                                          'tab4
        lblTitle.Text = "Activation Failed"

        Button1.Visible = False
        Button2.Visible = True
        Button3.Visible = True
        Button1.Enabled = False
        Button2.Enabled = True
        Button3.Enabled = True
        Button1.Text = ""
        Button2.Text = "&Back"
        Button3.Text = "&Cancel"
        Button1.Tag = ""
        Button2.Tag = "ShowStart"
        Button3.Tag = "CancelActivation"
        tbc.SelectedTab = tbc.Tabs("Status")
    End Sub
    Public Sub ShowFinished()                                           'tab4
        lblTitle.Text = "Activation Success"

        Button1.Visible = False
        Button2.Visible = False
        Button3.Visible = True
        Button1.Enabled = False
        Button2.Enabled = False
        Button3.Enabled = True
        Button1.Text = ""
        Button2.Text = ""
        Button3.Text = "&Close"
        Button1.Tag = ""
        Button2.Tag = ""
        Button3.Tag = "FinishActivation"
        tbc.SelectedTab = tbc.Tabs("Status")

    End Sub

    Private Sub txtActivationKey_TextChanged(sender As System.Object, e As System.EventArgs) Handles txtActivationKey.TextChanged
        Button2.Enabled = txtActivationKey.IsValidKey
    End Sub

    Private Sub ActivationOptionCheckedChanged(sender As System.Object, e As System.EventArgs) Handles optManual.CheckedChanged, optOnline.CheckedChanged
        If optOnline.Checked Then
            Button2.Tag = "ProcessOnline"
        Else
            Button2.Tag = "ShowManualActivation"
        End If
    End Sub

    Private Sub WebClient_DownloadStringCompleted(sender As Object, e As System.Net.DownloadStringCompletedEventArgs) Handles WebClient.DownloadStringCompleted
        ' Cancellation is checked first, then transport errors, then an empty body. Only a
        ' non-empty result reaches ProcessResponse.
        If e.Cancelled Then
            lblStatus.Text = "Activation cancelled.  Please try again."
            ShowError()
            Exit Sub
        ElseIf e.Error IsNot Nothing Then
            If e.Error.GetBaseException() Is Nothing Then
                lblStatus.Text = e.Error.Message
            Else
                ' Shows the innermost exception's message, which usually names the underlying
                ' network cause rather than the wrapper.
                lblStatus.Text = e.Error.GetBaseException().Message
            End If
            ShowError()
            Exit Sub
        ElseIf String.IsNullOrEmpty(e.Result) Then
            lblStatus.Text = "Unable to communicate with OBTELIN Systems at this time.  Please try again later."
            ShowError()
            Exit Sub
        End If

        ProcessResponse(e.Result)

    End Sub

    Public Sub ProcessManualResponse()
        Dim licStatus As LicenseManager.StatusEnum
        ' Reads the license file chosen on the PasteResponse page. A valid license is written back
        ' through SaveToQB before it becomes Services.License.
        licStatus = LicenseManager.LoadFile(txtLicenseFile.Text)

        If licStatus = LicenseManager.StatusEnum.OK Then
            If LicenseManager.SaveToQB Then
                Services.License = LicenseManager.License
                lblStatus.Text = LicenseManager.ResponseMessage
                ShowFinished()
            Else
                lblStatus.Text = String.Format("Unable to update QuickBooks with your activation info. Please try the activation again.", licStatus, LicenseManager.LastErrorMessage)
                ShowError()
            End If
            Exit Sub
        ElseIf LicenseManager.ResponseStatus = "FAILED" Then
            lblStatus.Text = LicenseManager.ResponseMessage
            ShowError()
            Exit Sub
        End If

        lblStatus.Text = String.Format("Unable to process your license file.  Please try the activation again. (Error: {0} - {1})", licStatus, LicenseManager.LastErrorMessage)
        ShowError()

    End Sub
    Private Sub ProcessResponse(Response As String)
        Dim doc As XmlDocument = New XmlDocument()
        ' With no resolver, external resources such as DTDs or entities are not fetched while the
        ' response is parsed.
        doc.XmlResolver = Nothing
        ' Keeps whitespace nodes, so the document passed to LoadDocument matches the received
        ' text.
        doc.PreserveWhitespace = True
        Try
            doc.LoadXml(Response)
        Catch ex As Exception
            lblStatus.Text = "Error processing activation.  Please try again later."
            ShowError()
            Exit Sub
        End Try

        ' The service reports refusals as a root Error element whose Message attribute is shown to
        ' the user.
        If doc.DocumentElement.LocalName = "Error" Then
            lblStatus.Text = doc.DocumentElement.GetAttribute("Message")
            ShowError()
            Exit Sub
        End If

        Dim Status As LicenseManager.StatusEnum = LicenseManager.LoadDocument(doc)
        ' The response message is shown for both success and failure. It is replaced only if
        ' saving the license fails.
        lblStatus.Text = LicenseManager.ResponseMessage
        If Status = LicenseManager.StatusEnum.OK Then
            If LicenseManager.SaveToQB Then
                Services.License = LicenseManager.License
                ShowFinished()
            Else
                lblStatus.Text = "Error processing activation.  Please try again later."
                ShowError()
            End If
        Else
            ShowError()
        End If

    End Sub

    Private Sub lnkManual_LinkClicked(sender As System.Object, e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lnkManual.LinkClicked
        ' Opens the manual activation page with the cleaned product key and the cached system key
        ' (passed as ProductCode) in the query string, so the page receives both values.
        OpenWebsite(String.Format("{0}/{1}?ActivationKey={2}&ProductCode={3}&CompanyName={4}", My.Resources.ActivationSite, My.Resources.ManualActivationPage, txtActivationKey.CleanText, SystemKey, HttpUtility.UrlEncode(Services.Model.Company.Name)))

    End Sub

    Private Sub cmdBrowseLicenseFile_Click(sender As System.Object, e As System.EventArgs) Handles cmdBrowseLicenseFile.Click
        Dim ofd As OpenFileDialog = New OpenFileDialog

        ofd.Filter = "License Files (*.lic)|*.lic|All Files (*.*)|*.*"
        ofd.Title = "Open OBTELIN License File"
        If ofd.ShowDialog = DialogResult.OK Then
            ' Setting the path fires txtLicenseFile_TextChanged, which enables Next only when the
            ' file exists.
            txtLicenseFile.Text = ofd.FileName
        End If
    End Sub

    Private Sub txtLicenseFile_TextChanged(sender As System.Object, e As System.EventArgs) Handles txtLicenseFile.TextChanged

        ' This handler and txtActivationKey_TextChanged both drive Button2.Enabled. Each applies
        ' to whichever page is showing when its text changes.
        Button2.Enabled = File.Exists(txtLicenseFile.Text)

    End Sub

    Private Sub lnkReset_LinkClicked(sender As System.Object, e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lnkReset.LinkClicked
        Dim msgText As New StringBuilder
        msgText.AppendLine("Resetting your activation will remove your current activation key from your QuickBooks company file.  Use this option only if you no longer wish to use OBTELIN with this company file, or when requested by technical support to resolve activation issues.")
        msgText.AppendLine()
        msgText.AppendLine("Are you sure you want to reset your activation?")
        msgText.AppendLine()

        If MessageBox.Show(msgText.ToString, "Reset Activation", MessageBoxButtons.YesNo) = Windows.Forms.DialogResult.Yes Then
            ' After the license data is cleared, InitWizard creates a new LicenseManager and
            ' reloads the status, so the start page reflects the reset state.
            CommandProcessor.Execute("ClearQBLicenseData")
            InitWizard()
        End If
    End Sub
End Class
