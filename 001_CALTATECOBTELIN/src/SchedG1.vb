''' <summary>
''' Builds a reconciliation sheet linked to a Schedule G worksheet. It copies that sheet's rows from
''' FirstDataRow to TotalRow, then overlays formulas pointing back at the source, so the copy stays
''' live and adds a difference column. ScheduleG must be assigned before Title or BuildWorksheet is
''' used.
''' </summary>
Public Class SchedG1
    Inherits Schedule

    Private _ScheduleG As SchedG

    ''' <summary>
    ''' These column positions drive WriteHeader and FinishFormat, while BuildWorksheet addresses
    ''' cells through fixed numbers and FirstCol + j.
    ''' </summary>
    Public AccountNumberCol As Integer = FirstCol
    Public AccountNameCol As Integer = FirstCol + 1
    Public AmountCol As Integer = FirstCol + 2
    Public JobLedgerCol As Integer = FirstCol + 3
    Public DiffCol As Integer = FirstCol + 4
    Public NotesCol As Integer = FirstCol + 5
    Public RefsCol As Integer = FirstCol + 6
    Public TotalRow As Integer = -1

    Public Sub New()
        MyBase.New("")
    End Sub

    Public Property ScheduleG As SchedG
        Get
            Return Me._ScheduleG
        End Get
        Set(ByVal value As SchedG)
            Me._ScheduleG = value
        End Set
    End Property

    ''' <summary>
    ''' The title is derived from ScheduleG's pool, and assigned titles are discarded.
    ''' </summary>
    Public Overrides Property Title As String
        Get
            Return $"Reconciliation of {ScheduleG.Pool.ShortName} to Job Cost Ledger"
        End Get
        Set(value As String)
            'no-op
        End Set
    End Property

    Public Overrides Sub BuildWorksheet()
        If Me.ScheduleG Is Nothing Then Exit Sub

        Dim FirstRow As Integer = Me.FirstDataRow
        Dim LastRow As Integer = ScheduleG.TotalRow
        Dim j As Integer
        j = 0

        ' Source columns 1, 2, 3 and 5 map in order to FirstCol through FirstCol + 3, and source
        ' column 4 is not linked.
        Dim Cols() As Integer = {1, 2, 3, 5}
        ' The copy brings over values and formats, and the loop below then replaces cells with
        ' references.
        ScheduleG.Worksheet.Range(FirstRow, 1, LastRow, 5).Copy(ws.Range(FirstRow, 1, LastRow, 5), SpreadsheetGear.PasteType.PasteAll, SpreadsheetGear.PasteOperation.PasteOperationNone, False, False)

        For Row As Integer = FirstRow To LastRow
            For j = 0 To Cols.Length - 1
                ' Only non-blank source cells are linked, so empty cells are not turned into
                ' references that would display zeros.
                If ScheduleG.Worksheet.Cells(Row, Cols(j)).Text <> "" Then
                    ws.Cells(Row, FirstCol + j).Formula = fRef(ScheduleG.Worksheet, Row, Cols(j))
                End If
            Next
            ws.Cells(Row, 5).Formula = fDiff(Row, 4, Row, 3)
        Next
        ws.Cells(FirstRow, 3, LastRow, 5).NumberFormat = FormatStrings.Currency
        ' The first References cell links to the Schedule G sheet.
        ws.Hyperlinks.Add(ws.Cells(FirstRow, RefsCol), "", Me.adr(ScheduleG), "", ScheduleG.FullCaption)

    End Sub
    Public Overrides Sub WriteHeader()
        ws.Cells(Me.HeaderRow, Me.AccountNumberCol).Value = "Account"
        ws.Cells(Me.HeaderRow, Me.AccountNameCol).Value = "Description"
        ws.Cells(Me.HeaderRow, Me.AmountCol).Value = "Per General Ledger"
        ws.Cells(Me.HeaderRow, Me.JobLedgerCol).Value = "Per Job Cost Ledger"
        ws.Cells(Me.HeaderRow, Me.DiffCol).Value = "Difference"
        ws.Cells(Me.HeaderRow, Me.NotesCol).Value = "Notes"
        ws.Cells(Me.HeaderRow, Me.RefsCol).Value = "References"

        ws.Cells(Me.HeaderRow, Me.AccountNumberCol, Me.HeaderRow, Me.RefsCol).Font.Bold = True
        ws.Cells(Me.HeaderRow, Me.AccountNumberCol, Me.HeaderRow, Me.RefsCol).HorizontalAlignment = SpreadsheetGear.HAlign.Center
    End Sub

    Public Overrides Sub FinishFormat()
        Me.AutoFitAll()
        ' Set after AutoFitAll so the fixed Notes width is not overridden.
        ws.Cells(0, NotesCol).ColumnWidth = 30
        ws.Cells(0, RefsCol).Columns.HorizontalAlignment = SpreadsheetGear.HAlign.Center
    End Sub

End Class
