' Turns section lists, concordance rows, entries, strings and parsed words into text, lookups and
' highlighted displays. Concordance lookups go through ConcordDbread or through direct SQLite
' joins of the Concord and Manlist tables, and their results are checked against the shared
' TextData tables of verses, words and sections. String and position work rests on the parse
' arrays from ParseGeneric and ParseText, whose word entries are read from index 1 and carry Bef,
' Word, Aft and a character position Posi. The highlight routines build markup through
' HiliteFormat and the Rtz routines, then either draw it into a picture box bitmap or load it into
' a rich text box as RTF.
Imports System.Data.SQLite
Imports System.Security.Cryptography
Imports VB = Microsoft.VisualBasic

Partial Module ModSt

#Region "Verbiage"
   ''' <summary>
   ''' Return verbiage of section titles, limiters, etc. in arg
   ''' </summary>
   Public Function SectionxVerbiageAG(Sectionxs As List(Of Integer)) As String
      Dim I As Integer
      Dim J As Integer
      Dim Sectionxs0 As List(Of Integer)
      Dim TextVerbaige As String

      TextVerbaige = String.Empty
      ' An empty list returns an empty string.
      If Sectionxs.Count = 0 Then
      Else
         I = 0
         While I <> Sectionxs.Count
            If I > 0 Then
               TextVerbaige &= " and "
            End If
            Sectionxs0 = New List(Of Integer)
            For J = I To Sectionxs.Count - 1
               ' A section with a Limiter, or a heading in angle brackets, forms a group by
               ' itself. When such a section turns up after plain ones, the group stops before it,
               ' so it leads the next group.
               If TextData.Sections(Sectionxs(J)).Limiter <> "" Or TextData.Sections(Sectionxs(J)).Heading.StartsWith("<") Then
                  If J = I Then
                     Sectionxs0.Add(Sectionxs(J))
                  End If
                  Exit For
               End If
               Sectionxs0.Add(Sectionxs(J))
            Next J
            TextVerbaige &= SectionxVerbaigeAG_get(Sectionxs0)
            I += Sectionxs0.Count
         End While
      End If
      Return TextVerbaige
   End Function

   ''' <summary>
   ''' Renders one group from SectionxVerbiageAG. Only the first section decides which of the three
   ''' forms is used, so the caller must pass a non-empty group in which only a plain group has more
   ''' than one section.
   ''' </summary>
   Private Function SectionxVerbaigeAG_get(Sectionxs As List(Of Integer)) As String

      Dim I As Integer
      Dim TextVerbaigeReturn As String

      TextVerbaigeReturn = String.Empty
      If TextData.Sections(Sectionxs(0)).Heading.StartsWith("<") Then
         ' For a heading such as "<book>", the angle brackets are trimmed and the text becomes
         ' "the book".
         TextVerbaigeReturn = "the " & TextData.Sections(Sectionxs(0)).Heading.Trim("<"c, ">"c)
      ElseIf TextData.Sections(Sectionxs(0)).Limiter <> "" Then
         TextVerbaigeReturn = "the section of " & TextData.Sections(Sectionxs(0)).Limiter & " titled, " & Quotes(TextData.Sections(Sectionxs(0)).Heading)
      Else
         ' StringPlural picks the singular or plural noun from the count of headings in the group.
         TextVerbaigeReturn = "the " & StringPlural(Sectionxs.Count, "section", "sections") & " titled, "
         For I = 0 To Sectionxs.Count - 1
            ' The first heading has no separator, middle headings get ", " and the last one gets "
            ' and ". Three headings A, B, C read A, B and C, each passed through Quotes.
            If I > 0 And Not I = Sectionxs.Count - 1 Then
               TextVerbaigeReturn &= ", "
            End If
            If I > 0 And I = Sectionxs.Count - 1 Then
               TextVerbaigeReturn &= " and "
            End If
            TextVerbaigeReturn &= Quotes(TextData.Sections(Sectionxs(I)).Heading)
         Next I
         ' Moves each comma that follows a double-quote character to just before it, so the comma
         ' sits inside the closing quote.
         TextVerbaigeReturn = TextVerbaigeReturn.Replace(""",", ",""")
      End If
      TextVerbaigeReturn &= "."
      ' In the same way, the final period is moved inside a closing double quote.
      TextVerbaigeReturn = TextVerbaigeReturn.Replace(""".", ".""")
      Return TextVerbaigeReturn
   End Function
#End Region

