' Stand-in browser engine for Mono's WebBrowser (Mono has none here): Engine, the engine behind
' Mono.WebKit.WebBrowser (EngineProxy.vb), which Mono.WebBrowser's Manager creates from the assembly
' "mono-webkit" (Assembly.LoadWithPartialName, which finds mono-webkit.dll in the program's folder) when
' MONO_BROWSER_ENGINE=webkit; System.Windows.Forms' WebBrowser, HtmlDocument and HtmlElement then work on the
' small DOM of this project.
'
' What it does: Navigate (about:blank, file paths and file: URLs, http(s) URLs fetched with WebClient) with a
' back/forward history; LoadStarted, LoadCommited, ProgressChanged, StatusChanged and LoadFinished are raised
' as the WinForms wrapper expects (it turns them into Navigating, Navigated, ProgressChanged and
' DocumentCompleted), after the caller's message loop runs again, as a real engine's are; Render (used by
' WebBrowser.DocumentStream) replaces the page in place. The view is a read-only multi-line TextBox on the
' WebBrowser control showing the page as plain text lines (TextRender).
'
' Kept trivial (nothing in System.Windows.Forms or the program reaches them for real): ExecuteScript (there is
' no script engine), FocusOut, Resize (the view is docked), Offline (kept, not used); the events Alert,
' ContextMenuShown, CreateNewWindow, SecurityChanged, Focus and the Key*/Mouse* events are never raised;
' IWindow's Frames is empty, ScrollTo/Focus do nothing and its events are never raised.
Imports System.IO
Imports System.Net
Imports System.Text
Imports System.Windows.Forms
Imports Mono.WebBrowser
Imports Mono.WebBrowser.DOM

