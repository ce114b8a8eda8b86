''' <summary>
''' Builds an invoice request for a set of jobs over a date range, returning only the transaction
''' date, customer reference and subtotal of each invoice, without line items. Like the credit memo
''' request, it fills an empty job list from Model.Jobs at build time.
''' </summary>
Public Class InvoicesQuery
    Inherits Query

    Private _DateRange As DateRange
    Private _Jobs As List(Of Job)

    Public Sub New()
        _Jobs = New List(Of Job)
    End Sub

    Public Property Jobs() As List(Of Job)
        Get
            Return _Jobs
        End Get
        Set(ByVal value As List(Of Job))
            _Jobs = value
        End Set
    End Property
    Property DateRange() As DateRange
        Get
            If _DateRange Is Nothing Then _DateRange = New DateRange(DateMacroEnum.LastMonth)
            Return _DateRange
        End Get
        Set(ByVal Value As DateRange)
            _DateRange = Value
        End Set
    End Property


    ''' <summary>
    ''' Creates a QBXML query structure to retrieve invoices for the jobs. 
    ''' Return false if the request should not be executed, true if it should.
    ''' </summary>
    ''' <returns></returns>
    Public Overrides Function OnBuildRequest() As Boolean

        ' An empty list means all jobs: the model's jobs are added to this list in place, so it
        ' stays populated for later builds.
        If Jobs.Count = 0 Then
            For Each nextJob As Job In Model.Jobs
                Jobs.Add(nextJob)
            Next
        End If

        With Request
            .PushElement("InvoiceQueryRq")

            ' Always true, since the getter creates a last-month range when none is set.
            If Not DateRange Is Nothing Then
                .PushElement("TxnDateRangeFilter")
                If DateRange.Macro = DateMacroEnum.Custom Then
                    .Element("FromTxnDate", DateRange.FromReportDate)
                    .Element("ToTxnDate", DateRange.ToReportDate)
                Else
                    .Element("DateMacro", DateRange.MacroName)
                End If
                .PopElement()
            End If
            .PushElement("EntityFilter")
            For Each nextJob As Job In Jobs
                .Element("ListID", nextJob.id)
            Next
            .PopElement()
            ' Line items are left out; Subtotal is the only amount returned.
            .Element("IncludeLineItems", "false")
            .Element("IncludeRetElement", "TxnDate")
            .Element("IncludeRetElement", "CustomerRef")
            .Element("IncludeRetElement", "Subtotal")
        End With


        Return True
    End Function
End Class
