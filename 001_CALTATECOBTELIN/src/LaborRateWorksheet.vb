' Builds a one-sheet worksheet that derives an hourly billing rate from a base annual salary. It
' passes through direct labor allocations, then labor-based indirect pool burdens, then a fee.
' Each section adds rows whose subtotal column chains on the row held in CurrentSubtotalRow, so
' the sections must be written in order. cMap records the cell address of each account's or
' component's allocation, and later formulas look those addresses up. Indirect rates are reached
' through workbook names formed from the pool's RefName. ReBuild reads the user-entered salary,
' fee and direct rates into SavedEntries, and the next build writes them back through
' GetSavedValue.
Imports System.Collections.Generic
Imports SpreadsheetGear

<Report(Name:="LaborRateWorksheet", Title:="Labor Rate Worksheet", FeatureLevel:=99, ShowOnStartPage:=False)> _
Public Class LaborRateWorksheet
    Inherits Report

    Private ws As IWorksheet
    ''' <summary>
    ''' Makes sure the missing-labor-accounts alert is shown at most once per report instance.
    ''' </summary>
    Private Alerted As Boolean = False
    ''' <summary>
    ''' Maps account ids, component ids and pool account ids to allocation-column addresses. The one
    ''' exception is "TotalDirectAllocation", which points at a summed rate cell in the rate column.
    ''' The map is rebuilt on every OnBuildReport.
    ''' </summary>
    Private cMap As Dictionary(Of String, String)

    Private SavedEntries As Dictionary(Of String, Decimal)

    ''' <summary>
    ''' These are the label, rate, allocation and subtotal columns, set to 2 through 5 in
    ''' OnBuildReport.
    ''' </summary>
    Private c0, c1, c2, c3 As Integer

#Region " Properties "
    Public Overrides ReadOnly Property SupportsRateType As Boolean
        Get
            Return True
        End Get
    End Property

    Public Overrides ReadOnly Property ReportSetupCaption As Object
        Get
            Return "Labor Accounts"
        End Get
    End Property
#End Region

