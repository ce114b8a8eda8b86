''' <summary>
''' Fetches a profit-and-loss report with one amount column per customer or job, and stores each
''' account's amount per job in DataCache. LoadData skips the fetch when DataCache already records
''' this date key. Otherwise it builds the request through BuildRequest and streams the response. It
''' first maps each amount column ID to a job ID taken from the column titles, then stores each
''' data-row amount under that job and the row's account. JobIdFromParts, IsOtherAmount and
''' RemoveSurroundingParens turn column title parts into a job name for that mapping.
''' </summary>
Public Class JobAccountQuery
    Inherits Query

#Region "Properties"

    Public Property DateRange As DateRange

#End Region

    Public Overrides Function OnBuildRequest() As Boolean

        ' Sets the auto-property's backing field, so an unset DateRange becomes last month and
        ' stays that way for later reads.
        If _DateRange Is Nothing Then _DateRange = New DateRange(DateMacroEnum.LastMonth)

        _Request.PushElement("GeneralSummaryReportQueryRq")

        _Request.Element("GeneralSummaryReportType", "ProfitAndLossStandard")

        If DateRange.Macro = DateMacroEnum.Unspecified Then
            _Request.PushElement("ReportPeriod")
            _Request.Element("FromReportDate", _DateRange.FromReportDate)
            _Request.Element("ToReportDate", _DateRange.ToReportDate)
            _Request.PopElement()
        Else
            _Request.Element("ReportDateMacro", _DateRange.MacroName)
        End If

        _Request.Element("ReportDetailLevelFilter", "All")
        ' Summarizing columns by customer yields one amount column per customer or job. LoadData
        ' maps those columns back to job IDs.
        _Request.Element("SummarizeColumnsBy", "Customer")
        _Request.Element("ReportBasis", "Accrual")
        _Request.PopElement()
        Return True

    End Function

    Public Overridable Sub LoadData()
        ' Unlike OnBuildRequest, LoadData does not default a missing range. Without one it returns
        ' with nothing fetched or cached.
        If _DateRange Is Nothing Then Return
        With DataCache
            Dim datekey As String = DateRange.DateKey
            ' The cache key is the range's DateKey plus "AccountJob", so each date range is
            ' fetched at most once. RecordQuery runs only after the response has been read
            ' through.
            If Not .QueryExecuted(datekey, "AccountJob") Then
                BuildRequest()
                Dim reader As Xml.XmlTextReader = QBConnection.GetReader(_Request.GetXML())
                ' A Nothing reader skips parsing and leaves the query unrecorded, so a later call
                ' tries again.
                If reader IsNot Nothing Then
                    ' Maps report column ID to job ID. A column whose titles do not resolve to a
                    ' job gets no entry, and its amounts are ignored.
                    Dim columns As New Dictionary(Of String, String)
                    Dim parts As List(Of String)
                    Dim colId As String = ""
                    Dim accountId As String = ""
                    Dim InDataRow As Boolean = False
                    While reader.Read
                        If reader.NodeType = Xml.XmlNodeType.Element Then
                            ' Titles follow their ColDesc, so each new amount ColDesc first
                            ' resolves the title parts collected for the previous column. For
                            ' example, when colID 3 arrives, the titles gathered since colID 2
                            ' become column 2's job.
                            If reader.LocalName = "ColDesc" AndAlso reader.GetAttribute("dataType") = "AMTTYPE" Then
                                If colId <> "" Then
                                    Dim accountJobId As String = JobIdFromParts(parts)
                                    If Not String.IsNullOrEmpty(accountJobId) Then
                                        ' Dictionary.Add throws if the same column ID is added
                                        ' twice.
                                        columns.Add(colId, accountJobId)
                                    End If
                                End If
                                colId = reader.GetAttribute("colID")
                                parts = New List(Of String)
                            ElseIf reader.LocalName = "ColTitle" Then
                                If colId <> "" Then
                                    parts.Add(reader.GetAttribute("value"))
                                End If
                            ElseIf reader.LocalName = "ReportData" Then
                                ' ReportData comes after the last ColDesc, so the final column's
                                ' parts are resolved here.
                                If colId <> "" Then
                                    'in case of last column
                                    Dim acctJobId As String = JobIdFromParts(parts)
                                    If Not String.IsNullOrEmpty(acctJobId) Then
                                        columns.Add(colId, acctJobId)
                                    End If
                                End If
                            ElseIf reader.LocalName = "DataRow" Then
                                ' Only DataRow rows carry per-account amounts. Subtotal, total and
                                ' text rows clear the account, so their ColData is skipped.
                                InDataRow = True
                                accountId = ""
                            ElseIf reader.LocalName = "SubtotalRow" Then
                                InDataRow = False
                                accountId = ""
                            ElseIf reader.LocalName = "TotalRow" Then
                                InDataRow = False
                                accountId = ""
                            ElseIf reader.LocalName = "TextRow" Then
                                InDataRow = False
                                accountId = ""
                            ElseIf InDataRow AndAlso reader.LocalName = "RowData" AndAlso reader.GetAttribute("rowType") = "account" Then
                                ' Resolves the row's account name to an ID. A Nothing or empty
                                ' result compares equal to "" in VB, so the row's ColData is then
                                ' ignored.
                                accountId = .AccountNameIndex.Find(reader.GetAttribute("value"))
                            ElseIf InDataRow AndAlso accountId <> "" AndAlso reader.LocalName = "ColData" Then
                                Dim cid As String = reader.GetAttribute("colID")
                                If columns.ContainsKey(cid) Then
                                    Dim amt As Double = 0
                                    ' TryParse leaves amt at 0 on a missing or unparseable value,
                                    ' so such cells are stored as 0.
                                    Double.TryParse(reader.GetAttribute("value"), amt)
                                    .JobAccountAmount(DateRange, columns.Item(cid), accountId) = amt
                                End If
                            End If
                        End If
                    End While
                    reader.Close()
                    .RecordQuery(datekey, "AccountJob")
                End If
            End If
        End With
    End Sub

    ''' <summary>
    ''' Walks the parts from last to first, skipping empty ones and joining the rest with colons.
    ''' For example, ["Job A", "(Customer X)"] becomes "Customer X:Job A". The list passed in may be
    ''' changed in place.
    ''' </summary>
    Protected Overridable Function JobIdFromParts(ByVal Parts As List(Of String)) As String
        Dim name As New Text.StringBuilder
        Dim counter As Integer = 0
        ' With two or more parts, a first part that is the parent's "- Other" column is blanked so
        ' the amount maps to the parent. For example, ["Customer X - Other", "(Customer X)"]
        ' resolves to "Customer X".
        If Parts.Count > 1 Then
            'remove other amount from parents
            If IsOtherAmount(Parts(0), Parts(1)) Then
                Parts(0) = String.Empty
            End If
        End If
        For i As Integer = Parts.Count - 1 To 0 Step -1
            If Not String.IsNullOrEmpty(Parts(i)) Then
                If counter > 0 Then name.Append(":")
                ' Parts after the first have their surrounding parens stripped. Part 0 is appended
                ' as-is.
                If i > 0 Then 'the 0 column can have parens
                    name.Append(RemoveSurroundingParens(Parts(i)))
                Else
                    name.Append(Parts(i))
                End If
                counter += 1
            End If
        Next
        ' An unmatched name yields whatever JobNameIndex.Find returns; the caller drops the column
        ' when that is Nothing or empty.
        Return DataCache.JobNameIndex.Find(name.ToString)
    End Function

    ''' <summary>
    ''' Compares case-insensitively after removing " - other" from the child and the parens from the
    ''' parent. An empty child or parent returns False.
    ''' </summary>
    Private Function IsOtherAmount(ByVal Child As String, ByVal Parent As String) As Boolean
        If String.IsNullOrEmpty(Child) OrElse String.IsNullOrEmpty(Parent) Then Return False
        Dim child_name As String = Child.ToLower.Replace(" - other", "").Trim()
        Dim parent_name As String = RemoveSurroundingParens(Parent).ToLower
        Return child_name = parent_name
    End Function

    ''' <summary>
    ''' Skips leading and trailing spaces looking for "(" and ")". Any other character at either end
    ''' returns Value unchanged. For example, " (Smith) " gives i=1 and j=7 and returns "Smith".
    ''' "()" returns an empty string, and an empty or one-character Value comes back unchanged.
    ''' </summary>
    Private Function RemoveSurroundingParens(ByVal Value As String) As String
        Dim i As Integer = 0
        Dim j As Integer = Value.Length - 1
        While i < j
            If Value(i) = " "c Then
                i += 1
            ElseIf Value(i) = "("c Then
                Exit While
            Else
                Return Value
            End If
        End While
        While j > i
            If Value(j) = " "c Then
                j -= 1
            ElseIf Value(j) = ")"c Then
                Exit While
            Else
                Return Value
            End If
        End While
        If j > i Then
            'remove the parens
            Return Value.Substring(i + 1, j - i - 1)
        Else
            'no parens were at the ends
            Return Value
        End If
    End Function

End Class
