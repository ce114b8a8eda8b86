' Loads the UI configuration XML on first access to Document or NamespaceManager and keeps it in
' shared fields from then on. The query helpers format placeholders into XPath and resolve the ui
' prefix to the schema namespace. Loading gives each element that has neither id nor ref a random
' id, and AddElement gives new elements one as well.
Imports System.Xml

Public Class UIConfig
    ''' <summary>
    ''' This namespace is bound to both the default and the ui prefix. XPath still needs the ui:
    ''' prefix, because unprefixed names in XPath match no namespace.
    ''' </summary>
    Public Const SCHEMA_URI As String = "http://schemas.syrofen.com/UI.xsd"

    Private Shared _Document As XmlDocument
    Private Shared _NamespaceManager As XmlNamespaceManager

    ''' <summary>
    ''' The protected constructor blocks direct instantiation, since all state is shared.
    ''' </summary>
    Protected Sub New()
    End Sub

    Public Shared ReadOnly Property Document As XmlDocument
        Get
            If _Document Is Nothing Then
                LoadDocument()
            End If
            Return _Document
        End Get
    End Property

    Public Shared ReadOnly Property NamespaceManager As XmlNamespaceManager
        Get
            If _Document Is Nothing Then
                LoadDocument()
            End If
            Return _NamespaceManager
        End Get
    End Property

    Public Shared Function SelectSingleNode(Path As String, ParamArray Parms As Object()) As XmlNode
        Return SelectSingleNode(Document, Path, Parms)
    End Function

    Public Shared Function SelectNodes(Path As String, ParamArray Parms As Object()) As XmlNodeList
        Return SelectNodes(Document, Path, Parms)
    End Function

    Public Shared Function SelectSingleNode(Context As XmlNode, Path As String, ParamArray Parms As Object()) As XmlElement
        Return Context.SelectSingleNode(String.Format(Path, Parms), NamespaceManager)
    End Function

    Public Shared Function SelectNodes(Context As XmlNode, Path As String, ParamArray Parms As Object()) As XmlNodeList
        Return Context.SelectNodes(String.Format(Path, Parms), NamespaceManager)
    End Function

    Public Shared Function AddElement(ParentNode As XmlNode, Name As String) As XmlElement
        Dim ret As XmlElement
        If ParentNode.NodeType = XmlNodeType.Document Then
            ret = DirectCast(ParentNode, XmlDocument).CreateElement(Name, SCHEMA_URI)
        Else
            ret = ParentNode.OwnerDocument.CreateElement(Name, SCHEMA_URI)
        End If

        ' The id is the GUID as 32 uppercase hex digits without hyphens.
        ret.SetAttribute("id", Guid.NewGuid().ToString("N").ToUpper())
        Return ParentNode.AppendChild(ret)
    End Function

    Private Shared Sub LoadDocument()
        _Document = ResourceLoader.GetConfigFile("UIConfig.xml")
        _NamespaceManager = New XmlNamespaceManager(_Document.NameTable)
        _NamespaceManager.AddNamespace("", SCHEMA_URI)
        _NamespaceManager.AddNamespace("ui", SCHEMA_URI)

        ' Add ID's
        For Each node As XmlElement In _Document.SelectNodes("//*")
            ' Elements carrying ref are left without an id.
            If Not node.HasAttribute("id") AndAlso Not node.HasAttribute("ref") Then
                node.SetAttribute("id", Guid.NewGuid().ToString("N").ToUpper())
            End If
        Next
    End Sub

End Class
