' Builds a radio-style division picker, reads and writes the selected division ("driver") held in
' the global Division setting, and labels a button with it; which divisions, images and columns
' appear depends on ModInfo.Orgcodex and ProgInfo.Id. SearchKeyEntry finds key entries in the
' loaded text in three steps: it resolves the key's words to word keys, asks ConcordDbread for
' candidate locations, then checks each candidate word by word through SearchKeyEntryCompare. The
' Words* functions scan TextData verses, word entries and chapters to build sorted, quoted lists
' for word studies. Small predicates compare words as anagrams, one-letter variants or substrings,
' and two OldVersion routines look up restricted words for a reference and find them in a text.
Partial Module ModSt

    '=== TEXT STRUCTURES

    '=== PUBLIC ROUTINES ===========================================================================

    Sub DivisionLsv(LsvEx As ListViewEx, IncludeAll As Boolean)
        ' The checkbox column comes first. The image column's width follows the chosen image list:
        ' 34 for the 32x16 list and 17 for the 16x16 list. An Orgcodex not named here gets no
        ' image column, so its rows show no image.
        LsvColAdd(LsvEx, "Checkbox", "", 20, HorizontalAlignment.Left, -1, False)
        Select Case ModInfo.Orgcodex
            Case EnumOrgcodex.AG, EnumOrgcodex.MACSA, EnumOrgcodex.FM, EnumOrgcodex.CMA
                LsvEx.SmallImageList = FrmBitmaps.Iml32x16
                LsvColAdd(LsvEx, "Image", "", 34, HorizontalAlignment.Left, -1, True)
            Case EnumOrgcodex.UPCJR, EnumOrgcodex.UPCSR
                LsvEx.SmallImageList = FrmBitmaps.Iml16x16
                LsvColAdd(LsvEx, "Image", "", 17, HorizontalAlignment.Left, -1, True)
        End Select

        '--- Get the division list
        Dim DivxTarget As New List(Of EnumDivision)
        Select Case ModInfo.Orgcodex
            Case EnumOrgcodex.AG, EnumOrgcodex.MACSA, EnumOrgcodex.FM
                ' AG, MACSA and FM list every division DivisionList returns, with no filtering.
                DivxTarget = DivisionList(ModInfo.Orgcodex, IncludeAll)
            Case EnumOrgcodex.UPCJR, EnumOrgcodex.UPCSR
                Select Case ProgInfo.Id
                    Case EnumProgId.Georg
                        Select Case ModInfo.Orgcodex
                            Case EnumOrgcodex.UPCJR
                                DivxTarget = DivisionList(ModInfo.Orgcodex, IncludeAll)
                            Case EnumOrgcodex.UPCSR
                                ' Georg under UPCSR lists the single Experienced division,
                                ' whatever DivisionList would return.
                                DivxTarget.Add(EnumDivision.UPCSR_Experienced)
                        End Select
                    Case EnumProgId.QuestionPro, EnumProgId.ReferencePro
                        Dim Divisions As List(Of EnumDivision) = DivisionList(ModInfo.Orgcodex, IncludeAll)
                        ' When DivisionList returns exactly five divisions, only the Experienced
                        ' and Junior rows are listed. Otherwise only the first returned division
                        ' is listed.
                        If Divisions.Count = 5 Then
                            DivxTarget.AddRange({EnumDivision.UPCSR_Experienced, EnumDivision.UPCJR_Junior})
                        Else
                            DivxTarget.Add(Divisions(0))
                        End If
                        ' The extra ImageSub column is added only for QuestionPro and ReferencePro
                        ' under UPC. Only those rows get a second image and a " / name" suffix on
                        ' their text.
                        LsvColAdd(LsvEx, "ImageSub", "", 17, HorizontalAlignment.Left, -1, True)
                    Case Else
                        DivxTarget = DivisionList(ModInfo.Orgcodex, IncludeAll)
                End Select
            Case EnumOrgcodex.CMA
                DivxTarget = New List(Of EnumDivision)
                ' CMA keeps only divisions that have a data file in PathProgFiles named "Org "
                ' plus the division name plus the datadb extension. A division with no file gets
                ' no row.
                Dim Divisions As List(Of EnumDivision) = DivisionList(ModInfo.Orgcodex, IncludeAll)
                For Each Divix As EnumDivision In Divisions
                    Dim FI As New IO.FileInfo(PathProgFiles + "\Org " + Divix.ToString + ExtWithDot(EnumExt.datadb))
                    If FI.Exists Then
                        DivxTarget.Add(Divix)
                    End If
                Next
        End Select

        ' The Division column is added after the image columns. The column loop below visits
        ' columns in order, so ImageSub fills Subsub before the Division cell reads it.
        LsvColAdd(LsvEx, "Division", "", 0, HorizontalAlignment.Left, -1, False)
        LsvColWidth(LsvEx, "Division", True)

        For Each EnumDiv As EnumDivision In DivxTarget
            Dim Divix As EnumDivision = EnumDiv
            Dim But As ListViewItem = LsvItemAdd(LsvEx, False, "")
            With But
                Dim Subsub As String = String.Empty
                ' Each row's cells are filled by column name, so rows line up with whichever
                ' columns were added above.
                For Each Header As ColumnHeader In LsvEx.Columns
                    Dim Key As String = Header.Name
                    Select Case Key
                        Case "Image"
                            LsvSubitem(But, Header.Index, "", "Division" + Divix.ToString)
                        Case "ImageSub"
                            ' The sub-image uses the enum value right after Divix. Its name,
                            ' stripped by DriverEdit of everything up to the first underscore, is
                            ' appended to the row text.
                            Dim Subx As EnumDivision = CType(Divix + 1, EnumDivision)
                            LsvSubitem(But, Header.Index, "", "Division" + Subx.ToString)
                            Subsub = " / " + DriverEdit(Subx.ToString)
                        Case "Division"
                            LsvSubitem(But, Header.Index, DivisionDescrip(Divix, True, False) + Subsub, -1)
                    End Select
                Next
                ' Tag holds the enum name, the same form as the stored Division setting compared
                ' on the next line.
                .Tag = Divix.ToString
                ' Only the row whose name equals the stored setting is checked, and that row is
                ' scrolled into view and focused. If nothing matches, no row is checked.
                .Checked = Divix.ToString = SettingsGlobal(0, EnumSettingsGlobal.Division).Str
                If .Checked Then
                    .EnsureVisible()
                    .Focused = True
                End If
            End With
            ' For UPC under these three programs, rows stop after UPCJR_Beginner, so any later
            ' divisions in DivxTarget are not listed.
            Select Case ModInfo.Orgcodex
                Case EnumOrgcodex.UPCJR, EnumOrgcodex.UPCSR
                    Select Case ProgInfo.Id
                        Case EnumProgId.Georg, EnumProgId.QuestionPro, EnumProgId.ReferencePro
                            If Divix = EnumDivision.UPCJR_Beginner Then
                                Exit For
                            End If
                    End Select
            End Select
        Next
        ' Display settings are applied after all rows exist, and Initialized is set last.
        With LsvEx
            .HeaderStyle = ColumnHeaderStyle.None
            .CheckBoxes = True
            .CheckboxStyle = ListViewEx.EnumCheckboxStyle.Radio
            .CheckboxFromSelected = True
            .Initialized = True
        End With
    End Sub

    '--- Get the driver. A driver is something like "UPCSR_Experienced". If you specify UseMajorDriver, 
    '    then the major division (e.g., Experienced) is returned. 
    Function DriverGet(UseMajorDriver As Boolean) As String
        ' By default the stored Division string is returned unchanged, for example when
        ' UseMajorDriver is False or the Orgcodex is FM.
        Dim Driver As String = SettingsGlobal(0, EnumSettingsGlobal.Division).Str
        With ModInfo
            Select Case .Orgcodex
                Case EnumOrgcodex.UPCSR, EnumOrgcodex.UPCJR
                    If UseMajorDriver Then
                        ' Minor divisions map to their major one: a stored UPCSR_Intermediate with
                        ' UseMajorDriver returns "UPCSR_Experienced". Any other stored value is
                        ' returned as is.
                        Select Case DivisionFromString(SettingsGlobal(0, EnumSettingsGlobal.Division).Str)
                            Case EnumDivision.UPCSR_Intermediate
                                Driver = EnumDivision.UPCSR_Experienced.ToString
                            Case EnumDivision.UPCJR_Beginner
                                Driver = EnumDivision.UPCJR_Junior.ToString
                        End Select
                    End If
                Case EnumOrgcodex.FM
                Case EnumOrgcodex.CMA
                    ' For CMA the major driver is always "CMA", whatever division is stored.
                    If UseMajorDriver Then
                        Driver = EnumDivision.CMA.ToString
                    End If
            End Select
        End With
        Return Driver
    End Function

    Sub DriverAssign(Arg As String)
        ' Only CMA and UPC write the setting. For any other Orgcodex the call does nothing.
        Select Case ModInfo.Orgcodex
            Case EnumOrgcodex.CMA, EnumOrgcodex.UPCSR, EnumOrgcodex.UPCJR
                SettingsGlobal(0, EnumSettingsGlobal.Division).Str = Arg
        End Select
    End Sub

    Function DriverEdit(Driver As String) As String
        Dim Result As String = Driver
        ' An empty driver comes back empty. Otherwise everything through the first underscore is
        ' dropped: "UPCSR_Experienced" becomes "Experienced", and "A_B_C" becomes "B_C".
        Select Case Result
            Case ""
            Case Else
                If Result.Contains("_") Then
                    Result = Result.Substring(Result.IndexOf("_") + 1)
                End If
        End Select
        Return Result
    End Function

    Sub UpdateDriverImage(But As Button, AdjustLocation As Boolean)
        Dim Iml As ImageList
        ' FM and CMA use the wider image list. All others use 16x16.
        Select Case ModInfo.Orgcodex
            Case EnumOrgcodex.FM, EnumOrgcodex.CMA
                Iml = FrmBitmaps.Iml32x16
            Case Else
                Iml = FrmBitmaps.Iml16x16
        End Select

        Dim Imagex As String = String.Empty
        Dim Sub1 As String = String.Empty
        Select Case ModInfo.Orgcodex
            Case EnumOrgcodex.UPCSR, EnumOrgcodex.UPCJR
                Select Case ProgInfo.Id
                    Case EnumProgId.QuestionPro
                        ' QuestionPro under UPC shows both descriptions joined by "/" and leaves
                        ' Imagex empty, so the button gets text but no image key.
                        Select Case ModInfo.Orgcodex
                            Case EnumOrgcodex.UPCJR
                                Sub1 = DivisionDescrip(EnumDivision.UPCJR_Junior, False, False) + "/" + DivisionDescrip(EnumDivision.UPCJR_Beginner, False, False)
                            Case EnumOrgcodex.UPCSR
                                Sub1 = DivisionDescrip(EnumDivision.UPCSR_Experienced, False, False) + "/" + DivisionDescrip(EnumDivision.UPCSR_Intermediate, False, False)
                        End Select
                    Case Else
                        ' Other programs show the stored division's image, using the same
                        ' "Division" + name key the list view rows use, plus its description.
                        Imagex = "Division" + SettingsGlobal(0, EnumSettingsGlobal.Division).Str
                        Dim EnumDiv As EnumDivision = DivisionFromString(SettingsGlobal(0, EnumSettingsGlobal.Division).Str)
                        Sub1 = DivisionDescrip(EnumDiv, False, False)
                End Select
            Case EnumOrgcodex.CMA
                Imagex = "Division" + SettingsGlobal(0, EnumSettingsGlobal.Division).Str
                Sub1 = "Choose:"
        End Select
        Dim Sub2 As String = String.Empty
        Dim Sub3 As String = String.Empty
        With But
            ' When Orgcodex matches none of the cases above (for example FM or AG), Imagex and
            ' Sub1 both stay empty and the button is hidden.
            .Visible = Imagex <> "" Or Sub1 <> ""
            ' Sub2 and Sub3 are always empty here, so the text is just Sub1.
            .Text = Sub2 + Sub1 + Sub3
            .Image = ImageListGetImage(Iml, Imagex)
            If AdjustLocation Then
                ' Right-aligns the button inside its parent with a 16-pixel margin.
                .Left = But.Parent.Width - .Width - 16
            End If
        End With
    End Sub

    '--- Looks for an entry (phrase, definition, or sentence) in the current file with the given 
    '    Key (e.g., "KEY TEXT") within the Range, and returns the entries found.
    Function SearchKeyEntry(Range As StructRange, Key As String, EndingPunctuationMakesInvalid As Boolean, AdditionalPunctuationMakesInvalid As List(Of String), ShowProgress As Boolean) As List(Of StructEntry)
        ' The result stays empty if the key is empty, if any non-wildcard word has no word key, or
        ' if the concordance returns nothing.
        SearchKeyEntry = New List(Of StructEntry)

        ' Every path reaches the cursor reset at the end, because there is no early return.
        UpdateCursor(ShowProgress, Cursors.WaitCursor)

        '--- Setup
        Dim PossiblePunctuation As New List(Of String)
        ' Sentence-ending punctuation is always in the rejection set, and callers may add more.
        PossiblePunctuation.AddRange({".", "!", "?"})
        If AdditionalPunctuationMakesInvalid IsNot Nothing Then
            PossiblePunctuation.AddRange(AdditionalPunctuationMakesInvalid)
        End If
        Dim PunctuationWords As String() = PossiblePunctuation.ToArray

        '--- Step 1: Find all words
        Select Case ProgInfo.Id
            Case EnumProgId.ReferencePro
                ' ReferencePro drops asterisks, so its keys have no wildcards and may become
                ' empty.
                Key = Key.Replace("*", "")
        End Select
        If Key <> "" Then
            Dim WordxKeys() As Integer = Nothing
            Dim AllWordsFound As Boolean = True
            ' Parsed words start at index 1. A word containing "*" is skipped here, and any other
            ' word with WordxKey 0 ends the search.
            Dim ParseKey() As StructParse = ParseText(Key.ToUpper, True, 0, False, Key)
            For Spot As Integer = 1 To ParseKey.GetUpperBound(0)
                If Not ParseKey(Spot).Word.Contains("*") Then
                    If ParseKey(Spot).WordxKey = 0 Then
                        AllWordsFound = False
                        Exit For
                    End If
                    ' WordxKeys collects, in key order, the word keys of the non-wildcard words,
                    ' which ConcordDbread uses to narrow its candidates.
                    ReDim Preserve WordxKeys(ArrayMax(WordxKeys))
                    WordxKeys(WordxKeys.Length - 1) = ParseKey(Spot).WordxKey
                End If
            Next

            If AllWordsFound Then

                '--- Step 2: Cycle through the text looking for fragments
                '        that are within the key range and have the same set of 
                '        words in the key. For each such fragment found, compare it
                '        with the key, do not accept a fragment that contains punctuation
                '        (if so requested), and save the resulting entry.
                Dim VersePattern As String = Key
                ' Each asterisk becomes "%" in the pattern passed to ConcordDbread.
                VersePattern = StringReplaceAll(VersePattern, "*", "%")
                VersePattern = VersePattern.Trim

                Dim ConcordList() As StructConcord = ConcordDbread(Range, EnumSearchBy.VersePattern, WordxKeys, 0, VersePattern, False)

                If ConcordList IsNot Nothing Then
                    '--- Handle leading asterisks
                    Dim StartingAsterisks As Integer = 0
                    ' Leading asterisks are counted with spaces removed: "* * LORD" gives 2, so
                    ' each match's start is moved back two words.
                    If Key.Contains("*") Then
                        Dim KeyX = StringReplaceAll(Key, " ", "")
                        Do While KeyX.StartsWith("*")
                            StartingAsterisks += 1
                            KeyX = KeyX.Substring(1)
                        Loop
                    End If
                    '--- Loop through the verses in the ConcordList
                    Dim EntriesNbr As Integer = 0
                    For Each Concord As StructConcord In ConcordList

                        EntriesNbr += 1
                        UpdateProgress(ShowProgress, EntriesNbr, ConcordList.Length, "")
                        Dim EntryText As String = String.Empty
                        ' For a one-word key, the entry text comes straight from the word table
                        ' for the matched word key, with no re-parse of the verse.
                        If ParseKey.GetUpperBound(0) = 1 Then
                            EntryText = TextData.Wordxs(Concord.WordxKey).Word.Trim
                        Else
                            Dim RawTarget As String = String.Empty
                            Dim ParseTarget() As StructParse = ParseText(TextData.Verses(Concord.Location.Refx).Text, False, 0, False, RawTarget)
                            ' Matches too close to the start of a verse for the leading wildcards
                            ' are dropped: Wpos 2 with two leading asterisks gives 0, so it is
                            ' skipped.
                            Dim extendedStartingLocation As Integer = Concord.Location.Wpos - StartingAsterisks
                            If extendedStartingLocation > 0 Then

                                ' The verse is re-parsed from the raw position of the shifted
                                ' start word, so ParseTargetSub(1) lines up with ParseKey(1).
                                Dim RawTargetSub As String = RawTarget.ToUpper.
                                    Substring(ParseTarget(Concord.Location.Wpos - StartingAsterisks).PosiRaw)

                                Dim ParseTargetSub() As ModCommon.StructParse = ParseText(RawTargetSub, False, 0, False, "")

                                If ParseTargetSub.GetUpperBound(0) > 0 Then

                                    If EndingPunctuationMakesInvalid Then
                                        ' trimmedLength is the key's word count. A 3-word key
                                        ' starting at word 4 checks words 4 to 6, and any
                                        ' punctuation in them rejects the match.
                                        Dim trimmedLength As Integer = ParseKey.Length - 1
                                        Dim Substring As String = ParsesJoin(ParseTarget, _
                                            extendedStartingLocation, extendedStartingLocation + _
                                            trimmedLength - 1, True, False)
                                        If Not StringContainsAny(Substring, PunctuationWords) _
                                            Then
                                            EntryText = SearchKeyEntryCompare(ParseKey, ParseTargetSub)
                                        End If
                                    Else
                                        EntryText = SearchKeyEntryCompare(ParseKey, ParseTargetSub)
                                    End If
                                End If
                            End If
                        End If
                        ' A match that failed the comparison or the punctuation check leaves
                        ' EntryText empty and adds no entry.
                        If EntryText <> "" Then
                            Dim Entry As New StructEntry
                            Entry.Text = EntryText
                            ' Each entry has one location: the shifted start word, with Wlen equal
                            ' to the number of key words.
                            ReDim Entry.Locations(0)
                            Entry.Locations(0).Refx = Concord.Location.Refx
                            Entry.Locations(0).Wpos = Concord.Location.Wpos - StartingAsterisks
                            Entry.Locations(0).Wlen = ParseKey.GetUpperBound(0)
                            SearchKeyEntry.Add(Entry)
                        End If
                    Next
                    ' Progress is reset only when the concordance returned rows.
                    UpdateProgress(ShowProgress, 0, 0, "")
                End If
            End If
        End If

        '--- Results
        UpdateCursor(ShowProgress, Cursors.Default)
    End Function

    '--- This is a helper routine to perform the comparison. 
    '   
    '    ParseKey() - the parsed key
    '    ParseTarget() - the parsed portion of the verse text following the start of the VersePattern match
    '        
    Private Function SearchKeyEntryCompare(ByRef ParseKey() As StructParse, ByRef ParseTarget() As StructParse) As String
        '--- Parse the target text and see if it applies
        SearchKeyEntryCompare = String.Empty
        ' If the target has fewer words than the key, the result is empty.
        If ParseKey.GetUpperBound(0) <= ParseTarget.GetUpperBound(0) Then
            ' A lone "*" matches any word. "*ING" matches a target ending in ING, and "LOV*"
            ' matches a target starting with LOV. Any other key word must equal the target word
            ' exactly.
            For Spot As Integer = 1 To ParseKey.GetUpperBound(0)
                Select Case True
                    Case ParseKey(Spot).Word = "*"
                        'Do nothing
                    Case ParseKey(Spot).Word.Substring(0, 1) = "*" _
                            AndAlso ParseKey(Spot).Word.Substring(1) = _
                            FixSubstring(ParseTarget(Spot).Word, ParseTarget(Spot).Word.Length - _
                            ParseKey(Spot).Word.Length + 1, 999)
                        'Do nothing
                    Case ParseKey(Spot).Word.Substring(ParseKey(Spot).Word.Length - 1) = "*" _
                            AndAlso ParseTarget(Spot).Word.Length >= ParseKey(Spot).Word.Length - 1 _
                            AndAlso ParseKey(Spot).Word.Substring(0, ParseKey(Spot).Word.Length - 1) _
                            = ParseTarget(Spot).Word.Substring(0, ParseKey(Spot).Word.Length - 1)
                        'Do nothing
                    Case ParseKey(Spot).Word <> ParseTarget(Spot).Word
                        ' On a mismatch the partial text is cleared, and the loop exits before
                        ' this word is appended.
                        SearchKeyEntryCompare = String.Empty
                        Exit For
                End Select
                ' The target's words, not the key's, build the result: "LOV* GOD" against "LOVED
                ' GOD ..." gives "LOVED GOD".
                SearchKeyEntryCompare += ParseTarget(Spot).Word + " "
            Next
        End If
        SearchKeyEntryCompare = SearchKeyEntryCompare.Trim
    End Function

    '--- Looks for a fragment in the current text
    '    that matches ARG
    '    Return TRUE if that fragment is found
    Function VerseFragmentExists(Range As StructRange, Arg As String) As Boolean
        ' The verses are checked in the order RangeRefxs returns them, and the search stops at the
        ' first hit.
        Dim Refxs As Integer() = RangeRefxs(Range, True)
        For Each Refx As Integer In Refxs
            '--- See if there's at least one space before ARG and after ARG
            Dim SearchArg As String = " " + TextData.Verses(Refx).Raw.ToUpper + " "
            If SearchArg.Contains(" " + Arg.ToUpper + " ") Then
                Return True
            End If
        Next
        Return False
    End Function

    '--- Returns a list of keywordxs in a verse
    Public Function KeywordxsInVerse(Refx As Integer) As List(Of Integer)
        KeywordxsInVerse = New List(Of Integer)

        ' A custom range with equal low and high covers just this one verse.
        Dim Range As StructRange = New StructRange With {.Type = EnumRangeType.Custom, .CustomRefxLow = Refx, .CustomRefxHigh = Refx}
        Dim Concordx As ModSt.StructConcord() = ConcordDbread(Range, EnumSearchBy.WordxPattern, -1,
            "WordxKeyword>0", False)
        If Concordx IsNot Nothing Then
            For Each Item In Concordx
                ' One entry is added per concordance row returned, in the order the rows come
                ' back.
                KeywordxsInVerse.Add(Item.WordxKey)
            Next
        End If
    End Function

    '--- Generates a passage from the verses RefxLow through RefxHigh
    Function PassageFromRefx(RefxLow As Integer, RefxHigh As Integer, AddVerseNbr As Boolean) As String
        PassageFromRefx = String.Empty
        ' The range is inclusive, and low above high gives an empty string. Verses are joined by
        ' single spaces, each optionally preceded by "[number] ".
        For Refx As Integer = RefxLow To RefxHigh
            If PassageFromRefx <> "" Then
                PassageFromRefx += " "
            End If
            If AddVerseNbr Then
                PassageFromRefx += "[" + RefxFormat(Refx, 0, EnumRefStyle.VerseNbr) + "] "
            End If
            PassageFromRefx += TextData.Verses(Refx).Text
        Next
    End Function

    '--- Get the repeated words occurring successively in ARG. The result
    '    contains just one entry for each word.
    Function FindRepeated(Arg As String) As List(Of String)
        FindRepeated = New List(Of String)
        Dim Parse() As StructParse = ParseGeneric(Arg, 0, False, "")
        For Wpos As Integer = 2 To Parse.GetUpperBound(0)
            ' A pair counts when two neighbours match ignoring case, only whitespace separates
            ' them, and the first is not all upper case. "the The" adds "The", and "THE THE" adds
            ' nothing. A word is added once for each qualifying pair.
            If Parse(Wpos).Word.ToUpper = Parse(Wpos - 1).Word.ToUpper _
                    And Parse(Wpos - 1).Aft.Trim = "" _
                    And Parse(Wpos - 1).Word <> Parse(Wpos - 1).Word.ToUpper Then
                FindRepeated.Add(Parse(Wpos).Word)
            End If
        Next
    End Function

    Function WordsFindRepeated() As List(Of String)
        UpdateMessage(True, "Find Repeated", False)
        WordsFindRepeated = New List(Of String)
        Dim WordComboList As New List(Of String)
        ' Verses are read from index 1. Text is upper-cased first, so the comparison ignores case.
        For Refx As Integer = 1 To TextData.Verses.GetUpperBound(0)
            Dim Parse() As StructParse = ParseGeneric(TextData.Verses(Refx).Text.ToUpper, 0, False, "")
            For Wpos As Integer = 2 To Parse.GetUpperBound(0)
                If Parse(Wpos).Word = Parse(Wpos - 1).Word Then
                    Dim WordCombo As String = Parse(Wpos).Word + " " + Parse(Wpos).Word
                    ' Each distinct doubled word is listed once, tagged with the first verse where
                    ' it appears, as a quoted "ref","WORD WORD" line. The list is sorted as plain
                    ' strings at the end.
                    If Not WordComboList.Contains(WordCombo) Then
                        WordComboList.Add(WordCombo)
                        WordsFindRepeated.Add(Quotes(TextData.Verses(Refx).Ref) + "," +
                            Quotes(WordCombo))
                    End If
                End If
            Next
        Next
        WordsFindRepeated.Sort()
        UpdateMessage(True, "", False)
    End Function

    '--- This identifies verses having three different words with ENDING
    Function WordsFindTriples(Ending As String) As List(Of String)
        UpdateMessage(True, "Find Triples", False)
        WordsFindTriples = New List(Of String)
        For Refx As Integer = 1 To TextData.Verses.GetUpperBound(0)
            Dim WordList As New List(Of String)
            Dim Parse() As StructParse = ParseGeneric(TextData.Verses(Refx).Text.ToUpper, 0, False, "")
            For Wpos As Integer = 1 To Parse.GetUpperBound(0)
                ' The text is upper-cased, so Ending must be upper case to match. Common words and
                ' repeats are left out of WordList.
                If Not IsCommonWord(Parse(Wpos).Word) Then
                    If Parse(Wpos).Word.EndsWith(Ending) Then
                        If Not WordList.Contains(Parse(Wpos).Word) Then
                            WordList.Add(Parse(Wpos).Word)
                        End If
                    End If
                End If
            Next
            ' Only verses with exactly three distinct qualifying words are listed, for example
            ' "LOVING+GIVING+LIVING". A verse with four is skipped.
            If WordList.Count = 3 Then
                WordsFindTriples.Add(Join(WordList.ToArray, "+"))
            End If
        Next
        WordsFindTriples.Sort()
        UpdateMessage(True, "", False)
    End Function

    '--- This identifies words that occur in exactly two chapters
    Function WordsFindTwoChapters() As List(Of String)
        UpdateMessage(True, "Find Two Chapters", False)
        WordsFindTwoChapters = New List(Of String)
        For Wordx As Integer = 1 To TextData.Wordxs.Length - 1
            UpdateProgress(True, Wordx, TextData.Wordxs.Length, "")
            ' Only words occurring more than twice are examined. Their distinct chapter labels are
            ' collected across every concordance row.
            If TextData.Wordxs(Wordx).Occurs > 2 Then
                Dim ChapterList As New List(Of String)
                Dim Concord() As StructConcord = ConcordDbread(Nothing, EnumSearchBy.WordxKey, Wordx, "", False)
                For Each Item As StructConcord In Concord
                    Dim Chapter As String = TextData.Chapters(TextData.Verses(Item.Location.Refx).ChapterKey).Mini
                    If Not ChapterList.Contains(Chapter) Then
                        ChapterList.Add(Chapter)
                    End If
                Next
                ' Each kept word produces a quoted line: word, occurrence count, then the two
                ' chapters in the order they were found.
                If ChapterList.Count = 2 Then
                    WordsFindTwoChapters.Add(Quotes(TextData.Wordxs(Wordx).Word) + "," +
                        Quotes(TextData.Wordxs(Wordx).Occurs.ToString) + "," +
                        Quotes(ChapterList(0)) + "," +
                        Quotes(ChapterList(1)))
                End If
            End If
        Next
        UpdateProgress(True, 0, 0, "")
        UpdateMessage(True, "", False)
    End Function

    '--- Find the set of homophones
    Function WordsFindHomophones() As List(Of String)
        UpdateMessage(True, "Find Homophones", False)
        WordsFindHomophones = New List(Of String)
        Dim Lines As String() = My.Computer.FileSystem.ReadAllText("C:\Users\Jordan\Documents\Data Projects\Data\Words\Homophone" + ExtWithDot(EnumExt.txt)).Split(
            New String() {vbCrLf}, StringSplitOptions.RemoveEmptyEntries)
        For Each Line In Lines
            '--- Get the list of words that are in TextData.Wordxs
            Dim WordList As New List(Of String)
            ' Each input line is one slash-separated group of homophones. Empty lines and empty
            ' parts are skipped.
            Dim Subs As String() = Line.Split(New String() {"/"}, StringSplitOptions.RemoveEmptyEntries)
            For Each Sub1 In Subs
                Dim Wordx As Integer = WordWordx(Sub1)
                If Wordx > 0 Then
                    WordList.Add(Sub1)
                End If
            Next
            '--- Keep the list if more than one of its words is in the text
            If WordList.Count > 1 Then
                WordsFindHomophones.Add(Quotes(Join(WordList.ToArray, ",")))
            End If
        Next
        UpdateProgress(True, 0, 0, "")
        UpdateMessage(True, "", False)
    End Function

    Function WordsAreWordWithinWord(Word1 As String, Word2 As String) As Boolean
        ' The match is a case-sensitive substring test, so "ME" within "HOME" returns True.
        ' Otherwise the default False is returned.
        If Word2.Contains(Word1) Then
            Return True
        End If
    End Function

    '--- See whether two words are the same except for one letter
    '    NOTE: this is a helper function for WordsFindOneLetterDifferent.
    Function WordsAreOneLetterDifferent(Word1 As String, Word2 As String) As Boolean
        ' Positions are compared one by one, so only same-length words qualify. "CAT"/"CUT" is
        ' True, identical words give False, and "CAT"/"ACT" differs in two places and gives False.
        If Word1.Length = Word2.Length Then
            Dim SameCount = 0
            For Pos As Integer = 0 To Word1.Length - 1
                If Word2.Substring(Pos, 1) = Word1.Substring(Pos, 1) Then
                    SameCount += 1
                End If
            Next
            If SameCount = Word1.Length - 1 Then
                Return True
            End If
        End If
    End Function

    '--- Are the two words anagrams (i.e., have the same letters)?
    '    NOTE: I apply Val() so that numbers are not treated as anagrams.
    '          I also ignore common words ("A", "THAT", "I") as eligible targets.
    Function WordsAreAnagrams(LeadWord As String, TargWord As String) As Boolean
        ' The apostrophe test applies only to LeadWord. Identical words and words of different
        ' length are never anagrams.
        If Val(LeadWord) = 0 And Not IsCommonWord(LeadWord) And Not LeadWord.Contains("'") Then
            If Val(TargWord) = 0 And Not IsCommonWord(TargWord) Then
                If LeadWord <> TargWord And LeadWord.Length = TargWord.Length Then
                    Dim SameCount As Integer = 0
                    For Each Letter In LeadWord
                        ' Each found letter is replaced with "@" in the local TargWord, so
                        ' repeated letters need repeated matches. "AAB" against "ABB" fails on the
                        ' second A.
                        Dim Pos As Integer = TargWord.IndexOf(Letter)
                        If Pos >= 0 Then
                            '--- Blank out the letter found so we don't match it again next time
                            TargWord = MidEquals(TargWord, Pos, 1, "@")
                            SameCount += 1
                        Else
                            Exit For
                        End If
                    Next
                    If SameCount = LeadWord.Length Then
                        Return True
                    End If
                End If
            End If
        End If
    End Function

    '--- Get the list of restricted words (including all words leading up to a restricted word)
    '    for Refx. Note that WordLists() is an array of {"RefMaxi=words separated by ~", ...}
    '    For example, WordLists could be ("04001001=YOU ARE SAID~THE BOOK OF~JESUS CHRIST",
    '        "04001002=ABRAHAM BEGOT").
    '    
    Function OldVersionGetRestrictedWordsForRefx(WordLists() As String, Refx As Integer) As List(Of String)
        OldVersionGetRestrictedWordsForRefx = New List(Of String)
        If WordLists IsNot Nothing Then
            ' The lookup compares the Maxi-formatted reference with the part before "=". Only the
            ' first matching entry is used, and an empty word list after "=" adds nothing.
            Dim RefMaxi As String = RefxFormat(Refx, 0, EnumRefStyle.Maxi)
            For Each Item In WordLists
                Dim Subs() As String = Item.Split("=")
                If Subs(0) = RefMaxi Then
                    If Subs(1) <> "" Then
                        OldVersionGetRestrictedWordsForRefx.AddRange(Subs(1).Split("~"))
                    End If
                    Exit For
                End If
            Next
        End If
    End Function

    '--- See whether the words in WORDS exist in ARG. For example, "ME" would exist in "HELP ME, GOD".
    '    NOTE: I perform an exact-match algorithm. For mini's, Interpret has a special algorithm.
    Function OldVersionRestrictedWordsCheck(Words As List(Of String), Arg As String) As List(Of ModPhrase.StructPhrase)
        OldVersionRestrictedWordsCheck = New List(Of ModPhrase.StructPhrase)
        Dim Parse() As StructParse = ParseGeneric(Arg, 0, False, "")
        If Parse IsNot Nothing Then
            For Wpos As Integer = 1 To Parse.Length - 1
                ' Each parsed word is matched exactly, case included, against whole entries of
                ' Words. Each hit becomes a one-word phrase carrying its word position, character
                ' position and length.
                Dim Spot As Integer = Words.IndexOf(Parse(Wpos).Word)
                If Spot >= 0 Then
                    Dim Phrase As New ModPhrase.StructPhrase
                    With Phrase
                        .Wpos = Wpos
                        .Wlen = 1
                        .Posi = Parse(Wpos).Posi
                        .Length = Parse(Wpos).Word.Length
                        .Text = Parse(Wpos).Word
                    End With
                    OldVersionRestrictedWordsCheck.Add(Phrase)
                End If
            Next
        End If
    End Function

End Module
