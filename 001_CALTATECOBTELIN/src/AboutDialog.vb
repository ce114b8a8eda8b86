' Fills an about box from the shared license object when the form loads, choosing which licensing
' fields to show, paints the logo on every repaint, and opens web pages from the two links. All
' label choices come from a single license read inside the Load handler.
Option Compare Binary
Option Explicit On
Option Strict On

Imports CALTATEC.OBTELIN.Core
Imports CALTATEC.OBTELIN.Core.Windows.Forms

Public NotInheritable Class AboutDialog

#Region "Event Procedures"
    Private Sub cmdOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        Me.Close()
    End Sub

    Private Sub AboutDialog_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim oLicense As License = Services.License
        ' If there is a description in the license, use it; otherwise use our product name
        If String.IsNullOrEmpty(oLicense.Description) Then
            Me.lblDescription.Text = oLicense.ProductName
        Else
            Me.lblDescription.Text = oLicense.Description
        End If

        Me.lblVersion.Text = My.Application.Info.Version.ToString

        ' Special case
        ' If MaxDays < 0 (not set) then hide the activation fields
        If oLicense.MaxDays < 0 Then
            Me.lblExpiration.Visible = False
            Me.lblActivationKey.Visible = False
        Else
            Me.lblExpiration.Visible = True
            Me.lblExpiration.Text = oLicense.ExpirationDate.ToShortDateString()
            Me.lblActivationKey.Text = oLicense.FormattedProductKey
            Me.lblActivationKey.Visible = True
        End If

        ' Hide the "Licensed To:" field unless the license is company
        If oLicense.IsPerCompany Then
            Me.lblLicensedTo.Visible = True
            Me.lblLicensee.Visible = True
            Me.lblLicensee.Text = oLicense.CompanyName
        Else
            Me.lblLicensedTo.Visible = False
            Me.lblLicensee.Visible = False
        End If

        Me.lblCopyright.Text = My.Application.Info.Copyright

        Me.lnkWebSite.Text = My.Resources.WebSite
        Me.lnkLicense.Text = My.Resources.LicenseTerms

        ' The trial notice is visible exactly when the license reports a trial.
        Me.lblTrial.Visible = oLicense.IsTrial
    End Sub
#End Region

    Private Sub lnkWebSite_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lnkWebSite.Click
        ' Any exception from starting the process is swallowed, so a failed launch leaves the
        ' dialog open with no message.
        Try
            Dim oProcessInfo As New ProcessStartInfo(My.Resources.FullURL)

            ' Shell execution lets the system open the URL with its default handler instead of
            ' treating it as an executable path.
            oProcessInfo.UseShellExecute = True
            oProcessInfo.WindowStyle = ProcessWindowStyle.Normal

            Process.Start(oProcessInfo)
        Catch ex As Exception
            ' Do nothing
        End Try
    End Sub

    Private Sub HandlePaint(ByVal sender As Object, ByVal e As PaintEventArgs) Handles MyBase.Paint
        ' The logo is fetched on every Paint, has its white pixels made transparent, is drawn at
        ' client point (12, 8) and is disposed at the end of the handler.
        Dim oLogo As Bitmap = My.Resources.OBTELINLogo
        oLogo.MakeTransparent(Color.White)
        e.Graphics.DrawImage(oLogo, New Point(12, 8))
        oLogo.Dispose()
    End Sub

    Private Sub lnkLicense_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lnkLicense.LinkClicked
        ' Show terms of use web page
        Try
            ' The terms link follows the same launch steps as the web site link, with the terms
            ' URL.
            Dim oProcessInfo As New ProcessStartInfo(My.Resources.TermsURL)

            oProcessInfo.UseShellExecute = True
            oProcessInfo.WindowStyle = ProcessWindowStyle.Normal

            Process.Start(oProcessInfo)
        Catch ex As Exception
            ' Do nothing
        End Try
    End Sub
End Class
