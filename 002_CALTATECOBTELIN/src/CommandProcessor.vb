Imports System.Threading.Thread
Imports System.Reflection
Imports System.IO

''' <summary>
''' Routes application commands
''' </summary>
Public Class CommandProcessor
    ''' <summary>
    ''' Created on first use by Instance. LockObject guards only target registration and command
    ''' loading.
    ''' </summary>
    Private Shared _Instance As Inner
    Private Shared LockObject As New Object

    ''' <summary>
    ''' Disallow instantiation
    ''' </summary>
    Protected Sub New()
    End Sub
    Private Shared ReadOnly Property Instance() As Inner
        Get
            If _Instance Is Nothing Then
                _Instance = New Inner()
            End If
            Return _Instance
        End Get
    End Property
    ''' <summary>
    ''' Execute a command denoted by the target and command text
    ''' </summary>
    ''' <param name="CommandURL">The command id, optionally followed by parameter data.</param>
    Public Shared Sub Execute(ByVal CommandURL As String)
        ' With no caller, the target is resolved from the name prefix alone.
        Execute(Nothing, CommandURL)
    End Sub

    ''' <summary>
    ''' Execute a command denoted by the target and command text
    ''' </summary>
    ''' <param name="Caller">The object that initiated this command.</param>
    ''' <param name="CommandURL">The command id, optionally followed by parameter data.</param>
    Public Shared Sub Execute(ByVal Caller As Object, ByVal CommandURL As String)
        Dim TargetName As String
        Dim Target As Object

        ' The URL form is "target:command?name=value&...". For example, "view:Save?id=3" gives
        ' target "view", command "Save" and parameters "id=3".
        TargetName = GetTargetName(CommandURL)
        If Caller Is Nothing Then
            Target = GetCommandTarget(TargetName)
        Else
            ' A caller that implements ICommandTarget always chooses the target itself, even when
            ' the URL has no target prefix.
            If Caller.GetType().GetInterface(GetType(ICommandTarget).FullName) Is Nothing Then
                If TargetName = "" Then
                    ' A caller that names no target becomes the target of its own command.
                    Target = Caller
                Else
                    Target = GetCommandTarget(TargetName)
                End If
            Else
                Target = CType(Caller, ICommandTarget).GetTarget(TargetName)
            End If
        End If
        Execute(Caller, Target, CommandURL)
    End Sub

    ''' <summary>
    ''' Execute a command with the command text containing the command name and optional parameters
    ''' </summary>
    ''' <param name="Caller">The object that initiated this command.</param>
    ''' <param name="Target">The command recipient</param>
    ''' <param name="CommandURL">The command id, optionally followed by paramter data</param>
    Public Shared Sub Execute(ByVal Caller As Object, ByVal Target As Object, ByVal CommandURL As String)
        Execute(Caller, Target, GetCommandName(CommandURL), GetParmString(CommandURL))
    End Sub

    ''' <summary>
    ''' Execute the command with the name and targets provided.
    ''' </summary>
    ''' <param name="Caller">The original command caller</param>
    ''' <param name="Target">The command recipient</param>
    ''' <param name="CommandName">The command name</param>
    ''' <param name="Parameters">A parameter string (name=value pairs) separated by '&'</param>
    Public Shared Sub Execute(ByVal Caller As Object, ByVal Target As Object, ByVal CommandName As String, ByVal Parameters As String, ByVal ParamArray ParmEntries() As String)
        Execute(Caller, Target, CommandName, ParseParameters(Parameters))
    End Sub
    Public Shared Sub Execute(ByVal Caller As Object, ByVal Target As Object, ByVal CommandName As String, ByVal Parameters As CommandParameterCollection)
        Instance.Execute(Caller, Target, CommandName, Parameters)
    End Sub

    ''' <summary>
    ''' Return a command target object indicated by Name, or null reference if not found.
    ''' </summary>
    ''' <param name="Name">Name of the target object.</param>
    ''' <return>Object instance or Nothing if not found.</return>
    Public Shared Function GetCommandTarget(ByVal Name As String) As Object
        Return Instance.GetCommandTarget(Name)
    End Function

    ''' <summary>
    ''' Parse a command parameter string into a collection
    ''' </summary>
    Public Shared Function ParseParameters(ByVal ParmString As String) As CommandParameterCollection
        Dim parms As New CommandParameterCollection
        parms.Parse(ParmString)
        Return parms
    End Function

    ''' <summary>
    ''' Returns the target name portion of the command descriptor
    ''' </summary>
    ''' <param name="CommandURL">The command URL string</param>
    Public Shared Function GetTargetName(ByVal CommandURL As String) As String
        Dim cp As Integer
        Dim pl As Integer

        ' A colon marks a target only if it is past index 0 and comes before the first '?'. So
        ' "Save?t=1:2" and ":Save" both have no target.
        cp = CommandURL.IndexOf(":", 0)
        pl = CommandURL.IndexOf("?", 0)
        If cp > 0 Then
            If (pl < 0) OrElse cp < pl Then
                Return CommandURL.Substring(0, cp)
            End If
        End If
        Return String.Empty
    End Function

    ''' <summary>
    ''' Return the command name from the command URL string
    ''' </summary>
    Public Shared Function GetCommandName(ByVal CommandURL As String) As String
        Dim cp As Integer
        Dim pl As Integer

        cp = CommandURL.IndexOf(":", 0)
        pl = CommandURL.IndexOf("?", 0)
        ' This follows the same colon rule as GetTargetName. For "view:Save?id=3", cp goes from 4
        ' to 5, pl is 9, and Substring(5, 4) gives "Save".
        If cp > 0 AndAlso ((pl < 0) OrElse cp < pl) Then
            cp = cp + 1
        Else
            cp = 0
        End If
        If pl < 0 Then
            pl = CommandURL.Length
        End If
        Return CommandURL.Substring(cp, pl - cp)
    End Function
    ''' <summary>
    ''' Helper method.  Return the name=value parameter list from command
    ''' </summary>
    ''' <param name="CommandURL">The command URL</param>
    Public Shared Function GetParmString(ByVal CommandURL As String) As String
        Dim pl As Integer

        pl = CommandURL.IndexOf("?")
        If pl >= 0 Then
            ' Everything after the first '?' is returned, including any later '?'.
            Return CommandURL.Substring(pl + 1)
        Else
            Return String.Empty
        End If
    End Function

    ''' <summary>
    ''' Register a command target by name
    ''' </summary>
    Public Shared Sub RegisterCommandTarget(ByVal Name As String, ByVal Target As Object)
        Instance.RegisterCommandTarget(Name, Target)
    End Sub

    ''' <summary>
    ''' A helper delegate to support scheduled commands.
    ''' </summary>
    Private Delegate Sub DelayStartDelegate(ByVal Milliseconds As Integer, ByVal Command As String)

    ''' <summary>
    ''' Support scheduled command execution.
    ''' </summary>
    Private Shared Sub WaitExec(ByVal Milliseconds As Integer, ByVal Command As String)
        ' The delegate's BeginInvoke runs this on a thread-pool thread. The sleep blocks that
        ' thread, and the command then runs there, not on the UI thread.
        Sleep(Milliseconds)
        Execute(Command)
    End Sub

    ''' <summary>
    ''' Schedule the command execution after a number of milliseconds.
    ''' </summary>
    Public Shared Sub Schedule(ByVal Milliseconds As Integer, ByVal Command As String)
        Dim ws As New DelayStartDelegate(AddressOf WaitExec)
        ws.BeginInvoke(Milliseconds, Command, Nothing, Nothing)
    End Sub

    Public Class Inner
        Private _Targets As Dictionary(Of String, Object)
        Private _TypeCache As Dictionary(Of String, Type)

        Public Function GetCommandObject(ByVal CommandName As String) As ICommand
            ' The type cache is built once, on the first command executed.
            If _TypeCache Is Nothing Then
                LoadCommands()
            End If
            If _TypeCache.ContainsKey(CommandName) Then
                ' Each execution gets a new instance, so registered command types need a
                ' parameterless constructor.
                Return CType(Activator.CreateInstance(_TypeCache.Item(CommandName)), ICommand)
            Else
                ' A name with no registered type is treated as the name of a public method on the
                ' target.
                Return New CallByNameCommand(CommandName)
            End If
        End Function

        Public Function GetCommandTarget(ByVal Name As String) As Object
            ' "app", "view" and "model" are matched in any letter case and always win. Registered
            ' targets are looked up with exact case and cannot take these three names.
            Select Case Name.ToLower()
                Case "app"
                    Return ServiceManager.GetService("Main")
                Case "view"
                    ' "view" means the active MDI child, or the main form when no child is active.
                    Dim mainView As Form = ServiceManager.GetService("Main")
                    If mainView Is Nothing Then
                        Return Nothing
                    ElseIf mainView.ActiveMdiChild Is Nothing Then
                        Return mainView
                    Else
                        Return mainView.ActiveMdiChild
                    End If
                Case "model"
                    Return ServiceManager.GetService("Model")
                Case Else
                    ' _Targets is created only by the first registration.
                    If _Targets Is Nothing Then
                        Return Nothing
                    End If
                    If _Targets.ContainsKey(Name) Then
                        Return _Targets.Item(Name)
                    Else
                        Return Nothing
                    End If
            End Select
        End Function

        Public Sub RegisterCommandTarget(ByVal Name As String, ByVal Target As Object)
            SyncLock LockObject
                If _Targets Is Nothing Then
                    _Targets = New Dictionary(Of String, Object)
                End If
                ' Registering the same name again replaces the earlier target.
                If _Targets.ContainsKey(Name) Then
                    _Targets.Item(Name) = Target
                Else
                    _Targets.Add(Name, Target)
                End If
            End SyncLock
        End Sub

        Public Sub Execute(ByVal Caller As Object, ByVal Target As Object, ByVal CommandName As String, ByVal Parameters As CommandParameterCollection)
            Dim c As ICommand

            c = GetCommandObject(CommandName)
            c.Caller = Caller
            c.Target = Target
            ' The entries are copied into the command's own collection, which Parameters creates
            ' on demand.
            c.Parameters.AddRange(Parameters)
            c.Execute()
        End Sub

        Private Sub LoadCommands()
            SyncLock LockObject
                ' The cache is replaced before the scan. If the scan fails partway, only the types
                ' found up to that point stay registered.
                _TypeCache = New Dictionary(Of String, Type)
                Dim aList As List(Of Assembly) = GetCommandAssemblyList()
                Try
                    For Each a As Assembly In aList
                        For Each t As Type In a.GetTypes()
                            Dim cal() As CommandAttribute

                            cal = t.GetCustomAttributes(GetType(CommandAttribute), False)
                            ' A CommandAttribute name is used ahead of the class name. A
                            ' BaseCommand subclass without the attribute is registered under its
                            ' class name.
                            If cal.Length > 0 Then
                                ' A duplicate command name makes Add throw. That ends the whole
                                ' scan at that point, and the error is shown.
                                _TypeCache.Add(cal(0).Name, t)
                            ElseIf t.IsSubclassOf(GetType(BaseCommand)) Then
                                _TypeCache.Add(t.Name, t)
                            End If
                        Next
                    Next
                Catch ex As Exception
                    ExceptionManager.ShowError(ex)
                End Try
            End SyncLock
        End Sub
        ''' <summary>
        ''' The entry assembly is always scanned, and it is scanned first.
        ''' </summary>
        Private Function GetCommandAssemblyList() As List(Of Assembly)
            Dim aList As New List(Of Assembly)
            Dim dInfo As DirectoryInfo

            ' Add the main entry assembly.
            aList.Add(Assembly.GetEntryAssembly())

            ' Add any dll in the app directory with the CommandAssemblyAttribute specified.
            dInfo = New DirectoryInfo(My.Application.Info.DirectoryPath)
            For Each fInfo As FileInfo In dInfo.GetFiles("*.dll")
                Try
                    Dim a As Assembly

                    ' A file that fails to load, such as a native DLL, is skipped through the
                    ' empty catch.
                    a = Assembly.LoadFile(fInfo.FullName)

                    ' Make sure the assembly isn't in the list already.
                    If aList.Contains(a) Then Continue For
                    ' Only assemblies marked with CommandAssemblyAttribute are scanned for
                    ' commands.
                    If CommandAssemblyAttribute.GetCustomAttribute(a, GetType(CommandAssemblyAttribute)) Is Nothing Then Continue For
                    aList.Add(a)
                Catch ex As Exception
                End Try
            Next
            Return aList
        End Function
    End Class
