' Finds or creates an MDI child of the main form from a view name and type, configures it from the
' command parameters, and shows it when license and connection allow. The name is looked up in the
' UI configuration to fill in a missing type and to feed IView.Init. An open child with the same
' Name is reused. The form is returned in the result even when it stays hidden.
Imports System.Windows.Forms

Imports System.Xml

''' <summary>
''' Sets an MDI child
''' </summary>
<Command("SetView")> Public Class SetViewCommand
    Inherits BaseCommand

    Public Property Name As String
        Get
            Return Parameters("Name")
        End Get
        Set(value As String)
            Parameters("Name") = value
        End Set
    End Property

    Public Property Type As String
        Get
            Return Parameters("Type")
        End Get
        Set(value As String)
            Parameters("Type") = value
        End Set
    End Property

    Public Overrides Sub OnExecute()
        Dim viewType As String = Me.Type
        Dim viewName As String = Me.Name
        Dim main As Form = MainForm

        ' With neither a name nor a type there is nothing to open, and no result is set.
        If Not (viewType = "" AndAlso viewName = "") Then
            Dim node As XmlElement = Nothing
            If viewName <> "" Then
                node = UIConfig.SelectSingleNode("/ui:UI/ui:Views/ui:View[@Name='{0}']", viewName)
            End If

            ' Type falls back to the node's Type attribute and then to the name. Name falls back
            ' to the type. For example, Name=Home with no type and no attribute resolves to type
            ' Home.
            If viewType = "" Then
                If node IsNot Nothing AndAlso node.GetAttribute("Type") <> "" Then
                    viewType = node.GetAttribute("Type")
                Else
                    viewType = viewName
                End If
            ElseIf viewName = "" Then
                viewName = viewType
            End If

            Dim frm As Form = Nothing
            ' Matching on Name means a repeated request activates the existing form instead of
            ' creating another one.
            For Each child As Form In main.MdiChildren
                If child.Name = viewName Then
                    frm = child
                    Exit For
                End If
            Next

            If frm Is Nothing Then
                ' Tries the type as given, then prefixed with this command's namespace, then with
                ' View appended as well. For example, Contract tries Contract, then the
                ' namespace-qualified Contract, then ContractView. If none resolves, the method
                ' returns with no result.
                Dim t = System.Type.GetType(viewType)
                If t Is Nothing Then
                    t = System.Type.GetType(Me.GetType().Namespace & "." & viewType)
                    If t Is Nothing Then
                        t = System.Type.GetType(Me.GetType().Namespace & "." & viewType & "View")
                        If t Is Nothing Then
                            Return
                        End If
                    End If
                End If

                If t IsNot Nothing Then
                    frm = Activator.CreateInstance(t)
                    frm.Name = viewName
                    frm.MdiParent = main

                    ' Init gets the configuration node only when the name matched a View entry and
                    ' the form implements IView.
                    If node IsNot Nothing AndAlso frm.GetType.GetInterface(GetType(IView).Name) IsNot Nothing Then
                        DirectCast(frm, IView).Init(node)
                    End If
                End If
            End If

            If frm IsNot Nothing Then
                ' Title sets the caption. Any other key sets a writable, non-indexed property of
                ' the same name, converted from the string by its TypeConverter. Unknown keys and
                ' failed conversions are skipped. This also runs on reused forms.
                For Each key As String In Parameters.Keys
                    If key = "Name" OrElse key = "Type" Then Continue For
                    If key = "Title" Then
                        frm.Text = Parameters(key)
                    Else
                        Dim p As System.Reflection.PropertyInfo = frm.GetType().GetProperty(key)
                        If p Is Nothing OrElse Not p.CanWrite OrElse p.GetIndexParameters().Length <> 0 Then Continue For

                        Dim conv As Global.System.ComponentModel.TypeConverter = Global.System.ComponentModel.TypeDescriptor.GetConverter(p.PropertyType)
                        If conv Is Nothing Then Continue For

                        Try
                            p.SetValue(frm, conv.ConvertFrom(Parameters(key)), Nothing)
                        Catch ex As Exception
                            Continue For
                        End Try
                    End If
                Next

                Dim show As Boolean = True
                ' An IView form stays hidden if the license level is below its FeatureLevel, or if
                ' it needs a connection and WaitForSession returns False.
                If frm.GetType.GetInterface(GetType(IView).Name) IsNot Nothing Then
                    If Services.License.FeatureLevel < DirectCast(frm, IView).FeatureLevel Then show = False

                    If show AndAlso DirectCast(frm, IView).ConnectionRequired Then
                        show = Services.QBConnection.WaitForSession
                    End If
                End If

                If show Then
                    frm.Show()
                    frm.Activate()
                End If

                ' Succeeded is reported even when these checks kept the form hidden.
                _Result = New CommandResult(CommandStatusEnum.Succeeded, "", frm, Nothing)
            Else
                _Result = CommandResult.Failed("", Nothing)
            End If
        End If
    End Sub

End Class
