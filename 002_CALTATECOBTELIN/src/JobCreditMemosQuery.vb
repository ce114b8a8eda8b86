''' <summary>
''' Builds a credit memo request for one job, with no date filter, returning each memo's transaction
''' date, pending flag and line detail; JobId must be set first, as it is the only entity in the
''' filter.
''' </summary>
Public Class JobCreditMemosQuery
    Inherits Query

    Private _JobId As String

    Property JobId() As String
        Get
            Return _JobId
        End Get
        Set(value As String)
            _JobId = value
        End Set
    End Property

    Public Overrides Function OnBuildRequest() As Boolean
        With Request
            .PushElement("CreditMemoQueryRq")

            .PushElement("EntityFilter")
            .Element("ListID", Me.JobId)
            .PopElement()
            .Element("IncludeLineItems", "true")
            .Element("IncludeRetElement", "TxnDate")
            .Element("IncludeRetElement", "CreditMemoLineRet")
            .Element("IncludeRetElement", "IsPending")
        End With
        Return True
    End Function

End Class
