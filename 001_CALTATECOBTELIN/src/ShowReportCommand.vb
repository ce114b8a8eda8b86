''' <summary>
''' Shows a specific report
''' </summary>
<Command("ShowReport")> Public Class ShowReportCommand
    Inherits OBTELINCommand

    ''' <summary>
    ''' An empty or missing Name falls back to Type, so a report can be requested by type alone.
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

    ''' <summary>
    ''' Delegates to the ReportManager service by name. If that service is not registered, the
    ''' command does nothing.
    ''' </summary>
    Public Overrides Sub OnExecute()
        Dim mgr As ReportManager = Services.GetService("ReportManager")
        If mgr IsNot Nothing Then
            mgr.ShowReport(Name)
        End If
    End Sub

End Class
