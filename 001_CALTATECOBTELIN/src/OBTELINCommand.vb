' Base class for commands that need a connection session and a loaded cost model. CanExecute fails
' if no session becomes available. It reloads the model when there is none, when it has no company
' file, or when its file differs from the connection's company file. Subclasses can override the
' Requires* properties to skip either step.
Imports System.Windows.Forms

Public MustInherit Class OBTELINCommand
    Inherits BaseCommand


    Public Overridable ReadOnly Property RequiresConnection As Boolean
        Get
            Return True
        End Get
    End Property

    Public Overridable ReadOnly Property RequiresModel As Boolean
        Get
            Return True
        End Get
    End Property

    Public Overrides Function CanExecute() As Boolean
        If RequiresConnection AndAlso Not Services.QBConnection.WaitForSession() Then
            Return False
        End If

        If RequiresModel AndAlso (Services.Model Is Nothing OrElse Services.Model.Company.Filename = "" OrElse Services.Model.Company.Filename <> Services.QBConnection.CompanyFilename) Then
            ' A fresh model replaces the old one, so data loaded for another company file is not
            ' reused.
            Services.Model = New CostModel
            Services.Model.Load()
        End If

        Return True
    End Function


End Class
