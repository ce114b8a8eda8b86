' Builds a summary sheet of claimed indirect rates, with one bold section per cost pool holding
' Pool, Base and Rate rows in the Claimed column and a link or unit label beside each. Home pools
' are written in a first pass and fringe pools in a second, both advancing the shared row cursor
' r. Pool totals are read from each pool's own schedule sheet. Bases come through sheet-level
' names of the form ClaimedBase plus the pool's RefName. Each rate cell is published as a name,
' RefName plus "Rate", for other sheets to use.
Imports SpreadsheetGear

Public Class SchedA
    Inherits Schedule
    ''' <summary>
    ''' These field initialisers run after the base constructor, so FirstCol is already 1 and the
    ''' three columns are 1, 2 and 3.
    ''' </summary>
    Public LabelCol As Integer = FirstCol
    Public ClaimedCol As Integer = FirstCol + 1
    Public RefsCol As Integer = FirstCol + 2
    Public Sub New()
        MyBase.New()
    End Sub
    Public Overrides Sub BuildWorksheet()
        r = FirstDataRow
        ' Home-pool bases are read from named cells on the SchedE sheet, not from each pool's own
        ' schedule.
        Dim Sch As SchedE = Builder.GetSchedule("SchedE", 0)
        ' Two separate passes put every home pool ahead of every fringe pool, whatever their order
        ' in the model.
        For Each CP As CostPool In Builder.Model.CostPools
            If CP.PoolClass = PoolClassEnum.Home Then
                ws.Cells(r, LabelCol).Value = CP.ShortName
                ws.Cells(r, LabelCol).Font.Bold = True
                r += 1
                Dim PBS As PoolBasedSchedule = Builder.GetScheduleForPool(CP, "")
                ' Without a pool schedule that has a total row, the section is only the bold name
                ' followed by a blank row.
                If PBS IsNot Nothing AndAlso PBS.TotalRow > 0 Then
                    ws.Cells(r, LabelCol).Value = Indent("Pool", 1)
                    ws.Cells(r, ClaimedCol).Formula = fRef(PBS.Worksheet, PBS.TotalRow, PBS.ClaimedCol)
                    ws.Cells(r, ClaimedCol).Style = Me(StyleFlags.Currency)
                    ' The link target is the top-left cell of the pool's sheet, and the link text
                    ' is that schedule's full caption.
                    ws.Hyperlinks.Add(ws.Cells(r, RefsCol), "", adr(PBS), "", PBS.FullCaption)
                    r += 1
                    ws.Cells(r, LabelCol).Value = Indent("Base", 1)
                    ws.Cells(r, ClaimedCol).Formula = fNamedRef(Sch.Worksheet, "ClaimedBase{0}", CP.RefName)
                    ws.Cells(r, ClaimedCol).Style = Me(StyleFlags.Currency)
                    ws.Hyperlinks.Add(ws.Cells(r, RefsCol), "", adr(Sch), "", Sch.FullCaption)
                    r += 1
                    ws.Cells(r, LabelCol).Value = Indent("Rate", 1)
                    ' Pool sits two rows up and Base one row up. For a section whose name is on
                    ' row 9, Pool is row 10, Base is row 11 and the rate on row 12 divides them,
                    ' giving 0 when the base is 0.
                    ws.Cells(r, ClaimedCol).Formula = fDiv(r - 2, ClaimedCol, r - 1, ClaimedCol)
                    ws.Cells(r, ClaimedCol).Style = Me(StyleFlags.Percentage)
                    ' ClearSheet deletes this sheet's names before every build, so the name is
                    ' created fresh on each run.
                    ws.Names.Add(CP.RefName & "Rate", fRef(r, ClaimedCol))
                    r += 1
                End If
                r += 1
            End If
        Next
        For Each CP As CostPool In Builder.Model.CostPools
            If CP.PoolClass = PoolClassEnum.Fringe Then
                ws.Cells(r, LabelCol).Value = CP.ShortName
                ws.Cells(r, LabelCol).Font.Bold = True
                r += 1
                Dim PBS As PoolBasedSchedule = Builder.GetScheduleForPool(CP, "")
                If PBS IsNot Nothing AndAlso PBS.TotalRow > 0 Then
                    ws.Cells(r, LabelCol).Value = Indent("Pool", 1)
                    ws.Cells(r, ClaimedCol).Formula = fRef(PBS.Worksheet, PBS.TotalRow, PBS.ClaimedCol)
                    ws.Cells(r, ClaimedCol).Style = Me(StyleFlags.Currency)
                    ws.Hyperlinks.Add(ws.Cells(r, RefsCol), "", adr(PBS), "", PBS.FullCaption)
                    r += 1
                    ws.Cells(r, LabelCol).Value = Indent(String.Format("Base ({0})", CP.AllocationUnits), 1)
                    ' Fringe bases come from a name on the pool's own sheet. Their number format
                    ' follows the allocation-units text, compared case-insensitively.
                    ws.Cells(r, ClaimedCol).Formula = fNamedRef(PBS.Worksheet, "ClaimedBase{0}", CP.RefName)
                    If CP.AllocationUnits.ToLower = "percentage" Then
                        ws.Cells(r, ClaimedCol).NumberFormat = FormatStrings.Percentage
                    Else
                        ws.Cells(r, ClaimedCol).NumberFormat = FormatStrings.Number
                    End If
                    ws.Hyperlinks.Add(ws.Cells(r, RefsCol), "", adr(PBS), "", PBS.FullCaption)
                    r += 1
                    ws.Cells(r, LabelCol).Value = Indent("Rate", 1)
                    ws.Cells(r, ClaimedCol).Formula = fDiv(r - 2, ClaimedCol, r - 1, ClaimedCol)
                    ws.Cells(r, ClaimedCol).Style = Me(StyleFlags.Currency)
                    ws.Names.Add(CP.RefName & "Rate", fRef(r, ClaimedCol))
                    ' On the rate row, the References cell carries the unit label instead of a
                    ' hyperlink.
                    ws.Cells(r, RefsCol).Value = StringUtil.AllocationUnitLabel(CP.AllocationUnits)
                    r += 1
                End If
                ' This blank row separates one pool section from the next.
                r += 1
            End If
        Next
    End Sub
    Public Overrides Sub WriteHeader()
        ws.Cells(HeaderRow, LabelCol).Value = "Cost Pool"
        ws.Cells(HeaderRow, ClaimedCol).Value = "Claimed"
        ws.Cells(HeaderRow, RefsCol).Value = "References"
        ' The header row is styled as one range across Label, Claimed and References.
        ws.Cells(HeaderRow, LabelCol, HeaderRow, RefsCol).Font.Bold = True
        ws.Cells(HeaderRow, LabelCol, HeaderRow, RefsCol).HorizontalAlignment = HAlign.Center
    End Sub
End Class
