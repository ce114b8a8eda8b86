' Converts text read from XML and user input into numbers, enum values and labels, and formats
' values back into display strings. The parsers share one pattern: a null or empty input, or one
' that fails to parse, yields the caller's default instead of throwing. The XML helpers build on
' NodeValue, which turns a missing element into an empty string, and NumberFormatNameToValue looks
' up FormatStrings members by name.
Imports System.Xml
Imports System.Text

Public Class Converter
    Public Shared Function GetString(Value As String, Optional DefaultValue As String = "") As String
        If String.IsNullOrEmpty(Value) Then
            Return DefaultValue
        Else
            Return Value
        End If
    End Function
    ''' <summary>
    ''' Integer.Parse uses the current culture. Text such as "12.5", or a value beyond the Integer
    ''' range, ends in the Catch and returns the default.
    ''' </summary>
    Public Shared Function GetInteger(Value As String, Optional DefaultValue As Integer = 0) As Integer
        If String.IsNullOrEmpty(Value) Then
            Return DefaultValue
        End If

        Try
            Return Integer.Parse(Value)
        Catch ex As Exception
            Return DefaultValue
        End Try
    End Function
    ''' <summary>
    ''' Value must not be Nothing. Only these five spellings, in any case, count as True; anything
    ''' else, including an empty string, is False.
    ''' </summary>
    Public Shared Function GetBoolean(Value As String) As Boolean
        Select Case Value.ToLower()
            Case "true", "t", "yes", "y", "1"
                Return True
            Case Else
                Return False
        End Select
    End Function
    Public Shared Function GetDouble(Value As String, Optional DefaultValue As Double = 0) As Double
        If String.IsNullOrEmpty(Value) Then
            Return DefaultValue
        End If

        Try
            Return Double.Parse(Value)
        Catch ex As Exception
            Return DefaultValue
        End Try
    End Function
    ''' <summary>
    ''' Enum.Parse is case-sensitive and also accepts numeric text, so a number string parses even
    ''' when no member has that value. The three parsers below work the same way.
    ''' </summary>
    Public Shared Function GetAccountType(Value As String, DefaultValue As AccountTypeEnum) As AccountTypeEnum
        If String.IsNullOrEmpty(Value) Then
            Return DefaultValue
        End If

        Try
            Return CType([Enum].Parse(GetType(AccountTypeEnum), Value), AccountTypeEnum)
        Catch ex As Exception
            Return DefaultValue
        End Try
    End Function
    Public Shared Function GetPoolType(Value As String, DefaultValue As PoolTypeEnum) As PoolTypeEnum
        If String.IsNullOrEmpty(Value) Then
            Return DefaultValue
        End If

        Try
            Return CType([Enum].Parse(GetType(PoolTypeEnum), Value), PoolTypeEnum)
        Catch ex As Exception
            Return DefaultValue
        End Try
    End Function
    Public Shared Function GetComponentSourceType(Value As String, defaultValue As ComponentSourceEnum) As ComponentSourceEnum
        If String.IsNullOrEmpty(Value) Then
            Return defaultValue
        End If

        Try
            Return CType([Enum].Parse(GetType(ComponentSourceEnum), Value), ComponentSourceEnum)
        Catch ex As Exception
            Return defaultValue
        End Try
    End Function
    Public Shared Function GetContractType(Value As String, defaultValue As ContractTypeEnum) As ContractTypeEnum
        If String.IsNullOrEmpty(Value) Then
            Return defaultValue
        End If

        Try
            Return CType([Enum].Parse(GetType(ContractTypeEnum), Value), ContractTypeEnum)
        Catch ex As Exception
            Return defaultValue
        End Try
    End Function
    ''' <summary>
    ''' Strips every percent sign and divides by 100, so "12.5%" gives 0.125. Text that is not
    ''' numeric gives 0.
    ''' </summary>
    Public Shared Function DoubleFromPercentageString(Value As String) As Double
        If String.IsNullOrEmpty(Value) Then
            Return 0
        End If

        Dim Val As String = Value.Replace("%", "")
        If IsNumeric(Val) Then
            Return Double.Parse(Val) / 100
        Else
            Return 0
        End If
    End Function
    ''' <summary>
    ''' Only these six pool types have labels; any other type yields an empty string.
    ''' </summary>
    Public Shared Function PoolTypeToLabel(Value As PoolTypeEnum) As String
        Select Case Value
            Case PoolTypeEnum.Direct
                Return "Direct"
            Case PoolTypeEnum.AllocationCenter
                Return "Allocation Center"
            Case PoolTypeEnum.Fringe
                Return "Fringe Benefits"
            Case PoolTypeEnum.GA
                Return "General & Administrative"
            Case PoolTypeEnum.Overhead
                Return "Overhead"
            Case PoolTypeEnum.Unallowable
                Return "Unallowable Expenses"
            Case Else
                Return String.Empty
        End Select
    End Function
    ''' <summary>
    ''' Labels are matched exactly, case included, and anything unknown maps to Overhead, so a type
    ''' without a label does not survive a round trip through PoolTypeToLabel.
    ''' </summary>
    Public Shared Function LabelToPoolType(Value As String) As PoolTypeEnum
        Select Case Value
            Case "Direct"
                Return PoolTypeEnum.Direct
            Case "Allocation Center"
                Return PoolTypeEnum.AllocationCenter
            Case "Fringe Benefits"
                Return PoolTypeEnum.Fringe
            Case "General & Administrative"
                Return PoolTypeEnum.GA
            Case "Overhead"
                Return PoolTypeEnum.Overhead
            Case "Unallowable Expenses"
                Return PoolTypeEnum.Unallowable
            Case Else
                Return PoolTypeEnum.Overhead
        End Select
    End Function
    ''' <summary>
    ''' "P2" multiplies by 100 and applies the current culture's percent pattern, so 0.125 shows as
    ''' 12.50 with a percent sign.
    ''' </summary>
    Public Shared Function FormatPercentage(Value As Double) As String
        Return Value.ToString("P2")
    End Function
    Public Shared Function FormatCurrency(Value As Double) As String
        Return Value.ToString("C2")
    End Function
    ''' <summary>
    ''' In a custom format, the slash stands for the current culture's date separator rather than a
    ''' literal slash.
    ''' </summary>
    Public Shared Function FormatDate(Value As Date) As String
        Return Value.ToString("MM/dd/yyyy")
    End Function
    ''' <summary>
    ''' Removes dollar signs and parses with the Currency number styles, so "$12.50" gives 12.5.
    ''' Text that is not numeric gives 0.
    ''' </summary>
    Public Shared Function DoubleFromCurrencyString(Value As String) As Double
        If String.IsNullOrEmpty(Value) Then
            Return 0
        End If

        Dim Val As String = Value.Replace("$", "")
        If IsNumeric(Val) Then
            Return Double.Parse(Val, Globalization.NumberStyles.Currency)
        Else
            Return 0
        End If
    End Function
    ''' <summary>
    ''' The Else branch means any pool type not listed here is classed as Unallowable.
    ''' </summary>
    Public Shared Function PoolTypeToPoolClass(PoolType As PoolTypeEnum) As PoolClassEnum
        Select Case PoolType
            Case PoolTypeEnum.Direct, PoolTypeEnum.Labor
                Return PoolClassEnum.Direct
            Case PoolTypeEnum.Fringe, PoolTypeEnum.Overhead, PoolTypeEnum.GA, PoolTypeEnum.SchedB, PoolTypeEnum.SchedCS, PoolTypeEnum.SchedCF, PoolTypeEnum.SchedG, PoolTypeEnum.Corporate, PoolTypeEnum.Pass_Through_Final, PoolTypeEnum.UnitRate
                Return PoolClassEnum.Indirect
            Case PoolTypeEnum.AllocationCenter, PoolTypeEnum.SchedD, PoolTypeEnum.Driver, PoolTypeEnum.Locations
                Return PoolClassEnum.AllocationCenter
            Case PoolTypeEnum.Unallowable
                Return PoolClassEnum.Unallowable
            Case Else
                Return PoolClassEnum.Unallowable
        End Select
    End Function

    ''' <summary>
    ''' ChildName is an XPath expression relative to Parent. A missing parent or node gives an empty
    ''' string; otherwise the result is the node's InnerText, which joins all descendant text.
    ''' </summary>
    Public Shared Function NodeValue(Parent As XmlElement, ChildName As String) As String
        If Parent Is Nothing Then Return String.Empty

        Return NodeValue(Parent.SelectSingleNode(ChildName))
    End Function
    Public Shared Function NodeValue(Node As XmlNode) As String
        If Node Is Nothing Then Return String.Empty

        Return Node.InnerText
    End Function

    ''' <summary>
    ''' Each non-empty line from Addr1 to Addr4 becomes a line of the block. A city line is always
    ''' added after them, so an element with no fields still yields a comma and spaces. Every line,
    ''' the last one included, ends with a newline.
    ''' </summary>
    Public Shared Function AddressNodeToBlock(xAddress As XmlElement) As String
        If xAddress Is Nothing Then Return String.Empty

        Dim Label As New StringBuilder

        For I As Integer = 1 To 4
            Dim Line As String = NodeValue(xAddress, "Addr" & I)
            If Not String.IsNullOrEmpty(Line) Then
                Label.AppendLine(Line)
            End If
        Next

        Dim City As String = NodeValue(xAddress, "City")
        Dim State As String = NodeValue(xAddress, "State")
        Dim PostalCode As String = NodeValue(xAddress, "PostalCode")

        Label.AppendLine(String.Format("{0}, {1} {2}", City, State, PostalCode))

        Return Label.ToString()
    End Function

    ''' <summary>
    ''' City and state are joined with a comma only when both are present. Either one alone is
    ''' returned as is, and neither gives an empty string.
    ''' </summary>
    Public Shared Function AddressNodeToLocation(xAddress As XmlElement) As String
        Dim City As String = NodeValue(xAddress, "City")
        Dim State As String = NodeValue(xAddress, "State")

        If String.IsNullOrEmpty(City) Then
            If String.IsNullOrEmpty(State) Then
                Return String.Empty
            Else
                Return State
            End If
        Else
            If String.IsNullOrEmpty(State) Then
                Return City
            Else
                Return City + ", " + State
            End If
        End If
    End Function

    ''' <summary>
    ''' Looks for a public static field first, then a property, matching the name exactly. So
    ''' "Percentage" gives "0.00%", "Currency" gives whatever format is current, and an unknown name
    ''' gives an empty string.
    ''' </summary>
    Public Shared Function NumberFormatNameToValue(FormatName As String) As String
        Dim FieldInfo As Reflection.FieldInfo = GetType(FormatStrings).GetField(FormatName, Reflection.BindingFlags.Static Or Reflection.BindingFlags.Public)
        If FieldInfo IsNot Nothing Then
            Return CType(FieldInfo.GetValue(Nothing), String)
        End If

        Dim PropInfo As Reflection.PropertyInfo = GetType(FormatStrings).GetProperty(FormatName, Reflection.BindingFlags.Static Or Reflection.BindingFlags.Public)
        If PropInfo IsNot Nothing Then
            Return CType(PropInfo.GetValue(Nothing, Nothing), String)
        End If

        Return String.Empty
    End Function
End Class
