' Dialog that lists the schedule definitions found in the builder's ScheduleInfo XML. It lets the
' user add or remove them. Each list item keeps its XmlElement in Tag, and the selection handler,
' ShowSchedule and the link handlers all read it from there. The item icon shows whether the
' builder already holds any schedule of that name. After every add or remove, the icon is
' refreshed and ShowSchedule re-decides which links to show. LoadSchedules must be called after
' Builder is set.
Imports CALTATEC.OBTELIN.XMLUtil
Imports CALTATEC.Core.StringUtil
Imports System.Xml

Public Class ScheduleChooserDialog

    Public Property View() As CostProposalView
    Public Property Builder() As CostProposalBuilder

    Private Sub ScheduleChooserDialog_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        InitControls()
    End Sub

    Private Sub InitControls()
        lblName.Font = New Font(Me.Font, FontStyle.Bold)
        lblName.Text = ""
        lblDescription.Text = ""
        lblGuidance.Text = ""
        lnkAdd.Visible = False
        lnkRemove.Visible = False
        lnkSettings.Visible = False

        ' Both image lists must keep the same order, because items pick the icon by index: 0 means
        ' no schedule exists, 1 means one does.
        Dim imgSmall As New ImageList
        imgSmall.ColorDepth = ColorDepth.Depth32Bit
        imgSmall.ImageSize = New Size(16, 16)
        imgSmall.Images.Add(My.Resources.document_plain_16)
        imgSmall.Images.Add(My.Resources.document_check_16)
        Dim imgLarge As New ImageList
        imgLarge.ColorDepth = ColorDepth.Depth32Bit
        imgLarge.ImageSize = New Size(32, 32)
        imgLarge.Images.Add(My.Resources.document_plain_32)
        imgLarge.Images.Add(My.Resources.document_check_32)
        lv.SmallImageList = imgSmall
        lv.LargeImageList = imgLarge
    End Sub

    Public Sub LoadSchedules()
        lv.Groups.Clear()
        lv.Items.Clear()

        lv.TileSize = New Size(lv.Width - 22, 48)
        lv.Columns.AddRange(New ColumnHeader() {New ColumnHeader, New ColumnHeader})
        lv.FullRowSelect = True
        Dim fBold As New Font(Me.Font, FontStyle.Bold)

        ' With no builder, the list stays empty after being cleared.
        If _Builder Is Nothing Then Exit Sub
        For Each SchedNode As XmlElement In Builder.ScheduleInfo.SelectNodes("s:Schedule", Builder.NamespaceManager)
            ' Only the exact value "false" hides a definition; a missing attribute returns an
            ' empty string, so it is shown.
            If Not SchedNode.GetAttribute("ShowInChooser") = "false" Then
                Dim Name As String = SchedNode.GetAttribute("Name")
                Dim Schedule As String = Builder.NameToCaption(Name, True)
                Dim Title As String = NodeValue(SchedNode, "s:ShortTitle", Builder.NamespaceManager, "")
                ' Prefers the short title for the list, falling back to the full title when the
                ' short one is absent or empty.
                If String.IsNullOrEmpty(Title) Then
                    Title = NodeValue(SchedNode, "s:Title", Builder.NamespaceManager, "")
                End If
                Dim lvi As New ListViewItem(New String() {Schedule, Title})
                If Builder.HasAnySchedule(Name) Then
                    lvi.ImageIndex = 1
                Else
                    lvi.ImageIndex = 0
                End If
                lvi.Tag = SchedNode
                lvi.Font = fBold
                lv.Items.Add(lvi)
            End If
        Next

        ' Fills the detail labels and links for the first item, so the panel is not left blank
        ' before the user selects anything.
        If lv.Items.Count > 0 Then
            ShowSchedule(lv.Items(0).Tag)
        End If

        ' Lets pending window messages run so the filled list can paint before control returns.
        Application.DoEvents()
    End Sub

    Private Sub lv_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lv.SelectedIndexChanged
        If lv.SelectedItems.Count > 0 Then
            ShowSchedule(lv.SelectedItems(0).Tag)
        End If
    End Sub

    Private Sub ShowSchedule(ByVal Node As XmlElement)
        Dim Name As String = Node.GetAttribute("Name")
        lblName.Text = Builder.NameToCaption(Name, True)
        lblDescription.Text = NodeValue(Node, "s:Title", Builder.NamespaceManager, "")
        ' Doubling each ampersand keeps the label from treating it as a mnemonic prefix, so it
        ' shows literally.
        lblGuidance.Text = StringUtil.NormalizeText(NodeValue(Node, "s:Guidance", Builder.NamespaceManager, "")).Replace("&", "&&")
        ' When a schedule of this name already exists, Add is offered only for definitions marked
        ' CanAddMultiple, and Remove is offered unless the definition is Required. When none
        ' exists, Add is hidden for Required definitions and Remove is always hidden.
        If Builder.HasAnySchedule(Name) Then
            If Node.GetAttribute("CanAddMultiple") = "true" Then
                lnkAdd.Visible = True
            Else
                lnkAdd.Visible = False
            End If
            If Node.GetAttribute("Required") = "true" Then
                lnkRemove.Visible = False
            Else
                lnkRemove.Visible = True
            End If
        Else
            If Node.GetAttribute("Required") = "true" Then
                lnkAdd.Visible = False
            Else
                lnkAdd.Visible = True
            End If
            lnkRemove.Visible = False
        End If
        ' The settings link is hidden in every case.
        lnkSettings.Visible = False
    End Sub

    Private Sub lnkAdd_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lnkAdd.LinkClicked
        If lv.SelectedItems.Count = 0 Then Exit Sub
        Dim Node As XmlElement = lv.SelectedItems(0).Tag
        Dim Name As String = Node.GetAttribute("Name")
        Builder.AddSchedule(Node)
        ' The icon is taken from the builder's state after the call rather than assumed, so it
        ' reflects what AddSchedule actually did.
        If Builder.HasAnySchedule(Name) Then
            lv.SelectedItems(0).ImageIndex = 1
        Else
            lv.SelectedItems(0).ImageIndex = 0
        End If
        ShowSchedule(Node)
    End Sub

    Private Sub lnkRemove_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lnkRemove.LinkClicked
        If lv.SelectedItems.Count = 0 Then Exit Sub
        Dim Node As XmlElement = lv.SelectedItems(0).Tag
        Dim Name As String = Node.GetAttribute("Name")
        ' As with Add, the icon and links are recomputed from HasAnySchedule, since other
        ' schedules with this name may still exist after removal.
        Builder.RemoveSchedule(Name)
        If Builder.HasAnySchedule(Name) Then
            lv.SelectedItems(0).ImageIndex = 1
        Else
            lv.SelectedItems(0).ImageIndex = 0
        End If
        ShowSchedule(Node)
    End Sub

    Private Sub lnkSettings_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lnkSettings.LinkClicked

    End Sub
End Class
