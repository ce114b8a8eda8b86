' Finds every type in the executing assembly that carries a ReportAttribute and passes ShouldShow,
' keeps them sorted, and opens report windows or creates report builders by name. ReportList loads
' on first read. It fills _ReportList and _BuilderTypes side by side, so the attribute at index i
' belongs to the builder type at index i, and FindReport, GetReportType, CreateReport and
' ShowReport all rely on that. ShowReport returns an open ReportView with the same name if there
' is one, and otherwise builds a new MDI child view. CreateReport returns a builder alone, without
' any window.
Imports System.Reflection

Public Class ReportManager
    Public ReadOnly Property ReportList() As List(Of ReportAttribute)
        Get
            If _ReportList Is Nothing Then
                Load()
            End If
            Return _ReportList
        End Get
    End Property

    ''' <summary>Display report report or show it if already visible</summary>
    Public Function ShowReport(ByVal Name As String) As ReportView
        ' Views are matched by form Name, which is set to the report's Name on creation, so a
        ' repeated call returns the open window.
        For Each c As Form In Services.Main.MdiChildren
            If c.GetType() Is GetType(ReportView) AndAlso c.Name = Name Then
                c.Show()
                c.Activate()
                Return c
            End If
        Next

        Dim i As Integer = FindReport(Name)
        ' Callers get Nothing for an unknown name, for a report above the current license level,
        ' or when the session wait fails.
        If (i < 0) OrElse (ReportList(i).FeatureLevel > Services.License.FeatureLevel) Then
            Return Nothing
        Else
            If Services.QBConnection.WaitForSession() = False Then Return Nothing ' wait until we have session before creating reports

            ' This is the same index as ReportList(i) because Load inserted both at one position.
            Dim b As Report = Activator.CreateInstance(_BuilderTypes(i))
            Dim v As ReportView = New ReportView
            v.Name = ReportList(i).Name
            Dim e As Xml.XmlElement = UIConfig.SelectSingleNode("/ui:UI/ui:Views/ui:View[@Name='ReportView']")
            If Not e Is Nothing Then
                CType(v, IView).Init(e)
            End If
            v.Builder = b
            v.MdiParent = Services.Main
            v.BuildReport()
            v.Show()
            v.Activate()
            Return v
        End If
    End Function

    ''' <summary>Get type for report builder</summary>
    Public Function GetReportType(ByVal Name As String) As Type
        ' Only reports that passed ShouldShow when the list loaded can be found; any other name
        ' gives Nothing.
        Dim i As Integer = FindReport(Name)
        If i >= 0 Then
            Return _BuilderTypes(i)
        End If
        Return Nothing
    End Function

    ''' <summary>Create report builder object</summary>
    Public Function CreateReport(ByVal Name As String) As Report
        Dim t As Type = GetReportType(Name)
        If t Is Nothing Then
            Return Nothing
        Else
            Return Activator.CreateInstance(t)
        End If
    End Function

    ''' <summary>Find report index in array</summary>
    Public Function FindReport(ByVal Name As String) As Integer
        For i As Integer = 0 To ReportList.Count - 1
            If ReportList(i).Name = Name Then Return i
        Next
        Return -1
    End Function
    Private Sub Load()
        _ReportList = New List(Of ReportAttribute)
        _BuilderTypes = New List(Of Type)

        Dim CmpResults As ReportAttributeComparer = New ReportAttributeComparer
        ' Get the array of types in the assembly (this)
        Dim asm As Assembly = Assembly.GetExecutingAssembly()
        Dim types As Type() = asm.GetTypes()

        Dim t As Type
        For Each t In types
            Dim reportAttr As ReportAttribute = Attribute.GetCustomAttribute(t, GetType(ReportAttribute))
            If Not reportAttr Is Nothing AndAlso ShouldShow(reportAttr) Then
                ' A miss returns the complement of the insertion point, which keeps the list in
                ' comparer order. A hit means the same Group, Sequence and Title is already
                ' listed, so the later type is skipped.
                Dim i As Integer = _ReportList.BinarySearch(reportAttr, CmpResults)
                If i < 0 Then
                    i = Not i
                    _ReportList.Insert(i, reportAttr)
                    _BuilderTypes.Insert(i, t)
                End If
            End If
        Next
    End Sub
    ''' <summary>
    ''' The license level is checked first. A retired report is listed only when its setting, named
    ''' "ShowRetiredReport_" plus the report Name, is true. Each retired report therefore needs that
    ''' setting defined, because reading an undefined My.Settings key raises an exception.
    ''' </summary>
    Private Function ShouldShow(ByVal Report As ReportAttribute) As Boolean
        If Report.FeatureLevel > Services.License.FeatureLevel Then
            Return False
        ElseIf Report.IsRetired Then
            If Not My.Settings("ShowRetiredReport_" & Report.Name) Then Return False
        End If
        Return True
    End Function
    ''' <summary>
    ''' Orders by Group, then Sequence, then Title, with Nothing sorting before any attribute.
    ''' </summary>
    Private Class ReportAttributeComparer
        Implements IComparer(Of ReportAttribute)

        Public Function Compare(ByVal x As ReportAttribute, ByVal y As ReportAttribute) As Integer Implements System.Collections.Generic.IComparer(Of ReportAttribute).Compare
            If x Is y Then
                Return 0
            ElseIf x Is Nothing Then
                Return -1
            ElseIf y Is Nothing Then
                Return 1
            ElseIf x.Group <> y.Group Then
                Return x.Group - y.Group
            ElseIf x.Sequence <> y.Sequence Then
                Return x.Sequence - y.Sequence
            Else
                Return String.Compare(x.Title, y.Title)
            End If
        End Function
    End Class

    Private _ReportList As List(Of ReportAttribute)
    Private _BuilderTypes As List(Of Type)
End Class
