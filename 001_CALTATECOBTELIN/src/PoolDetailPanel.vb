''' <summary>
''' Per-pool editor that RateModelEditor places in each pool tab. It lists the pool's pool
''' components and base components. Accounts and allocations dragged from the editor's trees
''' (text "Account:id" or "Component:id") are dropped onto either list, and the context menu removes
''' the selected components. An allocation center has a base value per target pool instead of base
''' components, so for it the base list is replaced by the AllocationCenterBaseEditor and its units.
''' RateModelEditor's own context menus change the pool and then call UpdateDisplay.
''' </summary>
Public Class PoolDetailPanel

    Private _Pool As CostPool

    Public Property Pool() As CostPool
        Get
            Return _Pool
        End Get
        Set(ByVal value As CostPool)
            _Pool = value
            UpdateDisplay()
        End Set
    End Property

    ''' <summary>
    ''' Rebuilds both lists from the pool. With no pool the panel is left empty.
    ''' </summary>
    Public Sub UpdateDisplay()
        lvPoolComponents.Items.Clear()
        lvBaseComponents.Items.Clear()

        If _Pool Is Nothing Then
            lblPool.Text = String.Empty
            Exit Sub
        End If

        lblPool.Text = _Pool.Name & " (" & _Pool.PoolType.ToString & ")"

        FillList(lvPoolComponents, _Pool.PoolComponents)

        If _Pool.PoolClass = PoolClassEnum.AllocationCenter Then
            lblBaseComponents.Text = "Allocation Base"
            lvBaseComponents.Visible = False
            pnlAllocationCenter.Visible = True
            _UpdatingUnits = True
            txtAllocationUnits.Text = _Pool.AllocationUnits
            _UpdatingUnits = False
            AllocationCenterBaseEditor1.Pool = _Pool
        Else
            lblBaseComponents.Text = "Base Components"
            pnlAllocationCenter.Visible = False
            lvBaseComponents.Visible = True
            FillList(lvBaseComponents, _Pool.BaseComponents)
        End If
    End Sub

    Private Sub FillList(ByVal List As ListView, ByVal Components As CostComponentList)
        List.BeginUpdate()
        For Each Comp As CostComponent In Components
            Dim Item As New ListViewItem(Comp.Name)
            Item.SubItems.Add(SourceText(Comp))
            Item.Tag = Comp
            List.Items.Add(Item)
        Next
        List.EndUpdate()
    End Sub

    Private Function SourceText(ByVal Comp As CostComponent) As String
        Select Case Comp.SourceType
            Case ComponentSourceEnum.Account
                Return "Account"
            Case ComponentSourceEnum.Component
                Return "Allocation"
            Case Else
                Return Comp.SourceType.ToString
        End Select
    End Function

#Region "Allocation units"

    Private _UpdatingUnits As Boolean

    Private Sub txtAllocationUnits_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtAllocationUnits.TextChanged
        ' The text is written back as it is typed, so a save on deactivation keeps it. Filling the
        ' box in UpdateDisplay writes nothing.
        If _UpdatingUnits OrElse _Pool Is Nothing Then Exit Sub
        _Pool.AllocationUnits = txtAllocationUnits.Text
        AllocationCenterBaseEditor1.UpdateAllocationUnits()
    End Sub

#End Region

#Region "Drag and drop"

    ''' <summary>
    ''' The account or component named by the dragged text, or Nothing for any other data.
    ''' </summary>
    Private Function GetDropSource(ByVal Data As IDataObject) As Object
        If Not Data.GetDataPresent(GetType(String)) Then Return Nothing

        Dim Text As String = CStr(Data.GetData(GetType(String)))
        If Text.StartsWith("Account:") Then
            Return Services.Model.Accounts.Find(Text.Substring("Account:".Length))
        ElseIf Text.StartsWith("Component:") Then
            Return Services.Model.FindComponent(Text.Substring("Component:".Length))
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' A drop is offered only where the pool accepts the source, by the same rule the pool's Add
    ''' methods apply.
    ''' </summary>
    Private Sub Components_DragOver(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles lvPoolComponents.DragEnter, lvPoolComponents.DragOver, lvBaseComponents.DragEnter, lvBaseComponents.DragOver
        e.Effect = DragDropEffects.None
        If _Pool Is Nothing Then Exit Sub

        Dim Source As Object = GetDropSource(e.Data)
        If TypeOf Source Is Account Then
            If _Pool.CanCreateComponentFrom(CType(Source, Account)) Then e.Effect = DragDropEffects.Copy
        ElseIf TypeOf Source Is CostComponent Then
            If _Pool.CanCreateComponentFrom(CType(Source, CostComponent)) Then e.Effect = DragDropEffects.Copy
        End If
    End Sub

    ''' <summary>
    ''' Dropping on the pool list adds a pool component, on the base list a base component. A
    ''' source already in that list is not added twice.
    ''' </summary>
    Private Sub Components_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles lvPoolComponents.DragDrop, lvBaseComponents.DragDrop
        If _Pool Is Nothing Then Exit Sub

        Dim Source As Object = GetDropSource(e.Data)
        If TypeOf Source Is Account Then
            If sender Is lvPoolComponents Then
                _Pool.AddPoolComponentFrom(CType(Source, Account))
            Else
                _Pool.AddBaseComponentFrom(CType(Source, Account))
            End If
        ElseIf TypeOf Source Is CostComponent Then
            If sender Is lvPoolComponents Then
                _Pool.AddPoolComponentFrom(CType(Source, CostComponent))
            Else
                _Pool.AddBaseComponentFrom(CType(Source, CostComponent))
            End If
        End If
        UpdateDisplay()
    End Sub

#End Region

#Region "Removing components"

    Private Function ContextList() As ListView
        Return TryCast(ctxtComponent.SourceControl, ListView)
    End Function

    Private Sub ctxtComponent_Opening(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles ctxtComponent.Opening
        ' The menu opens only over a list with a selection.
        If _Pool Is Nothing OrElse ContextList() Is Nothing OrElse ContextList.SelectedItems.Count = 0 Then
            e.Cancel = True
        End If
    End Sub

    Private Sub ctRemoveComponent_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctRemoveComponent.Click
        RemoveSelected(ContextList)
    End Sub

    Private Sub Components_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles lvPoolComponents.KeyDown, lvBaseComponents.KeyDown
        If e.KeyCode = Keys.Delete Then
            RemoveSelected(CType(sender, ListView))
        End If
    End Sub

    ''' <summary>
    ''' Removing a base component also removes, from the other pools, the allocations built on it
    ''' (BaseComponentList does that), so the removal is confirmed first.
    ''' </summary>
    Private Sub RemoveSelected(ByVal List As ListView)
        If _Pool Is Nothing OrElse List Is Nothing OrElse List.SelectedItems.Count = 0 Then Exit Sub

        If MessageBox.Show("Remove the selected components from " & _Pool.ShortName & "?", "Remove Components", MessageBoxButtons.YesNo, MessageBoxIcon.Question) <> DialogResult.Yes Then
            Exit Sub
        End If

        Dim Components As New List(Of CostComponent)
        For Each Item As ListViewItem In List.SelectedItems
            Components.Add(CType(Item.Tag, CostComponent))
        Next
        For Each Comp As CostComponent In Components
            If List Is lvPoolComponents Then
                _Pool.PoolComponents.Remove(Comp)
            Else
                _Pool.BaseComponents.Remove(Comp)
            End If
        Next
        UpdateDisplay()
    End Sub

#End Region

End Class
