' Builds docked tool-window panes on a supplied dock manager from the ToolWindows.xml resource,
' which is loaded on first use and cached. Build styles the manager, then builds each top-level
' Pane not marked Visible="False". The public BuildPane builds one pane found by Name anywhere in
' the config. Each built pane gets a new dock area at the place named by its Dock attribute,
' optionally sized by Width. InitPane recurses: a Pane element with child nodes becomes a group of
' its visible child Panes, and any other becomes a control pane hosting a control created by
' reflection from its Type and Assembly attributes.
Imports System.Xml

Public Class ToolWindowBuilder
    ' Get config object from resource file
    Private ReadOnly Property Config() As XmlDocument
        Get
            If _Config Is Nothing Then
                _Config = ResourceLoader.GetConfigFile("ToolWindows.xml")
            End If
            Return _Config
        End Get
    End Property
    ' Build tabbed tool windows from config xpath: /ToolWindows/Panes/Pane
    Public Sub Build()
        _Manager.CaptionStyle = Infragistics.Win.UltraWinDock.CaptionStyle.None
        _Manager.UnpinnedTabAreaAppearance.BackColor = AppStyle.BackgroundColor
        _Manager.DefaultPaneSettings.CaptionAppearance.BackColor = AppStyle.BackgroundColor
        _Manager.UnpinnedTabStyle = Infragistics.Win.UltraWinTabs.TabStyle.Office2010
        _Manager.WindowStyle = Infragistics.Win.UltraWinDock.WindowStyle.Office2007AutoHide
        For Each c As XmlElement In Config.SelectNodes("/ToolWindows/Panes/Pane")
            ' A missing Visible attribute reads as an empty string, so only the exact text "False"
            ' hides a pane.
            If c.GetAttribute("Visible") <> "False" Then BuildPane(c)
        Next
    End Sub
    Public Function BuildPane(ByVal PaneName As String) As Infragistics.Win.UltraWinDock.DockablePaneBase
        ' Searches at any depth and takes the first match, so nested panes can be built alone; an
        ' unknown name returns Nothing.
        Dim p As XmlElement = Config.SelectSingleNode("//Pane[@Name='" & PaneName & "']")
        If p Is Nothing Then
            Return Nothing
        Else
            Return BuildPane(p)
        End If
    End Function
    Private Function BuildPane(ByVal PaneConfig As XmlElement) As Infragistics.Win.UltraWinDock.DockablePaneBase
        Dim p As Infragistics.Win.UltraWinDock.DockablePaneBase = InitPane(PaneConfig)
        Dim d As Infragistics.Win.UltraWinDock.DockedLocation = Infragistics.Win.UltraWinDock.DockedLocation.DockedRight
        d = GetDockedLocation(PaneConfig)
        ' Every call adds a new dock area, so building the same pane twice gives two areas.
        Dim area As Infragistics.Win.UltraWinDock.DockAreaPane = _Manager.DockAreas.Add(d)
        If PaneConfig.HasAttribute("Width") Then
            ' Width must parse as an integer, or Integer.Parse throws; the area's height is kept.
            area.Size = New System.Drawing.Size(Integer.Parse(PaneConfig.GetAttribute("Width")), area.Size.Height)
        End If
        area.Panes.Add(p)
        Return p
    End Function
    ' Convert Dock attribute value into enum
    Private Function GetDockedLocation(ByVal Pane As XmlElement) As Infragistics.Win.UltraWinDock.DockedLocation
        Dim dstr As String = Pane.GetAttribute("Dock")
        ' An empty value means DockedRight, and short names get the prefix: "Left" becomes
        ' "DockedLeft", while "Floating" and "DockedTop" pass unchanged. A value that does not
        ' parse as a member name leaves the DockedRight default.
        If dstr.Length = 0 Then
            dstr = "DockedRight"
        ElseIf dstr.StartsWith("Docked") = False AndAlso dstr <> "Floating" Then
            dstr = "Docked" & dstr
        End If
        Dim DockedLocation As Infragistics.Win.UltraWinDock.DockedLocation = Infragistics.Win.UltraWinDock.DockedLocation.DockedRight
        Try
            DockedLocation = CInt([Enum].Parse(GetType(Infragistics.Win.UltraWinDock.DockedLocation), dstr))
        Catch ex As Exception
            'just do default
        End Try
        Return DockedLocation
    End Function
    ' Create pane from XmlElement config.  Could represent group or single control pane
    Private Function InitPane(ByVal PaneConfig As XmlElement) As Infragistics.Win.UltraWinDock.DockablePaneBase
        Dim p As Infragistics.Win.UltraWinDock.DockablePaneBase = Nothing
        If PaneConfig.HasChildNodes Then
            p = New Infragistics.Win.UltraWinDock.DockableGroupPane
            If PaneConfig.HasAttribute("Title") Then p.Text = PaneConfig.GetAttribute("Title")
            If PaneConfig.HasAttribute("ChildPaneStyle") Then CType(p, Infragistics.Win.UltraWinDock.DockableGroupPane).ChildPaneStyle = [Enum].Parse(GetType(Infragistics.Win.UltraWinDock.ChildPaneStyle), PaneConfig.GetAttribute("ChildPaneStyle"))
            ' Hidden child panes are dropped by the XPath predicate rather than by an attribute
            ' check.
            For Each c As XmlElement In PaneConfig.SelectNodes("Pane[not(@Visible='False')]")
                Dim dp As Infragistics.Win.UltraWinDock.DockablePaneBase = InitPane(c)
                CType(p, Infragistics.Win.UltraWinDock.DockableGroupPane).Panes.Add(dp)
            Next
        Else
            Dim c As System.Windows.Forms.Control = Nothing
            If PaneConfig.HasAttribute("Type") Then
                Dim t As String = PaneConfig.GetAttribute("Type")
                Dim [lib] As String = PaneConfig.GetAttribute("Assembly")
                ' With no Assembly attribute, the namespace part of Type is used as the assembly
                ' name, so "Foo.Bar.Pane" loads from "Foo.Bar". A Type with no dot falls to
                ' Type.GetType, which is case-insensitive and does not throw, and an unknown type
                ' leaves the control as Nothing.
                If [lib].Length = 0 AndAlso t.IndexOf(".") > -1 Then [lib] = t.Substring(0, t.LastIndexOf("."))
                If [lib].Length = 0 Then
                    Dim tt As Type = Type.GetType(t, False, True)
                    If Not tt Is Nothing Then
                        c = Activator.CreateInstance(tt)
                    End If
                Else
                    ' CreateInstance by assembly name and type name returns an ObjectHandle, which
                    ' Unwrap turns into the object.
                    c = CType(Activator.CreateInstance([lib], t). _
                        Unwrap(), System.Windows.Forms.Control)
                End If
            End If
            p = New Infragistics.Win.UltraWinDock.DockableControlPane(c)
            p.Text = PaneConfig.GetAttribute("Title")
            ' Key takes the Name that the public BuildPane searches by.
            p.Key = PaneConfig.GetAttribute("Name")
        End If
        Return p
    End Function

    Public Sub New(ByVal DockManager As Infragistics.Win.UltraWinDock.UltraDockManager)
        If DockManager Is Nothing Then Throw New ArgumentNullException("DockManager")
        _Manager = DockManager
    End Sub
    Private _Manager As Infragistics.Win.UltraWinDock.UltraDockManager = Nothing
    Private _Config As XmlDocument
End Class
