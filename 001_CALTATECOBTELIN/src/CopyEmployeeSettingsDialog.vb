' Copies chosen fields from one source employee onto any number of other employees checked in a
' list. LoadEmployees fills the list with every employee except the source. CheckState enables OK
' only when at least one setting box and at least one employee are checked, and each setting
' checkbox and list check change calls it. On OK, DoUpdate builds one parameterized UPDATE from
' the checked settings and runs it once per checked employee inside a single transaction. Budget
' and SourceEmpRow must be set before the form loads.
Imports System.Data.SQLite
Imports System.Text

Public Class CopyEmployeeSettingsDialog
    Public Property Budget As Budget

    Public Property SourceEmpRow As DataRow

    Private Sub LoadEmployees()


        ' Each item's Tag holds its EmployeeId, so the selected Id is kept here and reselected
        ' after the list is rebuilt.
        Dim prevEmpId As String = ""
        If lv.SelectedItems.Count > 0 Then
            prevEmpId = lv.SelectedItems(0).Tag
        End If

        ' Clear also removes the columns, which is why they are added again below.
        lv.Clear()
        lv.Columns.Add("Employee")  ' employee name goes in this column
        lv.Columns.Add("Title")     ' Title goes in this column 
        lv.CheckBoxes = True

        For Each row In Budget.EmployeeTable.Rows
            ' don't include the source employee in the list (prevents illogical transactions)
            If String.Compare(row("EmployeeId"), SourceEmpRow("EmployeeId")) <> 0 Then
                Dim item As ListViewItem = lv.Items.Add(DBUtil.GetRowValue(row, "Name", ""))
                item.SubItems.Add(DBUtil.GetRowValue(row, "Title", ""))
                item.Tag = DBUtil.GetRowValue(row, "EmployeeId", "")
                If item.Tag = prevEmpId Then
                    item.Selected = True
                End If
            End If
        Next

        lv.Columns(0).AutoResize(ColumnHeaderAutoResizeStyle.ColumnContent)
        lv.Columns(1).Width = -2 ' autofit (probably won't be bigger than first column)
        ' The list is sorted by the first column with EmployeeNameComparer before the fallback
        ' selection below.
        Dim sorter As New ListViewColumnSorter(lv, 0)
        sorter.SetColumnComparer(0, New EmployeeNameComparer())
        lv.Sort()

        ' On first load, or when the previously selected employee is no longer listed, the top
        ' item of the sorted list is selected.
        If lv.Items.Count > 0 AndAlso lv.SelectedItems.Count = 0 Then
            lv.Items(0).Selected = True
        End If


    End Sub

    Private Sub CopyEmployeeSettingsDialog_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        LoadEmployees()

        lblSourceName.Text = DBUtil.GetRowValue(SourceEmpRow, "Name", "")
        CheckState()

    End Sub

    Private Sub lnkSelectAll_LinkClicked(sender As System.Object, e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lnkSelectAll.LinkClicked
        For Each item As ListViewItem In lv.Items
            item.Checked = True
        Next

        CheckState()
    End Sub

    Private Sub lnkClearAll_LinkClicked(sender As System.Object, e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lnkClearAll.LinkClicked
        For Each item As ListViewItem In lv.Items
            item.Checked = False
        Next

        CheckState()
    End Sub

    Private Sub lv_ItemChecked(sender As Object, e As System.Windows.Forms.ItemCheckedEventArgs) Handles lv.ItemChecked
        CheckState()
    End Sub

    Private Sub cmdOK_Click(sender As System.Object, e As System.EventArgs) Handles cmdOK.Click
        ' A False result means nothing was written, so the dialog reports Cancel.
        If DoUpdate() Then
            Me.DialogResult = Windows.Forms.DialogResult.OK
        Else
            Me.DialogResult = Windows.Forms.DialogResult.Cancel
        End If

        Me.Close()
    End Sub

    ''' <summary>
    ''' Returns False without touching the database when no setting box is checked, True after a
    ''' commit, and rethrows after a rollback.
    ''' </summary>
    Private Function DoUpdate() As Boolean
        CheckState()

        Dim cmd As New SQLiteCommand
        If chkTitle.Checked Then cmd.Parameters.AddWithValue("Title", DBUtil.GetRowValue(SourceEmpRow, "Title", ""))
        If chkSupervisor.Checked Then cmd.Parameters.AddWithValue("SupervisorId", DBUtil.GetRowValue(SourceEmpRow, "SupervisorId", ""))
        If chkState.Checked Then cmd.Parameters.AddWithValue("State", DBUtil.GetRowValue(SourceEmpRow, "State", ""))
        ' BasePay and Hourly are copied together as one setting, with Hourly defaulting to 0 when
        ' missing.
        If chkPayRate.Checked Then
            cmd.Parameters.AddWithValue("BasePay", DBUtil.GetRowValue(SourceEmpRow, "BasePay", 0D))
            cmd.Parameters.AddWithValue("Hourly", DBUtil.GetRowValue(SourceEmpRow, "Hourly", 0))
        End If
        If chkPrimaryJob.Checked Then cmd.Parameters.AddWithValue("PrimaryJob", DBUtil.GetRowValue(SourceEmpRow, "PrimaryJob", ""))

        ' Parameter names double as column names. With Title and State checked, the text becomes
        ' "update Employees set Title=@Title, State=@State where EmployeeId=@EmployeeId;".
        If cmd.Parameters.Count = 0 Then Return False

        Dim sql As New StringBuilder
        sql.Append("update Employees set ")
        For i = 0 To cmd.Parameters.Count - 1
            If i > 0 Then sql.Append(", ")
            sql.AppendFormat("{0}=@{0}", cmd.Parameters(i).ParameterName)
        Next
        sql.Append(" where EmployeeId=@EmployeeId;")

        ' EmployeeId is added after the SET loop so it is not written as a column, and its value
        ' is filled per employee.
        cmd.Parameters.Add("EmployeeId", DbType.String)
        cmd.CommandText = sql.ToString

        Dim tran As SQLiteTransaction = Budget.Connection.BeginTransaction
        cmd.Connection = Budget.Connection
        cmd.Transaction = tran
        ' The command is prepared once and reused, with only EmployeeId changing on each pass.
        cmd.Prepare()

        Try
            ' Any failing row rolls back the whole transaction, so either every checked employee
            ' is updated or none is.
            For Each item As ListViewItem In lv.CheckedItems
                cmd.Parameters("EmployeeId").Value = item.Tag
                cmd.ExecuteNonQuery()
            Next
            tran.Commit()
            Return True
        Catch ex As Exception
            tran.Rollback()
            Throw ex
        Finally
            tran.Dispose()
            cmd.Dispose()
        End Try
    End Function

    Private Sub cmdCancel_Click(sender As System.Object, e As System.EventArgs) Handles cmdCancel.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub CheckState()
        Dim checked As Boolean = False

        ' Each control in gbSettings is treated as a setting checkbox, and any checked one counts.
        For Each cb As CheckBox In gbSettings.Controls
            If cb.Checked Then
                checked = True
                Exit For
            End If
        Next
        ' Unchecks the employee who supervises the source, so copying SupervisorId never makes
        ' someone their own supervisor. Unchecking raises ItemChecked, which calls CheckState
        ' again; that second pass finds the item already unchecked.
        If chkSupervisor.Checked Then
            ' make sure the supervisor being copied is not checked for editing. No employee supervises himself!
            Dim employeeId As String = DBUtil.GetRowValue(SourceEmpRow, "SupervisorId", "")
            If Not String.IsNullOrEmpty(employeeId) Then
                For Each item As ListViewItem In lv.Items
                    If item.Tag = employeeId Then
                        item.Checked = False
                    End If
                Next
            End If
        End If

        ' OK needs both a chosen setting and a target employee. This is read after the supervisor
        ' uncheck above, so removing the only target also disables OK.
        checked = checked AndAlso lv.CheckedItems.Count > 0

        cmdOK.Enabled = checked
    End Sub

    Private Sub chkTitle_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles chkTitle.CheckedChanged
        CheckState()
    End Sub

    Private Sub chkSupervisor_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles chkSupervisor.CheckedChanged
        CheckState()
    End Sub

    Private Sub chkPayRate_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles chkPayRate.CheckedChanged
        CheckState()
    End Sub

    Private Sub chkState_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles chkState.CheckedChanged
        CheckState()
    End Sub

    Private Sub chkPrimaryJob_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles chkPrimaryJob.CheckedChanged
        CheckState()
    End Sub
End Class
