''' <summary>
''' Builds a start page of link columns from the Reports, Setup, Help and Tools menus in UIConfig,
''' with Tools appended below Setup in the second column. Each section gets a bold heading and a
''' green rule, and each Button element becomes an ImageLink running its Command. Buttons are
''' filtered by license feature level and the ShowOnStartPage flag. After the panels are filled,
''' each column is narrowed or widened to fit its longest link text.
''' </summary>
Public Class HomeView

    ''' <summary>
    ''' These are only the widths used at creation. SizeColumn later sets every control's width from
    ''' a local value of the same name.
    ''' </summary>
    Private LabelWidth As Integer = 266
    Private ItemHeight As Integer = 36
    Private IconSize As Integer = 32
    
    Private Sub HomeView_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Icon = My.Resources.house
        lblCompany.Text = Services.Model.Company.Name
        LoadControls()
        SizeColumns()
    End Sub

    Private Sub LoadControls()
        ' Reports and Tools pass a node test, so their headings are omitted when that menu is
        ' absent. Setup and Help headings always appear.
        AddHeading(FlowPanel1, "Reports", "//ui:Menu[@id='Reports']")
        AddNodes(FlowPanel1, UIConfig.SelectNodes("//ui:Menu[@id='Reports']/ui:Button"))

        AddHeading(FlowPanel2, "Setup && Configuration")
        AddNodes(FlowPanel2, UIConfig.SelectNodes("//ui:Menu[@id='Setup']/ui:Button"))

        AddHeading(FlowPanel3, "Help && Support")
        AddNodes(FlowPanel3, UIConfig.SelectNodes("//ui:Menu[@id='Help']/ui:Button"))

        AddHeading(FlowPanel2, "Tools", "//ui:Menu[@id='Tools']")
        AddNodes(FlowPanel2, UIConfig.SelectNodes("//ui:Menu[@id='Tools']/ui:Button"))
    End Sub

    Private Sub AddHeading(ByVal Panel As FlowLayoutPanel, ByVal Text As String, Optional ByVal NodeTest As String = "")
        If String.IsNullOrEmpty(NodeTest) OrElse UIConfig.SelectNodes(NodeTest).Count <> 0 Then
            Dim l As New Label
            l.AutoSize = True
            l.Font = New Font(Me.Font, FontStyle.Bold)
            l.Text = Text
            l.Size = New Size(LabelWidth, ItemHeight)
            ' The 16-pixel top padding separates sections, and bottom alignment keeps the text
            ' next to the rule below it.
            l.Padding = New Padding(0, 16, 0, 0)
            l.TextAlign = ContentAlignment.BottomLeft
            Panel.Controls.Add(l)

            Dim li As New Line
            li.Size = New Size(LabelWidth, 3)
            li.Thickness = 1
            li.StartColor = AppStyle.Green1
            li.EndColor = AppStyle.Green1
            Panel.Controls.Add(li)
        End If
    End Sub

    Private Sub AddNode(ByVal Panel As FlowLayoutPanel, ByVal Node As Xml.XmlElement)
        If Node Is Nothing Then Return
        ' A missing FeatureLevel always shows the button. Otherwise it must not exceed the
        ' licensed level, so FeatureLevel="3" with license level 2 hides it.
        If Node.GetAttribute("FeatureLevel") = "" OrElse Integer.Parse(Node.GetAttribute("FeatureLevel")) <= Services.License.FeatureLevel Then
            ' Only the exact value "false" hides a button. A missing attribute shows it.
            If Node.GetAttribute("ShowOnStartPage") <> "false" Then
                Dim l As New ImageLink
                ' The Image attribute names a resource, and the "_32" suffix picks the 32-pixel
                ' variant.
                If Node.HasAttribute("Image") Then l.Image = My.Resources.ResourceManager.GetObject(Node.GetAttribute("Image") & "_32")
                ' ToolTip text is preferred. Otherwise the Caption is used, with a doubled
                ' ampersand collapsed to one.
                If Node.GetAttribute("ToolTip") = "" Then
                    l.Text = Node.GetAttribute("Caption").Replace("&&", "&")
                Else
                    l.Text = Node.GetAttribute("ToolTip")
                End If
                l.Command = Node.GetAttribute("Command")
                l.Size = New Size(LabelWidth, ItemHeight)
                Panel.Controls.Add(l)
            End If
        End If
    End Sub

    Private Sub AddNodes(ByVal Panel As FlowLayoutPanel, ByVal NodeList As Xml.XmlNodeList)
        For Each n As Xml.XmlElement In NodeList
            AddNode(Panel, n)
        Next
    End Sub

    Private Sub SizeColumns()
        SizeColumn(FlowPanel1)
        SizeColumn(FlowPanel2)
        SizeColumn(FlowPanel3)
    End Sub
    Private Sub SizeColumn(ByVal Panel As FlowLayoutPanel)
        Dim x As String = ""
        Dim sz As SizeF
        ' Picks the link text with the most characters, not the widest one when measured. Headings
        ' are not considered but are resized too.
        For Each c As Control In Panel.Controls
            If TypeOf c Is ImageLink Then
                If CType(c, ImageLink).Text.Length > x.Length Then x = CType(c, ImageLink).Text
            End If
        Next
        sz = StringSize(x)
        ' For example, a longest text measuring 200 px gives 200 + 32 + 16 = 248 for each control
        ' and a 264-pixel column.
        Dim LabelWidth As Integer = CInt(sz.Width + IconSize + 16)
        Dim ColumnWidth As Integer = LabelWidth + 16
        For Each c As Control In Panel.Controls
            c.Width = LabelWidth
        Next
        Panel.Width = ColumnWidth


    End Sub
    Private Function StringSize(ByVal s As String) As SizeF
        Dim gr As Graphics = Me.CreateGraphics
        Dim f As Font = New Font(Me.Font, FontStyle.Bold)
        ' 1000 is the wrap width passed to MeasureString, so longer text is measured as wrapped.
        StringSize = gr.MeasureString(s, f, 1000)
        ' The font and Graphics are created on each call, so both are disposed here.
        f.Dispose()
        gr.Dispose()
    End Function

End Class
