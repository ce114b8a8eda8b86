''' <summary>
''' A modal error dialog whose public properties read and write its controls directly: title and
''' message labels, a rich-text detail box, and a help link whose target string is kept in the
''' link's Tag. DetailedView switches between a compact layout and an expanded one that shows the
''' detail box, and the details link toggles it. CanShowDetail hides that link and collapses the
''' view. On load, the window caption is set to the entry assembly's name.
''' </summary>
Public Class ErrorDialog

    Public Property Title As String
        Get
            Return lblTitle.Text
        End Get
        Set(ByVal value As String)
            lblTitle.Text = value
        End Set
    End Property

    Public Property Message As String
        Get
            Return lblMessage.Text
        End Get
        Set(ByVal value As String)
            lblMessage.Text = value
        End Set
    End Property

    Public Property Details As String
        Get
            Return rtDetail.Text
        End Get
        Set(ByVal value As String)
            rtDetail.Text = value
        End Set
    End Property

    Public Property HelpLink As String
        Get
            Return CStr(lnkHelp.Tag)
        End Get
        Set(ByVal value As String)
            ' An empty or Nothing value hides the link and stores "", so the getter then returns
            ' an empty string rather than Nothing.
            If String.IsNullOrEmpty(value) Then
                lnkHelp.Visible = False
                lnkHelp.Tag = ""
            Else
                lnkHelp.Visible = True
                lnkHelp.Tag = value
            End If
        End Set
    End Property

    Public Property CanShowDetail As Boolean
        Get
            Return lnkDetails.Visible
        End Get
        Set(ByVal value As Boolean)
            lnkDetails.Visible = value
            ' Hiding the details link also collapses an expanded view, so the detail box is not
            ' left open with no link to close it.
            If Not value AndAlso DetailedView Then
                DetailedView = False
            End If
        End Set
    End Property

    Public Property DetailedView As Boolean
        Get
            ' WinForms reports Visible as False while the form itself is not displayed, so before
            ' the dialog is shown this reads False.
            Return rtDetail.Visible
        End Get
        Set(ByVal value As Boolean)
            If value Then
                ' The form is resized first, then the bottom row is placed at fixed coordinates
                ' for that size (y 391/396 here, 99/104 when compact). Anchors are set the same
                ' way in both branches, so afterwards the bottom row follows the bottom edge and
                ' the detail box stretches with the form.
                Size = New Size(500, 450)
                rtDetail.Visible = True
                cmdClose.Location = New Point(405, 391)
                lnkDetails.Location = New Point(12, 396)
                lnkHelp.Location = New Point(97, 396)
                lnkDetails.Anchor = AnchorStyles.Bottom Or AnchorStyles.Left
                lnkHelp.Anchor = AnchorStyles.Bottom Or AnchorStyles.Left
                cmdClose.Anchor = AnchorStyles.Bottom Or AnchorStyles.Right
                rtDetail.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
                lnkDetails.Text = "Hide Details"
            Else
                Size = New Size(500, 168)
                rtDetail.Visible = False
                cmdClose.Location = New Point(405, 99)
                lnkDetails.Location = New Point(12, 104)
                lnkHelp.Location = New Point(97, 104)
                lnkDetails.Anchor = AnchorStyles.Bottom Or AnchorStyles.Left
                lnkHelp.Anchor = AnchorStyles.Bottom Or AnchorStyles.Left
                cmdClose.Anchor = AnchorStyles.Bottom Or AnchorStyles.Right
                rtDetail.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
                lnkDetails.Text = "Show Details"
            End If
        End Set
    End Property

    Private Sub ErrorDialog_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        ' The caption shows the entry assembly's name rather than a fixed title.
        Me.Text = System.Reflection.Assembly.GetEntryAssembly().GetName().Name
    End Sub

    Private Sub lnkDetails_LinkClicked(ByVal sender As Object, ByVal e As LinkLabelLinkClickedEventArgs) Handles lnkDetails.LinkClicked
        ' Each click flips the layout, and the DetailedView setter also switches the link text
        ' between Show and Hide.
        DetailedView = Not DetailedView
    End Sub

    Private Sub cmdClose_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdClose.Click
        Close()
    End Sub

    Private Sub lnkHelp_LinkClicked(ByVal sender As Object, ByVal e As LinkLabelLinkClickedEventArgs) Handles lnkHelp.LinkClicked
    End Sub
End Class
