''' <summary>
''' Chart metadata. Unset values are an empty name and title, feature level 0, the
''' "column_chart" image, and group and sequence 0.
''' </summary>
Public Class ChartAttribute
    Inherits Attribute

    ''' <summary>
    ''' Name and Title start as empty strings, so reading either before any assignment gives ""
    ''' rather than Nothing; the setters store whatever they are given, Nothing included, so this
    ''' holds only until a value is set.
    ''' </summary>
    Private _Name As String = ""
    Private _Title As String = ""
    Private _FeatureLevel As Integer = 0
    Private _ImageKey As String = "column_chart"
    Private _Group As Integer = 0
    Private _Sequence As Integer = 0


    Public Property Name() As String
        Get
            Return _Name
        End Get
        Set(ByVal Value As String)
            _Name = Value
        End Set
    End Property

    Public Property Title() As String
        Get
            Return _Title
        End Get
        Set(ByVal Value As String)
            _Title = Value
        End Set
    End Property

    ''' <summary>
    ''' The setter checks no range and stores any Integer, including negatives.
    ''' </summary>
    Public Property FeatureLevel() As Integer
        Get
            Return _FeatureLevel
        End Get
        Set(ByVal Value As Integer)
            _FeatureLevel = Value
        End Set
    End Property

    Public Property ImageKey() As String
        Get
            Return _ImageKey
        End Get
        Set(ByVal Value As String)
            _ImageKey = Value
        End Set
    End Property

    ''' <summary>
    ''' Group accepts any Integer without validation, just as FeatureLevel does.
    ''' </summary>
    Public Property Group() As Integer
        Get
            Return _Group
        End Get
        Set(ByVal value As Integer)
            _Group = value
        End Set
    End Property

    ''' <summary>
    ''' Sequence is stored separately from Group; nothing in this class links or orders the two
    ''' values.
    ''' </summary>
    Public Property Sequence() As Integer
        Get
            Return _Sequence
        End Get
        Set(ByVal value As Integer)
            _Sequence = value
        End Set
    End Property


End Class
