Public Class PreferencesQuery
    Inherits Query

    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' Asks only for AccountingPreferences, so tax and time tracking preferences are left out of
    ''' the reply. Per the note below, a field added in a later qbXML version cannot be queried at
    ''' an earlier one.
    ''' </summary>
    Public Overrides Function OnBuildRequest() As Boolean

        _Request.PushElement("PreferencesQueryRq")
        _Request.Element("IncludeRetElement", "AccountingPreferences")
        _Request.PopElement()
        Return True

    End Function


    '    <RqOnly>Remember this structure. When something is added at version 3.0, it is not possible to query for this information before version 3.0.
    '<PreferencesQueryRq />
    ']
    '<PreferencesQueryRs statusCode="0">
    '	<PreferencesRet>   Returns Preferences  <AccountingPreferencesRet> [0..1]  Returns accounting preferences.  <UseAccountNumbers> UseAccountsNumberBoolean </UseAccountNumbers>
    '		<ClassTrackingPerTxn> ClassTrackingPerTxnBoolean </ClassTrackingPerTxn>
    '		<ClassTrackingPerTxnLine> ClassTrackingPerTxnLineBoolean </ClassTrackingPerTxnLine>
    '		<MultiCurrencyPreferences> [0..1]  <IsMultiCurrencyOn> MultiCurrencyOnBoolean </IsMultiCurrencyOn>
    '			<HomeCurrencyIsoCode> STR32TYPE </HomeCurrencyIsoCode>  New field in version 7.0
    '		</MultiCurrencyPreferences>
    '	</AccountingPreferencesRet>
    '	<TaxPreferencesRet> [0..1]  Returns tax preferences.  <IsUsingSalesTax> STRTYPE </IsUsingSalesTax>
    '	</TaxPreferencesRet>
    '	<TimeTrackingPreferencesRet> [0..1]  Returns time tracking preferences.  <FirstDayOfWeek>DayOfWeek</FirstDayOfWeek>
    '	</TimeTrackingPreferencesRet>
    '</PreferencesRet>
    '</PreferencesQueryRs>
    ']
    '</QBXMLMsgsRs>
    '</QBXML>
    ']
End Class
