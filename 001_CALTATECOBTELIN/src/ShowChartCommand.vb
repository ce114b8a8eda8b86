' Forwards a chart request by name to the ChartManager service and does nothing if that service is
' absent. A second, private routine builds the chart directly. It reuses or creates a ChartView
' child, creates a ChartBuilder from the type name by reflection, copies the parameters onto it,
' then builds and shows the chart.
Imports System.Xml

''' <summary>
''' Shows a specific chart
''' </summary>
<Command("ShowChart")> Public Class ShowChartCommand
    Inherits OBTELINCommand

    ''' <summary>
    ''' An empty Name falls back to Type, so setting only Type is enough to name the chart.
    ''' </summary>
    Public Property Name As String
        Get
            If String.IsNullOrEmpty(Parameters("Name")) Then
                Return Type
            End If
            Return Parameters("Name")
        End Get
        Set(value As String)
            Parameters("Name") = value
        End Set
    End Property

    Public Property Type As String
        Get
            Return Parameters("Type")
        End Get
        Set(value As String)
            Parameters("Type") = value
        End Set
    End Property

    Public Overrides Sub OnExecute()
        Dim mgr As ChartManager = Services.GetService("ChartManager")
        If mgr IsNot Nothing Then
            mgr.ShowChart(Name)
        End If
    End Sub

    Private Sub OnExecute_OLD()
        If String.IsNullOrEmpty(Type) Then Return

        Dim charting As ChartView = Services.Main.GetMDIChild(Name)
        If charting Is Nothing Then
            charting = New ChartView()
            charting.MdiParent = Services.Main
            charting.Name = Name

            Dim node As XmlElement = UIConfig.SelectSingleNode("/ui:UI/ui:Views/ui:View[@Name='ChartView']")
            If node IsNot Nothing Then
                DirectCast(charting, IView).Init(node)
            End If
        End If
        ' If a session is needed and none becomes available, it stops before building, and a newly
        ' created view stays unshown.
        If DirectCast(charting, IView).ConnectionRequired Then
            If Not Services.QBConnection.WaitForSession() Then Return
        End If

        ' Unlike SetViewCommand, the builder type is looked up only in this command's namespace,
        ' with no suffix tried.
        Dim t As System.Type = System.Type.GetType(Me.GetType().Namespace & "." & Type)
        If t Is Nothing Then Return
        Dim builder As ChartBuilder = Activator.CreateInstance(t)
        If builder Is Nothing Then Return

        ' Uses the same conversion rules as SetViewCommand, applied to builder properties. Title
        ' gets no special handling here.
        For Each key As String In Parameters.Keys
            If key = "Name" OrElse key = "Type" Then Continue For

            Dim p As System.Reflection.PropertyInfo = builder.GetType().GetProperty(key)
            If p Is Nothing OrElse Not p.CanWrite OrElse p.GetIndexParameters().Length <> 0 Then Continue For

            Dim conv As ComponentModel.TypeConverter = ComponentModel.TypeDescriptor.GetConverter(p.PropertyType)
            If conv Is Nothing Then Continue For

            Try
                p.SetValue(builder, conv.ConvertFrom(Parameters(key)), Nothing)
            Catch ex As Exception
                Continue For
            End Try
        Next

        charting.Builder = builder
        charting.BuildChart()
        charting.Show()
        charting.Activate()
    End Sub

End Class
