' Stand-in browser engine for Mono's WebBrowser (Mono has none here): Mono.WebKit.WebBrowser, the type that
' Mono.WebBrowser's Manager creates (Assembly.CreateInstance) and casts to IWebBrowser.
'
' Visual Basic cannot implement IWebBrowser directly: its CreateNewWindow event has a delegate that returns a
' value, which Visual Basic does not allow for an event. So "New WebBrowser" hands back a remoting proxy
' (ProxyAttribute on a ContextBoundObject) that says it is an IWebBrowser and passes each interface call on to
' the member of the same name and parameters on Engine. Adding or removing a CreateNewWindow handler does
' nothing (the engine never opens new windows).
Imports System.Collections
Imports System.Reflection
Imports System.Runtime.Remoting
Imports System.Runtime.Remoting.Activation
Imports System.Runtime.Remoting.Messaging
Imports System.Runtime.Remoting.Proxies
Imports Mono.WebBrowser

Namespace Mono.WebKit

    <EngineProxy>
    Public Class WebBrowser
        Inherits ContextBoundObject
    End Class

    <AttributeUsage(AttributeTargets.Class)>
    Public NotInheritable Class EngineProxyAttribute
        Inherits ProxyAttribute

        Public Overrides Function CreateInstance(serverType As Type) As MarshalByRefObject
            Return DirectCast(New EngineProxy(serverType).GetTransparentProxy(), MarshalByRefObject)
        End Function
    End Class

    Public NotInheritable Class EngineProxy
        Inherits RealProxy
        Implements IRemotingTypeInfo

        Private ReadOnly Target As New Engine
        Private _TypeName As String = GetType(WebBrowser).AssemblyQualifiedName

        Public Sub New(ServerType As Type)
            MyBase.New(ServerType)
        End Sub

        Public Overrides Function Invoke(msg As IMessage) As IMessage
            Dim CallMsg = DirectCast(msg, IMethodCallMessage)
            If TypeOf msg Is IConstructionCallMessage Then Return New Constructed(GetTransparentProxy(), CallMsg)
            Dim M = CallMsg.MethodBase
            Try
                Dim Result As Object = Nothing
                If M.Name <> "add_CreateNewWindow" AndAlso M.Name <> "remove_CreateNewWindow" Then
                    Dim Types = M.GetParameters.Select(Function(P) P.ParameterType).ToArray
                    Dim Impl = GetType(Engine).GetMethod(M.Name, BindingFlags.Public Or BindingFlags.Instance, Nothing, Types, Nothing)
                    ' Only members that Engine declares publicly with the same name and parameter
                    ' types can be reached; any other IWebBrowser member still casts and compiles,
                    ' but fails when called, its MissingMethodException rethrown in the caller
                    ' through the return message.
                    If Impl Is Nothing Then Throw New MissingMethodException(GetType(Engine).FullName, M.Name)
                    Result = Impl.Invoke(Target, CallMsg.Args)
                End If
                Return New ReturnMessage(Result, Nothing, 0, CallMsg.LogicalCallContext, CallMsg)
            Catch ex As TargetInvocationException
                Return New ReturnMessage(ex.InnerException, CallMsg)
            Catch ex As Global.System.Exception
                Return New ReturnMessage(ex, CallMsg)
            End Try
        End Function

        Public Function CanCastTo(fromType As Type, o As Object) As Boolean Implements IRemotingTypeInfo.CanCastTo
            Return fromType Is GetType(IWebBrowser) OrElse fromType.IsAssignableFrom(GetType(WebBrowser))
        End Function

        Public Property TypeName As String Implements IRemotingTypeInfo.TypeName
            Get
                Return _TypeName
            End Get
            Set(value As String)
                _TypeName = value
            End Set
        End Property

        ''' <summary>The engine behind the proxy (for checks by hand).</summary>
        Public ReadOnly Property Engine As Engine
            Get
                Return Target
            End Get
        End Property
    End Class

    ''' <summary>The answer to "New WebBrowser": the proxy itself is the new object.</summary>
    Friend NotInheritable Class Constructed
        Implements IConstructionReturnMessage

        Private ReadOnly Proxy As Object
        Private ReadOnly CallMsg As IMethodCallMessage
        Private ReadOnly Props As New Hashtable

        Public Sub New(Proxy As Object, CallMsg As IMethodCallMessage)
            Me.Proxy = Proxy
            Me.CallMsg = CallMsg
        End Sub

        Public ReadOnly Property Exception As Global.System.Exception Implements IMethodReturnMessage.Exception
            Get
                Return Nothing
            End Get
        End Property

        Public ReadOnly Property OutArgCount As Integer Implements IMethodReturnMessage.OutArgCount
            Get
                Return 0
            End Get
        End Property

        Public ReadOnly Property OutArgs As Object() Implements IMethodReturnMessage.OutArgs
            Get
                Return New Object() {}
            End Get
        End Property

        Public ReadOnly Property ReturnValue As Object Implements IMethodReturnMessage.ReturnValue
            Get
                Return Proxy
            End Get
        End Property

        Public Function GetOutArg(argNum As Integer) As Object Implements IMethodReturnMessage.GetOutArg
            Return Nothing
        End Function

        Public Function GetOutArgName(index As Integer) As String Implements IMethodReturnMessage.GetOutArgName
            Return Nothing
        End Function

        Public ReadOnly Property ArgCount As Integer Implements IMethodMessage.ArgCount
            Get
                Return 0
            End Get
        End Property

        Public ReadOnly Property Args As Object() Implements IMethodMessage.Args
            Get
                Return New Object() {}
            End Get
        End Property

        Public ReadOnly Property HasVarArgs As Boolean Implements IMethodMessage.HasVarArgs
            Get
                Return False
            End Get
        End Property

        Public ReadOnly Property LogicalCallContext As LogicalCallContext Implements IMethodMessage.LogicalCallContext
            Get
                Return CallMsg.LogicalCallContext
            End Get
        End Property

        Public ReadOnly Property MethodBase As MethodBase Implements IMethodMessage.MethodBase
            Get
                Return Nothing
            End Get
        End Property

        Public ReadOnly Property MethodName As String Implements IMethodMessage.MethodName
            Get
                Return ".ctor"
            End Get
        End Property

        Public ReadOnly Property MethodSignature As Object Implements IMethodMessage.MethodSignature
            Get
                Return Nothing
            End Get
        End Property

        Public ReadOnly Property TypeName As String Implements IMethodMessage.TypeName
            Get
                Return GetType(WebBrowser).AssemblyQualifiedName
            End Get
        End Property

        Public ReadOnly Property Uri As String Implements IMethodMessage.Uri
            Get
                Return Nothing
            End Get
        End Property

        Public Function GetArg(argNum As Integer) As Object Implements IMethodMessage.GetArg
            Return Nothing
        End Function

        Public Function GetArgName(index As Integer) As String Implements IMethodMessage.GetArgName
            Return Nothing
        End Function

        Public ReadOnly Property Properties As IDictionary Implements IMessage.Properties
            Get
                Return Props
            End Get
        End Property
    End Class

End Namespace
