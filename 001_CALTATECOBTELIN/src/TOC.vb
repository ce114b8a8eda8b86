' Builds the contents sheet. The WriteTitle override writes a blank caption row, the company name,
' the location, the fiscal year end and the title, each merged across the used width. It registers
' workbook names CompanyName, Location and DateRange that point at these cells on a sheet named
' TOC. BuildWorksheet then lists every schedule after index 0 of Builder.Schedules, with a
' hyperlink to each.
Imports SpreadsheetGear
''' <summary>
''' Table of Contents
''' </summary>
Public Class TOC
    Inherits Schedule
    Public Sub New()
        MyBase.New("")
        _Title = "Table of Contents"
    End Sub


    Public Overrides ReadOnly Property Key() As String
        Get
            ' The fixed key "_TOC" is the value ScheduleSorter compares when schedules are
            ' ordered.
            Return "_TOC"
        End Get
    End Property

    Public Overrides ReadOnly Property Caption() As String
        Get
            Return Name
        End Get
    End Property

    Public Overrides ReadOnly Property FullCaption() As String
        Get
            ' Returning an empty FullCaption leaves the title row of this sheet blank.
            Return String.Empty
        End Get
    End Property

    Protected Overrides Sub WriteTitle()
        ' Override so we print the company information. 
        Dim MaxColumn = Math.Max(ws.UsedRange.ColumnCount, 3)
        ws.Cells(TitleRow, FirstCol).Value = FullCaption
        ws.Cells(TitleRow, FirstCol).Font.Bold = True
        ws.Cells(TitleRow, FirstCol, TitleRow, MaxColumn).Merge()
        ws.Cells(TitleRow, FirstCol, TitleRow, MaxColumn).HorizontalAlignment = SpreadsheetGear.HAlign.Right

        ws.Cells(CompanyNameRow, FirstCol).Value = Model.Company.Name
        ws.Cells(CompanyNameRow, FirstCol).Font.Bold = True
        ws.Cells(CompanyNameRow, FirstCol, CompanyNameRow, MaxColumn).Merge()
        ws.Cells(CompanyNameRow, FirstCol, CompanyNameRow, MaxColumn).HorizontalAlignment = SpreadsheetGear.HAlign.Center
        ' The name formula hard-codes the sheet name 'TOC', so it only resolves while this
        ' worksheet carries that name.
        ws.Workbook.Names.Add("CompanyName", "='TOC'!" & ws.Cells(CompanyNameRow, FirstCol).Address)

        If String.IsNullOrEmpty(Model.Company.Location) Then
            ' A lone apostrophe is a text prefix: the cell displays empty but is not blank, and
            ' the Location name still points at a cell.
            ws.Cells(LocationRow, FirstCol).Value = "'"
        Else
            ws.Cells(LocationRow, FirstCol).Value = Model.Company.Location
            ws.Cells(LocationRow, FirstCol).Font.Bold = True
        End If
        ws.Cells(LocationRow, FirstCol, LocationRow, MaxColumn).Merge()
        ws.Cells(LocationRow, FirstCol, LocationRow, MaxColumn).HorizontalAlignment = SpreadsheetGear.HAlign.Center
        ws.Workbook.Names.Add("Location", "='TOC'!" & ws.Cells(LocationRow, FirstCol).Address)

        ' The date is formatted month/day/year from the end of the builder's date range.
        ws.Cells(DateRangeRow, FirstCol).Value = String.Format("Fiscal Year Ending {0:MM/dd/yyyy}", Builder.DateRange.End)
        ws.Cells(DateRangeRow, FirstCol).Font.Bold = True
        ws.Cells(DateRangeRow, FirstCol, DateRangeRow, MaxColumn).Merge()
        ws.Cells(DateRangeRow, FirstCol, DateRangeRow, MaxColumn).HorizontalAlignment = SpreadsheetGear.HAlign.Center
        ws.Workbook.Names.Add("DateRange", "='TOC'!" & ws.Cells(DateRangeRow, FirstCol).Address)

        ws.Cells(DescriptionRow, FirstCol).Value = Title
        ws.Cells(DescriptionRow, FirstCol).Font.Bold = True
        ws.Cells(DescriptionRow, FirstCol, DescriptionRow, MaxColumn).Merge()
        ws.Cells(DescriptionRow, FirstCol, DescriptionRow, MaxColumn).HorizontalAlignment = SpreadsheetGear.HAlign.Center

    End Sub

    Public Overrides ReadOnly Property ShowGridlines() As Boolean
        Get
            Return False
        End Get
    End Property

    Public Overrides Sub BuildWorksheet()
        ' Uses a local row counter instead of the shared r and skips a row between entries: with
        ' FirstDataRow 6, schedules 1, 2 and 3 land on rows 6, 8 and 10.
        Dim r = CInt(FirstDataRow)
        For i = 1 To Builder.Schedules.Count - 1
            Dim SS = Builder.Schedules(i)
            ws.Cells(r, 2).Value = SS.ShortTitle
            ' The hyperlink goes in column 1 beside the short title in column 2, and its screen
            ' tip is the schedule's full caption.
            ws.Hyperlinks.Add(ws.Cells(r, 1), "", adr(SS), "", SS.FullCaption)
            r += 2
        Next
    End Sub

End Class
