Public Class GraphicsUtil
    ''' <summary>
    ''' The four colours of a highlight (hover) gradient, all with the given alpha: 0 to 1 fill the
    ''' top part, 2 to 3 the bottom part; 2 also serves as the outline colour.
    ''' </summary>
    Public Shared Function HighlightBrushColors(ByVal Alpha As Integer) As Color()
        Return New Color() {Color.FromArgb(Alpha, 255, 251, 221), _
                            Color.FromArgb(Alpha, 255, 236, 171), _
                            Color.FromArgb(Alpha, 255, 214, 102), _
                            Color.FromArgb(Alpha, 255, 236, 169)}
    End Function

    ''' <summary>
    ''' A closed path round Rect with corners of the given radius. The radius is cut down to half
    ''' the shorter side; a radius of 0 or less gives a plain rectangle.
    ''' </summary>
    Public Shared Function RoundedRectangle(ByVal Rect As RectangleF, ByVal Radius As Integer) As Drawing2D.GraphicsPath
        Dim Path As New Drawing2D.GraphicsPath
        Dim d As Single = Math.Min(2 * Radius, Math.Min(Rect.Width, Rect.Height))

        If d <= 0 Then
            Path.AddRectangle(Rect)
        Else
            Path.AddArc(Rect.X, Rect.Y, d, d, 180, 90)
            Path.AddArc(Rect.Right - d, Rect.Y, d, d, 270, 90)
            Path.AddArc(Rect.Right - d, Rect.Bottom - d, d, d, 0, 90)
            Path.AddArc(Rect.X, Rect.Bottom - d, d, d, 90, 90)
            Path.CloseFigure()
        End If
        Return Path
    End Function

    Public Shared Function RoundedRectangle(ByVal Rect As Rectangle, ByVal Radius As Integer) As Drawing2D.GraphicsPath
        Return RoundedRectangle(New RectangleF(Rect.X, Rect.Y, Rect.Width, Rect.Height), Radius)
    End Function
End Class
