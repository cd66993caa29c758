Imports System.Drawing.Printing
Module ModTestPrint
    Private Const FontsizeQuestion = 10
    Private Const FontsizeAnswer = 8
    Private Const BubblesColMax = 4
    Private Const ElementMax = 3

    Private Const HeaderHeight = 55

    Private TestPrintTi As StructTestTi
    Private TestPrintSections() As Integer
    Private TestPrintFlags() As EnumTestElement
    Private PrintSectionsx, PrintSectionQuesx As Integer
    Private PrintQuesCount As Integer
    Private PrintPageCount As Integer
    Private PrintContinued As Boolean
    Private PrintCountResetForAnswerKey, PrintCountResetForAnswerSheet As Boolean
    ''' <summary>
    ''' Must be filled before a ClassmarkerKey element prints. Its entries are read in order as the
    ''' key answers.
    ''' </summary>
    Public PrintTestAnswers As List(Of String)

    'Global printing variables
    Private PdocLocal As PrintDocument

    ''' <summary>
    ''' Stores the test and section choices, then sets up a fresh PrintDocument so each call gets
    ''' its own handlers.
    ''' </summary>
    Public Sub TestPrint(ByRef PdocSave As PrintDocument, ByVal PrintAction As PrintAction, ByVal InTi As StructTestTi, ByVal InSections() As Integer, ByVal InFlags() As Integer)
        'Local routine
        TestPrintTi = InTi
        TestPrintSections = InSections
        TestPrintFlags = InFlags

        PrintStart(True, EnumPaperSize.Letter, New Font(SettingsFonts(0, EnumSettingsFonts.Standard).Font.Name, SettingsFonts(0, EnumSettingsFonts.Standard).Font.Size), 1, 0, 0, False)

        PdocLocal = New PrintDocument
        AddHandler PdocLocal.BeginPrint, AddressOf BeginPrint
        AddHandler PdocLocal.PrintPage, AddressOf PrintPage
        PdocStart(PdocSave, PdocLocal, EnumPaperSize.Letter, PrintAction, True)
    End Sub

    ''' <summary>
    ''' BeginPrint runs at the start of every print job. Resetting here makes a print after a
    ''' preview start again from the first element.
    ''' </summary>
    Private Sub BeginPrint(ByVal sender As Object, ByVal e As PrintEventArgs)
        PrintContinued = False
        PrintSectionsx = 0
        PrintSectionQuesx = 0
        PrintQuesCount = 0
        PrintPageCount = 0
        PrintCountResetForAnswerKey = True
        PrintCountResetForAnswerSheet = True
        PdocBeginPrint(sender, e.PrintAction, EnumPaperSize.Letter, False, 0, 0, PrintMarginLeft, PrintMarginTop, PrintPdf)
    End Sub

    Private Sub PrintPage(ByVal sender As Object, ByVal e As PrintPageEventArgs)
        ' Pages before the chosen FromPage are drawn and then wiped by the Clear above, so
        ' numbering and section state advance just as in a full run. PrintPageCount is advanced
        ' only by section headings and answer pages, never by the cover, so the range compares
        ' against that count.
        Do
            'Clear screen
            e.Graphics.Clear(Color.White)

            'Draw page
            PrintPageDraw(e)

            'Determine if to continue
            If PdocLocal.PrinterSettings.FromPage = 0 Or PrintPageCount + 1 >= PdocLocal.PrinterSettings.FromPage Then Exit Do
            ' Running out of content before reaching FromPage cancels the job instead of emitting
            ' an unwanted page.
            If Not e.HasMorePages Then
                e.Cancel = True
                Exit Do
            End If
        Loop

        ' Stops once the page just drawn reaches ToPage. Zero means no upper limit.
        If PdocLocal.PrinterSettings.ToPage > 0 And PrintPageCount + 1 >= PdocLocal.PrinterSettings.ToPage Then e.HasMorePages = False
    End Sub

    ''' <summary>
    ''' Draws one page for the element at PrintSectionsx. TestPrintFlags and TestPrintSections are
    ''' both indexed by PrintSectionsx, so they must be the same length.
    ''' </summary>
    Private Sub PrintPageDraw(ByVal e As PrintPageEventArgs)
        'Page variables
        PrintY = TopOfPageY
        PrintContinued = False

        'Print next section
        Select Case TestPrintFlags(PrintSectionsx)
            Case EnumTestElement.Cover
                TestPrintCover(e)
            Case EnumTestElement.Section
                PrintContinued = TestPrintSection(e, False)
            Case EnumTestElement.AnswerKey
                ' The counter is cleared only the first time this element is reached, so a key
                ' spanning several pages keeps numbering on from the previous page.
                If PrintCountResetForAnswerKey Then
                    PrintQuesCount = 0
                    PrintCountResetForAnswerKey = False
                End If
                PrintContinued = TestPrintAnswersheet(e, True)
            Case EnumTestElement.AnswerSheet
                ' Same rule as the answer key: numbering restarts once per answer sheet, not once
                ' per page.
                If PrintCountResetForAnswerSheet Then
                    PrintQuesCount = 0
                    PrintCountResetForAnswerSheet = False
                End If
                PrintContinued = TestPrintAnswersheet(e, False)
            Case EnumTestElement.ClassmarkerKey
                PrintContinued = TestPrintClassmarkerKey(e, False)
        End Select

        'Next page
        If PrintContinued Then
            e.HasMorePages = True
        Else
            ' Per-element counters reset only when an element finishes. A continued element keeps
            ' them for its next page.
            PrintQuesCount = 0
            PrintSectionQuesx = 0
            ' More pages follow only while an element remains after this one.
            If PrintSectionsx < TestPrintSections.GetUpperBound(0) Then
                e.HasMorePages = True
            Else
                e.HasMorePages = False
            End If
            PrintSectionsx += 1
        End If
    End Sub

    Private Sub TestPrintCover(ByVal e As PrintPageEventArgs)
        Dim Output As String

        'Local routine to print the cover
        Output = "├Y" + (PrintMarginTop + 50).ToString + "┤"
        ' The cover starts 50 units below the top margin.
        Output += RtzFontx(EnumSettingsFonts.Standard, 20, -1, 0, 0) + RtzJustify(e.Graphics, HorizontalAlignment.Center, TestPrintTi.CoverTournament.Trim, 0, e.MarginBounds.Width, "") + vbLf + vbLf
        Output += RtzFontx(EnumSettingsFonts.Standard, 25, -1, 0, 0) + RtzJustify(e.Graphics, HorizontalAlignment.Center, TestPrintTi.CoverTitle.Trim, 0, e.MarginBounds.Width, "") + vbLf + vbLf
        Output += RtzFontx(EnumSettingsFonts.Standard, 20, -1, 0, 0) + RtzJustify(e.Graphics, HorizontalAlignment.Center, TestPrintTi.CoverText.Trim, 0, e.MarginBounds.Width, "") + vbLf + vbLf
        If TestPrintTi.CoverAuthor.Trim <> "" Then
            Output += RtzFontx(EnumSettingsFonts.Standard, 12, -1, 0, 0) + RtzJustify(e.Graphics, HorizontalAlignment.Center, "by", 0, e.MarginBounds.Width, "") + vbLf
            Output += RtzFontx(EnumSettingsFonts.Standard, 15, -1, 0, 0) + RtzJustify(e.Graphics, HorizontalAlignment.Center, TestPrintTi.CoverAuthor.Trim, 0, e.MarginBounds.Width, "") + vbLf + vbLf
        End If

        Output += RtzDivider("├ZDividerThin~", EnumSettingsColors.Black, 0, e.MarginBounds.Width)
        Output += RtzFontx(EnumSettingsFonts.Standard, 12, 0, 0, 0)
        For Each x In TestPrintTi.Secs
            ' Score table with one row per section and a blank at x=500 for the score, followed by
            ' a TOTAL row.
            Output += "├X" + 100.ToString + "┤" + x.Title.Trim + "├X" + 500.ToString + "┤________" + vbLf + vbLf
        Next
        Output += "├X" + 100.ToString + "┤TOTAL:├X" + 500.ToString + "┤________" + vbLf + vbLf
        Output += RtzDivider("├ZDividerThin~", EnumSettingsColors.Black, 0, e.MarginBounds.Width)
        Output += "├X" + 100.ToString + "┤Instructions:" + vbLf
        Output += "├X" + 100.ToString + "┤" + TestPrintTi.CoverInstructions.Trim + vbLf + vbLf

        Dim Lines() As String = RtzParse(e.Graphics, True, Output, e.MarginBounds.Width, 0, 0, False, False)
        PrintLines(e.Graphics, Lines, 0)
    End Sub

    Private Function TestPrintAnswersheet(ByVal e As PrintPageEventArgs, ByVal ShowAnswersFlag As Boolean) As Integer
        'Local routine
        Dim Key(400) As String
        Dim QuesCount As Integer
        Dim Output As String
        Dim Lines() As String

        'First, create an answer key array
        For Each x In TestPrintTi.Secs
            ' When ModTest.TestTqs is set, that same array is used for every section instead of
            ' loading each section by key.
            Dim Tqs() As StructTestTq = Nothing
            If ModTest.TestTqs IsNot Nothing Then
                Tqs = ModTest.TestTqs
            Else
                Tqs = TestPopTq(x.Key, True)
            End If

            For Each z In Tqs
                ' Questions with a negative Codex or blank text get no key entry and are not
                ' counted. Key holds 401 entries, and more than that throws an index error.
                If z.Codex >= 0 And z.Text.Trim <> "" Then
                    Key(QuesCount) = TestCodeConvert(z.Codex)
                    QuesCount += 1
                End If
            Next
        Next

        'Output answersheet header
        Output = RtzFontx(EnumSettingsFonts.Standard, 9, 0, 0, 0)
        If ShowAnswersFlag = False Then
            Output += "ANSWER SHEET" + vbLf
            Output += "Name: " + StringCreate("_", 15) + "  Team: " + StringCreate("_", 15) + "  Grade: " + StringCreate("_", 5) + "  Score: " + StringCreate("_", 5)
        Else
            Output += "ANSWER KEY: " + TestPrintTi.CoverTournament.Trim + " " + TestPrintTi.CoverTitle.Trim + vbLf
            Output += "├X150┤"
            If TestPrintTi.CoverText <> "" Then Output += "Text: " + TestPrintTi.CoverText.Trim + "├X400┤"
            If TestPrintTi.CoverAuthor <> "" Then Output += "Author: " + TestPrintTi.CoverAuthor.Trim
        End If
        Output += vbLf
        Output += RtzDivider("├ZDividerThin~", EnumSettingsColors.Black, 0, e.MarginBounds.Width)

        'Create answersheet
        'Bubble cols
        For BubbleColCount As Integer = 1 To BubblesColMax
            'Bubble rows
            For BubbleRowCount As Integer = 1 To 50
                PrintQuesCount += 1
                ' Slots past the last keyed question stay empty but still advance PrintQuesCount,
                ' 200 per page (4 columns of 50).
                If PrintQuesCount <= QuesCount Then
                    Dim KeyBubble As String = String.Empty
                    If ShowAnswersFlag Then KeyBubble = Key(PrintQuesCount - 1)   'Empty if this is an answersheet and not an answerkey
                    Output += "├Y" + 50.ToString + "┤"
                    ' Each bubble tag carries column, row, printed number and key letter. The key
                    ' letter is empty on answer sheets.
                    Output = Output + "├Bub" + BubbleColCount.ToString + "~" + BubbleRowCount.ToString + "~" + TestPrintNumber(TestPrintTi.QuesMax, PrintQuesCount) + "~" + KeyBubble + "┤"
                End If
            Next
        Next

        PrintPageCount += 1

        'Print output
        Lines = RtzParse(e.Graphics, True, Output, e.MarginBounds.Width, 0, 0, False, False)
        PrintLines(e.Graphics, Lines, 0)

        ' More pages follow while the slot count is below QuesMax. With QuesMax 250 the first page
        ' ends at 200 and continues, and the second ends at 400 and stops.
        Return PrintQuesCount < TestPrintTi.QuesMax
    End Function

    ''' <summary>
    ''' Prints as many consecutive sections as fit on this page. Returns True while sections remain,
    ''' so PrintPageDraw asks for another page.
    ''' </summary>
    Private Function TestPrintSection(ByVal e As PrintPageEventArgs, ByVal BubbleTestShowAnswersFlag As Boolean) As Boolean
        'Local routine
        Static OneQuestionFailSectionx As Boolean
        Dim Tq() As StructTestTq = Nothing
        Dim Ta() As StructTestTa = Nothing
        Dim QuestionsFlag As Boolean

        ' OneQuestionFailSectionx is Static, so it survives between pages. It is cleared only when
        ' a section starts at its first question.
        If PrintSectionQuesx = 0 Then OneQuestionFailSectionx = False

        'Do while room on page
        Do
            Tq = Nothing
            Ta = Nothing
            If TestTqs IsNot Nothing Then
                Tq = TestTqs
                Ta = TestTas
            Else
                Tq = TestPopTq(TestPrintTi.Secs(TestPrintSections(PrintSectionsx)).Key, False)
                Ta = TestPopTa(TestPrintTi.Secs(TestPrintSections(PrintSectionsx)).Key, False)
            End If

            ' A section whose questions or answers cannot be loaded is treated as complete, so it
            ' prints only the closing divider.
            If Tq Is Nothing Or Ta Is Nothing Then
                QuestionsFlag = True
            Else
                'Process section by type
                Select Case TestPrintTi.Secs(TestPrintSections(PrintSectionsx)).Type
                    Case EnumTestSecType.Fitb, EnumTestSecType.Matching
                        QuestionsFlag = TestPrintSectionMatching(e, Tq, Ta, OneQuestionFailSectionx, BubbleTestShowAnswersFlag, (If(TestPrintTi.Secs(TestPrintSections(PrintSectionsx)).Type = EnumTestSecType.Fitb, True, False)))
                    Case EnumTestSecType.MultipleChoice
                        QuestionsFlag = TestPrintSectionMultipleChoice(e, Tq, Ta, OneQuestionFailSectionx)
                    Case EnumTestSecType.OneQuestion
                        QuestionsFlag = TestPrintSectionOneQuestion(e, Tq, Ta, OneQuestionFailSectionx)
                End Select
            End If

            If QuestionsFlag Then
                'Section is complete, go to next section
                Dim Lines() = New String() {"├Halfline┤" + RtzDivider("├ZDividerThick~", EnumSettingsColors.Black, 0, e.MarginBounds.Width) + "├Halfline┤"}
                PrintLines(e.Graphics, Lines, 0)
                ' The running total offsets the numbering of the next section on this page and of
                ' every later page.
                PrintQuesCount += PrintSectionQuesx   'Keep track of the total question count
                PrintSectionQuesx = 0
                PrintSectionsx += 1
                If PrintSectionsx < TestPrintSections.Length Then
                    OneQuestionFailSectionx = False
                    'If total questions reached, max, then print on a new page
                    If PrintQuesCount = TestPrintTi.QuesMax Then Exit Do
                    ' Sections flagged Newpage never share a page with the one before them.
                    If TestPrintTi.Secs(TestPrintSections(PrintSectionsx)).Newpage Then Exit Do
                Else
                    'All sections are printed
                    Exit Do
                End If
            Else
                'Question did not fit on page
                OneQuestionFailSectionx = True
                ' The unfinished section resumes on the next page with the "Continued" heading,
                ' because OneQuestionFailSectionx is passed as the Continued flag.
                Exit Do
            End If
        Loop

        Return If(PrintSectionsx < TestPrintSections.Length, True, False)
    End Function

    ''' <summary>
    ''' Heading for a section, or a shorter "Continued" line with no directions when resuming on a
    ''' new page.
    ''' </summary>
    Private Sub TestPrintHeading(ByVal e As PrintPageEventArgs, ByVal Suffix As String, ByVal Continued As Boolean, ByVal BubbleTestShowAnswersFlag As Boolean)
        'Local routine
        Dim HeadlineHeight As Integer
        Dim Output As String = String.Empty
        Dim Lines As String()

        ' A continued heading is 30 units tall and smaller than a full section heading.
        If Continued Then
            Output = RtzFontx(EnumSettingsFonts.Standard, 14, 0, 0, 0)
            Output += "Continued from previous page:"
            HeadlineHeight = 30
        Else
            Output = RtzFontx(EnumSettingsFonts.Standard, 16, -1, 0, 0)
            Output = Output + "SECTION " + (TestPrintSections(PrintSectionsx) + 1).ToString + "—" + TestPrintTi.Secs(TestPrintSections(PrintSectionsx)).Title.Trim
            HeadlineHeight = HeaderHeight
        End If
        Output += RtzFontx(EnumSettingsFonts.Standard, 12, -1, 0, 0)

        'Add page number, don't duplicate at tops of pages when doing continued draws
        If PrintY = TopOfPageY Then
            ' Only the first heading drawn at the top of a page counts a page. Later sections on
            ' the same page start below the top, so no page number is repeated.
            PrintPageCount += 1
            Output = Output + "├X675┤Page " + PrintPageCount.ToString
        End If

        Output += vbLf
        Output = Output + RtzFontx(EnumSettingsFonts.Standard, 8, 0, 0, 0) + "├Halfline┤"
        If Not Continued Then Output += TestPrintTi.Secs(TestPrintSections(PrintSectionsx)).Directions
        Output += "├Halfline┤"

        'Print headline
        Lines = RtzParse(e.Graphics, True, Output, e.MarginBounds.Width, 0, 0, False, False)
        PrintLines(e.Graphics, Lines, 0)
    End Sub

    ''' <summary>
    ''' Builds every remaining question line first, then prints only as many as fit below the
    ''' heading and the answer list.
    ''' </summary>
    Private Function TestPrintSectionMatching(ByVal e As PrintPageEventArgs, ByVal Tq() As StructTestTq, ByVal Ta() As StructTestTa, ByVal Continued As Boolean, ByVal BubbleTestShowAnswersFlag As Boolean, ByVal Fitb As Boolean) As Boolean
        'Answer sheet is special, the answers are printed in groups of three columns

        'Local routine
        Dim AnswerColumnWidth As Integer = e.MarginBounds.Width / 3
        Dim Lines() As String = Nothing
        Dim Lines_Count, Lines_Height As Integer
        Dim Count_ansa, CountRows_real As Integer

        'Prepare answersheet if not a continuation of a previous page
        If Not Continued Then
            Dim OutputAnsa As String
            Dim HeightLine As Integer
            Dim CountCol, CountRows, CountX, CountSavex As Integer

            OutputAnsa = RtzFontx(EnumSettingsFonts.Standard, 8, 0, 0, 0)

            'Set global for answersheet
            HeightLine = PrintFont.GetHeight(e.Graphics)

            'Count total answers
            For Count_a = 0 To Ta.GetUpperBound(0)
                If Ta(Count_a).Text.Trim <> "" Then CountCol += 1
            Next

            'Save for next loop
            Count_ansa = CountCol

            'Print columns 1-3
            Do
                'Save total column count for second loop
                CountRows = Int(CountCol / 3 + 0.9)

                'Print x columns
                For CountCols = 0 To CountRows - 1
                    'Print rows in each column
                    For CountRows_loop = 0 To 2
                        'Calculate row number, then check check to make sure don't print too many lines
                        CountSavex = CountRows_loop * CountRows + CountCols
                        ' CountRows is the ceiling of a third of the answer count, and answers run
                        ' down each column first. With 7 answers CountRows is 3 and the rows read
                        ' 0/3/6, 1/4 and 2/5. Indices past the last answer are skipped here.
                        If CountSavex <= CountCol - 1 Then
                            'Calculate x offset
                            CountX = CountRows_loop * AnswerColumnWidth

                            'Calculate answer code, set positional offset, then print
                            Dim AnswersheetLetter As String
                            AnswersheetLetter = TestCodeConvert(CountSavex)
                            ' Right-aligns the letter so every letter ends 70 units into its
                            ' column, whatever its width.
                            CountX += 70 - MeasureTextWidth(e.Graphics, AnswersheetLetter, PrintFont)
                            ' A "+" in answer text prints as a space.
                            OutputAnsa = OutputAnsa + "├X" + CountX.ToString + "┤" + AnswersheetLetter + ". " + Ta(CountSavex).Text.Replace("+", " ")

                            'Increment done counter
                            CountRows_real += 1
                        End If
                    Next

                    'Carriage return
                    OutputAnsa += vbLf
                Next

                'How many left?
                Count_ansa -= CountRows_real

            Loop Until Count_ansa <= 0

            'Add divider at end
            OutputAnsa += RtzDivider("├ZDividerDot~", EnumSettingsColors.Black, 0, e.MarginBounds.Width)

            'Parse text to array
            Lines = RtzParse(e.Graphics, True, OutputAnsa, e.MarginBounds.Width, 0, 0, False, False)

            'Get size of answer area
            Lines_Height = Lines.Length * HeightLine
        End If

        'Loop variables
        Dim LineAnswersText As Integer   'Width of the question number or bubble
        Dim EnumEnumerable As String()
        Dim EnumCodex As Integer()
        Dim RemaininganswersColumns As Integer
        Dim QuesHvcCols As Integer    'Width of FITB/Matching question block
        Dim PrintQuesCol As Integer   'Column number after which the second column is started (if on)

        'Set font
        PrintFont = New Font(SettingsFonts(0, EnumSettingsFonts.Standard).Font.Name, 10)

        'Calculate column widths for multi-column layout
        If TestTi.Secs(TestPrintSections(PrintSectionsx)).Columns Then
            ' Two-column layout splits the width in half with a 5-unit gap. A single column leaves
            ' the gap at 0.
            QuesHvcCols = e.MarginBounds.Width / 2
            PrintQuesCol = 5
            RemaininganswersColumns = 1
        Else
            QuesHvcCols = e.MarginBounds.Width
        End If

        'Calculate bubble offsets for FITB
        If Fitb Then
            ' FITB reserves the width of the Wingdings 3 bubble glyph. Matching reserves the width
            ' of the widest booklet-prefixed number.
            LineAnswersText = MeasureTextWidth(e.Graphics, "}", New Font("Wingdings 3", 12))
        Else
            LineAnswersText = MeasureTextWidth(e.Graphics, "9-999. ", PrintFont)
        End If

        EnumEnumerable = Nothing
        EnumCodex = Nothing

        'Print questions
        Dim PrintQuesFirst As Integer = PrintSectionQuesx
        Dim PrintQuesc As Integer = PrintQuesFirst
        Do
            'Get only one answer line and also look for orphans
            Dim QuestionLines As String = ""
            Dim ParsedLines() As String

            'FITB has the stems stacked
            If Fitb Then
                Dim PrintQuesStemsx As Integer = 0
                Do
                    Dim QuestionTextLine As String = Tq(PrintQuesc + PrintQuesStemsx).Text.Trim

                    Select Case ModInfo.Orgcodex
                        Case EnumOrgcodex.JBQ
                            'Replace -- with newline
                            QuestionTextLine = QuestionTextLine.Replace("--", vbLf)
                    End Select

                    'Replace blanks with the question number
                    Dim Count As String = TestPrintNumber(TestTi.QuesMax, PrintQuesCount + PrintQuesc + PrintQuesStemsx + 1)   'PrintQuesc is zero offset
                    ' Each blank becomes "[n]". Later the printed questions are counted by the "["
                    ' characters in each line, so a literal "[" in a stem is counted too.
                    QuestionTextLine = QuestionTextLine.Replace("_____", "[" + Count + "]")
                    QuestionLines += QuestionTextLine + " "

                    'Check for orphan line control calls, If orphan then continue loop
                    If PrintQuesc + PrintQuesStemsx + 1 >= TestTi.Secs(TestPrintSections(PrintSectionsx)).QuestionMax Then Exit Do
                    ' The empty check keeps Substring from failing. A stem starting with "*"
                    ' begins a new group, so stacking stops before it.
                    If Tq(PrintQuesc + PrintQuesStemsx + 1).Text <> "" Then
                        If Tq(PrintQuesc + PrintQuesStemsx + 1).Text.Substring(0, 1) = "*" Then Exit Do
                    End If

                    PrintQuesStemsx += 1
                    If ModInfo.Orgcodex = EnumOrgcodex.BBB Then
                        'Separate with a CR on these tournaments
                        QuestionLines += vbLf
                    End If
                Loop
                ' Drops the first character of the stacked text, which is where the "*" group
                ' marker tested above sits.
                QuestionLines = QuestionLines.Substring(1)

                'Move past the stacked stems
                PrintQuesc += PrintQuesStemsx + 1
            Else
                'Matching
                QuestionLines = Tq(PrintQuesc).Text.Trim.Replace(vbLf, "") 'No newlines allowed in answer lines
                PrintQuesc += 1
            End If

            'Parse questions
            ParsedLines = RtzParse(e.Graphics, True, QuestionLines, QuesHvcCols - LineAnswersText - PrintQuesCol, 0, 0, False, False)

            If ParsedLines IsNot Nothing Then
                For y As Integer = 0 To ParsedLines.GetUpperBound(0)
                    'Redimension enum arrays
                    ReDim Preserve EnumEnumerable(Lines_Count)
                    EnumEnumerable(Lines_Count) = ParsedLines(y)
                    ' Only a question's first parsed line gets a nonzero code, so wrapped lines
                    ' get no number or bubble. The code is PrintQuesCount plus the already
                    ' advanced PrintQuesc, which makes it 1-based.
                    ReDim Preserve EnumCodex(Lines_Count)

                    'Lines
                    If y = 0 Then EnumCodex(Lines_Count) = PrintQuesCount + PrintQuesc
                    Lines_Count += 1
                Next
            End If
        Loop While PrintQuesc < TestTi.Secs(TestPrintSections(PrintSectionsx)).QuestionMax

        'Compute how many lines can be printed, abort if not enough
        Dim HeightLineQues As Integer = PrintFont.GetHeight(e.Graphics)
        ' Reserves room for the answer list and HeaderHeight for the heading. The result is rounded
        ' down to whole lines.
        Dim LinesMax As Integer = Int((e.MarginBounds.Height - PrintY - Lines_Height - HeaderHeight) / HeightLineQues)

        ' When no line fits, neither the heading nor any lines print and PrintSectionQuesx stays
        ' put. The caller then treats the page as failed and resumes the section on the next page.
        If LinesMax > 0 Then
            'Decide how many lines _can_ be printed, i.e. the print amount
            Dim LinesPrint As Integer = If(TestTi.Secs(TestPrintSections(PrintSectionsx)).Columns, Int(Lines_Count / 2 + 0.9), Lines_Count)

            'Decide how many lines _will_ be printed
            If LinesPrint > LinesMax Then LinesPrint = LinesMax

            Dim EnumOutputs(LinesPrint - 1) As String
            Dim Output As String = String.Empty

            'Print lines
            For PrintQuesv = 0 To LinesPrint - 1
                Dim PrintQuesw As Integer = LinesPrint + PrintQuesv

                'Ready for output
                Output = RtzFontx(EnumSettingsFonts.Standard, 10, 0, 0, 0)

                'Restart line
                Output += "├X0┤"

                'Print question bubble
                If Fitb Then
                    ' In FITB only the first line of a stacked group gets the bubble glyph.
                    If EnumCodex(PrintQuesv) > 0 Then
                        Output += RtzFontx(EnumSettingsFonts.Wingdings3, 12, 0, 0, 0) + "}"
                        Output += RtzFontx(EnumSettingsFonts.Standard, 10, 0, 0, 0)
                    End If

                    'Increment the number of questions printed in this subsection for non-continuations
                    PrintSectionQuesx += IndexOfCount(EnumEnumerable(PrintQuesv), "[")
                Else
                    If EnumCodex(PrintQuesv) > 0 Then
                        Output += RtzJustify(e.Graphics, HorizontalAlignment.Right, TestPrintNumber(TestTi.QuesMax, EnumCodex(PrintQuesv)) + ". ", 0, LineAnswersText, "")
                        'Increment the number of questions printed in this subsection for non-continuations
                        PrintSectionQuesx += 1
                    End If
                End If

                'Begin question line
                Output = Output + "├X" + LineAnswersText.ToString + "┤" + EnumEnumerable(PrintQuesv)

                'Print second column
                If TestTi.Secs(TestPrintSections(PrintSectionsx)).Columns Then
                    Output = Output + "├X" + (QuesHvcCols + PrintQuesCol).ToString + "┤"

                    'Print question bubble for second column
                    If PrintQuesw <= Lines_Count - 1 Then
                        If Fitb Then
                            If EnumCodex(PrintQuesw) > 0 Then
                                Output += RtzFontx(EnumSettingsFonts.Wingdings3, 12, 0, 0, 0) + "}"
                                Output += RtzFontx(EnumSettingsFonts.Standard, 10, 0, 0, 0)
                            End If

                            'Increment the number of questions printed in this subsection for non-continuations
                            PrintSectionQuesx += IndexOfCount(EnumEnumerable(PrintQuesw), "[")
                        Else
                            If EnumCodex(PrintQuesw) > 0 Then
                                Output += RtzJustify(e.Graphics, HorizontalAlignment.Right, TestPrintNumber(TestTi.QuesMax, EnumCodex(PrintQuesw)) + ". ", QuesHvcCols, LineAnswersText, "")
                                'Increment the number of questions printed in this subsection for non-continuations
                                PrintSectionQuesx += 1
                            End If
                        End If

                        'Print second column
                        Output = Output + "├X" + (QuesHvcCols + LineAnswersText + PrintQuesCol).ToString + "┤" + EnumEnumerable(PrintQuesw)
                    End If
                End If

                'Complete and save output for this line
                EnumOutputs(PrintQuesv) = Output
            Next

            'Print orginal title and section question
            TestPrintHeading(e, String.Empty, Continued, BubbleTestShowAnswersFlag)

            'Print answersheet, if any
            PrintLines(e.Graphics, Lines, 0)

            'Print question lines
            PrintLines(e.Graphics, EnumOutputs, 0)
        End If

        ' The section is complete only when every question, counted by number or by blank, has
        ' been printed.
        Return PrintSectionQuesx = TestTi.Secs(TestPrintSections(PrintSectionsx)).QuestionMax
    End Function

    ''' <summary>
    ''' Each question takes one line, with its five answers on the line below, in equal fifths of
    ''' the width after the number column.
    ''' </summary>
    Private Function TestPrintSectionMultipleChoice(ByVal e As PrintPageEventArgs, ByVal Tq() As StructTestTq, ByVal Ta() As StructTestTa, ByVal Continued As Boolean) As Boolean
        'Local routine
        Dim HvcText As String = RtzFontx(EnumSettingsFonts.Standard, 10, 0, 0, 0)
        Dim HvcFont As New Font(SettingsFonts(0, EnumSettingsFonts.Standard).Font.Name, 8)
        Dim LineQues, LineAns, Margin As Single
        Dim QuesWidth As Integer
        Dim HeadlinePrinted As Boolean, EstimatedHeight As Single

        '*** Prepare section** *
        'Determine line widths
        LineQues = MeasureTextHeight(e.Graphics, "X", HvcFont)
        LineAns = MeasureTextHeight(e.Graphics, "X", HvcFont)
        Margin = 5

        'Figure out how many lines can be printed indiscriminately, i.e. total line height
        QuesWidth = MeasureTextWidth(e.Graphics, "9-999. ", PrintFont)

        '*** Print questions ***
        'Questions
        For z = PrintSectionQuesx To Tq.GetUpperBound(0)
            If Tq(z).Text.Trim <> "" Then
                HvcText = RtzFontx(EnumSettingsFonts.Standard, 8, 0, 0, 0)
                HvcText += RtzJustify(e.Graphics, HorizontalAlignment.Right, TestPrintNumber(TestTi.QuesMax, PrintQuesCount + z + 1) + ". ", 0, QuesWidth, "")
                HvcText = HvcText + "├Li" + QuesWidth.ToString + "┤" + Tq(z).Text.Trim + vbLf

                'Answers
                HvcText += RtzFontx(EnumSettingsFonts.Standard, 8, 0, 0, 0)
                For y As Integer = 0 To 4
                    'Reset x coordinate for each new answer
                    Dim HvcAx As Integer = QuesWidth + (y * ((e.MarginBounds.Width - QuesWidth) / 5))
                    ' Answers are stored five per question, so Ta must hold at least five entries
                    ' for each question index.
                    Dim HvcAy As Integer = z * 5 + y
                    HvcText += RtzFontx(EnumSettingsFonts.Standard, 8, 0, 0, 0)
                    HvcText = HvcText + "├X" + HvcAx.ToString + "┤" + Chr(65 + y) + ". "

                    'Compute font size
                    Dim HvcFontsize As Integer = 8
