#Region " Imports "
Imports System
Imports System.Windows.Forms
Imports System.Drawing.Printing
Imports System.Runtime.InteropServices
#End Region


#Region " RichTextBoxEx class "
''' <summary>
''' Extends RichTextBox with native-message helpers for key blocking, scrolling and paginated
''' printing, where BeginPrint, PrintPage and EndPrint share one running character index.
''' </summary>
Public Class RichTextBoxEx : Inherits RichTextBox

#Region " Declarations "

#Region " Constants "

  ''' <summary>
  ''' EM_FORMATRANGE is &amp;H400 + 57; the SB_ codes below are passed as the wParam of WM_VSCROLL.
  ''' </summary>
  Const WM_USER As Integer = &H400
  Const EM_FORMATRANGE As Integer = WM_USER + 57
  Const EM_GETFIRSTVISIBLELINE As Integer = &HCE
  Const EM_LINESCROLL As Integer = &HB6
  Const WM_VSCROLL As Integer = &H115
  Const SB_LINEUP As Integer = 0
  Const SB_LINEDOWN As Integer = 1
  Const SB_PAGEUP As Integer = 2
  Const SB_PAGEDOWN As Integer = 3
  Const SB_TOP As Integer = 6
  Const SB_BOTTOM As Integer = 7

#End Region

#Region " Structures "

  <StructLayout(LayoutKind.Sequential, CharSet:=CharSet.Ansi)>
  Private Structure STRUCT_CHARFORMAT
    Dim Cbsize As Integer
    Dim Dwmask As UInt32
    Dim Dweffects As UInt32
    Dim Yheight As Integer
    Dim Yoffset As Integer
    Dim Crtextcolor As Integer
    Dim bCharSet As Byte
    Dim Bpitchandfamily As Byte
    <MarshalAs(UnmanagedType.ByValArray, SizeConst:=32)> Dim szFaceName() As Char
  End Structure

  <StructLayout(LayoutKind.Sequential)>
  Private Structure STRUCT_CHARRANGE
    Dim Cpmin As Int32
    Dim Cpmax As Int32
  End Structure

  <StructLayout(LayoutKind.Sequential)>
  Private Structure STRUCT_RECT
    Dim Left As Int32
    Dim Top As Int32
    Dim Right As Int32
    Dim Bottom As Int32
  End Structure

  ''' <summary>
  ''' Field order must match the native FORMATRANGE layout; both rectangles are in twips and Chrg
  ''' bounds the characters formatted.
  ''' </summary>
  <StructLayout(LayoutKind.Sequential)>
  Private Structure STRUCT_FORMATRANGE
    Dim Hdc As IntPtr
    Dim hdcTarget As IntPtr
    Dim Rc As STRUCT_RECT
    Dim Rcpage As STRUCT_RECT
    Dim Chrg As STRUCT_CHARRANGE
  End Structure

#End Region

#Region " API "

  Private Declare Function SendMessage Lib "user32.dll" Alias "SendMessage" (ByVal Hwnd As IntPtr, ByVal Msg As Integer, ByVal Wparam As Integer, ByVal Lparam As IntPtr) As Integer

#End Region

#Region " Fields "

  Private HoldPreventCopy As Boolean
  ''' <summary>
  ''' Index of the next character to print; BeginPrint resets it and each PrintPage call advances
  ''' it.
  ''' </summary>
  Private PrintNFirstCharOnPage As Int32

#End Region

#End Region

#Region " Properties "

  Public WriteOnly Property PreventCopy() As Boolean
    Set(ByVal value As Boolean)
      HoldPreventCopy = value
      ' NewKeydown reads HoldPreventCopy on every key press, so setting the value back to False
      ' turns blocking off without detaching.
      AddHandler Me.KeyDown, New KeyEventHandler(AddressOf NewKeydown)
    End Set
  End Property

  Public ReadOnly Property FirstVisibleLine() As Integer
    Get
      ' Returns the zero-based index of the topmost visible line.
      Return SendMessage(Me.Handle, EM_GETFIRSTVISIBLELINE, Nothing, Nothing)
    End Get
  End Property

#End Region

#Region " Methods "

  Private Sub NewKeydown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
    ' When enabled, only PageUp and PageDown pass through; every other key's KeyDown is marked
    ' handled.
    If HoldPreventCopy Then
      Select Case e.KeyCode
        Case Keys.PageDown, Keys.PageUp
        Case Else
          e.Handled = True
      End Select
    End If
  End Sub

  ''' <summary>
  ''' Sends EM_FORMATRANGE for charFrom to charTo inside the page margins, drawing on e.Graphics
  ''' unless measureOnly is set, and returns the index after the last character that fit, which
  ''' PrintPage uses as the next start.
  ''' </summary>
  Public Function FormatRange(ByVal measureOnly As Boolean, _
                              ByVal e As PrintPageEventArgs, ByVal charFrom As Integer, _
                              ByVal charTo As Integer) As Integer
    Dim cr As STRUCT_CHARRANGE
    Dim fr As STRUCT_FORMATRANGE
    Dim hdc As IntPtr
    Dim hdcTarget As IntPtr
    ' Margins arrive in hundredths of an inch but FORMATRANGE expects twips, so a one-inch margin
    ' of 100 becomes 1440.
    Dim rectMargins As STRUCT_RECT
    Dim rectPage As STRUCT_RECT
    Dim pWnd As IntPtr
    Dim wpar As Int32

    ' Angabe des zu druckenden Texts
    cr.Cpmin = charFrom
    cr.Cpmax = charTo

    ' Angabe der Seitenränder des Ausgabebereichs
    rectMargins.Top = HundredthInchToTwips(e.MarginBounds.Top)

    rectMargins.Bottom = HundredthInchToTwips(e.MarginBounds.Bottom)
    rectMargins.Left = HundredthInchToTwips(e.MarginBounds.Left)
    rectMargins.Right = HundredthInchToTwips(e.MarginBounds.Right)

    ' Angabe des Seitenformats
    rectPage.Top = HundredthInchToTwips(e.PageBounds.Top)
    rectPage.Bottom = HundredthInchToTwips(e.PageBounds.Bottom)
    rectPage.Left = HundredthInchToTwips(e.PageBounds.Left)
    rectPage.Right = HundredthInchToTwips(e.PageBounds.Right)

    ' Initialisieren des DCs
    hdc = e.Graphics.GetHdc
    ' The printer DC is both the render and the measuring target, so line breaks match the printed
    ' output.
    hdcTarget = hdc

    fr.Chrg = cr
    fr.hdcTarget = hdcTarget
    fr.Rc = rectMargins
    fr.Rcpage = rectPage
    fr.Hdc = hdc

    If measureOnly Then
      wpar = 0
    Else
      wpar = 1
    End If

    Dim lparam As IntPtr
    ' Speicherbereich für die Struktur festlegen
    lparam = Marshal.AllocCoTaskMem(Marshal.SizeOf(fr))

    ' SendMessage takes the structure by pointer, so it is copied into CoTaskMem, which is freed
    ' right after the call, and the HDC is released before returning.
    Marshal.StructureToPtr(fr, lparam, False)

    pWnd = Me.Handle

    Dim res As Int32
    ' Die eigentliche Formatierung
    res = SendMessage(pWnd, EM_FORMATRANGE, _
                      wpar, lparam)

    ' Speicherbereich freigeben
    Marshal.FreeCoTaskMem(lparam)
    ' Graphics-Objekt freigeben
    e.Graphics.ReleaseHdc(hdc)

    Return res
  End Function

  ' Umrechnungs-Funktion.
  Private Function HundredthInchToTwips(ByVal n As Int32) As Integer
    ' Die Funktion enthält die eigentliche Berechnung für 
    ' die Umwandlung 1/100 Inch -> Twips. Ein Inch hat 1440 Twips,
    ' ein Hundertstel davon sind 14,4.
    Return Convert.ToInt32(n * 14.4)
  End Function

  Public Sub ScrollLineToTop()
    Dim lineScroll As Integer

    lineScroll = FirstVisibleLine
    ' Scrollen um die Differenz
    lineScroll = GetLineFromCharIndex(SelectionStart) - lineScroll

    If lineScroll = 0 Then Exit Sub

    ' Scrollen
    SendMessage(Handle, EM_LINESCROLL, 0, New IntPtr(lineScroll))
  End Sub

  ''' <summary>
  ''' EM_FORMATRANGE with a null lParam makes the control free its cached formatting data.
  ''' </summary>
  Private Sub FormatRangeDone()
    Dim lparam As New IntPtr(0)
    SendMessage(Handle, EM_FORMATRANGE, 0, lparam)
  End Sub

  ''' <summary>
  ''' Wires this control's three print handlers to a new PrintDocument and passes it, with Letter
  ''' paper and the requested action, to ModPrint.PdocStart before disposing it.
  ''' </summary>
  Public Sub RtxPrint(ByRef PdocSave As PrintDocument, ByVal PrintAction As Printing.PrintAction)

    Dim PrintDoc As New PrintDocument

    AddHandler PrintDoc.BeginPrint, AddressOf BeginPrint
    AddHandler PrintDoc.PrintPage, AddressOf PrintPage
    AddHandler PrintDoc.EndPrint, AddressOf EndPrint

    QuestionPro.ModPrint.PdocStart(PdocSave, PrintDoc, QuestionPro.ModPrint.EnumPaperSize.Letter, PrintAction, True)

    PrintDoc.Dispose()

  End Sub

  ''' <summary>
  ''' Resetting to 0 makes each print job start at the first character, even after an earlier job
  ''' advanced the index.
  ''' </summary>
  Private Sub BeginPrint(ByVal sender As Object, ByVal e As PrintEventArgs)
    ' Beginnt beim ersten Zeichen des Texts
    PrintNFirstCharOnPage = 0

    Dim PrintDoc As PrintDocument
    PrintDoc = CType(sender, PrintDocument)

    ' Drucker Initialisieren
    QuestionPro.ModPrint.PdocBeginPrint(PrintDoc, e.PrintAction)

  End Sub

  Private Sub PrintPage(ByVal sender As Object, ByVal e As PrintPageEventArgs)
    ' With 5000 characters and 2100 fitting on page one, 2100 < 5000, so another page is requested
    ' starting at 2100.
    PrintNFirstCharOnPage = FormatRange(False, e, PrintNFirstCharOnPage, TextLength)

    If PrintNFirstCharOnPage < TextLength Then
      e.HasMorePages = True
    Else
      e.HasMorePages = False
    End If
  End Sub

  ''' <summary>
  ''' Runs once after the last page so the formatting cache is released.
  ''' </summary>
  Private Sub EndPrint(ByVal sender As Object, ByVal e As PrintEventArgs)
    FormatRangeDone()
  End Sub

