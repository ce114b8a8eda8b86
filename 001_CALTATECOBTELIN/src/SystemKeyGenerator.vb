' Makes and checks short keys tied to the local baseboard. Each WMI baseboard value is MD5-hashed
' and Base64-encoded, and the letters and digits of all the hashes are joined in upper case.
' CreateKey takes a random seven-character run from that string. Matches accepts any seven
' characters found in it.
Imports System.Management

Public Class SystemKeyGenerator

  Public Shared Function Matches(ByVal OtherKey As String) As Boolean

    If String.IsNullOrEmpty(OtherKey) Then Return False

    Dim keystring As String = OtherKey.Replace("-", "")

    If String.IsNullOrEmpty(keystring) Then Return False
    ' Dashes are ignored, so "ABC-DEFG" and "ABCDEFG" both count as seven characters.
    If keystring.Length <> 7 Then Return False

    Dim hash As String = GetLocalHash()
    If String.IsNullOrEmpty(hash) Then Return False

    Return (hash.IndexOf(keystring) >= 0)

  End Function

  Public Shared Function CreateKey() As String
    Dim hash As String = GetLocalHash()
    ' The upper bound is exclusive, so start lies in 0..Length-7 and characters start..start+6
    ' stay inside the hash.
    Dim start As Integer = New Random().Next(0, hash.Length - 6)

    Dim sb As New System.Text.StringBuilder
    For i As Integer = start To start + 6
      sb.Append(hash.Chars(i))
      ' A dash after the third character gives keys shaped like "ABC-DEFG".
      If sb.Length = 3 Then
        sb.Append("-")
      End If
    Next
    Return sb.ToString

  End Function

  Private Shared Function GetHash(Value As String) As String

    Dim md5Standard = System.Security.Cryptography.MD5.Create
    Dim sEncoder As New System.Text.ASCIIEncoding
    Dim sCryptopass As String = System.Convert.ToBase64String(md5Standard.ComputeHash(sEncoder.GetBytes(Value)))

    Return sCryptopass
  End Function

  Private Shared Function GetBoardInfo() As String()

    Dim boardinfo As New List(Of String)
    Try
      Dim search As New ManagementObjectSearcher(
               "select Manufacturer, Model, Tag, SerialNumber, OtherIdentifyingInfo from Win32_BaseBoard")

      For Each info As ManagementObject In search.Get()
        For Each data As PropertyData In info.Properties
          If data.Value IsNot Nothing Then
            Dim value As String = data.Value.ToString()
            If Not String.IsNullOrEmpty(value) Then
              boardinfo.Add(value)
            End If
          End If
        Next
      Next
    Catch ex As Exception
      ' Something went wrong 
      boardinfo.Add("NoData")
    End Try

    ' A failed query, or a board with no values, still yields one entry to hash.
    If (boardinfo.Count = 0) Then
      boardinfo.Add("NoData")
    End If

    Return boardinfo.ToArray
  End Function

  Private Shared Function GetLocalHash() As String
    Dim sb As New System.Text.StringBuilder

    For Each value As String In GetBoardInfo()
      Dim hash As String = GetHash(value)
      For i = 0 To hash.Length - 1
        ' Drops '+', '/' and '=' from the Base64 text.
        If Char.IsLetterOrDigit(hash.Chars(i)) Then
          sb.Append(Char.ToUpper(hash.Chars(i)))
        End If
      Next
    Next

    Return sb.ToString
  End Function

End Class
