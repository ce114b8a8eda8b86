' Shows an organisation chart built from the budget and prints it across as many pages as it
' needs. UpdateDisplay builds an unscaled chart image into Chart, and every later redraw derives
' from it: GetScaledImage applies the zoom slider, and DrawChart can overlay a dashed grid marking
' printed page boundaries. Print and PrintPreview first call CreatePages, which cuts the scaled
' image into page-sized bitmaps in _PageImages. The PrintPage handler then walks that list, using
' _CurrentPage as its cursor. Page setup changes redraw the screen so that the grid matches the
' new paper and margins.
Imports System.Drawing
Imports System.Drawing.Printing
Imports System.Windows.Forms
Imports System.Drawing.Drawing2D
Imports CALTATEC.OBTELIN.OrgChart

Public Class OrgChartView
    Implements IBudgetSubView
    Implements IPrintableView

    Public Property Budget As Budget Implements IBudgetSubView.Budget
    Public Property BudgetView As BudgetView Implements IBudgetSubView.BudgetView

    Private WithEvents PrintDocument As New PrintDocument
    ''' <summary>
    ''' Page bitmaps owned by this view; CreatePages disposes the previous set before building a new
    ''' one.
    ''' </summary>
    Private _PageImages As List(Of Image)
    ''' <summary>
    ''' Index of the next page PrintPage will emit; it is reset both when pages are rebuilt and at
    ''' each BeginPrint.
    ''' </summary>
    Private _CurrentPage As Integer = 0

    ''' <summary>
    ''' Unscaled chart image from OrgTree; zoom and paging always work from this original rather
    ''' than from the displayed bitmap.
    ''' </summary>
    Private Chart As Drawing.Image

#Region "Base Budget Subview Functionality"
    Private Sub OrgChartView_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ToolbarManager.Tools("print").SharedProps.AppearancesSmall.Appearance.Image = My.Resources.printer_16
        ToolbarManager.Tools("preview").SharedProps.AppearancesSmall.Appearance.Image = My.Resources.document_view_16
        ToolbarManager.Toolbars("tb").Settings.FillEntireRow = Infragistics.Win.DefaultableBoolean.True
        ToolbarManager.Toolbars("tb").Settings.AllowCustomize = Infragistics.Win.DefaultableBoolean.False
        ToolbarManager.Toolbars("tb").Settings.AllowFloating = Infragistics.Win.DefaultableBoolean.False
        ToolbarManager.Toolbars("tb").Settings.GrabHandleStyle = Infragistics.Win.UltraWinToolbars.GrabHandleStyle.Hidden
        ' The zoom starts at 100 percent, which GetScaledImage treats as a scale of 1.
        sZoom.Value = 100
        ToolbarManager.Tools("slider").SharedProps.Caption = sZoom.Value & "%"
    End Sub

    Public Sub InitView() Implements ISubView.InitView
        ' Landscape is set before the first draw so the page grid reflects landscape pages from
        ' the start.
        PrintDocument.DefaultPageSettings.Landscape = True
        UpdateDisplay()
    End Sub

    Public Sub UpdateDisplay() Implements ISubView.UpdateDisplay
        With New OrgTree
            Chart = .Build(Budget)
            DrawChart()
        End With
    End Sub

    Private Sub DrawChart()
        ' The uncropped image is padded to fill the visible panel, so grid lines and background
        ' reach the panel edges even when the chart is small.
        Dim js = GetScaledImage(False)
        If ToolbarManager.Tools("pages").Checked Then
            Using g = Graphics.FromImage(js)
                Using dashPen = New Pen(Brushes.DarkGray)
                    dashPen.DashStyle = DashStyle.Dash
                    Dim settings = PrintDocument.DefaultPageSettings
                    ' PageSettings measures in hundredths of an inch, so dividing by 100 and
                    ' multiplying by DPI gives pixels. For example, landscape Letter (1100 wide)
                    ' with 100 margins at 96 dpi gives (1100-200)/100*96 = 864 pixels per page
                    ' width.
                    Dim pw As Single = (settings.Bounds.Width - settings.Margins.Right - settings.Margins.Left) / 100R * g.DpiX
                    Dim ph As Single = (settings.Bounds.Height - settings.Margins.Bottom - settings.Margins.Top) / 100R * g.DpiY
                    Dim x As Single = 0
                    While x < js.Width
                        g.DrawLine(dashPen, x, 0, x, js.Height)
                        x += pw
                    End While
                    Dim y As Single = 0
                    While y < js.Height
                        g.DrawLine(dashPen, 0, y, js.Width, y)
                        y += ph
                    End While
                End Using
            End Using
        End If
        Dim parent = pic.Parent
        ' The picture box is kept at least as large as the visible area so the bitmap is never
        ' stretched or clipped by its container.
        pic.Size = New Size(Math.Max(js.Width, parent.Width - pic.Left), Math.Max(js.Height, parent.Height - pic.Top))
        Dim previous = pic.Image
        pic.Image = js
        ' The old bitmap is disposed only after the new one is assigned, so the picture box never
        ' holds a disposed image.
        If previous IsNot Nothing Then previous.Dispose()
    End Sub

    Public Sub ApplyChanges() Implements IBudgetSubView.ApplyChanges

    End Sub
