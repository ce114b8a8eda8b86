' Stand-in for QuickBooks (a host program that cannot run here): the company data file it answers
' from. Loads the XML file, reloads it when its last-write time changes, derives full names and
' sublevels, and writes it back atomically (temp file + rename).
Imports System.Globalization
Imports System.IO
Imports System.Xml.Linq

''' <summary>An account, customer/job, employee or item of the data file.</summary>
Friend Class ListNode
    Public El As XElement
    Public ListID As String
    Public Name As String
    Public Parent As ListNode
    Public ReadOnly Children As New List(Of ListNode)
    Public FullName As String
    Public Sublevel As Integer
    Public Number As String
    Public AccountType As String
    ''' <summary>Account segment as reports print it ("6010 · Indirect Labor" with account numbers on).</summary>
    Public Segment As String
    ''' <summary>Account full name as reports print it.</summary>
    Public Display As String

    Public ReadOnly Property IsActive As Boolean
        Get
            Return Not String.Equals(CStr(El.Element("IsActive")), "false", StringComparison.OrdinalIgnoreCase)
        End Get
    End Property

    Public Function IsUnder(other As ListNode) As Boolean
        Dim n As ListNode = Me
        While n IsNot Nothing
            If n Is other Then Return True
            n = n.Parent
        End While
        Return False
    End Function
End Class

''' <summary>One general-ledger line (&lt;Posting&gt;), the source of every report.</summary>
Friend Class PostingLine
    Public Order As Integer
    Public TxnDate As Date
    Public TxnType As String
    Public Name As String
    Public Account As ListNode
    Public Job As ListNode
    Public Item As String
    Public Qty As Decimal?
    Public Amount As Decimal
End Class

