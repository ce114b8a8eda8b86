''' <summary>
''' The base class for a request that writes its XML with a RequestWriter.
''' </summary>
Public MustInherit Class Request
    Private _Writer As RequestWriter

    Public MustOverride Sub OnBuild()

    Public ReadOnly Property Writer() As RequestWriter
        Get
            If _Writer Is Nothing Then _Writer = New RequestWriter
            Return _Writer
        End Get
    End Property

    ''' <summary>
    ''' GetXML closes the writer, so content can only be added during the first Build.
    ''' </summary>
    Public Overridable Function Build() As String
        OnBuild()
        Return Writer.GetXML
    End Function
End Class
