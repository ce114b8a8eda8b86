' Hosts a WebBrowser control in a form view. Its toolbar is built from the BrowserView entry in
' UIConfig, and tool clicks are turned into command strings for CommandProcessor. Callers drive
' the browser through URL, ResourceURL, Navigate, NavigateToResource, GoBack and GoForward. The
' form exposes itself to page script, so loaded pages can call these public members too. The
' window caption follows each loaded page's title.
Imports Infragistics.Win.UltraWinToolbars

<System.Runtime.InteropServices.ComVisible(True)> _
Public Class BrowserView

    Private _URL As String

    Private Sub BrowserView_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Page script reaches this form through window.external; the class's ComVisible attribute
        ' is what lets the form serve as the scripting object.
        wb.ObjectForScripting = Me

        LoadToolbar()
    End Sub

    Private Sub LoadToolbar()

        Dim viewNode As Xml.XmlElement = UIConfig.SelectSingleNode("/ui:UI/ui:Views/ui:View[@Name='BrowserView']")

        ' With no BrowserView entry in the configuration, the view opens without a toolbar.
        If viewNode IsNot Nothing Then

            Dim tbBuilder As New ToolbarBuilder
            tbBuilder.Config = UIConfig.SelectSingleNode(viewNode, "ui:Toolbars")
            tbBuilder.Manager = ToolbarManager
            tbBuilder.Owner = Me
            tbBuilder.ResourceManager = My.Resources.Resources.ResourceManager
            tbBuilder.Build()

        End If

    End Sub


    Public Property URL() As String
        Get
            Return _URL
        End Get

        Set(ByVal Value As String)
            Navigate(Value)
        End Set
    End Property

    ' must have Get and Set, else badly-formed-exception
    Public Property ResourceURL() As String
        Get
            ' Only Navigate sets _URL, so after a resource load this still returns the last web
            ' address.
            Return _URL
        End Get

        Set(ByVal Value As String)
            NavigateToResource(Value)
        End Set
    End Property

    Public Sub Navigate(ByVal URL As String)
        _URL = URL

        wb.Navigate(_URL)
    End Sub

    Public Sub NavigateToResource(ByVal Name As String)
        ' Streaming a resource leaves _URL unchanged.
        wb.DocumentStream = ResourceLoader.GetResourceStream(Name)
    End Sub

    Private Sub wb_Navigated(ByVal sender As Object, ByVal e As System.Windows.Forms.WebBrowserNavigatedEventArgs) Handles wb.Navigated
        ' A page with no title keeps the previous caption.
        If Not String.IsNullOrEmpty(wb.DocumentTitle) Then
            Me.Text = wb.DocumentTitle
        End If
    End Sub

    Private Sub ToolbarManager_ToolClick(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinToolbars.ToolClickEventArgs) Handles ToolbarManager.ToolClick

        ' Set the Click event to dispatch the command associated with the Tag
        Dim toolbase As ToolBase = GetTool(e.Tool.Key)
        If Not toolbase Is Nothing AndAlso Not toolbase.Tag Is Nothing Then
            Dim Command As String = CType(toolbase.Tag, String)
            If Not String.IsNullOrEmpty(Command) Then

                ' Search and replace placeholders for standard toolbar tags
                ' Replace [Value] with the current state of a State Button
                If TypeOf e.Tool Is StateButtonTool Then Command = Command.Replace("[Value]", CStr(CType(e.Tool, StateButtonTool).Checked))

                CommandProcessor.Execute(Command)
            End If
        End If
    End Sub


    Private Function GetTool(ByVal Key As String) As ToolBase
        ' An unknown key gives a negative index, so the click is ignored.
        Dim idx As Integer = ToolbarManager.Tools.IndexOf(Key)
        If idx >= 0 Then
            Return ToolbarManager.Tools(idx)
        Else
            Return Nothing
        End If
    End Function

    Public Sub GoBack()
        wb.GoBack()
    End Sub

    Public Sub GoForward()
        wb.GoForward()
    End Sub

End Class
