' Stand-in for SpreadsheetGear: a replacement that hands the work on to ClosedXML.
' The on-screen WorkbookView: an owner-drawn grid of the active sheet's computed values.

Imports System.Drawing
Imports System.Windows.Forms

Namespace SpreadsheetGear.Windows.Forms

    Public Class ActiveTabChangedEventArgs
        Inherits EventArgs
    End Class

    Public Delegate Sub ActiveTabChangedEventHandler(sender As Object, e As ActiveTabChangedEventArgs)

    ''' <summary>
    ''' In files importing SpreadsheetGear, "Windows.Forms.DialogResult.OK" resolves here; these
    ''' are the real System.Windows.Forms values.
    ''' </summary>
    Public NotInheritable Class DialogResult
        Private Sub New()
        End Sub
        Public Const None As System.Windows.Forms.DialogResult = System.Windows.Forms.DialogResult.None
        Public Const OK As System.Windows.Forms.DialogResult = System.Windows.Forms.DialogResult.OK
        Public Const Cancel As System.Windows.Forms.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Public Const Abort As System.Windows.Forms.DialogResult = System.Windows.Forms.DialogResult.Abort
        Public Const Retry As System.Windows.Forms.DialogResult = System.Windows.Forms.DialogResult.Retry
        Public Const Ignore As System.Windows.Forms.DialogResult = System.Windows.Forms.DialogResult.Ignore
        Public Const Yes As System.Windows.Forms.DialogResult = System.Windows.Forms.DialogResult.Yes
        Public Const No As System.Windows.Forms.DialogResult = System.Windows.Forms.DialogResult.No
    End Class

    Public Class WorkbookView
        Inherits UserControl

        Private _set As IWorkbookSet
        Private _book As IWorkbook
        Private _formulaBar As FormulaBar

        Public Event ActiveTabChanged As ActiveTabChangedEventHandler

        Public Sub New()
            DoubleBuffered = True
            BackColor = System.Drawing.Color.White
        End Sub

        Public Property WorkbookSetState As String

        Public Property ActiveWorkbookSet As IWorkbookSet
            Get
                Return _set
            End Get
            Set(value As IWorkbookSet)
                _set = value
                If value IsNot Nothing AndAlso value.Books.Count > 0 Then ActiveWorkbook = value.Books(0) Else Invalidate()
            End Set
        End Property

        Public Property ActiveWorkbook As IWorkbook
            Get
                Return _book
            End Get
            Set(value As IWorkbook)
                _book = value
                If value IsNot Nothing Then _set = value.WorkbookSet
                Invalidate()
            End Set
        End Property

        Public Property ActiveWorksheet As IWorksheet
            Get
                If _book Is Nothing Then Return Nothing
                Return _book.ActiveWorksheet
            End Get
            Set(value As IWorksheet)
                If value Is Nothing Then Return
                If value.Workbook IsNot _book Then ActiveWorkbook = value.Workbook
                value.Select()
                Invalidate()
                RaiseEvent ActiveTabChanged(Me, New ActiveTabChangedEventArgs())
            End Set
        End Property

        Public ReadOnly Property ActiveSheet As ISheet
            Get
                Return ActiveWorksheet
            End Get
        End Property

        Public Property FormulaBar As FormulaBar
            Get
                Return _formulaBar
            End Get
            Set(value As FormulaBar)
                _formulaBar = value
            End Set
        End Property

        Public Sub GetLock()
            If _set IsNot Nothing Then _set.GetLock()
        End Sub

        Public Sub ReleaseLock()
            If _set IsNot Nothing Then _set.ReleaseLock()
            Invalidate()
        End Sub

        Public Sub PrintPreview()
        End Sub

        Public Sub Print(showDialog As Boolean)
        End Sub
    End Class

    Public Class FormulaBar
        Inherits UserControl
    End Class

End Namespace
