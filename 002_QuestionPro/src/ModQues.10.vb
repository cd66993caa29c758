' Turns a parsed quiz question into markup strings for display and printing: RTF, an internal Rtz
' markup whose ├...┤ codes carry tabs, indents, x positions and font switches, and HTML in some
' answer paths. QuesFormat_NZ and QuesFormat_EFC each emit a colored bold kind code and the
' numbered question paragraph. NZ then builds a map with QuesMap and passes it to QuesAnsverses,
' while EFC prints the raw answer on one line itself. QuesAnsverses chooses between a two-column
' layout and the paragraph-by-paragraph layout of QuesAnsversesAnswers, and it can append
' formatted verse lines. Output depends on the global ModInfo.Orgcodex, on the FormatSettings
' flags and on the Tabs array, which callers share by reference.
Partial Module ModQues
    ''' <summary>
    ''' Separator placed between alternative answers; QuesAnsversesAnswers upper-cases answers and
    ''' then restores this separator to its lowercase form.
    ''' </summary>
    Public Const QuesOr As String = " |or| "

    ''' <summary>
    ''' Returns the header, the question paragraph and every formatted answer and verse line for one
    ''' question. When no number is given in Rtz, it shifts the tab stops right for that whole
    ''' output.
    ''' </summary>
    Private Function QuesFormat_NZ(ByVal MarkupScheme As ModRtz.EnumMarkupScheme, ByVal Qd As StructQuesQd, ByVal QuesNbr As String, ByVal FormatSettings As StructQuesFormatSettings) As String
        ' Tabs is an array, so the FormatSettings passed by value still points at the caller's
        ' array. This copy lets the tab shift below be undone before returning.
        Dim SaveTabs As Integer() = CType(FormatSettings.Tabs.Clone(), Integer())
        Dim RtzOut As String = ModRtz.RtzColorx(ModSettings.EnumSettingsColors.QuesHeader, FormatSettings.ColorFlag) & "├\b1┤" & QuesKindToCode(Qd.Kind) & "├\b0┤"

        '  Compute paragraph indents

        Select Case MarkupScheme
            Case ModRtz.EnumMarkupScheme.Rtf
                ' RTF hanging indent: a negative first-line indent equal to the left indent puts
                ' the number at the margin and wraps the text under Tabs(2). For example,
                ' Tabs(2)=40 gives "\fi-600\li600".
                Dim ParfmtLef As Object = FormatSettings.Tabs(2) * -15
                Dim ParfmtRig As Object = (FormatSettings.Tabs(2) * 15)
                RtzOut += "\fi" & ParfmtLef.ToString & "\li" & ParfmtRig.ToString & "\tab "
                If QuesNbr <> "" Then RtzOut += QuesNbr.Trim
                RtzOut += "\tab " & ModRtz.RtzColorx(ModSettings.EnumSettingsColors.Used0, FormatSettings.ColorFlag) & Qd.Question & vbLf
            Case ModRtz.EnumMarkupScheme.Rtz
                ' With no question number, each tab moves one slot right and slot 1 becomes 0, so
                ' the question starts at the margin. Example: Tabs {_,20,60,90} becomes
                ' {_,0,20,60}. The answers formatted below also see these shifted stops.
                If QuesNbr = String.Empty Then
                    FormatSettings.Tabs(3) = FormatSettings.Tabs(2)
                    FormatSettings.Tabs(2) = FormatSettings.Tabs(1)
                    FormatSettings.Tabs(1) = 0
                End If
                RtzOut += "├ZTab" & FormatSettings.Tabs(1).ToString & "┤" & QuesNbr.ToString
                RtzOut += "├Li" & FormatSettings.Tabs(2).ToString & "┤" & ModRtz.RtzColorx(ModSettings.EnumSettingsColors.Used0, FormatSettings.ColorFlag) & Qd.Question & vbLf
        End Select

        '  Add answers

        Dim Map As StructQuesMap = QuesMap(Qd)
        ' Map is passed ByRef, and QuesAnsverses may update it through QuesMapAnsverses; g is
        ' Nothing because this path needs no text measuring.
        RtzOut += QuesAnsverses(Nothing, MarkupScheme, FormatSettings, Qd, Map)

        '  Restore FormatSettings.Tabs

        SaveTabs.CopyTo(FormatSettings.Tabs, 0)

        ' SaveTabs.CopyTo must run before this return, or the caller's Tabs would keep the shifted
        ' values for later questions.
        Return RtzOut

    End Function

    ''' <summary>
    ''' Unlike QuesFormat_NZ, this writes the answer as a single "A." line taken straight from
    ''' Qd.Answer, without building a question map.
    ''' </summary>
    Private Function QuesFormat_EFC(ByVal MarkupScheme As ModRtz.EnumMarkupScheme, ByVal Qd As StructQuesQd, ByVal QuesNbr As String, ByVal FormatSettings As StructQuesFormatSettings) As String
        Dim PreviousTab As Integer

        ' Without a number, answer positions are pulled left by Tabs(1) instead of shifting the
        ' array. Example: Tabs(1)=20 and Tabs(2)=60 give "├ZTab0┤A.├Li40┤".
        If QuesNbr = String.Empty Then PreviousTab = FormatSettings.Tabs(1)

        Dim RtzOut As String = ModRtz.RtzColorx(ModSettings.EnumSettingsColors.QuesHeader, FormatSettings.ColorFlag) & "├\b1┤" & QuesKindToCode(Qd.Kind) & "├\b0┤"

        Select Case MarkupScheme
            Case ModRtz.EnumMarkupScheme.Rtf
                Dim ParfmtLef As Object = FormatSettings.Tabs(2) * -15
                Dim ParfmtRig As Object = (FormatSettings.Tabs(2) * 15)
                RtzOut += "\fi" & ParfmtLef.ToString & "\li" & ParfmtRig.ToString & "\tab "
                If QuesNbr <> "" Then RtzOut += QuesNbr.Trim
                RtzOut += "\tab " & ModRtz.RtzColorx(ModSettings.EnumSettingsColors.Used0, FormatSettings.ColorFlag) & Qd.Question & vbLf
            Case ModRtz.EnumMarkupScheme.Rtz
                RtzOut += "├ZTab" & FormatSettings.Tabs(1).ToString & "┤" & QuesNbr.ToString
                RtzOut += "├Li" & FormatSettings.Tabs(2).ToString & "┤" & ModRtz.RtzColorx(ModSettings.EnumSettingsColors.Used0, FormatSettings.ColorFlag) & Qd.Question & vbLf
        End Select

        ' An empty answer produces only the header and question, with no answer line.
        If Qd.Answer <> "" Then

            '   Delete brackets surrounding entire expression
            Qd.Answer = ModCommon.BracketsDelete("[]", Qd.Answer, "", 0, -1, False).Trim

            '  Start with answer field number of through answer number
            RtzOut += vbLf
            ' The half-line marker comes before the answer text but after the line feed that ends
            ' the question.
            If FormatSettings.SkipLineBetweenQuesAns Then RtzOut += "├Halfline┤"
            ' Line feeds inside the answer are removed so it stays one paragraph, followed by a
            ' compact reference range from RefxLow to RefxHigh.
            RtzOut += "├ZTab" & (FormatSettings.Tabs(1) - PreviousTab).ToString & "┤A." & _
                          "├Li" & (FormatSettings.Tabs(2) - PreviousTab).ToString & "┤" & _
                          Qd.Answer.Replace(vbLf, "") & " " & _
                          ModSt.RefxFormat(Qd.RefxLow, Qd.RefxHigh, ModSt.EnumRefStyle.Mini)
        End If

        Return RtzOut

    End Function


    ''' <summary>
    ''' Returns the answers block followed by the verse block, and also hands each block back
    ''' separately through OutAnswers and OutSubs. Both are empty when Map.Answers is Nothing.
    ''' </summary>
    Public Function QuesAnsverses(ByVal g As System.Drawing.Graphics, ByVal MarkupScheme As ModRtz.EnumMarkupScheme, ByVal FormatSettings As StructQuesFormatSettings, ByVal Qd As StructQuesQd, ByRef Map As StructQuesMap, Optional ByVal PrintAnswersFlag As Boolean = True, Optional ByVal RemoveRefsFlag As Boolean = False, Optional ByVal RemoveNumbersFlag As Boolean = False, Optional ByRef OutAnswers As String = "", Optional ByRef OutSubs As String = "") As String

        Dim RtzAnsformat As String = String.Empty

        Dim RtzSubsFormat As String = String.Empty

        If Not (Map.Answers Is Nothing) Then

            Dim AnswersPreParsed As Boolean
            ' For BBB and BBT, only toss-up kinds get the leading half line; every other org uses
            ' SkipLineBetweenQuesAns directly.
            Select Case ModInfo.Orgcodex
                Case ModCommon.EnumOrgcodex.BBB, ModCommon.EnumOrgcodex.BBT
                    If QuesKindTubo(Qd.Kind) = EnumQuesTubo.Tossup Then
                        AnswersPreParsed = FormatSettings.SkipLineBetweenQuesAns
                    End If
                Case Else
                    AnswersPreParsed = FormatSettings.SkipLineBetweenQuesAns
            End Select

            If AnswersPreParsed Then RtzAnsformat = "├Halfline┤"

            ' Runs before any layout so that both the column path and QuesAnsversesAnswers see the
            ' map as updated for RemoveNumbersFlag.
            QuesMapAnsverses(Map, RemoveNumbersFlag)

            '- 1. check for specific content formats:
            Dim RtzAnsformatContent As String = String.Empty
            ' Only in competition format, for BBB/BBT Rtz LifeIssue questions of category 1 or 2,
            ' are answers laid out in two columns. Spot2 and every other case fall through to the
            ' default layout.
            If FormatSettings.CompetitionFormat Then
                Select Case ModInfo.Orgcodex
                    Case ModCommon.EnumOrgcodex.BBB, ModCommon.EnumOrgcodex.BBT

                        Select Case MarkupScheme
                            Case ModRtz.EnumMarkupScheme.Rtz

                                Select Case Qd.Kind
                                    Case EnumQuesKindBBX.Spot2
                                    Case EnumQuesKindBBX.LifeIssue
                                        Select Case Qd.Category
                                            Case 1, 2
                                                RtzAnsformatContent = QuesAnswersFormatColumnsChapterId(g, Qd, Map, RemoveRefsFlag, FormatSettings)
                                        End Select
                                End Select
                        End Select
                End Select
            End If


            '- 2. build format settings for size:

            If RtzAnsformatContent = "" Then RtzAnsformatContent = QuesAnsversesAnswers(MarkupScheme, Qd, Map, RemoveRefsFlag, FormatSettings)
            ' The half-line marker, when set, always precedes the answer content.
            RtzAnsformat &= RtzAnsformatContent

            ' Verse lines come from the references found in Map.Answer. TD and BTCGA get an extra
            ' line feed before the first verse line.
            If FormatSettings.ShowVerse Then
                Select Case ModInfo.Orgcodex
                    Case ModCommon.EnumOrgcodex.TD, ModCommon.EnumOrgcodex.BTCGA
                        RtzSubsFormat &= vbLf
                End Select
                Dim VersesResults() As ModSt.StructRef = ModSt.RefGet(Map.Answer, True, False, False)

                If Not (VersesResults Is Nothing) Then
                    Dim ReverseLink As Boolean
                    ' ReverseLink is True only for BBT; AG, RAP and all other orgs leave it False.
                    Select Case ModInfo.Orgcodex
                        Case ModCommon.EnumOrgcodex.BBT
                            ReverseLink = True
                        Case ModCommon.EnumOrgcodex.AG, ModCommon.EnumOrgcodex.RAP
                            ReverseLink = False
                    End Select
                    ' Each reference found yields one verse line formatted from its low reference,
                    ' with Qd.Keywordx passed along, and the lines are joined by line feeds.
                    For Each VerseItem In VersesResults
                        Dim RLinex As String = QuesAnsversesFormatVerse(MarkupScheme, FormatSettings, Qd, Map, VerseItem.RefxLow, Qd.Keywordx, ReverseLink)
                        StringAddDelim(RtzSubsFormat, vbLf)
                        RtzSubsFormat &= RLinex
                    Next VerseItem
                End If
            End If
        End If

        OutAnswers = RtzAnsformat
        OutSubs = RtzSubsFormat

        Return RtzAnsformat & RtzSubsFormat
    End Function

    ''' <summary>
    ''' Lays out questions and their answers in two side-by-side columns. It fills the left column
    ''' top to bottom, then the right, and a single row string holds both columns through ├X┤
    ''' position codes.
    ''' </summary>
    Private Function QuesAnswersFormatColumnsChapterId(ByVal g As System.Drawing.Graphics, ByVal Qd As StructQuesQd, ByVal Map As StructQuesMap, ByVal RemoveRefs As Boolean, ByVal FormatSettings As StructQuesFormatSettings) As String

        Dim AnswersRtz As String = String.Empty
        Dim LinexRtz As New List(Of String)
        ' Rows are rounded up so the left column takes the odd item. For example, 5 questions give
        ' 3 rows: row 0 holds indexes 0 and 3, row 1 holds 1 and 4, and row 2 holds only 2.
        Dim rows As Integer = Math.Ceiling(Map.Questions.Length / 2)
        For i = 0 To rows - 1
            ' Three slots: slot 0 is the question line, and slots 1 and 2 are answer lines, each
            ' shared by both columns.
            Dim RowText(2) As String
            For j = 0 To 1
                Dim Ix As Integer = i + rows * j
                ' On the last row of an odd count, the right column has no item.
                If Ix > Map.Questions.Length - 1 Then Continue For
                Dim parseoffset As Integer = 0
                Select Case j
                    Case 0

                    Case 1
                        ' The right column starts at half the width; assigning to an Integer
                        ' rounds the halved value.
                        parseoffset = FormatSettings.Width / 2
                End Select

                RowText(0) &= "├X" & parseoffset.ToString & "┤" & Map.Pars(Map.Questions(Ix).ParX).Text
                ' A question with no answers adds only its question text.
                If Map.Questions(Ix).AnswerX < 0 Then Continue For

                For k = 0 To Map.Questions(Ix).Nans - 1
                    Dim ax As Integer = Map.Questions(Ix).AnswerX + k

                    Dim answerRtz As String = ModRtz.RtzFontx(FormatSettings.Fontx, FormatSettings.FontSize, -1, 0, 0) &
                        "├\b1┤" & Map.Answers(ax).Edit & "├\b0┤ " &
    Brackets(TextData.Verses(Map.Answers(ax).Location.Refx).Ref)
                    ' Answer k of each column goes on row line k+1, with a dash at Tabs(1) and the
                    ' bold answer plus bracketed reference at Tabs(2), both offset into the
                    ' column.
                    RowText(k + 1) &= "├X" & (parseoffset + FormatSettings.Tabs(1)).ToString & "┤--├X" & (parseoffset + FormatSettings.Tabs(2)).ToString & answerRtz
                Next k

            Next j
            For k = 0 To 2
                ' Empty slots are dropped so rows where neither question has a second answer
                ' produce no blank line.
                If RowText(k) <> "" Then LinexRtz.Add(RowText(k))
            Next k
        Next i
        ' The font is reset once at the start, and the collected lines are joined by line feeds.
        AnswersRtz = ModRtz.RtzFontx(FormatSettings.Fontx, FormatSettings.FontSize, 0, 0, 0)
        AnswersRtz &= Join(LinexRtz.ToArray, vbLf)
        Return AnswersRtz
    End Function

    ''' <summary>
    ''' Lays out each question at full width followed by its answers. The answers go in two columns
    ''' when none of them wraps at 40% of the width, and one per line otherwise.
    ''' </summary>
    Private Function QuesAnswersFormatColumnsAnswers(ByVal g As System.Drawing.Graphics, ByVal Qd As StructQuesQd, ByVal Map As StructQuesMap, ByVal RemoveRefs As Boolean, ByVal FormatSettings As StructQuesFormatSettings) As String
        Dim AnswersRtz As String = String.Empty

        Dim LinexRtz As New List(Of String)
        For i = 0 To Map.Questions.Length - 1
            ' RtzParse measures the question text with g and splits it into lines that fit
            ' FormatSettings.Width.
            LinexRtz.AddRange(ModRtz.RtzParse(g, True, Map.Pars(Map.Questions(i).ParX).Text, FormatSettings.Width, 0, 0, False, False))

            If Map.Questions(i).AnswerX < 0 Then Continue For

            Dim AnswerWraps As Boolean = False
            Dim AnswersList As New List(Of String)
            For k = 0 To Map.Questions(i).Nans - 1
                Dim ax As Integer = Map.Questions(i).AnswerX + k
                Dim answerRtz As String = ModRtz.RtzFontx(FormatSettings.Fontx, FormatSettings.FontSize, -1, 0, 0) &
                    "├\b1┤" & Map.Answers(ax).Edit & "├\b0┤ " &
