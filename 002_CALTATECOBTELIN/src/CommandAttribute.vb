''' <summary>
''' Classes implementing the ICommand interface may be dynamically loadable by the system.
''' </summary>
<AttributeUsage(AttributeTargets.Class)> _
Public Class CommandAttribute
    Inherits Attribute
    Private _Name As String
    Private _Description As String

    ''' <summary>
    ''' Describe a command that can be used by specifying the Name in the command URL.
    ''' </summary>
    Public Sub New(ByVal Name As String, Optional ByVal Description As String = "")
        ' Name replaces the class name as the key the processor registers the class under. It must
        ' be unique across all scanned assemblies, because a duplicate stops the scan.
        _Name = Name
        _Description = Description
    End Sub

    ''' <summary>
    ''' The identifier string for the command.
    ''' </summary>
    Public ReadOnly Property Name() As String
        Get
            Return _Name
        End Get
    End Property
    ''' <summary>
    ''' A descriptive string for the command (help info)
    ''' </summary>
    Public ReadOnly Property Description() As String
        Get
            Return _Description
        End Get
    End Property
End Class
