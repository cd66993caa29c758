' Prints or previews a question list through System.Drawing.Printing, either as numbered question
' pages or, when the segments are Jeopardy, as a cycle of category boards, toss-up pages, bonus
' pages and extras for each set. QuesPrint copies and renumbers the questions, then runs a
' PrintDocument. Its BeginPrint handler resets the module-level cursor fields (IStart, page
' counters, the Jeopardy element list), and its PrintPage handler draws one page per call through
' PrintPageDraw or PrintPageDraw_Jeopardy and the heading routines. Because all handlers read and
' advance these shared fields, BeginPrint must run before the first page, and each page call
' resumes where the previous one stopped. In set mode a page that breaks its one- or two-page
' limit is redrawn with a font 0.5 smaller. When per-set font sizes are given, QuesPrint can
' re-run the whole job after shrinking every set that reached a third page.
Imports System.Drawing.Text
Imports QuestionPro.ModCommon
Imports QuestionPro.ModQues
Imports QuestionPro.ModRtz
Imports QuestionPro.ModSettings
Imports QuestionPro.ModSt

Module ModQuesPrint

  ''' <summary>
  ''' Page number within the current set. It drives the one-page and two-page limits and the "Page"
  ''' label, and is reset to 0 whenever a new set starts.
  ''' </summary>
  Private PageDisplayCount As Integer
  ''' <summary>
  ''' Page number across the whole job. It is compared with the printer's FromPage and ToPage, and
  ''' is rolled back when a page is redrawn at a smaller size.
  ''' </summary>
  Private PageCount As Integer
  Private QuesCount As Integer
  ''' <summary>
  ''' Index in PrintQds of the first question on the next page to draw. The draw routines move it
  ''' past the last question they printed, so IStart &gt; IMax means everything is printed.
  ''' </summary>
  Private IStart As Integer
  Private IStartJeopardy As Integer
  ''' <summary>
  ''' Value of IStart when the current page began. It is set at the end of each page call, so a
  ''' shrink retry can rewind to the start of the page being redrawn.
  ''' </summary>
  Private IStartLastSet As Integer
  Private IMax As Integer
  Private CurrentSetx As Integer
  ''' <summary>
  ''' True when every non-extra question is a toss-up. It selects the individual layout: 8 category
  ''' boards, digit page symbols, individual rules and no page numbers.
  ''' </summary>
  Private JeopardyIndi As Boolean
  Private JeopardyCatBoardPrintedCount As Integer
  Private JeopardyBonusMax As Integer
  Private JeopardyBonusCount As Integer
  Private JeopardyBonusBreakCount As Integer
  Private JeopardyBonusPrintedCount As Integer
  ''' <summary>
  ''' Ordered list of page kinds for one Jeopardy set, built in BeginPrint. JeopardyElementCount
  ''' indexes it and is reset to 0 at each new set, so every set walks the same sequence.
  ''' </summary>
  Private JeopardyElements As List(Of EnumQuesPrintJeopardyElement)
  Private JeopardyElementCount As Integer
  ''' <summary>
  ''' -1 matches no points value, so the first UPC question of a set always gets a points heading.
  ''' It is reset to -1 at each set boundary and in BeginPrint.
  ''' </summary>
  Private PointsLast As EnumQuesPointsAG = -1
  Private SetFlag As Boolean
  ''' <summary>
  ''' Working copy of the format settings. The print routines change its FontSize, PageCount, Fontx,
  ''' OnePage, Tabs and divider flags while pages are drawn. The per-set arrays inside it carry font
  ''' sizes and page counts between re-runs.
  ''' </summary>
  Private FormatSettings As StructQuesFormatSettings
  Private PrintQds() As StructQuesQd
  Private PrintQi As StructQuesQi
  Private PdocQues As System.Drawing.Printing.PrintDocument
  ''' <summary>
  ''' Index of the UPCJR cross-reference question (numbers 13 to 15) that question 16 replaces. -1
  ''' means none has been seen in the current set.
  ''' </summary>
  Private UpciBeginnerReplacementx As Integer
  Private UpciBeginnerReplacementParts As String
  ''' <summary>
  ''' Page kinds in the order BeginPrint adds them; PrintPage_Jeopardy advances through them one
  ''' page type at a time.
  ''' </summary>
  Enum EnumQuesPrintJeopardyElement
    Catboard
    Questions
    Bonus
    Extra
  End Enum

  ''' <summary>
  ''' Entry point. It prepares the module state from the given question list and settings, then
  ''' prints with PrintAction. It loops only to re-run the job with smaller per-set fonts after the
  ''' user agrees.
  ''' </summary>
  Public Sub QuesPrint(PrintAction As System.Drawing.Printing.PrintAction, PrintToPdf As Boolean, QuesRegulation As StructQuesRegulation,
                      TempQi As StructQuesQi, TempQds() As StructQuesQd,
                      SetFlagTemp As Boolean, TempFormatSettings As StructQuesFormatSettings)

    ' A missing array means nothing to print; an empty array still goes on, with IMax = -1.
    If TempQds Is Nothing Then Exit Sub

    SetFlag = SetFlagTemp
    FormatSettings = TempFormatSettings
    ' A zero FontSize means "use the default": it takes the size of the chosen font from the first
    ' row of SettingsFonts.
    If FormatSettings.FontSize = 0 Then FormatSettings.FontSize = SettingsFonts(0, FormatSettings.Fontx).Font.Size
    PrintQi = TempQi
    IMax = TempQds.GetUpperBound(0)

    ' The pages are built from PrintQds, so QuesRenumber renumbers the copy in this module rather
    ' than the caller's array.
    ReDim PrintQds(TempQds.GetUpperBound(0))
    Array.Copy(TempQds, PrintQds, TempQds.Length)
    QuesRenumber(PrintQds, PrintQi, SetFlag)

    '==============
    'Initialize
    PrintStart(True, EnumPaperSize.Letter, New Font(SettingsFonts(0, FormatSettings.Fontx).Font.Name, FormatSettings.FontSize), 1, 0, 0, False)

    ' Each pass builds a fresh PrintDocument with the current FormatSettings. The loop ends unless
    ' the job went to a printer with per-set font sizes, at least one set passed two pages, and
    ' the user chose to re-run.
    Do 'Allows re-running if page count exceeds target
      PdocQues = New System.Drawing.Printing.PrintDocument
      ' For PDF output the job is sent to the printer named here instead of the default printer.
      If PrintToPdf Then
        'For use with PrimoPDF
        PdocQues.PrinterSettings.PrinterName = "PrimoPDF"
      End If
      ' BeginPrint must be hooked before any page handler, because it resets the cursor that both
      ' page handlers read.
      AddHandler PdocQues.BeginPrint, AddressOf BeginPrint
      ' Jeopardy segments get their own page handler, which walks the catboard, question, bonus
      ' and extra elements; every other layout uses the plain handler.
      If PrintQi.Segs = EnumQuesSegs.Jeopardy Then
        AddHandler PdocQues.PrintPage, AddressOf PrintPage_Jeopardy
      Else
        AddHandler PdocQues.PrintPage, AddressOf PrintPage
      End If
      PdocStart(PdocQues, EnumPaperSize.Letter, PrintAction, True)

      '=================
      'Update Progress
      UpdateMessage(True, 0, False)
      ' The document is disposed on every pass, because the next pass creates a new one.
      PdocQues.Dispose()

      '================================================================
      'Check for page count exceeding target
      If FormatSettings.UpciSetxFontsize IsNot Nothing And PrintAction = System.Drawing.Printing.PrintAction.PrintToPrinter Then
        Dim ExceededList As New List(Of String)
        For i As Integer = 0 To FormatSettings.UpciSetxFontsize.Length - 1
          ' PrintPageDraw records each set's page count by set number. Any set that reached a
          ' third page has its own size (or the global size when it has none) cut by 0.5 before
          ' the question is asked, e.g. 11 to 10.5.
          If FormatSettings.UpciSetxPageCount(i) > 2 Then
            ExceededList.Add(i.ToString)
            ' The reduced size persists in FormatSettings.UpciSetxFontsize, so the next pass of
            ' the loop prints that set smaller. Repeated re-runs keep taking off 0.5 until the set
            ' fits in two pages.
            If FormatSettings.UpciSetxFontsize(i) <= 0 Then FormatSettings.UpciSetxFontsize(i) = FormatSettings.FontSize
            FormatSettings.UpciSetxFontsize(i) -= 0.5
          End If
        Next
        ' No set over two pages means the output met its target, so the loop ends without asking.
        If ExceededList.Count > 0 Then
          If MessageBox.Show("Page count exceeds maximum target of 2 for these quizzes:" & vbCrLf & Join(ExceededList.ToArray, ",") & vbCrLf &
                                  vbCrLf & "Would you like to re-run and automatically shrink the affected quizzes?",
                                  ProgTitle, MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1) = DialogResult.No Then
            Exit Do
          End If
        Else
          Exit Do
        End If
      Else
        Exit Do
      End If
    Loop

  End Sub

  ''' <summary>
  ''' Runs at the start of every print job, including each re-run and a preview followed by a print.
  ''' It puts the page cursor, counters and Jeopardy sequence back to the first question of the
  ''' first set.
  ''' </summary>
  Private Sub BeginPrint(sender As Object, e As System.Drawing.Printing.PrintEventArgs)
    UpciBeginnerReplacementx = -1
    PointsLast = -1
    PageCount = 0
    PageDisplayCount = 0
    CurrentSetx = 0
    QuesCount = 0
    IStart = 0
    IStartLastSet = 0
    JeopardyElementCount = 0
    JeopardyElements = New List(Of EnumQuesPrintJeopardyElement)
    JeopardyCatBoardPrintedCount = 0

    ' Only BQF and JBQ build the Jeopardy element list. For other organisations the list stays
    ' empty, which PrintPage_Jeopardy would index.
    Select Case ModInfo.Orgcodex
      Case EnumOrgcodex.BQF, EnumOrgcodex.JBQ
        'We have a Jeopardy game; set up the print elements
        JeopardyIndi = True
        ' Any non-extra question that is not a toss-up (a bonus, for example) turns the individual
        ' layout off.
        For Each Qd In PrintQds
          If Qd.Kind <> EnumQuesKind.Tossup And Not Qd.Extra Then JeopardyIndi = False
        Next
        If FormatSettings.CoverSheet Then
          'Add Catboards
          Dim MaxX As Integer = 2
          If JeopardyIndi Then MaxX = 8
          For i As Integer = 1 To MaxX
            JeopardyElements.Add(EnumQuesPrintJeopardyElement.Catboard)
          Next
        End If
        'Add questions, bonus, extra
        JeopardyElements.Add(EnumQuesPrintJeopardyElement.Questions)
        JeopardyElements.Add(EnumQuesPrintJeopardyElement.Bonus)
        JeopardyElements.Add(EnumQuesPrintJeopardyElement.Extra)
    End Select

    '================================
    'Re-evaluate print margins
    PdocBeginPrintSet(sender, e.PrintAction, EnumPaperSize.Letter, False, FormatSettings.LeftMargin, FormatSettings.TopMargin, FormatSettings.LeftMargin, FormatSettings.TopMargin, PrintPdf)
    PrintMarginLeft = FormatSettings.LeftMargin
    PrintMarginRight = FormatSettings.LeftMargin
    PrintMarginTop = FormatSettings.TopMargin

  End Sub

  ''' <summary>
  ''' PrintPage handler for non-Jeopardy layouts. It draws one page per call and may redraw that
  ''' page several times: to shrink the font, or to skip pages before the requested FromPage.
  ''' </summary>
  Private Sub PrintPage(sender As Object, e As System.Drawing.Printing.PrintPageEventArgs)

    ' A new set restarts the in-set page numbering, which the one-page and two-page limits depend
    ' on.
    If CurrentSetx <> PrintQds(IStart).Setx Then
      CurrentSetx = PrintQds(IStart).Setx
      PageDisplayCount = 0
    End If

    ' Snapshot of the counters, so a shrink retry can undo what PrintPageDraw added during an
    ' attempt that was thrown away.
    Dim IRoundStart As Integer = IStart
    Dim PageCountTemp As Integer = PageCount
    Dim PageDisplayCountTemp As Integer = PageDisplayCount
    Dim PointsLastTemp As EnumQuesPointsAG = PointsLast
    Dim FontSizeTemp As Single = FormatSettings.FontSize
    ' A positive per-set size replaces the global size for this page only; FontSizeTemp restores
    ' the global size after the loop.
    If FormatSettings.UpciSetxFontsize IsNot Nothing Then
      If FormatSettings.UpciSetxFontsize(PrintQds(IStart).Setx) > 0 Then FormatSettings.FontSize = FormatSettings.UpciSetxFontsize(PrintQds(IStart).Setx)
    End If
    Do
      'Initialize
      e.Graphics.Clear(Color.White)

      PrintPageDraw(e)

      Dim AdvanceFontSize As Boolean = False
      ' AdvanceFontSize is true when the page ended because the data ran out or the next question
      ' starts a new set. The set then fit, so no shrinking is needed.
      Select Case True

        Case IStart > IMax
          AdvanceFontSize = True

        Case IStart > 0 AndAlso PrintQds(IStart).Setx <> PrintQds(IStart - 1).Setx
          AdvanceFontSize = True

      End Select
      Select Case True

        ' The set is still unfinished after its allowed page count (1 with OnePage, 2 with
        ' TwoPages). The font drops by 0.5 and this page is redrawn from IStartLastSet. For
        ' example, at 11 points a one-page set that spills over is retried at 10.5, then 10, until
        ' it fits.
        Case e.HasMorePages And SetFlag And Not AdvanceFontSize And
             ((FormatSettings.OnePage And PageDisplayCount = 1) Or (FormatSettings.TwoPages And PageDisplayCount = 2))
          FormatSettings.FontSize -= 0.5
          IStart = IStartLastSet
          PageCount = PageCountTemp
          PageDisplayCount = PageDisplayCountTemp
          PointsLast = PointsLastTemp

        ' The page is kept when no FromPage was requested or the running page count has reached
        ' it. Otherwise the next page is drawn over the same Graphics, which skips the earlier
        ' page.
        Case PdocQues.PrinterSettings.FromPage = 0 Or PageCount >= PdocQues.PrinterSettings.FromPage
          Exit Do

        ' The questions ran out before FromPage was reached, so the job is cancelled rather than
        ' printing a blank page.
        Case Not e.HasMorePages
          e.Cancel = True
          Exit Do

      End Select

      FormatSettings.PageCount = PageCount

    Loop

    ' The next call starts its page at the question after the last one printed here.
    IStartLastSet = IStart
    FormatSettings.FontSize = FontSizeTemp

    ' Stops the job once the requested ToPage has been printed; a ToPage of 0 means no limit.
    If PdocQues.PrinterSettings.ToPage > 0 And PageCount >= PdocQues.PrinterSettings.ToPage Then
      e.HasMorePages = False
    End If

  End Sub

  ''' <summary>
  ''' PrintPage handler for Jeopardy segments. Each call prints one element of the current set's
  ''' sequence (a category board, a toss-up page, a bonus page or an extras page), then picks the
  ''' element for the next call.
  ''' </summary>
  Private Sub PrintPage_Jeopardy(sender As Object, e As System.Drawing.Printing.PrintPageEventArgs)

    ' At a new set the bonus counters restart. JeopardyBonusMax becomes the number of non-extra
    ' questions in the set that are neither toss-ups nor emcee add-ons.
    If CurrentSetx <> PrintQds(IStart).Setx Then
      CurrentSetx = PrintQds(IStart).Setx
      PageDisplayCount = 0
      JeopardyBonusPrintedCount = 0
      JeopardyBonusBreakCount = 0
      JeopardyBonusCount = 0
      JeopardyBonusMax = 0
      For Each Qd In PrintQds
        If Qd.Setx = CurrentSetx And Not Qd.Extra Then
          If Not Qd.Kind = EnumQuesKind.Tossup And Qd.Kind <> EnumQuesKind.EmceeAddOn Then
            JeopardyBonusMax += 1
          End If
        End If
      Next
    End If

    Dim DoPrinter As Boolean
    ' Catboard pages are drawn directly and leave IStart alone. Question, bonus and extra pages go
    ' through the draw loop below.
    Select Case JeopardyElements(JeopardyElementCount)
      Case EnumQuesPrintJeopardyElement.Catboard
        'Catboard
        IStartJeopardy = IStart
        JeopardyCatBoardPrintedCount += 1
        PrintPage_JeopardyCatboard(e, FormatSettings.File, CurrentSetx, JeopardyIndi)
      Case EnumQuesPrintJeopardyElement.Questions
        ' Toss-ups must fit on one page, so only they can trigger the shrink retry; bonus and
        ' extra pages may run over several pages.
        FormatSettings.OnePage = True
        DoPrinter = True
        ' The catboard counter picks each board's page symbol, so it restarts once the set's
        ' boards are done.
        JeopardyCatBoardPrintedCount = 0
      Case EnumQuesPrintJeopardyElement.Bonus, EnumQuesPrintJeopardyElement.Extra
        FormatSettings.OnePage = False
        DoPrinter = True
    End Select

    If DoPrinter Then
      'Do while you need to print pages
      Dim IRoundStart As Integer = IStart
      Dim PageCountTemp As Integer = PageCount
      Dim PageDisplayCountTemp As Integer = PageDisplayCount
      Dim FontSizeTemp As Single = FormatSettings.FontSize
      If FormatSettings.UpciSetxFontsize IsNot Nothing Then
        ' The same per-set font override as the plain handler, restored from FontSizeTemp after
        ' the loop.
        If FormatSettings.UpciSetxFontsize(PrintQds(IStart).Setx) > 0 Then FormatSettings.FontSize = FormatSettings.UpciSetxFontsize(PrintQds(IStart).Setx)
      End If
      Do

        '=============================================================
        'Initialize
        e.Graphics.Clear(Color.White)

        PrintPageDraw_Jeopardy(e, JeopardyBonusMax)

        Dim AdvanceFontSize As Boolean = False
        Dim BonusPageBreak As Boolean = False
        Select Case True

          Case IStart > IMax
            AdvanceFontSize = True

          Case IStart > 0 AndAlso PrintQds(IStart).Setx <> PrintQds(IStart - 1).Setx
            AdvanceFontSize = True

          ' On a toss-up page in a set with bonuses, a page that stopped at a bonus or an extra
          ' ended on purpose. BonusPageBreak keeps that forced break from being treated as
          ' overflow.
          Case JeopardyElements(JeopardyElementCount) = EnumQuesPrintJeopardyElement.Questions
            'Special logic for forcing a page break before extras
            If JeopardyBonusMax > 0 Then
              If PrintQds(IStart).Kind <> EnumQuesKind.Tossup Or PrintQds(IStart).Extra Then BonusPageBreak = True
            End If

        End Select
        Select Case True

          ' This is the plain handler's shrink retry, limited to the one-page toss-up case.
          ' PointsLast is not part of this snapshot.
          Case e.HasMorePages And SetFlag And Not AdvanceFontSize And Not BonusPageBreak And
                 (FormatSettings.OnePage And PageDisplayCount = 1)
            FormatSettings.FontSize -= 0.5
            IStart = IStartLastSet
            PageCount = PageCountTemp
            PageDisplayCount = PageDisplayCountTemp

          Case PdocQues.PrinterSettings.FromPage = 0 Or PageCount >= PdocQues.PrinterSettings.FromPage
            Exit Do

          Case Not e.HasMorePages
            e.Cancel = True
            Exit Do

        End Select

        FormatSettings.PageCount = PageCount

      Loop

      IStartLastSet = IStart
      FormatSettings.FontSize = FontSizeTemp

    End If

    '==============================================================
    'Setup for next page
    If PrintQi.Segs = EnumQuesSegs.Jeopardy Then
      If IStart >= 0 And IStart <= IMax Then
        ' The next question belongs to another set, so the sequence restarts at element 0, with
        ' that set's category boards if any.
        If PrintQds(IStart).Setx <> CurrentSetx Then
          JeopardyElementCount = 0
        Else
          ' In set 0 with no bonuses the element stays the same, so all pages repeat the current
          ' element.
          If JeopardyBonusMax = 0 And PrintQds(IStart).Setx = 0 Then
          Else
            ' The index moves on unless a bonus page is followed by another bonus, or the list is
            ' already at its last element. For example, with [Questions, Bonus, Extra], a toss-up
            ' page followed by a bonus moves to Bonus. Bonus pages then repeat until a toss-up
            ' comes next.
            If (Not JeopardyElements(JeopardyElementCount) = EnumQuesPrintJeopardyElement.Bonus Or PrintQds(IStart).Kind = EnumQuesKind.Tossup) And JeopardyElementCount < JeopardyElements.Count - 1 Then
              JeopardyElementCount += 1
              ' The element just reached is skipped when the next question does not match it:
              ' Questions needs a toss-up, Bonus needs a non-toss-up, and Extra needs an extra
              ' question.
              Select Case JeopardyElements(JeopardyElementCount)
                Case EnumQuesPrintJeopardyElement.Questions
                  If PrintQds(IStart).Kind <> EnumQuesKind.Tossup Then JeopardyElementCount += 1
                Case EnumQuesPrintJeopardyElement.Bonus
                  If PrintQds(IStart).Kind = EnumQuesKind.Tossup Then JeopardyElementCount += 1
                Case EnumQuesPrintJeopardyElement.Extra
                  If Not PrintQds(IStart).Extra Then JeopardyElementCount += 1
              End Select
            End If
          End If
        End If
        e.HasMorePages = True
      Else
        e.HasMorePages = False
      End If
    End If

    If PdocQues.PrinterSettings.ToPage > 0 And PageCount >= PdocQues.PrinterSettings.ToPage Then e.HasMorePages = False

  End Sub

  ''' <summary>
  ''' Draws a full category-board page for the current set. It shows the title block, a grid with
  ''' one row per non-extra toss-up header and one column per Jeopardy points value, and a rules
  ''' summary for the team or individual format below it.
  ''' </summary>
  Private Sub PrintPage_JeopardyCatboard(e As System.Drawing.Printing.PrintPageEventArgs, File As String, Roundx As Integer, IndiFlag As Boolean)

    Dim Pen As New Pen(Color.Black, 1)
    Pen.DashStyle = Drawing2D.DashStyle.Solid
    Dim Y As Integer = e.MarginBounds.Top

    Dim FontTitle As New Font("Arial", 20, FontStyle.Bold)
    Dim FontPoints As New Font("Arial", 15, FontStyle.Regular)
    Dim FontHeaders As New Font("Arial", 12, FontStyle.Regular)
    Dim FontTeam As New Font("Arial", 13, FontStyle.Regular)
    Dim FontRounds As New Font("Arial", 20, FontStyle.Bold)
    Dim FontSets As New Font("Arial", 12, FontStyle.Regular)
    Dim FSet As Single = 9

    '======================
    'Draw the lines
    '======================
    'MAPLogo
    Dim rec As New Rectangle
    rec.X = e.MarginBounds.Left + 5
    rec.Y = Y
    rec.Width = 200
    rec.Height = 50
    ' The title logo is looked up by file name in the project resources and drawn in a 200 by 50
    ' box at the top left.
    Dim Filex As String = LogoGetFile("", ModInfo.Orgcodex, EnumDivision.None, True, True, "Title", False)
    Dim ImageLogo As Image
    ImageLogo = My.Resources.ResourceManager.GetObject(Filex)
    ImageDraw(e.Graphics, ImageLogo, EnumAlign.Left, 1, 0, 0, True, Drawing.Color.Black, rec)

    'Heading
    If File <> "" Then
      ' Only file names containing "-nats-" get a contest image. It is chosen by the "-qd.",
      ' "-de." or "-indi." part of the name and drawn as a square below the logo.
      If File.ToLower.Contains("-nats-") Then
        Dim ImageCatboard As Image = Nothing
        Select Case True
          Case File.ToLower.Contains("-qd.")
            ImageCatboard = My.Resources.Contest_QuickDraw
          Case File.ToLower.Contains("-de.")
            ImageCatboard = My.Resources.Contest_Elimination
          Case File.ToLower.Contains("-indi.")
            ImageCatboard = My.Resources.Contest_Individual
        End Select
        Dim rec2 As New Rectangle
        rec2.X = rec.X
        rec2.Y = rec.Y + rec.Height + 10
        rec2.Width = rec.Width
        rec2.Height = rec.Width
        ImageDraw(e.Graphics, ImageCatboard, EnumAlign.Left, 1, 0, 0, True, Drawing.Color.Black, rec2)
      End If
    End If

    Dim FontSymbol As Font
    Dim Text As String = String.Empty
    If JeopardyIndi Then
      FontSymbol = New Font("Arial", 25, FontStyle.Regular)
      ' Individual games number their boards with a digit character: Chr(48 + n) gives "1" for the
      ' first board, "3" for the third. Team games use one Wingdings symbol for the first board
      ' and another for the rest.
      Text = Chr(48 + JeopardyCatBoardPrintedCount)
    Else
      FontSymbol = New Font("Wingdings", 25, FontStyle.Regular)
      If JeopardyCatBoardPrintedCount = 1 Then
        Text = "ç"
      Else
        Text = "è"
      End If
    End If
    ' The board symbol is drawn at a fixed page position, independent of the margins.
    ReportsCell(e.Graphics, Text, 775, 85, 40, FontSymbol.Height, FontSymbol, HorizontalAlignment.Center, False, False, False, Color.Black, Color.Black, 1)

    ' Title lines are centred in the width to the right of the logo box, each moving Y down by the
    ' title font height.
    Dim LeftX As Integer = e.MarginBounds.Left + rec.Width
    Dim WidthX As Integer = e.MarginBounds.Width - rec.Width
    ReportsCell(e.Graphics, PrintQi.Descrip, LeftX, Y, WidthX, FontTitle.Height, FontTitle, HorizontalAlignment.Center, False, False, False, Color.Black, Color.Black, 0)
    Y += FontTitle.Height

    ReportsCell(e.Graphics, "CATEGORY BOARD", LeftX, Y, WidthX, FontTitle.Height, FontTitle, HorizontalAlignment.Center, False, False, False, Color.Black, Color.Black, 0)
    Y += FontTitle.Height

    'Round
    ReportsCell(e.Graphics, "Round " & Roundx.ToString, LeftX, Y, WidthX, FontTitle.Height, FontTitle, HorizontalAlignment.Center, False, False, False, Color.Black, Color.Black, 0)
    Y += FontTitle.Height
    Y += 30

    '===================
    'Draw the board
    '===================
    Dim Headers As New List(Of String)
    For Each Qd In PrintQds
      If Qd.Setx = PrintQds(IStart).Setx Then
        If Qd.Kind = EnumQuesKind.Tossup And Not Qd.Extra Then
          Headers.Add(Qd.Header)
        End If
      End If
    Next

    ' The board is 6 columns of 75 wide, i.e. 450, for the row labels, and the points columns
    ' start 5 past it. With PrintMarginLeft 50, labels start at 40 and points column i at 495 +
    ' 75*i.
    Dim PaddingColx As Integer = PrintMarginLeft - 10
    Dim WidthCol As Integer = 75
    Dim WidthBoard As Integer = WidthCol * 6
    Dim ColHeaderLeft As Integer = PaddingColx + WidthBoard + 5
    Dim HeightHeader As Integer = 50
    ' Row 0 is the points heading row, so there are Headers.Count + 1 rows, each 50 high.
    For RowX As Integer = 0 To Headers.Count

      Dim RowYText As Integer = Y + (HeightHeader - FontTeam.Height) / 2
      Dim TextHeader As String = String.Empty
      Dim TextHeaderChomp As String = String.Empty
      If RowX > 0 Then

        ' BracketsDelete works with "()" on the header. When TextHeader comes back non-empty, it
        ' is placed on a second line under the returned text.
        TextHeaderChomp = BracketsDelete("()", Headers(RowX - 1), TextHeader, 0, -1, False)
        If TextHeader <> "" Then
          TextHeaderChomp &= vbCrLf & TextHeader
        End If

        ReportsCell(e.Graphics, TextHeaderChomp.Trim, PaddingColx, RowYText, WidthBoard, HeightHeader, FontTeam, HorizontalAlignment.Right, True, False, False, Color.Black, Color.Black, 0)

      End If

      ' Row 0 writes each points value as a column heading; the other rows draw an empty box per
      ' column.
      For ColId As Integer = 0 To QuesJeopardyPoints.Length - 1
        Dim ColHeaderX As Integer = ColHeaderLeft + (ColId * WidthCol)
        Dim ColYText As Integer = Y + (HeightHeader - FontRounds.Height) / 2
        If RowX = 0 Then
          Dim TextPts As String = QuesJeopardyPoints(ColId).ToString
          ReportsCell(e.Graphics, TextPts, ColHeaderX, ColYText, WidthCol, HeightHeader, FontRounds, HorizontalAlignment.Center, False, False, False, Color.Black, Color.Black, 0)
        Else
          e.Graphics.DrawRectangle(Pen, ColHeaderX, ColYText, WidthCol, HeightHeader)
        End If

      Next

      Y += HeightHeader
    Next
    Y += 20

    '=======================
    'Hand-off instructions
    '=======================
    Dim TestX As Integer = e.MarginBounds.Left - ModRtz.PrintMarginLeft
    ' X positions in the rules text are given relative to PrintMarginLeft, as in the heading code.
    ' Checkbox items sit 15 further right than bullet items, and their text is another 15 in.
    Dim CheckboxX As Integer = e.MarginBounds.Left - ModRtz.PrintMarginLeft + 15
    Dim TextX As Integer = TestX + 15
    Dim TextCheckboxX As Integer = CheckboxX + 15
    Dim Buzz As String = String.Empty
    Dim TeamIndi As String = String.Empty
    ' ReportA starts a filled-bullet rule and ReportB an indented hollow-box sub-rule; each sets
    ' the X position and the wrapped-line indent for its text.
    Dim ReportA As String = "├X" & TestX.ToString & "┤■├Li" & TextX.ToString & "┤"
    Dim ReportB As String = "├X" & CheckboxX.ToString & "┤□├Li" & TextCheckboxX.ToString & "┤"
    Dim Stats As New List(Of String)
    If JeopardyIndi Then
      Buzz = "player"
      TeamIndi = "INDIVIDUAL"

      Stats.Add(ReportA & "The game begins with the reading of the lowest point value question of the first category listed. If no player answers that question, the next lowest point value question will be asked. After a question has been answered correctly, the player who most recently answered a question correctly chooses which category and point value the next question comes from.")

      Stats.Add(ReportA & Quotes("Buzz-out") & ": A player who scores 50 or more points has " & Quotes("buzzed-out") & " and advances to the next round.")

      Stats.Add(ReportA & "A missed toss-up results in the loss of the point value. A player who misses 3 questions may no longer buzz, but all earned pointed are retained.")

      Stats.Add(ReportA & "When answering, only the required answer, its direct modifier(s), insignificant words, and information contained in the question may be given.")

      Stats.Add(ReportA & "There are no rebounds.")

      Stats.Add(ReportA & "There are no contentions.")

    Else
      Buzz = "team"
      TeamIndi = "TEAM"

      Stats.Add(ReportA & "The game begins with the reading of the lowest point value question of the first category listed. If no team answers that question, the next lowest point value question is asked.")
      Stats.Add(ReportA & "The team that most recently answered a question correctly will confer and choose which category and point value the next question comes from. The captain will relay this information to the quizmaster.")
      Stats.Add(ReportA & "If the first team to buzz misses the question, the quizmaster will re-read the entire question to the opposing team. Should a player on the opposing team buzz-in and miss before the end of the re-read, the question will not be completed for the remaining players. ")
      Stats.Add(ReportB & Quotes("Free-for-all Rebound") & ": On a missed toss-up, each player on the opposing team who has not buzzed-out may buzz-in and attempt to answer the question until someone answers correctly or all players have attempted. After each miss, the next player's buzz must be immediately forthcoming; otherwise the quizmaster will move on to the next question.")
      ' Team games use a 75-point buzz-out threshold, individual games 50.
      Stats.Add(ReportA & Quotes("Buzz-out") & ": A player who scores " & 75.ToString & " or more points has " & Quotes("buzzed-out") & " and is no longer eligible to buzz for the duration of that game, but will remain seated at the table and can still offer input on bonus questions and category selection. In case of a tie, all buzzed-out players are eligible to buzz on the tie-breaker.")
      Stats.Add(ReportB & "When a player correctly answers the toss-up invoking a buzz-out, the scorekeeper(s) will immediately notify the quizmaster that a buzz-out has occurred, at which point the player will be acknowledged for this accomplishment.")
      Stats.Add(ReportA & "When answering, only the required answer, its direct modifier(s), insignificant words, and information contained in the question may be given.")
      Stats.Add(ReportA & "A Bonus Break occurs after every fourth toss-up has been read. Both teams are read a bonus question, alternating which team goes first.")
    End If

    Stats.Add(ReportA & "Time is not kept, but the game should be kept moving.")

    ' The rules block starts at the board's final Y, in the Standard font at size FSet (9). Each
    ' rule is followed by a half-line gap.
    Dim Text0 As String = RtzFontx(EnumSettingsFonts.Standard, FSet, 0, 0, 0) & "├Y" & Y.ToString & "┤" &
                        "├X" & TestX.ToString & "┤" & "Here is a quick summary of the rules for the " & TeamIndi & " format:" & vbCrLf & "├Halfline┤"
    For Each Stat In Stats
      Text0 &= Stat & vbCrLf & "├Halfline┤"
    Next
    Dim Lines0() As String = RtzParse(e.Graphics, True, Text0, e.MarginBounds.Width, 0, 0, False, False)
    PrintLines(e.Graphics, Lines0, 0)

    ' A category board never ends the job; PrintPage_Jeopardy sets HasMorePages for the next page.
    e.HasMorePages = True

  End Sub


  ''' <summary>
  ''' Draws one non-Jeopardy page. It prints the heading, then questions from IStart until the page
  ''' is full, the set changes in set mode, or the data ends. It leaves IStart at the first question
  ''' not printed and sets HasMorePages to match.
  ''' </summary>
  Private Sub PrintPageDraw(e As System.Drawing.Printing.PrintPageEventArgs)

    'Initialize

    FormatSettings.Width = e.MarginBounds.Width
    ' Tab stops are recomputed from the current font size, so a shrunk retry also gets narrower
    ' tabs.
    FormatSettings.Tabs = QuesFormatTabs(e.Graphics, New Font(SettingsFonts(0, FormatSettings.Fontx).Font.Name, FormatSettings.FontSize), 0, FormatSettings.Width)

    ' A 35 gutter leaves room for the 16x16 kind icons; without icons, a 25 gutter leaves room for
    ' three-hole punching.
    If FormatSettings.ShowIcon Then
      PrintGutterLeft = 35
    Else
      If FormatSettings.ThreeHoleFlag Then
        PrintGutterLeft = 25
      End If
    End If

    ' FirstCheck limits the boxed replacement or substitute banner to a single use per page. It
    ' applies only when the format has no segments.
    Dim FirstCheck As Boolean = FormatSettings.Qi.Segs = EnumQuesSegs.None

    PrintY = TopOfPageY

    Dim PageProof As Boolean
    ' PageProof is true when both of the set's error levels are at most 1; it is passed to the
    ' heading as Proofed.
    PageProof = PrintQi.SetInfos(PrintQds(IStart).Setx).ErrorLevel <= 1 And
    PrintQi.SetInfos(PrintQds(IStart).Setx).ErrorLevelDistribution <= 1

    ' Both counters are raised before the heading is drawn, so the heading shows this page's
    ' number.
    PageCount += 1
    PageDisplayCount += 1
    PrintPageDrawHeading(e, PageDisplayCount, SetFlag, PrintQds(IStart).Setx, FormatSettings, PageProof)
    ' With per-set sizes in set mode, the set's latest in-set page number is stored here. Its
    ' final value is the set's page count, which QuesPrint checks against the two-page target.
    If FormatSettings.UpciSetxFontsize IsNot Nothing Then
      If SetFlag Then
        FormatSettings.UpciSetxPageCount(PrintQds(IStart).Setx) = PageDisplayCount
      End If
    End If

    Dim NextIStart As Integer
    Dim Setx As Integer
    For hx As Integer = IStart To IMax     'Qd loop
      If SetFlag Then
        If hx <> IStart Then
          ' In set mode a page ends where a new set starts, or before each toss-up under Jeopardy
          ' segments. The per-set trackers are reset so the next set starts fresh. The first
          ' question on a page is never checked, so every page prints at least one.
          If PrintQds(hx).Setx <> Setx Or
          (PrintQi.Segs = EnumQuesSegs.Jeopardy And PrintQds(hx).Kind = EnumQuesKind.Tossup) Then
            UpciBeginnerReplacementx = -1
            PointsLast = -1
            PageDisplayCount = 0
            e.HasMorePages = True
            Exit For
          End If
        End If
      End If
      Setx = PrintQds(hx).Setx

      Dim Text As String = String.Empty
      Dim Text0 As String = String.Empty
      Select Case ModInfo.Orgcodex
        Case EnumOrgcodex.BBT, EnumOrgcodex.BBB
          ' The first question past SetQuesPer (question SetQuesPer + 1) is preceded by a banner
          ' announcing the replacement or substitute questions. The wording and boxing depend on
          ' the organisation.
          If FirstCheck And SetFlag And PrintQds(hx).Nbr = PrintQi.SetQuesPer + 1 Then
            FirstCheck = False
            Text = RtzBoxONx(EnumBoxStyle.Square, -1, EnumSettingsColors.Black, EnumSettingsColors.White, False) & _
                   RtzFontx(EnumSettingsFonts.Printed, FormatSettings.FontSize, -1, 0, 0) & _
                   "END OF GAME: REPLACEMENT QUESTIONS FOLLOW├BoxOFF┤├\b0┤"
          End If
        Case EnumOrgcodex.AG
          If SetFlag And PrintQds(hx).Nbr = PrintQi.SetQuesPer + 1 Then
            Text = RtzFontx(EnumSettingsFonts.Printed, FormatSettings.FontSize, -1, 0, -1) & "SUBSTITUTE QUESTIONS├\b0┤"
          End If

        Case EnumOrgcodex.JBQ
          If FirstCheck And SetFlag And PrintQds(hx).Nbr = PrintQi.SetQuesPer + 1 Then
            FirstCheck = False
            Text = RtzBoxONx(EnumBoxStyle.Square, -1, EnumSettingsColors.Black, EnumSettingsColors.White, False) & RtzFontx(EnumSettingsFonts.Printed, FormatSettings.FontSize, -1, 0, 0) &
                   "SUBSTITUTE QUESTIONS├BoxOFF┤├\b0┤"
          End If
        Case EnumOrgcodex.PH
          ' For PH both checks can match. The overtime banner is assigned second, so it replaces
          ' the Bible Bowl one.
          If FormatSettings.BbowlFlag AndAlso PrintQds(hx).Nbr = 11 Then
            Text = RtzFontx(EnumSettingsFonts.Printed, FormatSettings.FontSize, -1, 0, -1) & "BIBLE BOWL├\b0┤"
          End If
          If SetFlag And PrintQds(hx).Nbr = PrintQi.SetQuesPer + 1 Then
            Text = RtzFontx(EnumSettingsFonts.Printed, FormatSettings.FontSize, -1, 0, -1) & "OVERTIME├\b0┤"
          End If
        Case EnumOrgcodex.UPCJR, EnumOrgcodex.UPCSR
          If SetFlag Then
            ' A heading is printed whenever the points group changes, using (value + 1) * 10. A
            ' value of 1 gives "20 POINT QUESTIONS" followed by a rule of 20 dashes.
            Dim PointsNow As EnumQuesPointsAG = QuesPointsFromNbr(FileDriver("", False), PrintQds(hx).Nbr)
            If PointsNow <> PointsLast Then
              Text = "├\b1┤" & ((PointsNow + 1) * 10).ToString & " POINT QUESTIONS " & StringCreate("—", 20) & "├\b0┤"
            End If
            PointsLast = PointsNow
          End If
          If ModInfo.Orgcodex = EnumOrgcodex.UPCJR Then
            Select Case True
              ' A UPCJR question numbered 13 to 15 whose text contains "CROSS" is labelled with a
              ' J suffix. It is also remembered, so question 16 can be labelled as its B
              ' replacement.
              Case PrintQds(hx).Nbr >= 13 And PrintQds(hx).Nbr <= 15
                If PrintQds(hx).Question.Contains("CROSS") Then
                  UpciBeginnerReplacementx = hx
                  Text0 = PrintQds(hx).Nbr.ToString & "J."
                End If
              Case PrintQds(hx).Nbr = 16
                If UpciBeginnerReplacementx >= 0 Then
                  Text0 = PrintQds(UpciBeginnerReplacementx).Nbr.ToString & "B."
                  UpciBeginnerReplacementParts = String.Empty
                  ' The part count is found by testing 2 to 10 as words and digits, with a space
                  ' or hyphen before PART. The outer loop is never left early, so the highest
                  ' matching count wins; a "4-PART" match gives "replace 4-PART Cross-Reference
                  ' Question above".
                  For i As Integer = 2 To 10
                    Dim Partword As String = EnglishCardinalToText(i).ToUpper
                    Dim Parts() As String = {Partword & " PART", Partword & "-PART",
                                             i.ToString & " PART", i.ToString & "-PART"}
                    For Each Part As String In Parts
                      If PrintQds(UpciBeginnerReplacementx).Question.ToUpper.Contains(Part) Then
                        UpciBeginnerReplacementParts = Part & " "
                        Exit For
                      End If
                    Next
                  Next
                  Text = "BEGINNER REPLACEMENT QUESTION (replace " & UpciBeginnerReplacementParts & "Cross-Reference Question above)"
                End If
            End Select
          End If
      End Select

      Dim Lines0() As String = Nothing
      Dim nlines0 As Integer = 0
      If Text <> String.Empty Then
        ' Banners after the first question on a page get a blank line above them, except for UPC
        ' points headings. Every banner ends with a half line.
        If hx <> IStart Then
          Select Case ModInfo.Orgcodex
            Case EnumOrgcodex.UPCJR, EnumOrgcodex.UPCSR
            Case Else
              Text = vbLf & Text
          End Select
        End If
        Text &= vbLf & "├Halfline┤"
        ' Banners wrap to the margin width minus the gutter.
        Lines0 = RtzParse(e.Graphics, True, Text, e.MarginBounds.Width - PrintGutterLeft, 0, 0, False, False)
        nlines0 = Lines0.GetUpperBound(0)
      End If

      Dim QuesNbrDisplayx As String = QuesNbrDisplay(PrintQi, PrintQds(hx), hx + 1, SetFlag, True)
      If Text0 <> String.Empty Then QuesNbrDisplayx = Text0
      Dim Tubo As EnumQuesTubo = QuesQdTubo(PrintQds(hx))
      ' These settings persist in FormatSettings for later questions and pages. BQF and JBQ turn
      ' on the divider only for toss-ups in set mode.
      With FormatSettings
        .ColorFlag = False
        .Fontx = EnumSettingsFonts.Printed
        Select Case ModInfo.Orgcodex
          Case EnumOrgcodex.BQF, EnumOrgcodex.JBQ
            .DividerBetweenQues = (SetFlag And Tubo = EnumQuesTubo.Tossup)
        End Select
      End With
      Dim Text2 As String = RtzFontx(FormatSettings.Fontx, FormatSettings.FontSize, 0, 0, 0) & QuesFormat(EnumMarkupScheme.Rtz, e.Graphics, PrintQi, PrintQds(hx), QuesNbrDisplayx, FormatSettings)

      'Check for page break
      Dim Lines2() As String = RtzParse(e.Graphics, True, Text2, e.MarginBounds.Width, 0, 0, False, False)
      Dim nlines2 As Integer = Lines2.GetUpperBound(0)
      Dim lineheight As Integer = PrintFont.GetHeight(e.Graphics)
      Dim lineheighttotal As Integer = (nlines0 + nlines2) * PrintVertGap * lineheight
      ' If the question would run into the area reserved for the footer plus 50, it moves to the
      ' next page. The first question on a page is printed regardless, so the page always makes
      ' progress.
      If hx > IStart AndAlso lineheighttotal + PrintY > e.MarginBounds.Height - PrintFooterHeight - 50 Then
        e.HasMorePages = True
        Exit For
      End If

      'Print first check image if applicable
      If Text <> String.Empty Then PrintLines(e.Graphics, Lines0, 0)

      'Print Qd Kind image
      If FormatSettings.ShowIcon Then
        Dim ImageKey As String = String.Empty
        Select Case ModInfo.Orgcodex
          Case EnumOrgcodex.BQF, EnumOrgcodex.JBQ
            ImageKey = QuesImageCategory(-1, PrintQds(hx).Category)
          Case Else
            ImageKey = QuesImageKind(PrintQds(hx).Kind)
        End Select
        ' Icons are drawn at the left margin on the current line. BQF and JBQ use the category
        ' image; other organisations use the kind image.
        e.Graphics.DrawImage(FrmBitmaps.Iml16x16.Images(ImageKey), New Point(PrintMarginLeft, PrintMarginTop + PrintY))

        'Quote both
        Select Case ModInfo.Orgcodex
          Case EnumOrgcodex.BQF, EnumOrgcodex.JBQ
            Dim QuoteBoth As Boolean = False
            Select Case PrintQds(hx).Kind
              Case EnumQuesKind.Questionnaire
                QuoteBoth = True
            End Select
            If QuoteBoth Then
              ' Questionnaire questions also show the image for their kind and category 14 to the
              ' right, if the image list has one.
              Dim indx2 As Integer = FrmBitmaps.Iml16x16.Images.IndexOfKey(QuesImageCategory(PrintQds(hx).Kind, PrintQds(hx).Category))
              If indx2 >= 0 Then
                e.Graphics.DrawImage(FrmBitmaps.Iml16x16.Images(indx2), New Point(PrintMarginLeft + 14, PrintMarginTop + PrintY))
              End If
            End If
        End Select
      End If

      'Insert divider line between questions for selected Orgcodices
      Select Case ModInfo.Orgcodex
        ' These separators are added after the height check, so they are not counted in it. For
        ' BQF and JBQ in set mode, a thick line closes each bonus within the regular questions;
        ' other questions get a dotted line.
        Case EnumOrgcodex.JBQ, EnumOrgcodex.BQF
          nlines2 += 1
          ReDim Preserve Lines2(nlines2)
          Dim Stars As String = String.Empty
          If PrintQi.Segs = EnumQuesSegs.Jeopardy Then
            Lines2(nlines2) = RtzDivider("├ZDividerDot~", EnumSettingsColors.Black, 0, e.MarginBounds.Width) & Stars
          Else
            If SetFlag And PrintQds(hx).Nbr <= PrintQi.SetQuesPer And Tubo = EnumQuesTubo.Bonus Then
              Lines2(nlines2) = RtzDivider("├ZDividerThick~", EnumSettingsColors.Black, 0, e.MarginBounds.Width) & Stars
            Else
              Lines2(nlines2) = RtzDivider("├ZDividerDot~", EnumSettingsColors.Black, 0, e.MarginBounds.Width) & Stars
            End If
          End If
        Case Else
          If FormatSettings.DividerBetweenQues Then
            nlines2 += 1
            ReDim Preserve Lines2(nlines2)
            Lines2(nlines2) = "├Halfline┤"
          End If
      End Select

      'Now print the question
      PrintLines(e.Graphics, Lines2, 0)

      ' Updated only after a question is printed, so a question moved to the next page is not
      ' skipped.
      NextIStart = hx + 1
    Next

    Select Case ProgInfo.Id

      Case EnumProgId.Pririlor
        Select Case ModInfo.Orgcodex

          Case EnumOrgcodex.UPCJR, EnumOrgcodex.UPCSR
            Dim X As Single = -20
            Dim Width As Single = 1000
            Dim WidthX As Single = FormatSettings.Width
            Dim Reports As New List(Of String)
            Reports.Add("├Y" & Width.ToString & "┤" & RtzFontx(EnumSettingsFonts.Printed, 8, 0, 0, 0))
            Reports.Add(RtzJustify(e.Graphics, HorizontalAlignment.Center, "Materials provided by Sample Author, Phone: 555-555-0100, Email: ├\ul1┤info@materials.example├\ul0┤, Website: ├\ul1┤http://www.materials.example├\ul0┤", X, WidthX, ""))
            Reports.Add(QuesCopyrightNotice(e.Graphics, X, WidthX))
            PrintLines(e.Graphics, Reports.ToArray, 0)
        End Select
    End Select

    IStart = NextIStart
    ' HasMorePages is decided only by whether questions remain. It replaces any value set inside
    ' the loop.
    e.HasMorePages = (IStart <= IMax)

  End Sub

  ''' <summary>
  ''' Draws one toss-up, bonus or extras page for a Jeopardy set. BonusCount is the set's bonus
  ''' total and decides whether the bonus-break instructions are printed. The page ends at a
  ''' page-full, a set change, or the first non-toss-up on a toss-up page.
  ''' </summary>
  Private Sub PrintPageDraw_Jeopardy(e As System.Drawing.Printing.PrintPageEventArgs, BonusCount As Integer)

    'Initialize

    FormatSettings.Width = e.MarginBounds.Width
    FormatSettings.Tabs = QuesFormatTabs(e.Graphics, New Font(SettingsFonts(0, FormatSettings.Fontx).Font.Name, FormatSettings.FontSize), 0, FormatSettings.Width)

    ' The space kept free at the bottom equals the top margin, in addition to the footer height.
    Dim FooterTextHeight As Single = PrintMarginTop

    PrintY = TopOfPageY

    Dim PageProof As Boolean
    PageProof = PrintQi.SetInfos(PrintQds(IStart).Setx).ErrorLevel <= 1 And
    PrintQi.SetInfos(PrintQds(IStart).Setx).ErrorLevelDistribution <= 1

    Dim LineHeight As Integer = PrintFont.GetHeight(e.Graphics)

    PageCount += 1
    PageDisplayCount += 1
    PrintPageDrawHeading(e, PageDisplayCount, SetFlag, PrintQds(IStart).Setx, FormatSettings, PageProof)

    Dim Setx As Integer = PrintQds(IStart).Setx
    ' Local copies of the bonus counters. They are written back only after a bonus has been
    ' printed, so a bonus pushed to the next page is not counted twice.
    Dim BonusMax As Integer = JeopardyBonusCount
    Dim BonusCount2 As Integer = JeopardyBonusBreakCount
    Dim nlinesheader As Integer
    Dim PromptBonusCount As Integer = -1
    Dim hx As Integer
    For hx = IStart To IMax     'Qd loop
      If SetFlag Then
        If hx <> IStart Then
          ' On a toss-up page the first non-toss-up ends the page, so bonuses and extras start on
          ' their own page.
          If PrintQds(hx).Setx <> Setx Or
              (JeopardyElements(JeopardyElementCount) = EnumQuesPrintJeopardyElement.Questions And PrintQds(hx).Kind <> EnumQuesKind.Tossup) Then
            PointsLast = -1
            e.HasMorePages = True
            Exit For
          Else
            ' Questions with a header get 7 extra units of space above them, except the first
            ' question on a page.
            If PrintQds(hx).Header <> "" Then
              PrintY += 7
            End If
          End If
        End If
      End If

      'Print the header
      Dim HeaderText As String = String.Empty
      ' Toss-ups and extras with a header get a boxed bold header, with the author after it when
      ' ShowAuthor is on.
      If PrintQds(hx).Header <> "" And (PrintQds(hx).Kind = EnumQuesKind.Tossup Or PrintQds(hx).Extra) Then
        Dim TextAuthor As String = String.Empty
        If FormatSettings.ShowAuthor Then TextAuthor = " " & PrintQds(hx).Author
        HeaderText = RtzBoxONx(EnumBoxStyle.Square, -1, EnumSettingsColors.Black, EnumSettingsColors.White, False) &
                      RtzFontx(FormatSettings.Fontx, FormatSettings.FontSize, -1, 0, 0) &
                      PrintQds(hx).Header & "├BoxOFF┤├\b0┤" & TextAuthor & vbCrLf
      End If
      With FormatSettings
        .ColorFlag = False
        .DividerBetweenQues = True
      End With

      Dim Reports As New List(Of String)
      If PrintQds(hx).Kind = EnumQuesKind.Tossup Then
        If hx = IStart Then
          'Do nothing
        Else
          'Cutting line
          Reports.Add(RtzDivider("├ZDividerThick~", EnumSettingsColors.Black, 0, e.MarginBounds.Width))
        End If
        If HeaderText <> "" Then
          Reports.Add(HeaderText & "├RtzYOffset" & 5.ToString & "┤")
        End If
        ' A toss-up holds one clue per "▓"-separated segment. Each segment's index picks its
        ' points value from QuesJeopardyPoints, and segments after the first get a light dotted
        ' divider.
        Dim texty() As String = PrintQds(hx).Question.Split("▓"c)
        For indx As Integer = 0 To texty.Length - 1
          If texty(indx) <> "" Then
            If indx > 0 Then
              Reports.Add(RtzDivider("├ZDividerDot~", EnumSettingsColors.LightGray, 0, e.MarginBounds.Width))
            End If
            Dim Extra As String = String.Empty
            ' Truncate splits the segment at "--". The part returned in Extra is treated as the
            ' answer lines.
            Dim Line2 As String = Truncate(texty(indx), "--", Extra)
            Line2 = Line2.Replace(vbLf, "")
            Line2 = RtzFontx(FormatSettings.Fontx, FormatSettings.FontSize, 0, 0, 0) & Line2
            Dim Extra2 As String = String.Empty
            ' Each answer line loses its leading dashes and is split at the first "[". For
            ' example, "--moses [Ex 3:4]" becomes a bold "--MOSES " and a one-point-smaller "[Ex
            ' 3:4]" with non-breaking spaces, so the reference never wraps.
            For Each Line3 In Extra.Split(vbLf)
              StringAddDelim(Extra2, vbLf)
              Dim Line4 As String = Line3.TrimStart("-")
              Dim Line4a As String = Line4
              Dim Line4b As String = String.Empty
              Dim indx4 As Integer = Line4.IndexOf("[")
              If indx4 >= 0 Then
                Line4a = Line4.Substring(0, indx4)
                Line4b = Line4.Substring(indx4)
              End If
              Extra2 &= RtzFontx(FormatSettings.Fontx, FormatSettings.FontSize, 0, 0, 0) & "--" & "├\b1┤" & Line4a.ToUpper &
                        RtzFontx(FormatSettings.Fontx, FormatSettings.FontSize - 1, 0, 0, 0) & Line4b.Replace(" ", ChrW(160))
            Next
            Dim JeopardyPoints As String = String.Empty
            If Not PrintQds(hx).Extra Then
              JeopardyPoints = QuesJeopardyPoints(indx).ToString
            End If
            ' Column layout: a points box left of x 30, the clue at x 60 and 450 wide, answers at
            ' x 540 and 225 wide. The clue number is the question's Nbr.
            Dim Columns As List(Of String) = QuesPrintColumns(e.Graphics, PrintQds(hx), 30, 60, 540, 450, 225, PrintQds(hx).Nbr, JeopardyPoints, Line2, Extra2)
            Reports.AddRange(Columns)
            ' Holds the line count of the last clue built on this page; one line triggers a
            ' half-line before the bonus-break divider.
            nlinesheader = Columns.Count
          End If
        Next
      Else
        If PrintQds(hx).Extra Then
          If hx = IStart Then
            'Do nothing
          Else
            'Cutting line
            Reports.Add(RtzDivider("├ZDividerThick~", EnumSettingsColors.Black, 0, e.MarginBounds.Width))
          End If
        Else
          ' Each bonus gets a dashed frame around its bold header and is counted in BonusMax.
          BonusMax += 1
          'Cutting line
          Reports.Add(RtzDivider("├ZDividerDash~", EnumSettingsColors.Black, 0, e.MarginBounds.Width))
          Reports.Add("├\b1┤" & PrintQds(hx).Header & "├\b0┤")
          Reports.Add(RtzDivider("├ZDividerDash~", EnumSettingsColors.Black, 0, e.MarginBounds.Width))
        End If
        If HeaderText <> "" Then
          Reports.Add(HeaderText)
        End If
        Dim Text0 = RtzFontx(FormatSettings.Fontx, FormatSettings.FontSize, 0, 0, 0)
        Dim Map As StructQuesMap = QuesMap(PrintQds(hx))
        Dim flagteambonus As Boolean = False
        ' QuesMap splits the question into its sentences and answers. Each sentence goes out with
        ' its answers beside it in columns, or below it for TeamBonusB.
        For y As Integer = 0 To Map.Questions.Length - 1
          Dim Sentence As String = Map.Pars(Map.Questions(y).ParX).Text
          Sentence = Sentence.Replace(vbLf, "")

          ' Sentences numbered 2 or higher, or containing "₿", get a light dotted divider above
          ' them.
          If Val(Sentence) > 1 Or Sentence.Contains("₿") Then Reports.Add(RtzDivider("├ZDividerDot~", EnumSettingsColors.LightGray, 0, e.MarginBounds.Width))

          ' A "TEAM BONUS" sentence becomes a boxed bold label ending in a colon. The next
          ' sentence is also printed as a full-width paragraph before the flag is cleared.
          If Sentence.Contains("TEAM BONUS") Then
            Sentence = Sentence.Replace("₿", "")
            Dim SentenceX As String = RtzBoxONx(EnumBoxStyle.Square, -1, EnumSettingsColors.Black, EnumSettingsColors.White, False) & RtzFontx(FormatSettings.Fontx, FormatSettings.FontSize, -1, 0, 0) &
                                       Sentence & ":├BoxOFF┤├\b0┤ "
            Reports.Add(SentenceX)
            flagteambonus = True
          Else
            If flagteambonus Then
              Dim Lines0() As String = RtzParse(e.Graphics, False, Sentence, e.MarginBounds.Width, 0, 0, False, False)
              Reports.AddRange(Lines0)
              flagteambonus = False
            End If
          End If
          If Map.Questions(y).Nans > 0 Then
            Dim Text As String = String.Empty
            For z As Integer = 0 To Map.Questions(y).Nans - 1
              StringAddDelim(Text, vbLf)
              Dim x As Integer = Map.Questions(y).AnswerX + z
              Dim Edit As String = Map.Answers(x).Edit
              Dim EditRef As String = Map.Answers(x).Location.Ref
              ' Answer lines read "--" followed by the bold edited answer, then its reference with
              ' non-breaking spaces.
              Text &= "├\b1┤" & "--" & Edit & "├\b0┤" & " " & EditRef.Replace(" ", ChrW(160))
            Next
            Dim Columns As New List(Of String)
            If PrintQds(hx).Kind = EnumQuesKind.TeamBonusB Then
              Columns.AddRange(RtzParse(e.Graphics, False, Text, e.MarginBounds.Width, 0, 0, False, False))
            Else
              ' Sentence and answers share one row layout: the sentence from x 0, 510 wide, and
              ' the answers at x 540, 225 wide.
              Columns = QuesPrintColumns(e.Graphics, PrintQds(hx), 30, 0, 540, 510, 225, 0, "", Sentence, Text)
            End If
            Reports.AddRange(Columns)
          End If
        Next
      End If

      '=================================
      'Now print the question
      Dim lineheighttotal As Integer = Reports.Count * PrintVertGap * LineHeight
      ' The same rule as PrintPageDraw: a question that would reach the reserved bottom space
      ' moves to the next page, unless it is the first on the page.
      If hx > IStart AndAlso lineheighttotal + PrintY > e.MarginBounds.Height - PrintFooterHeight - FooterTextHeight Then
        e.HasMorePages = True
        Exit For
      End If
      PrintLines(e.Graphics, Reports.ToArray, 0)

      ' Bonus counters are committed only for questions actually printed.
      If PrintQds(hx).Kind <> EnumQuesKind.Tossup Then
        JeopardyBonusPrintedCount += 1
        JeopardyBonusCount = BonusMax
        JeopardyBonusBreakCount = BonusCount2
      End If

      '===========================================================
      'Get ready for next iteration
      PromptBonusCount = hx + 1
    Next

    IStart = PromptBonusCount

    'Bonus break instructions
    If BonusCount > 0 And JeopardyElements(JeopardyElementCount) = EnumQuesPrintJeopardyElement.Questions Then
      If nlinesheader = 1 Then
        PrintLines(e.Graphics, {"├Halfline┤"}, 0)
      End If
      PrintLines(e.Graphics, {RtzDivider("├ZDividerThick~", EnumSettingsColors.Black, 0, e.MarginBounds.Width)}, 0)
      PrintLines(e.Graphics, {RtzFontx(EnumSettingsFonts.Printed, FormatSettings.FontSize, 0, -1, 0) & RtzJustify(e.Graphics, HorizontalAlignment.Center, "After every fourth toss-up, read the next bonus from the following pages for both teams", 0, e.MarginBounds.Width, "")}, 0)
    End If

    ' IStart above 0 is required here, so a -1 left by an empty loop ends the job.
    e.HasMorePages = (IStart > 0 And IStart <= IMax)

  End Sub

  ''' <summary>
  ''' UPCI sets use the alternate heading only in QuestionWriter and Pririlor.
  ''' </summary>
  Private Sub PrintPageDrawHeading(e As System.Drawing.Printing.PrintPageEventArgs, PageCount As Integer, SetFlag As Boolean, Setx As Integer, FormatSettings As StructQuesFormatSettings, Proofed As Boolean)
    ' Without a matching program and organisation, AlternateHeading stays False and the normal
    ' heading is used.
    Dim AlternateHeading As Boolean
    Select Case ProgInfo.Id
      Case EnumProgId.QuestionWriter, EnumProgId.Pririlor
        Select Case ModInfo.Orgcodex
          Case EnumOrgcodex.UPCJR, EnumOrgcodex.UPCSR
            AlternateHeading = SetFlag
        End Select
    End Select
    If AlternateHeading Then
      PrintPageDrawHeading_UpciAlternate(e, PageCount, SetFlag, Setx, FormatSettings, Proofed)
    Else
      PrintPageDrawHeading_Normal(e, PageCount, SetFlag, Setx, FormatSettings, Proofed)
    End If
  End Sub

  ''' <summary>
  ''' Draws the standard page heading: logo and name box at the left, heading and author or
  ''' parameter lines, round/set and page labels at the right, then a thick rule. It sets PrintY
  ''' below the rule.
  ''' </summary>
  Private Sub PrintPageDrawHeading_Normal(e As System.Drawing.Printing.PrintPageEventArgs, PageCount As Integer, SetFlag As Boolean, Setx As Integer, ByVal FormatSettings As StructQuesFormatSettings, Proofed As Boolean)

    'Draw the header
    Select Case ProgInfo.Id
      Case EnumProgId.QuestionPro
        Select Case ModInfo.Orgcodex
          Case EnumOrgcodex.BQF, EnumOrgcodex.JBQ
            ' FormatSettings is passed ByVal, and VB passes structures by value. This suffix
            ' changes only this call's copy, so it is not added again on each page.
            FormatSettings.Parameters &= " — NOT FOR USE IN COMPETITION"
        End Select
    End Select
    ' PosY1 is the height of a 15-point Standard font line. The rule sits two such lines below the
    ' top margin, and the body starts half a line below it (2.5 lines).
    Dim PosY1 As Integer = New Font(SettingsFonts(0, EnumSettingsFonts.Standard).Font.Name, 15).GetHeight(e.Graphics)
    Dim PosY2 As Integer = PosY1 * 2
    Dim Pen As Pen = New Pen(Color.Black, 0.5)
    Dim Right As Single
    ' The round/set and page labels start 150 from the right edge for BQF and JBQ, and 75 for
    ' other organisations.
    Select Case ModInfo.Orgcodex
      Case EnumOrgcodex.BQF, EnumOrgcodex.JBQ
        Right = e.MarginBounds.Left + e.MarginBounds.Width - 150
      Case Else
        Right = e.MarginBounds.Left + e.MarginBounds.Width - 75
    End Select
    Dim RightX1 As Single = Right + 100
    Dim RightY1 As Single = e.MarginBounds.Top + 2
    Dim RightY2 As Single = RightY1 + PosY1
    Dim LeftX1 As Single = e.MarginBounds.Left
    Dim LeftY1 As Single = e.MarginBounds.Top + 2
    Dim LeftY2 As Single = LeftY1 + 18
    Dim LeftY4 As Single = LeftY2 + 12

    'MAPLogo
    Select Case ModInfo.Orgcodex
      Case EnumOrgcodex.BBT, EnumOrgcodex.BBB, EnumOrgcodex.AG, EnumOrgcodex.AACS, EnumOrgcodex.BQF, EnumOrgcodex.CMA
        Dim Division As EnumDivision = EnumDivision.None
        Select Case ModInfo.Orgcodex
          Case EnumOrgcodex.AG
            If FormatSettings.Parameters <> "" AndAlso FormatSettings.Parameters.Contains("XP5") Then
              Division = EnumDivision.AG_XP5
            Else
              Division = EnumDivision.AG_TBQ
            End If
        End Select
        ' The resource image is cloned, drawn in the heading grey and disposed. The heading text
        ' then starts 10 past its drawn width.
        Dim Image1 As Bitmap = My.Resources.ResourceManager.GetObject(LogoGetFile("", ModInfo.Orgcodex, Division, True, True, "Questions", False)).Clone
        Dim rec As New Rectangle(e.MarginBounds.Left, e.MarginBounds.Top, 0, 0)
        Dim recsize As Size = ImageDraw(e.Graphics, Image1, EnumAlign.Left, 1, 35, 0, True, SettingsColors(0, EnumSettingsColors.GrayQuestionsHeading).Color, rec)
        Image1.Dispose()
        LeftX1 += recsize.Width + 10
        Select Case ModInfo.Orgcodex
          Case EnumOrgcodex.BQF, EnumOrgcodex.CMA
            Dim FSize As Single = 8.5
            Dim FontBox As Font = New Font(SettingsFonts(0, EnumSettingsFonts.Printed).Font.Name, FSize, FontStyle.Bold)
            Dim Text1 As String = ModInfo.Orgcodex.ToString & " " & ProgTitle()
            Dim Text2 As String = "materials.example"
            Dim Wid1 As Single = MeasureTextWidth(e.Graphics, Text1, FontBox)
            Dim Wid2 As Single = MeasureTextWidth(e.Graphics, Text2, FontBox)
            ' The name box is 6% wider than the longer of its two lines and 2.1 font heights tall.
            ' Widths of 80 and 100 give a box 106 wide.
            Dim Wid3 As Single = Wid1
            If Wid2 > Wid1 Then Wid3 = Wid2
            Wid3 *= 1.06
            Dim Rec2 As New Rectangle(LeftX1, LeftY1, Wid3, FontBox.Height * 2.1)
            Dim Rec3 As New Rectangle(LeftX1, LeftY1, Wid3, FontBox.Height)
            Dim Rec4 As New Rectangle(LeftX1, LeftY1 + FontBox.Height, Wid3, FontBox.Height)
            e.Graphics.DrawString(Text1, FontBox, Brushes.Black, LeftX1, LeftY1, New StringFormat())
            e.Graphics.DrawString(Text2, New Font(SettingsFonts(0, EnumSettingsFonts.Printed).Font.Name, FSize, FontStyle.Bold), Brushes.Black, LeftX1, LeftY1 + FontBox.Height, New StringFormat())
            e.Graphics.DrawRectangle(Pens.Black, Rec2)
            LeftX1 += Rec2.Width + 5
        End Select
    End Select

    'Heading
    Dim Heading As String = FormatSettings.Heading
    ' Except for BQF and JBQ, set pages add the set's own heading after a colon.
    Select Case ModInfo.Orgcodex
      Case EnumOrgcodex.BQF, EnumOrgcodex.JBQ
      Case Else
        If SetFlag Then
          If PrintQi.SetInfos(Setx).Heading <> "" Then
            Heading &= ": " & PrintQi.SetInfos(Setx).Heading
          End If
        End If
    End Select
    e.Graphics.DrawString(Heading, New Font(SettingsFonts(0, EnumSettingsFonts.Printed).Font.Name, 12, FontStyle.Bold), Brushes.Black, LeftX1, LeftY1, New StringFormat())

    'Copyright author set
    Select Case True
      Case AdminMode And ProgInfo.Id = EnumProgId.QuestionPro And ModInfo.Orgcodex = EnumOrgcodex.PH
        'Do nothing
      Case AdminMode And ProgInfo.Id = EnumProgId.QuestionWriter And FormatSettings.Copyright <> ""
        e.Graphics.DrawString(FormatSettings.Copyright.Trim, New Font(SettingsFonts(0, EnumSettingsFonts.Printed).Font.Name, 7, FontStyle.Regular), Brushes.Black, LeftX1, LeftY2, New StringFormat())
      Case Setx > 0 And FormatSettings.SetInfo IsNot Nothing AndAlso FormatSettings.SetInfo(Setx).Author <> ""
        Dim Text6 As String = String.Empty
        If Not FormatSettings.SetInfo(Setx).Author.Contains("©") Then Text6 = "by "
        Text6 &= FormatSettings.SetInfo(Setx).Author
        e.Graphics.DrawString(Text6, New Font(SettingsFonts(0, EnumSettingsFonts.Printed).Font.Name, 7, FontStyle.Regular), Brushes.Black, LeftX1, LeftY2, New StringFormat())
      Case Setx > 0 And FormatSettings.Copyright <> ""
        e.Graphics.DrawString("by " & FormatSettings.Copyright, New Font(SettingsFonts(0, EnumSettingsFonts.Printed).Font.Name, 7, FontStyle.Regular), Brushes.Black, LeftX1, LeftY2, New StringFormat())
      Case Else
        Dim Text0(1) As String
        ' The RTZ Y and X positions are relative to the print margins, so the margin offsets are
        ' subtracted from the page positions.
        Text0(0) = "├Y" & (LeftY2 - PrintMarginTop) & "┤" &
                 "├X" & (LeftX1 - PrintMarginLeft).ToString & "┤" & RtzFontx(EnumSettingsFonts.Printed, 8, 0, 0, 0) & QuesHeadingParameters(FormatSettings, PrintQds, Setx, SetFlag)
        Text0(1) = "├Y" & (LeftY4 - PrintMarginTop) & "┤" &
                 "├X" & (LeftX1 - PrintMarginLeft).ToString & "┤" & RtzFontx(EnumSettingsFonts.Printed, 8, 0, 0, 0) & PrintQi.SetInfos(Setx).Subheading
        For i As Integer = 0 To 1
          Dim Lines0() As String = RtzParse(e.Graphics, False, Text0(i), e.MarginBounds.Width, 0, 0, False, False)
          PrintLines(e.Graphics, Lines0, 0)
        Next
    End Select

    'Round/set
    If SetFlag And Setx > 0 Then
      Dim Text5 As String = OrgcodexVerbiage(EnumVerbiage.RoundSetQuiz) & " " & Setx.ToString
      e.Graphics.DrawString(Text5, New Font(SettingsFonts(0, EnumSettingsFonts.Printed).Font.Name, 13, FontStyle.Bold), Brushes.Black, Right, RightY1, New StringFormat())
    End If

    ' Individual games show no page number. Other layouts show it unless they are one-page set
    ' pages outside Jeopardy segments.
    If JeopardyIndi Then
      'Skip page number
    Else
      If FormatSettings.OnePage = False Or SetFlag = False Or FormatSettings.Qi.Segs = EnumQuesSegs.Jeopardy Then
        'Page count
        e.Graphics.DrawString("Page " & PageCount.ToString, New Font(SettingsFonts(0, EnumSettingsFonts.Printed).Font.Name, 13, FontStyle.Bold), Brushes.Black, Right, RightY2, New StringFormat())
      End If
    End If

    'Underline
    Pen = New System.Drawing.Pen(Color.Black, 3)
    e.Graphics.DrawLine(Pen, e.MarginBounds.Left, e.MarginBounds.Top + PosY2, e.MarginBounds.Left + e.MarginBounds.Width, e.MarginBounds.Top + PosY2)
    ' PrintY is relative to the top margin, so this places the first question half a line below
    ' the rule.
    PrintY = PosY1 * 2.5

  End Sub

  Private Sub PrintPageDrawHeading_UpciAlternate(e As System.Drawing.Printing.PrintPageEventArgs, PageCount As Integer, SetFlag As Boolean, Setx As Integer, ByVal FormatSettings As StructQuesFormatSettings, Proofed As Boolean)

    'Available fonts
    '========================
    'Coverage (total)
    Dim FontCoverage1 As New Font(SettingsFonts(0, EnumSettingsFonts.Printed).Font.Name, 12, FontStyle.Bold)
    Dim HeightCoverage1 As Single = FontCoverage1.GetHeight(e.Graphics)
    'Coverage (details by teamset)
    Dim FontCoverageX As New Font(SettingsFonts(0, EnumSettingsFonts.Printed).Font.Name, 10, FontStyle.Bold)
    Dim HeightCoverageX As Single = FontCoverageX.GetHeight(e.Graphics)
    'Page number
    Dim FontPage As New Font(SettingsFonts(0, EnumSettingsFonts.Printed).Font.Name, 10, FontStyle.Bold)
    Dim HeightPage As Single = FontPage.GetHeight(e.Graphics)
    '========================
    Dim X As Integer = PrintMarginLeft
    Dim Y As Integer = PrintMarginTop
    Dim WidthX As Integer = e.MarginBounds.Width - X
    ' NoWrap with centre alignment on both axes keeps each heading line on one row, centred in its
    ' rectangle.
    Dim format As New StringFormat(StringFormatFlags.NoWrap)
    format.LineAlignment = StringAlignment.Center
    format.Alignment = StringAlignment.Center

    'Print first heading line COVERAGE TOTAL
    e.Graphics.DrawString(ModInfo.Season.ToString & " " & DivisionDescrip(OrgcodexDefaultDivision(), False, True).ToUpper & " BIBLE QUIZZING — " & FormatSettings.Qi.Theme,
                          FontCoverage1, New SolidBrush(Color.Black), New Rectangle(X, Y, WidthX, HeightCoverage1), format)
    Y += HeightCoverage1

    'Print second heading line COVERAGE (details by quizset)
    e.Graphics.DrawString(FormatSettings.CoverageHeadingTotal, FontCoverageX, New SolidBrush(Color.Black), New Rectangle(X, Y, WidthX, HeightCoverageX), format)
    Y += HeightCoverageX

    ' The per-set coverage line is printed only when that array exists. Y still advances by its
    ' height, so the layout below does not move.
    If FormatSettings.CoverageHeadingByQuiz IsNot Nothing Then
      'Print next heading line (if available)
      e.Graphics.DrawString(FormatSettings.CoverageHeadingByQuiz(Setx), FontPage, New SolidBrush(Color.Black), New Rectangle(X, Y, WidthX, HeightPage), format)
    End If
    Y += HeightPage

    'Copyright notice
    Dim FontCopyright As Font = New Font(SettingsFonts(0, EnumSettingsFonts.Printed).Font.Name, 8, FontStyle.Bold)
    Dim H2 As Single = FontPage.GetHeight(e.Graphics)
    Dim Text0 As String = "├Y" & (Y - PrintMarginTop).ToString & "┤" & ModRtz.RtzFontx(EnumSettingsFonts.Printed, 8, 0, 0, 0) & QuesCopyrightNotice(e.Graphics, 0, WidthX)
    Dim Lines0() As String = RtzParse(e.Graphics, False, Text0, e.MarginBounds.Width, 0, 0, False, False)
    ModRtz.PrintLines(e.Graphics, Lines0, 0)
    Y += H2

    Dim LeftY As Integer = Y
    Dim PosY1 As Integer = New Font(SettingsFonts(0, EnumSettingsFonts.Printed).Font.Name, 15).GetHeight(e.Graphics)
    Dim Right As Single = e.MarginBounds.Left + e.MarginBounds.Width - 90
    Dim RightY1 As Single = e.MarginBounds.Top + 2
    Dim RightY2 As Single = RightY1 + PosY1
    Dim LeftX1 As Single = e.MarginBounds.Left
    Dim LeftY1 As Single = e.MarginBounds.Top + 2
    Dim LeftY2 As Single = LeftY1 + PosY1

    'Round/set
    Dim Text5 As String = OrgcodexVerbiage(EnumVerbiage.RoundSetQuiz) & " " & Setx.ToString
    e.Graphics.DrawString(Text5, New Font(SettingsFonts(0, EnumSettingsFonts.Printed).Font.Name, 13, FontStyle.Bold), Brushes.Black, Right, RightY1, New StringFormat())
    'Page count
    e.Graphics.DrawString("Page " & PageCount.ToString, New Font(SettingsFonts(0, EnumSettingsFonts.Printed).Font.Name, 13, FontStyle.Bold), Brushes.Black, Right, RightY2, New StringFormat())
    Dim Pen As Pen = New Pen(Color.Black, 0.5)
    Pen = New System.Drawing.Pen(Color.Black, 3)
    e.Graphics.DrawLine(Pen, e.MarginBounds.Left, LeftY, e.MarginBounds.Left + e.MarginBounds.Width, LeftY)
    ' The rule's page Y is turned back into a margin-relative PrintY, 15 lower.
    PrintY = LeftY - PrintMarginTop + 15

  End Sub


  '+---------------------------------------------------------------------------
  '¦QuesPrintColumns
  '¦----------------
  '¦Format columns for print component
  '+---------------------------------------------------------------------------
  Private Function QuesPrintColumns(
                   g As Graphics,
                   Qd As StructQuesQd,
                   Xpoints As Integer,
                   Xques As Integer,
                   Xansw As Integer,
                   QuesWidth As Integer,
                   AnswWidth As Integer,
                   QuesNbr As Integer,
                   Points As String,
                   Ques As String,
                   Answ As String) As List(Of String)
    ' Builds RTZ lines that put a question column and an answer column side by side. Row count is
    ' the larger of the two line counts. Only the first row gets the points box and value, and
    ' only when Points is non-empty.
    Dim Reports As New List(Of String)
    ' Extras have no points column, so the question column starts at 0 and gains that width. For
    ' example, x 60 and 450 wide become x 0 and 510 wide.
    If Qd.Extra Then
      QuesWidth += Xques
      Xques = 0
    End If
    Dim Lines1() As String = RtzParse(g, True, Ques, QuesWidth, 0, 0, False, False)
    Dim Lines2() As String = RtzParse(g, True, Answ, AnswWidth, 0, 0, False, False)
    ' The question lines are moved to Xques; the answer lines are placed per row through X
    ' position tokens below.
    RtzLinesX(Lines1, Xques)
    Dim nlines As Integer = Lines1.Length
    If Lines2.Length > nlines Then nlines = Lines2.Length
    For y As Integer = 0 To nlines - 1
      Dim Text0 As String = String.Empty
      If y = 0 And Points <> "" Then
        Dim BoxWidth As Integer = 25
        Dim BoxHeight As Integer = 20
        ' The box sits 5 left of Xpoints and is 25 wide. With Xpoints 30 it starts at x 0, and the
        ' bold points value is written at x 30.
        Dim TextPosX As Integer = Xpoints - BoxWidth - 5
        Dim TestBox As String = String.Empty
        If 1 = QuesNbr And Val(Points = 10) Then TestBox = "~1"
        Text0 = "├X" & TextPosX.ToString & "┤"
        Text0 &= RtzFontx(FormatSettings.Fontx, FormatSettings.FontSize, 0, 0, 0)

        Text0 &= "├ZDrawRectangle§" & BoxWidth.ToString & "~" & BoxHeight.ToString & "~" & 12 & "~" & 13 & "~0~2~0" & TestBox & "┤"

        Text0 &= "├X" & Xpoints.ToString & "┤"
        Text0 &= "├\b1┤" & Points & "├\b0┤"
      Else
        Text0 &= RtzFontx(FormatSettings.Fontx, FormatSettings.FontSize, 0, 0, 0)
      End If
      If y <= Lines1.GetUpperBound(0) Then
        Text0 &= "├\b0┤" & Lines1(y)
      End If
      If y <= Lines2.GetUpperBound(0) Then
        Dim Xinc As Integer = 12
        ' When an answer line holds "--", the dash is placed 12 left of Xansw (528 for 540), so
        ' the answer text lines up at Xansw. All "--" in the line are removed.
        If Lines2(y).Contains("--") Then
          Text0 &= "├X" & (Xansw - Xinc).ToString & "┤--" & "├X" & Xansw.ToString & "┤" & Lines2(y).Replace("--", "")
        Else
          Text0 &= "├X" & Xansw.ToString & "┤" & Lines2(y)
        End If
      End If
      Reports.Add(Text0)
    Next
    Return Reports
  End Function

End Module
