' Builds an editable labor rate calculator on the first worksheet. Each indirect cost pool gets a
' rate cell in the header row, and that cell carries a workbook name. Up to fixed row 50, each row
' turns an entered annual salary into a base hourly rate, then a burden per pool, then a total,
' fee and billing rate. ReBuild recalculates the model's rates and rewrites only those header rate
' cells. Its column order therefore has to match the pool order used when the sheet was first
' built.
Imports SpreadsheetGear

Public Class HourlyRateWorksheet
    Inherits Report

    Private ws As SpreadsheetGear.IWorksheet

    Public Overrides ReadOnly Property SupportsRateType As Boolean
        Get
            Return True
        End Get
    End Property

    Public Overrides Sub OnInitParameters()
        _Title = "Labor Rate Calculator"
        _RateType = RateTypeEnum.Forcast
    End Sub

    Public Overrides Function Calculate() As Boolean
        Services.Model.CalculateRates(Me.DateRange, Me.RateType)
        Return True
    End Function

    Private FeeCol As Integer

    Public Overrides Sub OnBuildReport()
        ws = Workbook.Worksheets(0)

        ' Only pools of the Indirect class become columns, kept in model order. ReBuild relies on
        ' the same filter and order.
        Dim Pools As New List(Of CostPool)
        For Each pool As CostPool In Services.Model.CostPools
            If pool.PoolClass = PoolClassEnum.Indirect Then
                Pools.Add(pool)
            End If
        Next

        r = FirstHeaderRow
        Dim i As Integer = 0
        Dim c_label As Integer = 1
        Dim c_salary As Integer = 2
        Dim c_base As Integer = 3
        Dim c_pools As Integer = 4
        ' Pool columns start at 4, and the total, fee and billing columns follow them. With two
        ' indirect pools, the pools sit in 4 and 5, the total in 6, fee in 7 and billing in 8.
        Dim c_total As Integer = c_pools + Pools.Count
        Dim c_fee As Integer = c_total + 1
        Dim c_bill As Integer = c_fee + 1

        ws.Cells(r + 1, c_label).Value = "Labor Category"
        ws.Cells(r + 1, c_salary).Value = "Annual Salary"
        ws.Cells(r + 1, c_base).Value = "Base Hourly Rate"

        i = 0

        For Each pool As CostPool In Pools
            ws.Cells(r, c_pools + i).Value = pool.GetRate(Me.DateRange, RateType)
            ws.Cells(r, c_pools + i).NumberFormat = FormatStrings.Percentage
            ' Each pool rate cell is named RefName & "Rate", and row formulas refer to that name.
            ' Typing over a header rate therefore changes every row.
            ws.Names.Add(pool.RefName & "Rate", fRef(r, c_pools + i))

            ws.Cells(r + 1, c_pools + i).Value = pool.ShortName
            i += 1
        Next

        ws.Cells(r + 1, c_total).Value = "Total Hourly Cost"

        ws.Cells(r, c_fee).Value = 0
        ws.Cells(r, c_fee).NumberFormat = FormatStrings.Percentage
        ws.Names.Add("FeePercentage", fRef(r, c_fee))

        ws.Cells(r + 1, c_fee).Value = "Fee"
        ws.Cells(r + 1, c_bill).Value = "Hourly Billing Rate"

        ws.Cells(r, 0, r + 1, c_bill).Font.Bold = True
        ws.Cells(r, 0, r + 1, c_bill).HorizontalAlignment = HAlign.Center

        r = FirstHeaderRow + 2

        While r < 50
            ws.Cells(r, c_label).Value = ""
            ws.Cells(r, c_salary).Value = 0
            ' Base hourly rate is salary divided by 2080 hours. For example, 52000 gives 25.
            ws.Cells(r, c_base).Formula = String.Format("={0}/(40*52)", adr(r, c_salary))

            i = c_pools
            For Each pool As CostPool In Pools
                ' A pool column is base rate times that pool's named rate. At 25 with rates of 30%
                ' and 10%, the pool columns hold 7.5 and 2.5.
                ws.Cells(r, i).Formula = String.Format("={0}*{1}", adr(r, c_base), pool.RefName & "Rate")
                i = i + 1
            Next

            ' Sums from the base column through the last pool column. Continuing the example, 25 +
            ' 7.5 + 2.5 = 35.
            ws.Cells(r, c_total).Formula = fSum(r, c_base, r, c_total - 1)

            ' Fee is the row total times the single FeePercentage cell, which starts at 0. A 10%
            ' fee on 35 gives 3.5, and the billing rate is then 38.5.
            ws.Cells(r, c_fee).Formula = String.Format("={0}*{1}", adr(r, c_total), "FeePercentage")

            ws.Cells(r, c_bill).Formula = fAdd(r, c_total, r, c_fee)

            ws.Cells(r, c_salary, r, c_bill).NumberFormat = FormatStrings.Currency
            r += 1
        End While

        LastDataCol = c_bill
        ' r has stopped at the first row after the loop, so the data rows end there.
        LastDataRow = r

        MyBase.FinishFormat()

        ws.Cells(0, c_label).ColumnWidth = 30

        ' Salary through fee columns get at least width 12. The billing column is not included
        ' because the loop stops before c_bill.
        i = c_salary
        While i < c_bill
            If ws.Cells(0, i).ColumnWidth < 12 Then
                ws.Cells(0, i).ColumnWidth = 12
            End If
            i = i + 1
        End While

        ws.Cells(FirstHeaderRow, c_bill + 2).Value = "Hint: you can overwrite any of the indirect rates with your own forcasted rate"
        ws.Cells(FirstHeaderRow, c_bill + 2, FirstHeaderRow + 2, c_bill + 4).Merge()
        ws.Cells(FirstHeaderRow, c_bill + 2).WrapText = True
    End Sub

    ''' <summary>
    ''' Shows gridlines and headings and switches the view to worksheet mode, so the sheet reads as
    ''' an editable grid.
    ''' </summary>
    Public Overrides Sub FinishFormat()
        ws.WindowInfo.DisplayGridlines = True
        ws.WindowInfo.DisplayHeadings = True
        ReportView.ViewMode = ViewModeEnum.Worksheet
    End Sub


    ''' <summary>
    ''' Rates are recalculated even before a workbook exists. The rest runs only on a built sheet.
    ''' </summary>
    Public Overrides Sub ReBuild()
        Calculate()
        If _Workbookset Is Nothing Then
            Return
        End If

        GetLock()
        ' Must equal c_pools from OnBuildReport. The loop walks the pools with the same Indirect
        ' filter and order, so each new rate lands in its own pool's named cell. Any rate the user
        ' typed over is replaced.
        Dim c As Integer = 4
        For Each pool As CostPool In Services.Model.CostPools
            If pool.PoolClass = PoolClassEnum.Indirect Then
                ws.Cells(FirstHeaderRow, c).Value = pool.GetRate(Me.DateRange, RateType)
                c = c + 1
            End If
        Next

        WriteTitle()
        ReleaseLock()

    End Sub

End Class