#Region "Concord"
   ''' <summary>
   ''' Does Wordx occur in a verse of a chapter sometime during the multiple verses?
   ''' </summary>
   ''' <param name="WordxKey"></param>
   ''' <param name="Chapterx"></param>
   ''' <returns></returns>
   Public Function WordxChapterx(WordxKey As Integer, Chapterx As Integer) As Boolean

      WordxChapterx = False
      ' Fetches every concordance row for the word with no range limit, then checks the chapter of
      ' each row's verse, stopping at the first match.
      Dim Concords As StructConcord() = ConcordDbread(Nothing, EnumSearchBy.WordxKey, WordxKey, "", False)
      If Concords Is Nothing Then Return False
      For Each Concord In Concords
         If TextData.Verses(Concord.Location.Refx).ChapterKey = Chapterx Then
            Return True
         End If
      Next

   End Function

   ''' <summary>
   ''' Does word occur anywhere in a specific verse?
   ''' </summary>
   ''' <param name="WordxKey"></param>
   ''' <param name="Refx"></param>
   ''' <returns></returns>
   Public Function WordxRefx(WordxKey As Integer, Refx As Integer) As Boolean

      WordxRefx = False
      ' Reads all rows for the word and compares each location's verse index. Returns at the first
      ' hit, otherwise keeps the False set above.
      Dim Concords As StructConcord() = ConcordDbread(Nothing, EnumSearchBy.WordxKey, WordxKey, "", False)
      If Concords Is Nothing Then Return False
      For Each Concord In Concords
         If Concord.Location.Refx = Refx Then
            Return True
         End If
      Next

   End Function

   ''' <summary>
   ''' Returns one entry per occurrence of the word, except at the given spot. Each entry holds just
   ''' that occurrence's location, and no Text is set. Returns Nothing when nothing qualifies.
   ''' </summary>
   Function WordxXref(WordxKey As Integer, Refx As Integer, Wpos As Integer) As StructEntry()

      Dim Count As Integer
      Dim Xrefs As StructEntry() = Nothing
      Dim Concords As StructConcord() = ConcordDbread(Nothing, EnumSearchBy.WordxKey, WordxKey, "", False)
      If Concords Is Nothing Then Return Nothing
      For Each Concord In Concords
         ' When Wpos is 0 or less, every occurrence in verse Refx is left out. When Wpos is above
         ' 0, only the occurrence at that exact word position in Refx is left out.
         If Concord.Location.Refx <> Refx Or (Wpos > 0 And Concord.Location.Wpos <> Wpos) Then
            ' The array grows by one slot for each kept occurrence.
            ReDim Preserve Xrefs(Count)
            With Xrefs(Count)
               ReDim .Locations(0)
               .Locations(0) = Concord.Location
            End With
            Count += 1
         End If
      Next
      Return Xrefs

   End Function
   ''' <summary>
   ''' Get list of entrys in given range, occurs, exclude common words, and sort
   ''' </summary>
   ''' <param name="Range"></param>
   ''' <param name="OccursLow"></param>
   ''' <param name="OccursHigh"></param>
   ''' <param name="ExcludeCommon"></param>
   ''' <param name="SortOrder"></param>
   ''' <returns></returns>
   Public Function WordxInRange(Range As StructRange, OccursLow As Integer, OccursHigh As Integer, ExcludeCommon As Boolean, SortOrder As EnumSortOrder) As List(Of StructEntry)

      WordxInRange = New List(Of StructEntry)
      ' The criteria limit rows to words whose total occurrence count lies between OccursLow and
      ' OccursHigh, both ends included.
      Dim Concords As StructConcord() = ConcordDbread(Range, EnumSearchBy.WordxPattern, 0, "WordxOccurs>=" & OccursLow.ToString & " And WordxOccurs<=" & OccursHigh.ToString, True)
      If Concords IsNot Nothing Then
         Dim Entry As New StructEntry
         ' Rows are folded into one entry per word: locations build up while neighbouring rows
         ' share a WordxKey. Entries are therefore correct only if all rows of a word arrive next
         ' to each other.
         For N = 0 To Concords.Length - 1

            Entry.Text = TextData.Wordxs(Concords(N).WordxKey).Word
            Entry.WordxKey = Concords(N).WordxKey

            ' Grows the entry's location array so that the next line can store this row's location
            ' in its last slot.
            ReDim Preserve Entry.Locations(ArrayMax(Entry.Locations))
            Entry.Locations(Entry.Locations.Length - 1) = Concords(N).Location
            ' Overwritten on each row of the word, so the finished entry keeps the value drawn for
            ' its last row.
            Entry.Random = RandomGet(0, 100000)
            Dim NewWordx As Boolean = True
            ' The last row always closes its entry, because there is no next row to compare
            ' against.
            If N < Concords.Length - 1 Then
               If Concords(N).WordxKey = Concords(N + 1).WordxKey Then
                  NewWordx = False
               End If
            End If
            If NewWordx Then
               If IsCommonWord(Entry.Text) And ExcludeCommon Then
               Else
                  '  OK
                  WordxInRange.Add(Entry)
               End If
               ' Resets the structure to its default values, so the next word starts with no
               ' locations.
               Entry = Nothing
            End If
         Next N

      End If
      ' With Chrono, the entries stay in the order the rows were read. Any other order copies the
      ' list to an array, sorts it with IComparerSortEntry and refills the same list object.
      If WordxInRange.Count > 0 And Not SortOrder = EnumSortOrder.Chrono Then
         Dim Sorting As StructEntry() = WordxInRange.ToArray
         Array.Sort(Sorting, New IComparerSortEntry(SortOrder))
         WordxInRange.Clear()
         WordxInRange.AddRange(Sorting)
      End If
   End Function

   Public Function WordxInVerse(Refx As Integer, WordxKey As Integer) As Boolean

      WordxInVerse = False
      ' A custom range whose low and high bounds are the same verse, so the read is limited to
      ' that one verse. Any row returned means the word is present.
      Dim Range As New StructRange
      With Range
         .Type = EnumRangeType.Custom
         .CustomRefxLow = Refx
         .CustomRefxHigh = Refx
      End With
      Dim Concords As StructConcord() = ConcordDbread(Range, EnumSearchBy.WordxKey, WordxKey, "", False)
      If Concords Is Nothing Then
      Else
         WordxInVerse = True
      End If

   End Function

   ''' <summary>
   ''' Show all list types in which given word appears.
   ''' </summary>
   ''' <param name="WordxKey"></param>
   ''' <param name="IncludeNumbers"></param>
   ''' <returns></returns>
   Public Function WordxListids(WordxKey As Integer, IncludeNumbers As Boolean) As List(Of EnumListid)

      '*show all list types in which given word appears
      WordxListids = New List(Of EnumListid)
      ' Starts from the list ids chosen for the current ModInfo.Orgcodex. Numbers and ordinals are
      ' added only on request.
      Dim ListidsAll As List(Of EnumListid) = ListidsForOrgcodex(ModInfo.Orgcodex, False, False, False, False, True, False, False, False)
      If IncludeNumbers Then
         ListidsAll.Add(EnumListid.Numbers)
         ListidsAll.Add(EnumListid.Ordinals)
      End If

      Dim Criteria As String = String.Empty
      For Each Listid As EnumListid In ListidsAll
         ' Builds an OR chain of ManlistListid tests and then wraps it in parentheses, so that it
         ' groups correctly after the WordxKey condition.
         Criteria = SqlOr(Criteria, "ManlistListid=" & Listid)
      Next
      Criteria = SqlParen(Criteria)
      Dim DbConn As SQLiteConnection = SQLiteConn(FileSt(False))
      ' A concordance row joins a list row when both are in the same verse and the word position
      ' falls inside the list item's span. Example: ManlistWpos 3 with ManlistWlen 2 covers word
      ' positions 3 and 4.
      Dim Rdr As SQLiteDataReader = SQLiteDr(DbConn, "SELECT * FROM Concord " &
                                             "INNER JOIN Manlist ON ConcordRefx=ManlistRefx And ConcordWpos>=ManlistWpos And ConcordWpos<=ManlistWpos+ManlistWlen-1 " &
                                             "WHERE ConcordWordxKey=" & WordxKey.ToString & " And " & Criteria, 0)
      If Rdr.HasRows Then
         While Rdr.Read
            Dim Listid As EnumListid = SqlGetValueInt(Rdr, "ManlistListid")
            Dim Refx As Integer = SqlGetValueInt(Rdr, "ManlistRefx")
            Dim ManlistText As String = SqlGetValueStr(Rdr, "ManlistText")
            Dim SaveFlag As Boolean = True
            ' Each list id is kept once, in the order of its first matching row.
            If WordxListids.Contains(Listid) Then
               '*only include it once
               SaveFlag = False
            End If
            If SaveFlag Then
               WordxListids.Add(Listid)
            End If
         End While
      End If
      ' The reader is closed before its connection, and both are disposed, whatever rows were
      ' found.
      Rdr.Close()
      Rdr.Dispose()
      DbConn.Close()
      DbConn.Dispose()

   End Function

   ''' <summary>
   ''' Determine if specified word is a name or date or ... a "proper" noun
   ''' </summary>
   ''' <param name="WordxKey"></param>
   Public Function WordxProper(WordxKey As Integer) As Boolean

      WordxProper = False
      Dim DbConn As SQLiteConnection = SQLiteConn(FileSt(False))
      ' Same Concord to Manlist join as WordxListids, but with no filter on the list id.
      Dim Rdr As SQLiteDataReader = SQLiteDr(DbConn, "SELECT * FROM Concord " &
                                             "INNER JOIN Manlist ON ConcordRefx=ManlistRefx And ConcordWpos>=ManlistWpos And ConcordWpos<=ManlistWpos+ManlistWlen-1 " &
                                             "WHERE ConcordWordxKey=" & WordxKey.ToString, -1)
      If Rdr.HasRows Then
         While Rdr.Read
            ' Stops reading at the first row whose list is dates, intervals or names. Rows from
            ' other lists are passed over.
            Select Case SqlGetValueInt(Rdr, "ManlistListid")
               Case EnumListid.DatesString, EnumListid.Intervals, EnumListid.Names
                  WordxProper = True
                  Exit While
            End Select
         End While
      End If
      Rdr.Close()
      Rdr.Dispose()
      DbConn.Close()
      DbConn.Dispose()

   End Function
#End Region

#Region "Entrys"
   ''' <summary>
   ''' Convert array of entrys to text. Include text and word from wordx lookup.
   ''' </summary>
   ''' <param name="Entrys"></param>
   ''' <returns></returns>
   Function EntrysToWords(Entrys As StructEntry()) As List(Of String)
      '*convert array of entrys to text. include text and word from wordx lookup.
      EntrysToWords = New List(Of String)
      ' Nothing gives an empty list.
      If Entrys Is Nothing Then
      Else
         For Each Entry In Entrys
            ' Collects distinct strings in order of first appearance, with a case-sensitive
            ' comparison. A cross-referenced word is added after its entry's own text, and only
            ' when XWordxKey is above 0.
            If Not EntrysToWords.Contains(Entry.Text) Then
               EntrysToWords.Add(Entry.Text)
            End If
            If Entry.XWordxKey > 0 Then
               Dim WordTemp As String = TextData.Wordxs(Entry.XWordxKey).Word
               If Not EntrysToWords.Contains(WordTemp) Then
                  EntrysToWords.Add(WordTemp)
               End If
            End If
         Next
      End If

   End Function

   ''' <summary>
   ''' Sorts the array in place. Array.Sort is not stable, so entries that compare equal may change
   ''' their relative order.
   ''' </summary>
   Public Sub EntrysSort(SortOrder As EnumSortOrder, ByRef Entrys() As StructEntry)
      If Entrys IsNot Nothing Then
         Array.Sort(Entrys, New IComparerSortEntry(SortOrder))
      End If
   End Sub
   ''' <summary>
   ''' Sorts a copy of the list as an array and then refills the caller's list object with the
   ''' sorted copy.
   ''' </summary>
   Public Sub EntrysSort(SortOrder As EnumSortOrder, ByRef Entrys As List(Of StructEntry))
      If Entrys.Count > 0 Then
         Dim EntrysSorted As StructEntry() = Entrys.ToArray
         Array.Sort(EntrysSorted, New IComparerSortEntry(SortOrder))
         Entrys.Clear()
         Entrys.AddRange(EntrysSorted)
      End If
   End Sub
   ''' <summary>
   ''' Return "b" or "e" if beginning/end of registered range
   ''' </summary>
   ''' <param name="Entry"></param>
   ''' <returns></returns>
   Public Function EntryCalcBeginningAndEnding(Entry As StructEntry, Locx As Integer) As String

      '*if beginning/end of registered range
      EntryCalcBeginningAndEnding = String.Empty
      ' Reads only the location at index Locx. That index must exist in Entry.Locations.
      Dim Wposx As Integer = Entry.Locations(Locx).Wpos
      ' The first word always gives "b", even when it is also the verse's last word.
      If Wposx = 1 Then
         EntryCalcBeginningAndEnding = "b"
      ElseIf Wposx = TextData.Verses(Entry.Locations(Locx).Refx).Words Then
         ' A last-word match yields "e" only for the UPCSR org code. Every other code returns an
         ' empty string.
         Select Case ModInfo.Orgcodex
            Case EnumOrgcodex.UPCSR
               EntryCalcBeginningAndEnding = "e"
         End Select
      End If
   End Function

   ''' <summary>
   ''' Get array of qualifying entrys. -1 and "" are wild cards.
   ''' </summary>
   ''' <param name="Entrys"></param>
   ''' <param name="Refx"></param>
   ''' <param name="Wpos"></param>
   ''' <param name="Wlen"></param>
   ''' <param name="Text"></param>
   ''' <returns></returns>
   Function EntryFilter(Entrys As StructEntry(), Refx As Integer, Wpos As Integer, Wlen As Integer, Text As String) As StructEntry()

      '*get array of qualifying entrys. -1 and "" are wild cards.
      Dim Filtered As StructEntry() = Nothing
      Dim LastI As Integer
      If Entrys Is Nothing Then
      Else
         For Each Entry In Entrys
            ' Tests only the entry's first location, so each entry needs at least one location.
            ' Every test passes for a wildcard: -1 for Refx, Wpos or Wlen, and an empty Text.
            If Entry.Locations(0).Refx = Refx Or Refx = -1 Then
               If Entry.Locations(0).Wpos = Wpos Or Wpos = -1 Then
                  If Entry.Locations(0).Wlen = Wlen Or Wlen = -1 Then
                     If Entry.Text = Text Or Text = "" Then
                        ' Matches keep their input order. Nothing is returned when there are no
                        ' matches or no input.
                        ReDim Preserve Filtered(LastI)
                        Filtered(LastI) = Entry
                        LastI += 1
                     End If
                  End If
               End If
            End If
         Next
      End If
      Return Filtered

   End Function

   Function EntryFromRefx(Refx() As Integer) As StructEntry()

      Dim Entrys As StructEntry() = Nothing
      If Refx Is Nothing Then
      Else
         ' Makes one entry per verse index, in the same order. Each entry carries the verse index
         ' and the full verse text, while Wpos and Wlen stay at 0.
         ReDim Entrys(Refx.GetUpperBound(0))
         For M = 0 To Refx.GetUpperBound(0)
            With Entrys(M)
               ReDim .Locations(0)
               .Locations(0).Refx = Refx(M)
               .Text = TextData.Verses(Refx(M)).Text
            End With
         Next M
      End If
      Return Entrys

   End Function
   ''' <summary>
   ''' Get list of refxs containing given word
   ''' </summary>
   ''' <param name="Word"></param>
   ''' <returns></returns>
   Public Function EntrysGetRefxs(Range As StructRange, Word As String, ShowProgress As Boolean) As List(Of Integer)

      EntrysGetRefxs = New List(Of Integer)
      Dim Entrys As List(Of StructEntry) = SearchKeyEntry(Range, Word, False, Nothing, ShowProgress)
      If Entrys.Count > 0 Then
         For Each Entry In Entrys
            ' Takes only the first location of each entry that SearchKeyEntry finds. Verse indexes
            ' are kept in result order, duplicates included.
            EntrysGetRefxs.Add(Entry.Locations(0).Refx)
         Next
      End If

   End Function
#End Region

#Region "String Functions"
   ''' <summary>
   ''' Remove leading and trailing punctuation. Also quotes.
   ''' </summary>
   ''' <param name="Arg"></param>
   ''' <returns></returns>
   Public Function StringStripLeadingAndTrailingPunctuation(Arg As String) As String
      StringStripLeadingAndTrailingPunctuation = String.Empty
      '*remove dots, etc.
      If Arg = "" Then
      Else
         ' Parse arrays hold words from index 1 on, so joining 1 through Length-1 covers every
         ' word.
         Dim Parses As StructParse() = ParseGeneric(Arg, 0, False, "")
         StringStripLeadingAndTrailingPunctuation = ParsesJoin(Parses, 1, Parses.Length - 1, True, False)
      End If
   End Function

   ''' <summary>
   ''' Replace words
   ''' </summary>
   ''' <param name="Arg"></param>
   ''' <param name="Target"></param>
   ''' <param name="ReplaceWith"></param>
   ''' <param name="IgnoreCase"></param>
   ''' <returns></returns>
   Public Function StringReplaceWords(Arg As String, Target As String, ReplaceWith As String, IgnoreCase As Boolean) As String

      StringReplaceWords = Arg
      ' Parses Arg, then normalizes Target to its words joined by single spaces. Both sides are
      ' upper-cased when case is ignored, before the word search.
      Dim Parses As StructParse() = ParseText(Arg, False, 0, False)
      Dim Candidate As String = ParsesJoin(Parses, -1, -1, False, False)
      Dim TargetTrimmed As String = ParseWords(Target, 0, 0, False, False).Trim
      Dim Wposx As Integer
      Dim WordsTarget As Integer
      Dim Replaced As Boolean
      If IgnoreCase Then
         Candidate = Candidate.ToUpper
         TargetTrimmed = TargetTrimmed.ToUpper
      End If
      Wposx = IndexOfWords(0, Candidate, {TargetTrimmed}, "", True, False)
      ' When the target is not found, Arg is returned unchanged.
      If Wposx < 0 Then
      Else
         ' Turns the found character position into a word index, and counts the target's words to
         ' find how far the replaced span reaches.
         Wposx = PosiToWpos(Parses, Wposx)
         WordsTarget = StringWordCount(TargetTrimmed)
         StringReplaceWords = ""
         ' Rebuilds the string word by word, and only the first match is replaced. The matched
         ' span becomes the Bef of its first word, the trimmed replacement and the Aft of its last
         ' word, so surrounding punctuation stays. Example: "go now." in "then go now." with
         ' "leave" becomes "then leave.".
         For W = 1 To Parses.GetUpperBound(0)
            If W >= Wposx And W <= Wposx + WordsTarget - 1 Then
               If Not Replaced Then
                  StringReplaceWords &= Parses(Wposx).Bef & ReplaceWith.Trim & Parses(Wposx + WordsTarget - 1).Aft
                  Replaced = True
               End If
            Else
               StringReplaceWords &= ParsesJoin(Parses, W, W, False, False)
            End If
         Next
      End If

   End Function

   ''' <summary>
   ''' Get wpos of some substring in an arg.
   ''' </summary>
   ''' <param name="Arg"></param>
   ''' <param name="Target"></param>
   ''' <returns></returns>
   Public Function StringWpos(Arg As String, Target As String) As Integer
      Dim Posi As Integer
      Dim Parses As StructParse() = ParseGeneric(Arg, 0, False, "")
      ' Adds 1 to the zero-based IndexOf result. A missing target gives 0, which PosiToWpos maps
      ' to the first word.
      Posi = Arg.IndexOf(Target) + 1
      StringWpos = PosiToWpos(Parses, Posi)
   End Function

   Public Function StringGetWordAtWpos(Arg As String, Wpos As Integer) As String
      StringGetWordAtWpos = String.Empty
      Dim Parses As StructParse() = ParseGeneric(Arg, 0, False, "")
      ' The caller must pass a Wpos within the parsed words. The index is not range-checked.
      StringGetWordAtWpos = Parses(Wpos).Word
   End Function
