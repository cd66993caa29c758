''' <summary>
''' Generates regulation jeopardy tossups and paired bonus breaks for question sets, then merges,
''' renumbers and mixes them. QuesRegulationJeopardyGen uses either a chapter-id builder or a
''' segment pipeline that chooses a subject, filters segments and hands them to one of several
''' four-clue builders. Those builders join their clue blocks with "▓" so that
''' QuesRegulationJeopardySegsFromQd and QuesRegulationJeopardyListidCalc can split and classify
''' them later. Bonuses go through repeated pick attempts that fill guides via ModQuesAutobo and
''' pair the results by team. One StructQuesRegulationJeopardy, passed ByRef, carries Local, Set and
''' Batch usage lists; Local is cleared before each build, and Set is snapshotted and restored when
''' an attempt fails.
''' </summary>
Module ModQuesRegulationJeopardy

   '************************************ QuesRegulationJeopardy*****************************************************************
   Public Enum EnumQuesRegulationJeopardyForce
      Normal
      Pansy
      Brute
   End Enum

   ''' <summary>
   ''' Number of subject, filter and build rounds QuesRegulationJeopardyGenFromSegs tries before
   ''' giving up with an empty question; each round may draw a new random subject or section.
   ''' </summary>
   Private Const AttemptMaxForFromSegs As Integer = 3
   ''' <summary>
   ''' Put in front of every two-part clue. QuesRegulationJeopardyMix searches for the text
   ''' "Two-Part" to keep such questions out of the second slot, so the two must stay in step.
   ''' </summary>
   Private Const TwoPartTag As String = "Two-Part: "

   ''' <summary>
   ''' Builds one jeopardy tossup. RegulationJeopardy is ByRef because the builders record used
   ''' guids, verses, answers and subjects in it. Subject is matched against segments by
   ''' QuesRegulationJeopardySegFilter (for Concordance as a space-bounded word inside the clue).
   ''' For BeginWith and EndWith the pipeline replaces Subject with a random pick. A result with
   ''' RefxLow 0 means no question could be built.
   ''' </summary>
   Public Function QuesRegulationJeopardyGen(ByRef RegulationJeopardy As StructQuesRegulationJeopardy, _
                                              ByVal Segs() As ModQues.StructQuesSeg, _
                                              ByVal Listid As EnumListid, _
                                              ByVal Subject As String, _
                                              ByVal ShowProgress As Boolean) As ModQues.StructQuesQd
      Dim Qd As ModQues.StructQuesQd
      Qd = Nothing

      ' ChapterId questions come from verse, phrase and keyword tables rather than from Segs, so
      ' Segs and Subject play no part on that path.
      Select Case Listid
         Case EnumListid.ChapterId
            Qd = QuesRegulationJeopardyGenChapterId(RegulationJeopardy, Listid)
         Case Else
            Qd = QuesRegulationJeopardyGenFromSegs(RegulationJeopardy, Segs, Listid, Subject, ShowProgress)
      End Select
      ' The builders set RefxLow only once all four clues are found, so a value above 0 is taken
      ' as success and only then are kind, list id and header stamped.
      If Qd.RefxLow > 0 Then
         Qd.Kind = 1
         Qd.Listid = Listid
         Select Case Listid
            Case EnumListid.Concordance
               ' Concordance questions use the concordance word itself as the header; it comes
               ' from Qd.Subject, which the manuals-and-spelling builder sets from the pattern it
               ' was given.
               Qd.Header = Qd.Subject
            Case Else
               ' QuesRegulationJeopardyListidCalc later recognises some list ids from this header
               ' text (for example "Common Phrases", "Mystery!" or "From the section, "), so
               ' changing the wording in QuesRegulationJeopardyHeader changes that classification.
               Qd.Header = ModQuesRegulationJeopardy.QuesRegulationJeopardyHeader(ModQues.EnumQuesTubo.Tossup, Listid, Qd.Subject, False)
         End Select
      End If

      Return Qd
   End Function


   ''' <summary>
   ''' Builds a four-part chapter-identification question. There is one part each from a random
   ''' verse, from a phrase that occurs once, from a once-used keyword, and from a twice-used
   ''' keyword whose two uses fall in different chapters. Each part is the prompt, a line feed and a
   ''' "--" line naming the chapter with the verse reference in brackets, which is the shape
   ''' QuesRegulationJeopardySegsFromQd parses.
   ''' </summary>
   Private Function QuesRegulationJeopardyGenChapterId(ByRef RegulationJeopardy As StructQuesRegulationJeopardy, _
                                              ByVal Listid As EnumListid) As ModQues.StructQuesQd
      Dim Sels As New List(Of String)
      Dim Refxs As New List(Of Integer)

      ' Kind selects which of the four part types to build; each kind adds at most one Sel and
      ' records the verse or verses it points to in Refxs for the low/high span.
      For Kind As Integer = 1 To 4
         Dim Sel As String
         Sel = String.Empty
         Select Case Kind
            Case 1   'Chapter from verse
               ' Kind 1 draws a random verse from the range's verse list and shows an excerpt of
               ' its text produced by ParseWords; the answer is that verse's chapter.
               Dim Refxs_() As Integer = RangeRefxs(RegulationJeopardy.Range, False)
               Dim _Refx As Integer = RandomGet(0, Refxs_.Length - 1)
               Dim Refx As Integer = Refxs_(_Refx)
               Dim Chapterx As Integer = TextData.Verses(Refx).ChapterKey
               Dim Words As String = ParseWords(TextData.Verses(Refx).Text, 1, 10, True, False)
               Sel = "In which chapter would you find this verse: " & Words & "" & vbLf & "--" & TextData.Chapters(Chapterx).Full & " [" & TextData.Verses(Refx).Ref & "]"
               Refxs.Add(Refx)
            Case 2
               ' Kind 2 reads possessive, back-to-back and alliteration entries in random order
               ' and tries up to ten random picks. A pick is kept only when SearchKeyEntry finds
               ' exactly one entry for its text within the range, so the phrase points to a single
               ' chapter.
               Dim SearchKeys_ As StructEntry() = ManlistDbread(RegulationJeopardy.Range, {EnumListid.Possessives, EnumListid.BackToBacks, EnumListid.Alliterations}, EnumSortOrder.Random, 0, 0, 0, "", False, False, False, False, False)
               For Attempt As Integer = 1 To 10
                  Dim _SearchKey As Integer = RandomGet(0, SearchKeys_.Length - 1)
                  Dim Refxs_2 As List(Of StructEntry) = SearchKeyEntry(RegulationJeopardy.Range, SearchKeys_(_SearchKey).Text, False, Nothing, False)
                  If Refxs_2.Count = 1 Then
                     ' The verse is taken from the entry's first location; the uniqueness test
                     ' above is what makes a single location enough.
                     Dim Refx As Integer = SearchKeys_(_SearchKey).Locations(0).Refx
                     Dim Chapterx As Integer = TextData.Verses(Refx).ChapterKey
                     Sel = "In which chapter would you find this phrase: " & SearchKeys_(_SearchKey).Text & "" & vbLf & "--" & TextData.Chapters(Chapterx).Full & " [" & TextData.Verses(Refx).Ref & "]"
                     Refxs.Add(Refx)
                     Exit For
                  End If
               Next

            Case 3   'Chapter from keyword1
               ' Kind 3 takes a random once-used keyword, and its first location fixes the
               ' chapter.
               Dim Kewords As StructEntry() = KeywordDbread(RegulationJeopardy.Range, EnumListid.Keywords1, 0, 0, False, EnumSortOrder.Random)
               Dim _Keyword As Integer = RandomGet(0, Kewords.Length - 1)
               Dim Chapterx As Integer = TextData.Verses(Kewords(_Keyword).Locations(0).Refx).ChapterKey
               Sel = "In which chapter would you find this word: " & Kewords(_Keyword).Text & "" & vbLf & "--" & TextData.Chapters(Chapterx).Full & " [" & TextData.Verses(Kewords(_Keyword).Locations(0).Refx).Ref & "]"
               Refxs.Add(Kewords(_Keyword).Locations(0).Refx)
            Case 4
               Dim Kewords As StructEntry() = KeywordDbread(RegulationJeopardy.Range, EnumListid.Keywords2, 0, 0, False, EnumSortOrder.Random)
               ' Kind 4 tries up to ten random twice-used keywords and needs one whose two
               ' locations lie in different chapters. A word used twice in the same chapter is
               ' passed over. On success both chapters are listed and both verses go into Refxs.
               For Attempt As Integer = 1 To 10
                  Dim _Keyword As Integer = RandomGet(0, Kewords.Length - 1)
                  Dim Chapterxa1 As Integer = TextData.Verses(Kewords(_Keyword).Locations(0).Refx).ChapterKey
                  Dim Chapterxa2 As Integer = TextData.Verses(Kewords(_Keyword).Locations(1).Refx).ChapterKey
                  If Chapterxa1 <> Chapterxa2 Then
                     Sel = "In which two chapters would you find this word: " & Kewords(_Keyword).Text
                     For _Location As Integer = 0 To 1
                        Dim Chapterx As Integer = TextData.Verses(Kewords(_Keyword).Locations(_Location).Refx).ChapterKey
                        Sel &= vbLf & "--" & TextData.Chapters(Chapterx).Full & " [" & TextData.Verses(Kewords(_Keyword).Locations(_Location).Refx).Ref & "]"
                        Refxs.Add(Kewords(_Keyword).Locations(_Location).Refx)
                     Next
                     Exit For
                  End If
               Next

         End Select
         ' A kind that found nothing leaves Sel empty and adds no part, which the count check
         ' below catches.
         If Sel <> "" Then
            Sels.Add(Sel)
         End If
      Next
      Dim Qd As New ModQues.StructQuesQd
      Qd.Guids = New List(Of Guid)
      Qd.Refxs = New List(Of Integer)
      ' Only a full set of four parts makes a question. With three or fewer parts the Qd keeps an
      ' empty Question and RefxLow 0, which QuesRegulationJeopardyGen treats as failure. Sorting
      ' Refxs gives the span: parts at verses 812, 40, 301 and 77 give RefxLow 40 and RefxHigh
      ' 812.
      If Sels.Count = 4 Then
         Qd.Question = Join(Sels.ToArray(), "▓")
         Refxs.Sort()
         Qd.RefxLow = Refxs(0)
         Qd.RefxHigh = Refxs(Refxs.Count - 1)
      End If
      Return Qd
   End Function

   ''' <summary>
   ''' Segment-based builder. It ranks the first letters of single-word answers, then for up to
   ''' AttemptMaxForFromSegs rounds it picks a subject for the list id, filters the segments and
   ''' dispatches to the two-word, put-together, from-section or manuals-and-spelling builder. Local
   ''' usage is cleared before each build. Only a successful build copies local usage into the set
   ''' (unless Force is Brute), records the subject and fills Refxs, RefxLow, RefxHigh and Guids.
   ''' </summary>
   Private Function QuesRegulationJeopardyGenFromSegs(ByRef RegulationJeopardy As StructQuesRegulationJeopardy, _
                                              ByVal Segs() As ModQues.StructQuesSeg, _
                                              ByVal Listid As EnumListid, _
                                              ByVal Subject As String, _
                                              ByVal ShowProgress As Boolean) As ModQues.StructQuesQd
      Dim Qd As New ModQues.StructQuesQd
      Qd.Refxs = New List(Of Integer)

      Dim AnswerTexts As New List(Of String)
      ' Counts distinct single-word answers by the character code of their first character, using
      ' slots 0 to 99. Answers whose first character is a nonzero digit are left out, because Val
      ' returns a nonzero number for them.
      Dim Alphabet(99) As Integer

      For Each Seg As ModQues.StructQuesSeg In Segs
         If Seg.Answer.Contains(" ") = False Then
            ' A repeated answer text is counted once, so the counts measure distinct answers.
            If AnswerTexts.Contains(Seg.Answer) = False Then
               AnswerTexts.Add(Seg.Answer)
               Dim FirstChr As String = Seg.Answer.Substring(0, 1)
               If Val(FirstChr) = 0 Then
                  Dim charx As Integer = Asc(FirstChr)
                  Alphabet(charx) += 1
               End If
            End If
         End If
      Next

      Dim LetterList As New List(Of Integer)

      For _charx As Integer = 0 To Alphabet.Length - 1
         ' A letter qualifies as a BeginWith subject when it starts at least SetQuesPer distinct
         ' answers. With SetQuesPer 4, a letter starting five answers qualifies and one starting
         ' three does not.
         If Alphabet(_charx) >= RegulationJeopardy.SetQuesPer Then
            LetterList.Add(_charx)
         End If
      Next

      Dim SegsUsed As New List(Of ModQues.StructQuesSeg)

      For Attempt As Integer = 1 To AttemptMaxForFromSegs
         ' Each round works on a copy of the struct, so that the FromSectionSame narrowing of
         ' .Range applies only to the segment filter of that round; the builders below still
         ' receive the original RegulationJeopardy.
         Dim RegulationJeopardyCopy As StructQuesRegulationJeopardy = RegulationJeopardy
         Dim SubjectX As String = String.Empty
         With RegulationJeopardyCopy
            Select Case Listid
               Case EnumListid.BeginWith
                  If LetterList.Count > 0 Then
                     ' BeginWith picks a random qualifying letter, or "S" when none qualifies. The
                     ' chosen letter replaces Subject for this round and for any later ones.
                     Dim Itemx As Integer = RandomGet(0, LetterList.Count - 1)
                     Dim charx As Integer = LetterList(Itemx)
                     Subject = Chr(charx)
                  Else
                     Subject = "S"
                  End If
               Case EnumListid.EndWith
                  ' EndWith picks one suffix at random from this fixed list.
                  Dim SuffixList As String() = {"ED", "ING", "LY", "NESS", "LESS", "EST", "ENT"}
                  Dim Suffix As Integer = RandomGet(0, SuffixList.Length - 1)
                  Subject = SuffixList(Suffix)
               Case EnumListid.FromSectionSame
                  ' FromSectionSame picks a random section from ListsFindSections and narrows the
                  ' copy's range to the span of that section's first location. The section text
                  ' becomes SubjectX for the builder and the header. If no section is found, the
                  ' range is left as is and SubjectX stays empty.
                  Dim Entries As List(Of StructEntry) = ListsFindSections(.Range)
                  If Entries.Count > 0 Then
                     Dim Item As Integer = RandomGet(0, Entries.Count - 1)
                     With .Range
                        .Type = ModSt.EnumRangeType.Custom
                        .CustomRefxLow = Entries(Item).Locations(0).Refx
                        .CustomRefxHigh = Entries(Item).Locations(0).RefxTo
                        SubjectX = Entries(Item).Text
                     End With
                  End If
               ' FromSectionDifferent and Mystery choose no subject here, so Subject stays as it
               ' was passed in.
               Case EnumListid.FromSectionDifferent
               Case EnumListid.Mystery
            End Select
            ' A subject already used in this set is not reused, and the round ends without
            ' building. BeginWith and EndWith draw again next round and may get a different
            ' subject. For list ids that draw nothing, every round ends the same way and the
            ' result is empty.
            If .Set.Used.Subjects.Contains(Subject) Then
               Continue For
            End If
         End With

         ' When OrgcodexIn reports BBB, its result is passed as SingleWordOnly, so only
         ' single-word answers get through the filter.
         Dim BBB As Boolean = OrgcodexIn(EnumOrgcodex.BBB)
         SegsUsed = QuesRegulationJeopardySegFilter(RegulationJeopardyCopy, Segs, Listid, "", Subject, BBB)

         ' Every builder needs four clues, so fewer than four candidates ends the round early.
         If SegsUsed.Count < 4 Then
            Continue For
         End If

         Dim SegsUsed_ As ModQues.StructQuesSeg() = SegsUsed.ToArray()
         ' Candidates are ordered with the EnumSortOrder.Used comparer. The manuals-and-spelling
         ' and from-section builders take clues in this order, so the sort decides which segments
         ' are preferred.
         Array.Sort(SegsUsed_, New ModQues.IComparerSortQuesSeg(EnumSortOrder.Used))

         ' Local usage belongs to the question being built. Clearing it here keeps the segments
         ' taken by a failed earlier round from blocking this one.
         QuesRegulationJeopardyUsedInit(RegulationJeopardy.Local.Used)

         Select Case Listid
            ' Each builder returns a Qd whose Refxs stays empty unless it assembled four clues.
            Case EnumListid.WordWithinWord, EnumListid.WordsOneLetterDifferent, EnumListid.Anagrams
               Qd = QuesRegulationJeopardyGenFromSegsTwoword(RegulationJeopardy, Listid, SegsUsed_)
            Case EnumListid.PutTogetherCommonPhrase, EnumListid.PutTogetherNonsensePhrase
               Qd = QuesRegulationJeopardyGenFromSegsPutTogether(RegulationJeopardy, Listid, SegsUsed_)
            Case EnumListid.FromSectionSame, EnumListid.FromSectionDifferent
               Qd = QuesRegulationJeopardyGenFromSegsFromSection(RegulationJeopardy, Listid, SubjectX, SegsUsed_)
            Case Else
               Qd = QuesRegulationJeopardyGenFromSegsManualsAndSpelling(RegulationJeopardy, Listid, Subject, SegsUsed_)
         End Select
         ' A non-empty Refxs is the success test. Under Brute, local guids, verses and answers are
         ' not copied into the set, so they do not block later questions of the set. A non-empty
         ' subject is recorded in every case so it is not drawn again in this set.
         If Qd.Refxs.Count > 0 Then
            If RegulationJeopardy.Force <> EnumQuesRegulationJeopardyForce.Brute Then
               RegulationJeopardy.Set.Used.Guids.AddRange(RegulationJeopardy.Local.Used.Guids)
               RegulationJeopardy.Set.Used.Refxs.AddRange(RegulationJeopardy.Local.Used.Refxs)
               RegulationJeopardy.Set.Used.Answers.AddRange(RegulationJeopardy.Local.Used.Answers)
            End If
            If Subject <> "" Then
               RegulationJeopardy.Set.Used.Subjects.Add(Subject)
            End If
            ' Sorting gives the verse span stored in RefxLow and RefxHigh, which
            ' QuesRegulationJeopardyGen then tests for success.
            Qd.Refxs.Sort()
            Qd.RefxLow = Qd.Refxs(0)
            Qd.RefxHigh = Qd.Refxs(Qd.Refxs.Count - 1)
            Qd.Guids = New List(Of Guid)
            Qd.Guids.AddRange(RegulationJeopardy.Local.Used.Guids)

            Exit For
         End If
      Next
      Return Qd
   End Function

   ''' <summary>
   ''' Builds four two-part clues from word pairs in the two-word table for the list id. A pair is
   ''' usable only when both of its words are answers of candidate segments. Each clue shows both
   ''' segment questions under the Two-Part tag and lists both answers with references. Pairs are
   ''' taken in order until four pass the local usage checks.
   ''' </summary>
   Private Function QuesRegulationJeopardyGenFromSegsTwoword(ByRef RegulationJeopardy As StructQuesRegulationJeopardy, _
                                                             ByVal Listid As EnumListid, _
                                                             ByVal Segs() As ModQues.StructQuesSeg) As ModQues.StructQuesQd
      Dim Qd As New ModQues.StructQuesQd
      Qd.Refxs = New List(Of Integer)

      ' Array.BinarySearch below needs Segs sorted by the same key its comparer searches on. The
      ' sort reorders the caller's array in place.
      Array.Sort(Segs, New ModQues.IComparerSortQuesSeg(EnumSortOrder.WordxKey))
      'List of Word-within-Words found in range
      Dim SegsUsed As New List(Of ModQues.StructQuesSeg)

      Dim TwowordEntrys As StructEntry() = TwowordDbread(RegulationJeopardy.Range, {Listid}, 0, 0, EnumSortOrder.Random)
      ' When the table read returns Nothing, no pairs are found and the count check below returns
      ' the empty Qd.
      If TwowordEntrys IsNot Nothing Then
         For Each TwowordEntry As StructEntry In TwowordEntrys
            Dim XSegxs(1) As Integer
            ' Each table entry names two words by key. A negative search result means no candidate
            ' segment carries that word, and the pair is dropped.
            XSegxs(0) = Array.BinarySearch(Segs, TwowordEntry.WordxKey, New ModQues.IComparerSearchQuesSegByWordxKey)
            XSegxs(1) = Array.BinarySearch(Segs, TwowordEntry.XWordxKey, New ModQues.IComparerSearchQuesSegByWordxKey)

            If XSegxs(0) >= 0 And XSegxs(1) >= 0 Then
               ' The pair is kept as a wrapper segment whose ToAssembleSegs holds the two matched
               ' segments in table order.
               Dim Seg As New ModQues.StructQuesSeg
               Seg.ToAssembleSegs = New List(Of ModQues.StructQuesSeg)
               For _SegX As Integer = 0 To 1
                  Seg.ToAssembleSegs.Add(Segs(XSegxs(_SegX)))
               Next
               SegsUsed.Add(Seg)
            End If
         Next
      End If


      ' Fewer than four usable pairs cannot make a question, so the empty Qd is returned.
      If SegsUsed.Count < 4 Then
         Return Qd
      End If

      Dim QdBuild As New ModQues.StructQuesQd
      QdBuild.Refxs = New List(Of Integer)


      Dim SegsUsed_ As ModQues.StructQuesSeg() = SegsUsed.ToArray()
      Array.Sort(SegsUsed_, New ModQues.IComparerSortQuesSeg(EnumSortOrder.Used))

      Dim Cnt As Integer

      For Each Seg As ModQues.StructQuesSeg In SegsUsed_
         Dim Include As Boolean = True

         For Each _Seg As ModQues.StructQuesSeg In Seg.ToAssembleSegs
            ' A pair is rejected when either of its segments has a guid, verse or answer already
            ' used in this question. This keeps the four clues from sharing a verse or repeating
            ' an answer.
            If RegulationJeopardy.Local.Used.Guids.Contains(_Seg.Guid) _
            Or RegulationJeopardy.Local.Used.Refxs.Contains(_Seg.Location.Refx) _
            Or RegulationJeopardy.Local.Used.Answers.Contains(_Seg.Answer) Then
               Include = False
            End If
         Next

         If Include Then
            Dim Question As String = String.Empty
            Dim Answer As String = String.Empty
            ' For each half, the question gains " AND, " between the clues and each answer goes on
            ' its own "--" line with its reference. Both halves are marked as used right away, so
            ' the following pairs are checked against them.
            For Each _Seg As ModQues.StructQuesSeg In Seg.ToAssembleSegs
               StringAddDelim(Question, " AND, ")
               Question &= _Seg.Question & "?"
               StringAddDelim(Answer, vbLf)
               Answer &= "--" & _Seg.Answer & " [" & TextData.Verses(_Seg.Location.Refx).Ref & "]"

               QdBuild.Refxs.Add(_Seg.Location.Refx)
               RegulationJeopardy.Local.Used.Guids.Add(_Seg.Guid)
               RegulationJeopardy.Local.Used.Refxs.Add(_Seg.Location.Refx)
               RegulationJeopardy.Local.Used.Answers.Add(_Seg.Answer)
            Next

            ' A finished clue reads "Two-Part: Q1? AND, Q2?" followed by two answer lines, and
            ' clues are separated by "▓". QuesRegulationJeopardyListidCalc tests the "--" markers
            ' with IndexOfCount to recognise such clues.
            Question = TwoPartTag & Question
            StringAddDelim(QdBuild.Question, "▓")
            QdBuild.Question &= Question & vbLf & Answer

            Cnt += 1
            ' The fourth accepted pair completes the question. Only then is QdBuild copied into
            ' Qd, so any earlier end of the loop returns the empty Qd.
            If Cnt = 4 Then
               Qd = QdBuild
               Qd.Guids = New List(Of Guid)
               Qd.Guids.AddRange(RegulationJeopardy.Local.Used.Guids)
               Exit For
            End If
         End If
      Next

      Return Qd
   End Function

   ''' <summary>
   ''' Builds four put-together clues. For each stored phrase it finds a segment answering the
   ''' phrase's first word and one answering its last word, shows their questions as "Two-Part: Q1;
   ''' PLUS, Q2?" and lists both answers below. Phrases are tried in the index order
   ''' IntegerRandomizers returns, and the question is finished once eight segments, that is four
   ''' phrases, are collected.
   ''' </summary>
   Private Function QuesRegulationJeopardyGenFromSegsPutTogether(ByRef RegulationJeopardy As StructQuesRegulationJeopardy, _
                                                                 ByVal Listid As EnumListid, _
                                                                 ByVal Segs() As ModQues.StructQuesSeg) As ModQues.StructQuesQd
      Dim Qd As New ModQues.StructQuesQd
      Qd.Refxs = New List(Of Integer)
      Dim Questions As New List(Of String)
      Dim Answers As New List(Of String)
      Dim Segs_ As New List(Of ModQues.StructQuesSeg)

      Dim PutTogethers As List(Of ModQues.StructQuesPutTogether) = ModQues.QuesQwriterPutTogethersDbread(RegulationJeopardy.Range, Listid)
      Dim PutTogetherxs() As Integer = IntegerRandomizers(PutTogethers.Count)
      For Each PutTogetherx As Integer In PutTogetherxs
         Dim PutTogether As ModQues.StructQuesPutTogether = PutTogethers(PutTogetherx)
         Dim Include As Boolean = True
         ' A phrase is skipped if any of its words is already an answer in this question, so two
         ' clues never share a word.
         For Each Word As String In PutTogether.Words.Split(" "c)
            If RegulationJeopardy.Local.Used.Answers.Contains(Word) Then
               Include = False
               Exit For
            End If
         Next
         If Not Include Then
            Continue For
         End If

         ' On success exactly two segments come back; any other count means one of the end words
         ' had no usable segment.
         Dim Segs0 As List(Of ModQues.StructQuesSeg) = QuesRegulationJeopardyGenFromSegsPutTogetherGetSegs(RegulationJeopardy, Segs, Listid, PutTogether, 0)
         If Segs0.Count <> 2 Then
            Continue For
         End If
         Segs_.AddRange(Segs0)
         ' The two clues of a pair are marked as used before the next phrase is tried, so later
         ' pairs cannot reuse their guids, verses or answers.
         Questions.Add(TwoPartTag & Segs0(0).Question & "; PLUS, " & Segs0(1).Question)

         Dim AnswerBits As New List(Of String)
         For ClueX As Integer = 0 To 1
            AnswerBits.Add("--" & Segs0(ClueX).Answer & " " & Brackets(TextData.Verses(Segs0(ClueX).Location.Refx).Ref))
            RegulationJeopardy.Local.Used.Guids.Add(Segs0(ClueX).Guid)
            RegulationJeopardy.Local.Used.Refxs.Add(Segs0(ClueX).Location.Refx)
            RegulationJeopardy.Local.Used.Answers.Add(Segs0(ClueX).Answer)
         Next
         ' The answers of a pair are held with "|" between them and turned into line feeds when
         ' the question is assembled.
         Answers.Add(Join(AnswerBits.ToArray, "|"))

         ' Eight segments mean four completed phrases. Refxs is taken from all local usage, which
         ' GenFromSegs cleared before this call, so it holds exactly the verses of these clues. If
         ' the phrase list runs out first, the Qd is returned with empty Refxs and counts as a
         ' failure.
         If Segs_.Count = 8 Then
            Dim Question As String = String.Empty
            For Pair As Integer = 0 To Questions.Count - 1
               StringAddDelim(Question, "▓")
               Question &= Questions(Pair) & "?" & vbLf & Answers(Pair).Replace("|", vbLf)
            Next
            Qd.Refxs.AddRange(RegulationJeopardy.Local.Used.Refxs)
            Qd.Kind = 1
            Qd.Rating = 1
            Qd.Question = Question
            Exit For
         End If

      Next


      Return Qd
   End Function

   ''' <summary>
   ''' Finds one segment for the first word and one for the last word of a put-together phrase. For
   ''' each end word, the filtered segments are scanned for the first one whose guid is unused in
   ''' the set and locally and whose verse is unused locally. A one-word phrase has its word looked
   ''' up once, which yields one segment that the caller rejects. If either end word finds nothing,
   ''' the result is empty.
   ''' </summary>
   Private Function QuesRegulationJeopardyGenFromSegsPutTogetherGetSegs(ByRef RegulationJeopardy As StructQuesRegulationJeopardy, _
                                                                        ByVal Segs() As ModQues.StructQuesSeg, _
                                                                        ByVal Listid As EnumListid, _
                                                                        ByVal PutTogether As ModQues.StructQuesPutTogether, _
                                                                        ByVal Cluex As Integer) As List(Of ModQues.StructQuesSeg)
      Dim SegsOk As New List(Of ModQues.StructQuesSeg)
      Dim ClueToFind As String = PutTogether.Clues(Cluex)
      Dim Questions As New List(Of String)
      Dim WordBits As New List(Of String)
      Dim Uniques As New List(Of String)

      Dim Words() As String = PutTogether.Words.Split(" "c)
      For WordCnt As Integer = 0 To Words.Length - 1
         ' Only index 0 and the last index go on; the Else branch skips the words between them.
         If WordCnt = 0 Or WordCnt = Words.Length - 1 Then
         Else
            Continue For
         End If
         Dim WordToFind As String = Words(WordCnt)
         Dim Found As Boolean = False
         ' The filter is asked for single-word segments whose answer equals this word exactly. For
         ' the put-together list ids it also waives the range and list-membership tests.
         Dim Segs_ As List(Of ModQues.StructQuesSeg) = QuesRegulationJeopardySegFilter(RegulationJeopardy, Segs, Listid, WordToFind, "", True)
         If Segs_.Count > 0 Then
            For Each Seg As ModQues.StructQuesSeg In Segs_
               If RegulationJeopardy.Set.Used.Guids.Contains(Seg.Guid) = False _
               And RegulationJeopardy.Local.Used.Guids.Contains(Seg.Guid) = False _
               And RegulationJeopardy.Local.Used.Refxs.Contains(Seg.Location.Refx) = False Then
               Else
                  Continue For
               End If
               Dim Contains As Boolean = False
               For Each Unique As String In Uniques
                  If Seg.Question.ToUpper.Contains(Unique) Then
                     Contains = True
                     Exit For
                  End If
               Next
               If Contains Then
               Else
                  SegsOk.Add(Seg)
                  Found = True
                  Exit For
               End If
            Next
         End If
         If Found Then
            Continue For
         End If
         ' A missing end word invalidates the whole phrase, so a segment already found for the
         ' first word is discarded as well.
         SegsOk.Clear()
         Exit For
      Next

      Return SegsOk
   End Function

   ''' <summary>
   ''' Builds four plain clues from the candidates in their given order. Each clue is the question,
   ''' "?", a line feed and a "--" answer line with the verse reference. A segment is skipped when
   ''' its guid or answer is already used in this question, or its verse is used (unless Force is
   ''' Brute). For Mystery, each clue gets a random "Answer with ...: " heading taken from the
   ''' segment's MysteryListids. Pattern is stored as the Subject.
   ''' </summary>
   Private Function QuesRegulationJeopardyGenFromSegsManualsAndSpelling(ByRef RegulationJeopardy As StructQuesRegulationJeopardy, _
                                              ByVal Listid As EnumListid, _
                                              ByVal Pattern As String, _
                                              ByVal Segs() As ModQues.StructQuesSeg) As ModQues.StructQuesQd
      Dim Qd As New ModQues.StructQuesQd
      Qd.Refxs = New List(Of Integer)

      Dim QdBuild As New ModQues.StructQuesQd
      QdBuild.Refxs = New List(Of Integer)

      'Loop thru segs for seg 1, (won't contain seg 2-4 answer)
      'add to qd
      'put three more above by not containing seg 1 answer
      For Each Seg As ModQues.StructQuesSeg In Segs
         If RegulationJeopardy.Local.Used.Guids.Contains(Seg.Guid) _
                     Or (RegulationJeopardy.Local.Used.Refxs.Contains(Seg.Location.Refx) _
                     And RegulationJeopardy.Force <> EnumQuesRegulationJeopardyForce.Brute) _
                     Or RegulationJeopardy.Local.Used.Answers.Contains(Seg.Answer) Then
            Continue For
         End If
         Dim Heading As String = String.Empty
         Dim Fluff As Boolean = False

         If Listid = EnumListid.Mystery Then
            If Seg.MysteryListids.Count > 0 Then
               Dim Which As String = String.Empty
               ' The heading uses the bonus wording of QuesRegulationJeopardyHeader. For BeginWith
               ' the answer's first letter is passed, so the answer LAMB gives "Answer with a word
               ' that begins with "L": ".
               Dim MysteryListid As EnumListid = Seg.MysteryListids(RandomGet(0, Seg.MysteryListids.Count - 1))
               If MysteryListid = EnumListid.BeginWith Then
                  Which = Seg.Answer.Substring(0, 1)
               End If
               Heading = "Answer with " & ModQuesRegulationJeopardy.QuesRegulationJeopardyHeader(ModQues.EnumQuesTubo.Bonus, MysteryListid, Which, False) & ": "
            Else
               Fluff = True
            End If
         End If

         ' A Mystery segment with no mystery list id may fill one of the first three places but
         ' not the fourth, so it is passed over once three clues exist.
         If Fluff And QdBuild.Refxs.Count = 3 Then
            Continue For
         End If
         StringAddDelim(QdBuild.Question, "▓")
         QdBuild.Question &= Heading & Seg.Question & "?" & vbLf & "--" & Seg.Answer & " [" & TextData.Verses(Seg.Location.Refx).Ref & "]"
         RegulationJeopardy.Local.Used.Guids.Add(Seg.Guid)
         RegulationJeopardy.Local.Used.Refxs.Add(Seg.Location.Refx)
         RegulationJeopardy.Local.Used.Answers.Add(Seg.Answer)
         QdBuild.Refxs.Add(Seg.Location.Refx)
         ' The question is complete when the fourth clue is a proper one, and only then does
         ' QdBuild become the result. If the candidates run out first, the empty Qd with no Refxs
         ' is returned.
         If QdBuild.Refxs.Count = 4 And Fluff = False Then
            QdBuild.Subject = Pattern
            Qd = QdBuild
            Exit For
         End If
      Next
      Return Qd
   End Function

   ''' <summary>
   ''' Builds four clues like the manuals-and-spelling builder, but without the mystery logic. With
   ''' an empty SectionHeading (FromSectionDifferent), each clue is prefixed with the heading of the
   ''' section its own verse lies in, so the clues may come from different sections. With a heading
   ''' (FromSectionSame), the clues carry no prefix and the heading becomes the Subject used for the
   ''' tossup header.
   ''' </summary>
   Private Function QuesRegulationJeopardyGenFromSegsFromSection(ByRef RegulationJeopardy As StructQuesRegulationJeopardy, _
                                              ByVal Listid As EnumListid, _
                                              ByVal SectionHeading As String, _
                                              ByVal Segs() As ModQues.StructQuesSeg) As ModQues.StructQuesQd
      Dim Qd As New ModQues.StructQuesQd
      Qd.Refxs = New List(Of Integer)

      Dim QdBuild As New ModQues.StructQuesQd
      QdBuild.Refxs = New List(Of Integer)

      'Loop thru segs for seg 1, (won't contain seg 2-4 answer)
      'add to qd
      'put three more above by not containing seg 1 answer
      For Each Seg As ModQues.StructQuesSeg In Segs
         If RegulationJeopardy.Local.Used.Guids.Contains(Seg.Guid) _
                     Or (RegulationJeopardy.Local.Used.Refxs.Contains(Seg.Location.Refx) _
                     And RegulationJeopardy.Force <> EnumQuesRegulationJeopardyForce.Brute) _
                     Or RegulationJeopardy.Local.Used.Answers.Contains(Seg.Answer) Then
            Continue For
         End If
         Dim Heading As String = String.Empty
         If SectionHeading = "" Then
            ' The section is found through the verse's _Sectionx. This "From the section" prefix
            ' is what QuesRegulationJeopardyListidCalc looks for under BBB to recognise
            ' FromSectionDifferent.
            Heading = "From the section " & Quotes(TextData.Sections(TextData.Verses(Seg.Location.Refx)._Sectionx).Heading) & ": "
         End If
         StringAddDelim(QdBuild.Question, "▓")
         QdBuild.Question &= Heading & Seg.Question & "?" & vbLf & "--" & Seg.Answer & " [" & TextData.Verses(Seg.Location.Refx).Ref & "]"
         RegulationJeopardy.Local.Used.Guids.Add(Seg.Guid)
         RegulationJeopardy.Local.Used.Refxs.Add(Seg.Location.Refx)
         RegulationJeopardy.Local.Used.Answers.Add(Seg.Answer)
         QdBuild.Refxs.Add(Seg.Location.Refx)
         If QdBuild.Refxs.Count = 4 Then
            QdBuild.Subject = SectionHeading
            Qd = QdBuild
            Exit For
         End If
      Next
      Return Qd
   End Function

   ''' <summary>
   ''' Returns the header text for a list id. For tossups it builds a title in two passes. For
   ''' bonuses it returns a short phrase with an article, which the Mystery clue headings use.
   ''' Subject fills the quoted part of the spelling, contain and proper-name forms. A list id the
   ''' chosen branch does not handle returns an empty string.
   ''' </summary>
   Private Function QuesRegulationJeopardyHeader(ByVal Tubo As ModQues.EnumQuesTubo, _
                                                 ByVal Listid As EnumListid, _
                                                 ByVal Subject As String, _
                                                 ByVal Plural As Boolean) As String
      Dim Header As String = String.Empty

      If Tubo = ModQues.EnumQuesTubo.Tossup Then
         ' Example of the first pass: BeginWith with Subject "S" gets ""S" Words" here, and that
         ' survives only if ListidTitle(BeginWith, True) returns an empty string in the second
         ' pass.
         Select Case Listid
            Case EnumListid.Mystery
               Header = "Mystery!"
            Case EnumListid.Keywords1
               Header = "Once Used Words"
            Case EnumListid.Keywords2
               Header = "Twice Used Words"
            Case EnumListid.ProperPeople
               Header = "People"
            Case EnumListid.ProperPlaces
               Header = "Places"
            Case EnumListid.ProperGroups
               Header = "Groups"
            Case EnumListid.Animals
               Header = "Animals"
            Case EnumListid.BodyParts
               Header = "Body Parts"
            Case EnumListid.Foods
               Header = "Foods"
            Case EnumListid.BackToBacks
               Header = "Back-to-Back Keywords"
            Case EnumListid.Alliterations
               Header = "Alliterations"
            Case EnumListid.Possessives
               Header = "Possessives"
            Case EnumListid.Numbers
               Header = "Numbers"
            Case EnumListid.AndOrPairs
               Header = "Pairs"
            Case EnumListid.BeginWith, EnumListid.EndWith, EnumListid.Contain
               Header = """" & Subject & """ Words"
            Case EnumListid.WordWithinWord
               Header = "Word-Within-Word"
            Case EnumListid.WordsOneLetterDifferent
               Header = "One Letter Different"
            Case EnumListid.Anagrams
               Header = "Anagrams"
            Case EnumListid.PutTogetherCommonPhrase
               Header = "Common Phrases"
            Case EnumListid.PutTogetherNonsensePhrase
               Header = "Non-sense Phrases"
         End Select
         ' The second pass can replace the first. A non-empty Header1 or Header2 overwrites
         ' Header, and FromSectionSame sets it to "From the section, " and the section.
         Dim Header1 As String = String.Empty
         Dim Header2 As String = String.Empty
         Select Case Listid
            Case EnumListid.FromSectionSame
               Header = "From the section, " & Subject
            Case EnumListid.FromSectionDifferent
               Header = "From the section"
            ' Put-together and Mystery keep their first-pass titles.
            ' QuesRegulationJeopardyListidCalc relies on the "Common Phrases", "Non-sense Phrases"
            ' and "Mystery!" wording.
            Case EnumListid.PutTogetherCommonPhrase, EnumListid.PutTogetherNonsensePhrase, EnumListid.Mystery
            Case EnumListid.ProperPeople, EnumListid.ProperGroups, EnumListid.ProperPlaces
               ' Proper-name list ids get the lower-cased list title followed by the quoted
               ' subject; Plural chooses the title form.
               Header2 = ListidTitle(Listid, Plural).ToLower & " """ & Subject & """"
            Case Else
               Header1 = ListidTitle(Listid, True)
         End Select
         If Header1 <> "" Then
            Header = Header1
         ElseIf Header2 <> "" Then
            Header = Header2
         End If
      Else
         ' The bonus branch gives article phrases such as "a person", which
         ' QuesRegulationJeopardyGenFromSegsManualsAndSpelling wraps as "Answer with ...: ". The
         ' spelling and contain forms quote Subject: EndWith with "ING" gives "a word that ends
         ' with "ING"".
         Select Case Listid
            Case EnumListid.Keywords1
               Header = "a once used word"
            Case EnumListid.Keywords2
               Header = "a twice used word"
            Case EnumListid.ProperPeople
               Header = "a person"
            Case EnumListid.ProperPlaces
               Header = "a place"
            Case EnumListid.ProperGroups
               Header = "a group of people"
            Case EnumListid.Animals
               Header = "an animal"
            Case EnumListid.BodyParts
               Header = "a body part"
            Case EnumListid.Foods
               Header = "a food"
            Case EnumListid.BackToBacks
               Header = "back-to-back keywords"
            Case EnumListid.Alliterations
               Header = "an alliteration"
            Case EnumListid.Possessives
               Header = "a possessive"
            Case EnumListid.Numbers
               Header = "a number"
            Case EnumListid.AndOrPairs
               Header = "a pair"
            Case EnumListid.BeginWith
               Header = "a word that begins with """ & Subject & """"
            Case EnumListid.EndWith
               Header = "a word that ends with """ & Subject & """"
            Case EnumListid.Contain
               Header = "contains """ & Subject & """"

         End Select
      End If
      Return Header
   End Function

   ''' <summary>
   ''' Selects candidate segments for a question. A segment is kept only if it passes each test in
   ''' turn: the single-word test when asked for; the range test unless the list id may draw from
   ''' the whole range; the batch and set guid checks; the set verse check, which Brute waives; list
   ''' membership unless the list id is None or range-wide or an Answer or Subject is given; an
   ''' exact answer match when Answer is given; the length rule; and the Subject match.
   ''' </summary>
   Private Function QuesRegulationJeopardySegFilter(ByRef RegulationJeopardy As StructQuesRegulationJeopardy, _
                                                    ByVal Segs() As ModQues.StructQuesSeg, _
                                                    ByVal Listid As EnumListid, _
                                                    ByVal Answer As String, _
                                                    ByVal Subject As String, _
                                                    ByVal SingleWordOnly As Boolean) As List(Of ModQues.StructQuesSeg)
      Dim Segs_ As New List(Of ModQues.StructQuesSeg)

      Dim AllRangeOk As Boolean
      Select Case Listid
         ' The put-together, section, mystery and concordance list ids skip both the range test
         ' and the list-membership test below.
         Case EnumListid.PutTogetherCommonPhrase, EnumListid.PutTogetherNonsensePhrase, EnumListid.FromSectionSame, EnumListid.FromSectionDifferent, EnumListid.Mystery, _
              EnumListid.Concordance
            AllRangeOk = True
      End Select

      For Each Seg As ModQues.StructQuesSeg In Segs
         If SingleWordOnly Then
            If Seg.Answer.Contains(" ") Then
               Continue For
            End If
         End If
         If AllRangeOk = False Then
            If RangeRefxIn(RegulationJeopardy.Range, Seg.Location.Refx, False, False) = False Then
               Continue For
            End If
         End If
         If RegulationJeopardy.Batch.Used.Guids.Contains(Seg.Guid) = False _
         And RegulationJeopardy.Set.Used.Guids.Contains(Seg.Guid) = False _
         And (RegulationJeopardy.Set.Used.Refxs.Contains(Seg.Location.Refx) = False _
         Or RegulationJeopardy.Force = EnumQuesRegulationJeopardyForce.Brute) Then
         Else
            Continue For
         End If
         ' For example, a segment without Animals in its Listids is dropped here for the Animals
         ' list id, unless an Answer or Subject was given.
         If Listid = EnumListid.None Or Seg.Listids.Contains(Listid) _
         Or AllRangeOk _
         Or Answer <> "" _
         Or Subject <> "" Then
         Else
            Continue For
         End If
         If Answer = "" Or Seg.Answer = Answer Then
         Else
            Continue For
         End If
         ' The answer must be at least four characters longer than Subject. With Subject "ING",
         ' "SING" (4 minus 3 is 1) is dropped and "SINGING" (7 minus 3 is 4) is kept. With no
         ' subject, answers of three characters or fewer are dropped.
         If Seg.Answer.Length - Subject.Length <= 3 Then
            Continue For
         End If
         ' With a Subject set, only three list ids can match. Concordance needs the upper-cased
         ' word, with a space on each side, inside the upper-cased question. BeginWith and EndWith
         ' need a single-word answer that starts or ends with Subject in a case-sensitive
         ' comparison. Any other list id with a non-empty Subject drops every segment.
         If Subject = "" _
         Or (Listid = EnumListid.Concordance And Seg.Question.ToUpper.Contains(" " & Subject.ToUpper & " ")) _
         Or (Listid = EnumListid.BeginWith And Seg.Answer.Contains(" ") = False And Seg.Answer.StartsWith(Subject)) _
         Or (Listid = EnumListid.EndWith And Seg.Answer.Contains(" ") = False And Seg.Answer.EndsWith(Subject)) Then
         Else
            Continue For
         End If

         ' Each kept segment is given the list ids a Mystery clue could name: those of the ten
         ' phrase and manual kinds listed below that the segment belongs to, plus BeginWith when
         ' the answer is a single word.
         Seg.MysteryListids = New List(Of EnumListid)
         For Each Listid_ As EnumListid In Seg.Listids
            Select Case Listid_
               Case EnumListid.BackToBacks, EnumListid.AndOrPairs, EnumListid.Numbers, EnumListid.Alliterations, EnumListid.Possessives, _
                    EnumListid.ProperPeople, EnumListid.ProperPlaces, EnumListid.ProperGroups, EnumListid.BodyParts, EnumListid.Animals
                  Seg.MysteryListids.Add(Listid_)
            End Select
         Next
         If Seg.Answer.Contains(" ") = False Then
            Seg.MysteryListids.Add(EnumListid.BeginWith)
         End If
         Seg.Random = RandomGet(-1, 0)
         Segs_.Add(Seg)
      Next

      Return Segs_
   End Function

   ''' <summary>
   ''' Splits a built question back into up to four segments on "▓". A part with no "--" becomes a
   ''' question only. Otherwise the text before "--" is the question and everything from "--" on is
   ''' the raw answer. Each line of the raw answer goes through BracketsDelete, is trimmed of spaces
   ''' and dashes and is upper-cased, and the Ref it returns becomes a location via RefRefx. Qd is
   ''' taken As Object, so Question is resolved at run time.
   ''' </summary>
   Public Function QuesRegulationJeopardySegsFromQd(ByVal Qd As Object) As ModQues.StructQuesSeg()
      Dim Segs(3) As ModQues.StructQuesSeg
      Dim Bits As String() = Qd.Question.Split("▓")
      For Bit As Integer = 0 To Bits.Length - 1
         Dim Minus2 As Integer = Bits(Bit).IndexOf("--")
         If Minus2 = -1 Then
            Segs(Bit).Question = Bits(Bit)
         Else
            If Minus2 > 0 Then
               ' Minus2 - 1 also drops the character just before "--", which the builders write as
               ' a line feed. "Q?" & vbLf & "--LAMB [x]" gives the question "Q?".
               Segs(Bit).Question = Bits(Bit).Substring(0, Minus2 - 1)
            End If

            Segs(Bit).Answer = Bits(Bit).Substring(Minus2)

            Segs(Bit).Answers = New List(Of String)
            Segs(Bit).Locations = New List(Of StructLocation)
            ' Two-part clues carry two "--" lines, so they yield two answers and two locations.
            Dim Answers As String() = Segs(Bit).Answer.Split(CChar(vbLf))
            For Each Answer As String In Answers
               Dim Ref As String = String.Empty
               Answer = BracketsDelete("[]", Answer, Ref, 0, -1, False).Trim(" "c, "-"c)
               Segs(Bit).Answers.Add(Answer.ToUpper)
               Dim Loc As New StructLocation
               Loc.Refx = RefRefx(Ref)
               Segs(Bit).Locations.Add(Loc)
            Next
         End If
      Next
      Return Segs
   End Function

   ''' <summary>
   ''' Lists the genres offered for selection. None is included only when IncludeNone is set, and
   ''' the memory verse, context, chapter-id and letter-prompt genres only for bonuses. Then, per
   ''' orgcodex, BBT drops FromSection and BBB drops ChapterId, LetterPrompt and Acrostic, even when
   ''' BonusFlag would allow them.
   ''' </summary>
   Public Function QuesRegulationJeopardyGenresGet(ByVal BonusFlag As Boolean, ByVal IncludeNone As Boolean) As List(Of EnumGenre)
      Dim Genres As New List(Of EnumGenre)
      For Each Genre As EnumGenre In [Enum].GetValues(GetType(EnumGenre))
         Dim Include As Boolean = True
         If Genre = EnumGenre.None Then
            Include = IncludeNone
         Else
            Select Case Genre
               Case EnumGenre.MemoryVerse, EnumGenre.Context, EnumGenre.ChapterId, EnumGenre.LetterPrompt
                  Include = BonusFlag
            End Select
            Select Case ModInfo.Orgcodex
               Case EnumOrgcodex.BBT
                  Select Case Genre
                     Case EnumGenre.FromSection
                        Include = False
                  End Select
               Case EnumOrgcodex.BBB
                  Select Case Genre
                     Case EnumGenre.ChapterId, EnumGenre.LetterPrompt, EnumGenre.Acrostic
                        Include = False
                  End Select
            End Select
         End If
         If Include Then
            Genres.Add(Genre)
         End If
      Next

      Return Genres
   End Function

   ''' <summary>
   ''' Maps a genre to the list ids used to generate it, per orgcodex. A genre with no case, or an
   ''' orgcodex other than BBT or BBB, yields an empty list. BBB has a narrower mapping than BBT;
   ''' for example, Keyword gives only Keywords1 and FromSection gives FromSectionDifferent.
   ''' </summary>
   Public Function QuesRegulationJeopardyListidsFromGenre(ByVal Genre As EnumGenre) As List(Of EnumListid)
      Dim Listids As New List(Of EnumListid)

      Select Case ModInfo.Orgcodex
         Case EnumOrgcodex.BBT
            Select Case Genre
               Case EnumGenre.MemoryVerse
                  Listids.Add(EnumListid.MemoryVerse)
               Case EnumGenre.ChapterId
                  Listids.Add(EnumListid.ChapterId)
               Case EnumGenre.Concordance
                  Listids.Add(EnumListid.Concordance)
               Case EnumGenre.Spelling
                  Listids.Add(EnumListid.BeginWith)
                  Listids.Add(EnumListid.EndWith)
               Case EnumGenre.Keyword
                  Listids.Add(EnumListid.Keywords1)
                  Listids.Add(EnumListid.Keywords2)
               Case EnumGenre.Manual
                  Listids.Add(EnumListid.ProperPeople)
                  Listids.Add(EnumListid.ProperPlaces)
                  Listids.Add(EnumListid.ProperGroups)
                  Listids.Add(EnumListid.BodyParts)
                  Listids.Add(EnumListid.Animals)
                  Listids.Add(EnumListid.Foods)
               Case EnumGenre.Phrase
                  Listids.Add(EnumListid.BackToBacks)
                  Listids.Add(EnumListid.Alliterations)
                  Listids.Add(EnumListid.Numbers)
                  Listids.Add(EnumListid.Possessives)
                  Listids.Add(EnumListid.AndOrPairs)
               Case EnumGenre.TwoWord
                  Listids.Add(EnumListid.WordsOneLetterDifferent)
                  Listids.Add(EnumListid.WordWithinWord)
                  Listids.Add(EnumListid.Anagrams)
               Case EnumGenre.PutTogether
                  Listids.Add(EnumListid.PutTogetherCommonPhrase)
               Case EnumGenre.Mystery
                  Listids.Add(EnumListid.Mystery)
            End Select
         Case EnumOrgcodex.BBB
            Select Case Genre
               Case EnumGenre.Concordance
                  Listids.Add(EnumListid.Concordance)
               Case EnumGenre.Spelling
                  Listids.Add(EnumListid.BeginWith)
                  Listids.Add(EnumListid.EndWith)
               Case EnumGenre.Keyword
                  Listids.Add(EnumListid.Keywords1)
               Case EnumGenre.Manual
                  Listids.Add(EnumListid.ProperPeople)
                  Listids.Add(EnumListid.ProperPlaces)
                  Listids.Add(EnumListid.BodyParts)
                  Listids.Add(EnumListid.Animals)
                  Listids.Add(EnumListid.Foods)
               Case EnumGenre.Phrase
                  Listids.Add(EnumListid.Numbers)
                  Listids.Add(EnumListid.AndOrPairs)
               Case EnumGenre.FromSection
                  Listids.Add(EnumListid.FromSectionDifferent)
               Case EnumGenre.Mystery
                  Listids.Add(EnumListid.Mystery)
            End Select
      End Select

      Return Listids
   End Function

   ''' <summary>
   ''' Works out which list id a built question belongs to. It first checks header wording written
   ''' by QuesRegulationJeopardyHeader. It then splits the question, tags each answered segment with
   ''' the list ids that all of its answers support, and returns the first id in the priority list
   ''' that every answered segment carries. Failing that, if all answers are single words, it looks
   ''' for a shared prefix or suffix.
   ''' </summary>
   Public Function QuesRegulationJeopardyListidCalc(ByVal Qd As ModQues.StructQuesQd) As EnumListid
      Dim Listid As EnumListid

      If Qd.Header.ToUpper.Contains("COMMON PHRASE") Then
         Listid = EnumListid.PutTogetherCommonPhrase
         Return Listid
      End If
      ' Both spellings are accepted; the tossup header writes "Non-sense Phrases", which
      ' upper-cases to contain "NON-SENSE PHRASE".
      If Qd.Header.ToUpper.Contains("NONSENSE PHRASE") OrElse Qd.Header.ToUpper.Contains("NON-SENSE PHRASE") Then
         Listid = EnumListid.PutTogetherNonsensePhrase
         Return Listid
      End If
      If Qd.Header.ToUpper.Contains("MYSTERY!") Then
         Return EnumListid.Mystery
      End If
      ' The comma matters. FromSectionSame headers are "From the section, " plus the section,
      ' while FromSectionDifferent headers are just "From the section" and fall through to the
      ' per-segment check below.
      If Qd.Header.ToUpper.Contains("FROM THE SECTION, ") Then
         Listid = EnumListid.FromSectionSame
         Return Listid
      End If

      ' AnswerCnt counts segments that have answer text. LeastLength is the length of the shortest
      ' answer, which bounds the prefix and suffix lengths tried at the end. AnswerLength is the
      ' target count for that test.
      Dim AllSingleAnswer As Boolean = True
      Dim AnswerCnt As Integer = 0
      Dim LeastLength As Integer = 0
      Dim AnswerLength As Integer = 0
      Dim Segs As ModQues.StructQuesSeg() = QuesRegulationJeopardySegsFromQd(Qd)
      For Each Seg As ModQues.StructQuesSeg In Segs
         If Seg.Answer <> "" Then
            AnswerCnt += 1
            If Seg.Answers IsNot Nothing Then
               For Each Answer As String In Seg.Answers
                  If Answer.Contains(" ") Then
                     AllSingleAnswer = False
                  End If
                  If LeastLength = 0 Or Answer.Length < LeastLength Then
                     LeastLength = Answer.Length
                  End If
                  ' AnswerLength grows by the segment's answer count once for each of its answers.
                  ' A segment with one answer therefore adds 1, and four one-answer segments give
                  ' 4, which matches the one increment per answer made in the prefix test.
                  AnswerLength += Seg.Answers.Count
               Next
            End If
         End If
      Next

      Dim TwoPartCount As Integer

      Dim Listids(Segs.GetUpperBound(0)) As List(Of EnumListid)
      For SegCnt As Integer = 0 To Segs.Length - 1
         ' A two-part clue has two "--" answer lines, and segments for which IndexOfCount returns
         ' 2 are counted as two-part.
         Dim Pos As Integer = IndexOfCount(Segs(SegCnt).Answer, "--")
         If Pos = 2 Then
            TwoPartCount += 1
         End If
      Next

      Dim TwoPartGenres As EnumListid() = {EnumListid.WordWithinWord, EnumListid.WordsOneLetterDifferent, EnumListid.Anagrams}
      For SegCnt As Integer = 0 To Segs.Length - 1
         Listids(SegCnt) = New List(Of EnumListid)

         Select Case ModInfo.Orgcodex
            Case EnumOrgcodex.BBB
               If Segs(SegCnt).Question <> "" Then
                  If Segs(SegCnt).Question.ToUpper.StartsWith("FROM THE SECTION") Then
                     Listids(SegCnt).Add(EnumListid.FromSectionDifferent)
                  End If
               End If
         End Select

         If Segs(SegCnt).Answers IsNot Nothing AndAlso Segs(SegCnt).Answers.Count > 0 Then

            ' Votes per list id for this segment, indexed by list id value. A list id is kept for
            ' the segment when its votes equal the segment's number of answers, meaning every
            ' answer supports it.
            Dim AnswerGenreCnt(100) As Integer

            ' Two-word relations are tested only when the segment has two answers and exactly two
            ' segments carry answers, both of them two-part. A relation adds 2 votes at once, so
            ' it alone meets the two-answer threshold.
            If Segs(SegCnt).Answers.Count = 2 _
            And TwoPartCount = 2 _
            And TwoPartCount = AnswerCnt Then
               If WordsAreWordWithinWord(Segs(SegCnt).Answers(0), Segs(SegCnt).Answers(1)) Then
                  AnswerGenreCnt(EnumListid.WordWithinWord) += 2
               End If
               If WordsAreOneLetterDifferent(Segs(SegCnt).Answers(0), Segs(SegCnt).Answers(1)) Then
                  AnswerGenreCnt(EnumListid.WordsOneLetterDifferent) += 2
               End If
               If WordsAreAnagrams(Segs(SegCnt).Answers(0), Segs(SegCnt).Answers(1)) Then
                  AnswerGenreCnt(EnumListid.Anagrams) += 2
               End If
            End If

            ' Each answer votes once per list id it is found in. Under BBT, an answer that names a
            ' chapter votes for ChapterId and is looked up no further. Other answers are looked up
            ' in the manual lists at their own verse and through their word's keyword value.
            For AnswerCnt_ As Integer = 0 To Segs(SegCnt).Answers.Count - 1
               Dim chapterx As Integer = 0
               Select Case ModInfo.Orgcodex
                  Case EnumOrgcodex.BBT
                     chapterx = ChapterChapterx(Segs(SegCnt).Answers(AnswerCnt_))
                     If chapterx > 0 Then
                        AnswerGenreCnt(EnumListid.ChapterId) += 1
                     End If
               End Select
               If chapterx = 0 Then
                  ' The range is narrowed to the answer's own verse and the answer text is passed
                  ' as the filter, so only list entries at that verse count.
                  Dim Entries As StructEntry() = _
                     ManlistDbread(New StructRange With {.Type = EnumRangeType.Custom, .CustomRefxLow = Segs(SegCnt).Locations(AnswerCnt_).Refx, .CustomRefxHigh = Segs(SegCnt).Locations(AnswerCnt_).Refx}, _
                                   Nothing, _
                                   EnumSortOrder.Chrono, _
                                   0, _
                                   0, _
                                   0, _
                                   Segs(SegCnt).Answers(AnswerCnt_), _
                                   False, _
                                   False, _
                                   False, _
                                   False, _
                                   False)
                  If Entries IsNot Nothing Then
                     Dim Entries_ As New List(Of EnumListid)
                     ' Entries_ lets each list id vote at most once per answer, even when several
                     ' entries at the verse match.
                     For Each Entry As StructEntry In Entries
                        If Segs(SegCnt).Answers.Contains(Entry.Text) Then
                           If Entries_.Contains(Entry.Listid) = False Then
                              AnswerGenreCnt(Entry.Listid) += 1
                              Entries_.Add(Entry.Listid)
                           End If
                        End If
                     Next
                  End If
                  If Segs(SegCnt).Answers(AnswerCnt_).Contains(" ") = False Then
                     ' A single-word answer votes for the keyword value stored on its word record
                     ' when that value is above zero; the value is used directly as the vote
                     ' index.
                     Dim Wordx As Integer = WordWordx(Segs(SegCnt).Answers(AnswerCnt_))
                     If TextData.Wordxs(Wordx).Keyword > 0 Then
                        AnswerGenreCnt(TextData.Wordxs(Wordx).Keyword) += 1
                     End If
                  End If
               End If
            Next

            ' Only list id values from Keywords1 up to the top of the vote array are considered.
            For ListidCnt As Integer = EnumListid.Keywords1 To AnswerGenreCnt.GetUpperBound(0) Step 1
               If AnswerGenreCnt(ListidCnt) = Segs(SegCnt).Answers.Count Then
                  Listids(SegCnt).Add(ListidCnt)
               End If
            Next
         End If
      Next

      ' Priority order: the first list id that every answered segment carries wins. If all
      ' segments carry both Animals and Keywords1, Animals is returned because it comes first.
      Dim Listidxs As EnumListid() = {EnumListid.FromSectionSame, _
                                      EnumListid.FromSectionDifferent, _
                                      EnumListid.ProperPeople, _
                                      EnumListid.ProperPlaces, _
                                      EnumListid.ProperGroups, _
                                      EnumListid.Foods, _
                                      EnumListid.BodyParts, _
                                      EnumListid.Animals, _
                                      EnumListid.Colors, _
                                      EnumListid.Numbers, _
                                      EnumListid.BackToBacks, _
                                      EnumListid.Possessives, _
                                      EnumListid.Alliterations, _
                                      EnumListid.AndOrPairs, _
                                      EnumListid.Keywords1, _
                                      EnumListid.Keywords2, _
                                      EnumListid.WordWithinWord, _
                                      EnumListid.WordsOneLetterDifferent, _
                                      EnumListid.Anagrams, _
                                      EnumListid.ChapterId, _
                                      EnumListid.BeginWith, _
                                      EnumListid.EndWith, _
                                      EnumListid.Contain}

      For Each Listidx As EnumListid In Listidxs
         Dim FoundCnt As Integer = 0
         For SegCnt As Integer = 0 To Segs.Length - 1
            If Listids(SegCnt).Contains(Listidx) Then
               FoundCnt += 1
            End If
         Next
         ' FoundCnt must be above zero, so a question with no answered segments does not match
         ' here, and it must equal AnswerCnt, so that every answered segment shares the list id.
         If FoundCnt > 0 Then
            If FoundCnt = AnswerCnt Then
               Return Listidx
            End If
         End If
      Next

      ' Spelling fallback. It tries prefix and suffix lengths from one less than the shortest
      ' answer down to 1. For SING, SONG, SAND and SEAT the shortest length is 4. At lengths 3 and
      ' 2 there is no common prefix or suffix. At length 1 all four start with "S", which gives
      ' BeginWith.
      If Listid = EnumListid.None And AllSingleAnswer Then
         For AnswerCheck As Integer = LeastLength - 1 To 1 Step -1
            Dim Answer1 As String = String.Empty
            Dim Answer2 As String = String.Empty
            Dim AnswerCnt1 As Integer = 0
            Dim AnswerCnt2 As Integer = 0

            For Each Seg As ModQues.StructQuesSeg In Segs
               If Seg.Answers IsNot Nothing Then
                  For Each Answer As String In Seg.Answers
                     If Answer <> "" Then
                        ' The first answer fixes Answer1, and each later answer adds to AnswerCnt1
                        ' only when its prefix of the same length matches. The suffix test below
                        ' works the same way with Answer2.
                        If Answer1 = "" OrElse (Answer.Length >= AnswerCheck AndAlso Answer.Substring(0, AnswerCheck) = Answer1) Then
                           Answer1 = Answer.Substring(0, AnswerCheck)
                           AnswerCnt1 += 1
                        End If
                        If Answer2 = "" OrElse (Answer.Length >= AnswerCheck AndAlso Answer.Substring(Answer.Length - AnswerCheck) = Answer2) Then
                           Answer2 = Answer.Substring(Answer.Length - AnswerCheck)
                           AnswerCnt2 += 1
                        End If
                     End If
                  Next
                  ' When the number of matching answers reaches AnswerLength, every answer shares
                  ' the prefix or suffix. The prefix is checked first, so a question that matches
                  ' both returns BeginWith.
                  If AnswerCnt1 = AnswerLength Then
                     Listid = EnumListid.BeginWith
                     Exit For
                  End If
                  If AnswerCnt2 = AnswerLength Then
                     Listid = EnumListid.EndWith
                     Exit For
                  End If
               End If
            Next
            If Listid <> EnumListid.None Then
               Exit For
            End If
         Next
      End If


      Return Listid

   End Function

   ''' <summary>
   ''' Produces the bonus entries for set Setx. QuesRegulationJeopardyBonusPick pairs bonuses into
   ''' break entries, so BonusMax bonuses become BonusMax / 2 entries. When fewer come back, the
   ''' round is named in DuplicatedBonusSets and existing entries are repeated, with the teams
   ''' swapped, until the count reaches BonusMax / 2.
   ''' </summary>
   Public Function QuesRegulationJeopardyBonus(ByVal Setx As Integer, _
                                               ByVal BonusMax As Integer, _
                                               ByVal Extra As Boolean, _
                                               ByRef RegulationJeopardyBonus As ModQuesRegulationJeopardy.StructQuesRegulationJeopardy, _
                                               ByRef AllAutoboQds() As ModQues.StructQuesQd, _
                                               ByRef AllSegs() As ModQues.StructQuesSeg, _
                                               ByRef DuplicatedBonusSets As List(Of String)) As List(Of ModQues.StructQuesQd)
      Dim Qds As New List(Of ModQues.StructQuesQd)
      Dim Count As Integer = 0
      Dim ShowProgress As Boolean = True
      Dim BonusQds() As ModQues.StructQuesQd = QuesRegulationJeopardyBonusPick(Setx, BonusMax, Extra, ShowProgress, RegulationJeopardyBonus, AllAutoboQds, AllSegs, Count)

      ' No attempt of the pick succeeded, so an empty list is returned and no duplication is
      ' tried.
      If BonusQds Is Nothing Then
         Return Qds
      End If
      Qds.AddRange(BonusQds)

      If BonusQds.Length < (BonusMax / 2) Then
         DuplicatedBonusSets.Add("Round " & Setx.ToString)
         Count = BonusQds.Length
         ' With BonusMax 10 and three break entries returned, two copies are added, of the first
         ' and second entries, numbered on from the last entry's Nbr.
         Do While Count <> (BonusMax / 2)
            Dim Nbr As Integer = BonusQds(BonusQds.Length - 1).Nbr
            For Each BonusQd As ModQues.StructQuesQd In BonusQds
               Dim ModQd As New ModQues.StructQuesQd
               ModQd = BonusQd
               ' LEFT TEAM and RIGHT TEAM are swapped through a temporary placeholder, so the
               ' second replacement does not undo the first; each copy is played with the teams in
               ' the other order.
               ModQd.Question = ModQd.Question.Replace("LEFT TEAM", "ZZZZ ZZZZ")
               ModQd.Question = ModQd.Question.Replace("RIGHT TEAM", "LEFT TEAM")
               ModQd.Question = ModQd.Question.Replace("ZZZZ ZZZZ", "RIGHT TEAM")
               Nbr += 1
               ModQd.Nbr = Nbr
               ' The header keeps everything up to its last space and takes the new number, so
               ' "BONUS BREAK 2" becomes "BONUS BREAK 6" for Nbr 6.
               ModQd.Header = ModQd.Header.Substring(0, ModQd.Header.LastIndexOf(" ") + 1) & Nbr.ToString
               ModQd.JeopardyBonus = True
               Qds.Add(ModQd)
               Count += 1
               If Count = (BonusMax / 2) Then
                  Exit For
               End If
            Next
         Loop
      End If

      Return Qds
   End Function

   ''' <summary>
   ''' Retries the whole bonus pick up to QuestionsAttemptMax times. The set is copied before the
   ''' first try and restored after each failed one, so a failed try leaves no guids, verses,
   ''' answers or counts behind. The last try is flagged as final, which lets practice competitions
   ''' accept a partial result. Cancelling progress ends the loop early.
   ''' </summary>
   Private Function QuesRegulationJeopardyBonusPick(ByVal Setx As Integer, _
                                                    ByVal BonusMax As Integer, _
                                                    ByVal Extra As Boolean, _
                                                    ByVal ShowProgress As Boolean, _
                                                    ByRef RegulationJeopardyBonus As StructQuesRegulationJeopardy, _
                                                    ByRef AllAutoboQds() As ModQues.StructQuesQd, _
                                                    ByRef AllSegs() As ModQues.StructQuesSeg, _
                                                    ByRef ManualCount As Integer) As ModQues.StructQuesQd()
      Dim QuestionsAttemptMax As Integer = 20
      Dim SetCopy As ModQuesRegulationJeopardy.StructQuesRegulationJeopardy.StructQuesRegulationJeopardySet = QuesRegulationJeopardySetCopy(RegulationJeopardyBonus.Set)
      Dim BonusQds() As ModQues.StructQuesQd = Nothing

      For QuestionsCount As Integer = 1 To QuestionsAttemptMax
         If ProgressCanceled Then
            Exit For
         End If

         Dim Attempt As String = String.Empty
         If QuestionsCount > 1 Then
            Attempt = " — Attempt " & QuestionsCount.ToString
         End If

         Dim Fluff As String = String.Empty
         If ProgInfo.Id = EnumProgId.QuestionIndex Then
            Fluff &= " (" & ManualCount.ToString & ") "
         End If

         ' Only the last try passes FinalAttempt as True.
         BonusQds = QuesRegulationJeopardyBonusPick_BBX(Setx, BonusMax, Extra, (QuestionsCount = QuestionsAttemptMax), True, RegulationJeopardyBonus, AllAutoboQds, AllSegs, 0)
         If BonusQds IsNot Nothing Then
            Exit For
         End If
         RegulationJeopardyBonus.Set = QuesRegulationJeopardySetCopy(SetCopy)

      Next

      ' The status bar progress is reset once the tries are over, whether or not one succeeded.
      UpdateProgress(True, 0, 0, "")

      Return BonusQds
   End Function

   ''' <summary>
   ''' Runs one bonus pick. It asks ModQuesAutobo for two bonuses per guide (one for an
   ''' extra-question guide), records each success in the set usage and counts, and stops at
   ''' BonusMax. A guide that cannot be filled is rolled back; then, under QuestionPro, the pick
   ''' ends unless the try is final, and elsewhere MANUAL placeholders fill the slots. Collected
   ''' bonuses are paired into team-labelled breaks, with the extras appended.
   ''' </summary>
   Private Function QuesRegulationJeopardyBonusPick_BBX(ByVal Setx As Integer, _
                                                        ByVal BonusMax As Integer, _
                                                        ByVal Extra As Boolean, _
                                                        ByVal FinalAttempt As Boolean, _
                                                        ByVal ShowProgress As Boolean, _
                                                        ByRef RegulationJeopardyBonus As StructQuesRegulationJeopardy, _
                                                        ByRef AllAutoboQds() As ModQues.StructQuesQd, _
                                                        ByRef AllSegs() As ModQues.StructQuesSeg, _
                                                        ByRef SetManualCount As Integer) As ModQues.StructQuesQd()
      ' The current status label text is kept so the progress messages shown during the pick can
      ' return to it at the end.
      Dim Text As String = StatusBarLabelProgress.Text
      Dim Bonuses As New List(Of ModQues.StructQuesQd)

      ' The batch genre table is copied on entry, and the copy is put back in place when the pick
      ' succeeds.
      Dim GenreCopy(RegulationJeopardyBonus.Batch.Genres.GetUpperBound(0)) As ModQuesRegulationJeopardy.StructQuesRegulationJeopardyGenre
      Array.Copy(RegulationJeopardyBonus.Batch.Genres, GenreCopy, RegulationJeopardyBonus.Batch.Genres.Length)

      Dim GuideCount As Integer
      Dim Guides As List(Of ModQuesRegulationJeopardy.StructQuesRegulationJeopardyGuide) = QuesRegulationJeopardyBonusPick_BBX_Guides(RegulationJeopardyBonus, Extra)
      For Each Guide As ModQuesRegulationJeopardy.StructQuesRegulationJeopardyGuide In Guides
         GuideCount += 1
         UpdateProgress(ShowProgress, GuideCount, Guides.Count, Text)

         Dim ExtraQuestion As Boolean = Guide.ExtraQuestion
         Dim BonusSet As New List(Of ModQues.StructQuesQd)
         ' Memory verse bonuses always ask for unique references, whatever the struct's
         ' UniqueRefsFlag says.
         Dim UniqueRefsFlag As Boolean = RegulationJeopardyBonus.UniqueRefsFlag
         If Guide.Kind = ModQues.EnumQuesKindBBX.BoMemoryVerse Then
            UniqueRefsFlag = True
         End If
         Dim UniqueAnswersFlag As Boolean = False
         If UniqueRefsFlag = False Or ModInfo.Orgcodex = EnumOrgcodex.BBB Then
            UniqueAnswersFlag = True
         End If

         ' One category is drawn at random from the guide's candidates; the guides built by
         ' QuesRegulationJeopardyBonusPick_BBX_Guides carry exactly one.
         Dim Itemx As Integer = RandomGet(0, Guide.Categorys.Count - 1)
         Guide.Category = Guide.Categorys(Itemx)

         ' A normal guide needs a bonus for each team, so two; an extra-question guide needs one.
         Dim Seted As Integer = 2
         If Guide.ExtraQuestion Then
            Seted = 1
         End If

         Dim ShuffleOnceUsedAttemptMax As Integer = -1

         ' The set is snapshotted per guide, so a guide that produces only one of its two bonuses
         ' can be rolled back.
         Dim SetCopy As ModQuesRegulationJeopardy.StructQuesRegulationJeopardy.StructQuesRegulationJeopardySet = QuesRegulationJeopardySetCopy(RegulationJeopardyBonus.Set)
         Dim UsedListids As New List(Of EnumListid)

         For [Set] As Integer = 0 To Seted - 1
            If IsEven([Set]) Then
               ShuffleOnceUsedAttemptMax = -1
            End If

            Dim BonusQd As ModQues.StructQuesQd = _
               ModQuesAutobo.QuesJeopardyAutoboGenBonusWithLimits(AllAutoboQds, _
                                                                  AllSegs, _
                                                                  Guide.Kind, _
                                                                  Guide.Category, _
                                                                  (Guide.Kind = ModQues.EnumQuesKindBBX.BoMemoryVerse), _
                                                                  UniqueRefsFlag, _
                                                                  ExtraQuestion, _
                                                                  False, _
                                                                  ShuffleOnceUsedAttemptMax, _
                                                                  RegulationJeopardyBonus)
            ' RefxLow above 0 marks a generated bonus. Its usage is merged into the set: guids
            ' from local usage and from AddTo; verses, except for BBB bonus guides; answers; and
            ' subjects when QuesAutoboGenBonusSubjectRemember asks for them, taking the AddTo
            ' subjects first and otherwise the bonus subject.
            If BonusQd.RefxLow > 0 Then
               BonusQd.Listid = ModQues.QuesCategoryListid(BonusQd.Kind, BonusQd.Category)
               BonusSet.Add(BonusQd)
               RegulationJeopardyBonus.Set.Counts.Category(BonusSet([Set]).Kind, BonusSet([Set]).Category) += 1
               RegulationJeopardyBonus.Set.Used.Guids.AddRange(RegulationJeopardyBonus.Local.Used.Guids)
               If BonusSet([Set]).AddTo.Guids IsNot Nothing AndAlso BonusSet([Set]).AddTo.Guids.Count > 0 Then
                  RegulationJeopardyBonus.Set.Used.Guids.AddRange(BonusSet([Set]).AddTo.Guids)
               End If
               If ModInfo.Orgcodex = EnumOrgcodex.BBB And Guide.Tubo = ModQues.EnumQuesTubo.Bonus Then
               Else
                  RegulationJeopardyBonus.Set.Used.Refxs.AddRange(RegulationJeopardyBonus.Local.Used.Refxs)
               End If
               RegulationJeopardyBonus.Set.Used.Answers.AddRange(RegulationJeopardyBonus.Local.Used.Answers)
               If QuesAutoboGenBonusSubjectRemember(BonusSet([Set]).Kind, BonusSet([Set]).Category) Then
                  If BonusSet([Set]).AddTo.Subjects IsNot Nothing AndAlso BonusSet([Set]).AddTo.Subjects.Count > 0 Then
                     RegulationJeopardyBonus.Set.Used.Subjects.AddRange(BonusSet([Set]).AddTo.Subjects)
                  ElseIf BonusSet([Set]).Subject <> "" Then
                     RegulationJeopardyBonus.Set.Used.Subjects.Add(BonusSet([Set]).Subject)
                  End If
               End If
               ' A bonus whose lowest verse lies outside Range is counted with review flag 1, any
               ' other with flag 0, in Counts.Review under the guide's tubo.
               Dim ReviewFlag As Integer = 0
               Dim InRangeFlag As Boolean = RangeRefxIn(RegulationJeopardyBonus.Range, BonusSet([Set]).RefxLow, False, True)
               If InRangeFlag = False Then
                  ReviewFlag = 1
               End If
               RegulationJeopardyBonus.Set.Counts.Review(Guide.Tubo, ReviewFlag) += 1

            Else
               ' If the first bonus of a guide fails, the second is not tried, which leaves
               ' BonusSet short.
               Exit For
            End If
         Next

         ' Only a complete guide contributes. Each of its bonuses is stamped with the set and
         ' guide number and headed "BONUS" or "EXTRA BONUS".
         If BonusSet.Count = Seted Then
            For Each Qd As ModQues.StructQuesQd In BonusSet
               Qd.Setx = Setx
               Qd.Nbr = Guide.Nbr
               Qd.JeopardyBonus = True
               If Guide.ExtraQuestion Then
                  Qd.Header = "EXTRA BONUS"
                  Qd.Extra = True
               Else
                  Qd.Header = "BONUS"
               End If
               Bonuses.Add(Qd)
            Next
         Else
            ' For an incomplete guide, the set goes back to the per-guide snapshot and the partial
            ' bonuses are dropped.
            RegulationJeopardyBonus.Set = QuesRegulationJeopardySetCopy(SetCopy)
            BonusSet.Clear()
            If ProgInfo.Id = EnumProgId.QuestionPro Then
               If FinalAttempt Then
               Else
                  Exit For
               End If
            Else
               ' Outside QuestionPro, the gap is filled with placeholder questions reading
               ' "MANUAL" plus the tubo, kind and category titles, one for each slot of the guide;
               ' SetManualCount is raised for each.
               For Seted_ As Integer = 0 To Seted - 1
                  Dim Manualie As New ModQues.StructQuesQd
                  Manualie.Key = 0
                  Manualie.Kind = Guide.Kind
                  Manualie.Category = Guide.Category
                  If Manualie.Kind = -1 Then
                     Manualie.Kind = 7
                     Manualie.Points = 0
                  End If
                  Manualie.Question = "MANUAL " & ModQues.QuesTuboTitle(Guide.Tubo) & " " & ModQues.QuesKindTitle(Manualie.Kind)
                  If Manualie.Category > 0 Then
                     Manualie.Question &= " " & ModQues.QuesCategoryTitle(ModInfo.Orgcodex, Manualie.Kind, Manualie.Category, True, True)
                  End If
                  SetManualCount += 1
                  Bonuses.Add(Manualie)
               Next
            End If
         End If

         ' Drawing guides stops once enough bonuses exist; placeholders count toward BonusMax.
         If Bonuses.Count = BonusMax Then
            Exit For
         End If
      Next

      Dim BonusQds_ As ModQues.StructQuesQd() = Nothing

      ' The result is accepted when it holds BonusMax bonuses, or on the final try of a practice
      ' competition when it holds at least one. Otherwise Nothing is returned and the caller tries
      ' again.
      If Bonuses.Count = BonusMax Or ((RegulationJeopardyBonus.CompetitionType = ModQues.EnumQuesCompetitionType.PracticeTeam _
                                       Or RegulationJeopardyBonus.CompetitionType = ModQues.EnumQuesCompetitionType.PracticeIndi) _
      And FinalAttempt And Bonuses.Count > 0) Then
         RegulationJeopardyBonus.Batch.Genres = GenreCopy

         UpdateProgress(ShowProgress, StatusBarProgressBar.Value, StatusBarProgressBar.Maximum, Text & ": " & "Mixing")

         ' Break entries are numbered after the tossups, starting one past SetQuesPer +
         ' SetQuesExtraTu.
         Dim SetMax As Integer = RegulationJeopardyBonus.SetQuesPer + RegulationJeopardyBonus.SetQuesExtraTu
         Dim Extras As New List(Of ModQues.StructQuesQd)
         Dim BreakXses As New List(Of Integer)
         ' Extras are held back and appended at the end. Each even index of a non-extra bonus
         ' starts a pair with the next index; with two bonuses per guide, that is the pair one
         ' guide produced.
         For QdCount As Integer = 0 To Bonuses.Count - 1
            If Bonuses(QdCount).Extra Then
               Extras.Add(Bonuses(QdCount))
            Else
               If IsEven(QdCount) Then
                  BreakXses.Add(QdCount)
               End If
            End If
         Next
         Dim RReturned As New List(Of ModQues.StructQuesQd)
         If BreakXses.Count > 0 Then
            ' ContextFound notes whether any pair is led by a context-verse bonus. If one is, the
            ' pairs are reshuffled until a context-verse break lands among the first three.
            Dim ContextFound As Boolean = False
            For Each BreakX As Integer In BreakXses
               If Bonuses(BreakX).Kind = ModQues.EnumQuesKindBBX.ContextVerse Then
                  ContextFound = True
               End If
            Next
            While True
               Dim LeaveLoop As Boolean = False
               Dim Team As String = String.Empty
               Dim OppositeTeam As String = String.Empty
               Dim BonusCount As Integer = 0
               ' BreaksFirst starts at random and is flipped before the first half of each pair,
               ' so the team that goes first alternates between breaks. Starting from False, break
               ' 1 runs LEFT then RIGHT and break 2 runs RIGHT then LEFT.
               Dim BreaksFirst As Boolean = RandomGet(0, 1)
               Dim BreaksUsed As New List(Of Integer)
               For BreakCount As Integer = 1 To BreakXses.Count
                  ' Pairs are taken in the order RandomGetUsed gives, with BreaksUsed holding the
                  ' picks made so far.
                  Dim BreakXs As Integer = RandomGetUsed(0, BreakXses.Count - 1, BreaksUsed, -1)
                  Dim BreakNew As New ModQues.StructQuesQd
                  ' The break entry starts as a copy of the pair's first bonus and keeps its kind.
                  ' Its question is rebuilt from both halves, and Listid2 takes the list id of the
                  ' second half.
                  BreakNew = Bonuses(BreakXses(BreakXs))
                  BreakNew.Question = ""
                  SetMax += 1
                  For QuestionCnt As Integer = BreakXses(BreakXs) To BreakXses(BreakXs) + 1
                     BonusCount += 1
                     If IsOdd(BonusCount) Then
                        BreaksFirst = Not BreaksFirst
                        If BreaksFirst Then
                           Team = "LEFT TEAM"
                           OppositeTeam = "RIGHT TEAM"
                        Else
                           Team = "RIGHT TEAM"
                           OppositeTeam = "LEFT TEAM"
                        End If
                     Else
                        Team = OppositeTeam
                     End If
                     ' The halves are separated by a line feed and "₿", and each starts with "LEFT
                     ' TEAM BONUS" or "RIGHT TEAM BONUS" on its own line. RefHighLow then sets
                     ' RefxLow and RefxHigh from the combined text.
                     StringAddDelim(BreakNew.Question, vbLf & "₿")
                     BreakNew.Nbr = SetMax
                     BreakNew.Header = "BONUS BREAK " & BreakCount.ToString
                     BreakNew.Question &= Team & " BONUS" & vbLf
                     BreakNew.Question &= Bonuses(QuestionCnt).Question
                     If QuestionCnt = BreakXses(BreakXs) + 1 Then
                        Dim _Qd As ModQues.StructQuesQd = Bonuses(QuestionCnt)
                        BreakNew.Listid2 = _Qd.Listid
                     End If
                     RefHighLow(Nothing, BreakNew.Question, BreakNew.RefxLow, BreakNew.RefxHigh)
                  Next
                  RReturned.Add(BreakNew)
                  ' Kind here is that of the pair's first bonus, so a break led by a context verse
                  ' in positions 1 to 3 ends the reshuffle.
                  If BreakNew.Kind = ModQues.EnumQuesKindBBX.ContextVerse And BreakCount <= 3 Then
                     LeaveLoop = True
                  End If
               Next
               If LeaveLoop Or ContextFound = False Then
                  Exit While
               End If
               RReturned.Clear()
            End While
         End If
         RReturned.AddRange(Extras)
         BonusQds_ = RReturned.ToArray
      End If

      UpdateProgress(ShowProgress, StatusBarProgressBar.Value, StatusBarProgressBar.Maximum, Text)

      Return BonusQds_

   End Function

   ''' <summary>
   ''' Returns the guides for one pick. With Extra it returns SetQuesExtraBo extra-question guides
   ''' for once-used category bonuses and nothing else. Otherwise it draws one of several five-kind
   ''' templates per orgcodex (six for BBT, three for BBB) and makes one bonus guide per kind, in
   ''' template order.
   ''' </summary>
   Private Function QuesRegulationJeopardyBonusPick_BBX_Guides(ByVal RegulationJeopardyBonus As ModQuesRegulationJeopardy.StructQuesRegulationJeopardy, _
                                                               ByVal Extra As Boolean) As List(Of ModQuesRegulationJeopardy.StructQuesRegulationJeopardyGuide)
      Dim Guides As New List(Of ModQuesRegulationJeopardy.StructQuesRegulationJeopardyGuide)

      If Extra Then
         If RegulationJeopardyBonus.SetQuesExtraBo > 0 Then
            For ExtraCnt As Integer = 1 To RegulationJeopardyBonus.SetQuesExtraBo
               Dim Guide As New ModQuesRegulationJeopardy.StructQuesRegulationJeopardyGuide
               Guide.ExtraQuestion = True
               Guide.BatchKey = -1
               Guide.Nbr = 0
               Guide.Tubo = ModQues.EnumQuesTubo.Bonus
               Guide.Kind = ModQues.EnumQuesKindBBX.BoCategory
               Guide.Categorys = New List(Of ModQues.EnumQuesCategoryBBX)
               Guide.Categorys.Add(ModQues.EnumQuesCategoryBBX.OnceUsed)
               Guides.Add(Guide)
            Next
         End If
         Return Guides
      End If

      Dim RangeSupport As Integer = ModSt.RangeChaptersMax(RegulationJeopardyBonus.Range)
      ' Templates containing a chapter-id bonus are rejected and redrawn when RangeChaptersMax is
      ' below 3.
      Dim ChapterIdOk As Boolean = RangeSupport < 3
      Dim BonusTypeCountMax As Integer

      Select Case ModInfo.Orgcodex
         Case EnumOrgcodex.BBT
            BonusTypeCountMax = 6
         Case EnumOrgcodex.BBB
            BonusTypeCountMax = 3
      End Select

      Dim BonusTypes As New List(Of ModQues.EnumQuesKindBBX)

      ' BBB templates have no chapter-id bonus and leave the loop at once. The BBT draws 0, 1 and
      ' 5 include one, and they are redrawn when the range is too small.
      Do
         Dim BonusTypeCount As Integer = RandomGet(0, BonusTypeCountMax - 1)
         Select Case ModInfo.Orgcodex
            Case EnumOrgcodex.BBT
               Select Case BonusTypeCount
                  Case 0, 1
                     BonusTypes.Add(ModQues.EnumQuesKindBBX.BoMemoryVerse)
                     BonusTypes.Add(ModQues.EnumQuesKindBBX.BoContext)
                     BonusTypes.Add(ModQues.EnumQuesKindBBX.BoCategory)
                     BonusTypes.Add(ModQues.EnumQuesKindBBX.BoCategory)
                     BonusTypes.Add(ModQues.EnumQuesKindBBX.BoChapterId)
                  Case 2, 3
                     BonusTypes.Add(ModQues.EnumQuesKindBBX.BoMemoryVerse)
                     BonusTypes.Add(ModQues.EnumQuesKindBBX.BoContext)
                     BonusTypes.Add(ModQues.EnumQuesKindBBX.BoCategory)
                     BonusTypes.Add(ModQues.EnumQuesKindBBX.BoCategory)
                     BonusTypes.Add(ModQues.EnumQuesKindBBX.BoConcordance)
                  Case 4
                     BonusTypes.Add(ModQues.EnumQuesKindBBX.BoMemoryVerse)
                     BonusTypes.Add(ModQues.EnumQuesKindBBX.BoContext)
                     BonusTypes.Add(ModQues.EnumQuesKindBBX.BoContext)
                     BonusTypes.Add(ModQues.EnumQuesKindBBX.BoCategory)
                     BonusTypes.Add(ModQues.EnumQuesKindBBX.BoCategory)
                  Case 5
                     BonusTypes.Add(ModQues.EnumQuesKindBBX.BoMemoryVerse)
                     BonusTypes.Add(ModQues.EnumQuesKindBBX.BoContext)
                     BonusTypes.Add(ModQues.EnumQuesKindBBX.BoContext)
                     BonusTypes.Add(ModQues.EnumQuesKindBBX.BoCategory)
                     BonusTypes.Add(ModQues.EnumQuesKindBBX.BoChapterId)
               End Select
            Case EnumOrgcodex.BBB
               Select Case BonusTypeCount
                  Case 0
                     BonusTypes.Add(ModQues.EnumQuesKindBBX.BoMemoryVerse)
                     BonusTypes.Add(ModQues.EnumQuesKindBBX.BoContext)
                     BonusTypes.Add(ModQues.EnumQuesKindBBX.BoContext)
                     BonusTypes.Add(ModQues.EnumQuesKindBBX.BoCategory)
                     BonusTypes.Add(ModQues.EnumQuesKindBBX.BoConcordance)
                  Case 1
                     BonusTypes.Add(ModQues.EnumQuesKindBBX.BoMemoryVerse)
                     BonusTypes.Add(ModQues.EnumQuesKindBBX.BoContext)
                     BonusTypes.Add(ModQues.EnumQuesKindBBX.BoContext)
                     BonusTypes.Add(ModQues.EnumQuesKindBBX.BoCategory)
                     BonusTypes.Add(ModQues.EnumQuesKindBBX.BoCategory)
                  Case 2
                     BonusTypes.Add(ModQues.EnumQuesKindBBX.BoMemoryVerse)
                     BonusTypes.Add(ModQues.EnumQuesKindBBX.BoContext)
                     BonusTypes.Add(ModQues.EnumQuesKindBBX.BoCategory)
                     BonusTypes.Add(ModQues.EnumQuesKindBBX.BoCategory)
                     BonusTypes.Add(ModQues.EnumQuesKindBBX.BoConcordance)
               End Select
         End Select
         If ChapterIdOk And BonusTypes.Contains(ModQues.EnumQuesKindBBX.BoChapterId) Then
            BonusTypes.Clear() 'Might as well start over fresh...
         Else
            Exit Do
         End If
      Loop

      For Each Item As ModQues.EnumQuesKindBBX In BonusTypes
         Dim Guide As New ModQuesRegulationJeopardy.StructQuesRegulationJeopardyGuide
         Guide.BatchKey = -1
         Guide.Nbr = 0
         Guide.Tubo = ModQues.EnumQuesTubo.Bonus
         Guide.Kind = Item
         Guide.Categorys = New List(Of ModQues.EnumQuesCategoryBBX)
         ' Each guide carries the single category value -1, which BonusPick_BBX passes on to the
         ' generator as the category.
         Guide.Categorys.Add(-1)
         Guides.Add(Guide)
      Next

      Return Guides
   End Function

   ''' <summary>
   ''' Reports whether Qd has the given kind and one of the given categories. When it does, the
   ''' counter of every listed category under that kind is raised, not only the matching one. With
   ''' categories People and Places and a People bonus, both counters go up by one.
   ''' </summary>
   Private Function QuesRegulationJeopardyBonusPick_BBX_BulkCategory(ByVal Qd As ModQues.StructQuesQd, _
                                                       ByVal Kind As ModQues.EnumQuesKindBBX, _
                                                       ByVal Categorys() As ModQues.EnumQuesCategoryBBX, _
                                                       ByRef CategoryCount(,) As Integer) As Boolean
      Dim IsIt As Boolean

      If Qd.Kind = Kind Then
         For Each Category As ModQues.EnumQuesCategoryBBX In Categorys
            If Category = Qd.Category Then
               IsIt = True
               Exit For
            End If
         Next
         If IsIt Then
            For Each Category As ModQues.EnumQuesCategoryBBX In Categorys
               CategoryCount(Kind, Category) += 1
            Next
         End If
      End If

      Return IsIt
   End Function

   ''' <summary>
   ''' Sets the per-set limits used while generating: kind and category arrays sized for the
   ''' orgcodex with maxima of -1, review limits split between range and review verses, block limits
   ''' when the range has several blocks, and per-orgcodex caps on context verses and category
   ''' bonuses.
   ''' </summary>
   Public Sub QuesRegulationJeopardyBonusLimits(ByVal Setx As Integer, ByRef RegulationJeopardy As StructQuesRegulationJeopardy)

      Dim CheckAutobox As Boolean
      If RegulationJeopardy.Range.Type = ModSt.EnumRangeType.Breakdown And RegulationJeopardy.Range.Breakdownx > 0 Then
         CheckAutobox = True
      End If
      Dim RangeChaptersMax As Integer = ModSt.RangeChaptersMax(RegulationJeopardy.Range)

      ReDim RegulationJeopardy.Set.Limits.KindMin(ModQues.QuesKindLength(ModInfo.Orgcodex) - 1)
      ReDim RegulationJeopardy.Set.Limits.KindMax(ModQues.QuesKindLength(ModInfo.Orgcodex) - 1)
      ReDim RegulationJeopardy.Set.Limits.CategoryMin(ModQues.QuesKindLength(ModInfo.Orgcodex) - 1, ModQues.QuesCategoryLength(ModInfo.Orgcodex) - 1)
      ReDim RegulationJeopardy.Set.Limits.CategoryMax(ModQues.QuesKindLength(ModInfo.Orgcodex) - 1, ModQues.QuesCategoryLength(ModInfo.Orgcodex) - 1)
      ReDim RegulationJeopardy.Set.Limits.ReviewMax(1)
      ' ReviewMax(1) allows SelectReviews review questions and ReviewMax(0) the rest of the set;
      ' with SetQuesPer 20 and SelectReviews 4 they are 4 and 16.
      RegulationJeopardy.Set.Limits.ReviewMax(1) = RegulationJeopardy.SelectReviews
      RegulationJeopardy.Set.Limits.ReviewMax(0) = RegulationJeopardy.SetQuesPer - RegulationJeopardy.SelectReviews

      For KindCount As Integer = 0 To RegulationJeopardy.Set.Limits.KindMax.GetUpperBound(0)
         RegulationJeopardy.Set.Limits.KindMax(KindCount) = -1
      Next

      For Kind As Integer = 0 To RegulationJeopardy.Set.Limits.CategoryMax.GetUpperBound(0)
         For CategoryCount As Integer = 0 To RegulationJeopardy.Set.Limits.CategoryMax.GetUpperBound(1)
            RegulationJeopardy.Set.Limits.CategoryMin(Kind, CategoryCount) = -1
            RegulationJeopardy.Set.Limits.CategoryMax(Kind, CategoryCount) = -1
         Next
      Next

      Dim Blockxs As List(Of Integer) = RangeBlockxs(RegulationJeopardy.Range)
      ' With several blocks, each block gets at most the whole-number share of the set: SetQuesPer
      ' 20 over 3 blocks gives BlockMax 6 and BlockResetMax 18. Counts.Blocks is sized up to the
      ' last block index so it can be indexed by block number.
      If Blockxs.Count > 1 Then
         Dim Blockx As Integer = Blockxs(Blockxs.Count - 1)
         ReDim RegulationJeopardy.Set.Counts.Blocks(Blockx)
         RegulationJeopardy.Set.Limits.BlockMax = Int(RegulationJeopardy.SetQuesPer / Blockxs.Count)
         RegulationJeopardy.Set.Limits.BlockResetMax = RegulationJeopardy.Set.Limits.BlockMax * Blockxs.Count
         RegulationJeopardy.Set.Counts.BlockReset = 0
      End If

      Select Case ModInfo.Orgcodex
         Case EnumOrgcodex.BBT
            ' Both orgcodexes allow one context verse per set. Category bonuses are capped per
            ' category at 4 for practice teams, and at 1 (BBT) or 2 (BBB) for league and
            ' tournament teams. Other competition types keep -1.
            RegulationJeopardy.Set.Limits.KindMax(ModQues.EnumQuesKindBBX.ContextVerse) = 1
            For CategoryCount As Integer = 0 To RegulationJeopardy.Set.Limits.CategoryMax.GetUpperBound(1)
               Select Case RegulationJeopardy.CompetitionType
                  Case ModQues.EnumQuesCompetitionType.PracticeTeam
                     RegulationJeopardy.Set.Limits.CategoryMax(ModQues.EnumQuesKindBBX.BoCategory, CategoryCount) = 4
                  Case ModQues.EnumQuesCompetitionType.LeagueTeam, ModQues.EnumQuesCompetitionType.TournTeamRR, ModQues.EnumQuesCompetitionType.TournTeamDE
                     RegulationJeopardy.Set.Limits.CategoryMax(ModQues.EnumQuesKindBBX.BoCategory, CategoryCount) = 1
               End Select
            Next
         Case EnumOrgcodex.BBB
            RegulationJeopardy.Set.Limits.KindMax(ModQues.EnumQuesKindBBX.ContextVerse) = 1
            For CategoryCount As Integer = 0 To RegulationJeopardy.Set.Limits.CategoryMax.GetUpperBound(1)
               Select Case RegulationJeopardy.CompetitionType
                  Case ModQues.EnumQuesCompetitionType.PracticeTeam
                     RegulationJeopardy.Set.Limits.CategoryMax(ModQues.EnumQuesKindBBX.BoCategory, CategoryCount) = 4
                  Case ModQues.EnumQuesCompetitionType.LeagueTeam, ModQues.EnumQuesCompetitionType.TournTeamRR, ModQues.EnumQuesCompetitionType.TournTeamDE
                     RegulationJeopardy.Set.Limits.CategoryMax(ModQues.EnumQuesKindBBX.BoCategory, CategoryCount) = 2
               End Select
            Next


      End Select
   End Sub

   ''' <summary>
   ''' Orders questions set by set, in the order the sets first appear among the jeopardy questions.
   ''' Within a set the order is regular jeopardy, regular bonuses, extra jeopardy, then extra
   ''' bonuses, and the result is renumbered per set. Bonuses whose set has no jeopardy question are
   ''' left out.
   ''' </summary>
   Public Function QuesRegulationJeopardyMergeWithBonuses(ByVal JeopardyQds As List(Of ModQues.StructQuesQd), ByVal BonusQds As List(Of ModQues.StructQuesQd)) As ModQues.StructQuesQd()
      Dim SetxList As New List(Of Integer)
      For Each JeopardyQd As ModQues.StructQuesQd In JeopardyQds
         If SetxList.Contains(JeopardyQd.Setx) = False Then
            SetxList.Add(JeopardyQd.Setx)
         End If
      Next

      Dim Qds As New List(Of ModQues.StructQuesQd)
      For Each Setx As Integer In SetxList
         For Each JeopardyQd As ModQues.StructQuesQd In JeopardyQds
            If JeopardyQd.Setx = Setx And JeopardyQd.Extra = False Then
               Qds.Add(JeopardyQd)
            End If
         Next

         For Each BonusQd As ModQues.StructQuesQd In BonusQds
            If BonusQd.Setx = Setx And BonusQd.Extra = False Then
               Qds.Add(BonusQd)
            End If
         Next

         For Each JeopardyQd As ModQues.StructQuesQd In JeopardyQds
            If JeopardyQd.Setx = Setx And JeopardyQd.Extra Then
               Qds.Add(JeopardyQd)
            End If
         Next

         For Each BonusQd As ModQues.StructQuesQd In BonusQds
            If BonusQd.Setx = Setx And BonusQd.Extra Then
               Qds.Add(BonusQd)
            End If
         Next
      Next

      Return QuesRegulationJeopardyRenumber(Qds).ToArray()
   End Function

   ''' <summary>
   ''' Numbers questions 1, 2, 3 and so on, restarting at 1 whenever Setx differs from that of the
   ''' previous question. Setx values 1, 1, 2, 2, 2 get numbers 1, 2, 1, 2, 3, so the questions of
   ''' one set must be adjacent.
   ''' </summary>
   Public Function QuesRegulationJeopardyRenumber(ByVal Qds As List(Of ModQues.StructQuesQd)) As List(Of ModQues.StructQuesQd)
      Dim Qds_ As New List(Of ModQues.StructQuesQd)
      Dim Nbr As Integer
      Dim Setx As Integer
      For Each Qd As ModQues.StructQuesQd In Qds
         If Qd.Setx <> Setx Then
            Nbr = 0
            Setx = Qd.Setx
         End If
         Nbr += 1
         Qd.Nbr = Nbr
         Qds_.Add(Qd)
      Next
      Return Qds_
   End Function

   ''' <summary>
   ''' Builds the batch genre table for bonus selection. Each genre is added by
   ''' QuesRegulationJeopardyGenreAssignKind and its categories by the AssignCategory calls that
   ''' follow, so every category call must come after its genre's kind call. The number argument is
   ''' the increment weight. BBT practice teams, other BBT competitions and BBB each get their own
   ''' list.
   ''' </summary>
   Public Function QuesRegulationJeopardyBonusGenres(ByVal RegulationJeopardy As StructQuesRegulationJeopardy) As StructQuesRegulationJeopardyGenre()
      Dim Genres As StructQuesRegulationJeopardyGenre() = Nothing
      Select Case ModInfo.Orgcodex
         Case EnumOrgcodex.BBT
            Select Case RegulationJeopardy.CompetitionType
               Case ModQues.EnumQuesCompetitionType.PracticeTeam
                  QuesRegulationJeopardyGenreAssignKind(ModQues.EnumQuesKindBBX.BoMemoryVerse, EnumGenre.MemoryVerse, 1, Genres)
                  QuesRegulationJeopardyGenreAssignCategory(ModQues.EnumQuesCategoryBBX.None, 1, Genres)

                  QuesRegulationJeopardyGenreAssignKind(ModQues.EnumQuesKindBBX.BoContext, EnumGenre.Context, 1, Genres)
                  QuesRegulationJeopardyGenreAssignCategory(ModQues.EnumQuesCategoryBBX.None, 1, Genres)

                  QuesRegulationJeopardyGenreAssignKind(ModQues.EnumQuesKindBBX.BoConcordance, EnumGenre.Concordance, 1, Genres)
                  QuesRegulationJeopardyGenreAssignCategory(ModQues.EnumQuesCategoryBBX.None, 1, Genres)

                  ' Practice teams get a chapter-id genre only when RangeHasChapterMax exceeds 2;
                  ' other BBT competitions always get it, weighted 3.
                  If RegulationJeopardy.RangeHasChapterMax > 2 Then
                     QuesRegulationJeopardyGenreAssignKind(ModQues.EnumQuesKindBBX.BoChapterId, EnumGenre.ChapterId, 1, Genres)
                     QuesRegulationJeopardyGenreAssignCategory(ModQues.EnumQuesCategoryBBX.Verse, 1, Genres)
                  End If

                  QuesRegulationJeopardyGenreAssignKind(ModQues.EnumQuesKindBBX.BoCategory, EnumGenre.Keyword, 1, Genres)
                  QuesRegulationJeopardyGenreAssignCategory(ModQues.EnumQuesCategoryBBX.OnceUsed, 1, Genres)
                  QuesRegulationJeopardyGenreAssignCategory(ModQues.EnumQuesCategoryBBX.TwiceUsed, 1, Genres)

                  QuesRegulationJeopardyGenreAssignKind(ModQues.EnumQuesKindBBX.BoCategory, EnumGenre.Manual, 1, Genres)
                  QuesRegulationJeopardyGenreAssignCategory(ModQues.EnumQuesCategoryBBX.People, 1, Genres)
                  QuesRegulationJeopardyGenreAssignCategory(ModQues.EnumQuesCategoryBBX.Places, 1, Genres)
                  QuesRegulationJeopardyGenreAssignCategory(ModQues.EnumQuesCategoryBBX.Numbers, 1, Genres)
                  QuesRegulationJeopardyGenreAssignCategory(ModQues.EnumQuesCategoryBBX.Nationalities, 1, Genres)
                  QuesRegulationJeopardyGenreAssignCategory(ModQues.EnumQuesCategoryBBX.Foods, 1, Genres)
                  QuesRegulationJeopardyGenreAssignCategory(ModQues.EnumQuesCategoryBBX.Animals, 1, Genres)
                  QuesRegulationJeopardyGenreAssignCategory(ModQues.EnumQuesCategoryBBX.BodyParts, 1, Genres)

                  QuesRegulationJeopardyGenreAssignKind(ModQues.EnumQuesKindBBX.BoCategory, EnumGenre.Phrase, 1, Genres)
                  QuesRegulationJeopardyGenreAssignCategory(ModQues.EnumQuesCategoryBBX.BackToBack, 1, Genres)
                  QuesRegulationJeopardyGenreAssignCategory(ModQues.EnumQuesCategoryBBX.Alliteration, 1, Genres)
                  QuesRegulationJeopardyGenreAssignCategory(ModQues.EnumQuesCategoryBBX.Possessives, 1, Genres)

                  QuesRegulationJeopardyGenreAssignKind(ModQues.EnumQuesKindBBX.BoCategory, EnumGenre.Spelling, 1, Genres)
                  QuesRegulationJeopardyGenreAssignCategory(ModQues.EnumQuesCategoryBBX.EndWith, 1, Genres)
                  QuesRegulationJeopardyGenreAssignCategory(ModQues.EnumQuesCategoryBBX.BeginWith, 1, Genres)

                  QuesRegulationJeopardyGenreAssignKind(ModQues.EnumQuesKindBBX.BoCategory, EnumGenre.LetterPrompt, 1, Genres)
                  QuesRegulationJeopardyGenreAssignCategory(ModQues.EnumQuesCategoryBBX.Abc, 1, Genres)
                  QuesRegulationJeopardyGenreAssignCategory(ModQues.EnumQuesCategoryBBX.Acrostic, 1, Genres)

                  QuesRegulationJeopardyGenreAssignKind(ModQues.EnumQuesKindBBX.BoCategory, EnumGenre.TwoWord, 1, Genres)
                  QuesRegulationJeopardyGenreAssignCategory(ModQues.EnumQuesCategoryBBX.WordsOneLetterDifferent, 1, Genres)
                  QuesRegulationJeopardyGenreAssignCategory(ModQues.EnumQuesCategoryBBX.WordWithinWord, 2, Genres)
                  QuesRegulationJeopardyGenreAssignCategory(ModQues.EnumQuesCategoryBBX.Anagrams, 4, Genres)

                  QuesRegulationJeopardyGenreAssignKind(ModQues.EnumQuesKindBBX.BoCategory, EnumGenre.PutTogether, 1, Genres)
                  QuesRegulationJeopardyGenreAssignCategory(ModQues.EnumQuesCategoryBBX.PutTogetherCommonPhrase, 1, Genres)
               Case Else
                  QuesRegulationJeopardyGenreAssignKind(ModQues.EnumQuesKindBBX.BoMemoryVerse, EnumGenre.MemoryVerse, 1, Genres)
                  QuesRegulationJeopardyGenreAssignCategory(ModQues.EnumQuesCategoryBBX.None, 1, Genres)

                  QuesRegulationJeopardyGenreAssignKind(ModQues.EnumQuesKindBBX.BoContext, EnumGenre.Context, 1, Genres)
                  QuesRegulationJeopardyGenreAssignCategory(ModQues.EnumQuesCategoryBBX.None, 1, Genres)

                  QuesRegulationJeopardyGenreAssignKind(ModQues.EnumQuesKindBBX.BoConcordance, EnumGenre.Concordance, 1, Genres)
                  QuesRegulationJeopardyGenreAssignCategory(ModQues.EnumQuesCategoryBBX.None, 1, Genres)

                  QuesRegulationJeopardyGenreAssignKind(ModQues.EnumQuesKindBBX.BoChapterId, EnumGenre.ChapterId, 3, Genres)
                  QuesRegulationJeopardyGenreAssignCategory(ModQues.EnumQuesCategoryBBX.Verse, 1, Genres)

                  QuesRegulationJeopardyGenreAssignKind(ModQues.EnumQuesKindBBX.BoCategory, EnumGenre.Manual, 1, Genres)
                  QuesRegulationJeopardyGenreAssignCategory(ModQues.EnumQuesCategoryBBX.People, 1, Genres)
                  QuesRegulationJeopardyGenreAssignCategory(ModQues.EnumQuesCategoryBBX.Places, 1, Genres)
                  QuesRegulationJeopardyGenreAssignCategory(ModQues.EnumQuesCategoryBBX.Numbers, 1, Genres)
                  QuesRegulationJeopardyGenreAssignCategory(ModQues.EnumQuesCategoryBBX.Nationalities, 1, Genres)
                  QuesRegulationJeopardyGenreAssignCategory(ModQues.EnumQuesCategoryBBX.Foods, 1, Genres)
                  QuesRegulationJeopardyGenreAssignCategory(ModQues.EnumQuesCategoryBBX.Animals, 1, Genres)
                  QuesRegulationJeopardyGenreAssignCategory(ModQues.EnumQuesCategoryBBX.BodyParts, 1, Genres)

                  QuesRegulationJeopardyGenreAssignKind(ModQues.EnumQuesKindBBX.BoCategory, EnumGenre.Keyword, 2, Genres)
                  QuesRegulationJeopardyGenreAssignCategory(ModQues.EnumQuesCategoryBBX.OnceUsed, 1, Genres)
                  QuesRegulationJeopardyGenreAssignCategory(ModQues.EnumQuesCategoryBBX.TwiceUsed, 1, Genres)

                  QuesRegulationJeopardyGenreAssignKind(ModQues.EnumQuesKindBBX.BoCategory, EnumGenre.Spelling, 2, Genres)
                  QuesRegulationJeopardyGenreAssignCategory(ModQues.EnumQuesCategoryBBX.EndWith, 1, Genres)
                  QuesRegulationJeopardyGenreAssignCategory(ModQues.EnumQuesCategoryBBX.BeginWith, 1, Genres)

                  QuesRegulationJeopardyGenreAssignKind(ModQues.EnumQuesKindBBX.BoCategory, EnumGenre.Phrase, 1, Genres)
                  QuesRegulationJeopardyGenreAssignCategory(ModQues.EnumQuesCategoryBBX.BackToBack, 1, Genres)
                  QuesRegulationJeopardyGenreAssignCategory(ModQues.EnumQuesCategoryBBX.Alliteration, 1, Genres)
                  QuesRegulationJeopardyGenreAssignCategory(ModQues.EnumQuesCategoryBBX.Possessives, 1, Genres)
                  QuesRegulationJeopardyGenreAssignCategory(ModQues.EnumQuesCategoryBBX.AndOrPairs, 1, Genres)

                  QuesRegulationJeopardyGenreAssignKind(ModQues.EnumQuesKindBBX.BoCategory, EnumGenre.LetterPrompt, 1, Genres)
                  QuesRegulationJeopardyGenreAssignCategory(ModQues.EnumQuesCategoryBBX.Abc, 1, Genres)
                  QuesRegulationJeopardyGenreAssignCategory(ModQues.EnumQuesCategoryBBX.Acrostic, 1, Genres)

                  QuesRegulationJeopardyGenreAssignKind(ModQues.EnumQuesKindBBX.BoCategory, EnumGenre.TwoWord, 2, Genres)
                  QuesRegulationJeopardyGenreAssignCategory(ModQues.EnumQuesCategoryBBX.WordsOneLetterDifferent, 1, Genres)
                  QuesRegulationJeopardyGenreAssignCategory(ModQues.EnumQuesCategoryBBX.WordWithinWord, 2, Genres)
                  QuesRegulationJeopardyGenreAssignCategory(ModQues.EnumQuesCategoryBBX.Anagrams, 4, Genres)
                  ' The put-together genre is added only when the range spans more than one block.
                  If RegulationJeopardy.RangeIsSingleBlock = False Then
                     QuesRegulationJeopardyGenreAssignKind(ModQues.EnumQuesKindBBX.BoCategory, EnumGenre.PutTogether, 2, Genres)
                     QuesRegulationJeopardyGenreAssignCategory(ModQues.EnumQuesCategoryBBX.PutTogetherCommonPhrase, 1, Genres)
                  End If
            End Select
         Case EnumOrgcodex.BBB
            QuesRegulationJeopardyGenreAssignKind(ModQues.EnumQuesKindBBX.BoMemoryVerse, EnumGenre.MemoryVerse, 1, Genres)
            QuesRegulationJeopardyGenreAssignCategory(ModQues.EnumQuesCategoryBBX.None, 1, Genres)

            QuesRegulationJeopardyGenreAssignKind(ModQues.EnumQuesKindBBX.BoContext, EnumGenre.Context, 1, Genres)
            QuesRegulationJeopardyGenreAssignCategory(ModQues.EnumQuesCategoryBBX.None, 1, Genres)

            QuesRegulationJeopardyGenreAssignKind(ModQues.EnumQuesKindBBX.BoConcordance, EnumGenre.Concordance, 1, Genres)
            QuesRegulationJeopardyGenreAssignCategory(ModQues.EnumQuesCategoryBBX.None, 1, Genres)

            QuesRegulationJeopardyGenreAssignKind(ModQues.EnumQuesKindBBX.BoCategory, EnumGenre.Manual, 1, Genres)
            QuesRegulationJeopardyGenreAssignCategory(ModQues.EnumQuesCategoryBBX.People, 1, Genres)
            QuesRegulationJeopardyGenreAssignCategory(ModQues.EnumQuesCategoryBBX.Places, 1, Genres)
            QuesRegulationJeopardyGenreAssignCategory(ModQues.EnumQuesCategoryBBX.Numbers, 1, Genres)
            QuesRegulationJeopardyGenreAssignCategory(ModQues.EnumQuesCategoryBBX.Nationalities, 1, Genres)
            QuesRegulationJeopardyGenreAssignCategory(ModQues.EnumQuesCategoryBBX.Foods, 1, Genres)
            QuesRegulationJeopardyGenreAssignCategory(ModQues.EnumQuesCategoryBBX.Animals, 1, Genres)
            QuesRegulationJeopardyGenreAssignCategory(ModQues.EnumQuesCategoryBBX.BodyParts, 1, Genres)

            QuesRegulationJeopardyGenreAssignKind(ModQues.EnumQuesKindBBX.BoCategory, EnumGenre.Keyword, 2, Genres)
            QuesRegulationJeopardyGenreAssignCategory(ModQues.EnumQuesCategoryBBX.OnceUsed, 1, Genres)

            QuesRegulationJeopardyGenreAssignKind(ModQues.EnumQuesKindBBX.BoCategory, EnumGenre.Spelling, 1, Genres)
            QuesRegulationJeopardyGenreAssignCategory(ModQues.EnumQuesCategoryBBX.BeginWith, 1, Genres)

            QuesRegulationJeopardyGenreAssignKind(ModQues.EnumQuesKindBBX.BoCategory, EnumGenre.LetterPrompt, 1, Genres)
            QuesRegulationJeopardyGenreAssignCategory(ModQues.EnumQuesCategoryBBX.Abc, 1, Genres)
            QuesRegulationJeopardyGenreAssignCategory(ModQues.EnumQuesCategoryBBX.Acrostic, 1, Genres)
      End Select
      Return Genres
   End Function

   ''' <summary>
   ''' Resets batch state, set state or both. A batch reset makes a new subject list, sizes
   ''' Batch.Refxs to one slot per verse and rebuilds the genre table. A set reset clears the counts
   ''' and the set usage lists.
   ''' </summary>
   Public Sub QuesRegulationJeopardyInit(ByVal InitializeBatch As Boolean, _
                                  ByVal InitializeSet As Boolean, _
                                  ByRef RegulationJeopardy As StructQuesRegulationJeopardy)
      If InitializeBatch Then
         RegulationJeopardy.Batch.Used.Subjects = New List(Of String)
         ReDim RegulationJeopardy.Batch.Refxs(TextData.Verses.GetUpperBound(0))
         RegulationJeopardy.Batch.Genres = Nothing
         RegulationJeopardy.Batch.Genres = QuesRegulationJeopardyBonusGenres(RegulationJeopardy)
      End If

      If InitializeSet Then
         QuesRegulationJeopardyCountsInit(RegulationJeopardy.Set.Counts)
         QuesRegulationJeopardyUsedInit(RegulationJeopardy.Set.Used)
      End If
   End Sub

   ''' <summary>
   ''' Replaces each of the five usage lists with a new empty one; the Contains and AddRange calls
   ''' in this module need these lists to exist.
   ''' </summary>
   Public Sub QuesRegulationJeopardyUsedInit(ByRef Used As ModQues.StructQuesRegulationUsed)
      Used.Guids = New List(Of Guid)
      Used.Refxs = New List(Of Integer)
      Used.ChapterIdRefxs = New List(Of Integer)
      Used.Answers = New List(Of String)
      Used.Subjects = New List(Of String)
   End Sub

   Public Sub QuesRegulationJeopardySetInit(ByRef Arg As StructQuesRegulationJeopardy.StructQuesRegulationJeopardySet)
      QuesRegulationJeopardyCountsInit(Arg.Counts)
      QuesRegulationJeopardyUsedInit(Arg.Used)
   End Sub

   ''' <summary>
   ''' Copies a set so the copy can be restored later without sharing state that changes. Assigning
   ''' the structure copies field values, but arrays would still be shared, so the Category and
   ''' Review count arrays are reallocated and filled from FromSet, and the usage lists are
   ''' recreated and refilled. Listid and Genre counts come back as zeros and ChapterIdRefxs empty;
   ''' Limits, Blocks and Kind stay shared.
   ''' </summary>
   Public Function QuesRegulationJeopardySetCopy(ByVal FromSet As ModQuesRegulationJeopardy.StructQuesRegulationJeopardy.StructQuesRegulationJeopardySet) As ModQuesRegulationJeopardy.StructQuesRegulationJeopardy.StructQuesRegulationJeopardySet
      Dim ToSet As New ModQuesRegulationJeopardy.StructQuesRegulationJeopardy.StructQuesRegulationJeopardySet

      ToSet = FromSet
      QuesRegulationJeopardyCountsInit(ToSet.Counts)
      Array.Copy(FromSet.Counts.Category, ToSet.Counts.Category, FromSet.Counts.Category.Length)
      Array.Copy(FromSet.Counts.Review, ToSet.Counts.Review, FromSet.Counts.Review.Length)

      QuesRegulationJeopardyUsedInit(ToSet.Used)
      ToSet.Used.Guids.AddRange(FromSet.Used.Guids)
      ToSet.Used.Refxs.AddRange(FromSet.Used.Refxs)
      ToSet.Used.Answers.AddRange(FromSet.Used.Answers)
      ToSet.Used.Subjects.AddRange(FromSet.Used.Subjects)

      Return ToSet
   End Function

   ''' <summary>
   ''' Sizes the count arrays: Category by the kind and category lengths of the orgcodex, Listid
   ''' with 100 slots, Review 2 by 2 (indexed by tubo and review flag in BonusPick_BBX), and Genre
   ''' with one slot per EnumGenre name. ReDim without Preserve leaves them all at zero.
   ''' </summary>
   Public Sub QuesRegulationJeopardyCountsInit(ByRef Counts As StructQuesRegulationJeopardy.StructQuesRegulationJeopardyCounts)
      Counts.TwoPart = 0
      ReDim Counts.Category(ModQues.QuesKindLength(ModInfo.Orgcodex) - 1, ModQues.QuesCategoryLength(ModInfo.Orgcodex) - 1)
      ReDim Counts.Listid(99)
      ReDim Counts.Review(1, 1)
      ReDim Counts.Genre(System.Enum.GetNames(GetType(ModSt.EnumGenre)).Length - 1)
   End Sub

   ''' <summary>
   ''' Appends a genre entry, growing the array by one. Genrex records the entry's index, so the
   ''' first call on Nothing gives index 0 and the next gives 1.
   ''' </summary>
   Private Sub QuesRegulationJeopardyGenreAssignKind(ByVal Kind As ModQues.EnumQuesKindBBX, _
                               ByVal Genre As EnumGenre, _
                               ByVal IncrementBy As Integer, _
                               ByRef Genres() As StructQuesRegulationJeopardyGenre)
      Dim GenreCnt As Integer
      If Genres IsNot Nothing Then
         GenreCnt = Genres.Length
      End If
      Dim Assign As New StructQuesRegulationJeopardyGenre
      Assign.Genrex = GenreCnt
      Assign.Genre = Genre
      Assign.Kind = Kind
      Assign.Used = 0
      Assign.IncrementBy = IncrementBy
      ReDim Preserve Genres(GenreCnt)
      Genres(GenreCnt) = Assign
   End Sub

   ''' <summary>
   ''' Appends a category to the last genre in the array, so the call must follow the
   ''' QuesRegulationJeopardyGenreAssignKind call for that genre. The With on the array element
   ''' changes the stored entry itself.
   ''' </summary>
   Public Sub QuesRegulationJeopardyGenreAssignCategory(ByVal Category As ModQues.EnumQuesCategoryBBX, _
                               ByVal IncrementBy As Integer, _
                               ByRef Genres() As StructQuesRegulationJeopardyGenre)
      Dim CategoryCnt As Integer
      Dim Assign As New StructQuesRegulationJeopardyGenre.StructQuesRegulationJeopardyGenreCat
      With Genres(Genres.Length - 1)
         If .Categorys IsNot Nothing Then
            CategoryCnt = .Categorys.Length
         End If
         ReDim Preserve .Categorys(CategoryCnt)
         Assign = New StructQuesRegulationJeopardyGenre.StructQuesRegulationJeopardyGenreCat
         Assign.Category = Category
         Assign.UsedCount = 0
         Assign.IncrementBy = IncrementBy
         .Categorys(.Categorys.GetUpperBound(0)) = Assign
      End With
   End Sub

   ''' <summary>
   ''' Raises UsedCount by one on each segment and each autobo question whose guid is in the set's
   ''' used list. Only the first match in each array is found, and a guid listed twice counts twice.
   ''' </summary>
   Public Sub QuesJeopardyUsedCountIncrement(ByRef Regulation As StructQuesRegulationJeopardy, ByRef AllSegs() As ModQues.StructQuesSeg, ByRef AllAutoBoQds() As ModQues.StructQuesQd)
      For Each Guid As Guid In Regulation.Set.Used.Guids
         Dim Guid_ As Guid = Guid
         Dim _Seg As Integer = Array.FindIndex(AllSegs, Function(s) s.Guid = Guid_)
         If _Seg >= 0 Then
            AllSegs(_Seg).UsedCount += 1
         End If
      Next
      For Each Guid As Guid In Regulation.Set.Used.Guids
         Dim Guid_ As Guid = Guid
         Dim _Qd As Integer = Array.FindIndex(AllAutoBoQds, Function(s) s.Guid = Guid_)
         If _Qd >= 0 Then
            AllAutoBoQds(_Qd).UsedCount += 1
         End If
      Next
   End Sub

   ''' <summary>
   ''' Warns when a set that has jeopardy questions lacks a memory-verse or context bonus. Counts
   ''' are kept per set and per kind in Types, but the check starts at index 1, so BoCategory is
   ''' counted and never alerted. Sets are checked by Setx from 1 to the largest present.
   ''' </summary>
   Public Sub QuesJeopardyBonusTypeCheck(ByVal Qds() As ModQues.StructQuesQd)
      Dim Setxs As List(Of Integer) = ModQues.QuesSetxsFromQds(Qds)
      If Setxs.Count > 0 Then
         Dim MaxSetx As Integer = IntegerGetMax(Setxs.ToArray())
         Dim Types() As ModQues.EnumQuesKindBBX = {ModQues.EnumQuesKindBBX.BoCategory, ModQues.EnumQuesKindBBX.BoMemoryVerse, ModQues.EnumQuesKindBBX.BoContext}
         Dim Counts(MaxSetx, Types.Length - 1) As Integer
         Dim JeopardyCounts(MaxSetx) As Integer
         For Each Qd As ModQues.StructQuesQd In Qds
            Dim Kind As ModQues.EnumQuesKindBBX = Qd.Kind
            If Kind = ModQues.EnumQuesKindBBX.Jeopardy Then
               JeopardyCounts(Qd.Setx) += 1
            Else
               Dim TypeX As Integer = Array.IndexOf(Types, Kind)
               If TypeX >= 0 Then
                  Counts(Qd.Setx, TypeX) += 1
               End If
            End If
         Next

         Dim Alerts As New List(Of String)
         For Setx As Integer = 1 To MaxSetx
            If JeopardyCounts(Setx) > 0 Then
               For TypeX As Integer = 1 To Types.Length - 1
                  If Counts(Setx, TypeX) = 0 Then
                     Dim Alert As String = "Set " & Setx.ToString & " missing " & Types(TypeX).ToString
                     Alerts.Add(Alert)
                  End If
               Next
            End If
         Next
         If Alerts.Count > 0 Then
            MessageBox.Show(Join(Alerts.ToArray(), vbCrLf), "Bonus Alert", MessageBoxButtons.OK, MessageBoxIcon.Warning)
         End If
      End If
   End Sub

   ''' <summary>
   ''' Reorders the first SetQuesPer questions at random, drawing indices without repeats. The one
   ''' rule is that the second place may not hold a question containing "Two-Part". Questions past
   ''' SetQuesPer are dropped when the list is rebuilt.
   ''' </summary>
   Public Sub QuesRegulationJeopardyMix(ByRef RegulationJeopardy As StructQuesRegulationJeopardy, ByRef Qds As List(Of ModQues.StructQuesQd))
      Dim Qds_ As New List(Of ModQues.StructQuesQd)
      Dim Random As New List(Of Integer)
      Dim Cnt As Integer
      Dim Num As Integer
      Dim Seq As Integer

      Seq = RegulationJeopardy.SetQuesPer - 1

      For Cnt = 0 To Seq
         Do
            Num = RandomGet(0, RegulationJeopardy.SetQuesPer - 1)
            If Random.Contains(Num) Then
            Else
               If Cnt = 1 Then
                  If Qds(Num).Question.Contains("Two-Part") Then
                     Continue Do
                  End If
               End If
               Random.Add(Num)
               Exit Do
            End If
         Loop
         Qds_.Add(Qds(Num))
      Next

      Qds.Clear()
      Qds.AddRange(Qds_)

   End Sub

   ''' <summary>
   ''' Generation state passed ByRef through this module. It holds the caller's configuration
   ''' (range, questions per set, flags, Force) and three usage scopes: Batch across sets, Set for
   ''' the set being built and Local for the question being built.
   ''' </summary>
   Public Structure StructQuesRegulationJeopardy
      Public CompetitionType As ModQues.EnumQuesCompetitionType
      Public Setxs As List(Of Integer)
      Public SegsSource As ModQues.EnumQuesSegsSource
      ''' <summary>
      ''' Main range. SegFilter and the ChapterId builder draw from it, and bonuses whose RefxLow
      ''' lies outside it are counted as review.
      ''' </summary>
      Public Range As ModSt.StructRange
      Public RangeReview As ModSt.StructRange
      ''' <summary>
      ''' Questions per set; it also sets the BeginWith letter threshold, the review split and the
      ''' block share in the limits.
      ''' </summary>
      Public SetQuesPer As Integer
      Public SetQuesPerText As String
      ''' <summary>
      ''' Extra tossups per set; break entry numbers start after SetQuesPer plus this value.
      ''' </summary>
      Public SetQuesExtraTu As Integer
      ''' <summary>
      ''' Number of extra-question bonus guides made when Extra is requested.
      ''' </summary>
      Public SetQuesExtraBo As Integer
      Public SetQuesRatingCreative_Count As Integer
      Public SetQuesRatingCreative_ForceLimit As Integer
      Public SetQuesRatingCreative_DistributeLeftovers As Boolean
      Public UniqueRefsFlag As Boolean
      ''' <summary>
      ''' Review questions allowed per set; this becomes ReviewMax(1).
      ''' </summary>
      Public SelectReviews As Integer
      Public Force As EnumQuesRegulationJeopardyForce
      Public TwoPartLimit As Integer
      Public TwoPartCount As Integer
      Public EvenlyDistributeLimit As Integer
      Public EvenlyDistributeRemainder As Integer
      Public CreativeSetLimit As Integer
      Public CreativeSetCount As Integer
      Public BypassRatings As Boolean
      ''' <summary>
      ''' Per-set limits, counts and usage; snapshotted with QuesRegulationJeopardySetCopy and
      ''' restored when a guide or a pick fails.
      ''' </summary>
      Public [Set] As StructQuesRegulationJeopardySet
      ''' <summary>
      ''' Usage and genre table across all sets of the batch; SegFilter rejects segments whose guid
      ''' is in Batch.Used.
      ''' </summary>
      Public Batch As StructQuesRegulationJeopardyBatch
      ''' <summary>
      ''' Usage for the question currently being built; GenFromSegs clears it before each build.
      ''' </summary>
      Public Local As StructQuesRegulationJeopardyLocal
      ''' <summary>
      ''' When True, the put-together genre is left out of the bonus genres for non-practice BBT
      ''' competitions.
      ''' </summary>
      Public RangeIsSingleBlock As Boolean
      ''' <summary>
      ''' Largest chapter count of the range; the chapter-id genre for BBT practice teams needs it
      ''' above 2.
      ''' </summary>
      Public RangeHasChapterMax As Integer

      Public Structure StructQuesRegulationJeopardyCounts
         Public Blocks() As Integer
         Public BlockReset As Integer
         Public Kind() As Integer
         Public Category(,) As Integer
         ''' <summary>
         ''' Indexed by tubo and review flag, where flag 1 means the bonus's lowest verse is outside
         ''' Range.
         ''' </summary>
         Public Review(,) As Integer
         Public TwoPart As Integer
         Public Listid() As Integer
         Public Genre() As Integer
      End Structure

      Public Structure StructQuesRegulationJeopardyLimits
         Public BlockMax As Integer
         Public BlockResetMax As Integer
         Public KindMin() As Integer
         Public KindMax() As Integer
         Public CategoryMin(,) As Integer
         Public CategoryMax(,) As Integer
         ''' <summary>
         ''' Two entries: index 1 is the review allowance and index 0 the in-range remainder.
         ''' </summary>
         Public ReviewMax() As Integer
         Public TwoPart As Integer
         Public Listid() As Integer
         Public Genre() As Integer
      End Structure

      Public Structure StructQuesRegulationJeopardySet
         Public Limits As StructQuesRegulationJeopardyLimits
         Public Counts As StructQuesRegulationJeopardyCounts
         Public Used As ModQues.StructQuesRegulationUsed
      End Structure
   End Structure

   Public Structure StructQuesRegulationJeopardyBatch
      Public Used As ModQues.StructQuesRegulationUsed
      ''' <summary>
      ''' One slot per verse, sized by QuesRegulationJeopardyInit.
      ''' </summary>
      Public Refxs() As Integer
      Public Genres() As StructQuesRegulationJeopardyGenre
   End Structure

   Public Structure StructQuesRegulationJeopardyGenre
      ''' <summary>
      ''' Index of this entry in the genre array, set when the entry is appended.
      ''' </summary>
      Public Genrex As Integer
      Public Genre As ModSt.EnumGenre
      Public Kind As ModQues.EnumQuesKindBBX
      Public Used As Integer
      Public Random As Integer
      ''' <summary>
      ''' Weight given when the genre is assigned: 1 everywhere for BBT practice teams, and 2 or 3
      ''' for chapter-id, keyword, spelling, two-word and put-together in other competitions.
      ''' </summary>
      Public IncrementBy As Integer
      Public Categorys() As StructQuesRegulationJeopardyGenreCat

      Public Structure StructQuesRegulationJeopardyGenreCat
         Public Category As ModQues.EnumQuesCategoryBBX
         Public UsedCount As Integer
         Public Random As Integer
         ''' <summary>
         ''' Category weight; within the two-word genre, WordWithinWord gets 2 and Anagrams 4,
         ''' against 1 for the others.
         ''' </summary>
         Public IncrementBy As Integer
      End Structure
   End Structure

   ''' <summary>
   ''' One slot in a bonus pick: the kind to generate, the candidate categories and the chosen one,
   ''' whether it is an extra question, and its number in the set.
   ''' </summary>
   Public Structure StructQuesRegulationJeopardyGuide
      Public Nbr As Integer
      Public Tubo As ModQues.EnumQuesTubo
      Public BatchKey As Integer
      Public Kind As ModQues.EnumQuesKindBBX
      Public Category As ModQues.EnumQuesCategoryBBX
      Public ExtraQuestion As Boolean
      ''' <summary>
      ''' Candidates from which BonusPick_BBX draws Category at random.
      ''' </summary>
      Public Categorys As List(Of ModQues.EnumQuesCategoryBBX)
   End Structure

   ''' <summary>
   ''' Per-question usage; its lists are merged into Set.Used when a question or bonus is accepted.
   ''' </summary>
   Public Structure StructQuesRegulationJeopardyLocal
      Public Used As ModQues.StructQuesRegulationUsed
   End Structure

End Module
