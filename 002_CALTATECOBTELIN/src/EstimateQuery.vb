'----------------------------------------------------------------------------------------
'   sample estimate for 140000-1152303450
'   <?xml version="1.0" ?>
'-    <QBXML>
'        <QBXMLMsgsRs>
'-            <EstimateQueryRs requestID="1" statusCode="0"
'              statusSeverity="Info" statusMessage="Status OK">
'-                <EstimateRet>
'                    <TxnID>35108-1164652894</TxnID> 
'                    <TimeCreated>2006-11-27T14:34:54-07:00</TimeCreated> 
'                    <TimeModified>2006-11-27T14:34:54-07:00</TimeModified> 
'                    <EditSequence>1164652894</EditSequence> 
'                    <TxnNumber>1</TxnNumber> 
'-                    <CustomerRef>
'                        <ListID>140000-1152303450</ListID> 
'                    </CustomerRef>
'                    <TxnDate>2006-11-21</TxnDate> 
'                    <RefNumber>Estimation Spreadsheet</RefNumber> 
'-                    <TermsRef>
'                        <ListID>9000-1036177329</ListID> 
'                    </TermsRef>
'                    <DueDate>2006-12-31</DueDate> 
'-                    <ItemSalesTaxRef>
'                        <FullName>NON</FullName> 
'                    </ItemSalesTaxRef>
'                    <Memo>Spreadsheet dated 11-21-2006. Prices good thru 12/31/2006.</Memo> 
'                    <IsToBePrinted>false</IsToBePrinted> 
'                    <IsToBeEmailed>true</IsToBeEmailed> 
'-                    <DataExtRet>
'                        <OwnerID>0</OwnerID> 
'                        <DataExtName>Decline Date</DataExtName> 
'                        <DataExtType>STR255TYPE</DataExtType> 
'                        <DataExtValue>2006-12-21</DataExtValue> 
'                    </DataExtRet>
'-                    <DataExtRet>
'                        <OwnerID>0</OwnerID> 
'                        <DataExtName>PM Mail List</DataExtName> 
'                        <DataExtType>STR255TYPE</DataExtType> 
'                    </DataExtRet>
'-                    <DataExtRet>
'                        <OwnerID>0</OwnerID> 
'                        <DataExtName>Del Triggered</DataExtName> 
'                        <DataExtType>STR255TYPE</DataExtType> 
'                        <DataExtValue>Yes</DataExtValue> 
'                    </DataExtRet>
'-                    <DataExtRet>
'                        <OwnerID>0</OwnerID> 
'                        <DataExtName>Del Trigger Email list</DataExtName> 
'                        <DataExtType>STR255TYPE</DataExtType> 
'                    </DataExtRet>
'-                    <DataExtRet>
'                        <OwnerID>0</OwnerID> 
'                        <DataExtName>Del Trigger Text</DataExtName> 
'                        <DataExtType>STR255TYPE</DataExtType> 
'                        <DataExtValue>The proposal was declined!</DataExtValue> 
'                    </DataExtRet>
'-                    <DataExtRet>
'                        <OwnerID>0</OwnerID> 
'                        <DataExtName>Imported</DataExtName> 
'                        <DataExtType>STR255TYPE</DataExtType> 
'                        <DataExtValue>No</DataExtValue> 
'                    </DataExtRet>
'-                    <DataExtRet>
'                        <OwnerID>0</OwnerID> 
'                        <DataExtName>Record State</DataExtName> 
'                        <DataExtType>STR255TYPE</DataExtType> 
'                        <DataExtValue>saved</DataExtValue> 
'                    </DataExtRet>
'                </EstimateRet>
'            </EstimateQueryRs>
'        </QBXMLMsgsRs>
'    </QBXML>

Public Class EstimateQuery
    Inherits Query

#Region "Properties"

    ''' <summary>
    ''' ListID of the customer or job, as it appears in CustomerRef in the sample above.
    ''' </summary>
    Public Property JobId As String

#End Region

    ''' <summary>
    ''' Builds one EstimateQueryRq that returns every estimate for JobId, together with its lines.
    ''' </summary>
    Public Overrides Function OnBuildRequest() As Boolean

        _Request.PushElement("EstimateQueryRq")
        ' A plain ListID in EntityFilter matches only that one entity. Sub-jobs would be matched
        ' only through ListIDWithChildren, which is not sent.
        _Request.PushElement("EntityFilter")
        _Request.Element("ListID", JobId)
        _Request.PopElement()
        ' Without this flag, estimates come back with headers only, as in the sample, and no
        ' EstimateLineRet elements.
        _Request.Element("IncludeLineItems", "true")
        ' Closes EstimateQueryRq. EntityFilter was already popped above.
        _Request.PopElement()
        Return True

    End Function

End Class
