''' <summary>
''' Lets the user sort general-ledger accounts into direct- and indirect-labor lists by dragging
''' them from a tree. On load it walks Services.Model.Accounts recursively, building tree nodes and
''' pre-filling the two drop boxes from each account's ReportingCategory flags. Dragging a node
''' hands over the account id, and the drop boxes call back through IListAdvisor to look names up by
''' that key. Their ItemAdded and ItemRemoved events rewrite the account's flags in the model. The
''' model is saved on OK and whenever the form deactivates.
''' </summary>
Public Class LaborAccountsDialog
    Implements DropBox.IListAdvisor

    ''' <summary>
    ''' Where the mouse went down on a node; Point.Empty means no drag is pending.
    ''' </summary>
    Private _DownPoint As Drawing.Point
    Private _Changed As Boolean
#Region " Event Handlers "
    Private Sub LaborAccountsDialog_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        LoadAccounts()

        dbDirect.ListAdvisor = Me
        dbIndirect.ListAdvisor = Me
    End Sub
#End Region

    Private Sub LaborAccountsDialog_Deactivate(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Deactivate
        Try
            ' Save failures are ignored here so that switching away from the form never raises;
            ' the OK button's save is not wrapped this way.
            Services.Model.Save()
        Catch ex As Exception

        End Try
    End Sub
#Region " Methods "

    Private Sub LoadAccounts()
        tvAccounts.Nodes.Clear()
        For Each Account As Account In Services.Model.Accounts
            AddAccount(Account)
        Next
        _Changed = False
    End Sub

    Private Sub AddAccount(ByVal Account As Account)
        ' Only general-ledger accounts are shown, and recursion happens only inside this branch,
        ' so the children of a non-general-ledger account are never visited even if they are
        ' general-ledger.
        If Account.AccountClass = AccountClassEnum.GeneralLedger Then
            AddToCategories(Account)
            Dim Node As New TreeNode()
            Node.Text = Account.Name
            Node.Tag = Account
            tvAccounts.Nodes.Add(Node)
            For Each subAccount As Account In Account.Accounts
                AddAccount(Node, subAccount)
            Next

        End If
    End Sub

    Private Sub AddAccount(ByVal ParentNode As TreeNode, ByVal Account As Account)
        If Account.AccountClass = AccountClassEnum.GeneralLedger Then
            AddToCategories(Account)
            Dim Node As New TreeNode()
            Node.Text = Account.Name
            Node.Tag = Account
            ParentNode.Nodes.Add(Node)
            For Each subAccount As Account In Account.Accounts
                AddAccount(Node, subAccount)
            Next

        End If
    End Sub

    Private Sub AddToCategories(ByVal Account As Account)
        ' Only accounts with ThirdLevel set are placed in a list; if both labor bits are set,
        ' DirectLabor wins because it is tested first.
        If (Account.ReportingCategory And ReportingCategoryFlags.ThirdLevel) <> 0 Then
            If (Account.ReportingCategory And ReportingCategoryFlags.DirectLabor) <> 0 Then
                dbDirect.Items.Add(Account.id, Account.Name, Account.Name)
            ElseIf (Account.ReportingCategory And ReportingCategoryFlags.IndirectLabor) <> 0 Then
                dbIndirect.Items.Add(Account.id, Account.Name, Account.Name)
            End If
        End If
    End Sub

    Private Sub tvAccounts_MouseDown(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles tvAccounts.MouseDown
        Dim Node As TreeNode = Me.tvAccounts.GetNodeAt(e.Location)
        If Node IsNot Nothing Then
            Me.tvAccounts.SelectedNode = Node
            _DownPoint = e.Location
        End If
    End Sub

    Private Sub tvAccounts_MouseMove(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles tvAccounts.MouseMove
        ' Needs a pending down point, a held button and a selected node.
        If _DownPoint.IsEmpty = False AndAlso e.Button <> System.Windows.Forms.MouseButtons.None AndAlso Me.tvAccounts.SelectedNode IsNot Nothing Then
            Dim X As Integer = Math.Abs(e.X - _DownPoint.X)
            Dim Y As Integer = Math.Abs(e.Y - _DownPoint.Y)
            ' A drag starts only after the mouse moves more than 3 pixels on either axis: going
            ' from (10,10) to (14,11) gives X=4 and starts it, while (12,12) does not.
            If X > 3 OrElse Y > 3 Then
                Dim Node As TreeNode = Me.tvAccounts.GetNodeAt(_DownPoint)
                If Node IsNot Nothing Then
                    If Node IsNot Me.tvAccounts.SelectedNode Then
                        Me.tvAccounts.SelectedNode = Node
                    End If
                    If Node.Tag IsNot Nothing Then
                        ' The drag data is the account id, the same value AddToCategories uses as
                        ' the item key that the advisor methods pass to Find.
                        Me.tvAccounts.DoDragDrop(CType(Node.Tag, Account).id, DragDropEffects.All)
                    End If
                End If
            End If
            ' Cleared after the first move with a button held, whether or not a drag began, so
            ' later moves in the same press cannot start one until the next MouseDown.
            _DownPoint = Drawing.Point.Empty
        End If
    End Sub

    ''' <summary>
    ''' Either list accepts any key, and any item may be removed.
    ''' </summary>
    Public Function CanAdd(ByVal Target As Object, ByVal Key As String) As Boolean Implements DropBox.IListAdvisor.CanAdd
        Return True
    End Function

    Public Function CanRemove(ByVal Target As Object, ByVal Key As String) As Boolean Implements DropBox.IListAdvisor.CanRemove
        Return True
    End Function

    Public Function GetItemText(ByVal Target As Object, ByVal Key As String) As String Implements DropBox.IListAdvisor.GetItemText
        ' The text and the value are both the account's name, looked up by key.
        Return Services.Model.Accounts.Find(Key).Name
    End Function

    Public Function GetItemValue(ByVal Target As Object, ByVal Key As String) As Object Implements DropBox.IListAdvisor.GetItemValue
        Return Services.Model.Accounts.Find(Key).Name
    End Function

    Private Sub dbDirect_ItemAdded(ByVal sender As Object, ByVal e As DropBox.ListItemEventArgs) Handles dbDirect.ItemAdded
        ' Replaces every flag, so any other bits the account had are lost.
        Services.Model.Accounts.Find(e.Item.Key).ReportingCategory = ReportingCategoryFlags.ThirdLevel Or ReportingCategoryFlags.DirectLabor
    End Sub

    Private Sub dbDirect_ItemRemoved(ByVal sender As Object, ByVal e As DropBox.ListItemEventArgs) Handles dbDirect.ItemRemoved
        ' Clears every flag, including ThirdLevel, so on reload the account appears in neither
        ' list.
        Services.Model.Accounts.Find(e.Item.Key).ReportingCategory = ReportingCategoryFlags.None
    End Sub

    Private Sub dbIndirect_ItemAdded(ByVal sender As Object, ByVal e As DropBox.ListItemEventArgs) Handles dbIndirect.ItemAdded
        Dim Account As Account = Services.Model.Accounts.Find(e.Item.Key)
        ' Adds to the existing flags and drops DirectLabor, so the account reloads into the
        ' indirect list.
        Account.ReportingCategory = (Account.ReportingCategory And Not ReportingCategoryFlags.DirectLabor) Or ReportingCategoryFlags.IndirectLabor Or ReportingCategoryFlags.ThirdLevel
    End Sub

    Private Sub dbIndirect_ItemRemoved(ByVal sender As Object, ByVal e As DropBox.ListItemEventArgs) Handles dbIndirect.ItemRemoved
        Services.Model.Accounts.Find(e.Item.Key).ReportingCategory = ReportingCategoryFlags.None
    End Sub

    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        ' Saves before closing, so changes made in the drop boxes persist.
        Services.Model.Save()
        Me.Close()
    End Sub

#End Region

End Class
