' Stand-in for the Infragistics controls (a plain replacement on Windows Forms).
' Status bar, calendar combo, tabbed MDI manager, dock manager bags and the popup control container.

Imports Infragistics.Win

Namespace Infragistics.Win.UltraWinStatusBar

    Public Enum PanelSizingMode
        [Default] = 0
        Spring = 3
    End Enum

    Public Enum PanelStyle
        [Default] = 0
        Control = 8
        ControlContainer = 13
    End Enum

    Public Enum ViewStyle
        [Default] = 0
        VisualStudio2005 = 3
    End Enum

    Public Class UltraStatusPanel
        Friend Bar As UltraStatusBar
        Private _text As String = ""
        Private _visible As Boolean = True
        Private _control As Control
        Private _width As Integer = 100
        Friend Label As Label
        Public Sub New()
        End Sub
        Private Sub Changed()
            If Bar IsNot Nothing Then Bar.PanelChanged(Me)
        End Sub
        Public Property Key As String
        Public Property Text As String
            Get
                Return _text
            End Get
            Set(value As String)
                _text = If(value, "")
                Changed()
            End Set
        End Property
        Public Property Visible As Boolean
            Get
                Return _visible
            End Get
            Set(value As Boolean)
                _visible = value
                Changed()
            End Set
        End Property
        Public Property Control As Control
            Get
                Return _control
            End Get
            Set(value As Control)
                _control = value
                Changed()
            End Set
        End Property
        Public Property Width As Integer
            Get
                Return _width
            End Get
            Set(value As Integer)
                _width = value
                Changed()
            End Set
        End Property
        Public Property SizingMode As PanelSizingMode
        Public Property Style As PanelStyle
        ''' <summary>
        ''' Padding, Appearance and ToolTipText are only stored here and never reach the panel's
        ''' label or control. The real status panel draws with its appearance and shows its tooltip
        ''' text on hover.
        ''' </summary>
        Public Property Padding As Size
        Public Property Appearance As Infragistics.Win.Appearance
        Public Property ToolTipText As String
    End Class

    Public Class StatusPanelsCollection
        Implements IEnumerable(Of UltraStatusPanel)
        Private ReadOnly _bar As UltraStatusBar
        Private ReadOnly _list As New List(Of UltraStatusPanel)
        Friend Sub New(bar As UltraStatusBar)
            _bar = bar
        End Sub
        Public Function Add(key As String) As UltraStatusPanel
            Dim p As New UltraStatusPanel() With {.Key = key}
            AddRange(New UltraStatusPanel() {p})
            Return p
        End Function
        Public Sub AddRange(panels As UltraStatusPanel())
            For Each p As UltraStatusPanel In panels
                If p Is Nothing Then Continue For
                p.Bar = _bar
                _list.Add(p)
            Next
            _bar.PanelChanged(Nothing)
        End Sub
        Public ReadOnly Property Count As Integer
            Get
                Return _list.Count
            End Get
        End Property
        Default Public ReadOnly Property Item(key As String) As UltraStatusPanel
            Get
                For Each p As UltraStatusPanel In _list
                    If String.Equals(p.Key, key, StringComparison.OrdinalIgnoreCase) Then Return p
                Next
                Throw New KeyNotFoundException("Key not found: " & key)
            End Get
        End Property
        Default Public ReadOnly Property Item(index As Integer) As UltraStatusPanel
            Get
                Return _list(index)
            End Get
        End Property
        Public Function GetEnumerator() As IEnumerator(Of UltraStatusPanel) Implements IEnumerable(Of UltraStatusPanel).GetEnumerator
            Return _list.GetEnumerator()
        End Function
        Private Function GetEnumerator1() As IEnumerator Implements IEnumerable.GetEnumerator
            Return _list.GetEnumerator()
        End Function
    End Class

    ''' <summary>Status bar docked at the bottom; panels laid out left to right, Spring panels share the rest.</summary>
    Public Class UltraStatusBar
        Inherits Control

        Public Sub New()
            _panels = New StatusPanelsCollection(Me)
            Me.Dock = DockStyle.Bottom
            Me.Height = 23
            Me.BackColor = SystemColors.Control
        End Sub

        Public ReadOnly Property Panels As StatusPanelsCollection
        ''' <summary>
        ''' Appearance and ViewStyle are stored but never read, so the bar always keeps the system
        ''' control colour and plain labels. The real status bar draws its panels with these
        ''' settings.
        ''' </summary>
        Public Property Appearance As Infragistics.Win.Appearance
        Public Property ViewStyle As ViewStyle

        Friend Sub PanelChanged(p As UltraStatusPanel)
            If p IsNot Nothing AndAlso p.Label IsNot Nothing Then p.Label.Text = p.Text
            PerformLayout()
        End Sub

        Protected Overrides Sub OnLayout(e As LayoutEventArgs)
            MyBase.OnLayout(e)
            Dim visible As New List(Of UltraStatusPanel)
            Dim fixedWidth As Integer = 0
            Dim springs As Integer = 0
            For Each p As UltraStatusPanel In _panels
                Dim isControl As Boolean = p.Style = PanelStyle.Control OrElse p.Style = PanelStyle.ControlContainer
                If isControl Then
                    If p.Label IsNot Nothing Then p.Label.Visible = False
                    If p.Control IsNot Nothing AndAlso p.Control.Parent IsNot Me Then Me.Controls.Add(p.Control)
                    If p.Control IsNot Nothing Then p.Control.Visible = p.Visible
                Else
                    If p.Label Is Nothing Then
                        p.Label = New Label() With {.AutoSize = False, .TextAlign = ContentAlignment.MiddleLeft, .BorderStyle = BorderStyle.None, .AutoEllipsis = True}
                        Me.Controls.Add(p.Label)
                    End If
                    p.Label.Text = p.Text
                    p.Label.Visible = p.Visible
                End If
                If Not p.Visible Then Continue For
                visible.Add(p)
                If p.SizingMode = PanelSizingMode.Spring Then springs += 1 Else fixedWidth += p.Width
            Next
            Dim rest As Integer = Math.Max(0, Me.ClientSize.Width - fixedWidth - 2 * visible.Count)
            Dim x As Integer = 1
            For Each p As UltraStatusPanel In visible
                Dim w As Integer = If(p.SizingMode = PanelSizingMode.Spring, rest \ Math.Max(1, springs), p.Width)
                Dim rc As New Rectangle(x, 2, w, Math.Max(0, Me.ClientSize.Height - 4))
                Dim c As Control = If(p.Label IsNot Nothing AndAlso p.Label.Visible, CType(p.Label, Control), p.Control)
                If c IsNot Nothing Then c.Bounds = rc
                x += w + 2
            Next
        End Sub
    End Class

End Namespace

Namespace Infragistics.Win.UltraWinSchedule.CalendarCombo
    Public Class DateButton
        Public Sub New()
        End Sub
        Public Property Caption As String
    End Class
End Namespace

Namespace Infragistics.Win.UltraWinSchedule

    Public Class DateButtonsCollection
        Inherits Collections.ObjectModel.Collection(Of Infragistics.Win.UltraWinSchedule.CalendarCombo.DateButton)
    End Class

    ''' <summary>
    ''' Date box over a DateTimePicker. Value is Nothing (unchecked) or a Date; "" and DBNull mean Nothing.
    ''' ValueChanged fires on every change (also for data binding); AfterCloseUp after the calendar closes.
    ''' </summary>
    Public Class UltraCalendarCombo
        Inherits Control
        Implements ISupportInitialize

        Private ReadOnly _picker As DateTimePicker
        Private ReadOnly _buttons As New DateButtonsCollection()
        Private _value As Object
        Private _updating As Integer

        Public Event ValueChanged As EventHandler
        Public Event AfterCloseUp As EventHandler

        Public Sub New()
            _picker = New DateTimePicker()
            _picker.Format = DateTimePickerFormat.Short
            _picker.ShowCheckBox = True
            _picker.Checked = False
            _picker.Dock = DockStyle.Fill
            Me.Controls.Add(_picker)
            Me.Size = New Size(120, 21)
            AddHandler _picker.ValueChanged, AddressOf Picker_ValueChanged
            AddHandler _picker.CloseUp, Sub(s, e) RaiseEvent AfterCloseUp(Me, EventArgs.Empty)
        End Sub

        Private Sub Picker_ValueChanged(sender As Object, e As EventArgs)
            If _updating > 0 Then Return
            Dim nv As Object = If(_picker.Checked, CObj(_picker.Value.Date), Nothing)
            If Object.Equals(nv, _value) Then Return
            _value = nv
            OnValueChanged(EventArgs.Empty)
        End Sub

        Protected Overridable Sub OnValueChanged(e As EventArgs)
            RaiseEvent ValueChanged(Me, e)
        End Sub

        <Bindable(True)>
        Public Property Value As Object
            Get
                Return _value
            End Get
            Set(v As Object)
                Dim nv As Object = Nothing
                If TypeOf v Is DateTime Then
                    nv = CDate(v)
                ElseIf TypeOf v Is String AndAlso CStr(v).Trim().Length > 0 Then
                    Dim d As DateTime
                    If DateTime.TryParse(CStr(v), d) Then nv = d
                End If
                _updating += 1
                Try
                    If nv Is Nothing Then
                        _picker.Checked = False
                    Else
                        Dim d As DateTime = CDate(nv)
                        If d < _picker.MinDate Then d = _picker.MinDate
                        If d > _picker.MaxDate Then d = _picker.MaxDate
                        _picker.Value = d
                        _picker.Checked = True
                    End If
                Finally
                    _updating -= 1
                End Try
                If Object.Equals(nv, _value) Then Return
                _value = nv
                OnValueChanged(EventArgs.Empty)
            End Set
        End Property

        ''' <summary>
        ''' Buttons added to this collection are never shown, because the DateTimePicker drop-down
        ''' has no date buttons. The real calendar combo shows these buttons in its drop-down.
        ''' </summary>
        Public ReadOnly Property DateButtons As DateButtonsCollection
            Get
                Return _buttons
            End Get
        End Property
        ''' <summary>
        ''' NullDateLabel is stored but never displayed. An unchecked picker keeps showing its last
        ''' date, greyed out. The real calendar combo shows this text whenever Value is null.
        ''' </summary>
        Public Property NullDateLabel As String
        Public Property NonAutoSizeHeight As Integer
        Public Property Format As String
            Get
                Return _picker.CustomFormat
            End Get
            Set(value As String)
                If String.IsNullOrEmpty(value) Then
                    _picker.Format = DateTimePickerFormat.Short
                Else
                    _picker.Format = DateTimePickerFormat.Custom
                    _picker.CustomFormat = value
                End If
            End Set
        End Property

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub
        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

End Namespace

Namespace Infragistics.Win.UltraWinTabbedMdi

    Public Class MdiTabGroupSettings
        Public Property InterTabSpacing As DefaultableInteger
        Public Property TabAreaAppearance As Infragistics.Win.Appearance
        Public Property TabPadding As Size
    End Class

    Public Class MdiTabSettings
        Public Property ActiveTabAppearance As Infragistics.Win.Appearance
        Public Property DisplayFormIcon As DefaultableBoolean
        Public Property TabAppearance As Infragistics.Win.Appearance
    End Class

    ''' <summary>Shows the MDI children maximised with a strip of buttons (one per child) above them.</summary>
    Public Class UltraTabbedMdiManager
        Inherits Component
        Implements ISupportInitialize

        Private ReadOnly _groupSettings As New MdiTabGroupSettings()
        Private _parent As Form
        Private _strip As ToolStrip

        Public Sub New()
        End Sub
        Public Sub New(container As IContainer)
            If container IsNot Nothing Then container.Add(Me)
        End Sub

        ''' <summary>
        ''' TabGroupSettings and TabSettings are only stored. The strip buttons carry plain text
        ''' with no form icon, padding, spacing or custom appearance. The real tabbed MDI manager
        ''' applies these settings to its tabs.
        ''' </summary>
        Public ReadOnly Property TabGroupSettings As MdiTabGroupSettings
            Get
                Return _groupSettings
            End Get
        End Property
        Public ReadOnly Property TabSettings As New MdiTabSettings()

        Public Property MdiParent As Form
            Get
                Return _parent
            End Get
            Set(value As Form)
                If _parent IsNot Nothing Then RemoveHandler _parent.MdiChildActivate, AddressOf OnChildActivate
                _parent = value
                If _parent IsNot Nothing Then
                    AddHandler _parent.MdiChildActivate, AddressOf OnChildActivate
                    AddHandler _parent.Load, Sub(s, e) EnsureStrip()
                End If
            End Set
        End Property

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub
        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub

        Private Sub EnsureStrip()
            If _strip IsNot Nothing OrElse _parent Is Nothing Then Return
            _strip = New ToolStrip()
            _strip.GripStyle = ToolStripGripStyle.Hidden
            _strip.AllowMerge = False
            _strip.Dock = DockStyle.Top
            _strip.Visible = False
            _parent.Controls.Add(_strip)
            ' Dock just above the MDI client: client at index 0, strip right behind it.
            _parent.Controls.SetChildIndex(_strip, 0)
            For Each c As Control In _parent.Controls
                If TypeOf c Is MdiClient Then _parent.Controls.SetChildIndex(c, 0)
            Next
        End Sub

        Private ReadOnly _hooked As New HashSet(Of Form)

        Private Sub OnChildActivate(sender As Object, e As EventArgs)
            EnsureStrip()
            Dim child As Form = _parent.ActiveMdiChild
            If child IsNot Nothing Then
                If _hooked.Add(child) Then
                    AddHandler child.FormClosed, Sub(s, a)
                                                     _hooked.Remove(CType(s, Form))
                                                     RefreshStrip(CType(s, Form))
                                                 End Sub
                    AddHandler child.TextChanged, Sub(s, a) RefreshStrip(Nothing)
                End If
                If child.WindowState <> FormWindowState.Maximized Then
                    Try
                        child.WindowState = FormWindowState.Maximized
                    Catch ex As Exception
                    End Try
                End If
            End If
            RefreshStrip(Nothing)
        End Sub

        Private Sub RefreshStrip(closing As Form)
            If _strip Is Nothing OrElse _parent Is Nothing OrElse _parent.IsDisposed Then Return
            _strip.Items.Clear()
            For Each f As Form In _parent.MdiChildren
                If f Is closing OrElse f.IsDisposed Then Continue For
                Dim child As Form = f
                Dim b As New ToolStripButton(f.Text)
                b.Checked = f Is _parent.ActiveMdiChild
                AddHandler b.Click, Sub(s, a) child.Activate()
                _strip.Items.Add(b)
            Next
            _strip.Visible = _strip.Items.Count > 0
        End Sub
    End Class

End Namespace

Namespace Infragistics.Win.UltraWinDock

    Public Enum CaptionStyle
        [Default] = 0
        None = 1
    End Enum

    Public Enum ChildPaneStyle
        HorizontalSplit = 0
        VerticalSplit = 1
        TabGroup = 2
        SlidingGroup = 3
    End Enum

    Public Enum DockedLocation
        Floating = 0
        DockedLeft = 1
        DockedRight = 2
        DockedTop = 3
        DockedBottom = 4
    End Enum

    Public Enum WindowStyle
        [Default] = 0
        Office2007AutoHide = 5
    End Enum

    Public Class DockablePaneSettings
        Private _caption As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Public Property CaptionAppearance As Infragistics.Win.Appearance
            Get
                Return _caption
            End Get
            Set(value As Infragistics.Win.Appearance)
                _caption = value
            End Set
        End Property
    End Class

    Public Class DockablePaneBase
        Public Property Text As String
        Public Property Key As String
    End Class

    Public Class DockableControlPane
        Inherits DockablePaneBase
        Public Sub New()
        End Sub
        Public Sub New(control As Control)
            Me.Control = control
        End Sub
        Public Property Control As Control
    End Class

    Public Class DockablePanesCollection
        Implements IEnumerable(Of DockablePaneBase)
        Private ReadOnly _list As New List(Of DockablePaneBase)
        Public Function Add(pane As DockablePaneBase) As DockablePaneBase
            _list.Add(pane)
            Return pane
        End Function
        Public ReadOnly Property Count As Integer
            Get
                Return _list.Count
            End Get
        End Property
        Default Public ReadOnly Property Item(index As Integer) As DockablePaneBase
            Get
                Return _list(index)
            End Get
        End Property
        Public Function GetEnumerator() As IEnumerator(Of DockablePaneBase) Implements IEnumerable(Of DockablePaneBase).GetEnumerator
            Return _list.GetEnumerator()
        End Function
        Private Function GetEnumerator1() As IEnumerator Implements IEnumerable.GetEnumerator
            Return _list.GetEnumerator()
        End Function
    End Class

    Public Class DockableGroupPane
        Inherits DockablePaneBase
        Public Sub New()
        End Sub
        Public ReadOnly Property Panes As New DockablePanesCollection()
        Public Property ChildPaneStyle As ChildPaneStyle
    End Class

    Public Class DockAreaPane
        Inherits DockableGroupPane
        Friend Sub New(location As DockedLocation)
            Me.DockedLocation = location
        End Sub
        Public ReadOnly Property DockedLocation As DockedLocation
        Public Property Size As Size
    End Class

    Public Class DockAreasCollection
        Implements IEnumerable(Of DockAreaPane)
        Private ReadOnly _list As New List(Of DockAreaPane)
        Public Function Add(location As DockedLocation) As DockAreaPane
            Dim p As New DockAreaPane(location)
            _list.Add(p)
            Return p
        End Function
        Public ReadOnly Property Count As Integer
            Get
                Return _list.Count
            End Get
        End Property
        Public Function GetEnumerator() As IEnumerator(Of DockAreaPane) Implements IEnumerable(Of DockAreaPane).GetEnumerator
            Return _list.GetEnumerator()
        End Function
        Private Function GetEnumerator1() As IEnumerator Implements IEnumerable.GetEnumerator
            Return _list.GetEnumerator()
        End Function
    End Class

    ''' <summary>Dock manager model only (the program never loads tool windows); nothing is docked.</summary>
    Public Class UltraDockManager
        Inherits Component
        Implements ISupportInitialize
        Private ReadOnly _areas As New DockAreasCollection()
        Private ReadOnly _settings As New DockablePaneSettings()
        Private _unpinned As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Public Sub New()
        End Sub
        Public Sub New(container As IContainer)
            If container IsNot Nothing Then container.Add(Me)
        End Sub
        ''' <summary>
        ''' HostControl, CaptionStyle, WindowStyle and the appearance properties are only kept as
        ''' values, and nothing is ever added to the host control. The real dock manager builds its
        ''' dock areas and panes on the host control.
        ''' </summary>
        Public Property HostControl As ContainerControl
        Public Property CaptionStyle As CaptionStyle
        Public Property UnpinnedTabAreaAppearance As Infragistics.Win.Appearance
            Get
                Return _unpinned
            End Get
            Set(value As Infragistics.Win.Appearance)
                _unpinned = value
            End Set
        End Property
        Public ReadOnly Property DefaultPaneSettings As DockablePaneSettings
            Get
                Return _settings
            End Get
        End Property
        Public Property UnpinnedTabStyle As Object
        Public Property WindowStyle As WindowStyle
        Public ReadOnly Property DockAreas As DockAreasCollection
            Get
                Return _areas
            End Get
        End Property
        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub
        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

    Public Class UnpinnedTabArea
        Inherits Control
        Public Sub New()
            ' An empty, zero-sized control that paints nothing. The real unpinned tab area shows
            ' the tabs of auto-hidden panes.
            Me.Size = Size.Empty
        End Sub
        Public Property Owner As UltraDockManager
    End Class

    Public Class AutoHideControl
        Inherits Control
        Public Sub New()
            ' Zero-sized and hidden, so no auto-hide flyout ever appears. In the real dock
            ' manager, this control displays the sliding pane of an unpinned group.
            Me.Size = Size.Empty
            Me.Visible = False
        End Sub
        Public Property Owner As UltraDockManager
    End Class

End Namespace

Namespace Infragistics.Win.Misc

    Public Class UltraPopupControlContainer
        Inherits Component
        Private _dropDown As ControlDropDown

        Public Sub New()
        End Sub
        Public Sub New(container As IContainer)
            If container IsNot Nothing Then container.Add(Me)
        End Sub

        Public Property PopupControl As Control
        Public Property PreferredDropDownSize As Size

        ''' <summary>Shows PopupControl at the mouse position.</summary>
        Public Sub Show()
            If PopupControl Is Nothing Then Return
            Close()
            Dim sz As Size = If(PreferredDropDownSize.Width > 0 AndAlso PreferredDropDownSize.Height > 0, PreferredDropDownSize, PopupControl.Size)
            _dropDown = New ControlDropDown(PopupControl, sz)
            AddHandler _dropDown.Closed, Sub(s, e)
                                             If s Is _dropDown Then _dropDown = Nothing
                                         End Sub
            _dropDown.Show(Nothing, Cursor.Position)
        End Sub

        Public Sub Close()
            If _dropDown IsNot Nothing Then _dropDown.Close()
        End Sub
    End Class

End Namespace
