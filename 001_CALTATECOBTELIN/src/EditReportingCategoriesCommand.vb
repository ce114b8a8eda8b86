''' <summary>
''' Opens the reporting categories editor
''' </summary>
<Command("EditReportingCategories")> Public Class EditReportingCategoriesCommand
    Inherits OBTELINCommand

    ''' <summary>
    ''' Opens the ReportingCategories view through SetViewCommand. That view is built from the
    ''' AccountView type rather than a type of its own.
    ''' </summary>
    Public Overrides Sub OnExecute()
        Dim cmd As SetViewCommand = New SetViewCommand()
        cmd.Name = "ReportingCategories"
        cmd.Type = "AccountView"
        cmd.Parameters("Title") = "Reporting Categories"
        cmd.Execute()
    End Sub

End Class
