' Reads question header text and fills the parsed fields of a StructQuesQd, such as kind, part
' counts, points, category and flags, each according to an organization code. QuesParse receives
' the code as a parameter and hands the value to one of four routines: BBX, AG, UPCI or AACS. The
' BBX, AG and UPCI routines finish by passing the value to a header helper, so each helper sees
' fields that were already set. Every routine returns the updated value, and callers must use that
' return. The point-limit functions read the global ModCommon.ModInfo.Orgcodex instead, and
' QuesPointsGet adds up points times Nans over a question map's segments.
Partial Module ModQues

    ''' <summary>
    ''' Checked upper-cased in QuesParse_BBX as the start of a bonus question; together with a
    ''' "chapter(s) would you find" phrase it marks an ID bonus.
    ''' </summary>
    Public Const QuesPhraseFor5Points As String = "For 5 points each:"

    ''' <summary>
    ''' Rewrites hyphenated part words in Qd.Header into numeric form and sets Modds from tags. It
    ''' also sets XPartsQ and XPartsA from "-PART" phrases or the AG_Complete tag, defaulting each
    ''' to 1. XPartsV comes from the number just before "CONSECUTIVE" or "SEPARATE"; only the first
    ''' of those two words found in the header is used.
    ''' </summary>
    Public Function QuesHeaderParse_AG(Qd As StructQuesQd) As StructQuesQd
        ' Padding with a space before trimming turns an empty header into "" rather than failing,
        ' and leaves text with one trailing blank for the replacements below.
        Dim QdHead As String = (Qd.Header & " ").Trim & " "
        ' Joins a word to the hyphen after it, so "TWO -PART" becomes "TWO-PART" and the number
        ' word sits right before the tag searched for below.
        QdHead = QdHead.Replace(" -", "-")
        ' Makes a single pass, so each pair of spaces becomes one; a run of three spaces still
        ' leaves two.
        QdHead = QdHead.Replace("  ", " ")
        ' This Trim also removes the trailing blank added above, so QdHead has no blank at either
        ' end.
        QdHead = QdHead.Trim
        ' -
        If Qd.Header <> "" Then
            ' -
            Dim Pars0 As ModCommon.StructParse() = ModSt.ParseText(QdHead, False, 0, False, "")
            ' -
            If Pars0 IsNot Nothing Then
                Dim Pmax As Integer = Pars0.GetUpperBound(0)
                ' -
                For P As Integer = 1 To Pmax
                    ' -
                    If Pars0(P).Word.ToLower.Contains("-part") Then
                        ' -
                        Dim Seg As String() = Pars0(P).Word.Split("-"c)
                        ' Seg(0) is the text before the first hyphen. For "three-part", it is
                        ' "three", and the word becomes whatever EnglishTextToValue returns for
                        ' that, followed by "-Part".
                        Dim WordNbr As Integer = ModSt.EnglishTextToValue(Seg(0), True, Nothing)
                        ' Only Qd.Header is rewritten. QdHead was built before this loop, so the
                        ' searches below still see the original number words.
                        Pars0(P).Word = CStr(WordNbr) & "-Part"
                    End If
                Next
                ' -
                Qd.Header = ModCommon.ParsesJoin(Pars0, -1, -1, False, False)
            End If
        End If
        ' -
        QdHead = QdHead.ToUpper
        ' -
        ' ##### Clean up string first:
        ' -
        Qd.Modds = ""
        ' -
        ' ##### Parse for modds ?
        ' -
        For Each Modd As EnumQuesModd In [Enum].GetValues(GetType(EnumQuesModd))
            ' -
            If Modd.ToString.StartsWith(ModCommon.ModInfo.Orgcodex.ToString & "_") Then
                ' -
                If QdHead.Contains(QuesModdTag(Modd)) Then
                    ' -
                    Qd.ModdsAddRemove(Modd, True)
                End If
            End If
        Next
        ' -
        ' ##### Parse for ( x-PARTS ANSWER || x-PARTS CHAPTER ANALYSIS ANSWER )
        ' -
        Dim AnsThings As String() = {"ANSWER", "CHAPTER ANALYSIS ANSWER"}
        ' -
        Dim WhereInString As Integer = -1
        ' -
        Do
            ' Starting each search one past the last match avoids finding the same tag again, and
            ' the first pass starts at 0. Every match overwrites XPartsA or XPartsQ, so the last
            ' match of each type decides. The loop stops once IndexOf returns -1.
            WhereInString = QdHead.IndexOf("-PART ", WhereInString + 1)
            ' -
            If WhereInString >= 0 Then
                ' -
                Dim WordBefore As String = ModCommon.StringWordBefore(QdHead, WhereInString)
                ' -
                Dim FoundIt As Boolean = False
                ' Both entries are needed because "CHAPTER ANALYSIS ANSWER" does not start with
                ' "ANSWER". Matching either one marks the count as an answer-part count rather
                ' than a question-part count.
                For Each T As String In AnsThings
                    ' -
                    If QdHead.Substring(WhereInString + "-PART ".Length).StartsWith(T) Then
                        FoundIt = True
                        Exit For
                    End If
                Next
                ' -
                If FoundIt Then
                    ' -
                    Qd.XPartsA = ModSt.EnglishTextToValue(WordBefore, True, Nothing)
                Else
                    ' -
                    Qd.XPartsQ = ModSt.EnglishTextToValue(WordBefore, True, Nothing)
                End If
            End If
            ' -
        Loop Until WhereInString = -1
        ' -
        WhereInString = QdHead.IndexOf(QuesModdTag(ModQues.EnumQuesModd.AG_Complete))
        ' -
        If WhereInString >= 0 Then
            ' -
            Dim WordBefore As String = ModCommon.StringWordBefore(QdHead, WhereInString - 1)
            ' -
            Dim N As Integer = ModSt.EnglishTextToValue(WordBefore, True, Nothing)
            ' -
            Qd.XPartsA = N
        End If
        ' -
        If Qd.XPartsQ = 0 Then Qd.XPartsQ = 1
        ' Zero means no count was found or the word held no number, so at least one part is always
        ' recorded.
        If Qd.XPartsA = 0 Then Qd.XPartsA = 1
        ' -
        Qd.XPartsV = 0
        ' -
        ' ##### Should they be consecutive verses or separate verses ?
        ' -
        Dim StringsCV As String() = {"CONSECUTIVE", "SEPARATE"}
        ' -
        For Each StringCV As String In StringsCV
            ' -
            Dim FoundCV As Integer = Qd.Header.ToUpper.IndexOf(StringCV)
            ' -
            If FoundCV >= 0 Then
                ' -
                Dim HeaderTrimmed As String = Qd.Header.Substring(0, FoundCV - 1)
                ' -
                Dim LastBreak As Integer = HeaderTrimmed.LastIndexOf(" ")
                ' -
                Dim QuesNbrString As String = HeaderTrimmed.Substring(LastBreak + 1)
                ' -
                If Val(QuesNbrString) > 0 Then
                    ' -
                    Qd.XPartsV = Val(QuesNbrString)
                End If
                ' -
                Exit For
            End If
        Next
        ' -
        Return Qd
    End Function

    ''' <summary>
    ''' Sets the UPCI cross-reference flag, the kind, the question-part count and the points from
    ''' the header. The header is not upper-cased here, so every phrase must already be in capitals
    ''' to match.
    ''' </summary>
    Public Function QuesHeaderParse_UPCI(Qd As StructQuesQd) As StructQuesQd
        ' ##### Is this CrossReference ?
        Qd.ModdUPCI_CrossReference = Qd.Header <> "" AndAlso Qd.Header.IndexOf(ModQues.QuesModdTag(ModQues.EnumQuesModd.UPCI_CrossReference)) >= 0
        ' -
        Qd.XPartsQ = 1
        ' -
        Dim Div As ModCommon.EnumDivision = ModCommon.DivisionFromString(ModSettings.SettingsGlobal(0, EnumSettingsGlobal.Division).Str)
        ' -
        ' -
        Select Case True
            ' Select Case True takes the first true case. "QUOTATION COMPLETION" must come before
            ' "QUOTATION" because it contains it; likewise "TWO-PART" is tested before the general
            ' "-PART".
            Case Qd.Header <> "" AndAlso Qd.Header.IndexOf("QUOTATION COMPLETION") >= 0
                ' -
                Qd.Kind = 2
            Case Qd.Header <> "" AndAlso Qd.Header.IndexOf("QUOTATION") >= 0
                ' -
                Qd.Kind = 1
            Case Qd.Header <> "" AndAlso Qd.Header.IndexOf("TWO-PART") >= 0
                ' -
                Qd.Kind = 3
            Case Qd.Header <> "" AndAlso Qd.Header.IndexOf("-PART") >= 0
                ' -
                Qd.Kind = 4
                ' -
                ' -
            Case Qd.Question <> "" AndAlso (Qd.Question.ToUpper.StartsWith("LOCATE THIS VERSE:") And (Div = ModCommon.EnumDivision.UPCJR_Junior Or Div = ModCommon.EnumDivision.UPCJR_Beginner))
                ' -
                Qd.Kind = 5
                ' -
            Case Else
                ' Also reached for a "Locate this verse:" question when the global division
                ' setting is neither UPCJR_Junior nor UPCJR_Beginner, and whenever header and
                ' question are both empty.
                Qd.Kind = 0
        End Select
        ' -
        If Qd.Header <> "" Then
            ' -
            Dim WhereInString As Integer = -1

            ' Each "-PART" match replaces XPartsQ, including the default of 1 set above, so the
            ' number word before the last match wins.
            Do
                ' -
                WhereInString = Qd.Header.IndexOf("-PART", WhereInString + 1)
                ' -
                If WhereInString >= 0 Then
                    ' -
                    Dim WordBefore As String = ModCommon.StringWordBefore(Qd.Header, WhereInString)
                    ' -
                    Dim Val As Integer = ModSt.EnglishTextToValue(WordBefore, True, Nothing)
                    ' -
                    Qd.XPartsQ = Val
                End If
                ' -
            Loop Until WhereInString = -1
            ' -
            For Points As Integer = 0 To 2
                ' The index, not the point value, is stored. If QuesJeopardyBonusMax were 10, a
                ' header starting "20P" would match at Points = 1 and store 1.
                If Qd.Header.StartsWith(CStr((Points + 1) * QuesJeopardyBonusMax) & "P") Then
                    Qd.Points = Points
                End If
            Next
        End If
        ' -
        Return Qd
    End Function


    ''' <summary>
    ''' Sets the kind from the first tag found in the upper-cased header and reads the question-part
    ''' count from a "-PT" tag.
    ''' </summary>
    Public Function QuesHeaderParse_FM(Qd As StructQuesQd) As StructQuesQd
        ' -
        Dim Header As String = Qd.Header.ToUpper
        ' -
        Select Case True
            ' Order decides ties: a header holding both "QUOTE" and "X-CH" gets kind 1.
            Case Header.IndexOf("QUOTE") >= 0
                Qd.Kind = 1
            Case Header.IndexOf("X-CH") >= 0
                Qd.Kind = 2
            Case Header.IndexOf("X-BK") >= 0
                Qd.Kind = 3
            Case Else
                Qd.Kind = 0
        End Select
        ' -
        Dim N As Integer
        ' -
        Dim Where As Integer = Header.IndexOf("-PT")
        ' -
        If Where >= 0 Then
            ' -
            N = Val(Header.Substring(Where - 1, 1))
        Else
            ' Without a "-PT" tag, the question counts as one part. With one, only the single
            ' character just before it is read, so "3-PT" gives 3 and a non-digit gives 0.
            N = 1
        End If
        ' -
        Qd.XPartsQ = N
        ' -
        Return Qd
    End Function

    ''' <summary>
    ''' Uses the organization passed in rather than the global one. An empty header, or a code not
    ''' listed below, returns Qd unchanged.
    ''' </summary>
    Public Function QuesParse(TempOrgcodex As EnumOrgcodex, Qd As StructQuesQd) As StructQuesQd
        ' -
        ' -
        ' ##### Assign these quantities:
        ' -
        Dim QdToReturn As StructQuesQd = Qd
        ' -
        If Qd.Header <> "" Then
            ' -
            Select Case TempOrgcodex

                ' BBB and BBT share a parser; the differences between them appear only in the
                ' point-limit functions.
                Case EnumOrgcodex.BBB, EnumOrgcodex.BBT
                    ' -
                    QdToReturn = QuesParse_BBX(Qd)

                ' AG and PH share the same parsing routine.
                Case EnumOrgcodex.AG, EnumOrgcodex.PH
                    ' -
                    QdToReturn = QuesParse_AG(Qd)
                    ' -
                Case EnumOrgcodex.UPCJR, EnumOrgcodex.UPCSR
                    ' -
                    QdToReturn = QuesParse_UPCI(Qd)

                ' AACS kinds are found only by an exact match of the whole header against each
                ' code.
                Case EnumOrgcodex.AACS
                    ' -
                    QdToReturn = QuesParse_AACS(Qd)

            End Select
            ' -
        End If
        ' -
        Return QdToReturn
        ' -
    End Function

    ' -
    Public Function QuesParse_BBX(Qd As StructQuesQd) As StructQuesQd
        ' -
        ' -
        ' -
        Dim TU_BO As EnumQuesTubo = -1
        ' -1 marks "not yet chosen". It stays on TU_BO for Jeopardy and on BBX_Kind for toss-ups
        ' until the Select below assigns them.
        Dim BBX_Kind As EnumQuesKindBBX = -1
        ' -
        Select Case True
            ' Contains is case-sensitive, so only headers already holding "TOSS-UP" or "BONUS" in
            ' capitals match.
            Case Qd.Header.Contains("TOSS-UP")
                ' -
                TU_BO = EnumQuesTubo.Tossup
            ' The local BoContext only routes into the detailed parsing below; Qd.Kind for a bonus
            ' is set later from the lead-in text.
            Case Qd.Header.Contains("BONUS")
                ' -
                TU_BO = EnumQuesTubo.Bonus
                ' -
                BBX_Kind = EnumQuesKindBBX.BoContext
                ' -
            Case Else
                ' -
                Qd.Kind = EnumQuesKindBBX.Jeopardy
                ' Jeopardy skips all the parsing below, including QuesHeaderParse_BBX, and returns
                ' Qd with only Kind changed.
                BBX_Kind = EnumQuesKindBBX.Jeopardy
                ' -
        End Select
        ' -
        If BBX_Kind <> EnumQuesKindBBX.Jeopardy Then ' -
            ' -
            ' -
            ' ##### Assign these quantiies:
            ' -
            ' -
            Dim Map As StructQuesMap = QuesMap(Qd)
            ' -
            ' -
            ' -
            Qd.Category = EnumQuesCategoryBBX.Uncategorized
            ' -
            If Qd.Question <> "" Then
                ' -
                ' -
                Dim FirstWord1 As String = String.Empty
                ' -
                Dim QuestionBreakAt1 As Integer = Qd.Question.IndexOfAny({"."c, "?"c, "!"c}, 0)
                ' -
                If QuestionBreakAt1 >= 0 Then
                    ' -
                    FirstWord1 = Qd.Question.Substring(0, QuestionBreakAt1).ToUpper
                End If
                ' -
                Select Case TU_BO
                    ' Toss-ups get no kind or category here; only Parts is set for them further
                    ' down.
                    Case EnumQuesTubo.Tossup
                        ' -
                        ' -
                        ' -
                    Case EnumQuesTubo.Bonus
                        ' -
                        Select Case True
                            ' Lead-in phrases are tested in a fixed order and the first match sets
                            ' the kind.
                            Case Map.Leadin.ToUpper.Contains("FROM THE SECTION")
                                ' -
                                Qd.Kind = EnumQuesKindBBX.BoFromTheSection
                            Case Map.Leadin.ToUpper.Contains("MEMORY VERSE")
                                ' -
                                Qd.Kind = EnumQuesKindBBX.BoMemoryVerse
                            Case Map.Leadin.ToUpper.Contains("COMMON PHRASE")
                                ' -
                                Qd.Kind = EnumQuesKindBBX.BoComPhr_NonPhr
                                ' -
                                Qd.Category = EnumQuesCategoryBBX.CommonPhrase
                            ' Both spellings of the nonsense phrase map to the same kind, with a
                            ' category distinct from common phrase.
                            Case Map.Leadin.ToUpper.Contains("NON-SENSE PHRASE") OrElse
                     Map.Leadin.ToUpper.Contains("NONSENSE PHRASE")
                                ' -
                                Qd.Kind = EnumQuesKindBBX.BoComPhr_NonPhr
                                ' -
                                Qd.Category = EnumQuesCategoryBBX.Non_SensePhrase
                            ' An ID bonus is found from the lead-in, or from a question starting
                            ' with the five-point phrase that asks which chapter(s) a thing is in.
                            ' And/Or evaluate every operand here, but the result is the same as
                            ' with short-circuit forms.
                            Case ModCommon.StringContainsAny(Map.Leadin.ToUpper, {"IN WHICH CHAPTER", "CHAPTER ID", "CHAPTER I.D.", "BOOK ID", "BOOK I.D."}) OrElse
                        (Qd.Question.ToUpper.StartsWith(QuesPhraseFor5Points.ToUpper) And
                         (Qd.Question.ToUpper.Contains("CHAPTERS WOULD YOU FIND") Or
                          Qd.Question.ToUpper.Contains("CHAPTER WOULD YOU FIND")))
                                ' -
                                Qd.Kind = EnumQuesKindBBX.BoID
                                ' -
                                Qd.Category = QuesCategoryFromQd(Qd)
                            ' Category stays Uncategorized here, so QuesKindCategory below is the
                            ' only thing that fills it for this kind.
                            Case Map.Leadin.ToUpper.Contains("ABOUT THE WORD")
                                ' -
                                Qd.Kind = EnumQuesKindBBX.BoContext

                            ' When QuesCategoryFromQd gives no category, the kind becomes
                            ' BoFindWhat2. Category is left Uncategorized so QuesKindCategory
                            ' below gets a second try.
                            Case Else
                                ' -
                                Qd.Kind = EnumQuesKindBBX.BoFindWhat
                                ' -
                                Qd.Category = QuesCategoryFromQd(Qd)
                                ' -
                                If Qd.Category = EnumQuesCategoryBBX.Uncategorized Then
                                    ' -
                                    Qd.Kind = EnumQuesKindBBX.BoFindWhat2
                                    ' -
                                    Qd.Category = EnumQuesCategoryBBX.Uncategorized
                                End If
                        End Select
                End Select
                ' -
                ' -
                ' ##### Step 4 ; Parse the question:
                ' -
                Qd.Question = ModCommon.StringReplaceAll(Qd.Question, "----", "--") ' ### NOTE: Diff process if in the quote || paraphrase;
                ' -

                If Qd.Category = EnumQuesCategoryBBX.Uncategorized Then
                    ' -
                    Qd.Category = QuesKindCategory(Qd)
                End If
                ' -
                ' -
                Select Case TU_BO
                    ' -
                    Case EnumQuesTubo.Tossup
                        ' -
                        Qd.Parts = EnumQuesParts.OnePart
                        ' -
                        If Map.Question <> "" AndAlso Map.Question.Contains(" AND, ") = True Then
                            ' -
                            Qd.Parts = EnumQuesParts.TwoPart
                        End If
                        ' -
                    Case EnumQuesTubo.Bonus
                        ' Bonus questions get no part count; toss-ups are one part unless the
                        ' mapped question contains " AND, ".
                        Qd.Parts = EnumQuesParts.None
                        ' -
                End Select
                ' -
            End If
            ' -
            ' -
            ' ##### Here is misc kind of parsing across the string:
            ' -
            Qd = QuesHeaderParse_BBX(Qd)
            ' -
        End If
        ' -
        ' -
        Return Qd
    End Function

    ''' <summary>
    ''' The header gets a single trailing space. Nbr comes from the number after "NUMBER ", and
    ''' points come from an "x POINTS" phrase. The kind comes from the first title followed by "
    ''' QUESTION", then QuesHeaderParse_AG finishes the work.
    ''' </summary>
    Public Function QuesParse_AG(Qd As ModQues.StructQuesQd) As ModQues.StructQuesQd
        ' -
        Qd.Header = (Qd.Header & " ").Trim & " "
        ' -
        Dim N As Integer
        ' Val reads the leading digits after the tag, so "NUMBER 12 ..." gives 12. A missing or
        ' zero number leaves Nbr unchanged.
        Dim I As Integer = Qd.Header.ToUpper.IndexOf("NUMBER ")
        ' -
        If I >= 0 Then
            ' -
            N = Val(Qd.Header.Substring(I + "NUMBER ".Length))
            ' -
            If N > 0 Then Qd.Nbr = N
        End If
        ' -
        For Each Points As EnumQuesPointsAG In [Enum].GetValues(GetType(ModQues.EnumQuesPointsAG))
            ' Each enum name loses its first character, and the rest must be followed by "
            ' POINTS". Values are tried in the order GetValues returns them, and the first match
            ' wins.
            I = Qd.Header.ToUpper.IndexOf(Points.ToString.Substring(1) & " POINTS")
            ' -
            If I >= 0 Then
                ' -
                Qd.Points = Points
                ' -
                Qd.Header = Qd.Header.Substring(I)
                ' The header is cut to start at the points phrase, so text before it, including
                ' "NUMBER n", is gone for the kind search and for QuesHeaderParse_AG.
                Exit For
            End If
        Next
        ' -
        ' ##### Find the correct |kind| ( & | perhaps part )
        ' -
        Qd.Kind = 0
        ' -
        For Each Tipe As EnumQuesKindAG In [Enum].GetValues(GetType(EnumQuesKindAG))
            ' -
            Dim Code As String = QuesKindTitle(Tipe).ToUpper
            ' -
            If Qd.Header.ToUpper.Contains(Code & " QUESTION") Then
                ' -
                Qd.Kind = Tipe
                ' -
                Exit For
            End If
        Next
        ' -
        Qd = QuesHeaderParse_AG(Qd)
        ' -
        Return Qd
    End Function

    ''' <summary>
    ''' UPCI parsing is done entirely by the header helper.
    ''' </summary>
    Public Function QuesParse_UPCI(Qd As StructQuesQd) As StructQuesQd
        ' -
        ' -
        Qd = QuesHeaderParse_UPCI(Qd)
        ' -
        Return Qd
    End Function

    ''' <summary>
    ''' The header must equal a code exactly, case included. If nothing matches, the kind passed in
    ''' is kept.
    ''' </summary>
    Public Function QuesParse_AACS(Qd As StructQuesQd) As StructQuesQd
        ' -
        ' -
        For Each FindKind As EnumQuesKindAACS In [Enum].GetValues(GetType(EnumQuesKindAACS))
            ' -
            If Qd.Header = QuesKindToCode(FindKind) Then
                ' -
                Qd.Kind = FindKind
                ' -
                ' -
                Exit For
            End If
        Next
        ' -
        Return Qd
        ' -
    End Function

    ' -
    Public Function QuesPointsSegsMaxAllowed(Kind As EnumQuesKindBBX) As EnumQuesPointsBBX
        ' -
        Dim PointsMaxAllowed As EnumQuesPointsBBX = 8
        ' -
        Select Case ModCommon.ModInfo.Orgcodex
            ' -
            Case EnumOrgcodex.BBT
                ' -
                Select Case Kind
                    ' For BBT, a memory-verse bonus may reach X40 per segment; every other kind
                    ' keeps the default of 8.
                    Case EnumQuesKindBBX.BoMemoryVerse
                        PointsMaxAllowed = EnumQuesPointsBBX.X40
                End Select
            ' BBB uses 6 for every kind, no matter which one is passed.
            Case EnumOrgcodex.BBB
                ' -
                PointsMaxAllowed = 6
                ' -
        End Select
        ' -
        Return PointsMaxAllowed
    End Function

    ''' <summary>
    ''' The limit is 40 unless the global organization is BBB, which is limited to X30.
    ''' </summary>
    Public Function QuesPointsMaxAllowed() As EnumQuesPointsBBX
        ' -
        Dim PointsMaxAllowed As EnumQuesPointsBBX = 40
        ' -
        Select Case ModCommon.ModInfo.Orgcodex
            ' -
            Case EnumOrgcodex.BBB
                PointsMaxAllowed = EnumQuesPointsBBX.X30
                ' -
        End Select
        ' -
        Return PointsMaxAllowed
        ' -
    End Function

    ' -
    Public Function QuesPointsGet(Qd As StructQuesQd, Map As StructQuesMap) As EnumQuesPointsBBX
        ' -
        ' -
        ' ##### Assign these quantities:
        ' -
        ' -
        Dim PointsFound As EnumQuesPointsBBX
        ' -
        For SegNbr As Integer = 0 To Map.Questions.GetUpperBound(0)
            ' -
            PointsFound += (Map.Questions(SegNbr).Points * Map.Questions(SegNbr).Nans)
            ' -
        Next
        ' -
        Return PointsFound
        ' -
    End Function

End Module