End Class

''' <summary>
''' Invokes a method of the target object by name.
''' </summary>
<Command("CallByName")> _
Public Class CallByNameCommand
    Inherits BaseCommand

    Private _Name As String
    Public Sub New()
    End Sub
    Public Sub New(ByVal Name As String)
        _Name = Name
    End Sub
    Public Property Name() As String
        Get
            Return _Name
        End Get
        Set(ByVal value As String)
            _Name = value
        End Set
    End Property

    Public Overrides ReadOnly Property CanUndo() As Boolean
        Get
            Return False
        End Get
    End Property

    Public Overrides Sub OnExecute()
        Try
            ' An empty name or a missing target yields the Empty result without calling anything.
            If _Name = "" OrElse _Target Is Nothing Then
                _Result = CommandResult.Empty()
                Return
            End If

            Dim m As System.Reflection.MethodInfo

            ' GetMethod finds public methods only and matches the name exactly. An overloaded name
            ' throws, and a missing method leaves the result unset.
            m = _Target.GetType().GetMethod(_Name)
            If Not m Is Nothing Then
                Dim parms() As Object

                ' A method with two parameters is called like an event handler, with the caller
                ' and the event args. Any other method is called with no arguments, so a
                ' one-parameter method fails in Invoke.
                If m.GetParameters.Length = 2 Then
                    parms = {_Caller, New CommandEventArgs(Me)}
                Else
                    parms = {}
                End If
                ' A Sub leaves the result unset, so Result reports Empty. A returned CommandResult
                ' is passed through, and any other value is wrapped as Data with Unknown status.
                If m.ReturnType Is GetType(Void) Then
                    m.Invoke(_Target, parms)
                ElseIf m.ReturnType Is GetType(CommandResult) Then
                    _Result = m.Invoke(_Target, parms)
                Else
                    Dim s As Object = m.Invoke(_Target, parms)
                    _Result = New CommandResult(CommandStatusEnum.Unknown, "", s, Nothing)
                End If
            End If
        Catch ex As Exception
            ' Errors are shown, not rethrown, and the result keeps its previous value.
            ExceptionManager.ShowError(ex)
        End Try
    End Sub
End Class

''' <summary>
''' Provides the event arguments for a command event.
''' </summary>
Public Class CommandEventArgs
    Private _Command As ICommand

    Public Sub New()
    End Sub

    ''' <summary>
    ''' Instantiate with a command object
    ''' </summary>
    ''' <param name="Command">The command object</param>
    Public Sub New(ByVal Command As ICommand)
        _Command = Command
    End Sub

    ''' <summary>
    ''' The parameter string is held by a NullCommand, so handlers always read parameters through
    ''' Command.Parameters.
    ''' </summary>
    Public Sub New(ByVal ParmList As String)
        _Command = New NullCommand()
        _Command.Parameters.Parse(ParmList)
    End Sub
    ''' <summary>
    ''' Accessor for the command.
    ''' </summary>
    Public ReadOnly Property Command() As ICommand
        Get
            Return _Command
        End Get
    End Property

    ''' <summary>
    ''' Return (and create on demand) the empty CommandEventArgs (for target calling conventions)
    ''' </summary>
    Private Shared _EmptyInstance As CommandEventArgs
    ''' <summary>
    ''' The shared Empty instance has no command; its Command property is Nothing.
    ''' </summary>
    Public Shared ReadOnly Property [Empty]() As CommandEventArgs
        Get
            If _EmptyInstance Is Nothing Then
                _EmptyInstance = New CommandEventArgs
            End If
            Return _EmptyInstance
        End Get
    End Property
End Class

''' <summary>
''' A command that does nothing when executed.
''' </summary>
Public Class NullCommand
    Inherits BaseCommand
    Public Sub New()
    End Sub
    Public Overrides Sub OnExecute()
    End Sub
End Class
