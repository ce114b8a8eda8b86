Imports System.Threading.Thread

''' <summary>
''' Describes the result of invoking a command.
''' </summary>
Public Class CommandResult
    ''' <summary>
    ''' Every field is set only by the constructor and exposed read-only, so a result cannot change
    ''' after it is created.
    ''' </summary>
    Private _Status As CommandStatusEnum
    Private _Message As String
    Private _Data As Object
    Private _Exception As Exception

    Public Sub New(Optional ByVal Status As CommandStatusEnum = CommandStatusEnum.Unknown, Optional ByVal Message As String = "", Optional ByVal Data As Object = Nothing, Optional ByVal Exception As Exception = Nothing)
        _Status = Status
        _Message = Message
        _Data = Data
        _Exception = Exception
    End Sub
    ''' <summary>
    ''' Return the status of the command execution
    ''' </summary>
    Public ReadOnly Property Status() As CommandStatusEnum
        Get
            Return _Status
        End Get
    End Property

    ''' <summary>
    ''' Return a command-generated message string.
    ''' </summary>
    Public ReadOnly Property Message() As String
        Get
            Return _Message
        End Get
    End Property

    ''' <summary>
    ''' Return command-generated data to the caller
    ''' </summary>
    Public ReadOnly Property Data() As Object
        Get
            Return _Data
        End Get
    End Property

    ''' <summary>
    ''' Return an exception to the caller.
    ''' </summary>
    Public ReadOnly Property Exception() As Exception
        Get
            Return _Exception
        End Get
    End Property

    ''' <summary>
    ''' The shared Empty result is created on first call, and every caller then gets this same
    ''' object.
    ''' </summary>
    Shared _Empty As CommandResult
    ''' <summary>
    ''' Return the 'empty' result.
    ''' </summary>
    Public Shared Function [Empty]() As CommandResult
        If _Empty Is Nothing Then
            _Empty = New CommandResult(CommandStatusEnum.Unknown)
        End If
        Return _Empty
    End Function

    ''' <summary>
    ''' Return a generic Success result.
    ''' </summary>
    Public Shared Function Success() As CommandResult
        ' Unlike Empty, Success and Cancelled build a new instance on every call.
        Return New CommandResult(CommandStatusEnum.Success)
    End Function

    ''' <summary>
    ''' Return a generic Cancelled result.
    ''' </summary>
    Public Shared Function Cancelled() As CommandResult
        Return New CommandResult(CommandStatusEnum.Cancelled)
    End Function

    ''' <summary>
    ''' Return a Failed result with an error message and an exception if provided
    ''' </summary>
    Public Shared Function Failed(Optional ByVal Message As String = "", Optional ByVal Exception As Exception = Nothing)
        ' A Failure result carries only a message and an exception; Data is always Nothing here.
        Return New CommandResult(CommandStatusEnum.Failure, Message, , Exception)
    End Function
End Class

''' <summary>
''' Describes the interface for a command-line-like parameter collection
''' </summary>
Public Class CommandParameterCollection
    Inherits Dictionary(Of String, Object)
    ''' <summary>
    ''' Initialize a new CommandParameterCollection object
    ''' </summary>
    Public Sub New()
    End Sub

    ''' <summary>
    ''' Parse the string "key1=val1&key2=val2&..." into a parameter collection
    ''' </summary>
    Public Sub Parse(ByVal ParmList As String)
        Dim entries() As String
        Dim parsed() As String
        Dim entrySeparator() As Char = {"&"c}
        Dim valueSeparator() As Char = {"="c}

        ' A Nothing list throws here, and an empty list leaves the collection unchanged.
        If ParmList.Length <> 0 Then
            entries = ParmList.Split(entrySeparator)
            For ii As Integer = 0 To entries.Length - 1
                ' The split limit of 2 keeps any further '=' inside the value, so "a=b=c" gives
                ' key "a" and value "b=c". Values are stored as raw strings and are not decoded.
                parsed = entries(ii).Split(valueSeparator, 2)
                If parsed.Length < 2 Then
                    ' An entry without '=' becomes a key with an empty value, so "a&&b" also adds
                    ' an empty-string key.
                    Add(parsed(0), String.Empty)
                Else
                    ' Add replaces existing keys, so "a=1&a=2" leaves a = "2".
                    Add(parsed(0), parsed(1))
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Add a list of parameters
    ''' </summary>
    Public Overloads Sub AddRange(ByVal ParmList As CommandParameterCollection)
        For Each kvp As KeyValuePair(Of String, Object) In ParmList
            ' Entries from ParmList overwrite keys already present.
            Add(kvp.Key, kvp.Value)
        Next
    End Sub

    ''' <summary>
    ''' Return the parameter value for Key, or String.Empty if the key is not found.
    ''' </summary>
    ''' <param name="Key">The parameter name</param>
    ''' <returns>Object or String.Empty</returns>
    Default Overloads Property Item(ByVal Key As String) As Object
        Get
            ' A missing key reads as String.Empty instead of throwing, so use ContainsKey to tell
            ' a missing key from an empty value.
            If ContainsKey(Key) Then
                Return MyBase.Item(Key)
            Else
                Return String.Empty
            End If
        End Get
        Set(ByVal value As Object)
            If ContainsKey(Key) Then
                MyBase.Item(Key) = value
            Else
                MyBase.Add(Key, value)
            End If
        End Set
    End Property

    ''' <summary>
    ''' Return a parameter string value, or DefaultValue if not found.
    ''' </summary>
    Public Function GetString(ByVal Name As String, Optional ByVal DefaultValue As String = "") As String
        If ContainsKey(Name) Then
            Return Item(Name).ToString()
        Else
            Return DefaultValue
        End If
    End Function

    ''' <summary>
    ''' Return a parameter integer value, or DefaultValue if notfound
    ''' </summary>
    ''' <exception cref="InvalidCastException">Cast the incoming data to Integer failed.</exception>
    Public Function GetInteger(ByVal Name As String, Optional ByVal DefaultValue As Integer = 0) As Integer
        If ContainsKey(Name) Then
            ' A key that is present but empty or non-numeric throws instead of returning
            ' DefaultValue.
            Return Integer.Parse(Item(Name))
        Else
            Return DefaultValue
        End If
    End Function

    ''' <summary>
    ''' Return a parameter boolean value, or DefaultValue if not found
    ''' </summary>
    ''' <exception cref="InvalidCastException">Cast the incoming data to Boolean failed.</exception>
    Public Function GetBoolean(ByVal Name As String, Optional ByVal DefaultValue As Boolean = False) As Boolean
        If ContainsKey(Name) Then
            ' Only "True" or "False" in any letter case is accepted; a value such as "1" or "yes"
            ' throws.
            Return Boolean.Parse(Item(Name))
        Else
            Return DefaultValue
        End If
    End Function

    ''' <summary>
    ''' Override of Dictionary.Add()
    ''' </summary>
    Public Overloads Sub Add(ByVal Key As String, ByVal Value As Object)
        ' Unlike Dictionary.Add, a duplicate key replaces the stored value instead of throwing.
        If ContainsKey(Key) Then
            MyBase.Item(Key) = Value
        Else
            MyBase.Add(Key, Value)
        End If
    End Sub
End Class
Public Interface ICommand
    Property Caller As Object
    Property Target As Object
    ReadOnly Property Parameters As CommandParameterCollection
    ReadOnly Property Result As CommandResult
    ReadOnly Property CanUndo As Boolean
    Sub Execute()
    Sub Undo()
    Sub Redo()
End Interface

''' <summary>
''' Resolves a name to an object. Each implementer decides what an unknown name returns.
''' </summary>
Public Interface ICommandTarget
    Function GetTarget(ByVal Name As String) As Object
End Interface
