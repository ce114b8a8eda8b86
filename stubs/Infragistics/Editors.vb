' Stand-in for the Infragistics controls (a plain replacement on Windows Forms).
' UltraWinEditors: combo editor over a ComboBox, font name editor, default editor owner.

Imports Infragistics.Win

Namespace Infragistics.Win.UltraWinEditors

    Public Class DefaultEditorOwnerSettings
        Public Property Format As String
        Public Property DataType As Type
        Public Property ValueList As ValueList
    End Class

    Public Class DefaultEditorOwner
        Inherits EmbeddableEditorOwnerBase
        Public Sub New()
            Me.New(New DefaultEditorOwnerSettings())
        End Sub
        Public Sub New(settings As DefaultEditorOwnerSettings)
            _settings = If(settings, New DefaultEditorOwnerSettings())
        End Sub
        Public ReadOnly Property Settings As DefaultEditorOwnerSettings
        Friend Overrides ReadOnly Property FormatString As String
            Get
                Return _settings.Format
            End Get
        End Property
        Friend Overrides ReadOnly Property OwnerDataType As Type
            Get
                Return _settings.DataType
            End Get
        End Property
    End Class

    ''' <summary>A combo box whose items are ValueListItems (DataValue shown as DisplayText).</summary>
    Public Class UltraComboEditor
        Inherits ComboBox
        Private ReadOnly _items As New ValueListItemsCollection()
        Private _style As Infragistics.Win.DropDownStyle

        Public Sub New()
            MyBase.New()
            MyBase.DropDownStyle = ComboBoxStyle.DropDown
            AddHandler _items.Changed, AddressOf ItemsChanged
        End Sub

        Private Sub ItemsChanged(sender As Object, added As ValueListItem)
            If added IsNot Nothing Then
                MyBase.Items.Add(added)
                Return
            End If
            Dim sel As ValueListItem = Me.SelectedItem
            MyBase.Items.Clear()
            For Each vi As ValueListItem In _items
                MyBase.Items.Add(vi)
            Next
            If sel IsNot Nothing Then
                Dim i As Integer = _items.IndexOf(sel)
                If i >= 0 Then MyBase.SelectedIndex = i
            End If
        End Sub

        Public Shadows ReadOnly Property Items As ValueListItemsCollection
            Get
                Return _items
            End Get
        End Property

        Public Shadows Property SelectedItem As ValueListItem
            Get
                Dim i As Integer = MyBase.SelectedIndex
                If i < 0 OrElse i >= _items.Count Then Return Nothing
                Return _items(i)
            End Get
            Set(value As ValueListItem)
                MyBase.SelectedIndex = If(value Is Nothing, -1, _items.IndexOf(value))
            End Set
        End Property

        Public Property Value As Object
            Get
                Dim vi As ValueListItem = SelectedItem
                If vi IsNot Nothing Then Return vi.DataValue
                If MyBase.DropDownStyle = ComboBoxStyle.DropDownList Then Return Nothing
                Return Me.Text
            End Get
            Set(value As Object)
                Dim i As Integer = _items.IndexOfValue(value)
                MyBase.SelectedIndex = i
                If i < 0 AndAlso value IsNot Nothing AndAlso MyBase.DropDownStyle <> ComboBoxStyle.DropDownList Then Me.Text = value.ToString()
            End Set
        End Property

        Public Shadows Property DropDownStyle As Infragistics.Win.DropDownStyle
            Get
                Return _style
            End Get
            Set(value As Infragistics.Win.DropDownStyle)
                _style = value
                MyBase.DropDownStyle = If(value = Infragistics.Win.DropDownStyle.DropDownList, ComboBoxStyle.DropDownList, ComboBoxStyle.DropDown)
            End Set
        End Property

        ''' <summary>
        ''' Each read returns a new ValueList holding this combo's items in this stub, so items
        ''' added to that returned list never reach the combo, unlike Infragistics, where Items is
        ''' the collection of the editor's own ValueList.
        ''' </summary>
        Public Property ValueList As ValueList
            Get
                Dim vl As New ValueList()
                For Each vi As ValueListItem In _items
                    vl.ValueListItems.Add(vi)
                Next
                Return vl
            End Get
            Set(value As ValueList)
                _items.Clear()
                If value IsNot Nothing Then
                    For Each vi As ValueListItem In value.ValueListItems
                        _items.Add(vi)
                    Next
                End If
            End Set
        End Property
    End Class

    ''' <summary>A combo editor listing the installed font names (DataValue = name).</summary>
    Public Class UltraFontNameEditor
        Inherits UltraComboEditor
        Implements ISupportInitialize

        Public Sub New()
            MyBase.New()
            Try
                Dim names As New List(Of String)
                For Each ff As FontFamily In FontFamily.Families
                    names.Add(ff.Name)
                Next
                names.Sort(StringComparer.CurrentCultureIgnoreCase)
                For Each n As String In names
                    Items.Add(New ValueListItem(n, n))
                Next
            Catch ex As Exception
            End Try
        End Sub

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

End Namespace
