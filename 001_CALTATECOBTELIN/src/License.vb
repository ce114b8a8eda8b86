' Holds one product license as read-only values built from XML attributes or from a pipe-delimited
' key=value string. FromQBData turns that string into a temporary License element and passes it to
' Create, which parses each attribute into the private fields. Once built, a license never
' changes; Clone makes an independent copy. Expiry and remaining days are worked out on each read
' from Issued and MaxDays.
Imports System.Xml

Public Class License

#Region " Properties "

  Private _id As String
  Private _ProductKey As String
  Private _SystemKey As String
  Private _ProductName As String
  Private _Version As String
  Private _FeatureLevel As Integer
  Private _Issued As Date
  Private _MaxDays As Integer
  Private _IsTrial As Boolean

  Private _Decription As String
  Private _CompanyName As String

  Private _IsPerCompany As Boolean

  Public ReadOnly Property id() As String
    Get
      Return _id
    End Get
  End Property

  Public ReadOnly Property ProductKey() As String
    Get
      Return _ProductKey
    End Get
  End Property

  Public ReadOnly Property SystemKey() As String
    Get
      Return _SystemKey
    End Get
  End Property

  Public ReadOnly Property ProductName() As String
    Get
      Return _ProductName
    End Get
  End Property

  Public ReadOnly Property Version() As String
    Get
      Return _Version
    End Get
  End Property

  Public ReadOnly Property FeatureLevel() As Integer
    Get
      Return _FeatureLevel
    End Get
  End Property

  Public ReadOnly Property Issued() As Date
    Get
      Return _Issued
    End Get
  End Property

  Public ReadOnly Property MaxDays() As Integer
    Get
      Return _MaxDays
    End Get
  End Property

  Public ReadOnly Property IsTrial() As Boolean
    Get
      Return _IsTrial
    End Get
  End Property

  Public ReadOnly Property Description() As String
    Get
      Return _Decription
    End Get
  End Property

  Public ReadOnly Property CompanyName() As String
    Get
      Return _CompanyName
    End Get
  End Property

  Public ReadOnly Property IsPerCompany() As Boolean
    Get
      Return _IsPerCompany
    End Get
  End Property

  ''' <summary>
  ''' Every attribute is read by name. GetAttribute returns an empty string when an attribute is
  ''' absent, so a missing FeatureLevel, Issued, IsTrial or MaxDays makes its conversion throw,
  ''' while missing text attributes stay empty. IsPerCompany is not set here and stays False.
  ''' </summary>
  Public Shared Function Create(ByVal Element As XmlElement) As License
    Dim ret As New License

    ret._FeatureLevel = CType(Element.GetAttribute("FeatureLevel"), Integer)
    ret._id = Element.GetAttribute("id")
    ret._Issued = Date.Parse(Element.GetAttribute("Issued"))
    ret._IsTrial = Boolean.Parse(Element.GetAttribute("IsTrial"))
    ret._MaxDays = Integer.Parse(Element.GetAttribute("MaxDays"))
    ret._ProductKey = Element.GetAttribute("ProductKey")
    ret._ProductName = Element.GetAttribute("ProductName")
    ret._SystemKey = Element.GetAttribute("SystemKey")
    ret._Version = Element.GetAttribute("Version")

    ret._Decription = Element.GetAttribute("Description")
    ret._CompanyName = Element.GetAttribute("CompanyName")
    Return ret
  End Function

  ''' <summary>
  ''' Returns Nothing for null, empty or "X". Otherwise "MaxDays=30|IsTrial=false" becomes two
  ''' attributes. A pair like "a=b=c" or one with no "=" is dropped, and a repeated key keeps its
  ''' last value.
  ''' </summary>
  Public Shared Function FromQBData(ByVal Data As String) As License
    If String.IsNullOrEmpty(Data) OrElse
       (String.Compare(Data, "X") = 0) Then
      Return Nothing
    End If

    Dim xml As New XmlDocument
    Dim root As XmlElement = CType(xml.AppendChild(xml.CreateElement("License")), XmlElement)
    Dim pairs As String() = Data.Split("|"c)
    For Each item As String In pairs
      Dim values As String() = item.Split("="c)
      If (values.Length = 2) Then
        root.SetAttribute(values(0), values(1))
      End If
    Next
    Dim templicense As License = Create(root)
    If (templicense IsNot Nothing) Then
      ' This path is the only one that marks a license as per-company.
      templicense._IsPerCompany = True
    End If
    Return templicense
  End Function

  Public ReadOnly Property ExpirationDate() As Date
    Get
      ' A MaxDays of zero or less means the license never expires, shown as Date.MaxValue; 30 days
      ' from issue gives an expiry exactly 30 days after Issued.
      If (_MaxDays > 0) Then
        Return _Issued.AddDays(_MaxDays)
      Else
        Return Date.MaxValue
      End If
    End Get
  End Property

  Public ReadOnly Property DaysLeft() As Integer
    Get
      ' This uses fractional days and does not check MaxDays. For example, MaxDays 30 with 10.6
      ' days elapsed gives 19.4, which CInt rounds to 19; the result goes negative after expiry.
      Return CInt(_MaxDays - DateTime.Now.Subtract(_Issued).TotalDays)
    End Get
  End Property

  Public ReadOnly Property FormattedProductKey() As String
    Get
      If String.IsNullOrEmpty(_ProductKey) Then
        Return String.Empty
      End If

      Dim ret As New System.Text.StringBuilder
      For i As Integer = 0 To _ProductKey.Length - 1
        ' A hyphen comes before every fifth character after the first, so "ABCDEFGHIJKL" becomes
        ' "ABCDE-FGHIJ-KL".
        If (i > 0) AndAlso (i Mod 5 = 0) Then
          ret.Append("-")
        End If
        ret.Append(_ProductKey.Chars(i))
      Next
      Return ret.ToString
    End Get
  End Property

  ''' <summary>
  ''' Copies every field, including IsPerCompany, so a clone of a per-company license stays
  ''' per-company.
  ''' </summary>
  Public Function Clone() As License
    Dim ret As New License
    ret._id = _id
    ret._ProductKey = _ProductKey
    ret._SystemKey = _SystemKey
    ret._ProductName = _ProductName
    ret._Version = _Version
    ret._FeatureLevel = _FeatureLevel
    ret._Issued = _Issued
    ret._MaxDays = _MaxDays
    ret._IsTrial = _IsTrial

    ret._Decription = _Decription
    ret._CompanyName = _CompanyName

    ret._IsPerCompany = _IsPerCompany
    Return ret
  End Function

#End Region

End Class
