''' <summary>
''' Assemblies containing CommandAttribute-attributed classes may be loaded by the system
''' </summary>
<AttributeUsage(AttributeTargets.Assembly)> _
Public Class CommandAssemblyAttribute
    Inherits Attribute

    ''' <summary>
    ''' This marker carries no data; its presence alone lets the processor scan the DLL.
    ''' </summary>
    Public Sub New()
    End Sub

End Class
