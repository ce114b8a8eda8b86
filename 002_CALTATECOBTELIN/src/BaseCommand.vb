Imports System.ComponentModel
Imports System.Windows.Forms

''' <summary>
''' Provide standard services to command-line commands.
''' </summary>
Public MustInherit Class BaseCommand
    Implements ICommand

    ''' <summary>
    ''' Derived classes may set these fields directly. The processor sets them through the
    ''' properties.
    ''' </summary>
    Friend _Caller As Object
    Friend _Target As Object
    Friend _Parameters As CommandParameterCollection
    Protected _Result As CommandResult

    ''' <summary>
    ''' Must be implemented by derived classes.
    ''' </summary>
    Public MustOverride Sub OnExecute()

    Public Sub New()
    End Sub
    Public Sub New(ByVal Target As Object)
        _Target = Target
    End Sub
    Public Sub New(ByVal Caller As Object, ByVal Target As Object)
        _Caller = Caller
        _Target = Target
    End Sub
    Public Sub New(ByVal Target As Object, ByVal Parms As String)
        Me.New(Nothing, Target, Parms)
    End Sub
    ''' <summary>
    ''' A Nothing Parms throws in Parse.
    ''' </summary>
    Public Sub New(ByVal Caller As Object, ByVal Target As Object, ByVal Parms As String)
        _Caller = Caller
        _Target = Target
        _Parameters = New CommandParameterCollection()
        _Parameters.Parse(Parms)
    End Sub

    ''' <summary>
    ''' Determine whether this command can be undone.
    ''' </summary>
    Public Overridable ReadOnly Property CanUndo() As Boolean Implements ICommand.CanUndo
        Get
            Return False
        End Get
    End Property

    ''' <summary>
    ''' Command parameters.
    ''' </summary>
    Public Overridable ReadOnly Property Parameters() As CommandParameterCollection Implements ICommand.Parameters
        Get
            ' The collection is created on demand, so Parameters never returns Nothing.
            If _Parameters Is Nothing Then
                _Parameters = New CommandParameterCollection
            End If
            Return _Parameters
        End Get
    End Property

    ''' <summary>
    ''' Command Result
    ''' </summary>
    Public Overridable ReadOnly Property Result() As CommandResult Implements ICommand.Result
        Get
            ' Result never returns Nothing; an unset result reads as the shared Empty result.
            If _Result Is Nothing Then
                Return CommandResult.Empty
            Else
                Return _Result
            End If
        End Get
    End Property

    ''' <summary>
    ''' The command caller.
    ''' </summary>
    Public Property Caller() As Object Implements ICommand.Caller
        Get
            Return _Caller
        End Get
        Set(ByVal value As Object)
            _Caller = value
        End Set
    End Property

    ''' <summary>
    ''' Target of the command.
    ''' </summary>
    Public Overridable Property Target() As Object Implements ICommand.Target
        Get
            Return _Target
        End Get
        Set(ByVal value As Object)
            _Target = value
        End Set
    End Property

    ''' <summary>
    ''' Not implemented.
    ''' </summary>
    Public Overridable Sub Undo() Implements ICommand.Undo
    End Sub

    ''' <summary>
    ''' Execute the command again.
    ''' </summary>
    Public Sub Redo() Implements ICommand.Redo
        ' Redo skips CanExecute and always runs OnExecute.
        OnExecute()
    End Sub

    ''' <summary>
    ''' Determine if the command can execute.
    ''' </summary>
    Public Overridable Function CanExecute() As Boolean
        Return True
    End Function

    ''' <summary>
    ''' Execute the command asynchronously.
    ''' </summary>
    Public Sub BeginExecute()
        Dim ee As New ExecuteDelegate(AddressOf Execute)
        Dim ac As New AsyncCallback(AddressOf EndExecute)
        ' The delegate is passed as the async state so EndExecute can call EndInvoke. EndInvoke
        ' rethrows any exception from Execute on the callback thread.
        ee.BeginInvoke(ac, ee)
    End Sub
    ''' <summary>
    ''' End the asynchronous command execution.
    ''' </summary>
    Public Sub EndExecute(ByVal ar As IAsyncResult)
        Dim ee As ExecuteDelegate = ar.AsyncState

        ee.EndInvoke(ar)
    End Sub

    ''' <summary>
    ''' Delegate used to invoke command execution.
    ''' </summary>
    Private Delegate Sub ExecuteDelegate()

    ''' <summary>
    ''' Execute the command if it can execute.
    ''' </summary>
    Public Overridable Sub Execute() Implements ICommand.Execute
        ' When CanExecute is false, the command returns silently and Result is left unchanged.
        If Not CanExecute() Then Return
        OnExecute()
    End Sub

    ''' <summary>
    ''' Helper method.  Provides a service from the target object.
    ''' </summary>
    ''' <param name="ServiceType">The service type to locate</param>
    ''' <returns>The service instance or null reference</returns>
    Protected Function GetTargetService(ByVal ServiceType As Type) As Object
        If Target Is Nothing Then
            Return Nothing
        ElseIf Target.GetType Is ServiceType Then
            Return Target
        Else
            Try
                Return CType(Target, IServiceProvider).GetService(ServiceType)
            Catch ex As Exception
                Return Nothing
            End Try
        End If
    End Function

End Class
