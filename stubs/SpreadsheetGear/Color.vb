' Stand-in for SpreadsheetGear: a replacement that hands the work on to ClosedXML.
' SpreadsheetGear.Color (used unqualified by the program) and SpreadsheetGear.Drawing.Color
' (used fully qualified). Drawing.Color lives inside a standard module so that a plain "Color"
' in files importing both namespaces binds to SpreadsheetGear.Color and is not ambiguous.

Namespace SpreadsheetGear

    Public Structure Color
        Private ReadOnly _argb As Integer

        Private Sub New(argb As Integer)
            _argb = argb
        End Sub

        Public Shared Function FromArgb(red As Integer, green As Integer, blue As Integer) As Color
            Return FromArgb(255, red, green, blue)
        End Function

        Public Shared Function FromArgb(alpha As Integer, red As Integer, green As Integer, blue As Integer) As Color
            Return New Color(((alpha And 255) << 24) Or ((red And 255) << 16) Or ((green And 255) << 8) Or (blue And 255))
        End Function

        Public Shared Function FromArgb(argb As Integer) As Color
            Return New Color(argb)
        End Function

        Public ReadOnly Property A As Byte
            Get
                Return CByte((_argb >> 24) And 255)
            End Get
        End Property
        Public ReadOnly Property R As Byte
            Get
                Return CByte((_argb >> 16) And 255)
            End Get
        End Property
        Public ReadOnly Property G As Byte
            Get
                Return CByte((_argb >> 8) And 255)
            End Get
        End Property
        Public ReadOnly Property B As Byte
            Get
                Return CByte(_argb And 255)
            End Get
        End Property

        Public Function ToArgb() As Integer
            Return _argb
        End Function

        Public Shared Widening Operator CType(c As Drawing.DrawingTypes.Color) As Color
            Return FromArgb(c.ToArgb())
        End Operator

        Public Shared Widening Operator CType(c As System.Drawing.Color) As Color
            Return FromArgb(c.ToArgb())
        End Operator

        Public Shared Widening Operator CType(c As Color) As System.Drawing.Color
            Return System.Drawing.Color.FromArgb(c.ToArgb())
        End Operator

        Public Shared Operator =(x As Color, y As Color) As Boolean
            Return x._argb = y._argb
        End Operator
        Public Shared Operator <>(x As Color, y As Color) As Boolean
            Return x._argb <> y._argb
        End Operator
        Public Overrides Function Equals(obj As Object) As Boolean
            Return TypeOf obj Is Color AndAlso CType(obj, Color)._argb = _argb
        End Function
        Public Overrides Function GetHashCode() As Integer
            Return _argb
        End Function
        Public Overrides Function ToString() As String
            Return String.Format("Color [A={0}, R={1}, G={2}, B={3}]", A, R, G, B)
        End Function
    End Structure

End Namespace

Namespace SpreadsheetGear.Drawing

    Public Module DrawingTypes
        Public Structure Color
            Private ReadOnly _argb As Integer
            Private Sub New(argb As Integer)
                _argb = argb
            End Sub
            Public Shared Function FromArgb(red As Integer, green As Integer, blue As Integer) As Color
                Return FromArgb(255, red, green, blue)
            End Function
            Public Shared Function FromArgb(alpha As Integer, red As Integer, green As Integer, blue As Integer) As Color
                Return New Color(SpreadsheetGear.Color.FromArgb(alpha, red, green, blue).ToArgb())
            End Function
            Public Function ToArgb() As Integer
                Return _argb
            End Function
        End Structure
    End Module

End Namespace
