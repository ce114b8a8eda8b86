''' <summary>
''' Shared helpers that show errors in a modal ErrorDialog, disposing it once it closes, and turn an
''' exception chain into text. The message-only overload hides the details link. The exception
''' overloads fill the details using FormatException and fall back to the innermost exception's
''' message when the formatted message is empty. Fail does the same and then exits the application.
''' </summary>
Public Class ExceptionManager

    Public Shared Sub ShowError(ByVal MessageFormat As String, ByVal ParamArray Parms() As String)
        Dim Dlg As New ErrorDialog With {.CanShowDetail = False, .Message = String.Format(MessageFormat, Parms)}
        Dlg.ShowDialog()
        Dlg.Dispose()
    End Sub

    Public Shared Sub ShowError(ByVal Ex As Exception)
        ' An empty format produces an empty message, which selects the base-exception message
        ' below.
        ShowError(Ex, "")
    End Sub

    Public Shared Sub ShowError(ByVal Ex As Exception, ByVal MessageFormat As String, ByVal ParamArray Parms() As String)
        Dim Dlg As New ErrorDialog
        Dlg.Details = FormatException(Ex)
        Dim Msg As String = String.Format(MessageFormat, Parms)
        If Msg = "" Then
            Dlg.Message = Ex.GetBaseException().Message
        Else
            Dlg.Message = Msg
        End If
        Dlg.ShowDialog()
        Dlg.Dispose()
    End Sub

    Public Shared Sub Fail(ByVal Ex As Exception, ByVal MessageFormat As String, ByVal ParamArray Parms() As String)
        ShowError(Ex, MessageFormat, Parms)
        ' Runs only after the modal dialog closes. Application.Exit asks the message loops to end
        ' rather than stopping the calling code at once.
        Application.Exit()
    End Sub

    Public Shared Function FormatException(ByVal Ex As Exception) As String
        Dim SB As New System.Text.StringBuilder
        Dim Depth As Integer = 0
        ' Each inner message gets two more leading dots than the one before. For example, outer,
        ' inner and innermost give the outer message, then "..inner", then "....innermost". Only
        ' the outer exception's stack trace is appended.
        SB.AppendLine(Ex.Message)
        Dim Inner As Exception = Ex.InnerException
        While Inner IsNot Nothing
            Depth += 2
            SB.Append("."c, Depth)
            SB.AppendLine(Inner.Message)
            Inner = Inner.InnerException
        End While
        SB.AppendLine()
        SB.AppendLine("Stack Trace:")
        SB.Append(Ex.StackTrace)
        Return SB.ToString()
    End Function

    Public Shared Function ToXML(ByVal Ex As Exception) As System.Xml.XmlDocument
        Dim Doc As New System.Xml.XmlDocument
        ' The whole formatted text becomes the inner text of a single root element named Error.
        Doc.AppendChild(Doc.CreateElement("Error")).InnerText = FormatException(Ex)
        Return Doc
    End Function
End Class
