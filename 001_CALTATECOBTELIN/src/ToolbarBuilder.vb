' Builds an Infragistics ribbon or toolbar layout on the owner form from an XML UI description.
' Build checks its settings, empties the toolbar manager and then works in two passes. First,
' every element carrying an id becomes a shared tool definition, made by a Create method that
' reflection picks from the element's local name. Then the tree is walked from the config root: a
' Build method picked the same way places instances of those tools into ribbon areas, tabs,
' groups, menus and toolbars, and elements with no Build method become plain instances when they
' name an already defined tool. The namespace manager and license read in Build are shared by all
' later steps.
Imports System.Xml
Imports System.Resources
Imports System.Linq
Imports Infragistics.Win
Imports Infragistics.Win.UltraWinToolbars
Imports System.Drawing
Imports System.Collections.Generic

Public Class ToolbarBuilder
    Public Const UI_SCHEMA_URI As String = "http://schemas.syrofen.com/UI.xsd"

    ''' <summary>
    ''' Root of the depth-first name search in FindControl, used by the control container tools.
    ''' </summary>
    Private _Owner As Form
    Private _Manager As UltraToolbarsManager
    ''' <summary>
    ''' Root of the UI description; its local name picks the first Build method, for example a root
    ''' named Ribbon runs BuildRibbon.
    ''' </summary>
    Private _Config As XmlElement
    Private _ResourceManager As ResourceManager
    ''' <summary>
    ''' Images not found in resources are also looked up under this folder; the default is relative
    ''' to the working directory.
    ''' </summary>
    Private _ImagePath As String = ".\"

    ''' <summary>
    ''' Stays Nothing until Build runs; every "ui:" XPath query in the Create and Build methods
    ''' depends on it.
    ''' </summary>
    Dim nm As XmlNamespaceManager
    ''' <summary>
    ''' Read in Build and used by FeatureEnabled, so a FeatureLevel attribute cannot be evaluated
    ''' before Build has assigned it.
    ''' </summary>
    Dim License As License

    Property Owner() As System.Windows.Forms.Form
        Get
            Return _Owner
        End Get
        Set(value As System.Windows.Forms.Form)
            _Owner = value
        End Set
    End Property

    ''' <summary>
    ''' Toolbar manager must be assigned
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Property Manager() As UltraToolbarsManager
        Get
            Return _Manager
        End Get
        Set(ByVal value As UltraToolbarsManager)
            _Manager = value
        End Set
    End Property

    Property Config() As XmlElement
        Get
            Return _Config
        End Get
        Set(ByVal value As XmlElement)
            _Config = value
        End Set
    End Property

    ReadOnly Property NamespaceManager() As XmlNamespaceManager
        Get
            Return nm
        End Get
    End Property

    Property ResourceManager() As System.Resources.ResourceManager
        Get
            Return _ResourceManager
        End Get
        Set(ByVal value As System.Resources.ResourceManager)
            _ResourceManager = value
        End Set
    End Property

    Property ImagePath() As String
        Get
            Return _ImagePath
        End Get
        Set(ByVal value As String)
            ' An empty or Nothing value resets the folder to the working directory, so
            ' Path.Combine in GetImage always gets a non-empty base.
            If String.IsNullOrEmpty(value) Then
                _ImagePath = ".\"
            Else
                _ImagePath = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Runs before anything is cleared, so a missing setting leaves the current toolbars untouched.
    ''' </summary>
    Private Sub ValidateSettings()
        If _Owner Is Nothing Then
            Throw New Exception("Owner is required for the toolbar builder")
        End If
        If _Manager Is Nothing Then
            Throw New Exception("Toolbar manager is required for the toolbar builder")
        End If
        If _Config Is Nothing Then
            Throw New Exception("Config needed for toolbar builder")
        End If
    End Sub

    Public Sub Build()
        ValidateSettings()
        'Clear toolbar manager
        For Each t As ToolBase In Manager.Tools
            ' Each popup container's hosted control is released before the tools are cleared, so a
            ' form control assigned by CreatePopupContainer is not still attached to a removed
            ' tool.
            If TypeOf t Is PopupControlContainerTool Then
                CType(t, PopupControlContainerTool).ResetControl()
            End If
        Next
        Manager.Toolbars.Clear()
        Manager.Tools.Clear()
        Manager.ResetState()

        License = Services.License

        ' Without a license the manager is left empty: the old tools are already cleared and no
        ' new ones are made.
        If License Is Nothing Then Exit Sub

        nm = UIConfig.NamespaceManager
        'build the tools - iterate over any node with an id
        For Each elem As XmlElement In _Config.SelectNodes(".//ui:*[@id]", nm)
            CreateTool(elem)
        Next

        'build the menu nodes
        BuildNode(_Config, Nothing)

        Manager.ToolbarSettings.AllowCustomize = DefaultableBoolean.False
        Manager.MdiMergeable = False
        Manager.LockToolbars = True

    End Sub

    Public Sub CreateTool(ByVal Node As XmlElement)
        ' FeatureEnabled is called outside the Try below, so a non-numeric FeatureLevel or
        ' FeatureFlag raises out of CreateTool and stops Build.
        If Node Is Nothing OrElse Not FeatureEnabled(Node) Then Exit Sub

        ' GetMethod with only a name finds public methods, so only the public Create methods of
        ' this class can be reached; an element such as Tab or Item with an id but no matching
        ' method is skipped.
        Dim mi As System.Reflection.MethodInfo = Me.GetType().GetMethod("Create" & Node.LocalName)
        If mi Is Nothing Then Exit Sub
        Dim params() As Object = {Node}
        Try
            ' Invoke wraps errors in a TargetInvocationException, so GetBaseException is used to
            ' show the inner message, for example the duplicate id text. One failing element does
            ' not stop the others.
            mi.Invoke(Me, params)
        Catch ex As Exception
            MessageBox.Show(ex.GetBaseException.Message)
        End Try
    End Sub

    Public Sub BuildNodes(ByVal NodeList As XmlNodeList, ByVal Container As Object)
        Dim element As XmlElement
        ' Each node is handed to BuildNode with the same container, so a child's handling is
        ' picked by its own local name.
        For Each element In NodeList
            BuildNode(CType(element, XmlElement), Container)
        Next
    End Sub

    Public Sub BuildNode(ByVal Node As XmlElement, ByVal Container As Object)
        If Node Is Nothing Then Exit Sub

        ' Build methods take the node and a container. Because Invoke passes the container as
        ' given, a Tab element under a toolbar fails the parameter type check, and that failure is
        ' shown as a message.
        Dim mi As System.Reflection.MethodInfo = Me.GetType().GetMethod("Build" & Node.LocalName)
        If mi Is Nothing Then
            ' Elements without a Build method are only placed when the container is a tools
            ' collection; under a tab collection or Nothing they are ignored.
            If TypeOf Container Is ToolsCollection Then
                BuildGenericTool(Node, CType(Container, ToolsCollection))
            End If
        Else
            Dim params() As Object = {Node, Container}
            Try
                mi.Invoke(Me, params)
            Catch ex As Exception
                MessageBox.Show(ex.GetBaseException.Message)
            End Try
        End If

    End Sub

    Public Sub CreateButton(ByVal Node As XmlElement)
        Dim id As String = Node.GetAttribute("id")
        ' Every Create method rejects an id already in Manager.Tools. The exception reaches the
        ' message box in CreateTool and the earlier definition is kept.
        If Manager.Tools.IndexOf(id) >= 0 Then
            Throw New Exception("Duplicate ribbon tool id: " & id)
        Else
            Dim t As New ButtonTool(id)
            ApplyStandardAttributes(Node, t)
            Manager.Tools.Add(t)
        End If
    End Sub

    Public Sub CreateLabel(ByVal Node As XmlElement)
        Dim id As String = Node.GetAttribute("id")
        If Manager.Tools.IndexOf(id) >= 0 Then
            Throw New Exception("Duplicate ribbon tool name: " & id)
        Else
            Dim t As New LabelTool(id)
            ApplyStandardAttributes(Node, t)
            Manager.Tools.Add(t)
        End If
    End Sub

    Public Sub CreateRecentDocumentsList(ByVal Node As XmlElement)
        Dim id As String = Node.GetAttribute("id")
        If Manager.Tools.IndexOf(id) >= 0 Then
            Throw New Exception("Duplicate ribbon tool name: " & id)
        Else
            Dim t As New LabelTool(id)
            ' Writes its defaults back into the config element, so a later Build, or
            ' ApplyInstanceAttributes on this same element when it is placed in a container, sees
            ' Caption and FontBold="true" unless FontBold was explicitly "false".
            If Node.GetAttribute("Caption") = "" Then Node.SetAttribute("Caption", "Recent Documents")
            If Not Node.GetAttribute("FontBold") = "false" Then Node.SetAttribute("FontBold", "true")
            ApplyStandardAttributes(Node, t)
            ' Stores a fixed marker in SharedProps.Tag, separate from the Command value that
            ' ApplyStandardAttributes puts in Tool.Tag.
            t.SharedProps.Tag = "RecentDocumentsListCaption"
            Manager.Tools.Add(t)
        End If
    End Sub


    Public Sub CreateStateButton(ByVal Node As XmlElement)
        Dim id As String = Node.GetAttribute("id")
        If Manager.Tools.IndexOf(id) >= 0 Then
            Throw New Exception("Duplicate ribbon tool name: " & id)
        Else
            Dim t As New StateButtonTool(id)
            ApplyStandardAttributes(Node, t)
            ' The tool is added before Checked and OptionSetKey are set, so these settings are
            ' applied to the registered tool.
            Manager.Tools.Add(t)
            If Node.GetAttribute("Value") = "true" Then
                t.Checked = True
            End If
            ' Buttons that share an OptionSet value are grouped under one option set; it is
            ' created once, when first named, and later buttons reuse it.
            If Node.GetAttribute("OptionSet") <> "" Then
                Dim os As String = Node.GetAttribute("OptionSet")
                If Manager.OptionSets.IndexOf(os) < 0 Then
                    Manager.OptionSets.Add(False, os)
                End If
                t.OptionSetKey = os
            End If
            t.MenuDisplayStyle = StateButtonMenuDisplayStyle.DisplayToolImage
        End If
    End Sub

    Public Sub CreateTextBox(ByVal Node As XmlElement)
        Dim id As String = Node.GetAttribute("id")
        If Manager.Tools.IndexOf(id) >= 0 Then
            Throw New Exception("Duplicate ribbon tool name: " & id)
        Else
            Dim t As New TextBoxTool(id)
            ApplyStandardAttributes(Node, t)
            Manager.Tools.Add(t)
            t.Text = Node.GetAttribute("Text")
            ' Width must be a whole number; a non-numeric value makes Integer.Parse throw, and the
            ' message is shown after the tool was already added.
            If Node.GetAttribute("Width") <> "" Then t.SharedProps.Width = Integer.Parse(Node.GetAttribute("Width"))
        End If
    End Sub

    Public Sub CreateComboBox(ByVal Node As XmlElement)
        Dim id As String = Node.GetAttribute("id")
        If Manager.Tools.IndexOf(id) >= 0 Then
            Throw New Exception("Duplicate ribbon tool name: " & id)
        Else
            Dim t As New ComboBoxTool(id)
            ApplyStandardAttributes(Node, t)
            Manager.Tools.Add(t)
            If Node.GetAttribute("Width") <> "" Then t.SharedProps.Width = Integer.Parse(Node.GetAttribute("Width"))
            ' Explicit Items take precedence over EnumSource, and the item whose Value string
            ' equals the combo's Value attribute becomes selected; with duplicate values the last
            ' match wins.
            If Node.SelectNodes("ui:Items/ui:Item", nm).Count > 0 Then
                For Each nd As XmlElement In Node.SelectNodes("ui:Items/ui:Item", nm)
                    Dim i As New ValueListItem(nd.GetAttribute("Value"), nd.GetAttribute("Text"))
                    t.ValueList.ValueListItems.Add(i)
                    If nd.GetAttribute("Value") = Node.GetAttribute("Value") Then t.SelectedItem = i
                Next
            ElseIf Node.GetAttribute("EnumSource") <> "" Then
                ' The type is looked up case-insensitively in this class's namespace, e.g.
                ' EnumSource="Units" gives "CALTATEC.OBTELIN.Units". An unknown name leaves the list
                ' empty.
                Dim eType As Type = Type.GetType(Me.GetType().Namespace & "." & Node.GetAttribute("EnumSource"), False, True)
                If eType IsNot Nothing Then
                    For Each eval As Object In [Enum].GetValues(eType)
                        Dim text As String = EnumUtil.ToDescription(eType, eval)
                        Dim i As New ValueListItem(eval, text)
                        t.ValueList.ValueListItems.Add(i)
                        ' For enums, the Value attribute is compared with the description text,
                        ' ignoring case, not with the enum member name; for example Value="metres"
                        ' selects an item described as "Metres".
                        If String.Compare(Node.GetAttribute("Value"), text, True) = 0 Then t.SelectedItem = i
                    Next
                End If
            End If

        End If
    End Sub

    Public Sub CreateMenu(ByVal Node As XmlElement)
        Dim id As String = Node.GetAttribute("id")

        If Manager.Tools.IndexOf(id) >= 0 Then
            Throw New Exception("Duplicate ribbon tool name: " & id)
        Else
            Dim t As New PopupMenuTool(id)
            ApplyStandardAttributes(Node, t)
            Manager.Tools.Add(t)
        End If
    End Sub

    Public Sub CreateColorPicker(ByVal Node As XmlElement)
        Dim id As String = Node.GetAttribute("id")
        If Manager.Tools.IndexOf(id) >= 0 Then
            Throw New Exception("Duplicate ribbon tool name: " & id)
        Else
            Dim t As New PopupColorPickerTool(id)
            ApplyStandardAttributes(Node, t)
            Manager.Tools.Add(t)
            If Node.GetAttribute("Value") <> "" Then
                Try
                    ' FromHtml accepts forms such as "#FF0000" or "Red"; an unparsable value is
                    ' ignored and the picker keeps its default colour.
                    t.SelectedColor = ColorTranslator.FromHtml(Node.GetAttribute("Value"))
                Catch ex As Exception
                End Try
            End If
        End If
    End Sub

    Public Sub CreateFontPicker(ByVal Node As XmlElement)
        Dim id As String = Node.GetAttribute("id")
        If Manager.Tools.IndexOf(id) >= 0 Then
            Throw New Exception("Duplicate ribbon tool name: " & id)
        Else
            Dim t As New FontListTool(id)
            ApplyStandardAttributes(Node, t)
            Manager.Tools.Add(t)
        End If
    End Sub

    Public Sub CreateControlContainer(ByVal Node As XmlElement)
        Dim id As String = Node.GetAttribute("id")
        If Manager.Tools.IndexOf(id) >= 0 Then
            Throw New Exception("Duplicate ribbon tool name: " & id)
        Else
            Dim t As New ControlContainerTool(id)
            ApplyStandardAttributes(Node, t)
            Manager.Tools.Add(t)
            If Node.GetAttribute("Control") <> "" Then
                ' The control is searched for by Name through the whole owner form; if none
                ' matches, the container is added with no control.
                Dim o As Control = FindControl(Node.GetAttribute("Control"), Owner)
                If o IsNot Nothing Then
                    t.Control = o
                End If
            End If
        End If
    End Sub

    Public Sub CreatePopupContainer(ByVal Node As XmlElement)
        Dim id As String = Node.GetAttribute("id")
        If Manager.Tools.IndexOf(id) >= 0 Then
            Throw New Exception("Duplicate ribbon tool name: " & id)
        Else
            Dim t As New PopupControlContainerTool(id)
            ApplyStandardAttributes(Node, t)
            Manager.Tools.Add(t)
            t.DropDownArrowStyle = DropDownArrowStyle.Standard
            If Node.GetAttribute("Control") <> "" Then
                Dim o As Control = FindControl(Node.GetAttribute("Control"), Owner)
                If o IsNot Nothing Then
                    t.Control = o
                End If
            End If
        End If
    End Sub

    Public Sub CreateGallery(ByVal Node As XmlElement)
        Dim id As String = Node.GetAttribute("id")
        If Manager.Tools.IndexOf(id) >= 0 Then
            Throw New Exception("Duplicate ribbon tool name: " & id)
        Else
            Dim t As New PopupGalleryTool(id)
            ApplyStandardAttributes(Node, t)
            ' These attributes are parsed before the tool is added, so a bad number or boolean
            ' throws before the gallery reaches Manager.Tools.
            If Node.HasAttribute("MinDropDownColumns") Then t.MinDropDownColumns = Integer.Parse(Node.GetAttribute("MinDropDownColumns"))
            If Node.HasAttribute("MaxPreviewColumns") Then t.MaxPreviewColumns = Integer.Parse(Node.GetAttribute("MaxPreviewColumns"))
            If Node.HasAttribute("ShowPreviewInRibbon") Then t.ShowPreviewInRibbon = Boolean.Parse(Node.GetAttribute("ShowPreviewInRibbon"))
            Manager.Tools.Add(t)
            For Each elemGroup As XmlElement In Node.SelectNodes("ui:Groups/ui:Group", nm)
                Dim g As New GalleryToolItemGroup(elemGroup.GetAttribute("id"), elemGroup.GetAttribute("Caption"))
                t.Groups.Add(g)
                For Each elemItem As XmlElement In elemGroup.SelectNodes("ui:Item", nm)
                    Dim ti As New GalleryToolItem(elemItem.GetAttribute("id"), elemItem.GetAttribute("Caption"))
                    Dim im As String = elemItem.GetAttribute("Image")
                    If im.Length > 0 Then
                        ' Gallery items only ever try the "_32" image, with no fallback to the
                        ' plain name or a small image.
                        ti.Settings.Appearance.Image = GetImage(im & "_32")
                    End If
                    t.Items.Add(ti)
                    ' A group holds item keys, so each item is added to the gallery first and then
                    ' referenced by its id from its group.
                    g.Items.Add(ti.Key)
                Next
            Next
            For Each elemFilter As XmlElement In Node.SelectNodes("ui:Filters/ui:Filter", nm)
                Dim l As New List(Of String)
                For Each elem As XmlElement In elemFilter.SelectNodes("ui:Item", nm)
                    l.Add(elem.GetAttribute("GroupId"))
                Next
                ' The filter's Name serves as both its key and its caption; its GroupId entries
                ' list the groups it shows.
                t.GroupFilters.Add(New GalleryToolItemGroupFilter(elemFilter.GetAttribute("Name"), elemFilter.GetAttribute("Name"), l.ToArray))
            Next
        End If
    End Sub

    Public Sub CreateMDIWindowList(Node As System.Xml.XmlElement)
        Dim id As String = Node.GetAttribute("id")
        If Manager.Tools.IndexOf(id) >= 0 Then
            Throw New Exception("Duplicate ribbon tool name: " & id)
        Else
            Dim t As New MdiWindowListTool(id)
            ApplyStandardAttributes(Node, t)
            Manager.Tools.Add(t)
        End If
    End Sub

    ''' <summary>
    ''' Depth-first search that returns the first control, the parent included, whose Name matches
    ''' exactly; Nothing if no control in the tree matches.
    ''' </summary>
    Function FindControl(ByVal Name As String, ByVal Parent As Control) As Control
        If Parent.Name = Name Then
            Return Parent
        Else
            Dim c1 As Control = Nothing
            For Each c As Control In Parent.Controls
                c1 = FindControl(Name, c)
                If c1 IsNot Nothing Then Return c1
            Next
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' The container argument is ignored; each ribbon area is filled from its own fixed XPath, and
    ''' the tabs go through BuildTab because their local name is Tab.
    ''' </summary>
    Public Sub BuildRibbon(ByVal Node As XmlElement, ByVal Container As Object)
        BuildNodes(Node.SelectNodes("ui:ApplicationMenu/ui:Left/ui:*", nm), Manager.Ribbon.ApplicationMenu.ToolAreaLeft.Tools)
        BuildNodes(Node.SelectNodes("ui:ApplicationMenu/ui:Right/ui:*", nm), Manager.Ribbon.ApplicationMenu.ToolAreaRight.Tools)
        BuildNodes(Node.SelectNodes("ui:ApplicationMenu/ui:Bottom/ui:*", nm), Manager.Ribbon.ApplicationMenu.FooterToolbar.Tools)
        BuildNodes(Node.SelectNodes("ui:Tabs/ui:Tab", nm), Manager.Ribbon.Tabs)
        BuildNodes(Node.SelectNodes("ui:QuickAccess/ui:*", nm), Manager.Ribbon.QuickAccessToolbar.Tools)
    End Sub

    Public Sub BuildToolbars(ByVal Node As XmlElement, ByVal Container As Object)
        Dim element As XmlElement
        ' Only direct Toolbar children are built, each with no container, since BuildToolbar
        ' creates its own toolbar.
        For Each element In Node.SelectNodes("ui:Toolbar", nm)
            BuildToolbar(CType(element, XmlElement), Nothing)
        Next
    End Sub

    Public Sub BuildToolbar(ByVal Node As XmlElement, ByVal Container As Object)
        Dim name As String = Node.GetAttribute("Name")
        ' The toolbar key falls back to the id when Name is empty; with both empty, AddToolbar
        ' receives an empty key.
        If String.IsNullOrEmpty(name) Then name = Node.GetAttribute("id")
        Dim TB As UltraToolbar = Manager.Toolbars.AddToolbar(name)
        If Node.GetAttribute("IsMainMenu") = "true" Then
            TB.IsMainMenuBar = True
        End If
        If Node.GetAttribute("Row") <> "" Then
            TB.DockedRow = Integer.Parse(Node.GetAttribute("Row"))
        End If
        If Node.GetAttribute("Col") <> "" Then
            TB.DockedColumn = Integer.Parse(Node.GetAttribute("Col"))
        End If
        If Node.GetAttribute("ImageSize") = "Large" Then
            TB.Settings.UseLargeImages = DefaultableBoolean.True
        End If
        If Node.GetAttribute("AllowCustomize") = "False" Then
            TB.Settings.AllowCustomize = DefaultableBoolean.False
        End If
        If Node.GetAttribute("ToolDisplayStyle") <> "" Then
            ' Enum.Parse is case-sensitive here and throws on an unknown name; BuildNode's Try
            ' catches it and shows the message, and the toolbar stays added with the settings
            ' applied so far.
            TB.Settings.ToolDisplayStyle = [Enum].Parse(GetType(ToolDisplayStyle), Node.GetAttribute("ToolDisplayStyle"))
        End If
        If Node.GetAttribute("CaptionPlacement") <> "" Then
            TB.Settings.CaptionPlacement = [Enum].Parse(GetType(Infragistics.Win.TextPlacement), Node.GetAttribute("CaptionPlacement"))
        End If

        If Node.GetAttribute("FillRow") = "true" Then
            TB.Settings.FillEntireRow = DefaultableBoolean.True
        End If
        If Node.GetAttribute("Visible") = "false" Then
            TB.Visible = False
        End If
        ' Hidden from the toolbar list, which fits with customization being switched off at the
        ' end of Build.
        TB.ShowInToolbarList = False

        ' All child elements are passed on; a ToolTip or other element with neither ref nor id
        ' gives an empty key and is skipped by BuildGenericTool.
        BuildNodes(Node.SelectNodes("ui:*", nm), TB.Tools)
    End Sub

    Public Sub BuildTab(ByVal Node As XmlElement, ByVal Container As RibbonTabCollection)
        Dim tab As New RibbonTab(Node.GetAttribute("id"), Node.GetAttribute("Caption"))
        Container.Add(tab)
        ' Only Group children are used, so other elements directly under a Tab are ignored.
        BuildNodes(Node.SelectNodes("ui:Group", nm), tab.Groups)
    End Sub

    Public Sub BuildGroup(ByVal Node As XmlElement, ByVal Container As RibbonGroupCollection)
        Dim group As New RibbonGroup(Node.GetAttribute("id"), Node.GetAttribute("Caption"))
        Container.Add(group)
        BuildNodes(Node.SelectNodes("ui:*", nm), group.Tools)
        ' A Command on a group adds an extra button keyed "<group id>_Advanced", for example
        ' "Font_Advanced", carrying the command as its Tag, and makes it the group's dialog box
        ' launcher.
        If Node.GetAttribute("Command") <> "" Then
            Dim skey As String = Node.GetAttribute("id") & "_Advanced"
            Dim t As New ButtonTool(skey)
            t.Tag = Node.GetAttribute("Command")
            Manager.Tools.Add(t)
            group.DialogBoxLauncherKey = skey
        End If
    End Sub

    Public Sub BuildGenericTool(ByVal Node As XmlElement, ByVal Container As ToolsCollection)
        Dim key As String = Node.GetAttribute("ref")
        ' A "ref" attribute places an existing tool again under another element; without it the
        ' element's own id is used, so a definition element can also serve as its own placement.
        If key = "" Then key = Node.GetAttribute("id")
        If key <> "" AndAlso Manager.Tools.IndexOf(key) >= 0 Then
            Dim t As ToolBase = Container.AddTool(key)
            ' AddTool creates a new instance of the shared tool, so the attributes applied here
            ' are per placement, apart from Visible and Enabled, which go through SharedProps.
            ApplyInstanceAttributes(Node, t)
        End If
    End Sub

    Public Sub BuildMenu(ByVal Node As XmlElement, ByVal Container As ToolsCollection)
        Dim key As String = Node.GetAttribute("ref")
        If key = "" Then key = Node.GetAttribute("id")
        If key <> "" AndAlso Manager.Tools.IndexOf(key) >= 0 Then
            ' The cast fails if the referenced key is not a PopupMenuTool; BuildNode shows that
            ' error and the instance already added by AddTool stays in the container.
            Dim t As PopupMenuTool = CType(Container.AddTool(key), PopupMenuTool)
            ApplyInstanceAttributes(Node, t)
            ' Menu children are built into the menu's own tools, so nested Menu elements recurse
            ' through BuildNode into BuildMenu.
            BuildNodes(Node.SelectNodes("ui:*", nm), t.Tools)
            t.DropDownArrowStyle = DropDownArrowStyle.Standard
        End If
    End Sub

    Private Sub ApplyStandardAttributes(ByVal Node As XmlElement, ByVal Tool As ToolBase)
        'Caption attribute
        Tool.SharedProps.Caption = Node.GetAttribute("Caption").Replace("&", "&&")

        'Image name
        Dim imageName As String = Node.GetAttribute("Image")

        If imageName = "" Then
            ' With no image the tool shows text only; image tools keep their default display
            ' style.
            Tool.SharedProps.DisplayStyle = ToolDisplayStyle.TextOnlyAlways
        Else

            Dim img As Image
            'first try a large image plus an 16x16 small image
            img = GetImage(imageName & "_32")
            If img Is Nothing Then img = GetImage(imageName)
            If img IsNot Nothing Then Tool.SharedProps.AppearancesLarge.Appearance.Image = img

            Dim sm As Image
            sm = GetImage(imageName & "_16")
            ' The small image falls back to the large one; for example Image="Open" with Open_32
            ' present and Open_16 missing uses Open_32 in both sizes.
            If sm Is Nothing Then sm = img
            If sm IsNot Nothing Then Tool.SharedProps.AppearancesSmall.Appearance.Image = sm

        End If

        ' The Command attribute is kept in Tool.Tag, and an element without one gets an empty
        ' string.
        Tool.Tag = Node.GetAttribute("Command")

        If Node.GetAttribute("Visible") = "false" Then Tool.SharedProps.Visible = False
        If Node.GetAttribute("Enabled") = "false" Then Tool.SharedProps.Enabled = False

        'tooltip element xml to formatted text
        Dim elementTooltip As XmlElement
        elementTooltip = CType(Node.SelectSingleNode("ui:ToolTip", nm), XmlElement)
        If elementTooltip Is Nothing Then
            ' Without a ToolTip child element, the plain ToolTip attribute is used, and no title
            ' or formatted text is set.
            Tool.SharedProps.ToolTipText = Node.GetAttribute("ToolTip")
            Exit Sub
        End If

        ' The ToolTip element's inner XML becomes the formatted tooltip and the plain text is
        ' cleared, so only the formatted version is shown.
        Tool.SharedProps.ToolTipText = ""
        Tool.SharedProps.ToolTipTitle = elementTooltip.GetAttribute("Title")
        Tool.SharedProps.ToolTipTextFormatted = elementTooltip.InnerXml
    End Sub

    ''' <summary>
    ''' Lookup order is the resource manager, then Name as a path relative to the working directory,
    ''' then Name under ImagePath; the first image found wins and Nothing means none was found.
    ''' </summary>
    Private Function GetImage(ByVal Name As String) As Image

        Dim img As Image = Nothing
        If ResourceManager IsNot Nothing Then
            ' GetObject gives Nothing for a missing name, which lets the file lookups run; a
            ' resource that is not an Image fails this cast.
            img = CType(ResourceManager.GetObject(Name), Image)
        End If

        'Try the local file system
        If img Is Nothing AndAlso System.IO.File.Exists(Name) Then
            Try
                ' Unreadable or non-image files are ignored and the next source is tried.
                img = Image.FromFile(Name)
            Catch ex As Exception
            End Try
        End If


        'try toolbar.xml file path
        If img Is Nothing AndAlso System.IO.File.Exists(System.IO.Path.Combine(ImagePath, Name)) Then
            Try
                img = Image.FromFile(System.IO.Path.Combine(ImagePath, Name))
            Catch ex As Exception
            End Try
        End If

        Return img

    End Function

    Private Sub ApplyInstanceAttributes(ByVal Node As XmlElement, ByVal Tool As ToolBase)

        Dim imageSize As String = Node.GetAttribute("ImageSize")
        ' Any value other than "Large", including none, resets the ribbon minimum size to Normal
        ' for this placement.
        If imageSize = "Large" Then
            Tool.InstanceProps.MinimumSizeOnRibbon = RibbonToolSize.Large
        Else
            Tool.InstanceProps.MinimumSizeOnRibbon = RibbonToolSize.Normal
        End If
        ' These write SharedProps, so "false" on any one placement hides or disables the tool
        ' everywhere it appears.
        If Node.GetAttribute("Visible") = "false" Then Tool.SharedProps.Visible = False
        If Node.GetAttribute("Enabled") = "false" Then Tool.SharedProps.Enabled = False

        If Node.GetAttribute("BeginGroup") = "true" Then Tool.InstanceProps.IsFirstInGroup = True
        If Node.GetAttribute("FontBold") = "true" Then
            ' Bold is set for both the large and small appearances of this placement only.
            Tool.InstanceProps.AppearancesLarge.Appearance.FontData.Bold = DefaultableBoolean.True
            Tool.InstanceProps.AppearancesSmall.Appearance.FontData.Bold = DefaultableBoolean.True
        End If
    End Sub

    ''' <summary>
    ''' Returns Nothing when the key is absent, so callers can test for the tool without catching an
    ''' exception.
    ''' </summary>
    Public Shared Function FindTool(ByVal Manager As UltraToolbarsManager, ByVal Key As String) As ToolBase
        Dim i As Integer = Manager.Tools.IndexOf(Key)
        If i >= 0 Then Return Manager.Tools(i)
        Return Nothing
    End Function

    ''' <summary>
    ''' Returns Nothing both when the key is missing and when it names a tool of another type.
    ''' </summary>
    Public Shared Function FindComboBoxTool(ByVal Manager As UltraToolbarsManager, ByVal Key As String) As ComboBoxTool
        Dim t As ToolBase = ToolbarBuilder.FindTool(Manager, Key)
        If t IsNot Nothing AndAlso TypeOf t Is ComboBoxTool Then
            Return CType(t, ComboBoxTool)
        Else
            Return Nothing
        End If
    End Function

    Private Function FeatureEnabled(ByVal Node As XmlElement) As Boolean
        If Node Is Nothing Then Return False

        ' An element with no FeatureLevel is always shown, whatever the license.
        If Node.GetAttribute("FeatureLevel") = "" Then
            Return True 'default to always show
        Else
            Dim n As Integer = Integer.Parse(Node.GetAttribute("FeatureLevel"))

            ' Example: FeatureLevel="2" with a license level of 3 passes. FeatureFlag="1" then
            ' gives 1 And 3 = 1, so the tool is shown, while FeatureFlag="4" gives 4 And 3 = 0, so
            ' it is hidden.
            If License.FeatureLevel >= n Then
                If Node.GetAttribute("FeatureFlag") <> "" Then
                    Dim f As Integer = Integer.Parse(Node.GetAttribute("FeatureFlag"))
                    Return (f And License.FeatureLevel) <> 0

                Else
                    Return True
                End If
            Else
                'This feature is disabled
                Return False
            End If
        End If

    End Function

End Class
