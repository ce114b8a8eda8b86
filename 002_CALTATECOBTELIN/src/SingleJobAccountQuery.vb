''' <summary>
''' Requests an accrual-basis standard profit-and-loss report for one job, with columns split by
''' customer, and stores each account's amount per job column in DataCache. LoadData stream-reads
''' the response in two phases: it first maps each amount column's title parts to a job id through
''' JobIdFromParts, then reads data rows and stores the amounts in mapped columns for the current
''' account. IsOtherAmount and RemoveSurroundingParens clean the title parts before the job name is
''' looked up.
''' </summary>
Public Class SingleJobAccountQuery
    Inherits Query

    Private _DateRange As DateRange
    Private _JobId As String


    Public Sub New()
        MyBase.New()
    End Sub
    Property DateRange As DateRange
        Get
            Return _DateRange
        End Get
        Set(value As CALTATEC.OBTELIN.DateRange)
            _DateRange = value
        End Set
    End Property
    Property JobId As String
        Get
            Return _JobId
        End Get
        Set(value As String)
            _JobId = value
        End Set
    End Property

    Public Overrides Function OnBuildRequest() As Boolean
        If _DateRange Is Nothing Then _DateRange = New DateRange(DateMacroEnum.LastMonth)
        _Request.PushElement("GeneralSummaryReportQueryRq")
        _Request.Element("GeneralSummaryReportType", "ProfitAndLossStandard")
        If _DateRange.Macro = DateMacroEnum.Custom Then
            _Request.PushElement("ReportPeriod")
            _Request.Element("FromReportDate", _DateRange.FromReportDate)
            _Request.Element("ToReportDate", _DateRange.ToReportDate)
            _Request.PopElement()
        Else
            _Request.Element("ReportDateMacro", _DateRange.MacroName)
        End If
        _Request.PushElement("ReportEntityFilter")
        _Request.Element("ListID", JobId)
        _Request.PopElement()
        _Request.Element("ReportDetailLevelFilter", "All")
        ' Splitting columns by customer yields one amount column per customer-list entry, whose
        ' titles LoadData maps back to job ids.
        _Request.Element("SummarizeColumnsBy", "Customer")
        _Request.Element("ReportBasis", "Accrual")
        _Request.PopElement()
        Return True
    End Function
    Public Overridable Sub LoadData()
        ' Without a date range nothing is loaded, since the cache key needs its date key.
        If Not DateRange Is Nothing Then
            With DataCache
                ' Combining the date key, a fixed tag and the job id tracks each job and range
                ' separately.
                Dim KeySet As String() = {DateRange.DateKey, "AccountJob", JobId}
                If Not .QueryExecuted(KeySet) Then
                    BuildRequest()
                    Dim Reader As Xml.XmlTextReader = QBConnection.GetReader(Request.GetXML)
                    If Not Reader Is Nothing Then
                        Dim JobColumns As New Dictionary(Of String, String)
                        Dim JobParts As New List(Of String)
                        Dim ColumnID As String = ""
                        Dim CurrentAccount As String = ""
                        Dim InDataRow As Boolean = False
                        Do While Reader.Read
                            If Reader.NodeType = Xml.XmlNodeType.Element Then
                                ' Header phase: each ColDesc with dataType AMTTYPE starts a new
                                ' amount column, and the ColTitle values that follow collect into
                                ' JobParts; a column's parts are resolved only when the next
                                ' amount column or ReportData begins.
                                If Reader.LocalName = "ColDesc" AndAlso (Reader.GetAttribute("dataType") = "AMTTYPE") Then
                                    If ColumnID <> "" Then
                                        'For each parent project, if the last part of the name is the same as the name of
                                        'this record, add parent.
                                        Dim JobId As String = JobIdFromParts(JobParts)
                                        ' Columns whose titles match no job stay out of
                                        ' JobColumns, so their values are ignored; a repeated
                                        ' colID would make Dictionary.Add throw.
                                        If Not String.IsNullOrEmpty(JobId) Then JobColumns.Add(ColumnID, JobId)
                                    End If
                                    ColumnID = Reader.GetAttribute("colID")
                                    JobParts = New List(Of String)
                                ElseIf Reader.LocalName = "ColTitle" Then
                                    ' Titles read before the first amount column are ignored
                                    ' because ColumnID is still empty.
                                    If ColumnID <> "" Then JobParts.Add(Reader.GetAttribute("value"))
                                ElseIf Reader.LocalName = "ReportData" Then
                                    'End of column names
                                    If ColumnID <> "" Then

                                        'For each parent project, if the last part of the name is the same as the name of
                                        'this record, add parent.
                                        Dim JobId As String = JobIdFromParts(JobParts)
                                        ' ReportData ends the headers, so the last amount column
                                        ' is resolved here; without this step it would never be
                                        ' mapped.
                                        If Not String.IsNullOrEmpty(JobId) Then JobColumns.Add(ColumnID, JobId)
                                    End If
                                ElseIf Reader.LocalName = "DataRow" Then
                                    InDataRow = True
                                    CurrentAccount = ""
                                ElseIf Reader.LocalName = "SubtotalRow" Then
                                    ' Subtotal, total and text rows clear the flag and the
                                    ' account, so only ColData inside a DataRow is stored.
                                    InDataRow = False
                                    CurrentAccount = ""
                                ElseIf Reader.LocalName = "TotalRow" Then
                                    InDataRow = False
                                    CurrentAccount = ""
                                ElseIf Reader.LocalName = "TextRow" Then
                                    InDataRow = False
                                    CurrentAccount = ""
                                ElseIf InDataRow AndAlso (Reader.LocalName = "RowData") AndAlso (Reader.GetAttribute("rowType") = "account") Then
                                    Dim FullName As String = Reader.GetAttribute("value")
                                    ' Find may return Nothing for an unknown full name, and VB
                                    ' compares Nothing equal to an empty string, so that row's
                                    ' amounts are skipped.
                                    CurrentAccount = .AccountNameIndex.Find(FullName)
                                ElseIf InDataRow AndAlso (CurrentAccount <> "") AndAlso (Reader.LocalName = "ColData") Then
                                    Dim DataColumnId As String = Reader.GetAttribute("colID")
                                    ' Example: account 'Materials' with ColData colID 3 value
                                    ' '250.5', where column 3 maps to a job, stores 250.5 for that
                                    ' job and account; an unparsable value stores 0.
                                    If JobColumns.ContainsKey(DataColumnId) Then
                                        Dim Amount As Double = 0
                                        Double.TryParse(Reader.GetAttribute("value"), Amount)
                                        .SetJobAccountAmount(Me.DateRange, JobColumns(DataColumnId), CurrentAccount, Amount)
                                    End If
                                End If
                            End If
                        Loop
                        Reader.Close()
                        ' Recorded only after the response is read, so a missing reader leaves the
                        ' query to run again later.
                        .RecordQuery(KeySet)
                    End If
                End If

            End With
        End If
    End Sub
    ''' <summary>
    ''' Joins a column's title parts into a colon-separated full job name, last part first, and
    ''' looks it up in DataCache's job name index. Parentheses are stripped from every part except
    ''' the first. Example: 'Phase 1', '(Main)', 'Client' give 'Client:Main:Phase 1', while 'Main -
    ''' Other', '(Main)', 'Client' blank the first part in the caller's list and give 'Client:Main'.
    ''' </summary>
    Protected Overridable Function JobIdFromParts(Parts As List(Of String)) As String
        Dim Value As New Text.StringBuilder
        Dim idx As Integer = 0
        'If only two parts, and the last part is equal to the first part w/o the trailing "- other", 
        'then the first part is an amount column heading and is not part of the name.
        If Parts.Count > 1 AndAlso IsOtherAmount(Parts(0), Parts(1)) Then Parts(0) = String.Empty
        For i As Integer = Parts.Count - 1 To 0 Step -1
            Dim nextPart As String = Parts(i)
            If Not String.IsNullOrEmpty(nextPart) Then
                If idx > 0 Then
                    Value.Append(":")
                End If
                If i > 0 Then
                    Value.Append(RemoveSurroundingParens(nextPart))
                Else
                    Value.Append(nextPart)
                End If
                idx += 1
            End If
        Next
        Return DataCache.JobNameIndex.Find(Value.ToString)
    End Function
    ''' <summary>
    ''' True when the child, lower-cased with ' - other' removed and trimmed, equals the lower-cased
    ''' parent without surrounding parentheses, e.g. 'Main - Other' and '(Main)' both become 'main';
    ''' an empty or Nothing side gives False.
    ''' </summary>
    Private Function IsOtherAmount(Child As String, Parent As String) As Boolean
        If String.IsNullOrEmpty(Child) OrElse String.IsNullOrEmpty(Parent) Then Return False
        Dim ChildOther As String = Child.ToLower.Replace(" - other", "").Trim
        Dim ParentRoot As String = RemoveSurroundingParens(Parent).ToLower
        Return ChildOther = ParentRoot
    End Function
    ''' <summary>
    ''' Returns the text inside one pair of parentheses that, apart from spaces, opens and closes
    ''' the value, e.g. ' (Main) ' gives 'Main'. The inner text is not trimmed, and a value not
    ''' wrapped that way, including an empty or all-space one, comes back unchanged.
    ''' </summary>
    Private Function RemoveSurroundingParens(Value As String) As String
        Dim FirstNonSpaceLeft As Integer = 0
        Dim FirstNonSpaceRight As Integer = Value.Length - 1
        While FirstNonSpaceLeft < FirstNonSpaceRight
            If Value(FirstNonSpaceLeft) = " "c Then
                FirstNonSpaceLeft += 1
            ElseIf Value(FirstNonSpaceLeft) = "("c Then
                Exit While
            Else
                Return Value
            End If
        End While
        While FirstNonSpaceLeft < FirstNonSpaceRight
            If Value(FirstNonSpaceRight) = " "c Then
                FirstNonSpaceRight -= 1
            ElseIf Value(FirstNonSpaceRight) = ")"c Then
                Exit While
            Else
                Return Value
            End If
        End While
        If FirstNonSpaceLeft < FirstNonSpaceRight Then
            Return Value.Substring(FirstNonSpaceLeft + 1, FirstNonSpaceRight - FirstNonSpaceLeft - 1)
        End If
        Return Value
    End Function
End Class
