' Finds every type in the executing assembly that carries a ChartAttribute within the licensed
' feature level, and opens chart windows for those types by name. ChartList loads on first read.
' It fills _ChartList and _BuilderTypes side by side, so the attribute at index i belongs to the
' builder type at index i, and FindChart and ShowChart depend on that pairing. ShowChart reuses an
' open ChartView with the same name. Otherwise it waits for a session, creates the builder and a
' new MDI child view, and builds the chart.
Imports System.Reflection

Public Class ChartManager
    Public ReadOnly Property ChartList() As List(Of ChartAttribute)
        Get
            If _ChartList Is Nothing Then
                Load()
            End If
            Return _ChartList
        End Get
    End Property

    Public Sub ShowChart(ByVal Name As String)
        ' Views are matched by form Name, which is set to the chart's Name on creation, so a
        ' repeated request activates the open window instead of making a second one.
        For Each c As Form In Services.Main.MdiChildren
            If c.GetType() Is GetType(ChartView) AndAlso c.Name = Name Then
                c.Show()
                c.Activate()
                Return
            End If
        Next

        Dim i As Integer = FindChart(Name)
        ' ShowChart does nothing for an unknown name (index -1), for a chart above the current
        ' license level, or when the session wait fails.
        If i >= 0 AndAlso ChartList(i).FeatureLevel <= Services.License.FeatureLevel Then
            If Services.QBConnection.WaitForSession() Then ' wait until we have session before creating reports
                ' The same index is valid here because Load inserted the type at the same position
                ' as its attribute.
                Dim b As ChartBuilder = Activator.CreateInstance(_BuilderTypes(i))
                Dim v As ChartView = New ChartView
                v.Name = ChartList(i).Name
                ' If the UI config has no ChartView entry, the view is used without Init.
                Dim e As Xml.XmlElement = UIConfig.SelectSingleNode("/ui:UI/ui:Views/ui:View[@Name='ChartView']")
                If Not e Is Nothing Then
                    CType(v, IView).Init(e)
                End If
                v.Builder = b
                v.MdiParent = Services.Main
                v.BuildChart()
                v.Show()
                v.Activate()
            End If
        End If
    End Sub
    Public Function FindChart(ByVal Name As String) As Integer
        For i As Integer = 0 To ChartList.Count - 1
            If ChartList(i).Name = Name Then Return i
        Next
        Return -1
    End Function
    Private Sub Load()
        _ChartList = New List(Of ChartAttribute)
        _BuilderTypes = New List(Of Type)

        Dim CmpResults As ChartAttributeComparer = New ChartAttributeComparer

        ' Get the array of types in the assembly (this)
        Dim asm As Assembly = Assembly.GetExecutingAssembly()
        Dim types As Type() = asm.GetTypes()

        Dim t As Type
        For Each t In types
            Dim ChartAttr As ChartAttribute = Attribute.GetCustomAttribute(t, GetType(ChartAttribute))
            If Not ChartAttr Is Nothing Then
                If ChartAttr.FeatureLevel <= Services.License.FeatureLevel Then
                    ' BinarySearch keeps the list in comparer order. A miss returns the bitwise
                    ' complement of the insertion point, so -3 becomes 2. A hit means an attribute
                    ' with the same Group, Sequence and Title is already listed, so the later type
                    ' is skipped.
                    Dim i As Integer = _ChartList.BinarySearch(ChartAttr, CmpResults)
                    If i < 0 Then
                        i = Not i
                        _ChartList.Insert(i, ChartAttr)
                        _BuilderTypes.Insert(i, t)
                    End If
                End If
            End If
        Next
    End Sub
    ''' <summary>
    ''' Orders by Group, then Sequence, then Title, with Nothing sorting before any attribute.
    ''' </summary>
    Private Class ChartAttributeComparer
        Implements IComparer(Of ChartAttribute)

        Public Function Compare(ByVal x As ChartAttribute, ByVal y As ChartAttribute) As Integer Implements System.Collections.Generic.IComparer(Of ChartAttribute).Compare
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

    Private _ChartList As List(Of ChartAttribute)
    Private _BuilderTypes As List(Of Type)
End Class
