''' <summary>
''' Exports a named report to an Excel file. Both ReportName and FileName must be non-empty, or
''' nothing happens. The report is opened through the ReportManager service, and a missing manager
''' or report also ends the command silently.
''' </summary>
<CommandAttribute("DumpReport")> _
Public Class DumpReportCommand
    Inherits OBTELINCommand

    Public Property ReportName() As String
        Get
            Return Parameters("ReportName")
        End Get
        Set(ByVal value As String)
            Parameters("ReportName") = value
        End Set
    End Property

    Public Property FileName() As String
        Get
            Return Parameters("FileName")
        End Get
        Set(ByVal value As String)
            Parameters("FileName") = value
        End Set
    End Property

    Public Overrides Sub OnExecute()

        If Not String.IsNullOrEmpty(ReportName) AndAlso Not String.IsNullOrEmpty(FileName) Then
            Dim rptMgr As ReportManager = Services.GetService("ReportManager")
            If rptMgr IsNot Nothing Then
                ' The report is shown through the manager before export, so it is also opened in
                ' the UI.
                Dim rpt As ReportView = rptMgr.ShowReport(ReportName)
                If rpt IsNot Nothing Then
                    rpt.ExportToExcelFile(FileName)
                End If
            End If


        End If

    End Sub

End Class
