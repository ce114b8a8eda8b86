Imports System.Xml
Imports System.Globalization

''' <summary>
''' Reads and checks the licence stored in the open QuickBooks company (the OBTELINLicense DataExt
''' on Company, in the key=value|key=value form that License.FromQBData parses), loads a licence
''' from the activation service's reply or a licence file, and stores or clears it in QuickBooks.
''' </summary>
Public Class LicenseManager

    Public Enum StatusEnum
        OK
        TrialExpired
        WrongCompany
        ''' <summary>
        ''' No licence is stored in the company file, and none is started without activation.
        ''' </summary>
        TrialNotAllowed
        LicenseCheckFailed
    End Enum

#Region " Properties "

    Private _License As License
    Private _ResponseMessage As String = ""
    Private _ResponseStatus As String = ""
    Private _LastErrorMessage As String = ""

    ''' <summary>
    ''' The DataExt value Load read, and the one SaveOldLicense kept. An empty value means the
    ''' company holds no licence value, so SaveToQB adds one instead of replacing it.
    ''' </summary>
    Private _QBData As String = ""
    Private _OldLicenseData As String = ""

    Public ReadOnly Property License() As License
        Get
            Return _License
        End Get
    End Property

    ''' <summary>
    ''' The message for the user: the activation reply's Message, or why the licence cannot be
    ''' used.
    ''' </summary>
    Public ReadOnly Property ResponseMessage() As String
        Get
            Return _ResponseMessage
        End Get
    End Property

    ''' <summary>
    ''' "FAILED" when the activation service or licence file refused the activation; otherwise the
    ''' reply's Status attribute, if any.
    ''' </summary>
    Public ReadOnly Property ResponseStatus() As String
        Get
            Return _ResponseStatus
        End Get
    End Property

    Public ReadOnly Property LastErrorMessage() As String
        Get
            Return _LastErrorMessage
        End Get
    End Property

#End Region

    Public Sub New()
    End Sub

    ''' <summary>
    ''' Reads the licence stored in the open company and checks it. Without a session, or when
    ''' QuickBooks refuses the query, the result is LicenseCheckFailed.
    ''' </summary>
    Public Function Load() As StatusEnum
        _License = Nothing
        _QBData = ""
        Try
            Dim q As New LicenseDataQuery
            If Not q.Execute OrElse q.GetStatusCode <> "0" Then
                _LastErrorMessage = q.ResponseMessage
                _ResponseMessage = "Unable to read the OBTELIN activation from the QuickBooks company file."
                Return StatusEnum.LicenseCheckFailed
            End If
            _QBData = XMLUtil.NodeValue(q.Response, "//DataExtValue", "")
            _License = License.FromQBData(_QBData)
            Return CheckLicense()
        Catch ex As Exception
            _License = Nothing
            _LastErrorMessage = ex.Message
            _ResponseMessage = "Unable to read the OBTELIN activation from the QuickBooks company file."
            Return StatusEnum.LicenseCheckFailed
        End Try
    End Function

    ''' <summary>
    ''' Reads a licence file saved from the manual activation page.
    ''' </summary>
    Public Function LoadFile(ByVal Filename As String) As StatusEnum
        Dim doc As New XmlDocument
        doc.XmlResolver = Nothing
        Try
            doc.Load(Filename)
        Catch ex As Exception
            _ResponseStatus = ""
            _ResponseMessage = ""
            _LastErrorMessage = ex.Message
            Return StatusEnum.LicenseCheckFailed
        End Try
        Return LoadDocument(doc)
    End Function

    ''' <summary>
    ''' Reads an activation reply. An Error root (or Status="FAILED") is a refusal whose Message is
    ''' shown. Otherwise the License element (the root, or the first one below it) becomes the
    ''' licence, and the root's Status and Message are kept.
    ''' </summary>
    Public Function LoadDocument(ByVal Doc As XmlDocument) As StatusEnum
        _ResponseStatus = ""
        _ResponseMessage = ""
        _LastErrorMessage = ""
        If Doc Is Nothing OrElse Doc.DocumentElement Is Nothing Then
            _LastErrorMessage = "The activation reply is empty."
            Return StatusEnum.LicenseCheckFailed
        End If

        Dim Root As XmlElement = Doc.DocumentElement
        _ResponseMessage = Root.GetAttribute("Message")
        If Root.LocalName = "Error" Then
            _ResponseStatus = "FAILED"
            Return StatusEnum.LicenseCheckFailed
        End If
        _ResponseStatus = Root.GetAttribute("Status")
        If String.Compare(_ResponseStatus, "FAILED", True) = 0 Then
            _ResponseStatus = "FAILED"
            Return StatusEnum.LicenseCheckFailed
        End If

        Dim LicenseElement As XmlElement = Root
        If Root.LocalName <> "License" Then
            LicenseElement = Nothing
            For Each Node As XmlNode In Root.GetElementsByTagName("*")
                If Node.LocalName = "License" Then
                    LicenseElement = CType(Node, XmlElement)
                    Exit For
                End If
            Next
        End If
        If LicenseElement Is Nothing Then
            _LastErrorMessage = "The activation reply holds no license."
            Return StatusEnum.LicenseCheckFailed
        End If

        Try
            _License = License.Create(LicenseElement)
            Return CheckLicense()
        Catch ex As Exception
            _License = Nothing
            _LastErrorMessage = ex.Message
            Return StatusEnum.LicenseCheckFailed
        End Try
    End Function

    ''' <summary>
    ''' No licence, an expired one (MaxDays of zero or less never expires) and a company licence
    ''' for another company are not OK. LastErrorMessage gives the reason, and so does the message
    ''' when the reply gave none.
    ''' </summary>
    Private Function CheckLicense() As StatusEnum
        Dim Status As StatusEnum = StatusEnum.OK
        If _License Is Nothing Then
            Status = StatusEnum.TrialNotAllowed
            _LastErrorMessage = "This company file holds no OBTELIN activation."
        ElseIf String.Compare(_License.ProductName, "OBTELIN", True) <> 0 OrElse Not SystemKeyGenerator.Matches(_License.SystemKey) Then
            Status = StatusEnum.TrialNotAllowed
            _LastErrorMessage = "The OBTELIN activation in this company file is for another product or computer."
        ElseIf Now > _License.ExpirationDate Then
            Status = StatusEnum.TrialExpired
            _LastErrorMessage = "The OBTELIN license has expired."
        ElseIf _License.IsPerCompany AndAlso
               String.Compare(_License.CompanyName, Services.Model.Company.Name, True) <> 0 Then
            Status = StatusEnum.WrongCompany
            _LastErrorMessage = "The OBTELIN license is for another company."
        End If
        If Status <> StatusEnum.OK AndAlso String.IsNullOrEmpty(_ResponseMessage) Then _ResponseMessage = _LastErrorMessage
        Return Status
    End Function

    ''' <summary>
    ''' Keeps the licence value Load found in the company, so SaveToQB replaces it.
    ''' </summary>
    Public Sub SaveOldLicense()
        _OldLicenseData = _QBData
    End Sub

    ''' <summary>
    ''' Stores License in the open company, defining the DataExt first when it is not defined yet.
    ''' False when there is no licence or QuickBooks refuses a request.
    ''' </summary>
    Public Function SaveToQB() As Boolean
        If _License Is Nothing Then
            _LastErrorMessage = "There is no license to save."
            Return False
        End If
        Try
            If Not DefineLicenseData() Then Return False

            Dim Data As String = ToQBData(_License)
            Dim q As LicenseQueryBase
            If String.IsNullOrEmpty(_OldLicenseData) Then
                q = New LicenseDataAddQuery With {.LicenseData = Data}
            Else
                q = New LicenseDataModQuery With {.LicenseData = Data}
            End If
            If q.Execute AndAlso q.GetStatusCode = "0" Then
                _QBData = Data
                _OldLicenseData = Data
                Return True
            End If
            _LastErrorMessage = q.ResponseMessage
            Return False
        Catch ex As Exception
            _LastErrorMessage = ex.Message
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Removes the licence value from the open company. The DataExt definition stays.
    ''' </summary>
    Public Sub ClearFromQB()
        Try
            Dim q As New LicenseDataDelQuery
            If Not q.Execute OrElse q.GetStatusCode <> "0" Then
                _LastErrorMessage = q.ResponseMessage
            End If
        Catch ex As Exception
            _LastErrorMessage = ex.Message
        End Try
        _License = Nothing
        _QBData = ""
        _OldLicenseData = ""
    End Sub

    ''' <summary>
    ''' True when the OBTELINLicense DataExt is defined on Company, after defining it if needed.
    ''' </summary>
    Private Function DefineLicenseData() As Boolean
        Dim q As New LicenseDefExistsQuery
        If Not q.Execute Then
            _LastErrorMessage = q.ResponseMessage
            Return False
        End If
        For Each Node As XmlNode In q.Response.SelectNodes("//DataExtDefRet/DataExtName")
            If Node.InnerText.Trim = "OBTELINLicense" Then Return True
        Next

        Dim DefAdd As New LicenseDefAddQuery
        If DefAdd.Execute AndAlso DefAdd.GetStatusCode = "0" Then Return True
        _LastErrorMessage = DefAdd.ResponseMessage
        Return False
    End Function

    ''' <summary>
    ''' The key=value|key=value text that License.FromQBData reads back. Issued is written in the
    ''' sortable form, which Date.Parse reads in any culture.
    ''' </summary>
    Private Shared Function ToQBData(ByVal Lic As License) As String
        Dim Items As New List(Of String)
        Items.Add("id=" & Lic.id)
        Items.Add("ProductKey=" & Lic.ProductKey)
        Items.Add("SystemKey=" & Lic.SystemKey)
        Items.Add("ProductName=" & Lic.ProductName)
        Items.Add("Version=" & Lic.Version)
        Items.Add("FeatureLevel=" & Lic.FeatureLevel.ToString(CultureInfo.InvariantCulture))
        Items.Add("Issued=" & Lic.Issued.ToString("s", CultureInfo.InvariantCulture))
        Items.Add("MaxDays=" & Lic.MaxDays.ToString(CultureInfo.InvariantCulture))
        Items.Add("IsTrial=" & Lic.IsTrial.ToString)
        Items.Add("Description=" & Lic.Description)
        Items.Add("CompanyName=" & Lic.CompanyName)
        Return String.Join("|", Items.ToArray)
    End Function

End Class
