Imports System.IO
Imports CALTATEC.OBTELIN.ApplicationSpecific
''' <summary>
''' The base class for a query. This will contain a request and a response.
''' </summary>
Public MustInherit Class Query
    Protected _Request As RequestWriter
    Protected _Response As Xml.XmlDocument
    ''' <summary>
    ''' Makes a new request.
    ''' </summary>
    Public ReadOnly Property Request() As RequestWriter
        Get
            ' Created on first access so subclasses can write to it before Execute.
            If _Request Is Nothing Then _Request = New RequestWriter
            Return _Request
        End Get
    End Property

    ''' <summary>
    ''' The response from the server once this query has been executed. If no request has been sent it will return null
    ''' </summary>
    Public ReadOnly Property Response() As Xml.XmlDocument
        Get
            Return Me._Response
        End Get
    End Property

    Public ReadOnly Property QBConnection() As QBConnection
        Get
            ' Looked up from ServiceManager on every access, by key.
            Return ServiceManager.GetService(Of QBConnection)("QB")
        End Get
    End Property
    Public ReadOnly Property Model() As CostModel
        Get
            Return ServiceManager.GetService(Of CostModel)("Model")
        End Get
    End Property
    Public ReadOnly Property DataCache() As DataCache
        Get
            Return ServiceManager.GetService(Of DataCache)("Data")
        End Get
    End Property

    Public ReadOnly Property ResponseStatus() As String
        Get
            If _Response Is Nothing Then Return String.Empty
            ' The first child of QBXMLMsgsRs is the response to the first request; with
            ' several requests only that status is read.
            Dim Element As Xml.XmlElement = _Response.SelectSingleNode("/QBXML/QBXMLMsgsRs/*")
            If Element IsNot Nothing Then
                Return Element.GetAttribute("statusSeverity")
            Else
                Return String.Empty
            End If
        End Get
    End Property
    Public ReadOnly Property ResponseMessage() As String
        Get
            If _Response Is Nothing Then Return String.Empty
            Dim Element As Xml.XmlElement = _Response.SelectSingleNode("/QBXML/QBXMLMsgsRs/*")
            If Element IsNot Nothing Then
                Return Element.GetAttribute("statusMessage")
            Else
                Return String.Empty
            End If
        End Get
    End Property


    ''' <summary>
    ''' Executes this query. It builds the request before sending it.
    ''' This assumes that there is an active session and that a connection has been established with QuickBooks
    ''' </summary>
    Public Overridable Function Execute() As Boolean
        Dim quickbooks As QBConnection = ServiceManager.GetService(Of QBConnection)("QB")
        If quickbooks Is Nothing Then Return False

        'Check for a request.
        If _Request Is Nothing Then _Request = New RequestWriter

        If Not BuildRequest() Then Return False
        _Response = quickbooks.GetDocument(_Request.GetXML)
        Return _Response IsNot Nothing
    End Function
    ''' <summary>
    ''' Makes a request.
    ''' </summary>
    ''' <returns>Returns true if it has successfully made the request, otherwise false.</returns>
    ''' <remarks>This would be an override of the OnBuildRequest of the Request class</remarks>
    Public Function BuildRequest() As Boolean
        If _Request Is Nothing Then _Request = New RequestWriter
        Return Me.OnBuildRequest()
    End Function
    ''' <summary>
    ''' Occurs when a request is made.
    ''' </summary>
    ''' <returns>Returns false until the request is complete, true when it is done.</returns>
    Public Overridable Function OnBuildRequest() As Boolean
        ' The base returns False, so a query that does not override this never sends anything.
        Return False
    End Function


    ''' <summary>
    ''' Saves this currently running request as an XML file that can be used to create a dummy request.
    ''' </summary>
    Public Sub SaveRequest(ByVal Filename As String)
        If _Request IsNot Nothing Then
            Dim sw As New StreamWriter(Filename)
            ' GetXML closes the writer, so nothing can be added to the request after saving
            ' it.
            sw.Write(Me.Request.GetXML)
            sw.Close()
        End If
    End Sub
    Public Sub SaveResponse(ByVal Filename As String)
        If _Response IsNot Nothing Then
            ' A Nothing encoding makes XmlTextWriter write UTF-8.
            Dim xw As New Xml.XmlTextWriter(Filename, Nothing)
            xw.Formatting = Xml.Formatting.Indented
            Me._Response.WriteContentTo(xw)
            xw.Close()
        End If
    End Sub

End Class
