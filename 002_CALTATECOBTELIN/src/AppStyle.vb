' Holds the application's shared colour palette and fonts as static, read-only values, so every
' form draws with the same look.
Imports System.Drawing

Public Class AppStyle
    ''' <summary>
    ''' Every colour is fully opaque (alpha 255), and Background repeats this same value.
    ''' </summary>
    Public Shared ReadOnly BackgroundColor As Color = Color.FromArgb(255, 230, 237, 239)

    Public Shared ReadOnly Blue As Color = Color.FromArgb(255, 8, 76, 97)

    Public Shared ReadOnly Green1 As Color = Color.FromArgb(255, 61, 121, 44)
    Public Shared ReadOnly Green2 As Color = Color.FromArgb(255, 90, 166, 60)
    Public Shared ReadOnly Green3 As Color = Color.FromArgb(255, 135, 190, 113)
    Public Shared ReadOnly PaleGreen As Color = Color.FromArgb(255, 238, 245, 234)

    Public Shared ReadOnly YellowRed As Color = Color.FromArgb(255, 255, 188, 66)
    Public Shared ReadOnly CarrotOrange As Color = Color.FromArgb(255, 237, 155, 64)
    Public Shared ReadOnly Red As Color = Color.FromArgb(255, 219, 58, 52)

    Public Shared ReadOnly Background As Color = Color.FromArgb(255, 230, 237, 239)
    Public Shared ReadOnly Reports As Color = Color.FromArgb(255, 222, 225, 223)
    Public Shared ReadOnly Platinum As Color = Color.FromArgb(255, 226, 226, 226)
    Public Shared ReadOnly Gray As Color = Color.FromArgb(255, 148, 155, 150)
    Public Shared ReadOnly PowderBlue As Color = Color.FromArgb(255, 168, 216, 220)

    ''' <summary>
    ''' These fonts have no As clause, so the fields are typed Object and callers need a cast or
    ''' late binding to use them as a Font. Each one is a single shared instance, so disposing it
    ''' would affect every control that uses it.
    ''' </summary>
    Public Shared ReadOnly NormalFont = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Public Shared ReadOnly BoldFont = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Public Shared ReadOnly LargerFont = New System.Drawing.Font("Segoe UI", 14.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
End Class
