' A user control that holds a key-unique collection of items, shows their text in an inner list
' control, and takes dropped string data as new keys. An optional advisor decides whether a key
' may be added or removed, and supplies the value and text for each dropped key. Every change to
' the collection raises an event. The control handles that event to update the visible rows at the
' same index, swap the list and the advice label to the front, resize itself, and then re-raise
' the event to outside listeners. A drop therefore travels through Items.Add, the collection's
' ItemAdded event and Items_ItemAdded before listeners hear of it.
Imports CALTATEC.Contour.ApplicationTools

Public Class DropBox


#Region "Exposed CustomEvents"

    Public Event ItemAdded(ByVal sender As Object, ByVal e As ListItemEventArgs)
    Public Event ItemRemoved(ByVal sender As Object, ByVal e As ListItemEventArgs)
    Public Event ItemChanged(ByVal sender As Object, ByVal e As ListItemEventArgs)
    Public Event ListCleared(ByVal sender As Object, ByVal e As EventArgs)

#End Region

#Region "shared declarations"

    ''' <summary>
    ''' WithEvents routes this collection's events to the Items_* handlers below, so changes made
    ''' through Items are what update the visible list.
    ''' </summary>
    Private WithEvents List As New ListItemCollection()
    ''' <summary>
    ''' Height bounds in pixels; UpdateSize applies each bound only while it is positive, so the -1
    ''' default on the next field means no upper limit.
    ''' </summary>
    Private _MinHeight As Integer = 22
    Private _MaxHeight As Integer = -1
    ''' <summary>
    ''' When Nothing, DragEnter refuses every drop, but Delete removals are still allowed.
    ''' </summary>
    Private _ListAdvisor As IListAdvisor
    Private _DroppableBorderColor As Color = Color.Orange

#End Region


    ''' <summary>
    ''' The back colour restored after drag highlighting; Load captures the control's BackColor into
    ''' it.
    ''' </summary>
    Private _SavedBackColor As Color = Color.White

    ''' <summary>
    ''' WinForms raises DragDrop only when DragEnter left a non-None effect, so a drop reaches here
    ''' only after the advisor's CanAdd agreed. The payload string becomes the key, and the advisor
    ''' supplies the value and text. A key already present is ignored by the collection, so no event
    ''' follows. The colour is reset whether or not anything was added.
    ''' </summary>
    Private Sub lst_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles lst.DragDrop, DropAdviceLabel.DragDrop
        If Not _ListAdvisor Is Nothing AndAlso e.Data.GetDataPresent(DataFormats.StringFormat, True) Then
            Dim Key As String = CStr(e.Data.GetData(DataFormats.StringFormat, True))
            Items.Add(New ListItem(Key, _ListAdvisor.GetItemValue(Me, Key), _ListAdvisor.GetItemText(Me, Key)))
        End If
        BackColor = _SavedBackColor
    End Sub


    ''' <summary>
    ''' Only string payloads are considered. With no advisor, or when CanAdd refuses, the effect is
    ''' None and no highlight is shown. Otherwise the background takes DroppableBorderColor until
    ''' the drag leaves or drops.
    ''' </summary>
    Private Sub lst_DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles lst.DragEnter, DropAdviceLabel.DragEnter
        If Not _ListAdvisor Is Nothing AndAlso e.Data.GetDataPresent(DataFormats.StringFormat, True) Then
            Dim strItem As String = CStr(e.Data.GetData(DataFormats.StringFormat, True))
            If _ListAdvisor.CanAdd(Me, strItem) Then
                e.Effect = DragDropEffects.Copy
                BackColor = _DroppableBorderColor
            Else
                e.Effect = DragDropEffects.None
            End If

        Else
            e.Effect = DragDropEffects.None
        End If

    End Sub

    Private Sub lst_DragLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles lst.DragLeave, DropAdviceLabel.DragLeave
        BackColor = _SavedBackColor
    End Sub

    ''' <summary>
    ''' Delete removes the selected row when no advisor is set or the advisor allows removal of that
    ''' row's key.
    ''' </summary>
    Private Sub lst_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles lst.KeyUp
        If e.KeyCode = Keys.Delete Then
            If SelectedIndex >= 0 Then
                If _ListAdvisor Is Nothing OrElse _ListAdvisor.CanRemove(Me, List(SelectedIndex).Key) Then
                    Items.RemoveAt(SelectedIndex)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Clearing the selection on focus loss means SelectedItem and SelectedIndex report nothing
    ''' once the list loses focus.
    ''' </summary>
    Private Sub lst_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles lst.LostFocus
        SelectedIndex = -1
    End Sub

    Private Sub lst_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lst.MouseDown
        If e.Button = Windows.Forms.MouseButtons.Right Then

            ' Right-click selects the row under the pointer so the menu's Opening check and Delete
            ' act on that row. For example, Y 30 with ItemHeight 13 floors to row 2 of those in
            ' view, counted from TopIndex. Clicks below the last item leave the selection unchanged.
            Dim idx As Integer = CInt(Math.Floor(e.Y / lst.ItemHeight)) + lst.TopIndex
            If idx >= 0 AndAlso idx < Items.Count Then
                SelectedIndex = idx
            End If
        End If

    End Sub

    ''' <summary>
    ''' Cancelling hides the menu unless there is a selected row that may be removed, so the menu
    ''' only opens when Delete would act.
    ''' </summary>
    Private Sub ctxt_Opening(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles ctxt.Opening
        If SelectedItem Is Nothing Then
            e.Cancel = True
        ElseIf Not _ListAdvisor Is Nothing AndAlso Not _ListAdvisor.CanRemove(Me, SelectedItem.Key) Then
            e.Cancel = True
        End If
    End Sub

    ''' <summary>
    ''' Repeats the removal checks made by Opening, because the selection or the advisor's answer
    ''' may have changed in the meantime.
    ''' </summary>
    Private Sub DeleteToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DeleteToolStripMenuItem.Click
        If (SelectedIndex >= 0) Then
            If _ListAdvisor Is Nothing OrElse _ListAdvisor.CanRemove(Me, List(SelectedIndex).Key) Then
                Items.RemoveAt(SelectedIndex)
            End If
        End If
    End Sub
    ''' <summary>
    ''' The collection appends at the end, so adding the text to the end of lst keeps both lists at
    ''' matching indexes. The first item brings the list in front of the advice label.
    ''' </summary>
    Private Sub Items_ItemAdded(ByVal sender As Object, ByVal e As ListItemEventArgs) Handles List.ItemAdded
        lst.Items.Add(e.Item.Text)
        If Items.Count = 1 Then
            lst.BringToFront()
        End If
        UpdateSize()
        RaiseEvent ItemAdded(Me, e)
    End Sub

    ''' <summary>
    ''' The row at the event's index is overwritten with the new text.
    ''' </summary>
    Private Sub Items_ItemChanged(ByVal sender As Object, ByVal e As ListItemEventArgs) Handles List.ItemChanged
        lst.Items(e.Index) = e.Item.Text
        UpdateSize()
        RaiseEvent ItemChanged(Me, e)
    End Sub

    ''' <summary>
    ''' Removal uses the item's former index. When the list empties, the advice label comes back to
    ''' the front only if it has text; otherwise the empty list stays in view.
    ''' </summary>
    Private Sub Items_ItemRemoved(ByVal sender As Object, ByVal e As ListItemEventArgs) Handles List.ItemRemoved
        lst.Items.RemoveAt(e.Index)
        If Items.Count = 0 AndAlso Not DropAdviceLabel.Text = "" Then
            DropAdviceLabel.BringToFront()
        End If
        UpdateSize()
        RaiseEvent ItemRemoved(Me, e)
    End Sub

    ''' <summary>
    ''' Handles a single event for the whole clear, so the visible rows are emptied in one step
    ''' rather than row by row.
    ''' </summary>
    Private Sub Items_ListCleared(ByVal sender As Object, ByVal e As System.EventArgs) Handles List.ListCleared
        lst.Items.Clear()
        If Not DropAdviceLabel.Text = "" Then
            DropAdviceLabel.BringToFront()
        End If
        UpdateSize()
        RaiseEvent ListCleared(Me, e)
    End Sub

    ''' <summary>
    ''' Both children are inset 2 pixels and anchored on all sides so they follow resizes. The list
    ''' is also shifted right by Indent. The label starts in front because the list is empty at this
    ''' point.
    ''' </summary>
    Private Sub DropBox_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        lst.Location = New Point(2 + _Indent, 2)
        lst.Size = New Size(Width - 4 - _Indent, Height - 4)
        lst.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
        lst.AllowDrop = True

        DropAdviceLabel.Location = New Point(2, 2)
        DropAdviceLabel.Size = New System.Drawing.Size(Width - 4, Height - 4)
        DropAdviceLabel.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
        DropAdviceLabel.BringToFront()
        DropAdviceLabel.AllowDrop = True


        ' Whatever BackColor was set before Load is the colour that the drag handlers restore.
        _SavedBackColor = Me.BackColor
        UpdateSize()
    End Sub

    Private Sub UpdateSize()
        ' The size is a function of how many items currently exist in the list and how range the dialog allows the list to range in size.
        Dim desiredHeight As Integer
        ' One spare row is added. For example, with 3 items and ItemHeight 13 the result is
        ' (3+1)*13 = 52, which becomes the Height when MinHeight is 22 and MaxHeight is -1. With 0
        ' items, 13 is at most 22, so the Height is 22.
        desiredHeight = (lst.Items.Count + 1) * lst.ItemHeight
        ' The minimum is tested first, so if MinHeight is at least MaxHeight and both apply,
        ' MinHeight wins.
        If ((_MinHeight > 0) AndAlso (desiredHeight <= _MinHeight)) Then
            Height = MinHeight
        ElseIf (_MaxHeight > 0) AndAlso (desiredHeight >= _MaxHeight) Then
            Height = MaxHeight
        Else
            Height = desiredHeight
        End If
    End Sub


    ''' <summary>
    ''' DefaultValue only tells the designer which value needs no serialization; the initial value
    ''' comes from the field.
    ''' </summary>
    <System.ComponentModel.DefaultValue(GetType(Color), "Orange")> _
    Public Property DroppableBorderColor() As Color
        Get
            Return _DroppableBorderColor
        End Get
        Set(ByVal value As Color)
            _DroppableBorderColor = value
        End Set
    End Property
    <System.ComponentModel.DefaultValue(18)> _
    Public Property MinHeight() As Integer
        Get
            Return _MinHeight
        End Get
        Set(ByVal value As Integer)
            ' Changing a bound resizes the control immediately.
            _MinHeight = value
            UpdateSize()
        End Set
    End Property
    <System.ComponentModel.DefaultValue(-1)> _
    Public Property MaxHeight() As Integer
        Get
            Return _MaxHeight
        End Get
        Set(ByVal value As Integer)
            _MaxHeight = value
            UpdateSize()
        End Set
    End Property

#Region "Properties"
    Public Property ListAdvisor() As DropBox.IListAdvisor
        Get
            Return _ListAdvisor
        End Get
        Set(ByVal value As DropBox.IListAdvisor)
            _ListAdvisor = value
        End Set
    End Property

    ''' <summary>
    ''' The getter reads the collection at lst's selected index, so it depends on the two lists
    ''' being aligned.
    ''' </summary>
    Public Property SelectedItem() As DropBox.ListItem
        Get
            If lst.SelectedIndex >= 0 Then
                Return List(lst.SelectedIndex)
            End If
            Return Nothing
        End Get
        Set(ByVal value As DropBox.ListItem)
            If value Is Nothing Then
                lst.ClearSelected()
            Else
                Dim idx As Integer = List.IndexOf(value)
                If idx >= 0 Then
                    lst.SelectedIndex = idx
                End If
            End If
        End Set
    End Property

    Public Property SelectedIndex() As Integer
        Get
            Return lst.SelectedIndex
        End Get
        Set(ByVal value As Integer)
            ' Any out-of-range value, such as -1, clears the selection instead of throwing.
            If value >= 0 AndAlso value < List.Count Then
                lst.SelectedIndex = value
            Else
                lst.ClearSelected()
            End If
        End Set
    End Property

    <System.ComponentModel.DefaultValue("")> _
    Public Property DropAdviceMessage() As String
        Get
            Return DropAdviceLabel.Text
        End Get
        Set(ByVal value As String)
            ' Empty text stops the remove and clear handlers from bringing the label back when the
            ' list empties.
            DropAdviceLabel.Text = value
        End Set
    End Property

    ''' <summary>
    ''' Pixel offset applied only to the list's left edge; the advice label keeps its full width.
    ''' </summary>
    Private _Indent As Integer = 0
    <System.ComponentModel.DefaultValue(0)> _
    Public Property Indent() As Integer
        Get
            Return _Indent
        End Get
        Set(ByVal value As Integer)
            _Indent = value
            ' Repositions the list only when it exists. Load applies the same layout later.
            If Not lst Is Nothing Then
                lst.Location = New Point(2 + _Indent, 2)
                lst.Size = New Size(Width - 4 - _Indent, Height - 4)
            End If
        End Set
    End Property

    ''' <summary>
    ''' Returns the live collection instance, so callers' changes raise the events that update the
    ''' display.
    ''' </summary>
    Public ReadOnly Property Items() As DropBox.ListItemCollection
        Get
            Return List
        End Get
    End Property

#End Region


#Region "Inner classes and interfaces"

    ''' <summary>
    ''' For every member, Target is the DropBox asking, and Key is either the dropped string or an
    ''' existing item's key.
    ''' </summary>
    Public Interface IListAdvisor

        Function CanAdd(ByVal Target As Object, ByVal Key As String) As Boolean
        Function CanRemove(ByVal Target As Object, ByVal Key As String) As Boolean
        Function GetItemValue(ByVal Target As Object, ByVal Key As String) As Object
        Function GetItemText(ByVal Target As Object, ByVal Key As String) As String

    End Interface

    ''' <summary>
    ''' Index is the item's position at the time of the change; for a removal, it is the position
    ''' the item held before it was removed.
    ''' </summary>
    Public Class ListItemEventArgs

        Private _Index As Integer
        Private _Item As ListItem

        Public Sub New(ByVal Index As Integer, ByVal Item As ListItem)
            _Index = Index
            _Item = Item
        End Sub

        Public ReadOnly Property Index() As Integer
            Get
                Return _Index
            End Get
        End Property

        Public ReadOnly Property Item() As ListItem
            Get
                Return _Item
            End Get
        End Property

    End Class

    ''' <summary>
    ''' Key identifies an item within the collection, Value is carried along for callers, and Text
    ''' is what the list shows.
    ''' </summary>
    Public Class ListItem

        Private _Key As String
        Private _Value As Object
        Private _Text As String

        ''' <summary>
        ''' The key also serves as the value and the text.
        ''' </summary>
        Public Sub New(ByVal Key As String)
            Me.New(Key, Key, Key)
        End Sub

        ''' <summary>
        ''' Text comes from Value.ToString(), so Value must not be Nothing here.
        ''' </summary>
        Public Sub New(ByVal Key As String, ByVal Value As Object)
            Me.New(Key, Value, Value.ToString())
        End Sub

        Public Sub New(ByVal Key As String, ByVal Value As Object, ByVal Text As String)
            _Key = Key
            _Value = Value
            _Text = Text
        End Sub

        Public Property Key() As String
            Get
                Return _Key
            End Get
            Set(ByVal value As String)
                _Key = value
            End Set
        End Property

        Public Property Value() As Object
            Get
                Return _Value
            End Get
            Set(ByVal value As Object)
                _Value = value
            End Set
        End Property

        Public Property Text() As String
            Get
                Return _Text
            End Get
            Set(ByVal value As String)
                ' Assigning Text on a stored item raises no event; the display picks up new text
                ' only through the collection's indexer setter.
                _Text = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Keys are unique within the collection, and each mutating member raises one of the events
    ''' below for the owning control to mirror.
    ''' </summary>
    Public Class ListItemCollection
        Implements System.Collections.Generic.IList(Of ListItem)


#Region "Bubbling/Tunning Events for BoxList"

        Public Event ItemAdded(ByVal sender As Object, ByVal e As ListItemEventArgs)
        Public Event ItemRemoved(ByVal sender As Object, ByVal e As ListItemEventArgs)
        Public Event ItemChanged(ByVal sender As Object, ByVal e As ListItemEventArgs)
        Public Event ListCleared(ByVal sender As Object, ByVal e As EventArgs)

#End Region

        Private InnerList As New List(Of ListItem)

        ''' <summary>
        ''' A key already present makes this a no-op. The event index is Count - 1, the new last
        ''' position.
        ''' </summary>
        Public Sub Add(ByVal item As ListItem) Implements System.Collections.Generic.ICollection(Of ListItem).Add
            If IndexOf(item) < 0 Then
                InnerList.Add(item)
                RaiseEvent ItemAdded(Me, New ListItemEventArgs(Me.Count - 1, item))
            End If
        End Sub

        Public Sub Add(ByVal Key As String, ByVal Value As Object)
            Add(New ListItem(Key, Value))
        End Sub

        Public Sub Add(ByVal Key As String, ByVal Value As Object, ByVal Text As String)
            Add(New ListItem(Key, Value, Text))
        End Sub

        Public Sub Clear() Implements System.Collections.Generic.ICollection(Of ListItem).Clear
            InnerList.Clear()
            RaiseEvent ListCleared(Me, EventArgs.Empty)
        End Sub

        Public Function Contains(ByVal item As ListItem) As Boolean Implements System.Collections.Generic.ICollection(Of ListItem).Contains
            Return IndexOf(item) >= 0
        End Function

        Public Sub CopyTo(ByVal array() As ListItem, ByVal arrayIndex As Integer) Implements System.Collections.Generic.ICollection(Of ListItem).CopyTo
            InnerList.CopyTo(array, arrayIndex)
        End Sub

        Public ReadOnly Property Count() As Integer Implements System.Collections.Generic.ICollection(Of ListItem).Count
            Get
                Return InnerList.Count
            End Get
        End Property

        Public ReadOnly Property IsReadOnly() As Boolean Implements System.Collections.Generic.ICollection(Of ListItem).IsReadOnly
            Get
                Return False
            End Get
        End Property

        ''' <summary>
        ''' Removal matches by key, not by object identity.
        ''' </summary>
        Public Function Remove(ByVal item As ListItem) As Boolean Implements System.Collections.Generic.ICollection(Of ListItem).Remove
            Return Remove(item.Key)
        End Function

        Public Function Remove(ByVal Key As String) As Boolean
            ' A missing key gives IndexOf -1, which RemoveAt ignores.
            RemoveAt(IndexOf(Key))
            Return True
        End Function

        Public Function GetEnumerator() As System.Collections.Generic.IEnumerator(Of ListItem) Implements System.Collections.Generic.IEnumerable(Of ListItem).GetEnumerator
            Return InnerList.GetEnumerator
        End Function

        Public Function IndexOf(ByVal item As ListItem) As Integer Implements System.Collections.Generic.IList(Of ListItem).IndexOf
            Return IndexOf(item.Key)
        End Function

        ''' <summary>
        ''' Linear scan that returns the first index whose key equals Key, or -1 when none does.
        ''' </summary>
        Public Function IndexOf(ByVal Key As String) As Integer
            For i As Integer = 0 To InnerList.Count - 1
                If InnerList(i).Key = Key Then
                    Return i
                End If
            Next
            Return -1
        End Function

        ''' <summary>
        ''' Private, so it can be reached only through a cast to IList(Of ListItem).
        ''' </summary>
        Private Sub Insert(ByVal index As Integer, ByVal item As ListItem) Implements System.Collections.Generic.IList(Of ListItem).Insert
            InnerList.Insert(index, item)
        End Sub

        Default Public Property Item(ByVal index As Integer) As ListItem Implements System.Collections.Generic.IList(Of ListItem).Item
            Get
                ' An out-of-range index returns Nothing instead of throwing.
                If index >= 0 AndAlso index < InnerList.Count Then
                    Return InnerList(index)
                End If
                Return Nothing
            End Get
            Set(ByVal value As ListItem)
                ' The position is found by the value's key and the index argument is not used. For
                ' example, setting Items(0) to an item whose key is stored at index 2 replaces
                ' index 2 and raises ItemChanged with Index 2; a new key is appended instead.
                Dim idx As Integer = IndexOf(value)
                If idx >= 0 Then
                    InnerList(idx) = value
                    RaiseEvent ItemChanged(Me, New ListItemEventArgs(idx, value))
                Else
                    Add(value)
                End If
            End Set
        End Property

        Public Sub RemoveAt(ByVal index As Integer) Implements System.Collections.Generic.IList(Of ListItem).RemoveAt
            ' An out-of-range index does nothing and raises no event. Otherwise the event carries
            ' the removed item together with its former index.
            If index >= 0 AndAlso index < InnerList.Count Then
                Dim value As ListItem = InnerList(index)
                InnerList.RemoveAt(index)
                RaiseEvent ItemRemoved(Me, New ListItemEventArgs(index, value))
            End If
        End Sub

        ''' <summary>
        ''' Non-generic enumeration runs over the same inner list as the generic enumerator.
        ''' </summary>
        Public Function GetEnumerator1() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
            Return InnerList.GetEnumerator
        End Function
    End Class

#End Region

   
End Class
