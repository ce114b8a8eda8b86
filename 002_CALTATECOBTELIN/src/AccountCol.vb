' Describes one report column: an optional account, a type tag of "Account", "OTHER" or "TOTAL",
' the columns that a total sums, and an IntegerRange of their positions. AccountColumnBuilder
' creates and links these columns, and AccountColList stores them under Key and fills Range from
' References.
Imports System.Text

Public Class AccountCol

    Private _Account As Account
    Private _Type As String
    Private _References As List(Of AccountCol)
    Private _Range As IntegerRange
    Private _HasData As Boolean

    Public Sub New(Account As Account)
        Me.New(Account, "Account")
    End Sub

    ''' <summary>
    ''' Yields the type alone when there is no account, or the type, a colon and the full name
    ''' otherwise. The keyed list reads this value when a column is added, so changing Type or
    ''' Account later does not re-key the stored entry.
    ''' </summary>
    Public ReadOnly Property Key As String
        Get
            Dim sb As New StringBuilder()
            sb.Append(_Type)

            If _Account IsNot Nothing Then
                sb.Append(":")
                sb.Append(_Account.FullName)
            End If

            Return sb.ToString()
        End Get
    End Property

    Public Sub New(Account As Account, Type As String)
        _Account = Account
        _Type = Type
    End Sub

    Public Sub New(Type As String)
        _Account = Nothing
        _Type = Type
    End Sub

    Public Property Account As Account
        Get
            Return _Account
        End Get
        Set(value As Account)
            _Account = value
        End Set
    End Property

    Public Property Type As String
        Get
            Return _Type
        End Get
        Set(value As String)
            _Type = value
        End Set
    End Property

    ''' <summary>
    ''' The list is created on first read, so callers can add to it without a null check.
    ''' </summary>
    Public Property References As List(Of AccountCol)
        Get
            If _References Is Nothing Then
                _References = New List(Of AccountCol)()
            End If

            Return _References
        End Get
        Set(value As List(Of AccountCol))
            _References = value
        End Set
    End Property

    Public Property Range As IntegerRange
        Get
            If _Range Is Nothing Then
                _Range = New IntegerRange("")
            End If

            Return _Range
        End Get
        Set(value As IntegerRange)
            _Range = value
        End Set
    End Property

    ''' <summary>
    ''' A TOTAL column accepts every account. Any other column matches only when its account is the
    ''' same object as the given account's ParentAccount.
    ''' </summary>
    Public Function IsParentOf(Account As Account) As Boolean
        If Type = "TOTAL" Then
            Return True
        End If

        Return Me.Account Is Account.ParentAccount
    End Function

    Public Property HasData As Boolean
        Get
            Return _HasData
        End Get
        Set(value As Boolean)
            _HasData = value
        End Set
    End Property
End Class