Test_width:
                    ' Shrinks the answer font until the text measures under 120. Text that still
                    ' does not fit at size 1 reaches size 0, where the Font constructor throws.
                    Dim HvcWidth As Integer
                    Using MeasureFont As New Font(SettingsFonts(0, EnumSettingsFonts.Standard).Font.Name, HvcFontsize)
                        HvcWidth = MeasureWidth(Ta(HvcAy).Text.Trim, MeasureFont)
                    End Using
                    If HvcWidth >= 120 Then
                        'Lower font size
                        HvcFontsize -= 1
                        GoTo Test_width
                    End If

                    'Output the cell, continuing by appending, rather than new lines are used for the next column
                    HvcText += RtzFontx(EnumSettingsFonts.Standard, HvcFontsize, 0, 0, 0)
                    HvcText += Ta(HvcAy).Text.Trim
                Next

                'Compute print height now that the font size of the answers are known
                Dim EstimateLines() As String = RtzParse(e.Graphics, True, HvcText, e.MarginBounds.Width, 0, 0, False, False)
                EstimatedHeight = (EstimateLines.Length - 1) * LineQues + LineAns + Margin

                'Check to see if any text will print
                If PrintY + EstimatedHeight > e.MarginBounds.Height Then Exit For

                'If this is the first success, print the headline, later the question will print with some text anyway
                If Not HeadlinePrinted Then
                    ' The heading is drawn only once a question fits, so a page never carries a
                    ' heading with nothing under it.
                    TestPrintHeading(e, String.Empty, Continued, False)
                    HeadlinePrinted = True
                End If

                'Add heighlight line
                HvcText = HvcText + RtzFontx(EnumSettingsFonts.Standard, 8, 0, 0, 0) + " "

                Dim Lines() = RtzParse(e.Graphics, True, HvcText, e.MarginBounds.Width, 0, 0, False, False)
                PrintLines(e.Graphics, Lines, 0)
                ' Leaves a 5-unit gap after each question.
                PrintY += Margin

                'Increment the number of questions printed in this subsection for non-continuations
                PrintSectionQuesx += 1
            End If
        Next

        Return PrintSectionQuesx = TestTi.Secs(TestPrintSections(PrintSectionsx)).QuestionMax
    End Function

    ''' <summary>
    ''' Same layout as multiple choice, but with a dotted divider between questions and up to five
    ''' answers each.
    ''' </summary>
    Private Function TestPrintSectionOneQuestion(ByVal e As PrintPageEventArgs, ByVal Tq() As StructTestTq, ByVal Ta() As StructTestTa, ByVal Continued As Boolean) As Boolean
        'Local routine
        Dim HvcFont As New Font(SettingsFonts(0, EnumSettingsFonts.Standard).Font.Name, 8)
        Dim LineQues, LineAns, Margin As Single
        Dim QuesWidth As Integer
        Dim HeadlinePrinted As Boolean
        Dim FirstQues As Integer

        '*** Prepare section** *
        'Determine line widths
        LineQues = MeasureTextHeight(e.Graphics, "X", HvcFont)
        LineAns = MeasureTextHeight(e.Graphics, "X", HvcFont)
        Margin = 5

        'Figure out how many lines can be printed indiscriminately, i.e. total line height
        QuesWidth = MeasureTextWidth(e.Graphics, "9-999. ", PrintFont)

        '*** Print questions ***
        'Questions
        FirstQues = PrintSectionQuesx
        For z = FirstQues To Tq.GetUpperBound(0)
            'Question
            Dim OutputQ As String = String.Empty

            'Make note of whether a divider is currently on or not, each sub-section has only one line of answers
            If z <> FirstQues Then OutputQ += RtzDivider("├ZDividerDot~", EnumSettingsColors.Black, 0, e.MarginBounds.Width)

            'Print question and number
            OutputQ += RtzFontx(EnumSettingsFonts.Standard, 8, 0, 0, 0)
            OutputQ += RtzJustify(e.Graphics, HorizontalAlignment.Right, TestPrintNumber(TestTi.QuesMax, PrintQuesCount + z + 1) + ". ", 0, QuesWidth, "")

            'Answers
            OutputQ += RtzFontx(EnumSettingsFonts.Standard, 8, 0, 0, 0)

            For y As Integer = 0 To 4
                ' An answer reading "---" ends the choices for this question, so only the answers
                ' before it print.
                Dim HvcAy As Integer = z * 5 + y

                'Has answer been used?
                If Ta(HvcAy).Text.Trim = "---" Then Exit For

                'Reset x coordinate for each new answer
                Dim HvcAx As Integer = QuesWidth + (y * ((e.MarginBounds.Width - QuesWidth) / 5))

                OutputQ += RtzFontx(EnumSettingsFonts.Standard, 8, 0, 0, 0)
                OutputQ = OutputQ + "├X" + HvcAx.ToString + "┤" + Chr(65 + y) + ". "

                'Compute font size
                Dim HvcFontsize As Integer = 8
