
' Turns list-kind values (EnumListid) into display titles, joined descriptions and image keys, and
' fills ListViewEx controls with a checkable picker of list kinds and an index of entries. It also
' finds which list kinds hold a word at a verse and provides word and phrase search helpers.
' ListidTitle is the base for ListidDescrip, ListidToDescrip and ListidSellist, and
' ModInfo.Orgcodex decides several of its titles and image-key suffixes. ListidSellist stores each
' enum value in an item's Tag, with -1 marking the "All" row, and ListidFromLsv reads those tags
' back. ListidIndexCols must build the columns before ListidIndexData fills cells by column name.
' The search helpers form a chain: PhraseIsIn calls IndexOfWords, which calls IndexOfWord, which
' calls IndexOfRawwords, while TargetIsIn and WposOfWord wrap PhraseIsIn.
Partial Module ModSt

    ''' <summary>
    ''' Returns the display title for one list kind, and an empty string for any value no Case
    ''' matches. Several titles change with ModInfo.Orgcodex, and Formal matters only for
    ''' ProperPlaces (under VGT and VGT_1) and ProperGroups.
    ''' </summary>
    Public Function ListidTitle(ByVal Listid As EnumListid, ByVal Formal As Boolean) As String
        ListidTitle = String.Empty
        Select Case Listid
            Case EnumListid.None : ListidTitle = "None"

            ' Keywords1Heading shares the Keywords title, so a heading and its list read alike.
            Case EnumListid.Keywords, EnumListid.Keywords1Heading
                Select Case ModInfo.Orgcodex
                    Case EnumOrgcodex.VGT, EnumOrgcodex.VGT_1
                        ListidTitle = "Once & Twice Used Words"
                    Case EnumOrgcodex.VGM, EnumOrgcodex.VGL
                        ListidTitle = "1x, 2x, 3x Words"
                    Case Else
                        ListidTitle = "Keywords"
                End Select
            Case EnumListid.Keywords1
                Select Case ModInfo.Orgcodex
                    Case EnumOrgcodex.VGT, EnumOrgcodex.VGT_1
                        ListidTitle = "Once Used Words"
                    Case EnumOrgcodex.AG
                        ListidTitle = "Unique Words"
                    Case EnumOrgcodex.CMA
                        ListidTitle = "Keywords"
                    Case Else
                        ListidTitle = "1x Words"
                End Select
            Case EnumListid.Keywords2
                Select Case ModInfo.Orgcodex
                    Case EnumOrgcodex.VGT, EnumOrgcodex.VGT_1
                        ListidTitle = "Twice Used Words"
                    Case EnumOrgcodex.AG
                        ListidTitle = "Word Pairs"
                    Case Else
                        ListidTitle = "2x Words"
                End Select
            Case EnumListid.Keywords3 : ListidTitle = "3x Words"
            Case EnumListid.Keywords4 : ListidTitle = "4x Words"

            Case EnumListid.WordPhrase2 : ListidTitle = "2-Word Phrases"
            Case EnumListid.WordPhrase3 : ListidTitle = "3-Word Phrases"

            Case EnumListid.Uniques : ListidTitle = "Uniques"
            Case EnumListid.Pairs : ListidTitle = "Pairs"
            Case EnumListid.Phrases : ListidTitle = "Phrases"
            Case EnumListid.BackToBacks : ListidTitle = "Back-to-Back Keywords"
            ' AndOrPairs and Pairs both show "Pairs", just as NumbersAll and Numbers below both
            ' show "Numbers", so a title alone cannot tell these kinds apart.
            Case EnumListid.AndOrPairs : ListidTitle = "Pairs"

            Case EnumListid.WordWithinWord : ListidTitle = "Word-Within-Word"
            Case EnumListid.WordsOneLetterDifferent : ListidTitle = "Words That Differ By 1 Letter"
            Case EnumListid.Anagrams : ListidTitle = "Anagrams"
            Case EnumListid.DropLetter : ListidTitle = "Drop a Letter"
            Case EnumListid.AddLetter : ListidTitle = "Add a Letter"
            Case EnumListid.WordLadder : ListidTitle = "Word Ladder"
            Case EnumListid.Parentheticals : ListidTitle = "Parentheticals"
            Case EnumListid.Exclamations : ListidTitle = "Exclamations"
            Case EnumListid.Questions : ListidTitle = "Questions"

            Case EnumListid.OldTestaments : ListidTitle = "Old Testament Scriptures"
            Case EnumListid.OldTestamentsByBook : ListidTitle = "Old Testament Scriptures by Book"

            Case EnumListid.Details : ListidTitle = "Details"
            Case EnumListid.Sections : ListidTitle = "Sections"
            Case EnumListid.NumbersAll : ListidTitle = "Numbers"
            Case EnumListid.Numbers : ListidTitle = "Numbers"
            Case EnumListid.Ordinals : ListidTitle = "Ordinals"

            Case EnumListid.Alliterations : ListidTitle = "Alliterations"
            Case EnumListid.Possessives : ListidTitle = "Possessives"

            Case EnumListid.Propers : ListidTitle = "Proper Names, Groups, Places"
            Case EnumListid.ProperPeople
                Select Case ModInfo.Orgcodex
                    Case EnumOrgcodex.VGT, EnumOrgcodex.VGT_1
                        ListidTitle = "Proper Named People"
                    Case EnumOrgcodex.AG
                        ListidTitle = "Individuals"
                    Case EnumOrgcodex.VGM, EnumOrgcodex.VGL
                        ListidTitle = "Proper Names"
                    Case Else
                        ListidTitle = "People"
                End Select
            Case EnumListid.ProperPlaces
                Select Case ModInfo.Orgcodex
                    Case EnumOrgcodex.VGT, EnumOrgcodex.VGT_1
                        If Formal Then
                            ListidTitle = "Proper Named Places"
                        Else
                            ListidTitle = "Places"
                        End If
                    Case EnumOrgcodex.AG
                        ListidTitle = "Geographical Locations"
                    Case EnumOrgcodex.VGM, EnumOrgcodex.VGL
                        ListidTitle = "Geo Locations"
                    Case Else
                        ListidTitle = "Places"
                End Select
            Case EnumListid.ProperGroups
                If Formal Then
                    ListidTitle = "Proper Named Groups"
                Else
                    ListidTitle = "Groups"
                End If
            Case EnumListid.Divine : ListidTitle = "Divine"

            Case EnumListid.BodyParts : ListidTitle = "Body Parts"
            Case EnumListid.Animals : ListidTitle = "Animals"
            Case EnumListid.Foods : ListidTitle = "Foods"
            Case EnumListid.Colors : ListidTitle = "Colors"

            Case EnumListid.Verse : ListidTitle = "Verses"
            ' This is the only title built by another function, so it can vary at run time.
            Case EnumListid.MemoryDots : ListidTitle = VerbiageForMemoryVerse()

            Case EnumListid.Concordance : ListidTitle = "Concordance"
            Case EnumListid.KeywordsChapter : ListidTitle = "Keywords Unique to Chapter"

            Case EnumListid.PutTogetherCommonPhrase : ListidTitle = "Common Phrases"
            Case EnumListid.PutTogetherNonsensePhrase : ListidTitle = "Nonsense Phrases"

            Case EnumListid.BeginWith : ListidTitle = "Words that Begin with"
            Case EnumListid.EndWith : ListidTitle = "Words that End with"
            Case EnumListid.Contain : ListidTitle = "Words that Contain"

            Case EnumListid.ChapterId : ListidTitle = "Chapter ID"

            Case EnumListid.FromSectionSame : ListidTitle = "From the section"
            Case EnumListid.FromSectionDifferent : ListidTitle = "From the sections"
            Case EnumListid.Mystery : ListidTitle = "Mystery!"
        End Select
    End Function

    ''' <summary>
    ''' The full joined text is built with formal titles before the count check, so an empty or
    ''' Nothing list gives "", two kinds give for example "Keywords, Pairs", and five or more give
    ''' "Various".
    ''' </summary>
    Public Function ListidToDescrip(ByVal Listids As List(Of EnumListid)) As String
        ListidToDescrip = ListidDescrip(Listids, True)
        ' This goes by the number of list kinds, so a title that itself holds commas, like
        ' "1x, 2x, 3x Words", counts as one title.
        If Listids IsNot Nothing AndAlso Listids.Count > 4 Then ListidToDescrip = "Various"
    End Function

    ''' <summary>
    ''' Wraps one value in a list so that single and multiple kinds share one joining path.
    ''' </summary>
    Public Function ListidDescrip(ByVal Listid As EnumListid, ByVal Formal As Boolean) As String
        Dim Listids As New List(Of EnumListid)
        Listids.Add(Listid)
        ListidDescrip = ListidDescrip(Listids, Formal)
    End Function

    ''' <summary>
    ''' Joins the titles in list order with ", ", so the Keywords2 and Anagrams kinds under a
    ''' default Orgcodex give "2x Words, Anagrams".
    ''' </summary>
    Public Function ListidDescrip(ByVal Listids As List(Of EnumListid), ByVal Formal As Boolean) As String
        ListidDescrip = String.Empty
        If Listids IsNot Nothing AndAlso Listids.Count > 0 Then
            For Each Listid In Listids
                ' The separator is added only once some text exists, so unmatched kinds at the
                ' front, whose titles are empty, leave no leading comma.
                If ListidDescrip <> "" Then ListidDescrip &= ", "
                ListidDescrip &= ListidTitle(Listid, Formal)
            Next
        End If
    End Function

    ''' <summary>
    ''' The key is ColNameListid plus the enum name, for example ColNameListid &amp; "Keywords2",
    ''' and under VGM or VGL the Keywords to Keywords3 kinds get "_VGM" or "_VGL" appended, while
    ''' Keywords4 never does.
    ''' </summary>
    Public Function ListidImageKey(ByVal Listid As EnumListid) As String
        Dim SuffixText As String = String.Empty
        Select Case ModInfo.Orgcodex
            Case EnumOrgcodex.VGM, EnumOrgcodex.VGL
                Select Case Listid
                    Case EnumListid.Keywords, EnumListid.Keywords1, EnumListid.Keywords2, EnumListid.Keywords3
                        SuffixText = "_" & ModInfo.Orgcodex.ToString
                End Select
        End Select
        ListidImageKey = ColNameListid & Listid.ToString & SuffixText
    End Function

    ''' <summary>
    ''' Builds a one-column checkable picker of list kinds with icons taken from ListidImageKey.
    ''' Selx is an item index, so when AllFlag adds the "All" row the first kind sits at index 1.
    ''' </summary>
    Public Sub ListidSellist(ByVal LsvEx As ListViewEx, ByVal Listids As List(Of EnumListid), ByVal Selx As Integer, ByVal AllFlag As Boolean)
        Dim Lsx As ListViewItem

        LsvEx.SmallImageList = FrmBitmaps.Iml16x16
        LsvEx.HideSelection = True
        LsvColAdd(LsvEx, ColNameListid, "", 0, HorizontalAlignment.Left, -1, True)
        LsvColWidth(LsvEx, 0, True)

        ' The "All" row is always item 0 with Tag -1, which is how ListidFromLsv recognises it and
        ' leaves it out of the result.
        If AllFlag Then
            Lsx = LsvItemAdd(LsvEx, False, "")
            With Lsx
                .Text = "All"
                .Tag = -1
            End With
        End If

        For Each Listid In Listids
            Lsx = LsvItemAdd(LsvEx, False, "")
            LsvSubitem(Lsx, ColNameListid, ListidTitle(Listid, True), ImageListGetIndex(LsvEx.SmallImageList, ListidImageKey(Listid)))
            ' The enum value itself is kept in Tag, and ListidFromLsv turns it back into an
            ' EnumListid with Val.
            Lsx.Tag = Listid
        Next

        LsvEx.Initialized = True

        ' A negative Selx leaves every box unchecked.
        If Selx >= 0 Then LsvEx.Items(Selx).Checked = True
    End Sub

    ''' <summary>
    ''' Rebuilds the index columns, which are Image, Entry and then reference columns, each with a
    ''' hidden width-0 SortX partner holding a sortable key. ListidIndexData fills cells by these
    ''' column names, so this must run first.
    ''' </summary>
    Public Sub ListidIndexCols(ByVal LsvEx As ListViewEx, ByVal TempKeywordOccursHiliteLimit As Integer)
        LsvEx.SmallImageList = FrmBitmaps.Iml16x16
        LsvEx.Columns.Clear()
        LsvColAdd(LsvEx, "Image", "", 21, HorizontalAlignment.Left, "", True)
        LsvColAdd(LsvEx, "Entry", "", 0, HorizontalAlignment.Left, "", False)
        ' With a limit of 3 this adds ColNameRef & "0" with its SortX partner, then "1" and "2"
        ' likewise, giving one visible column per location up to the limit.
        If TempKeywordOccursHiliteLimit > 0 Then
            For I = 0 To TempKeywordOccursHiliteLimit - 1
                LsvColAdd(LsvEx, ColNameRef & I.ToString, "", 65, HorizontalAlignment.Left, "", False)
                LsvColAdd(LsvEx, ColNameRef & I.ToString & ColNameSortX, "", 0, HorizontalAlignment.Left, "", False)
            Next
        Else
            LsvColAdd(LsvEx, ColNameRef, "", 75, HorizontalAlignment.Left, "", False) 'ONLY 1 PER ENTRY
            LsvColAdd(LsvEx, ColNameRefSortX, "", 0, HorizontalAlignment.Left, "", False)
        End If

        LsvColWidth(LsvEx, "Entry", True)
    End Sub

    ''' <summary>
    ''' Fills the index with one row per distinct entry, with an icon, the text, the references and
    ''' sort keys for its locations. Each entry needs at least Locations(0), which is read for every
    ''' entry.
    ''' </summary>
    Public Sub ListidIndexData(ByVal LsvEx As ListViewEx, ByVal Entrys() As StructEntry, ByVal Selx As Integer)
        Dim Lsx As ListViewItem

        LsvEx.FindForm.Cursor = Cursors.WaitCursor

        ' Window redraw stays frozen while rows are added and is released with IntPtr.Zero at the
        ' end, and the wait cursor is likewise reset there.
        Dll.LockWindowUpdate(LsvEx.Handle)

        LsvEx.Items.Clear()
        ' Turning sorting off keeps rows in array order, which the duplicate check below relies
        ' on.
        LsvEx.Sorting = SortOrder.None

        If Entrys IsNot Nothing Then
            Dim EntryOld As String = String.Empty
            Dim WposOld As Integer
            Dim ListidOld As EnumListid
            For I = 0 To Entrys.Length - 1
                UpdateProgress(True, I, Entrys.Length - 1, "")
                ' Only an entry that repeats the previous added row's text, first Wpos and Listid
                ' is skipped, so duplicates must sit next to each other. The first entry is
                ' skipped only if its text is empty, its first Wpos is 0 and its Listid is the
                ' enum's zero value.
                If Entrys(I).Text <> EntryOld Or Entrys(I).Locations(0).Wpos <> WposOld Or Entrys(I).Listid <> ListidOld Then
                    Lsx = LsvItemAdd(LsvEx, False, "")
                    With Lsx
                        LsvSubitem(Lsx, "Image", "", ListidImageKey(Entrys(I).Listid))
                        LsvSubitem(Lsx, "Entry", Entrys(I).Text, "")

                        Dim BackColor As Color = Color.Black
                        For Each HeaderColumn As ColumnHeader In LsvEx.Columns
                            ' Case order matters because a SortX column name also starts with
                            ' ColNameRef. If the generic StartsWith case came first, a column like
                            ' "Ref0SortX" would be filled with a reference, since Val reads
                            ' "0SortX" as 0.
                            Select Case True
                                Case HeaderColumn.Name = ColNameRef
                                    Lsx.SubItems(HeaderColumn.Name).Text = TextData.Verses(Entrys(I).Locations(0).Refx).Ref
                                Case HeaderColumn.Name = ColNameRefSortX
                                    ' Zero-padded parts make text order match numeric order, so
                                    ' Refx 12, Wpos 3 and Wlen 1 give "0012.0003.0001", which
                                    ' sorts before "0012.0010.0001".
                                    Lsx.SubItems(HeaderColumn.Name).Text = Entrys(I).Locations(0).Refx.ToString("0000") & "." & Entrys(I).Locations(0).Wpos.ToString("0000") & "." & Entrys(I).Locations(0).Wlen.ToString("0000")
                                Case HeaderColumn.Name.StartsWith(ColNameRef) And HeaderColumn.Name.EndsWith(ColNameSortX)
                                    ' The index is the text between the prefix and the SortX
                                    ' suffix, so "Ref2SortX" gives 2, and a location index past
                                    ' the entry's upper bound leaves the cell blank.
                                    Dim J As Integer = Val(HeaderColumn.Name.Substring(ColNameRef.Length, HeaderColumn.Name.Length - ColNameRef.Length - ColNameSortX.Length))
                                    If J <= Entrys(I).Locations.GetUpperBound(0) Then
                                        Lsx.SubItems(HeaderColumn.Name).Text = Entrys(I).Locations(J).Refx.ToString("0000") & "." & Entrys(I).Locations(J).Wpos.ToString("0000") & "." & Entrys(I).Locations(J).Wlen.ToString("0000")
                                    End If
                                Case HeaderColumn.Name.StartsWith(ColNameRef)
                                    ' Everything after "Ref" is read as the index, so "Ref3"
                                    ' gives 3 and "Ref12" gives 12.
                                    Dim J As Integer = Val(HeaderColumn.Name.Substring(ColNameRef.Length))
                                    If J <= Entrys(I).Locations.GetUpperBound(0) Then
                                        Lsx.SubItems(HeaderColumn.Name).Text = TextData.Verses(Entrys(I).Locations(J).Refx).Ref
                                        ' The row color comes from the entry's occurrence count
                                        ' and is set only in multi-column mode, so single-column
                                        ' rows stay black.
                                        BackColor = SettingsColors(0, Entrys(I).Occurs).Color
                                    End If
                            End Select
                        Next

                        Lsx.ForeColor = BackColor
                        ' The array index is stored rather than the row index, because skipped
                        ' duplicates make the two differ.
                        Lsx.Tag = I.ToString

                    End With

                    ListidOld = Entrys(I).Listid
                    WposOld = Entrys(I).Locations(0).Wpos
                    EntryOld = Entrys(I).Text
                End If
            Next I
            ' Resets the progress display once the loop ends.
            UpdateProgress(True, 0, 0, "")

            ' Selx counts visible rows after duplicates are removed, not array positions.
            If Selx >= 0 Then LsvEx.Items(Selx).Selected = True

        End If

        Dll.LockWindowUpdate(IntPtr.Zero)

        LsvEx.FindForm.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Returns True as soon as any value appears in both lists, and False, the function default,
    ''' when none match or either list is empty. Both sides go through the same string conversion,
    ''' so equal enum values give equal strings.
    ''' </summary>
    Public Function ListsContainsAny(ByVal Targets As List(Of EnumListid), ByVal Checks As List(Of EnumListid)) As Boolean
        For Each Target In Targets
            Dim Targetx As String = Target
            For Each Check In Checks
                Dim Checkx As String = Check
                If Targetx = Checkx Then Return True
            Next
        Next
    End Function

    ''' <summary>
    ''' Limits the range to the single verse Refx, reads matching entries in chronological order and
    ''' returns the list kind of each one, keeping repeats. The result is an empty list when nothing
    ''' is found.
    ''' </summary>
    Public Function ListidsFind(ByVal Key As String, ByVal WordxKey As Integer, ByVal Refx As Integer, ByVal Wpos As Integer, ByVal WposMustStartEntry As Boolean) As List(Of EnumListid)
        Dim Listids As New List(Of EnumListid)
        Dim Range As StructRange = RangeSqlInit()

        With Range
            .Type = EnumRangeType.Custom
            .CustomRefxLow = Refx
            .CustomRefxHigh = Refx
        End With

        ' A positive WordxKey replaces the passed Key with that word's text.
        If WordxKey > 0 Then Key = TextData.Wordxs(WordxKey).Word

        Dim Entrys() As StructEntry = ManlistDbread(Range, Nothing, EnumSortOrder.Chrono, Wpos, 0, 0, Key, False, WposMustStartEntry, False, False, False)

        If Entrys IsNot Nothing Then
            For Each Entry As StructEntry In Entrys
                Listids.Add(Entry.Listid)
            Next
        End If

        Return Listids
    End Function

    ''' <summary>
    ''' Collects the list kinds of checked rows in row order, leaving out the -1 "All" tag.
    ''' </summary>
    Public Function ListidFromLsv(ByVal Lsv As ListView) As List(Of EnumListid)
        Dim All As Boolean
        Dim Listid As EnumListid
        Dim Listids As New List(Of EnumListid)

        For Each Lsx As ListViewItem In Lsv.Items
            ' Once the "All" row at index 0 is checked, All stays True, so every later row counts
            ' whether or not it is checked.
            If Lsx.Checked And Lsx.Index = 0 And Lsx.Text.ToUpper = "ALL" Then All = True
            If Lsx.Checked Or All Then
                Listid = Val(Lsx.Tag)
                If Listid <> -1 Then
                    Listids.Add(Listid)
                End If
            End If
        Next
        Return Listids
    End Function

    ''' <summary>
    ''' Keeps only Keywords through Keywords4 in input order, so Keywords1Heading and all other
    ''' kinds are dropped, and Nothing gives an empty list.
    ''' </summary>
    Public Function ListidFilterKeywords(ByVal Listids As List(Of EnumListid)) As List(Of EnumListid)
        ListidFilterKeywords = New List(Of EnumListid)
        If Listids IsNot Nothing AndAlso Listids.Count > 0 Then
            For Each Listid In Listids
                Select Case Listid
                    Case EnumListid.Keywords, EnumListid.Keywords1, EnumListid.Keywords2, EnumListid.Keywords3, EnumListid.Keywords4
                        ListidFilterKeywords.Add(Listid)
                End Select
            Next
        End If
    End Function

    ''' <summary>
    ''' Collects every match start of Target in Arg, stopping when IndexOfWords returns -1.
    ''' </summary>
    Public Function IndexOfWordsAll(ByVal Arg As String, ByVal Target As String, ByRef WordFound As String, ByVal IgnoreCase As Boolean, ByVal IncludePunctuation As Boolean) As List(Of Integer)
        Dim Indexs As New List(Of Integer)

        Dim Index As Integer = -1
        Do
            Index = IndexOfWords(Index + 1, Arg, Target, "", IgnoreCase, IncludePunctuation)
            If Index = -1 Then Exit Do
            Indexs.Add(Index)
            ' Skipping Target.Length - 1 here, plus the +1 on the next call, stops matches from
            ' overlapping, so "the" found at 4 resumes at 7. Max keeps an empty target from
            ' stepping back.
            Index += Math.Max(Target.Length - 1, 0)
        Loop

        Return Indexs
    End Function
    Public Function IndexOfWords(ByVal StartIndex As Integer, ByVal Arg As String, ByVal Target As String, ByRef WordFound As String, ByVal IgnoreCase As Boolean, ByVal IncludePunctuation As Boolean) As Integer
        IndexOfWords = IndexOfWords(StartIndex, Arg, New String() {Target}, WordFound, IgnoreCase, IncludePunctuation)
    End Function
    ''' <summary>
    ''' Targets are tried in order and the first that matches anywhere at or after StartIndex wins,
    ''' even if a later target occurs earlier in Arg. WordFound names the winning target and stays
    ''' empty on -1.
    ''' </summary>
    Public Function IndexOfWords(ByVal StartIndex As Integer, ByVal Arg As String, ByVal Targets() As String, ByRef WordFound As String, ByVal IgnoreCase As Boolean, ByVal IncludePunctuation As Boolean) As Integer
        IndexOfWords = -1
        WordFound = String.Empty
        If Arg <> "" Then
            For Each Target In Targets
                IndexOfWords = IndexOfWord(StartIndex, Arg, Target, IgnoreCase, IncludePunctuation)
                If IndexOfWords >= 0 Then
                    WordFound = Target
                    Exit For
                End If
            Next
        End If
    End Function


    ''' <summary>
    ''' With IncludePunctuation this is a plain substring search, and without it the match must fall
    ''' on whole parsed words. The ByRef word outputs of IndexOfRawwords are given literals here, so
    ''' they are discarded.
    ''' </summary>
    Public Function IndexOfWord(ByVal StartIndex As Integer, ByVal Arg As String, ByVal Target As String, ByVal IgnoreCase As Boolean, ByVal IncludePunctuation As Boolean) As Integer
        IndexOfWord = -1
        If Arg = "" Then Exit Function

        If IgnoreCase Then
            Arg = Arg.ToUpper : Target = Target.ToUpper
        End If

        ' When too few characters remain, it fails early, so Arg length 10, StartIndex 8 and
        ' Target length 3 give 8 + 3 = 11 > 10 and return -1.
        If StartIndex + Target.Length > Arg.Length Then
            Exit Function
        End If
        If IncludePunctuation Then
            ' This can match inside a longer word, and PhraseIsIn checks for that.
            IndexOfWord = Arg.IndexOf(Target, StartIndex)
        Else
            IndexOfWord = IndexOfRawwords(StartIndex:=StartIndex, Arg:=Arg, Targ:=Target, 0, 0, 0)
        End If
    End Function
    ''' <summary>
    ''' Parses both strings into normalised word text and finds Target as whole words, returning the
    ''' character offset in the original Arg. Wpos, Wlen and Count report the word position, target
    ''' length and number of whole-word occurrences.
    ''' </summary>
    Public Function IndexOfRawwords(ByVal StartIndex As Integer, ByVal Arg As String, ByVal Targ As String, ByRef Wpos As Integer, ByRef Wlen As Integer, ByRef Count As Integer) As Integer
        IndexOfRawwords = -1
        ' When Arg is empty or StartIndex is past its end, the ByRef outputs are left unchanged
        ' rather than reset to 0.
        If Arg <> "" And StartIndex < Arg.Length Then
            Arg = Arg.Substring(StartIndex)
            Dim ArgTextx As String = String.Empty
            Dim ArgParses() As StructParse = ParseText(Arg, False, 0, False, ArgTextx)
            Dim TargxTextx As String = String.Empty
            Dim TargParses() As StructParse = ParseText(Targ, False, 0, False, TargxTextx)
            Dim TargxTextxStarAdd As String = String.Empty
            ' A trailing "*" makes a prefix match, because the star is removed and no closing
            ' space is required. Without it a trailing space forces a word end, so "lord" won't
            ' match "lordship" but "lor*" will.
            If TargxTextx.EndsWith("*") Then TargxTextx = TargxTextx.Remove(TargxTextx.Length - 1) Else TargxTextxStarAdd = " "
            ' Padding Arg with spaces lets the first and last words meet the same space boundaries
            ' as inner words.
            Dim Index As Integer = (" " & ArgTextx & " ").IndexOf(" " & TargxTextx.Trim & TargxTextxStarAdd)
            Count = 0
            Wpos = 0
            Wlen = 0
            If Index >= 0 Then
                ' Index counts positions in the padded text, so Index - 1 is the ArgTextx offset
                ' of the space before the word, which is -1 when the match starts the text.
                Wpos = WposFind(ArgTextx, Index - 1)
                Wlen = TargParses.GetUpperBound(0)
                IndexOfRawwords = ArgParses(Wpos).Posi + StartIndex
                ' Count always uses a closing space, so with a star pattern it counts only exact
                ' words, not prefixes.
                Count = IndexOfCount(" " & ArgTextx & " ", " " & TargxTextx.Trim & " ")
            End If
        End If
    End Function
    ''' <summary>
    ''' Finds every case-insensitive whole-word match, resuming after each one. It returns Nothing
    ''' rather than an empty array when there is no match.
    ''' </summary>
    Public Function IndexOfRawwordsAll(ByVal Arg As String, ByVal Target As String) As Integer()
        Dim Indexs() As Integer = Nothing
        Dim Indexx As Integer
        Dim StartIndex As Integer

        Do
            Dim Index As Integer = IndexOfRawwords(StartIndex:=StartIndex, Arg:=Arg.ToUpper, Targ:=Target.ToUpper, 0, 0, 0)
            If Index >= 0 Then
                ReDim Preserve Indexs(Indexx)
                Indexs(Indexx) = Index
                Indexx += 1
            Else
                Exit Do
            End If
            ' Resuming at Index + Target.Length skips past the whole match, so "the" found at 4
            ' resumes at 7.
            StartIndex = Index + Target.Length
        Loop

        IndexOfRawwordsAll = Indexs
    End Function

    ''' <summary>
    ''' A Wpos of 0 counts as not found, as does an empty Target.
    ''' </summary>
    Public Function TargetIsIn(ByVal Arg As String, ByVal Target As String, ByVal IgnoreCase As Boolean, ByVal IncludePunctuation As Boolean, ByVal IgnoreLeadingAndTrailingPunctuation As Boolean) As Boolean
        If Target <> "" Then
            Dim Wpos As Integer = WposOfWord(Arg, Target, IgnoreCase, IncludePunctuation, IgnoreLeadingAndTrailingPunctuation)
            If Wpos > 0 Then Return True
        End If
    End Function
    ''' <summary>
    ''' Returns -1 unless PhraseIsIn reports a Wpos above 0.
    ''' </summary>
    Public Function WposOfWord(ByVal Arg As String, ByVal Target As String, ByVal IgnoreCase As Boolean, ByVal IncludePunctuation As Boolean, ByVal IgnoreLeadingAndTrailingPunctuation As Boolean) As Integer
        WposOfWord = -1
        Dim Phrase As StructPhrase = PhraseIsIn(Arg, Target, IgnoreCase, IncludePunctuation, IgnoreLeadingAndTrailingPunctuation)
        If Phrase.Wpos > 0 Then WposOfWord = Phrase.Wpos
    End Function
    ''' <summary>
    ''' Finds the first whole-phrase match and reports its word position, word count, start and
    ''' text, returning an empty StructPhrase when nothing matches.
    ''' </summary>
    Public Function PhraseIsIn(ByVal Arg As String, ByVal Target As String, ByVal IgnoreCase As Boolean, ByVal IncludePunctuation As Boolean, ByVal IgnoreLeadingAndTrailingPunctuation As Boolean) As StructPhrase
        PhraseIsIn = New StructPhrase
        If Arg = "" Then Exit Function

        If IgnoreCase Then
            Arg = Arg.ToUpper : Target = Target.ToUpper
        End If

        Dim ArgPar() As StructParse = ParseGeneric(Arg, 0, False, "")
        Dim StartIndex As Integer
        Do Until StartIndex > Arg.Length
            Dim Index As Integer = IndexOfWords(StartIndex, Arg, Target, "", IgnoreCase, IncludePunctuation)
            If Index >= 0 Then
                Dim Wpos As Integer = WposFind(ArgPar, Index)
                Dim Wlen As Integer = StringWordCount(Target)
                Dim PhraseX As New StructPhrase With {
                    .Wpos = Wpos,
                    .Wlen = Wlen,
                    .Posi = ArgPar(Wpos).Posi,
                    .Length = Target.Trim.Length,
                    .Text = Target
                }
                If IncludePunctuation Then
                    ' The rejoined words are the full words that contain the raw match, which is
                    ' what the equality check below compares with Target.
                    Dim ArgRaw As String = ParsesJoin(ArgPar, Wpos, Wpos + Wlen - 1, IgnoreLeadingAndTrailingPunctuation, False).Trim  'LEAVE LEADING AND TRAILING PUNCT BY DEFAULT AS THEY MATCH "TARGET". SILENTLY ELIMINATE TRAILING PUNCT WHICH IS MATCH TO TARGET IF PHRASE ENDS WITH PUNCT
                    If IgnoreLeadingAndTrailingPunctuation Then
                        ArgRaw = StringStripLeadingAndTrailingPunctuation(ArgRaw)
                    End If
                    ' A substring hit inside a longer word fails here and the search resumes. For
                    ' Target "the" in "there the", the hit at 0 rejoins to "there" and is
                    ' rejected, and the hit at 6 is accepted.
                    If ArgRaw.Trim = Target.Trim Or IgnoreCase And ArgRaw.Trim.ToUpper = Target.Trim.ToUpper Then
                        PhraseIsIn = PhraseX
                        Exit Do
                    End If
                Else
                    PhraseIsIn = PhraseX
                    Exit Do
                End If
            Else
                Exit Do
            End If
            ' Resuming one character after a rejected hit makes the loop visit each later
            ' occurrence, and it ends when IndexOfWords finds none.
            StartIndex = Index + 1
        Loop
    End Function

End Module
