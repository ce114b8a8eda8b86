Public Class AccountNameIndex
    Inherits NameIndex

    Public Sub New()
        MyBase.New
    End Sub

    ''' <summary>
    ''' All five keys map to the same id. A key already held by another account is overwritten, so
    ''' the last account added wins.
    ''' </summary>
    Public Overloads Sub Add(ByVal Account As Account)
        ' Add name with full path
        Me.Add(Account.FullName, Account.id)

        ' Add name of entire structure-less path
        Me.Add(AccountName.GetPathWithoutNumbers(Account.FullName), Account.id)

        ' Add name with number
        Me.Add(Account.NameWithNumber, Account.id)

        ' Add name without number
        Me.Add(Account.Name, Account.id)

        ' Add id
        Me.Add(Account.id, Account.id)
    End Sub

    ''' <summary>
    ''' Removal is by key alone, so a key shared with another account is dropped for that account as
    ''' well.
    ''' </summary>
    Public Overloads Sub Remove(ByVal Account As Account)
        Me.Remove(Account.FullName)

        ' Remove name of entire structure-less path
        Me.Remove(AccountName.GetPathWithoutNumbers(Account.FullName))

        ' Remove name with number
        Me.Remove(Account.NameWithNumber)

        Me.Remove(Account.Name)
        Me.Remove(Account.id)
    End Sub

    ''' <summary>
    ''' Tries the exact key first, then retries with numbers stripped from the path. Returns an
    ''' empty string when neither matches.
    ''' </summary>
    Public Function Find(ByVal Name As String) As String
        Dim i As Integer = 0
        i = Me.IndexOf(Name)
        If i >= 0 Then
            Return Me(i)
        Else
            Dim simplifiedName As String = AccountName.GetPathWithoutNumbers(Name)
            i = Me.IndexOf(simplifiedName)
            If i >= 0 Then
                Return Me(i)
            End If
        End If
        Return String.Empty
    End Function

End Class
