'-------------------------------------------------------------------------------------
'    From the 7.0 docs (not found in the 6.0 docs)
'-------------------------------------------------------------------------------------
'        <InvoiceRet>...
'            <TimeCreated >2008-02-09T07:42:38-05:00</TimeCreated > [0..1]  - Time the object was created, indicated as YYYY-MM-DD'T'HH:MM:SS-TIMEZONE
'            <TimeModified >2008-02-09T07:42:38-05:00</TimeModified > [0..1]  - Time the object was last modified YYYY-MM-DD'T'HH:MM:SS-TIMEZONE
'-------------------------------------------------------------------------------------

Public Class JobInvoicesQuery
    Inherits Query

#Region "properties"

    ''' <summary>
    ''' ListID of the customer or job whose invoices are wanted.
    ''' </summary>
    Public Property JobId As String

#End Region

    Public Overrides Function OnBuildRequest() As Boolean

        Request.PushElement("InvoiceQueryRq")
        Request.PushElement("EntityFilter")
        Request.Element("ListID", JobId)
        Request.PopElement()
        ' Line elements are returned only with this flag, even though they are also named below.
        Request.Element("IncludeLineItems", "true")
        ' IncludeRetElement limits the reply to these fields, so TimeCreated, TimeModified and the
        ' other invoice fields are not returned.
        Request.Element("IncludeRetElement", "TxnDate")
        Request.Element("IncludeRetElement", "InvoiceLineRet")
        Request.Element("IncludeRetElement", "InvoiceLineGroupRet")
        Request.Element("IncludeRetElement", "IsPending")
        Return True

    End Function

End Class
