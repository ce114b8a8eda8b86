' Produces a labor detail sheet for the one selected job from a single-job direct-labor query.
' Calculate stores the query response, and OnBuildReport writes the header, then walks the
' response rows, grouping them and writing hours and amount subtotals. Groups with fewer than two
' rows get no total row. The last calculated date range is kept in a shared field, so later
' instances start from it rather than the twelve-month default.
Imports System.Text

Public Class LaborDistributionSingleJob
	Inherits Report

	Public Overrides ReadOnly Property SupportsSingleJob() As Boolean
		Get
			Return True
		End Get
	End Property

	Public Overrides ReadOnly Property ReportSetupCaption() As Object
		Get
			Return "Labor Accounts"
		End Get
	End Property

	Private resDirect As Xml.XmlDocument
	Private Alerted As Boolean = False
	Private ws As SpreadsheetGear.IWorksheet
	Private Shared _SessionDateRange As DateRange = Nothing

	Public Overrides Function ValidateParameters() As Boolean
		If Not Alerted Then
			Dim Count As Integer = 0
			Count += Services.Model.Accounts.FindAllFlag(ReportingCategoryFlags.IRDLaborPlace).Count
			Count += Services.Model.Accounts.FindAllFlag(ReportingCategoryFlags.IRDLaborFringe).Count
			If Count = 0 Then
				' Alert if necessary
				CommandProcessor.Execute("Alert?MessageKey=MissingLaborAccounts&Image=information_48")
			End If
			' Set after the first check, so the missing-accounts alert is shown at most once per
			' instance even though validation always returns True.
			Alerted = True
		End If
		Return True
	End Function

	Public Overrides Function Calculate() As Boolean
		_SessionDateRange = DateRange
		' Requires a selected job; only its id is passed to the query.
		Dim q1 As New DirectLaborSingleJobQuery With {.DateRange = DateRange, .JobId = SelectedJob.id}
		q1.Execute()
		resDirect = q1.Response
		Return True
	End Function

	Public Overrides Sub OnInitParameters()
		_Title = "Contract Labor Detail"
		If _SessionDateRange IsNot Nothing Then
			_DateRange = _SessionDateRange
		Else
			_DateRange = New DateRange(DateMacroEnum.TwelveMonth)
		End If
	End Sub

	Public Overrides Sub OnBuildReport()
		ws = Workbook.Worksheets(0)

		r = FirstDataRow

		Dim ItemCols As New List(Of Integer)

		DataCols = 6

		WriteHeader()
		WriteResults("", resDirect)
		LastDataRow = r
	End Sub

	Private Sub WriteHeader()
		ws.Cells(r, 1).Value = "Type" : ws.Cells(r, 1).HorizontalAlignment = SpreadsheetGear.HAlign.Left
		ws.Cells(r, 3).Value = "Date  " : ws.Cells(r, 3).HorizontalAlignment = SpreadsheetGear.HAlign.Center
		ws.Cells(r, 4).Value = "Name" : ws.Cells(r, 4).HorizontalAlignment = SpreadsheetGear.HAlign.Left

		' OnInitParameters sets the title to "Contract Labor Detail", so with that title this test
		' fails and column 5's heading stays blank.
		If Title = "Direct Labor" Then
			ws.Cells(r, 5).Value = "Item"
		Else
			' the description is the item in the case of Expense, and salary
			ws.Cells(r, 5).Value = ""
		End If
		ws.Cells(r, 5).HorizontalAlignment = SpreadsheetGear.HAlign.Left

		ws.Cells(r, 6).Value = "Hours" : ws.Cells(r, 6).HorizontalAlignment = SpreadsheetGear.HAlign.Right
		ws.Cells(r, 7).Value = "Amount " : ws.Cells(r, 7).HorizontalAlignment = SpreadsheetGear.HAlign.Right
		ws.Cells(r, FirstCol, r, LastCol).Font.Bold = True
		r += 1
	End Sub

	Private Sub WriteResults(Title As String, Result As Xml.XmlDocument)
		Dim Depth As Integer = 0
		Dim SubtotalStack As New SubtotalStack
		' The outer group opens at the first data row; each TextRow pushes a nested group that a
		' later subtotal or total row closes.
		SubtotalStack.BeginGroup(Title, r)
		Dim FirstDataRow As Integer = r
		For Each RowElement As Xml.XmlElement In Result.SelectNodes("//ReportData/*")
			If RowElement.LocalName = "TextRow" Then
				ws.Cells(r, 1).Value = Indent(RowElement.GetAttribute("value"), 2 * Depth)
				r += 1
				SubtotalStack.BeginGroup(RowElement.GetAttribute("value"))
				Depth += 1
				' Report a subtotal if asked, end the current group
			ElseIf RowElement.LocalName = "SubtotalRow" OrElse RowElement.LocalName = "TotalRow" OrElse RowElement.SelectSingleNode("ColData[@colID='1']") IsNot Nothing Then

				Dim RowIndices As IntegerRange = SubtotalStack.EndGroup(r - 1) ' stays within each category (r - 1); prevents other direct costs from leaking into labor accounts
				' Rows 8 and 9 give one SUM over both for hours and amount, while a single-row
				' group gets no formula.
				If RowIndices.Count > 1 Then ' prevents a fictitious zero from creeping into the data
					If RowIndices.IsContiguous Then
						For c As Integer = 6 To 7
							ws.Cells(r, c, r, c).Formula = String.Format("=SUM({0})", ws.Cells(RowIndices.First, c, RowIndices.Last, c).Address)
						Next
					Else
						For c As Integer = 6 To 7
							Dim sb As New StringBuilder
							For Each RowIndex As Integer In RowIndices
								If sb.Length = 0 Then
									sb.Append("=")
								Else
									sb.Append("+")
								End If
								sb.Append(ws.Cells(RowIndex, c).Address)
							Next
							ws.Cells(r, c, r, c).Formula = sb.ToString
						Next
					End If
					' Depth is lowered so the total label lines up with the group's opening text
					' row.
					Depth -= 1
					ws.Cells(r, 1).Value = Indent("Total " & RowIndices.Name, 2 * Depth)
					If RowElement.LocalName = "TotalRow" Then
						ws.Cells(r, 1, r, 7).Font.Bold = True
						ws.Cells(r, 6, r, 7).Borders(SpreadsheetGear.BordersIndex.EdgeBottom).LineStyle = SpreadsheetGear.LineStyle.Double
					Else
						ws.Cells(r, 6, r, 7).Borders(SpreadsheetGear.BordersIndex.EdgeTop).LineStyle = SpreadsheetGear.LineStyle.Continuous
					End If
					' One blank row follows each written total.
					r += 2
				Else
					' With one row or none, no label or formula is written and Depth is not
					' lowered here.
					r += 1 ' add a line for the subtotals
				End If

			ElseIf RowElement.LocalName = "DataRow" Then


				For Each ColDataElement As Xml.XmlElement In RowElement.SelectNodes("ColData")
					If ColDataElement.GetAttribute("colID") <> "" Then
						' colID is the target column number; a non-numeric value makes
						' Integer.Parse throw.
						Dim ColumnIndex As Integer = Integer.Parse(ColDataElement.GetAttribute("colID"))
						Dim Output As String = ColDataElement.GetAttribute("value")
						If ColumnIndex = 5 Then
							' Keeps only the text after the last colon, so
							' "Labor:Engineering:Senior" becomes "Senior"; text with no colon
							' stays whole.
							Output = GetItemSuffix(Output)
						End If
						ws.Cells(r, ColumnIndex).Value = Output
					End If
				Next

				' the first attribute is the category id.  Add to subtotal
				SubtotalStack.ContinueGroup(r)
				r += 1
			End If
		Next

		' Formats cover the first result row through the current r.
		ws.Cells(FirstDataRow, 3, r, 3).NumberFormat = FormatStrings.StandardDate
		ws.Cells(FirstDataRow, 7, r, 7).NumberFormat = FormatStrings.Currency

	End Sub

	Private Function GetItemSuffix(ByVal Item As String) As String
		Dim Split() As String = Item.Split(":"c)
		Return Split(Split.Length - 1)
	End Function

	Public Overrides Sub SetPageLayout()
		Worksheet.PageSetup.Orientation = SpreadsheetGear.PageOrientation.Landscape
	End Sub

	Public Overrides Sub EditReportSetup()
		Dim dlg As New LaborAccountsDialog
		If dlg.ShowDialog(ReportView) = DialogResult.OK Then
			' Rebuilds only when the dialog is confirmed.
			ReBuild()
		End If
	End Sub

	Public Overrides Sub FinishFormat()
		MyBase.FinishFormat()
		Worksheet.Cells(0, 1).ColumnWidth = 6
	End Sub

End Class
