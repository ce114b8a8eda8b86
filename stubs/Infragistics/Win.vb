' Stand-in for the Infragistics controls (a plain replacement on Windows Forms).
' Core of Infragistics.Win: enums, appearance bags, value lists and editor owners.

Namespace Infragistics.Win

    Public Enum DefaultableBoolean
        [Default] = 0
        [True] = 1
        [False] = 2
    End Enum

    Public Enum Alpha
        [Default] = 0
        Opaque = 1
        Transparent = 2
    End Enum

    Public Enum AutoCompleteMode
        [Default] = 0
        Append = 2
        Suggest = 3
    End Enum

    Public Enum DropDownStyle
        [Default] = 0
        DropDownList = 2
    End Enum

    Public Enum GradientAlignment
        [Default] = 0
        Element = 1
    End Enum

    Public Enum GradientStyle
        [Default] = 0
        None = 1
        Vertical = 2
        Horizontal = 3
        ForwardDiagonal = 4
    End Enum

    Public Enum HAlign
        [Default] = 0
        Left = 1
        Center = 2
        Right = 3
    End Enum

    Public Enum VAlign
        [Default] = 0
        Top = 1
        Middle = 2
        Bottom = 3
    End Enum

    Public Enum HeaderStyle
        [Default] = 0
        Standard = 1
        XPThemed = 2
        WindowsXPCommand = 3
    End Enum

    Public Enum TextPlacement
        LeftOfImage = 0
        RightOfImage = 1
        BelowImage = 2
        AboveImage = 3
    End Enum

    Public Enum TextTrimming
        [Default] = 0
        EllipsisCharacter = 4
    End Enum

    Public Enum UIElementBorderStyle
        [Default] = 0
        Dotted = 2
        Solid = 4
    End Enum

    ''' <summary>Font settings of an appearance; Bold is read by the toolbar renderer.</summary>
    Public Class FontData
        Public Property Bold As DefaultableBoolean
        Public Property ItalicAsString As String
        Public Property Name As String
    End Class

    ''' <summary>Appearance bag. Image, TextHAlign, FontData.Bold and BackColor are read by renderers.</summary>
    Public Class AppearanceBase
        Private ReadOnly _font As New FontData()
        Public Property BackColor As Color = Color.Empty
        Public Property BackColor2 As Color = Color.Empty
        Public Property ForeColor As Color = Color.Empty
        Public Property ForeColorDisabled As Color = Color.Empty
        Public Property BorderColor As Color = Color.Empty
        Public Property BorderColor2 As Color = Color.Empty
        Public Property BorderColor3DBase As Color = Color.Empty
        Public Property BackGradientStyle As GradientStyle
        Public Property BackGradientAlignment As GradientAlignment
        Public Property BorderAlpha As Alpha
        Private _image As Object
        ''' <summary>Raised when Image changes (toolbar items and grid buttons redraw).</summary>
        Friend Event Changed As EventHandler
        ''' <summary>
        ''' Only setting Image raises Changed in this stub, so changes to BackColor, the alignments
        ''' or FontData notify no one and a renderer sees them only on its next redraw. In
        ''' Infragistics, an appearance notifies its owner of each property change, so the control
        ''' repaints when any of them is set.
        ''' </summary>
        Public Property Image As Object
            Get
                Return _image
            End Get
            Set(value As Object)
                _image = value
                RaiseEvent Changed(Me, EventArgs.Empty)
            End Set
        End Property
        Public Property ImageHAlign As HAlign
        Public Property ImageVAlign As VAlign
        Public Property TextHAlign As HAlign
        Public Property TextTrimming As TextTrimming
        Public Property TextHAlignAsString As String
            Get
                Return TextHAlign.ToString()
            End Get
            Set(value As String)
                Try
                    TextHAlign = CType([Enum].Parse(GetType(HAlign), value, True), HAlign)
                Catch ex As Exception
                End Try
            End Set
        End Property
        Public ReadOnly Property FontData As FontData
            Get
                Return _font
            End Get
        End Property
    End Class

    Public Class Appearance
        Inherits AppearanceBase
        Public Sub New()
        End Sub
    End Class

    Public Class DefaultableInteger
        Public ReadOnly Value As Integer
        Public Sub New(value As Integer)
            Me.Value = value
        End Sub
    End Class

    ''' <summary>One entry of a value list: the stored DataValue and the shown DisplayText.</summary>
    Public Class ValueListItem
        Public Sub New()
        End Sub
        Public Sub New(dataValue As Object)
            Me.DataValue = dataValue
        End Sub
        Public Sub New(dataValue As Object, displayText As String)
            Me.DataValue = dataValue
            _displayText = displayText
        End Sub
        Public Property DataValue As Object
        Private _displayText As String
        Public Property DisplayText As String
            Get
                If _displayText Is Nothing Then
                    If DataValue Is Nothing Then Return ""
                    Return DataValue.ToString()
                End If
                Return _displayText
            End Get
            Set(value As String)
                _displayText = value
            End Set
        End Property
        Public Property Tag As Object
        Public Overrides Function ToString() As String
            Return DisplayText
        End Function
    End Class

    Public Class ValueListItemsCollection
        Implements IEnumerable(Of ValueListItem)
        Private ReadOnly _items As New List(Of ValueListItem)
        ''' <summary>Raised after a change; the item for an append, Nothing for any other change.</summary>
        Friend Event Changed(sender As Object, added As ValueListItem)

        Friend Sub OnChanged()
            RaiseEvent Changed(Me, Nothing)
        End Sub

        Public Function Add(item As ValueListItem) As ValueListItem
            _items.Add(item)
            RaiseEvent Changed(Me, item)
            Return item
        End Function
        Public Function Add(dataValue As Object) As ValueListItem
            If TypeOf dataValue Is ValueListItem Then Return Add(DirectCast(dataValue, ValueListItem))
            Return Add(New ValueListItem(dataValue))
        End Function
        Public Function Add(dataValue As Object, displayText As String) As ValueListItem
            Return Add(New ValueListItem(dataValue, displayText))
        End Function
        Public Sub Clear()
            _items.Clear()
            OnChanged()
        End Sub
        Public ReadOnly Property Count As Integer
            Get
                Return _items.Count
            End Get
        End Property
        Default Public ReadOnly Property Item(index As Integer) As ValueListItem
            Get
                Return _items(index)
            End Get
        End Property
        Public Function IndexOf(item As ValueListItem) As Integer
            Return _items.IndexOf(item)
        End Function
        ''' <summary>Index of the first item whose DataValue equals the value (Equals, or equal text).</summary>
        Friend Function IndexOfValue(value As Object) As Integer
            For i As Integer = 0 To _items.Count - 1
                If ValuesEqual(_items(i).DataValue, value) Then Return i
            Next
            Return -1
        End Function
        Friend Shared Function ValuesEqual(a As Object, b As Object) As Boolean
            If a Is Nothing OrElse TypeOf a Is DBNull Then Return b Is Nothing OrElse TypeOf b Is DBNull
            If b Is Nothing OrElse TypeOf b Is DBNull Then Return False
            If a.Equals(b) Then Return True
            If a.GetType().IsEnum OrElse b.GetType().IsEnum Then
                Try
                    Return Convert.ToInt64(a) = Convert.ToInt64(b)
                Catch ex As Exception
                End Try
            End If
            Try
                If IsNumeric(a) AndAlso IsNumeric(b) Then Return Convert.ToDecimal(a) = Convert.ToDecimal(b)
            Catch ex As Exception
            End Try
            Return String.Equals(a.ToString(), b.ToString())
        End Function
        Friend Function ToList() As List(Of ValueListItem)
            Return New List(Of ValueListItem)(_items)
        End Function
        Public Function GetEnumerator() As IEnumerator(Of ValueListItem) Implements IEnumerable(Of ValueListItem).GetEnumerator
            Return _items.GetEnumerator()
        End Function
        Private Function GetEnumerator1() As IEnumerator Implements IEnumerable.GetEnumerator
            Return _items.GetEnumerator()
        End Function
    End Class

    Public Class ValueList
        Private ReadOnly _items As New ValueListItemsCollection()
        Public Sub New()
        End Sub
        Public Sub New(contextId As Integer)
        End Sub
        Public ReadOnly Property ValueListItems As ValueListItemsCollection
            Get
                Return _items
            End Get
        End Property
        Public Property Key As String
    End Class

    ''' <summary>Owner of an embeddable editor; carries display format and data type.</summary>
    Public MustInherit Class EmbeddableEditorOwnerBase
        Friend Overridable ReadOnly Property FormatString As String
            Get
                Return Nothing
            End Get
        End Property
        Friend Overridable ReadOnly Property OwnerDataType As Type
            Get
                Return Nothing
            End Get
        End Property
    End Class

    Public MustInherit Class EmbeddableEditorBase
        Private ReadOnly _owner As EmbeddableEditorOwnerBase
        Protected Sub New(owner As EmbeddableEditorOwnerBase)
            _owner = owner
        End Sub
        Friend ReadOnly Property Owner As EmbeddableEditorOwnerBase
            Get
                Return _owner
            End Get
        End Property
    End Class

    Public Class EditorWithText
        Inherits EmbeddableEditorBase
        Public Sub New()
            MyBase.New(Nothing)
        End Sub
        Public Sub New(owner As EmbeddableEditorOwnerBase)
            MyBase.New(owner)
        End Sub
    End Class

End Namespace

Namespace Infragistics.UltraChart.Core.Layout
    ''' <summary>Placeholder so the imported namespace exists.</summary>
    Public NotInheritable Class LayoutPlaceholder
        Private Sub New()
        End Sub
    End Class
