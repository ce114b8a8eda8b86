' A Windows form that works out a fully burdened hourly labor rate. It starts from an annual
' amount divided by hours per year, adds each indirect pool's rate applied to the labor-based
' parts of its base, then adds a fee on the running total. A nested FieldList maps names to
' decimals that live in plain values, in on-screen text boxes and labels, or in aliases to other
' names. Render builds the rate grid and registers every cell with FieldList under a key. Recalc
' then reads and writes those keys in order. FieldList raises FieldChanged after a text box is
' validated, which drives the next Recalc.
Imports CALTATEC.OBTELIN.Core.Utilities

Public Class LaborRateCalculator


#Region "Private Class FieldList"

    '' Manages list of name/value pairs that can be referenced by formulas
    '' Values can be members, linked with textboxes (controls), or linked with other values by reference.

    Private Class FieldList
        ''' <summary>
        ''' Raised from OnTextBoxValidated with the field's name after the user edits a registered
        ''' text box, never from SetValue, so code that writes values does not cause a recalculation
        ''' loop.
        ''' </summary>
        Public Event FieldChanged(ByVal Name As String)


        ''' <summary>
        ''' Plain values for names that have no control; SetValue creates an entry here for any
        ''' unknown name.
        ''' </summary>
        Private _Values As New Dictionary(Of String, Decimal)
        Private _Controls As New Dictionary(Of String, Control)
        ''' <summary>
        ''' Aliases from one name to another, consulted only when the name has neither a control nor
        ''' a plain value.
        ''' </summary>
        Private _References As New Dictionary(Of String, String)
        Private _Formats As New Dictionary(Of String, String)

        ''' <summary>
        ''' A missing name or unparsable text yields DefaultValue; assigning writes through
        ''' SetValue, so a control-backed name updates the control's text.
        ''' </summary>
        Default Public Property Item(ByVal Name As String, Optional ByVal DefaultValue As Decimal = 0) As Decimal
            Get
                Return GetValue(Name, DefaultValue)
            End Get
            Set(ByVal value As Decimal)
                SetValue(Name, value)
            End Set
        End Property


        ''' <summary>
        ''' The control's Tag holds the name so that OnTextBoxValidated can find the field again.
        ''' Registering an existing name swaps in the new control but keeps the old value: it reads
        ''' the value from the old control first, then writes it formatted into the new one.
        ''' </summary>
        Public Sub AddControl(ByVal Name As String, ByVal Control As Control, Optional ByVal Format As String = "n2")

            Control.Tag = Name

            If _Controls.ContainsKey(Name) Then
                ' Save it since assigning to the control might swap in reference
                Dim CurrentValue As Decimal = GetValue(Name)

                _Controls.Item(Name) = Control

                SetValue(Name, CurrentValue)
            Else
                _Controls.Add(Name, Control)
            End If

            If TypeOf (Control) Is TextBox Then
                ' Removing before adding keeps one subscription when the same box is registered
                ' again.
                RemoveHandler Control.Validated, AddressOf OnTextBoxValidated
                AddHandler Control.Validated, AddressOf OnTextBoxValidated
            End If

            ' "f2" is not stored, so GetFormat falls back to "n2" for that name.
            If Format = "f2" Then
                If _Formats.ContainsKey(Name) Then
                    _Formats.Remove(Name)
                End If
            Else
                If _Formats.ContainsKey(Name) Then
                    _Formats.Item(Name) = Format
                Else
                    _Formats.Add(Name, Format)
                End If
            End If

        End Sub

        Public Sub AddReference(ByVal Name As String, ByVal Reference As String)
            If _References.ContainsKey(Name) Then
                _References.Item(Name) = Reference
            Else
                _References.Add(Name, Reference)
            End If
        End Sub

        ''' <summary>
        ''' Lookup order is control text, then stored value, then alias, which is followed
        ''' recursively. For example, a direct labor account id resolves through its alias to
        ''' HourlyBase, whose label text is parsed.
        ''' </summary>
        Public Function GetValue(ByVal Name As String, Optional ByVal DefaultValue As Decimal = 0) As Decimal

            If _Controls.ContainsKey(Name) Then
                Return ParseDecimal(_Controls.Item(Name).Text, DefaultValue)
            ElseIf _Values.ContainsKey(Name) Then
                Return _Values.Item(Name)
            ElseIf _References.ContainsKey(Name) Then
                Return GetValue(_References.Item(Name), DefaultValue)
            End If

            Return DefaultValue
        End Function

        ''' <summary>
        ''' Control-backed values are kept only as formatted text, so a later GetValue reparses what
        ''' was written, rounded by the format, e.g. 0.12345 with "p2" comes back as 0.1235.
        ''' </summary>
        Public Sub SetValue(ByVal Name As String, ByVal Value As Decimal)
            If _Controls.ContainsKey(Name) Then
                _Controls.Item(Name).Text = Value.ToString(GetFormat(Name))
            ElseIf _Values.ContainsKey(Name) Then
                _Values.Item(Name) = Value
            Else
                _Values.Add(Name, Value)
            End If
        End Sub

        Public Function GetFormat(ByVal Name As String) As String
            If _Formats.ContainsKey(Name) Then
                Return _Formats.Item(Name)
            End If
            Return "n2"
        End Function

        ''' <summary>
        ''' Trailing "%" means a percent, so "12.50 %" parses to 0.125. A leading "$" is stripped.
        ''' Any parse failure, including a Nothing argument, returns DefaultValue instead of
        ''' throwing.
        ''' </summary>
        Public Function ParseDecimal(ByVal Value As Object, Optional ByVal DefaultValue As Decimal = 0) As Decimal
            Try
                If TypeOf (Value) Is Decimal Then
                    Return CDec(Value)
                End If

                Dim s As String = Value.ToString

                If s.EndsWith("%") Then
                    Return (Decimal.Parse(s.Substring(0, s.Length - 1).Trim) / 100)
                ElseIf s.StartsWith("$") Then
                    Return Decimal.Parse(s.Substring(1).Trim)
                Else
                    Return Decimal.Parse(CStr(Value))
                End If
            Catch ex As Exception
                Return DefaultValue
            End Try

        End Function

        ''' <summary>
        ''' Reformats the edited box through a GetValue/SetValue round trip and then signals the
        ''' form.
        ''' </summary>
        Private Sub OnTextBoxValidated(ByVal sender As Object, ByVal e As System.EventArgs)
            Dim Name As String = CType(sender, Control).Tag

            Dim v As Decimal

            If _Controls.ContainsKey(Name) Then
                If GetFormat(Name) = "p2" Then
                    ' For percents, if they do not type % to indicate percent, then we assume it is
                    ' a decimal representation if <=1, or a whole number percent if > 1

                    If CType(sender, Control).Text.Contains("%") Then
                        SetValue(Name, GetValue(Name))
                    Else
                        ' Example: typing "12" gives 12 > 1, stored as 0.12; typing "0.5" stays
                        ' 0.5 (50%); typing "12%" parses directly to 0.12.
                        v = GetValue(Name)
                        If v > 1 Then
                            SetValue(Name, v / 100)
                        Else
                            SetValue(Name, v)
                        End If
                    End If

                Else
                    SetValue(Name, GetValue(Name))
                End If

                RaiseEvent FieldChanged(Name)
            End If
        End Sub


    End Class

