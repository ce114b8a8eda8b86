''' <summary>
''' Single-account chooser shown in a toolbar popup, the account counterpart of SingleJobPicker.
''' It lists the model's expense accounts (cost of goods sold, expense and other expense) as a
''' tree under their parents; ticking one account unticks the previous one.
''' </summary>
Public Class ExpenseAccountPicker

    Public Event CloseUp(sender As Object, e As EventArgs)
#Region "Properties"
    Private _Model As CostModel
    Public Property Model As CostModel
        Get
            ' With no model assigned, the shared Services.Model is used.
            If _Model Is Nothing Then
                Return Services.Model
            Else
                Return _Model
            End If
        End Get
        Set(value As CostModel)
            _Model = value
        End Set
    End Property

    Private _SelectedAccount As Account
    ''' <summary>
    ''' Returning False keeps the designer from writing SelectedAccount into generated code.
    ''' </summary>
    Public Function ShouldSerializeSelectedAccount() As Boolean
        Return False
    End Function
    <System.ComponentModel.Browsable(True)> _
    Public Property SelectedAccount As Account
        Get
            Return _SelectedAccount
        End Get
        Set(value As Account)
            _SelectedAccount = value
        End Set
    End Property
#End Region

#Region "Methods"

    Private Sub ExpenseAccountPicker_Load(sender As Object, e As EventArgs) Handles Me.Load
        If Me.DesignMode Then Return
        LoadAccounts()

    End Sub

    Public Sub LoadAccounts()
        tv.Nodes.Clear()
        _SelectedNode = Nothing

        ' Only top-level accounts are tested for the expense class; sub-accounts follow their
        ' parent, in model order.
        For Each item As Account In Model.Accounts
            If item.AccountClass = AccountClassEnum.Expense Then
                AddAccount(item)
            End If
        Next

        If _SelectedNode IsNot Nothing Then
            _SelectedNode.EnsureVisible()
        End If
    End Sub

    Private _SelectedNode As TreeNode
    Private Sub AddAccount(Account As Account, Optional tParent As TreeNode = Nothing)
        ' An inactive account hides its whole subtree unless inactive accounts are shown.
        If Account.IsActive = True OrElse chkInactive.Checked = True Then
            Dim t As New TreeNode
            t.Text = Account.Name
            t.Tag = Account
            If Account.IsActive Then
                t.ForeColor = Color.Black
            Else
                t.ForeColor = Color.Gray
            End If
            ' Accounts are matched by id, so an account of another copy of the model (a budget's
            ' model) still finds its node.
            If SelectedAccount IsNot Nothing AndAlso SelectedAccount.id = Account.id Then
                t.Checked = True
                _SelectedNode = t
            End If

            If tParent Is Nothing Then
                tv.Nodes.Add(t)
            Else
                tParent.Nodes.Add(t)
            End If

            For Each a As Account In Account.Accounts
                AddAccount(a, t)
            Next
        End If

    End Sub

    Private Sub lnkClose_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles lnkClose.LinkClicked
        RaiseEvent CloseUp(Me, EventArgs.Empty)
    End Sub

    Private Sub tv_AfterCheck(sender As Object, e As System.Windows.Forms.TreeViewEventArgs) Handles tv.AfterCheck
        ' Checked set from code raises AfterCheck with Unknown action, so only user ticks change the
        ' selection and unticking the previous node does not re-enter this logic.
        If e.Action = TreeViewAction.ByKeyboard OrElse e.Action = TreeViewAction.ByMouse Then
            If _SelectedNode IsNot Nothing AndAlso _SelectedNode IsNot e.Node Then
                _SelectedNode.Checked = False
            End If
            ' Unticking the ticked account leaves no account selected.
            If e.Node.Checked Then
                _SelectedNode = e.Node
                _SelectedAccount = e.Node.Tag
            Else
                _SelectedNode = Nothing
                _SelectedAccount = Nothing
            End If
        End If
    End Sub

    Private Sub chkInactive_CheckedChanged(sender As Object, e As EventArgs) Handles chkInactive.CheckedChanged
        LoadAccounts()
    End Sub
#End Region

End Class
