''' <summary>
''' Defines a report that implements from ReportBase.
''' </summary>
Public Class ReportAttribute : Inherits System.Attribute
    ''' <summary>
    ''' With these defaults, an attribute that sets nothing reads as no name, no title, feature
    ''' level 0, group 0 and sequence 0, and it is shown on the start page.
    ''' </summary>
    Private _Name As String = ""
    Private _Title As String = ""
    Private _FeatureLevel As Integer = 0
    ''' <summary>
    ''' The default key matches the name of the resource that _Icon is loaded from.
    ''' </summary>
    Private _ImageKey As String = "document_plain"
    Private _Group As Integer = 0
    Private _Sequence As Integer = 0
    Private _ShowOnStartPage As Boolean = True
    ''' <summary>
    ''' There is no property for this field, so it keeps the resource icon loaded when the attribute
    ''' is built.
    ''' </summary>
    Private _Icon As Drawing.Icon = My.Resources.document_plain
    Private _IsRetired As Boolean = False
    ''' <summary>
    ''' With no initializer this starts False, unlike ShowOnStartPage, which defaults to True.
    ''' </summary>
    Private _ShowOnMenu As Boolean

    Public Property IsRetired As Boolean
        Get
            Return _IsRetired
        End Get
        Set(ByVal value As Boolean)
            _IsRetired = value
        End Set
    End Property

    ''' <summary>
    ''' As with any attribute, these values are set through named arguments where the attribute is
    ''' applied.
    ''' </summary>
    Public Property Name() As String
        Get
            Return _Name
        End Get
        Set(ByVal value As String)
            _Name = value
        End Set
    End Property

    Public Property Title() As String
        Get
            Return _Title
        End Get
        Set(ByVal value As String)
            _Title = value
        End Set
    End Property

    Public Property FeatureLevel() As Integer
        Get
            Return _FeatureLevel
        End Get
        Set(ByVal value As Integer)
            _FeatureLevel = value
        End Set
    End Property

    Public Property ImageKey() As String
        Get
            Return _ImageKey
        End Get
        Set(ByVal value As String)
            _ImageKey = value
        End Set
    End Property

    Public Property Group() As Integer
        Get
            Return _Group
        End Get
        Set(ByVal value As Integer)
            _Group = value
        End Set
    End Property

    ''' <summary>
    ''' Nothing checks the range of Group or Sequence, so negative or duplicate values are stored as
    ''' given.
    ''' </summary>
    Public Property Sequence() As Integer
        Get
            Return _Sequence
        End Get
        Set(ByVal value As Integer)
            _Sequence = value
        End Set
    End Property

    Public Property ShowOnStartPage() As Boolean
        Get
            Return _ShowOnStartPage
        End Get
        Set(ByVal value As Boolean)
            _ShowOnStartPage = value
        End Set
    End Property

    Public Property ShowOnMenu() As Boolean
        Get
            Return _ShowOnMenu
        End Get
        Set(ByVal value As Boolean)
            _ShowOnMenu = value
        End Set
    End Property


End Class
