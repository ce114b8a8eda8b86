''' <summary>
''' Get the total for each major account for a given date, including Revenue 
''' and COGS accounts
''' </summary>
''' <remarks>
''' </remarks>
Public Class AccountTotalsQuery
    Inherits Query

    ''' <summary>
    ''' Requests an accrual-basis standard profit-and-loss summary for one date range and stores
    ''' each known account's amount in DataCache under that range. The DateRange setter keeps a date
    ''' key in step with the range, and OnBuildRequest writes the range as either explicit dates or
    ''' a named macro. LoadData skips the fetch when DataCache already reports the key set as
    ''' executed; otherwise it builds, sends and stream-reads the report, then records the key set.
    ''' </summary>
    Private _DateRange As DateRange
    Private _AccountIds As List(Of String)
    Private _JobIds As List(Of String)
    Private _DateKey As String

    Property DateRange() As DateRange
        Get
            Return _DateRange
        End Get
        Set(ByVal value As DateRange)
            _DateRange = value
            ' A Nothing range leaves an empty key instead of the previous range's key.
            If value Is Nothing Then
                _DateKey = String.Empty
            Else
                _DateKey = _DateRange.DateKey
            End If
        End Set
    End Property
    Public Overrides Function OnBuildRequest() As Boolean
        If _DateRange Is Nothing Then
            _DateRange = New DateRange(DateMacroEnum.All)
        End If
        _Request.PushElement("GeneralSummaryReportQueryRq")
        _Request.Element("GeneralSummaryReportType", "ProfitAndLossStandard")
        ' Only a custom range sends from/to dates; any other macro is sent by name alone.
        If _DateRange.Macro = DateMacroEnum.Custom Then
            _Request.PushElement("ReportPeriod")
            _Request.Element("FromReportDate", _DateRange.FromReportDate)
            _Request.Element("ToReportDate", _DateRange.ToReportDate)
            _Request.PopElement()
        Else
            _Request.Element("ReportDateMacro", _DateRange.MacroName)
        End If
        _Request.Element("ReportDetailLevelFilter", "All")
        _Request.Element("ReportBasis", "Accrual")
        _Request.PopElement()
        Return True
    End Function
    Public Sub LoadData()
        With DataCache
            ' DateRange must be set before this call, because its key is read before BuildRequest
            ' could apply the All default.
            Dim KeySet As String() = {DateRange.DateKey, "AccountTotals"}
            If Not .QueryExecuted(KeySet) Then
                Me.BuildRequest()
                Dim Reader As Xml.XmlTextReader = Me.QBConnection.GetReader(_Request.GetXML())
                ' With no reader nothing is parsed or recorded, so a later call fetches again.
                If Reader IsNot Nothing Then
                    Dim FullName As String = ""
                    Dim Amount As Double = 0
                    Dim DataRowFound As Boolean = False

                    ' A DataRow element arms DataRowFound, its RowData gives the full name, and
                    ' the first ColData with colID 2 gives the amount and disarms it.
                    Do While Reader.Read
                        If Reader.NodeType = Xml.XmlNodeType.Element Then
                            If DataRowFound Then
                                If Reader.NodeType = Xml.XmlNodeType.Element Then
                                    If Reader.LocalName = "RowData" Then
                                        FullName = Reader.GetAttribute("value")
                                        Amount = 0
                                    ElseIf Reader.LocalName = "ColData" Then
                                        ' Example: RowData 'Income:Sales' then colID 2 value
                                        ' '1500.00' stores 1500 for the mapped account name; an
                                        ' unparsable value stores 0, since TryParse resets Amount.
                                        If Reader.GetAttribute("colID") = "2" Then
                                            Double.TryParse(Reader.GetAttribute("value"), Amount)
                                            Dim AccountName As String = .AccountNameIndex.Find(FullName)
                                            If Not String.IsNullOrEmpty(AccountName) Then
                                                .SetAccountAmount(DateRange, AccountName, Amount)
                                            End If
                                            FullName = ""
                                            Amount = 0
                                            DataRowFound = False
                                        End If
                                    End If
                                End If
                            Else
                                If Reader.LocalName = "DataRow" Then
                                    DataRowFound = True
                                End If
                            End If
                        End If
                    Loop
                    Reader.Close()
                    .RecordQuery(KeySet)
                End If
            End If
        End With
    End Sub
End Class