Test_width:
                Dim HvcWidth As Integer
                Using MeasureFont As New Font(SettingsFonts(0, EnumSettingsFonts.Standard).Font.Name, HvcFontsize)
                    HvcWidth = MeasureWidth(Ta(HvcAy).Text.Trim, MeasureFont)
                End Using
                If HvcWidth >= 120 Then
                    'Lower font size
                    HvcFontsize -= 1
                    GoTo Test_width
                End If

                'Output the cell, continuing by appending, rather than new lines are used for the next column
                OutputQ += RtzFontx(EnumSettingsFonts.Standard, HvcFontsize, 0, 0, 0)
                OutputQ += Ta(HvcAy).Text.Trim
            Next

            'Compute print height now that the font size of the answers are known
            Dim EstimatedHeight As Single = LineQues + LineAns + Margin

            'Check to see if any text will print
            If PrintY + EstimatedHeight > e.MarginBounds.Height Then Exit For

            'If this is the first success, print the headline, later the question will print with some text anyway
            If Not HeadlinePrinted Then
                ' The heading waits for the first question that fits, as in multiple choice.
                TestPrintHeading(e, String.Empty, Continued, False)
                HeadlinePrinted = True
            End If

            'Print output
            Dim Lines() = RtzParse(e.Graphics, True, OutputQ, e.MarginBounds.Width, 0, 0, False, False)
            PrintLines(e.Graphics, Lines, 0)
            PrintY += Margin

            'Increment the number of questions printed in this subsection for non-continuations
            PrintSectionQuesx += 1
        Next

        Return PrintSectionQuesx = TestTi.Secs(TestPrintSections(PrintSectionsx)).QuestionMax
    End Function

    Private Function TestPrintSectionSubsecs(ByVal e As PrintPageEventArgs, ByVal Tq() As StructTestTq, ByVal Ta() As StructTestTa, ByVal Continued As Boolean) As Boolean
        'NOT IN USE

        'Local routine
        Dim HeightLine As Integer = PrintFont.GetHeight(e.Graphics)
        Dim LinesMax As Single = (e.MarginBounds.Height - PrintY - HeaderHeight) / HeightLine
        LinesMax -= 1
        Dim QuesWidth As Integer = MeasureTextWidth(e.Graphics, "9-999. ", PrintFont)
        Dim QuestionCount As Integer
        Dim QuestionTextStack As String = String.Empty
        Dim HeadlinePrinted As Boolean
        Dim FirstSubsec As Integer = PrintSectionQuesx + 1

        'Walk subsection by subsection
        For y As Integer = FirstSubsec To Tq.GetUpperBound(0) / 10
            'How many nonzero, nonblank questions per subsection?
            QuestionCount = 0
            For x As Integer = 1 To 10
                If Tq((y - 1) * 10 + x).Text.Trim <> "" Then QuestionCount += 1
            Next

            'Print blank subsections if needed
            If QuestionCount > 0 Then
                QuestionTextStack = RtzFontx(EnumSettingsFonts.Standard, 8, 0, 0, 0)

                'Make note of whether a divider is currently on or not, each sub-section has only one line of answers
                Dim AnswerDividerFlag As Integer = 0
                If y <> FirstSubsec Then
                    QuestionTextStack += "├ZDividerDot~0~" + e.MarginBounds.Width.ToString + "┤" 'Place divider
                    AnswerDividerFlag = 1
                End If

                'Print answers
                For x As Integer = 1 To 5
                    Dim AnswerXPosition As Integer = (x - 1) * (e.MarginBounds.Width / 5)
                    Dim HvcAy As Integer = (y - 1) * 5 + x
                    QuestionTextStack += "├X" + AnswerXPosition.ToString + "┤" + Chr(64 + x) + ". " + Ta(HvcAy).Text.Trim
                Next
                QuestionTextStack += vbLf

                'Print questions
                QuestionTextStack += RtzFontx(EnumSettingsFonts.Standard, FontsizeQuestion, 0, 0, 0)
                For x As Integer = 1 To 10
                    Dim HvcAy As Integer = (y - 1) * 10 + x
                    If Tq(HvcAy).Text.Trim <> "" Then
                        QuestionTextStack += RtzJustify(e.Graphics, HorizontalAlignment.Right, TestPrintNumber(TestTi.QuesMax, PrintQuesCount + PrintSectionQuesx + x) + ". ", 0, QuesWidth, "")
                        QuestionTextStack = QuestionTextStack + "├X" + QuesWidth.ToString + "┤" + Tq(HvcAy).Text.Trim + vbLf
                    End If
                Next

                'Compute total lines, abort if not enough
                Dim Lines() As String
                Lines = RtzParse(e.Graphics, True, QuestionTextStack, e.MarginBounds.Width, 0, 0, False, False)

                If Lines.Length > LinesMax Then
                    'Out of room
                    Exit For
                Else
                    'If this is the first success, print the headline, later the question will print with some text anyway
                    If Not HeadlinePrinted Then
                        TestPrintHeading(e, String.Empty, Continued, False)
                        HeadlinePrinted = True
                    End If

                    'Print output
                    PrintLines(e.Graphics, Lines, 0)
                    LinesMax -= (Lines.Length + AnswerDividerFlag)

                    'Increment question count
                    PrintSectionQuesx += QuestionCount
                End If
            End If
        Next

        Return PrintSectionQuesx = TestTi.Secs(TestPrintSections(PrintSectionsx)).QuestionMax
    End Function

    ''' <summary>
    ''' With more than 200 questions, numbering splits into two booklets: 150 prints "1-150" and 201
    ''' prints "2-1". At 200 or fewer, numbers print plain.
    ''' </summary>
    Private Function TestPrintNumber(ByVal Max As Integer, ByVal Arg As Integer) As String
        'Returns a string to print the number correctly depending whether there is one or two test booklets

        'Init
        Dim x As String = String.Empty

        If Max > 200 Then
            If Arg <= 200 Then
                x = "1-" + Arg.ToString
            Else
                x = "2-" + (Arg - 200).ToString
            End If
        Else
            x = Arg.ToString
        End If

        Return x
    End Function

    Private Function TestPrintClassmarkerKey(ByVal e As PrintPageEventArgs, ByVal ShowAnswersFlag As Boolean) As Integer
        'PrintQuesCount stores the current question number
        'Local routine

        'Print as many as possible
        Dim MaxPrint As Integer = PrintTestAnswers.Count
        Dim Output As String = RtzFontx(EnumSettingsFonts.Standard, 9, 0, 0, 0)

        'Answersheet header
        Output += "ANSWER KEY" + vbLf
        Output += RtzDivider("├ZDividerThin~", EnumSettingsColors.Black, 0, e.MarginBounds.Width)

        'Print the answersheet
        Dim Qcodex As Integer = PrintQuesCount
        Dim Lines() As String
        Dim PrintKey As String
        For x = 1 To BubblesColMax
            For y = 1 To 50
                ' PrintQuesCount indexes PrintTestAnswers. PrintPageDraw clears it whenever the
                ' previous element finished, so the key starts at the first answer.
                If PrintQuesCount < MaxPrint Then
                    'Print some lines
                    PrintKey = PrintTestAnswers(PrintQuesCount)
                    Output += "├Y" + 50.ToString + "┤"
                    Qcodex += 1
                    Output = Output + "├Bub" + x.ToString + "~" + y.ToString + "~" + Qcodex.ToString + "~" + PrintKey + "┤"
                    PrintQuesCount += 1
                End If
            Next
        Next
        PrintPageCount += 1

        Lines = RtzParse(e.Graphics, True, Output, e.MarginBounds.Width, 0, 0, False, False)

        'Print answer key
        PrintLines(e.Graphics, Lines, 0)

        Return PrintQuesCount < MaxPrint
    End Function
End Module
