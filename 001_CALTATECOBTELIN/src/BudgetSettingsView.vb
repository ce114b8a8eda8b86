' Binds a Budget to the settings form and writes edits back when changes are applied. InitView
' records the base period and default escalation as a baseline. ApplyChanges commits the bound
' edits and saves settings and assumptions. It then re-syncs base data or re-figures escalation
' only when those values differ from the baseline, and resets the baseline afterwards. Budget must
' be set before InitView, and InitView must run before ApplyChanges.
Imports Infragistics.Win.UltraWinEditors
Imports System.ComponentModel

Public Class BudgetSettingsView
    Implements IBudgetSubView

    Private _Budget As Budget
    Private _BudgetView As BudgetView



    Private InitialBaseStart As Date
    Private InitialBaseEnd As Date
    Private InitialEscalation As Decimal

    Property Budget As Budget Implements IBudgetSubView.Budget
        Get
            Return _Budget
        End Get
        Set(ByVal value As Budget)
            _Budget = value
        End Set
    End Property

    Property BudgetView As BudgetView Implements IBudgetSubView.BudgetView
        Get
            Return _BudgetView
        End Get
        Set(ByVal value As BudgetView)
            _BudgetView = value
        End Set
    End Property

    Private Sub LoadStates()
        ' The blank first entry lets the user choose no default state.
        cmbDefaultState.Items.Add("")
        For Each state In My.Resources.StateAbbrev.Split(","c)
            cmbDefaultState.Items.Add(state)
        Next
    End Sub

    Public Sub InitView() Implements IBudgetSubView.InitView
        InitialBaseStart = Budget.BaseStart
        InitialBaseEnd = Budget.BaseEnd
        ' The percent is stored as a fraction rounded to four places, so 3.25 becomes 0.0325;
        ' ApplyChanges rounds the same way so the two values compare exactly.
        InitialEscalation = Decimal.Round(Budget.DefaultEscalation / 100, 4)

        Call LoadStates()

        Call UpdateDisplay()
    End Sub

    Public Sub UpdateDisplay() Implements IBudgetSubView.UpdateDisplay
        If BudgetSource IsNot Budget Then
            BudgetSource.DataSource = Budget
        End If
    End Sub

    Public Sub ApplyChanges() Implements IBudgetSubView.ApplyChanges
        ' Pushes pending control edits into Budget before it is saved and compared with the
        ' baseline.
        BudgetSource.EndEdit()
        Budget.SaveSettings()
        Budget.SaveAssumptions()

        'Update base data links only if base changed
        If (Budget.BaseStart <> InitialBaseStart) OrElse (Budget.BaseEnd <> InitialBaseEnd) Then
            Budget.SynchBaseData()
            ' Moving the baseline means a later apply re-syncs only on a new change.
            InitialBaseStart = Budget.BaseStart
            InitialBaseEnd = Budget.BaseEnd
        End If

        'Refigure escalation if it changed
        Dim NewEscalation As Decimal = Decimal.Round(Budget.DefaultEscalation / 100, 4)
        If NewEscalation <> InitialEscalation Then
            Budget.UpdateDefaultEscalation(InitialEscalation, NewEscalation)
            InitialEscalation = NewEscalation
        End If
    End Sub

    Private Sub txtDefaultEscalation_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles txtDefaultEscalation.Validating
        Dim Value As Decimal = 0
        If Decimal.TryParse(txtDefaultEscalation.Text, Value) Then
            ' Out-of-range or unparsable input becomes 0; Decimal.Round rounds half to even, so
            ' 2.345 becomes 2.34.
            If Value < -500 OrElse Value > 500 Then
                Value = 0
            End If
        Else
            Value = 0
        End If
        txtDefaultEscalation.Text = Decimal.Round(Value, 2)
        ' Validation never blocks, so focus can always leave the box.
        e.Cancel = False
    End Sub

    Private Sub txtYear_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles txtYear.Validating
        Dim Value As Integer = 0
        If Integer.TryParse(txtYear.Text, Value) Then
            ' Non-numeric years, or years outside 1900–3000, become next calendar year.
            If Value < 1900 OrElse Value > 3000 Then
                Value = Date.Today.Year + 1
            End If
        Else
            Value = Date.Today.Year + 1
        End If
        txtYear.Text = Value
        e.Cancel = False
    End Sub
End Class
