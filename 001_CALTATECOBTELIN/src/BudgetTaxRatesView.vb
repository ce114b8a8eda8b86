' Edits a budget's tax-rate rows in a grid bound to the budget, switching between federal and
' non-federal rows by tab. InitView must run after Budget is set: it builds the combo editors used
' as cell editors, sets the initial authority filter, then calls UpdateDisplay to bind the data
' and refill the account list. Grid events keep rows consistent: a new row takes its authority
' from the active tab, each row picks its editors by authority, and Rate is shown as a percentage
' only while being edited. ApplyChanges passes saving to Budget.SaveTaxRates, and column widths
' are recomputed on resize and tab change.
Imports Infragistics.Win.UltraWinToolbars
Imports Infragistics.Win.UltraWinGrid
Imports Infragistics.Win.UltraWinEditors

Public Class BudgetTaxRatesView
    Implements IBudgetSubView
    Public Property Budget As Budget Implements IBudgetSubView.Budget
    Public Property BudgetView As BudgetView Implements IBudgetSubView.BudgetView
    Private cmbStates As UltraComboEditor
    Private cmbStateTaxTypes As UltraComboEditor
    Private cmbFederalTaxTypes As UltraComboEditor
    Private cmbAccounts As UltraComboEditor
    Private deleteIcon As Image = My.Resources.delete_16
    ''' <summary>
    ''' Grid filter condition that passes only rows whose Authority cell equals the authority given
    ''' to the constructor. It is swapped on the Authority column filter so each tab shows one
    ''' authority's rows.
    ''' </summary>
    Private Class TaxAuthorityFilter
        Inherits FilterCondition
        Private _Authority As TaxAuthorityEnum
        Public Sub New(Authority As TaxAuthorityEnum)
            _Authority = Authority
        End Sub
        Public Overrides Function MeetsCriteria(row As Infragistics.Win.UltraWinGrid.UltraGridRow) As Boolean
            Return row.Cells("Authority").Value = _Authority
        End Function
    End Class
    ''' <summary>
    ''' Reads Budget.Model, so Budget must already be assigned. It also creates cmbAccounts, which
    ''' UpdateDisplay clears, so this must run before any UpdateDisplay call.
    ''' </summary>
    Public Sub InitView() Implements IBudgetSubView.InitView
        ToolbarManager.Tools("add").SharedProps.AppearancesSmall.Appearance.Image = My.Resources.add_16
        ToolbarManager.Tools("delete").SharedProps.AppearancesSmall.Appearance.Image = My.Resources.delete_16
        ToolbarManager.Tools("delete").SharedProps.Enabled = False
        ToolbarManager.Toolbars("tb").Settings.FillEntireRow = Infragistics.Win.DefaultableBoolean.True
        ToolbarManager.Toolbars("tb").Settings.AllowCustomize = Infragistics.Win.DefaultableBoolean.False
        ToolbarManager.Toolbars("tb").Settings.AllowFloating = Infragistics.Win.DefaultableBoolean.False
        ToolbarManager.Toolbars("tb").Settings.GrabHandleStyle = Infragistics.Win.UltraWinToolbars.GrabHandleStyle.None
        cmbFederalTaxTypes = New UltraComboEditor
        cmbFederalTaxTypes.Items.Add("FICA")
        cmbFederalTaxTypes.Items.Add("FUTA")
        cmbFederalTaxTypes.Items.Add("Medicare")

        cmbStateTaxTypes = New UltraComboEditor
        cmbStateTaxTypes.Items.Add("SUTA")
        cmbStateTaxTypes.Items.Add("Workmens Comp")
        cmbStateTaxTypes.DropDownStyle = Infragistics.Win.DropDownStyle.Default

        cmbStates = New UltraComboEditor
        ' The resource holds state abbreviations as one comma-separated string, and each piece
        ' becomes one list item.
        For Each s As String In My.Resources.StateAbbrev.Split(","c)
            cmbStates.Items.Add(s)
        Next

        cmbAccounts = New UltraComboEditor
        ' Only accounts flagged as sales taxes are offered. Each item's value is the account id
        ' and its display text is the short name, so the AccountId cell stores the id.
        For Each a As Account In Budget.Model.Accounts.FindAllFlag(ReportingCategoryFlags.SalesTaxes, True, ReportingCategoryFlags.None)
            cmbAccounts.Items.Add(New Infragistics.Win.ValueListItem(a.id, a.ShortName))
        Next

        With Grid.DisplayLayout.Bands(0)
            .ColumnFilters.ClearAllFilters()
            ' Applies column filters to every row in the band, so rows failing TaxAuthorityFilter
            ' are filtered out.
            .Override.RowFilterMode = RowFilterMode.AllRowsInBand
            Dim cmbTaxAuthority As New UltraComboEditor
            cmbTaxAuthority.Items.Add(New Infragistics.Win.ValueListItem(TaxAuthorityEnum.Federal, "Federal"))
            cmbTaxAuthority.Items.Add(New Infragistics.Win.ValueListItem(TaxAuthorityEnum.State, "State"))
            cmbTaxAuthority.Items.Add(New Infragistics.Win.ValueListItem(TaxAuthorityEnum.Local, "Local"))
            .Columns("Authority").EditorComponent = cmbTaxAuthority
            .Columns("AccountId").EditorComponent = cmbAccounts
            ' DropDownValidate limits AccountId to values in cmbAccounts.
            .Columns("AccountId").Style = ColumnStyle.DropDownValidate
            .Columns("AccountId").Header.VisiblePosition = 0
            ' Starts the grid showing federal rows only.
            .ColumnFilters("Authority").FilterConditions.Add(New TaxAuthorityFilter(TaxAuthorityEnum.Federal))
        End With
        UpdateDisplay()
        ResizeGrid()
    End Sub
    ''' <summary>
    ''' Rebinds the source, then rebuilds the account list from scratch so accounts added to the
    ''' model appear and earlier items are not duplicated.
    ''' </summary>
    Public Sub UpdateDisplay() Implements IBudgetSubView.UpdateDisplay
        If BudgetSource IsNot Budget Then
            BudgetSource.DataSource = Budget
        End If
        cmbAccounts.Items.Clear()
        For Each a As Account In Budget.Model.Accounts.FindAllFlag(ReportingCategoryFlags.SalesTaxes, True, ReportingCategoryFlags.None)
            cmbAccounts.Items.Add(New Infragistics.Win.ValueListItem(a.id, a.ShortName))
        Next
    End Sub
    Public Sub ApplyChanges() Implements IBudgetSubView.ApplyChanges
        Budget.SaveTaxRates()
    End Sub
    ''' <summary>
    ''' A new row takes its authority from the active tab key. Any other key leaves Authority unset.
    ''' </summary>
    Private Sub Grid_AfterRowInsert(sender As Object, e As RowEventArgs) Handles Grid.AfterRowInsert
        Select Case tbc.SelectedTab.Key
            Case "federal"
                e.Row.Cells("Authority").Value = TaxAuthorityEnum.Federal
            Case "state"
                e.Row.Cells("Authority").Value = TaxAuthorityEnum.State
            Case "local"
                e.Row.Cells("Authority").Value = TaxAuthorityEnum.Local
        End Select
    End Sub
    ''' <summary>
    ''' Delete is enabled only while at least one row is selected.
    ''' </summary>
    Private Sub Grid_AfterSelectChange(sender As Object, e As AfterSelectChangeEventArgs) Handles Grid.AfterSelectChange
        ToolbarManager.Tools("delete").SharedProps.Enabled = Grid.Selected.Rows.Count > 0
    End Sub

    Private Sub Grid_BeforeCellUpdate(sender As Object, e As BeforeCellUpdateEventArgs) Handles Grid.BeforeCellUpdate

    End Sub

    ''' <summary>
    ''' Rate is stored as a fraction and shown as a percentage while editing. For example, 0.0765
    ''' becomes 7.65.
    ''' </summary>
    Private Sub Grid_BeforeEnterEditMode(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles Grid.BeforeEnterEditMode
        If Grid.ActiveCell.Column.Key = "Rate" Then
            Grid.ActiveCell.Value = Grid.ActiveCell.Value * 100
        End If
    End Sub

    ''' <summary>
    ''' Converts the edited percentage back to a fraction before the cell commits. For example,
    ''' typing 7.65 gives 7.65 / 100 = 0.0765, rounded to 4 decimal places. Empty text stores 0.
    ''' </summary>
    Private Sub Grid_BeforeExitEditMode(sender As Object, e As BeforeExitEditModeEventArgs) Handles Grid.BeforeExitEditMode
        If Grid.ActiveCell.Column.Key = "Rate" Then
            Dim s As String = Grid.ActiveCell.Text
            Dim r As Single = 0.0
            If Not String.IsNullOrEmpty(s) Then
                If Decimal.TryParse(s, r) Then
                    r = Math.Round(r / 100, 4)
                End If
            End If
            Grid.ActiveCell.Value = r
        ElseIf Grid.ActiveCell.Column.Key = "MinWage" OrElse Grid.ActiveCell.Column.Key = "MaxWage" Then
            Dim s As String = Grid.ActiveCell.Text
            Dim r As Single = 0.0
            If Not Single.TryParse(s, r) Then
                Grid.ActiveCell.Value = 0
            End If
        End If
    End Sub

    ''' <summary>
    ''' Chooses editors per row by authority. Federal rows lock Location and pick Name from the
    ''' federal list. State rows pick Location from the state list and Name from the state list. Any
    ''' other authority edits both as free text.
    ''' </summary>
    Private Sub Grid_InitializeRow(sender As Object, e As InitializeRowEventArgs) Handles Grid.InitializeRow
        Dim tr As TaxRate = TryCast(e.Row.ListObject, TaxRate)
        If tr IsNot Nothing Then
            If tr.Authority = TaxAuthorityEnum.Federal Then
                e.Row.Cells("Location").Activation = Activation.Disabled
                e.Row.Cells("Name").EditorComponent = cmbFederalTaxTypes
            ElseIf tr.Authority = TaxAuthorityEnum.State Then
                e.Row.Cells("Location").Activation = Activation.AllowEdit
                e.Row.Cells("Location").EditorComponent = cmbStates
                e.Row.Cells("Name").EditorComponent = cmbStateTaxTypes
            Else
                e.Row.Cells("Location").Activation = Activation.AllowEdit
                e.Row.Cells("Location").EditorComponent = Nothing
                e.Row.Cells("Name").EditorComponent = Nothing
            End If

            ' The delete-button image is set only when that column is visible.
            If Not Grid.DisplayLayout.Bands(0).Columns("DeleteButton").Hidden Then
                e.Row.Cells("DeleteButton").ButtonAppearance.Image = My.Resources.X2
            End If
        End If
    End Sub

    Private Sub Grid_ClickCellButton(sender As Object, e As CellEventArgs) Handles Grid.ClickCellButton
        If e.Cell.Column.Key = "DeleteButton" Then
            ' Passing False deletes the row without a confirmation prompt.
            e.Cell.Row.Delete(False)
        End If
    End Sub

    Private Sub ToolbarManager_ToolClick(sender As Object, e As ToolClickEventArgs) Handles ToolbarManager.ToolClick
        If e.Tool.Key = "add" Then
            Grid.DisplayLayout.Bands(0).AddNew()
        ElseIf e.Tool.Key = "delete" Then
            ' Deletes all selected rows, also without a prompt.
            Grid.DeleteSelectedRows(False)
        End If
    End Sub

    ''' <summary>
    ''' The federal tab hides Location and filters to federal rows. Every other tab shows Location
    ''' and filters to state rows. Widths are then refitted because the visible columns changed.
    ''' </summary>
    Private Sub tbc_ActiveTabChanged(sender As Object, e As Infragistics.Win.UltraWinTabControl.ActiveTabChangedEventArgs) Handles tbc.ActiveTabChanged
        If e.Tab IsNot Nothing Then
            With Grid.DisplayLayout.Bands(0)
                If e.Tab.Key = "federal" Then
                    .Columns("Location").Hidden = True
                    .ColumnFilters("Authority").FilterConditions.Clear()
                    .ColumnFilters("Authority").FilterConditions.Add(New TaxAuthorityFilter(TaxAuthorityEnum.Federal))
                Else
                    .Columns("Location").Hidden = False
                    .ColumnFilters("Authority").FilterConditions.Clear()
                    .ColumnFilters("Authority").FilterConditions.Add(New TaxAuthorityFilter(TaxAuthorityEnum.State))
                End If
                ResizeGrid()
            End With
        End If
    End Sub
    ''' <summary>
    ''' First auto-sizes all columns to their visible-row content. Then it splits any leftover grid
    ''' width evenly among the visible AccountId and Name columns.
    ''' </summary>
    Private Sub ResizeGrid()
        With Grid.DisplayLayout.Bands(0).Columns
            If .Count <> 0 Then
                Dim AutoFitColumns() As String = {"AccountId", "Name"}
                Grid.DisplayLayout.Bands(0).PerformAutoResizeColumns(False, PerformAutoSizeType.VisibleRows, True)

                If AutoFitColumns IsNot Nothing Then
                    Dim cols As New List(Of String)
                    For Each c As String In AutoFitColumns
                        If .Item(c).Hidden = False Then
                            cols.Add(c)
                        End If
                    Next
                    If cols.Count > 0 Then
                        Dim width As Integer = 0
                        For Each c As Infragistics.Win.UltraWinGrid.UltraGridColumn In Grid.DisplayLayout.Bands(0).Columns
                            If Not c.Hidden Then
                                width += c.Width
                            End If
                        Next
                        ' Worked example: a grid width of 800, visible columns totalling 600, and
                        ' both fit columns visible give Floor((800 - 600 - 2 - 16) / 2) = 91
                        ' pixels added to each.
                        Dim increase As Double = Math.Floor((Grid.Width - width - 2 - 16) / cols.Count)
                        ' Columns grow only when each would gain more than 2 pixels. A zero or
                        ' negative leftover leaves the auto-sized widths unchanged.
                        If increase > 2 Then
                            For Each c As String In cols
                                With .Item(c)
                                    .Width += increase
                                End With
                            Next
                        End If
                    End If
                End If
            End If
        End With
    End Sub

    ''' <summary>
    ''' Keeps the fitted columns filling the grid as it is resized.
    ''' </summary>
    Private Sub Grid_SizeChanged(sender As Object, e As EventArgs) Handles Grid.SizeChanged
        ResizeGrid()
    End Sub
End Class
