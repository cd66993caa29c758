' Converts typed scripture-style references into lists of verse indices (refxs) into
' TextData.Verses, and turns such lists back into readable reference text. It also provides
' chapter, book and section lookups and wording built on the same data. Parsing runs from
' RefInputToRefxs, which splits the input on semicolons and sends each chunk to a chapter-range,
' verse-list, whole-book or single verse/chapter path. Formatting runs through RefxsDescrip and
' ChapterxsVerbiage, which group indices into runs and label them with ChapterxFormat or
' RefxFormat. All of it reads the shared TextData tables, whose Books, Chapters and Sections
' lookups start at slot 1, and depends on each book and chapter owning a contiguous span of
' indices.
Partial Module ModSt

    '#######################################################################################################################################################################
    '#######################################################################################################################################################################
    '###########################################################################################     REFXS  ################################################################
    '#######################################################################################################################################################################
    '#######################################################################################################################################################################

    ''' <summary>
    ''' Arg: concatenated sequence of ch/vs chunks; bk; bk ch; bk ch:; bk ch:v; bk ch:v-v; ch/vs chunks are separated by ;
    ''' </summary>
    Public Function RefInputToRefxs(Arg As String) As List(Of Integer)
        ' Refxs collects indices in chunk order and duplicates are kept, so a verse named by two
        ' chunks appears twice.
        Dim Refxs As New List(Of Integer)
        Dim BookMaxi As String = String.Empty

        'If value tag has no book name, glom book name to chunk that's missing it
        If Arg.Contains(" ") Then
            ' Only the text before the first space is taken as the default book, e.g. "Bk 1:1;
            ' 3:4" gives "Bk". With no space at all the whole argument is treated as the book.
            BookMaxi = Arg.Substring(0, Arg.IndexOf(" "))
        Else
            BookMaxi = Arg
        End If

        ' RemoveEmptyEntries keeps a trailing or doubled ";" from producing an empty chunk.
        Dim Chunks As String() = Arg.Split(New String() {";"}, StringSplitOptions.RemoveEmptyEntries)
        For Each Chunk As String In Chunks

            ' Trimming is required because the book test below uses exact equality and StartsWith
            ' with a trailing space.
            Chunk = Chunk.Trim

            'Abbreviate
            Dim ChunkMaxi As String = String.Empty
            Dim Bookx As Integer = -1
            ' A chunk counts as naming a book only if it equals that book's Maxi exactly or starts
            ' with its Maxi or Mini followed by a space; Bookx is kept for the whole-book case.
            For k As Integer = 1 To TextData.Books.Length - 1
                If Chunk = TextData.Books(k).Maxi Or
               Chunk.StartsWith(TextData.Books(k).Maxi & " ") Or
               Chunk.StartsWith(TextData.Books(k).Mini & " ") Then
                    ChunkMaxi = Chunk
                    Bookx = k
                    Exit For
                End If
            Next
            ' Chunks with no recognised book get the default book prefixed, so "3:4" becomes "Bk
            ' 3:4". The case tests below still inspect the unprefixed Chunk, while the parsers
            ' receive ChunkMaxi.
            If ChunkMaxi = "" Then ChunkMaxi = BookMaxi & " " & Chunk

            'Test for chapter range batch
            Dim Select1 As Boolean = True
            ' Select Case True takes the first case whose expression is True, so the order of the
            ' cases decides how an ambiguous chunk is read.
            Select Case Select1
                ' A hyphen with no colon is a chapter range such as "Bk 2-4", expanded chapter by
                ' chapter into every verse index.
                Case (Chunk.Contains("-") And Not Chunk.Contains(":"))
                    Dim Chapterxs As List(Of Integer) = RefChunkToChapterxs(ChunkMaxi)
                    If Chapterxs IsNot Nothing Then
                        For Each Chapterx As Integer In Chapterxs
                            Refxs.AddRange(ChapterxRefxs(Chapterx))
                        Next
                    End If

                ' Reached by a hyphen that has a colon ("Bk 1:2-4") or by any comma; a comma list
                ' without a colon goes to the chapter-list branch of RefChunkToRefxs.
                Case Chunk.Contains("-"), Chunk.Contains(",")
                    Dim Xs As List(Of Integer) = RefChunkToRefxs(ChunkMaxi)
                    If Xs.Count > 0 Then Refxs.AddRange(Xs)

                ' A bare book name with no space adds every verse index from the book's RefxLow to
                ' RefxHigh.
                Case Not Chunk.Contains(" ") And Bookx >= 1
                    For i As Integer = TextData.Books(Bookx).RefxLow To TextData.Books(Bookx).RefxHigh
                        Refxs.Add(i)
                    Next
                Case Else
                    ' A verse reference is tried first; RefRefx returning 0 or less means no verse
                    ' matched.
                    Dim Refx As Integer = RefRefx(ChunkMaxi)
                    If Refx > 0 Then
                        Refxs.Add(Refx)
                    Else
                        ' Otherwise the chunk is tried as a chapter and all its verses are added;
                        ' if neither lookup succeeds the chunk adds nothing.
                        Dim Chapterx As Integer = ChapterChapterx(ChunkMaxi)
                        If Chapterx > 0 Then
                            For i As Integer = TextData.Chapters(Chapterx).RefxLow To TextData.Chapters(Chapterx).RefxHigh
                                Refxs.Add(i)
                            Next
                        End If
                    End If
            End Select
        Next
        Return Refxs
    End Function

    ''' <summary>
    ''' Arg is expected to have a space after the book part, since Substring with an IndexOf result
    ''' of -1 throws. With a colon, the text before it is the chapter and the text after it is a
    ''' comma list of verses or verse ranges. Example "Bk 1:2-4,7" yields lookups of "Bk 1:2", "Bk
    ''' 1:3", "Bk 1:4" and "Bk 1:7". Verses RefRefx cannot find are skipped, so a range running past
    ''' the chapter's end is clipped.
    ''' </summary>
    Private Function RefChunkToRefxs(Arg As String) As List(Of Integer)
        Dim Refxs As New List(Of Integer)
        Dim iSpaceFirst As Integer = Arg.IndexOf(" ")
        Dim Mini As String = Arg.Substring(0, iSpaceFirst)
        Dim i As Integer = Arg.IndexOf(":")
        If i >= 0 Then
            Dim ChapterMini As String = Arg.Substring(0, i)
            Dim VerseNbrs As String = Arg.Substring(i + 1)
            Dim VerseNbrPairs As String() = VerseNbrs.Split(New String() {","}, StringSplitOptions.RemoveEmptyEntries)
            For Each VerseNbrPair As String In VerseNbrPairs
                'Is interval
                If VerseNbrPair.Contains("-") Then
                    Dim s As String() = VerseNbrPair.Split("-"c)
                    ' Val reads leading digits and yields 0 for non-numeric text. Only the first
                    ' two pieces are used, so "2-4-6" reads as 2-4, and a reversed range such as
                    ' 5-3 runs no iterations.
                    Dim VnLow As Integer = Val(s(0))
                    Dim VnHigh As Integer = Val(s(1))
                    For j As Integer = VnLow To VnHigh
                        Dim VerseRefx As Integer = RefRefx(ChapterMini & ":" & j.ToString)
                        If VerseRefx > 0 Then Refxs.Add(VerseRefx)
                    Next
                    'Is verse or verse array
                Else
                    Dim VerseRefx As Integer = RefRefx(ChapterMini & ":" & VerseNbrPair)
                    If VerseRefx > 0 Then Refxs.Add(VerseRefx)
                End If
            Next
        Else
            ' Without a colon the text after the first space is a comma list of chapter numbers.
            ' "Bk 1,3" resolves "Bk 1" and "Bk 3" and appends each chapter's full verse span.
            Dim ChapterNbrs As String = Arg.Substring(iSpaceFirst + 1)
            Dim ChapterNbrPairs As String() = ChapterNbrs.Split(","c)
            For Each ChapterNbrPair As String In ChapterNbrPairs
                Dim Chapterx As Integer = ChapterChapterx(Mini & " " & ChapterNbrPair)
                For j As Integer = TextData.Chapters(Chapterx).RefxLow To TextData.Chapters(Chapterx).RefxHigh
                    Refxs.Add(j)
                Next
            Next
        End If
        Return Refxs
    End Function

    ''' <summary>
    ''' Returns every chapter index between the two ends of a hyphenated chapter range. The
    ''' ChapterNbr variables hold indices from ChapterChapterx, not chapter numbers. The loop counts
    ''' straight from the low index to the high one, so a cross-book range includes every chapter
    ''' stored between the ends. A failed high lookup of 0 leaves the loop empty.
    ''' </summary>
    Private Function RefChunkToChapterxs(Arg As String) As List(Of Integer)
        Dim Chapterxs As New List(Of Integer)
        Dim ChapterNbrLow, ChapterNbrHigh As Integer

        Dim Chars As String() = Arg.Split("-"c)
        ChapterNbrLow = ChapterChapterx(Chars(0))
        If Chars.Length = 1 Then
            ChapterNbrHigh = ChapterNbrLow
        Else
            Dim iSpaceFirst As Integer = Arg.IndexOf(" ")
            Dim BookMini As String = Arg.Substring(0, iSpaceFirst)
            ' A numeric right side borrows the book part of the left, e.g. "Bk 2-4" looks up "Bk
            ' 2" and "Bk 4". A non-numeric right side such as a chapter in another book is looked
            ' up as written.
            If IsNumeric(Chars(1)) Then
                ChapterNbrHigh = ChapterChapterx(BookMini & " " & Chars(1))
            Else
                ChapterNbrHigh = ChapterChapterx(Chars(1))
            End If
        End If

        For i As Integer = ChapterNbrLow To ChapterNbrHigh
            Chapterxs.Add(i)
        Next
        Return Chapterxs
    End Function

    ''' <summary>
    ''' Maps verse indices to distinct chapter indices in order of first appearance, with
    ''' List.Contains giving a linear check per item.
    ''' </summary>
    Public Function ChapterxsFromRefxs(Refxs As List(Of Integer)) As List(Of Integer)
        Dim Chapterxs As New List(Of Integer)
        If Refxs.Count > 0 Then
            For Each Refx As Integer In Refxs
                Dim Chapterx As Integer = TextData.Verses(Refx).ChapterKey
                If Not Chapterxs.Contains(Chapterx) Then Chapterxs.Add(Chapterx)
            Next
        End If
        Return Chapterxs
    End Function

    ''' <summary>
    ''' Distinct location indices are gathered first and then mapped to chapters. An entry with
    ''' Locations set to Nothing yields an empty list.
    ''' </summary>
    Public Function ChapterxsFromEntry(Entry As StructEntry) As List(Of Integer)
        Dim Chapterxs As New List(Of Integer)
        If Entry.Locations IsNot Nothing Then
            Dim Refxs As New List(Of Integer)
            For Each Location As StructLocation In Entry.Locations
                If Not Refxs.Contains(Location.Refx) Then Refxs.Add(Location.Refx)
            Next
            Chapterxs.AddRange(ChapterxsFromRefxs(Refxs))
        End If
        Return Chapterxs
    End Function

    ''' <summary>
    ''' Keeps the input order and any duplicates, returning only indices whose verse belongs to the
    ''' given chapter.
    ''' </summary>
    Public Function RefxsFilterByChapterx(Refxs As List(Of Integer), Chapterx As Integer) As List(Of Integer)
        Dim RefxsOf As New List(Of Integer)
        If Refxs.Count > 0 Then
            For Each Refx As Integer In Refxs
                If TextData.Verses(Refx).ChapterKey = Chapterx Then RefxsOf.Add(Refx)
            Next
        End If
        Return RefxsOf
    End Function

    ''' <summary>
    ''' Works in two passes. First it groups the indices into runs of consecutive values, held in
    ''' Lo/Hi, and then it writes one label per run. Input should be sorted ascending, because a run
    ''' only extends when an index equals the previous one plus 1. Example: 10,11,12,20 gives Lo
    ''' {10,20} and Hi {12,20}.
    ''' </summary>
    Public Function RefxsDescrip(Refxs As List(Of Integer), RefStyle As EnumRefStyle, ChapterBreak As Boolean, ShrinkWholeChapters As Boolean, ListVerses As Boolean) As String
        Dim Descrip As String = String.Empty
        If Refxs.Count > 0 Then
            ' Lo and Hi are parallel arrays grown one slot per new run; Index is the run count.
            Dim Lo() As Integer = Nothing
            Dim Hi() As Integer = Nothing
            Dim Index As Integer
            Dim RefxPrev As Integer = -1
            Dim VerseNbrPrev As Integer = -1
            Dim ChapterxPrev As Integer = -1
            For Each Refx As Integer In Refxs
                Dim Chapterx As Integer = TextData.Verses(Refx).ChapterKey
                Dim CreateNewRange As Boolean = False
                ' For these org codes the verse numbers must also be consecutive. Adjacent indices
                ' whose numbers jump, as at a chapter boundary, start a new run even when
                ' ChapterBreak is off.
                Select Case ModInfo.Orgcodex
                    Case EnumOrgcodex.AddendaLG, EnumOrgcodex.SLG
                        Dim VerseNbr As Integer = TextData.Verses(Refx).Nbr
                        If Not VerseNbr = VerseNbrPrev + 1 Then CreateNewRange = True
                        VerseNbrPrev = VerseNbr
                End Select
                ' A new run opens when any listed condition holds: a forced break, an index gap, a
                ' chapter change under ChapterBreak, or ListVerses, which makes each verse its own
                ' run. RefxPrev starts at -1, so the first index of 1 or more opens the first run.
                Select Case True
                    Case CreateNewRange, Not Refx = RefxPrev + 1,
                     ChapterBreak And Not Chapterx = ChapterxPrev, ListVerses
                        ReDim Preserve Lo(Index)
                        ReDim Preserve Hi(Index)
                        Lo(Index) = Refx
                        Hi(Index) = Refx
                        Index += 1
                    Case Else
                        ' The Else case is reached only when Refx = RefxPrev + 1, and RefxPrev is
                        ' the current Hi, so adding 1 extends the open run to Refx.
                        Hi(Index - 1) += 1
                End Select
                RefxPrev = Refx
                ChapterxPrev = Chapterx
            Next
            ' Reset so the chapter-break branch writes a chapter label before the first run.
            ChapterxPrev = -1
            For i As Integer = 0 To Index - 1
                Dim Chapterx As Object = TextData.Verses(Lo(i)).ChapterKey
                'With chapter break
                If ChapterBreak Then
                    'Processing chapter
                    If Not Chapterx = ChapterxPrev Then
                        ' On a new chapter, the chapter label and ":" follow a "; " separator,
                        ' while later runs in the same chapter get ", " and only verse numbers.
                        StringAddDelim(Descrip, "; ")
                        Descrip &= ChapterxFormat(Chapterx, 0, RefStyle) & ":"
                    Else
                        StringAddDelim(Descrip, ", ")
                    End If
                    ChapterxPrev = Chapterx
                    'Processing single
                    If Lo(i) = Hi(i) Or ListVerses Then
                        Descrip &= TextData.Verses(Lo(i)).Nbr
                    Else
                        Descrip &= TextData.Verses(Lo(i)).Nbr & "-" & TextData.Verses(Hi(i)).Nbr
                    End If

                    'Without chapter break
                Else
                    StringAddDelim(Descrip, "; ")
                    ' Shrinking shows a run that covers exactly one whole chapter as just the
                    ' chapter label. Wholeness is judged by comparing the run length with Lo's
                    ' chapter VerseCount.
                    If ShrinkWholeChapters Then
                        Dim ChapterChapterxLo As Integer = TextData.Verses(Lo(i)).ChapterKey
                        Dim ChapterChapterxHi As Integer = TextData.Verses(Hi(i)).ChapterKey
                        Dim ChapterSame As Boolean = ChapterChapterxLo = ChapterChapterxHi
                        Dim WholeWhole As Boolean = (Hi(i) - Lo(i) + 1 = TextData.Chapters(ChapterChapterxLo).VerseCount)
                        Select Case True
                            Case ChapterSame And WholeWhole
                                Select Case RefStyle
                                    Case EnumRefStyle.Mini : Descrip &= TextData.Chapters(ChapterChapterxLo).Mini
                                    Case EnumRefStyle.Maxi : Descrip &= TextData.Chapters(ChapterChapterxLo).Maxi
                                    Case EnumRefStyle.Full : Descrip &= TextData.Chapters(ChapterChapterxLo).Full
                                End Select
                            ' The run stays inside one chapter and stops short of its last verse,
                            ' so the ordinary verse-range format is used.
                            Case ChapterSame And Not TextData.Chapters(TextData.Verses(Lo(i)).ChapterKey).RefxHigh = Hi(i)
                                Descrip &= RefxFormat(Lo(i), Hi(i), RefStyle)
                            ' Reached when the run crosses chapters, or stays in one chapter and
                            ' ends on its last verse. Each end is shown as a chapter label when it
                            ' sits on a chapter boundary and as a verse label otherwise.
                            Case Else
                                Dim NarrLo As String = String.Empty
                                Dim NarrHi As String = String.Empty
                                If Lo(i) = TextData.Chapters(ChapterChapterxLo).RefxLow Then
                                    NarrLo = ChapterxFormat(ChapterChapterxLo, 0, RefStyle)
                                Else
                                    NarrLo = RefxFormat(Lo(i), 0, RefStyle)
                                End If
                                ' A run ending on the last verse of the same chapter keeps only
                                ' the verse number, e.g. verse 4 through the last verse 20 gives
                                ' the verse-4 label followed by "-20". Across chapters a run from
                                ' chapter 3's first verse to chapter 5's last gives the two
                                ' chapter labels joined by "-".
                                If Hi(i) = TextData.Chapters(ChapterChapterxHi).RefxHigh Then
                                    If ChapterSame Then NarrHi = TextData.Verses(Hi(i)).Nbr _
                               Else NarrHi = ChapterxFormat(ChapterChapterxHi, 0, RefStyle)
                                Else
                                    NarrHi = RefxFormat(Hi(i), 0, RefStyle)
                                End If
                                Descrip &= NarrLo
                                'handle case of single ch4v11 or Ps1
                                If Not NarrLo = NarrHi Then Descrip &= "-" & NarrHi
                        End Select

                        'Without shrink
                    Else
                        ' Without shrinking, every run is formatted as a plain verse range by
                        ' RefxFormat.
                        Descrip &= RefxFormat(Lo(i), Hi(i), RefStyle)
                    End If
                End If
            Next
        End If
        Return Descrip
    End Function

    ''' <summary>
    ''' Returns the first breakdown, in the order BreakdownxFindByRefx gives, whose Blockx is above
    ''' 0. Returns -1 when there is none.
    ''' </summary>
    Public Function RefxBreakdownx(Refx As Integer) As Integer
        Dim Breakdownx As Integer = -1
        Dim Breakdownxs As List(Of Integer) = BreakdownxFindByRefx(Refx)
        If Breakdownxs.Count > 0 Then
            For i As Integer = 0 To Breakdownxs.Count - 1
                If TextData.Breakdowns(Breakdownxs(i)).Blockx > 0 Then
                    Breakdownx = Breakdownxs(i)
                    Exit For
                End If
            Next
        End If
        Return Breakdownx
    End Function

    '#######################################################################################################################################################################
    '#######################################################################################################################################################################
    '###########################################################################################     CHAPTERS  #############################################################
    '#######################################################################################################################################################################
    '#######################################################################################################################################################################

    '******************************************************************************************************************************************************** 
    '********** CHAPTER ANALYSIS 
    '******************************************************************************************************************************************************** 
    Public Function ChapterAnalysisGet(Range As StructRange, Listids As EnumListid(), VerseNumbersOnly As Boolean) As List(Of StructEntry)
        ' For each list id, the entries are read in chronological order and reduced to one display
        ' row per duplicate key. Each kept row collects the verses for its tag and gets a
        ' DisplayRefs string, and only rows with at least one display refx are returned.
        Dim Analysis As New List(Of StructEntry)
        For Each Listid As EnumListid In Listids
            'Get All Entries
            Dim Entries As StructEntry() = ManlistDbread(Range, New EnumListid() {Listid}, EnumSortOrder.Chrono, 0, 0, 0, "", True, False, False,
                                                         False, False)
            'Filter Entries
            If Entries IsNot Nothing Then
                'prepare for dupes (people on different pages in different chapters)
                Dim DupeyCheck As New List(Of String)
                Dim DupeyKey As String
                ' Catg and WordStudy entries are keyed by TextTag alone, giving one row per tag.
                ' Other lists key on the first location's refx, word position and tag, e.g. refx
                ' 1205 and Wpos 3 give "1205~3~" followed by the tag, so the same tag at different
                ' places stays separate.
                For i As Integer = 0 To Entries.GetUpperBound(0)
                    DupeyKey = String.Empty
                    Select Case Entries(i).Listid
                        Case EnumListid.Catg, EnumListid.WordStudy
                            DupeyKey = Entries(i).TextTag
                        Case Else
                            DupeyKey = Entries(i).Locations(0).Refx.ToString & "~" &
                            Entries(i).Locations(0).Wpos.ToString & "~" & Entries(i).TextTag
                    End Select
                    If Not DupeyCheck.Contains(DupeyKey) Then
                        DupeyCheck.Add(DupeyKey)
                        'Build the display list
                        Entries(i).DisplayRefxs = New List(Of Integer)
                        ' DisplaySort keeps the chronological position padded to three digits,
                        ' e.g. i = 7 gives "007~00".
                        Entries(i).DisplaySort = i.ToString("000") & "~00"
                        'for each T/L combo determine the entries
                        For j As Integer = i To Entries.GetUpperBound(0)
                            If Entries(i).TextTag = Entries(j).TextTag Then
                                If Not Entries(i).DisplayRefxs.Contains(Entries(j).Locations(0).Refx) Then Entries(i).DisplayRefxs.Add(Entries(j).Locations(0).Refx)
                            End If
                            ' For list ids in the Words-to-Conjunctions enum range and Sections,
                            ' the loop exits after j = i, so those rows carry only their own
                            ' verse. The range test depends on the enum's declared order.
                            Select Case Entries(i).Listid
                                Case EnumListid.Words To EnumListid.Conjunctions, EnumListid.Sections
                                    Exit For
                                Case Else
                            End Select
                        Next
                        'Batch for display
                        Dim s As String = String.Empty
                        'Add refs
                        If VerseNumbersOnly Then
                            ' Verse numbers are joined with "," and carry no chapter, so verses
                            ' from different chapters are not told apart.
                            For Each Refx As Integer In Entries(i).DisplayRefxs
                                StringAddDelim(s, ",")
                                s &= TextData.Verses(Refx).Nbr.ToString
                            Next
                        Else
                            ' The alternative is Mini labels with a chapter break and each verse
                            ' listed singly.
                            s = RefxsDescrip(Entries(i).DisplayRefxs, EnumRefStyle.Mini, True, False, True)
                        End If
                        Entries(i).DisplayRefs = s
                    End If
                Next
                ' For Each yields copies of the structure entries, which is enough here because
                ' they are only read.
                For Each Entry As StructEntry In Entries
                    If Entry.DisplayRefxs.Count > 0 Then Analysis.Add(Entry)
                Next
            End If
        Next

        Return Analysis
    End Function

    '******************************************************************************************************************************************************** 
    '********** VERBIAGE
    '******************************************************************************************************************************************************** 
    Public Function ChapterxsVerbiage(Chapterxs As List(Of Integer), UseToVerbiage As String) As String
        ' Builds an English phrase for a list of chapter indices, which should be non-empty,
        ' ascending and distinct.
        Dim v As String = String.Empty
        If Chapterxs IsNot Nothing Then
            'Whole chapters of whole books
            If Chapterxs(0) = 1 And Chapterxs(Chapterxs.Count - 1) = TextData.Chapters.GetUpperBound(0) And
           Chapterxs.Count = TextData.Chapters.Length - 1 Then
                v = "our text"
            Else
                ' Each change of book in the sequence opens a batch. A batch holds parallel
                ' ConsecStart/ConsecEnd lists of runs of consecutive chapter indices plus a total
                ' ChapterCount. Example: 5,6,7,9 in one book gives starts {5,9}, ends {7,9} and a
                ' count of 4.
                Dim BookBatches As StructBookRanges() = Nothing
                Dim Indx As Integer = -1
                Dim BookxPrev As Integer = -1
                Dim ChapterxPrev As Integer = Chapterxs(0)
                For i As Integer = 0 To Chapterxs.Count - 1
                    'Collect the batches
                    Dim Chapterx As Integer = Chapterxs(i)
                    If Not TextData.Chapters(Chapterx).BookKey = BookxPrev Then
                        Indx += 1
                        ReDim Preserve BookBatches(Indx)
                        BookBatches(Indx).ConsecStart = New List(Of Integer)
                        BookBatches(Indx).ConsecEnd = New List(Of Integer)
                        BookBatches(Indx).BookKey = TextData.Chapters(Chapterx).BookKey
                    End If
                    ' A run ends on an index gap or a book change, since BookxPrev starts at -1
                    ' and the first item always opens a run.
                    If Not Chapterx = ChapterxPrev + 1 Or Not TextData.Chapters(Chapterx).BookKey = BookxPrev Then
                        BookBatches(Indx).ConsecStart.Add(Chapterx)
                        BookBatches(Indx).ConsecEnd.Add(Chapterx)
                    Else
                        ' Extending a run replaces its last end value with the current chapter.
                        BookBatches(Indx).ConsecEnd.RemoveAt(BookBatches(Indx).ConsecEnd.Count - 1)
                        BookBatches(Indx).ConsecEnd.Add(Chapterx)
                    End If
                    BookBatches(Indx).ChapterCount += 1
                    BookxPrev = TextData.Chapters(Chapterx).BookKey
                    ChapterxPrev = Chapterx
                Next

                'Produce the descriptor
                For i As Integer = 0 To BookBatches.Length - 1
                    ' Books are joined as "A And B" for two and "A, B, And C" for three or more.
                    Select Case True
                        Case i = 0
                        Case i = 1 And BookBatches.Length = 2 : v &= " And "
                        Case i > 1 And i = BookBatches.Length - 1 : v &= ", And "
                        Case Else : v &= ", "
                    End Select
                    v &= TextData.Books(BookBatches(i).BookKey).Full
                    ' When the batch count equals the book's full chapter span, only the book name
                    ' is written.
                    Dim ChapterCountAvailable As Integer = TextData.Books(BookBatches(i).BookKey).ChapterxHigh -
                 TextData.Books(BookBatches(i).BookKey).ChapterxLow + 1
                    'If not all chapters then append item count and each chapter check it overlaps next book or more than 2 consecs
                    If Not BookBatches(i).ChapterCount = ChapterCountAvailable Then
                        ' Otherwise a count phrase from StringPlural follows, and then the runs.
                        v &= " " & StringPlural(BookBatches(i).ChapterCount, "chapter", "chapters")
                        For j As Integer = 0 To BookBatches(i).ConsecStart.Count - 1
                            Dim _chapterxLow As Integer = BookBatches(i).ConsecStart(j)
                            Dim _chapterxHigh As Integer = BookBatches(i).ConsecEnd(j)
                            Dim _bookxHigh As Integer = TextData.Chapters(_chapterxLow).BookKey
                            Dim _consecCount = BookBatches(i).ConsecEnd(j) - BookBatches(i).ConsecStart(j) + 1
                            ' With more than two runs the last gets ", And ". Otherwise a
                            ' single-chapter run is joined by " And " and a longer run by ", ".
                            Select Case True
                                Case j = 0
                                Case j > 0 And j = BookBatches(i).ConsecStart.Count - 1 And BookBatches(i).ConsecStart.Count > 2 : v &= ", And "
                                Case j > 0 And j = BookBatches(i).ConsecStart.Count - 1 And Not BookBatches(i).ConsecStart.Count = 2 : v &= " And "
                                Case j > 0 And _consecCount = 1 : v &= " And "
                                Case j > 0 And _consecCount > 1 : v &= ", "
                            End Select
                            'with use to
                            If UseToVerbiage = True Then
                                Dim sTo As String = String.Empty
                                Select Case _consecCount
                                    Case 2 : sTo = "And"
                                    Case Else : sTo = "to"
                                End Select
                                ' ChapterxFormat with ChapterNbr gives "low-high" for a run, and
                                ' the hyphen is replaced by " And " for a two-chapter run and by "
                                ' to " otherwise. Example: run 3..5 gives " 3 to 5", while a
                                ' one-chapter run has no hyphen and stays " 3".
                                v &= " " & ChapterxFormat(BookBatches(i).ConsecStart(j), BookBatches(i).ConsecEnd(j), EnumRefStyle.ChapterNbr).Replace("-", " " & sTo & " ")
                                'with and
                            Else
                                v &= " "
                                ' Spells out every chapter by parsing the low and high numbers
                                ' back from the formatted run with Val.
                                Dim DescripChapters As String() = ChapterxFormat(BookBatches(i).ConsecStart(j), BookBatches(i).ConsecEnd(j), EnumRefStyle.ChapterNbr).Split("-"c)
                                Dim ChapterLow As Integer = Val(DescripChapters(0))
                                Dim ChapterHigh As Integer = Val(DescripChapters(DescripChapters.Length - 1))
                                Dim ChapterCount As Integer = ChapterHigh - ChapterLow + 1
                                For k As Integer = ChapterLow To ChapterHigh
                                    ' Trace for a last run 3..5: 3 gets no joiner, 4 gets ", " and
                                    ' 5 gets " And ", giving "3, 4 And 5". A last run 3..4 gives
                                    ' "3 And 4".
                                    Select Case True
                                        Case j = BookBatches(i).ConsecStart.Count - 1 And Not k = ChapterLow And k = ChapterHigh : v &= " And "
                                        Case Not k = ChapterLow And (ChapterCount > 2 Or Not j = BookBatches(i).ConsecStart.Count - 1) : v &= ", "
                                        Case ChapterCount > 1 And k = ChapterHigh : v &= " And "
                                    End Select
                                    v &= k
                                Next
                            End If
                        Next
                    End If
                Next
            End If
        End If
        Return v
    End Function

    '******************************************************************************************************************************************************** 
    '********** DEFINE
    '******************************************************************************************************************************************************** 
    Public Function ChapterxFormat(ChapterxLow As Integer, ChapterxHigh As Integer, RefStyle As EnumRefStyle) As String
        ' Labels one chapter, or a range when ChapterxHigh is above 0 and differs from the low
        ' index.
        Dim _ChapterNarr As String = String.Empty
        _ChapterNarr = ChapterxFormatProcess(ChapterxLow, RefStyle)
        ' Within one book the high end is just its chapter number after "-". Across books " - " is
        ' used with a full label for the high chapter in the requested style.
        If ChapterxHigh > 0 And Not ChapterxHigh = ChapterxLow Then
            If ChapterxBookx(ChapterxLow) = ChapterxBookx(ChapterxHigh) Then _ChapterNarr &= "-" _
        Else _ChapterNarr &= " - "
            Select Case True
                Case ChapterxBookx(ChapterxLow) = ChapterxBookx(ChapterxHigh)
                    _ChapterNarr &= ChapterxFormatProcess(ChapterxHigh, EnumRefStyle.ChapterNbr)
                    Select Case RefStyle
                        ' The Expanded style reads "<book> chapter n", so a same-book range
                        ' becomes "<book> chapters n-m".
                        Case EnumRefStyle.Expanded : _ChapterNarr = _ChapterNarr.Replace("chapter", "chapters")
                    End Select
                Case Else
                    _ChapterNarr &= ChapterxFormatProcess(ChapterxHigh, RefStyle)
            End Select
        End If
        Return _ChapterNarr
    End Function

    ''' <summary>
    ''' Returns an empty string for an index of 0 or less or for any style not listed. Compress is
    ''' the Mini label with its spaces removed.
    ''' </summary>
    Private Function ChapterxFormatProcess(Chapterx As Integer, RefStyle As EnumRefStyle) As String
        Dim _x As String = String.Empty
        If Chapterx > 0 Then
            Select Case RefStyle
                Case EnumRefStyle.Compress : _x = TextData.Chapters(Chapterx).Mini.Replace(" ", "")
                Case EnumRefStyle.Mini : _x = TextData.Chapters(Chapterx).Mini
                Case EnumRefStyle.Maxi : _x = TextData.Chapters(Chapterx).Maxi
                Case EnumRefStyle.Full : _x = TextData.Chapters(Chapterx).Full
                ' Expanded is built from the book's Full name, " chapter " and the chapter number.
                Case EnumRefStyle.Expanded
                    Dim BookMini As String = TextData.Books(ChapterxBookx(Chapterx)).Full
                    _x = BookMini & " chapter " & TextData.Chapters(Chapterx).Nbr.ToString
                Case EnumRefStyle.ChapterNbr : _x = TextData.Chapters(Chapterx).Nbr.ToString
            End Select
        End If
        Return _x
    End Function

    '******************************************************************************************************************************************************** 
    '********** FIND
    '******************************************************************************************************************************************************** 
    Public Function ChapterxBookx(Chapterx As Integer) As Integer
        ' Finds the first book whose chapter span contains the index. If no book matches, no
        ' Return is reached and the function yields 0.
        For i As Integer = 1 To TextData.Books.GetUpperBound(0)
            If Chapterx >= TextData.Books(i).ChapterxLow And Chapterx <= TextData.Books(i).ChapterxHigh Then
                Return i
            End If
        Next
    End Function

    ''' <summary>
    ''' Lists every verse index in the chapter's span, both ends included.
    ''' </summary>
    Public Function ChapterxRefxs(Chapterx As Integer) As List(Of Integer)
        Dim Refxs As New List(Of Integer)
        For i As Integer = TextData.Chapters(Chapterx).RefxLow To TextData.Chapters(Chapterx).RefxHigh
            Refxs.Add(i)
        Next
        Return Refxs
    End Function

    Public Function ChapterChapterx(Arg As String) As Integer
        ' After RefUnpad the argument is compared case-insensitively with each chapter's Mini,
        ' Maxi and Full labels, with and without spaces, so "bk3" can match "Bk 3". The first
        ' match wins and no match yields 0.
        Arg = RefUnpad(Arg)
        For i As Integer = 1 To TextData.Chapters.GetUpperBound(0)
            Dim argx As String = Arg.ToUpper
            Select Case True
                Case argx = TextData.Chapters(i).Mini.ToUpper,
                 argx = TextData.Chapters(i).Maxi.ToUpper,
                 argx = TextData.Chapters(i).Full.ToUpper,
                 argx = TextData.Chapters(i).Mini.ToUpper.Replace(" ", ""),
                 argx = TextData.Chapters(i).Maxi.ToUpper.Replace(" ", ""),
                 argx = TextData.Chapters(i).Full.ToUpper.Replace(" ", "")
                    Return i
            End Select
        Next
    End Function

    ''' <summary>
    ''' Items are appended without clearing, and combo item k-1 is chapter index k only when the box
    ''' starts empty. A Chapterx of 0 sets SelectedIndex to -1, which leaves nothing selected.
    ''' </summary>
    Public Sub ChapterLoad(ByRef Cbo As ComboBox, Chapterx As Integer)
        For i As Integer = 1 To TextData.Chapters.GetUpperBound(0)
            Cbo.Items.Add(TextData.Chapters(i).Full)
        Next
        Cbo.SelectedIndex = Chapterx - 1
    End Sub

    '#######################################################################################################################################################################
    '#######################################################################################################################################################################
    '###########################################################################################     BOOKS  ################################################################
    '#######################################################################################################################################################################
    '#######################################################################################################################################################################

    '******************************************************************************************************************************************************** 
    '********** FIND
    '******************************************************************************************************************************************************** 
    Public Function BookBookx(Arg As String) As Integer
        ' Nothing converts to 0 for an Integer, the same value returned when no book matches.
        If Arg = "" Then Return Nothing
        ' Matching is case-insensitive against Mini, Maxi, Full and Full without spaces. The loop
        ' does not stop on a match, so when several books match the last one is returned.
        For i As Integer = 1 To TextData.Books.GetUpperBound(0)
            Dim argx As String = Arg.ToUpper
            Select Case True
                Case argx = TextData.Books(i).Mini.ToUpper,
                 argx = TextData.Books(i).Maxi.ToUpper,
                 argx = TextData.Books(i).Full.ToUpper,
                 argx = TextData.Books(i).Full.ToUpper.Replace(" ", "") : BookBookx = i
            End Select
        Next
    End Function

    '******************************************************************************************************************************************************** 
    '********* VERBIAGE
    '******************************************************************************************************************************************************** 
    Public Function BookxVerbiage(Bookxs As List(Of Integer)) As String
        ' Joins full book names as "A", "A and B" or "A, B and C", with no comma before "and", and
        ' returns an empty string for an empty list.
        Dim _n As String = String.Empty
        For i As Integer = 0 To Bookxs.Count - 1
            Dim _bookx As Integer = Bookxs(i)
            If i > 0 And Not i = Bookxs.Count - 1 Then _n &= ", "
            If i > 0 And i = Bookxs.Count - 1 Then _n &= " and "
            _n &= TextData.Books(_bookx).Full
        Next
        Return _n
    End Function

    Public Function BookFullReplaceNumber(Arg As String) As String
        Dim _fullWithTextNbr As String = Arg
        ' Applies only when the text starts with a number, and that text must then contain a
        ' space. 1, 2 and 3 become ordinal words, e.g. "1 Bk" becomes "First Bk", and any larger
        ' number leaves the word empty.
        If Val(Arg) > 0 Then
            Dim Order As String = String.Empty
            Select Case Val(Arg)
                Case 1 : Order = "First"
                Case 2 : Order = "Second"
                Case 3 : Order = "Third"
            End Select
            ' Arg is replaced within itself, so the whole string becomes the word plus everything
            ' from the first space on.
            _fullWithTextNbr = _fullWithTextNbr.Replace(Arg, Order & Arg.Substring(Arg.IndexOf(" ")))
        End If
        Return _fullWithTextNbr
    End Function

    ''' <summary>
    ''' The upper-cased argument must exactly equal one of the 27 fixed codes.
    ''' </summary>
    Public Function IsNewTestament(Maxi As String) As Boolean
        Dim NewTestBookMaxis As String() = New String() {"MAT", "MAR", "LUK", "JOH", "ACT", "ROM", "1CO", "2CO", _
      "GAL", "EPH", "PHI", "COL", "1TH", "2TH", "1TI", "2TI", "TUS", "PHE", "HEB", _
      "JAM", "1PE", "2PE", "1JO", "2JO", "3JO", "JUE", "REV"}
        Return Array.IndexOf(NewTestBookMaxis, Maxi.ToUpper) >= 0
    End Function

    '#######################################################################################################################################################################
    '#######################################################################################################################################################################
    '###########################################################################################     SECTIONS  #############################################################
    '#######################################################################################################################################################################
    '#######################################################################################################################################################################

    Public Function SectionTitleList() As Integer()
        ' Returns section indices ordered by heading text with double quotes removed. Array.Sort
        ' reorders x to follow the sorted keys in y. Slot 0 keeps a Nothing key, which the default
        ' comparer puts first, so 0 stays at the front.
        Dim x As Integer()
        ReDim x(TextData.Sections.GetUpperBound(0))
        Dim y As String()
        ReDim y(TextData.Sections.GetUpperBound(0))
        For i As Integer = 1 To TextData.Sections.GetUpperBound(0)
            Dim RefxHi As Integer
            If i = TextData.Sections.GetUpperBound(0) Then
                RefxHi = TextData.Verses.GetUpperBound(0)
            Else
                If TextData.Sections(i + 1).Offset = 0 Then
                    RefxHi = TextData.Sections(i + 1).RefxLow - 1
                Else
                    RefxHi = TextData.Sections(i + 1).RefxLow
                End If
            End If

            x(i) = i
            y(i) = TextData.Sections(i).Heading.Replace("""", "")
        Next
        Array.Sort(Of String, Integer)(y, x)
        Return x
    End Function

    Public Function SectionFind(Refx As Integer) As Integer
        ' Binary search over sections, which must be ordered by ascending RefxLow; -1 means no
        ' section table is loaded.
        If TextData.Sections Is Nothing Then Return -1
        Dim Max As Integer = TextData.Sections.GetUpperBound(0)
        Dim Min As Integer = 1
        ' An exact match returns at once. Otherwise the search ends with Max at the last section
        ' starting before Refx, which is the section containing it.
        Do While Max >= Min
            Dim Mid As Integer = Int((Max - Min) / 2 + Min)
            Select Case TextData.Sections(Mid).RefxLow
                Case Is = Refx : Return Mid
                Case Is > Refx : Max = Mid - 1
                Case Else : Min = Mid + 1
            End Select
        Loop
        ' Example with RefxLow 1, 40 and 90 at slots 1 to 3 and Refx 50: Mid 2 moves Min to 3, Mid
        ' 3 moves Max to 2, and 2 is returned. An index below the first section's start returns 0.
        Return Max
    End Function

    ''' <summary>
    ''' The indices are copied into a new list, from the forced-breakdown sections when
    ''' ForceBreakdownMode is set and from TextData otherwise.
    ''' </summary>
    Public Function SectionxRefxs(Sectionx As Integer) As List(Of Integer)
        Dim Refxs As New List(Of Integer)
        If ForceBreakdownMode Then
            Refxs.AddRange(ForceBreakdownModeSections(Sectionx)._Refxs)
        Else
            Refxs.AddRange(TextData.Sections(Sectionx)._Refxs)
        End If
        Return Refxs
    End Function

    Public Function SectionxTitleBBX(Sectionx As Integer, Multiple As Boolean) As String
        ' The heading is wrapped by Quotes, and Multiple does not change the result.
        Return Quotes(TextData.Sections(Sectionx).Heading)
    End Function

    Public Function SectionxVerbiageBBX(Sectionx As Integer, Multiple As Boolean) As String
        ' Multiple only picks "answers" or "answer"; the section title comes from
        ' SectionxTitleBBX.
        Return "Your " & If(Multiple, "answers", "answer") & " will come from the section, " & SectionxTitleBBX(Sectionx, Multiple)
    End Function

End Module