#End Region

#Region "Members"

    ''' <summary>
    ''' The selected labor account and its pool's account; IsLaborBasedComponent compares components
    ''' against these by reference.
    ''' </summary>
    Private _DirectLaborAccount As Account
    Private _DirectPoolAccount As Account
    Private _DateRange As DateRange
    Private _RateType As RateTypeEnum
    ''' <summary>
    ''' Cleared when the direct labor selection changes so that Render rebuilds the grid; otherwise
    ''' Render does nothing.
    ''' </summary>
    Private _Rendered As Boolean = False
    Private _Calculated As Boolean = False
    Private _IndirectPools As New List(Of CostPool)
    Private _RateBoxes As New Dictionary(Of String, TextBox)
    Private _BoldFont As Font

    ''' <summary>
    ''' Declared WithEvents so that ws_FieldChanged recalculates after user edits.
    ''' </summary>
    Private WithEvents ws As FieldList

#End Region


#Region "Initialization"

    Private Sub LaborRateCalculator_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Icon = My.Resources.form_blue

        _BoldFont = New Font(Me.Font, FontStyle.Bold)

        ' Restores the saved report range, falling back to a LastBillingBalance macro range.
        _DateRange = DateRange.FromStorageString(My.Settings.ReportDateRange, New DateRange(DateMacroEnum.LastBillingBalance))
        _RateType = RateTypeEnum.Actual

        txtAnnual.Text = "0.00"
        txtHoursPerYear.Text = "2080"
        ' Checked before the option handlers are attached, so this does not trigger
        ' SetIndirectRates; Render calls it itself.
        optActual.Checked = True

        lnkDateRange.Text = _DateRange.ToString()

        ' Order matters: accounts must be loaded and one selected before Render reads the
        ' selection, and Render must register the fields before Recalc reads them.
        LoadLaborAccounts()
        Render()
        Recalc()

        ' Attached last so that setting defaults and the initial combo selection do not fire
        ' renders or recalculations early.
        AddHandler optActual.CheckedChanged, AddressOf HandleRateOptionCheckChanged
        AddHandler optProvisional.CheckedChanged, AddressOf HandleRateOptionCheckChanged
        AddHandler optOther.CheckedChanged, AddressOf HandleRateOptionCheckChanged
        AddHandler cmbDirectAccount.SelectedIndexChanged, AddressOf HandleDirectLaborSelectedItemChanged

    End Sub

#End Region

#Region "Combos"
    ''' <summary>
    ''' Union merges accounts carrying more than one of the three flags, so each is listed once.
    ''' </summary>
    Private Sub LoadLaborAccounts()

        ' Add direct labor accounts to combo
        For Each a In Services.Model.Accounts.FindAllFlag(ReportingCategoryFlags.DirectLabor).Union(Services.Model.Accounts.FindAllFlag(ReportingCategoryFlags.Salary)).Union(Services.Model.Accounts.FindAllFlag(ReportingCategoryFlags.IndirectLabor))
            cmbDirectAccount.Items.Add(a)
        Next

        If cmbDirectAccount.Items.Count > 0 Then
            cmbDirectAccount.SelectedIndex = 0
        Else
            ' Should never happen
            CommandProcessor.Execute("Alert?MessageKey=MissingDirectLabor&Image=information_48")
        End If
    End Sub

    ''' <summary>
    ''' If the list was empty at load, opening the dropdown queries the accounts again.
    ''' </summary>
    Private Sub cmbDirectAccount_DropDown(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbDirectAccount.DropDown
        If cmbDirectAccount.Items.Count = 0 Then
            ' Retry so that user has a change to fix account assignments if necessary
            For Each a In Services.Model.Accounts.FindAllFlag(ReportingCategoryFlags.DirectLabor).Union(Services.Model.Accounts.FindAllFlag(ReportingCategoryFlags.Salary)).Union(Services.Model.Accounts.FindAllFlag(ReportingCategoryFlags.IndirectLabor))
                cmbDirectAccount.Items.Add(a)
            Next
        End If

    End Sub

#End Region


#Region "Rendering"

    ''' <summary>
    ''' Rebuilds the rate grid for the selected direct labor account. Cells are registered under
    ''' keys such as "RATE:" plus the pool id. Because AddControl replaces existing names, a rebuild
    ''' points the same keys at the new controls and keeps their values.
    ''' </summary>
    Private Sub Render()
        If Not _Rendered Then
            If ws Is Nothing Then
                ws = New FieldList
            End If

            ws.AddControl("AnnualBase", txtAnnual, "n2")
            ws.AddControl("HoursPerYear", txtHoursPerYear, "n0")
            ws.AddControl("HourlyBase", lblHourlyBase, "n2")

            ' Old controls are kept here and disposed only after the new grid exists;
            ' Controls.Clear detaches them but does not dispose them.
            Dim OldControls As New List(Of Control)
            For Each oc As Control In pnlRates.Controls
                OldControls.Add(oc)
            Next
            pnlRates.Controls.Clear()

            _DirectLaborAccount = Nothing
            _DirectPoolAccount = Nothing
            If cmbDirectAccount.SelectedItem IsNot Nothing Then

                If cmbDirectAccount.SelectedItem IsNot Nothing Then
                    _DirectLaborAccount = cmbDirectAccount.SelectedItem
                    _DirectPoolAccount = _DirectLaborAccount.Pool.Account

                    ' Both the labor account and its pool account alias the hourly base, so
                    ' components sourced from either read the hourly rate in Recalc.
                    ws.AddReference(_DirectLaborAccount.id, "HourlyBase")
                    ws.AddReference(_DirectPoolAccount.id, "HourlyBase")

                End If

                _RateBoxes = New Dictionary(Of String, TextBox)

                _IndirectPools = New List(Of CostPool)
                For Each p In Services.Model.CostPools
                    If ShouldShowPool(p) Then
                        _IndirectPools.Add(p)
                    End If
                Next

                Dim CurrentRow As Integer
                Dim Bold As Font = _BoldFont

                ' Column header
                pnlRates.RowStyles.Clear()
                CurrentRow = 0

                ' NOTE: Table layout panel and label do not work to right align text.  It truncates
                ' the text on the left, showing the right end of the text.  So we anchor right
                ' for the label controls
                AddRow()
                AddColumnHeader("Basis", CurrentRow, 1)
                AddColumnHeader("Rate", CurrentRow, 2)
                AddColumnHeader("Allocation", CurrentRow, 3)
                AddColumnHeader("Subtotal", CurrentRow, 4)
                CurrentRow += 1

                ' Indirect pools
                For Each p In _IndirectPools

                    AddRow()
                    AddRowLabel(p.ShortName, CurrentRow)
                    AddCalcLabel("BASE:" & p.id, CurrentRow, 1)
                    AddRateBox("RATE:" & p.id, CurrentRow, 2)
                    AddCalcLabel("ALLOC:" & p.id, CurrentRow, 3)
                    AddCalcLabel("SUBTOTAL:" & p.id, CurrentRow, 4)
                    CurrentRow += 1
                Next

                ' Fee
                AddRow()
                AddRowLabel("Fee", CurrentRow)
                AddCalcLabel("FeeBasis", CurrentRow, 1)
                AddRateBox("Fee", CurrentRow, 2)
                AddCalcLabel("FeeAllocation", CurrentRow, 3)
                AddCalcLabel("FeeSubtotal", CurrentRow, 4)
                CurrentRow += 1

                ' Line
                AddRow()
                AddRowLabel("", CurrentRow)
                Dim l As New Line
                pnlRates.Controls.Add(l)
                l.Dock = DockStyle.Fill
                pnlRates.SetRow(l, CurrentRow)
                pnlRates.SetColumn(l, 4)
                CurrentRow += 1

                ' Subtotal
                AddRow()
                AddRowLabel("Hourly Labor Rate", CurrentRow, True)
                AddCalcLabel("GrandTotal", CurrentRow, 4, True)
                CurrentRow += 1

                ' Spacer row
                AddRow()
                AddRowLabel("", CurrentRow)
                CurrentRow += 1

                ' Fills the new rate boxes according to the selected rate option before the grid
                ' is marked rendered.
                SetIndirectRates()

                _Rendered = True
            End If

            For Each oc As Control In OldControls
                oc.Dispose()
            Next
        End If
    End Sub


    Private Sub AddRow()
        ' Each grid row gets a fixed 30-pixel height; callers add one style per row they place.
        pnlRates.RowStyles.Add(New RowStyle(SizeType.Absolute, 30))
    End Sub

    Private Function AddColumnHeader(ByVal Text As String, ByVal Row As Integer, ByVal Column As Integer, Optional ByVal Align As ContentAlignment = ContentAlignment.BottomRight) As Label
        Dim l As New Label

        l.Text = Text
        l.Font = _BoldFont
        l.TextAlign = Align
        l.AutoSize = False
        l.Dock = DockStyle.Fill

        pnlRates.Controls.Add(l)
        pnlRates.SetRow(l, Row)
        pnlRates.SetColumn(l, Column)

        Return l
    End Function

    Private Function AddRowLabel(ByVal Text As String, ByVal Row As Integer, Optional ByVal Bold As Boolean = False)
        Dim l As New Label

        l.Text = Text

        If Bold Then
            l.Font = _BoldFont
        End If

        l.AutoSize = False
        l.Dock = DockStyle.Fill

        l.AutoEllipsis = True
        l.TextAlign = ContentAlignment.MiddleLeft

        pnlRates.Controls.Add(l)
        pnlRates.SetRow(l, Row)
        pnlRates.SetColumn(l, 0)

        Return l
    End Function

    ''' <summary>
    ''' Rate boxes use "p2", so validation applies the percent rules in OnTextBoxValidated.
    ''' </summary>
    Private Function AddRateBox(ByVal Key As String, ByVal Row As Integer, ByVal Column As Integer)
        Dim t As New TextBox

        t.Tag = Key

        t.Text = "0.00"
        t.TextAlign = HorizontalAlignment.Right
        t.Width = 100

        pnlRates.Controls.Add(t)
        pnlRates.SetRow(t, Row)
        pnlRates.SetColumn(t, Column)

        ws.AddControl(Key, t, "p2")

        Return t
    End Function

    ''' <summary>
    ''' Calculated cells are labels, so they have no Validated handler and are only written by
    ''' Recalc.
    ''' </summary>
    Private Function AddCalcLabel(ByVal Key As String, ByVal Row As Integer, ByVal Column As Integer, Optional ByVal Bold As Boolean = False)
        Dim l As New Label

        If Bold Then
            l.Font = _BoldFont
        End If

        l.TextAlign = ContentAlignment.MiddleRight
        l.Text = "0.00"
        l.AutoSize = False

        l.Dock = DockStyle.Fill

        pnlRates.Controls.Add(l)
        pnlRates.SetRow(l, Row)
        pnlRates.SetColumn(l, Column)

        ws.AddControl(Key, l, "n2")

        Return l
    End Function


#End Region

#Region "Calculations"

    ''' <summary>
    ''' Example: 52,000 / 2080 gives HourlyBase 25. A pool at rate 0.30 with one qualifying
    ''' component sourced from the labor account has basis 25, allocation 7.5 and subtotal 32.5. A
    ''' 0.10 fee adds 3.25, giving 35.75.
    ''' </summary>
    Private Sub Recalc()

        ws.SetValue("HourlyBase", SafeDivide(ws("AnnualBase"), ws("HoursPerYear")))

        Dim RunningTotal As Decimal = ws("HourlyBase")


        For Each p In _IndirectPools
            Dim Rate As Decimal = ws("RATE:" & p.id)
            Dim Allocation As Decimal = 0
            Dim Basis As Decimal = 0

            ' Calculate allocation for subtotal
            For Each c In p.BaseComponents
                ' Only components that are both labor-based and not allocated further count;
                ' ShouldShowPool checks these two conditions separately across components.
                If IsLaborBasedComponent(c) AndAlso IsFinalCost(c) Then

                    ' Any other source id resolves to a value stored earlier under that name, such
                    ' as a component allocation set by this loop, or else to zero.
                    Basis += ws(c.SourceId)
                    Dim a As Decimal = ws(c.SourceId) * Rate
                    ws.SetValue(c.id, a)

                    Allocation += a
                End If
            Next
            ' Subtotals accumulate, so each pool's subtotal includes the pools listed before it.
            RunningTotal += Allocation

            ws.SetValue("ALLOC:" & p.id, Allocation)
            ws.SetValue("SUBTOTAL:" & p.id, RunningTotal)
            ws.SetValue("BASE:" & p.id, Basis)
        Next

        ws.SetValue("FeeBasis", RunningTotal)
        ' The fee is applied to the hourly base plus all pool allocations.
        ws.SetValue("FeeAllocation", ws("Fee") * RunningTotal)
        RunningTotal += ws("FeeAllocation")
        ws.SetValue("FeeSubtotal", RunningTotal)

        ws.SetValue("GrandTotal", RunningTotal)
    End Sub

    ''' <summary>
    ''' A zero hours-per-year entry yields an hourly base of 0 instead of an exception.
    ''' </summary>
    Private Function SafeDivide(ByVal Numerator As Decimal, ByVal Denomenator As Decimal) As Decimal
        If Denomenator = 0 Then
            Return 0
        Else
            Return Numerator / Denomenator
        End If
    End Function

#End Region


#Region "Helper Functions"


    ''' <summary>
    ''' Non-indirect pools are never shown. Pools with no components are not shown either, because
    ''' both flags start false.
    ''' </summary>
    Private Function ShouldShowPool(ByVal Pool As CostPool) As Boolean
        ' Only show maint pool if it includes permanent labor costs (i.e., indirect labor pool with
        ' cateory = indirect labor.). Show G&A if it appiles to either permanent labor or direct labor.
        Dim IsFinalCost As Boolean = False
        Dim IsLaborBased As Boolean = False

        If Pool.PoolClass = PoolClassEnum.Indirect Then
            For Each c In Pool.BaseComponents
                IsFinalCost = IsFinalCost OrElse Me.IsFinalCost(c)
                IsLaborBased = IsLaborBased OrElse IsLaborBasedComponent(c)
            Next
        End If

        Return IsFinalCost AndAlso IsLaborBased

    End Function

    ''' <summary>
    ''' A component that is allocated nowhere else is treated as a final cost.
    ''' </summary>
    Private Function IsFinalCost(ByVal Component As CostComponent) As Boolean
        Return Component.GetAllocatedTo.Count = 0
    End Function

    Private Function IsLaborBasedComponent(ByVal Component As CostComponent) As Boolean
        ' Null checks come first because orphaned components have no original account to compare.
        If Component Is Nothing OrElse Component.OriginalAccount Is Nothing Then
            Return False
        End If

        ' If the component is based on the selected direct labor account
        ' or the pool being allocated weighted by that account, then
        ' this is the SHORT list that we are  looking for

        If Component.OriginalAccount Is _DirectLaborAccount Then
            Return True
        ElseIf Component.OriginalAccount Is _DirectPoolAccount Then
            Return True
        End If

        Return False
    End Function
