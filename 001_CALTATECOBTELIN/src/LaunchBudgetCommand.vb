' Opens the budget view. If an MDI child named BudgetView is already open, it is shown and
' activated instead. Otherwise the user picks a budget file, which is passed to SetViewCommand. A
' cancelled or empty choice sets a Canceled result.
Imports System.Windows.Forms

<CommandAttribute("LaunchBudget")> _
Public Class LaunchBudgetCommand
    Inherits BaseCommand

    Dim ViewName As String = "BudgetView"
    Dim TypeName As String = "BudgetView"

    Public Overrides Sub OnExecute()
        ' Reusing an open view keeps a second BudgetView from being created.
        If OpenExisting() Then Exit Sub

        Dim BudgetFile As String = ""
        Using dlg As New LaunchBudgetDialog
            If dlg.ShowDialog(Services.Main) = DialogResult.OK Then
                BudgetFile = dlg.BudgetFile
            End If
        End Using

        If String.IsNullOrEmpty(BudgetFile) Then
            _Result = New CommandResult(CommandStatusEnum.Canceled, "", Nothing, Nothing)
            Exit Sub
        End If

        Dim cmd As New SetViewCommand()
        ' Uses the same literal that OpenExisting looks for through ViewName.
        cmd.Name = "BudgetView"
        cmd.Type = "BudgetView"
        cmd.Parameters.Add("BudgetFile", BudgetFile)
        cmd.Execute()


    End Sub

    ''' <summary>
    ''' Compares MDI child form names with ViewName, and brings the first match to the front.
    ''' </summary>
    Private Function OpenExisting() As Boolean
        ' See if a view with the given Name exists
        Dim v As MainForm = My.Forms.MainForm
        Dim Existing As Form = Nothing
        For Each form As Form In v.MdiChildren
            If form.Name = ViewName Then
                Existing = form
                Exit For
            End If
        Next

        ' If the view exists, activate it and exit
        If Existing IsNot Nothing Then
            Existing.Show()
            Existing.Activate()
            Return True
        Else
            Return False
        End If
    End Function


End Class
