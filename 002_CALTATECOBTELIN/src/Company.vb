''' <summary>
''' Holds a company's descriptive details and its fiscal year, which is stored as a starting month
''' with the ending month derived from it.
''' </summary>
Public Class Company
    Inherits ModelElement

    Private _Name As String
    Public Overrides Property Name() As String
        Get
            Return _Name
        End Get
        Set(ByVal value As String)
            _Name = value
        End Set
    End Property

    Private _Filename As String
    Public Property Filename() As String
        Get
            Return _Filename
        End Get
        Set(ByVal value As String)
            _Filename = value
        End Set
    End Property

    ''' <summary>
    ''' A value of 0 marks an unset start, and FiscalYearEnd treats it that way.
    ''' </summary>
    Private _FiscalYearStart As Integer
    Public Property FiscalYearStart() As Integer
        Get
            Return _FiscalYearStart
        End Get
        Set(ByVal value As Integer)
            _FiscalYearStart = value
        End Set
    End Property
    Public ReadOnly Property FiscalYearEnd() As Integer
        Get
            ' An unset start of 0 yields 0 instead of a computed month.
            If _FiscalYearStart = 0 Then
                Return 0
            End If
            ' The end is the month before the start, wrapping January back to December. Start 1
            ' gives ((0+11) Mod 12)+1 = 12, and start 7 gives (17 Mod 12)+1 = 6.
            Return ((_FiscalYearStart - 1 + 11) Mod 12) + 1
        End Get
    End Property

    Private _AddressBlock As String
    Public Property AddressBlock() As String
        Get
            Return _AddressBlock
        End Get
        Set(ByVal value As String)
            _AddressBlock = value
        End Set
    End Property

    Private _Location As String
    Public Property Location() As String
        Get
            Return _Location
        End Get
        Set(ByVal value As String)
            _Location = value
        End Set
    End Property

    Private _EIN As String
    Public Property EIN() As String
        Get
            Return _EIN
        End Get
        Set(ByVal value As String)
            _EIN = value
        End Set
    End Property

End Class
