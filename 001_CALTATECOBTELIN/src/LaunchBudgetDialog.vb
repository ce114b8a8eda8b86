' Lets the user open, copy, delete or create a budget file for the current company, and hands the
' chosen path back through BudgetFile with a DialogResult of OK. On load, the list is filled from
' BudgetManager.GetBudgets, with each row showing a budget name and keeping its file path in the
' Tag, and a default budget year is proposed. Every option, selection or year change runs
' CheckState, which enables the controls and the OK button to match. OK runs the action for the
' checked option, and the dialog closes only when that action returns True, so BudgetFile is
' meaningful only after an OK result.
Imports System.IO
Imports System.Windows.Forms

Public Class LaunchBudgetDialog
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Holds the path set by the last successful action; a failed copy resets it to an empty
    ''' string.
    ''' </summary>
    Private _BudgetFile As String
    ''' <summary>
    ''' Maps each budget file path to its display name, as returned by GetBudgets; LoadCopy checks
    ''' new names against the values so a copy never repeats an existing name.
    ''' </summary>
    Private ExistingBudgets As Dictionary(Of String, String)

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    Public Property BudgetFile As String
        Get
            Return _BudgetFile
        End Get
        Set(value As String)
            _BudgetFile = value
        End Set
    End Property

    Private Sub LaunchBudgetDialog_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        Me.Icon = My.Resources.budget
        LoadBudgets()
    End Sub

    ''' <summary>
    ''' Rebuilds the list from scratch, so calling it again does not duplicate rows, then picks the
    ''' Existing option when budgets exist and New otherwise.
    ''' </summary>
    Private Function LoadBudgets() As Integer
        Dim manager As New BudgetManager()
        Dim BaseName As String = Services.Model.Company.Filename
        Dim Path As String = IO.Path.GetDirectoryName(BaseName)
        Dim FileMatch As String = IO.Path.GetFileName(BaseName & ".OBTELINBudget_*.xml")
        lvBudgets.Clear()
        lvBudgets.Columns.Clear()
        lvBudgets.Columns.Add("Budget")
        lvBudgets.MultiSelect = False
        lvBudgets.FullRowSelect = True
        ExistingBudgets = manager.GetBudgets(Services.Model)
        For Each kv In ExistingBudgets
            AddListViewItem(kv.Value, kv.Key)
        Next
        ' Sizes the single column to roughly the list's width so the names fill the row.
        lvBudgets.Columns(0).Width = lvBudgets.Width - 4
        ' Preselecting the first row lets CheckState enable OK straight away for the Existing
        ' option.
        If (lvBudgets.Items.Count > 0) Then
            lvBudgets.Items(0).Selected = True
            optExisting.Checked = True
        Else
            optNew.Checked = True
        End If
        ' A year already in the box is kept, and only an empty box gets a proposal.
        If String.IsNullOrEmpty(txtBudgetYear.Text) Then
            Dim Range As DateRange = Services.Main.LastReportDate
            ' A missing range or an end left at Date.MinValue or Date.MaxValue counts as no usable
            ' report; a report ending 31 Dec 2024 proposes 2025.
            If Range IsNot Nothing AndAlso Range.[End] > Date.MinValue AndAlso Range.[End] < Date.MaxValue Then
                txtBudgetYear.Text = Range.End.Year + 1
            Else
                ' Without a report date, January to March propose the current year and April
                ' onward the next, so February 2025 gives 2025 and May 2025 gives 2026.
                If Date.Now.Month < 4 Then
                    txtBudgetYear.Text = Date.Now.Year
                Else
                    txtBudgetYear.Text = Date.Now.Year + 1
                End If
            End If
        End If
    End Function

    ''' <summary>
    ''' LoadExisting, LoadCopy and DeleteBudget read the name back from Text and the path from Tag.
    ''' </summary>
    Private Function AddListViewItem(ByVal BudgetName As String, ByVal BudgetFile As String) As ListViewItem
        Dim item As New ListViewItem()
        item.Text = BudgetName
        item.Tag = BudgetFile
        lvBudgets.Items.Add(item)
        Return item
    End Function

    ''' <summary>
    ''' Existing, Copy and Delete need at least one row; OK needs a valid year for New, or a
    ''' selected row for every other option.
    ''' </summary>
    Private Sub CheckState()
        If lvBudgets.Items.Count > 0 Then
            optExisting.Enabled = True
            optCopy.Enabled = True
            optDelete.Enabled = True
        Else
            optExisting.Enabled = False
            optCopy.Enabled = False
            optDelete.Enabled = False
        End If
        If optNew.Checked Then
            lblBudgetYear.Enabled = True
            txtBudgetYear.Enabled = True
            cmdOK.Enabled = (GetBudgetYear() > 0)
        Else
            lblBudgetYear.Enabled = False
            txtBudgetYear.Enabled = False
            cmdOK.Enabled = (lvBudgets.SelectedItems.Count > 0)
        End If
    End Sub
    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub chkCreate_CheckedChanged(sender As Object, e As EventArgs)
        CheckState()
    End Sub

    Private Sub chkCopy_CheckedChanged(sender As Object, e As EventArgs)
        CheckState()
    End Sub

    ''' <summary>
    ''' Double-click is a shortcut that applies only to the Existing option.
    ''' </summary>
    Private Sub lvBudgets_DoubleClick(sender As Object, e As EventArgs) Handles lvBudgets.DoubleClick
        If optExisting.Checked AndAlso lvBudgets.SelectedItems.Count > 0 Then
            If LoadExisting() Then
                Me.DialogResult = System.Windows.Forms.DialogResult.OK
                Me.Close()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Unchecks every row and then checks only the selected one, so the check marks mirror the
    ''' selection.
    ''' </summary>
    Private Sub lvBudgets_SelectedIndexChanged(sender As Object, e As EventArgs) Handles lvBudgets.SelectedIndexChanged
        For Each item As ListViewItem In lvBudgets.CheckedItems
            item.Checked = False
        Next
        If lvBudgets.SelectedItems.Count > 0 Then
            lvBudgets.SelectedItems(0).Checked = True
        End If
        CheckState()
    End Sub

    Private Sub optExisting_CheckedChanged(sender As Object, e As EventArgs) Handles optExisting.CheckedChanged
        CheckState()
    End Sub

    Private Sub optCopy_CheckedChanged(sender As Object, e As EventArgs) Handles optCopy.CheckedChanged
        CheckState()
    End Sub

    Private Sub optNew_CheckedChanged(sender As Object, e As EventArgs) Handles optNew.CheckedChanged
        CheckState()
    End Sub

    Private Sub txtBudgetYear_TextChanged(sender As Object, e As EventArgs) Handles txtBudgetYear.TextChanged
        CheckState()
    End Sub

    ''' <summary>
    ''' Returns 0 for text that is not a number or lies outside 1900 to 3000, and CheckState reads 0
    ''' as invalid; "99" gives 0 and "2025" gives 2025.
    ''' </summary>
    Private Function GetBudgetYear() As Integer
        Dim Year As Integer = 0
        If Integer.TryParse(txtBudgetYear.Text, Year) AndAlso Year >= 1900 AndAlso Year <= 3000 Then
            Return Year
        End If
        Return 0
    End Function

    ''' <summary>
    ''' Only the checked option's action runs; when it returns False the dialog stays open so the
    ''' user can try again.
    ''' </summary>
    Private Sub cmdOK_Click(sender As Object, e As EventArgs) Handles cmdOK.Click
        Dim [Continue] As Boolean = False
        If optExisting.Checked Then
            [Continue] = LoadExisting()
        ElseIf optCopy.Checked Then
            [Continue] = LoadCopy()
        ElseIf optNew.Checked Then
            [Continue] = CreateNew()
        ElseIf optDelete.Checked Then
            [Continue] = DeleteBudget()
        End If
        If [Continue] Then
            Me.DialogResult = System.Windows.Forms.DialogResult.OK
            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' Only records the selected row's path and does not open the file.
    ''' </summary>
    Private Function LoadExisting() As Boolean
        If lvBudgets.SelectedItems.Count <= 0 Then
            Return False
        End If
        BudgetFile = lvBudgets.SelectedItems(0).Tag
        Return True
    End Function

    ''' <summary>
    ''' Picks an unused display name and a file name not on disk, copies the file, then writes the
    ''' new name into the copy's Settings table.
    ''' </summary>
    Private Function LoadCopy() As Boolean
        If lvBudgets.SelectedItems.Count <= 0 Then
            Return False
        End If
        Dim SourceFile As String = lvBudgets.SelectedItems(0).Tag
        Dim SourceName As String = lvBudgets.SelectedItems(0).Text
        Dim CopyName As String = GetCopyName(SourceName)
        ' "Plan" becomes "Plan - Copy", then "Plan - Copy (2)" and so on until no existing budget
        ' has that name.
        Do While ExistingBudgets.ContainsValue(CopyName)
            CopyName = GetCopyName(CopyName)
        Loop
        'Construct file name for the copy
        Dim Path As String = IO.Path.GetDirectoryName(SourceFile)
        Dim Extension As String = IO.Path.GetExtension(SourceFile)
        Dim SourceBase As String = IO.Path.GetFileNameWithoutExtension(SourceFile)
        ' The file name is made unique on its own, so it can carry a different copy number from
        ' the display name.
        Dim CopyBase As String = GetCopyName(SourceBase)
        Dim TargetFile As String = IO.Path.Combine(Path, CopyBase & Extension)
        ' Steps past files already on disk so File.Copy never targets an existing file.
        Do While File.Exists(TargetFile)
            CopyBase = GetCopyName(CopyBase)
            TargetFile = IO.Path.Combine(Path, CopyBase & Extension)
        Loop
        Try
            File.Copy(SourceFile, TargetFile)
            Using conn = DBUtil.OpenConnection(TargetFile, False)
                Dim UpdatedName = CStr(DBUtil.GetScalar(conn, "select Value from Settings where Name='BudgetName';"))
                ' Inserts or replaces the BudgetName row; single quotes are doubled so the name
                ' stays inside the SQL string literal.
                DBUtil.ExecNonQuery(conn, "insert or replace into Settings values ('BudgetName', '{0}');", CopyName.Replace("'", "''"))
                conn.Close()
            End Using
            BudgetFile = TargetFile
            Return True
        Catch ex As Exception
            ' Clears the path so nothing from the failed copy is handed back to the caller.
            BudgetFile = ""
            ExceptionManager.ShowError(ex, "Can't create a new budget file at: {0}", TargetFile)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Returns False on every path, so the dialog stays open after a delete and the user can keep
    ''' working with the list.
    ''' </summary>
    Private Function DeleteBudget() As Boolean
        If lvBudgets.SelectedItems.Count = 0 Then
            Return False
        End If
        Dim Name As String = lvBudgets.SelectedItems(0).Text
        Dim File As String = lvBudgets.SelectedItems(0).Tag
        ' Nothing is done when the row has no path or the file is already gone.
        If String.IsNullOrEmpty(File) OrElse IO.File.Exists(File) = False Then
            Return False
        End If
        If MessageBox.Show(String.Format(My.Resources.PromptDeleteBudget, Name), "Delete Budget", MessageBoxButtons.YesNo) <> DialogResult.Yes Then
            Return False
        End If
        Try
            IO.File.Delete(File)
            lvBudgets.SelectedItems(0).Remove()
            ' Re-runs CheckState so Existing, Copy and Delete turn off once the last row is
            ' removed.
            CheckState()
            Return False
        Catch ex As Exception
            ExceptionManager.ShowError(ex)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' "Plan" gives "Plan - Copy", "Plan - Copy" gives "Plan - Copy (2)" and "Plan - Copy (2)"
    ''' gives "Plan - Copy (3)"; if the number in parentheses does not parse, the copy number starts
    ''' again at 2.
    ''' </summary>
    Private Function GetCopyName(ByVal Input As String) As String
        Dim Result As String
        Dim Dash As Integer = Input.IndexOf(" - Copy")
        If Dash > 0 Then
            Dim Base As String = Input.Substring(0, Dash)
            Dim Sequence As Integer = 2
            Dim Number As String = ""
            Dim Tick As Integer = Input.IndexOf("(", Dash + 6)
            If Tick > 0 Then
                Dim Tick2 As Integer = Input.IndexOf(")", Tick + 1)
                If Tick2 > 0 Then
                    Number = Input.Substring(Tick + 1, Tick2 - Tick - 1)
                Else
                    ' With no closing parenthesis, everything after the opening one is read as the
                    ' number.
                    Number = Input.Substring(Tick + 1, Input.Length - Tick - 1)
                End If
                If Integer.TryParse(Number, Sequence) Then
                    Sequence += 1
                Else
                    Sequence = 2
                End If
            End If
            Result = Base & " - Copy (" & Sequence & ")"
        Else
            Result = Input & " - Copy"
        End If
        Return Result
    End Function

    ''' <summary>
    ''' The sequence number is the first one free on disk for the year, and the name and path are
    ''' both built from it.
    ''' </summary>
    Private Function CreateNew() As Boolean
        Try
            Dim manager As New BudgetManager()
            Dim BudgetYear As Integer = GetBudgetYear()
            Dim BudgetSequence As Integer = GetBudgetSequence(BudgetYear)
            Dim Name As String = FormatName(BudgetYear, BudgetSequence)
            Dim Id As String = FormatId(BudgetYear, BudgetSequence)
            Dim Path As String = GetBudgetPath(BudgetYear, BudgetSequence)
            If Services.Model.Company.FiscalYearStart <= 0 Then
                Services.Model.Company.FiscalYearStart = 1
            End If
            ' For budget year 2025 with FiscalYearEnd 6, dtFiscalEnd is 1 Jul 2025, the current
            ' year runs 1 Jul 2024 to 30 Jun 2025 and the previous year 1 Jul 2023 to 30 Jun 2024;
            ' a month outside 1 to 12 throws and is caught below.
            Dim dtFiscalEnd As Date = New Date(GetBudgetYear(), Services.Model.Company.FiscalYearEnd, 1).AddMonths(1)
            Dim dtCurrentEnd As Date = dtFiscalEnd.AddDays(-1)
            Dim dtCurrentStart As Date = dtFiscalEnd.AddYears(-1)
            Dim CurrentYear As New DateRange(dtCurrentStart, dtCurrentEnd)
            Dim PreviousYear As New DateRange(dtFiscalEnd.AddYears(-2), dtCurrentStart.AddDays(-1))
            BudgetFile = manager.CreateNew(Services.Model, BudgetYear, Name, Name, CurrentYear, PreviousYear)
            ' An empty path from CreateNew counts as failure, and the dialog stays open.
            If String.IsNullOrEmpty(BudgetFile) Then
                Return False
            Else
                Return True
            End If
        Catch ex As Exception
            ExceptionManager.ShowError(ex, "Error creating new budget")
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Returns 0 when the plain year file is free; if both the _2025 and _2025_1 files exist for
    ''' 2025, it returns 2.
    ''' </summary>
    Private Function GetBudgetSequence(BudgetYear As Integer) As Integer
        Dim Sequence As Integer = 0
        Dim Path As String = GetBudgetPath(BudgetYear, Sequence)
        Do While File.Exists(Path)
            Sequence += 1
            Path = GetBudgetPath(BudgetYear, Sequence)
        Loop
        Return Sequence
    End Function

    ''' <summary>
    ''' A company file Company.obtelin with year 2025 and sequence 2 gives
    ''' Company.obtelin.OBTELINBudget_2025_2.db in the same folder.
    ''' </summary>
    Private Function GetBudgetPath(BudgetYear As Integer, SequenceNumber As Integer) As String
        ' A sequence of 0 leaves out the underscore suffix, which matches the first path
        ' GetBudgetSequence checks.
        Dim BaseName As String = Services.Model.Company.Filename
        Dim Path As String = IO.Path.GetDirectoryName(Services.Model.Company.Filename)
        Dim Base As New System.Text.StringBuilder()
        Base.Append(IO.Path.GetFileName(BaseName))
        Base.Append(".OBTELINBudget_")
        Base.Append(BudgetYear)
        If SequenceNumber > 0 Then
            Base.Append("_")
            Base.Append(SequenceNumber)
        End If
        Base.Append(".db")
        Return IO.Path.Combine(Path, Base.ToString())
    End Function

    ''' <summary>
    ''' Sequence 0 gives just the year, such as "2025"; otherwise "2025_2".
    ''' </summary>
    Private Function FormatId(BudgetYear As Integer, SequenceNumber As Integer) As String
        If SequenceNumber > 0 Then
            Return BudgetYear & "_" & SequenceNumber
        Else
            Return BudgetYear
        End If
    End Function

    ''' <summary>
    ''' Sequence 0 gives "Budget for 2025", and sequence 2 gives "Budget for 2025 (2)".
    ''' </summary>
    Private Function FormatName(BudgetYear As Integer, SequenceNumber As Integer) As String
        If SequenceNumber > 0 Then
            Return String.Format("Budget for {0} ({1})", BudgetYear, SequenceNumber)
        Else
            Return String.Format("Budget for {0}", BudgetYear)
        End If
    End Function
End Class
