''' <summary>
''' Keeps a process-wide registry of named service objects behind shared methods, and the protected
''' constructor stops plain instantiation. The dictionary is created on the first registration, and
''' registering a second object under the same name replaces the first.
''' </summary>
Public Class ServiceManager

    Private Shared _List As Dictionary(Of String, Object)

    Protected Sub New()

    End Sub

    Public Shared Sub RegisterService(Name As String, Service As Object)
        If _List Is Nothing Then
            _List = New Dictionary(Of String, Object)
        End If

        If _List.ContainsKey(Name) Then
            _List(Name) = Service
        Else
            _List.Add(Name, Service)
        End If
    End Sub
    ''' <summary>
    ''' Returns Nothing before any registration or for an unknown name. The generic overload then
    ''' casts that result with CType.
    ''' </summary>
    Public Shared Function GetService(Name As String) As Object
        If _List Is Nothing Then
            Return Nothing
        End If

        If _List.ContainsKey(Name) Then
            Return _List(Name)
        End If

        Return Nothing
    End Function
    Public Shared Function GetService(Of T)(Name As String) As T
        Return CType(GetService(Name), T)
    End Function
    ''' <summary>
    ''' Disposes each registered IDisposable and ignores any exception it throws, but leaves every
    ''' entry in the registry.
    ''' </summary>
    Public Shared Sub Shutdown()
        If _List IsNot Nothing Then
            For Each Key As String In _List.Keys
                Dim obj As Object = _List(Key)
                If obj IsNot Nothing Then
                    If GetType(IDisposable).IsAssignableFrom(obj.GetType()) Then
                        Try
                            CType(obj, IDisposable).Dispose()
                        Catch ex As Exception 'just to catch anything weird

                        End Try
                    End If

                    obj = Nothing
                End If
            Next
        End If
    End Sub
End Class
