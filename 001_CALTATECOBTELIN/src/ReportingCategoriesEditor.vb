''' <summary>
''' Lets the user assign summary accounts to reporting categories by dragging them from a tree into
''' list boxes, one box per category flag held in its Tag. On load it wires every DropBox in the
''' panel to this form as advisor and event target, then walks the account model recursively,
''' filling the tree and listing each summary account in every box whose flag it already carries.
''' Adding or removing a box item sets or clears that box's flag bit on the account, and the model
''' is saved on deactivation or through FileSave.
''' </summary>
Public Class ReportingCategoriesEditor
    Implements DropBox.IListAdvisor

    '  Interface

    Private Sub AccountInfoView_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Icon = My.Resources.report_categories
        Me.BackColor = Color.White

        ' LoadControls runs first so that untagged boxes already hold 0 when AddToCategories reads
        ' their Tags.
        LoadControls()
        LoadAccounts()
    End Sub

    Private Sub ReportingCategoriesEditor_Deactivate(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Deactivate
        Try
            ' Any exception from saving is caught and ignored, so deactivation goes on regardless.
            Services.Model.Save()
        Catch ex As Exception

        End Try
    End Sub


    '  Private

    Private Sub LoadControls()
        For Each oCtrl As Control In pnlLists.Controls
            If TypeOf oCtrl Is DropBox Then
                ' A box without a Tag gets 0, which matches no flag, so AddToCategories never
                ' fills it.
                If oCtrl.Tag Is Nothing Then oCtrl.Tag = 0
                With CType(oCtrl, DropBox)
                    .ListAdvisor = Me
                    .MinHeight = 24
                    ' Removing before adding keeps each handler attached once if LoadControls runs
                    ' again.
                    RemoveHandler .ItemAdded, AddressOf OnItemAdded
                    RemoveHandler .ItemRemoved, AddressOf OnItemRemoved
                    AddHandler .ItemAdded, AddressOf OnItemAdded
                    AddHandler .ItemRemoved, AddressOf OnItemRemoved
                End With
            End If
        Next
    End Sub

    Private Sub LoadAccounts()
        Me.tvAccounts.Nodes.Clear()
        For Each oAccount As Account In Services.Model.Accounts
            AddAccount(oAccount)
        Next
        _Changed = False
    End Sub

    Private Sub AddAccount(ByVal Account As Account)
        ' Non-summary accounts are skipped along with their whole subtree, since recursion only
        ' descends through summary accounts.
        If Account.AccountClass = AccountClassEnum.Summary Then

            ' Add the account to the appropriate dropboxes
            AddToCategories(Account)

            Dim oNode As New TreeNode()
            oNode.Text = Account.Name
            oNode.Tag = Account
            tvAccounts.Nodes.Add(oNode)
            For Each oChild As Account In Account.Accounts
                AddAccount(oNode, oChild)
            Next
        End If
    End Sub

    Private Sub AddAccount(ByVal ParentNode As TreeNode, ByVal Account As Account)
        If Account.AccountClass = AccountClassEnum.Summary Then

            ' Add the account to the appropriate dropboxes
            AddToCategories(Account)

            Dim oNode As New TreeNode()
            oNode.Text = Account.Name
            oNode.Tag = Account
            ParentNode.Nodes.Add(oNode)
            For Each oChild As Account In Account.Accounts
                AddAccount(oNode, oChild)
            Next
        End If
    End Sub

    Private Sub AddToCategories(ByVal Account As Account)
        For Each oCtrl As Control In pnlLists.Controls
            ' The Tag acts as a flag mask. With Tag 2 and ReportingCategory 3, the result is 3 And
            ' 2 = 2, which is nonzero, so the account is listed. With ReportingCategory 1 the
            ' result is 0 and it is not. An account with several bits set appears in several
            ' boxes.
            If TypeOf oCtrl Is DropBox AndAlso (CType(oCtrl.Tag, ReportingCategoryFlags) And Account.ReportingCategory) Then
                CType(oCtrl, DropBox).Items.Add(Account.id, Account.Name, Account.Name)
            End If
        Next
    End Sub

    Private Sub tvAccounts_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles tvAccounts.MouseDown
        ' The press point is kept so MouseMove can measure the drag distance from it.
        _DownPoint = e.Location
        Dim oNode As TreeNode = tvAccounts.GetNodeAt(_DownPoint)
        If oNode IsNot tvAccounts.SelectedNode Then
            tvAccounts.SelectedNode = oNode
        End If
    End Sub

    Private Sub tvAccounts_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles tvAccounts.MouseMove
        ' An empty _DownPoint means no pending drag, including a press exactly at (0,0).
        If Not _DownPoint.IsEmpty AndAlso e.Button <> System.Windows.Forms.MouseButtons.None Then
            Dim iDeltaX As Integer = Math.Abs(e.X - _DownPoint.X)
            Dim iDeltaY As Integer = Math.Abs(e.Y - _DownPoint.Y)
            ' For example, a press at (10,10) and a move to (14,11) give deltaX 4, which exceeds
            ' 3, so the drag starts.
            If iDeltaX > 3 OrElse iDeltaY > 3 Then
                Dim oNode As TreeNode = tvAccounts.GetNodeAt(_DownPoint)
                If oNode IsNot Nothing Then
                    If oNode IsNot tvAccounts.SelectedNode Then
                        tvAccounts.SelectedNode = oNode
                    End If
                    If oNode.Tag IsNot Nothing Then
                        ' The drag carries the account id, the same key AddToCategories gives box
                        ' items and the handlers look up with Find.
                        tvAccounts.DoDragDrop(CType(oNode.Tag, Account).id, DragDropEffects.All)
                    End If
                    ' Clearing the point makes one press start at most one drag.
                    _DownPoint = Point.Empty
                End If
            End If
        End If
    End Sub


    '  IListAdvisor

    Public Function CanAdd(ByVal Target As Object, ByVal Key As String) As Boolean Implements DropBox.IListAdvisor.CanAdd
        Return True
    End Function

    Public Function CanRemove(ByVal Target As Object, ByVal Key As String) As Boolean Implements DropBox.IListAdvisor.CanRemove
        Return True
    End Function

    Public Function GetItemText(ByVal Target As Object, ByVal Key As String) As String Implements DropBox.IListAdvisor.GetItemText
        ' Key is the account id, and both the text and the value shown are the account's name.
        Return Services.Model.Accounts.Find(Key).Name
    End Function

    Public Function GetItemValue(ByVal Target As Object, ByVal Key As String) As Object Implements DropBox.IListAdvisor.GetItemValue
        Return Services.Model.Accounts.Find(Key).Name
    End Function

    Private Sub OnItemAdded(ByVal sender As Object, ByVal e As DropBox.ListItemEventArgs)
        With Services.Model.Accounts.Find(e.Item.Key)
            ' OR sets the box's bit. For example, category 1 dropped into a box tagged 2 becomes
            ' 3.
            .ReportingCategory = CType(.ReportingCategory Or CType(CType(sender, Control).Tag, ReportingCategoryFlags), ReportingCategoryFlags)
        End With
    End Sub

    Private Sub OnItemRemoved(ByVal sender As Object, ByVal e As DropBox.ListItemEventArgs)
        With Services.Model.Accounts.Find(e.Item.Key)
            ' And Not clears only this box's bit. For example, 3 removed from a box tagged 2
            ' becomes 1.
            .ReportingCategory = CType(.ReportingCategory And Not CType(CType(sender, Control).Tag, ReportingCategoryFlags), ReportingCategoryFlags)
        End With
    End Sub


    '  Members

    Public Sub FileSave()
        Services.Model.Save()
    End Sub

    Private _DownPoint As Point

    Private _Changed As Boolean
End Class
