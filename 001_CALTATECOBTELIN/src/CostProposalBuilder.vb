' Builds a cost-proposal workbook in which each schedule object is given its own worksheet. Build
' first calculates rates and loads data. It then reads the embedded schedule XML and creates
' schedules from the model's cost pools, from a fixed list and from the XML entries marked for
' inclusion. Each schedule gets a sheet, copied from a template workbook when one matches its
' name, and all schedules are built in calculation order. AddSchedule and RemoveSchedule change
' the set afterward under the view's lock, re-sorting sheets and rebuilding affected schedules and
' the table of contents.
Imports System.Text.RegularExpressions
''' <summary>
''' Orders schedules for building rather than for display: a Nothing schedule sorts before any
''' other, then lower CalcOrder comes first, and ties fall back to a culture-aware, case-sensitive
''' comparison of Key.
''' </summary>
Public Class CalcOrderSorter
    Implements IComparer(Of Schedule)

    Public Function Compare(x As Schedule, y As Schedule) As Integer Implements IComparer(Of Schedule).Compare
        If x Is Nothing Then
            If y Is Nothing Then Return 0 Else Return -1
        Else
            If y Is Nothing Then Return 1
        End If

        ' A negative difference puts x first; for example, CalcOrder 2 against 5 gives -3.
        Dim result As Integer = x.CalcOrder - y.CalcOrder

        If result = 0 Then
            Return String.Compare(x.Key, y.Key)
        Else
            Return result
        End If
    End Function
End Class

''' <summary>
''' Passes an empty string to the base constructor and builds only a title, with gridlines turned
''' off through the ShowGridlines override.
''' </summary>
Public Class SupplC
    Inherits Schedule
    Public Sub New()
        MyBase.New("")
    End Sub

    Public Overrides ReadOnly Property ShowGridlines() As Boolean
        Get
            Return False
        End Get
    End Property

    ''' <summary>
    ''' Marking the schedule built here lets the build machinery treat this title-only sheet as
    ''' complete.
    ''' </summary>
    Public Overrides Sub Build()
        WriteTitle()
        SetGridlines()
        _Built = True
    End Sub
End Class

Public Class CostProposalBuilder
    Private _ProposalDate As Date = Now
    Private _DateRange As DateRange
    Private _Owner As CostProposalView
    Private _Workbook As SpreadsheetGear.IWorkbook
    Private _Schedules As List(Of Schedule)
    Private _Template As SpreadsheetGear.IWorkbook
    Private _ScheduleInfo As Xml.XmlElement
    Private _NamespaceManager As Xml.XmlNamespaceManager
    Private _Highlighting As Boolean
    ''' <summary>
    ''' Matches an optional "Sched" or "Suppl" prefix, then uppercase letters, an optional hyphen
    ''' and optional digits; for example, "SchedG1" splits into "Sched", "G" and "1".
    ''' </summary>
    Private rxName As New Regex("^(Sched|Suppl)?([A-Z]+)-?(\d*)$")

    Public ReadOnly Property NamespaceManager() As Xml.XmlNamespaceManager
        Get
            Return _NamespaceManager
        End Get
    End Property

    Public ReadOnly Property ScheduleInfo() As Xml.XmlElement
        Get
            Return _ScheduleInfo
        End Get
    End Property

    Public Property DateRange() As DateRange
        Get
            Return _DateRange
        End Get
        Set(ByVal Value As DateRange)
            _DateRange = Value
        End Set
    End Property

    Public Property ProposalDate() As Date
        Get
            Return _ProposalDate
        End Get
        Set(ByVal value As Date)
            _ProposalDate = value
        End Set
    End Property

    Public Property Owner() As CostProposalView
        Get
            Return _Owner
        End Get
        Set(ByVal value As CostProposalView)
            _Owner = value
        End Set
    End Property

    Public ReadOnly Property Schedules() As List(Of Schedule)
        Get
            Return _Schedules
        End Get
    End Property

    Public ReadOnly Property Workbook() As SpreadsheetGear.IWorkbook
        Get
            Return _Workbook
        End Get
    End Property

    ''' <summary>
    ''' Fetched from the service manager on every access rather than cached, so all callers see
    ''' whichever model is currently registered.
    ''' </summary>
    Public ReadOnly Property Model() As CostModel
        Get
            Return ServiceManager.GetService("Model")
        End Get
    End Property

    ''' <summary>
    ''' Rates for the current DateRange must exist before any schedule is built, and job account
    ''' data is loaded for the same range.
    ''' </summary>
    Private Sub Calculate()
        Model.CalculateRates(DateRange, RateTypeEnum.Actual)

        Dim q = New JobAccountQuery With {.DateRange = DateRange}
        q.LoadData()
    End Sub

    ''' <summary>
    ''' The order matters: LoadScheduleInfo supplies the XML that CreateSchedules reads, and
    ''' CreateWorkbook needs the finished schedule list to make one sheet per schedule.
    ''' </summary>
    Public Sub Build()
        Calculate()
        LoadScheduleInfo()
        CreateSchedules()
        CreateWorkbook()
        BuildSchedules()

        Workbook.Sheets(0).Select()

        ' The view is refreshed only after every sheet has been built.
        Owner.wv.Refresh()
    End Sub

    ''' <summary>
    ''' Registers the document's root namespace under the prefix "s" so that the XPath queries
    ''' elsewhere ("s:Schedule") match the namespaced elements.
    ''' </summary>
    Private Sub LoadScheduleInfo()

        Dim xdoc = ResourceLoader.GetResourceDocument("CostProposalSchedules.xml")
        _ScheduleInfo = xdoc.DocumentElement
        _NamespaceManager = New Xml.XmlNamespaceManager(xdoc.NameTable)
        _NamespaceManager.AddNamespace("s", _ScheduleInfo.NamespaceURI)

    End Sub

    Private Sub CreateSchedules()

        _Schedules = New List(Of Schedule)

        'hidden schedules
        Schedules.Add(New TOC())
        Schedules.Add(New SchedA())

        'gl-type schedules
        Dim gs As PoolBasedSchedule = Nothing
        ' Counts schedules of each name created from pools. The first schedule of a name gets
        ' Sequence 0 and each later one the next number, so three SchedC pools yield sequences 0,
        ' 1 and 2.
        Dim multiples As New Dictionary(Of String, Integer)

        For Each pool As CostPool In Model.CostPools
            Select Case pool.PoolType
                Case PoolTypeEnum.SchedG
                    gs = New SchedG()
                Case PoolTypeEnum.SchedB
                    gs = New SchedB()
                ' Both of these pool types map to SchedC, so they share one sequence counter.
                Case PoolTypeEnum.SchedCS, PoolTypeEnum.SchedCF
                    gs = New SchedC()
                Case PoolTypeEnum.SchedD
                    gs = New SchedD()
                Case Else
                    gs = Nothing
            End Select

            If gs IsNot Nothing Then

                gs.Pool = pool

                If multiples.ContainsKey(gs.Name) Then
                    multiples(gs.Name) += 1
                Else
                    multiples.Add(gs.Name, 0)
                End If
                gs.Sequence = multiples(gs.Name)

                _Schedules.Add(gs)
            End If
        Next

        'standard schedules
        Schedules.Add(New SchedE())
        Schedules.Add(New SchedH())
        Schedules.Add(New SchedH1())
        For Each node As Xml.XmlElement In ScheduleInfo.SelectNodes("s:Schedule", NamespaceManager)
            Dim schedName As String = node.GetAttribute("Name")
            ' An XML schedule is added only if it is marked Include="true" and no schedule of that
            ' name already exists, which avoids duplicating pool-based or fixed schedules.
            If node.GetAttribute("Include") = "true" AndAlso GetSchedules(schedName).Count = 0 Then
                Dim s = CreateSchedule(node)
                If s IsNot Nothing Then
                    Schedules.Add(s)
                End If
            End If
        Next


        'Kinda hacky way of handling multiples, but it works ok.
        ' If I were doing it over again I'd put the generation logic
        ' in the XML file, including a "multiples" flag...
        Dim hasmult As New Dictionary(Of String, Integer)
        ' Unlike the pool counter, this tally covers every schedule, including the fixed and XML
        ' ones, and starts at 1.
        For Each s In Schedules
            If hasmult.ContainsKey(s.Name) Then
                hasmult(s.Name) += 1
            Else
                hasmult.Add(s.Name, 1)
            End If
        Next


        'Sort it all
        _Schedules.Sort(New ScheduleSorter)

        'load information from xml
        For i As Integer = 0 To Schedules.Count - 1
            Dim s = Schedules(i)
            ' Any name that appears more than once flags all of its schedules as multiples.
            If hasmult(s.Name) > 1 Then s.HasMultiples = True
            s.Builder = Me
            ' Builder must be assigned before LoadInfo, which can reach back through it for
            ' ScheduleInfo and NamespaceManager.
            s.LoadInfo()
        Next
    End Sub

    ''' <summary>
    ''' Sizes a new workbook to hold one sheet per schedule and names each sheet by its schedule's
    ''' caption, matching sheets to schedules by index.
    ''' </summary>
    Private Sub CreateWorkbook_OLD()
        Dim [set] = SpreadsheetGear.Factory.GetWorkbookSet()
        [set].DefaultFontName = "Arial"
        [set].DefaultFontSize = 8.25
        [set].SheetsInNewWorkbook = Schedules.Count
        _Workbook = [set].Workbooks.Add()
        Workbook.PrecisionAsDisplayed = False

        For i As Integer = 0 To Schedules.Count - 1
            'create a good name for the sheet (use caption for now)..
            Workbook.Worksheets(i).Name = Schedules(i).Caption
            Schedules(i).Worksheet = Workbook.Worksheets(i)
        Next
    End Sub

    Private Sub CreateWorkbook()
        Dim [set] = SpreadsheetGear.Factory.GetWorkbookSet()
        ' The new workbook starts with a single default sheet, which is removed once every
        ' schedule has its own sheet.
        [set].SheetsInNewWorkbook = 1

        _Template = [set].Workbooks.OpenFromStream(ResourceLoader.GetResourceStream("ICTEMPLATE.XLSX"))
        _Workbook = [set].Workbooks.Add()

        ' Styles in both the template and the output workbook take the font set in the application
        ' settings, so copied template sheets and new sheets look alike.
        For Each style As SpreadsheetGear.IStyle In _Template.Styles
            style.Font.Name = My.Settings.FontName
            style.Font.Size = My.Settings.FontSize
        Next
        For Each style As SpreadsheetGear.IStyle In _Workbook.Styles
            style.Font.Name = My.Settings.FontName
            style.Font.Size = My.Settings.FontSize
        Next

        For Each s As Schedule In Schedules

            ' If a sheet with this caption already exists (compared without regard to case), the
            ' schedule reuses it instead of getting a new one.
            Dim index As Integer = IndexOfWorksheet(s.Caption)

            If index < 0 Then
                'create form template
                Dim template = GetTemplateWorksheet(s.Name)

                If template Is Nothing Then
                    s.Worksheet = Workbook.Worksheets.Add()
                    s.Worksheet.Name = s.Caption
                Else
                    ' Copying from the template keeps its preset layout; the sheet's position is
                    ' corrected later by SortSheets.
                    s.Worksheet = template.CopyBefore(Workbook.Worksheets(0))
                    s.Worksheet.Name = s.Caption
                End If
            Else
                s.Worksheet = Workbook.Worksheets(index)
            End If
        Next

        'kill default worksheet (delete causes exceptions)
        Dim index1 = IndexOfWorksheet("Sheet1")
        ' Only a sheet named "Sheet1", compared without regard to case, is removed.
        If index1 >= 0 Then Workbook.Worksheets(index1).Delete()

        SortSheets()
    End Sub

    ''' <summary>
    ''' Returns the index of the first sheet whose name matches Key without regard to case, or -1
    ''' when none matches.
    ''' </summary>
    Private Function IndexOfWorksheet(ByVal Key As String) As Integer
        For i As Integer = 0 To Workbook.Worksheets.Count - 1
            If String.Compare(Workbook.Worksheets(i).Name, Key, True) = 0 Then Return i
        Next

        Return -1
    End Function

    ''' <summary>
    ''' Matches template sheets by schedule Name, not Caption. Before returning, it applies the
    ''' configured font and selects cell A1 so that copies inherit both.
    ''' </summary>
    Private Function GetTemplateWorksheet(ByVal Key As String) As SpreadsheetGear.IWorksheet
        For Each ws As SpreadsheetGear.IWorksheet In _Template.Worksheets
            If String.Compare(ws.Name, Key, True) = 0 Then
                ws.Range.Font.Name = My.Settings.FontName
                ws.Range.Font.Size = My.Settings.FontSize
                ws.Cells(0, 0).Select()
                Return ws
            End If
        Next
        Return Nothing
    End Function


    ''' <summary>
    ''' Moves each schedule's sheet directly after the previous one, so the workbook's tab order
    ''' follows the Schedules list; with fewer than two schedules nothing moves.
    ''' </summary>
    Private Sub SortSheets()
        For i As Integer = 1 To Schedules.Count - 1
            Schedules(i).Worksheet.MoveAfter(Schedules(i - 1).Worksheet)
        Next
    End Sub

    Private Sub BuildSchedules()
        ' Sorting a copy leaves the display order of Schedules, and therefore the tab order,
        ' untouched.
        Dim sorted As New List(Of Schedule)(Schedules)
        sorted.Sort(New CalcOrderSorter)

        For Each s As Schedule In sorted
            s.Build()
        Next
    End Sub

    ''' <summary>
    ''' Collects every schedule with exactly this Name, using a case-sensitive comparison; the
    ''' result is an empty list when none match.
    ''' </summary>
    Private Function GetSchedules(ByVal Name As String) As List(Of Schedule)
        Dim result As New List(Of Schedule)
        For Each s As Schedule In Schedules
            If s.Name = Name Then result.Add(s)
        Next
        Return result
    End Function

    ''' <summary>
    ''' Looks up the key formed by appending Sequence to Name; for example, ("SchedG", 1) searches
    ''' for the key "SchedG1".
    ''' </summary>
    Public Function GetSchedule(ByVal Name As String, Optional ByVal Sequence As Integer = 0) As Schedule
        Return GetScheduleByKey(Name & Sequence)
    End Function

    Public Function GetScheduleByKey(ByVal Key As String) As Schedule
        For Each s As Schedule In Schedules
            If s.Key = Key Then Return s
        Next
        Return Nothing
    End Function

    'Find the schedule associated with a pool.  If Names is provided,
    ' restrict the search to schedules with those names.
    Public Function GetScheduleForPool(ByVal Pool As CostPool, Optional ByVal Names As String = "") As Schedule

        ' The loop variable is typed Object, so Name and the Pool property are resolved at run
        ' time, and schedules without a Pool property are skipped.
        For Each s As Object In Schedules

            'name may not be provided
            If Not String.IsNullOrEmpty(Names) AndAlso Not Names.Contains(s.Name) Then Continue For

            'does this schedule have an associated pool?
            Dim prop = s.GetType.GetProperty("Pool")
            If prop Is Nothing Then Continue For

            ' Pools are compared by reference, so the schedule must hold this exact CostPool
            ' instance.
            If prop.GetValue(s, Nothing) Is Pool Then Return s
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' This is called for each DependsOn name. It adds the named schedule only when none with that
    ''' name exists and the XML lists it, which can recurse through AddSchedule.
    ''' </summary>
    Private Sub EnsureSchedule(ByVal Name As String)
        'Add or rebuild schedule(s) with this name
        If HasAnySchedule(Name) Then Return

        ' The name is placed directly inside the XPath predicate, so it must match the XML Name
        ' attribute exactly.
        Dim Node As Xml.XmlElement = CType(_ScheduleInfo.SelectSingleNode(String.Format("s:Schedule[@Name='{0}']", Name), NamespaceManager), Xml.XmlElement)
        If Node IsNot Nothing Then
            AddSchedule(Node)
        End If
    End Sub

    Public Sub AddSchedule(ByVal Node As Xml.XmlElement)

        Owner.wv.GetLock()
        Try

        Dim name As String = Node.GetAttribute("Name")

        ' Each SchedG1 takes its Sequence from its position in the SchedG list and copies that
        ' schedule's HasMultiples flag; if there are no SchedG schedules, nothing is added.
        If name = "SchedG1" Then   'SchedG type schedules are created in groups, one for each SchedG

            'create a SchedG1 for each SchedG
            Dim gscheds As List(Of Schedule) = GetSchedules("SchedG")
            If gscheds.Count > 0 Then
                For i As Integer = 0 To gscheds.Count - 1
                    Dim sched As SchedG1 = CreateSchedule(Node, 0)
                    sched.ScheduleG = gscheds(i)
                    sched.Sequence = i
                    sched.HasMultiples = gscheds(i).HasMultiples
                    AssignSheet(sched)
                    AddToSchedules(sched)
                    BuildSchedule(sched)
                Next

            End If

        ElseIf name.StartsWith("SupplA") Then 'fix date range
            ' Before the first SupplA is added, rates are recalculated for the date range shifted
            ' by -1 year.
            If Not HasAnySchedule(GetType(SupplA)) Then
                Model.CalculateRates(DateUtil.ShiftYear(DateRange, -1), RateTypeEnum.Actual)
            End If
            AddStandardSchedule(Node)
        Else        'all other schedules are added singly.

            AddStandardSchedule(Node)

        End If

        Finally
            Owner.wv.ReleaseLock()
        End Try
    End Sub

    ''' <summary>
    ''' An instance is made only when a type of the resolved name exists and has a parameterless
    ''' constructor; Sequence and Builder are set before LoadInfo runs.
    ''' </summary>
    Private Function CreateSchedule(ByVal Node As Xml.XmlElement, Optional ByVal Sequence As Integer = 0) As Schedule
        Dim name As String = Node.GetAttribute("Name")
        Dim typeName As String = Node.GetAttribute("Type")

        ' With no Type attribute the Name is used, and an unqualified Type gets this class's
        ' namespace; e.g. Name "SchedE" with no Type looks up "CALTATEC.OBTELIN.SchedE". Only the
        ' executing assembly is searched, and an unknown type returns Nothing.
        If String.IsNullOrEmpty(typeName) Then typeName = Me.GetType.Namespace & "." & name _
        Else If Not typeName.Contains(".") Then typeName = Me.GetType.Namespace & "." & typeName

        'create and initialize schedule
        Dim schedtype As Type = Reflection.Assembly.GetExecutingAssembly.GetType(typeName)
        If schedtype Is Nothing Then Return Nothing

        Dim sched As Schedule = Activator.CreateInstance(schedtype)

        sched.Sequence = Sequence
        sched.Builder = Me
        sched.LoadInfo()

        Return sched
    End Function

    ''' <summary>
    ''' Gives a new schedule the next sequence number for its name. With no existing schedule it
    ''' gets 0; with one, both become multiples and the new one gets 1; with two, it gets 2.
    ''' </summary>
    Private Sub AssignSequence(ByVal Schedule As Schedule)
        'with multiples need to figure out where sequence
        Dim scheds As List(Of Schedule) = GetSchedules(Schedule.Name)
        If scheds.Count = 0 Then
            Schedule.Sequence = 0
            Schedule.HasMultiples = False
        ElseIf scheds.Count = 1 Then
            scheds(0).HasMultiples = True
            Schedule.Sequence = 1
            Schedule.HasMultiples = True
        Else
            Schedule.Sequence = scheds.Count
            Schedule.HasMultiples = True
        End If
    End Sub

    ''' <summary>
    ''' Unlike CreateWorkbook, this always makes a fresh sheet and never reuses one with the same
    ''' caption.
    ''' </summary>
    Private Sub AssignSheet(ByVal Schedule As Schedule)
        Dim template = GetTemplateWorksheet(Schedule.Name)
        If template Is Nothing Then
            Schedule.Worksheet = Workbook.Worksheets.Add()
        Else
            Schedule.Worksheet = template.CopyBefore(Workbook.Worksheets(0))
        End If
        Schedule.Worksheet.Name = Schedule.Caption
    End Sub

    ''' <summary>
    ''' After the list is re-sorted and the sheets reordered, the schedule found under the key
    ''' "_TOC" is rebuilt so the contents reflect the addition.
    ''' </summary>
    Private Sub AddToSchedules(ByVal Schedule As Schedule)
        Schedules.Add(Schedule)
        Schedules.Sort(New ScheduleSorter)
        SortSheets()
        GetScheduleByKey("_TOC").Build()
    End Sub
    ''' <summary>
    ''' Builds the schedule, reapplies highlighting if it is switched on, then recursively rebuilds
    ''' every schedule named in AffectsSchedules. There is no visited set, so a schedule reached by
    ''' two paths is built twice.
    ''' </summary>
    Private Sub BuildSchedule(ByVal Schedule As Schedule)
        Schedule.Build()
        If _Highlighting Then Schedule.Highlight()

        'build dependents!
        For Each nm As String In Schedule.AffectsSchedules
            For Each s As Schedule In GetSchedules(nm)
                BuildSchedule(s)
            Next
        Next
    End Sub
    Private Sub AddStandardSchedule(ByVal Node As Xml.XmlElement)
        'If this schedule depends on others, make sure those are available first
        If Not String.IsNullOrEmpty(Node.GetAttribute("DependsOn")) Then
            ' Dependency names are split on commas without trimming, so each entry is used exactly
            ' as written.
            For Each d As String In Node.GetAttribute("DependsOn").Split(","c)
                EnsureSchedule(d)
            Next
        End If

        Dim sched = CreateSchedule(Node)
        If sched IsNot Nothing Then
            AssignSequence(sched)
            AssignSheet(sched)
            AddToSchedules(sched)
            BuildSchedule(sched)
        End If
    End Sub

    ''' <summary>
    ''' Removes every schedule with this Name and deletes its sheet. The names they affect are
    ''' collected first, without duplicates, so the surviving dependents and the contents can be
    ''' rebuilt afterward.
    ''' </summary>
    Public Sub RemoveSchedule(ByVal Name As String)

        Owner.wv.GetLock()
        Try

        Dim affects As New List(Of String)
        Dim scheds As List(Of Schedule) = GetSchedules(Name)
        For Each s As Schedule In scheds
            For Each name1 As String In s.AffectsSchedules
                If Not affects.Contains(name1) Then affects.Add(name1)
            Next
            Schedules.Remove(s)
            s.Worksheet.Delete()
        Next

        'rebuild dependents
        For Each name1 As String In affects
            For Each s As Schedule In GetSchedules(name1)
                BuildSchedule(s)
            Next
        Next

        GetScheduleByKey("_TOC").Build()

        Finally
            Owner.wv.ReleaseLock()
        End Try
    End Sub

    Public Function HasAnySchedule(ByVal Name As String) As Boolean
        For Each s As Schedule In Schedules
            If s.Name = Name Then Return True
        Next

        Return False
    End Function

    ''' <summary>
    ''' Counts subclasses as well, because IsAssignableFrom accepts derived types.
    ''' </summary>
    Public Function HasAnySchedule(ByVal ScheduleType As Type) As Boolean
        For Each s As Schedule In Schedules
            If ScheduleType.IsAssignableFrom(s.GetType) Then Return True
        Next

        Return False
    End Function

    ''' <summary>
    ''' Rates are recalculated before the lock is taken. Clearing Built on every schedule then
    ''' forces BuildSchedules to rebuild them all in calculation order.
    ''' </summary>
    Public Sub Rebuild()
        Calculate()

        Owner.wv.GetLock()
        Try

        For Each s As Schedule In Schedules
            s.Built = False
        Next

        BuildSchedules()

        Owner.wv.Refresh()

        Finally
            Owner.wv.ReleaseLock()
        End Try
    End Sub

    Public Sub Highlight()

        Owner.wv.GetLock()

        For Each s In Schedules
            s.Highlight()
        Next

        ' With this flag set, BuildSchedule also highlights schedules that are added or rebuilt
        ' later.
        _Highlighting = True

        Owner.wv.ReleaseLock()
    End Sub

    Public Sub ClearHighlight()
        Owner.wv.GetLock()

        For Each s In Schedules
            s.ClearHighlight()
        Next

        _Highlighting = False
        Owner.wv.ReleaseLock()
    End Sub

    'Turn a schedule name into a caption.
    ' Default format is "Sched A-1" for SchedA1
    ' Long format is "Schedule G-1" for SchedG1
    Public Function NameToCaption(ByVal Name As String, Optional ByVal LongFormat As Boolean = False) As String
        ' A name the pattern cannot match, such as "_TOC", is returned unchanged. "SupplC" gives
        ' "Suppl C", or "Supplemental C" in the long format.
        Dim m = rxName.Match(Name)
        If Not m.Success Then Return Name

        Dim sb As New Text.StringBuilder
        If m.Groups(1).Success Then
            If LongFormat Then
                If m.Groups(1).Value = "Suppl" Then
                    sb.Append("Supplemental")
                Else
                    sb.Append("Schedule")
                End If
            Else
                sb.Append(m.Groups(1).Value)
            End If
            sb.Append(" ")
        End If
        sb.Append(m.Groups(2).Value)
        ' A name without digits, such as "SchedE", gets no hyphen and becomes "Sched E".
        If m.Groups(3).Success AndAlso Not String.IsNullOrEmpty(m.Groups(3).Value) Then
            sb.Append("-")
            sb.Append(m.Groups(3).Value)
        End If
        Return sb.ToString()
    End Function
End Class