#End Region

#Region "Printing"
    Public Sub PageSetup() Implements IPrintableView.PageSetup
        Using dialog = New PageSetupDialog()
            dialog.Document = PrintDocument
            If dialog.ShowDialog() = Windows.Forms.DialogResult.OK Then
                ' Both settings are copied back so later grids and page slicing use the chosen
                ' paper, orientation and margins.
                PrintDocument.DefaultPageSettings = dialog.PageSettings
                PrintDocument.PrinterSettings = dialog.PrinterSettings
                DrawChart()
            End If
        End Using
    End Sub

    Private Function GetScaledImage(ByVal Cropped As Boolean) As Image
        If Chart Is Nothing Then Return Nothing
        Dim source = Chart
        ' VB's / operator yields a Double, so a slider value of 50 gives 0.5. A 1200x800 chart
        ' then becomes 600x400.
        Dim scale = sZoom.Value / 100
        Dim sourceRect As New Rectangle(0, 0, CInt(source.Width * scale), CInt(source.Height * scale))
        Dim parentSize = New Size(Math.Max(sourceRect.Width, pic.Parent.Width - pic.Left), Math.Max(sourceRect.Height, pic.Parent.Height - pic.Top))
        Dim targetWidth = 0
        Dim targetHeight = 0
        If Cropped Then
            targetWidth = sourceRect.Width
            targetHeight = sourceRect.Height
        Else
            targetWidth = parentSize.Width
            targetHeight = parentSize.Height
        End If
        ' Bitmap dimensions must be positive, so a scaled size of zero is raised to 1 pixel.
        Dim target As New Drawing.Bitmap(Math.Max(1, targetWidth), Math.Max(1, targetHeight))
        Using g = Graphics.FromImage(target)
            g.InterpolationMode = InterpolationMode.High
            g.SmoothingMode = SmoothingMode.HighQuality
            g.TextRenderingHint = Drawing.Text.TextRenderingHint.AntiAliasGridFit
            g.CompositingQuality = CompositingQuality.HighQuality
            g.DrawImage(source, sourceRect, New Rectangle(0, 0, source.Width, source.Height), GraphicsUnit.Pixel)
        End Using
        Return target
    End Function

    Private Sub CreatePages()
        Dim settings = PrintDocument.DefaultPageSettings
        Dim source = GetScaledImage(True)

        If _PageImages IsNot Nothing Then
            For Each oldPage In _PageImages
                oldPage.Dispose()
            Next
        End If
        _PageImages = New List(Of Image)

        ' The margins are converted to pixels at the source bitmap's resolution so the slice sits
        ' at the printable origin within each page bitmap.
        Dim leftMargin As Integer = CInt(settings.Margins.Left / 100R * source.HorizontalResolution)
        Dim topMargin As Integer = CInt(settings.Margins.Top / 100R * source.VerticalResolution)

        Dim sw As Integer = CInt((settings.Bounds.Width - settings.Margins.Right - settings.Margins.Left) / 100R * source.HorizontalResolution)
        Dim sh As Integer = CInt((settings.Bounds.Height - settings.Margins.Bottom - settings.Margins.Top) / 100R * source.VerticalResolution)

        ' Each page bitmap spans the full paper size, margins included, because PrintPage draws it
        ' unscaled at 0,0.
        Dim w As Integer = CInt((settings.Bounds.Width) / 100R * source.HorizontalResolution)
        Dim h As Integer = CInt((settings.Bounds.Height) / 100R * source.VerticalResolution)

        Dim xP As New List(Of Integer)
        xP.Add(0)
        Dim yP As New List(Of Integer)
        yP.Add(0)

        If sw < source.Size.Width Then
            ' This adds the start offsets of the extra columns. With a source width of 2000 and a
            ' slice width of 864, Ceiling(2000/864)=3 gives offsets 0, 864 and 1728.
            For i As Double = 1 To Math.Ceiling(source.Size.Width / sw) - 1
                xP.Add(CInt(i * sw))
            Next
        End If
        If sh < source.Size.Height Then
            For i As Double = 1 To Math.Ceiling(source.Size.Height / sh) - 1
                yP.Add(CInt(i * sh))
            Next
        End If
        ' Pages are produced column by column, so all vertical slices of the leftmost strip come
        ' first.
        For Each x In xP
            For Each y In yP
                Dim page As New Bitmap(w, h)
                Using g = Graphics.FromImage(page)
                    g.PixelOffsetMode = PixelOffsetMode.HighQuality
                    g.TextRenderingHint = Drawing.Text.TextRenderingHint.AntiAliasGridFit
                    g.InterpolationMode = InterpolationMode.HighQualityBilinear
                    g.DrawImage(source, leftMargin, topMargin, New Rectangle(x, y, sw, sh), GraphicsUnit.Pixel)
                End Using
                _PageImages.Add(page)
            Next
        Next
        ' The scaled source is only needed while slicing, because each page bitmap holds its own
        ' copy of the pixels.
        source.Dispose()
        _CurrentPage = 0
    End Sub

    Public Sub Print() Implements IPrintableView.Print
        If Chart Is Nothing Then Exit Sub
        CreatePages()

        Using dialog = New PrintDialog()
            dialog.Document = PrintDocument
            If dialog.ShowDialog() = DialogResult.OK Then
                PrintDocument.Print()
            End If
        End Using
    End Sub

    Public Sub PrintPreview() Implements IPrintableView.PrintPreview
        If Chart Is Nothing Then Exit Sub
        CreatePages()

        Using dialog = New PrintPreviewDialog()
            dialog.Document = PrintDocument
            If dialog.ShowDialog() = DialogResult.OK Then
                PrintDocument.Print()
            End If
        End Using
    End Sub

    Private Sub PrintDocument_BeginPrint(ByVal sender As System.Object, ByVal e As System.Drawing.Printing.PrintEventArgs) Handles PrintDocument.BeginPrint
        ' Resetting here lets the same page list be rendered again, as when a preview is followed
        ' by a real print; otherwise the second pass would start past the last page.
        _CurrentPage = 0
    End Sub

    Private Sub PrintDocument_PrintPage(ByVal sender As System.Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs) Handles PrintDocument.PrintPage
        If _CurrentPage < _PageImages.Count Then
            e.Graphics.DrawImageUnscaled(_PageImages.Item(_CurrentPage), 0, 0)
            _CurrentPage += 1
            ' HasMorePages is set only while pages remain, so printing stops after the last
            ' bitmap.
            If _CurrentPage < _PageImages.Count Then
                e.HasMorePages = True
            End If
        End If
    End Sub

    Private Sub sZoom_Scroll(sender As Object, e As EventArgs) Handles sZoom.Scroll
        ToolbarManager.Tools("slider").SharedProps.Caption = sZoom.Value & "%"
        ' Pumping messages lets the new zoom caption paint before the potentially slow redraw.
        Application.DoEvents()
        DrawChart()
    End Sub

    Private Sub ToolbarManager_ToolClick(sender As System.Object, e As Infragistics.Win.UltraWinToolbars.ToolClickEventArgs) Handles ToolbarManager.ToolClick
        If e.Tool.Key = "print" Then
            Print()
        ElseIf e.Tool.Key = "preview" Then
            PrintPreview()
        ElseIf e.Tool.Key = "setup" Then
            PageSetup()
        ElseIf e.Tool.Key = "pages" Then
            DrawChart()
        ElseIf e.Tool.Key = "slider" Then
            ' Clicking the zoom caption resets the zoom to 100 percent.
            sZoom.Value = 100
            e.Tool.SharedProps.Caption = "100%"
            DrawChart()
        End If
    End Sub
#End Region

    Private Sub OrgChartView_Fill_Panel_SizeChanged(sender As Object, e As EventArgs) Handles OrgChartView_Fill_Panel.SizeChanged
        ' The guard skips redraws for size changes that arrive before a chart has been built.
        If Chart IsNot Nothing Then DrawChart()
    End Sub
End Class
