''' <summary>
''' Marks one account inactive through an account modification carrying its ListID and EditSequence.
''' The request is written into a new RequestWriter created for version "6.0".
''' </summary>
Public Class SetAccountInactiveQuery
    Inherits Query

#Region " Properties "

    Public Property AccountId As String
    Public Property EditSequence As String

#End Region

    Public Overrides Function OnBuildRequest() As Boolean

        Me._Request = New RequestWriter("6.0")
        Me._Request.PushElement("AccountModRq")
        Me._Request.PushElement("AccountMod")
        Me._Request.Element("ListID", AccountId)
        Me._Request.Element("EditSequence", EditSequence)
        Me._Request.Element("IsActive", "false")
        Me._Request.PopElement()
        Me._Request.PopElement()
        Return True

    End Function

End Class
