Imports System.ComponentModel
Imports System.Reflection

''' <summary>
''' Converts enum values to and from their display text: the Description attribute of the member
''' when it has one, else the member's name. Where several members share a value, the first one
''' declared names it.
''' </summary>
Public Class EnumUtil
    Private Shared Function DescriptionOf(Field As FieldInfo) As String
        Dim A As DescriptionAttribute = Attribute.GetCustomAttribute(Field, GetType(DescriptionAttribute))
        If A IsNot Nothing Then Return A.Description
        Return Field.Name
    End Function

    Private Shared Function Fields(EnumType As Type) As FieldInfo()
        Return EnumType.GetFields(BindingFlags.Public Or BindingFlags.Static)
    End Function

    Public Shared Function ToDescription(EnumType As Type, Value As Object) As String
        Dim V As Long = Convert.ToInt64(Value)
        For Each F As FieldInfo In Fields(EnumType)
            If Convert.ToInt64(F.GetValue(Nothing)) = V Then Return DescriptionOf(F)
        Next
        Return Convert.ToString(Value)
    End Function

    ''' <summary>
    ''' Matches the description or the member name, ignoring case. DefaultValue when none does.
    ''' </summary>
    Public Shared Function ParseDescription(EnumType As Type, Text As String, Optional DefaultValue As Object = Nothing) As Object
        For Each F As FieldInfo In Fields(EnumType)
            If String.Equals(DescriptionOf(F), Text, StringComparison.OrdinalIgnoreCase) OrElse String.Equals(F.Name, Text, StringComparison.OrdinalIgnoreCase) Then
                Return F.GetValue(Nothing)
            End If
        Next
        Return DefaultValue
    End Function

    ''' <summary>
    ''' One description for each distinct value, in declaration order.
    ''' </summary>
    Public Shared Function ToDescriptionList(EnumType As Type) As Object()
        Return ToLabelDictionary(EnumType).Values.Cast(Of Object).ToArray
    End Function

    Public Shared Function ToLabelDictionary(EnumType As Type) As Dictionary(Of Integer, String)
        Dim D As New Dictionary(Of Integer, String)
        For Each F As FieldInfo In Fields(EnumType)
            Dim V As Integer = Convert.ToInt32(F.GetValue(Nothing))
            If Not D.ContainsKey(V) Then D.Add(V, DescriptionOf(F))
        Next
        Return D
    End Function
End Class
