Imports System.Globalization
Imports System.Reflection
Imports System.Resources

''' <summary>
''' What the start and every screen load is there. UIConfig.xml holds every tool
''' key, menu and view the code looks up; every image it names and every formatted string is in
''' the program's resources; every form and view can be made and shown.
''' </summary>
Public Class ResourceTests
    Implements IDisposable

    Public Sub Dispose() Implements IDisposable.Dispose
        AppHost.Stop()
    End Sub

    Private Shared ReadOnly Property Res As ResourceManager
        Get
            Return New ResourceManager("CALTATEC.OBTELIN.Resources", GetType(MainForm).Assembly)
        End Get
    End Property

    ''' <summary>
    ''' Derived once from the program's code: the views that read ui:View[@Name=...] and the tool
    ''' keys each looks up in its toolbars (rv*, brv*, cv*, pv*, ContractViewSearchText).
    ''' </summary>
    Private Shared ReadOnly ViewKeys As New Dictionary(Of String, String()) From {
        {"ReportView", {"rvDateRange", "rvJobList", "rvJobChoice", "rvEndDate", "rvBudgetYear", "rvRateType", "rvRateTypeProvisional", "rvEmpDetail", "rvReportSetup", "rvViewAsReport", "rvViewAsWorksheet"}},
        {"ChartView", {"cvDateRange", "cvJobList", "cvRateType"}},
        {"BudgetReportView", {"brvDateRange", "brvJobList", "brvJobChoice", "brvAccountChoice", "brvEndDate", "brvViewAsReport", "brvViewAsWorksheet"}},
        {"CostProposalView", {"pvHighlight", "pvFreeze"}},
        {"ContractView", {"ContractViewSearchText"}},
        {"BrowserView", {}},
        {"CostAllocationWorkbook", {}}}

    ''' <summary>The menus MainForm fills (Reports, Charts) and HomeView shows.</summary>
    Private Shared ReadOnly MenuIds As String() = {"Reports", "Charts", "Setup", "Tools", "Help"}

    <Fact>
    Public Sub UIConfigHoldsEveryKeyTheCodeLooksUpAndEveryImageItNames()
        GetType(UIConfig).GetField("_Document", BindingFlags.NonPublic Or BindingFlags.Static).SetValue(Nothing, Nothing)
        Dim Missing As New List(Of String)
        For Each Id As String In MenuIds
            If UIConfig.SelectSingleNode("//ui:Menu[@id='{0}']", Id) Is Nothing Then Missing.Add("Menu " & Id)
        Next
        For Each V In ViewKeys
            Dim View As Xml.XmlElement = UIConfig.SelectSingleNode("/ui:UI/ui:Views/ui:View[@Name='{0}']", V.Key)
            If View Is Nothing OrElse UIConfig.SelectSingleNode(View, "ui:Toolbars") Is Nothing Then Missing.Add("View " & V.Key) : Continue For
            For Each Key As String In V.Value
                If UIConfig.SelectSingleNode(View, "ui:Toolbars//*[@id='{0}']", Key) Is Nothing Then Missing.Add(V.Key & "/" & Key)
            Next
        Next
        Dim Images As New SortedSet(Of String)
        For Each A As Xml.XmlAttribute In UIConfig.SelectNodes("//@Image")
            Images.Add(A.Value)
        Next
        Assert.NotEmpty(Images)
        For Each Name As String In Images
            For Each Size As String In {"_16", "_32"}
                If Not TypeOf Res.GetObject(Name & Size) Is Drawing.Image Then Missing.Add("image " & Name & Size)
            Next
        Next
        Assert.Empty(Missing)
    End Sub

    ''' <summary>
    ''' Every resource string with {n} placeholders is one the code formats, with the number of
    ''' arguments its callers pass (derived once from the String.Format calls).
    ''' </summary>
    <Fact>
    Public Sub EveryFormattedStringTakesTheArgumentsItsCallersPass()
        Dim Callers As New Dictionary(Of String, Integer) From {
            {"ActivationLicenseWarning", 1}, {"ActivationTrialWarning", 1}, {"ActivationWrongCompany", 2},
            {"DeleteBudgetJob", 1}, {"PromptDeleteBudget", 1}, {"QBCheckError", 1}}
        Dim Failed As New List(Of String)
        Dim Formatted As New List(Of String)
        For Each E As DictionaryEntry In Res.GetResourceSet(CultureInfo.InvariantCulture, True, True)
            Dim Text As String = TryCast(E.Value, String)
            If Text Is Nothing OrElse Not Text Like "*{#*}*" Then Continue For
            Formatted.Add(E.Key)
            If Not Callers.ContainsKey(E.Key) Then Failed.Add(E.Key & ": no caller formats it") : Continue For
            Try
                String.Format(Text, Enumerable.Repeat(Of Object)("x", Callers(E.Key)).ToArray)
            Catch ex As FormatException
                Failed.Add(E.Key & ": " & ex.Message)
            End Try
        Next
        Assert.Empty(Failed)
        Assert.Equal(Callers.Keys.OrderBy(Function(k) k), Formatted.OrderBy(Function(k) k))
        Assert.NotEqual("", Res.GetString("MinQBVersion"))
    End Sub

    ''' <summary>Made only with what their callers set first (a budget file, the budget and its rows).</summary>
    Private Shared ReadOnly NeedArguments As String() = {"MainForm", "BudgetView", "CopyEmployeeSettingsDialog", "CopyEmployeeTransactionDialog"}


    ''' <summary>
    ''' Every Form and UserControl of the program with a parameterless constructor is created,
    ''' shown and closed behind the licence check; modal UI a form opens by itself is closed and
    ''' named. MainForm is left out: AppHost.Start makes and shows it. UpdateCheck gets an idle
    ''' Updater: with none it starts a check on Load, and closing it mid-check ends the process
    ''' (Updater_StatusChange calls Invoke on the disposed dialog from a pool thread).
    ''' CostAllocationWorkbook on the unconfigured sample model shows "Formula in a cell ... is part
    ''' of a cycle" (the SpreadsheetGear stand-in's Value throws ClosedXML's cycle error): reported,
    ''' tolerated here as it is no resource error.
    ''' </summary>
    <Fact>
    Public Sub EveryFormAndViewCanBeCreatedShownAndClosed()
        AppHost.Start()
        Dim Failures As New List(Of String)
        Dim Made As New List(Of String)
        Dim Answered As New List(Of String)
        Dim Current As String = ""
        Dim Types = GetType(MainForm).Assembly.GetTypes.Where(
            Function(T) Not T.IsAbstract AndAlso Not T.ContainsGenericParameters AndAlso Not NeedArguments.Contains(T.Name) AndAlso
                (GetType(Form).IsAssignableFrom(T) OrElse GetType(UserControl).IsAssignableFrom(T)) AndAlso
                T.GetConstructor(Type.EmptyTypes) IsNot Nothing).OrderBy(Function(T) T.Name).ToList
        Assert.NotEmpty(Types)
        ' Error dialogs are closed and noted by AppHost (Errors); other modal UI is closed here.
        AppHost.WithDialog(Of Form)(
            Sub(F)
                If F.Modal AndAlso TypeOf F IsNot ErrorDialog Then Answered.Add(Current & ": " & F.GetType.Name) : F.Close()
            End Sub,
            Sub()
                For Each T As Type In Types
                    Current = T.Name
                    Dim Seen As Integer = AppHost.Errors.Count
                    Dim Host As Form = Nothing
                    Try
                        Dim C As Control = Activator.CreateInstance(T)
                        If TypeOf C Is UpdateCheck Then CType(C, UpdateCheck).UpdateProcessor = New Updater
                        Host = If(TryCast(C, Form), New Form)
                        If Host IsNot C Then Host.Controls.Add(C)
                        Host.Show()
                        Dim Until As Date = Now.AddMilliseconds(300)
                        AppHost.WaitFor(Function() Now > Until)
                        Host.Close()
                        Application.DoEvents()
                        Made.Add(T.Name)
                    Catch ex As Exception
                        Dim Inner As Exception = If(TypeOf ex Is TargetInvocationException AndAlso ex.InnerException IsNot Nothing, ex.InnerException, ex)
                        Failures.Add(T.Name & ": " & Inner.GetType.Name & ": " & Inner.Message)
                    Finally
                        If Host IsNot Nothing Then Host.Dispose()
                    End Try
                    If Services.QBConnection Is Nothing OrElse AppHost.Main.IsDisposed Then Failures.Add(T.Name & " shut the main window down") : Exit For
                    Dim Name As String = T.Name
                    Failures.AddRange(AppHost.Errors.Skip(Seen).Where(Function(e) Not (Name = "CostAllocationWorkbook" AndAlso e.StartsWith("Formula in a cell"))).Select(Function(e) Name & " showed the error: " & e))
                Next
            End Sub)
        Assert.True(Failures.Count = 0, String.Join(vbLf, Failures) & vbLf & "Answered: " & String.Join(", ", Answered))
        Assert.Contains("HomeView", Made)
        Assert.Contains("ReportView", Made)
    End Sub
End Class
