' Provides small shared helpers: read-only registry checks addressed by hive abbreviation, text
' helpers for names, captions and report cells, currency and percent parsing, and readers for XML
' node text that fall back to defaults. In the registry checks, KeyFromHiveName resolves the hive
' and the subkey is opened read-only. A missing level or an exception becomes False. The XMLUtil
' overloads chain together: the typed overload calls the path overload, which trims the text, and
' the path overload recurses to reach the node's own text.
Imports System.IO
Imports System.Text
Imports System.Text.RegularExpressions
Imports System.Xml
Imports Microsoft.Win32

Public Class RegistryUtil
    ''' <summary>
    ''' Determine if the key exists at the specified path
    ''' </summary>
    Public Shared Function KeyExists(ByVal Hive As String, ByVal Path As String) As Boolean
        ' KeyFromHiveName runs outside the Try, so a Nothing Hive throws from ToUpper instead of
        ' returning False.
        Dim Key As RegistryKey = KeyFromHiveName(Hive)
        If Key Is Nothing Then
            Return False
        End If
        Try
            ' OpenSubKey returns Nothing when the path does not exist. Access errors land in the
            ' Catch, so both cases give False.
            Dim OpenKey As RegistryKey = Key.OpenSubKey(Path, False)
            If OpenKey Is Nothing Then
                Return False
            End If
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Check for the existence of a value at the specified location
    ''' </summary>
    ''' <param name="Hive">HKLM, HKCU, etc.</param>
    ''' <param name="Path">Path to the key to check</param>
    ''' <param name="ValueName">Name of value</param>
    ''' <returns>True if value exists</returns>
    Public Shared Function ValueExists(ByVal Hive As String, ByVal Path As String, ByVal ValueName As String) As Boolean
        Dim Key As RegistryKey = KeyFromHiveName(Hive)
        If Key Is Nothing Then
            Return False
        End If
        Try
            Dim OpenKey As RegistryKey = Key.OpenSubKey(Path, False)
            If OpenKey Is Nothing Then
                Return False
            End If
            ' GetValue returns Nothing only when the name is absent, so a value that holds an
            ' empty string still counts as existing. A Nothing or empty ValueName reads the key's
            ' default value.
            Dim Value As Object = OpenKey.GetValue(ValueName)
            If Value Is Nothing Then
                Return False
            End If
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Check for the existence of a key and that a string value at the location is equal to a passed string value
    ''' </summary>
    ''' <param name="Hive">HKLM, HKCU, etc.</param>
    ''' <param name="Path">Path to the key to check</param>
    ''' <param name="ValueName">Name of value</param>
    ''' <param name="StringValue">Value to check against</param>
    ''' <returns>True if value exists</returns>
    Public Shared Function ValueCheck(ByVal Hive As String, ByVal Path As String, ByVal ValueName As String, ByVal StringValue As String) As Boolean
        Dim Key As RegistryKey = KeyFromHiveName(Hive)
        If Key Is Nothing Then
            Return False
        End If
        Try
            Dim OpenKey As RegistryKey = Key.OpenSubKey(Path, False)
            If OpenKey Is Nothing Then
                Return False
            End If
            Dim Value As Object = OpenKey.GetValue(ValueName)
            If Value Is Nothing Then
                Return False
            End If
            ' The comparison ignores case and goes through ToString, so a DWORD holding 1 matches
            ' "1" and a stored "on" matches "ON".
            If String.Compare(StringValue, Value.ToString, True) <> 0 Then
                Return False
            End If
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Get the current registrykey object for the hive name
    ''' </summary>
    ''' <param name="Hive">HKLM, HKCU, etc.</param>
    ''' <returns>Registry key object</returns>
    Public Shared Function KeyFromHiveName(ByVal Hive As String) As Microsoft.Win32.RegistryKey
        ' Only these five abbreviations are recognised, in any case, so "hklm" works. Full names
        ' such as "HKEY_LOCAL_MACHINE" fall through to Nothing, which the callers above treat as
        ' not found.
        Select Case Hive.ToUpper
            Case "HKLM"
                Return My.Computer.Registry.LocalMachine
            Case "HKCU"
                Return My.Computer.Registry.CurrentUser
            Case "HKCR"
                Return My.Computer.Registry.ClassesRoot
            Case "HKU"
                Return My.Computer.Registry.Users
            Case "HKCC"
                Return My.Computer.Registry.CurrentConfig
            Case Else
                Return Nothing
        End Select
    End Function

End Class

Public Class StringUtil
    ''' <summary>
    ''' Matches exactly 32 hex digits with no hyphens or braces, the "N" format that NewId produces.
    ''' A hyphenated GUID string fails the match.
    ''' </summary>
    Private Shared _rxGUID As New Regex("^[0-9A-F]{32}$", RegexOptions.Compiled Or RegexOptions.IgnoreCase)

    Public Shared Function GetAllocationName(ByVal Source As String, ByVal Target As String) As String
        Return String.Format("{0} allocated to {1}", Source, Target)
    End Function
    Public Shared Function GetAllocationName(ByVal Source As ModelElement, ByVal Target As ModelElement) As String
        Return String.Format("{0} allocated to {1}", Source.ShortName, Target.ShortName)
    End Function
    ''' <summary>
    ''' Unlike XMLUtil.NodeValue, the text is returned untrimmed and no XPath is applied.
    ''' </summary>
    Public Shared Function NodeValue(ByVal Node As XmlElement, Optional ByVal DefaultValue As String = "") As String
        If Node Is Nothing Then Return DefaultValue
        Return Node.InnerText
    End Function
    ''' <summary>
    ''' Create a reference name - only alphanumeric
    ''' </summary>
    Public Shared Function RefName(ByVal Value As String) As String
        If String.IsNullOrEmpty(Value) Then
            Return String.Empty
        End If
        Dim Name As New StringBuilder
        Dim i As Integer
        'Interpret first character differently
        For i = 0 To Value.Length - 1
            Dim ch As Char = Value.Chars(i)
            ' Letters and digits are kept and everything else is dropped. A digit that arrives
            ' while nothing has been kept yet gets an "N" in front, so "3rd Floor" becomes
            ' "N3rdFloor" and "-5x" becomes "N5x". Input with no letters or digits gives an empty
            ' string.
            If Char.IsLetter(ch) Then
                Name.Append(ch)
            ElseIf Char.IsDigit(ch) Then
                If Name.Length = 0 Then Name.Append("N")
                Name.Append(ch)
            End If
        Next
        Return Name.ToString

    End Function

    ''' <summary>
    ''' Runs of whitespace, including tabs and CR/LF, collapse to one space, and the ends are
    ''' trimmed, so "  a\r\n  b " becomes "a b". A Nothing Value throws from Regex.Replace.
    ''' </summary>
    Public Shared Function NormalizeText(ByVal Value As String) As String
        Dim r As String
        'Replace newline with space
        r = Regex.Replace(Value, "\n", " ")
        'Replace addjacent white space with single space
        r = Regex.Replace(r, "\s+", " ")
        Return r.Trim
    End Function
    ''' <summary>
    ''' For security, Excel reports could be vulnerable to SQL injection.  One countermeasure is to begin
    ''' the text with an apostrophe, which Excel ignores when rendering the report.
    ''' </summary>
    Public Shared Function ReportText(ByVal Value As String, Optional ByVal AddParens As Boolean = False) As String
        If String.IsNullOrEmpty(Value) Then Return String.Empty
        Dim s As New StringBuilder
        ' The pattern is anchored only at the start, so any text that begins with a number, such
        ' as "-3.5" or "12 Main St", gets the apostrophe. With AddParens, "-3.5" becomes
        ' "'(-3.5)", with the apostrophe staying outside the parentheses.
        If Regex.IsMatch(Value, "^-?\d+(\.\d+)?") Then
            s.Append("'")
        End If
        If AddParens Then
            s.Append("(")
        End If
        s.Append(Value)
        If AddParens Then
            s.Append(")")
        End If
        Return s.ToString
    End Function
    Public Shared Function NewId() As String
        ' Gives 32 uppercase hex digits without hyphens, which IsGUIDString accepts.
        Return System.Guid.NewGuid.ToString("N").ToUpper
    End Function

    Public Shared Function ParseCurrency(ByVal Input As String) As Decimal
        Dim Amt As Decimal = 0D
        ' Dollar signs are stripped first, and NumberStyles.Currency parses with the current
        ' culture. With comma grouping and a point decimal, "$1,234.50" gives 1234.50 and
        ' "(12.00)" gives -12. Unparsable text gives 0, and a Nothing Input throws from Replace.
        If Decimal.TryParse(Input.Replace("$", ""), Globalization.NumberStyles.Currency, Nothing, Amt) Then
            Return Amt
        Else
            Return 0D
        End If
    End Function
    Public Shared Function ParsePercent(ByVal Input As String, Optional AlwaysDiv100 As Boolean = False) As Decimal
        Dim Value As Decimal = 0D
        ' A % sign anywhere marks the input as a percentage, so "7.5%" returns 0.075. Plain "7.5"
        ' returns 7.5 unless AlwaysDiv100 is set, and unparsable text returns 0. The number passes
        ' through Single.TryParse, so only Single precision survives.
        Dim IsPercent As Boolean = Input.Contains("%")
        Dim Number As String = Input.Replace("%", "")
        If Single.TryParse(Number, Value) Then
            If IsPercent OrElse AlwaysDiv100 Then
                Return Value / 100
            Else
                Return Value
            End If
        Else
            Return 0D
        End If
    End Function

    Public Shared Function NameWithNumber(ByVal Name As String, ByVal Number As String, Optional ShowNumber As Boolean = True) As String
        If (Not ShowNumber) OrElse String.IsNullOrEmpty(Number) Then
            Return Name
        Else
            ' Joins the number and name with a spaced middle dot, as in "4000 · Salaries". An
            ' empty Number or a False ShowNumber gives the bare name.
            Return Number & " " & "·" & " " & Name
        End If
    End Function
    Public Shared Function MakeCaption(ByVal Input As String) As String
        If String.IsNullOrEmpty(Input) Then Return String.Empty
        Dim s As New StringBuilder
        ' Upper-cases the first character and puts a space before each later capital, so
        ' "directLaborCost" becomes "Direct Labor Cost". A run of capitals is split letter by
        ' letter, so "GAPool" becomes "G A Pool".
        s.Append(Input.Substring(0, 1).ToUpper)
        For i As Integer = 1 To Input.Length - 1
            If Char.IsUpper(Input.Chars(i)) Then s.Append(" ")
            s.Append(Input.Chars(i))
        Next
        Return s.ToString
    End Function
    ''' <summary>
    ''' Get the label for an allocation's units
    ''' </summary>
    Public Shared Function AllocationUnitLabel(ByVal Units As String) As String
        ' The match ignores case, but the fallback keeps the caller's casing, so "Machine Hours"
        ' becomes "per Machine Hours". "percentage" gives an empty label, and a Nothing Units
        ' throws from ToLower.
        Select Case Units.ToLower
            Case "square footage" : Return "per square foot"
            Case "head count" : Return "per person"
            Case "fte" : Return "per FTE"
            Case "percentage" : Return ""
            Case Else : Return "per " & Units
        End Select
    End Function

    Public Shared Function IsGUIDString(ByVal Value As String) As Boolean
        ' Regex.IsMatch throws ArgumentNullException for a Nothing Value.
        Return _rxGUID.IsMatch(Value)
    End Function

