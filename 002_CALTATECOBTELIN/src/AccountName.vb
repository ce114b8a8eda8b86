''' <summary>
''' Parses account labels written as "number·name" into a name and number, and colon-separated paths
''' into arrays of them, then builds helpers on that parsing. Parse feeds ParsePath, and ParsePath
''' feeds GetPathWithoutNumbers and the IsSamePath overloads. The string overloads of IsSamePath
''' narrow down to the array form, which compares names case-insensitively and ignores numbers. For
''' null or empty input, Parse returns the shared Empty instance, which is created on first use.
''' </summary>
Public Class AccountName
    Public Shared AccountNumberSeparators() As Char = {"·"}
    Public Shared AccountPathSeparators() As Char = {":"}

    Private _Name As String
    Private _Number As String
    Private Shared _Empty As AccountName

    Public Sub New(ByVal Name As String)
        Me._Name = Name
        Me._Number = String.Empty
    End Sub

    Public Sub New(ByVal Name As String, ByVal Number As String)
        Me._Name = Name
        Me._Number = Number
    End Sub

    Public ReadOnly Property Name() As String
        Get
            Return Me._Name
        End Get
    End Property

    Public ReadOnly Property Number() As String
        Get
            Return Me._Number
        End Get
    End Property

    Public Shared ReadOnly Property Empty() As AccountName
        Get
            If _Empty Is Nothing Then _Empty = New AccountName(String.Empty, String.Empty)
            Return _Empty
        End Get
    End Property

    Public Shared Function Parse(ByVal Value As String) As AccountName
        If String.IsNullOrEmpty(Value) Then Return Empty
        ' Splitting into at most two parts keeps any further separators inside the name, so
        ' "100·Rent·Office" gives the number "100" and the name "Rent·Office".
        Dim NameParts() = Value.Split(AccountNumberSeparators, 2)
        If NameParts.Length = 2 Then
            Return New AccountName(NameParts(1).Trim(), NameParts(0).Trim())
        Else
            Return New AccountName(Value.Trim())
        End If
    End Function

    Public Shared Function ParsePath(ByVal Value As String) As AccountName()
        Dim Path As New List(Of AccountName)
        ' An empty segment, as between the colons of "a::b", becomes Empty rather than being
        ' dropped, so it still counts as a node. Value must not be Nothing, since Split is called
        ' on it directly.
        Dim PathParts() = Value.Split(AccountPathSeparators)
        For Each PathPart In PathParts
            Path.Add(Parse(PathPart))
        Next
        Return Path.ToArray()
    End Function

    Public Shared Function GetName(ByVal Value As String) As String
        Return Parse(Value).Name
    End Function

    Public Shared Function GetNumber(ByVal Value As String) As String
        Return Parse(Value).Number
    End Function

    Public Shared Function GetPathWithoutNumbers(ByVal Value As String) As String
        Dim Path() As AccountName = ParsePath(Value)
        Dim JointPath As New System.Text.StringBuilder()
        For i = 0 To Path.Length - 1
            ' Rejoins names with a colon and drops every number, so "10·A:20·B" becomes "A:B".
            If i > 0 Then JointPath.Append(":")
            JointPath.Append(Path(i).Name)
        Next
        Return JointPath.ToString
    End Function

    Public Shared Function IsSamePath(ByVal Path1 As String, ByVal Path2 As String) As Boolean
        Return IsSamePath(ParsePath(Path1), Path2)
    End Function

    Public Shared Function IsSamePath(ByVal Path1() As AccountName, ByVal Path2 As String) As Boolean
        Return IsSamePath(Path1, ParsePath(Path2))
    End Function

    Public Shared Function IsSamePath(ByVal Path1() As AccountName, ByVal Path2() As AccountName) As Boolean
        ' Must contain an equal number of nodes
        If Not Path1.Length = Path2.Length Then Return False
        ' Numbers are never compared, so "10·A:20·B" and "a:b" count as the same path.
        For i = 0 To Path1.Length - 1
            ' Name must be equal (ignoring case sensitivity)
            If Not String.Compare(Path1(i).Name, Path2(i).Name, True) = 0 Then Return False
        Next
        Return True
    End Function

End Class
