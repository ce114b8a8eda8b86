' Stand-in for QuickBooks (a host program that cannot run here), answering from a company data
' file: the requests that change it (AccountAdd, AccountMod, DataExtDefAdd, DataExtAdd/Mod/Del).
' Each change is saved to the data file at once (temp file + rename).
Imports System.Globalization
Imports System.Xml.Linq

Friend Module QbWrites
    Private Function NewSequence(old As String) As String
        Dim s As Long = CompanyFile.UnixNow
        Dim o As Long
        If Long.TryParse(old, o) AndAlso s <= o Then s = o + 1
        Return s.ToString(CultureInfo.InvariantCulture)
    End Function

    Private Sub Indent(e As XElement)
        e.AddBeforeSelf(New XText(vbLf & "  "))
    End Sub

    ''' <summary>Creates an account; 3140 for a bad parent, 3100 for a full name in use.</summary>
    Public Function AccountAdd(cf As CompanyFile, rq As XElement) As RqResult
        Dim add As XElement = rq.Element("AccountAdd")
        If add Is Nothing Then Throw QbxmlAnswer.ParseError("AccountAddRq has no AccountAdd.")
        Dim name As String = If(CStr(add.Element("Name")), "").Trim
        Dim type As String = CStr(add.Element("AccountType"))
        If name = "" OrElse type Is Nothing Then Throw QbxmlAnswer.ParseError("AccountAdd needs Name and AccountType.")
        Dim parent As ListNode = Nothing
        Dim pr As XElement = add.Element("ParentRef")
        If pr IsNot Nothing Then
            parent = CompanyFile.FindRef(cf.Accounts, pr)
            If parent Is Nothing Then
                Dim key As String = If(CStr(pr.Element("ListID")), CStr(pr.Element("FullName")))
                Return New RqResult(3140, "There is an invalid reference to QuickBooks Account """ & key & """ in the Account. QuickBooks error message: Invalid argument.  The specified record does not exist in the list.")
            End If
        End If
        Dim fullName As String = If(parent Is Nothing, name, parent.FullName & ":" & name)
        If CompanyFile.Find(cf.Accounts, fullName) IsNot Nothing Then
            Return New RqResult(3100, "The name """ & fullName & """ of the list element is already in use.")
        End If
        Dim id As String = cf.NewListID
        Dim seq As String = NewSequence(Nothing)
        ' Only Name, ParentRef, AccountType, AccountNumber and Desc from the request are stored.
        ' Other AccountAdd fields that QuickBooks accepts, such as OpenBalance and
        ' OpenBalanceDate, are ignored here without an error.
        Dim acc As New XElement("AccountRet",
            New XElement("ListID", id), New XElement("TimeCreated", CompanyFile.Stamp), New XElement("TimeModified", CompanyFile.Stamp),
            New XElement("EditSequence", seq), New XElement("Name", name), New XElement("IsActive", "true"))
        If parent IsNot Nothing Then acc.Add(New XElement("ParentRef", New XElement("ListID", parent.ListID)))
        acc.Add(New XElement("AccountType", type))
        If Not String.IsNullOrEmpty(CStr(add.Element("AccountNumber"))) Then acc.Add(New XElement("AccountNumber", CStr(add.Element("AccountNumber"))))
        If Not String.IsNullOrEmpty(CStr(add.Element("Desc"))) Then acc.Add(New XElement("Desc", CStr(add.Element("Desc"))))
        ' Right after the parent's subtree, or after the last account for a top-level one.
        Dim anchor As XElement = Nothing
        If parent IsNot Nothing Then
            anchor = cf.Accounts.Last(Function(a) a.IsUnder(parent)).El
        Else
            anchor = cf.Root.Elements("AccountRet").LastOrDefault
        End If
        If anchor IsNot Nothing Then
            anchor.AddAfterSelf(acc)
        ElseIf cf.Root.Elements.Any Then
            cf.Root.Elements.First.AddBeforeSelf(acc)
        Else
            cf.Root.Add(acc)
        End If
        Indent(acc)
        cf.Save()
        Dim r As New RqResult
        r.Items.Add(QbxmlAnswer.Shape(QbxmlAnswer.RetOf(CompanyFile.Find(cf.Accounts, id), True), rq))
        Return r
    End Function

    ''' <summary>ListID must exist (3000), EditSequence must match (3200); applies IsActive, Name, AccountNumber.</summary>
    Public Function AccountMod(cf As CompanyFile, rq As XElement) As RqResult
        Dim m As XElement = rq.Element("AccountMod")
        If m Is Nothing Then Throw QbxmlAnswer.ParseError("AccountModRq has no AccountMod.")
        Dim id As String = If(CStr(m.Element("ListID")), "")
        Dim acc As ListNode = cf.Accounts.FirstOrDefault(Function(a) a.ListID = id)
        If acc Is Nothing Then Return New RqResult(3000, "The given object ID """ & id & """ in the field ""list id"" is invalid.")
        Dim seq As String = CStr(m.Element("EditSequence"))
        Dim current As String = CStr(acc.El.Element("EditSequence"))
        If seq <> current Then Return New RqResult(3200, "The provided edit sequence """ & seq & """ is out-of-date.")
        Dim newName As String = CStr(m.Element("Name"))
        If newName IsNot Nothing AndAlso newName <> acc.Name Then
            Dim fullName As String = If(acc.Parent Is Nothing, newName, acc.Parent.FullName & ":" & newName)
            If CompanyFile.Find(cf.Accounts, fullName) IsNot Nothing Then Return New RqResult(3100, "The name """ & fullName & """ of the list element is already in use.")
        End If
        ' Only these four fields are applied. Other AccountMod fields that QuickBooks honours,
        ' such as ParentRef and AccountType, are ignored here without an error, so an account
        ' cannot be moved or retyped through this request.
        For Each field As String In {"Name", "IsActive", "AccountNumber", "Desc"}
            Dim v As XElement = m.Element(field)
            If v Is Nothing Then Continue For
            If acc.El.Element(field) IsNot Nothing Then
                acc.El.Element(field).Value = v.Value
            Else
                acc.El.Add(New XElement(field, v.Value))
            End If
        Next
        SetChild(acc.El, "EditSequence", NewSequence(current))
        SetChild(acc.El, "TimeModified", CompanyFile.Stamp)
        ' As in QuickBooks, an inactive parent makes its sub-accounts inactive too (otherwise the
        ' active list would hold sub-accounts whose parent it leaves out).
        If String.Equals(CStr(m.Element("IsActive")), "false", StringComparison.OrdinalIgnoreCase) Then
            For Each s As ListNode In cf.Accounts.Where(Function(a) a IsNot acc AndAlso a.IsUnder(acc) AndAlso a.IsActive)
                SetChild(s.El, "IsActive", "false")
                SetChild(s.El, "EditSequence", NewSequence(CStr(s.El.Element("EditSequence"))))
                SetChild(s.El, "TimeModified", CompanyFile.Stamp)
            Next
        End If
        cf.Save()
        Dim r As New RqResult
        r.Items.Add(QbxmlAnswer.Shape(QbxmlAnswer.RetOf(CompanyFile.Find(cf.Accounts, id), True), rq))
        Return r
    End Function

    Private Sub SetChild(e As XElement, name As String, value As String)
        If e.Element(name) IsNot Nothing Then e.Element(name).Value = value Else e.Add(New XElement(name, value))
    End Sub

    Private Function SameOwner(e As XElement, owner As String, name As String) As Boolean
        Return String.Equals(CStr(e.Element("OwnerID")), owner, StringComparison.OrdinalIgnoreCase) AndAlso
               String.Equals(CStr(e.Element("DataExtName")), name, StringComparison.OrdinalIgnoreCase)
    End Function

    ''' <summary>Defines a custom field; 3100 when (OwnerID, DataExtName) is already defined.</summary>
    Public Function DataExtDefAdd(cf As CompanyFile, rq As XElement) As RqResult
        Dim a As XElement = rq.Element("DataExtDefAdd")
        If a Is Nothing Then Throw QbxmlAnswer.ParseError("DataExtDefAddRq has no DataExtDefAdd.")
        Dim owner As String = CStr(a.Element("OwnerID")), name As String = CStr(a.Element("DataExtName"))
        If cf.Root.Elements("DataExtDefRet").Any(Function(d) SameOwner(d, owner, name)) Then
            Return New RqResult(3100, "The name """ & name & """ of the list element is already in use.")
        End If
        Dim def As New XElement("DataExtDefRet", New XElement("OwnerID", owner), New XElement("DataExtID", cf.Root.Elements("DataExtDefRet").Count + 1),
                                New XElement("DataExtName", name), New XElement("DataExtType", CStr(a.Element("DataExtType"))))
        For Each o As XElement In a.Elements("AssignToObject")
            def.Add(New XElement("AssignToObject", o.Value))
        Next
        Dim anchor As XElement = If(cf.Root.Elements("DataExtDefRet").LastOrDefault, cf.Root.Element("PreferencesRet"))
        If anchor Is Nothing Then anchor = cf.Root.Element("CompanyRet")
        If anchor IsNot Nothing Then anchor.AddAfterSelf(def) Else cf.Root.AddFirst(def)
        Indent(def)
        cf.Save()
        Dim r As New RqResult
        r.Items.Add(QbxmlAnswer.Clean(def))
        Return r
    End Function

    ''' <summary>DataExtAdd/Mod/Del on the company record (OtherDataExtType Company); 3120 when the definition
    ''' or value is missing, 3100 when DataExtAdd finds a value already there.</summary>
    Public Function DataExt(cf As CompanyFile, rq As XElement) As RqResult
        Dim kind As String = rq.Name.LocalName.Substring(0, rq.Name.LocalName.Length - 2)
        Dim body As XElement = rq.Element(kind)
        If body Is Nothing Then Throw QbxmlAnswer.ParseError(rq.Name.LocalName & " has no " & kind & ".")
        ' QuickBooks also accepts DataExt requests on list and transaction objects
        ' (ListDataExtType, TxnDataExtType). This stub answers status 1030 for any request whose
        ' OtherDataExtType is not Company, including requests that have no OtherDataExtType at
        ' all.
        If CStr(body.Element("OtherDataExtType")) <> "Company" Then Return QbxmlAnswer.Unsupported(kind & " on anything but the company")
        Dim owner As String = CStr(body.Element("OwnerID")), name As String = CStr(body.Element("DataExtName"))
        Dim def As XElement = cf.Root.Elements("DataExtDefRet").FirstOrDefault(Function(d) SameOwner(d, owner, name))
        If def Is Nothing Then Return New RqResult(3120, "Object """ & name & """ specified in the request cannot be found.")
        Dim company As XElement = cf.Root.Element("CompanyRet")
        If company Is Nothing Then company = New XElement("CompanyRet") : cf.Root.AddFirst(company)
        Dim existing As XElement = company.Elements("DataExtRet").FirstOrDefault(Function(d) SameOwner(d, owner, name))
        Dim r As New RqResult
        Select Case kind
            Case "DataExtAdd", "DataExtMod"
                If kind = "DataExtAdd" AndAlso existing IsNot Nothing Then Return New RqResult(3100, "The name """ & name & """ of the list element is already in use.")
                If kind = "DataExtMod" AndAlso existing Is Nothing Then Return New RqResult(3120, "Object """ & name & """ specified in the request cannot be found.")
                If existing Is Nothing Then
                    existing = New XElement("DataExtRet", New XElement("OwnerID", owner), New XElement("DataExtName", name),
                                            New XElement("DataExtType", CStr(def.Element("DataExtType"))), New XElement("DataExtValue", ""))
                    company.Add(existing)
                End If
                existing.Element("DataExtValue").Value = If(CStr(body.Element("DataExtValue")), "")
                r.Items.Add(QbxmlAnswer.Clean(existing))
            Case Else
                If existing Is Nothing Then Return New RqResult(3120, "Object """ & name & """ specified in the request cannot be found.")
                existing.Remove()
                r.Items.Add(New XElement("DataExtDelRet", New XElement("OwnerID", owner), New XElement("DataExtName", name),
                                         New XElement("OtherDataExtType", "Company"), New XElement("TimeDeleted", CompanyFile.Stamp)))
        End Select
        cf.Save()
        Return r
    End Function
End Module
