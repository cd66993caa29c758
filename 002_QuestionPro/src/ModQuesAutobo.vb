' Generates bonus questions from stored question Segs, stored bonus records and word lists.
' QuesJeopardyAutoboGenBonusWithLimits picks a genre kind and category from the batch counters,
' gets a subject from QuesAutoboGenBonusGetSubject and calls QuesAutoboGenBonus. That method loads
' Segs with QuesSegsDbQuery when none are given and hands them to the builder for the kind and
' category. The StructQuesRegulationJeopardy passed ByRef is shared state: its Set.Used and
' Local.Used lists of guids, verse indexes, answers and subjects are checked before a Seg or
' record is taken, and builders record what they take in Local.Used. Builders signal success by
' leaving RefxLow above 0.
Imports System.Data.SQLite
Imports QuestionPro.ModCommon
Imports QuestionPro.ModQues
Imports QuestionPro.ModQuesRegulationJeopardy
Imports QuestionPro.ModSql
Imports QuestionPro.ModSt

Module ModQuesAutobo

#Region "Autobo"

  ''' <summary>
  ''' Returns candidate entries for a bonus kind and category, shuffled by the closing sort, or
  ''' Nothing when no branch finds any. Entrys starts as Nothing, and the category branches grow it
  ''' with ReDim Preserve only on a hit, so an empty search leaves it Nothing. The concordance
  ''' branch instead keeps whatever array SearchKeyEntry's list converts to, which can be empty.
  ''' </summary>
  Public Function QuesAutoboEntry(ByVal Range As StructRange,
                                  ByVal Kind As EnumQuesKindBBX,
                                  ByVal Category As EnumQuesCategoryBBX,
                                  ByVal Points As EnumQuesPointsBBX,
                                  ByVal Difficulty As Integer,
                                  ByVal Subject As String,
                                  ByVal ShowProgress As Boolean) As StructEntry()
    Dim Entrys() As StructEntry
    Dim Listid As EnumListid
    Dim Entrysx As Integer
    Dim RefxBeg As Integer
    Dim RefxEnd As Integer
    Dim RefxIncrement As Integer
    Dim TempEntryx As Integer
    Dim Answerx As Integer
    Dim EntryFound As Boolean

    ' Message 13 is shown while the lists are read and is cleared with message 0 just before
    ' returning.
    UpdateMessage(ShowProgress, 13, False)
    Listid = QuesCategoryListid(Kind, Category)
    Entrys = Nothing

    Select Case Kind

      Case EnumQuesKindBBX.BoConcordance
        ' Each concordance hit gets its Text replaced by the full text of the verse at its first
        ' location, so the entry carries the verse rather than the matched word.
        Entrys = SearchKeyEntry(Range, Subject, False, Nothing, True).ToArray

        For Entryx As Integer = 0 To Entrys.GetUpperBound(0)
          Entrys(Entryx).Text = TextData.Verses(Entrys(Entryx).Locations(0).Refx).Text
          Entrys(Entryx).Random = RandomGet(0, -1)
        Next

      Case EnumQuesKindBBX.BoCategory
        Select Case Category
          Case EnumQuesCategoryBBX.OnceUsed,
               EnumQuesCategoryBBX.TwiceUsed
            ' Difficulty 0 takes the category's own list as read. Any other difficulty pairs
            ' keywords by position instead: it reads every keyword (listid -1) in chronological
            ' order, so array order follows text order.
            If Difficulty = 0 Then
              Entrys = KeywordDbread(Range, Listid, 0, -1, True, EnumSortOrder.None)
            Else
              Dim KeywordEntrys() As StructEntry

              KeywordEntrys = KeywordDbread(Range, CType(-1, EnumListid), 0, -1, True, EnumSortOrder.Chrono)

              ' For each keyword that occurs once, a scan looks for the nearest other keyword
              ' whose occurrence count suits the category: forward for difficulty 1, backward for
              ' difficulty 2. Only those two values set the scan bounds.
              For Keywordx As Integer = 0 To KeywordEntrys.GetUpperBound(0)
                If KeywordEntrys(Keywordx).Occurs = 1 Then
                  Select Case Difficulty
                    Case 1
                      RefxBeg = Keywordx + 1
                      RefxEnd = KeywordEntrys.GetUpperBound(0)
                      RefxIncrement = 1
                    Case 2
                      ' At the first keyword the backward scan starts at -1 with end 0 and step
                      ' -1, so it runs zero times; likewise the forward scan from the last keyword
                      ' starts past its end.
                      RefxBeg = Keywordx - 1
                      RefxEnd = 0
                      RefxIncrement = -1
                  End Select

                  For Nextx As Integer = RefxBeg To RefxEnd Step RefxIncrement
                    ' And binds tighter than Or in VB, so this reads (count 1 and OnceUsed) or
                    ' (count 2 and TwiceUsed). Both sides are always evaluated, since neither
                    ' operator short-circuits.
                    If KeywordEntrys(Nextx).Occurs = 1 And Category = EnumQuesCategoryBBX.OnceUsed Or
                       KeywordEntrys(Nextx).Occurs = 2 And Category = EnumQuesCategoryBBX.TwiceUsed Then
                      Dim Found As Boolean = False

                      Select Case Difficulty
                        Case 1
                          ' The pair counts only when the found keyword's first verse is the same
                          ' verse or the one right after (difficulty 1) or right before
                          ' (difficulty 2). Example: a once-used keyword in verse 100 and the next
                          ' matching keyword in verse 101 give Difference 1, so the pair is kept;
                          ' one in verse 103 gives 3 and is dropped.
                          Dim Difference As Integer = KeywordEntrys(Nextx).Locations(0).Refx - KeywordEntrys(Keywordx).Locations(0).Refx
                          Found = (Difference = 0 Or Difference = 1)
                        Case 2
                          Dim Difference As Integer = KeywordEntrys(Keywordx).Locations(0).Refx - KeywordEntrys(Nextx).Locations(0).Refx
                          Found = (Difference = 0 Or Difference = 1)
                      End Select

                      If Found = True Then
                        ReDim Preserve Entrys(Entrysx)
                        Entrys(Entrysx) = KeywordEntrys(Nextx)
                        ' The kept entry is the neighbouring keyword. TextTag stores the once-used
                        ' keyword's text and Locations(1).Refx stores its verse, so the entry from
                        ' KeywordDbread must have a second Locations slot.
                        Entrys(Entrysx).TextTag = KeywordEntrys(Keywordx).Text
                        Entrys(Entrysx).Locations(1).Refx = KeywordEntrys(Keywordx).Locations(0).Refx
                        Entrysx += 1
                      End If

                      ' The scan leaves on the first keyword with the right count, whether or not
                      ' it was adjacent, so only the nearest candidate is ever tested.
                      Exit For
                    End If
                  Next
                End If
              Next
            End If

          Case EnumQuesCategoryBBX.BeginWith,
               EnumQuesCategoryBBX.EndWith,
               EnumQuesCategoryBBX.Contain
            ' QuesSqlWordgamePattern turns the category and Subject into the word pattern searched
            ' in the concordance.
            Dim Concords() As StructConcord = ConcordDbread(Range, EnumSearchBy.WordxPattern, 0, QuesSqlWordgamePattern(Category, Subject), False)

            If Not Concords Is Nothing Then
              ' TempEntrys is sized for every concordance hit and later trimmed to the number that
              ' passed the common-word filter; if none passed, Entrys is left Nothing.
              Dim TempEntrys(Concords.GetUpperBound(0)) As StructEntry

              For Concordx As Integer = 0 To Concords.GetUpperBound(0)
                If IsCommonWord(TextData.Wordxs(Concords(Concordx).WordxKey).Word) = False Then
                  With TempEntrys(TempEntryx)
                    .Text = TextData.Wordxs(Concords(Concordx).WordxKey).Word
                    ReDim .Locations(0)
                    .Locations(0) = Concords(Concordx).Location
                    .Random = RandomGet(0, -1)
                  End With
                  TempEntryx += 1
                End If
              Next

              If TempEntryx > 0 Then
                ReDim Preserve TempEntrys(TempEntryx - 1)
                Entrys = TempEntrys
              End If
            End If

          Case EnumQuesCategoryBBX.TwoWord,
               EnumQuesCategoryBBX.WordLadder,
               EnumQuesCategoryBBX.WordPyramid
            Entrys = TwowordDbread(Range, New EnumListid() {Listid}, 0, 0, EnumSortOrder.None)

          Case Else
            Dim ManlistEntrys() As StructEntry = ManlistDbread(Range, New EnumListid() {Listid}, EnumSortOrder.None, 0, 0, 0, "", False, False, False, False, False)

            If Not ManlistEntrys Is Nothing Then
              For Each Entry In ManlistEntrys
                ' Each entry is kept unless its category rule rejects it. Numbers drops the text
                ' ONE, Possessives needs Wlen above 1 at the first location, and People drops one
                ' fixed name and any text with an apostrophe.
                EntryFound = True

                Select Case Category
                  Case EnumQuesCategoryBBX.Numbers
                    EntryFound = (Entry.Text <> "ONE")
                  Case EnumQuesCategoryBBX.Possessives
                    EntryFound = (Entry.Locations(0).Wlen > 1)
                  Case EnumQuesCategoryBBX.People
                    EntryFound = (Entry.Text <> "JESUS" And Entry.Text.Contains("'") = False)
                End Select

                If EntryFound = True Then
                  ReDim Preserve Entrys(Answerx)
                  Entrys(Answerx) = Entry
                  Answerx += 1
                End If
              Next
            End If
        End Select
    End Select

    ' Sorting only runs when something was found, since Entrys may still be Nothing here.
    If Not Entrys Is Nothing Then Array.Sort(Entrys, New IComparerSortEntry(EnumSortOrder.Random))

    UpdateMessage(ShowProgress, 0, False)

    Return Entrys
  End Function

  ''' <summary>
  ''' Returns the Segs whose Answer equals Answer and whose guid and verse appear in neither the
  ''' Local nor the Set used lists, as a list that is empty rather than Nothing when nothing
  ''' matches. All four lists must already exist, because Contains is called on each without a
  ''' check.
  ''' </summary>
  Private Function QuesSegsGetFromAnswer(ByVal Segs() As StructQuesSeg, ByVal Answer As String, ByVal RegulationJeopardyBonus As StructQuesRegulationJeopardy) As List(Of StructQuesSeg)
    Dim SegsFromAnswer As New List(Of StructQuesSeg)

    If Not Segs Is Nothing Then
      For Each Seg In Segs
        If Seg.Answer = Answer And
           RegulationJeopardyBonus.Local.Used.Guids.Contains(Seg.Guid) = False And RegulationJeopardyBonus.Local.Used.Refxs.Contains(Seg.Location.Refx) = False And
           RegulationJeopardyBonus.Set.Used.Guids.Contains(Seg.Guid) = False And RegulationJeopardyBonus.Set.Used.Refxs.Contains(Seg.Location.Refx) = False Then
          SegsFromAnswer.Add(Seg)
        End If
      Next
    End If

    Return SegsFromAnswer
  End Function

  ''' <summary>
  ''' Returns the Segs whose question text, parsed by ParseText, contains the word index WordxKey,
  ''' or Nothing when none does. Candidates come from QuesSegsFilter with kind and category -1. That
  ''' call keeps only Segs whose Answer equals the empty subject passed, and drops any whose guid,
  ''' verse or answer is in the Set used lists.
  ''' </summary>
  Private Function QuesSegsGetFromWordxKey(ByVal AllSegs() As StructQuesSeg, ByVal Refx As Integer, ByVal WordxKey As Integer, ByRef RegulationJeopardy As StructQuesRegulationJeopardy) As StructQuesSeg()
    Dim Segs() As StructQuesSeg = Nothing
    Dim Segx As Integer
    Dim RangeChapter As StructRange
    Dim AllChapterSegs() As StructQuesSeg
    Dim Parses() As StructParse

    RangeChapter = New StructRange
    RangeChapter.Type = EnumRangeType.Custom
    RangeChapter.CustomRefxLow = Refx
    RangeChapter.CustomRefxHigh = Refx

    AllChapterSegs = QuesSegsFilter(AllSegs, -1, -1, "", False, RegulationJeopardy)

    For Each Seg In AllChapterSegs
      Dim Temp As String = ""

      Parses = ParseText(Seg.Question, True, 0, False, Temp)

      If ParseWordxIn(Parses, WordxKey) = True Then
        ReDim Preserve Segs(Segx)
        Segs(Segx) = Seg
        Segx += 1
      End If
    Next

    Return Segs
  End Function

  ''' <summary>
  ''' Builds Segs by pairing each once-used keyword with its nearest neighbour of the category's
  ''' occurrence count, as QuesAutoboEntry does, but here difficulty 0 scans forward and 1 scans
  ''' backward. Each result takes the neighbour's first location and text as Location and Answer,
  ''' and the once-used keyword's text as Question. Nothing is returned when no pair qualifies.
  ''' </summary>
  Private Function QuesSegsGetForNextKeyword(ByVal Range As StructRange, ByVal Category As EnumQuesCategoryBBX, ByVal Difficulty As Integer) As StructQuesSeg()
    Dim Segs() As StructQuesSeg = Nothing
    Dim Segx As Integer
    Dim Entrys() As StructEntry
    Dim Entryx As Integer
    Dim Refx As Integer

    Entrys = KeywordDbread(Range, CType(-1, EnumListid), 0, -1, True, EnumSortOrder.Chrono)

    For Entryx = 0 To Entrys.GetUpperBound(0)
      If Entrys(Entryx).Occurs = 1 Then
        Dim RefxBeg As Integer
        Dim RefxEnd As Integer
        Dim RefxIncrement As Integer

        Select Case Difficulty
          Case 0
            RefxBeg = Entryx + 1
            RefxEnd = Entrys.GetUpperBound(0)
            RefxIncrement = 1
          Case 1
            RefxBeg = Entryx - 1
            RefxEnd = 0
            RefxIncrement = -1
        End Select

        For Refx = RefxBeg To RefxEnd Step RefxIncrement
          If Entrys(Refx).Occurs = 1 And Category = EnumQuesCategoryBBX.OnceUsed Or
             Entrys(Refx).Occurs = 2 And Category = EnumQuesCategoryBBX.TwiceUsed Then
            Dim Found As Boolean = False

            Select Case Difficulty
              Case 0
                Dim Difference As Integer = Entrys(Refx).Locations(0).Refx - Entrys(Entryx).Locations(0).Refx
                Found = (Difference = 0 Or Difference = 1)
              Case 1
                Dim Difference As Integer = Entrys(Entryx).Locations(0).Refx - Entrys(Refx).Locations(0).Refx
                Found = (Difference = 0 Or Difference = 1)
            End Select

            If Found = True Then
              ReDim Preserve Segs(Segx)

              With Segs(Segx)
                .Location = Entrys(Refx).Locations(0)
                .Answer = Entrys(Refx).Text
                .Question = Entrys(Entryx).Text
              End With

              Stop

              Segx += 1
            End If

            Exit For
          End If
        Next
      End If
    Next

    Return Segs
  End Function

  ''' <summary>
  ''' Returns True for the concordance kind and, within the category kind, for Acrostic and
  ''' AcrosticFinal; every other combination falls through to the Boolean default False.
  ''' </summary>
  Public Function QuesAutoboGenBonusSubjectRemember(ByVal Kind As EnumQuesKindBBX, ByVal Category As EnumQuesCategoryBBX) As Boolean
    Dim Remember As Boolean

    Select Case Kind
      Case EnumQuesKindBBX.BoConcordance
        Remember = True
      Case EnumQuesKindBBX.BoCategory
        Select Case Category
          Case EnumQuesCategoryBBX.Acrostic,
               EnumQuesCategoryBBX.AcrosticFinal
            Remember = True
        End Select
    End Select

    Return Remember
  End Function

  ''' <summary>
  ''' Builds one bonus of a given kind and category. When AllSegs is Nothing and the kind draws on
  ''' Segs, they are read for the category's list, or with no list filter for the two put-together
  ''' categories, before dispatch. Kinds without a branch below, such as BoTheme, return an empty
  ''' StructQuesQd. RegulationJeopardyBonus is ByRef, so the builders' changes to the used lists
  ''' reach the caller.
  ''' </summary>
  Public Function QuesAutoboGenBonus(ByVal AllAutoboQds() As StructQuesQd, ByVal AllSegs() As StructQuesSeg,
                                     ByVal Kind As EnumQuesKindBBX, ByVal Category As EnumQuesCategoryBBX,
                                     ByVal ShowProgress As Boolean,
                                     ByRef Subject As String,
                                     ByRef RegulationJeopardyBonus As StructQuesRegulationJeopardy) As StructQuesQd
    Dim Qd As New StructQuesQd

    ' The wait cursor is set only when progress is shown, and it is reset on the single path to
    ' the return.
    If ShowProgress = True Then UpdateCursor(True, Cursors.WaitCursor)

    If AllSegs Is Nothing Then
      Select Case Kind
        Case EnumQuesKindBBX.BoCategory,
             EnumQuesKindBBX.BoConcordance
          ' Listid -1 makes QuesSegsDbQuery skip the list filter and match the answer text
          ' instead, which it applies only when Subject is not empty.
          Dim Listid As EnumListid = CType(-1, EnumListid)

          Select Case Category
            Case EnumQuesCategoryBBX.PutTogetherCommonPhrase,
                 EnumQuesCategoryBBX.PutTogetherNonsensePhrase
            Case Else
              Listid = QuesCategoryListid(Kind, Category)
          End Select

          AllSegs = QuesSegsDbQuery(RegulationJeopardyBonus, Listid, Subject, EnumSortOrder.Random)
      End Select
    End If

    Select Case Kind
      Case EnumQuesKindBBX.BoContext,
           EnumQuesKindBBX.BoMemoryVerse
        Qd = QuesAutoboGenBonusFromStatic(AllAutoboQds, Kind, ShowProgress, RegulationJeopardyBonus)

      Case EnumQuesKindBBX.BoConcordance
        Qd = QuesAutoboGenBonusFromSingleSegs(AllSegs, Kind, Category, Subject, ShowProgress, RegulationJeopardyBonus)

      Case EnumQuesKindBBX.BoCategory
        Select Case Category
          Case EnumQuesCategoryBBX.PutTogetherCommonPhrase,
               EnumQuesCategoryBBX.PutTogetherNonsensePhrase
            Qd = QuesAutoboGenBonusFromPutTogethers(AllSegs, Category, ShowProgress, RegulationJeopardyBonus)
          Case Else
            Qd = QuesAutoboGenBonusFromSingleSegs(AllSegs, Kind, Category, Subject, ShowProgress, RegulationJeopardyBonus)
        End Select

      Case EnumQuesKindBBX.BoChapterId
        Qd = QuesAutoboGenBonusDynamicChapterId(AllAutoboQds, Category, ShowProgress, RegulationJeopardyBonus)
    End Select

    If ShowProgress = True Then UpdateCursor(True, Cursors.Default)

    Return Qd
  End Function

  ''' <summary>
  ''' Takes the first unused stored record of the given kind, in the order QuesAutoboQdsFilter
  ''' leaves them. The used check, by guid and by the verses cited in the question, applies only
  ''' when CompetitionType is not 0; otherwise the first record is taken outright. The chosen record
  ''' gets Rating 1 and its guid and verse span go into Local.Used. When none qualifies, an empty
  ''' StructQuesQd is returned.
  ''' </summary>
  Private Function QuesAutoboGenBonusFromStatic(ByVal AllAutoboQds() As StructQuesQd, ByVal Kind As EnumQuesKindBBX, ByVal ShowProgress As Boolean,
                                                ByRef RegulationJeopardyBonus As StructQuesRegulationJeopardy) As StructQuesQd
    Dim AutoboQds() As StructQuesQd
    Dim Qd As New StructQuesQd

    AutoboQds = QuesAutoboQdsFilter(AllAutoboQds, Kind, -1, RegulationJeopardyBonus)

    If Not AutoboQds Is Nothing Then
      For Qdx As Integer = 0 To AutoboQds.Length - 1
        Dim Found As Boolean = True

        If RegulationJeopardyBonus.CompetitionType <> 0 Then
          If RegulationJeopardyBonus.Local.Used.Guids.Contains(AutoboQds(Qdx).Guid) Or
             QuesRefsIn(AutoboQds(Qdx).Question, RegulationJeopardyBonus.Local.Used.Refxs) Or
             RegulationJeopardyBonus.Set.Used.Guids.Contains(AutoboQds(Qdx).Guid) Or
             QuesRefsIn(AutoboQds(Qdx).Question, RegulationJeopardyBonus.Set.Used.Refxs) Then
            Found = False
          End If
        End If

        If Found = True Then
          AutoboQds(Qdx).Rating = 1

          ' Each Local list is filled only if it exists, so a Nothing list is skipped instead of
          ' raising an error.
          If Not RegulationJeopardyBonus.Local.Used.Guids Is Nothing Then RegulationJeopardyBonus.Local.Used.Guids.Add(AutoboQds(Qdx).Guid)
          If Not RegulationJeopardyBonus.Local.Used.Refxs Is Nothing Then
            ' Every verse index in the record's span is recorded; RefxLow 10 and RefxHigh 12 add
            ' 10, 11 and 12.
            For Refx As Integer = AutoboQds(Qdx).RefxLow To AutoboQds(Qdx).RefxHigh
              RegulationJeopardyBonus.Local.Used.Refxs.Add(Refx)
            Next
          End If

          Qd = AutoboQds(Qdx)
          ' Guids is replaced by a new list holding only this record's guid, so the result does
          ' not share a list with the stored record.
          Qd.Guids = New List(Of Guid)
          Qd.Guids.Add(AutoboQds(Qdx).Guid)
          Exit For
        End If
      Next
    End If

    Return Qd
  End Function

  ''' <summary>
  ''' Builds a put-together bonus from two-word phrases chosen at random from the put-together
  ''' records for the range and category list. Each phrase needs a clue Seg for each of its two
  ''' words, and its clues become one numbered part with two answers. Once four answers are
  ''' gathered, the lead-in sentence and the parts are combined. An empty StructQuesQd comes back
  ''' when fewer than two phrases qualify; the Local used lists keep what earlier phrases added.
  ''' </summary>
  Public Function QuesAutoboGenBonusFromPutTogethers(ByVal AllSegs() As StructQuesSeg, ByVal Category As EnumQuesCategoryBBX,
                                                     ByVal ShowProgress As Boolean,
                                                     ByRef RegulationJeopardyBonus As StructQuesRegulationJeopardy) As StructQuesQd
    Dim Qd As New StructQuesQd
    Dim SegsMax As Integer = 4
    Dim SegsFound As Integer
    Dim PutTogetherQuestions As New List(Of String)
    Dim PutTogetherAnswers As New List(Of String)
    Dim Listid As EnumListid = QuesCategoryListid(EnumQuesKindBBX.BoCategory, Category)

    Dim AllPutTogethers As List(Of StructQuesPutTogether) = QuesQwriterPutTogethersDbread(RegulationJeopardyBonus.Range, Listid)
    Dim Randoms() As Integer

    ' IntegerRandomizers gives the order in which indexes into AllPutTogethers are visited.
    Randoms = IntegerRandomizers(AllPutTogethers.Count)

    For Each Randomx As Integer In Randoms
      Dim PutTogether As StructQuesPutTogether = AllPutTogethers(Randomx)
      Dim FoundPutTogether As Boolean = True

      ' A phrase is skipped when any of its words is already a used answer, either locally or in
      ' the set.
      For Each Word In PutTogether.Words.Split(" "c)
        If RegulationJeopardyBonus.Local.Used.Answers.Contains(Word) Or
           RegulationJeopardyBonus.Set.Used.Answers.Contains(Word) Then
          FoundPutTogether = False
          Exit For
        End If
      Next

      If FoundPutTogether = True Then
        Dim PutTogetherSegs As List(Of StructQuesSeg)

        PutTogetherSegs = QuesAutoboPutTogetherGetSegs(AllSegs, PutTogether, 0, RegulationJeopardyBonus)

        ' QuesAutoboPutTogetherGetSegs returns one Seg per word, with placeholders for middle
        ' words, or an empty list when an end word has no clue. A count of exactly 2 therefore
        ' accepts only two-word phrases. Example: a two-word phrase gives 2 and is used; a
        ' three-word phrase gives 3 and is passed over.
        If PutTogetherSegs.Count = 2 Then
          PutTogetherQuestions.Add(PutTogetherSegs(0).Question & "; PLUS, " & PutTogetherSegs(1).Question)

          Dim PutTogetherAnswerThisClue As New List(Of String)

          For PutTogetherAnswerx As Integer = 0 To 1
            RegulationJeopardyBonus.Local.Used.Guids.Add(PutTogetherSegs(PutTogetherAnswerx).Guid)
            RegulationJeopardyBonus.Local.Used.Refxs.Add(PutTogetherSegs(PutTogetherAnswerx).Location.Refx)
            RegulationJeopardyBonus.Local.Used.Answers.Add(PutTogetherSegs(PutTogetherAnswerx).Answer)
            ' Each answer is written as two dashes, the word and its bracketed verse reference.
            ' The pair is joined with a bar here, and the bars become line feeds when the parts
            ' are assembled.
            PutTogetherAnswerThisClue.Add("--" & PutTogetherSegs(PutTogetherAnswerx).Answer & " " &
                                          Brackets(TextData.Verses(PutTogetherSegs(PutTogetherAnswerx).Location.Refx).Ref))
          Next

          PutTogetherAnswers.Add(Join(PutTogetherAnswerThisClue.ToArray, "|"))

          ' SegsFound counts answers, two per phrase, so the bonus is finished after the second
          ' accepted phrase.
          SegsFound += PutTogetherSegs.Count

          If SegsFound = SegsMax Then
            Dim Segs As String = String.Empty
            Dim Segx As Integer = 0
            Dim Question As String

            For QuestionAnswerx = 0 To PutTogetherQuestions.Count - 1
              StringAddDelim(Segs, vbLf)
              ' Parts are numbered by answer pairs. The first phrase becomes 1-2., with its two
              ' clues joined by "; PLUS, " and ending in a question mark, followed by one answer
              ' line per word. The second phrase becomes 3-4. in the same form.
              Segs &= CStr(Segx + 1) & "-" & CStr(Segx + 2) & ". " & PutTogetherQuestions(QuestionAnswerx) & "?" & vbLf &
                      PutTogetherAnswers(QuestionAnswerx).Replace("|", vbLf)
              Segx += 2
            Next

            Question = String.Empty

            Select Case Category
              Case EnumQuesCategoryBBX.PutTogetherCommonPhrase
                Question = "Combine these words to get a common phrase."
              Case EnumQuesCategoryBBX.PutTogetherNonsensePhrase
                Question = "Combine these words to get a nonsense phrase."
            End Select

            Question &= vbLf

            Qd.Answer = "AUTO BONUS"
            Qd.Kind = EnumQuesKindBBX.BoCategory
            Qd.Category = Category
            Qd.Rating = 1
            Qd.Question = Question & Segs

            ' RefHighLow is given the finished question text together with RefxLow and RefxHigh;
            ' callers treat RefxLow above 0 as a completed bonus.
            RefHighLow(Nothing, Qd.Question, Qd.RefxLow, Qd.RefxHigh)
            Exit For
          End If
        End If
      End If
    Next

    Return Qd
  End Function

  ''' <summary>
  ''' Narrows AllSegs to those fitting the kind, category and Subject, then assembles them with
  ''' PopQues True, so every part must have question text. The assembled result is kept only if
  ''' RefxLow came out above 0; otherwise an empty StructQuesQd is returned.
  ''' </summary>
  Private Function QuesAutoboGenBonusFromSingleSegs(ByVal AllSegs() As StructQuesSeg, ByVal Kind As EnumQuesKindBBX, ByVal Category As EnumQuesCategoryBBX,
                                                    ByRef Subject As String,
                                                    ByVal ShowProgress As Boolean,
                                                    ByRef RegulationJeopardy As StructQuesRegulationJeopardy) As StructQuesQd
    Dim Qd As New StructQuesQd
    Dim Segs() As StructQuesSeg

    Segs = QuesSegsFilter(AllSegs, Kind, Category, Subject, ShowProgress, RegulationJeopardy)

    If Not Segs Is Nothing Then
      Dim NewQd As StructQuesQd = QuesAutoboGenBonusFromSingleSegsAssembleToQd(Kind, Category, Subject, True, False, "", False, ShowProgress, Segs, RegulationJeopardy)
      If NewQd.RefxLow > 0 Then Qd = NewQd
    End If

    Return Qd
  End Function

  ''' <summary>
  ''' Makes up to 10 assembly attempts, or 20 for WordLadder, each through the assembler for the
  ''' category. The first attempt that returns any parts becomes the result. Segs is ByRef, so Used
  ''' flags set by an attempt that returned nothing stay set. Before the next attempt the whole
  ''' array gets fresh Random values and is reshuffled, and that attempt draws from what is left.
  ''' </summary>
  Public Function QuesAutoboGenBonusFromSingleSegsAssembleToQd(ByVal Kind As EnumQuesKindBBX, ByVal Category As EnumQuesCategoryBBX,
                                                               ByVal Subject As String, ByVal PopQues As Boolean, ByVal ReplaceSeg As Boolean, ByVal ReplaceSegTarget As String, ByVal UseAllRemainingSegs As Boolean,
                                                               ByVal ShowProgress As Boolean,
                                                               ByRef Segs() As StructQuesSeg, ByRef RegulationJeopardyBonus As StructQuesRegulationJeopardy) As StructQuesQd
    Dim Qd As New StructQuesQd

    If Not Segs Is Nothing Then
      Dim SegsTempMax As Integer = 10

      If Category = EnumQuesCategoryBBX.WordLadder Then SegsTempMax = 20

      For LoopCount As Integer = 1 To SegsTempMax
        Dim AutoboSegs As New List(Of StructQuesSeg)

        Select Case Category
          Case EnumQuesCategoryBBX.TwoWord,
               EnumQuesCategoryBBX.WordLadder,
               EnumQuesCategoryBBX.WordPyramid
            AutoboSegs = QuesAutoboGenBonusFromSingleSegsAssembleTwoWord(Kind, Category, Subject, True, False, "", UseAllRemainingSegs, Segs, ShowProgress, RegulationJeopardyBonus)
          Case EnumQuesCategoryBBX.BuildA
            AutoboSegs = QuesAutoboGenBonusFromSingleSegsAssembleBuildA(Kind, Category, Segs, ShowProgress, RegulationJeopardyBonus)
          Case Else
            AutoboSegs = QuesAutoboGenBonusFromSingleSegsAssembleOthers(Kind, Category, Subject, True, False, "", UseAllRemainingSegs, Segs, ShowProgress, RegulationJeopardyBonus)
        End Select

        If AutoboSegs.Count > 0 Then
          Qd.Guids = New List(Of Guid)
          Qd.Kind = Kind
          Qd.Category = Category
          ' Category -1 means no category was chosen; it is stored as 0.
          If Qd.Category = -1 Then Qd.Category = 0
          ' AddTo gets fresh used lists and records the subject, if any, alongside the guids
          ' gathered below.
          QuesRegulationJeopardyUsedInit(Qd.AddTo)
          If Subject <> "" Then Qd.AddTo.Subjects.Add(Subject)

          Dim AnswerCount As Integer = 0

          For Each AutoboSeg In AutoboSegs
            ' Merged two-word Segs from QuesSegsFilterForTwoword leave Guid unset and carry both
            ' source guids in Guids, so those are copied instead.
            If AutoboSeg.Guid <> GuidNull Then
              Qd.Guids.Add(AutoboSeg.Guid)
            Else
              Qd.Guids.AddRange(AutoboSeg.Guids)
            End If

            ' Each part is numbered by how many answers it holds, counted as two-dash markers.
            ' Example: a first part with two answers gets 1-2. and moves AnswerCount to 2; a
            ' following part with one answer gets 3. with no range suffix.
            Dim ThisIndexCount As Integer = IndexOfCount(AutoboSeg.Answer, "--")
            Dim IndexCountString As String = String.Empty

            If ThisIndexCount > 1 Then IndexCountString = "-" & CStr(AnswerCount + ThisIndexCount)

            Qd.Question &= vbLf & (AnswerCount + 1).ToString & IndexCountString & ". " & AutoboSeg.Question & vbLf & AutoboSeg.Answer
            AnswerCount += ThisIndexCount
          Next

          ' Each part line begins with a line feed, so the lead-in from QuesAutoboLeadin sits on
          ' its own line above the parts.
          Qd.Question = QuesAutoboLeadin(Qd, Subject) & Qd.Question

          Qd.Rating = 1
          RefHighLow(Nothing, Qd.Question, Qd.RefxLow, Qd.RefxHigh)
          Exit For
        Else
          For Segx As Integer = 0 To Segs.Length - 1
            Segs(Segx).Random = RandomGet(0, -1)
          Next

          Array.Sort(Segs, New IComparerSortQuesSeg(EnumSortOrder.Random))
        End If
      Next
    End If

    Return Qd
  End Function

  ''' <summary>
  ''' Picks up to two unused merged two-word Segs. Each becomes a part whose two questions are
  ''' joined by "; AND, " and whose two answers sit on separate lines. A pair is refused when either
  ''' word's verse or answer is already used, in the set or locally, or when both words come from
  ''' the same verse. Two pairs (four answers), or one pair when ReplaceSeg is True, fill the
  ''' result. With fewer, the result stays empty, but the chosen Segs stay marked Used and their
  ''' verses, guids and answers stay in Local.Used.
  ''' </summary>
  Public Function QuesAutoboGenBonusFromSingleSegsAssembleTwoWord(ByVal Kind As EnumQuesKindBBX, ByVal Category As EnumQuesCategoryBBX,
                                                                  ByVal Subject As String,
                                                                  ByVal PopQues As Boolean, ByVal ReplaceSeg As Boolean, ByVal ReplaceSegTarget As String, ByVal UseAllRemainingSegs As Boolean,
                                                                  ByRef Segs() As StructQuesSeg, ByVal ShowProgress As Boolean,
                                                                  ByRef RegulationJeopardyBonus As StructQuesRegulationJeopardy) As List(Of StructQuesSeg)
    Dim AutoboSegs As New List(Of StructQuesSeg)
    ' This local counter shares its name with the IndexOfCount helper and hides it within this
    ' method; it counts answers, two per pair.
    Dim IndexOfCount As Integer = 0
    Dim FoundSegs As New List(Of StructQuesSeg)

    For Segx As Integer = 0 To Segs.GetUpperBound(0)
      If Segs(Segx).Used = False Then
        Dim FoundSeg As Boolean = True

        For Refx As Integer = 0 To 1
          If RegulationJeopardyBonus.Set.Used.Refxs.Contains(Segs(Segx).Locations(Refx).Refx) Or
                RegulationJeopardyBonus.Set.Used.Answers.Contains(Segs(Segx).Answers(Refx)) Or
                RegulationJeopardyBonus.Local.Used.Refxs.Contains(Segs(Segx).Locations(Refx).Refx) Or
                RegulationJeopardyBonus.Local.Used.Answers.Contains(Segs(Segx).Answers(Refx)) Then
            FoundSeg = False
            Exit For
          End If
        Next

        ' Both words of a pair must come from different verses.
        If Segs(Segx).Locations(0).Refx = Segs(Segx).Locations(1).Refx Then FoundSeg = False

        If FoundSeg = True Then
          Dim AutoboSeg As New StructQuesSeg

          AutoboSeg = Segs(Segx)
          AutoboSeg.Question = Segs(Segx).Questions(0) & "; AND, " & Segs(Segx).Questions(1) & "?"

          For AnswerRefx As Integer = 0 To 1
            ' With PopQues False, the stored question texts in the ByRef Segs array are cleared
            ' once they are used; QuesAutoboGenBonusFromSingleSegsAssembleToQd passes True.
            If PopQues = False Then Segs(Segx).Questions(AnswerRefx) = ""
            StringAddDelim(AutoboSeg.Answer, vbLf)
            AutoboSeg.Answer &= "--" & Segs(Segx).Answers(AnswerRefx) & " " & Brackets(TextData.Verses(Segs(Segx).Locations(AnswerRefx).Refx).Ref)
            RegulationJeopardyBonus.Local.Used.Refxs.Add(Segs(Segx).Locations(AnswerRefx).Refx)
          Next

          FoundSegs.Add(AutoboSeg)

          RegulationJeopardyBonus.Local.Used.Guids.AddRange(Segs(Segx).Guids)
          RegulationJeopardyBonus.Local.Used.Answers.AddRange(Segs(Segx).Answers)

          Segs(Segx).Used = True
          IndexOfCount += 2
          If IndexOfCount = 4 Or ReplaceSeg = True Then
            AutoboSegs = FoundSegs
            Exit For
          End If
        End If
      End If
    Next Segx

    Return AutoboSegs
  End Function

  ''' <summary>
  ''' Builds a four-link chain of answers for the BuildA category: a starting word, then three words
  ''' each reached from the previous answer through the DropLetter, AddLetter,
  ''' WordsOneLetterDifferent or Anagrams two-word lists. Up to 10 attempts are made, each with
  ''' cleared Local used lists and a fresh shuffle of the two-word entries. Only a full chain of
  ''' four is returned; otherwise the list is empty.
  ''' </summary>
  Public Function QuesAutoboGenBonusFromSingleSegsAssembleBuildA(ByVal Kind As EnumQuesKindBBX, ByVal Category As EnumQuesCategoryBBX, ByRef Segs() As StructQuesSeg, ByVal ShowProgress As Boolean, ByRef RegulationJeopardyBonus As StructQuesRegulationJeopardy) As List(Of StructQuesSeg)
    Dim AutoboSegs As New List(Of StructQuesSeg)
    Dim TwowordLists() As EnumListid = {EnumListid.WordsOneLetterDifferent, EnumListid.Anagrams, EnumListid.DropLetter, EnumListid.AddLetter}
    Dim TwowordEntrys() As StructEntry = TwowordDbread(RegulationJeopardyBonus.Range, TwowordLists, 0, 0, EnumSortOrder.None)
    Dim SegsMax As Integer = 4
    Dim BonusTries As Integer = 1

    Do
      QuesRegulationJeopardyUsedInit(RegulationJeopardyBonus.Local.Used)

      For Entryx As Integer = 0 To TwowordEntrys.Length - 1
        TwowordEntrys(Entryx).Random = RandomGet(0, -1)
      Next Entryx

      Array.Sort(TwowordEntrys, New IComparerSortEntry(EnumSortOrder.Random))

      Dim AutoboBuildASegs As New List(Of StructQuesSeg)
      Dim UsedWordxs As New List(Of Integer)
      ' Leadx and LastListid have no initializer, so in VB they keep the values the previous
      ' attempt left. AutoboBuildASegs and UsedWordxs are rebuilt on each pass because they are
      ' created with New.
      Dim Leadx As Integer
      Dim LastListid As EnumListid

      For Segx As Integer = 1 To SegsMax
        If QuesAutoboGenBonusFromSingleSegsAssembleBuildAGet(Segs, TwowordEntrys, RegulationJeopardyBonus, Leadx, LastListid, UsedWordxs, AutoboBuildASegs) = False Then Exit For
      Next

      If AutoboBuildASegs.Count = SegsMax Then
        AutoboSegs.AddRange(AutoboBuildASegs)
        Exit Do
      End If

      BonusTries += 1
    Loop Until BonusTries > 10

    Return AutoboSegs
  End Function

  ''' <summary>
  ''' Adds the next link of the BuildA chain to FoundSegs. The first two links may only come from
  ''' DropLetter or AddLetter entries, and later links from any of the four lists. No link may use
  ''' the same list as the one before it, or an entry text already used as an answer. The first link
  ''' takes an entry's own word with "Start with:". Later links need an entry whose first word is
  ''' the previous answer (Leadx) and whose second word is new to the chain, and they take that
  ''' second word.
  ''' </summary>
  Private Function QuesAutoboGenBonusFromSingleSegsAssembleBuildAGet(ByVal Segs() As StructQuesSeg, ByVal Entrys() As StructEntry,
                                                                    ByRef RegulationJeopardyBonus As StructQuesRegulationJeopardy, ByRef Leadx As Integer, ByRef LastListid As EnumListid, ByRef UsedWordxs As List(Of Integer), ByRef FoundSegs As List(Of StructQuesSeg)) As Boolean
    Dim FoundSeg As Boolean

    For Each Entry In Entrys
      Dim Leadin As String = String.Empty
      Dim Answer As String = String.Empty
      Dim OkToLookLaterInList As Boolean = False

      If FoundSegs.Count < 2 Then
        Select Case Entry.Listid
          Case EnumListid.DropLetter,
               EnumListid.AddLetter
            OkToLookLaterInList = True
        End Select
      Else : OkToLookLaterInList = True
      End If

      If OkToLookLaterInList = True And
         Entry.Listid <> LastListid And
         RegulationJeopardyBonus.Local.Used.Answers.Contains(Entry.Text) = False And RegulationJeopardyBonus.Set.Used.Answers.Contains(Entry.Text) = False Then
        If FoundSegs.Count = 0 Then
          Leadin = "Start with:"
          Answer = TextData.Wordxs(Entry.WordxKey).Word
          FoundSeg = True
        Else
          ' Example: if the previous answer's index is Leadx, a DropLetter entry whose WordxKey is
          ' Leadx leads to its XWordxKey word with the lead-in "Drop a letter:".
          If Entry.WordxKey = Leadx And UsedWordxs.Contains(Entry.XWordxKey) = False Then
            Select Case Entry.Listid
              Case EnumListid.DropLetter : Leadin = "Drop a letter:"
              Case EnumListid.AddLetter : Leadin = "Add a letter:"
              Case EnumListid.WordsOneLetterDifferent : Leadin = "Change a letter:"
              Case EnumListid.Anagrams : Leadin = "Rearrange the letters: "
            End Select

            Answer = TextData.Wordxs(Entry.XWordxKey).Word
            FoundSeg = True
          End If
        End If

        If FoundSeg = True Then
          Dim Segs2 As List(Of StructQuesSeg)

          ' A Seg answering the chosen word must exist and be unused; the first such Seg becomes
          ' the link.
          Segs2 = QuesSegsGetFromAnswer(Segs, Answer, RegulationJeopardyBonus)

          If Segs2.Count > 0 Then
            Dim Seg As New StructQuesSeg

            Seg = Segs2(0)
            RegulationJeopardyBonus.Local.Used.Guids.Add(Seg.Guid)
            RegulationJeopardyBonus.Local.Used.Refxs.Add(Seg.Location.Refx)
            RegulationJeopardyBonus.Local.Used.Answers.Add(Seg.Answer)
            Seg.Question = Leadin & " " & Seg.Question
            Seg.Answer = "--" & Seg.Answer & " " & Brackets(TextData.Verses(Seg.Location.Refx).Ref)
            FoundSegs.Add(Seg)

            ' The chosen answer becomes the word the next link must start from, and it is recorded
            ' so that no later link can pick it as its second word.
            Leadx = ModSt.WordWordx(Answer)
            UsedWordxs.Add(Leadx)
            LastListid = Entry.Listid

            Exit For
          End If
        End If
      End If
    Next Entry

    ' FoundSeg turns True as soon as a word is chosen, even if no Seg answers it, and stays True
    ' while other entries are tried. A True return therefore does not prove a link was added; the
    ' caller's count of FoundSegs decides success.
    Return FoundSeg
  End Function

  ''' <summary>
  ''' Picks unused Segs in array order until four answers are gathered, or takes the first one when
  ''' ReplaceSeg is True, applying the category's rule for which Seg may come next. Local.Used.Refxs
  ''' and Answers are cleared at the start of each call, but guids are not. Every chosen Seg is
  ''' marked Used in the ByRef array and recorded in Local.Used. The result stays empty unless the
  ''' count is reached, while the Used marks made on the way remain.
  ''' </summary>
  Public Function QuesAutoboGenBonusFromSingleSegsAssembleOthers(ByVal Kind As EnumQuesKindBBX, ByVal Category As EnumQuesCategoryBBX, ByVal Subject As String, ByVal PopQues As Boolean, ByVal ReplaceSeg As Boolean, ByVal ReplaceSegTarget As String, ByVal UseAllRemainingSegs As Boolean, ByRef Segs() As StructQuesSeg, ByVal ShowProgress As Boolean, ByRef RegulationJeopardyBonus As StructQuesRegulationJeopardy) As List(Of StructQuesSeg)
    Dim AutoboSegs As New List(Of StructQuesSeg)
    Dim SegsFound As Integer
    Dim FoundSegs As New List(Of StructQuesSeg)

    UpdateMessage(ShowProgress, 12, False)
    SegsFound = 0
    RegulationJeopardyBonus.Local.Used.Refxs = New List(Of Integer)
    RegulationJeopardyBonus.Local.Used.Answers = New List(Of String)

    For Segx As Integer = 0 To Segs.GetUpperBound(0)
      If Segs(Segx).Used = False Then
        ' A Seg whose verse or answer is already used, locally or in the set, falls into this
        ' empty branch and is skipped; each list is checked only if it exists.
        If (RegulationJeopardyBonus.Local.Used.Refxs IsNot Nothing AndAlso RegulationJeopardyBonus.Local.Used.Refxs.Contains(Segs(Segx).Location.Refx)) Or
           (RegulationJeopardyBonus.Local.Used.Answers IsNot Nothing AndAlso RegulationJeopardyBonus.Local.Used.Answers.Contains(Segs(Segx).Answer)) Or
           (RegulationJeopardyBonus.Set.Used.Refxs IsNot Nothing AndAlso RegulationJeopardyBonus.Set.Used.Refxs.Contains(Segs(Segx).Location.Refx)) Or
           (RegulationJeopardyBonus.Set.Used.Answers IsNot Nothing AndAlso RegulationJeopardyBonus.Set.Used.Answers.Contains(Segs(Segx).Answer)) Then

        Else
          Dim Leadin As String = String.Empty
          Dim Answer As String = String.Empty
          Dim SelectCategory As Boolean = False
          Dim SegReplaced As Boolean = False
          Dim Queston As String = String.Empty

          Select Case Category
            ' Category -1 accepts any Seg.
            Case -1
              SelectCategory = True

            Case EnumQuesCategoryBBX.OnceUsed,
                 EnumQuesCategoryBBX.TwiceUsed
              ' For once-used and twice-used categories, the Seg's stored question becomes the
              ' part's question.
              Queston = Segs(Segx).Question
              SelectCategory = True

            Case EnumQuesCategoryBBX.Abc,
                 EnumQuesCategoryBBX.Acrostic,
                 EnumQuesCategoryBBX.AcrosticFinal
              ' For AcrosticFinal, once there is one part per letter of Subject, the next unused
              ' Seg is rewritten in the caller's array as the final part. Its answer becomes the
              ' Subject word, its location becomes that word's first concordance hit, and its
              ' question becomes "What final answer do you get". A three-letter subject gives
              ' three letter parts plus this one, which reaches the count of four.
              If Category = EnumQuesCategoryBBX.AcrosticFinal And FoundSegs.Count = Subject.Length Then
                Queston = "What final answer do you get"
                Dim Wordx As Integer = WordWordx(Subject)
                Dim Concords() As StructConcord = ConcordDbread(RegulationJeopardyBonus.Range, EnumSearchBy.WordxKey, Wordx, "", False)
                If Not Concords Is Nothing Then
                  With Segs(Segx)
                    .Answer = TextData.Wordxs(Wordx).Word
                    .Location = Concords(0).Location
                  End With
                  SegReplaced = True
                End If
              Else
                ' The wanted letter is Subject's character at the position equal to the number of
                ' parts found so far; ReplaceSegTarget, when given, overrides it. Example: Subject
                ' ABCD with two parts found asks for an answer starting with C.
                Dim TargetLetter As String = Subject.Substring(FoundSegs.Count, 1)

                If ReplaceSegTarget <> "" Then TargetLetter = ReplaceSegTarget

                SelectCategory = (Segs(Segx).Answer.Substring(0, 1) = TargetLetter)
              End If

            ' For ChainLink, the first answer must start with Subject's letter, or with the first
            ' character of ReplaceSegTarget, whose second character, if present, is then the
            ' required last letter. Each later answer must start with the last letter of the
            ' previous answer once its dashes and bracketed reference are stripped. Example:
            ' --STONE [ref] reduces to STONE, so the next answer must start with E.
            Case EnumQuesCategoryBBX.ChainLink
              Dim TargetLetter As String = String.Empty
              Dim TargetLetter2 As String = String.Empty

              If FoundSegs.Count = 0 Then
                TargetLetter = Subject.Substring(0, 1)
                If ReplaceSegTarget <> "" Then
                  TargetLetter = ReplaceSegTarget.Substring(0, 1)
                  If ReplaceSegTarget.Length > 1 Then TargetLetter2 = ReplaceSegTarget.Substring(1, 1)
                End If
              Else
                TargetLetter = FoundSegs(FoundSegs.Count - 1).Answer
                TargetLetter = TargetLetter.Replace("--", "")
                TargetLetter = BracketsDelete("[]", TargetLetter, "", 0, -1, False).Trim
                TargetLetter = TargetLetter.Substring(TargetLetter.Length - 1)
              End If

              SelectCategory = Segs(Segx).Answer.StartsWith(TargetLetter)

              If TargetLetter2 <> "" AndAlso Segs(Segx).Answer.EndsWith(TargetLetter2) = False Then SelectCategory = False

            ' For WordLadder, any Seg starts the ladder; each later answer must differ by one
            ' letter from the previous one, stripped the same way as for ChainLink.
            Case EnumQuesCategoryBBX.WordLadder
              If FoundSegs.Count = 0 Then
                SelectCategory = True
              Else
                Dim Word1 As String = FoundSegs(FoundSegs.Count - 1).Answer
                Word1 = Word1.Replace("--", "")
                Word1 = BracketsDelete("[]", Word1, "", 0, -1, False).Trim
                If ModSt.WordsAreOneLetterDifferent(Word1, Segs(Segx).Answer) Then SelectCategory = True
              End If

            ' This case covers every category whose enum value lies between Alliteration and
            ' RainbowMiracle inclusive; the Seg qualifies when its Listids hold the category's
            ' list.
            Case EnumQuesCategoryBBX.Alliteration To EnumQuesCategoryBBX.RainbowMiracle
              Dim Keywordx As EnumListid = ModQues.QuesCategoryListid(Kind, Category)
              If Segs(Segx).Listids.Contains(Keywordx) Then SelectCategory = True

            Case EnumQuesCategoryBBX.BeginWith,
                 EnumQuesCategoryBBX.EndWith,
                 EnumQuesCategoryBBX.Contain
              ' The answer must be a single word longer than Subject. Example with Subject AR:
              ' HEART qualifies for Contain, while ARK starts with AR and so qualifies only for
              ' BeginWith.
              If Segs(Segx).Answer.Length > Subject.Length And
                 Segs(Segx).Answer.Contains(" ") = False Then
                Select Case Category
                  Case EnumQuesCategoryBBX.BeginWith
                    SelectCategory = Segs(Segx).Answer.StartsWith(Subject)
                  Case EnumQuesCategoryBBX.EndWith
                    SelectCategory = Segs(Segx).Answer.EndsWith(Subject)
                  Case EnumQuesCategoryBBX.Contain
                    SelectCategory = Segs(Segx).Answer.Contains(Subject) And
                                     Segs(Segx).Answer.StartsWith(Subject) = False And Segs(Segx).Answer.EndsWith(Subject) = False
                End Select
              End If

            Case Else
              SelectCategory = True
          End Select

          If SelectCategory = True Or SegReplaced = True Then
            ' With PopQues True a part needs question text. The Seg's own question is used unless
            ' a category rule already set one, and a Seg with no question text is not taken.
            If PopQues = True And Queston = "" Then Queston = Segs(Segx).Question
            If PopQues = False Or Queston <> "" Then
              ' Every form of the answer returned by WordGetAllPossibleForms goes into
              ' Local.Used.Answers, so later parts cannot reuse a variant of the same word.
              Dim Temp As List(Of String) = WordGetAllPossibleForms(Segs(Segx).Answer)

              If RegulationJeopardyBonus.Local.Used.Guids IsNot Nothing Then RegulationJeopardyBonus.Local.Used.Guids.Add(Segs(Segx).Guid)
              If RegulationJeopardyBonus.Local.Used.Refxs IsNot Nothing Then RegulationJeopardyBonus.Local.Used.Refxs.Add(Segs(Segx).Location.Refx)
              If RegulationJeopardyBonus.Local.Used.Answers IsNot Nothing Then RegulationJeopardyBonus.Local.Used.Answers.AddRange(Temp)
              If Queston <> "" Then Queston &= "?"
              Leadin = Queston

              Dim AnswerToCheck As String = Segs(Segx).Answer

              ' Answers keep their case for the concordance kind and are upper-cased for every
              ' other kind.
              Select Case Kind
                Case EnumQuesKindBBX.BoConcordance
                Case Else
                  AnswerToCheck = AnswerToCheck.ToUpper
              End Select

              Answer = "--" & AnswerToCheck & " " & Brackets(TextData.Verses(Segs(Segx).Location.Refx).Ref)
            End If
          End If

          If Answer <> "" And (PopQues = False Or Leadin <> "") Then
            Dim Seg As New StructQuesSeg

            Seg = Segs(Segx)
            Seg.Question = Leadin
            Seg.Answer = Answer
            FoundSegs.Add(Seg)
            Segs(Segx).Used = True

            ' Here IndexOfCount is the helper, counting two-dash markers in the answer; each
            ' answer built above has one, so this counts parts.
            SegsFound += IndexOfCount(Answer, "--")
            If SegsFound = 4 Or ReplaceSeg = True Then
              AutoboSegs = FoundSegs
              Exit For
            End If
          End If
        End If
      End If
    Next Segx

    UpdateMessage(ShowProgress, 0, False)

    Return AutoboSegs
  End Function

  ''' <summary>
  ''' Combines stored records of a kind and category (-1 for any category) into one bonus whose
  ''' parts total four answers, numbered in order under a kind-specific lead-in. A record is skipped
  ''' if its mapped answers are already used, except for the memory-verse and chapter-id kinds. It
  ''' is also skipped if a verse it cites is used while LimitUse is on, or, for BBT memory verses in
  ''' competition, if its section was already chosen. Finally, a record is skipped if its answers
  ''' would push the total past four.
  ''' </summary>
  Private Function QuesAutoboGenBonusFromMultiSegs(ByVal AllAutoboQds() As StructQuesQd, ByVal AllSegs() As StructQuesSeg,
                                                   ByVal Kind As EnumQuesKindBBX, ByVal Category As EnumQuesCategoryBBX, ByVal TargetCategory As EnumQuesCategoryBBX,
                                                   ByVal ShowProgress As Boolean,
                                                   ByRef RegulationJeopardy As StructQuesRegulationJeopardy) As StructQuesQd
    Dim Qd As New StructQuesQd
    Dim AutoboQds() As StructQuesQd

    AutoboQds = QuesAutoboQdsFilter(AllAutoboQds, Kind, Category, RegulationJeopardy)

    If Not AutoboQds Is Nothing Then
      Dim LimitUse As Boolean = True

      Select Case Kind
        Case EnumQuesKindBBX.BoMemoryVerse
          ' For memory verses under BBB, verse reuse is neither checked nor recorded.
          If ModCommon.ModInfo.Orgcodex = EnumOrgcodex.BBB Then LimitUse = False
      End Select

      Dim SegAnswersUsed As Boolean = False

      Select Case Kind
        Case EnumQuesKindBBX.BoMemoryVerse,
             EnumQuesKindBBX.BoChapterId
        Case Else
          SegAnswersUsed = True
      End Select

      Dim SegsMax As Integer = QuesPointsSegsMaxAllowed(Kind)
      Dim PointsEach As Integer = 5

      If ModCommon.ModInfo.Orgcodex = EnumOrgcodex.BBT And Kind = EnumQuesKindBBX.BoMemoryVerse Then PointsEach = 10

      Dim SegsWanted As Integer = 4
      Dim SegsFound As Integer = 0
      Dim AutoboSegsFound As Integer = 0
      Dim ChapteridsFound As New List(Of Integer)
      Dim Question As String = String.Empty

      For Each AutoboQd In AutoboQds
        If RegulationJeopardy.Local.Used.Guids.Contains(AutoboQd.Guid) = False And AutoboQd.Category = TargetCategory Or TargetCategory = -1 Then
          Dim Answers As Integer = IndexOfCount(AutoboQd.Question, "--")
          Dim ThisSegUsed As Boolean = True

          Dim Map As StructQuesMap = QuesMap(AutoboQd)
          Dim ChapteridFound As Integer = SectionFind(AutoboQd.RefxLow)

          If SegAnswersUsed = True Then
            For Each Answer In Map.Answers
              If RegulationJeopardy.Local.Used.Answers.Contains(Answer.Edit) Or
                 (RegulationJeopardy.Set.Used.Answers IsNot Nothing AndAlso RegulationJeopardy.Set.Used.Answers.Contains(Answer.Edit)) Then
                ThisSegUsed = False
                Exit For
              End If
            Next
          End If

          If RegulationJeopardy.CompetitionType <> 0 Then
            Select Case ModCommon.ModInfo.Orgcodex
              Case EnumOrgcodex.BBT
                Select Case Kind
                  Case EnumQuesKindBBX.BoMemoryVerse
                    If ChapteridsFound.Contains(ChapteridFound) Then ThisSegUsed = False
                End Select
            End Select
          End If

          Dim Refxs As List(Of Integer) = RefxsGet(AutoboQd.Question)

          If LimitUse = True Then
            If Refxs.Count > 0 Then
              For Each Refx In Refxs
                If RegulationJeopardy.Local.Used.Refxs.Contains(Refx) Or
                   RegulationJeopardy.Set.Used.Refxs.Contains(Refx) Then
                  ThisSegUsed = False
                End If
              Next
            End If
          End If

          If ThisSegUsed = True Then
            Dim Segs As Integer = IndexOfCount(AutoboQd.Question, "--")

            If ThisSegUsed = True And
               SegsWanted >= 0 And SegsFound + Segs <= SegsWanted Then
              StringAddDelim(Question, vbLf)
              Question &= (SegsFound + 1).ToString

              If Segs > 1 Then
                Question &= "-" & (SegsFound + Segs).ToString
              End If

              Question &= ". "

              Select Case Kind
                Case EnumQuesKindBBX.BoChapterId
                  Select Case TargetCategory
                    Case EnumQuesCategoryBBX.WordInChapters,
                         EnumQuesCategoryBBX.PhraseInChapters
                      Dim Answers2 As Integer = IndexOfCount(AutoboQd.Question, "--")

                      ' The chapter question's wording depends on the answer count. One answer
                      ' gives "In which chapter would you find", 2 to 8 give "In which N
                      ' chapters", and more than 8 ask for 8 of the N chapters.
                      Select Case Answers2
                        Case 1
                          Question &= "In which chapter would you find"
                        Case 2 To 8
                          Question &= "In which " & Answers2.ToString & " chapters would you find"
                        Case Else
                          Question &= "What are 8 of the " & Answers2.ToString & " chapters in which you would find"
                      End Select

                      Question &= " "
                  End Select

                  Select Case TargetCategory
                    Case EnumQuesCategoryBBX.WordInChapters : Question &= "the word "
                    Case EnumQuesCategoryBBX.PhraseInChapters : Question &= "the phrase "
                  End Select
              End Select

              Question &= AutoboQd.Question

              If LimitUse Then RegulationJeopardy.Local.Used.Refxs.AddRange(Refxs)

              RegulationJeopardy.Local.Used.Guids.Add(AutoboQd.Guid)
              ChapteridsFound.Add(ChapteridFound)

              If SegAnswersUsed Then
                For Each Answer In Map.Answers
                  RegulationJeopardy.Local.Used.Answers.Add(Answer.Edit)
                Next

                ' For a record whose text starts with Excluding, the text before the first comma
                ' is also marked as used, with that word removed, trimmed and upper-cased.
                ' Example: "Excluding grace, ..." adds GRACE.
                If AutoboQd.Question.StartsWith("Excluding") Then
                  Dim Temp() As String = AutoboQd.Question.Split(","c)

                  If Temp.Length > 1 Then
                    Dim Temp2 As String = Temp(0)

                    Temp2 = Temp2.Replace("Excluding", "")
                    Temp2 = Temp2.Trim
                    RegulationJeopardy.Local.Used.Answers.Add(Temp2.ToUpper)
                  End If
                End If
              End If

              Select Case Kind
                Case EnumQuesKindBBX.BoMemoryVerse
                  Category = EnumQuesCategoryBBX.None
              End Select

              AutoboSegsFound += 1
              SegsFound += Segs
              Dim Points As EnumQuesPointsBBX

              ' Points follow from the answers gathered: SegsFound * 2 - 4 with PointsEach 10,
              ' otherwise SegsFound - 4. Four answers therefore give 4 or 0, stored as
              ' EnumQuesPointsBBX.
              If PointsEach = 10 Then
                Points = SegsFound * 2 - 4
              Else
                Points = SegsFound - 4
              End If

              ' The bonus is completed only when the parts add up to exactly four answers. The
              ' lead-in depends on the kind and Orgcodex, and kinds without a matching case get
              ' none.
              If SegsWanted > 0 And SegsFound = SegsWanted Then
                Dim Leadin As String = String.Empty

                Select Case Kind
                  Case EnumQuesKindBBX.BoMemoryVerse
                    Select Case ModCommon.ModInfo.Orgcodex
                      Case EnumOrgcodex.BBT
                        Leadin = "Give the following memory " & ModCommon.StringPlural(AutoboSegsFound, "verse", "verses") & ", for 10 points each quoted segment, or 5 points if close:" & vbLf
                      Case EnumOrgcodex.BBB
                        Leadin = "Quote the following memory " & ModCommon.StringPlural(AutoboSegsFound, "verse", "verses") & ", for 5 points each segment:" & vbLf
                    End Select
                  Case EnumQuesKindBBX.BoChapterId
                    Select Case TargetCategory
                      Case Else
                        Leadin = "For 5 points each:" & vbLf
                    End Select
                End Select

                Qd.Guids = New List(Of Guid)
                Qd.Answer = "AUTO BONUS"
                Qd.Kind = Kind
                Qd.Category = Category
                Qd.Points = Points
                Qd.Rating = 1
                Qd.Question = Leadin & Question

                RefHighLow(Nothing, Qd.Question, Qd.RefxLow, Qd.RefxHigh)
                Exit For
              End If
            End If
          End If
        End If
      Next AutoboQd

      ' If RefxLow is still 0, no bonus was built. The record that came first after filtering is
      ' then found by Key in AllAutoboQds and its UsedCount raised; arrays are reference types, so
      ' the caller sees the change in later Used-order sorts.
      If Qd.RefxLow = 0 Then
        Dim FirstKey As Integer = AutoboQds(0).Key
        Dim Index As Integer = Array.FindIndex(AllAutoboQds, Function(F) F.Key = FirstKey)

        If Index >= 0 Then AllAutoboQds(Index).UsedCount += 1
      End If
    End If

    Return Qd
  End Function

  ''' <summary>
  ''' Builds a chapter-identification bonus of four answers for one category. Verse uses verse
  ''' openings, OnceUsed and TwiceUsed use words found once or twice in the range, AllWords uses
  ''' sets of three words sharing a chapter, and WordInChapters and PhraseInChapters use stored
  ''' records. Parts are collected until four answers are found or the category runs out. They are
  ''' written with * placeholders, sorted alphabetically and then numbered under a "For 5 points
  ''' each" header. Only a full set of four fills the result.
  ''' </summary>
  Private Function QuesAutoboGenBonusDynamicChapterId(ByVal AllAutoboQds() As StructQuesQd, ByVal Category As EnumQuesCategoryBBX, ByVal ShowMessageFlag As Boolean, ByRef RegulationJeopardy As StructQuesRegulationJeopardy) As StructQuesQd
    Dim Qd As New StructQuesQd
    Dim ChapteridRefxs() As Integer = RangeChapterxs(RegulationJeopardy.Range)
    Dim MaxRefxs As Integer
    Dim ChapteridRefxsMax As Integer
    Dim NumverseKeywords() As StructEntry
    Dim Verses() As StructTextData.StructVerse
    Dim Segs() As StructQuesQd
    Dim NumberOfRefxs As Integer
    Dim FoundRefxs As Integer
    Dim ProgressCount As Integer
    Dim UsedCount As Integer
    Dim ChapterKey As Integer

    Select Case ChapteridRefxs.Length
      Case 1, 2
      Case 3, 4
        MaxRefxs = 2
      Case Else
        MaxRefxs = 3
    End Select

    ChapteridRefxsMax = RangeChaptersMax(RegulationJeopardy.Range)
    NumverseKeywords = Nothing
    Verses = Nothing
    Segs = Nothing

    Select Case Category
      Case EnumQuesCategoryBBX.Verse
        Verses = VerseDbread(RegulationJeopardy.Range, Nothing, True)
        NumberOfRefxs = ArrayMax(Verses)
      Case EnumQuesCategoryBBX.OnceUsed,
           EnumQuesCategoryBBX.TwiceUsed
        NumverseKeywords = KeywordDbread(RegulationJeopardy.Range, QuesCategoryListid(-1, Category), 0, 0, True, CType(-1, EnumSortOrder))
        NumberOfRefxs = ArrayMax(NumverseKeywords)
      Case EnumQuesCategoryBBX.AllWords
        NumverseKeywords = KeywordDbread(RegulationJeopardy.Range, EnumListid.Keywords2, 0, 0, False, EnumSortOrder.Random)
        NumberOfRefxs = ArrayMax(NumverseKeywords)
      Case EnumQuesCategoryBBX.WordInChapters,
           EnumQuesCategoryBBX.PhraseInChapters
        Segs = QuesAutoboQdsFilter(AllAutoboQds, EnumQuesKindBBX.BoChapterId, Category, RegulationJeopardy)
        If Not Segs Is Nothing Then NumberOfRefxs = ArrayMax(Segs)
    End Select

    ' When NumberOfRefxs from ArrayMax is not above 0, nothing is built and an empty StructQuesQd
    ' is returned.
    If NumberOfRefxs > 0 Then
      If ShowMessageFlag = True Then UpdateMessage(True, 5, False)

      Dim UsedWords As New List(Of String)
      Dim Qds As New List(Of StructQuesQd)
      Dim UsedSegguids As New List(Of Guid)
      Dim FoundChapterKeys As New List(Of Integer)
      Dim MaxGroups As Integer = 3

      ' MaxGroups is 3, or RangeChaptersMax when that is smaller. For Verse, FoundChapterKeys is
      ' cleared each time it reaches that size, so each run of MaxGroups picks comes from
      ' different chapters. Example: with RangeChaptersMax 2, every two consecutive picks within a
      ' run come from different chapters.
      If ChapteridRefxsMax < MaxGroups Then MaxGroups = ChapteridRefxsMax

      Do Until FoundRefxs = 4
        Dim NoSegs As Boolean = False
        Dim Qd2 As New StructQuesQd

        Select Case Category
          Case EnumQuesCategoryBBX.Verse
            Dim NumverseText As String = String.Empty
            Dim NumverseFoundx As Integer
            Dim Versex As Integer
            Dim Parses() As StructParse

            Do
              ' RandomGetUsed draws a verse index and is given Set.Used.ChapterIdRefxs. The verse
              ' is taken only if its chapter is not in the current group and its JumpBeg lies
              ' between 1 and 10.
              Versex = RandomGetUsed(1, Verses.GetUpperBound(0), RegulationJeopardy.Set.Used.ChapterIdRefxs, -1)

              If (FoundChapterKeys.Contains(Verses(Versex).ChapterKey) = False AndAlso Verses(Versex).JumpBeg > 0) And Verses(Versex).JumpBeg <= 10 Then
                ' The part's clue is the verse's opening words, taken with ParseText and
                ' ParsesJoin using a limit of 10 and followed by an ellipsis. Its answer is the
                ' chapter's full name with the verse reference.
                Parses = ParseText(Verses(Versex).Text, True, 10, False, "")
                NumverseText = ParsesJoin(Parses, 1, 10, False, False)
                FoundChapterKeys.Add(TextData.Verses(Verses(Versex).Key).ChapterKey)
                NumverseFoundx = Verses(Versex).Key

                If FoundChapterKeys.Count = MaxGroups Then FoundChapterKeys.Clear()

                Exit Do
              End If
            Loop

            Qd2.Question = "*. " & NumverseText & "..."
            Qd2.Answer = "--" & ChapterxFormat(TextData.Verses(NumverseFoundx).ChapterKey, 0, EnumRefStyle.Full) & "  " & RefxRefBracket(NumverseFoundx)
            Qd2.Chapterx = TextData.Verses(NumverseFoundx).ChapterKey
            FoundRefxs += 1

          Case EnumQuesCategoryBBX.OnceUsed,
               EnumQuesCategoryBBX.TwiceUsed
            Select Case Category
              Case EnumQuesCategoryBBX.OnceUsed : UsedCount = 1
              Case EnumQuesCategoryBBX.TwiceUsed : UsedCount = 2
            End Select

            ' Genrex equals UsedCount: one answer for once-used words and two for twice-used
            ' words.
            Dim Genrex As Integer = UsedCount
            Dim BatchKey As Integer = 0
            Dim OtherThan As String = String.Empty
            Dim Wordx As Integer
            Dim Concords As New List(Of StructConcord)

            Do
              Dim Index As Integer
              Dim WordConcords() As StructConcord

              ' Keywords are drawn at random until one not yet used in this bonus has exactly
              ' UsedCount concordance hits; with two hits, they must lie in different chapters.
              Index = RandomGetUsed(0, NumverseKeywords.GetUpperBound(0), RegulationJeopardy.Set.Used.ChapterIdRefxs, -1)
              Wordx = NumverseKeywords(Index).WordxKey

              If UsedWords.Contains(TextData.Wordxs(Wordx).Word) = False Then
                WordConcords = ConcordDbread(RegulationJeopardy.Range, EnumSearchBy.WordxKey, Wordx, "", False)

                If Not WordConcords Is Nothing AndAlso WordConcords.Length = UsedCount Then
                  Dim OkToAdd As Boolean = True

                  If WordConcords.Length = 2 AndAlso TextData.Verses(WordConcords(0).Location.Refx).ChapterKey = TextData.Verses(WordConcords(1).Location.Refx).ChapterKey Then
                    OkToAdd = False
                  End If

                  If OkToAdd Then
                    If Genrex = 1 And WordConcords.Length > 1 Then
                      Dim OtherConcordx As Integer = RandomGet(0, 1)
                      BatchKey = TextData.Verses(WordConcords(OtherConcordx).Location.Refx).ChapterKey
                      OtherThan = ", other than {" & TextData.Chapters(BatchKey).Full & "}"

                      For Concordbx As Integer = 0 To WordConcords.Length - 1
                        If Concordbx <> OtherConcordx Then Concords.Add(WordConcords(Concordbx))
                      Next Concordbx
                    Else
                      Concords.AddRange(WordConcords)
                    End If
                    Exit Do
                  End If
                End If
              End If
            Loop

            ' A twice-used word makes a *-* part with one answer line per chapter and adds two to
            ' FoundRefxs; a once-used word makes a * part and adds one.
            If Concords.Count = Genrex Then
              UsedWords.Add(TextData.Wordxs(Wordx).Word)
              Qd2.Question = "*"
              If Genrex > 1 Then Qd2.Question &= "-*"
              Qd2.Question &= ". " & TextData.Wordxs(Wordx).Word.Trim & OtherThan
              Qd2.BatchKey = BatchKey

              For Each Concord In Concords
                StringAddDelim(Qd2.Answer, vbLf)
                Qd2.Answer &= "--" & ChapterxFormat(TextData.Verses(Concord.Location.Refx).ChapterKey, 0, EnumRefStyle.Full) & "  " & RefxRefBracket(Concord.Location.Refx)
                Qd2.Chapterx = TextData.Verses(Concord.Location.Refx).ChapterKey
              Next Concord

              FoundRefxs += Genrex
            Else
              Exit Do
            End If

          Case EnumQuesCategoryBBX.AllWords
            Dim Words As New List(Of String)
            Dim WordRefxs As New List(Of Integer)

            ' For AllWords, the first usable keyword fixes the chapter, taken from one of its
            ' first two locations at random; only location 0 is used when location 1 has Refx 0.
            ' Later keywords join when either of their first two locations falls in that chapter.
            ' Three words make one part, answered by the chapter and the first word's verse; fewer
            ' words end the search.
            For Entryx As Integer = 0 To NumverseKeywords.Length - 1
              If UsedWords.Contains(NumverseKeywords(Entryx).Text) = False And ModQues.IsSafeWord(NumverseKeywords(Entryx).Text) Then
                If Words.Count = 0 Then
                  Dim MaxLocations As Integer = 0

                  For Locx As Integer = 0 To 1
                    If NumverseKeywords(Entryx).Locations(Locx).Refx > 0 Then MaxLocations = Locx
                  Next Locx

                  Dim Locationx As Integer = RandomGet(0, MaxLocations)

                  Words.Add(NumverseKeywords(Entryx).Text)
                  WordRefxs.Add(NumverseKeywords(Entryx).Locations(Locationx).Refx)
                  ChapterKey = TextData.Verses(NumverseKeywords(Entryx).Locations(Locationx).Refx).ChapterKey
                Else
                  For Locx As Integer = 0 To 1
                    Dim TestChapterx As Integer = TextData.Verses(NumverseKeywords(Entryx).Locations(Locx).Refx).ChapterKey

                    If TestChapterx = ChapterKey Then
                      Words.Add(NumverseKeywords(Entryx).Text)
                      WordRefxs.Add(NumverseKeywords(Entryx).Locations(Locx).Refx)
                      Exit For
                    End If
                  Next Locx

                  If Words.Count = 3 Then Exit For
                End If
              End If

              If Words.Count = 3 Then Exit For
            Next Entryx

            If Words.Count = 3 Then
              FoundRefxs += 1

              Dim WordList As String = String.Empty

              For Placex As Integer = 0 To Words.Count - 1
                StringAddDelim(WordList, ", ")
                WordList &= Words(Placex)
                UsedWords.Add(Words(Placex))
              Next Placex

              Qd2.Question = "*. " & WordList
              Qd2.Answer = "--" & ChapterxFormat(ChapterKey, 0, EnumRefStyle.Full) & "  " & RefxRefBracket(WordRefxs(0))
              Qd2.Chapterx = ChapterKey
            Else
              NoSegs = True
            End If

          Case EnumQuesCategoryBBX.WordInChapters,
               EnumQuesCategoryBBX.PhraseInChapters
            ' Stored records are used only when there are at least four. Each pick is random and
            ' must not repeat a keyword, which is the question text before the first delimiter
            ' passed to DelimFirst. It must also fit within the answers still needed to reach
            ' four.
            If Not Segs.Length < 4 Then
              Dim UsedKeywords As New List(Of String)

              Do
                Dim Segx As Integer
                Dim KeywordUsed As String
                Dim KeywordLoc As Integer

                Segx = RandomGetUsed(0, Segs.GetUpperBound(0), RegulationJeopardy.Set.Used.ChapterIdRefxs, -1)
                KeywordUsed = String.Empty
                KeywordLoc = DelimFirst(Segs(Segx).Question, {",", "?", vbLf, vbLf})

                If KeywordLoc >= 0 Then KeywordUsed = Segs(Segx).Question.Substring(0, KeywordLoc)

                If UsedKeywords.Contains(KeywordUsed) = False Then
                  Dim Segments As Integer = IndexOfCount(Segs(Segx).Question, "--")
                  Dim SegsMax As Integer = Segments

                  If Segments = SegsMax And FoundRefxs + SegsMax <= 4 Then
                    Dim SegQuestion As String = Segs(Segx).Question
                    Dim SegText As String = ", other than "

                    ' A record containing ", other than {Chapter}" keeps that clause only when the
                    ' named chapter's first verse is inside the range; then the braces are removed
                    ' and the chapter is stored as BatchKey. Otherwise the clause is cut out.
                    If SegQuestion.Contains(SegText) And SegQuestion.Contains("{") Then
                      Dim SegQuestion2a As String
                      Dim SegQuestion2b As String
                      Dim ChapterxNotUsed As Integer

                      SegQuestion2a = String.Empty
                      SegQuestion2b = BracketsDelete("{}", SegQuestion, SegQuestion2a, 0, -1, False)
                      SegQuestion2a = SegQuestion2a.Replace("{", "").Replace("}", "")

                      ChapterxNotUsed = ChapterChapterx(SegQuestion2a)

                      If RangeRefxIn(RegulationJeopardy.Range, TextData.Chapters(ChapterxNotUsed).RefxLow, False, False) = False Then
                        SegQuestion = SegQuestion2b
                        SegQuestion = SegQuestion.Replace(SegText, "")
                        SegQuestion = SegQuestion.Replace(" ?", "")
                      Else
                        SegQuestion = SegQuestion.Replace("{", "").Replace("}", "")
                        Segs(Segx).BatchKey = ChapterxNotUsed
                      End If

                      Segs(Segx).Question = SegQuestion
                    End If

                    UsedKeywords.Add(KeywordUsed)
                    ' QuesMap splits the record into question and answer pieces. The part shows
                    ' the first question piece and one line per answer piece, and its chapter
                    ' comes from the first answer.
                    Dim Parses2 As StructQuesMap = QuesMap(Segs(Segx))

                    Qd2.Question = "*"

                    If Segments > 1 Then
                      Qd2.Question &= "-*"
                    End If

                    Qd2.Question &= ". " & Parses2.Pars(Parses2.Questions(0).ParX).Text

                    For Each Answer In Parses2.Answers
                      StringAddDelim(Qd2.Answer, vbLf)
                      Qd2.Answer &= Parses2.Pars(Answer.ParX).Text
                    Next Answer

                    Qd2.Chapterx = ChapterChapterx(Parses2.Answers(0).Edit)
                    Qd2.BatchKey = Segs(Segx).BatchKey
                    FoundRefxs += Segments
                    UsedSegguids.Add(Segs(Segx).Guid)
                    Exit Do
                  End If
                End If

                ' The search gives up once Set.Used.ChapterIdRefxs holds as many entries as there
                ' are records.
                If RegulationJeopardy.Set.Used.ChapterIdRefxs.Count = Segs.Length Then
                  NoSegs = True
                  Exit Do
                End If
              Loop
            Else
              NoSegs = True
            End If
        End Select

        ' A category that cannot supply another part ends the collection with fewer than four
        ' answers, and no bonus is filled below.
        If NoSegs = True Then Exit Do
        Qds.Add(Qd2)
      Loop

      Dim Total As String = "For 5 points each, i"
      Dim ChapterCount As Integer = 1

      ' Only TwiceUsed says chapters in the header. AllWords has its own wording, and the other
      ' categories end with words, phrases or the lower-cased category title.
      Select Case Category
        Case EnumQuesCategoryBBX.TwiceUsed : ChapterCount = 2
      End Select

      Select Case Category
        Case EnumQuesCategoryBBX.AllWords : Total &= "n which chapter would you find all of the following words"
        Case Else
          Total &= "n which " & ModCommon.StringPlural(ChapterCount, "chapter", "chapters") & " would you find the following"

          Select Case Category
            Case EnumQuesCategoryBBX.WordInChapters : Total &= " words"
            Case EnumQuesCategoryBBX.PhraseInChapters : Total &= " phrases"
            Case Else : Total &= " " & QuesCategoryTitle(ModCommon.EnumOrgcodex.BBT, EnumQuesKindBBX.BoChapterId, Category, True, False).ToLower
          End Select
      End Select

      Total &= ":"
      Dim Questions As New List(Of String)

      Questions.Add(Total)

      Dim Segs2() As StructQuesQd = Qds.ToArray

      Array.Sort(Segs2, New IComparerSortQuesQd(EnumSortOrder.Alpha))

      Dim Counter As Integer = 1

      ' After the alphabetical sort, the placeholders are numbered in order: a *-* part spans as
      ' many numbers as it has answers, and a * part takes one. Example: parts with 2, 1 and 1
      ' answers become 1-2., 3. and 4. The loop variable is a copy of the structure, so Segs2
      ' itself keeps the placeholders.
      For Each Seg In Segs2
        If Seg.Question.Contains("*-*") Then
          Dim Groups As Integer = IndexOfCount(Seg.Answer, "--")

          Seg.Question = Seg.Question.Replace("*-*", Counter.ToString & "-" & (Counter + Groups - 1).ToString)
          Counter += Groups
        Else
          Seg.Question = Seg.Question.Replace("*.", Counter.ToString & ".")
          Counter += 1
        End If

        Questions.Add(Seg.Question)
        Questions.Add(Seg.Answer)

        If ShowMessageFlag = True Then
          ProgressCount += 1
          UpdateProgress(True, ProgressCount, FoundRefxs, FoundRefxs.ToString & " segments found")
        End If
      Next

      If ShowMessageFlag = True Then
        UpdateProgress(True, 0, 0, "")
        UpdateMessage(True, 0, False)
      End If

      If FoundRefxs = 4 Then
        Qd.Guids = New List(Of Guid)
        Qd.Answer = "AUTO BONUS"
        Qd.Kind = EnumQuesKindBBX.BoChapterId
        Qd.Category = Category
        Qd.Question = Join(Questions.ToArray, vbLf)
        Qd.Rating = 1

        RefHighLow(Nothing, Qd.Question, Qd.RefxLow, Qd.RefxHigh)
        ' Guids of the stored records used go into Set.Used.Guids, not Local, so they are excluded
        ' for the rest of the set.
        RegulationJeopardy.Set.Used.Guids.AddRange(UsedSegguids)
      End If
    End If

    Return Qd
  End Function

  ''' <summary>
  ''' Chooses the subject a bonus is built around. For concordance, it visits the distinct words of
  ''' the range's concordance in random order and takes the first that occurs at least four times,
  ''' is not common, passes IsSafeWord and is not already a subject. Letter categories get generated
  ''' letters, acrostics get a word of fixed length, and any other category gets its title. An empty
  ''' string means nothing suitable was found.
  ''' </summary>
  Private Function QuesAutoboGenBonusGetSubject(ByVal Kind As EnumQuesKindBBX, ByVal Category As EnumQuesCategoryBBX, ByRef RegulationJeopardy As StructQuesRegulationJeopardy) As String
    Dim Subject As String = String.Empty
    Dim SubjectLength As Integer
    Dim Tries As Integer

    Select Case Kind
      Case EnumQuesKindBBX.BoConcordance
        Dim Concords() As StructConcord

        Concords = ConcordDbread(RegulationJeopardy.Range, EnumSearchBy.Concord, 0, "", False)

        If Not Concords Is Nothing Then
          Dim Wordxs As New List(Of Integer)

          For Each Concord In Concords
            If Wordxs.Contains(Concord.WordxKey) = False Then
              Wordxs.Add(Concord.WordxKey)
            End If
          Next

          Dim Randoms() As Integer = IntegerRandomizers(Wordxs.Count)

          For Each RandomWordx In Randoms
            Dim Wordx As Integer = Wordxs(RandomWordx)

            If TextData.Wordxs(Wordx).Occurs >= 4 And
               IsCommonWord(TextData.Wordxs(Wordx).Word) = False And
               ModQues.IsSafeWord(TextData.Wordxs(Wordx).Word) And
               RegulationJeopardy.Set.Used.Subjects.Contains(TextData.Wordxs(Wordx).Word) = False Then
              Subject = TextData.Wordxs(Wordx).Word
              Exit For
            End If
          Next
        End If

      Case Else
        Select Case Category
          Case EnumQuesCategoryBBX.BeginWith,
               EnumQuesCategoryBBX.EndWith,
               EnumQuesCategoryBBX.Contain
            Dim Refxs() As Integer = RangeRefxs(RegulationJeopardy.Range, False)

            ' Whether the range's first and last verses share a chapter decides what
            ' QuesWordSubjectGet receives: {1} for a single chapter, {1, 1, 2, 2} otherwise.
            If TextData.Verses(Refxs(0)).ChapterKey = TextData.Verses(Refxs(Refxs.Length - 1)).ChapterKey Then
              Subject = QuesWordSubjectGet(ModQues.QuesWordSubjectBegs, {1})
            Else
              Subject = QuesWordSubjectGet(ModQues.QuesWordSubjectBegs, {1, 1, 2, 2})
            End If
          Case EnumQuesCategoryBBX.Abc
            Dim Letters As String = String.Empty

            ' Builds four consecutive capital letters from a random start between 1 and 22 above
            ' code 64 (A to V), stepping over X. Example: start 22 gives V and W, then X is
            ' skipped for Y, then Z, giving VWYZ. A letter past Z would be dropped, and the loop
            ' draws again until four letters result.
            Do Until Letters.Length = 4
              Letters = ""

              Dim StartLetter As Integer = RandomGet(1, 22)
              Dim Skip As Integer = 0

              For Letterx As Integer = 0 To 3
                Dim Charx As Integer = 64 + StartLetter + Letterx

                If Chr(Charx + Skip) = "X" Then Skip += 1
                If Chr(Charx + Skip) <= "Z" Then Letters &= Chr(Charx + Skip)
              Next
            Loop

            Subject = Letters
          Case EnumQuesCategoryBBX.ChainLink
            Dim Charx As Integer

            Do
              ' Picks a random capital letter from A to Z and redraws when it is X.
              Charx = RandomGet(1, 26) + 64
              If Chr(Charx) <> "X" Then
                Subject = Chr(Charx)
                Exit Do
              End If
            Loop
          Case EnumQuesCategoryBBX.Acrostic,
               EnumQuesCategoryBBX.AcrosticFinal
            ' Acrostic subjects are four letters long, AcrosticFinal subjects three.
            Select Case Category
              Case EnumQuesCategoryBBX.Acrostic : SubjectLength = 4
              Case EnumQuesCategoryBBX.AcrosticFinal : SubjectLength = 3
            End Select

            ' The first choice is a manual-list entry of exactly that length, from the lists
            ' ListidsForOrgcodex gives for the current Orgcodex, with no spaces, apostrophes or
            ' hyphens, and not already a subject.
            Dim Listids As List(Of EnumListid) = ListidsForOrgcodex(ModCommon.ModInfo.Orgcodex, False, False, False, False, True, False, False, False)
            Dim Entrys() As StructEntry = ManlistDbread(RegulationJeopardy.Range, Listids.ToArray, EnumSortOrder.Random, 0, 0, 0, "", False, False, False, False, False)

            If Not Entrys Is Nothing Then
              For Each Entry In Entrys
                If Entry.Text.Contains(" ") Or Entry.Text.Contains("'") Or Entry.Text.Contains("-") Or RegulationJeopardy.Set.Used.Subjects.Contains(Entry.Text) Then Continue For

                If Entry.Text.Length = SubjectLength Then
                  Subject = Entry.Text
                  Exit For
                End If
              Next
            End If

            If Subject = "" Then
              ' The next choice is a keyword with spaces, apostrophes and hyphens removed; those
              ' removals change only the loop copy of the entry.
              Entrys = KeywordDbread(RegulationJeopardy.Range, CType(-1, EnumListid), 0, 0, False, EnumSortOrder.Random)

              If Not Entrys Is Nothing Then
                For Each Entry In Entrys
                  Entry.Text = Entry.Text.Replace(" ", "")
                  Entry.Text = Entry.Text.Replace("'", "")
                  Entry.Text = Entry.Text.Replace("-", "")

                  If Entry.Text.Length = SubjectLength Then
                    Subject = Entry.Text
                    Exit For
                  End If
                Next
              End If

              If Subject = "" Then
                Dim Concords() As StructConcord

                ' The last choice is a random concordance word of the right length that is not
                ' common. The search stops after as many draws as there are concordance entries
                ' and leaves Subject empty if none fits.
                Concords = ConcordDbread(RegulationJeopardy.Range, EnumSearchBy.Concord, 0, "", False)

                If Not Concords Is Nothing Then
                  Do
                    Dim Index As Integer

                    Index = RandomGet(0, Concords.Length - 1)
                    If IsCommonWord(TextData.Wordxs(Concords(Index).WordxKey).Word) = False And TextData.Wordxs(Concords(Index).WordxKey).Word.Length = SubjectLength Then
                      Subject = TextData.Wordxs(Concords(Index).WordxKey).Word
                      Exit Do
                    End If
                    Tries += 1
                    If Tries = Concords.Length Then Exit Do
                  Loop
                End If
              End If
            End If
          Case Else
            Subject = ModQues.QuesCategoryTitle(ModCommon.ModInfo.Orgcodex, Kind, Category, True, False)
        End Select
    End Select

    Return Subject
  End Function

  ''' <summary>
  ''' Builds the lead-in sentence for a Seg-based bonus from its kind, category and subject, picking
  ''' one of several phrasings at random where alternatives exist. It ends with ", for 5 points
  ''' each:" unless a category changes that tail. Kinds other than concordance and category get only
  ''' the tail.
  ''' </summary>
  Public Function QuesAutoboLeadin(ByVal Qd As StructQuesQd, ByVal Subject As String) As String
    Dim Leadin As String = String.Empty
    Dim Leadin2 As String = ", for 5 points each:"
    Dim Category As EnumQuesCategoryBBX
    Dim SubjectWord As String

    Select Case Qd.Kind
      Case EnumQuesKindBBX.BoConcordance
        ' The choice of word or words follows the number of spaces in Subject plus one; a two-word
        ' subject with one space gives "the words".
        SubjectWord = " the " & ModCommon.StringPlural(ModCommon.IndexOfCount(Subject, " ") + 1, "word", "words") & " "

        Select Case ModCommon.RandomGet(0, 2)
          Case 0
            Leadin = "Answer about" & SubjectWord & ModCommon.Quotes(Subject)
          Case 1
            Leadin = "Your answers will be about" & SubjectWord & ModCommon.Quotes(Subject)
          Case 2
            Leadin = "This bonus is about" & SubjectWord & ModCommon.Quotes(Subject)
        End Select

      Case EnumQuesKindBBX.BoCategory
        Category = CType(Qd.Category, EnumQuesCategoryBBX)

        Select Case Category
          Case EnumQuesCategoryBBX.PutTogetherCommonPhrase,
               EnumQuesCategoryBBX.PutTogether
            Leadin = "Put these words together to get"
            Leadin2 = " "
          Case EnumQuesCategoryBBX.Acrostic
            Leadin = "Your answers will form the acrostic " & ModCommon.Quotes(Subject)

            Select Case ModCommon.ModInfo.Orgcodex
              Case EnumOrgcodex.BBB
                Leadin &= ", spelled " & ModCommon.StringLetterDividers(Subject)
            End Select
          Case EnumQuesCategoryBBX.AcrosticFinal
            Leadin = "Put the first letter of each answer together to get an acrostic final answer"
          Case EnumQuesCategoryBBX.Abc
            Leadin = "A-B-C bonus "

            Select Case ModCommon.ModInfo.Orgcodex
              Case EnumOrgcodex.BBB
                Leadin &= "using the letters " & ModCommon.StringLetterDividers(Subject)
              Case Else
                Leadin &= "starting with the letter " & ModCommon.Quotes(Subject.Substring(0, 1))

                ' The skip note is added only when both W and Y are among the letters, which
                ' happens when the generated run stepped over X.
                If Subject.Contains("W") And Subject.Contains("Y") Then Leadin &= " and skipping " & ModCommon.Quotes("X")
            End Select
          Case EnumQuesCategoryBBX.ChainLink
            Leadin = "Each answer to this CHAIN LINK bonus begins with the last letter of the previous answer"
          Case EnumQuesCategoryBBX.WordLadder
            Leadin = "Each answer to this WORD LADDER bonus is one letter different from the previous answer"
          Case EnumQuesCategoryBBX.BuildA
            Leadin = "Build-a-Bonus!"
            ' BuildA drops the comma from the tail, giving "Build-a-Bonus! for 5 points each:".
            Leadin2 = Leadin2.Replace(",", "")
          Case Else
            Dim QuesCategoryTitleText As String = String.Empty
            Dim QuesCategoryTitleLongForm As Boolean = False

            Select Case Category
              Case EnumQuesCategoryBBX.BeginWith,
                   EnumQuesCategoryBBX.EndWith,
                   EnumQuesCategoryBBX.Contain
                QuesCategoryTitleText = "words that "
                QuesCategoryTitleLongForm = False
            End Select

            QuesCategoryTitleText &= ModQues.QuesCategoryTitle(ModCommon.ModInfo.Orgcodex, Qd.Kind, Qd.Category, QuesCategoryTitleLongForm, QuesCategoryTitleLongForm)

            If Subject <> "" Then
              Select Case Category
                Case EnumQuesCategoryBBX.BeginWith,
                   EnumQuesCategoryBBX.EndWith,
                   EnumQuesCategoryBBX.Contain,
                   EnumQuesCategoryBBX.Abc
                  ' For letter categories the subject is rewritten as the quoted letters,
                  ' upper-cased and divided by StringLetterDividers; for other categories it is
                  ' dropped from the sentence.
                  Subject = " the " & ModCommon.StringPlural(Subject.Length, "letter", "letters") & " " & ModCommon.Quotes(StringLetterDividers(Subject.ToUpper))
                Case Else
                  Subject = ""
              End Select
            End If

            Select Case ModCommon.RandomGet(0, 3)
              Case 0
                Leadin = "Answer with"
              Case 1
                Leadin = "Your answers will be"
              Case 2
                Leadin = "This bonus is about"
              Case 3
                Leadin = "All of your answers will be"
            End Select

            Leadin &= " " & QuesCategoryTitleText & Subject
        End Select
    End Select

    Leadin &= Leadin2
    ' Punctuation after a closing quote is moved inside it. Example: acrostic "ABCD", for 5 points
    ' each: becomes acrostic "ABCD," for 5 points each:.
    Leadin = Leadin.Replace("""" & ".", "." & """")
    Leadin = Leadin.Replace("""" & ",", "," & """")

    Return Leadin
  End Function

  ''' <summary>
  ''' Builds the lead-in for a context bonus from the section wording of the verse at Refx. The
  ''' points phrase says 5 each when all SegCount parts are worth 5, 10 each when all are worth 10,
  ''' and 5 each unless noted otherwise. Trailing quote marks on the wording are replaced by a comma
  ''' and a closing quote, and the phrase follows.
  ''' </summary>
  Public Function QuesAutoboLeadinContext(ByVal Kind As EnumQuesKindBBX, ByVal Refx As Integer, ByVal SegCount As Integer, ByVal Points5Count As Integer, ByVal Points10Count As Integer) As String
    Dim Leadin As String = String.Empty

    Dim BackTruncated As String = SectionxVerbiageBBX(TextData.Verses(Refx)._Sectionx, True)
    Dim PointsPhrase As String = String.Empty

    If Points5Count = SegCount Then
      ' The shared header text is lower-cased and its colon trimmed, giving "for 5 points each".
      PointsPhrase = "For 5 points each:".ToLower.Trim(":"c)
    ElseIf Points10Count = SegCount Then
      PointsPhrase = "for 10 points each"
    Else
      PointsPhrase = "for 5 points each unless noted"
    End If

    Leadin = BackTruncated.TrimEnd(""""c) & ",""" & " " & PointsPhrase & ":"

    Return Leadin
  End Function

  ''' <summary>
  ''' Reads the stored bonus records within Range from the autobonus file, using the SQL built by
  ''' QuesSql, and returns them in random order.
  ''' </summary>
  Public Function QuesAutoboQdsDbLoad(ByVal Range As StructRange, ByVal ShowProgress As Boolean) As StructQuesQd()
    Dim Sql As String
    Dim AutoboQds() As StructQuesQd
    Dim QuerySort As EnumSortOrder = EnumSortOrder.Random

    Sql = QuesSql(Range, Nothing, False, True, "", True)
    AutoboQds = QuesRangeToQd({QuesFileAutobonus}, Sql, False, QuerySort, True)

    Return AutoboQds
  End Function

  ''' <summary>
  ''' Keeps records of the given kind that are not in Set.Used.Guids and whose category matches, or
  ''' any category when Category is -1. It then gives them fresh random values and the Used-order
  ''' sort, and returns Nothing when none qualify.
  ''' </summary>
  Private Function QuesAutoboQdsFilter(ByVal Qds() As StructQuesQd, ByVal Kind As EnumQuesKindBBX, ByVal Category As EnumQuesCategoryBBX, ByRef RegulationJeopardy As StructQuesRegulationJeopardy) As StructQuesQd()
    Dim TempQds As New List(Of StructQuesQd)
    Dim AutoboQds() As StructQuesQd

    If Not Qds Is Nothing Then
      For Each Qd In Qds
        If RegulationJeopardy.Set.Used.Guids.Contains(Qd.Guid) = False And Qd.Kind = Kind And (Qd.Category = Category Or Category = -1) Then
          TempQds.Add(Qd)
        End If
      Next
    End If

    AutoboQds = Nothing

    If TempQds.Count > 0 Then
      AutoboQds = TempQds.ToArray
      QuesAutoboQdsRandomizeAndUsedCount(RegulationJeopardy, AutoboQds)
    End If

    Return AutoboQds
  End Function

  ''' <summary>
  ''' Fresh Random values are assigned before each sort, so the Used-order comparer works on new
  ''' values on every call; Qds is reordered in place.
  ''' </summary>
  Public Sub QuesAutoboQdsRandomizeAndUsedCount(ByVal RegulationJeopardy As StructQuesRegulationJeopardy, ByRef Qds() As StructQuesQd)
    For Qdx As Integer = 0 To Qds.Length - 1
      Qds(Qdx).Random = RandomGet(1, -1)
    Next

    Array.Sort(Qds, New IComparerSortQuesQd(EnumSortOrder.Used))
  End Sub

  ''' <summary>
  ''' Reads Segs from the Segs table of QuesFileSegs using a WHERE clause built for the list or
  ''' category. The clause is always limited to SegsSource 2 and, when the range type is not 0, to
  ''' the range. Rows whose guid is in Set.Used.Guids are skipped. Rows arrive ordered by verse,
  ''' word position and length, and are re-sorted only for the Random and Used orders. Nothing is
  ''' returned when no row qualifies.
  ''' </summary>
  Public Function QuesSegsDbQuery(ByVal RegulationJeopardy As StructQuesRegulationJeopardy, ByVal SelectListid As EnumListid, ByVal SelectTarget As String, ByVal SortOrder As EnumSortOrder) As StructQuesSeg()
    Dim AllSegs() As StructQuesSeg = Nothing

    Dim Where As String = String.Empty
    Dim Order As String

    Select Case SelectListid
      Case -1
        ' With listid -1 and a target, only Segs whose answer is the target are selected; with no
        ' target, no list filter applies at all.
        If SelectTarget <> "" Then Where = "(SegsAnswer=" & ModSql.SqlTicks(SelectTarget) & ")"
      Case EnumListid.BuildAWordLadder,
           EnumListid.BuildA
        Where = "SegsKeywordx=" & CInt(SelectListid)
      ' Padding the raw question with a space on each side lets LIKE match the target only as a
      ' whole word, including at the start or end. Single quotes in the target are doubled for the
      ' SQL literal.
      Case EnumListid.Concordance : Where = "(' ' || SegsQuestionRaw || ' ' LIKE '% " & SelectTarget.Replace("'", "''") & " %' And SegsWlen = 1 And SegsAnswer <> " & ModSql.SqlTicks(SelectTarget) & ")"
      Case EnumListid.BeginWith : Where = "(SegsAnswer Like " & ModSql.SqlTicks(SelectTarget & "%") & " And SegsWlen=1)"
      Case EnumListid.EndWith : Where = "(SegsAnswer Like " & ModSql.SqlTicks("%" & SelectTarget) & " And SegsWlen=1)"
      Case EnumListid.Contain : Where = "(SegsAnswer Like " & ModSql.SqlTicks("%" & SelectTarget & "%") & " And SegsWlen=1)"
      Case EnumListid.Acrostic,
           EnumListid.AcrosticFinal,
           EnumListid.Abc,
           EnumListid.ChainLink
        Where = "(SegsWlen=1)"
      ' PutTogether adds no filter of its own here.
      Case EnumListid.PutTogether
      Case Else
        Dim TempListids As New List(Of EnumListid)

        TempListids.Add(SelectListid)

        For Each TempListid In TempListids
          ' SegsListids is wrapped in tildes so a code matches only as a whole item. Example:
          ' stored A~B becomes ~A~B~, which matches %~B~% but not %~BB~%.
          Where = ModSql.SqlOr(Where, "'~' || SegsListids || '~' LIKE " & ModSql.SqlTicks("%~" & ListidGetCode(TempListid) & "~%"))
        Next

        Where = ModSql.SqlParen(Where)
    End Select

    Where = SqlAnd(Where, "(SegsSource=" & CStr(2) & ")")

    If RegulationJeopardy.Range.Type <> 0 Then Where = SqlAnd(Where, RangeSql(RegulationJeopardy.Range, "SegsRefx", False, False, False))
    Where = SqlWhere(Where)
    Order = " ORDER BY SegsRefx, SegsWpos, SegsWlen"

    Dim Cnn As SQLiteConnection

    Dim AllSegsList As New List(Of StructQuesSeg)
    Cnn = ModSql.SQLiteConn(QuesFileSegs)
    Dim Dr As SQLiteDataReader = ModSql.SQLiteDr(Cnn, "SELECT * FROM Segs " & Where & Order, 0)

    If Dr.HasRows = True Then
      Do While Dr.Read = True
        Dim Key As Integer = ModSql.SqlGetValueInt(Dr, "SegsKey")
        Dim Guid As New Guid(ModSql.SqlGetValueStr(Dr, "SegsGuid"))
        Dim Source As EnumQuesSegsSource = ModSql.SqlGetValueInt(Dr, "SegsSource")
        Dim Answer As String = ModSql.SqlGetValueStr(Dr, "SegsAnswer")
        Dim Refx As Integer = ModSql.SqlGetValueInt(Dr, "SegsRefx")
        Dim Wpos As Integer = ModSql.SqlGetValueInt(Dr, "SegsWpos")
        Dim Wlen As Integer = ModSql.SqlGetValueInt(Dr, "SegsWlen")
        Dim WordxKey As Integer = ModSql.SqlGetValueInt(Dr, "SegsWordxKey")
        Dim Keywordx As Integer = ModSql.SqlGetValueInt(Dr, "SegsKeywordx")
        Dim Question As String = ModSql.SqlGetValueStr(Dr, "SegsQuestion")
        Dim QuestionRaw As String = ModSql.SqlGetValueStr(Dr, "SegsQuestionRaw")

        If RegulationJeopardy.Set.Used.Guids.Contains(Guid) = False Then
          Dim ListidText As String = ModSql.SqlGetValueStr(Dr, "SegsListids")
          Dim Listids As List(Of EnumListid) = QuesSegsListidsGet(ListidText)
          Dim Found As Boolean = True

          If Found = True Then
            Dim Seg As New StructQuesSeg

            Seg.Key = Key
            Seg.Guid = Guid
            Seg.Source = Source
            Seg.Location.Refx = Refx
            Seg.Location.Wpos = Wpos
            Seg.Location.Wlen = Wlen
            Seg.WordxKey = WordxKey
            Seg.Keywordx = Keywordx
            Seg.Listids = Listids
            Seg.Answer = Answer
            Seg.Question = Question
            Seg.QuestionRaw = QuestionRaw
            ' Each Seg gets a Random value for the sort below.
            Seg.Random = ModCommon.RandomGet(1, -1)
            AllSegsList.Add(Seg)
          End If
        End If
      Loop

      If AllSegsList.Count > 0 Then
        AllSegs = AllSegsList.ToArray

        Select Case SortOrder
          Case EnumSortOrder.Random, EnumSortOrder.Used
            Array.Sort(AllSegs, New IComparerSortQuesSeg(SortOrder))
        End Select
      End If
    End If

    Dr.Close()
    Dr.Dispose()
    Cnn.Close()
    Cnn.Dispose()

    Return AllSegs
  End Function

  ''' <summary>
  ''' Works like QuesAutoboQdsRandomizeAndUsedCount, for Segs.
  ''' </summary>
  Private Sub QuesSegsRandomizeAndUsedCount(ByVal RegulationJeopardy As StructQuesRegulationJeopardy, ByRef Segs() As StructQuesSeg)
    For Segx As Integer = 0 To Segs.Length - 1
      Segs(Segx).Random = RandomGet(1, -1)
    Next

    Array.Sort(Segs, New IComparerSortQuesSeg(EnumSortOrder.Used))
  End Sub

  ''' <summary>
  ''' Drops Segs in Set.Used.Guids, reshuffles the rest, then selects by kind and category through
  ''' QuesSegsFilterForListid or QuesSegsFilterForTwoword. Kind -1 keeps Segs whose answer equals
  ''' Subject. Kinds without a branch here, such as BoContext, yield no match.
  ''' </summary>
  Public Function QuesSegsFilter(ByVal AllSegs() As StructQuesSeg, ByVal Kind As EnumQuesKindBBX, ByVal Category As EnumQuesCategoryBBX, ByVal Subject As String, ByVal ShowProgress As Boolean, ByRef RegulationJeopardy As StructQuesRegulationJeopardy) As StructQuesSeg()
    UpdateMessage(ShowProgress, 13, False)

    Dim FoundSegs As New List(Of StructQuesSeg)

    ' AllSegs may be Nothing. Returns Nothing when nothing matches.
    If Not AllSegs Is Nothing AndAlso AllSegs.Length > 0 Then
      Dim Segs As New List(Of StructQuesSeg)

      For Each Seg In AllSegs
        If RegulationJeopardy.Set.Used.Guids Is Nothing OrElse RegulationJeopardy.Set.Used.Guids.Contains(Seg.Guid) = False Then
          Segs.Add(Seg)
        End If
      Next

      Dim SegsArray As StructQuesSeg() = Segs.ToArray

      QuesSegsRandomizeAndUsedCount(RegulationJeopardy, SegsArray)

      Select Case Kind
        Case -1
          FoundSegs = QuesSegsFilterForListid(SegsArray, CType(-1, EnumListid), Subject, RegulationJeopardy)
        Case EnumQuesKindBBX.BoCategory
          Select Case Category
            Case EnumQuesCategoryBBX.TwoWord,
                 EnumQuesCategoryBBX.WordLadder,
                 EnumQuesCategoryBBX.WordPyramid
              FoundSegs = QuesSegsFilterForTwoword(SegsArray, Nothing, Category, RegulationJeopardy)
            Case EnumQuesCategoryBBX.BuildA
              ' BuildA gathers DropLetter, AddLetter, WordsOneLetterDifferent and Anagrams Segs in
              ' that order; a Seg in more than one of those lists appears once for each.
              Dim PartialSegs As New List(Of StructQuesSeg)

              PartialSegs = QuesSegsFilterForListid(SegsArray, EnumListid.DropLetter, Subject, RegulationJeopardy)
              FoundSegs.AddRange(PartialSegs)
              PartialSegs = QuesSegsFilterForListid(SegsArray, EnumListid.AddLetter, Subject, RegulationJeopardy)
              FoundSegs.AddRange(PartialSegs)
              PartialSegs = QuesSegsFilterForListid(SegsArray, EnumListid.WordsOneLetterDifferent, Subject, RegulationJeopardy)
              FoundSegs.AddRange(PartialSegs)
              PartialSegs = QuesSegsFilterForListid(SegsArray, EnumListid.Anagrams, Subject, RegulationJeopardy)
              FoundSegs.AddRange(PartialSegs)
            Case Else
              Dim Keywordx As EnumListid = ModQues.QuesCategoryListid(Kind, Category)

              FoundSegs = QuesSegsFilterForListid(SegsArray, Keywordx, Subject, RegulationJeopardy)
          End Select
        Case EnumQuesKindBBX.BoConcordance
          FoundSegs = QuesSegsFilterForListid(SegsArray, EnumListid.Concordance, Subject, RegulationJeopardy)
      End Select

      UpdateMessage(ShowProgress, 0, False)
    End If

    Dim OutSegs() As StructQuesSeg = Nothing

    If FoundSegs.Count > 0 Then OutSegs = FoundSegs.ToArray

    Return OutSegs
  End Function

  ''' <summary>
  ''' Builds merged Segs for two-word categories. Segs in the category's list are sorted by
  ''' WordxKey, so both words of each two-word entry can be found by binary search. An entry becomes
  ''' a merged Seg only when both words have a Seg. The merged Seg holds the two guids, questions,
  ''' answers and locations in word order, and leaves Key 0 and Guid unset.
  ''' </summary>
  Private Function QuesSegsFilterForTwoword(ByVal Segs() As StructQuesSeg, ByVal Range As StructRange, ByVal Category As EnumQuesCategoryBBX, ByRef RegulationJeopardy As StructQuesRegulationJeopardy) As List(Of StructQuesSeg)
    Dim FoundSegs As New List(Of StructQuesSeg)
    Dim TwowordListid As EnumListid = ModQues.QuesCategoryListid(EnumQuesKindBBX.BoCategory, Category)
    Dim FoundSegs2 As List(Of StructQuesSeg) = ModQuesAutobo.QuesSegsFilterForListid(Segs, TwowordListid, "", RegulationJeopardy)

    If FoundSegs2.Count > 0 Then
      Dim Segs2() As StructQuesSeg = FoundSegs2.ToArray

      Array.Sort(Segs2, New IComparerSortQuesSeg(EnumSortOrder.WordxKey))

      Dim TwowordEntrys() As StructEntry = TwowordDbread(Range, New EnumListid() {TwowordListid}, 0, 0, EnumSortOrder.Random)

      If Not TwowordEntrys Is Nothing Then
        For Each TwowordEntry In TwowordEntrys
          Dim SegsToAdd(1) As Integer

          ' Array.BinarySearch returns the index of some Seg with that WordxKey, not necessarily
          ' the first one, and a negative value when there is none.
          SegsToAdd(0) = Array.BinarySearch(Segs2, TwowordEntry.WordxKey, New IComparerSearchQuesSegByWordxKey)
          SegsToAdd(1) = Array.BinarySearch(Segs2, TwowordEntry.XWordxKey, New IComparerSearchQuesSegByWordxKey)

          If SegsToAdd(0) >= 0 And SegsToAdd(1) >= 0 Then
            Dim Seg As New StructQuesSeg

            Seg.Key = 0
            Seg.Guids = New List(Of Guid)
            Seg.Questions = New List(Of String)
            Seg.Answers = New List(Of String)
            Seg.Locations = New List(Of StructLocation)

            For SegsToAddx As Integer = 0 To 1
              Seg.Guids.Add(Segs2(SegsToAdd(SegsToAddx)).Guid)
              Seg.Questions.Add(Segs2(SegsToAdd(SegsToAddx)).Question)
              Seg.Answers.Add(Segs2(SegsToAdd(SegsToAddx)).Answer)
              Seg.Locations.Add(Segs2(SegsToAdd(SegsToAddx)).Location)
            Next

            FoundSegs.Add(Seg)
          End If
        Next
      End If
    End If

    Return FoundSegs
  End Function

  ''' <summary>
  ''' Returns the Segs fitting one list or word rule. It skips any Seg whose guid, verse or answer
  ''' is in the Set used lists, which must exist, or whose verse is outside a typed range. Every
  ''' rule other than -1 also rejects common words as answers. The list is empty, not Nothing, when
  ''' nothing fits.
  ''' </summary>
  Public Function QuesSegsFilterForListid(ByVal Segs() As StructQuesSeg, ByVal SelectListid As EnumListid, ByVal SelectTarget As String, ByRef RegulationJeopardy As StructQuesRegulationJeopardy) As List(Of StructQuesSeg)
    Dim FoundSegs As New List(Of StructQuesSeg)

    If Not Segs Is Nothing Then
      Dim ConcordRefxs As New List(Of Integer)

      Select Case SelectListid
        Case EnumListid.Concordance
          ' For concordance, the verses holding the target come from EntrysGetRefxs, and a Seg
          ' must sit in one of them.
          ConcordRefxs = EntrysGetRefxs(RegulationJeopardy.Range, SelectTarget, False)
      End Select

      For Each Seg In Segs
        If RegulationJeopardy.Set.Used.Guids.Contains(Seg.Guid) = False And RegulationJeopardy.Set.Used.Refxs.Contains(Seg.Location.Refx) = False And
           RegulationJeopardy.Set.Used.Answers.Contains(Seg.Answer) = False Then
          Dim InRange As Boolean = True

          If RegulationJeopardy.Range.Type <> 0 Then InRange = RangeRefxIn(RegulationJeopardy.Range, Seg.Location.Refx, False, False)

          If InRange = True Then
            Dim Found As Boolean = False

            Select Case SelectListid
              Case -1
                If Seg.Answer = SelectTarget Then
                  Found = True
                End If
              Case EnumListid.BuildAWordLadder,
                   EnumListid.BuildA
                If Seg.Keywordx = SelectListid And
                   IsCommonWord(Seg.Answer) = False Then
                  Found = True
                End If
              Case EnumListid.Concordance
                ' The target must appear as a whole word in the raw question, matched with a space
                ' on each side, and the answer must be a different single word.
                If ConcordRefxs.Contains(Seg.Location.Refx) = True And
                   (" " & Seg.QuestionRaw & " ").Contains(" " & SelectTarget & " ") = True And
                   Seg.Answer.Contains(" ") = False And
                   Seg.Answer <> SelectTarget And
                   IsCommonWord(Seg.Answer) = False Then
                  Found = True
                End If
              Case EnumListid.BeginWith
                If Seg.Answer.StartsWith(SelectTarget) = True And
                   Seg.Answer.Contains(" ") = False And
                   IsCommonWord(Seg.Answer) = False Then
                  Found = True
                End If
              Case EnumListid.EndWith
                If Seg.Answer.EndsWith(SelectTarget) = True And
                   Seg.Answer.Contains(" ") = False And
                   IsCommonWord(Seg.Answer) = False Then
                  Found = True
                End If
              Case EnumListid.Contain
                If Seg.Answer.Contains(SelectTarget) = True And
                   Seg.Answer.Contains(" ") = False And
                   IsCommonWord(Seg.Answer) = False Then
                  Found = True
                End If
              Case EnumListid.Acrostic,
                   EnumListid.AcrosticFinal,
                   EnumListid.Abc,
                   EnumListid.ChainLink
                If Seg.Answer.Contains(" ") = False And
                   IsCommonWord(Seg.Answer) = False Then
                  Found = True
                End If
              Case Else
                If Seg.Listids.Contains(SelectListid) And
                   IsCommonWord(Seg.Answer) = False Then Found = True
            End Select

            If Found = True Then FoundSegs.Add(Seg)
          End If
        End If
      Next
    End If

    Return FoundSegs
  End Function

  ''' <summary>
  ''' Finds clue Segs for a put-together phrase: one answering the first word and one answering the
  ''' last. Each must come from a verse not yet in Local.Used.Refxs and have a question that names
  ''' neither end word. Middle words get placeholder Segs whose answer is = plus the word, so the
  ''' count equals the phrase's word count. If an end word has no such Seg, the list is cleared;
  ''' verses already recorded stay in Local.Used.Refxs.
  ''' </summary>
  Public Function QuesAutoboPutTogetherGetSegs(ByVal AllSegs() As StructQuesSeg, ByVal PutTogether As StructQuesPutTogether, ByVal Cluex As Integer, ByRef RegulationJeopardyBonus As StructQuesRegulationJeopardy) As List(Of StructQuesSeg)
    Dim Segs As New List(Of StructQuesSeg)
    Dim Leadin As String = PutTogether.Clues(Cluex)
    Dim LeadinWords As New List(Of String)
    Dim LeadinWords2 As New List(Of String)
    Dim Answer2Words As New List(Of String)
    Dim Words() As String

    Words = PutTogether.Words.Split(" "c)
    For Placex As Integer = 0 To Words.Length - 1
      ' For a one-word phrase the first and last word are the same position, so only one Seg is
      ' looked up.
      If Placex = 0 Or Placex = Words.Length - 1 Then
        Answer2Words.Add(Words(Placex))
      End If
    Next

    For Placex As Integer = 0 To Words.Length - 1
      If Placex = 0 Or Placex = Words.Length - 1 Then
        Dim Found As Boolean = False

        Dim Segs2() As StructQuesSeg = QuesSegsFilter(AllSegs, -1, -1, Words(Placex), False, RegulationJeopardyBonus)

        If Not Segs2 Is Nothing Then
          For Each Seg In Segs2
            If RegulationJeopardyBonus.Local.Used.Refxs.Contains(Seg.Location.Refx) = False Then
              Dim Found2 As Boolean = False

              For Each Answer2Word In Answer2Words
                ' The end words are compared against the upper-cased question, so they match only
                ' in their upper-case form.
                If Seg.Question.ToUpper.Contains(Answer2Word) Then
                  Found2 = True
                  Exit For
                End If
              Next

              If Found2 = False Then
                Segs.Add(Seg)
                RegulationJeopardyBonus.Local.Used.Refxs.Add(Seg.Location.Refx)
                Found = True
                Exit For
              End If
            End If
          Next
        End If

        If Found = False Then
          Segs.Clear()
          Exit For
        End If
      Else
        Dim Seg As New StructQuesSeg

        Seg.Answer = "=" & Words(Placex)
        Segs.Add(Seg)
      End If
    Next

    Return Segs
  End Function

  ''' <summary>
  ''' Picks a genre and category within the batch's counters and the set's category limits, then
  ''' tries to build a bonus for them. Genrex -1 means the genre is chosen here and passed back;
  ''' otherwise the given index is reused. Up to 25 passes are made, or one for context bonuses,
  ''' each with fresh Local used lists. The first result with RefxLow above 0 is stamped with
  ''' creation time, Key 0 and its subject; otherwise an empty StructQuesQd is returned.
  ''' </summary>
  Public Function QuesJeopardyAutoboGenBonusWithLimits(ByVal AllAutoboQds() As StructQuesQd, ByVal AllSegs() As StructQuesSeg,
                                                       ByVal InKind As EnumQuesKindBBX, ByVal InCategory As EnumQuesCategoryBBX,
                                                       ByVal BreakOnValidPoints As Boolean, ByVal CheckUniqueRefsFlag As Boolean, ByVal DontEnforceLimits As Boolean,
                                                       ByVal ShowProgress As Boolean,
                                                       ByRef Genrex As Integer,
                                                       ByRef RegulationJeopardyBonus As StructQuesRegulationJeopardy) As StructQuesQd
    Dim Qd As New StructQuesQd
    Dim CategoryMax(,) As EnumQuesCategoryBBX = Nothing

    If Not DontEnforceLimits Then CategoryMax = RegulationJeopardyBonus.Set.Limits.CategoryMax

    Dim ChaptersMax As Integer = RangeChaptersMax(RegulationJeopardyBonus.Range)
    Dim SingleChapter As Boolean = ChaptersMax < 3
    Dim LoopMax As Integer = 25

    Select Case InKind
      Case EnumQuesKindBBX.BoContext
        LoopMax = 1
    End Select

    If Genrex = -1 Then
      Dim Genx As Integer

      For Genx = 0 To RegulationJeopardyBonus.Batch.Genres.Length - 1
        ' Val of 1 followed by a random number from 1 to 1000 gives a tie-break value from 11 to
        ' 11000. Example: 37 gives 137.
        RegulationJeopardyBonus.Batch.Genres(Genx).Random = Val("1" & RandomGet(1, 1000).ToString)
      Next

      ' IComparerSortQuesGenreKind orders genres by Used and then by Random, both ascending, so
      ' the least-used genre of the wanted kind is found first; its Used is then raised by
      ' IncrementBy.
      Array.Sort(RegulationJeopardyBonus.Batch.Genres, New IComparerSortQuesGenreKind)

      For Genx = 0 To RegulationJeopardyBonus.Batch.Genres.Length - 1
        If RegulationJeopardyBonus.Batch.Genres(Genx).Kind = InKind Then
          Genrex = Genx
          RegulationJeopardyBonus.Batch.Genres(Genrex).Used += RegulationJeopardyBonus.Batch.Genres(Genrex).IncrementBy
          Exit For
        End If
      Next Genx
    End If

    For LoopX As Integer = 1 To LoopMax
      QuesRegulationJeopardyUsedInit(RegulationJeopardyBonus.Local.Used)

      Dim Kind As EnumQuesKindBBX = RegulationJeopardyBonus.Batch.Genres(Genrex).Kind
      Dim Kind2 As Boolean

      ' Context, memory-verse, concordance and theme kinds need no category. Every other kind
      ' needs one, chosen below unless InCategory gives it.
      Select Case Kind
        Case EnumQuesKindBBX.BoContext,
             EnumQuesKindBBX.BoMemoryVerse,
             EnumQuesKindBBX.BoConcordance,
             EnumQuesKindBBX.BoTheme
        Case Else
          Kind2 = True
      End Select

      Dim TargetCategory2 As EnumQuesCategoryBBX = InCategory

      If Kind2 = True And TargetCategory2 = -1 Then
        Dim Categoryx As Integer

        For Categoryx = 0 To RegulationJeopardyBonus.Batch.Genres(Genrex).Categorys.Length - 1
          With RegulationJeopardyBonus.Batch.Genres(Genrex).Categorys(Categoryx)
            .Random = Val("1" & RandomGet(1, 1000).ToString)
          End With
        Next

        Array.Sort(RegulationJeopardyBonus.Batch.Genres(Genrex).Categorys, New IComparerSortQuesGenreCategory)

        ' Categories are tried least used first, and each one tried has UsedCount raised by
        ' IncrementBy even if it is then passed over. A category is taken when it is 0, when
        ' limits are off, when its limit is -1, or when the set's count for it is below the limit.
        For CategoryIndex As Integer = 0 To RegulationJeopardyBonus.Batch.Genres(Genrex).Categorys.Length - 1
          RegulationJeopardyBonus.Batch.Genres(Genrex).Categorys(CategoryIndex).UsedCount += RegulationJeopardyBonus.Batch.Genres(Genrex).Categorys(CategoryIndex).IncrementBy

          If RegulationJeopardyBonus.Batch.Genres(Genrex).Categorys(CategoryIndex).Category = 0 _
            OrElse CategoryMax Is Nothing _
            OrElse CategoryMax(RegulationJeopardyBonus.Batch.Genres(Genrex).Kind, RegulationJeopardyBonus.Batch.Genres(Genrex).Categorys(CategoryIndex).Category) = -1 _
            OrElse RegulationJeopardyBonus.Set.Counts.Category(RegulationJeopardyBonus.Batch.Genres(Genrex).Kind, RegulationJeopardyBonus.Batch.Genres(Genrex).Categorys(CategoryIndex).Category) < CategoryMax(RegulationJeopardyBonus.Batch.Genres(Genrex).Kind, RegulationJeopardyBonus.Batch.Genres(Genrex).Categorys(CategoryIndex).Category) Then
            TargetCategory2 = RegulationJeopardyBonus.Batch.Genres(Genrex).Categorys(CategoryIndex).Category
            Exit For
          End If
        Next
      End If

      ' Building is attempted only for a valid kind and, where a category is needed, a chosen one;
      ' otherwise the pass does nothing.
      If Kind >= 0 And (TargetCategory2 >= 0 Or Kind2 = False) Then
        If ModCommon.ProgInfo.Id = EnumProgId.QuestionIndex Then
          Dim Temp As String

          Temp = ModCommon.Truncate(StatusBarLabelProgress.Text, "|", "")
          UpdateProgress(True, StatusBarProgressBar.Value, StatusBarProgressBar.Maximum, Temp.Trim & " | " & Kind.ToString & " / " & TargetCategory2.ToString)
        End If

        Dim SubjectGenreFound As String = String.Empty
        Dim AnswerMax As Integer = 1

        ' WordLadder gets up to 10 subjects per pass; other categories get one.
        If TargetCategory2 = EnumQuesCategoryBBX.WordLadder Then
          AnswerMax = 10
        End If

        For TargetAnswer As Integer = 1 To AnswerMax
          Select Case Kind
            Case EnumQuesKindBBX.BoCategory,
                 EnumQuesKindBBX.BoConcordance
              Select Case TargetCategory2
                Case EnumQuesCategoryBBX.BuildA
                Case Else
                  ' Each subject is recorded as a used subject and a used answer before building,
                  ' so later attempts and later bonuses in the set do not pick it again. BuildA,
                  ' and kinds other than category and concordance, get no subject.
                  SubjectGenreFound = QuesAutoboGenBonusGetSubject(Kind, TargetCategory2, RegulationJeopardyBonus)
                  RegulationJeopardyBonus.Set.Used.Subjects.Add(SubjectGenreFound)
                  RegulationJeopardyBonus.Set.Used.Answers.Add(SubjectGenreFound)
              End Select
          End Select

          Qd = ModQuesAutobo.QuesAutoboGenBonus(AllAutoboQds, AllSegs, Kind, TargetCategory2, False, SubjectGenreFound, RegulationJeopardyBonus)
          If Qd.RefxLow > 0 Then Exit For
        Next TargetAnswer

        If Qd.RefxLow > 0 Then
          Qd.XDbx = -1
          Qd.DateTimeCreated = Date.Now
          Qd.DateTimeModified = Qd.DateTimeCreated
          Qd.Key = 0
          Qd.Subject = SubjectGenreFound
          Exit For
        End If
      End If
    Next LoopX

    Return Qd
  End Function

#End Region 'Autobo

#Region "Classes"

  ''' <summary>
  ''' Orders batch genres by Used ascending and then by Random. Two genres equal in both compare as
  ''' 0, because Outcome keeps its default.
  ''' </summary>
  Friend Class IComparerSortQuesGenreKind
    Implements IComparer

    Function CompareObject(ByVal InX As Object, ByVal InY As Object) As Integer Implements System.Collections.IComparer.Compare
      Dim Outcome As Integer
      Dim X As StructQuesRegulationJeopardyGenre
      Dim Y As StructQuesRegulationJeopardyGenre

      X = DirectCast(InX, StructQuesRegulationJeopardyGenre)
      Y = DirectCast(InY, StructQuesRegulationJeopardyGenre)

      Select Case True
        Case X.Used <> Y.Used : Outcome = X.Used.CompareTo(Y.Used)
        Case X.Random <> Y.Random : Outcome = X.Random.CompareTo(Y.Random)
      End Select

      Return Outcome
    End Function
  End Class

  ''' <summary>
  ''' Applies the same ordering to a genre's categories, using UsedCount and then Random.
  ''' </summary>
  Friend Class IComparerSortQuesGenreCategory
    Implements IComparer

    Function CompareObject(ByVal InX As Object, ByVal InY As Object) As Integer Implements System.Collections.IComparer.Compare
      Dim Outcome As Integer
      Dim X As StructQuesRegulationJeopardyGenre.StructQuesRegulationJeopardyGenreCat
      Dim Y As StructQuesRegulationJeopardyGenre.StructQuesRegulationJeopardyGenreCat

      X = DirectCast(InX, StructQuesRegulationJeopardyGenre.StructQuesRegulationJeopardyGenreCat)
      Y = DirectCast(InY, StructQuesRegulationJeopardyGenre.StructQuesRegulationJeopardyGenreCat)

      Select Case True
        Case X.UsedCount <> Y.UsedCount : Outcome = X.UsedCount.CompareTo(Y.UsedCount)
        Case X.Random <> Y.Random : Outcome = X.Random.CompareTo(Y.Random)
      End Select

      Return Outcome
    End Function
  End Class

#End Region 'Classes

End Module
