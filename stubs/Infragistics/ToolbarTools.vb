' Stand-in for the Infragistics controls (a plain replacement on Windows Forms).
' UltraWinToolbars tool model: tools, shared/instance properties, tool collections, event args.

Imports Infragistics.Win

Namespace Infragistics.Win.UltraWinToolbars

    Public Enum DockedPosition
        Top = 0
        Bottom = 1
        Left = 2
        Right = 3
        Floating = 4
    End Enum

    Public Enum DropDownArrowStyle
        [Default] = 0
        Standard = 2
    End Enum

    Public Enum GrabHandleStyle
        [Default] = 0
        None = 1
        Hidden = 4
    End Enum

    Public Enum RibbonToolSize
        [Default] = 0
        Normal = 2
        Large = 3
    End Enum

    Public Enum StateButtonMenuDisplayStyle
        [Default] = 0
        DisplayToolImage = 2
    End Enum

    Public Enum ToolDisplayStyle
        [Default] = 0
        ImageOnlyOnToolbars = 1
        TextOnlyAlways = 2
        TextOnlyInMenus = 3
        ImageAndText = 4
        DefaultForToolType = 5
    End Enum

    ' ---------------------------------------------------------------- appearances / props

    Public Class ToolAppearances
        Private _appearance As Infragistics.Win.Appearance
        Public Sub New()
            Appearance = New Infragistics.Win.Appearance()
        End Sub
        Public Property Appearance As Infragistics.Win.Appearance
            Get
                Return _appearance
            End Get
            Set(value As Infragistics.Win.Appearance)
                If _appearance IsNot Nothing Then RemoveHandler _appearance.Changed, AddressOf OnAppearanceChanged
                _appearance = If(value, New Infragistics.Win.Appearance())
                AddHandler _appearance.Changed, AddressOf OnAppearanceChanged
                RaiseEvent Changed(Me, EventArgs.Empty)
            End Set
        End Property
        Private Sub OnAppearanceChanged(sender As Object, e As EventArgs)
            RaiseEvent Changed(Me, EventArgs.Empty)
        End Sub
        Friend Event Changed As EventHandler
    End Class

    Public Class AppearancesSmall
        Inherits ToolAppearances
    End Class

    Public Class AppearancesLarge
        Inherits ToolAppearances
    End Class

    ''' <summary>Properties shared by every placement of a tool key.</summary>
    Public Class SharedProps
        Private _caption As String
        Private _visible As Boolean = True
        Private _enabled As Boolean = True
        Private _displayStyle As ToolDisplayStyle
        Private _width As Integer
        Private _toolTipText As String
        Private ReadOnly _small As New AppearancesSmall()
        Private ReadOnly _large As New AppearancesLarge()
        Friend Event Changed As EventHandler

        Friend Sub New()
        End Sub

        Friend Sub OnChanged()
            RaiseEvent Changed(Me, EventArgs.Empty)
        End Sub

        Public Property Caption As String
            Get
                Return _caption
            End Get
            Set(value As String)
                _caption = value
                OnChanged()
            End Set
        End Property
        Public Property Visible As Boolean
            Get
                Return _visible
            End Get
            Set(value As Boolean)
                _visible = value
                OnChanged()
            End Set
        End Property
        Public Property Enabled As Boolean
            Get
                Return _enabled
            End Get
            Set(value As Boolean)
                _enabled = value
                OnChanged()
            End Set
        End Property
        Public Property DisplayStyle As ToolDisplayStyle
            Get
                Return _displayStyle
            End Get
            Set(value As ToolDisplayStyle)
                _displayStyle = value
                OnChanged()
            End Set
        End Property
        Public Property Width As Integer
            Get
                Return _width
            End Get
            Set(value As Integer)
                _width = value
                OnChanged()
            End Set
        End Property
        Public Property ToolTipText As String
            Get
                Return _toolTipText
            End Get
            Set(value As String)
                _toolTipText = value
                OnChanged()
            End Set
        End Property
        Public Property ToolTipTitle As String
        Public Property ToolTipTextFormatted As String
        Public Property Tag As Object
        Public Property Category As String
        Public Property Shortcut As Shortcut
        Public ReadOnly Property AppearancesSmall As AppearancesSmall
            Get
                Return _small
            End Get
        End Property
        Public ReadOnly Property AppearancesLarge As AppearancesLarge
            Get
                Return _large
            End Get
        End Property

        Friend ReadOnly Property Image As Image
            Get
                Dim o As Object = _small.Appearance.Image
                If o Is Nothing Then o = _large.Appearance.Image
                Return TryCast(o, Image)
            End Get
        End Property

        ''' <summary>Copies the values set on a placement's own props before its root was known.</summary>
        Friend Sub MergeFrom(other As SharedProps)
            If other Is Nothing OrElse other Is Me Then Return
            If _caption Is Nothing Then _caption = other._caption
            If _displayStyle = ToolDisplayStyle.Default Then _displayStyle = other._displayStyle
            If _width = 0 Then _width = other._width
            If _toolTipText Is Nothing Then _toolTipText = other._toolTipText
            If _small.Appearance.Image Is Nothing Then _small.Appearance.Image = other._small.Appearance.Image
            If _large.Appearance.Image Is Nothing Then _large.Appearance.Image = other._large.Appearance.Image
            If Not other._visible Then _visible = False
            If Not other._enabled Then _enabled = False
        End Sub
    End Class

    ''' <summary>Properties of one placement of a tool.</summary>
    Public Class InstanceProps
        Private _first As Boolean
        Private ReadOnly _small As New AppearancesSmall()
        Private ReadOnly _large As New AppearancesLarge()
        Friend Event Changed As EventHandler
        Public Property IsFirstInGroup As Boolean
            Get
                Return _first
            End Get
            Set(value As Boolean)
                _first = value
                RaiseEvent Changed(Me, EventArgs.Empty)
            End Set
        End Property
        Public Property MinimumSizeOnRibbon As RibbonToolSize
        Public Property Caption As String
        Public ReadOnly Property AppearancesSmall As AppearancesSmall
            Get
                Return _small
            End Get
        End Property
        Public ReadOnly Property AppearancesLarge As AppearancesLarge
            Get
                Return _large
            End Get
        End Property
        Friend ReadOnly Property Bold As Boolean
            Get
                Return _small.Appearance.FontData.Bold = DefaultableBoolean.True OrElse _large.Appearance.FontData.Bold = DefaultableBoolean.True
            End Get
        End Property
    End Class

    ' ---------------------------------------------------------------- tools

    ''' <summary>
    ''' A tool. A tool added to Manager.Tools is a root; tools placed on toolbars and menus are
    ''' instances that find their root by key and share its SharedProps and state.
    ''' </summary>
    Public MustInherit Class ToolBase
        Private _ownProps As New SharedProps()
        Private _tag As Object
        Friend RootManager As UltraToolbarsManager        ' set when this tool is a root
        Friend ParentCollection As ToolsCollection         ' set when this tool is an instance
        Friend LinkedRoot As ToolBase

        Protected Sub New(key As String)
            _key = key
        End Sub

        Public ReadOnly Property Key As String

        Friend ReadOnly Property IsRoot As Boolean
            Get
                Return RootManager IsNot Nothing
            End Get
        End Property

        Friend ReadOnly Property Manager As UltraToolbarsManager
            Get
                If RootManager IsNot Nothing Then Return RootManager
                If ParentCollection IsNot Nothing Then Return ParentCollection.Manager
                Return Nothing
            End Get
        End Property

        ''' <summary>The root tool of this key (Me for a root; Nothing while it cannot be found).</summary>
        Friend ReadOnly Property Root As ToolBase
            Get
                If RootManager IsNot Nothing Then Return Me
                If LinkedRoot IsNot Nothing AndAlso LinkedRoot.RootManager IsNot Nothing Then Return LinkedRoot
                Dim m As UltraToolbarsManager = Manager
                If m IsNot Nothing Then
                    Dim i As Integer = m.Tools.IndexOf(_key)
                    If i >= 0 Then
                        LinkedRoot = m.Tools(i)
                        LinkedRoot._ownProps.MergeFrom(_ownProps)
                        Return LinkedRoot
                    End If
                End If
                Return Nothing
            End Get
        End Property

        ''' <summary>The object holding shared state: the root when known, else this tool.</summary>
        Friend ReadOnly Property StateOwner As ToolBase
            Get
                Dim r As ToolBase = Root
                If r Is Nothing Then Return Me
                Return r
            End Get
        End Property

        Public ReadOnly Property SharedProps As SharedProps
            Get
                Return StateOwner._ownProps
            End Get
        End Property

        Public ReadOnly Property SharedPropsInternal As SharedProps
            Get
                Return StateOwner._ownProps
            End Get
        End Property

        Public ReadOnly Property InstanceProps As New InstanceProps()

        Public Property Tag As Object
            Get
                If _tag Is Nothing AndAlso Not IsRoot Then
                    Dim r As ToolBase = Root
                    If r IsNot Nothing Then Return r._tag
                End If
                Return _tag
            End Get
            Set(value As Object)
                _tag = value
            End Set
        End Property

        Public Overridable Property Checked As Boolean
            Get
                Return False
            End Get
            Set(value As Boolean)
            End Set
        End Property

        Public Overrides Function ToString() As String
            Return Me.GetType().Name & " " & _key
        End Function

        ''' <summary>Makes a placement of this (root) tool.</summary>
        Friend Overridable Function CreateInstance() As ToolBase
            Dim t As ToolBase = CType(Activator.CreateInstance(Me.GetType(), New Object() {_key}), ToolBase)
            t.LinkedRoot = Me
            Return t
        End Function

        Friend Sub NotifyStateChanged()
            Dim m As UltraToolbarsManager = Manager
            If m IsNot Nothing Then m.OnToolStateChanged(StateOwner)
        End Sub
    End Class

    Public Class ButtonTool
        Inherits ToolBase
        Public Sub New(key As String)
            MyBase.New(key)
        End Sub
    End Class

    Public Class LabelTool
        Inherits ToolBase
        Public Sub New(key As String)
            MyBase.New(key)
        End Sub
    End Class

    Public Class FontListTool
        Inherits ToolBase
        Public Sub New(key As String)
            MyBase.New(key)
        End Sub
    End Class

    Public Class MdiWindowListTool
        Inherits ToolBase
        Public Sub New(key As String)
            MyBase.New(key)
        End Sub
    End Class

    Public Class ControlContainerTool
        Inherits ToolBase
        Private _control As Control
        Public Sub New(key As String)
            MyBase.New(key)
        End Sub
        Public Property Control As Control
            Get
                Dim o As ControlContainerTool = TryCast(StateOwner, ControlContainerTool)
                If o IsNot Nothing AndAlso o IsNot Me Then Return o.Control
                Return _control
            End Get
            Set(value As Control)
                Dim o As ControlContainerTool = TryCast(StateOwner, ControlContainerTool)
                If o IsNot Nothing AndAlso o IsNot Me Then
                    o.Control = value
                Else
                    _control = value
                End If
            End Set
        End Property
    End Class

    Public Class StateButtonTool
        Inherits ToolBase
        Private _checked As Boolean
        Private _optionSetKey As String

        Public Sub New(key As String)
            MyBase.New(key)
        End Sub
        Public Sub New(key As String, optionSetKey As String)
            MyBase.New(key)
            _optionSetKey = optionSetKey
        End Sub

        Private ReadOnly Property RootState As StateButtonTool
            Get
                Return CType(StateOwner, StateButtonTool)
            End Get
        End Property

        ''' <summary>Setting a new value raises the manager's ToolClick (as the real control does).</summary>
        Public Overrides Property Checked As Boolean
            Get
                Return RootState._checked
            End Get
            Set(value As Boolean)
                SetChecked(value, True)
            End Set
        End Property

        Friend Function SetChecked(value As Boolean, raiseClick As Boolean) As Boolean
            Dim r As StateButtonTool = RootState
            If r._checked = value Then Return False
            r._checked = value
            Dim m As UltraToolbarsManager = Manager
            ' Only tools sharing this tool's OptionSetKey are cleared here, and the manager's
            ' OptionSet objects, including AllowAllUp, are never read, so unchecking the last
            ' checked button of a set always succeeds in this stub; in Infragistics, an option set
            ' whose AllowAllUp is False keeps one of its buttons checked.
            If value AndAlso m IsNot Nothing AndAlso Not String.IsNullOrEmpty(r.OptionSetKey) Then
                For Each t As ToolBase In m.Tools
                    Dim sb As StateButtonTool = TryCast(t, StateButtonTool)
                    If sb IsNot Nothing AndAlso sb IsNot r AndAlso sb._checked AndAlso String.Equals(sb.OptionSetKey, r.OptionSetKey) Then
                        sb._checked = False
                        sb.NotifyStateChanged()
                    End If
                Next
            End If
            NotifyStateChanged()
            If raiseClick AndAlso m IsNot Nothing Then m.RaiseToolClick(Me)
            Return True
        End Function

        Public Property OptionSetKey As String
            Get
                If Not IsRoot AndAlso Root IsNot Nothing Then Return CType(Root, StateButtonTool)._optionSetKey
                Return _optionSetKey
            End Get
            Set(value As String)
                _optionSetKey = value
            End Set
        End Property

        Public Property MenuDisplayStyle As StateButtonMenuDisplayStyle
    End Class

    Public Class TextBoxTool
        Inherits ToolBase
        Private _text As String = ""
        Public Sub New(key As String)
            MyBase.New(key)
        End Sub
        Public Property Text As String
            Get
                Return CType(StateOwner, TextBoxTool)._text
            End Get
            Set(value As String)
                Dim r As TextBoxTool = CType(StateOwner, TextBoxTool)
                If String.Equals(r._text, value) Then Return
                r._text = If(value, "")
                NotifyStateChanged()
            End Set
        End Property
        Friend Sub SetTextSilently(value As String)
            CType(StateOwner, TextBoxTool)._text = If(value, "")
        End Sub
    End Class

    Public Class ComboBoxTool
        Inherits TextBoxTool
        Private _valueList As New ValueList()
        Private _selectedIndex As Integer = -1
        Public Sub New(key As String)
            MyBase.New(key)
        End Sub
        Private ReadOnly Property RootCombo As ComboBoxTool
            Get
                Return CType(StateOwner, ComboBoxTool)
            End Get
        End Property
        Public Property ValueList As ValueList
            Get
                Return RootCombo._valueList
            End Get
            Set(value As ValueList)
                RootCombo._valueList = If(value, New ValueList())
                NotifyStateChanged()
            End Set
        End Property
        Public Property SelectedIndex As Integer
            Get
                Dim r As ComboBoxTool = RootCombo
                If r._selectedIndex >= r._valueList.ValueListItems.Count Then Return -1
                Return r._selectedIndex
            End Get
            Set(value As Integer)
                Dim r As ComboBoxTool = RootCombo
                r._selectedIndex = value
                If value >= 0 AndAlso value < r._valueList.ValueListItems.Count Then
                    SetTextSilently(r._valueList.ValueListItems(value).DisplayText)
                End If
                NotifyStateChanged()
            End Set
        End Property
        Public Property SelectedItem As Object
            Get
                Dim i As Integer = SelectedIndex
                If i < 0 Then Return Nothing
                Return ValueList.ValueListItems(i)
            End Get
            Set(value As Object)
                Dim items As ValueListItemsCollection = ValueList.ValueListItems
                Dim vi As ValueListItem = TryCast(value, ValueListItem)
                If vi IsNot Nothing Then
                    SelectedIndex = items.IndexOf(vi)
                ElseIf value Is Nothing Then
                    SelectedIndex = -1
                Else
                    SelectedIndex = items.IndexOfValue(value)
                End If
            End Set
        End Property
        Public Property Value As Object
            Get
                Dim o As ValueListItem = TryCast(SelectedItem, ValueListItem)
                If o Is Nothing Then Return Nothing
                Return o.DataValue
            End Get
            Set(value As Object)
                SelectedIndex = ValueList.ValueListItems.IndexOfValue(value)
            End Set
        End Property
    End Class

    Public MustInherit Class PopupToolBase
        Inherits ToolBase
        Protected Sub New(key As String)
            MyBase.New(key)
        End Sub
        Public Property DropDownArrowStyle As DropDownArrowStyle
    End Class

    Public Class PopupMenuTool
        Inherits PopupToolBase
        Private ReadOnly _tools As ToolsCollection
        Public Sub New(key As String)
            MyBase.New(key)
            _tools = New ToolsCollection(Function() Me.Manager)
            _tools.OwnerTool = Me
        End Sub
        ''' <summary>The menu's items, shared by every placement of the menu (held by the root).</summary>
        Public ReadOnly Property Tools As ToolsCollection
            Get
                Return CType(StateOwner, PopupMenuTool)._tools
            End Get
        End Property
    End Class

    Public Class PopupColorPickerTool
        Inherits PopupToolBase
        Public Sub New(key As String)
            MyBase.New(key)
        End Sub
        Public Property SelectedColor As Color
    End Class

    Public Class PopupGalleryTool
        Inherits PopupToolBase
        Public Sub New(key As String)
            MyBase.New(key)
        End Sub
        Public Property MinDropDownColumns As Integer
        Public Property MaxPreviewColumns As Integer
        Public Property ShowPreviewInRibbon As Boolean
        Public ReadOnly Property Groups As New Collections.ObjectModel.Collection(Of GalleryToolItemGroup)()
        Public ReadOnly Property Items As New Collections.ObjectModel.Collection(Of GalleryToolItem)()
        Public ReadOnly Property GroupFilters As New Collections.ObjectModel.Collection(Of GalleryToolItemGroupFilter)()
    End Class

    ''' <summary>A tool whose drop-down hosts a form control (see the manager for the behaviour).</summary>
    Public Class PopupControlContainerTool
        Inherits PopupToolBase
        Private _control As Control
        Private _controlName As String
        Public Sub New(key As String)
            MyBase.New(key)
        End Sub
        Private ReadOnly Property RootTool As PopupControlContainerTool
            Get
                Return CType(StateOwner, PopupControlContainerTool)
            End Get
        End Property
        Public Property Control As Control
            Get
                Dim r As PopupControlContainerTool = RootTool
                If r._control Is Nothing AndAlso Not String.IsNullOrEmpty(r._controlName) Then
                    Dim m As UltraToolbarsManager = Manager
                    If m IsNot Nothing Then r._control = m.FindOwnerControl(r._controlName)
                End If
                Return r._control
            End Get
            Set(value As Control)
                RootTool._control = value
            End Set
        End Property
        Public Property ControlName As String
            Get
                Return RootTool._controlName
            End Get
            Set(value As String)
                RootTool._controlName = value
            End Set
        End Property
        ''' <summary>Closes the drop-down if it is open.</summary>
        Public Sub ClosePopup()
            Dim m As UltraToolbarsManager = Manager
            If m IsNot Nothing Then m.ClosePopupOf(RootTool)
        End Sub
        ''' <summary>Gives the hosted control back to its parent and forgets it.</summary>
        Public Sub ResetControl()
            Dim m As UltraToolbarsManager = Manager
            If m IsNot Nothing Then m.ClosePopupOf(RootTool)
            RootTool._control = Nothing
        End Sub
    End Class

    ' ---------------------------------------------------------------- gallery bags

    Public Class GalleryToolItemSettings
        Private ReadOnly _appearance As New Infragistics.Win.Appearance()
        Public ReadOnly Property Appearance As Infragistics.Win.Appearance
            Get
                Return _appearance
            End Get
        End Property
    End Class

    Public Class GalleryToolItem
        Public Sub New(key As String, title As String)
            Me.Key = key
            Me.Title = title
        End Sub
        Public ReadOnly Property Key As String
        Public Property Title As String
        Public ReadOnly Property Settings As New GalleryToolItemSettings()
    End Class

    Public Class GalleryToolItemGroup
        Private ReadOnly _items As New List(Of String)
        Public Sub New(key As String, text As String)
            Me.Key = key
            Me.Text = text
        End Sub
        Public ReadOnly Property Key As String
        Public Property Text As String
        Public ReadOnly Property Items As List(Of String)
            Get
                Return _items
            End Get
        End Property
    End Class

    Public Class GalleryToolItemGroupFilter
        Public Sub New(key As String, text As String, groupKeys As String())
            Me.Key = key
            Me.Text = text
            Me.GroupKeys = groupKeys
        End Sub
        Public ReadOnly Property Key As String
        Public Property Text As String
        Public ReadOnly Property GroupKeys As String()
    End Class

    ' ---------------------------------------------------------------- collections

    Public MustInherit Class ToolsCollectionBase
        Implements IEnumerable(Of ToolBase)
        Protected ReadOnly List As New List(Of ToolBase)

        Public ReadOnly Property Count As Integer
            Get
                Return List.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(index As Integer) As ToolBase
            Get
                Return List(index)
            End Get
        End Property

        Default Public ReadOnly Property Item(key As String) As ToolBase
            Get
                Dim i As Integer = IndexOf(key)
                If i < 0 Then Throw New KeyNotFoundException("Key not found: " & key)
                Return List(i)
            End Get
        End Property

        Public Function IndexOf(key As String) As Integer
            For i As Integer = 0 To List.Count - 1
                If String.Equals(List(i).Key, key, StringComparison.OrdinalIgnoreCase) Then Return i
            Next
            Return -1
        End Function



        Public Function GetEnumerator() As IEnumerator(Of ToolBase) Implements IEnumerable(Of ToolBase).GetEnumerator
            Return New List(Of ToolBase)(List).GetEnumerator()
        End Function

        Private Function GetEnumerator1() As IEnumerator Implements IEnumerable.GetEnumerator
            Return GetEnumerator()
        End Function
    End Class

    ''' <summary>The manager's root tools.</summary>
    Public Class RootToolsCollection
        Inherits ToolsCollectionBase
        Private ReadOnly _manager As UltraToolbarsManager

        Friend Sub New(manager As UltraToolbarsManager)
            _manager = manager
        End Sub

        Public Sub Add(tool As ToolBase)
            If tool Is Nothing Then Return
            tool.RootManager = _manager
            tool.ParentCollection = Nothing
            List.Add(tool)
            _manager.RequestRebuild()
        End Sub

        Public Sub AddRange(tools As ToolBase())
            For Each t As ToolBase In tools
                If t Is Nothing Then Continue For
                t.RootManager = _manager
                List.Add(t)
            Next
            _manager.RequestRebuild()
        End Sub


        Public Sub Clear()
            ' Detach the old roots so stale placements look their key up again.
            For Each t As ToolBase In List
                t.RootManager = Nothing
            Next
            List.Clear()
            _manager.RequestRebuild()
        End Sub
    End Class

    ''' <summary>Tool placements of a toolbar, menu, ribbon group or area.</summary>
    Public Class ToolsCollection
        Inherits ToolsCollectionBase
        Private ReadOnly _resolver As Func(Of UltraToolbarsManager)
        Friend OwnerTool As ToolBase

        Friend Sub New(resolver As Func(Of UltraToolbarsManager))
            _resolver = resolver
        End Sub

        Friend ReadOnly Property Manager As UltraToolbarsManager
            Get
                If _resolver Is Nothing Then Return Nothing
                Return _resolver()
            End Get
        End Property

        ''' <summary>Places the root tool of this key; returns the placement (same type as the root).</summary>
        Public Function AddTool(key As String) As ToolBase
            Dim m As UltraToolbarsManager = Manager
            If m Is Nothing Then Throw New InvalidOperationException("The collection is not attached to a toolbars manager.")
            Dim i As Integer = m.Tools.IndexOf(key)
            If i < 0 Then Throw New ArgumentException("No tool with key " & key)
            Dim t As ToolBase = m.Tools(i).CreateInstance()
            t.ParentCollection = Me
            List.Add(t)
            m.RequestRebuild()
            Return t
        End Function


        Public Sub AddRange(tools As ToolBase())
            For Each t As ToolBase In tools
                If t Is Nothing Then Continue For
                t.ParentCollection = Me
                List.Add(t)
            Next
            Dim m As UltraToolbarsManager = Manager
            If m IsNot Nothing Then m.RequestRebuild()
        End Sub


        Public Sub Clear()
            List.Clear()
            Dim m As UltraToolbarsManager = Manager
            If m IsNot Nothing Then m.RequestRebuild()
        End Sub
    End Class

    ' ---------------------------------------------------------------- option sets

    Public Class OptionSet
        Friend Sub New(key As String, allowAllUp As Boolean)
            Me.Key = key
            Me.AllowAllUp = allowAllUp
        End Sub
        Public ReadOnly Property Key As String
        Public Property AllowAllUp As Boolean
    End Class

    Public Class OptionSetCollection
        Implements IEnumerable(Of OptionSet)
        Private ReadOnly _list As New List(Of OptionSet)
        Public Function Add(allowAllUp As Boolean, key As String) As OptionSet
            Dim o As New OptionSet(key, allowAllUp)
            _list.Add(o)
            Return o
        End Function
        Public Function IndexOf(key As String) As Integer
            For i As Integer = 0 To _list.Count - 1
                If String.Equals(_list(i).Key, key, StringComparison.OrdinalIgnoreCase) Then Return i
            Next
            Return -1
        End Function
        Default Public ReadOnly Property Item(key As String) As OptionSet
            Get
                Dim i As Integer = IndexOf(key)
                If i < 0 Then Return Nothing
                Return _list(i)
            End Get
        End Property
        Public ReadOnly Property Count As Integer
            Get
                Return _list.Count
            End Get
        End Property
        Public Sub Clear()
            _list.Clear()
        End Sub
        Public Function GetEnumerator() As IEnumerator(Of OptionSet) Implements IEnumerable(Of OptionSet).GetEnumerator
            Return _list.GetEnumerator()
        End Function
        Private Function GetEnumerator1() As IEnumerator Implements IEnumerable.GetEnumerator
            Return _list.GetEnumerator()
        End Function
    End Class

    ' ---------------------------------------------------------------- event args

    Public Class ListToolItem
        Public Property Value As Object
        Public Property Text As String
    End Class

    Public Class ToolClickEventArgs
        Inherits EventArgs
        Private ReadOnly _tool As ToolBase
        Private ReadOnly _item As ListToolItem
        Public Sub New(tool As ToolBase, listToolItem As ListToolItem)
            _tool = tool
            _item = listToolItem
        End Sub
        Public ReadOnly Property Tool As ToolBase
            Get
                Return _tool
            End Get
        End Property
        Public ReadOnly Property ListToolItem As ListToolItem
            Get
                Return _item
            End Get
        End Property
    End Class

    Public Class ToolEventArgs
        Inherits EventArgs
        Private ReadOnly _tool As ToolBase
        Public Sub New(tool As ToolBase)
            _tool = tool
        End Sub
        Public ReadOnly Property Tool As ToolBase
            Get
                Return _tool
            End Get
        End Property
    End Class

    Public Class ToolDropdownEventArgs
        Inherits ToolEventArgs
        Public Sub New(tool As ToolBase)
            MyBase.New(tool)
        End Sub
    End Class

    Public Class BeforeToolDropdownEventArgs
        Inherits CancelEventArgs
        Private ReadOnly _tool As ToolBase
        Public Sub New(tool As ToolBase)
            _tool = tool
        End Sub
        Public ReadOnly Property Tool As ToolBase
            Get
                Return _tool
            End Get
        End Property
    End Class

    Public Class AfterToolExitEditModeEventArgs
        Inherits ToolEventArgs
        Public Sub New(tool As ToolBase)
            MyBase.New(tool)
        End Sub
    End Class

End Namespace
