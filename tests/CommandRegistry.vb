Imports System.Reflection

''' <summary>
''' The command processor registers the command classes of the entry assembly, which under a test
''' runner is the runner itself. This fills its registry from the given assemblies by the same
''' rule (CommandAttribute name, else BaseCommand subclass name).
''' </summary>
Friend Module CommandRegistry
    Sub Register(ParamArray Assemblies() As Assembly)
        Dim Inner As Object = GetType(CommandProcessor).GetProperty("Instance", BindingFlags.NonPublic Or BindingFlags.Static).GetValue(Nothing)
        Dim Cache As New Dictionary(Of String, Type)
        For Each A As Assembly In Assemblies
            For Each T As Type In A.GetTypes
                Dim Attrs() As Object = T.GetCustomAttributes(GetType(CommandAttribute), False)
                If Attrs.Length > 0 Then
                    Cache(CType(Attrs(0), CommandAttribute).Name) = T
                ElseIf T.IsSubclassOf(GetType(BaseCommand)) Then
                    Cache(T.Name) = T
                End If
            Next
        Next
        Inner.GetType.GetField("_TypeCache", BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(Inner, Cache)
    End Sub
End Module