#End Region


#Region "Event Handlers"

    ''' <summary>
    ''' The popup edits a copy of the current range; the choice is applied only when its close
    ''' button is clicked.
    ''' </summary>
    Private Sub lnkDateRange_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lnkDateRange.LinkClicked
        drActual.DateRange = _DateRange
        puDateRange.Show()
    End Sub

    Private Sub drActual_CloseClicked(ByVal sender As Object, ByVal e As System.EventArgs) Handles drActual.CloseClicked
        _DateRange = drActual.DateRange
        lnkDateRange.Text = _DateRange.ToString

        puDateRange.Close()

        ' A new date range changes the actual rates, so they are reloaded before recalculating.
        SetIndirectRates()
        Recalc()
    End Sub


    Private Sub HandleRateOptionCheckChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        SetIndirectRates()
        Recalc()
    End Sub

    ''' <summary>
    ''' A different labor account changes which pools and components qualify, so the grid is rebuilt
    ''' before recalculating.
    ''' </summary>
    Private Sub HandleDirectLaborSelectedItemChanged(ByVal sender As Object, ByVal e As System.EventArgs)

        _Rendered = False
        Render()
        Recalc()

    End Sub

#End Region


    ''' <summary>
    ''' Runs after any registered text box is validated, including the annual and hours fields.
    ''' </summary>
    Private Sub ws_FieldChanged(ByVal Name As String) Handles ws.FieldChanged

        ' If a rate is manually changed, mark it as being locked to "Other" value
        If Name.StartsWith("RATE:") Then
            ' Checking Other raises the option handler, whose Other branch leaves the typed rates
            ' in place.
            optOther.Checked = True
        End If

        Recalc()
    End Sub

    ''' <summary>
    ''' Writing through ws updates the rate boxes without raising Validated, so no FieldChanged
    ''' follows; callers recalculate afterwards.
    ''' </summary>
    Private Sub SetIndirectRates()
        If optActual.Checked Then
            ' Actual rates are recalculated for the range before they are read; provisional rates
            ' are read as stored.
            Services.Model.CalculateRates(_DateRange, RateTypeEnum.Actual)

            ' Load actual rates into text boxes
            For Each p In _IndirectPools
                ws("RATE:" & p.id) = CDec(p.GetRate(_DateRange, RateTypeEnum.Actual))
            Next

            ' The date range only affects actual rates, so the link is enabled only for that
            ' option.
            lnkDateRange.Enabled = True
        ElseIf optProvisional.Checked Then
            ' Load provisional rates into text boxes
            For Each p In _IndirectPools
                ws("RATE:" & p.id) = CDec(p.GetRate(_DateRange, RateTypeEnum.Provisional))
            Next
            lnkDateRange.Enabled = False
        Else

            lnkDateRange.Enabled = False
        End If
    End Sub

    Private Sub LaborRateCalculator_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        ' Enter acts like Tab in text boxes; moving focus away lets the box validate and trigger a
        ' recalculation.
        If e.KeyCode = Keys.Enter Then
            Dim c As Control = ActiveControl
            If c IsNot Nothing AndAlso TypeOf (c) Is TextBox Then
                SelectNextControl(c, True, True, True, True)
                ' Suppressing the key stops the Enter from reaching the box or the form's default
                ' button.
                e.SuppressKeyPress = True

            End If
        End If
    End Sub

End Class