End Class

Public Class XMLUtil
    Public Shared Function NodeValue(ByVal Node As XmlNode, Optional ByVal Path As String = "", Optional ByVal DefaltValue As String = "") As String
        If Node Is Nothing Then
            Return DefaltValue
        End If
        ' When a Path is given, the first XPath match is selected and the method recurses with an
        ' empty path. Both the missing-node case and the found-node case then end in the same
        ' default-or-trim branches.
        If String.IsNullOrEmpty(Path) Then
            Return Node.InnerText.Trim
        Else
            Return NodeValue(Node.SelectSingleNode(Path), "", DefaltValue)
        End If
    End Function
    Public Shared Function NodeValue(ByVal Parent As XmlNode, ByVal Path As String, ByVal nm As XmlNamespaceManager, Optional ByVal DefaltValue As String = "") As String
        ' Unlike the overload above, Parent is not checked for Nothing. The cast throws if the
        ' XPath selects an attribute or a text node rather than an element.
        Dim Node As XmlElement = CType(Parent.SelectSingleNode(Path, nm), XmlElement)
        If Node Is Nothing Then
            Return DefaltValue
        Else
            Return Node.InnerText.Trim
        End If
    End Function
    Public Shared Function NodeValue(Of T)(ByVal Node As XmlNode, ByVal Path As String, ByVal DefaultValue As T) As T
        Dim sValue As String = NodeValue(Node, Path)
        ' Empty and whitespace-only text both fall back to DefaultValue, because the path overload
        ' trims. Other text goes through the type's TypeConverter, so "42" with T as Integer gives
        ' 42, and text the converter rejects throws instead of defaulting.
        If String.IsNullOrEmpty(sValue) Then
            Return DefaultValue
        End If
        Return CType(System.ComponentModel.TypeDescriptor.GetConverter(GetType(T)).ConvertFromString(sValue), T)
    End Function


End Class