#Region " Report Overrides "
    Public Overrides Function ValidateParameters() As Boolean
        If Not Alerted Then
            ' The alert is only informational. Validation returns True whether or not labor
            ' accounts exist.
            If Services.Model.Accounts.FindAllFlag(ReportingCategoryFlags.Labor Or ReportingCategoryFlags.ProposedDirectLabor).Count = 0 Then
                CommandProcessor.Execute("Alert?MessageKey=MissingLaborAccounts&Image=information_48")
            End If
            Alerted = True
        End If
        Return True
    End Function


    Public Overrides Sub OnInitParameters()
        _Title = "Labor Rate Worksheet"
        _RateType = RateTypeEnum.Actual

        _Icon = My.Resources.form_blue
        ReportView.ViewMode = ViewModeEnum.Worksheet
    End Sub

    Public Overrides Function Calculate() As Boolean
        Services.Model.CalculateRates(DateRange, Me.RateType)
        Return True
    End Function

    ''' <summary>
    ''' Indent depth used by ind, raised and lowered around nested sections.
    ''' </summary>
    Private _Level As Integer = 0
    ''' <summary>
    ''' Row whose subtotal column holds the running total so far. A value of 0 means no row has been
    ''' written yet, and WriteDirectPool then starts a fresh total instead of adding to one.
    ''' </summary>
    Private CurrentSubtotalRow As Integer = 0

    Public Overrides Sub OnBuildReport()
        ws = Workbook.Worksheets(0)
        CurrentSubtotalRow = 0

        r = FirstDataRow
        HeaderCols = 2

        c0 = 2
        c1 = c0 + 1
        c2 = c0 + 2
        c3 = c0 + 3

        ' A fresh map is needed because cMap.Add raises an exception for a key that is already
        ' present.
        cMap = New Dictionary(Of String, String)

        ws.Cells(0, c1).EntireColumn.NumberFormat = FormatStrings.Percentage
        ws.Cells(0, c2).EntireColumn.NumberFormat = FormatStrings.Currency
        ws.Cells(0, c3).EntireColumn.NumberFormat = FormatStrings.Currency

        WriteBaseSalary()

        r += 1
        ws.Cells(r, c1).Value = "Rate"
        ws.Cells(r, c2).Value = "Allocation"
        ws.Cells(r, c3).Value = "Subtotal"
        ws.Cells(r, c1, r, c3).Font.Bold = True
        ws.Cells(r, c1, r, c3).HorizontalAlignment = HAlign.Right

        r += 1

        WriteDirectCosts()
        r += 1
        WriteIndirectCosts()
        r += 1

        ws.Cells(r, c0).Value = "Fee"
        ws.Cells(r, c1).Value = GetSavedValue("FeePercentage")
        ' Fee allocation is the running subtotal times the fee rate. A subtotal of 50 with a 10%
        ' fee gives 5, so the fee row's subtotal is 55.
        ws.Cells(r, c2).Formula = String.Format("={0}*{1}", adr(CurrentSubtotalRow, c3), adr(r, c1))
        ws.Cells(r, c3).Formula = String.Format("={0}+{1}", adr(CurrentSubtotalRow, c3), adr(r, c2))
        ws.Names.Add("FeePercentage", fRef(r, c1))
        MarkEntryField(r, c1)

        CurrentSubtotalRow = r
        r += 2

        ws.Cells(r, c0).Value = "Hourly Billing Rate"
        ws.Cells(r, c3).Formula = String.Format("={0}", adr(CurrentSubtotalRow, c3))
        ws.Cells(r, c0, r, c3).Font.Bold = True
        ws.Cells(r, c3, r, c3).Borders(BordersIndex.EdgeBottom).LineStyle = LineStyle.SlantDashDot

        r += 1

        ' If no direct total is mapped, or it evaluates to zero or less, the first labor account's
        ' rate is set to 1.0 (100%). This applies, for example, when the direct section came from
        ' a single-account pool, which maps no total. The rate cell is found one column left of
        ' that account's allocation cell.
        Dim tdAlloc As Double = 0.0
        If cMap.ContainsKey("TotalDirectAllocation") Then
            tdAlloc = GetWorksheetValue(Of Double)(cMap("TotalDirectAllocation"), 0.0)
        End If

        If tdAlloc <= 0 Then
            Dim laborAccounts As List(Of Account) = Model.Accounts.FindAllFlag(ReportingCategoryFlags.Labor Or ReportingCategoryFlags.ProposedDirectLabor)
            If laborAccounts.Count > 0 Then
                If cMap.ContainsKey(laborAccounts(0).id) Then
                    If cMap(laborAccounts(0).id) <> "HourlyBase" Then
                        ws.Cells(cMap(laborAccounts(0).id)).Cells(0, -1).Value = 1.0
                    End If
                End If
            End If
        End If

        LastDataCol = 6
        LastDataRow = r
    End Sub

    Private Sub WriteBaseSalary()
        ws.Cells(r, c1).Value = "Annual Salary"
        ws.Cells(r, c2).Value = "Hours per Year"
        ws.Cells(r, c3).Value = "Hourly Rate"
        ws.Cells(r, c1, r, c3).Font.Bold = True
        ws.Cells(r, c1, r, c3).HorizontalAlignment = HAlign.Right

        r += 1
        ws.Cells(r, c0).Value = "Base Salary"
        ws.Cells(r, c1).Value = GetSavedValue("AnnualBase")
        ws.Cells(r, c1).NumberFormat = FormatStrings.Currency
        ' 52 weeks of 40 hours make 2080 hours. A salary of 62400 therefore gives an hourly base
        ' of 30.
        ws.Cells(r, c2).Formula = "=52*40"
        ws.Cells(r, c2).NumberFormat = "#####0"

        ws.Cells(r, c3).Formula = fDiv(r, c1, r, c2)
        ws.Cells(r, c3).NumberFormat = FormatStrings.Currency
        ' The names AnnualBase and HourlyBase are used by direct-cost formulas and by SaveValue in
        ' ReBuild.
        ws.Names.Add("AnnualBase", fRef(r, c1))
        ws.Names.Add("HourlyBase", fRef(r, c3))
        MarkEntryField(r, c1)
        r += 1
    End Sub

    Private Function WriteDirectCosts() As Integer
        Dim firstRow As Integer = r

        ' An account matches when it carries either flag. Its distinct pools decide the layout:
        ' more than one pool gets a "Direct Costs" heading and a summed total row, while a single
        ' pool is written without them.
        Dim accounts As List(Of Account) = Model.Accounts.FindAllFlag(ReportingCategoryFlags.Labor Or ReportingCategoryFlags.ProposedDirectLabor)
        If accounts.Count = 0 Then
            ' With no labor accounts, no direct rows are written and CurrentSubtotalRow is left
            ' unchanged.
            Return -1
        End If

        Dim pools As New List(Of CostPool)
        For Each a As Account In accounts
            If Not pools.Contains(a.Pool) Then
                pools.Add(a.Pool)
            End If
        Next

        If pools.Count > 1 Then
            ws.Cells(r, c0).Value = "Direct Costs"
            r += 1
            PushLevel()

            Dim PoolSubtotals As New List(Of Integer)
            For Each p As CostPool In pools
                Dim subtotal As Integer = WriteDirectPool(p)
                If subtotal > 0 Then
                    PoolSubtotals.Add(subtotal)
                End If
            Next
            PopLevel()

            ws.Cells(r, c0).Value = "Total Direct Costs"
            ws.Cells(r, c1).Value = fSum(PoolSubtotals, c1)
            ws.Cells(r, c2).Value = fSum(PoolSubtotals, c2)
            ws.Cells(r, c3).Value = fRef(r, c2)
            cMap("TotalDirectAllocation") = adr(r, c1)
            ws.Cells(r, c1, r, c3).Borders(BordersIndex.EdgeTop).LineStyle = LineStyle.Double

            CurrentSubtotalRow = r
            r += 1

        Else
            ' With a single pool, the row that pool returns becomes the running subtotal.
            CurrentSubtotalRow = WriteDirectPool(pools(0))
        End If


        'Hide option to manually enter direct rates when there is only 1 source of direct rates
        If accounts.Count <= 1 Then
            For rr As Integer = firstRow To r
                ws.Cells(rr, 0).EntireRow.Hidden = True
            Next
        End If

        Return r

    End Function

    Private Function WriteDirectPool(ByVal Pool As CostPool) As Integer
        ' Only sub-accounts of the pool's own account flagged Labor are listed.
        Dim accounts As List(Of Account) = Pool.Account.Accounts.FindAllFlag(ReportingCategoryFlags.Labor)
        Dim firstRow As Integer = r

        If accounts.Count > 1 Then
            ws.Cells(r, c0).Value = ind(Pool.ShortName)
            r += 1
            firstRow = r
            PushLevel()
        End If

        For Each account As Account In accounts
            ws.Cells(r, c0).Value = ind(account.ShortName)
            ws.Cells(r, c1).Value = GetSavedValue(account.id)
            MarkEntryField(r, c1)

            ' Allocation is HourlyBase times the entered rate. At 30 per hour and 100%, this gives
            ' 30.
            ws.Cells(r, c2).Formula = String.Format("=HourlyBase*{0}", adr(r, c1))

            ' Each account row adds its allocation to the previous running subtotal, so the last
            ' row carries the direct total.
            If CurrentSubtotalRow > 0 Then
                ws.Cells(r, c3).Formula = String.Format("={0}+{1}", adr(r, c2), adr(CurrentSubtotalRow, c3))
            Else
                ws.Cells(r, c3).Formula = String.Format("={0}", adr(r, c2))
            End If

            ws.Cells(r, c1).NumberFormat = FormatStrings.Percentage
            ws.Cells(r, c2, r, c3).NumberFormat = FormatStrings.Currency

            ' Indirect components whose SourceId is this account read this allocation cell.
            cMap.Add(account.id, adr(r, c2))

            CurrentSubtotalRow = r
            r += 1
        Next

        If accounts.Count > 1 Then
            PopLevel()

            ws.Cells(r, c0).Value = ind("Total {0}", Pool.ShortName)
            ' The pool total sums the rates and allocations of its own account rows. That summed
            ' rate becomes the TotalDirectAllocation checked in OnBuildReport.
            ws.Cells(r, c1).Formula = fSum(firstRow, c1, r - 1, c1)
            ws.Cells(r, c2).Formula = fSum(firstRow, c2, r - 1, c2)
            ws.Cells(r, c3).Value = fRef(r, c2)
            ws.Cells(r, c1, r, c3).Borders(BordersIndex.EdgeTop).LineStyle = LineStyle.Double

            cMap("TotalDirectAllocation") = adr(r, c1)
            r += 1
        End If

        ' The pool's own account id maps to the pool's last allocation row, which is its total
        ' when the pool has several accounts. Indirect components sourced from the pool account
        ' therefore pick up the whole pool.
        cMap.Add(Pool.Account.id, adr(r - 1, c2))

        Return r - 1
    End Function

    Private Function WriteIndirectCosts() As Integer
        Dim PoolSubtotals As New List(Of Integer)
        ' Pools are written in model order, so a component can only find allocation cells from
        ' direct costs or from pools written before it.
        For Each pool As CostPool In Model.CostPools
            If ShouldShowPool(pool) Then
                Dim subtotal As Integer = WriteIndirectPool(pool)
                If subtotal > 0 Then
                    PoolSubtotals.Add(subtotal)
                End If
            End If
        Next
    End Function

    ''' <summary>
    ''' Writes a hidden heading row, then one hidden row per labor-based component, then a visible
    ''' total row at rTotal = r + component count. It returns rTotal, or -1 when the pool has no
    ''' labor-based components.
    ''' </summary>
    Private Function WriteIndirectPool(ByVal Pool As CostPool) As Integer
        Dim laborBasedComponents As New List(Of CostComponent)


        For Each c As CostComponent In Pool.BaseComponents
            If IsLaborBasedComponent(c) Then
                laborBasedComponents.Add(c)
            End If
        Next

        If laborBasedComponents.Count = 0 Then
            Return -1
        End If

        Dim tRefName As String = Pool.RefName + "Rate"
        ws.Cells(r, c0).Value = Pool.ShortName
        ws.Cells(r, 0).EntireRow.Hidden = True
        r += 1

        Dim rTotal As Integer = r + laborBasedComponents.Count
        ws.Cells(rTotal, c0).Value = Pool.ShortName
        ' The total row holds the pool's computed rate, and the workbook name RefName & "Rate"
        ' points at that cell. The total row is written first so the name exists before the
        ' component formulas use it.
        ws.Cells(rTotal, c1).Value = Pool.GetRate(DateRange, RateType)
        ws.Cells(rTotal, c2).Formula = fSum(r, c2, rTotal - 1, c2)
        ' The total's subtotal is the running subtotal before this pool plus the pool's summed
        ' allocations. This equals what the last component row reaches by chaining. With a prior
        ' subtotal of 30 and components of 6 and 1.5, both come to 37.5.
        ws.Cells(rTotal, c3).Formula = String.Format("={0}+{1}", adr(CurrentSubtotalRow, c3), adr(rTotal, c2))
        ws.Names.Add(tRefName, fRef(rTotal, c1))

        PushLevel()
        For Each c As CostComponent In laborBasedComponents
            ws.Cells(r, c0).Value = ind(c.AllocationName)
            ws.Cells(r, c1).Formula = String.Format("={0}", tRefName)

            If cMap.ContainsKey(c.SourceId) Then
                ' Component allocation is the source's allocation times the pool rate, so a 30
                ' allocation at 20% gives 6. A source with no mapped cell contributes 0.
                ws.Cells(r, c2).Formula = String.Format("={0}*{1}", cMap(c.SourceId), tRefName)
            Else
                ws.Cells(r, c2).Value = 0
            End If

            ws.Cells(r, c3).Formula = String.Format("={0}+{1}", adr(CurrentSubtotalRow, c3), adr(r, c2))

            CurrentSubtotalRow = r
            ' The component's own cell is mapped so components of later pools can use it as their
            ' source.
            cMap.Add(c.id, adr(r, c2))
            ws.Cells(r, 0).EntireRow.Hidden = True
            r += 1
        Next

        PopLevel()
        ws.Cells(r - 1, c2, r - 1, c3).Borders(BordersIndex.EdgeBottom).LineStyle = LineStyle.Double


        ' Continues after the total row and makes it the running subtotal for the sections that
        ' follow.
        r = rTotal
        CurrentSubtotalRow = r
        r = r + 1

        Return CurrentSubtotalRow

    End Function

    Private Function ShouldShowPool(ByVal Pool As CostPool) As Boolean
        If Pool.PoolClass <> PoolClassEnum.Indirect Then
            Return False
        End If

        For Each c As CostComponent In Pool.BaseComponents
            If IsLaborBasedComponent(c) Then
                Return True
            End If
        Next
        Return False
    End Function

    ''' <summary>
    ''' A component counts as labor-based in two cases. The first is when its original account has
    ''' both the Labor and ProposedDirectLabor flags, because the masked value must equal both
    ''' together. The second is when that account is the pool account of a pool whose type is
    ''' Indirect.
    ''' </summary>
    Private Function IsLaborBasedComponent(ByVal Component As CostComponent) As Boolean
        If Component Is Nothing OrElse Component.OriginalAccount Is Nothing Then
            Return False
        ElseIf (Component.OriginalAccount.ReportingCategory And (ReportingCategoryFlags.Labor Or ReportingCategoryFlags.ProposedDirectLabor)) = (ReportingCategoryFlags.Labor Or ReportingCategoryFlags.ProposedDirectLabor) Then
            Return True
        ElseIf Component.OriginalAccount.Pool.PoolType = PoolTypeEnum.Indirect AndAlso IsThePoolAccount(Component.OriginalAccount) Then
            Return True
        End If

        Return False
    End Function

    Private Function IsThePoolAccount(ByVal Account As Account) As Boolean
        Return (Account IsNot Nothing AndAlso Account.Pool IsNot Nothing AndAlso Account Is Account.Pool.Account)
    End Function

    ''' <summary>
    ''' Returns the same labor-based components, in base-component order, that WriteIndirectPool
    ''' selects with its own loop.
    ''' </summary>
    Private Function GetComponentList(ByVal Pool As CostPool) As List(Of CostComponent)
        Dim l As New List(Of CostComponent)

        For Each c As CostComponent In Pool.BaseComponents
            If IsLaborBasedComponent(c) Then
                l.Add(c)
            End If
        Next
        Return l
    End Function

    Public Overrides Sub EditReportSetup()
        Dim dlg As New LaborAccountsDialog
        ' The sheet is rebuilt only when the dialog is confirmed with OK.
        If dlg.ShowDialog(ReportView) = Global.System.Windows.Forms.DialogResult.OK Then
            ReBuild()
        End If
    End Sub

    ''' <summary>
    ''' Overridden with an empty body, so no row sizing is done for this report.
    ''' </summary>
    Public Overrides Sub AutoSizeRows()
    End Sub
#End Region

#Region " Private Methods "

    Private Sub PushLevel()
        _Level += 1
    End Sub

    Private Sub PopLevel()
        If _Level > 0 Then
            _Level -= 1
        End If
    End Sub

    ''' <summary>
    ''' Formats Value with Parms and indents the result by the current depth. PushLevel and PopLevel
    ''' bracket nested rows, and PopLevel never goes below 0.
    ''' </summary>
    Private Function ind(ByVal Value As String, ByVal ParamArray Parms() As Object) As String
        Return Indent(String.Format(Value, Parms), _Level)
    End Function

    ''' <summary>
    ''' Resolves a cell address or name. It returns DefaultValue for a Nothing reference, or when
    ''' reading or converting the value raises an exception.
    ''' </summary>
    Private Function GetWorksheetValue(Of T)(ByVal Reference As String, ByVal DefaultValue As T) As T
        If Reference Is Nothing Then
            Return DefaultValue
        Else
            Try
                Return ws.Cells(Reference).Value
            Catch ex As Exception
                Return DefaultValue
            End Try
        End If
    End Function

    ''' <summary>
    ''' Reference defaults to Name, which works for the workbook names AnnualBase and FeePercentage.
    ''' If the cell can't be resolved or converted to Decimal, any earlier saved value stays as it
    ''' was.
    ''' </summary>
    Private Sub SaveValue(ByVal Name As String, Optional ByVal Reference As String = "")
        If SavedEntries Is Nothing Then
            SavedEntries = New Dictionary(Of String, Decimal)
        End If

        If String.IsNullOrEmpty(Reference) Then
            Reference = Name
        End If

        Try
            Dim v As Decimal = CDec(ws.Cells(Reference).Value)

            If SavedEntries.ContainsKey(Name) Then
                SavedEntries(Name) = v
            Else
                SavedEntries.Add(Name, v)
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Returns the default, 0 unless given, for names never saved, including every name before the
    ''' first ReBuild.
    ''' </summary>
    Private Function GetSavedValue(ByVal Name As String, Optional ByVal DefaulValue As Decimal = 0) As Decimal
        If SavedEntries Is Nothing Then
            Return DefaulValue
        ElseIf SavedEntries.ContainsKey(Name) Then
            Return SavedEntries(Name)
        Else
            Return DefaulValue
        End If
    End Function

    Public Overrides Sub ReBuild()
        ReportView.GetLock()
        SaveValue("AnnualBase")
        SaveValue("FeePercentage")
        ' Each labor account's entered rate sits one column left of its mapped allocation cell. It
        ' is saved under the account id, which is the key WriteDirectPool reads back.
        For Each account As Account In Model.Accounts.FindAllFlag(ReportingCategoryFlags.Labor Or ReportingCategoryFlags.ProposedDirectLabor)
            If cMap.ContainsKey(account.id) Then
                Try
                    Dim cname As String = ws.Cells(cMap(account.id)).Cells(0, -1).Address
                    SaveValue(account.id, cname)
                Catch ex As Exception

                End Try
            End If
        Next
        ReportView.ReleaseLock()

        ' The entries are read before the base rebuild so they come from the sheet as it is now.
        MyBase.ReBuild()
    End Sub

    Private Sub MarkEntryField(ByVal r As Integer, ByVal c As Integer)
    End Sub

#End Region


End Class
