' Lists the vendor contract jobs as a header of per-job column blocks. Calculate copies the vendor
' job list from the SchedH schedule into Jobs, and WriteHeader reads that list, so Calculate has
' to run first. With no jobs, WriteHeader writes an N/A marker instead of a header. Otherwise it
' writes four header rows and moves FirstDataRow below them. BuildWorksheet and FinishFormat are
' empty, so no data rows are written here.
Imports SpreadsheetGear.Drawing
Imports SpreadsheetGear
Imports SpreadsheetGear.Charts
Imports SpreadsheetGear.Data


''' <summary>
''' Schedule K - Summary of Contracts
''' </summary>
Public Class SchedK
    Inherits Schedule

    ''' <summary>
    ''' Private row record pairing a job and account with an item label and its hours and amount.
    ''' </summary>
    Private Class Entry
        Public Job As Job
        Public Account As Account
        Public Item As String
        Public Hours As Double
        Public Amount As Double
    End Class

    ''' <summary>
    ''' Set only by Calculate; it stays Nothing when SchedH is absent or has no vendor entry, and
    ''' WriteHeader treats that the same as an empty list.
    ''' </summary>
    Private Jobs As List(Of Job)
    Private JobsWithData As List(Of String)
    Private Entries As List(Of Entry)
    ''' <summary>
    ''' Create a schedule K. Tell everybody this is an extern contract schedule
    ''' </summary>
    Public Sub New()
        MyBase.New("")
    End Sub
    Public Overrides Sub Calculate()
        ' DirectCast of Nothing yields Nothing, so a missing SchedH falls through the check below
        ' and leaves Jobs unchanged.
        Dim SchH = DirectCast(Builder.GetSchedule("SchedH", 0), SchedH)
        If SchH IsNot Nothing Then
            If SchH.JobList.ContainsKey(ContractTypeEnum.Vendor) Then
                Jobs = SchH.JobList(ContractTypeEnum.Vendor)
                If Jobs IsNot Nothing Then
                    Dim C = Jobs.Count
                End If
            End If
        End If

    End Sub

    Public Overrides Sub BuildWorksheet()
    End Sub

    Public Overrides Sub WriteHeader()
        ' When there are no jobs, this writes the N/A block and returns without touching
        ' FirstDataRow.
        If Jobs Is Nothing OrElse Jobs.Count = 0 Then
            WriteNA(12, 1, 6)
            Return
        End If

        Dim rHeader = CInt(HeaderRow)
        'Add header information about the jobs here.
        ws.Cells(0, 0).ColumnWidth = 2
        ws.Cells(0, 2).EntireColumn.NumberFormat = FormatStrings.LaborHours
        ws.Cells(0, 3).EntireColumn.NumberFormat = FormatStrings.Currency

        ' The header spans rows rHeader to rHeader+3: job name, contract number, job number, then
        ' the column labels.
        ws.Cells(rHeader + 3, 1).Value = "Contract Labor Category"
        ws.Cells(rHeader, 1, rHeader + 3, 1).Font.Bold = True
        ws.Cells(rHeader, 1, rHeader + 3, 1).HorizontalAlignment = SpreadsheetGear.HAlign.Center
        ws.Cells(rHeader, 1, rHeader + 3, 1).Borders(SpreadsheetGear.BordersIndex.EdgeBottom).LineStyle = SpreadsheetGear.LineStyle.Continuous
        ws.Cells(0, 1).ColumnWidth = 40
        ws.Cells(0, 2).ColumnWidth = 1
        ' Each job takes three columns plus a one-wide spacer, so c steps by 4: job 0 uses 3–5
        ' with spacer 6, and job 1 uses 7–9 with spacer 10.
        Dim c = 3
        For i = 0 To Jobs.Count - 1
            ws.Cells(rHeader + 0, c + 0).Value = Jobs(i).Name
            ws.Cells(rHeader + 1, c + 0).Value = String.Format("Contract# {0}", Jobs(i).ContractNumber)
            ws.Cells(rHeader + 2, c + 0).Value = String.Format("Job# {0}", Jobs(i).JobNumber)
            ws.Cells(rHeader + 3, c + 0).Value = "Rate"
            ws.Cells(rHeader + 3, c + 1).Value = "Hours"
            ws.Cells(rHeader + 3, c + 2).Value = "Amount"
            ws.Cells(0, c + 0).EntireColumn.NumberFormat = FormatStrings.Currency
            ws.Cells(0, c + 1).EntireColumn.NumberFormat = FormatStrings.LaborHours
            ws.Cells(0, c + 2).EntireColumn.NumberFormat = FormatStrings.Currency
            ws.Cells(0, c + 0).ColumnWidth = 8
            ws.Cells(0, c + 1).ColumnWidth = 8
            ws.Cells(0, c + 2).ColumnWidth = 8
            ws.Cells(0, c + 3).ColumnWidth = 1
            ' Merging the name, contract and job rows across the block centres each label over its
            ' Rate/Hours/Amount trio.
            ws.Cells(rHeader + 0, c + 0, rHeader + 0, c + 2).Merge()
            ws.Cells(rHeader + 1, c + 0, rHeader + 1, c + 2).Merge()
            ws.Cells(rHeader + 2, c + 0, rHeader + 2, c + 2).Merge()
            ws.Cells(rHeader, c, rHeader + 3, c + 2).Font.Bold = True
            ws.Cells(rHeader, c, rHeader + 3, c + 2).HorizontalAlignment = SpreadsheetGear.HAlign.Center
            ws.Cells(rHeader + 3, c, rHeader + 3, c + 2).Borders(SpreadsheetGear.BordersIndex.EdgeBottom).LineStyle = SpreadsheetGear.LineStyle.Continuous
            c += 4
        Next
        FirstDataRow = rHeader + 4
    End Sub

    ''' <summary>
    ''' Returns the text after the last colon; a name with no colon comes back whole, and a trailing
    ''' colon gives an empty string.
    ''' </summary>
    Private Function ItemLabel(ByVal ItemName As String) As String
        Dim Parts = ItemName.Split(New Char() {":"c})
        Return Parts(Parts.Length - 1)
    End Function

    Public Overrides Sub FinishFormat()
    End Sub

    Protected Overrides Function GetSplitCol() As Integer
        Return 3
    End Function

End Class