#End Region

#Region "Parse Functions"
   Public Function ParseText(Arg As String, WordxKeyLookup As Boolean, Nwords As Integer, UseSpaceAsOnlyDelimiter As Boolean, Optional ByRef ParseWords As String = "") As StructParse()
      Dim I As Integer
      Dim Ret As StructParse()

      Ret = ParseGeneric(Arg, Nwords, UseSpaceAsOnlyDelimiter, ParseWords)
      If Ret Is Nothing Then
      Else
         If WordxKeyLookup Then
            ' Word lookup runs only when asked. Each non-empty word gets its common-word flag. Its
            ' WordxKey is looked up only when the TextData word table is loaded.
            For I = 1 To Ret.GetUpperBound(0)
               With Ret(I)
                  If Not .Word = "" Then
                     If WordxKeyLookup And Not TextData.Wordxs Is Nothing Then
                        .WordxKey = WordWordx(.Word)
                     End If
                     .Common = IsCommonWord(.Word)
                  End If
               End With
            Next
         End If
      End If
      ParseText = Ret

   End Function

   ''' <summary>
   ''' The verse parse of the jump builders (JumpCalc, JumpToEntry): ParseText's words without the
   ''' lookup, where a "/" jump marker standing alone in Text is no word. JumpBegAddDelim keeps that
   ''' marker at the end of the Aft of the word before it; otherwise it is left out. JumpEndTextPos
   ''' above 0 is the 1-based position in Text where the jump end starts, and the first word there
   ''' gets the "\" marker ahead of its Bef. With ToggleCarryOver, DelayParsePassage (text held back
   ''' from the verse before) is parsed ahead of Text, so its words come first.
   ''' </summary>
   Public Function ParseText(Text As String, DelayParsePassage As String, JumpBegAddDelim As Boolean, JumpEndTextPos As Integer, ToggleCarryOver As Boolean) As StructParse()
      Dim Lead As String = If(ToggleCarryOver AndAlso DelayParsePassage <> "", DelayParsePassage.Trim & " ", "")
      ' With carry-over, the held-back passage and a space are put ahead of Text. Each Posi is
      ' then counted from the start of that combined string.
      Dim Parses As New List(Of StructParse)(ParseText(Lead & Text, False, 0, False))
      ' Walks backward, so that RemoveAt only shifts entries already visited, and stops at index
      ' 1, so a marker always has a previous entry.
      For W = Parses.Count - 1 To 1 Step -1
         If Parses(W).Word = "/" Then
            If JumpBegAddDelim Then
               ' Items of a List(Of) of a structure come back as copies, so the entry is edited in
               ' a local and written back.
               Dim Prev As StructParse = Parses(W - 1)
               Prev.Aft &= Parses(W).Full
               Prev.Full &= Parses(W).Full
               Parses(W - 1) = Prev
            End If
            Parses.RemoveAt(W)
         End If
      Next
      If JumpEndTextPos > 0 Then
         ' Subtracting the lead length and adding 1 maps Posi back to a 1-based position in Text.
         ' Example: with a 7-character lead, a word at Posi 10 maps to 4 and so qualifies for
         ' JumpEndTextPos 4.
         Dim E As Integer = Parses.FindIndex(1, Function(X) X.Posi - Lead.Length + 1 >= JumpEndTextPos)
         ' FindIndex starts at 1, so it returns an index of at least 1, or -1 when no word
         ' qualifies, and then no "\" is added.
         If E > 0 Then
            Dim P As StructParse = Parses(E)
            P.Bef = "\" & P.Bef
            P.Full = "\" & P.Full
            Parses(E) = P
         End If
      End If
      Return Parses.ToArray
   End Function

   ''' <summary>
   ''' Extract substring from parsed text
   ''' </summary>
   ''' <param name="Arg"></param>
   ''' <param name="WordStart"></param>
   ''' <param name="WordEnd"></param>
   ''' <returns></returns>
   Public Function ParseWords(Arg As String, WordStart As Integer, WordEnd As Integer, Punctuation As Boolean, PunctuationMakesInvalidFlag As Boolean) As String

      ParseWords = String.Empty
      If Arg = "" Then Exit Function
      Dim Parses As StructParse() = ParseText(Arg, False, WordEnd, False)
      ' A WordStart of 0 means the first word. A WordEnd of 0, or one past the last word, means
      ' the last word.
      If WordStart = 0 Then WordStart = 1
      If WordEnd = 0 Or WordEnd > Parses.GetUpperBound(0) Then WordEnd = Parses.GetUpperBound(0)
      For J = WordStart To WordEnd
         ' With the flag set, sentence punctuation after any word before the last returns an empty
         ' string. Example: "Lord, my God" over words 1 to 3 fails at the comma after word 1.
         If PunctuationMakesInvalidFlag AndAlso J <> WordEnd AndAlso Parses(J).Aft.IndexOfAny({","c, "."c, ":"c, ";"c, "!"c, "?"c}) >= 0 Then
            Return ""
         End If
         ' With punctuation, each word is rebuilt from its own Bef, Word and Aft. Without it, bare
         ' words are joined by single spaces.
         If Punctuation Then
            ParseWords &= Parses(J).Bef & Parses(J).Word & Parses(J).Aft
         Else
            ParseWords &= Parses(J).Word & " "
         End If
      Next
      ParseWords = ParseWords.Trim

   End Function
   ''' <summary>
   ''' Limit a string by pixels in selected font.
   ''' </summary>
   ''' <param name="Arg"></param>
   ''' <param name="FontTemp"></param>
   ''' <param name="PixelsMax"></param>
   ''' <returns></returns>
   Public Function ParseLimitByPixels(ByVal Arg As String, FontTemp As Font, PixelsMax As Integer) As String
      Dim Width As Integer
      Dim WidthTotal As Integer
      ParseLimitByPixels = String.Empty
      Dim Wpos As Integer = 1
      Dim Parses As StructParse() = ParseText(Arg, False, 0, False)
      ' Adds whole words, with their punctuation, until the next one would pass PixelsMax. Widths
      ' are measured word by word and summed, and a first word that is already too wide gives an
      ' empty string.
      For Wpos = 1 To Parses.GetUpperBound(0)
         Dim WordHere As String = Parses(Wpos).Bef & Parses(Wpos).Word & Parses(Wpos).Aft
         Width = MeasureWidth(WordHere, FontTemp)
         If WidthTotal + Width > PixelsMax Then
            Exit For
         Else
            '*add this word to the return string
            ParseLimitByPixels &= WordHere
            WidthTotal += Width
         End If
      Next

   End Function

   Function WposToPosiFromRefx(Refx As Integer, Wpos As Integer) As Integer
      Dim Ver As StructTextData.StructVerse = TextData.Verses(Refx)
      With Ver
         ' Re-parses the verse text on each call and returns the Posi of word Wpos. Wpos must lie
         ' within the verse's words.
         Dim Parses As StructParse() = ParseText(.Text, False, 0, False)
         WposToPosiFromRefx = Parses(Wpos).Posi
      End With
   End Function

   Function PosiToWposFromRefx(Refx As Integer, Posi As Integer) As Integer
      Dim Ver As StructTextData.StructVerse = TextData.Verses(Refx)
      With Ver
         ' Re-parses the verse and converts with PosiToWpos, so the same out-of-range rules apply.
         Dim Parses As StructParse() = ParseText(.Text, False, 0, False)
         PosiToWposFromRefx = PosiToWpos(Parses, Posi)
      End With
   End Function

   ''' <summary>
   ''' Convert posi-to-wpos from string args
   ''' </summary>
   ''' <param name="Parses"></param>
   ''' <param name="Posi"></param>
   ''' <returns></returns>
   Public Function PosiToWpos(Parses As StructParse(), Posi As Integer) As Integer
      ' Returns the first word whose Posi is at or after the given position, or 0 when Posi lies
      ' past every word. Example: words at Posi 0, 4 and 9 with Posi 5 give word 3.
      For W = 1 To Parses.GetUpperBound(0)
         If Parses(W).Posi >= Posi Then
            PosiToWpos = W
            Exit For
         End If
      Next

   End Function

   ''' <summary>
   ''' Wpos is at beginning and/or end of the locations
   ''' </summary>
   ''' <param name="Refx"></param>
   ''' <param name="Locations"></param>
   ''' <returns></returns>
   Public Function WposBeginOrEndRefx(Refx As Integer, Locations As StructLocation()) As String

      WposBeginOrEndRefx = String.Empty
      ' Appends one letter for each location in the given verse, so several locations can give
      ' strings such as "be" or "bb". A location in a one-word verse gives only "b", because Case
      ' 1 is tested first.
      For Each Location In Locations
         If Location.Refx = Refx Then
            Select Case Location.Wpos
               Case 1
                  WposBeginOrEndRefx &= "b"
               Case TextData.Verses(Location.Refx).Words
                  WposBeginOrEndRefx &= "e"
            End Select
         End If
      Next

   End Function

   ''' <summary>
   ''' Same search as PosiToWpos: the first word at or after Posi, or 0 when none.
   ''' </summary>
   Public Function WposFind(Parses As StructParse(), Posi As Integer) As Integer
      For W = 1 To Parses.GetUpperBound(0)
         If Parses(W).Posi >= Posi Then
            WposFind = W
            Exit For
         End If
      Next
   End Function

   Function WposFind(Arg As String, Posi As Integer) As Integer
      ' Parses a plain string and then does the same position search.
      Dim Parses As StructParse() = ParseText(Arg, False, 0, False)
      WposFind = WposFind(Parses, Posi)
   End Function
#End Region

#Region "Hilite Functions"
   Public Sub HiliteSort(ByRef Hilites() As StructHilite)
      If Hilites IsNot Nothing Then
         ' Sorts in place with IComparerSortHilite. Nothing is left as it is.
         Array.Sort(Hilites, New IComparerSortHilite)
      End If
   End Sub
   ''' <summary>
   ''' Called from picturebox bubble handlers
   ''' </summary>
   ''' <param name="Pan"></param>
   ''' <param name="Pic"></param>
   ''' <param name="Arg"></param>
   ''' <param name="Bible"></param>
   ''' <param name="BibleAbbrevOnNewLine"></param>
   ''' <returns></returns>
   Public Function HilitePic(ByRef Pan As Panel, ByRef Pic As PictureBox, Arg As String, Bible As String, BibleAbbrevOnNewLine As Boolean) As StructHtag()

      HilitePic = Nothing
      ' Repaints the parent and locks drawing on the panel while the picture is rebuilt. The lock
      ' and the wait cursor are released at the end on both paths.
      Pan.Parent.Refresh()
      UpdateCursor(True, Cursors.WaitCursor)
      Dll.LockWindowUpdate(Pan.Handle)
      ' The picture first gets five panel-heights of room to draw into. After printing, it is cut
      ' down to the printed height plus 5.
      ControlHeight(Pic, Pan.ClientSize.Height * 5)
      ControlWidth(Pic, Pan.ClientSize.Width - 5)
      Dim BibleWidth As Integer
      If Pic.Width > 0 And Pic.Height > 0 Then
         Dim Image As Bitmap = Nothing
         ' GraphicsInit fills Image with a white bitmap of the picture's size and returns the
         ' Graphics that draws on it.
         Dim Grafx As Graphics = GraphicsInit(Pic.Width, Pic.Height, Color.White, Image)

         ' Sets up the print state that RtzParse and PrintLines use, with a 12-point version of
         ' the first text font from the settings.
         ModRtz.PrintStart(False, EnumPaperSize.Letter, New Font(SettingsFonts(0, EnumSettingsFonts.Text).Font.Name, 12), 1, -1, 0, False)
         Dim Cells As Integer = 35 'I can't figure out why textx=5000+cells is needed to be aligned with verse.
         If Not Bible = "" Then
            Dim ImageBible As Image = ImageListGetImage(FrmBitmaps.Iml32x16, "Bible" & Bible)
            Grafx.DrawImage(ImageBible, New Point(0, 0))
            ' The Bible icon is drawn at the top left. The text then either starts on the next
            ' line or is prefixed with an ├Li┤ tag carrying BibleWidth plus Cells.
            If BibleAbbrevOnNewLine Then
               Arg = vbCrLf & Arg
            Else
               Arg = "├Li" & (BibleWidth + Cells) & "┤" & Arg
            End If
         End If
         ' Wraps the markup to the bitmap width, less the icon width and the width of a vertical
         ' scroll bar.
         Dim TextLines As String() = RtzParse(Grafx, False, Arg, Image.Width - BibleWidth - SystemInformation.VerticalScrollBarWidth, 0, 0, False, False)
         RtzLinesX(TextLines, BibleWidth)
         ' The tags returned by PrintLines become the result. When the picture has no area,
         ' Nothing is returned.
         HilitePic = PrintLines(Grafx, TextLines, 0)
         Pic.Image = Image
         Pic.Height = PrintY + 5
         Grafx.Dispose()
      End If

      Dll.LockWindowUpdate(IntPtr.Zero)
      UpdateCursor(True, Cursors.Default)

   End Function
   ''' <summary>
   ''' Called from richtext box handlers
   ''' </summary>
   ''' <param name="Rtx"></param>
   ''' <param name="Arg"></param>
   ''' <param name="HiliteMode"></param>
   ''' <param name="Hilites"></param>
   ''' <param name="HtagFlag"></param>
   ''' <param name="Fontx"></param>
   ''' <param name="Fontsize"></param>
   ''' <returns></returns>
   Public Function HiliteRtx(ByRef Rtx As RichTextBox, Arg As String, HiliteMode As StructHiliteMode, Hilites() As StructHilite, HtagFlag As Boolean, Fontx As Integer, Fontsize As Single) As StructHtag()

      ' Forces the RTF scheme for the markup that HiliteFormat produces here.
      HiliteMode.Scheme = EnumMarkupScheme.Rtf
      Dim Htags As StructHtag() = Nothing
      Dim RtfHeader As String
      Dim RtfTemp As String
      ' The RTF is built in order: a header with the font and color tables, the highlighted text
      ' converted from Rtz markup by RtzToRtf, and a closing brace.
      RtfHeader = "{" & "\rtf1\ansi\ansicpg1252\deff0\deflang1033" & RtfFontTable(False) & RtfColorTable()
      ' HiliteFormat fills Htags through its ByRef argument, and those tags become the return
      ' value.
      RtfTemp = HiliteFormat(Arg, HiliteMode, Hilites, HtagFlag, Htags, 0, Fontx, Fontsize, "")
      RtfTemp = RtzToRtf(RtfTemp)
      Rtx.Rtf = RtfHeader & RtfTemp & "}"
      Rtx.SelectionStart = 0
      HiliteRtx = Htags

   End Function

   ''' <summary>
   ''' Get one verse of hilited text
   ''' </summary>
   ''' <param name="HiliteMode"></param>
   ''' <param name="Hilites"></param>
   ''' <param name="HtagFlag"></param>
   ''' <param name="Fontx"></param>
   ''' <param name="Fontsize"></param>
   ''' <param name="Htags"></param>
   ''' <returns></returns>
   Public Function HiliteVerse(HiliteMode As StructHiliteMode, Hilites() As StructHilite, HtagFlag As Boolean, ByRef Htags() As StructHtag, Fontx As Integer, Fontsize As Single, ShowPrompt As Boolean) As String

      ' Every result opens with the base font, a color markup, a white back color and the ☺
      ' marker, followed by an optional title line.
      HiliteVerse = RtzFontx(Fontx, Fontsize, 0, 0, 0) &
                    "├cf0┤" & RtzBackcolorx(EnumSettingsColors.White, True) & "☺"
      If Not HiliteMode.Title = "" Then
         HiliteVerse &= RtzFontx(Fontx, Fontsize, -1, 0, 0) & HiliteMode.Title & "├Halfline┤" & vbLf
      End If
      Dim RefxLast As Integer
      ' Only a refx that differs from the one just before is rendered, so neighbouring duplicates
      ' print once. Verses after the first are preceded by a half line, plus a blank line when
      ' references are underlined.
      For I = 0 To HiliteMode.Refxs.Length - 1
         If HiliteMode.Refxs(I) <> RefxLast Then
            If I > 0 Then
               HiliteVerse &= "├Halfline┤" & vbLf
               If HiliteMode.RefUnderline Then
                  HiliteVerse &= vbLf
               End If
            End If
            If HiliteMode.RefStyle > 0 Then HiliteVerse &= HiliteRef(HiliteMode, HiliteMode.Refxs(I), HtagFlag, Fontsize, ShowPrompt, 0)
            Dim Verse As String = String.Empty
            ' Cases are tried in order. UseWpos with UpToWpos gives words 1 through UpToWpos with
            ' punctuation, UseWpos alone gives no text, and otherwise the full verse is used.
            Select Case True
               Case HiliteMode.UseWpos And HiliteMode.UpToWpos > 0
                  Verse = ParseWords(TextData.Verses(HiliteMode.Refxs(I)).Text, 1, HiliteMode.UpToWpos, True, False)
               Case HiliteMode.UseWpos
                  Verse = String.Empty
               Case Else
                  Verse = TextData.Verses(HiliteMode.Refxs(I)).Text
            End Select
            Dim HilitesHere As StructHilite() = HiliteRefxFind(HiliteMode.Refxs(I), Hilites)
            HiliteVerse &= RtzFontx(Fontx, Fontsize, 0, 0, 0)
            ' HiliteFormat gets a copy of the mode holding only this verse index, and only the
            ' highlights whose location lies in this verse.
            Dim HiliteModeCopy As New StructHiliteMode
            HiliteModeCopy = HiliteMode
            ReDim HiliteModeCopy.Refxs(0)
            HiliteModeCopy.Refxs(0) = HiliteMode.Refxs(I)
            HiliteVerse &= HiliteFormat(Verse, HiliteModeCopy, HilitesHere, HtagFlag, Htags, 0, 1, Fontsize, "")
            RefxLast = HiliteMode.Refxs(I)
         End If
      Next

   End Function

   ''' <summary>
   ''' Return subset of hilites for this refx
   ''' </summary>
   ''' <param name="Refx"></param>
   ''' <param name="Hilites"></param>
   ''' <returns></returns>
   Public Function HiliteRefxFind(Refx As Integer, Hilites() As StructHilite) As StructHilite()

      Dim HilitesFound As StructHilite() = Nothing
      If Hilites Is Nothing Then
      Else
         Dim Last As Integer
         ' Keeps the matching highlights in input order. Nothing is returned when none match or
         ' the input is Nothing.
         For Each Hilite In Hilites
            If Hilite.Location.Refx = Refx Then
               ReDim Preserve HilitesFound(Last)
               HilitesFound(Last) = Hilite
               Last += 1
            End If
         Next
      End If
      Return HilitesFound

   End Function
#End Region

End Module
