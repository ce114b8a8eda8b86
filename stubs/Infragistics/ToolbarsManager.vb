' Stand-in for the Infragistics controls (a plain replacement on Windows Forms).
' UltraToolbarsManager: toolbars, ribbon bags, dock areas, and the rendering of tools as
' ToolStrip/MenuStrip items inside the dock areas.

Imports Infragistics.Win

Namespace Infragistics.Win.UltraWinToolbars

    ''' <summary>
    ''' Of these settings, this stub reads only ToolDisplayStyle, taken from a toolbar's own
    ''' Settings when a tool's display style is Default. The remaining properties are stored but
    ''' change nothing here. In Infragistics they govern customizing, floating, row filling, grab
    ''' handles, large images and caption placement.
    ''' </summary>
    Public Class ToolbarSettings
        Public Property AllowCustomize As DefaultableBoolean
        Public Property AllowFloating As DefaultableBoolean
        Public Property FillEntireRow As DefaultableBoolean
        Public Property GrabHandleStyle As GrabHandleStyle
        Public Property UseLargeImages As DefaultableBoolean
        Public Property ToolDisplayStyle As ToolDisplayStyle
        Public Property CaptionPlacement As TextPlacement
    End Class

    ''' <summary>A toolbar; its properties are read when the strips are next rebuilt.</summary>
    Public Class UltraToolbar
        Friend Manager As UltraToolbarsManager
        Public Sub New(key As String)
            _Key = key
            _Tools = New ToolsCollection(Function() Me.Manager)
        End Sub
        Public ReadOnly Property Key As String
        Public Property Text As String
        Public ReadOnly Property Tools As ToolsCollection
        Public ReadOnly Property NonInheritedTools As ToolsCollection
            Get
                Return _Tools
            End Get
        End Property
        Public ReadOnly Property Settings As New ToolbarSettings()
        Public Property IsMainMenuBar As Boolean
        Public Property Visible As Boolean = True
        ''' <summary>
        ''' DockedRow and DockedColumn only sort toolbars in this stub. Every visible toolbar
        ''' becomes its own stretched strip, one per row. Infragistics places toolbars that share a
        ''' DockedRow side by side in that row.
        ''' </summary>
        Public Property DockedRow As Integer
        Public Property DockedColumn As Integer
        ''' <summary>
        ''' Floating is accepted here, but FindArea renders a floating toolbar in the top dock area.
        ''' Infragistics shows floating toolbars in their own floating windows.
        ''' </summary>
        Public Property DockedPosition As DockedPosition = DockedPosition.Top
        Public Property ShowInToolbarList As Boolean = True
    End Class

    Public Class ToolbarsCollection
        Implements IEnumerable(Of UltraToolbar)
        Private ReadOnly _list As New List(Of UltraToolbar)
        Private ReadOnly _manager As UltraToolbarsManager

        Friend Sub New(manager As UltraToolbarsManager)
            _manager = manager
        End Sub

        Public Function AddToolbar(key As String) As UltraToolbar
            Dim tb As New UltraToolbar(key)
            Add(tb)
            Return tb
        End Function
        Public Sub Add(toolbar As UltraToolbar)
            toolbar.Manager = _manager
            _list.Add(toolbar)
            _manager.RequestRebuild()
        End Sub
        Public Sub AddRange(toolbars As UltraToolbar())
            For Each tb As UltraToolbar In toolbars
                If tb IsNot Nothing Then
                    tb.Manager = _manager
                    _list.Add(tb)
                End If
            Next
            _manager.RequestRebuild()
        End Sub
        Public Sub Clear()
            _list.Clear()
            _manager.RequestRebuild()
        End Sub
        Public ReadOnly Property Count As Integer
            Get
                Return _list.Count
            End Get
        End Property
        Public Function IndexOf(key As String) As Integer
            For i As Integer = 0 To _list.Count - 1
                If String.Equals(_list(i).Key, key, StringComparison.OrdinalIgnoreCase) Then Return i
            Next
            Return -1
        End Function
        Default Public ReadOnly Property Item(key As String) As UltraToolbar
            Get
                Dim i As Integer = IndexOf(key)
                If i < 0 Then Throw New KeyNotFoundException("Key not found: " & key)
                Return _list(i)
            End Get
        End Property
        Default Public ReadOnly Property Item(index As Integer) As UltraToolbar
            Get
                Return _list(index)
            End Get
        End Property
        Public Function GetEnumerator() As IEnumerator(Of UltraToolbar) Implements IEnumerable(Of UltraToolbar).GetEnumerator
            Return New List(Of UltraToolbar)(_list).GetEnumerator()
        End Function
        Private Function GetEnumerator1() As IEnumerator Implements IEnumerable.GetEnumerator
            Return GetEnumerator()
        End Function
    End Class

    ' ---------------------------------------------------------------- ribbon (property bags)

    Public Class ApplicationMenuArea
        Private ReadOnly _tools As ToolsCollection
        Friend Sub New(m As UltraToolbarsManager)
            _tools = New ToolsCollection(Function() m)
        End Sub
        Public ReadOnly Property Tools As ToolsCollection
            Get
                Return _tools
            End Get
        End Property
    End Class

    Public Class ApplicationMenu
        Friend Sub New(m As UltraToolbarsManager)
            ToolAreaLeft = New ApplicationMenuArea(m)
            ToolAreaRight = New ApplicationMenuArea(m)
            FooterToolbar = New ApplicationMenuArea(m)
        End Sub
        Public ReadOnly Property ToolAreaLeft As ApplicationMenuArea
        Public ReadOnly Property ToolAreaRight As ApplicationMenuArea
        Public ReadOnly Property FooterToolbar As ApplicationMenuArea
    End Class

    Public Class QuickAccessToolbar
        Private ReadOnly _tools As ToolsCollection
        Friend Sub New(m As UltraToolbarsManager)
            _tools = New ToolsCollection(Function() m)
        End Sub
        Public ReadOnly Property Tools As ToolsCollection
            Get
                Return _tools
            End Get
        End Property
    End Class

    Public Class RibbonGroup
        Private ReadOnly _tools As ToolsCollection
        Friend Manager As UltraToolbarsManager
        Public Sub New(key As String, caption As String)
            Me.Key = key
            Me.Caption = caption
            _tools = New ToolsCollection(Function() Me.Manager)
        End Sub
        Public ReadOnly Property Key As String
        Public Property Caption As String
        Public Property DialogBoxLauncherKey As String
        Public ReadOnly Property Tools As ToolsCollection
            Get
                Return _tools
            End Get
        End Property
    End Class

    Public Class RibbonGroupCollection
        Implements IEnumerable(Of RibbonGroup)
        Private ReadOnly _list As New List(Of RibbonGroup)
        Friend Manager As UltraToolbarsManager
        Public Function Add(group As RibbonGroup) As RibbonGroup
            group.Manager = Manager
            _list.Add(group)
            Return group
        End Function
        Public ReadOnly Property Count As Integer
            Get
                Return _list.Count
            End Get
        End Property
        Public Function GetEnumerator() As IEnumerator(Of RibbonGroup) Implements IEnumerable(Of RibbonGroup).GetEnumerator
            Return _list.GetEnumerator()
        End Function
        Private Function GetEnumerator1() As IEnumerator Implements IEnumerable.GetEnumerator
            Return _list.GetEnumerator()
        End Function
    End Class

    Public Class RibbonTab
        Public Sub New(key As String, caption As String)
            Me.Key = key
            Me.Caption = caption
        End Sub
        Public ReadOnly Property Key As String
        Public Property Caption As String
        Public ReadOnly Property Groups As New RibbonGroupCollection()
        Friend Sub Attach(m As UltraToolbarsManager)
            _groups.Manager = m
            For Each g As RibbonGroup In _groups
                g.Manager = m
            Next
        End Sub
    End Class

    Public Class RibbonTabCollection
        Implements IEnumerable(Of RibbonTab)
        Private ReadOnly _list As New List(Of RibbonTab)
        Private ReadOnly _manager As UltraToolbarsManager
        Friend Sub New(m As UltraToolbarsManager)
            _manager = m
        End Sub
        Public Function Add(tab As RibbonTab) As RibbonTab
            tab.Attach(_manager)
            _list.Add(tab)
            Return tab
        End Function
        Public ReadOnly Property Count As Integer
            Get
                Return _list.Count
            End Get
        End Property
        Public Sub Clear()
            _list.Clear()
        End Sub
        Public Function GetEnumerator() As IEnumerator(Of RibbonTab) Implements IEnumerable(Of RibbonTab).GetEnumerator
            Return _list.GetEnumerator()
        End Function
        Private Function GetEnumerator1() As IEnumerator Implements IEnumerable.GetEnumerator
            Return _list.GetEnumerator()
        End Function
    End Class

    ''' <summary>Ribbon model only; the stand-in does not draw a ribbon.</summary>
    Public Class Ribbon
        Friend Sub New(m As UltraToolbarsManager)
            ApplicationMenu = New ApplicationMenu(m)
            Tabs = New RibbonTabCollection(m)
            QuickAccessToolbar = New QuickAccessToolbar(m)
        End Sub
        Public ReadOnly Property ApplicationMenu As ApplicationMenu
        Public ReadOnly Property Tabs As RibbonTabCollection
        Public ReadOnly Property QuickAccessToolbar As QuickAccessToolbar
        Public Property Visible As Boolean
    End Class

    ' ---------------------------------------------------------------- dock area

    ''' <summary>A strip area at one edge of the form; shows the manager's toolbars of that edge.</summary>
    Public Class UltraToolbarsDockArea
        Inherits Panel
        Private _manager As UltraToolbarsManager
        Private _position As DockedPosition = DockedPosition.Top

        Public Sub New()
            MyBase.New()
            Me.Size = New Size(0, 0)
        End Sub

        Public Property DockedPosition As DockedPosition
            Get
                Return _position
            End Get
            Set(value As DockedPosition)
                _position = value
                Select Case value
                    Case DockedPosition.Top : Me.Dock = DockStyle.Top
                    Case DockedPosition.Bottom : Me.Dock = DockStyle.Bottom
                    Case DockedPosition.Left : Me.Dock = DockStyle.Left
                    Case DockedPosition.Right : Me.Dock = DockStyle.Right
                End Select
                If _manager IsNot Nothing Then _manager.RequestRebuild()
            End Set
        End Property

        Public Property ToolbarsManager As UltraToolbarsManager
            Get
                Return _manager
            End Get
            Set(value As UltraToolbarsManager)
                If _manager IsNot Nothing Then _manager.UnregisterArea(Me)
                _manager = value
                If _manager IsNot Nothing Then _manager.RegisterArea(Me)
            End Set
        End Property

        Friend Sub SetStrips(strips As List(Of ToolStrip))
            Me.SuspendLayout()
            Dim old As New List(Of Control)
            For Each c As Control In Me.Controls
                old.Add(c)
            Next
            Me.Controls.Clear()
            For Each c As Control In old
                c.Dispose()
            Next
            Dim total As Integer = 0
            ' Docking stacks from the back of the z-order, so add in reverse.
            For i As Integer = strips.Count - 1 To 0 Step -1
                Dim s As ToolStrip = strips(i)
                s.Dock = DockStyle.Top
                Me.Controls.Add(s)
            Next
            For Each s As ToolStrip In strips
                total += Math.Max(s.PreferredSize.Height, 25)
            Next
            If _position = DockedPosition.Top OrElse _position = DockedPosition.Bottom Then
                Me.Height = total
            Else
                ' Left and right areas get zero width, so toolbars docked there are not visible in
                ' this stub. Infragistics shows them as vertical toolbars along that edge.
                Me.Width = 0
            End If
            Me.ResumeLayout(True)
        End Sub

        Protected Overrides Sub OnHandleCreated(e As EventArgs)
            MyBase.OnHandleCreated(e)
            If _manager IsNot Nothing Then _manager.RebuildIfPending()
        End Sub
    End Class

    ' ---------------------------------------------------------------- manager

    Friend Class RenderedItem
        Public Tool As ToolBase
        Public Item As ToolStripItem
        Public Caption As ToolStripLabel
        Public Toolbar As UltraToolbar
        Public InMenu As Boolean
    End Class

    ''' <summary>
    ''' Holds the tools and toolbars and shows them as ToolStrips/MenuStrips in its dock areas.
    ''' Events: ToolClick (button/state button/menu item click, combo selection, Checked set from code),
    ''' ToolValueChanged (text/combo change), AfterToolExitEditMode (text box left or Enter),
    ''' BeforeToolDropdown / AfterToolCloseup (popup control containers).
    ''' </summary>
    Public Class UltraToolbarsManager
        Inherits Component
        Implements ISupportInitialize

        Private ReadOnly _tools As RootToolsCollection
        Private ReadOnly _settings As New ToolbarSettings()
        Private _ribbon As Ribbon
        Private ReadOnly _areas As New List(Of UltraToolbarsDockArea)
        Private ReadOnly _items As New List(Of RenderedItem)
        Private ReadOnly _hookedProps As New HashSet(Of SharedProps)
        Private _initializing As Boolean
        Private _rebuildPending As Boolean
        Private _idleHooked As Boolean
        Private _visible As Boolean = True
        Private _suppressUi As Integer
        Private _disposed As Boolean

        ' popup state
        Private _popup As ControlDropDown
        Private _popupRoot As PopupControlContainerTool
        Private _popupInstance As ToolBase

        Public Event ToolClick(sender As Object, e As ToolClickEventArgs)
        Public Event ToolValueChanged(sender As Object, e As ToolEventArgs)
        Public Event AfterToolExitEditMode(sender As Object, e As AfterToolExitEditModeEventArgs)
        Public Event BeforeToolDropdown(sender As Object, e As BeforeToolDropdownEventArgs)
        Public Event AfterToolCloseup(sender As Object, e As ToolDropdownEventArgs)

        Public Sub New()
            _tools = New RootToolsCollection(Me)
            _toolbars = New ToolbarsCollection(Me)
        End Sub

        Public Sub New(container As IContainer)
            Me.New()
            If container IsNot Nothing Then container.Add(Me)
        End Sub

        Public ReadOnly Property Tools As RootToolsCollection
            Get
                Return _tools
            End Get
        End Property
        Public ReadOnly Property Toolbars As ToolbarsCollection
        Public ReadOnly Property OptionSets As New OptionSetCollection()
        Public ReadOnly Property ToolbarSettings As ToolbarSettings
            Get
                Return _settings
            End Get
        End Property
        Public ReadOnly Property Ribbon As Ribbon
            Get
                If _ribbon Is Nothing Then _ribbon = New Ribbon(Me)
                Return _ribbon
            End Get
        End Property
        Public Property DesignerFlags As Integer
        Public Property DockWithinContainer As ContainerControl
        Public Property DockWithinContainerBaseType As Type
        Public Property ShowFullMenusDelay As Integer
        ''' <summary>
        ''' MdiMergeable, LockToolbars, ShowFullMenusDelay, Appearance and UseOsThemes are only
        ''' stored; nothing in this stub reads them. In Infragistics they affect MDI toolbar
        ''' merging, whether users can move toolbars, delayed full menus, and the drawn look.
        ''' </summary>
        Public Property MdiMergeable As Boolean = True
        Public Property LockToolbars As Boolean
        Public Property Appearance As Infragistics.Win.Appearance
        Public Property UseOsThemes As DefaultableBoolean
        Public Property Visible As Boolean
            Get
                Return _visible
            End Get
            Set(value As Boolean)
                _visible = value
                For Each a As UltraToolbarsDockArea In _areas
                    a.Visible = value
                Next
            End Set
        End Property

        ''' <summary>Forgets option sets and closes any open popup.</summary>
        Public Sub ResetState()
            CloseOpenPopup()
            _optionSets.Clear()
            RequestRebuild()
        End Sub

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
            _initializing = True
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
            _initializing = False
            Rebuild()
        End Sub

        Protected Overrides Sub Dispose(disposing As Boolean)
            _disposed = True
            If _idleHooked Then
                RemoveHandler Application.Idle, AddressOf OnIdle
                _idleHooked = False
            End If
            MyBase.Dispose(disposing)
        End Sub

        ' ------------------------------------------------------------ events

        Friend Sub RaiseToolClick(tool As ToolBase)
            RaiseEvent ToolClick(Me, New ToolClickEventArgs(tool, Nothing))
        End Sub

        ' ------------------------------------------------------------ areas / owner

        Friend Sub RegisterArea(a As UltraToolbarsDockArea)
            If Not _areas.Contains(a) Then _areas.Add(a)
            a.Visible = _visible
            RequestRebuild()
        End Sub

        Friend Sub UnregisterArea(a As UltraToolbarsDockArea)
            _areas.Remove(a)
        End Sub

        Friend ReadOnly Property OwnerForm As Control
            Get
                If DockWithinContainer IsNot Nothing Then Return DockWithinContainer
                For Each a As UltraToolbarsDockArea In _areas
                    Dim f As Control = a.FindForm()
                    If f Is Nothing Then f = a.Parent
                    If f IsNot Nothing Then Return f
                Next
                Return Nothing
            End Get
        End Property

        Friend Function FindOwnerControl(name As String) As Control
            Dim owner As Control = OwnerForm
            If owner Is Nothing Then Return Nothing
            Return FindControl(owner, name)
        End Function

        Private Shared Function FindControl(parent As Control, name As String) As Control
            If String.Equals(parent.Name, name) Then Return parent
            For Each c As Control In parent.Controls
                Dim r As Control = FindControl(c, name)
                If r IsNot Nothing Then Return r
            Next
            Return Nothing
        End Function

        ' ------------------------------------------------------------ rebuild scheduling

        Friend Sub RequestRebuild()
            If _initializing OrElse _disposed Then
                _rebuildPending = True
                Return
            End If
            _rebuildPending = True
            If _posted Then Return
            For Each a As UltraToolbarsDockArea In _areas
                If a.IsHandleCreated AndAlso Not a.IsDisposed Then
                    _posted = True
                    a.BeginInvoke(New MethodInvoker(Sub()
                                                        _posted = False
                                                        RebuildIfPending()
                                                    End Sub))
                    Return
                End If
            Next
            If Not _idleHooked Then
                _idleHooked = True
                AddHandler Application.Idle, AddressOf OnIdle
            End If
        End Sub

        Private _posted As Boolean

        Private Sub OnIdle(sender As Object, e As EventArgs)
            RemoveHandler Application.Idle, AddressOf OnIdle
            _idleHooked = False
            If _rebuildPending AndAlso Not _disposed Then Rebuild()
        End Sub

        Friend Sub RebuildIfPending()
            If _rebuildPending AndAlso Not _initializing Then Rebuild()
        End Sub

        ''' <summary>Tears down and recreates every strip from the current tools and toolbars.</summary>
        Friend Sub Rebuild()
            _rebuildPending = False
            If _disposed Then Return
            CloseOpenPopup()
            _items.Clear()
            If _areas.Count = 0 Then Return

            Dim byArea As New Dictionary(Of UltraToolbarsDockArea, List(Of ToolStrip))
            For Each a As UltraToolbarsDockArea In _areas
                byArea(a) = New List(Of ToolStrip)
            Next

            Dim ordered As New List(Of UltraToolbar)(_toolbars)
            Dim indexOf As New Dictionary(Of UltraToolbar, Integer)
            For i As Integer = 0 To ordered.Count - 1
                indexOf(ordered(i)) = i
            Next
            ordered.Sort(Function(a, b)
                             Dim c As Integer = b.IsMainMenuBar.CompareTo(a.IsMainMenuBar)
                             If c = 0 Then c = a.DockedRow.CompareTo(b.DockedRow)
                             If c = 0 Then c = a.DockedColumn.CompareTo(b.DockedColumn)
                             If c = 0 Then c = indexOf(a).CompareTo(indexOf(b))
                             Return c
                         End Function)

            For Each tb As UltraToolbar In ordered
                If Not tb.Visible Then Continue For
                Dim area As UltraToolbarsDockArea = FindArea(tb.DockedPosition)
                If area Is Nothing Then Continue For
                Dim strip As ToolStrip
                If tb.IsMainMenuBar Then
                    strip = New MenuStrip()
                Else
                    strip = New ToolStrip()
                    ' The grip is hidden for every non-menu toolbar whatever GrabHandleStyle says,
                    ' so users cannot drag toolbars. Infragistics shows a grab handle and lets
                    ' users move toolbars unless told otherwise.
                    strip.GripStyle = ToolStripGripStyle.Hidden
                End If
                ' Merging is turned off on every strip, so MDI child toolbars never merge into the
                ' parent's, even when MdiMergeable is True.
                strip.AllowMerge = False
                strip.Stretch = True
                strip.Text = If(tb.Text, tb.Key)
                BuildItems(strip.Items, tb.Tools, tb, tb.IsMainMenuBar, Nothing)
                byArea(area).Add(strip)
            Next

            For Each a As UltraToolbarsDockArea In _areas
                a.SetStrips(byArea(a))
                a.Visible = _visible
            Next
            ' A popup container's control shows only in its drop-down.
            For Each t As ToolBase In _tools
                Dim pc As PopupControlContainerTool = TryCast(t, PopupControlContainerTool)
                If pc Is Nothing Then Continue For
                Dim c As Control = pc.Control
                If c IsNot Nothing AndAlso (_popup Is Nothing OrElse c IsNot _popup.Control) Then c.Visible = False
            Next
        End Sub

        Private Function FindArea(pos As DockedPosition) As UltraToolbarsDockArea
            If pos = DockedPosition.Floating Then pos = DockedPosition.Top
            For Each a As UltraToolbarsDockArea In _areas
                If a.DockedPosition = pos Then Return a
            Next
            For Each a As UltraToolbarsDockArea In _areas
                If a.DockedPosition = DockedPosition.Top Then Return a
            Next
            If _areas.Count > 0 Then Return _areas(0)
            Return Nothing
        End Function

        Private Sub BuildItems(items As ToolStripItemCollection, tools As ToolsCollection, tb As UltraToolbar, inMenu As Boolean, parentItem As ToolStripDropDownItem)
            For Each inst As ToolBase In tools
                If inst.InstanceProps.IsFirstInGroup AndAlso items.Count > 0 Then
                    items.Add(New ToolStripSeparator())
                End If
                If TypeOf inst Is MdiWindowListTool Then
                    If parentItem IsNot Nothing Then
                        Dim marker As New ToolStripSeparator()
                        marker.Tag = "mdilist"
                        items.Add(marker)
                        Dim p As ToolStripDropDownItem = parentItem
                        AddHandler parentItem.DropDownOpening, Sub(s, e) FillMdiList(p, marker)
                    End If
                    Continue For
                End If
                Dim r As New RenderedItem With {.Tool = inst, .Toolbar = tb, .InMenu = inMenu}
                Dim item As ToolStripItem = CreateItem(inst, inMenu, r)
                If item Is Nothing Then Continue For
                r.Item = item
                If r.Caption IsNot Nothing Then items.Add(r.Caption)
                items.Add(item)
                _items.Add(r)
                HookProps(inst)
                ApplyState(r)
            Next
        End Sub

        Private Function CreateItem(inst As ToolBase, inMenu As Boolean, r As RenderedItem) As ToolStripItem
            If TypeOf inst Is PopupMenuTool Then
                Dim menu As PopupMenuTool = CType(inst, PopupMenuTool)
                Dim dd As ToolStripDropDownItem
                If inMenu Then
                    dd = New ToolStripMenuItem()
                Else
                    dd = New ToolStripDropDownButton()
                End If
                BuildItems(dd.DropDownItems, menu.Tools, r.Toolbar, True, dd)
                Return dd
            End If
            If TypeOf inst Is ComboBoxTool Then
                Dim cb As New ToolStripComboBox()
                ' Combo tools are always shown as a fixed, non-typable list in this stub.
                ' Infragistics combo tools can also be editable, depending on their drop-down
                ' style.
                cb.DropDownStyle = ComboBoxStyle.DropDownList
                If Not inMenu Then r.Caption = New ToolStripLabel()
                Dim tool As ComboBoxTool = CType(inst, ComboBoxTool)
                AddHandler cb.DropDown, Sub(s, e) FillCombo(cb, tool)
                AddHandler cb.SelectedIndexChanged, Sub(s, e) OnComboChanged(cb, tool)
                Return cb
            End If
            If TypeOf inst Is TextBoxTool Then
                Dim tbx As New ToolStripTextBox()
                If Not inMenu Then r.Caption = New ToolStripLabel()
                Dim tool As TextBoxTool = CType(inst, TextBoxTool)
                Dim editing As Boolean = False
                AddHandler tbx.TextChanged, Sub(s, e)
                                                If _suppressUi > 0 Then Return
                                                editing = True
                                                tool.SetTextSilently(tbx.Text)
                                                SyncItems(tool.StateOwner, r)
                                                RaiseEvent ToolValueChanged(Me, New ToolEventArgs(tool))
                                            End Sub
                AddHandler tbx.KeyDown, Sub(s, e)
                                            If e.KeyCode = Keys.Enter Then
                                                e.Handled = True
                                                e.SuppressKeyPress = True
                                                editing = False
                                                RaiseEvent AfterToolExitEditMode(Me, New AfterToolExitEditModeEventArgs(tool))
                                            End If
                                        End Sub
                AddHandler tbx.Leave, Sub(s, e)
                                          If editing Then
                                              editing = False
                                              RaiseEvent AfterToolExitEditMode(Me, New AfterToolExitEditModeEventArgs(tool))
                                          End If
                                      End Sub
                Return tbx
            End If
            If TypeOf inst Is LabelTool Then
                If inMenu Then
                    Dim mi As New ToolStripMenuItem()
                    mi.Enabled = False
                    Return mi
                End If
                Return New ToolStripLabel()
            End If
            Dim container As ControlContainerTool = TryCast(inst, ControlContainerTool)
            If container IsNot Nothing AndAlso Not inMenu AndAlso container.Control IsNot Nothing Then
                ' The tool's control stands in the toolbar after its caption, inside a panel of its
                ' own: disposing a torn-down toolbar disposes that panel, and the rebuilt toolbar's
                ' panel already holds the control.
                r.Caption = New ToolStripLabel()
                Dim holder As New Panel With {.Size = container.Control.Size}
                container.Control.Location = Point.Empty
                holder.Controls.Add(container.Control)
                container.Control.Visible = True
                Return New ToolStripControlHost(holder)
            End If
            Dim item As ToolStripItem
            If inMenu Then
                item = New ToolStripMenuItem()
            Else
                item = New ToolStripButton()
            End If
            Dim captured As ToolBase = inst
            AddHandler item.Click, Sub(s, e) OnItemClick(captured, item)
            Return item
        End Function

        Private Sub HookProps(inst As ToolBase)
            Dim sp As SharedProps = inst.SharedProps
            If _hookedProps.Add(sp) Then
                AddHandler sp.Changed, AddressOf OnPropsChanged
                AddHandler sp.AppearancesSmall.Changed, Sub(s, e) OnPropsChanged(sp, e)
                AddHandler sp.AppearancesLarge.Changed, Sub(s, e) OnPropsChanged(sp, e)
            End If
        End Sub

        Private Sub OnPropsChanged(sender As Object, e As EventArgs)
            For Each r As RenderedItem In _items
                If r.Tool.SharedProps Is sender Then ApplyState(r)
            Next
        End Sub

        Friend Sub OnToolStateChanged(root As ToolBase)
            SyncItems(root, Nothing)
        End Sub

        Private Sub SyncItems(root As ToolBase, except As RenderedItem)
            For Each r As RenderedItem In _items
                If r IsNot except AndAlso r.Tool.StateOwner Is root Then ApplyState(r)
            Next
        End Sub

        ''' <summary>Shows caption, image, visibility, enabled state, check state and values of a tool.</summary>
        Private Sub ApplyState(r As RenderedItem)
            Dim inst As ToolBase = r.Tool
            Dim sp As SharedProps = inst.SharedProps
            Dim item As ToolStripItem = r.Item
            Dim caption As String = If(sp.Caption, inst.Key)
            Dim img As Image = sp.Image
            Dim style As ToolDisplayStyle = sp.DisplayStyle
            If style = ToolDisplayStyle.Default AndAlso r.Toolbar IsNot Nothing Then style = r.Toolbar.Settings.ToolDisplayStyle
            _suppressUi += 1
            Try
                item.Available = sp.Visible
                item.Enabled = sp.Enabled AndAlso Not (TypeOf inst Is LabelTool AndAlso r.InMenu)
                If sp.Width > 0 AndAlso (TypeOf item Is ToolStripTextBox OrElse TypeOf item Is ToolStripComboBox) Then item.Width = sp.Width
                Dim tip As String = sp.ToolTipText
                If String.IsNullOrEmpty(tip) Then tip = sp.ToolTipTitle
                If r.Caption IsNot Nothing Then
                    r.Caption.Text = caption
                    r.Caption.Available = sp.Visible AndAlso Not String.IsNullOrEmpty(caption)
                    item.ToolTipText = tip
                ElseIf TypeOf item Is ToolStripTextBox OrElse TypeOf item Is ToolStripComboBox Then
                    item.ToolTipText = If(String.IsNullOrEmpty(tip), caption, tip)
                Else
                    item.Text = caption
                    If style = ToolDisplayStyle.TextOnlyAlways OrElse img Is Nothing Then
                        item.Image = Nothing
                        item.DisplayStyle = ToolStripItemDisplayStyle.Text
                    Else
                        item.Image = img
                        If r.InMenu OrElse style = ToolDisplayStyle.ImageAndText OrElse TypeOf item Is ToolStripLabel Then
                            item.DisplayStyle = ToolStripItemDisplayStyle.ImageAndText
                        Else
                            item.DisplayStyle = ToolStripItemDisplayStyle.Image
                        End If
                    End If
                    item.ToolTipText = If(String.IsNullOrEmpty(tip), caption.Replace("&&", "&"), tip)
                End If
                If inst.InstanceProps.Bold Then item.Font = New Font(item.Font, FontStyle.Bold)

                If TypeOf inst Is StateButtonTool Then
                    Dim chk As Boolean = CType(inst, StateButtonTool).Checked
                    If TypeOf item Is ToolStripButton Then CType(item, ToolStripButton).Checked = chk
                    If TypeOf item Is ToolStripMenuItem Then CType(item, ToolStripMenuItem).Checked = chk
                End If
                If TypeOf inst Is ComboBoxTool Then
                    FillCombo(CType(item, ToolStripComboBox), CType(inst, ComboBoxTool))
                ElseIf TypeOf inst Is TextBoxTool Then
                    Dim t As String = CType(inst, TextBoxTool).Text
                    If item.Text <> t Then item.Text = t
                End If
                If TypeOf inst Is PopupControlContainerTool AndAlso Not r.InMenu AndAlso TypeOf item Is ToolStripButton Then
                    If Not item.Text.EndsWith(" " & ChrW(&H25BE)) Then item.Text &= " " & ChrW(&H25BE)
                    If item.DisplayStyle = ToolStripItemDisplayStyle.Image Then item.DisplayStyle = ToolStripItemDisplayStyle.ImageAndText
                End If
            Finally
                _suppressUi -= 1
            End Try
        End Sub

        Private Sub FillCombo(cb As ToolStripComboBox, tool As ComboBoxTool)
            _suppressUi += 1
            Try
                Dim items As ValueListItemsCollection = tool.ValueList.ValueListItems
                Dim same As Boolean = cb.Items.Count = items.Count
                If same Then
                    For i As Integer = 0 To items.Count - 1
                        If cb.Items(i) IsNot items(i) Then same = False : Exit For
                    Next
                End If
                If Not same Then
                    cb.Items.Clear()
                    For Each vi As ValueListItem In items
                        cb.Items.Add(vi)
                    Next
                End If
                Dim idx As Integer = tool.SelectedIndex
                If cb.SelectedIndex <> idx Then cb.SelectedIndex = idx
            Finally
                _suppressUi -= 1
            End Try
        End Sub

        Private Sub OnComboChanged(cb As ToolStripComboBox, tool As ComboBoxTool)
            If _suppressUi > 0 Then Return
            tool.SelectedIndex = cb.SelectedIndex
            RaiseEvent ToolValueChanged(Me, New ToolEventArgs(tool))
            RaiseToolClick(tool)
        End Sub

        Private Sub OnItemClick(inst As ToolBase, item As ToolStripItem)
            If TypeOf inst Is StateButtonTool Then
                Dim sb As StateButtonTool = CType(inst, StateButtonTool)
                Dim newValue As Boolean = Not sb.Checked
                If Not newValue AndAlso Not String.IsNullOrEmpty(sb.OptionSetKey) Then
                    Dim os As OptionSet = _optionSets(sb.OptionSetKey)
                    If os IsNot Nothing AndAlso Not os.AllowAllUp Then
                        ' The pressed member of an exclusive set stays pressed.
                        OnToolStateChanged(sb.StateOwner)
                        RaiseToolClick(inst)
                        Return
                    End If
                End If
                sb.SetChecked(newValue, True)
                Return
            End If
            If TypeOf inst Is PopupControlContainerTool Then
                ShowPopup(inst, item)
                Return
            End If
            RaiseToolClick(inst)
        End Sub

        Private Sub FillMdiList(parent As ToolStripDropDownItem, marker As ToolStripSeparator)
            Dim idx As Integer = parent.DropDownItems.IndexOf(marker)
            If idx < 0 Then Return
            While idx + 1 < parent.DropDownItems.Count AndAlso "mdilistitem".Equals(parent.DropDownItems(idx + 1).Tag)
                parent.DropDownItems.RemoveAt(idx + 1)
            End While
            Dim f As Form = TryCast(OwnerForm, Form)
            If f Is Nothing Then Return
            Dim children As Form() = f.MdiChildren
            marker.Available = children.Length > 0
            Dim n As Integer = 0
            For Each child As Form In children
                n += 1
                Dim c As Form = child
                Dim mi As New ToolStripMenuItem(n & " " & child.Text)
                mi.Tag = "mdilistitem"
                mi.Checked = child Is f.ActiveMdiChild
                AddHandler mi.Click, Sub(s, e) c.Activate()
                parent.DropDownItems.Insert(idx + n, mi)
            Next
        End Sub

        ' ------------------------------------------------------------ popup container

        Private Sub ShowPopup(inst As ToolBase, item As ToolStripItem)
            Dim root As PopupControlContainerTool = CType(inst.StateOwner, PopupControlContainerTool)
            If _popup IsNot Nothing Then
                Dim same As Boolean = _popupRoot Is root
                CloseOpenPopup()
                If same Then Return
            End If
            Dim args As New BeforeToolDropdownEventArgs(inst)
            RaiseEvent BeforeToolDropdown(Me, args)
            If args.Cancel Then Return
            Dim ctl As Control = root.Control
            If ctl Is Nothing Then Return
            _popupRoot = root
            _popupInstance = inst
            _popup = New ControlDropDown(ctl, ctl.Size)
            AddHandler _popup.Closed, AddressOf OnPopupClosed
            ' The drop-down opens at the mouse pointer in this stub. Infragistics opens a popup
            ' control container's drop-down beneath the tool.
            _popup.Show(item, Cursor.Position)
        End Sub

        Private Sub OnPopupClosed(sender As Object, e As EventArgs)
            If sender IsNot _popup Then Return
            Dim inst As ToolBase = _popupInstance
            _popup = Nothing
            _popupRoot = Nothing
            _popupInstance = Nothing
            RaiseEvent AfterToolCloseup(Me, New ToolDropdownEventArgs(inst))
        End Sub

        Friend Sub ClosePopupOf(root As PopupControlContainerTool)
            If _popup IsNot Nothing AndAlso _popupRoot Is root Then CloseOpenPopup()
        End Sub

        Private Sub CloseOpenPopup()
            If _popup IsNot Nothing Then _popup.Close()
        End Sub
    End Class


End Namespace
