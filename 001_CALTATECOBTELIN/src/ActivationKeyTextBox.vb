' Keeps an activation key in the shape XXXXX-XXXXX-XXXXX-XXXXX while the user types. Key presses
' are limited to letters and digits until 20 key characters exist. Each text change rebuilds the
' text from the uppercase, hyphen-free key. Delete and Backspace set a flag from key down to key
' up that skips this rebuild.
Imports System.ComponentModel
Imports System.Text

''' <summary>
''' Input box for software activation keys
''' </summary>
Public Class ActivationKeyTextBox
    Inherits System.Windows.Forms.TextBox

    Private _DontFormat As Boolean = False

    ''' <summary>
    ''' Indicates if text is valid
    ''' </summary>
    ''' <returns>True if the key is valid</returns>
    Public ReadOnly Property IsValidKey As String
        Get
            ' A key counts as complete when exactly 20 characters remain after hyphens are
            ' removed.
            Return (CleanText.Length = 20)
        End Get
    End Property

    ''' <summary>
    ''' Gets the text without any hyphens
    ''' </summary>
    ''' <returns>The original key without dashes</returns>
    Public ReadOnly Property CleanText As String
        Get
            Return Me.Text.Replace("-", "").ToUpper()
        End Get
    End Property

    Public Sub New()
        MyBase.New()

        AddHandler Me.TextChanged, AddressOf HandleTextChanged
    End Sub

    Protected Overrides Sub OnKeyDown(e As KeyEventArgs)
        If e.KeyCode = Keys.Delete OrElse e.KeyCode = Keys.Back Then
            _DontFormat = True 'Don't mess with delete/backspace
        End If
    End Sub

    Protected Overrides Sub OnKeyPress(e As KeyPressEventArgs)
        ' Control characters always pass. For example, with 20 key characters present, typing A is
        ' rejected but Backspace still works.
        If Not (Char.IsLetterOrDigit(e.KeyChar) AndAlso CleanText.Length < 20) AndAlso Not Char.IsControl(e.KeyChar) Then
            e.Handled = True
        End If
    End Sub

    Protected Overrides Sub OnKeyUp(e As KeyEventArgs)
        _DontFormat = False
    End Sub

    Private Sub HandleTextChanged(sender As Object, e As EventArgs)
        If Not _DontFormat Then
            ' Detaching the handler stops the Text assignment below from re-entering this method.
            RemoveHandler Me.TextChanged, AddressOf HandleTextChanged

            Dim clean As String = CleanText
            Dim sb As StringBuilder = New StringBuilder()
            ' Keeps at most 20 characters and inserts a hyphen before positions 5, 10 and 15, so
            ' abcdefg becomes ABCDE-FG. Empty text skips the loop and gives an empty result.
            For ctr As Integer = 0 To Math.Min(clean.Length - 1, 19)
                If ctr > 0 AndAlso ctr Mod 5 = 0 Then
                    sb.Append("-")
                End If
                sb.Append(clean(ctr))
            Next

            Me.Text = sb.ToString()
            ' The caret goes to the end because the rebuilt text may differ in length from what
            ' was typed.
            Me.SelectionStart = Me.Text.Length
            Me.SelectionLength = 0

            AddHandler Me.TextChanged, AddressOf HandleTextChanged
        End If
    End Sub
End Class
