Partial Module ModQues

#Region "Structures"

    ''' <summary>
    ''' One question, a row of the Ques table (QuesQdMap reads it, QuesQdSave writes it). Modds holds
    ''' the header modifiers found by the header parsers, each name closed by "~", e.g.
    ''' "~AG_Statement~AG_Complete~".
    ''' </summary>
    Public Structure StructQuesQd
        Public Key As Integer
        Public Guid As Guid
        Public Guids As List(Of Guid)
        Public Id As Integer
        Public DateTimeCreated As Date
        Public DateTimeModified As Date
        Public Author As String
        Public Setx As Integer
        Public Nbr As Integer
        Public Keywordx As Integer
        Public RefxLow As Integer
        Public RefxHigh As Integer
        Public Refxs As List(Of Integer)
        Public Listid As EnumListid
        Public Listid2 As EnumListid
        ''' <summary>The QuesListids column: list id codes joined with "~".</summary>
        Public Listids As String
        Public Kind As Integer
        Public Category As Integer
        Public CategoryName As String
        Public Points As Integer
        Public Level As Integer
        Public Rating As Integer
        Public Speed As Integer
        Public ErrorLevel As EnumQuesErrorLevel
        Public Header As String
        Public Question As String
        Public Answer As String
        Public AutoTags As String
        Public Tags As String
        Public Status As EnumQuesStatus
        Public UsedCount As Integer
        Public GuidUsedCount As Integer
        Public BatchKey As Integer
        Public TournKey As Integer
        Public Blockx As Integer
        Public Chapterx As Integer
        Public Parts As EnumQuesParts
        Public Modds As String
        Public XPartsQ As Integer
        Public XPartsA As Integer
        Public XPartsV As Integer
        Public ShowVersesCount As Boolean
        Public ShowVersesFrom As Boolean
        Public Extra As Boolean
        Public JeopardyBonus As Boolean
        Public JeopardyPoints As String
        Public JeopardySubheader As String
        Public Subject As String
        Public AddTo As StructQuesRegulationUsed
        Public Filename As String
        ''' <summary>Index into the file list the question was loaded from (QuesRangeToQd).</summary>
        Public XDbx As Integer
        Public Random As Integer
        Public Sort As Long
        Public SaveMe As Boolean

        Public Enum EnumKind
            Quote
            Hero
            Essence
            Mcat
        End Enum

        Public Sub ModdsAddRemove(Modd As EnumQuesModd, Flag As Boolean)
            Dim Tag As String = Modd.ToString & "~"
            If Modds Is Nothing OrElse Modds = "" Then Modds = "~"
            If Flag Then
                If Not ModdCheck(Modd) Then Modds &= Tag
            Else
                Modds = Modds.Replace("~" & Tag, "~")
            End If
            If Modds = "~" Then Modds = ""
        End Sub

        Public Function ModdCheck(Modd As EnumQuesModd) As Boolean
            Return Modds IsNot Nothing AndAlso Modds.Contains("~" & Modd.ToString & "~")
        End Function

        Public Property ModdUPCI_CrossReference As Boolean
            Get
                Return ModdCheck(EnumQuesModd.UPCI_CrossReference)
            End Get
            Set(value As Boolean)
                ModdsAddRemove(EnumQuesModd.UPCI_CrossReference, value)
            End Set
        End Property

        ''' <summary>
        ''' FM statement questions carry the FM_S tag (QuesModdTag) in their header, the same test the
        ''' modifier filter of QuesSellistMods makes in SQL.
        ''' </summary>
        Public ReadOnly Property ModdFM_S As Boolean
            Get
                Return ModdCheck(EnumQuesModd.FM_S) OrElse (Header IsNot Nothing AndAlso Header.ToUpper.Contains(QuesModdTag(EnumQuesModd.FM_S)))
            End Get
        End Property
    End Structure

    ''' <summary>
    ''' The Info record of a question file. SetInfos is indexed by set number, 0 to SetMax.
    ''' </summary>
    Public Structure StructQuesQi
        Public Guid As Guid
        Public DateTimeCreated As Date
        Public Ext As EnumExt
        Public Descrip As String
        Public Author As String
        Public Copyright As String
        Public Valcode As String
        Public Theme As String
        Public Package As String
        Public CodeValidThru As String
        Public SetMax As Integer
        Public SetQuesPer As Integer
        Public Segs As EnumQuesSegs
        Public Range As ModSt.StructRange
        Public QuesMax As Integer
        Public SetsWithQues As Integer
        Public SetInfos() As StructQuesSetInfo
    End Structure

    Public Structure StructQuesSetInfo
        Public Key As Integer
        Public Code As String
        Public Author As String
        Public Heading As String
        Public Subheading As String
        Public Count As Integer
        Public ErrorLevel As EnumQuesErrorLevel
        Public ErrorLevelDistribution As EnumQuesErrorLevel
        Public RefxLow As Integer
        Public RefxHigh As Integer
    End Structure

    ''' <summary>
    ''' A row of the Segs table, or a pair or group built from such rows: the list members then hold
    ''' one entry per part (Guids, Questions, Answers, Locations) or the parts themselves
    ''' (ToAssembleSegs).
    ''' </summary>
    Public Structure StructQuesSeg
        Public Key As Integer
        Public Guid As Guid
        Public Guids As List(Of Guid)
        Public Source As EnumQuesSegsSource
        Public Location As StructLocation
        Public Locations As List(Of StructLocation)
        Public WordxKey As Integer
        Public Keywordx As Integer
        Public Listids As List(Of EnumListid)
        Public MysteryListids As List(Of EnumListid)
        Public Question As String
        Public QuestionRaw As String
        Public Questions As List(Of String)
        Public Answer As String
        Public Answers As List(Of String)
        Public UsedCount As Integer
        Public Used As Boolean
        Public Random As Integer
        Public ToAssembleSegs As List(Of StructQuesSeg)
    End Structure

    Public Structure StructQuesFormatSettings
        Public File As String
        Public Filenames As List(Of String)
        Public Qi As StructQuesQi
        Public SetInfo() As StructQuesSetInfo
        Public Heading As String
        Public Parameters As String
        Public Copyright As String
        Public Fontx As ModSettings.EnumSettingsFonts
        Public FontSize As Single
        Public Tabs() As Integer
        Public Width As Integer
        Public LeftMargin As Integer
        Public TopMargin As Integer
        Public PageCount As Integer
        ''' <summary>Per set number, for UPC prints that are shrunk to fit their pages.</summary>
        Public UpciSetxFontsize() As Single
        Public UpciSetxPageCount() As Integer
        Public Coverages As List(Of StructQuesCoverage)
        Public CoverageHeadingByQuiz() As String
        Public CoverageHeadingTotal As String
        Public BBowlFlag As Boolean
        Public BoldAll As Boolean
        Public ColorFlag As Boolean
        Public CompetitionFormat As Boolean
        Public CoverSheet As Boolean
        Public DividerBetweenQues As Boolean
        Public OnePage As Boolean
        Public TwoPages As Boolean
        Public PreJumpUnderline As Boolean
        Public SameLineAns As Boolean
        Public SameLineHQA As Boolean
        Public ShowAlternate As Boolean
        Public ShowAuthor As Boolean
        Public ShowCategory As Boolean
        Public ShowHiliteKeywordsInAnswer As Boolean
        Public ShowHiliteKeywordsInQuestion As Boolean
        Public ShowIcon As Boolean
        Public ShowId As Boolean
        Public ShowJeopardyPoints As Boolean
        Public ShowKeyword As Boolean
        Public ShowRangeOfSet As Boolean
        Public ShowSuppressHeader As Boolean
        Public ShowVerse As Boolean
        Public SkipExtraBonus As Boolean
        Public SkipLineBetweenQuesAns As Boolean
        Public ThreeHoleFlag As Boolean
        Public UseColumns As Boolean
    End Structure

    ''' <summary>
    ''' A question text split into paragraphs (Pars), sub-questions (Questions) and answers
    ''' (Answers). ParX, AnswerX and QuestionX index those arrays; AnswerX is -1 for a sub-question
    ''' without answers, and its Nans answers follow from AnswerX on.
    ''' </summary>
    Public Structure StructQuesMap
        Public Leadin As String
        Public Question As String
        Public Answer As String
        Public Pars() As StructMapPar
        Public Questions() As StructMapQuestion
        Public Answers() As StructMapAnswer

        Public Structure StructMapPar
            Public Text As String
            Public Zone As EnumQuesZone
        End Structure

        Public Structure StructMapQuestion
            Public ParX As Integer
            Public Edit As String
            Public AnswerX As Integer
            Public Nans As Integer
            Public Points As Integer
        End Structure

        Public Structure StructMapAnswer
            Public ParX As Integer
            Public QuestionX As Integer
            Public Edit As String
            Public Location As StructLocation
        End Structure
    End Structure

    Public Structure StructQuesMapAnswerJBQ
        ''' <summary>The answer for print, its parts separated by "¶".</summary>
        Public AnswerEdited As String
    End Structure

    ''' <summary>
    ''' What a question, set or batch has used up; QuesRegulationJeopardyUsedInit creates the lists.
    ''' </summary>
    Public Structure StructQuesRegulationUsed
        Public Guids As List(Of Guid)
        Public Refxs As List(Of Integer)
        Public ChapterIdRefxs As List(Of Integer)
        Public Answers As List(Of String)
        Public Subjects As List(Of String)
    End Structure

    Public Structure StructQuesTagInfo
        Public Type As EnumQuesTagType
        Public Text As String
        Public Count As Integer
        Public Min As Integer
        Public Max As Integer
    End Structure

    ''' <summary>A row of the Coverage table: the new verses of the quizzes QuizLow to QuizHigh.</summary>
    Public Structure StructQuesCoverage
        Public Key As Integer
        Public QuizLow As Integer
        Public QuizHigh As Integer
        Public RefxLow As Integer
        Public RefxHigh As Integer
        Public NewVerses As Integer
    End Structure

    ''' <summary>A phrase to put together: its words, space-separated, and the clues for them.</summary>
    Public Structure StructQuesPutTogether
        Public Words As String
        Public Clues As List(Of String)
    End Structure

    Public Structure StructQuesGuidCount
        Public Guid As Guid
        Public Count As Integer
    End Structure

    Public Structure StructQuesAnswer
        Public Text As String
        Public Refx As Integer
        Public Random As Integer
    End Structure

    Public Structure StructQuesCount
        Public Question As String
        Public Count As Integer
    End Structure

#End Region

#Region "Enums"

    ''' <summary>
    ''' BBT/BBB question kinds, stored in QuesKind and used as array index, so 0 up without gaps.
    ''' Toss and Seg (0 and 1) are the tossups. The last seven are the kind names QuesKindTitle
    ''' shows. ContextVerse is the context bonus, BoContext, under the name the Jeopardy limits use.
    ''' </summary>
    Public Enum EnumQuesKindBBX
        All = -1
        Toss
        Seg
        BoContext
        ContextVerse = BoContext
        BoMemoryVerse
        BoCategory
        BoConcordance
        BoChapterId
        BoTheme
        Jeopardy
        BoComPhr_NonPhr
        BoFindWhat
        BoFindWhat2
        BoFromTheSection
        BoID
        LifeIssue
        Spot2
        Jeopardy_style
        Context
        MemoryVerse
        Category
        Concordance
        ChapterID
        Theme
    End Enum

    ''' <summary>BBT/BBB categories, stored in QuesCategory and used as array index; None is 0.</summary>
    Public Enum EnumQuesCategoryBBX
        None
        OnceUsed
        TwiceUsed
        Verse
        AllWords
        WordInChapters
        PhraseInChapters
        PutTogether
        PutTogetherCommonPhrase
        PutTogetherNonsensePhrase
        BeginWith
        EndWith
        Contain
        BackToBack
        People
        Places
        Nationalities
        BodyParts
        Animals
        Foods
        Alliteration
        Numbers
        Possessives
        AndOrPairs
        Colors
        WordWithinWord
        WordsOneLetterDifferent
        Anagrams
        Acrostic
        AcrosticFinal
        Abc
        ChainLink
        WordLadder
        BuildA
        CommonPhrase
        Non_SensePhrase
        TwoWord
        WordPyramid
        RainbowMiracle
        Uncategorized
    End Enum

    ''' <summary>CMA category codes as they appear in the imported files.</summary>
    Public Enum EnumQuesCategoryCMA
        MA
        CR
        CRMA
        CVR
        CVRMA
        Q
        Q2V
        FTV
        F2V
        FT
        FTN
        SIT
    End Enum

    ''' <summary>General kind codes; Tossup is kind 0 and T kind 1, the segmented kind (FrmQuesOutput).</summary>
    Public Enum EnumQuesKind
        Tossup
        T
        J
        X
        Y
        BX
        Hole
        TextHole
        TeamBonusB
        EmceeAddOn
        Questionnaire
        Application
    End Enum

    ''' <summary>The names are also the image and title keys (KindAG_...).</summary>
    Public Enum EnumQuesKindAG
        Basic
        Quotation
        QuotationCompletion
        Essence
        EssenceCompletion
    End Enum

    ''' <summary>UPC kinds as QuesHeaderParse_UPCI sets them.</summary>
    Public Enum EnumQuesKindUPC
        Direct
        Quotation
        QuotationCompletion
        TwoPart
        N_MultiplePart
        LocateThisVerse
    End Enum

    ''' <summary>The UPC kinds of EnumQuesKindUPC under their image codes (KindUPCJR_...).</summary>
    Public Enum EnumQuesKindUPCI
        Direct
        Quotation
        Completion
        Twopart
        Multiple
        Locate
    End Enum

    ''' <summary>The first letter is the kind code.</summary>
    Public Enum EnumQuesKindAACS
        QuoteKeyword
        QuoteReference
    End Enum

    ''' <summary>The first letter is the kind code; QuesHeaderParse_FM gives a quote kind 1.</summary>
    Public Enum EnumQuesKindFM
        QuoteReference = 1
    End Enum

    ''' <summary>The first letter is the kind code.</summary>
    Public Enum EnumQuesKindBQF
        O_Who
    End Enum

    ''' <summary>
    ''' CMA kinds in the numbering of QuesKindFromCode: first letter the image code, after "_" the
    ''' category code that QuesKindTitle shows.
    ''' </summary>
    Public Enum EnumQuesKindCMA
        I_INT
        M_MA
        R_CR
        Q_Q
        F_FT
        S_SIT
    End Enum

    Public Enum EnumQuesKindEFC
        F_Finish_The_Verse
        R_Reference
    End Enum

    Public Enum EnumQuesKindNZ
        FinishVerse
        FinishVerseRef
        BookChapter
    End Enum

    ''' <summary>
    ''' Header modifiers. The name prefix is the organisation code; the names are also image keys
    ''' (Modd...).
    ''' </summary>
    Public Enum EnumQuesModd
        BBX_2Part
        BBX_2Answer
        BBX_3Answer
        BBX_Quotation
        AG_Statement
        AG_Scripture
        AG_ChapterAnalysis
        AG_Application
        AG_MultiQ
        AG_MultiA
        AG_Complete
        UPCI_CrossReference
        FM_M
        FM_S
    End Enum

    Public Enum EnumQuesAutoTags
        QUOTE
        ESSENCE
    End Enum

    ''' <summary>Zero-based point levels; the name gives the points (PointsBBX_... images).</summary>
    Public Enum EnumQuesPointsBBX
        X20
        X25
        X30
        X35
        X40
    End Enum

    ''' <summary>Zero-based point levels; the name after its first letter gives the points.</summary>
    Public Enum EnumQuesPointsAG
        X10
        X20
        X30
    End Enum

    Public Enum EnumQuesParts
        None
        OnePart
        TwoPart
    End Enum

    ''' <summary>None (-1) means no toss-up/bonus split; Tossup and Bonus index per-type counts.</summary>
    Public Enum EnumQuesTubo
        None = -1
        Tossup
        Bonus
    End Enum

    ''' <summary>
    ''' Stored in QuesStatus; the names are the image keys (Status...). Hide is the held status the
    ''' selection leaves out.
    ''' </summary>
    Public Enum EnumQuesStatus
        Avail
        Used
        Hold
        Hide = Hold
    End Enum

    ''' <summary>
    ''' Stored in QuesError; the value is the image key (Error1 to Error3). Sets up to level 1 still
    ''' print as proofed.
    ''' </summary>
    Public Enum EnumQuesErrorLevel
        None
        Critical = 3
    End Enum

    Public Enum EnumQuesZone
        Header
        Question
        Answer
        CommentLeft
        CommentAnswer
    End Enum

    ''' <summary>Stored in InfoSegs: a plain file, a file of segs, or saved Jeopardy games.</summary>
    Public Enum EnumQuesSegs
        None
        Segs
        Jeopardy
    End Enum

    ''' <summary>The SegsSource column of the Segs table.</summary>
    Public Enum EnumQuesSegsSource
        None
    End Enum

    Public Enum EnumQuesOutput
        None
        Preview
        Print
        List
        Quiz
        Device
        QmByJasonRoe
        Rtf
        Txt
        Clipboard
        Qpro
        Qwriter
        Qshare
        Database
        DatabaseNew
        [Select]
    End Enum

    ''' <summary>Kept in the local settings; 0 is plain question output, the others make sets.</summary>
    Public Enum EnumQuesOutputMode
        Questions
        SetRegulation
        SetPractice
        SetPreset
    End Enum

    ''' <summary>Kept in the local settings (SelectDistributionType).</summary>
    Public Enum EnumQuesRegulationDistributionType
        None
        EvenChapter
        WeightedChapter
        SpecificChapter
    End Enum

    ''' <summary>The names are matched against the Set cell of an import sheet.</summary>
    Public Enum EnumQuesRegulationLevel
        Local
    End Enum

    ''' <summary>None (0) is no competition: the generators then skip their reuse checks.</summary>
    Public Enum EnumQuesCompetitionType
        None
        PracticeIndi
        PracticeTeam
        LeagueTeam
        TournTeamRR
        TournTeamDE
    End Enum

    ''' <summary>Auto tags come from QuesAutoTagsGet, user tags are typed in.</summary>
    Public Enum EnumQuesTagType
        Auto
        User
    End Enum

    ''' <summary>Index into SettingsQues; each value is the slot FrmQuesOutput reads and writes.</summary>
    Public Enum EnumSettingsQues
        FormatCoverSheet
        FormatShowAuthor
        FormatShowId
        FormatShowAlternate
        FormatShowAddInfo
        FormatShowVerse
        FormatShowKeyword
        FormatShowCategory
        FormatShowIcon
        FormatSameLineHQA
        FormatSameLineAns
        FormatSkipLineBetweenQuesAns
        FormatDividerBetweenQues
        FormatPreJumpUnderline
        FormatOnePage
        FormatTwoPages
        FormatShowRangeOfSet
        FormatBoldAll
        FormatIndent
    End Enum