Brackets(TextData.Verses(Map.Answers(ax).Location.Refx).Ref)

                AnswersList.Add(answerRtz)
                ' An answer is measured at 40% of the width, a bit under one column, so that a
                ' single column can hold any answer that parses to one line.
                Dim answerSize() As String = ModRtz.RtzParse(g, True, answerRtz, FormatSettings.Width * 0.4, 0, 0, False, False)
                If answerSize.Length > 1 Then AnswerWraps = True
            Next k

            ' A single wrapping answer puts all of that question's answers on their own full-width
            ' lines.
            If AnswerWraps Then
                For Each objAnswer In AnswersList
                    LinexRtz.Add("├X" & FormatSettings.Tabs(1).ToString & "┤--├X" & FormatSettings.Tabs(2).ToString & objAnswer)
                Next
            Else


                ' Adding 0.9 and truncating rounds half the count up. For example, 3 answers give
                ' Int(2.4)=2 rows and 4 give Int(2.9)=2, so the left column gets the extra answer.
                Dim Cols As Integer = Int(Map.Questions(i).Nans / 2 + 0.9)

                For j = 0 To Cols - 1
                    Dim LinexAnswer As String = String.Empty

                    For k = 0 To 1
                        ' Column-major fill: with 3 answers and 2 rows, row 0 shows answers 0 and
                        ' 2, and row 1 shows answer 1 alone.
                        Dim ix As Integer = k * Cols + j
                        Dim ax As Integer = Map.Questions(i).AnswerX + ix

                        If ix >= Map.Questions(i).Nans Then Continue For

                        Dim xOffset As Integer = 0
                        Select Case k
                            Case 0

                            Case 1
                                xOffset = FormatSettings.Width / 2
                        End Select

                        ' The dash and the answer are placed at Tabs(1) and Tabs(2), plus the
                        ' column offset.
                        LinexAnswer &= "├X" & (xOffset + FormatSettings.Tabs(1)).ToString & "┤--├X" & (xOffset + FormatSettings.Tabs(2)).ToString & AnswersList(ix)


                    Next k

                    LinexRtz.Add(LinexAnswer)
                Next

            End If
        Next

        AnswersRtz = ModRtz.RtzFontx(FormatSettings.Fontx, FormatSettings.FontSize, 0, 0, 0)
        AnswersRtz &= Join(LinexRtz.ToArray, vbLf)
        Return AnswersRtz

    End Function

    ''' <summary>
    ''' Puts each question's text in a left block wrapped to 60% of the width and its answers beside
    ''' it in a right block wrapped to 35%. The two blocks are merged line by line.
    ''' </summary>
    Private Function QuesAnswersFormatColumnsLeftRight(ByVal g As System.Drawing.Graphics, ByVal Qd As StructQuesQd, ByVal Map As StructQuesMap, ByVal RemoveRefs As Boolean, ByVal FormatSettings As StructQuesFormatSettings) As String

        Dim AnswersRtz As String = String.Empty

        For i = 0 To Map.Questions.Length - 1

            '- clear:

            Dim ParsLinex As New List(Of String)

            '- get parsed data:

            ParsLinex.AddRange(ModRtz.RtzParse(g, True, Map.Pars(Map.Questions(i).ParX).Text, FormatSettings.Width * 0.6, 0, 0, False, False))

            '- clear:

            Dim AnsLinex As New List(Of String)

            '- no answer option:

            If Map.Questions(i).AnswerX >= 0 Then

                '- make answers for dash and lines:

                For j = 0 To Map.Questions(i).Nans - 1


                    '-- initialize the index and answer:

                    Dim ax As Integer = Map.Questions(i).AnswerX + j
                    ' Each answer is the bold edited text followed by its bracketed verse
                    ' reference, wrapped to 35% of the width.
                    Dim answerRtz As String =
                        ModRtz.RtzFontx(FormatSettings.Fontx, FormatSettings.FontSize, -1, 0, 0) & "├\b1┤" &
                        Map.Answers(ax).Edit & "├\b0┤ " &
                        Brackets(TextData.Verses(Map.Answers(ax).Location.Refx).Ref)

                    '   Parse each answer

                    Dim Answer() As String = ModRtz.RtzParse(g, True, answerRtz, FormatSettings.Width * 0.35, 0, 0, False, False)

                    '   Use first line of parse on left-hand line for dash
                    '   First line of parse is dash

                    For k = 0 To Answer.Length - 1
                        Dim RowText As String = String.Empty
                        ' Only the first wrapped line of an answer gets the dash at Tabs(3);
                        ' continuation lines instead restart the answer font.
                        If k = 0 Then
                            RowText = "├ZTab" & FormatSettings.Tabs(3).ToString & "┤--"
                        Else
                            RowText = ModRtz.RtzFontx(FormatSettings.Fontx, FormatSettings.FontSize, -1, 0, 0)
                        End If
                        ' Every answer line, including continuation lines, is placed at Tabs(4).
                        RowText &= "├ZTab" & FormatSettings.Tabs(4).ToString & "┤" & Answer(k)
                        AnsLinex.Add(RowText)
                    Next k
                Next j
            End If

            '   Combine question and answer lines, but do not make longer than longest

            Dim LinesCount As Integer = IntegerGetMax(New Integer() {ParsLinex.Count, AnsLinex.Count})
            ' The output has as many lines as the taller block. For example, 2 question lines and
            ' 3 answer lines give 3 lines, and the third carries only an answer.
            For j = 0 To LinesCount - 1
                StringAddDelim(AnswersRtz, vbLf)
                ' The question font is set again before each question line because the answer
                ' pieces on the line before switch to the answer font.
                If j < ParsLinex.Count Then AnswersRtz &= ModRtz.RtzFontx(FormatSettings.Fontx, FormatSettings.FontSize, 0, 0, 0) & ParsLinex(j)
                If j < AnsLinex.Count Then AnswersRtz &= AnsLinex(j)
            Next j
        Next i

        Return AnswersRtz
    End Function

    ''' <summary>
    ''' Walks the map's paragraphs in order and writes answer and comment paragraphs in a layout
    ''' chosen by ModInfo.Orgcodex and MarkupScheme. AnswerIx tracks the matching entry in
    ''' Map.Answers.
    ''' </summary>
    Private Function QuesAnsversesAnswers(ByVal MarkupScheme As ModRtz.EnumMarkupScheme, ByVal Qd As StructQuesQd, ByVal Map As StructQuesMap, ByVal RemoveRefs As Boolean, ByVal FormatSettings As StructQuesFormatSettings) As String
        ' AnswerIx assumes the nth Answer-zone paragraph corresponds to Map.Answers(n); it
        ' advances once per answer paragraph, whichever org branch runs.
        Dim AnswerIx As Integer
        ' QuestionXOld starts at -1 so the first answer always counts as the start of a new
        ' question group.
        Dim QuestionXOld As Integer = -1
        Dim QanOut As String = String.Empty

        For i = 0 To Map.Pars.Length - 1
            Dim Par As StructQuesMap.StructMapPar = Map.Pars(i)
            With Par
                ' Only answer paragraphs and the two comment zones are output; all other zones are
                ' skipped.
                Select Case .Zone
                    Case EnumQuesZone.Answer, EnumQuesZone.CommentLeft, EnumQuesZone.CommentAnswer
                    Case Else
                        Continue For
                End Select

                ' A line feed separates entries but never comes before the first one. SameLineAns
                ' suppresses it, and HTML never gets one here.
                If QanOut <> "" Then
                    If Not FormatSettings.SameLineAns Then
                        Select Case MarkupScheme
                            Case ModRtz.EnumMarkupScheme.Rtf, ModRtz.EnumMarkupScheme.Rtz
                                QanOut &= vbLf
                        End Select
                    End If
                End If

                Select Case .Zone
                    Case EnumQuesZone.Answer
                        Dim answer As StructQuesMap.StructMapAnswer = Map.Answers(AnswerIx)
                        Dim AnswerText As String = answer.Edit


                        Select Case ModInfo.Orgcodex
                            Case ModCommon.EnumOrgcodex.BBT, ModCommon.EnumOrgcodex.BBB

                                ' The group header is written once per question: for bonus
                                ' questions, the question paragraph text for Rtf/Rtz; for HTML, an
                                ' indented span as well.
                                If answer.QuestionX <> QuestionXOld Then
                                    Select Case MarkupScheme
                                        Case ModRtz.EnumMarkupScheme.Rtf, ModRtz.EnumMarkupScheme.Rtz

                                            If QuesQdTubo(Qd) = EnumQuesTubo.Bonus Then
                                                Dim Condensed As String = Map.Pars(Map.Questions(answer.QuestionX).ParX).Text

                                                If FormatSettings.ShowHiliteKeywordsInQuestion Then

                                                    Dim HiliteMode As New ModSt.StructHiliteMode()
                                                    HiliteMode.Mode = ModRtz.EnumHiliteMode.Keywords
                                                    HiliteMode.Style = ModRtz.EnumHiliteStyle.KeywordsRoundInverse
                                                    ' Keyword highlighting in the question is limited to
                                                    ' the verse the answer comes from.
                                                    HiliteMode.OnlyInRefx = answer.Location.Refx
                                                    HiliteMode.FontBypass = True

                                                    Condensed = ModSt.HiliteFormat(Condensed, HiliteMode, Nothing, False, Nothing, 0, FormatSettings.Fontx, FormatSettings.FontSize, "")
                                                End If


                                                Select Case MarkupScheme
                                                    Case ModRtz.EnumMarkupScheme.Rtf
                                                        ' RTF resets the hanging indent so the question text
                                                        ' starts at the margin.
                                                        QanOut &= "\fi0\li0 "
                                                End Select

                                                QanOut &= Condensed

                                                Select Case MarkupScheme
                                                    Case ModRtz.EnumMarkupScheme.Rtf, ModRtz.EnumMarkupScheme.Rtz
                                                        QanOut &= vbLf
                                                End Select
                                            End If


                                        Case ModRtz.EnumMarkupScheme.Html
                                            Dim QuesParX As Integer = Map.Questions(answer.QuestionX).ParX
                                            If QuesQdTubo(Qd) = EnumQuesTubo.Bonus Then
                                                QanOut &= Map.Pars(QuesParX).Text.Trim
                                            End If
                                            ' This span stays open until the last answer of the
                                            ' same question closes it.
                                            QanOut &= "<span style='padding-left:20px; display:block'>"

                                    End Select
                                End If

                                ' Answers other than LifeIssue are upper-cased, but the " |or| "
                                ' separator is turned back to lowercase.
                                Select Case Qd.Kind
                                    Case EnumQuesKindBBX.LifeIssue
                                    Case Else
                                        AnswerText = AnswerText.ToUpper
                                        AnswerText = AnswerText.Replace(QuesOr.ToUpper, QuesOr)
                                End Select

                                '  Delete certain characters from end of answer

                                While AnswerText <> ""
                                    ' Trailing separators are removed one at a time until another
                                    ' character ends the text. For example, "LOVE, JOY;" becomes
                                    ' "LOVE, JOY", and "A —," becomes "A ".
                                    Dim LastChar As String = AnswerText.Substring(AnswerText.Length - 1)
                                    If LastChar = "," OrElse LastChar = ";" OrElse LastChar = ":" OrElse LastChar = "(" OrElse LastChar = "—" Then
                                        AnswerText = AnswerText.Substring(0, AnswerText.Length - 1)
                                    Else
                                        Exit While
                                    End If
                                End While

                                '   For translations, put verse field into brackets

                                Dim RefsAnsw As String = String.Empty
                                ' When refs are wanted and the answer paragraph has square
                                ' brackets, the bracketed text comes back through RefsAnsw and
                                ' follows the answer after a space.
                                If Not RemoveRefs And Map.Pars(answer.ParX).Text.Contains("[") Then
                                    BracketsDelete("[]", Map.Pars(answer.ParX).Text, RefsAnsw, 0, -1, False)
                                    RefsAnsw = " " & RefsAnsw
                                End If


                                If FormatSettings.ShowHiliteKeywordsInAnswer Then

                                    Dim HiliteMode As New ModSt.StructHiliteMode()
                                    HiliteMode.Mode = ModRtz.EnumHiliteMode.Keywords
                                    HiliteMode.Style = ModRtz.EnumHiliteStyle.KeywordsRoundInverse
                                    HiliteMode.FontBypass = True

                                    AnswerText = ModSt.HiliteFormat(AnswerText, HiliteMode, Nothing, False, Nothing, 0, FormatSettings.Fontx, FormatSettings.FontSize, "")
                                End If


                                Select Case MarkupScheme
                                    Case ModRtz.EnumMarkupScheme.Rtf
                                        Dim ParfmtLefx As Object = FormatSettings.Tabs(2) * -15
                                        Dim ParfmtRigx As Object = (FormatSettings.Tabs(2) * 15)
                                        ' Hanging indent at Tabs(2), with a dash on the first tab
                                        ' and the bold answer after it.
                                        QanOut &= "\fi" & ParfmtLefx.ToString & "\li" & ParfmtRigx.ToString & "\tab --\tab \b1 " & AnswerText & "\b0 " & RefsAnsw
                                    Case ModRtz.EnumMarkupScheme.Rtz
                                        QanOut &= "├ZTab" & FormatSettings.Tabs(1).ToString & "┤--" &
                                                  "├Li" & FormatSettings.Tabs(2).ToString & "┤" &
                                                  "├\b1┤" & AnswerText & "├\b0┤" & RefsAnsw
                                    Case ModRtz.EnumMarkupScheme.Html
                                        ' A second answer to the same question starts on a new
                                        ' line inside the open span.
                                        If QuestionXOld = answer.QuestionX Then QanOut &= "<br>"
                                        QanOut &= "--<b>" & AnswerText & "</b>" & RefsAnsw

                                        ' The span is closed after the last answer overall or when
                                        ' the next answer belongs to a different question.
                                        Dim lastOne As Boolean = (AnswerIx = Map.Answers.GetUpperBound(0))
                                        If AnswerIx < Map.Answers.GetUpperBound(0) Then
                                            If answer.QuestionX <> Map.Answers(AnswerIx + 1).QuestionX Then
                                                lastOne = True
                                            End If
                                        End If

                                        If lastOne Then QanOut &= "</span>"

                                End Select

                            ' AG puts the bracketed verse reference first, then the answer at the
                            ' Tabs(2) indent.
                            Case ModCommon.EnumOrgcodex.AG
                                Select Case MarkupScheme
                                    Case ModRtz.EnumMarkupScheme.Rtf
                                        Dim ParfmtLefa As Object = FormatSettings.Tabs(2) * -15
                                        Dim ParfmtRiga As Object = (FormatSettings.Tabs(2) * 15)
                                        QanOut &= "\fi" & ParfmtLefa.ToString & "\li" & ParfmtRiga.ToString & "\tab "
                                        QanOut &= Brackets(TextData.Verses(answer.Location.Refx).Ref) & "\tab " & AnswerText
                                    Case ModRtz.EnumMarkupScheme.Rtz
                                        QanOut &= "├ZTab" & FormatSettings.Tabs(1).ToString & "┤"
                                        QanOut &= Brackets(TextData.Verses(answer.Location.Refx).Ref) & "├Li" & FormatSettings.Tabs(2).ToString & "┤" & AnswerText
                                End Select

                            Case ModCommon.EnumOrgcodex.PH
                                ' The "Answer:" label appears only before the first answer.
                                If AnswerIx = 0 Then QanOut &= "├\b1┤Answer:├\b0┤"
                                Select Case MarkupScheme
                                    Case ModRtz.EnumMarkupScheme.Rtf
                                        Dim ParfmtLefp As Object = FormatSettings.Tabs(2) * -15
                                        Dim ParfmtRigp As Object = (FormatSettings.Tabs(2) * 15)
                                        QanOut &= "\fi" & ParfmtLefp.ToString & "\li" & ParfmtRigp.ToString & "\tab "
                                        If answer.Location.Refx > 0 Then
                                            QanOut &= ModSt.RefxRefBracket(answer.Location.Refx) & "\tab "
                                        Else
                                            QanOut &= "\tab "
                                        End If
                                        QanOut &= AnswerText
                                    Case ModRtz.EnumMarkupScheme.Rtz
                                        Dim LiTab As Integer
                                        ' Without a reference (Refx of 0 or less), Rtz indents the
                                        ' answer at Tabs(1) instead of after a reference column.
                                        If answer.Location.Refx > 0 Then
                                            QanOut &= "├ZTab" & FormatSettings.Tabs(1).ToString & "┤" & ModSt.RefxRefBracket(answer.Location.Refx)
                                            LiTab = FormatSettings.Tabs(2)
                                        Else
                                            LiTab = FormatSettings.Tabs(1)
                                        End If
                                        QanOut &= "├Li" & LiTab.ToString & "┤" & AnswerText
                                End Select

                            ' AACS labels the first answer "A:" at Tabs(2), then puts the
                            ' reference before the answer at Tabs(3).
                            Case ModCommon.EnumOrgcodex.AACS
                                Select Case MarkupScheme
                                    Case ModRtz.EnumMarkupScheme.Rtf
                                        Dim ParfmtLefc As Object = FormatSettings.Tabs(3) * -15
                                        Dim ParfmtRigc As Object = (FormatSettings.Tabs(3) * 15)
                                        QanOut &= "\fi" & ParfmtLefc.ToString & "\li" & ParfmtRigc.ToString & "\tab \tab "
                                        If AnswerIx = 0 Then QanOut &= "A:"
                                        QanOut &= "\tab " & Brackets(TextData.Verses(answer.Location.Refx).Ref) & " " & AnswerText
                                    Case ModRtz.EnumMarkupScheme.Rtz
                                        If AnswerIx = 0 Then QanOut &= "├ZTab" & FormatSettings.Tabs(2).ToString & "┤A:"
                                        QanOut &= "├Li" & FormatSettings.Tabs(3).ToString & "┤" & Brackets(TextData.Verses(answer.Location.Refx).Ref) & " " & AnswerText
                                End Select

                            ' FM wraps all answers in parentheses. The first answer opens "(" on a
                            ' new line, and later ones either go on their own line or follow a
                            ' space when SameLineAns is set.
                            Case ModCommon.EnumOrgcodex.FM
                                If AnswerIx = 0 Then
                                    QanOut &= vbLf
                                    QanOut &= "├ZTab" & FormatSettings.Tabs(1).ToString & "┤("
                                End If
                                If AnswerIx = 0 Or Not FormatSettings.SameLineAns Then
                                    QanOut &= "├Li" & FormatSettings.Tabs(2).ToString & "┤"
                                Else
                                    QanOut &= " "
                                End If
                                Dim RefText As String = answer.Location.Ref
                                ' Square brackets are stripped from the reference so it reads as
                                ' bold plain text inside the parentheses.
                                RefText = StringReplaceAll(RefText, "[", "")
                                RefText = StringReplaceAll(RefText, "]", "")
                                QanOut &= "├\b1┤" & RefText & "├\b0┤  " & AnswerText
                                ' The closing parenthesis is added only after the final entry of
                                ' Map.Answers, with a non-breaking space before it.
                                If AnswerIx = Map.Answers.GetUpperBound(0) Then QanOut &= ChrW(160) & ")"

                            ' CMA and NAZ follow the AACS layout but put the answer before the
                            ' reference, and they omit the reference when RemoveRefs is set.
                            Case ModCommon.EnumOrgcodex.CMA, ModCommon.EnumOrgcodex.NAZ
                                Select Case MarkupScheme
                                    Case ModRtz.EnumMarkupScheme.Rtf
                                        Dim ParfmtLefn As Object = FormatSettings.Tabs(3) * -15
                                        Dim ParfmtRign As Object = (FormatSettings.Tabs(3) * 15)
                                        QanOut &= "\fi" & ParfmtLefn.ToString & "\li" & ParfmtRign.ToString & "\tab \tab "
                                        If AnswerIx = 0 Then QanOut &= "A:"
                                        QanOut &= "\tab " & AnswerText
                                        If Not RemoveRefs Then QanOut &= " " & Brackets(TextData.Verses(answer.Location.Refx).Ref)
                                    Case ModRtz.EnumMarkupScheme.Rtz
                                        If AnswerIx = 0 Then QanOut &= "├ZTab" & FormatSettings.Tabs(2).ToString & "┤A:"
                                        QanOut &= "├Li" & FormatSettings.Tabs(3).ToString & "┤" & AnswerText
                                        If Not RemoveRefs Then QanOut &= " " & Brackets(TextData.Verses(answer.Location.Refx).Ref)
                                End Select
                        End Select

                        ' Updated for every answer, whichever org ran, so the next answer can tell
                        ' whether it starts a new question group.
                        QuestionXOld = answer.QuestionX
                        AnswerIx += 1

                    ' Comment paragraphs lose their "=" markers and are written in italics, with
                    ' CommentLeft at Tabs(0) and CommentAnswer at Tabs(2).
                    Case EnumQuesZone.CommentLeft, EnumQuesZone.CommentAnswer

                        ' "reference" column: verse or source

                        .Text = .Text.Replace("=<", "").Trim()
                        .Text = .Text.Replace("=>", "").Trim()
                        ' The bare "=" goes last so that "=<" and "=>" are removed whole rather
                        ' than leaving a stray "<" or ">".
                        .Text = .Text.Replace("=", "").Trim()

                        Dim WordCnt As Integer = StringWordCount(.Text)

                        Dim SourceTabsIndex As Integer
                        Select Case .Zone
                            Case EnumQuesZone.CommentLeft
                                SourceTabsIndex = 0
                            Case EnumQuesZone.CommentAnswer
                                SourceTabsIndex = 2
                        End Select

                        Select Case MarkupScheme
                            Case ModRtz.EnumMarkupScheme.Rtf
                                Dim ParfmtLefz As Object = FormatSettings.Tabs(SourceTabsIndex) * -15
                                Dim ParfmtRigz As Object = (FormatSettings.Tabs(SourceTabsIndex) * 15)
                                QanOut &= "\fi" & ParfmtLefz.ToString & "\li" & ParfmtRigz.ToString & "\tab \tab \i1 " _
        & .Text _
        & "\i0 "
                            Case ModRtz.EnumMarkupScheme.Rtz
                                QanOut &= "├ZTab" & FormatSettings.Tabs(SourceTabsIndex).ToString & "┤" &
                                                    "├\i1┤" & .Text & "├\i0┤"

                            Case ModRtz.EnumMarkupScheme.Html
                                QanOut &= "<br><span style='padding-left:20px; display:block; font-style:italic'>" &
                                                    .Text &
                                                    "</span>"
                        End Select
                End Select
            End With
        Next i

        ' An empty result means the map held no answer or comment paragraphs.
        Return QanOut

    End Function

End Module
