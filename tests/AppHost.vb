Imports System.ComponentModel
Imports System.IO
Imports System.Reflection
Imports System.Xml

''' <summary>
''' Starts the program behind its licence check, as the jobs' tests begin: a copy of the sample
''' company for the QuickBooks stand-in, the main form with its Load handler (the licence check)
''' detached, then what Form_Load does after VerifyLicense, with a License made here for the test
''' alone. Commands then run through CommandProcessor as the program runs them.
''' </summary>
Friend Module AppHost
    Public CompanyFile As String
    Public Main As MainForm
    ''' <summary>
    ''' The messages of the error dialogs shown since Start. Each is closed as soon as it shows, so
    ''' an error never leaves a test waiting on a modal dialog.
    ''' </summary>
    Public Errors As New List(Of String)
    Private ErrorCloser As Timer

    ''' <summary>
    ''' The licence a test runs under; FeatureLevel decides which reports, views and tools show.
    ''' </summary>
    Function MakeLicense(Optional FeatureLevel As Integer = 99, Optional MaxDays As Integer = 0, Optional IsTrial As Boolean = False, Optional Issued As Date = Nothing) As License
        Dim Doc As New XmlDocument
        Dim E As XmlElement = Doc.AppendChild(Doc.CreateElement("License"))
        If Issued = Nothing Then Issued = Today
        E.SetAttribute("FeatureLevel", FeatureLevel)
        E.SetAttribute("id", "test")
        E.SetAttribute("Issued", Issued.ToString("yyyy-MM-dd"))
        E.SetAttribute("IsTrial", IsTrial.ToString)
        E.SetAttribute("MaxDays", MaxDays)
        E.SetAttribute("ProductName", "OBTELIN")
        E.SetAttribute("Version", "2")
        E.SetAttribute("Description", "Test licence")
        Return License.Create(E)
    End Function

    ''' <summary>
    ''' A fresh copy of the sample company in a folder of its own.
    ''' </summary>
    Function CopyCompany() As String
        Dim Dir As String = Path.Combine(Path.GetTempPath, "obtelin_" & Guid.NewGuid.ToString("N"))
        Directory.CreateDirectory(Dir)
        Dim Sample As String = Path.Combine(Path.GetDirectoryName(GetType(AppHost).Assembly.Location), "QBStubCompany.xml")
        CompanyFile = Path.Combine(Dir, "QBStubCompany.xml")
        File.Copy(Sample, CompanyFile)
        Environment.SetEnvironmentVariable("QBSTUB_COMPANY_FILE", CompanyFile)
        Environment.SetEnvironmentVariable("QBSTUB_LENIENT_MACROS", "1")
        Return CompanyFile
    End Function

    Function Start(Optional FeatureLevel As Integer = 99) As MainForm
        [Stop]()
        CopyCompany()
        ' A fresh UIConfig, as at a program start: LoadReports and LoadCharts add their menu buttons to it.
        GetType(UIConfig).GetField("_Document", BindingFlags.NonPublic Or BindingFlags.Static).SetValue(Nothing, Nothing)
        CommandRegistry.Register(GetType(MainForm).Assembly, GetType(CommandProcessor).Assembly)
        Main = New MainForm
        ' The program's code reaches the main window as its default instance (My.Forms.MainForm).
        Dim Forms As Object = GetType(MainForm).Assembly.GetType("CALTATEC.OBTELIN.My.MyProject").GetProperty("Forms", BindingFlags.NonPublic Or BindingFlags.Static).GetValue(Nothing)
        Forms.GetType.GetField("m_MainForm", BindingFlags.NonPublic Or BindingFlags.Public Or BindingFlags.Instance).SetValue(Forms, Main)
        Dim Events As EventHandlerList = GetType(Component).GetProperty("Events", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(Main)
        Events(GetType(Form).GetField("LoadEvent", BindingFlags.NonPublic Or BindingFlags.Static).GetValue(Nothing)) = Nothing
        Services.Main = Main
        CallPrivate(Main, "LoadServices")
        Services.License = MakeLicense(FeatureLevel)
        For Each StepName As String In {"LoadSettings", "LoadReports", "LoadCharts", "LoadToolbar"}
            CallPrivate(Main, StepName)
        Next
        Main.Show()
        Errors.Clear()
        If ErrorCloser Is Nothing Then
            ErrorCloser = New Timer With {.Interval = 150}
            AddHandler ErrorCloser.Tick, Sub()
                                             For Each F As ErrorDialog In Application.OpenForms.OfType(Of ErrorDialog).ToList
                                                 If F.Visible Then
                                                     Errors.Add(F.Message & vbLf & F.Details)
                                                     F.Close()
                                                 End If
                                             Next
                                         End Sub
            ErrorCloser.Start()
        End If
        Application.DoEvents()
        Return Main
    End Function

    ''' <summary>
    ''' Runs a command string as a toolbar button or -cmd= does, then lets the UI settle.
    ''' </summary>
    Sub Run(Command As String)
        CommandProcessor.Execute(Command)
        Application.DoEvents()
    End Sub

    Sub [Stop]()
        ' Work the test queued (a page load, a render) runs now, not in the next test's wait.
        Application.DoEvents()
        If Main IsNot Nothing Then
            For Each F As Form In Main.MdiChildren
                F.Close()
            Next
            Main.Dispose()
            Main = Nothing
        End If
        Dim QB As QBConnection = ServiceManager.GetService("QB")
        If QB IsNot Nothing Then QB.CloseConnection()
    End Sub

    Function CallPrivate(Target As Object, Name As String, ParamArray Args() As Object) As Object
        Try
            Return Target.GetType.GetMethod(Name, BindingFlags.NonPublic Or BindingFlags.Public Or BindingFlags.Instance).Invoke(Target, Args)
        Catch ex As TargetInvocationException
            Runtime.ExceptionServices.ExceptionDispatchInfo.Capture(ex.InnerException).Throw()
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Runs Body while answering the modal dialogs of type TForm it opens with Answer (which
    ''' reads or fills the dialog and closes it). Returns how many such dialogs were answered.
    ''' </summary>
    Function WithDialog(Of TForm As Form)(Answer As Action(Of TForm), Body As Action) As Integer
        Dim Count As Integer = 0
        Dim Seen As New HashSet(Of Form)
        Dim FirstSeen As New Dictionary(Of Form, Date)
        Dim Answered As New Dictionary(Of Form, Date)
        Dim Failure As Exception = Nothing
        Dim T As New Timer With {.Interval = 100}
        AddHandler T.Tick, Sub()
                               For Each F As Form In Application.OpenForms.Cast(Of Form).ToList
                                   If TypeOf F Is TForm AndAlso F.Visible AndAlso Not Seen.Contains(F) Then
                                       ' Answer once the dialog has had time to lay out its pages.
                                       If Not FirstSeen.ContainsKey(F) Then FirstSeen(F) = Now
                                       If Now.Subtract(FirstSeen(F)).TotalMilliseconds < 500 Then Continue For
                                       Seen.Add(F)
                                       Answered(F) = Now
                                       Count += 1
                                       Try
                                           Answer(DirectCast(F, TForm))
                                       Catch ex As Exception
                                           ' A failed answer must not leave the modal dialog open.
                                           Failure = ex
                                           F.Close()
                                       End Try
                                   ElseIf Answered.ContainsKey(F) AndAlso F.Modal AndAlso F.Visible AndAlso Now.Subtract(Answered(F)).TotalSeconds > 20 Then
                                       Answered.Remove(F)
                                       Failure = New Exception(F.GetType.Name & " was still open 20 s after its answer")
                                       F.Close()
                                   End If
                               Next
                           End Sub
        T.Start()
        Try
            Body()
        Finally
            T.Stop()
            T.Dispose()
        End Try
        If Failure IsNot Nothing Then Runtime.ExceptionServices.ExceptionDispatchInfo.Capture(Failure).Throw()
        Return Count
    End Function

    ''' <summary>
    ''' Pumps messages until the condition holds or the time is up.
    ''' </summary>
    Function WaitFor(Condition As Func(Of Boolean), Optional Seconds As Integer = 20) As Boolean
        Dim Until As Date = Now.AddSeconds(Seconds)
        Do Until Condition()
            If Now > Until Then Return False
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        Loop
        Return True
    End Function
End Module
