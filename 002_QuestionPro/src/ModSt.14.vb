' Loads the study database into the shared TextData arrays and runs filtered queries against it:
' StDbRead fills the Bible, Book, Chapter, Section and Wordx arrays, then calls VerseDbread and
' MemoryDbRead, and finally links verses to sections and totals chapter words. VerseDbread,
' ManlistDbread and ConcordDbread each build a WHERE clause from a range and other filters, open
' their own connection, and map each row into a struct. Most arrays keep a blank element at index
' 0, so the first row read sits at index 1 and verse arrays can be indexed directly by refx.
' ManlistSyncWithVerse and the Locator lookups index TextData.Verses, so verses must be loaded
' before either runs.
Option Explicit On
Option Infer Off
Option Strict On
Imports System.Data.SQLite

Partial Module ModSt

    Sub StDbRead()
        ' One connection serves the five table reads below and is closed before VerseDbread and
        ' MemoryDbRead, which open their own connections.
        Dim Cn As SQLiteConnection = ModSql.SQLiteConn(FileSt(False))
        Dim Sql As String
        Dim Dr As SQLiteDataReader
        Dim Books As List(Of StructTextData.StructBook)
        Dim Book As StructTextData.StructBook
        Dim DrBook As SQLiteDataReader
        Dim Chapters As List(Of StructTextData.StructChapter)
        Dim Chapter As StructTextData.StructChapter
        Dim DrChapter As SQLiteDataReader
        Dim Wordxs As List(Of StructTextData.StructWordx)
        Dim Wordx As StructTextData.StructWordx
        Dim DrWordx As SQLiteDataReader

        'BibleRead
        Sql = "Select * FROM Bible"
        Dr = SQLiteDr(Cn, Sql, 0)
        ' Only the first Bible row is read, so the table is expected to hold a single row.
        Dr.Read()
        With TextData.Bible
            .Code = SqlGetValueStr(Dr, "BibleCode")
            .Biblex = BibleToBiblex(.Code)
        End With
        Dr.Close()
        Dr.Dispose()

        'BookRead
        Sql = "Select * FROM Book"
        DrBook = SQLiteDr(Cn, Sql, 0)
        Books = New List(Of StructTextData.StructBook)
        ' Blank placeholder at index 0, so the first Book row lands at index 1; array position
        ' follows read order, since the query has no ORDER BY.
        Books.Add(New StructTextData.StructBook)
        Do While DrBook.Read
            Book = New StructTextData.StructBook
            Book.Mini = SqlGetValueStr(DrBook, "BookMini")
            Book.Maxi = SqlGetValueStr(DrBook, "BookMaxi")
            Book.Full = SqlGetValueStr(DrBook, "BookFull")
            Book.ChapterxLow = CInt(SqlGetValueInt(DrBook, "BookChapterxLow"))
            Book.ChapterxHigh = CInt(SqlGetValueInt(DrBook, "BookChapterxHigh"))
            Book.RefxLow = CInt(SqlGetValueInt(DrBook, "BookRefxLow"))
            Book.RefxHigh = CInt(SqlGetValueInt(DrBook, "BookRefxHigh"))
            Books.Add(Book)
        Loop
        DrBook.Close()
        DrBook.Dispose()
        TextData.Books = Books.ToArray

        'ChapterRead
        Sql = "Select * FROM Chapter"
        DrChapter = SQLiteDr(Cn, Sql, 0)
        Chapters = New List(Of StructTextData.StructChapter)
        ' Same index-0 placeholder as Books, so the first Chapter row lands at index 1.
        Chapters.Add(New StructTextData.StructChapter)
        Do While DrChapter.Read
            Chapter = New StructTextData.StructChapter
            Chapter.BookKey = CInt(SqlGetValueInt(DrChapter, "ChapterBookKey"))
            Chapter.Mini = SqlGetValueStr(DrChapter, "ChapterMini")
            Chapter.Maxi = SqlGetValueStr(DrChapter, "ChapterMaxi")
            Chapter.Full = SqlGetValueStr(DrChapter, "ChapterFull")
            Chapter.Nbr = CInt(SqlGetValueInt(DrChapter, "ChapterNbr"))
            ' When ChapterNbr is 0, the number is taken from the text after the last space of the
            ' full name, e.g. "Book 12" gives 12. With no space, LastIndexOf returns -1 and the
            ' whole string goes to Val, which yields 0 for non-numeric text.
            If Chapter.Nbr = 0 Then
                Dim I As Integer = Chapter.Full.LastIndexOf(" ")
                Chapter.Nbr = CInt(Val(Chapter.Full.Substring(I + 1)))
            End If
            Chapter.RefxLow = CInt(SqlGetValueInt(DrChapter, "ChapterRefxLow"))
            Chapter.RefxHigh = CInt(SqlGetValueInt(DrChapter, "ChapterRefxHigh"))
            Chapter.VerseCount = CInt(SqlGetValueInt(DrChapter, "ChapterVerseCount"))
            ' A VerseCount of 0 falls back to the ChapterVerseMax column.
            If Chapter.VerseCount = 0 Then
                Chapter.VerseCount = CInt(SqlGetValueInt(DrChapter, "ChapterVerseMax"))
            End If
            Chapters.Add(Chapter)
        Loop
        DrChapter.Close()
        DrChapter.Dispose()
        TextData.Chapters = Chapters.ToArray

        ' Reset first, so an empty Section table leaves Sections as Nothing rather than holding a
        ' previous load; later code tests for Nothing.
        TextData.Sections = Nothing
        'sectionRead
        Sql = "Select * FROM Section"
        Dim DrSection As SQLiteDataReader
        DrSection = SQLiteDr(Cn, Sql, 0)
        If DrSection.HasRows Then
            Dim Sections As List(Of StructTextData.StructSection) = New List(Of StructTextData.StructSection)
            Dim Section As StructTextData.StructSection
            Sections.Add(New StructTextData.StructSection)
            Do While DrSection.Read
                Section = New StructTextData.StructSection
                Section.Offset = CInt(SqlGetValueInt(DrSection, "SectionOffset"))
                Section.RefxLow = CInt(SqlGetValueInt(DrSection, "SectionRefxLow"))
                Section.RefxHigh = CInt(SqlGetValueInt(DrSection, "SectionRefxHigh"))
                Section.Heading = SqlGetValueStr(DrSection, "SectionHeading")
                Section.RefRange = SqlGetValueStr(DrSection, "SectionRefRange")
                Section.Limiter = SqlGetValueStr(DrSection, "SectionLimiter")
                ' _Refxs lists every refx in the section's span, e.g. RefxLow 5 and RefxHigh 8
                ' give 5, 6, 7, 8.
                Section._Refxs = New List(Of Integer)
                For J As Integer = Section.RefxLow To Section.RefxHigh
                    Section._Refxs.Add(J)
                Next
                Sections.Add(Section)
            Loop
            TextData.Sections = Sections.ToArray
        End If
        DrSection.Close()
        DrSection.Dispose()

        'WordxRead
        Sql = "Select * FROM Wordx"
        DrWordx = SQLiteDr(Cn, Sql, 0)
        Wordxs = New List(Of StructTextData.StructWordx)
        Wordxs.Add(New StructTextData.StructWordx)
        Do While DrWordx.Read
            Wordx = New StructTextData.StructWordx
            Wordx.Key = CInt(SqlGetValueInt(DrWordx, "WordxKey"))
            Wordx.Word = SqlGetValueStr(DrWordx, "WordxWord")
            Wordx.Occurs = CInt(SqlGetValueInt(DrWordx, "WordxOccurs"))
            Wordx.Keyword = CInt(SqlGetValueInt(DrWordx, "WordxKeyword"))
            ' The stored integer is cast directly to EnumListid, with no range check.
            Wordx.Listid = CType(CInt(SqlGetValueInt(DrWordx, "WordxListid")), EnumListid)
            Wordxs.Add(Wordx)
        Loop
        DrWordx.Close()
        DrWordx.Dispose()
        TextData.Wordxs = Wordxs.ToArray

        Cn.Close()
        Cn.Dispose()

        ' Verses are loaded here, after the connection is closed, because the section and
        ' word-count passes below index TextData.Verses by refx.
        TextData.Verses = VerseDbread(Nothing, Nothing, True)
        TextData.Memorys = MemoryDbRead(Nothing, EnumRangeFilter.None)

        ' Marks each verse with the index of the section covering it; where sections overlap, the
        ' one read later wins.
        If Not TextData.Sections Is Nothing Then
            For I As Integer = 1 To TextData.Sections.GetUpperBound(0)
                For J As Integer = TextData.Sections(I).RefxLow To TextData.Sections(I).RefxHigh
                    TextData.Verses(J)._Sectionx = I
                Next
            Next
        End If

        ' Words is not filled from the Chapter table above, so when chapter 1 holds zero, every
        ' chapter's total is rebuilt by summing Verses(J).Words over its RefxLow to RefxHigh span.
        If TextData.Chapters(1).Words = 0 Then 'should never happen
            For I As Integer = 1 To TextData.Chapters.GetUpperBound(0)
                TextData.Chapters(I).Words = 0
                For J As Integer = TextData.Chapters(I).RefxLow To TextData.Chapters(I).RefxHigh
                    TextData.Chapters(I).Words += TextData.Verses(J).Words
                Next
            Next
        End If
    End Sub

    ''' <summary>
    ''' Returns verses with a blank element at index 0, so when the full table is read in key order,
    ''' a verse's array index equals its refx. Range and Keys both feed VerseDbreadPattern; StDbRead
    ''' passes Nothing for both.
    ''' </summary>
    Public Function VerseDbread(Range As StructRange, Keys As List(Of String), UseRawVerse As Boolean) As StructTextData.StructVerse()
        Dim Verses As New List(Of StructTextData.StructVerse)
        Verses.Add(New StructTextData.StructVerse)
        Dim Pattern As String = VerseDbreadPattern(Range, Keys, UseRawVerse)
        Dim Cn As SQLiteConnection = ModSql.SQLiteConn(FileSt(False))
        Dim Sql As String
        Dim Dr As SQLiteDataReader

        Sql = "Select * FROM Verse " & Pattern
        Dim DrRec As Integer
        Dr = SQLiteDr(Cn, Sql, DrRec)
        If Dr.HasRows Then
            Do While Dr.Read
                Dim Verse As New StructTextData.StructVerse
                Verse.Key = CInt(SqlGetValueInt(Dr, "VerseKey"))
                Verse.ChapterKey = CInt(SqlGetValueInt(Dr, "VerseChapterKey"))
                Verse.Ref = SqlGetValueStr(Dr, "VerseRef")
                Verse.Nbr = CInt(SqlGetValueInt(Dr, ColNameVerseNbr))
                ' When the number column is 0, the verse number is parsed from the text after the
                ' last colon of Ref, e.g. "Book 3:16" gives 16.
                If Verse.Nbr = 0 Then
                    Dim J As Integer = Verse.Ref.LastIndexOf(":")
                    Verse.Nbr = CInt(Val(Verse.Ref.Substring(J + 1)))
                End If
                Verse.Text = SqlGetValueStr(Dr, "VerseText")
                Verse.Formatted = SqlGetValueStr(Dr, "VerseFormatted")
                Verse.Raw = SqlGetValueStr(Dr, "VerseRaw")
                Verse.Words = CInt(SqlGetValueInt(Dr, "VerseWords"))
                Verse.JumpBeg = CInt(SqlGetValueInt(Dr, "VerseJumpBeg"))
                Verse.JumpEnd = CInt(SqlGetValueInt(Dr, "VerseJumpEnd"))
                ' Per-verse working fields are reset here; ManlistSyncWithVerse later refills
                ' _EntryStartx and _EntryMax.
                Verse._EntryStartx = -1
                Verse._EntryMax = 0
                Verse._Sort = RandomGet(0, -1)
                ' Verses.Count already includes the index-0 placeholder before the Add, so the
                ' first row read gets locator 2 and the next gets 3. The locator is left at 0 when
                ' ForceBreakdownMode is on.
                If Not ForceBreakdownMode Then Verse._Locator = Verses.Count + 1
                Verse._SectionIds = New List(Of String)
                Verses.Add(Verse)
            Loop
        End If
        Dr.Close()
        Dr.Dispose()
        Cn.Close()
        Cn.Dispose()
        Return Verses.ToArray
    End Function

    ''' <summary>
    ''' Builds the WHERE text for VerseDbread: each key adds one LIKE condition, all conditions are
    ''' joined with AND, and the range condition comes first.
    ''' </summary>
    Public Function VerseDbreadPattern(Range As StructRange, Keys As List(Of String), UseRawVerse As Boolean) As String
        Dim Pattern As String = String.Empty
        Dim PatternC As String = String.Empty

        'contained keys
        If Not Keys Is Nothing Then
            For Each Key As String In Keys
                ' Doubling single quotes keeps a key such as "LORD'S" from ending the SQL string
                ' literal early.
                Key = Key.Replace("'", "''")
                If UseRawVerse Then
                    'hack to include spaces in search otherwise 114 Haggai 2 : 10 matches Haggai 2 : 1000
                    PatternC = SqlAnd(PatternC, " ' ' || VerseRaw || ' ' LIKE '% " & Key & " %'")
                Else
                    ' Only the verse text is upper-cased, so a match is case-insensitive only when
                    ' the key is already upper case.
                    PatternC = SqlAnd(PatternC, " UPPER(VerseText) LIKE " & Quotes("%" & Key & "%"))
                End If
            Next
        End If

        'Range
        Dim RangeText As String = RangeSql(Range, "VerseKey", False, False, False)

        ' The range text and the key conditions are combined with SqlAnd before SqlWhere wraps the
        ' result.
        Pattern = SqlWhere(SqlAnd(RangeText, PatternC))

        Return Pattern
    End Function

    ''' <summary>
    ''' Only the upper bound of Refx is checked; an out-of-range refx returns False, and shows a
    ''' message box only when the program id is Pririlor.
    ''' </summary>
    Function VerseIsIn(Refx As Integer, Target As String, IgnoreCase As Boolean, IncludePunctuation As Boolean) As Boolean
        If Refx <= TextData.Verses.GetUpperBound(0) Then
            Return TargetIsIn(TextData.Verses(Refx).Text, Target, IgnoreCase, IncludePunctuation, True)
        Else
            If ProgInfo.Id = EnumProgId.Pririlor Then MessageBox.Show("Not found:" & Target)
            Return False
        End If
    End Function

    Public Function ManlistDbread(Range As StructRange,
                                  ListIds As EnumListid(),
                                  SortOrder As EnumSortOrder,
                                  Wpos As Integer,
                                  ConcordOffset As Integer,
                                  TargetKey As Integer,
                                  TargetText As String,
                                  PossessivesMerge As Boolean,
                                  WposMustStartEntry As Boolean,
                                  OnlyUnique As Boolean,
                                  IncludeAlt As Boolean,
                                  SplitEllipsis As Boolean) As StructEntry()

        'Reads the Manlist entries for an entire range, optionally limited to a particular wpos.
        Dim Pattern As String = String.Empty
        ' A positive TargetKey selects one row by key, and ListIds is then ignored.
        If TargetKey > 0 Then
            Pattern = " WHERE ManlistKey=" & TargetKey.ToString
        ElseIf Not ListIds Is Nothing Then
            For Each ListId As EnumListid In ListIds
                Dim Subs() As EnumListid = New EnumListid() {ListId}
                Select Case ListId
                    Case EnumListid.NumbersAll
                        ' NumbersAll and Propers expand to their sub-lists, so asking for Propers
                        ' also returns ProperPeople, ProperGroups, ProperPlaces and Divine rows.
                        ' All list ids are joined with OR.
                        Subs = New EnumListid() {EnumListid.NumbersAll, EnumListid.Numbers, EnumListid.Ordinals}
                    Case EnumListid.Propers
                        Subs = New EnumListid() {EnumListid.Propers, EnumListid.ProperPeople, EnumListid.ProperGroups, EnumListid.ProperPlaces, EnumListid.Divine}
                End Select
                For Each Sub1 As EnumListid In Subs
                    StringAddDelim(Pattern, " OR ")
                    Pattern &= "ManlistListid=" & CType(Sub1, Integer)
                Next
            Next
            Pattern = "WHERE (" & Pattern & ")"
        End If

        ' Range, Wpos and ConcordOffset filters apply only when a range type is set; with
        ' EnumRangeType.None, Wpos and ConcordOffset are ignored.
        If Range.Type <> EnumRangeType.None Then
            Pattern = SqlAnd(Pattern, RangeSql(Range, "ManlistRefx", False, False, False))
            If Wpos > 0 Then
                If WposMustStartEntry Then
                    Pattern = SqlAnd(Pattern, "ManlistWpos=" & Wpos.ToString)
                Else
                    ' Matches an entry whose word span covers Wpos: an entry at Wpos 4 with Wlen 3
                    ' covers 4 to 6, so a Wpos of 5 matches.
                    Pattern = SqlAnd(Pattern, Wpos.ToString & ">=ManlistWpos AND " & Wpos.ToString & "<=ManlistWpos+ManlistWlen-1")
                End If
            ElseIf ConcordOffset > 0 Then
                ' Keeps only entries that start after the offset word position.
                Pattern = SqlAnd(Pattern, "ManlistWpos>" & ConcordOffset.ToString)
            End If
        End If

        If TargetText <> "" Then
            Select Case ModInfo.Orgcodex ''12-24-2024 word by word
                Case EnumOrgcodex.Pririlor, EnumOrgcodex.PririlorTrans
                    Dim PatternX As String = String.Empty
                    ' For the Pririlor org codes, WposMustStartEntry asks for an exact match on
                    ' text or alt; otherwise a LIKE substring test runs on the padded text. The
                    ' row loop then re-checks each row for whole words.
                    If WposMustStartEntry Then
                        PatternX = SqlParen(SqlOr("ManlistText=" & SqlTicks(TargetText), "ManlistAlt=" & SqlTicks(TargetText)))
                    Else  'code moved to higher order function 12-24-2024
                        Dim PatternY As String = "' ' || ZZZ || ' ' LIKE '%" & TargetText.Replace("'", "''") & "%'"
                        ' The second column searched is ManlistTextTag when Season reaches the
                        ' threshold or SeasonSub is set, and ManlistAlt otherwise. The read loop
                        ' picks AltText with the same condition.
                        If ModInfo.Season >= 2025 Or ModInfo.SeasonSub <> "" Then
                            PatternX = SqlParen(SqlOr(PatternY.Replace("ZZZ", "ManlistText"), PatternY.Replace("ZZZ", "ManlistTextTag")))
                        Else
                            PatternX = SqlParen(SqlOr(PatternY.Replace("ZZZ", "ManlistText"), PatternY.Replace("ZZZ", "ManlistAlt")))
                        End If
                    End If
                    Pattern = SqlAnd(Pattern, PatternX)
                Case Else
                    Pattern = SqlAnd(Pattern, "ManlistText=" & SqlTicks(TargetText))
            End Select
        End If

        Pattern = SqlWhere(Pattern)

        Dim SortPattern As String = String.Empty
        Select Case SortOrder
            Case ModCommon.EnumSortOrder.Key
                SortPattern = " ORDER BY ManlistKey ASC"
            Case ModCommon.EnumSortOrder.Chrono
                ' Chrono orders by verse, then word position, then shorter spans first.
                SortPattern = " ORDER BY ManlistRefx ASC, ManlistWpos ASC, ManlistWlen ASC"
        End Select

        Pattern &= SortPattern

        Dim Entries As New List(Of StructEntry)
        Dim Cn As SQLiteConnection = ModSql.SQLiteConn(FileSt(False))
        Dim DrRec As Integer
        Dim Dr As SQLiteDataReader = SQLiteDr(Cn, "SELECT * FROM Manlist " & Pattern, DrRec)
        If Dr.HasRows Then
            Do While Dr.Read
                Dim EntryText As String = SqlGetValueStr(Dr, "ManlistText").Trim
                Dim AltText As String = String.Empty
                ' AltText is read only for the Pririlor org codes with a target, so for other org
                ' codes only an exact ManlistText match passes the test below.
                If TargetText <> "" AndAlso (ModInfo.Orgcodex = EnumOrgcodex.Pririlor Or ModInfo.Orgcodex = EnumOrgcodex.PririlorTrans) Then
                    If Not WposMustStartEntry And (ModInfo.Season >= 2025 Or ModInfo.SeasonSub <> "") Then
                        AltText = SqlGetValueStr(Dr, "ManlistTextTag").Trim
                    Else
                        AltText = SqlGetValueStr(Dr, "ManlistAlt").Trim
                    End If
                End If
                ' Re-checks SQL matches on whole words: the LIKE '%SON%' test accepts "MASON", but
                ' " MASON " does not contain " SON ", so that row is dropped. An empty TargetText
                ' accepts every row.
                If TargetText = "" Or TargetText = EntryText Or (WposMustStartEntry = False And (" " & EntryText & " ").Contains(" " & TargetText & " ")) Or (AltText <> "" And (TargetText = AltText Or (WposMustStartEntry = False And (" " & AltText & " ").Contains(" " & TargetText & " ")))) Then
                    Dim Entry As New StructEntry
                    Entry.Key = CInt(SqlGetValueInt(Dr, "ManlistKey"))
                    Entry.Listid = CType(CInt(SqlGetValueInt(Dr, "ManlistListid")), EnumListid)
                    ReDim Entry.Locations(0)
                    Entry.Locations(0).Refx = CInt(SqlGetValueInt(Dr, "ManlistRefx"))
                    Entry.Locations(0).Wpos = CInt(SqlGetValueInt(Dr, "ManlistWpos"))
                    Entry.Locations(0).Wlen = CInt(SqlGetValueInt(Dr, "ManlistWlen"))
                    Entry.Locations(0).RefxTo = CInt(SqlGetValueInt(Dr, "ManlistRefxTo"))
                    Entry.Locations(0).WposTo = CInt(SqlGetValueInt(Dr, "ManlistWposTo"))

                    ' In breakdown mode the locator is copied from the verse, which requires
                    ' TextData.Verses to be loaded and to cover this refx.
                    If ForceBreakdownMode Then
                        Entry.Locations(0).Locator = TextData.Verses(Entry.Locations(0).Refx)._Locator
                    End If
                    Entry.Text = EntryText
                    Entry.TextParenthesis = SqlGetValueStr(Dr, "ManlistTextParenthesis").Trim
                    Entry.TextTag = SqlGetValueStr(Dr, "ManlistTextTag").Trim 'v3.0.0.5pb numbers
                    If PossessivesMerge Then
                        Select Case ModInfo.Orgcodex
                            Case EnumOrgcodex.Pririlor, EnumOrgcodex.PririlorTrans,
                                 EnumOrgcodex.Syvavex, EnumOrgcodex.SyvavexTrans
                                Select Case Entry.Listid
                                    Case EnumListid.Propers, EnumListid.ProperPeople, EnumListid.ProperGroups,
                                         EnumListid.Divine, EnumListid.DivineTitles
                                        ' Strips possessives from proper and divine names for
                                        ' these org codes, e.g. "DAVID'S" becomes "DAVID"; "'S"
                                        ' goes first, then any remaining apostrophe.
                                        Entry.Text = Entry.Text.Replace("'S", "").Replace("'", "")
                                End Select
                        End Select
                    End If

                    Entry.Info = SqlGetValueStr(Dr, "ManlistTextInfo")
                    Entry.TextDisplay = Entry.Text
                    ' TextDisplay and TextTag are stripped only when the tag equals the
                    ' already-stripped text.
                    If PossessivesMerge And Entry.TextTag = Entry.Text Then
                        Entry.TextDisplay = Entry.TextDisplay.Replace("'S", "").Replace("'", "")
                        Entry.TextTag = Entry.TextTag.Replace("'S", "").Replace("'", "")
                    End If

                    If Entry.TextParenthesis <> "" Then 'v3.0.0.5pe
                        Entry.TextDisplay &= " (" & Entry.TextParenthesis & ")"
                    End If
                    ' An empty tag falls back to the display text, including any parenthesis
                    ' suffix, so OnlyUnique grouping always has a tag to compare.
                    If Entry.TextTag Is Nothing OrElse Entry.TextTag = "" Then
                        Entry.TextTag = Entry.TextDisplay
                    End If

                    Entry.Excluded = SqlGetValueInt(Dr, "ManlistExcluded") <> 0
                    Entry.Random = RandomGet(1, -1)
                    Entry.DisplayRefxs = New List(Of Integer)

                    Entry.Refxs = New List(Of Integer)
                    If Entry.Listid = EnumListid.Values Or Entry.Listid = EnumListid.NumbersAll Or Entry.Listid = EnumListid.Numbers Then
                        Entry.Value = EnglishTextToValue(Entry.Text, False, Nothing)
                    End If
                    ' Text containing an ellipsis is replaced by its split pieces. Those pieces
                    ' carry only Text, Refxs and one location, so Key, Listid, TextTag and the
                    ' other fields keep their defaults.
                    If SplitEllipsis AndAlso EntryText.Contains("…") Then
                        Entries.AddRange(EntrySplitEllipsis(Entry))
                    Else
                        Entries.Add(Entry)
                    End If
                End If
            Loop
        End If

        Dim ManlistX() As StructEntry = Nothing

        If Entries.Count > 0 Then

            ' Entries are sorted by the Alt comparer, and all entries sharing a TextTag are merged
            ' into the first one. For example, three entries tagged "X" at refx 2, 5 and 9 become
            ' one entry with three locations. The inner scan makes this quadratic in the number of
            ' entries.
            If OnlyUnique Then
                Dim TempEntries() As StructEntry = Entries.ToArray
                Array.Sort(TempEntries, New IComparerSortEntry(EnumSortOrder.Alt))
                Dim Entries2 As New List(Of StructEntry)
                Dim AltDones As New List(Of String)
                For Each AltEntry As StructEntry In TempEntries
                    If AltDones.Contains(AltEntry.TextTag) = False Then
                        AltDones.Add(AltEntry.TextTag)
                        Dim Count2 As Integer = 0
                        For Each SameEntry As StructEntry In TempEntries
                            If SameEntry.TextTag = AltEntry.TextTag Then
                                If Count2 > 0 Then
                                    ' Each later match contributes only its first location to the
                                    ' growing Locations array.
                                    ReDim Preserve AltEntry.Locations(Count2)
                                    AltEntry.Locations(Count2) = SameEntry.Locations(0)
                                End If
                                Count2 += 1
                            End If
                        Next
                        Entries2.Add(AltEntry)
                    End If
                Next
                Entries = Entries2
            End If

            ManlistX = Entries.ToArray

            ' Refxs receives each distinct verse of the entry's locations, in location order, so
            ' several hits in one verse count once.
            For I As Integer = 0 To ManlistX.Length - 1
                Dim Refxs As New List(Of Integer)  'detect duplicate refx
                For Each Loc As StructLocation In ManlistX(I).Locations
                    If Not Refxs.Contains(Loc.Refx) Then
                        Refxs.Add(Loc.Refx)
                        ManlistX(I).Refxs.Add(Loc.Refx)
                    End If
                Next
            Next

            ' Key order comes from SQL and is restored after merging. Chrono is sorted again
            ' because merging and ellipsis splitting can change the order.
            Select Case SortOrder
                Case EnumSortOrder.Key
                    If OnlyUnique Then Array.Sort(ManlistX, Function(A As StructEntry, B As StructEntry) A.Key.CompareTo(B.Key))
                ' Sort orders not listed here, such as Alt, leave the array in its current order.
                Case EnumSortOrder.Chrono, ModCommon.EnumSortOrder.Alpha, ModCommon.EnumSortOrder.Random,
                     ModCommon.EnumSortOrder.Number, ModCommon.EnumSortOrder.Value, ModCommon.EnumSortOrder.Locator,
                     ModCommon.EnumSortOrder.LocatorHigh, ModCommon.EnumSortOrder.Listid
                    Array.Sort(ManlistX, New IComparerSortEntry(SortOrder))
            End Select
        End If

        Dr.Close()
        Dr.Dispose()
        Cn.Close()
        Cn.Dispose()

        ' Returns Nothing, not an empty array, when no row passes the filters.
        Return ManlistX

    End Function

    ''' <summary>
    ''' Splits entry text first on "[" and then on "…". Each "[" segment after the first loses its
    ''' leading token up to the first space and is placed on the next verse at word 1. Pieces within
    ''' a segment keep the segment's start position unless found in the verse text.
    ''' </summary>
    Function EntrySplitEllipsis(InEntry As StructEntry) As List(Of StructEntry)
        Dim OutEntries As New List(Of StructEntry)
        Dim Refx As Integer = InEntry.Locations(0).Refx
        Dim Wpos As Integer = InEntry.Locations(0).Wpos
        Dim Splits As String() = InEntry.Text.Split(New String() {"["}, StringSplitOptions.RemoveEmptyEntries)
        For I As Integer = 0 To Splits.Length - 1
            If I > 0 Then
                Splits(I) = Splits(I).Substring(Splits(I).IndexOf(" ") + 1)
            End If
            Splits(I) = Splits(I).Trim
        Next
        For Each Splits1 As String In Splits
            Dim Splits2() As String = Splits1.Split(New String() {"…"}, StringSplitOptions.RemoveEmptyEntries)
            For I As Integer = 0 To Splits2.Length - 1
                ' Trims leading curly quotes and spaces from each piece, so word counts and the
                ' verse-text search below are not thrown off by quote marks.
                Splits2(I) = Splits2(I).Trim(New Char() {CChar(CharSmartQuoteLeft), "‘"c, " "c})
            Next

            For I As Integer = 0 To Splits2.Length - 1
                Dim EntryX As New StructEntry
                EntryX.Text = Splits2(I)
                EntryX.Refxs = New List(Of Integer)
                ReDim EntryX.Locations(0)
                EntryX.Locations(0).Refx = Refx
                EntryX.Locations(0).Wpos = Wpos
                ' Wlen is the piece's own word count, e.g. "the word of" gives 3.
                EntryX.Locations(0).Wlen = StringWordCount(EntryX.Text)
                OutEntries.Add(EntryX)
                If I > 0 Then
                    'fix Wpos
                    Dim Posi As Integer = TextData.Verses(Refx).Text.IndexOf(Splits2(I))
                    If Posi <> -1 Then
                        EntryX.Locations(0).Wpos = PosiToWposFromRefx(Refx, Posi)
                    End If
                End If
            Next
            ' The next "[" segment is taken to begin at word 1 of the following verse.
            Wpos = 1
            Refx += 1
        Next

        Return OutEntries
    End Function

    'ManlistSyncWithVerse, for List widget, syncs the manlist to the verses so that head code knows 
    'what lines are to be displayed.
    Public Sub ManlistSyncWithVerse()
        ' Clears every verse first, so verses with no entries end with _EntryStartx -1 and
        ' _EntryMax 0.
        For Refx As Integer = 1 To TextData.Verses.GetUpperBound(0)
            TextData.Verses(Refx)._EntryStartx = -1
            TextData.Verses(Refx)._EntryMax = 0
        Next

        If Not TextData.Manlists Is Nothing Then
            ' Only each entry's first location counts. _EntryStartx is the first Manlists index on
            ' the verse, and _EntryMax is the number of entries there; for Manlists at refx 3, 3,
            ' 7, verse 3 gets start 0 and max 2, and verse 7 gets start 2 and max 1. Start plus
            ' max describes a contiguous block only when Manlists is in verse order.
            For N As Integer = 0 To TextData.Manlists.GetUpperBound(0)
                If TextData.Verses(TextData.Manlists(N).Locations(0).Refx)._EntryStartx = -1 Then
                    TextData.Verses(TextData.Manlists(N).Locations(0).Refx)._EntryStartx = N
                End If
                TextData.Verses(TextData.Manlists(N).Locations(0).Refx)._EntryMax += 1
            Next
        End If
    End Sub

    Public Function ConcordDbread(Range As StructRange,
                                  SearchBy As EnumSearchBy,
                                  WordxKeys() As Integer,
                                  TargetWpos As Integer,
                                  Pattern As String,
                                  ShowProgressFlag As Boolean) As StructConcord()

        'SELECT Wordx.*, Concord.*
        'FROM Wordx INNER JOIN Concord ON Wordx.WordxKey = Concord.ConcordWordxKey
        '
        'You can then, for example, query all words for a specific verse, 
        'select distinct Wordx.Name from Wordx, Concord where Concord.Refx = ? and Wordx.Key = Concord.ConcordWordxKey 

        Dim Sql As String = "SELECT * FROM Wordx INNER JOIN Concord ON WordxKey=ConcordWordxKey"
        Dim JoinText As String = String.Empty
        ' A first key of -1 means no word filter; otherwise the keys are joined with OR inside
        ' parentheses.
        If Not WordxKeys Is Nothing AndAlso WordxKeys(0) <> -1 Then
            For Each Key As Integer In WordxKeys
                StringAddDelim(JoinText, " OR ")
                JoinText &= "ConcordWordxKey="
                JoinText &= Key.ToString
            Next
            JoinText = SqlParen(JoinText)
        End If

        Dim RangeText As String = RangeSql(Range, "ConcordRefx", False, False, False)

        Dim Sql2 As String = String.Empty
        ' JoinText is used only by the WordxKey and VersePattern cases. The Concord case filters
        ' by range and position, and the WordxPattern case adds the caller's Pattern as raw SQL.
        Select Case SearchBy
            Case EnumSearchBy.Concord
                Dim WposText As String = String.Empty
                ' A TargetWpos of 0 or below applies no position filter.
                If TargetWpos > 0 Then
                    WposText &= "ConcordWpos=" & TargetWpos.ToString
                End If
                Sql2 = Sql & SqlWhere(SqlAnd(RangeText, WposText))

                Sql2 &= " ORDER BY ConcordKey"
            Case EnumSearchBy.WordxKey
                Sql2 = "SELECT * FROM Concord" & SqlWhere(SqlAnd(RangeText, JoinText))
                Sql2 &= " ORDER BY ConcordWordxKey, ConcordRefx, ConcordWpos"

            Case EnumSearchBy.WordxPattern
                Sql2 = Sql & SqlWhere(SqlAnd(RangeText, Pattern))
                Sql2 &= " ORDER BY ConcordWordxKey, ConcordRefx, ConcordWpos"

            Case EnumSearchBy.VersePattern
                ' Each single quote becomes @ and then two quotes, so "LORD'S" becomes "LORD''S";
                ' any @ already in the pattern is also turned into two quotes.
                Pattern = StringReplaceAll(Pattern, "'", "@")
                Pattern = StringReplaceAll(Pattern, "@", "''")
                Sql2 = SqlAnd(RangeText, JoinText)
                ' Padding both the verse and the pattern with spaces restricts matches to whole
                ' words, as in VerseDbreadPattern.
                Sql2 = SqlAnd(Sql2, "' ' || VerseRaw || ' ' LIKE '% " & Pattern & " %'")
                Sql2 = "SELECT * FROM Verse INNER JOIN Concord ON VerseKey=ConcordRefx" & SqlWhere(Sql2)
                Sql2 &= " ORDER BY ConcordWordxKey, ConcordRefx, ConcordWpos"
        End Select

        Dim Concords As StructConcord() = Nothing

        Dim Cn As SQLiteConnection = SQLiteConn(FileSt(False))
        Dim DrCount As Integer = -1
        Dim Dr As SQLiteDataReader = SQLiteDr(Cn, Sql2, DrCount)
        If Dr.HasRows Then
            Dim Concords2 As New List(Of StructConcord)
            Do While Dr.Read
                Dim WordxKey As Integer = CInt(SqlGetValueInt(Dr, "ConcordWordxKey"))
                Dim ConcordRefx As Integer = CInt(SqlGetValueInt(Dr, "ConcordRefx"))
                Dim ConcordWpos As Integer = CInt(SqlGetValueInt(Dr, "ConcordWpos"))

                Dim Break As Boolean = True

                Dim Concord As New StructConcord
                ' Each hit is one word long; the locator is read from TextData.Verses, which must
                ' already be loaded and cover ConcordRefx.
                Concord.Location.Refx = ConcordRefx
                Concord.Location.Wpos = ConcordWpos
                Concord.Location.Wlen = 1
                Concord.WordxKey = WordxKey
                Concord.Location.Locator = TextData.Verses(ConcordRefx)._Locator
                Concords2.Add(Concord)
                ' Progress is reported row by row against the DrCount value handed to SQLiteDr,
                ' and a final call with zeros follows the loop.
                UpdateProgress(ShowProgressFlag, Concords2.Count, DrCount, "")
            Loop
            If Concords2.Count > 0 Then
                Concords = Concords2.ToArray
            End If
            UpdateProgress(ShowProgressFlag, 0, 0, "")
        End If

        Dr.Close()
        Dr.Dispose()
        Cn.Close()
        Cn.Dispose()
        ' Returns Nothing when the query finds no rows.
        Return Concords
    End Function

    'same function, easier call if only one wordxkey or wpos
    Public Function ConcordDbread(Range As StructRange,
                                      SearchBy As EnumSearchBy,
                                      I As Integer,
                                      Optional Pattern As String = "",
                                      Optional ShowProgressFlag As Boolean = False) As StructConcord()
        ' The single value is used both as the word key and as the position, so passing -1 turns
        ' off both the word filter and the position filter.
        Return ConcordDbread(Range, SearchBy, New Integer() {I}, I, Pattern, ShowProgressFlag)

    End Function

End Module
