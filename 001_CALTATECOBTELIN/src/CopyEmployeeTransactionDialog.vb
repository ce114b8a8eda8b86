' A dialog that copies one budget entry to other employees. LoadEmployees fills a checkbox list
' with every employee except the source one, tagging each item with its EmployeeId. CheckState
' keeps OK enabled only while some item is checked. On OK, DoUpdate builds one parameterised
' insert from the source entry row and runs it once per checked employee inside a single SQLite
' transaction. Budget, SourceEmployeeRow and SourceEntryRow must be set before the form loads,
' because Load reads all three.
Imports System.Text
Imports System.Data.SQLite

Public Class CopyEmployeeTransactionDialog

    Private _Budget As Budget
    Private _SourceEmployeeRow As DataRow
    Private _SourceEntryRow As DataRow

    Private Sub LoadEmployees()

        ' Holds the EmployeeId tag of the current selection so it can be reselected after the list
        ' is rebuilt; it stays empty when nothing is selected.
        Dim selected As String = ""

        If lv.SelectedItems.Count > 0 Then
            selected = lv.SelectedItems(0).Tag
        End If

        ' Clear removes the columns as well as the items, which is why both columns are added
        ' again below.
        lv.Clear()

        lv.Columns.Add("Employee")
        lv.Columns.Add("Title")
        lv.CheckBoxes = True

        For Each row In Budget.EmployeeTable.Rows

            ' Do not permit copying an expenditure tranasction to the same person

            If String.Compare(row("EmployeeId"), SourceEmployeeRow("EmployeeId")) = 0 Then
                ' Matching is by EmployeeId string, so the source employee never appears as a copy
                ' target.
                Continue For
            End If

            Dim LvItem = lv.Items.Add(DBUtil.GetRowValue(Of String)(row, "Name", ""))

            LvItem.SubItems.Add(DBUtil.GetRowValue(Of String)(row, "Title", ""))
            LvItem.Tag = DBUtil.GetRowValue(Of String)(row, "EmployeeId", "")

            If LvItem.Tag = selected Then
                LvItem.Selected = True
            End If

        Next

        lv.Columns(0).AutoResize(ColumnHeaderAutoResizeStyle.ColumnContent)

        ' A width of -2 makes the last column size to its header and fill the remaining width.
        lv.Columns(1).Width = -2

        ' Set up a column sorter for list view but be sure to set the comparer AFTER you
        ' have done the auto resizing otherwise this will cause an infinite loop during
        ' resizing (weird, eh?)

        Dim column_sorter As New ListViewColumnSorter(lv, 0)

        column_sorter.SetColumnComparer(0, New EmployeeNameComparer)

        lv.Sort()

        ' When there was no prior selection, or the old selection is gone, the first name after
        ' sorting becomes selected.
        If lv.Items.Count > 0 AndAlso lv.SelectedItems.Count = 0 Then
            lv.Items(0).Selected = True
        End If

    End Sub

    Private Sub CopyEmployeeTransactionDialog_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        LoadEmployees()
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

    Private Sub cmdOK_Click(sender As System.Object, e As System.EventArgs) Handles cmdOK.Click

        ' DoUpdate returns False only when no parameters were built. An exception from it leaves
        ' this handler before Close, so the dialog stays open.
        If DoUpdate() Then
            DialogResult = DialogResult.OK
        Else
            DialogResult = DialogResult.Cancel
        End If

        Close()
    End Sub

    Private Function DoUpdate() As Boolean

        ' The list of fields of the entry table which we will copy from the 
        ' source record.

        Dim CopyFields() As String = {"EntryId", _
                                      "AccountId", _
                                      "JobId", _
                                      "EmployeeId", _
                                      "Excluded", _
                                      "Unit", _
                                      "Quantity", _
                                      "Rate", _
                                      "Description"}

        ' Build the insert statement and the corresponding command parameters

        Dim sbSqlStatement As New StringBuilder
        ' The values are positional, so CopyFields must list every Entries column in table order,
        ' giving "insert into Entries values ( @EntryId,@AccountId,...,@Description);".
        sbSqlStatement.Append("insert into Entries values ( ")

        Using cmd As New SQLiteCommand

        Dim iCount As Integer = 0

        For Each sFieldName In CopyFields
                ' Each source value is bound once here; the insert loop later overwrites only
                ' EntryId and EmployeeId.
                cmd.Parameters.AddWithValue(sFieldName, SourceEntryRow(sFieldName))
                If iCount > 0 Then
                    sbSqlStatement.Append(",")
                End If
                sbSqlStatement.AppendFormat("@{0}", sFieldName)
                iCount += 1
        Next
        sbSqlStatement.Append(");")

        ' If there were no fields to update then just return false

        If cmd.Parameters.Count = 0 Then
            Return False
        End If

        cmd.CommandText = sbSqlStatement.ToString

        ' Add each entry for the selected employees

        Dim tr As SQLiteTransaction
        ' One transaction covers all inserts, so either every checked employee gets the copy or,
        ' after a failure, none does.
        tr = Budget.Connection.BeginTransaction

        cmd.Connection = Budget.Connection
        cmd.Transaction = tr

        ' Optimization

        cmd.Prepare()

        Try
            For Each Item As ListViewItem In lv.CheckedItems
                ' Each copy gets a fresh id so that no copy reuses the source entry's EntryId.
                cmd.Parameters("EntryId").Value = StringUtil.NewId()
                cmd.Parameters("EmployeeId").Value = Item.Tag
                cmd.ExecuteNonQuery()
            Next
            tr.Commit()
            Return True
        Catch ex As Exception
            tr.Rollback()
            Throw ex
        End Try
        End Using

    End Function

    Private Sub cmdCancel_Click(sender As System.Object, e As System.EventArgs) Handles cmdCancel.Click
        DialogResult = DialogResult.Cancel
        Close()
    End Sub

    Private Sub CheckState()
        ' Called after every check change and after load, so OK stays disabled until at least one
        ' employee is checked.
        cmdOK.Enabled = lv.CheckedItems.Count > 0
    End Sub

    Private Sub lv_ItemChecked(sender As Object, e As System.Windows.Forms.ItemCheckedEventArgs) Handles lv.ItemChecked
        CheckState()
    End Sub

    Public Property Budget As Budget
        Get
            Return _Budget
        End Get
        Set(value As Budget)
            _Budget = value
        End Set
    End Property

    ''' <summary>
    ''' Only its EmployeeId column is read, and only to leave that employee out of the list.
    ''' </summary>
    Public Property SourceEmployeeRow As DataRow
        Get
            Return _SourceEmployeeRow
        End Get
        Set(value As DataRow)
            _SourceEmployeeRow = value
        End Set
    End Property

    ''' <summary>
    ''' Must contain every column named in CopyFields, because DoUpdate indexes the row by each of
    ''' those names.
    ''' </summary>
    Public Property SourceEntryRow As DataRow
        Get
            Return _SourceEntryRow
        End Get
        Set(value As DataRow)
            _SourceEntryRow = value
        End Set
    End Property
End Class
