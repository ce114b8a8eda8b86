''' <summary>
''' The host window of a Report builder. The (sender, CommandEventArgs) members are command
''' handlers reached by name, e.g. "view:SetViewMode?Mode=Worksheet". Print, PrintPreview and
''' PageSetup come from IPrintableView, so a report hosted in a BudgetView tab prints through it.
''' </summary>
Public Interface IReportView
    Inherits IView, IPrintableView

    Property Builder() As Report
    Property ViewMode() As ViewModeEnum
    Sub BuildReport()
    Sub RefreshReport()
    Sub ExportToExcel()
    Sub FileSave()
    Sub UpdateViewMode(ByVal Mode As ViewModeEnum)
    Sub SetViewMode(ByVal sender As Object, ByVal e As CommandEventArgs)
    Sub SetWorksheetOptions(ByVal sender As Object, ByVal e As CommandEventArgs)
    Sub SetRateType(ByVal sender As Object, ByVal e As CommandEventArgs)
    Sub ToggleEmployeeDetail(ByVal sender As Object, ByVal e As CommandEventArgs)
    Sub EditReportSetup()
    Sub GetLock()
    Sub ReleaseLock()
    Sub ToggleFreezePanes()
End Interface