#End Region

#Region "Classes"

    ''' <summary>
    ''' Sort, Random and Chrono order by Sort, which QuesRangeToQd fills for those orders. Used puts
    ''' the least used first, ties in Random order. Pairs equal under the order, and other orders,
    ''' give 0.
    ''' </summary>
    Partial Friend Class IComparerSortQuesQd
        Private Function IComparer_Compare(ByVal InX As Object, ByVal InY As Object) As Integer Implements IComparer.Compare
            Dim X As StructQuesQd = DirectCast(InX, StructQuesQd)
            Dim Y As StructQuesQd = DirectCast(InY, StructQuesQd)
            Select Case SortOrder
                Case EnumSortOrder.Sort, EnumSortOrder.Random, EnumSortOrder.Chrono
                    Return X.Sort.CompareTo(Y.Sort)
                Case EnumSortOrder.Used
                    If X.UsedCount <> Y.UsedCount Then Return X.UsedCount.CompareTo(Y.UsedCount)
                    Return X.Random.CompareTo(Y.Random)
                Case EnumSortOrder.Kind
                    If X.Kind <> Y.Kind Then Return X.Kind.CompareTo(Y.Kind)
                    Return X.Key.CompareTo(Y.Key)
                Case EnumSortOrder.Alpha
                    Return String.Compare(X.Question, Y.Question)
                Case EnumSortOrder.Length
                    Return If(X.Answer, "").Length.CompareTo(If(Y.Answer, "").Length)
            End Select
            Return 0
        End Function
    End Class

    ''' <summary>
    ''' Random by Random; Used by UsedCount, then Random; WordxKey by WordxKey, as the search
    ''' comparer below needs.
    ''' </summary>
    Friend Class IComparerSortQuesSeg
        Implements IComparer
        Private SortOrder As EnumSortOrder
        Public Sub New(InSortOrder As EnumSortOrder)
            SortOrder = InSortOrder
        End Sub
        Private Function IComparer_Compare(ByVal InX As Object, ByVal InY As Object) As Integer Implements IComparer.Compare
            Dim X As StructQuesSeg = DirectCast(InX, StructQuesSeg)
            Dim Y As StructQuesSeg = DirectCast(InY, StructQuesSeg)
            Select Case SortOrder
                Case EnumSortOrder.Random
                    Return X.Random.CompareTo(Y.Random)
                Case EnumSortOrder.Used
                    If X.UsedCount <> Y.UsedCount Then Return X.UsedCount.CompareTo(Y.UsedCount)
                    Return X.Random.CompareTo(Y.Random)
                Case EnumSortOrder.WordxKey
                    Return X.WordxKey.CompareTo(Y.WordxKey)
            End Select
            Return 0
        End Function
    End Class

    ''' <summary>
    ''' For Array.BinarySearch of a WordxKey (Integer) in segs sorted by IComparerSortQuesSeg with
    ''' WordxKey order.
    ''' </summary>
    Friend Class IComparerSearchQuesSegByWordxKey
        Implements IComparer
        Private Function IComparer_Compare(ByVal InX As Object, ByVal InY As Object) As Integer Implements IComparer.Compare
            Return WordxKeyOf(InX).CompareTo(WordxKeyOf(InY))
        End Function
        Private Shared Function WordxKeyOf(Item As Object) As Integer
            If TypeOf Item Is StructQuesSeg Then Return DirectCast(Item, StructQuesSeg).WordxKey
            Return CInt(Item)
        End Function
    End Class

    Friend Class IComparerSortQuesTagInfo
        Implements IComparer
        Private SortOrder As EnumSortOrder
        Public Sub New(InSortOrder As EnumSortOrder)
            SortOrder = InSortOrder
        End Sub
        Private Function IComparer_Compare(ByVal InX As Object, ByVal InY As Object) As Integer Implements IComparer.Compare
            Dim X As StructQuesTagInfo = DirectCast(InX, StructQuesTagInfo)
            Dim Y As StructQuesTagInfo = DirectCast(InY, StructQuesTagInfo)
            Select Case SortOrder
                Case EnumSortOrder.Alpha
                    Return String.Compare(X.Text, Y.Text)
            End Select
            Return 0
        End Function
    End Class

#End Region

End Module
