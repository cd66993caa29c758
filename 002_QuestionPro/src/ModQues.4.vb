' Maps question kinds, categories, point values and modifiers to image file names, and converts
' between kind numbers, short kind codes and tossup/bonus types. Nearly every function branches on
' the shared ModInfo.Orgcodex, so the same input gives different names or codes depending on the
' current organisation. Category detection runs in a chain: QuesKindCategory calls
' QuesCategoryFromQd, which picks the question text and passes it to QuesCategoryFromArg.
' QuesCategoryFromArg tests the categories from QuesCategoryList in that list's order and stops at
' the first match.
Partial Module ModQues
#Region "Images"

    ''' <summary>
    ''' Builds "Kind" plus an organisation prefix and the kind's name or code, then adds the png
    ''' extension from ExtWithDot. PH uses the AG image set. For example, BBT with a kind whose BBX
    ''' name is Toss gives "KindBBX_Toss" plus the extension. Organisations not listed get only
    ''' "Kind" plus the extension.
    ''' </summary>
    Function QuesImageKind(ByVal Kind As Integer) As String
        Dim R = "Kind"
        Select Case ModInfo.Orgcodex
            Case EnumOrgcodex.BBT, EnumOrgcodex.BBB : R &= "BBX_" & CType(Kind, EnumQuesKindBBX).ToString
            Case EnumOrgcodex.AG, EnumOrgcodex.PH : R &= EnumOrgcodex.AG.ToString & "_" & CType(Kind, EnumQuesKindAG).ToString
            Case EnumOrgcodex.UPCJR, EnumOrgcodex.UPCSR, EnumOrgcodex.AACS, EnumOrgcodex.BQF, EnumOrgcodex.FM, EnumOrgcodex.CMA, EnumOrgcodex.NAZ : R &= ModInfo.Orgcodex.ToString & "_" & QuesKindToCode(Kind)
        End Select
        R &= ExtWithDot(EnumExt.png)
        Return R
    End Function
    ''' <summary>
    ''' Starts from ColNameQuesCategory. For BBT and BBB it appends "BBX_", then the kind name (only
    ''' when Kind is below 0 or above 1), then the category name. Kinds 0 and 1 therefore share one
    ''' image per category.
    ''' </summary>
    Function QuesImageCategory(ByVal Kind As Integer, ByVal Category As Integer) As String
        Dim R = ColNameQuesCategory
        Select Case ModInfo.Orgcodex
            Case EnumOrgcodex.BBT, EnumOrgcodex.BBB
                R &= "BBX_"
                Dim XK As String = String.Empty
                If Kind < 0 OrElse Kind > 1 Then XK = CType(Kind, EnumQuesKindBBX).ToString
                Dim XC As EnumQuesCategoryBBX = CType(Category, EnumQuesCategoryBBX)
                R &= XK & XC.ToString
            Case EnumOrgcodex.CMA
                ' The CMA case replaces the whole name with the result of QuesImageKind, which
                ' already has an extension. That is why the dot test below is needed to avoid
                ' adding a second one.
                R = ModInfo.Orgcodex.ToString & "_" & QuesImageKind(Kind)
        End Select
        If R.IndexOf(".") = -1 Then R &= ExtWithDot(EnumExt.png)
        Return R
    End Function
    ''' <summary>
    ''' Unlike the kind and category names, this returns without a file extension. JBQ and both UPC
    ''' organisations use the AG points names.
    ''' </summary>
    Function QuesImagePoints(ByVal Points As Integer) As String
        Dim R = ColNameQuesPoints
        Select Case ModInfo.Orgcodex
            Case EnumOrgcodex.BBT, EnumOrgcodex.BBB : R &= "BBX_" & CType(Points, EnumQuesPointsBBX).ToString
            Case EnumOrgcodex.AG, EnumOrgcodex.PH, EnumOrgcodex.UPCJR, EnumOrgcodex.UPCSR, EnumOrgcodex.JBQ : R &= EnumOrgcodex.AG.ToString & "_" & CType(Points, EnumQuesPointsAG).ToString
        End Select
        Return R
    End Function
    ''' <summary>
    ''' Returns "Modd" followed by the modifier's enum name, with no extension and no organisation
    ''' prefix.
    ''' </summary>
    Function QuesImageModd(ByVal Modd As EnumQuesModd) As String
        Dim R As String = String.Empty
        R = "Modd" & Modd.ToString
        Return R
    End Function
    ''' <summary>
    ''' Kind is typed as the BBX enum, so the kind name always comes from that enum whatever the
    ''' organisation. Only the prefix changes: BBT and BBB use "BBX", and every other organisation
    ''' uses its own name. For example, BBB with kind Seg gives "KindBBX_SegBlank" plus the
    ''' extension.
    ''' </summary>
    Function QuesImageBlank(ByVal Kind As EnumQuesKindBBX) As String
        Dim R As String = ModInfo.Orgcodex.ToString
        Select Case ModInfo.Orgcodex
            Case EnumOrgcodex.BBT, EnumOrgcodex.BBB : R = "BBX"
        End Select
        R = "Kind" & R & "_" & Kind.ToString & "Blank" & ExtWithDot(EnumExt.png)
        Return R
    End Function
    ''' <summary>
    ''' Returns -1, which is not a named tossup/bonus value, for every organisation except BBT and
    ''' BBB. Callers must handle that value.
    ''' </summary>
    Function QuesQdTubo(ByVal Qd As StructQuesQd) As EnumQuesTubo
        Dim R As EnumQuesTubo = -1
        Select Case ModInfo.Orgcodex
            Case EnumOrgcodex.BBT, EnumOrgcodex.BBB
                R = QuesKindTubo(Qd.Kind)
        End Select
        Return R
    End Function
    ''' <summary>
    ''' Keeps the questions whose Setx equals the requested set, in their original order. A Nothing
    ''' array gives an empty list, not Nothing.
    ''' </summary>
    Public Function QuesQdsToSet(ByVal Qds() As StructQuesQd, ByVal Setx As Integer) As List(Of StructQuesQd)
        Dim R As New List(Of StructQuesQd)
        If Qds IsNot Nothing Then
            For Each Qd As StructQuesQd In Qds
                If Qd.Setx = Setx Then R.Add(Qd)
            Next
        End If
        Return R
    End Function
#End Region
    ''' <summary>
    ''' The inverse of QuesKindToCode. For CMA, several category codes collapse onto one kind
    ''' number, and an unknown code gives -1. For other organisations, an unmatched code leaves the
    ''' default of 0.
    ''' </summary>
    Function QuesKindFromCode(ByVal Code As String) As Integer
        Dim R As Integer
        Select Case ModInfo.Orgcodex
            Case EnumOrgcodex.CMA
                R = -1
                Select Case Code
                    Case "INT" : R = 0
                    Case EnumQuesCategoryCMA.MA.ToString : R = 1
                    Case EnumQuesCategoryCMA.FTV.ToString, EnumQuesCategoryCMA.F2V.ToString, EnumQuesCategoryCMA.FT.ToString, EnumQuesCategoryCMA.FTN.ToString : R = 4
                    Case EnumQuesCategoryCMA.Q.ToString, EnumQuesCategoryCMA.Q2V.ToString : R = 3
                    Case EnumQuesCategoryCMA.CR.ToString, EnumQuesCategoryCMA.CRMA.ToString, EnumQuesCategoryCMA.CVR.ToString, EnumQuesCategoryCMA.CVRMA.ToString : R = 2
                    Case EnumQuesCategoryCMA.SIT.ToString : R = 5
                End Select
            Case Else
                ' Rebuilds each kind's code in index order and compares it with Code, so the first
                ' kind whose code matches wins. For AACS, two kinds that share an initial letter
                ' resolve to the lower index. For organisations other than AACS and NAZ, CodeX
                ' stays empty, so no non-empty code matches.
                For I = 0 To QuesKindLength(ModInfo.Orgcodex) - 1
                    Dim CodeX As String = String.Empty
                    Select Case ModInfo.Orgcodex
                        Case EnumOrgcodex.AACS
                            CodeX = CType(I, EnumQuesKindAACS).ToString.Substring(0, 1)
                        Case EnumOrgcodex.NAZ
                            Dim NZ As EnumQuesKindNZ = CType(I, EnumQuesKindNZ)
                            CodeX = NZ.ToString.Split("_"c)(0)
                    End Select
                    If CodeX = Code Then
                        R = I : Exit For
                    End If
                Next
        End Select
        Return R
    End Function
    ''' <summary>
    ''' AG, PH and the UPC organisations use the full enum name. AACS, FM, BQF and CMA use only the
    ''' name's first letter. Organisations not listed get an empty string.
    ''' </summary>
    Function QuesKindToCode(ByVal Kind As Integer) As String
        Dim R As String = String.Empty
        Select Case ModInfo.Orgcodex
            Case EnumOrgcodex.AG, EnumOrgcodex.PH : R = CType(Kind, EnumQuesKindAG).ToString
            Case EnumOrgcodex.UPCJR, EnumOrgcodex.UPCSR : R = CType(Kind, EnumQuesKindUPCI).ToString
            Case EnumOrgcodex.AACS : Dim T As EnumQuesKindAACS = CType(Kind, EnumQuesKindAACS) : R &= T.ToString.Substring(0, 1)
            Case EnumOrgcodex.FM : Dim T As EnumQuesKindFM = CType(Kind, EnumQuesKindFM) : R &= T.ToString.Substring(0, 1)
            Case EnumOrgcodex.BQF : Dim T As EnumQuesKindBQF = CType(Kind, EnumQuesKindBQF) : R &= T.ToString.Substring(0, 1)
            Case EnumOrgcodex.CMA : Dim T As EnumQuesKindCMA = CType(Kind, EnumQuesKindCMA) : R &= T.ToString.Substring(0, 1)
            ' The NZ code is the kind name up to its first underscore, or the whole name. Example: a
            ' name AB_Cd gives code AB.
            Case EnumOrgcodex.NAZ : Dim T As EnumQuesKindNZ = CType(Kind, EnumQuesKindNZ) : R &= T.ToString.Split("_"c)(0)
        End Select

        Return R
    End Function
    ''' <summary>
    ''' Returns True if any known category phrase or word-puzzle phrase appears. Matching is
    ''' case-sensitive against upper-case phrases, so the caller must pass upper-case text. The
    ''' first phrase group is searched only in the first 50 characters. The second group is searched
    ''' in the whole lead-in.
    ''' </summary>
    Function QuesIsCategory(ByVal Leadin As String) As Boolean
        Dim R As Boolean
        Dim T As String = Leadin
        If Leadin.Length > 50 Then T = Leadin.Substring(0, 50)
        Dim CatPhrases() As String = {"WHO AM I", "I AM LOOKING FOR ", "I'M LOOKING FOR ", "ANSWER WITH ", "YOUR ANSWER", "YOUR ANSWERS", "YOUR TWO ANSWERS", "YOUR THREE ANSWERS"}
        For Each P As String In CatPhrases
            If T.Contains(P) Then
                R = True : Exit For
            End If
        Next
        Dim WordPhrases() As String = {"GIVE ME", "WILL BE YOUR ANSWER", "PUT THE FIRST LETTER OF", "PUT THESE WORDS TOGETHER", "PUT THESE TWO WORDS TOGETHER", "PUT THESE THREE WORDS TOGETHER", "WILL ANSWER THIS", "WORDS THAT START WITH", "WORDS THAT END WITH", "WORDS THAT CONTAIN"}
        For Each P As String In WordPhrases
            If Leadin.Contains(P) Then
                R = True : Exit For
            End If
        Next

        Return R
    End Function
    ''' <summary>
    ''' Counts the members of the kind enum, chosen by ModInfo.Orgcodex. This count is the loop
    ''' bound in QuesKindFromCode. Organisations not listed get 0.
    ''' </summary>
    Function QuesKindLength(ByVal Orgcodex As EnumOrgcodex) As Integer
        Dim R As Integer
        Select Case ModInfo.Orgcodex
            Case EnumOrgcodex.BBT, EnumOrgcodex.BBB : R = [Enum].GetValues(GetType(EnumQuesKindBBX)).Length
            Case EnumOrgcodex.AG, EnumOrgcodex.PH : R = [Enum].GetValues(GetType(EnumQuesKindAG)).Length
            Case EnumOrgcodex.UPCJR, EnumOrgcodex.UPCSR : R = [Enum].GetValues(GetType(EnumQuesKindUPCI)).Length
            Case EnumOrgcodex.AACS : R = [Enum].GetValues(GetType(EnumQuesKindAACS)).Length
            Case EnumOrgcodex.FM : R = [Enum].GetValues(GetType(EnumQuesKindFM)).Length
            Case EnumOrgcodex.BQF : R = [Enum].GetValues(GetType(EnumQuesKindBQF)).Length
            Case EnumOrgcodex.CMA : R = [Enum].GetValues(GetType(EnumQuesKindCMA)).Length
            Case EnumOrgcodex.NAZ : R = [Enum].GetValues(GetType(EnumQuesKindNZ)).Length
        End Select
        Return R
    End Function
    ''' <summary>
    ''' Tossup is always the first element. Bonus is added second, and only when TossupsOnly is
    ''' False.
    ''' </summary>
    Function QuesTubos(ByVal TossupsOnly As Boolean) As EnumQuesTubo()
        Dim R As New List(Of EnumQuesTubo)
        R.Add(EnumQuesTubo.Tossup)
        If Not TossupsOnly Then R.Add(EnumQuesTubo.Bonus)
        Return R.ToArray
    End Function
    ''' <summary>
    ''' Only Toss and Seg are tossups. Every other BBX kind, including values outside the enum,
    ''' counts as a bonus.
    ''' </summary>
    Function QuesKindTubo(ByVal Kind As EnumQuesKindBBX) As EnumQuesTubo
        Dim R As EnumQuesTubo
        Select Case Kind
            Case EnumQuesKindBBX.Toss, EnumQuesKindBBX.Seg : R = EnumQuesTubo.Tossup
            Case Else : R = EnumQuesTubo.Bonus
        End Select
        Return R
    End Function
    ''' <summary>
    ''' Only BoCategory and BoChapterId questions have their text parsed for a category. Every other
    ''' kind returns 0.
    ''' </summary>
    Function QuesKindCategory(ByVal Qd As StructQuesQd) As Integer
        Dim R As Integer
        Select Case CType(Qd.Kind, EnumQuesKindBBX)
            Case EnumQuesKindBBX.BoCategory, EnumQuesKindBBX.BoChapterId
                R = QuesCategoryFromQd(Qd)
            Case Else : R = 0
        End Select
        Return R
    End Function
    ''' <summary>
    ''' Non-zero only for BBT and BBB. Every other organisation gets 0.
    ''' </summary>
    Function QuesCategoryLength(ByVal Orgcodex As EnumOrgcodex) As Integer
        Dim R As Integer
        Select Case ModInfo.Orgcodex
            Case EnumOrgcodex.BBT, EnumOrgcodex.BBB : R = [Enum].GetValues(GetType(EnumQuesCategoryBBX)).Length
        End Select
        Return R
    End Function
    ''' <summary>
    ''' Builds up to three groups and adds them in a fixed order. WinC is always added. UsedC is
    ''' added only when IncludeWordsInCategory is True. TestC is added only in AdminMode. Entries
    ''' listed in ExcludeCats are then dropped. This order is the priority order QuesCategoryFromArg
    ''' uses. A kind not handled for the organisation, such as BoChapterId under BBB, leaves every
    ''' group Nothing and gives an empty array.
    ''' </summary>
    Function QuesCategoryList(ByVal Orgcodex As EnumOrgcodex, ByVal Kind As EnumQuesKindBBX, ByVal IncludeWordsInCategory As Boolean, ByVal ExcludeCats() As EnumQuesCategoryBBX) As EnumQuesCategoryBBX()

        'cats that are specific to this kind:
        Dim Cats As New List(Of Integer)
        'items below all contain the current word, so they're included by IncludeWordsInCategory, unlike Cats
        Dim WinC() As EnumQuesCategoryBBX = Nothing
        Dim UsedC() As EnumQuesCategoryBBX = Nothing
        Dim TestC() As EnumQuesCategoryBBX = Nothing
        Select Case ModInfo.Orgcodex
            Case EnumOrgcodex.BBT
                Select Case Kind
                    Case EnumQuesKindBBX.Seg, EnumQuesKindBBX.Jeopardy
                        WinC = {EnumQuesCategoryBBX.None, EnumQuesCategoryBBX.BackToBack, EnumQuesCategoryBBX.OnceUsed, EnumQuesCategoryBBX.TwiceUsed, EnumQuesCategoryBBX.People, EnumQuesCategoryBBX.Places, EnumQuesCategoryBBX.Nationalities, EnumQuesCategoryBBX.BodyParts, EnumQuesCategoryBBX.Animals, EnumQuesCategoryBBX.Foods, EnumQuesCategoryBBX.Alliteration, EnumQuesCategoryBBX.Numbers, EnumQuesCategoryBBX.Possessives, EnumQuesCategoryBBX.AndOrPairs}
                        UsedC = {EnumQuesCategoryBBX.BeginWith, EnumQuesCategoryBBX.EndWith, EnumQuesCategoryBBX.Contain, EnumQuesCategoryBBX.WordWithinWord, EnumQuesCategoryBBX.WordsOneLetterDifferent, EnumQuesCategoryBBX.PutTogetherCommonPhrase, EnumQuesCategoryBBX.PutTogetherNonsensePhrase}
                    Case EnumQuesKindBBX.BoContext
                        WinC = New EnumQuesCategoryBBX() {}
                    Case EnumQuesKindBBX.BoMemoryVerse
                        WinC = New EnumQuesCategoryBBX() {}
                    Case EnumQuesKindBBX.BoCategory
                        WinC = {EnumQuesCategoryBBX.BackToBack, EnumQuesCategoryBBX.OnceUsed, EnumQuesCategoryBBX.TwiceUsed, EnumQuesCategoryBBX.People, EnumQuesCategoryBBX.Places, EnumQuesCategoryBBX.Nationalities, EnumQuesCategoryBBX.BodyParts, EnumQuesCategoryBBX.Animals, EnumQuesCategoryBBX.Foods, EnumQuesCategoryBBX.Alliteration, EnumQuesCategoryBBX.Numbers, EnumQuesCategoryBBX.Possessives}
                        UsedC = {EnumQuesCategoryBBX.BeginWith, EnumQuesCategoryBBX.EndWith, EnumQuesCategoryBBX.Contain, EnumQuesCategoryBBX.WordWithinWord, EnumQuesCategoryBBX.WordsOneLetterDifferent, EnumQuesCategoryBBX.Anagrams, EnumQuesCategoryBBX.Acrostic, EnumQuesCategoryBBX.Abc, EnumQuesCategoryBBX.ChainLink}
                        TestC = {EnumQuesCategoryBBX.WordLadder, EnumQuesCategoryBBX.BuildA, EnumQuesCategoryBBX.PutTogetherCommonPhrase, EnumQuesCategoryBBX.PutTogetherNonsensePhrase, EnumQuesCategoryBBX.AndOrPairs}
                    Case EnumQuesKindBBX.BoConcordance
                        WinC = New EnumQuesCategoryBBX() {}
                    Case EnumQuesKindBBX.BoChapterId
                        WinC = {EnumQuesCategoryBBX.Verse, EnumQuesCategoryBBX.OnceUsed, EnumQuesCategoryBBX.TwiceUsed, EnumQuesCategoryBBX.AllWords, EnumQuesCategoryBBX.WordInChapters, EnumQuesCategoryBBX.PhraseInChapters}
                End Select
            Case EnumOrgcodex.BBB
                Select Case Kind
                    Case EnumQuesKindBBX.Seg, EnumQuesKindBBX.Jeopardy
                        WinC = {EnumQuesCategoryBBX.OnceUsed, EnumQuesCategoryBBX.People, EnumQuesCategoryBBX.Places, EnumQuesCategoryBBX.BodyParts, EnumQuesCategoryBBX.Animals, EnumQuesCategoryBBX.Foods, EnumQuesCategoryBBX.Numbers, EnumQuesCategoryBBX.AndOrPairs}
                        UsedC = {EnumQuesCategoryBBX.BeginWith, EnumQuesCategoryBBX.EndWith, EnumQuesCategoryBBX.Contain}
                    Case EnumQuesKindBBX.BoContext
                        WinC = New EnumQuesCategoryBBX() {}
                    Case EnumQuesKindBBX.BoMemoryVerse
                        WinC = New EnumQuesCategoryBBX() {}
                    Case EnumQuesKindBBX.BoCategory
                        WinC = {EnumQuesCategoryBBX.OnceUsed, EnumQuesCategoryBBX.People, EnumQuesCategoryBBX.Places, EnumQuesCategoryBBX.Nationalities, EnumQuesCategoryBBX.BodyParts, EnumQuesCategoryBBX.Animals, EnumQuesCategoryBBX.Foods, EnumQuesCategoryBBX.Numbers}
                        UsedC = {EnumQuesCategoryBBX.BeginWith, EnumQuesCategoryBBX.EndWith, EnumQuesCategoryBBX.Contain, EnumQuesCategoryBBX.Acrostic, EnumQuesCategoryBBX.Abc}
                    Case EnumQuesKindBBX.BoConcordance
                        WinC = New EnumQuesCategoryBBX() {}
                End Select
            ' PH assigns no groups, so its result is always empty.
            Case EnumOrgcodex.PH
            Case Else
                Dim L As Integer = QuesCategoryLength(ModInfo.Orgcodex)
                WinC = IntegerInit(L - 1, -99)
        End Select

        If WinC IsNot Nothing Then Cats.AddRange(WinC)
        If IncludeWordsInCategory AndAlso UsedC IsNot Nothing Then Cats.AddRange(UsedC)
        If AdminMode AndAlso TestC IsNot Nothing Then Cats.AddRange(TestC)

        Dim Arg As New List(Of Integer)
        For Each Cat As EnumQuesCategoryBBX In Cats
            ' A Nothing ExcludeCats keeps every category. Duplicates across groups are not
            ' removed.
            If ExcludeCats Is Nothing OrElse Array.IndexOf(ExcludeCats, Cat) = -1 Then Arg.Add(Cat)
        Next

        Dim R As EnumQuesCategoryBBX() = Arg.ToArray
        Return R
    End Function
    ''' <summary>
    ''' True only for the fixed set of thirteen categories listed in A. The kind and the
    ''' organisation are ignored.
    ''' </summary>
    Function QuesCategoryIsOfficialList(ByVal Category As EnumQuesCategoryBBX) As Boolean
        Dim R As Boolean
        Dim A() As EnumQuesCategoryBBX = {EnumQuesCategoryBBX.OnceUsed, EnumQuesCategoryBBX.TwiceUsed, EnumQuesCategoryBBX.BackToBack, EnumQuesCategoryBBX.Alliteration, EnumQuesCategoryBBX.Numbers, EnumQuesCategoryBBX.Possessives, EnumQuesCategoryBBX.People, EnumQuesCategoryBBX.Places, EnumQuesCategoryBBX.Nationalities, EnumQuesCategoryBBX.BodyParts, EnumQuesCategoryBBX.Animals, EnumQuesCategoryBBX.Foods, EnumQuesCategoryBBX.AndOrPairs}
        R = Array.IndexOf(A, Category) >= 0
        Return R
    End Function
    ''' <summary>
    ''' Defaults to 1 when no count phrase is found. Only the text before the first period is
    ''' examined; a period at position 0 leaves the whole text in use. The word "HARVESTED" is
    ''' removed before matching.
    ''' </summary>
    Function QuesGetNumberOfAnswersSpecified(ByVal Arg As String) As Integer
        Dim R As Integer = 1
        Dim D As Integer = Arg.IndexOf(".")
        Dim T As String = Arg.ToUpper
        If D > 0 Then T = Arg.Substring(0, D).ToUpper
        T = T.Replace("HARVESTED", "").Trim
        Dim Ns() As String = {"ONE", "TWO", "THREE", "FOUR", "1", "2", "3", "4"}
        ' Tries ONE to FOUR as words before the digits, and the first number that fits any pattern
        ' wins. For example, "I'M LOOKING FOR THREE NAMES." matches at THREE.
        For X = 0 To Ns.Length - 1
            If T.Contains("PUT THESE " & Ns(X) & " WORDS TOGETHER") Or T.Contains("I'M LOOKING FOR " & Ns(X)) Or T.Contains("I AM LOOKING FOR " & Ns(X)) Or T.Contains("YOUR ANSWERS WILL BE " & Ns(X)) Or T.Contains("YOUR ANSWER WILL BE " & Ns(X)) Or T.Contains("YOUR " & Ns(X) & " ANSWERS WILL ") _
             Or T.Contains("ANSWER WITH " & Ns(X)) Or T.Contains(Ns(X) & " PEOPLE") Or T.Contains(" FOR " & Ns(X) & " ") Or T.Contains(" FOR ONLY " & Ns(X) & " ") Or T.StartsWith(Ns(X) & " ") Then
                ' Val returns 0 for number words such as "THREE", so those are converted by
                ' EnglishTextToValue instead. Digits such as "2" come straight from Val.
                R = Val(Ns(X))
                If R = 0 Then R = EnglishTextToValue(Ns(X), False, Nothing)
                Exit For
            End If
        Next
        Return R
    End Function
    ''' <summary>
    ''' Picks the text to classify. BoCategory always uses the question itself. Other kinds use the
    ''' mapped question. If that is empty and the kind is a bonus, they fall back to the first
    ''' mapped paragraph. If no text is found, the result is 0.
    ''' </summary>
    Function QuesCategoryFromQd(ByVal Qd As StructQuesQd) As Integer
        Dim R As Integer
        Dim Cat As String
        Dim Map As StructQuesMap = QuesMap(Qd)
        Cat = Map.Question
        Select Case Qd.Kind
            Case EnumQuesKindBBX.BoCategory : Cat = Qd.Question
            Case Else
                If Cat = String.Empty Then
                    If QuesKindTubo(Qd.Kind) = EnumQuesTubo.Bonus And Map.Pars IsNot Nothing AndAlso Map.Pars.Length > 0 Then
                        Cat = Map.Pars(0).Text
                    End If
                End If
        End Select
        If Cat <> String.Empty Then
            Cat = Cat.ToUpper
            R = QuesCategoryFromArg(Qd.Kind, Cat)
        End If
        Return R
    End Function
    ''' <summary>
    ''' Strips surrounding parentheses and the phrase "POSSESSIVE FORM", then tests each category
    ''' from QuesCategoryList, word categories included, in list order. The first category
    ''' QuesCategoryTagsCheck accepts is returned. If none is accepted, the result is None. The same
    ''' variable D is passed to every check.
    ''' </summary>
    Function QuesCategoryFromArg(ByVal Kind As EnumQuesKindBBX, ByVal Arg As String) As EnumQuesCategoryBBX
        Dim R As EnumQuesCategoryBBX = EnumQuesCategoryBBX.None
        Dim T As String = Arg.ToUpper.Trim("("c, ")"c)
        T = T.Replace("POSSESSIVE FORM", "")
        Dim D As Integer = -1
        Dim Cats As EnumQuesCategoryBBX() = QuesCategoryList(ModInfo.Orgcodex, Kind, True, Nothing)
        For Each Cat As EnumQuesCategoryBBX In Cats
            Dim ExcludeCat As Boolean = False
            Select Case Cat
                ' Letter-based categories are skipped when NOT appears as a separate word. For
                ' example, "(WORDS THAT DO NOT BEGIN WITH S)" cannot be classified as BeginWith,
                ' EndWith, Contain, Acrostic, Abc or Colors.
                Case EnumQuesCategoryBBX.Contain, EnumQuesCategoryBBX.BeginWith, EnumQuesCategoryBBX.EndWith, EnumQuesCategoryBBX.Acrostic, EnumQuesCategoryBBX.Abc, EnumQuesCategoryBBX.Colors
                    If (" " & T & " ").ToUpper.Contains(" NOT ") Then ExcludeCat = True
                Case Else
            End Select
            If Not ExcludeCat Then
                Dim Tags As List(Of String) = QuesTagsFromCategory(Kind, Cat)
                ' A category with no tags is skipped, so it can never be returned.
                If Tags IsNot Nothing Then
                    R = QuesCategoryTagsCheck(T, Cat, Tags.ToArray, D)
                    If R <> EnumQuesCategoryBBX.None Then Exit For
                End If
            End If
        Next
        Return R
    End Function
End Module
