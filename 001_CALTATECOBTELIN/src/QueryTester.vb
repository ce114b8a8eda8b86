''' <summary>
''' Lets a user write or generate an XML request, send it through the shared connection, and view or
''' save the response. On load, the request list is filled with the subclasses of Query found in the
''' entry assembly and its matching referenced assemblies. Choosing one creates an instance and
''' shows the XML of its built request. Fetch first parses the text, then saves the response
''' document to a temp file and passes its path to wb.Navigate. That temp path is made on first use,
''' reused by later fetches and Save Results, and deleted when the form closes.
''' </summary>
Public Class QueryTester

    Private _TempFile As String
    ''' <summary>
    ''' The path is chosen once. GetTempFileName creates an empty file, and that name plus ".xml"
    ''' becomes the path, for example tmpA1.tmp gives tmpA1.tmp.xml. The empty original is deleted
    ''' so only the .xml file is left after a fetch saves to it.
    ''' </summary>
    Private ReadOnly Property TempFile() As String
        Get
            If String.IsNullOrEmpty(_TempFile) Then
                Dim baseName As String = My.Computer.FileSystem.GetTempFileName
                _TempFile = baseName & ".xml"
                IO.File.Delete(baseName)
            End If
            Return _TempFile
        End Get
    End Property

    Private Sub QueryTester_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        LoadRequests()
    End Sub

    Private Sub QueryTester_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' This reads the backing field rather than the property, so closing the form before any
        ' fetch doesn't create a path. Delete errors are swallowed so the form still closes.
        If Not String.IsNullOrEmpty(_TempFile) AndAlso IO.File.Exists(_TempFile) Then
            Try
                IO.File.Delete(_TempFile)
            Catch ex As Exception
                'do nothing
            End Try
        End If
    End Sub
    Private Sub LoadRequests()
        ' If the toolbar has no RequestList combo, the list stays empty.
        Dim rCombo As Infragistics.Win.UltraWinToolbars.ComboBoxTool = ToolbarBuilder.FindComboBoxTool(ToolbarManager, "RequestList")
        If rCombo IsNot Nothing Then
            Dim assemblies As New List(Of Reflection.Assembly)
            assemblies.Add(System.Reflection.Assembly.GetEntryAssembly)
            For Each refAsm As System.Reflection.AssemblyName In System.Reflection.Assembly.GetEntryAssembly.GetReferencedAssemblies
                ' Only CALTATEC assemblies are scanned; one that fails to load is skipped so the
                ' rest still fill the list.
                If refAsm.Name.StartsWith("CALTATEC") Then
                    Try
                        assemblies.Add(System.Reflection.Assembly.Load(refAsm))
                    Catch ex As Exception
                        'do nothing, but we'd like to someday...
                    End Try
                End If
            Next
            For Each asm As System.Reflection.Assembly In assemblies
                For Each t As Type In asm.GetTypes()
                    ' IsSubclassOf leaves out Query itself. Each Type is stored as the item value,
                    ' with its name as the display text.
                    If t.IsSubclassOf(GetType(CALTATEC.OBTELIN.Query)) Then
                        rCombo.ValueList.ValueListItems.Add(t, t.Name)
                    End If
                Next
            Next
        End If
    End Sub

    Private Sub ToolbarManager_ToolClick(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinToolbars.ToolClickEventArgs) Handles ToolbarManager.ToolClick
        Select Case e.Tool.Key
            Case "NewRequest"
                Dim wt As New RequestWriter
                rtQuery.Text = wt.GetXML
            Case "RequestList"
                If e.ListToolItem IsNot Nothing Then
                    ' Activator.CreateInstance needs a parameterless constructor on the stored
                    ' type, and BuildRequest must run before Request is read.
                    Dim q As Query = CType(Activator.CreateInstance(CType(e.ListToolItem.Value, Type)), Query)
                    q.BuildRequest()
                    rtQuery.Text = q.Request.GetXML
                End If
            Case "Fetch"
                ExecRequest()
            Case "SaveRequest"
                If rtQuery.Text <> "" Then
                    Dim dlg As New SaveFileDialog
                    dlg.Filter = "XML Files (*.xml)|*.xml|All Files(*.*)|*.*"
                    dlg.FileName = "request.xml"
                    If dlg.ShowDialog = Windows.Forms.DialogResult.OK Then
                        Dim str As New IO.StreamWriter(dlg.OpenFile)
                        str.Write(rtQuery.Text)
                        str.Close()
                    End If
                    dlg.Dispose()
                End If
            Case "SaveResults"
                ' This only acts once a fetch has produced the temp file. An existing target is
                ' deleted first because CopyFile without overwrite throws when the target exists.
                If Not String.IsNullOrEmpty(_TempFile) AndAlso IO.File.Exists(_TempFile) Then
                    Dim dlg As New SaveFileDialog
                    dlg.Filter = "XML Files (*.xml)|*.xml|All Files(*.*)|*.*"
                    dlg.FileName = "response.xml"
                    If dlg.ShowDialog = Windows.Forms.DialogResult.OK Then
                        If IO.File.Exists(dlg.FileName) Then
                            IO.File.Delete(dlg.FileName)
                        End If
                        My.Computer.FileSystem.CopyFile(TempFile, dlg.FileName)
                    End If
                    dlg.Dispose()
                End If
        End Select
    End Sub

    Public Sub ExecRequest()
        Dim c As QBConnection = Services.QBConnection
        ' With no connection, Fetch does nothing.
        If c IsNot Nothing Then
            Dim doc As New Xml.XmlDocument
            Try
                ' The text is parsed only to check it, so malformed XML is reported before the
                ' connection is called.
                doc.LoadXml(rtQuery.Text)
            Catch ex As Exception
                MessageBox.Show("Error in request xml: " & ex.Message)
                Return
            End Try
            Try
                ' Every fetch overwrites the same file, so Save Results copies the latest
                ' response.
                c.GetDocument(rtQuery.Text).Save(TempFile)
                wb.Navigate(TempFile)
            Catch ex As Exception
                MessageBox.Show(ex.Message)
            End Try
        End If
    End Sub

    Private Sub ToolbarManager_ToolValueChanged(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinToolbars.ToolEventArgs) Handles ToolbarManager.ToolValueChanged
        If e.Tool.Key = "RequestList" Then
            Dim rCombo As Infragistics.Win.UltraWinToolbars.ComboBoxTool = CType(e.Tool, Infragistics.Win.UltraWinToolbars.ComboBoxTool)
            If rCombo.SelectedItem IsNot Nothing Then
                ' This repeats the instantiation from the RequestList click branch, here driven by
                ' a change of selection in the combo.
                Dim q As Query = CType(Activator.CreateInstance(CType(CType(rCombo.SelectedItem, Infragistics.Win.ValueListItem).DataValue, Type)), Query)
                q.BuildRequest()
                rtQuery.Text = q.Request.GetXML
            End If
        End If
    End Sub

End Class