Friend Class CompanyFile
    Private Shared ReadOnly Cache As New Dictionary(Of String, CompanyFile)(StringComparer.Ordinal)
    Friend Shared ReadOnly Inv As CultureInfo = CultureInfo.InvariantCulture

    Public ReadOnly Path As String
    Public Doc As XDocument
    Private _Stamp As DateTime

    Public Accounts As List(Of ListNode)
    Public Customers As List(Of ListNode)
    Public Employees As List(Of ListNode)
    Public Items As List(Of ListNode)
    Public PayrollItems As List(Of ListNode)
    Public Lines As List(Of PostingLine)
    Public UsingNumbers As Boolean

    Private Sub New(fullPath As String)
        Path = fullPath
    End Sub

    ''' <summary>The cached file for a path, (re)loaded when its last-write time changed.</summary>
    Public Shared Function Open(fileName As String) As CompanyFile
        Dim full As String = IO.Path.GetFullPath(fileName)
        Dim cf As CompanyFile = Nothing
        If Not Cache.TryGetValue(full, cf) Then
            cf = New CompanyFile(full)
            Cache(full) = cf
        End If
        cf.Refresh()
        Return cf
    End Function

    Public Sub Refresh()
        Dim stamp As DateTime = File.GetLastWriteTimeUtc(Path)
        If Doc Is Nothing OrElse stamp <> _Stamp Then
            ' A file that cannot be read is reported as QuickBooks reports a damaged company file:
            ' a COMException, which the program shows instead of waiting for a session forever.
            Try
                Doc = XDocument.Load(Path, LoadOptions.PreserveWhitespace)
                _Stamp = stamp
                BuildIndex()
            Catch ex As Exception When Not TypeOf ex Is Runtime.InteropServices.COMException
                Doc = Nothing
                Throw New Runtime.InteropServices.COMException("The company data file """ & Path & """ could not be read: " & ex.Message)
            End Try
        End If
    End Sub

    ''' <summary>Writes the data file to a temp file beside it, then renames it over the original.</summary>
    Public Sub Save()
        Dim tmp As String = Path & ".tmp" & Guid.NewGuid.ToString("N").Substring(0, 8)
        Dim settings As New Xml.XmlWriterSettings With {.OmitXmlDeclaration = Doc.Declaration Is Nothing, .Encoding = New Text.UTF8Encoding(False)}
        Using w As Xml.XmlWriter = Xml.XmlWriter.Create(tmp, settings)
            Doc.Save(w)
        End Using
        Try
            File.Replace(tmp, Path, Nothing)
        Catch ex As Exception When TypeOf ex Is PlatformNotSupportedException OrElse TypeOf ex Is IOException
            File.Delete(Path)
            File.Move(tmp, Path)
        End Try
        _Stamp = File.GetLastWriteTimeUtc(Path)
        BuildIndex()
    End Sub

    Public ReadOnly Property Root As XElement
        Get
            Return Doc.Root
        End Get
    End Property

    Public Function RootAttr(name As String) As String
        Return CStr(Doc.Root.Attribute(name))
    End Function

    Public Function Flag(name As String) As Boolean
        Return String.Equals(RootAttr(name), "true", StringComparison.OrdinalIgnoreCase)
    End Function

    ''' <summary>The root's today="yyyy-MM-dd" when set (tests of the stand-in), otherwise the clock.</summary>
    Public Function Today() As Date
        Dim d As Date
        If Date.TryParseExact(RootAttr("today"), "yyyy-MM-dd", Inv, DateTimeStyles.None, d) Then Return d
        Return Date.Today
    End Function

    ''' <summary>
    ''' qbXML gives FirstMonthFiscalYear as an English month name such as "January", but this stub
    ''' also accepts a number from 1 to 12, and it returns 1 (January) when the value is missing,
    ''' empty or not recognised.
    ''' </summary>
    Public Function FirstFiscalMonth() As Integer
        Dim v As String = CStr(Root.Element("CompanyRet")?.Element("FirstMonthFiscalYear"))
        If String.IsNullOrEmpty(v) Then Return 1
        Dim n As Integer
        If Integer.TryParse(v, n) AndAlso n >= 1 AndAlso n <= 12 Then Return n
        For m As Integer = 1 To 12
            If String.Equals(Inv.DateTimeFormat.GetMonthName(m), v.Trim, StringComparison.OrdinalIgnoreCase) Then Return m
        Next
        Return 1
    End Function

    Public Sub BuildIndex()
        UsingNumbers = String.Equals(CStr(Root.Descendants("IsUsingAccountNumbers").FirstOrDefault), "true", StringComparison.OrdinalIgnoreCase)
        Accounts = BuildList(Root.Elements("AccountRet"))
        For Each a As ListNode In Accounts
            a.Number = CStr(a.El.Element("AccountNumber"))
            a.AccountType = CStr(a.El.Element("AccountType"))
            a.Segment = If(UsingNumbers AndAlso Not String.IsNullOrEmpty(a.Number), a.Number & " " & ChrW(&HB7) & " " & a.Name, a.Name)
            a.Display = If(a.Parent Is Nothing, a.Segment, a.Parent.Display & ":" & a.Segment)
        Next
        Customers = BuildList(Root.Elements("CustomerRet"))
        Employees = BuildList(Root.Elements("EmployeeRet"))
        Items = BuildList(Root.Elements.Where(Function(e) e.Name.LocalName.StartsWith("Item") AndAlso e.Name.LocalName.EndsWith("Ret")))
        PayrollItems = BuildList(Root.Elements("PayrollItemWageRet"))

        Lines = New List(Of PostingLine)
        Dim i As Integer = 0
        For Each p As XElement In Root.Elements("Posting")
            Dim ln As New PostingLine With {.Order = i, .TxnType = CStr(p.Attribute("type")), .Name = CStr(p.Attribute("name")),
                                            .Item = CStr(p.Attribute("item"))}
            i += 1
            ln.TxnDate = Date.ParseExact(CStr(p.Attribute("date")), "yyyy-MM-dd", Inv)
            ln.Amount = Decimal.Parse(CStr(p.Attribute("amount")), NumberStyles.Number, Inv)
            Dim q As String = CStr(p.Attribute("qty"))
            If Not String.IsNullOrEmpty(q) Then ln.Qty = Decimal.Parse(q, NumberStyles.Number, Inv)
            ln.Account = Find(Accounts, CStr(p.Attribute("account")))
            If ln.Account Is Nothing Then Throw New InvalidDataException("Posting line " & i & ": unknown account """ & CStr(p.Attribute("account")) & """ in " & Path)
            Dim job As String = CStr(p.Attribute("job"))
            If Not String.IsNullOrEmpty(job) Then
                ln.Job = Find(Customers, job)
                If ln.Job Is Nothing Then Throw New InvalidDataException("Posting line " & i & ": unknown customer/job """ & job & """ in " & Path)
            End If
            Lines.Add(ln)
        Next
    End Sub

    ''' <summary>Builds a tree from ParentRef (ListID or FullName) and returns it in pre-order.</summary>
    Private Shared Function BuildList(elements As IEnumerable(Of XElement)) As List(Of ListNode)
        Dim nodes As New List(Of ListNode)
        Dim byId As New Dictionary(Of String, ListNode)(StringComparer.Ordinal)
        For Each e As XElement In elements
            Dim n As New ListNode With {.El = e, .ListID = CStr(e.Element("ListID")), .Name = CStr(e.Element("Name"))}
            nodes.Add(n)
            If n.ListID IsNot Nothing Then byId(n.ListID) = n
        Next
        ' Parents by ListID first, then by FullName once the ListID ones give full names.
        Dim byName As New List(Of ListNode)
        For Each n As ListNode In nodes
            Dim pr As XElement = n.El.Element("ParentRef")
            If pr Is Nothing Then Continue For
            Dim pid As String = CStr(pr.Element("ListID"))
            Dim p As ListNode = Nothing
            If pid IsNot Nothing AndAlso byId.TryGetValue(pid, p) Then n.Parent = p Else byName.Add(n)
        Next
        For pass As Integer = 0 To 5
            SetFullNames(nodes)
            For Each n As ListNode In byName.ToArray
                Dim pfn As String = CStr(n.El.Element("ParentRef").Element("FullName"))
                Dim p As ListNode = nodes.FirstOrDefault(Function(x) x IsNot n AndAlso String.Equals(x.FullName, pfn, StringComparison.OrdinalIgnoreCase))
                If p IsNot Nothing Then n.Parent = p : byName.Remove(n)
            Next
        Next
        SetFullNames(nodes)
        For Each n As ListNode In nodes
            If n.Parent IsNot Nothing Then n.Parent.Children.Add(n)
        Next
        Dim ordered As New List(Of ListNode)
        For Each n As ListNode In nodes.Where(Function(x) x.Parent Is Nothing)
            AddPreOrder(n, ordered)
        Next
        Return ordered
    End Function

    Private Shared Sub SetFullNames(nodes As List(Of ListNode))
        For Each n As ListNode In nodes
            Dim parts As New List(Of String)
            Dim x As ListNode = n
            Dim depth As Integer = 0
            While x IsNot Nothing AndAlso depth < 50
                parts.Insert(0, x.Name)
                x = x.Parent
                depth += 1
            End While
            n.FullName = String.Join(":", parts)
            n.Sublevel = parts.Count - 1
        Next
    End Sub

    Private Shared Sub AddPreOrder(n As ListNode, into As List(Of ListNode))
        into.Add(n)
        For Each c As ListNode In n.Children
            AddPreOrder(c, into)
        Next
    End Sub

    ''' <summary>A record by ListID (exact) or FullName (case-insensitive).</summary>
    Public Shared Function Find(list As List(Of ListNode), key As String) As ListNode
        If String.IsNullOrEmpty(key) Then Return Nothing
        For Each n As ListNode In list
            If n.ListID = key Then Return n
        Next
        For Each n As ListNode In list
            If String.Equals(n.FullName, key, StringComparison.OrdinalIgnoreCase) Then Return n
        Next
        Return Nothing
    End Function

    ''' <summary>A customer/job, employee or item reached by a reference element (ListID or FullName).</summary>
    Public Shared Function FindRef(list As List(Of ListNode), refEl As XElement) As ListNode
        If refEl Is Nothing Then Return Nothing
        Dim n As ListNode = Find(list, CStr(refEl.Element("ListID")))
        If n Is Nothing Then n = Find(list, CStr(refEl.Element("FullName")))
        Return n
    End Function

    ''' <summary>A new ListID: next hex counter above the file's, a dash, Unix time.</summary>
    Public Function NewListID() As String
        Dim max As Long = &H80000000L
        For Each e As XElement In Root.Descendants("ListID")
            Dim s As String = e.Value.Split("-"c)(0)
            Dim v As Long
            If Long.TryParse(s, NumberStyles.HexNumber, Inv, v) AndAlso v > max Then max = v
        Next
        Return (max + 1).ToString("X8", Inv) & "-" & UnixNow().ToString(Inv)
    End Function

    Public Shared Function UnixNow() As Long
        Return DateTimeOffset.UtcNow.ToUnixTimeSeconds
    End Function

    Public Shared Function Stamp() As String
        Return DateTimeOffset.Now.ToString("yyyy-MM-ddTHH:mm:sszzz", Inv)
    End Function
End Class
