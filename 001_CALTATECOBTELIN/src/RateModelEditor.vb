''' <summary>
''' A form for editing the cost model. It shows one tab per cost pool, and each tab hosts a
''' PoolDetailPanel. An accounts tree loads its children lazily. An allocations tree lists the base
''' components of other overhead pools, and it is rebuilt whenever the pool tab changes. Both trees
''' share _DownPoint: MouseDown records the press, and MouseMove starts a drag that carries an
''' "Account:id" or "Component:id" string. Context menus add the selected account or component to
''' the current pool and then refresh the panel. The model is saved each time the form deactivates.
''' </summary>
Public Class RateModelEditor

    ''' <summary>
    ''' Press location from the last MouseDown in either tree, where Point.Empty means no drag is
    ''' pending. A press at exactly (0,0) is therefore treated as no press.
    ''' </summary>
    Private _DownPoint As Point = Point.Empty

    ''' <summary>
    '''  The cost pool currently being displayed
    ''' </summary>
    Private ReadOnly Property CurrentPool() As CostPool
        Get
            ' With no tab selected, for example when the model has no pools, there is no current
            ' pool. Otherwise the first control of the tab is assumed to be the PoolDetailPanel
            ' that InitControls put there.
            If Me.tbcPools.SelectedTab Is Nothing Then
                Return Nothing
            Else
                Return CType(Me.tbcPools.SelectedTab.Controls(0), PoolDetailPanel).Pool
            End If
        End Get
    End Property

    ''' <summary>
    '''  Get the Model we are editing (same as that of the app services object)
    ''' </summary>
    Private ReadOnly Property Model() As CostModel
        Get
            ' This is the same object FileSave saves through Services.Model.
            Return Services.Model
        End Get
    End Property

    ''' <summary>
    ''' Force save when deactivated
    ''' </summary>
    Private Sub RateModelEditor_Deactivate(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Deactivate
        ' Any exception from Save is discarded, so deactivation goes on without notice if the save
        ' fails.
        Try
            Me.Model.Save()
        Catch ex As Exception

        End Try
    End Sub

    Private Sub FormLoad(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Me.Icon = My.Resources.branch_edit
        Me.BackColor = System.Drawing.Color.White
        ' Builds the pool tabs and the account tree only after the form's own appearance is set.
        InitControls()
    End Sub

    Private Sub InitControls()

        ' Cost Pools Tab
        Me.tbcPools.TabPages.Clear()
        ' Each pool gets its own tab with a fill-docked panel bound to that pool, in model order.
        For Each pool As CostPool In Me.Model.CostPools
            Dim tabPage As New TabPage
            tabPage.Text = pool.ShortName
            tabPage.UseVisualStyleBackColor = False
            tabPage.BackColor = Color.White
            Dim poolDetailPanel As New PoolDetailPanel
            poolDetailPanel.Dock = DockStyle.Fill
            poolDetailPanel.BackColor = System.Drawing.Color.Transparent
            poolDetailPanel.Pool = pool
            ' The panel is put in its tab before the tab is added, because adding the first tab
            ' selects it and the selection handler reads the tab's panel (CurrentPool).
            tabPage.Controls.Add(poolDetailPanel)
            Me.tbcPools.TabPages.Add(tabPage)
        Next

        ' The account tree is filled after the tabs.
        LoadAccounts()


    End Sub

    Private Sub LoadAccounts()
        ' Load accounts
        Me.tvAccounts.Nodes.Clear()
        For Each acct As Account In Me.Model.Accounts
            ' Accounts whose AccountClass is NotSet are left out, but only at the top level;
            ' children added on expand are not filtered.
            If acct.AccountClass <> AccountClassEnum.NotSet Then
                Me.tvAccounts.Nodes.Add(CreateTreeNode(acct))
            End If
        Next
    End Sub

    Private Function CreateTreeNode(ByVal Account As Account) As TreeNode
        Dim node As New TreeNode
        node.Text = Account.Name
        node.Tag = Account
        ' A single placeholder child makes the node show an expand glyph without building its
        ' subtree; tvAccounts_BeforeExpand replaces it on first expand.
        If Account.Accounts.Count > 0 Then
            node.Nodes.Add(New TreeNode("Loading..."))
        End If
        Return node
    End Function

    ''' <summary>
    ''' Conditional load of account list
    ''' </summary>
    Private Sub tvAccounts_BeforeExpand(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewCancelEventArgs) Handles tvAccounts.BeforeExpand
        ' Matches only the untouched placeholder: exactly one child with that text on a tagged
        ' node. Once real children replace it, later expands skip this block, so each subtree is
        ' built once.
        If e.Node.Nodes.Count = 1 AndAlso e.Node.Nodes(0).Text = "Loading..." AndAlso Not e.Node.Tag Is Nothing Then
            e.Node.Nodes.Clear()
            For Each acct As Account In CType(e.Node.Tag, Account).Accounts
                e.Node.Nodes.Add(CreateTreeNode(acct))
            Next
        End If
    End Sub

    ''' <summary>
    ''' Account dragging
    ''' </summary>
    Private Sub tvAccounts_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles tvAccounts.MouseDown
        ' Selecting the node under the press makes the context menu act on the clicked node. A
        ' press on empty space sets the selection to Nothing, so the add handlers then do nothing.
        _DownPoint = e.Location
        Dim nnode As TreeNode = tvAccounts.GetNodeAt(_DownPoint)
        If nnode IsNot tvAccounts.SelectedNode Then
            tvAccounts.SelectedNode = nnode
        End If
    End Sub

    Private Sub tvAccounts_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles tvAccounts.MouseMove
        If Not _DownPoint.IsEmpty AndAlso e.Button <> System.Windows.Forms.MouseButtons.None Then
            Dim dx As Integer = Math.Abs(e.X - _DownPoint.X)
            Dim dy As Integer = Math.Abs(e.Y - _DownPoint.Y)
            ' A drag starts only after the pointer moves more than 3 pixels on either axis. For
            ' example, with a press at (10,10), a move to (13,12) gives dx 3 and dy 2, so no drag;
            ' a move to (14,10) gives dx 4, so a drag starts.
            If (dx > 3 OrElse dy > 3) Then
                Dim node As TreeNode = Me.tvAccounts.GetNodeAt(_DownPoint)
                If node IsNot Nothing Then
                    If node IsNot Me.tvAccounts.SelectedNode Then
                        Me.tvAccounts.SelectedNode = node
                    End If
                    If Not node.Tag Is Nothing Then
                        ' DoDragDrop runs the whole drag-and-drop operation before returning. Any
                        ' drop target receives only the account id, prefixed with "Account:".
                        Me.tvAccounts.DoDragDrop("Account:" & CType(node.Tag, Account).id, DragDropEffects.All)
                    End If
                    ' Clearing the press point stops the same press from starting a second drag.
                    ' Here it is cleared only when a node was under the press.
                    _DownPoint = Point.Empty
                End If
            End If
        End If
    End Sub

    Private Sub tbcPools_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbcPools.SelectedIndexChanged
        If Not Me.tbcPools.SelectedTab Is Nothing AndAlso Me.tbcPools.SelectedTab.Controls.Count > 0 Then
            ' The newly selected pool's panel is refreshed first, then the allocations list is
            ' rebuilt for that pool.
            CType(Me.tbcPools.SelectedTab.Controls(0), PoolDetailPanel).UpdateDisplay()
        End If
        UpdateAllocationsList()
    End Sub

    Private Sub UpdateAllocationsList()
        Dim pool As CostPool = Me.CurrentPool
        Me.tvAllocations.Nodes.Clear()
        ' The allocations tree stays empty unless the current pool is an overhead pool.
        If Not pool Is Nothing AndAlso pool.PoolClass = PoolClassEnum.OverheadPool Then
            ' Show child pools 
            For Each child As CostPool In Me.Model.CostPools
                ' Lists other overhead pools for which IsDependentOn(pool) is false and that have
                ' at least one base component.
                If Not child Is pool AndAlso child.PoolClass = PoolClassEnum.OverheadPool AndAlso Not child.IsDependentOn(pool) AndAlso child.BaseComponents.Count > 0 Then
                    Dim childNode As New TreeNode
                    childNode.Text = child.ShortName
                    childNode.Tag = child
                    Me.tvAllocations.Nodes.Add(childNode)
                    For Each cpt As CostComponent In child.BaseComponents
                        Dim cptNode As New TreeNode
                        cptNode.Text = cpt.Name
                        cptNode.Tag = cpt
                        childNode.Nodes.Add(cptNode)
                        ' EnsureVisible expands each pool node, so its components show without a
                        ' click.
                        cptNode.EnsureVisible()
                    Next
                End If
            Next

            If Me.tvAllocations.Nodes.Count > 0 Then
                ' After the per-component EnsureVisible calls scroll down, this brings the first
                ' pool back into view.
                Me.tvAllocations.Nodes.Item(0).EnsureVisible()
            End If
        End If
    End Sub

    Private Sub tvAllocations_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles tvAllocations.MouseDown
        _DownPoint = e.Location
        Dim nnode As TreeNode = tvAllocations.GetNodeAt(_DownPoint)
        If nnode IsNot tvAllocations.SelectedNode Then
            tvAllocations.SelectedNode = nnode
        End If
    End Sub

    Private Sub tvAllocations_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles tvAllocations.MouseMove
        If Not _DownPoint.IsEmpty AndAlso e.Button <> System.Windows.Forms.MouseButtons.None Then
            Dim dx As Integer = Math.Abs(e.X - _DownPoint.X)
            Dim dy As Integer = Math.Abs(e.Y - _DownPoint.Y)
            If (dx > 3 OrElse dy > 3) Then
                Dim node As TreeNode = Me.tvAllocations.GetNodeAt(_DownPoint)
                If node IsNot Nothing Then
                    If node IsNot Me.tvAllocations.SelectedNode Then
                        Me.tvAllocations.SelectedNode = node
                    End If
                    If Not node.Tag Is Nothing AndAlso TypeOf node.Tag Is CostComponent Then
                        ' Only component nodes start a drag; the pool header nodes carry a
                        ' CostPool tag and are skipped.
                        Me.tvAccounts.DoDragDrop("Component:" & CType(node.Tag, CostComponent).id, DragDropEffects.All)
                    End If
                End If
                ' Unlike the accounts tree, the press point is cleared once the threshold is
                ' passed, even when no node was under the press.
                _DownPoint = Point.Empty
            End If
        End If
    End Sub


    ''' <summary>
    ''' Save all (well, just save one)
    ''' </summary>
    Public Sub FileSave()
        ' Exceptions from Save reach the caller, unlike the save on deactivation.
        Services.Model.Save()
    End Sub

    ''' <summary>
    ''' Updates display of current pool members
    ''' </summary>
    Private Sub UpdatePoolDisplay()
        ' The type check keeps the cast from failing on a tab that holds no PoolDetailPanel.
        If Not Me.tbcPools.SelectedTab Is Nothing AndAlso Me.tbcPools.SelectedTab.Controls.Count > 0 AndAlso TypeOf Me.tbcPools.SelectedTab.Controls(0) Is PoolDetailPanel Then
            CType(Me.tbcPools.SelectedTab.Controls(0), PoolDetailPanel).UpdateDisplay()
        End If
        Me.Refresh()
        ' Refresh followed by DoEvents paints the updated panel before the click handler returns.
        Application.DoEvents()
    End Sub

    ''' <summary>
    '''  Handles "Add to Pool Components" showing from accounts list
    ''' </summary>
    Private Sub ctAddAccountToPoolComp_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctAddAccountToPoolComp.Click
        ' Add to pool components
        If Not Me.CurrentPool Is Nothing AndAlso Me.CurrentPool.PoolClass = PoolClassEnum.OverheadPool AndAlso Not Me.tvAccounts.SelectedNode Is Nothing AndAlso Not Me.tvAccounts.SelectedNode.Tag Is Nothing Then
            ' Runs only when the current pool is an overhead pool and the selected account node
            ' carries an account; otherwise the click does nothing.
            Me.CurrentPool.AddPoolComponentFrom(CType(Me.tvAccounts.SelectedNode.Tag, Account))
            UpdatePoolDisplay()
        End If
    End Sub

    ''' <summary>
    '''  Handles "Add to Base Components" showing from accounts list
    ''' </summary>
    Private Sub ctAddAccountToBaseComp_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctAddAccountToBaseComp.Click
        ' Add to base components
        If Not Me.CurrentPool Is Nothing AndAlso Me.CurrentPool.PoolClass = PoolClassEnum.OverheadPool AndAlso Not Me.tvAccounts.SelectedNode Is Nothing AndAlso Not Me.tvAccounts.SelectedNode.Tag Is Nothing Then
            ' Takes the same checks as the pool-component handler but adds to the pool's base
            ' components.
            Me.CurrentPool.AddBaseComponentFrom(CType(Me.tvAccounts.SelectedNode.Tag, Account))
            UpdatePoolDisplay()
        End If
    End Sub

    ''' <summary>
    '''  Handles Add to Pool components from allocations list
    ''' </summary>
    Private Sub ctAddAllocationToPoolComp_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctAddAllocationToPoolComp.Click
        ' Add to pool components
        If Not Me.CurrentPool Is Nothing AndAlso Me.CurrentPool.PoolClass = PoolClassEnum.OverheadPool AndAlso Not Me.tvAllocations.SelectedNode Is Nothing AndAlso TypeOf Me.tvAllocations.SelectedNode.Tag Is CostComponent Then
            ' The type test admits only component nodes, so a selected pool header adds nothing.
            Me.CurrentPool.AddPoolComponentFrom(CType(Me.tvAllocations.SelectedNode.Tag, CostComponent))
            UpdatePoolDisplay()
        End If
    End Sub

    ''' <summary>
    '''  Handles Add to Base components from allocations list
    ''' </summary>
    Private Sub ctAddAllocationToBaseComp_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctAddAllocationToBaseComp.Click
        ' Add to base components
        If Not Me.CurrentPool Is Nothing AndAlso Me.CurrentPool.PoolClass = PoolClassEnum.OverheadPool AndAlso Not Me.tvAllocations.SelectedNode Is Nothing AndAlso TypeOf Me.tvAllocations.SelectedNode.Tag Is CostComponent Then
            ' Takes the same checks as the allocation pool-component handler but targets base
            ' components.
            Me.CurrentPool.AddBaseComponentFrom(CType(Me.tvAllocations.SelectedNode.Tag, CostComponent))
            UpdatePoolDisplay()
        End If
    End Sub

    ''' <summary>
    '''  Handle context menu show for pool
    ''' </summary>
    Private Sub ctxtAccount_Opening(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles ctxtAccount.Opening
        ' Cancelling the menu here matches the condition in the account click handlers, so the
        ' menu appears only when its items can act.
        If Me.CurrentPool Is Nothing OrElse Me.CurrentPool.PoolClass <> PoolClassEnum.OverheadPool Then
            e.Cancel = True
        End If
    End Sub

    ''' <summary>
    '''  Handle context menu show for pool
    ''' </summary>
    Private Sub ctxtAllocation_Opening(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles ctxtAllocation.Opening
        ' Applies the same rule as the account menu, matching the allocation click handlers.
        If Me.CurrentPool Is Nothing OrElse Me.CurrentPool.PoolClass <> PoolClassEnum.OverheadPool Then
            e.Cancel = True
        End If
    End Sub
End Class
