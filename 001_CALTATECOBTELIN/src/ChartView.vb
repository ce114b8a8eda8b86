' Hosts a chart with a toolbar and lets an interchangeable ChartBuilder drive both. Assigning
' Builder initializes the builder's parameters, takes its title and syncs the toolbar. BuildChart
' hands this view to the builder, builds, then syncs the toolbar again. Toolbar tools are found by
' key and shown or hidden according to what the builder supports. Closing a popup writes the
' user's date range or job choice back to the builder, tool clicks forward the tool's Tag to
' CommandProcessor, and SetRateType applies the rate-type command.
Imports Infragistics.Win
Imports Infragistics.Win.UltraWinToolbars
Imports Infragistics.UltraChart
Imports Infragistics.UltraChart.Resources
Imports Infragistics.UltraChart.Shared
Imports Infragistics.UltraChart.Shared.Styles
Imports Infragistics.UltraChart.Core.Layout
Imports Infragistics.UltraChart.Resources.Appearance
Imports System.Xml

Public Class ChartView
    Implements IView

    Public ReadOnly Property UltraChart() As Infragistics.Win.UltraWinChart.UltraChart
        Get
            Return Chart
        End Get
    End Property

    ''' <summary>
    ''' Nothing means no builder is attached; every member that uses it checks for Nothing first.
    ''' </summary>
    Private _Builder As ChartBuilder
    Public Property Builder() As ChartBuilder
        Get
            Return _Builder
        End Get
        Set(ByVal value As ChartBuilder)
            _Builder = value
            If _Builder IsNot Nothing Then
                ' InitParameters runs before Title and UpdateToolbar are read, so both reflect the
                ' initialized parameters. Assigning Nothing leaves the title and toolbar
                ' unchanged.
                _Builder.InitParameters()
                Me.Text = _Builder.Title
                UpdateToolbar()
            End If
        End Set
    End Property

    Public ReadOnly Property FeatureLevel() As Integer Implements IView.FeatureLevel
        Get
            Return 2
        End Get
    End Property

    Public Sub Display(ByVal Parms As CommandParameterCollection) Implements IView.Display
    End Sub

    Public Sub Init(ByVal Config As System.Xml.XmlElement) Implements IView.Init
        Dim builder As New ToolbarBuilder
        ' Tools are built from the "ui:Toolbars" child of the config element. The keys used below,
        ' such as cvDateRange, must come from there, or GetTool returns Nothing and that tool is
        ' skipped.
        builder.Config = UIConfig.SelectSingleNode(Config, "ui:Toolbars")
        builder.Manager = Me.ToolbarManager
        builder.Owner = Me
        builder.ResourceManager = My.Resources.ResourceManager
        builder.Build()
    End Sub

    Private Sub ChartView_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load
        Me.Chart.Dock = DockStyle.Fill
        ' Fill docking together with the front of the z-order lets the chart take the space other
        ' docked controls leave free.
        Me.Chart.BringToFront()
    End Sub

    Public ReadOnly Property ConnectionRequired() As Boolean Implements IView.ConnectionRequired
        Get
            Return True
        End Get
    End Property

    Public Sub BuildChart()
        If _Builder IsNot Nothing Then
            ' The builder gets this view before Build so it can reach the chart. The toolbar is
            ' refreshed afterwards so it shows the builder's state after the build.
            _Builder.ChartView = Me
            _Builder.Build()
            UpdateToolbar()
        End If
    End Sub

    ''' <summary>
    ''' Each of the three tools is shown only when the builder supports its feature, and it is then
    ''' loaded from the builder. For example, a RateType of Final gives the caption "Final Rates".
    ''' </summary>
    Private Sub UpdateToolbar()
        If _Builder IsNot Nothing Then
            Dim tool As ToolBase = Nothing

            ' Date Range

            tool = GetTool("cvDateRange")
            If tool IsNot Nothing Then
                If _Builder.SupportsDateRange Then
                    tool.SharedProps.Visible = True
                    tbDateRange.DateRange = _Builder.DateRange
                    tool.SharedProps.Caption = "Dates: " & _Builder.DateRange.MacroDescription
                Else
                    tool.SharedProps.Visible = False
                End If
            End If

            ' Rate Type

            tool = GetTool("cvRateType")
            If tool IsNot Nothing Then
                If _Builder.SupportsRateType Then
                    tool.SharedProps.Visible = True
                    tool.SharedProps.Caption = _Builder.RateType.ToString & " Rates"
                Else
                    tool.SharedProps.Visible = False
                End If
            End If

            ' Job List

            tool = GetTool("cvJobList")
            If tool IsNot Nothing Then
                If _Builder.SupportsMultipleJobs Then
                    tool.SharedProps.Visible = True
                    tbJobList.SelectedJobs = _Builder.SelectedJobs
                Else
                    tool.SharedProps.Visible = False
                End If
            End If
        End If
    End Sub

    Private Function GetTool(ByVal Key As String) As ToolBase
        ' IndexOf returns -1 for an unknown key, so that case yields Nothing instead of indexing
        ' the collection.
        Dim Index As Integer = ToolbarManager.Tools.IndexOf(Key)
        If Index >= 0 Then
            Return ToolbarManager.Tools(Index)
        Else
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' Closes the popup, then copies the chosen range into the builder and rebuilds the caption
    ''' from the control's macro description.
    ''' </summary>
    Private Sub tbDateRange_Closeup(ByVal sender As Object, ByVal e As EventArgs) Handles tbDateRange.CloseClicked
        Dim tool As PopupControlContainerTool = GetTool("cvDateRange")
        If tool IsNot Nothing Then tool.ClosePopup()
        If _Builder IsNot Nothing Then
            _Builder.DateRange = tbDateRange.DateRange
        End If
        tool.SharedProps.Caption = "Dates: " & tbDateRange.DateRange.MacroDescription
    End Sub

    Private Sub tbJobList_CloseUp(ByVal sender As Object, ByVal e As EventArgs) Handles tbJobList.CloseUp
        Dim tool As PopupControlContainerTool = GetTool("cvJobList")
        If tool IsNot Nothing Then tool.ClosePopup()
        If _Builder IsNot Nothing Then
            _Builder.SelectedJobs = tbJobList.SelectedJobs
        End If
    End Sub

    Private Sub ToolbarManager_ToolClick(ByVal sender As System.Object, ByVal e As Infragistics.Win.UltraWinToolbars.ToolClickEventArgs) Handles ToolbarManager.ToolClick
        Dim Tool As ToolBase = GetTool(e.Tool.Key)
        If Tool IsNot Nothing AndAlso Tool.Tag IsNot Nothing Then
            ' A tool's Tag holds the command string to run; tools without a Tag do nothing.
            CommandProcessor.Execute(CStr(Tool.Tag))
        End If
    End Sub

    Public Sub SetRateType(ByVal sender As Object, ByVal e As CommandEventArgs)
        If e.Command.Parameters.ContainsKey("Value") Then
            Dim rateType As RateTypeEnum
            ' Any Value other than exactly "Provisional" maps to Final.
            If e.Command.Parameters("Value") = "Provisional" Then
                rateType = RateTypeEnum.Provisional
            Else
                rateType = RateTypeEnum.Final
            End If
            Dim tool As PopupMenuTool = GetTool("cvRateType")
            If tool IsNot Nothing Then
                tool.SharedProps.Caption = rateType.ToString & " Rates"
            End If
            If _Builder IsNot Nothing Then
                ' RateType is found by name through reflection and written only when it differs,
                ' so choosing the current type sets nothing on the builder.
                Dim p As Reflection.PropertyInfo = _Builder.GetType.GetProperty("RateType")
                If p.GetValue(_Builder, Nothing) <> rateType Then p.SetValue(_Builder, rateType, Nothing)
            End If
        End If
    End Sub

End Class
