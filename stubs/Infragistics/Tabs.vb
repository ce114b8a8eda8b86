' Stand-in for the Infragistics controls (a plain replacement on Windows Forms).
' UltraWinTabControl: keyed tabs over pages with a drawn tab strip; shared controls; wizard style.

Imports Infragistics.Win

Namespace Infragistics.Win.UltraWinTabs

    Public Enum TabCloseButtonLocation
        Tab = 1
    End Enum

    Public Enum TabCloseButtonVisibility
        [Default] = 0
        Never = 2
        WhenSelected = 3
        WhenSelectedOrHotTracked = 4
        WhenHotTracked = 5
    End Enum

    Public Enum TabOrientation
        [Default] = 0
        TopLeft = 1
    End Enum

    Public Enum TabStyle
        [Default] = 0
        Office2010 = 8
    End Enum

End Namespace

Namespace Infragistics.Win.UltraWinTabControl

    Public Enum UltraTabControlStyle
        [Default] = 0
        VisualStudio2005 = 6
        Wizard = 7
    End Enum

    Public Class UltraTabPageControl
        Inherits Panel
        Friend Tab As UltraTab
        Public Sub New()
            MyBase.New()
        End Sub
    End Class

    Public Class UltraTabSharedControlsPage
        Inherits Panel
        Public Sub New()
            MyBase.New()
        End Sub
    End Class

    Public Class UltraTab
        Private _control As UltraTabControl
        Private _page As UltraTabPageControl
        Private _visible As Boolean = True
        Private _text As String
        Public Sub New()
        End Sub
        Public Sub New(key As String)
            Me.Key = key
        End Sub
        Friend Property TabControl As UltraTabControl
            Get
                Return _control
            End Get
            Set(value As UltraTabControl)
                _control = value
            End Set
        End Property
        Public Property Key As String
        Public Property Tag As Object
        Public Property Text As String
            Get
                Return _text
            End Get
            Set(value As String)
                _text = value
                If _control IsNot Nothing Then _control.InvalidateStrip()
            End Set
        End Property
        Public Property TabPage As UltraTabPageControl
            Get
                Return _page
            End Get
            Set(value As UltraTabPageControl)
                _page = value
                If value IsNot Nothing Then value.Tab = Me
            End Set
        End Property
        Public Property Visible As Boolean
            Get
                Return _visible
            End Get
            Set(value As Boolean)
                If _visible = value Then Return
                _visible = value
                If _control IsNot Nothing Then _control.OnTabVisibilityChanged(Me)
            End Set
        End Property
        Public Property AllowClosing As DefaultableBoolean
        Public Property CloseButtonVisibility As Infragistics.Win.UltraWinTabs.TabCloseButtonVisibility
        ''' <summary>
        ''' Appearance and ToolTipText are only stored. The strip paints every tab in system colours
        ''' and shows no tooltip, whereas the real tab uses its appearance and shows its tooltip on
        ''' hover.
        ''' </summary>
        Public Property Appearance As Infragistics.Win.Appearance
        Public Property ToolTipText As String
        Public Property Selected As Boolean
            Get
                Return _control IsNot Nothing AndAlso _control.SelectedTab Is Me
            End Get
            Set(value As Boolean)
                If value AndAlso _control IsNot Nothing Then _control.SelectedTab = Me
            End Set
        End Property
        Public ReadOnly Property Index As Integer
            Get
                If _control Is Nothing Then Return -1
                Return _control.Tabs.IndexOf(Me)
            End Get
        End Property
        ''' <summary>Raises TabClosing (cancelable), hides the tab, then raises TabClosed.</summary>
        Public Sub Close()
            If _control IsNot Nothing Then _control.CloseTab(Me)
        End Sub
        Public Overrides Function ToString() As String
            Return If(_text, Key)
        End Function
    End Class

    Public Class UltraTabsCollection
        Implements IEnumerable(Of UltraTab)
        Private ReadOnly _control As UltraTabControl
        Private ReadOnly _list As New List(Of UltraTab)
        Friend Sub New(control As UltraTabControl)
            _control = control
        End Sub
        Public Function Add(key As String) As UltraTab
            Return Add(key, key)
        End Function
        Public Function Add(key As String, text As String) As UltraTab
            Dim t As New UltraTab(key)
            t.Text = text
            Dim page As New UltraTabPageControl()
            t.TabPage = page
            AddCore(t)
            _control.Controls.Add(page)
            _control.TabsChanged()
            Return t
        End Function
        Public Sub AddRange(tabs As UltraTab())
            For Each t As UltraTab In tabs
                If t IsNot Nothing Then AddCore(t)
            Next
            _control.TabsChanged()
        End Sub
        Private Sub AddCore(t As UltraTab)
            t.TabControl = _control
            _list.Add(t)
        End Sub
        Public Sub Remove(tab As UltraTab)
            If tab Is Nothing OrElse Not _list.Contains(tab) Then Return
            _list.Remove(tab)
            _control.OnTabRemoved(tab)
            tab.TabControl = Nothing
        End Sub
        Public Sub RemoveAt(index As Integer)
            Remove(_list(index))
        End Sub
        Public Sub Clear()
            For Each t As UltraTab In New List(Of UltraTab)(_list)
                Remove(t)
            Next
        End Sub
        Public Function IndexOf(key As String) As Integer
            For i As Integer = 0 To _list.Count - 1
                If String.Equals(_list(i).Key, key, StringComparison.OrdinalIgnoreCase) Then Return i
            Next
            Return -1
        End Function
        Public Function IndexOf(tab As UltraTab) As Integer
            Return _list.IndexOf(tab)
        End Function
        Public Function Exists(key As String) As Boolean
            Return IndexOf(key) >= 0
        End Function
        Public ReadOnly Property Count As Integer
            Get
                Return _list.Count
            End Get
        End Property
        Default Public ReadOnly Property Item(key As String) As UltraTab
            Get
                Dim i As Integer = IndexOf(key)
                If i < 0 Then Throw New KeyNotFoundException("Key not found: " & key)
                Return _list(i)
            End Get
        End Property
        Default Public ReadOnly Property Item(index As Integer) As UltraTab
            Get
                Return _list(index)
            End Get
        End Property
        ''' <summary>Enumerates a snapshot, so tabs may be closed and removed while looping.</summary>
        Public Function GetEnumerator() As IEnumerator(Of UltraTab) Implements IEnumerable(Of UltraTab).GetEnumerator
            Return New List(Of UltraTab)(_list).GetEnumerator()
        End Function
        Private Function GetEnumerator1() As IEnumerator Implements IEnumerable.GetEnumerator
            Return GetEnumerator()
        End Function
    End Class

    Public Class ActiveTabChangedEventArgs
        Inherits EventArgs
        Public Sub New(tab As UltraTab)
            Me.Tab = tab
        End Sub
        Public ReadOnly Property Tab As UltraTab
    End Class

    Public Class SelectedTabChangedEventArgs
        Inherits EventArgs
        Public Sub New(previous As UltraTab, tab As UltraTab)
            Me.PreviousSelectedTab = previous
            Me.Tab = tab
        End Sub
        Public ReadOnly Property Tab As UltraTab
        Public ReadOnly Property PreviousSelectedTab As UltraTab
    End Class

    Public Class SelectedTabChangingEventArgs
        Inherits CancelEventArgs
        Public Sub New(tab As UltraTab)
            Me.Tab = tab
        End Sub
        Public ReadOnly Property Tab As UltraTab
    End Class

    Public Class TabClosingEventArgs
        Inherits CancelEventArgs
        Public Sub New(tab As UltraTab)
            Me.Tab = tab
        End Sub
        Public ReadOnly Property Tab As UltraTab
    End Class

    Public Class TabClosedEventArgs
        Inherits EventArgs
        Public Sub New(tab As UltraTab)
            Me.Tab = tab
        End Sub
        Public ReadOnly Property Tab As UltraTab
    End Class

    ''' <summary>
    ''' Tab control. Selecting a tab (click or SelectedTab) raises SelectedTabChanging (cancelable, SelectedTab
    ''' still the old tab), then ActiveTabChanged and SelectedTabChanged. Shared controls move into the
    ''' selected page. Style = Wizard hides the strip.
    ''' </summary>
    Public Class UltraTabControl
        Inherits Control
        Implements ISupportInitialize

        Private ReadOnly _strip As TabStrip
        Private ReadOnly _sharedHolder As Control
        Private ReadOnly _shared As New List(Of Control)
        Private _sharedPage As UltraTabSharedControlsPage
        Private _selected As UltraTab
        Private _style As UltraTabControlStyle
        Private _initializing As Boolean

        Public Event SelectedTabChanging(sender As Object, e As SelectedTabChangingEventArgs)
        Public Event SelectedTabChanged(sender As Object, e As SelectedTabChangedEventArgs)
        Public Event ActiveTabChanged(sender As Object, e As ActiveTabChangedEventArgs)
        Public Event TabClosing(sender As Object, e As TabClosingEventArgs)
        Public Event TabClosed(sender As Object, e As TabClosedEventArgs)

        Public Sub New()
            _tabs = New UltraTabsCollection(Me)
            _strip = New TabStrip(Me)
            _sharedHolder = New Control()
            AddHandler _sharedHolder.ControlAdded, Sub(s, e) RememberShared(e.Control)
            Me.Controls.Add(_strip)
            Me.SetStyle(ControlStyles.ResizeRedraw, True)
        End Sub

        Public ReadOnly Property Tabs As UltraTabsCollection

        Public ReadOnly Property SharedControls As Control.ControlCollection
            Get
                Return _sharedHolder.Controls
            End Get
        End Property

        Public Property SharedControlsPage As UltraTabSharedControlsPage
            Get
                Return _sharedPage
            End Get
            Set(value As UltraTabSharedControlsPage)
                _sharedPage = value
                If value IsNot Nothing Then
                    value.Visible = False
                    For Each c As Control In value.Controls
                        RememberShared(c)
                    Next
                    AddHandler value.ControlAdded, Sub(s, e) RememberShared(e.Control)
                End If
            End Set
        End Property

        Private Sub RememberShared(c As Control)
            If c IsNot Nothing AndAlso Not _shared.Contains(c) Then _shared.Add(c)
        End Sub

        Public Property Style As UltraTabControlStyle
            Get
                Return _style
            End Get
            Set(value As UltraTabControlStyle)
                _style = value
                PerformLayout()
            End Set
        End Property
        ''' <summary>
        ''' Appearance, ClientAreaAppearance, CloseButtonLocation and TabOrientation are stored but
        ''' never read. The strip is always drawn along the top in system colours, with the close
        ''' cross inside the tab, whereas the real tab control draws with these appearances and this
        ''' orientation.
        ''' </summary>
        Public Property Appearance As Infragistics.Win.Appearance
        Public Property ClientAreaAppearance As Infragistics.Win.Appearance
        Public Property CloseButtonLocation As Infragistics.Win.UltraWinTabs.TabCloseButtonLocation
        Public Property TabOrientation As Infragistics.Win.UltraWinTabs.TabOrientation


        Public Property SelectedTab As UltraTab
            Get
                Return _selected
            End Get
            Set(value As UltraTab)
                If value Is _selected Then Return
                If _initializing Then
                    _selected = value
                    ShowSelectedPage()
                    Return
                End If
                If value IsNot Nothing Then
                    Dim e As New SelectedTabChangingEventArgs(value)
                    RaiseEvent SelectedTabChanging(Me, e)
                    If e.Cancel Then Return
                End If
                Dim previous As UltraTab = _selected
                _selected = value
                ShowSelectedPage()
                RaiseEvent ActiveTabChanged(Me, New ActiveTabChangedEventArgs(value))
                RaiseEvent SelectedTabChanged(Me, New SelectedTabChangedEventArgs(previous, value))
            End Set
        End Property

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
            _initializing = True
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
            _initializing = False
            If _selected Is Nothing OrElse Not _selected.Visible Then _selected = FirstVisibleTab(Nothing)
            ShowSelectedPage()
        End Sub

        Private Function FirstVisibleTab(exclude As UltraTab) As UltraTab
            For Each t As UltraTab In _tabs
                If t.Visible AndAlso t IsNot exclude Then Return t
            Next
            Return Nothing
        End Function

        ''' <summary>The visible tab after t, else the one before it.</summary>
        Private Function NearestVisibleTab(t As UltraTab) As UltraTab
            Dim list As New List(Of UltraTab)(_tabs)
            Dim i As Integer = list.IndexOf(t)
            If i < 0 Then Return FirstVisibleTab(t)
            For j As Integer = i + 1 To list.Count - 1
                If list(j).Visible Then Return list(j)
            Next
            For j As Integer = i - 1 To 0 Step -1
                If list(j).Visible Then Return list(j)
            Next
            Return Nothing
        End Function

        Friend Sub TabsChanged()
            If Not _initializing AndAlso _selected Is Nothing Then
                ' The first tab is selected without events, as during initialization.
                _selected = FirstVisibleTab(Nothing)
            End If
            ShowSelectedPage()
        End Sub

        Friend Sub OnTabVisibilityChanged(t As UltraTab)
            If Not t.Visible AndAlso t Is _selected AndAlso Not _initializing Then
                SelectedTab = NearestVisibleTab(t)
            ElseIf t.Visible AndAlso _selected Is Nothing AndAlso Not _initializing Then
                SelectedTab = t
            End If
            ShowSelectedPage()
        End Sub

        Friend Sub OnTabRemoved(t As UltraTab)
            If t.TabPage IsNot Nothing AndAlso Me.Controls.Contains(t.TabPage) Then
                For Each c As Control In _shared
                    If c.Parent Is t.TabPage Then HideShared(c)
                Next
                Me.Controls.Remove(t.TabPage)
            End If
            If t Is _selected Then
                Dim nextTab As UltraTab = NearestVisibleTab(t)
                Dim previous As UltraTab = _selected
                _selected = nextTab
                ShowSelectedPage()
                RaiseEvent ActiveTabChanged(Me, New ActiveTabChangedEventArgs(nextTab))
                RaiseEvent SelectedTabChanged(Me, New SelectedTabChangedEventArgs(previous, nextTab))
            Else
                ShowSelectedPage()
            End If
        End Sub

        Private Sub HideShared(c As Control)
            If _sharedPage IsNot Nothing Then _sharedPage.Controls.Add(c) Else _sharedHolder.Controls.Add(c)
        End Sub

        Friend Sub CloseTab(t As UltraTab)
            Dim e As New TabClosingEventArgs(t)
            RaiseEvent TabClosing(Me, e)
            If e.Cancel Then Return
            t.Visible = False
            RaiseEvent TabClosed(Me, New TabClosedEventArgs(t))
        End Sub

        Friend Sub InvalidateStrip()
            _strip.Invalidate()
        End Sub

        Private Sub ShowSelectedPage()
            Me.SuspendLayout()
            Dim page As UltraTabPageControl = If(_selected IsNot Nothing, _selected.TabPage, Nothing)
            If page IsNot Nothing AndAlso page.Parent IsNot Me Then Me.Controls.Add(page)
            For Each c As Control In Me.Controls
                If TypeOf c Is UltraTabPageControl Then
                    c.Visible = c Is page
                ElseIf TypeOf c Is UltraTabSharedControlsPage Then
                    c.Visible = False
                End If
            Next
            LayoutPages()
            If page IsNot Nothing Then
                For Each c As Control In _shared
                    If c.Parent IsNot page AndAlso Not c.IsDisposed Then
                        ' A control anchored to the bottom or right keeps its distance from that
                        ' edge of the page it comes from (the shared page has the designer's size).
                        Dim from As Control = c.Parent
                        Dim toBottom As Integer = If(from Is Nothing, 0, from.ClientSize.Height - c.Bottom)
                        Dim toRight As Integer = If(from Is Nothing, 0, from.ClientSize.Width - c.Right)
                        page.Controls.Add(c)
                        If from IsNot Nothing AndAlso (c.Anchor And AnchorStyles.Bottom) <> 0 Then c.Top = page.ClientSize.Height - toBottom - c.Height
                        If from IsNot Nothing AndAlso (c.Anchor And AnchorStyles.Right) <> 0 Then c.Left = page.ClientSize.Width - toRight - c.Width
                        c.BringToFront()
                    End If
                Next
                page.BringToFront()
            End If
            Me.ResumeLayout(True)
            _strip.Invalidate()
        End Sub

        Protected Overrides Sub OnControlAdded(e As ControlEventArgs)
            MyBase.OnControlAdded(e)
            If TypeOf e.Control Is UltraTabPageControl Then
                e.Control.Dock = DockStyle.None
                e.Control.Visible = _selected IsNot Nothing AndAlso _selected.TabPage Is e.Control
                PerformLayout()
            ElseIf TypeOf e.Control Is UltraTabSharedControlsPage Then
                e.Control.Visible = False
            End If
        End Sub

        Protected Overrides Sub OnCreateControl()
            MyBase.OnCreateControl()
            ' Pages added while layout was suspended get their bounds once the control is created.
            PerformLayout()
        End Sub

        Protected Overrides Sub OnLayout(e As LayoutEventArgs)
            LayoutPages()
        End Sub

        Protected Overrides Sub OnSizeChanged(e As EventArgs)
            MyBase.OnSizeChanged(e)
            LayoutPages()
        End Sub

        ''' <summary>Strip at the top (none for Wizard), every page filling the rest.</summary>
        Private Sub LayoutPages()
            Dim stripHeight As Integer = If(_style = UltraTabControlStyle.Wizard, 0, 24)
            _strip.Visible = stripHeight > 0
            _strip.SetBounds(0, 0, Me.ClientSize.Width, stripHeight)
            Dim rc As New Rectangle(0, stripHeight, Me.ClientSize.Width, Math.Max(0, Me.ClientSize.Height - stripHeight))
            If stripHeight > 0 Then rc.Inflate(-1, -1)
            For Each c As Control In Me.Controls
                If TypeOf c Is UltraTabPageControl Then c.Bounds = rc
            Next
        End Sub

        Protected Overrides Sub OnPaint(e As PaintEventArgs)
            MyBase.OnPaint(e)
            If _style <> UltraTabControlStyle.Wizard Then
                Dim rc As New Rectangle(0, 23, Me.ClientSize.Width - 1, Me.ClientSize.Height - 24)
                e.Graphics.DrawRectangle(SystemPens.ControlDark, rc)
            End If
        End Sub

        ' ------------------------------------------------------------ strip

        Friend Function VisibleTabs() As List(Of UltraTab)
            Dim l As New List(Of UltraTab)
            For Each t As UltraTab In _tabs
                If t.Visible Then l.Add(t)
            Next
            Return l
        End Function

        Friend Function ShowsClose(t As UltraTab, hot As Boolean) As Boolean
            If t.AllowClosing <> DefaultableBoolean.True Then Return False
            Select Case t.CloseButtonVisibility
                Case Infragistics.Win.UltraWinTabs.TabCloseButtonVisibility.Never : Return False
                Case Infragistics.Win.UltraWinTabs.TabCloseButtonVisibility.WhenSelected : Return t Is _selected
                Case Infragistics.Win.UltraWinTabs.TabCloseButtonVisibility.WhenSelectedOrHotTracked : Return t Is _selected OrElse hot
                Case Infragistics.Win.UltraWinTabs.TabCloseButtonVisibility.WhenHotTracked : Return hot
            End Select
            Return True
        End Function

        Friend Class TabStrip
            Inherits Control
            Private ReadOnly _owner As UltraTabControl
            Private _hot As UltraTab
            Private _rects As New List(Of KeyValuePair(Of UltraTab, Rectangle))

            Public Sub New(owner As UltraTabControl)
                _owner = owner
                Me.SetStyle(ControlStyles.AllPaintingInWmPaint Or ControlStyles.OptimizedDoubleBuffer Or ControlStyles.UserPaint Or ControlStyles.ResizeRedraw, True)
            End Sub

            Private Sub Measure(g As Graphics)
                _rects.Clear()
                Dim x As Integer = 2
                For Each t As UltraTab In _owner.VisibleTabs()
                    Dim w As Integer = CInt(g.MeasureString(If(t.Text, t.Key), Me.Font).Width) + 16
                    If t.AllowClosing = DefaultableBoolean.True AndAlso t.CloseButtonVisibility <> Infragistics.Win.UltraWinTabs.TabCloseButtonVisibility.Never Then w += 16
                    _rects.Add(New KeyValuePair(Of UltraTab, Rectangle)(t, New Rectangle(x, 2, w, Me.Height - 2)))
                    x += w + 1
                Next
            End Sub

            Private Function CloseRect(rc As Rectangle) As Rectangle
                Return New Rectangle(rc.Right - 16, rc.Top + (rc.Height - 12) \ 2, 12, 12)
            End Function

            Protected Overrides Sub OnPaint(e As PaintEventArgs)
                Dim g As Graphics = e.Graphics
                g.Clear(SystemColors.Control)
                Measure(g)
                For Each kv As KeyValuePair(Of UltraTab, Rectangle) In _rects
                    Dim t As UltraTab = kv.Key
                    Dim rc As Rectangle = kv.Value
                    Dim sel As Boolean = t Is _owner.SelectedTab
                    Using b As New SolidBrush(If(sel, SystemColors.Window, If(t Is _hot, SystemColors.ControlLight, SystemColors.Control)))
                        g.FillRectangle(b, rc)
                    End Using
                    g.DrawRectangle(SystemPens.ControlDark, rc.X, rc.Y, rc.Width, rc.Height)
                    Dim textRc As New Rectangle(rc.X + 6, rc.Y, rc.Width - 12, rc.Height)
                    If _owner.ShowsClose(t, t Is _hot) Then textRc.Width -= 14
                    TextRenderer.DrawText(g, If(t.Text, t.Key), Me.Font, textRc, SystemColors.ControlText, TextFormatFlags.VerticalCenter Or TextFormatFlags.Left Or TextFormatFlags.NoPrefix)
                    If _owner.ShowsClose(t, t Is _hot) Then
                        Dim cr As Rectangle = CloseRect(rc)
                        g.DrawLine(SystemPens.ControlText, cr.Left + 2, cr.Top + 2, cr.Right - 2, cr.Bottom - 2)
                        g.DrawLine(SystemPens.ControlText, cr.Right - 2, cr.Top + 2, cr.Left + 2, cr.Bottom - 2)
                    End If
                Next
            End Sub

            Private Function HitTest(p As Point) As KeyValuePair(Of UltraTab, Rectangle)
                For Each kv As KeyValuePair(Of UltraTab, Rectangle) In _rects
                    If kv.Value.Contains(p) Then Return kv
                Next
                Return Nothing
            End Function

            Protected Overrides Sub OnMouseMove(e As MouseEventArgs)
                MyBase.OnMouseMove(e)
                Dim h As UltraTab = HitTest(e.Location).Key
                If h IsNot _hot Then
                    _hot = h
                    Invalidate()
                End If
            End Sub

            Protected Overrides Sub OnMouseLeave(e As EventArgs)
                MyBase.OnMouseLeave(e)
                _hot = Nothing
                Invalidate()
            End Sub

            Protected Overrides Sub OnMouseDown(e As MouseEventArgs)
                MyBase.OnMouseDown(e)
                If e.Button <> MouseButtons.Left Then Return
                Dim kv As KeyValuePair(Of UltraTab, Rectangle) = HitTest(e.Location)
                If kv.Key Is Nothing Then Return
                If _owner.ShowsClose(kv.Key, True) AndAlso CloseRect(kv.Value).Contains(e.Location) Then
                    kv.Key.Close()
                Else
                    _owner.SelectedTab = kv.Key
                End If
                Invalidate()
            End Sub
        End Class
    End Class

End Namespace