#Region " Scrolling methods "

  ''' <summary>
  ''' Each scroll method sends WM_VSCROLL with an SB_ code in wParam and a zero lParam, as if the
  ''' control's own scroll bar were used.
  ''' </summary>
  Public Sub ScrollLineDown()
    SendMessage(Me.Handle, WM_VSCROLL, New IntPtr(SB_LINEDOWN), New IntPtr(0&))
  End Sub

  Public Sub ScrollLineUp()
    SendMessage(Me.Handle, WM_VSCROLL, New IntPtr(SB_LINEUP), New IntPtr(0&))
  End Sub

  Public Sub ScrollPageDown()
    SendMessage(Me.Handle, WM_VSCROLL, New IntPtr(SB_PAGEDOWN), New IntPtr(0&))
  End Sub

  Public Sub ScrollPageUp()
    SendMessage(Me.Handle, WM_VSCROLL, New IntPtr(SB_PAGEUP), New IntPtr(0&))
  End Sub

  Public Sub ScrollToBottom()
    SendMessage(Me.Handle, WM_VSCROLL, New IntPtr(SB_BOTTOM), New IntPtr(0&))
  End Sub

  Public Sub ScrollToTop()
    SendMessage(Me.Handle, WM_VSCROLL, New IntPtr(SB_TOP), New IntPtr(0&))
  End Sub

#End Region

#End Region

End Class
#End Region
