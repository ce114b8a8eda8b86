' Builds a labor distribution worksheet from query results. Calculate runs one direct-labor query
' per direct-labor account, plus one indirect query and one unallowable query, and keeps the XML
' responses in fields. OnBuildReport then writes each response as a titled block through
' WriteResults and ends with a grand total row. WriteHeader, WriteResults and OnBuildReport share
' the row cursor r and the worksheet field ws, so ws must be set and r positioned before either
' helper runs. The date range used by Calculate is kept in a shared field, so the next report
' instance starts with it.
Imports SpreadsheetGear

<ReportAttribute(Name:="LaborDistribution", Title:="Labor Distribution", FeatureLevel:=10, Group:=2, Sequence:=0)> _
Public Class LaborDistributionReport
    Inherits Report

    ''' <summary>
    ''' Holds one query response per direct-labor account; it is filled by Calculate and enumerated
    ''' by OnBuildReport, so Calculate must run first.
    ''' </summary>
    Private resDirect As Dictionary(Of Account, System.Xml.XmlDocument)
    Private resIndirect As System.Xml.XmlDocument
    Private resUnallowable As System.Xml.XmlDocument

    ''' <summary>
    ''' Shared by all instances: it holds the date range of the most recent Calculate, which
    ''' OnInitParameters reuses as the default for later reports.
    ''' </summary>
    Private Shared _SessionDateRange As DateRange = Nothing

    Public Overrides ReadOnly Property ReportSetupCaption() As Object
        Get
            Return "Labor Accounts"
        End Get
    End Property

    ''' <summary>
    ''' Per-instance flag, so the missing-accounts alert is shown at most once even when parameters
    ''' are validated again.
    ''' </summary>
    Private Alerted As Boolean = False
    Public Overrides Function ValidateParameters() As Boolean
        If Not Alerted Then
            ' The alert appears only when there are no direct and no indirect labor accounts; the
            ' method still returns True, so the report builds anyway.
            If Services.Model.Accounts.FindAllFlag(ReportingCategoryFlags.LaborDirect).Count + Services.Model.Accounts.FindAllFlag(ReportingCategoryFlags.LaborIndirect).Count = 0 Then
                CommandProcessor.Execute("Alert?MessageKey=MissingLaborAccounts&Image=information_48")
            End If
            Alerted = True
        End If
        Return True
    End Function

    Public Overrides Function Calculate() As Boolean
        _SessionDateRange = DateRange

        'Get direct labor costs by account
        resDirect = New Dictionary(Of Account, System.Xml.XmlDocument)
        For Each acct As Account In Model.Accounts.FindAllFlag(ReportingCategoryFlags.LaborDirect)
            Dim qr As New LaborDistDirectSingleAccountQuery
            qr.DateRange = DateRange
            qr.Account = acct
            qr.Execute()
            ' Dictionary.Add throws if the same account appears twice in the flagged list.
            resDirect.Add(acct, qr.Response)
        Next


        'Get indirect labor
        Dim q As New LaborDistIndirectQuery
        q.DateRange = DateRange
        q.Execute()
        resIndirect = q.Response

        'get unallowable labor
        Dim q2 As New LaborDistUnallowableQuery
        q2.DateRange = DateRange
        q2.Execute()
        resUnallowable = q2.Response


        Return True
    End Function

    Public Overrides Sub OnInitParameters()
        _Title = "Labor Distribution"
        If Not _SessionDateRange Is Nothing Then
            _DateRange = _SessionDateRange
        Else
            ' With no earlier Calculate in this session, the range defaults to the current month.
            _DateRange = New DateRange(DateMacroEnum.CurrentMonth)
        End If
    End Sub

    Public Overrides Sub OnBuildReport()
        ws = Workbook.Worksheets(0)
        WriteHeader()
        ' r is reset here because WriteHeader left it on the header row.
        r = FirstDataRow
        Dim TotalRows As New List(Of Int32)
        DataCols = 6
        For Each kv As KeyValuePair(Of Account, System.Xml.XmlDocument) In resDirect
            WriteResults(kv.Key.ShortName, kv.Value)
            ' When a response ends with a subtotal or total, WriteResults leaves r two rows below
            ' it, so r - 2 is that total row. For example, a total on row 20 leaves r = 22, row 20
            ' is recorded, and the extra r += 2 starts the next account on row 24.
            TotalRows.Add(r - 2)
            r += 2
        Next
        If Not resIndirect Is Nothing Then
            WriteResults("Indirect Labor", resIndirect)
            ' Indirect and unallowable blocks get no gap beyond the blank row WriteResults already
            ' leaves.
            TotalRows.Add(r - 2)
        End If
        If Not resUnallowable Is Nothing Then
            WriteResults("Unallowable Labor", resUnallowable)
            TotalRows.Add(r - 2)
        End If

        'total of hours and dollars
        ws.Cells(r, 1).Value = "Total Gross Payroll"
        ' The grand-total formulas for hours (column 6) and amount (column 7) are built from the
        ' recorded group total rows.
        ws.Cells(r, 6).Formula = fSum(TotalRows, 6)
        ws.Cells(r, 6).Borders(BordersIndex.EdgeBottom).LineStyle = LineStyle.Double
        ws.Cells(r, 7).Formula = fSum(TotalRows, 7)
        ws.Cells(r, 7).NumberFormat = FormatStrings.Currency
        ws.Cells(r, 7).Borders(BordersIndex.EdgeBottom).LineStyle = LineStyle.Double
        ws.Cells(r, 1, r, 7).Font.Bold = True

        LastDataRow = r
    End Sub


    ''' <summary>
    ''' Target sheet for WriteHeader and WriteResults; it is assigned at the start of OnBuildReport.
    ''' </summary>
    Private ws As SpreadsheetGear.IWorksheet

    Private Sub WriteHeader()
        ' Column 2 is left without a heading.
        r = FirstHeaderRow
        ws.Cells(r, 1).Value = "Type"
        ws.Cells(r, 1).HorizontalAlignment = HAlign.Left

        ws.Cells(r, 3).Value = "Date"
        ws.Cells(r, 3).HorizontalAlignment = HAlign.Left

        ws.Cells(r, 4).Value = "Name"
        ws.Cells(r, 4).HorizontalAlignment = HAlign.Left


        ws.Cells(r, 5).Value = "Item"
        ws.Cells(r, 5).HorizontalAlignment = HAlign.Left

        ws.Cells(r, 6).Value = "Hours"
        ws.Cells(r, 6).HorizontalAlignment = HAlign.Right
        ws.Cells(r, 7).Value = "Amount "
        ws.Cells(r, 7).HorizontalAlignment = HAlign.Right

        ws.Cells(r, 1, r, 7).Font.Bold = True
    End Sub


    ''' <summary>
    ''' Writes a group of labor report query results to the worksheet
    ''' </summary>
    ''' <param name="Title">The group's name, this will appear as a header row above the grouped items</param>
    ''' <param name="Result">A labor report query result document</param>
    ''' <remarks>Subtotals are added after each group</remarks>
    Private Sub WriteResults(ByVal Title As String, ByVal Result As System.Xml.XmlDocument)
        ws.Cells(r, 1).Value = Title
        ws.Cells(r, 1).Font.Bold = True
        r += 1

        ' d is the nesting depth of open TextRow groups and sets the indent, two units per level.
        Dim d As Integer = 0
        Dim st As New SubtotalStack

        ' The outer group spans the whole block, so a final closing row totals it under the block
        ' title.
        st.BeginGroup(Title, r)
        Dim groupFirstRow As Integer = r
        ' Child elements are handled in document order; an element of any other kind is skipped
        ' without moving r.
        For Each nRow As System.Xml.XmlElement In Result.SelectNodes("//ReportData/*")
            If nRow.LocalName = "TextRow" Then
                ws.Cells(r, 1).Value = Indent(nRow.GetAttribute("value"), 2 * d)
                r += 1
                ' A TextRow opens a nested group named by its value; that group's data rows start
                ' on the next row.
                st.BeginGroup(nRow.GetAttribute("value"))
                d += 1
            ElseIf nRow.LocalName = "SubtotalRow" OrElse _
                nRow.LocalName = "TotalRow" OrElse _
                Not nRow.SelectSingleNode("ColData[@colID='1']") Is Nothing Then
                ' This branch is checked before the DataRow branch, so a DataRow carrying a colID
                ' 1 cell is written as a subtotal, not as data. EndGroup(r) closes the innermost
                ' open group and returns the rows to total.
                Dim rng As IntegerRange = st.EndGroup(r)
                ' A contiguous range becomes one SUM over rows First through Last, in columns 6
                ' and 7.
                If rng.IsContiguous Then
                    Dim c As Integer
                    For c = 6 To 7
                        ws.Cells(r, c, r, c).Formula = String.Format("=SUM({0})", ws.Cells(rng.First, c, rng.Last, c).Address)
                    Next
                Else
                    For Col As Integer = 6 To 7
                        Dim sb As New System.Text.StringBuilder
                        ' Otherwise each row is added on its own: rows 5, 6 and 9 give "="
                        ' followed by the addresses of those three cells joined with "+".
                        For Each x As Integer In rng
                            If sb.Length = 0 Then
                                sb.Append("=")
                            Else
                                sb.Append("+")
                            End If
                            sb.Append(ws.Cells(x, Col).Address)
                        Next
                        ws.Cells(r, Col, r, Col).Formula = sb.ToString
                    Next
                End If
                ' Depth drops before the label is written, so the Total line is indented like the
                ' TextRow that opened the group.
                d -= 1
                ws.Cells(r, 1).Value = Indent("Total " & rng.Name, 2 * d)
                If nRow.LocalName = "TotalRow" Then
                    ws.Cells(r, 1, r, 7).Font.Bold = True
                End If
                ws.Cells(r, 6, r, 7).Borders(BordersIndex.EdgeTop).LineStyle = LineStyle.Continuous
                ' One blank row is left after each subtotal; OnBuildReport relies on this two-row
                ' step to find the total row.
                r += 2
            ElseIf nRow.LocalName = "DataRow" Then
                For Each colNode As System.Xml.XmlElement In nRow.SelectNodes("ColData")
                    If colNode.GetAttribute("colID") <> "" Then
                        ' colID is used directly as the column index; a non-numeric value makes
                        ' Int32.Parse throw.
                        Dim cid As Integer = Int32.Parse(colNode.GetAttribute("colID"))
                        Dim val As String = colNode.GetAttribute("value")
                        ' Column 5 shows only the text after the last colon.
                        If cid = 5 Then val = GetItemSuffix(val)
                        ws.Cells(r, cid).Value = val
                    End If
                Next
                st.ContinueGroup(r)
                r += 1
            End If
        Next

        ' Formats run from the first row under the title down to r, which includes the trailing
        ' blank rows.
        ws.Cells(groupFirstRow, 3, r, 3).NumberFormat = FormatStrings.StandardDate
        ws.Cells(groupFirstRow, 7, r, 7).NumberFormat = FormatStrings.Currency
    End Sub

    ''' <summary>
    ''' Returns the last colon-separated segment: "A:B:C" gives "C", and text without a colon comes
    ''' back whole.
    ''' </summary>
    Private Function GetItemSuffix(ByVal Item As String) As String
        Dim s() As String = Item.Split(":"c)
        Return s(s.Length - 1)
    End Function

    Public Overrides Sub SetPageLayout()
        Worksheet.PageSetup.Orientation = SpreadsheetGear.PageOrientation.Portrait
    End Sub

    Public Overrides Sub EditReportSetup()
        Dim dlg As New LaborAccountsDialog
        If dlg.ShowDialog(ReportView) = DialogResult.OK Then
            ' The report is rebuilt only when the dialog is accepted.
            ReBuild()
        End If
    End Sub


    Public Overrides Sub FinishFormat()
        MyBase.FinishFormat()
        ' Column 1 is kept narrow, while column 2 is widened to at least 30 without shrinking a
        ' wider setting.
        Worksheet.Cells(0, 1).ColumnWidth = 6
        If Worksheet.Cells(0, 2).ColumnWidth < 30 Then
            Worksheet.Cells(0, 2).ColumnWidth = 30
        End If
    End Sub

End Class
