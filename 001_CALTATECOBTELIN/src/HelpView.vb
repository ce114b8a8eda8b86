' Shows help pages in a browser control next to a contents tree that is built from a toc.xml of
' nested Topic elements. On load it reads toc.xml from the local help folder. If that file is
' missing, it downloads the file on a thread-pool thread and marshals the tree rebuild back to the
' UI thread. _TOC, _BaseURL and _Page are shared by both paths, and a downloaded contents file
' also switches _BaseURL to the online location. The Page property resolves topic ids or file
' stems through the contents before navigating.
Imports System.IO
Imports System.Drawing
Imports System.Xml

Public Class HelpView
    ''' <summary>
    ''' Used both for the asynchronous BeginInvoke of the download and for Control.Invoke marshaling
    ''' back to the UI thread.
    ''' </summary>
    Private Delegate Sub BasicDelegate()
    Private _Page As String
    Private _TOC As XmlDocument
    Private _BaseURL As String
    Public Sub New()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.
    End Sub

    Private Sub HelpView_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        Me.Icon = My.Resources.help2
        ' The order fixes the indices: AddTocNode uses 1 for topics with children and 2 for leaf
        ' topics.
        il.Images.Add(My.Resources.element_16)
        il.Images.Add(My.Resources.book_blue_16)
        il.Images.Add(My.Resources.document_plain_16)
        ' This placeholder stays until LoadTOC clears the tree or ShowTOCError replaces it.
        If tvTOC.Nodes.Count = 0 Then tvTOC.Nodes.Add("Loading...")
        GetLocalTOC()
    End Sub

    Public ReadOnly Property BaseURL() As String
        Get
            If String.IsNullOrEmpty(_BaseURL) Then
                _BaseURL = Path.Combine(ResourceLoader.AppFolder, "help")
            End If
            Return _BaseURL
        End Get
    End Property

    ''' <summary>
    ''' Returns the last file actually opened, not the value assigned, so a name that cannot be
    ''' resolved leaves it unchanged.
    ''' </summary>
    Public Property Page() As String
        Get
            Return _Page
        End Get
        Set(ByVal Value As String)
            OpenPage(Value)
        End Set
    End Property

    Private Sub OpenPage(ByVal Page As String)
        If String.IsNullOrEmpty(Page) Then
            wb.Navigate("about:blank")
            Return
        End If
        ' A name such as "intro" is looked up first as Topic id='intro', then as File='intro.htm',
        ' and the matching File attribute becomes the page.
        If Not Page.ToLower.EndsWith(".htm") Then
            If _TOC IsNot Nothing Then
                Dim topic As XmlElement = _TOC.SelectSingleNode(String.Format("//Topic[@id='{0}']", Page))
                If topic Is Nothing Then topic = _TOC.SelectSingleNode(String.Format("//Topic[@File='{0}.htm']", Page))
                If topic IsNot Nothing Then
                    Page = topic.GetAttribute("File")
                Else
                    Return
                End If
            Else
                ' Before any contents are loaded, a bare name cannot be resolved, so the call does
                ' nothing.
                Return
            End If
        End If
        ' "/" works for both the local folder path and the online base URL.
        wb.Navigate(BaseURL & "/" & Page)

        _Page = Page
    End Sub

    Private Sub LoadTOC()
        tvTOC.Nodes.Clear()
        For Each t As XmlElement In _TOC.SelectNodes("/Topics/Topic")
            AddTocNode(Nothing, t)
        Next
        ' The start page opens only if nothing has been opened yet, so a page requested earlier is
        ' kept.
        If String.IsNullOrEmpty(_Page) Then

            OpenPage(_TOC.DocumentElement.GetAttribute("StartPage"))
        End If
    End Sub

    ''' <summary>
    ''' Recurses through nested Topic elements. A node's Tag holds the File attribute, which is
    ''' empty when that attribute is absent.
    ''' </summary>
    Private Sub AddTocNode(ByVal tParent As TreeNode, ByVal xNode As XmlElement)
        Dim n As New TreeNode
        n.Text = xNode.GetAttribute("Title")
        n.Tag = xNode.GetAttribute("File")
        If xNode.SelectNodes("Topic").Count > 0 Then
            n.ImageIndex = 1
            n.SelectedImageIndex = 1
            For Each t As XmlElement In xNode.SelectNodes("Topic")
                AddTocNode(n, t)
            Next
        Else
            n.ImageIndex = 2
            n.SelectedImageIndex = 2
        End If
        If tParent Is Nothing Then
            tvTOC.Nodes.Add(n)
        Else
            tParent.Nodes.Add(n)
        End If
    End Sub

    Private Sub GetLocalTOC()

        ' _TOC is non-null even while the download is pending, so OpenPage queries an empty
        ' document and simply returns.
        _TOC = New XmlDocument
        Dim f As String = Path.Combine(BaseURL, "toc.xml")
        If File.Exists(f) Then
            _TOC.Load(f)
            LoadTOC()
        Else
            BeginGetOnlineTOC()
        End If

    End Sub

    Private Sub BeginGetOnlineTOC()
        Dim d As New BasicDelegate(AddressOf GetOnlineTOC)
        Dim cb As New AsyncCallback(AddressOf EndGetOnlineTOC)
        ' The delegate itself is passed as state so EndGetOnlineTOC can call EndInvoke on the same
        ' instance.
        d.BeginInvoke(cb, d)
    End Sub

    Private Sub EndGetOnlineTOC(ByVal ar As IAsyncResult)
        DirectCast(ar.AsyncState, BasicDelegate).EndInvoke(ar)
    End Sub

    Private Sub GetOnlineTOC()
        Try
            Dim tocText As String
            Using client As New System.Net.WebClient
                tocText = client.DownloadString(New Uri(My.Resources.HelpURL & "/toc.xml"))
            End Using
            If tocText.Length > 0 Then
                ' Set before parsing, so later navigation targets the online host.
                _BaseURL = My.Resources.HelpURL
                Dim i As Integer = 0
                ' Skips any leading characters before the first "<", such as a byte order mark.
                ' For example, a response of a BOM followed by "<Topics>" gives i = 1.
                While i < tocText.Length AndAlso tocText(i) <> "<"
                    i += 1
                End While
                If i >= tocText.Length Then Return ' no XML in response (suggests 404 or other error)
                _TOC = New XmlDocument
                ' With no resolver, DTDs or entities referenced by the downloaded text are not
                ' fetched.
                _TOC.XmlResolver = Nothing
                _TOC.LoadXml(tocText.Substring(i))
                ' Tree controls may only be touched on the UI thread, and Invoke waits until
                ' LoadTOC finishes there.
                If Me.InvokeRequired Then
                    Me.Invoke(New BasicDelegate(AddressOf LoadTOC))
                Else
                    LoadTOC()
                End If
            End If
        Catch ex As Exception
            ' Replaces the loading placeholder so the contents tree does not wait forever.
            Try
                If Me.InvokeRequired Then
                    Me.Invoke(New BasicDelegate(AddressOf ShowTOCError))
                Else
                    ShowTOCError()
                End If
            Catch
                ' The form may already be closed.
            End Try
        End Try
    End Sub

    Private Sub ShowTOCError()
        tvTOC.Nodes.Clear()
        tvTOC.Nodes.Add("Contents could not be loaded.")
    End Sub

    Private Sub tvTOC_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles tvTOC.AfterSelect
        ' The placeholder and error nodes have no Tag, so they show a blank page. Selecting a node
        ' does not update _Page.
        If String.IsNullOrEmpty(e.Node.Tag) Then
            wb.Navigate("about:blank")
            Return
        End If
        wb.Navigate(BaseURL & "/" & e.Node.Tag)
    End Sub

    Public Sub Print()
        ' True shows the browser's print dialog for the current document.
        wb.Document.ExecCommand("Print", True, Nothing)
    End Sub

End Class
