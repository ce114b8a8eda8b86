''' <summary>
''' Maps spreadsheet file choices between a file dialog and SpreadsheetGear save formats. The filter
''' offers four file types. A chosen name's extension is matched without regard to case, and any
''' other or missing extension falls back to the .xlsx Open XML format.
''' </summary>
Public Class ExcelUtil
    Public Shared Function FileDialogFilter() As String
        Return "Excel Workbook (*.xlsx)|*.xlsx|Excel 97-2003 Workbook (*.xls)|*.xls|CSV (Comma delimited) (*.csv)|*.csv|Text (Tab delimited) (*.txt)|*.txt"
    End Function
    Public Shared Function FileFormatFromName(ByVal Filename As String) As SpreadsheetGear.FileFormat
        Select Case IO.Path.GetExtension(Filename).ToLower()
            Case ".xls" : Return SpreadsheetGear.FileFormat.Excel8
            Case ".csv" : Return SpreadsheetGear.FileFormat.CSV
            Case ".txt" : Return SpreadsheetGear.FileFormat.Text
            Case Else : Return SpreadsheetGear.FileFormat.OpenXMLWorkbook
        End Select
    End Function
End Class
