' Builds a qbXML request that adds an account from the values set on its properties, then returns
' the ListID of the new account. OnBuildRequest writes AccountAddRq and AccountAdd inside the root
' elements that RequestWriter already opened. AddAccount calls the inherited Execute, which runs
' BuildRequest and this override before sending the XML. It then reads the ListID from the
' response.
Imports System.Xml
Public Class AccountAddQuery
    Inherits Query

    Private _AccountName As String
    Private _AccountNumber As String
    Private _AccountType As String
    Private _ParentId As String
    Private _Description As String

    Public Property AccountName() As String
        Get
            Return Me._AccountName
        End Get
        Set(ByVal value As String)
            Me._AccountName = value
        End Set
    End Property

    Public Property AccountNumber() As String
        Get
            Return Me._AccountNumber
        End Get
        Set(ByVal value As String)
            Me._AccountNumber = value
        End Set
    End Property

    Public Property AccountType() As String
        Get
            Return Me._AccountType
        End Get
        Set(ByVal value As String)
            Me._AccountType = value
        End Set
    End Property
    Public Property ParentId() As String
        Get
            Return Me._ParentId
        End Get
        Set(ByVal value As String)
            Me._ParentId = value
        End Set
    End Property

    Public Property Description() As String
        Get
            Return Me._Description
        End Get
        Set(ByVal value As String)
            Me._Description = value
        End Set
    End Property


    ''' <summary>
    ''' Always returns True, so Execute goes on to send the request. The two outer elements left
    ''' open here, QBXMLMsgsRq and QBXML, are closed later by RequestWriter.GetXML.
    ''' </summary>
    Public Overrides Function OnBuildRequest() As Boolean
        _Request.PushElement("AccountAddRq")
        _Request.PushElement("AccountAdd")
        _Request.Element("Name", Me.AccountName)
        ' ParentRef is written only when ParentId is neither Nothing nor empty.
        If Not String.IsNullOrEmpty(ParentId) Then
            _Request.PushElement("ParentRef")
            _Request.Element("ListID", ParentId)
            _Request.PopElement()
        End If
        _Request.Element("AccountType", Me.AccountType)
        _Request.Element("AccountNumber", Me.AccountNumber)

        ' Closes AccountAdd, so the next element goes directly under AccountAddRq.
        _Request.PopElement()

        ' Placed after AccountAdd and inside AccountAddRq, this asks for only the ListID to be
        ' returned, which is the value AddAccount reads.
        _Request.Element("IncludeRetElement", "ListID")

        _Request.PopElement()
        Return True
    End Function

    Public Function AddAccount() As String
        If Not Execute() Then Return String.Empty
        ' "//ListID" finds the first ListID anywhere in the response. Empty is returned when
        ' Execute fails or when no ListID comes back.
        Dim e As XmlElement = MyBase.Response.SelectSingleNode("//ListID")
        If e IsNot Nothing Then Return e.InnerText
        Return String.Empty
    End Function

End Class
