' Runs a series of diagnostic checks and writes each result as a styled line into an HTML report
' shown in the dialog's web browser control, which the user can then save to a file. RunTests
' prepares the report, closes any shared application connection, and calls the checks in a fixed
' order. Later checks depend on state left by earlier ones: the request processor, session ticket
' and company file name are kept in fields, and a check returns False early when what it needs is
' missing. Cleanup then ends the session and closes the connection. Every write helper appends a
' div to the Report element and pumps messages, so the report updates while the checks run.
Imports System.IO
Imports System.Net
Imports System.Text
Imports System.Text.RegularExpressions
Imports System.Windows.Forms
Imports System.Xml

Public Class SystemCheckDialog

    ''' <summary>
    ''' The browser document that the write helpers create their elements in; it is set once by
    ''' InitReport and reused on later runs.
    ''' </summary>
    Private ReportDocument As HtmlDocument
    ''' <summary>
    ''' The element with id Report that every write helper appends to; InitReport clears it at the
    ''' start of each run, and each helper needs it to be set.
    ''' </summary>
    Private ReportElement As HtmlElement
    ''' <summary>
    ''' The html element of the report document; saving writes its OuterHtml, so the saved file
    ''' includes every div appended during the run.
    ''' </summary>
    Private RootElement As HtmlElement

    ''' <summary>
    ''' Created by TestQBInstalled and used by the connection, session and query checks; it is set
    ''' to Nothing when the connection fails, and Cleanup also clears it.
    ''' </summary>
    Private Processor As Interop.QBXMLRP2.RequestProcessor2
    ''' <summary>
    ''' Session ticket from BeginSession. It stays empty when no session was opened, which makes the
    ''' query checks skip and Cleanup skip EndSession.
    ''' </summary>
    Private Ticket As String
    ''' <summary>
    ''' Company file path from the open session; TestModelIO builds the cost model file name from
    ''' it.
    ''' </summary>
    Private CompanyFile As String

    Private Sub SystemCheckDialog_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        cmdStart.Enabled = True
        cmdSave.Visible = False

        ' Loads an empty page so that wb.Document exists before InitReport writes the report
        ' template into it.
        wb.Navigate("about:blank")
    End Sub

    Private Sub cmdStart_Click(sender As Object, e As EventArgs) Handles cmdStart.Click
        RunTests()
    End Sub

    'Run all the tests
    Private Sub RunTests()
        Dim Success As Boolean = True

        ' The Start button stays disabled while the checks run, because the write helpers call
        ' DoEvents and a second click could otherwise start a nested run.
        cmdStart.Enabled = False
        InitReport()
        ' InitReport leaves ReportElement Nothing when the template cannot be loaded; every write
        ' helper needs it, so the run stops here and Start is re-enabled.
        If ReportElement Is Nothing Then
            cmdStart.Enabled = True
            Return
        End If
        ' Per-run state is cleared, so a ticket or file name from a previous run cannot satisfy
        ' the early-exit checks.
        Ticket = ""
        CompanyFile = ""

        ' Any existing application-wide connection is closed before the checks open their own;
        ' errors from closing are ignored.
        If Services.QBConnection IsNot Nothing Then
            Try
                Services.QBConnection.CloseConnection()
            Catch ex As Exception

            End Try
        End If

        WriteLine("Test Started: {0}", Now)
        ' VB's And does not short-circuit, so every check runs and writes its section even after
        ' an earlier one fails. The result is True only if all of them return True. Checks whose
        ' prerequisites failed return False at once without writing anything.
        If Success And
            TestWindowsVersion() And
            TestUAC() And
            TestVersion() And
            TestQBInstalled() And
            TestQBConnection() And
            TestQBSession() And
            TestQBQuery() And
            TestQBLicenseData() And
            TestModelIO() And
            TestTLSLevel() And
            TestWebSite() Then

            WriteHeader("All tests passed", Now)
        Else
            WriteHeader("Tests completed with errors")
        End If

        WriteHeader("Test Finished: {0}", Now)
        ' Cleanup runs after the final header, whatever the results were, so the session and
        ' connection opened by the checks are released.
        Cleanup()
        cmdSave.Visible = True
        cmdStart.Enabled = True
    End Sub

    ''' <summary>
    ''' Reports the application version and activation key; either read failing ends the check with
    ''' False.
    ''' </summary>
    Private Function TestVersion() As Boolean
        Dim Result As Boolean

        WriteHeader("OBTELIN")

        Try
            WriteResponse("Version: {0}", My.Application.Info.Version)
        Catch ex As Exception
            WriteError(ex, "Unable to read OBTELIN version")
            Return False
        End Try

        Try
            WriteResponse("Activation Key: {0}", Services.License.ProductKey)
        Catch ex As Exception
            WriteError(ex, "Unable to read activation key")
            Return False
        End Try

        Result = True
        Return Result
    End Function

    ' Version 6.0 == Vista, 6.1 == Win7, 6.2 == Win/Windows 8.0
    Private Function TestWindowsVersion() As Boolean
        Dim Result As Boolean

        Try
            WriteHeader("Operating System")
            WriteResponse("{0}", My.Computer.Info.OSFullName)
            WriteResponse("Platform: {0}", My.Computer.Info.OSPlatform)
            WriteResponse("Version: {0}", My.Computer.Info.OSVersion)
            WriteResponse("AppData Folder: {0}", My.Computer.FileSystem.SpecialDirectories.AllUsersApplicationData)

            Result = True

        Catch Ex As Exception
            WriteError(Ex, "Unable to determine OS version")
            Result = False
        End Try

        Return Result
    End Function

    'Get the major version number of the OS
    Private Function OSMajorVersion() As Integer
        Try
            ' Takes the text before the first dot of OSVersion; for a string starting 6.1 this
            ' gives 6. A parse failure gives -1, which TestUAC treats as below 6.
            Return Integer.Parse(My.Computer.Info.OSVersion.Split("."c)(0))
        Catch ex As Exception
            Return -1
        End Try

    End Function

    Private Function TestUAC() As Boolean
        ' Systems with a major version below 6 skip the UAC check entirely and count as passing,
        ' with no header written.
        If OSMajorVersion() < 6 Then
            Return True
        End If

        Dim Result As Boolean
        Dim UACEnabled As Integer

        Result = True

        Try
            WriteHeader("Checking User Account Controls")

            ' The default -1 is returned when the EnableLUA value is absent, which the Select
            ' below reports as unverifiable.
            UACEnabled = My.Computer.Registry.GetValue(
                "HKEY_LOCAL_MACHINE\Software\Microsoft\Windows\CurrentVersion\Policies\System",
                "EnableLUA", -1)

            '-1 = getvalue failed
            ' 0 = UAC IS DISABLED
            ' 1 = UAC IS ENABLED

            Select Case UACEnabled
                Case -1
                    WriteError("Unable to verify that UAC is enabled.  If OBTELIN cannot connect to QuickBooks, please make sure UAC is enabled")
                    Result = False
                Case 0
                    WriteError("UAC appears to be disabled.  OBTELIN may have trouble communicating with QuickBooks with UAC disabled.  You can enable UAC using the Windows Control Panel Security Center.")
                    Result = False
                ' Any value other than -1 or 0 is treated as enabled.
                Case Else
                    WriteResponse("UAC enabled")
                    Result = True
            End Select

        Catch Ex As Exception
            WriteError(Ex, "Unable to verify that UAC is enabled.  If OBTELIN cannot connect to QuickBooks, please make sure UAC is enabled")
            Result = False
        End Try

        Return Result
    End Function

    ' Make sure QB is installed on this machine
    Private Function TestQBInstalled() As Boolean
        Dim Result As Boolean

        Try
            WriteHeader("Checking QuickBooks request processor")
            ' Creating the COM request processor fails when it is not registered on the machine;
            ' on success its major and minor version are reported.
            Processor = New Interop.QBXMLRP2.RequestProcessor2Class

            WriteResponse("QuickBooks request processor version {0}.{1} found", Processor.MajorVersion, Processor.MinorVersion)
            Result = True

        Catch Ex As Exception
            WriteError(Ex, "Unable to create the QuickBooks request processor.  Please verify that QuickBooks is installed.")
            Result = False
        End Try

        Return Result
    End Function

    ' Test whether OBTELIN can connect to QB
    Private Function TestQBConnection() As Boolean
        ' With no processor from TestQBInstalled, this check fails silently. Setting Processor to
        ' Nothing on failure makes the session and query checks skip as well.
        If Processor Is Nothing Then Return False

        Try
            WriteHeader("Opening QuickBooks connection")
            Processor.OpenConnection("", "OBTELIN2")
            WriteResponse("Opened {0} connection", Processor.ConnectionType.ToString)
            Return True
        Catch ex As Exception
            Processor = Nothing
            WriteError(ex)
            Return False
        End Try
    End Function

    ' Test whether OBTELIN can establish a session with QB
    Private Function TestQBSession() As Boolean

        If Processor Is Nothing Then Return False

        Try
            WriteHeader("Starting QuickBooks session")
            ' BeginSession with an empty file name and the do-not-care mode uses whatever company
            ' file is currently open.
            Ticket = Processor.BeginSession("", Interop.QBXMLRP2.QBFileMode.qbFileOpenDoNotCare)
            WriteResponse("Session Started")
            CompanyFile = Processor.GetCurrentCompanyFileName(Ticket)
            WriteResponse("Current company file {0}", CompanyFile)

            Return True

        Catch ex As Exception
            WriteError(ex)
            ' An empty ticket makes TestQBQuery and TestQBLicenseData return False and keeps
            ' Cleanup from calling EndSession.
            Ticket = ""
            Return False
        End Try
    End Function

    'Ask QB who it is
    Private Function TestQBQuery() As Boolean

        ' Needs a session ticket from TestQBSession.
        If String.IsNullOrEmpty(Ticket) Then Return False

        Try
            WriteHeader("Testing QuickBooks Query")

            Dim q As New CompanyQuery
            q.BuildRequest()

            ' The CompanyQuery request is built as qbXML text and sent through the session ticket;
            ' the response is parsed so the company name can be read by its XPath.
            Dim Request As String = q.Request.GetXML
            Dim Response As String = Processor.ProcessRequest(Ticket, Request)

            Dim d As New XmlDocument
            d.LoadXml(Response)

            Dim CompanyName As XmlElement = d.SelectSingleNode("/QBXML/QBXMLMsgsRs/CompanyQueryRs/CompanyRet/CompanyName")

            ' A response without a company name is reported in red, but the check still returns
            ' True; only exceptions make it fail.
            If CompanyName Is Nothing Then
                WriteError("Can't get company name from QuickBooks")
            Else
                WriteResponse("Query for company name returned: {0}", CompanyName.InnerText)
            End If

            Return True

        Catch ex As Exception
            WriteError(ex.Message)
            Return False
        End Try
    End Function

    Private Function TestQBLicenseData() As Boolean

        If String.IsNullOrEmpty(Ticket) Then Return False

        Try
            WriteHeader("Checking QB License Data")

            Dim q As New LicenseDataQuery

            Dim LicenseData As String

            ' When Execute returns False, nothing is written and the check still passes. Otherwise
            ' the first DataExtValue node is shown, with an empty value reported as no license
            ' data.
            If q.Execute Then
                LicenseData = XMLUtil.NodeValue(q.Response, "//DataExtValue", "")
                If String.IsNullOrEmpty(LicenseData) Then
                    WriteResponse("No OBTELIN license data found")
                Else
                    WriteResponse("QB OBTELIN License Data: {0}", LicenseData)
                End If
            End If

            Return True

        Catch ex As Exception
            WriteError(ex.Message)
            Return False
        End Try
    End Function

    'Make sure we can access the model file used for this company file
    Private Function TestModelIO() As Boolean
        If String.IsNullOrEmpty(CompanyFile) Then Return False

        WriteHeader("Checking Cost Model File")

        ' The model file sits beside the company file with a suffix appended, for example
        ' Books.QBW becomes Books.QBW.CostModel.xml.
        Dim ModelFile As String = CompanyFile & ".CostModel.xml"
        If Not File.Exists(ModelFile) Then
            WriteError("Can't find cost model file: {0}", ModelFile)
            WriteError("This is OK if you've never used the Rate Model Editor to create your cost model.")
            Return False
        End If

        ' The file is loaded and then saved back unchanged to prove both read and write access. A
        ' write failure is reported separately from a read failure.
        Dim d As New XmlDocument

        WriteResponse(ModelFile)

        Try
            WriteLine("Reading File")
            d.Load(ModelFile)
            WriteResponse("OK")
        Catch ex As Exception
            WriteError(ex)
            Return False
        End Try

        Try
            WriteLine("Writing File")
            d.Save(ModelFile)
            WriteResponse("OK")
        Catch ex As Exception
            WriteError(ex)
            Return False
        End Try

        Return True

    End Function

    Private Function TestTLSLevel() As Boolean
        Dim Result As Boolean

        WriteHeader("Checking TLS Support")

        Dim TLSVersion As Decimal = 0
        Result = True

        Try
            ' Every defined SecurityProtocolType value is ORed into the process-wide
            ' ServicePointManager setting. That setting then also applies to the later web site
            ' check and to any other web requests in the process.
            For Each e As System.Net.SecurityProtocolType In [Enum].GetValues(GetType(System.Net.SecurityProtocolType))
                System.Net.ServicePointManager.SecurityProtocol = System.Net.ServicePointManager.SecurityProtocol Or e
            Next

            WriteResponse("SupportedProtocols: " & System.Net.ServicePointManager.SecurityProtocol.ToString)

            Dim w As New WebClient

            Dim JSON As String = w.DownloadString("https://check-tls.akamai.io/v1/tlsinfo.json")
            If Not String.IsNullOrEmpty(JSON) Then
                ' Captures the digits after "tls" in the tls_version field, so a field of "tls1.2"
                ' yields 1.2. The invariant culture makes the dot parse as a decimal point
                ' whatever the regional settings are.
                Dim r As New Regex("""tls_version"":\s*""tls([\d\.]+)""")
                Dim m As Match = r.Match(JSON)
                If m.Success Then
                    TLSVersion = Decimal.Parse(m.Groups(1).Value, System.Globalization.CultureInfo.InvariantCulture)
                End If
            End If
        Catch ex As Exception

        End Try

        ' An undetermined version is only a warning and the check still passes; only a detected
        ' version below 1.2 fails it, so 1.0 or 1.1 fail and 1.2 or 1.3 pass.
        If TLSVersion <= 0 Then
            WriteError("Unable to determine supported TLS version, direct activation may be unavailable")
        Else
            WriteResponse("TLS Version " & TLSVersion)
            If TLSVersion < 1.2 Then
                WriteError("Check-for-updates and Direct Software Activation not available for TLS level < 1.2")
                Result = False
            End If
        End If

        Return Result
    End Function

    Private Function TestWebSite() As Boolean
        Dim Result As Boolean

        WriteHeader("Checking connection to {0}", My.Resources.UpdateSite)
        Result = True

        Try
            Dim w As New WebClient
            ' The check URL is the UpdateSite resource with /SiteCheck.txt appended. Any non-empty
            ' response body counts as success, while an empty body or an exception counts as
            ' failure.
            Dim x As String = w.DownloadString(String.Format("{0}/SiteCheck.txt", My.Resources.UpdateSite))

            If String.IsNullOrEmpty(x) Then
                Result = False
            Else
                Result = True
            End If

        Catch ex As Exception
            WriteError(ex)
            Result = False
        End Try

        If Result Then
            WriteResponse("Connection OK")
        Else
            WriteError("Unable to connect to the CALTATEC web site.  You only need this connection to activate the product and download software updates, you do not need to connect to CALTATEC to use OBTELIN.")
        End If

        Return Result

    End Function

    ''' <summary>
    ''' The session is ended before the connection is closed, because the ticket belongs to the open
    ''' connection. Errors are ignored so that the buttons are still restored after the run.
    ''' </summary>
    Private Sub Cleanup()
        Try
            If Processor IsNot Nothing Then
                If Not String.IsNullOrEmpty(Ticket) Then
                    Processor.EndSession(Ticket)
                End If
                Processor.CloseConnection()
                Processor = Nothing
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Message is a composite format string filled from Parms. The top margin separates each
    ''' check's section, and DoEvents lets the browser repaint while the checks block the UI thread.
    ''' </summary>
    Private Sub WriteHeader(Message As String, ParamArray Parms() As Object)
        Dim d As HtmlElement = ReportDocument.CreateElement("div")
        d.Style = "margin-top:1em;"
        d.InnerText = String.Format(Message, Parms)
        ReportElement.AppendChild(d)

        System.Windows.Forms.Application.DoEvents()
    End Sub

    Private Sub WriteLine(Message As String, ParamArray Parms() As Object)
        Dim d As HtmlElement = ReportDocument.CreateElement("div")
        d.InnerText = String.Format(Message, Parms)
        ReportElement.AppendChild(d)

        System.Windows.Forms.Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Indented green line for a successful result of the current section.
    ''' </summary>
    Private Sub WriteResponse(Message As String, ParamArray Parms() As Object)
        Dim d As HtmlElement = ReportDocument.CreateElement("div")
        d.InnerText = String.Format(Message, Parms)
        d.Style = "padding-left:16px;color:#009900;"
        ReportElement.AppendChild(d)

        System.Windows.Forms.Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Indented red line for a failure or warning; the exception overloads below funnel into this
    ''' one.
    ''' </summary>
    Private Sub WriteError(Message As String, ParamArray Parms() As Object)
        Dim d As HtmlElement = ReportDocument.CreateElement("div")
        d.InnerText = String.Format(Message, Parms)
        d.Style = "padding-left:16px;color:#990000;"
        ReportElement.AppendChild(d)

        System.Windows.Forms.Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Builds the formatted message, then the exception message, then the innermost exception's
    ''' message when it differs from the outer one. The text is passed as a {0} argument so that
    ''' braces inside it are not treated as format items.
    ''' </summary>
    Private Sub WriteError(Ex As Exception, Message As String, ParamArray Parms() As Object)
        Dim Err As New StringBuilder
        Err.AppendFormat(Message, Parms)
        Err.AppendLine()
        Err.AppendLine(Ex.Message)
        Dim BaseException As Exception = Ex.GetBaseException

        If (BaseException IsNot Nothing) AndAlso (BaseException IsNot Ex) Then
            Err.AppendLine(BaseException.Message)
        End If

        WriteError("{0}", Err.ToString)
    End Sub

    Private Sub WriteError(Ex As Exception)
        Dim Err As New StringBuilder

        Err.AppendLine(Ex.Message)
        Dim BaseException As Exception = Ex.GetBaseException

        If (BaseException IsNot Nothing) AndAlso (BaseException IsNot Ex) Then
            Err.AppendLine(BaseException.Message)
        End If

        WriteError("{0}", Err.ToString)
    End Sub

    Private Sub cmdSave_Click(sender As Object, e As EventArgs) Handles cmdSave.Click
        Dim d As New System.Windows.Forms.SaveFileDialog

        d.FileName = "OBTELIN Diagnostic Report.htm"
        d.Filter = "HTML Files (*.htm)|*.htm|All Files (*.*)|*.*"
        d.DefaultExt = ".htm"

        If d.ShowDialog() = Windows.Forms.DialogResult.OK Then
            Try
                Using sw As New StreamWriter(d.FileName)
                    ' OuterHtml captures the live document, including every div appended during
                    ' the run, so the saved file matches what is shown on screen.
                    sw.Write(RootElement.OuterHtml)
                End Using
            Catch ex As Exception
                ExceptionManager.ShowError("Error saving diagnostic report - {0}", ex.Message)
            End Try
        End If
    End Sub

    Private Sub InitReport()
        Try

            ' The template is written into the document only on the first run. Later runs reuse
            ' the document and only clear the Report element below.
            If ReportElement Is Nothing Then
                Dim StreamReader As New StreamReader(ResourceLoader.GetResourceStream("DiagnosticReport.htm"))
                wb.Document.Write(StreamReader.ReadToEnd())
                StreamReader.Close()
                System.Windows.Forms.Application.DoEvents()

                ReportDocument = wb.Document
                RootElement = wb.Document.GetElementsByTagName("html")(0)
                ReportElement = ReportDocument.GetElementById("Report")

                ' Document is not fully baked, we need to wait for it to be ready
                Dim i As Integer
                Dim WaitCount As Integer = 10000
                For i = 0 To WaitCount
                    If ReportElement IsNot Nothing Then Exit For
                    System.Windows.Forms.Application.DoEvents()
                    System.Threading.Thread.Sleep(100)
                    ReportElement = ReportDocument.GetElementById("Report")
                Next
            End If

            If ReportElement Is Nothing Then
                ExceptionManager.ShowError("Unable to initialize the diagnostic report.  Please contact CALTATEC techincal support.")
                Return
            End If

            ' Clears output from any previous run and starts the report with its title heading.
            ReportElement.InnerHtml = ""
            Dim i2 As HtmlElement = ReportDocument.CreateElement("h1")
            i2.InnerText = "OBTELIN Diagnostic Report"
            ReportElement.AppendChild(i2)

        Catch ex As Exception
            ExceptionManager.ShowError("Unable to initialize the diagnostic report.  Please contact CALTATEC techincal support. {0}", ex.Message)
        End Try
    End Sub

    Private Sub cmdClose_Click(sender As Object, e As EventArgs) Handles cmdClose.Click
        Me.Close()
    End Sub
End Class
