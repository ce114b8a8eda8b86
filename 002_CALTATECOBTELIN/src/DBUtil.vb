Imports System.Data.SQLite
Imports System.Globalization

''' <summary>
''' Helpers for the SQLite budget files: connections, queries and null-safe reading of values.
''' </summary>
Public Module DBUtil
    Public Function OpenConnection(Filename As String, [ReadOnly] As Boolean) As SQLiteConnection
        Dim Cn As New SQLiteConnection(String.Format("Data Source={0};Version=3;FailIfMissing={1};Read Only={2}", Filename, [ReadOnly], [ReadOnly]))
        Cn.Open()
        Return Cn
    End Function

    ''' <summary>
    ''' Creates an empty database file. False when the file cannot be created.
    ''' </summary>
    Public Function CreateDataFile(Filename As String) As Boolean
        Try
            Using Cn As New SQLiteConnection(String.Format("Data Source={0};Version=3;FailIfMissing=False", Filename))
                Cn.Open()
            End Using
            Return IO.File.Exists(Filename)
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Runs a script of several statements inside the transaction.
    ''' </summary>
    Public Sub ExecTransacted(Cn As SQLiteConnection, Tx As SQLiteTransaction, Script As String)
        Using Cmd As New SQLiteCommand(Script, Cn, Tx)
            Cmd.ExecuteNonQuery()
        End Using
    End Sub

    Public Sub ExecNonQuery(Cn As SQLiteConnection, SqlFormat As String, ParamArray Args() As Object)
        Using Cmd As New SQLiteCommand(String.Format(CultureInfo.InvariantCulture, SqlFormat, Args), Cn)
            Cmd.ExecuteNonQuery()
        End Using
    End Sub

    Public Function GetTable(Cn As SQLiteConnection, Sql As String) As DataTable
        Return GetTable(Cn, Nothing, Sql)
    End Function

    Public Function GetTable(Cn As SQLiteConnection, Tx As SQLiteTransaction, Sql As String) As DataTable
        Dim Table As New DataTable
        Using Cmd As New SQLiteCommand(Sql, Cn, Tx)
            Using Adapter As New SQLiteDataAdapter(Cmd)
                Adapter.Fill(Table)
            End Using
        End Using
        Return Table
    End Function

    ''' <summary>
    ''' The first column of the first row, or Nothing when there is no row.
    ''' </summary>
    Public Function GetScalar(Cn As SQLiteConnection, Sql As String) As Object
        Using Cmd As New SQLiteCommand(Sql, Cn)
            Dim V As Object = Cmd.ExecuteScalar
            If V Is DBNull.Value Then Return Nothing
            Return V
        End Using
    End Function

    Public Function GetScalar(Cmd As SQLiteCommand, DefaultValue As Object) As Object
        Dim V As Object = Cmd.ExecuteScalar
        If V Is Nothing OrElse V Is DBNull.Value Then Return DefaultValue
        Return V
    End Function

    ''' <summary>
    ''' The first row that matches the filter, or Nothing.
    ''' </summary>
    Public Function GetRow(Table As DataTable, FilterFormat As String, ParamArray Args() As Object) As DataRow
        Dim Rows() As DataRow = Table.Select(String.Format(CultureInfo.InvariantCulture, FilterFormat, Args))
        If Rows.Length = 0 Then Return Nothing
        Return Rows(0)
    End Function

    ''' <summary>
    ''' The column's value converted to T; DefaultValue when the row, the column or the value is
    ''' missing, or when the value does not convert.
    ''' </summary>
    Public Function GetRowValue(Of T)(Row As DataRow, Column As String, DefaultValue As T) As T
        If Row Is Nothing OrElse Row.Table Is Nothing OrElse Not Row.Table.Columns.Contains(Column) Then Return DefaultValue
        If Row.RowState = DataRowState.Deleted Then Return DefaultValue
        Return GetValue(Row(Column), DefaultValue)
    End Function

    Public Function GetValue(Of T)(Value As Object, DefaultValue As T) As T
        If Value Is Nothing OrElse Value Is DBNull.Value Then Return DefaultValue
        If TypeOf Value Is T Then Return DirectCast(Value, T)
        Try
            Dim Target As Type = GetType(T)
            Target = If(Nullable.GetUnderlyingType(Target), Target)
            If Target.IsEnum Then
                If TypeOf Value Is String Then Return [Enum].Parse(Target, Value, True)
                Return [Enum].ToObject(Target, Convert.ToInt64(Value, CultureInfo.InvariantCulture))
            End If
            If Target Is GetType(Date) AndAlso TypeOf Value Is String Then
                If String.IsNullOrEmpty(Value) Then Return DefaultValue
                Return CObj(Date.Parse(Value, CultureInfo.InvariantCulture))
            End If
            If Target Is GetType(Object) Then Return Value
            If (TypeOf Value Is String) AndAlso String.IsNullOrEmpty(Value) AndAlso Target IsNot GetType(String) Then Return DefaultValue
            Return Convert.ChangeType(Value, Target, CultureInfo.InvariantCulture)
        Catch ex As Exception
            Return DefaultValue
        End Try
    End Function

    ''' <summary>
    ''' Compares the column's value (DefaultValue when null) with Value; 0 when equal.
    ''' </summary>
    Public Function Compare(Of T)(Row As DataRow, Column As String, Value As T, DefaultValue As T) As Integer
        Return Comparer(Of T).Default.Compare(GetRowValue(Row, Column, DefaultValue), Value)
    End Function

    ''' <summary>
    ''' Assigns the value only when it differs from the column's; True when it changed.
    ''' </summary>
    Public Function SetIfChanged(Row As DataRow, Column As String, Value As Object) As Boolean
        Dim Current As Object = Row(Column)
        Dim NewValue As Object = If(Value, DBNull.Value)
        If Current Is DBNull.Value AndAlso NewValue Is DBNull.Value Then Return False
        If Current IsNot DBNull.Value AndAlso NewValue IsNot DBNull.Value Then
            If Object.Equals(Current, NewValue) Then Return False
            If Convert.ToString(Current, CultureInfo.InvariantCulture) = Convert.ToString(NewValue, CultureInfo.InvariantCulture) Then Return False
        End If
        Row(Column) = NewValue
        Return True
    End Function

    Public Function b2i(Value As Boolean) As Integer
        Return If(Value, 1, 0)
    End Function

    Public Function o2s(Value As Object) As String
        If Value Is Nothing OrElse Value Is DBNull.Value Then Return ""
        Return Value.ToString
    End Function
End Module
