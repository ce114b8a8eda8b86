Public Class PayrollItemQuery
    Inherits Query

    ''' <summary>
    ''' Requests wage payroll items, returning only Name and ExpenseAccountRef. Other fields of
    ''' PayrollItemWageRet below are not returned. No ActiveStatus is sent, so the qbXML default of
    ''' active items only applies.
    ''' </summary>
    Public Overrides Function OnBuildRequest() As Boolean

        _Request.PushElement("PayrollItemWageQueryRq")
        _Request.Element("IncludeRetElement", "Name")
        _Request.Element("IncludeRetElement", "ExpenseAccountRef")
        _Request.Close()
        Return True

    End Function

End Class

'<PayrollItemWageQueryRq 
'	requestID [0..1]
'	iterator=Continue | Start [0..1]
'	iteratorID [0..1]>
'	ListID [0..100] 
'	FullName [0..100] 
'	ActiveStatus=All | ActiveOnly | InactiveOnly [0..1] 
'	MaxReturned [0..1] 
'	FromModifiedDate [0..1] 
'	ToModifiedDate [0..1] 
'	<NameFilter> [0..1]  A name filter allows you to return objects whose Name or FullName field matches or partially matches a string that you specify.  <MatchCriterion> StartsWith | Contains | EndsWith </MatchCriterion>  <Name> STRTYPE </Name>
'	</NameFilter>
'	<IncludeRetElement> [0..*]  The name of a field that can be returned.  Default is all fields . STRTYPE </IncludeRetElement>
'</PayrollItemWageQueryRq>

'<PayrollItemWageRet>
'	ListID 
'	TimeCreated [0..1] 
'	TimeModified [0..1] 
'	EditSequence 
'	Name 
'	FullName 
'	ListSubType 
'	IsActive [0..1] 
'	<ParentRef> [0..1]  Reference to its parent, if any.  <ListID>IDTYPE</ListID>  <FullName> STRTYPE </FullName>
'	</ParentRef>
'	<SublevelNum> [0..1]
'		INTTYPE
'	</SublevelNum>
'	<ExpenseAccountRef> [0..1]  Reference to the associated expense account.  <ListID>IDTYPE</ListID>  <FullName> STRTYPE </FullName>
'	</ExpenseAccountRef>
'	<ExtraInfoList> [0..1]
'		<DefaultInfo> [0..*]  <DefaultName> STRTYPE </DefaultName>  <DefaultValue> STRTYPE </DefaultValue>
'		</DefaultInfo>
'	</ExtraInfoList>
'	<DataExtRet> [0..*]  Returns a QuickBooks custom field.  <OwnerID> GUIDTYPE </OwnerID>
'		<DataExtName> STR31TYPE </DataExtName>
'		<DataExtType> DataExtTypeEnum </DataExtType>
'		<DataExtValue> ANY DATAEXT TYPE </DataExtValue>
'	</DataExtRet>