Namespace Mono.WebKit

    ''' <summary>The engine itself. It has every IWebBrowser member by name (Visual Basic cannot declare the
    ''' interface's CreateNewWindow event, whose delegate returns a value, so the class cannot implement the
    ''' interface); WebBrowser below hands the interface's calls on to it.</summary>
    Public Class Engine

        Private Host As Control
        Private View As TextBox
        Private Doc As Document
        Private Loaded As Boolean
        Private RenderPending As Boolean
        Private _Offline As Boolean
        Friend ReadOnly History As New List(Of String)
        Friend HistoryIndex As Integer = -1
        Private ReadOnly _Navigation As Navigation
        Private ReadOnly _Window As Window

        Public Sub New()
            _Navigation = New Navigation(Me)
            _Window = New Window(Me)
        End Sub

        Public Function Load(handle As IntPtr, width As Integer, height As Integer) As Boolean
            Doc = New Document(Me, "about:blank", "")
            Host = Control.FromHandle(handle)
            If Host IsNot Nothing Then
                ' The WinForms control's finalizer would call Shutdown through the remoting proxy (EngineProxy.vb) on
                ' the finalizer thread, which Mono cannot do at process exit (BadImageFormatException, the run
                ' aborts); a control that is disposed calls it on its own thread as usual.
                GC.SuppressFinalize(Host)
                View = New TextBox With {
                    .Multiline = True, .ReadOnly = True, .ScrollBars = ScrollBars.Both, .WordWrap = True,
                    .BackColor = Drawing.Color.White, .Dock = DockStyle.Fill, .TabStop = False}
                Try
                    Host.Controls.Add(View)
                Catch ex As Global.System.Exception
                    View = Nothing
                End Try
            End If
            Loaded = True
            Return True
        End Function

        ''' <summary>Runs Work after the caller's message loop has run again (at once when there is no window).</summary>
        Private Sub Later(Work As Action)
            If Host IsNot Nothing AndAlso Host.IsHandleCreated AndAlso Not Host.IsDisposed Then
                Host.BeginInvoke(Work)
            Else
                Work()
            End If
        End Sub

        Friend Sub ScheduleRender(Changed As Document)
            If Changed IsNot Doc OrElse View Is Nothing OrElse RenderPending Then Return
            RenderPending = True
            Try
                View.BeginInvoke(New Action(AddressOf RenderNow))
            Catch ex As InvalidOperationException
                RenderPending = False
            End Try
        End Sub

        Private Sub RenderNow()
            RenderPending = False
            If View Is Nothing OrElse View.IsDisposed OrElse Doc Is Nothing Then Return
            View.Text = TextRender.Render(Doc).Replace(vbLf, vbCrLf)
        End Sub

        ''' <summary>Goes to the history entry Index: raises the load events and makes the new document.</summary>
        Friend Sub LoadEntry(Index As Integer)
            If Index < 0 OrElse Index >= History.Count Then Return
            HistoryIndex = Index
            Dim Address = History(Index)
            Later(Sub() LoadNow(Address))
        End Sub

        Private Sub LoadNow(Address As String)
            Dim Started As New LoadStartedEventArgs(Address, "")
            RaiseEvent LoadStarted(Me, Started)
            If Started.Cancel Then Return
            RaiseEvent ProgressChanged(Me, New ProgressChangedEventArgs(0, 100))
            Doc = New Document(Me, Address, Fetch(Address))
            ' Mono's WebBrowser reads DocumentTitle from the document it makes once the page is ready, which it
            ' marks only at LoadFinished, so its Navigated handlers saw no title; a real engine has the page's
            ' title when it commits the page, so the committed page is marked ready for it here and its document
            ' made (Document's getter makes it).
            Dim Browser = TryCast(Host, Global.System.Windows.Forms.WebBrowser)
            If Browser IsNot Nothing Then
                GetType(WebBrowserBase).GetField("documentReady", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).SetValue(Browser, True)
                Browser.Document.GetType()
            End If
            RaiseEvent LoadCommited(Me, New LoadCommitedEventArgs(Address))
            RaiseEvent ProgressChanged(Me, New ProgressChangedEventArgs(100, 100))
            RenderNow()
            RaiseEvent StatusChanged(Me, New StatusChangedEventArgs("Done", 0))
            RaiseEvent LoadFinished(Me, New LoadFinishedEventArgs(Address))
        End Sub

        ''' <summary>The page at Address as HTML: files and http(s) pages as they are, XML and text inside a pre.</summary>
        Private Shared Function Fetch(Address As String) As String
            If Address.StartsWith("about:", StringComparison.OrdinalIgnoreCase) Then Return ""
            Dim Text As String, Kind As String = ""
            Try
                Dim U As Uri = Nothing
                If Uri.TryCreate(Address, UriKind.Absolute, U) AndAlso (U.Scheme = Uri.UriSchemeHttp OrElse U.Scheme = Uri.UriSchemeHttps) Then
                    Using W As New TimedWebClient
                        W.Encoding = Encoding.UTF8
                        Text = W.DownloadString(U)
                        Kind = If(W.ResponseHeaders?("Content-Type"), "")
                    End Using
                Else
                    Dim FilePath = If(U IsNot Nothing AndAlso U.IsFile, U.LocalPath, Address)
                    Text = File.ReadAllText(FilePath)
                End If
            Catch ex As Global.System.Exception
                ' An error reply holds its connection until it is closed.
                TryCast(ex, WebException)?.Response?.Close()
                Return "<html><head><title>Cannot display the page</title></head><body><h1>Cannot display the page</h1><p>" &
                    WebUtility.HtmlEncode(Address) & "</p><p>" & WebUtility.HtmlEncode(ex.Message) & "</p></body></html>"
            End Try
            Dim Lower = Address.ToLowerInvariant
            Dim Head = Text.TrimStart.ToLowerInvariant
            Dim IsHtml = Kind.Contains("html") OrElse Head.StartsWith("<!doctype html") OrElse Head.StartsWith("<html") OrElse
                Lower.EndsWith(".htm") OrElse Lower.EndsWith(".html")
            If Not IsHtml AndAlso (Kind.Contains("xml") OrElse Lower.EndsWith(".xml") OrElse Head.StartsWith("<?xml")) Then
                Try
                    Text = Xml.Linq.XDocument.Parse(Text).ToString
                Catch ex As Global.System.Exception
                End Try
                Return "<html><head><title>" & WebUtility.HtmlEncode(Path.GetFileName(Address)) & "</title></head><body><pre>" & WebUtility.HtmlEncode(Text) & "</pre></body></html>"
            End If
            If Not IsHtml AndAlso (Kind.StartsWith("text/plain") OrElse Lower.EndsWith(".txt")) Then
                Return "<html><body><pre>" & WebUtility.HtmlEncode(Text) & "</pre></body></html>"
            End If
            Return Text
        End Function

        ''' <summary>A WebClient that gives up after 15 seconds (pages are fetched on the window's thread).</summary>
        Private Class TimedWebClient
            Inherits WebClient

            Protected Overrides Function GetWebRequest(address As Uri) As WebRequest
                Dim R = MyBase.GetWebRequest(address)
                R.Timeout = 15000
                Return R
            End Function
        End Class

        Friend Sub Go(Address As String, Replace As Boolean)
            Address = If(Address, "").Trim
            If Address.Length = 0 Then Address = "about:blank"
            If Replace AndAlso HistoryIndex >= 0 Then
                History(HistoryIndex) = Address
            Else
                If HistoryIndex < History.Count - 1 Then History.RemoveRange(HistoryIndex + 1, History.Count - HistoryIndex - 1)
                History.Add(Address)
            End If
            LoadEntry(If(Replace AndAlso HistoryIndex >= 0, HistoryIndex, History.Count - 1))
        End Sub

        Public Sub Render(data As Byte())
            Dim Text As String
            Using R As New StreamReader(New MemoryStream(data), Encoding.UTF8, True)
                Text = R.ReadToEnd
            End Using
            Render(Text)
        End Sub

        Public Sub Render(html As String)
            If Doc Is Nothing Then Doc = New Document(Me, "about:blank", "")
            Doc.LoadHtml(html)
            RenderNow()
        End Sub

        Public Sub Render(html As String, uri As String, contentType As String)
            Doc = New Document(Me, If(uri, "about:blank"), "")
            If contentType IsNot Nothing AndAlso contentType.Contains("xml") AndAlso Not contentType.Contains("html") Then
                html = "<html><body><pre>" & WebUtility.HtmlEncode(html) & "</pre></body></html>"
            End If
            Render(html)
        End Sub

        Public Sub Activate()
            If View IsNot Nothing Then View.Visible = True
        End Sub

        Public Sub Deactivate()
        End Sub

        Public Sub ExecuteScript(script As String)
        End Sub

        Public Sub FocusIn(focus As FocusOption)
            If View IsNot Nothing AndAlso View.CanFocus Then View.Focus()
        End Sub

        Public Sub FocusOut()
        End Sub

        Public Sub Resize(width As Integer, height As Integer)
        End Sub

        Public Sub Shutdown()
            If View IsNot Nothing AndAlso Not View.IsDisposed Then View.Dispose()
            View = Nothing
            Loaded = False
        End Sub

        Public ReadOnly Property Document As IDocument
            Get
                Return Doc
            End Get
        End Property

        Friend ReadOnly Property CurrentDocument As Document
            Get
                Return Doc
            End Get
        End Property

        ''' <summary>The text the view shows (for checks by hand).</summary>
        Public ReadOnly Property ShownText As String
            Get
                Return If(View Is Nothing, TextRender.Render(Doc), View.Text)
            End Get
        End Property

        Public ReadOnly Property Initialized As Boolean
            Get
                Return Loaded
            End Get
        End Property

        Public ReadOnly Property Navigation As INavigation
            Get
                Return _Navigation
            End Get
        End Property

        Public Property Offline As Boolean
            Get
                Return _Offline
            End Get
            Set(value As Boolean)
                _Offline = value
            End Set
        End Property

        Public ReadOnly Property Window As IWindow
            Get
                Return _Window
            End Get
        End Property

        Public Event Alert As AlertEventHandler
        Public Event ContextMenuShown As ContextMenuEventHandler
        Public Event Focus As EventHandler
        Public Event KeyDown As NodeEventHandler
        Public Event KeyPress As NodeEventHandler
        Public Event KeyUp As NodeEventHandler
        Public Event LoadCommited As LoadCommitedEventHandler
        Public Event LoadFinished As LoadFinishedEventHandler
        Public Event LoadStarted As LoadStartedEventHandler
        Public Event MouseClick As NodeEventHandler
        Public Event MouseDoubleClick As NodeEventHandler
        Public Event MouseDown As NodeEventHandler
        Public Event MouseEnter As NodeEventHandler
        Public Event MouseLeave As NodeEventHandler
        Public Event MouseMove As NodeEventHandler
        Public Event MouseUp As NodeEventHandler
        Public Event NavigationRequested As NavigationRequestedEventHandler
        Public Event ProgressChanged As ProgressChangedEventHandler
        Public Event SecurityChanged As SecurityChangedEventHandler
        Public Event StatusChanged As StatusChangedEventHandler
    End Class

    ''' <summary>Navigation and history (INavigation for the WinForms wrapper, IHistory for window.history).</summary>
    Public Class Navigation
        Implements INavigation, IHistory

        Private ReadOnly Browser As Engine

        Friend Sub New(Browser As Engine)
            Me.Browser = Browser
        End Sub

        Public Function Back() As Boolean Implements INavigation.Back
            If Not CanGoBack Then Return False
            Browser.LoadEntry(Browser.HistoryIndex - 1)
            Return True
        End Function

        Public Function Forward() As Boolean Implements INavigation.Forward
            If Not CanGoForward Then Return False
            Browser.LoadEntry(Browser.HistoryIndex + 1)
            Return True
        End Function

        Public Sub Go(index As Integer) Implements INavigation.Go, IHistory.GoToIndex
            Browser.LoadEntry(index)
        End Sub

        Public Sub Go(index As Integer, relative As Boolean) Implements INavigation.Go
            Browser.LoadEntry(If(relative, Browser.HistoryIndex + index, index))
        End Sub

        Public Sub Go(url As String) Implements INavigation.Go, IHistory.GoToUrl
            Browser.Go(url, False)
        End Sub

        Public Sub Go(url As String, flags As LoadFlags) Implements INavigation.Go
            Browser.Go(url, (flags And LoadFlags.ReplaceHistory) <> 0)
        End Sub

        Public Sub Home() Implements INavigation.Home
            Browser.Go("about:blank", False)
        End Sub

        Public Sub Reload() Implements INavigation.Reload
            Browser.LoadEntry(Browser.HistoryIndex)
        End Sub

        Public Sub Reload(opt As ReloadOption) Implements INavigation.Reload
            Reload()
        End Sub

        Public Sub [Stop]() Implements INavigation.Stop
        End Sub

        Public Sub HistoryBack(count As Integer) Implements IHistory.Back
            Browser.LoadEntry(Math.Max(0, Browser.HistoryIndex - count))
        End Sub

        Public Sub HistoryForward(count As Integer) Implements IHistory.Forward
            Browser.LoadEntry(Math.Min(Browser.History.Count - 1, Browser.HistoryIndex + count))
        End Sub

        Public ReadOnly Property CanGoBack As Boolean Implements INavigation.CanGoBack
            Get
                Return Browser.HistoryIndex > 0
            End Get
        End Property

        Public ReadOnly Property CanGoForward As Boolean Implements INavigation.CanGoForward
            Get
                Return Browser.HistoryIndex < Browser.History.Count - 1
            End Get
        End Property

        Public ReadOnly Property HistoryCount As Integer Implements INavigation.HistoryCount, IHistory.Count
            Get
                Return Browser.History.Count
            End Get
        End Property
    End Class

    ''' <summary>The one window (no frames): its document, history, name and Open.</summary>
    Public Class Window
        Implements IWindow

        Private ReadOnly Browser As Engine
        Private _Name As String = ""

        Friend Sub New(Browser As Engine)
            Me.Browser = Browser
        End Sub

        Public Sub AttachEventHandler(eventName As String, handler As EventHandler) Implements IWindow.AttachEventHandler
        End Sub

        Public Sub DetachEventHandler(eventName As String, handler As EventHandler) Implements IWindow.DetachEventHandler
        End Sub

        Public Overrides Function Equals(obj As Object) As Boolean Implements IWindow.Equals
            Return obj Is Me
        End Function

        Public Overrides Function GetHashCode() As Integer Implements IWindow.GetHashCode
            Return Runtime.CompilerServices.RuntimeHelpers.GetHashCode(Me)
        End Function

        Public Sub Focus() Implements IWindow.Focus
        End Sub

        Public Sub Open(url As String) Implements IWindow.Open
            Browser.Go(url, False)
        End Sub

        Public Sub ScrollTo(x As Integer, y As Integer) Implements IWindow.ScrollTo
        End Sub

        Public ReadOnly Property Document As IDocument Implements IWindow.Document
            Get
                Return Browser.CurrentDocument
            End Get
        End Property

        Public ReadOnly Property Frames As IWindowCollection Implements IWindow.Frames
            Get
                Return New WindowCollection
            End Get
        End Property

        Public ReadOnly Property History As IHistory Implements IWindow.History
            Get
                Return DirectCast(Browser.Navigation, IHistory)
            End Get
        End Property

        Public Property Name As String Implements IWindow.Name
            Get
                Return _Name
            End Get
            Set(value As String)
                _Name = If(value, "")
            End Set
        End Property

        Public ReadOnly Property Parent As IWindow Implements IWindow.Parent
            Get
                Return Me
            End Get
        End Property

        Public ReadOnly Property StatusText As String Implements IWindow.StatusText
            Get
                Return ""
            End Get
        End Property

        Public ReadOnly Property Top As IWindow Implements IWindow.Top
            Get
                Return Me
            End Get
        End Property

        Public Event [Error] As EventHandler Implements IWindow.Error
        Public Event Load As EventHandler Implements IWindow.Load
        Public Event OnBlur As EventHandler Implements IWindow.OnBlur
        Public Event OnFocus As EventHandler Implements IWindow.OnFocus
        Public Event Scroll As EventHandler Implements IWindow.Scroll
        Public Event Unload As EventHandler Implements IWindow.Unload
    End Class

End Namespace
