''' <summary>
''' Builds a company information request that returns only the company name, first fiscal month,
''' address and EIN.
''' </summary>
Public Class CompanyQuery
    Inherits Query

    Public Overrides Function OnBuildRequest() As Boolean
        With _Request
            .PushElement("CompanyQueryRq")
            .Element("IncludeRetElement", "CompanyName")
            .Element("IncludeRetElement", "FirstMonthFiscalYear")
            .Element("IncludeRetElement", "Address")
            .Element("IncludeRetElement", "EIN")
            .PopElement()
        End With
        Return True
    End Function

End Class
