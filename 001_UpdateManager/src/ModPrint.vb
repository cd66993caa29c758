Imports System.Drawing.Printing

''' <summary>
''' Starts print runs: page size, margins, and the preview or printer dialog.
''' </summary>
Public Module ModPrint

    Public Enum EnumPaperSize
        Letter
        Bantam
    End Enum

    Public Structure StructXY
        Dim X As Integer
        Dim Y As Integer
        Dim Height As Integer
    End Structure

    ''' <summary>
    ''' Letter is 8.5 x 11 inches, Bantam 5.5 x 8.5 (hundredths of an inch).
    ''' </summary>
    Private Function PaperSizeGet(ByVal PaperSize As EnumPaperSize) As PaperSize
        If PaperSize = EnumPaperSize.Bantam Then Return New PaperSize(PaperSize.ToString, 550, 850)
        Return New PaperSize(PaperSize.ToString, 850, 1100)
    End Function

    ''' <summary>
    ''' Previews Pdoc, or prints it after the printer dialog when ShowDialog is set.
    ''' </summary>
    Public Sub PdocStart(ByVal Pdoc As PrintDocument, ByVal PaperSize As EnumPaperSize, ByVal PrintAction As PrintAction, ByVal ShowDialog As Boolean)
        Pdoc.DefaultPageSettings.PaperSize = PaperSizeGet(PaperSize)
        If Type.GetType("Mono.Runtime") IsNot Nothing Then Pdoc.PrintController = New PostScriptPrintController
        If PrintAction = PrintAction.PrintToPreview Then
            Using Ppd As New PrintPreviewDialog
                Ppd.Document = Pdoc
                Ppd.ShowDialog()
            End Using
        ElseIf ShowDialog Then
            Using Pd As New PrintDialog
                Pd.Document = Pdoc
                If Pd.ShowDialog = DialogResult.OK Then Pdoc.Print()
            End Using
        Else
            Pdoc.Print()
        End If
    End Sub

    ''' <summary>
    ''' Prints as StandardPrintController does. Mono's PostScript pages place text in points but
    ''' lines and images in hundredths of an inch; in points scaled to hundredths of an inch both
    ''' land where the page's hundredths of an inch put them.
    ''' </summary>
    Private Class PostScriptPrintController
        Inherits StandardPrintController
        Public Overrides Function OnStartPage(ByVal document As PrintDocument, ByVal e As PrintPageEventArgs) As Graphics
            Dim G As Graphics = MyBase.OnStartPage(document, e)
            G.PageUnit = GraphicsUnit.Point
            G.ResetTransform()
            G.ScaleTransform(0.72F, 0.72F)
            Return G
        End Function
    End Class

    ''' <summary>
    ''' The same, starting from the printer chosen last time (kept in PdocSave) and keeping the
    ''' one chosen now.
    ''' </summary>
    Public Sub PdocStart(ByRef PdocSave As PrintDocument, ByVal Pdoc As PrintDocument, ByVal PaperSize As EnumPaperSize, ByVal PrintAction As PrintAction, ByVal ShowDialog As Boolean)
        If PdocSave IsNot Nothing Then Pdoc.PrinterSettings = PdocSave.PrinterSettings
        PdocStart(Pdoc, PaperSize, PrintAction, ShowDialog)
        If PdocSave Is Nothing Then PdocSave = New PrintDocument
        PdocSave.PrinterSettings = Pdoc.PrinterSettings
    End Sub

    ''' <summary>
    ''' Sets the page of the run that sender starts. A margin of 0 keeps the default; Pdf sends
    ''' the run to the PDF printer.
    ''' </summary>
    Public Sub PdocBeginPrint(ByVal sender As Object, ByVal PrintAction As PrintAction, Optional ByVal PaperSize As EnumPaperSize = EnumPaperSize.Letter, Optional ByVal Landscape As Boolean = False, Optional ByVal MarginLeft As Integer = 0, Optional ByVal MarginTop As Integer = 0, Optional ByVal MarginRight As Integer = 0, Optional ByVal MarginBottom As Integer = 0, Optional ByVal Pdf As Boolean = False)
        Dim Pdoc As PrintDocument = sender
        With Pdoc.DefaultPageSettings
            .PaperSize = PaperSizeGet(PaperSize)
            .Landscape = Landscape
            If MarginLeft > 0 Then .Margins.Left = MarginLeft
            If MarginTop > 0 Then .Margins.Top = MarginTop
            If MarginRight > 0 Then .Margins.Right = MarginRight
            If MarginBottom > 0 Then .Margins.Bottom = MarginBottom
        End With
        If Pdf Then Pdoc.PrinterSettings.PrinterName = PrinterPDF
    End Sub

    ''' <summary>
    ''' Sets the page of a question set's run, as PdocBeginPrint does.
    ''' </summary>
    Public Sub PdocBeginPrintSet(ByVal sender As Object, ByVal PrintAction As PrintAction, ByVal PaperSize As EnumPaperSize, ByVal Landscape As Boolean, ByVal MarginLeft As Integer, ByVal MarginTop As Integer, ByVal MarginRight As Integer, ByVal MarginBottom As Integer, ByVal Pdf As Boolean)
        PdocBeginPrint(sender, PrintAction, PaperSize, Landscape, MarginLeft, MarginTop, MarginRight, MarginBottom, Pdf)
    End Sub

End Module