End Namespace

Namespace Infragistics.Win
    ''' <summary>Finds the item properties of a data source (+ member) the way the grid binding sees them.</summary>
    Friend NotInheritable Class BindingHelper
        Private Sub New()
        End Sub

        Friend Shared Function GetItemProperties(dataSource As Object, dataMember As String) As PropertyDescriptorCollection
            If dataSource Is Nothing Then Return Nothing
            Try
                Dim list As Object = ListBindingHelper.GetList(dataSource)
                If String.IsNullOrEmpty(dataMember) Then
                    If TypeOf list Is ITypedList Then Return CType(list, ITypedList).GetItemProperties(Nothing)
                    Return ListBindingHelper.GetListItemProperties(list)
                End If
                Dim parentProps As PropertyDescriptorCollection = GetItemProperties(dataSource, Nothing)
                Dim pd As PropertyDescriptor = If(parentProps IsNot Nothing, parentProps.Find(dataMember, True), Nothing)
                If pd Is Nothing Then Return Nothing
                If TypeOf list Is ITypedList Then
                    Dim r As PropertyDescriptorCollection = CType(list, ITypedList).GetItemProperties(New PropertyDescriptor() {pd})
                    If r IsNot Nothing AndAlso r.Count > 0 Then Return r
                End If
                Dim t As Type = ListBindingHelper.GetListItemType(pd.PropertyType)
                If t Is Nothing OrElse t Is pd.PropertyType Then Return Nothing
                Return TypeDescriptor.GetProperties(t)
            Catch ex As Exception
                Return Nothing
            End Try
        End Function
    End Class
End Namespace

Namespace Infragistics.Win
    ''' <summary>
    ''' Shows a form control in a drop-down; on close (by any route) the control goes back to its
    ''' parent with its old visibility, dock, location and z-order, then Closed is raised.
    ''' </summary>
    Friend Class ControlDropDown
        Private ReadOnly _ctl As Control
        Private ReadOnly _parent As Control
        Private ReadOnly _index As Integer
        Private ReadOnly _visible As Boolean
        Private ReadOnly _dock As DockStyle
        Private ReadOnly _location As Point
        Private ReadOnly _dd As New ToolStripDropDown() With {.Padding = Padding.Empty}
        Private _open As Boolean
        Friend Event Closed As EventHandler

        Friend Sub New(ctl As Control, size As Size)
            _ctl = ctl
            _parent = ctl.Parent
            _index = If(_parent IsNot Nothing, _parent.Controls.GetChildIndex(ctl), -1)
            _visible = ctl.Visible
            _dock = ctl.Dock
            _location = ctl.Location
            If size.Width < 50 Then size.Width = 200
            If size.Height < 20 Then size.Height = 150
            If _parent IsNot Nothing Then _parent.Controls.Remove(ctl)
            ctl.Dock = DockStyle.None
            ctl.Size = size
            ctl.Visible = True
            _dd.Items.Add(New ToolStripControlHost(ctl) With {.AutoSize = False, .Size = size, .Margin = Padding.Empty, .Padding = Padding.Empty})
            AddHandler _dd.Closed, Sub(s, e) Restore()
        End Sub

        Friend ReadOnly Property Control As Control
            Get
                Return _ctl
            End Get
        End Property

        ''' <summary>Below a toolbar item, beside a menu item, or at a screen point when item is Nothing.</summary>
        Friend Sub Show(item As ToolStripItem, screenPoint As Point)
            _open = True
            Dim owner As ToolStrip = If(item IsNot Nothing, item.Owner, Nothing)
            If owner Is Nothing Then
                _dd.Show(screenPoint)
            ElseIf TypeOf owner Is ToolStripDropDown Then
                _dd.Show(owner, New Point(item.Bounds.Right, item.Bounds.Top))
            Else
                _dd.Show(owner, New Point(item.Bounds.Left, item.Bounds.Bottom))
            End If
            _ctl.Focus()
        End Sub

        Friend Sub Close()
            If Not _open Then Return
            _dd.Close(ToolStripDropDownCloseReason.CloseCalled)
            Restore()
        End Sub

        Private Sub Restore()
            If Not _open Then Return
            _open = False
            Try
                If _dd.Items.Count > 0 Then _dd.Items.Remove(_dd.Items(0))
                If _ctl.Parent IsNot Nothing AndAlso _ctl.Parent IsNot _parent Then _ctl.Parent.Controls.Remove(_ctl)
                _ctl.Visible = _visible
                _ctl.Dock = _dock
                _ctl.Location = _location
                If _parent IsNot Nothing AndAlso Not _parent.IsDisposed Then
                    _parent.Controls.Add(_ctl)
                    If _index >= 0 Then _parent.Controls.SetChildIndex(_ctl, _index)
                End If
            Catch ex As Exception
            End Try
            RaiseEvent Closed(Me, EventArgs.Empty)
        End Sub
    End Class
End Namespace
