' Declares enums and value-type structures that describe Bible text, word locations, list entries,
' highlighting, ranges and quiz items, along with the IComparer classes that order arrays of those
' structures. Each comparer casts both Object arguments to one structure type, so a collection
' holding anything else throws InvalidCastException when sorted. IComparerSortHilite and
' IComparerSortPassage each compare one fixed field. The other comparers store an EnumSortOrder
' from their constructor and choose the fields from it, and the Location, ListidInfo and Memory
' comparers return 0 for any order they do not name.
Partial Module ModSt

    Public Enum EnumBibleStudyComponent
        Worksheet
        Discussion
        Quiz
    End Enum

    ''' <summary>
    ''' None is 0, so a StructBible or StructTextInput that was never given a Biblex reads as None.
    ''' The other members count up from 1 in declaration order, so inserting one renumbers every
    ''' member after it.
    ''' </summary>
    Public Enum EnumBiblex
        None
        CSB
        NIV
        ESV
        NLT
        KJVQ
        KJV
        AKJV
        KJV_UPCI
        KJV_UPCSR
        KJV_AACS
        NKJV
        NVI
    End Enum

    ''' <summary>
    ''' No member is given a value, so Alphabetical is 0 and is what an unset EnumJumpConfig holds.
    ''' </summary>
    Public Enum EnumJumpConfig
        Alphabetical
        Chronological
        ReverseAlphabetical
        ReverseChronological
        ReverseAlphabeticalByChapter
        Jump
        Reverse
    End Enum

    ''' <summary>
    ''' Explicit values split the members into runs: None to WordPhrase3 are 0 to 9, and new runs
    ''' start at Uniques 11, WordWithinWord 20, Phrases 29, BeginWith 51, PutTogether 60, Verse 70
    ''' and Concordance 502. Each unassigned member is one above the member before it. Adding a
    ''' member inside a run shifts every later member of that run, and VB gives no error when a run
    ''' grows into the next explicit value.
    ''' </summary>
    Public Enum EnumListid
        None
        Keywords1
        Keywords2
        Keywords3
        Keywords4
        Keywords
        KeywordsAndPhrases
        BackToBacks
        WordPhrase2
        WordPhrase3
        Uniques = 11
        Pairs
        AndOrPairs
        WordWithinWord = 20
        WordsOneLetterDifferent
        Anagrams
        DropLetter
        AddLetter
        Phrases = 29
        NumbersAll
        Numbers
        Ordinals
        Alliterations
        Possessives
        Parentheticals
        Exclamations
        Questions
        OldTestaments
        OldTestamentsByBook
        Propers
        ProperPeople
        ProperPlaces
        ProperGroups
        Divine
        BodyParts
        Animals
        Foods
        Colors
        ''' <summary>
        ''' Colors is 48, so only two members can be added after it before one collides with
        ''' BeginWith at 51. This run ends at WordLadder 58, one below PutTogether.
        ''' </summary>
        BeginWith = 51
        EndWith
        Contain
        Acrostic
        AcrosticFinal
        Abc
        ChainLink
        WordLadder
        PutTogether = 60
        PutTogetherCommonPhrase
        PutTogetherNonsensePhrase
        ChapterId
        FromSectionSame
        FromSectionDifferent
        Mystery
        MemoryVerse
        ''' <summary>
        ''' The run from Verse ends at Keywords1Heading, which is 79.
        ''' </summary>
        Verse = 70
        VerseMemorySingle
        VerseMemoryMultiple
        Verse1
        Verse2
        MemoryDots
        Details
        Sections
        KeywordsChapter
        Keywords1Heading
        ''' <summary>
        ''' Concordance is set to 502, and the members after it run on to WordStudy at 523.
        ''' </summary>
        Concordance = 502
        BibleNameFirstName
        BibleNameHumanPlural
        BibleNamePlace
        FamilyName
        Words
        Conjunctions
        Lists1
        Lists5
        BuildA
        BuildAWordLadder
        Catg
        DatesString
        DivineTitles
        Intervals
        Keyword
        Manual
        Names
        Pref
        Synonym
        Values
        WordStudy
    End Enum

    ''' <summary>
    ''' Heading is 0, so a new StructOutlineElement has Heading as its Element.
    ''' </summary>
    Public Enum EnumOutlineElement
        Heading
        SubHeading
        Verse
    End Enum

    ''' <summary>
    ''' None is 0 and is the Type of a StructRange that has not been set.
    ''' </summary>
    Public Enum EnumRangeType
        None
        Breakdown
        BreakdownFromTo
        Chapters
        Custom
        Refxs
    End Enum

    ''' <summary>
    ''' Each member except XP5 has the name of a StructRange field and appears in the same relative
    ''' order. StructRange fields such as Description, Refxs, ReviewFlag, Block, Keys and Sectionx
    ''' have no member here.
    ''' </summary>
    Public Enum EnumSettingsRange
        RangeFileType
        Type
        Breakdownx
        BreakdownxFrom
        BreakdownxTo
        Chapters
        CustomRefxLow
        CustomRefxHigh
        CustomQuesxLow
        CustomQuesxHigh
        FilterSelect
        XP5
    End Enum

    ''' <summary>
    ''' Main is 0, so it is the RangeFileType of a StructRange that has not been given one.
    ''' </summary>
    Public Enum EnumSettingsRangeFileType
        Main
        Review
        XP5
        XP5Review
    End Enum

    ''' <summary>
    ''' None is 0 and is the default bullet of an unset variable.
    ''' </summary>
    Public Enum EnumSqBullet
        None
        Dashes
        Arrow
    End Enum

    Public Enum EnumScoreBookElement
        Sample
        Board
        Score
        Blank
    End Enum

    Public Enum EnumRuleBookElement
        Section
        SubHeading
        Rule
        Bullet
        Comment
    End Enum

    ''' <summary>
    ''' These numbers are separate from EnumListid even where the names match. For example,
    ''' MemoryVerse is 1 here and 67 in EnumListid, so a cast between the two enums does not carry
    ''' the meaning across.
    ''' </summary>
    Public Enum EnumGenre
        None
        MemoryVerse
        Context
        Concordance
        ChapterId
        FromSection
        Spelling
        LetterPrompt
        Keyword
        Manual
        Phrase
        TwoWord
        PutTogether
        Mystery
        Acrostic
        BlankerBloc
    End Enum

    ''' <summary>
    ''' None is 0 and the nine other members follow in order, so StructHiliteMode.RefStyle starts as
    ''' None.
    ''' </summary>
    Public Enum EnumRefStyle
        None
        Mini
        Maxi
        Full
        ChapterNbrVerseNbr
        VerseNbr
        VerseNbrImage
        ChapterNbr
        Compress
        Expanded
    End Enum

    ''' <summary>
    ''' None through Proportional take the values 0 to 7.
    ''' </summary>
    Public Enum EnumRangeFilter
        None
        Memory
        Club300
        Consec
        ConsecStart
        ConsecContinue
        ConsecEnd
        Proportional
        ''' <summary>
        ''' FilterNothing is a second name for 0, the same value as None. Comparing against either
        ''' name matches both, and Enum.ToString may show either name for 0.
        ''' </summary>
        FilterNothing = None
    End Enum

    ''' <summary>
    ''' AllVerses is 0, so it is the FilterSelect of an unset StructRange. Memory and Club300 share
    ''' names with EnumRangeFilter but not values: Memory is 2 here and 1 there.
    ''' </summary>
    Public Enum EnumRangeFilterSelect
        AllVerses
        MemoryAny
        Memory
        Club300
        MemoryMulti
        MemoryNon
        MemoryNonLevel1
        MemoryNonLevel2
        My0
        My1
        My2
        My3
    End Enum

    Public Enum EnumSearchBy
        Concord
        WordxKey
        WordxPattern
        VersePattern
    End Enum

    ''' <summary>
    ''' Holds three Low/High pairs of question indexes for one Blockx. The structure itself does not
    ''' keep each Low at or below its High.
    ''' </summary>
    Public Structure StructBlock
        Dim Blockx As Integer
        ''' <summary>
        ''' In VB.NET a trailing As Integer applies to every name in the list, so both names on each
        ''' of these lines are Integer. The same holds for the other comma lists in this file.
        ''' </summary>
        Dim QuesxLow, QuesxHigh As Integer
        Dim CoreQuesxLow, CoreQuesxHigh As Integer
        Dim SelectedQuesxLow, SelectedQuesxHigh As Integer
    End Structure

    ''' <summary>
    ''' Private to ModSt. In a new value both lists are Nothing and must be created before chapter
    ''' numbers are added, and copies of one value share the same lists.
    ''' </summary>
    Private Structure StructBookRanges
        Dim BookKey As Integer
        Dim ChapterCount As Integer
        Dim ConsecStart As List(Of Integer) ' chapter nbr consec-start for books
        Dim ConsecEnd As List(Of Integer) ' chapter nbr consec-end for books
    End Structure

    Public Structure StructCommentary
        Dim RefxLow As Integer
        Dim RefxHigh As Integer
        Dim Level As String
        Dim Levelx As Integer
        Dim Hot As Boolean
        Dim Comment As String
    End Structure

    ''' <summary>
    ''' Because this is a structure, assigning it also copies the nested StructLocation.
    ''' </summary>
    Public Structure StructConcord
        Dim Location As StructLocation
        Dim WordxKey As Integer
    End Structure

    Public Structure StructDiscussion
        Dim Refx As Integer
        Dim Question As String
        Dim Answer As String
    End Structure

    ''' <summary>
    ''' A large value type: every assignment or ByVal pass copies all fields. Locations, Hilite,
    ''' Refxs, DisplayRefxs, Refs and Listids are references, so copies share them, and each is
    ''' Nothing until it is created.
    ''' </summary>
    Public Structure StructEntry
        Dim Key As Integer
        Dim Text As String
        Dim TextParenthesis As String
        Dim TextTag As String
        Dim Info As String
        Dim Excluded As Boolean
        ''' <summary>
        ''' Listid holds one list kind, Listids a list of them, and an unset Listid reads as None.
        ''' </summary>
        Dim Listid As EnumListid
        Dim Locations() As StructLocation
        Dim Refxs As List(Of Integer)
        Dim Random As Long
        Dim WordxKey As Integer
        Dim Occurs As Integer
        Dim Value As Single
        Dim XWordxKey As Integer
        Dim FormatScrollTo, FormatReferenceShaded, FormatDivider As Boolean
        Dim Hilite() As StructHilite
        Dim Title As String
        Dim NewSub, NewPage As Boolean
        Dim ChronoHighRefx As Integer
        Dim ChronoHighWpos As Integer
        Dim TextDisplay As String
        Dim DisplaySubTitle As String
        Dim DisplaySubCount As Integer
        Dim DisplayLeftTitle As String
        Dim DisplayLeftTitleWidth As Integer
        Dim DisplayAlt As String
        Dim DisplayRefxs As List(Of Integer)
        Dim DisplayRefs As String
        Dim DisplayTag As String
        Dim DisplaySort As String
        Dim Refs As List(Of String)
        Dim Listids As List(Of EnumListid)
        Dim UpciBeginsOrEnds As String
        Dim UpciConsecOrRepeated As String
        Dim UpciXcount As Integer
        Dim UpciSeries As Integer
        Dim UpciSeriesStart As String
        Dim UpciSeriesEnd As String
        Dim UpciContinuation As Boolean
    End Structure

    ''' <summary>
    ''' IComparerSortHilite, which is private to ModSt, orders these values by Location.Wpos alone.
    ''' </summary>
    Public Structure StructHilite
        Dim Style As ModRtz.EnumHiliteStyle
        Dim Bold As Boolean
        Dim Location As StructLocation
        Dim Word As String
        Dim Listid As EnumListid
    End Structure

    ''' <summary>
    ''' Bundles the options for one highlighting pass. In a fresh value every Boolean is False,
    ''' every number is 0, and both Refxs and SubsetDivisionRefs are Nothing.
    ''' </summary>
    Public Structure StructHiliteMode
        Dim Division As EnumDivision
        Dim Scheme As ModRtz.EnumMarkupScheme
        Dim FontBypass As Boolean
        Dim Mode As ModRtz.EnumHiliteMode
        Dim Style As ModRtz.EnumHiliteStyle
        Dim Prompterizer As Boolean
        Dim OnlyInRefx As Integer
        Dim BoldAlsoKeywords As Boolean
        Dim KeywordOccursHiliteLimit As Integer
        Dim ItalicEverything As Boolean
        Dim BoldEverything As Boolean
        Dim UnderlineEverything As Boolean
        Dim Refxs() As Integer
        Dim UseWpos As Boolean
        Dim UpToWpos As Integer
        Dim Offset As Integer
        Dim ColorFlag As Boolean
        Dim BaseColorx As Integer
        Dim InsertFormatting As String
        Dim RemoveLastSpace As Boolean
        Dim JumpFlag As Boolean
        Dim JumpEndingFlag As Boolean
        Dim PeoplePlacesFlag As Boolean
        Dim RedUnderlinesFlag As Boolean
        Dim CrossRefFlag As Boolean
        Dim ColorCodedFlag As Boolean
        Dim OnceUsedWordFitbFlag As Boolean
        Dim HtagListsFlag As Boolean
        Dim HtagWordsFlag As Boolean
        Dim HtagKeywordsFlag As Boolean
        Dim HtagVersesFlag As Boolean
        Dim Title As String
        Dim RefStyle As EnumRefStyle
        Dim RefUnderline As Boolean
        Dim RefBrackets As Boolean
        Dim RefSkipLine As Boolean
        Dim XStart As Integer
        Dim Fitb As Boolean
        Dim SubsetDivisionRefs As List(Of String)
    End Structure

    Public Structure StructHtag
        Dim Code As ModRtz.EnumHtagCode
        Dim Location As StructLocation
        ''' <summary>
        ''' Listid is a plain Integer here, unlike the EnumListid fields of StructHilite and
        ''' StructEntry, so moving a value between them needs a conversion under Option Strict.
        ''' </summary>
        Dim Listid As Integer
        Dim Text As String
        Dim Selstart As Long
        Dim Sellength As Integer
        Dim X1, X2, Y1, Y2 As Long
    End Structure

    Public Structure StructListidInfo
        Dim Listid As EnumListid
        Dim ListidLimit As Integer
        Dim Genre As EnumGenre
        Dim GenreLimit As Integer
        Dim Count As Single
        Dim Percentage As Single
        ''' <summary>
        ''' This is the key IComparerSortListidInfo compares for EnumSortOrder.Random.
        ''' </summary>
        Dim Random As Integer
        Dim Used As Boolean
    End Structure

    ''' <summary>
    ''' IComparerSortLocation orders these by Locator, then Refx, Wpos, Posi and Wlen. Ref, RefxTo,
    ''' WposTo and PosiLen play no part in that order.
    ''' </summary>
    Public Structure StructLocation
        Dim Ref As String
        Dim Refx As Integer
        Dim Wpos As Integer
        Dim Wlen As Integer
        Dim Posi As Integer
        Dim RefxTo As Integer
        Dim WposTo As Integer
        Dim PosiLen As Integer
        Dim Locator As Integer
    End Structure

    Public Structure StructMemoryCard
        Dim Question As String
        Dim Answer As String
        Dim RefxLow As Integer
        Dim RefxHigh As Integer
    End Structure

    Public Structure StructOutline
        Dim Key As Integer
        Dim Level As Integer
        Dim Tag As String
        Dim Title As String
        Dim Division As EnumDivision
        ''' <summary>
        ''' Passages is Nothing in a new value, and its StructPassage items can be ordered with
        ''' IComparerSortPassage.
        ''' </summary>
        Dim Passages As List(Of StructPassage)
    End Structure

    Public Structure StructOutlineElement
        Dim Element As EnumOutlineElement
        Dim ToParse As String
        Dim X As Single
        Dim Width As Single
    End Structure

    Public Structure StructPassage
        Dim RefxLow As Integer
        Dim RefxHigh As Integer
        Dim Heading As String
        Dim HeadingFull As String
        Dim Text As String
        Dim Memory As EnumRangeFilter
        ''' <summary>
        ''' Sort is the only field IComparerSortPassage reads, so passages with equal Sort values
        ''' compare as equal.
        ''' </summary>
        Dim Sort As Long
    End Structure

    Public Structure StructRange
        Dim RangeFileType As EnumSettingsRangeFileType
        Dim Type As EnumRangeType
        Dim Description As String
        Dim Breakdownx As Integer
        Dim BreakdownxFrom As Integer
        Dim BreakdownxTo As Integer
        Dim Chapters As String
        Dim CustomRefxLow As Integer
        Dim CustomRefxHigh As Integer
        Dim CustomQuesxLow As Integer
        Dim CustomQuesxHigh As Integer

        ''' <summary>
        ''' Refxs and Keys are arrays that stay Nothing until they are assigned, and copies of a
        ''' StructRange share them.
        ''' </summary>
        Dim Refxs() As Integer
        Dim FilterSelect As EnumRangeFilterSelect
        Dim ReviewFlag As Boolean
        Dim XP5Flag As Boolean
        Dim Block As Integer
        Dim Keys() As Integer
        Dim Sectionx As Integer
    End Structure

    Public Structure StructRef
        Dim RefxHigh As Integer
        Dim RefxLow As Integer
        Dim Ref As String
        Dim Posi As Integer
        Dim Refs As String
    End Structure

    Public Structure StructSq
        Dim Refx As Integer
        Dim Question As String
        Dim Answer As String
        ''' <summary>
        ''' A plain Dim in a Structure declares a Public field, so these underscore fields are as
        ''' visible as Refx or Question.
        ''' </summary>
        Dim _Ref As String
        Dim _BonusId As Integer
        Dim _UseForRapidFire As Boolean
        Dim _UseForBonus As Boolean
        Dim _Printed As Boolean
    End Structure

    ''' <summary>
    ''' Groups the nested record types, with one array of each. The arrays are Nothing until
    ''' dimensioned, and copying a StructTextData copies only the array references, so both copies
    ''' see the same Books, Verses and other elements.
    ''' </summary>
    Public Structure StructTextData
        Structure StructBible
            Dim Code As String
            Dim Biblex As EnumBiblex
        End Structure

        Structure StructBook
            Dim Mini As String
            Dim Maxi As String
            Dim Full As String
            Dim ChapterxLow As Integer
            Dim ChapterxHigh As Integer
            Dim RefxLow As Integer
            Dim RefxHigh As Integer
        End Structure

        Structure StructChapter
            Dim BookKey As Integer
            Dim Mini As String
            Dim Maxi As String
            Dim Full As String
            Dim RefxLow As Integer
            Dim RefxHigh As Integer
            Dim VerseCount As Integer
            Dim Nbr As Integer
            Dim Words As Integer
        End Structure

        ''' <summary>
        ''' IComparerSortMemory orders these by RefxLow for Chrono and by Random for Random. Refxs
        ''' is Nothing until it is created.
        ''' </summary>
        Structure StructMemory
            Dim Refxs As List(Of Integer)
            Dim RefxLow As Integer
            Dim RefxHigh As Integer
            Dim Type As EnumRangeFilter
            Dim Heading As String
            Dim HeadingFull As String
            Dim Prompt As String
            Dim Segs As String
            Dim Random As Integer
        End Structure

        Structure StructSection
            Dim RefxLow As Integer
            Dim RefxHigh As Integer
            Dim Offset As Integer
            Dim Heading As String
            Dim RefRange As String
            Dim Limiter As String
            Dim _Refxs As List(Of Integer)
            Dim _SectionId As String
        End Structure

        ''' <summary>
        ''' IComparerSortVerse reads Text, Nbr, _Locator, _Heading, Raw and Key, so the fields an
        ''' order uses must be filled before sorting. The Length order and the default order call
        ''' members on Text, so Text must not be Nothing for them.
        ''' </summary>
        Structure StructVerse
            Dim Key As Integer
            Dim ChapterKey As Integer
            Dim Nbr As Integer
            Dim Ref As String
            Dim Text As String
            Dim Formatted As String
            Dim Raw As String
            Dim Words As Integer
            Dim JumpBeg, JumpEnd As Integer
            Dim _Memory As EnumRangeFilter
            Dim _MemoryConsec As EnumRangeFilter
            Dim _MemoryRefxHigh As Integer
            Dim _EntryStartx As Integer
            Dim _EntryMax As Integer
            Dim _Sort As Integer
            Dim _Breakdownxs As List(Of Integer)
            Dim _Locator As Integer
            Dim _Sectionx As Integer
            Dim _SectionId As String
            Dim _SectionIds As List(Of String)
            Dim _RepeatedRefx As Boolean
            Dim _Heading As String
        End Structure

        ''' <summary>
        ''' IComparerSortWordx orders these by Occurs for Used and by Word for any other order.
        ''' </summary>
        Structure StructWordx
            Dim Key As Integer
            Dim Word As String
            Dim Occurs As Integer
            Dim Keyword As Integer
            Dim HomographFlag As Boolean
            Dim Listid As EnumListid
        End Structure

        Public Bible As StructBible
        Public Books() As StructBook
        Public Chapters() As StructChapter
        Public Verses() As StructVerse
        Public Memorys() As StructMemory
        Public Sections() As StructSection
        Public Wordxs() As StructWordx
        Public Manlists() As StructEntry

        Public Breakdowns() As StructBreakdown
        Public Blocks() As StructBlock
    End Structure

    Public Structure StructBreakdown
        Dim Index As Integer
        Dim Code As String
        Dim Description As String
        Dim Refxs As List(Of Integer)
        Dim Blockx As Integer
        Dim Chapterx As Integer
        Dim Unitx As Integer
    End Structure

    Public Structure StructTextInput
        Dim Biblex As EnumBiblex
        Dim BibleAndEdition As String
        Dim Books As String
        Dim Driver As String
        Dim BookInfo As StructTextInputBookInfo
        Dim File As String
    End Structure

    Public Structure StructTextInputBookInfo
        Dim Maxis As List(Of String)
        Dim Minis As List(Of String)
        ''' <summary>
        ''' Filters is an array of lists, and a new value has Nothing for both the array and each
        ''' element. The array and every list in it must be created before strings are added.
        ''' </summary>
        Dim Filters() As List(Of String)
    End Structure

    Partial Private Class IComparerSortHilite
        Implements IComparer
        ''' <summary>
        ''' Compares only Location.Wpos, so hilites at the same word position compare as equal. An
        ''' unstable sort such as Array.Sort may then leave them in any relative order.
        ''' </summary>
        Private Function Compare(InX As Object, InY As _
                       Object) As Integer Implements _
                       IComparer.Compare

            Dim StructHiliteX As StructHilite = CType(InX, StructHilite)
            Dim StructHiliteY As StructHilite = CType(InY, StructHilite)
            Return StructHiliteX.Location.Wpos.CompareTo(StructHiliteY.Location.Wpos)

        End Function
    End Class

    Public Class IComparerSortLocation
        Implements IComparer
        ''' <summary>
        ''' Set once by the constructor. Only Locator produces an ordering here, and any other value
        ''' leaves every comparison at 0.
        ''' </summary>
        Private SortOrder As EnumSortOrder
        Public Sub New(ByVal InSortOrder As EnumSortOrder)
            SortOrder = InSortOrder
        End Sub

        Private Function Compare(InX As Object, InY As _
          Object) As Integer Implements _
          IComparer.Compare

            Dim StructLocationX As StructLocation
            Dim StructLocationY As StructLocation
            StructLocationX = CType(InX, StructLocation)
            StructLocationY = CType(InY, StructLocation)
            Dim SortResult As Integer
            ' With LocatorFlag fixed at True, each test True <> (x = y) is true exactly when the
            ' two fields differ. The chain therefore decides on the first field that is unequal.
            Dim LocatorFlag = True

            Select Case SortOrder
                Case EnumSortOrder.Locator
                    ' Example: with Locator 1 and 1 and Refx 5 and 7, the first test fails and the
                    ' result is 5.CompareTo(7), which is negative, so the first location sorts
                    ' ahead. If all five fields match, SortResult stays 0.
                    If LocatorFlag <> (StructLocationX.Locator = StructLocationY.Locator) Then
                        SortResult = StructLocationX.Locator.CompareTo(StructLocationY.Locator)
                    ElseIf LocatorFlag <> (StructLocationX.Refx = StructLocationY.Refx) Then
                        SortResult = StructLocationX.Refx.CompareTo(StructLocationY.Refx)
                    ElseIf LocatorFlag <> (StructLocationX.Wpos = StructLocationY.Wpos) Then
                        SortResult = StructLocationX.Wpos.CompareTo(StructLocationY.Wpos)
                    ElseIf LocatorFlag <> (StructLocationX.Posi = StructLocationY.Posi) Then
                        SortResult = StructLocationX.Posi.CompareTo(StructLocationY.Posi)
                    ElseIf LocatorFlag <> (StructLocationX.Wlen = StructLocationY.Wlen) Then
                        SortResult = StructLocationX.Wlen.CompareTo(StructLocationY.Wlen)
                    End If
            End Select
            Return SortResult
        End Function
    End Class

    Public Class IComparerSortListidInfo
        Implements IComparer
        Private SortOrder As EnumSortOrder
        Public Sub New(ByVal InSortOrder As EnumSortOrder)
            SortOrder = InSortOrder
        End Sub

        Private Function Compare(InX As Object, InY As _
          Object) As Integer Implements _
          IComparer.Compare

            Dim IStructListidInfoX As StructListidInfo
            Dim IStructListidInfoY As StructListidInfo
            IStructListidInfoX = CType(InX, StructListidInfo)
            IStructListidInfoY = CType(InY, StructListidInfo)
            Dim SortResult As Integer

            ' Only Random is handled here, and any other order makes every pair compare as 0.
            Select Case SortOrder
                Case EnumSortOrder.Random
                    SortResult = IStructListidInfoX.Random.CompareTo(IStructListidInfoY.Random)
            End Select
            Return SortResult
        End Function
    End Class

    Public Class IComparerSortMemory
        Implements IComparer
        Private SortOrder As EnumSortOrder
        Public Sub New(ByVal InSortOrder As EnumSortOrder)
            SortOrder = InSortOrder
        End Sub

        Private Function Compare(InX As Object, InY As _
          Object) As Integer Implements _
          IComparer.Compare

            Dim IStructTextDataStructMemoryX As StructTextData.StructMemory
            Dim IStructTextDataStructMemoryY As StructTextData.StructMemory
            IStructTextDataStructMemoryX = CType(InX, StructTextData.StructMemory)
            IStructTextDataStructMemoryY = CType(InY, StructTextData.StructMemory)
            Dim SortResult As Integer

            ' Chrono compares RefxLow and Random compares the Random field. Ties and any order not
            ' named here give 0.
            Select Case SortOrder
                Case EnumSortOrder.Chrono
                    SortResult = IStructTextDataStructMemoryX.RefxLow.CompareTo(IStructTextDataStructMemoryY.RefxLow)
                Case EnumSortOrder.Random
                    SortResult = IStructTextDataStructMemoryX.Random.CompareTo(IStructTextDataStructMemoryY.Random)
            End Select
            Return SortResult
        End Function
    End Class

    Public Class IComparerSortPassage
        Implements IComparer

        Private Function Compare(InX As Object, InY As _
          Object) As Integer Implements _
          IComparer.Compare

            ' Unboxes both arguments and compares their Long Sort fields, which gives ascending
            ' order by Sort.
            Return CType(InX, StructPassage).Sort.CompareTo(CType(InY, StructPassage).Sort)

        End Function
    End Class

    Public Class IComparerSortWordx
        Implements IComparer
        Private SortOrder As EnumSortOrder
        Public Sub New(ByVal InSortOrder As EnumSortOrder)
            SortOrder = InSortOrder
        End Sub

        Private Function Compare(InX As Object, InY As _
          Object) As Integer Implements _
          IComparer.Compare

            Dim IStructTextDataStructWordxX As StructTextData.StructWordx
            Dim IStructTextDataStructWordxY As StructTextData.StructWordx
            IStructTextDataStructWordxX = CType(InX, StructTextData.StructWordx)
            IStructTextDataStructWordxY = CType(InY, StructTextData.StructWordx)
            Dim SortResult As Integer

            ' Used sorts by Occurs in ascending order, so the least used words come first. Every
            ' other order falls to Case Else and compares Word with String.CompareTo, which is
            ' culture-sensitive.
            Select Case SortOrder
                Case EnumSortOrder.Used
                    SortResult = IStructTextDataStructWordxX.Occurs.CompareTo(IStructTextDataStructWordxY.Occurs)
                Case Else
                    SortResult = IStructTextDataStructWordxX.Word.CompareTo(IStructTextDataStructWordxY.Word)
            End Select
            Return SortResult
        End Function
    End Class

    Public Class IComparerSortVerse
        Implements IComparer
        Private SortOrder As EnumSortOrder
        Public Sub New(ByVal InSortOrder As EnumSortOrder)
            SortOrder = InSortOrder
        End Sub

        Private Function Compare(InX As Object, InY As _
          Object) As Integer Implements _
          IComparer.Compare

            Dim IStructTextDataStructVerseX As StructTextData.StructVerse
            Dim IStructTextDataStructVerseY As StructTextData.StructVerse
            IStructTextDataStructVerseX = CType(InX, StructTextData.StructVerse)
            IStructTextDataStructVerseY = CType(InY, StructTextData.StructVerse)
            Dim SortResult As Integer

            Select Case SortOrder
                Case EnumSortOrder.Length
                    ' Subtracting from 999 reverses the order, so longer text sorts first. Lengths
                    ' 20 and 10 become 979 and 989, and 979 < 989 puts the 20-character verse
                    ' ahead; Integer subtraction keeps this right for lengths above 999 as well.
                    SortResult = (999 - IStructTextDataStructVerseX.Text.Length).CompareTo(999 - IStructTextDataStructVerseY.Text.Length)

                Case EnumSortOrder.UpciCrossVerses
                    Dim ListFlag = True
                    ' ListFlag works like LocatorFlag in IComparerSortLocation. Verses compare on
                    ' Nbr first and on _Locator only when the Nbr values are equal, and if both
                    ' match the result is 0.
                    If ListFlag <> (IStructTextDataStructVerseX.Nbr = IStructTextDataStructVerseY.Nbr) Then
                        SortResult = IStructTextDataStructVerseX.Nbr.CompareTo(IStructTextDataStructVerseY.Nbr)
                    ElseIf ListFlag <> (IStructTextDataStructVerseX._Locator = IStructTextDataStructVerseY._Locator) Then
                        SortResult = IStructTextDataStructVerseX._Locator.CompareTo(IStructTextDataStructVerseY._Locator)
                    End If

                Case EnumSortOrder.UpciUniqueBeginnings
                    Dim ListFlag = True
                    ' _Heading decides first, Raw only when the headings match, and Key last.
                    ' Verses with the same heading and raw text still get a fixed order by Key.
                    If ListFlag <> (IStructTextDataStructVerseX._Heading = IStructTextDataStructVerseY._Heading) Then
                        SortResult = IStructTextDataStructVerseX._Heading.CompareTo(IStructTextDataStructVerseY._Heading)
                    ElseIf ListFlag <> (IStructTextDataStructVerseX.Raw = IStructTextDataStructVerseY.Raw) Then 'FOR MIXED BOOKS SORT BY RAW
                        SortResult = IStructTextDataStructVerseX.Raw.CompareTo(IStructTextDataStructVerseY.Raw)
                    ElseIf ListFlag <> (IStructTextDataStructVerseX.Key = IStructTextDataStructVerseY.Key) Then
                        SortResult = IStructTextDataStructVerseX.Key.CompareTo(IStructTextDataStructVerseY.Key)
                    End If

                Case Else
                    ' Any order not listed above compares Text with the culture-sensitive
                    ' String.CompareTo.
                    SortResult = IStructTextDataStructVerseX.Text.CompareTo(IStructTextDataStructVerseY.Text)
            End Select
            Return SortResult
        End Function
    End Class


End Module
