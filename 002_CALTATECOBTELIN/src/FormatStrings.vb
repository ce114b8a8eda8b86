''' <summary>
''' Holds named format strings for report cells and charts, plus a settable currency format, and
''' Converter.NumberFormatNameToValue looks them up by member name. The numeric codes use
''' spreadsheet number-format sections: positive, then negative in parentheses, then zero as a dash,
''' then text.
''' </summary>
Public Class FormatStrings
    Public Shared DollarCurrency As String = "_($* #,##0.00_);_($* (#,##0.00);_($* "" - ""??_);_(@_)"
    Public Shared NumericCurrency As String = "_( #,##0.00_);_( (#,##0.00);_( "" - ""??_);_(@_)"
    Public Shared Percentage As String = "0.00%"

    Public Shared StandardDate As String = "MM/dd/yyyy  "
    Public Shared RightAlignedDate As String = "MM/dd/yyyy "


    Public Shared ChartDecimal As String = "<DATA_VALUE:#,##0.00>"

    Public Shared LaborHours As String = "_( #,##0.0_);_( (#,##0.0);_( "" - ""??_);_(@_)"
    Public Shared WholePercentage As String = "0%"

    Public Shared Number As String = "_( #,##0.00_);_( (#,##0.00);_( "" - ""??_);_(@_)"
    Public Shared WholeNumber As String = "_( #,##0_);_( (#,##0);_( "" - ""??_);_(@_)"

    ''' <summary>
    ''' Currency starts as the dollar format. Because it is shared, changing it changes the value
    ''' for every caller.
    ''' </summary>
    Private Shared _Currency As String = DollarCurrency

    Public Shared Property Currency As String
        Get
            Return _Currency
        End Get
        Set(value As String)
            _Currency = value
        End Set
    End Property

    ''' <summary>
    ''' The thresholds are powers of 1024, so 1,572,864 gives "1.50 MB". Kilobytes are shown with no
    ''' decimals.
    ''' </summary>
    Public Shared Function FileSizeToString(Size As Long) As String
        If Size < 1024 Then
            Return String.Format("{0} bytes", Size)
        End If
        If Size < 1048576 Then
            Return String.Format("{0:f0} KB", Size / 1024)
        End If
        If Size < 1073741824 Then
            Return String.Format("{0:f2} MB", Size / 1048576)
        End If
        Return String.Format("{0:f2} GB", Size / 1073741824)
    End Function
End Class
