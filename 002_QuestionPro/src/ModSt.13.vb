' Lays out verses in a rich text box with chapter and section headings, and loads the breakdown
' rows of the org SQLite database into TextData.Breakdowns. It then derives the per-verse memory
' flags from TextData.Memorys. When ForceBreakdownMode is on, OrgDbread rebuilds the
' force-breakdown verse and section arrays from the freshly loaded breakdowns, so those builders
' must run after the read. The remaining helpers look up, filter, title and list breakdowns by
' array position, by code or description, by verse or by block. They rely on each breakdown's
' Index matching its position in TextData.Breakdowns.
Imports System.Data.SQLite

Partial Module ModSt
    ''' <summary>
    ''' Writes each verse at the current selection of Rtx and returns the Htags array that every
    ''' HiliteFormat call receives; it starts as Nothing. A verse that starts a section part-way
    ''' through is printed in two passes. The first pass prints the words before the section offset,
    ''' then the section heading, then the rest, so the heading falls at the exact word where the
    ''' section begins.
    ''' </summary>
    Private Function StudyTextRtxExFormatForVXV(ByRef Rtx As RichTextBoxEx, Codes As String, TargetChapterx As Integer, TargetSectionx As Integer, Refxs As List(Of Integer)) As StructHtag()

        Dim DefaultFont As Font
        ' These are typed Object, so they are converted back with CSng when passed to FontSet.
        Dim FontDouble, FontHalf As Object
        Dim PreviousChapterx As Integer
        Dim IncludeHeadingsFlag As Boolean

        ' Body font and verse colour come from the first row of the settings tables; the heading
        ' colour is read from the same row further down.
        Dim SpecFont As ModSettingsFile.StructSettings = SettingsFonts(0, EnumSettingsFonts.Text)
        Dim SpecColor As ModSettingsFile.StructSettings = SettingsColors(0, EnumSettingsColors.TextVerse)

        Dim Htags() As StructHtag = Nothing

        ' Select Case True runs only the first true case, so a positive chapter target wins over a
        ' section target. When neither is positive, the caller's Refxs is used as given.
        Select Case True

            Case TargetChapterx > 0
                Refxs = ChapterxRefxs(TargetChapterx)

            Case TargetSectionx > 0
                Refxs = SectionxRefxs(TargetSectionx)

        End Select

        DefaultFont = SpecFont.Font
        ' Chapter headings use twice the body size and section headings 1.2 times, despite the
        ' variable name; a 10 pt body font gives 20 pt and 12 pt.
        FontDouble = DefaultFont.Size * 2
        FontHalf = DefaultFont.Size * 1.2

        'format defaults
        Rtx.SelectionFont = FontSet(DefaultFont.Name, DefaultFont.Size, False, False, False)
        Rtx.SelectionColor = SpecColor.Color

        ' Sentinel that makes the first verse count as a chapter change, so a heading precedes it
        ' unless its chapter key is itself -1.
        PreviousChapterx = -1
        For VersexRtf = 0 To Refxs.Count - 1

            Dim Refx As Integer = Refxs(VersexRtf)
            ' Reports the current index against the last index; the call after the loop resets
            ' progress with zeros.
            UpdateProgress(True, VersexRtf, Refxs.Count - 1, "")

            'chapter heading
            If TargetSectionx = 0 Then
                ' Chapter headings are written only when the whole list is rendered rather than
                ' one section, and only where the chapter key changes from the previous verse.
                If TextData.Verses(Refx).ChapterKey <> PreviousChapterx Then
                    With Rtx
                        ' A line break is added only when text already precedes the caret, so the
                        ' box never opens with an empty line.
                        If .SelectionStart > 0 Then
                            .SelectionFont = FontSet(DefaultFont.Name, DefaultFont.Size, False, False, False)
                            .SelectedText = "" & vbLf
                        End If
                        .SelectionFont = FontSet(DefaultFont.Name, CSng(FontDouble), True, False, False)
                        .SelectionColor = SettingsColors(0, EnumSettingsColors.TextHeadings).Color
                        ' The heading is centred; the verse text later sets left alignment again
                        ' before it is written.
                        .SelectionAlignment = HorizontalAlignment.Center
                        .SelectedText = ChapterxFormat(TextData.Verses(Refx).ChapterKey, 0, EnumRefStyle.Full)
                        .SelectionFont = FontSet(DefaultFont.Name, DefaultFont.Size, False, False, False)
                        .SelectedText = "" & vbLf
                    End With
                End If
            End If

            ' StartParts(0) holds the words of a verse that precede a section start, and
            ' StartParts(1) holds the rest; the loop below prints them in that order.
            Dim SectionxStartOffset As Integer = 0
            Dim StartParts(1) As String

            'bump down start verse offset
            If RefxStartsSection(Refx, 0, False) AndAlso TextData.Sections(TextData.Verses(Refx)._Sectionx).Offset > 0 Then
                ' ParseWords is asked for positions 1 through the offset and then offset+1 through
                ' 999. With an offset of 3, part 0 gets words 1 to 3 and part 1 gets word 4
                ' onward. When a single section is rendered, the leading words belong to the
                ' previous section and are left out.
                SectionxStartOffset = TextData.Sections(TextData.Verses(Refx)._Sectionx).Offset
                If TargetSectionx = 0 Then
                    StartParts(0) = ParseWords(TextData.Verses(Refx).Text, 1, SectionxStartOffset, True, False)
                Else
                    StartParts(0) = String.Empty
                End If
                StartParts(1) = ParseWords(TextData.Verses(Refx).Text, SectionxStartOffset + 1, 999, True, False)
            Else
                ' A verse that does not split goes whole into part 1, and the empty part 0 is
                ' skipped below.
                SectionxStartOffset = 0
                StartParts(0) = String.Empty
                StartParts(1) = TextData.Verses(Refx).Text
            End If

            'put start verse into 2nd section
            For StartPartsx = 0 To 1

                'section heading
                If StartPartsx = 1 And RefxStartsSection(Refx, 0, False) Then
                    ' The heading goes out only on the second pass, after any words that close the
                    ' previous section. It appears for every section when no target is set,
                    ' otherwise only for the target section.
                    If TargetSectionx = 0 Or TargetSectionx = TextData.Verses(Refx)._Sectionx Then

                        IncludeHeadingsFlag = True
                        ' For BBT and BBB every heading is shown; for other orgs a heading that
                        ' begins with "<" is suppressed, although the preceding line break is
                        ' still written.
                        Select Case ModInfo.Orgcodex
                            Case EnumOrgcodex.BBT, EnumOrgcodex.BBB
                            Case Else
                                If TextData.Sections(TextData.Verses(Refx)._Sectionx).Heading.StartsWith("<") Then IncludeHeadingsFlag = False
                        End Select

                        With Rtx
                            If .SelectionStart > 0 Then
                                .SelectionFont = FontSet(DefaultFont.Name, DefaultFont.Size, False, False, False)
                                .SelectedText = "" & vbLf
                            End If
                            If IncludeHeadingsFlag Then
                                .SelectionFont = FontSet(DefaultFont.Name, CSng(FontHalf), True, True, False)
                                .SelectionColor = SettingsColors(0, EnumSettingsColors.TextHeadings).Color
                                .SelectionAlignment = HorizontalAlignment.Left
                                .SelectedText = vbTab & vbTab & TextData.Sections(TextData.Verses(Refx)._Sectionx).Heading & vbLf
                                ' A blank line at half the body size gives a smaller gap between
                                ' heading and text than a full line would.
                                .SelectionFont = FontSet(DefaultFont.Name, DefaultFont.Size * 0.5, False, False, False)
                                .SelectedText = vbLf
                            End If
                        End With

                    End If
                End If

                ' Empty parts are skipped, so part 0 prints only for a split verse shown outside
                ' section mode.
                If StartParts(StartPartsx) <> "" Then

                    ' In section mode, nothing is printed for the last verse in the list if that
                    ' verse starts a section at a nonzero offset.
                    If TargetSectionx = 0 Or SectionxStartOffset = 0 Or Refx <> Refxs(Refxs.Count - 1) Then

                        Dim HiliteMode As New StructHiliteMode With {
                            .Scheme = EnumMarkupScheme.Rtf,
                            .Mode = EnumHiliteMode.Keywords,
                            .Style = EnumHiliteStyle.KeywordsSquareInverse,
                            .Refxs = RefxsInit(Refx, 0)
                        }
                        Select Case ModInfo.Orgcodex
                            Case EnumOrgcodex.BBT, EnumOrgcodex.BBB, EnumOrgcodex.AG, EnumOrgcodex.PH, EnumOrgcodex.TORLENOR, EnumOrgcodex.MILEDEX
                                ' The listed orgs draw verse numbers as images; all others use
                                ' plain verse numbers.
                                HiliteMode.RefStyle = EnumRefStyle.VerseNbrImage
                            Case Else
                                HiliteMode.RefStyle = EnumRefStyle.VerseNbr
                        End Select
                        HiliteMode.RefUnderline = True
                        HiliteMode.ColorFlag = True
                        HiliteMode.PeoplePlacesFlag = True
                        HiliteMode.HtagListsFlag = True
                        ' The section offset is passed along with the highlighting settings, so
                        ' formatting can take the split position into account.
                        HiliteMode.Offset = SectionxStartOffset
                        ' Resets alignment that a centred chapter heading may have left on the
                        ' selection.
                        Rtx.SelectionAlignment = HorizontalAlignment.Left

                        'add reference characters
                        If StartPartsx = 0 Or SectionxStartOffset = 0 Then
                            ' The reference goes before the first printed part of a verse: pass 1
                            ' for an unsplit verse, pass 0 for a split one. A continuation after a
                            ' section heading gets two tabs instead, so each verse number appears
                            ' once. In the interpolated string, }} is an escaped single closing
                            ' brace appended after Codes and the content.
                            Dim RefF As String = HiliteRef(HiliteMode, Refx, False, DefaultFont.Size, False, 0)
                            RefF = RtzToRtf(RefF)
                            Rtx.SelectedRtf = $"{Codes}{RefF}}}"
                        Else
                            Rtx.SelectedText = vbTab & vbTab
                        End If

                        With HiliteMode

                            Dim Texto As String
                            ' Receives the shared Htags array and the current caret position in
                            ' Rtx, along with the part's text and the highlighting settings.
                            Texto = HiliteFormat(StartParts(StartPartsx), HiliteMode, Nothing, True, Htags, Rtx.SelectionStart, 2, DefaultFont.Size, "")

                            Select Case ModInfo.Orgcodex
                                Case EnumOrgcodex.Fenvavo, EnumOrgcodex.FenvavoTest
                                    ' For Fenvavo orgs the verse locator is appended with a
                                    ' non-breaking space and parentheses, since the suffix flag is
                                    ' True.
                                    Texto &= FenvavoLocatorGet(Refx, True).Trim
                            End Select

                            ' Each printed part ends its own RTF paragraph.
                            Texto &= "\par "
                            Texto = RtzToRtf(Texto)
                            Rtx.SelectedRtf = $"{Codes}{Texto}}}"

                        End With

                    End If
                End If
            Next
            ' Updated after both passes, so the next verse is compared against this verse's
            ' chapter.
            PreviousChapterx = TextData.Verses(Refx).ChapterKey
        Next

        UpdateProgress(True, 0, 0, "")
        Return Htags

    End Function
    ''' <summary>
    ''' Reads the Breakdown table, then rebuilds the force-breakdown data, the XP5 lists for AG and
    ''' the verse memory flags, in that order. The later steps read the Breakdowns array that this
    ''' read replaces. When ControlCheck is set, the database control check runs on the org file
    ''' before anything is read.
    ''' </summary>
    Sub OrgDbread(ControlCheck As Boolean)

        Dim OrgDb As String = DriverGet(False)
        Dim Conx As SQLiteConnection
        Dim Drx As SQLiteDataReader

        'control check
        If ControlCheck Then
            Dim DriverDb, DriverActive As String
            DriverDb = FileDriver("", False)
            DriverActive = ""
            SQLiteDbControlCheck(DriverDb, DriverActive, FileOrg(OrgDb), True, True, True, Nothing, "", "")
        End If

        'breakdowns
        TextData.Breakdowns = Nothing
        ' Breakdowns are cleared first, so a table with no rows leaves them Nothing; the XP5 loop
        ' below substitutes an empty array for that case.
        Conx = SQLiteConn(FileOrg(OrgDb))
        Try
        Drx = SQLiteDr(Conx, "Select * FROM Breakdown", 0)
        If Drx.HasRows Then

            Dim Breakdowns As New List(Of StructBreakdown)

            While Drx.Read
                Dim Breakdown As StructBreakdown
                ' Index is set to the position in the list, so Breakdowns(i).Index equals i.
                ' BreakdownsFilter and the list and lookup helpers rely on this.
                Breakdown.Index = Breakdowns.Count
                Breakdown.Refxs = New List(Of Integer)
                ' The column holds comma-separated verse numbers, and RemoveEmptyEntries drops
                ' blanks, so "12,13,,14" yields three entries. Each entry is converted implicitly
                ' to Integer when it is added.
                For Each Refx As String In SqlGetValueStr(Drx, "BreakdownRefxs").Split(New String() {","}, StringSplitOptions.RemoveEmptyEntries)
                    Breakdown.Refxs.Add(Refx)
                Next
                Breakdown.Blockx = SqlGetValueInt(Drx, "BreakdownBlockx")
                Breakdown.Chapterx = SqlGetValueInt(Drx, "BreakdownChapterx")
                Breakdown.Unitx = SqlGetValueInt(Drx, "BreakdownUnitx")
                Breakdown.Code = SqlGetValueStr(Drx, "BreakdownCode")
                Breakdown.Description = SqlGetValueStr(Drx, "BreakdownDescription")
                Breakdowns.Add(Breakdown)
            End While
            TextData.Breakdowns = Breakdowns.ToArray
        End If
        Finally
            ' The Finally block closes the reader and the connection even when reading a row
            ' throws.
            If Drx IsNot Nothing Then
                Drx.Close()
                Drx.Dispose()
            End If
            Conx.Close()
            Conx.Dispose()
        End Try
        ' The force-breakdown arrays are rebuilt from the breakdowns just read, so they never
        ' describe an older table.
        If ForceBreakdownMode Then
            ForceBreakdownModePopRefxs()
            ForceBreakdownModePopSections()
        End If
        ' These lists are recreated on every read and stay empty for every org except AG.
        SettingsRangeXP5breakdownxs = New List(Of Integer)
        SettingsRangeXP5refxs = New List(Of Integer)
        SettingsRangeXP5chapterxs = New List(Of Integer)
        Select Case ModInfo.Orgcodex
            Case EnumOrgcodex.AG
                'get xp5 breakdown refxs
                For Each Breakdown In If(TextData.Breakdowns, New StructBreakdown() {})
                    If Breakdown.Description.StartsWith("XP5") Then
                        SettingsRangeXP5breakdownxs.Add(Breakdown.Index)
                        If SettingsRangeXP5breakdownxs.Count = 1 Then
                            SettingsRangeXP5refxs.AddRange(Breakdown.Refxs)
                            Dim TempRange As New StructRange With {.XP5Flag = True, .Type = EnumRangeType.Breakdown, .Breakdownx = Breakdown.Index}
                            Dim TempChapterxs() As Integer = RangeChapterxs(TempRange)
                            SettingsRangeXP5chapterxs.AddRange(TempChapterxs)
                        End If
                    End If
                Next
        End Select

        ' ELDEREL returns before the memory flags are reset, so its verses keep whatever flags
        ' they already had.
        Select Case ModInfo.Orgcodex
            Case EnumOrgcodex.ELDEREL
                Exit Sub
        End Select

        ' Verse slot 0 is not touched; both flags are cleared before any memory entry is applied,
        ' so flags from an earlier read do not carry over.
        For I As Integer = 1 To TextData.Verses.GetUpperBound(0)
            TextData.Verses(I)._Memory = EnumRangeFilter.None
            TextData.Verses(I)._MemoryConsec = EnumRangeFilter.None
        Next
        MemoryVersesFound = False
        ' The flag is set whenever the Memorys array exists, even if it has no entries.
        If TextData.Memorys IsNot Nothing Then
            MemoryVersesFound = True
            For Each storage In TextData.Memorys
                ' The high end of each range is recorded on its low verse only.
                TextData.Verses(storage.RefxLow)._MemoryRefxHigh = storage.RefxHigh
                For Each Refx In storage.Refxs
                    Select Case ModInfo.Orgcodex
                        Case EnumOrgcodex.Nas, EnumOrgcodex.NasIso
                            ' Nas and NasIso mark every verse of an entry as Memory, regardless of
                            ' the entry's type or whether it spans a range.
                            TextData.Verses(Refx)._Memory = EnumRangeFilter.Memory
                        ' MILEDEX marks single verses in _Memory. For a range it marks only the
                        ' two ends in _MemoryConsec, and middle verses stay None.
                        Case EnumOrgcodex.MILEDEX
                            If storage.RefxLow = storage.RefxHigh Then
                                TextData.Verses(Refx)._Memory = storage.Type
                            Else
                                If Refx = storage.RefxLow Then
                                    TextData.Verses(Refx)._MemoryConsec = EnumRangeFilter.ConsecStart
                                ElseIf Refx = storage.RefxHigh Then
                                    TextData.Verses(Refx)._MemoryConsec = EnumRangeFilter.ConsecEnd
                                End If
                            End If
                        Case Else
                            ' The single-verse check comes first, so a one-verse entry takes its
                            ' own type rather than ConsecStart. A range from 10 to 12 marks verse
                            ' 10 ConsecStart, verse 11 ConsecContinue and verse 12 ConsecEnd.
                            Select Case True
                                Case storage.RefxLow = storage.RefxHigh
                                    TextData.Verses(Refx)._Memory = storage.Type
                                Case Refx = storage.RefxLow
                                    TextData.Verses(Refx)._Memory = EnumRangeFilter.ConsecStart
                                Case Refx = storage.RefxHigh
                                    TextData.Verses(Refx)._Memory = EnumRangeFilter.ConsecEnd
                                Case Else
                                    TextData.Verses(Refx)._Memory = EnumRangeFilter.ConsecContinue
                            End Select
                    End Select
                Next
            Next

        End If

    End Sub
    ''' <summary>
    ''' Returns True only for Fenvavo orgcodes in the listed seasons. In every other case the
    ''' function ends without Return and yields False.
    ''' </summary>
    Function ForceBreakdownModeGet() As Boolean
        Select Case ModInfo.Orgcodex
            Case EnumOrgcodex.Fenvavo, EnumOrgcodex.FenvavoTest
                Select Case ModInfo.Season
                    Case 2012, 2019, 2025, 2026
                        Return True
                End Select

        End Select
    End Function
    ''' <summary>
    ''' Builds "locator-sectionid", so locator 5 with section id "12A" gives "5-12A". The suffix
    ''' form is "(5-12A)" after a non-breaking space, which keeps it on the same line as the
    ''' preceding text.
    ''' </summary>
    Function UpciLocatorGet(Refx As Integer, Optional AsSuffixFlag As Boolean = False) As String
        Dim Locator As String = TextData.Verses(Refx)._Locator.ToString & "-" & TextData.Verses(Refx)._SectionId
        Return If(AsSuffixFlag, $"{ChrW(160)}({Locator})", Locator)
    End Function
    ''' <summary>
    ''' In force-breakdown mode, all section ids of the verse are joined with commas, such as
    ''' "3-12,14"; otherwise the locator is just the verse number.
    ''' </summary>
    Function FenvavoLocatorGet(Refx As Integer, Optional AsSuffixFlag As Boolean = False) As String
        Dim Locator As String = String.Empty
        If ForceBreakdownMode Then
            Locator &= TextData.Verses(Refx)._Locator.ToString & "-" & Join(TextData.Verses(Refx)._SectionIds.ToArray, ",")
        Else
            Locator &= Refx.ToString
        End If
        If AsSuffixFlag Then Locator = $"{ChrW(160)}({Locator})"
        Return Locator
    End Function

    ''' <summary>
    ''' Only breakdowns whose code has a positive leading number are used. Val("12A") is 12 and
    ''' counts, while Val("Sec3") is 0 and is skipped. The first pass gives each verse a 1-based
    ''' locator in order of first appearance and marks later appearances as repeated. It also
    ''' appends each code to the verse's section ids. The locator test relies on unassigned locators
    ''' being 0.
    ''' </summary>
    Sub ForceBreakdownModePopRefxs()

        Dim AllVerses As New List(Of StructTextData.StructVerse)
        Dim UniqueVerses As New List(Of StructTextData.StructVerse)
        Dim RefxsFound As New List(Of Integer)

        If TextData.Breakdowns IsNot Nothing Then

            'collect sectionids on textdata.verses
            For Each Breakdown In TextData.Breakdowns
                If Val(Breakdown.Code) > 0 Then
                    For Each Refx In Breakdown.Refxs
                        TextData.Verses(Refx)._SectionIds.Add(Breakdown.Code)
                        If TextData.Verses(Refx)._Locator = 0 Then
                            TextData.Verses(Refx)._Locator = RefxsFound.Count + 1
                            TextData.Verses(Refx)._SectionId = Breakdown.Code
                            TextData.Verses(Refx)._Sectionx = Breakdown.Index

                        Else
                            TextData.Verses(Refx)._RepeatedRefx = True
                        End If
                        If Not RefxsFound.Contains(Refx) Then RefxsFound.Add(Refx)
                    Next
                End If
            Next
            ' The list is emptied so the second pass can reuse it to detect first occurrences.
            RefxsFound.Clear()

            'verses found with section
            For Each Breakdown In TextData.Breakdowns
                If Val(Breakdown.Code) > 0 Then
                    For Each Refx In Breakdown.Refxs
                        ' AllVerses gets one entry for each verse in each breakdown, carrying that
                        ' breakdown's code and index; UniqueVerses keeps only the first. A verse
                        ' in breakdowns "12" and "14" gives two entries in AllVerses and one
                        ' entry, with code "12", in UniqueVerses.
                        Dim Verse As New StructTextData.StructVerse
                        Verse = TextData.Verses(Refx)
                        Verse._SectionId = Breakdown.Code
                        Verse._Sectionx = Breakdown.Index
                        AllVerses.Add(Verse)
                        If Not RefxsFound.Contains(Refx) Then
                            RefxsFound.Add(Refx)
                            UniqueVerses.Add(Verse)
                        End If
                    Next
                End If
            Next
        End If

        ' When there are no breakdowns, both arrays are set to empty arrays rather than Nothing.
        ForceBreakdownModeAllVerses = AllVerses.ToArray
        ForceBreakdownModeUniqueVerses = UniqueVerses.ToArray

    End Sub
    ''' <summary>
    ''' Makes one section from every breakdown except the one at position 0. The heading is the
    ''' description followed by the code, with "Sec" spaced, so "Intro" with code "Sec3" becomes
    ''' "Intro (Sec 3)". RefxLow and RefxHigh are the first and last verses in list order, not the
    ''' smallest and largest. The array stays Nothing when no breakdowns are loaded.
    ''' </summary>
    Sub ForceBreakdownModePopSections()

        ForceBreakdownModeSections = Nothing
        Dim Sections As New List(Of StructTextData.StructSection)

        If TextData.Breakdowns IsNot Nothing Then
            For Each Breakdown In TextData.Breakdowns
                If Breakdown.Index > 0 Then
                    Dim Descrip As String = Breakdown.Description & " (" & Breakdown.Code.Replace("Sec", "Sec ") & ")"
                    Dim Section As New StructTextData.StructSection
                    Section._SectionId = Breakdown.Code
                    Section.Heading = Descrip
                    Section._Refxs = New List(Of Integer)
                    Section._Refxs.AddRange(Breakdown.Refxs)
                    If Section._Refxs.Count > 0 Then
                        Section.RefxLow = Section._Refxs(0)
                        Section.RefxHigh = Section._Refxs(Section._Refxs.Count - 1)
                    End If
                    Sections.Add(Section)
                End If
            Next
            ForceBreakdownModeSections = Sections.ToArray
        End If

    End Sub
    ''' <summary>
    ''' Returns the first section with a matching id, or a new empty section when nothing matches or
    ''' no sections are built.
    ''' </summary>
    Function ForceBreakdownModeSectionFromId(SectionId As String) As StructTextData.StructSection
        Dim Targetx As New StructTextData.StructSection
        If ForceBreakdownModeSections IsNot Nothing AndAlso ForceBreakdownModeSections.Length > 0 Then
            For Each Section In ForceBreakdownModeSections
                With Section
                    If ._SectionId = SectionId Then
                        Targetx = Section
                        Exit For
                    End If
                End With
            Next
        End If
        Return Targetx
    End Function
    ''' <summary>
    ''' Reads ForceBreakdownModeSections, which ForceBreakdownModePopSections must have built. For
    ''' the target id it can first add parent headings from earlier sections. The inner scan stops
    ''' at the target itself, so only sections listed before it qualify.
    ''' </summary>
    Function ForceBreakdownModeSectionHeadingsFromId(TargetSectionId As String, IncludeTopHeading As Boolean, IncludeReferences As Boolean) As List(Of String)

        Dim Headings As New List(Of String)
        Dim TopHeading As String = String.Empty

        For Each Section In ForceBreakdownModeSections
            With Section
                If ._SectionId = TargetSectionId Then
                    If IncludeTopHeading And Val(Section._SectionId) > 0 Then
                        For Each Section2 In ForceBreakdownModeSections
                            With Section2
                                If ._SectionId = TargetSectionId Then
                                    Exit For
                                Else
                                    ' And binds tighter than Or, so there are two separate tests.
                                    ' A target ending in "A" takes sections "SecN" where N equals
                                    ' the target's number, so "12A" picks up "Sec12". A target
                                    ' ending in "1" takes numeric sections contained in its id
                                    ' that have no verses.
                                    If TargetSectionId.Substring(TargetSectionId.Length - 1) = "A" And ._SectionId.StartsWith("Sec") And
                                          Val(._SectionId.Replace("Sec", "")) = Val(TargetSectionId) Or
                                       TargetSectionId.Substring(TargetSectionId.Length - 1) = "1" And Val(._SectionId) > 0 And
                                          TargetSectionId.Contains(._SectionId) And ._Refxs.Count = 0 Then
                                        Headings.Add(Section2.Heading)
                                    End If
                                End If
                            End With
                        Next
                    End If
                    Headings.Add(Section.Heading)
                End If
                TopHeading = Section.Heading
            End With
        Next

        'remove references
        If Not IncludeReferences And Headings.Count > 0 Then
            ' Without IncludeReferences, each heading passes through BracketsDelete with the "<>"
            ' pair, the same stripping applied to breakdown descriptions elsewhere in this module.
            For I As Integer = 0 To Headings.Count - 1
                Headings(I) = BracketsDelete("<>", Headings(I), "", 0, -1, False)
            Next
        End If
        Return Headings

    End Function

    ''' <summary>
    ''' Bracket stripping runs only when a "&lt;" is present. The trim then removes "&gt;" and
    ''' spaces from both ends, so "Intro &gt;&gt;" becomes "Intro".
    ''' </summary>
    Function BreakdownDescripEdit(Arg As String) As String

        BreakdownDescripEdit = Arg
        If Arg.Contains("<") Then BreakdownDescripEdit = BracketsDelete("<>", Arg, "", 0, -1, False).Trim
        BreakdownDescripEdit = BreakdownDescripEdit.Trim(">"c, " "c)

    End Function

    ''' <summary>
    ''' Every test can only clear Flag, so a breakdown is kept when no exclusion applies. Chapters
    ''' are recognised by "&gt;&gt;" in the description unless the code starts with "SEG", and
    ''' segments by a code starting with "SEG". The XP5 cases are exclusive: XP5Flag keeps only XP5
    ''' entries, while without it every program other than Georg drops them. Kept entries have their
    ''' descriptions bracket-stripped.
    ''' </summary>
    Function BreakdownsFilter(IncludeAll As Boolean, IncludeBreakdownSecs As Boolean, IncludeBreakdownChapters As Boolean, IncludeBreakdownSegments As Boolean, MustHaveRefxs As Boolean, XP5ShowingFlag As Boolean, XP5Flag As Boolean) As List(Of StructBreakdown)
        Dim BreakdownsX As New List(Of StructBreakdown)
        If TextData.Breakdowns IsNot Nothing Then
            For Each Breakdown In TextData.Breakdowns
                Dim Flag As Boolean = True
                If Not IncludeAll And Breakdown.Code.ToUpper = "ALL" Then Flag = False
                If ForceBreakdownMode And Not IncludeBreakdownSecs And Breakdown.Code.ToUpper.StartsWith("SEC") Then Flag = False
                If Not IncludeBreakdownChapters And Breakdown.Description.Contains(">>") And Not Breakdown.Code.ToUpper.StartsWith("SEG") Then Flag = False
                If Not IncludeBreakdownSegments And Breakdown.Code.ToUpper.StartsWith("SEG") Then Flag = False
                If MustHaveRefxs And Breakdown.Refxs.Count = 0 Then Flag = False
                If Breakdown.Description.Length >= 7 AndAlso Breakdown.Description = "DELETED" Then Flag = False
                Select Case True
                    Case XP5Flag And Not Breakdown.Description.StartsWith("XP5")
                        Flag = False
                    Case ProgInfo.Id <> EnumProgId.Georg And Not XP5Flag And Breakdown.Description.StartsWith("XP5")
                        Flag = False
                End Select
                If Flag Then
                    Dim TempBreakdown As New StructBreakdown
                    TempBreakdown = Breakdown
                    TempBreakdown.Description = BracketsDelete("<>", Breakdown.Description, "", 0, -1, False).Trim
                    BreakdownsX.Add(TempBreakdown)
                End If
            Next
        End If
        Return BreakdownsX
    End Function
    ''' <summary>
    ''' Obj is late-bound, so Items, SelectedIndex and items.count resolve at run time on a
    ''' CheckedListBox or a ListView. Columns are added only to an empty ListView, and the hidden
    ''' "Backcolor" column stores each row's colour as an ARGB number. IndexTarget is the list
    ''' position of the item whose breakdown Index equals Index, which differs from Index when
    ''' entries were filtered out.
    ''' </summary>
    Sub BreakdownListPop(Obj As Object, TempBreakdowns As List(Of StructBreakdown), Index As Integer, Abbreviate As Boolean, ShowOnlyCode As Boolean)

        Dim IndexTarget As Integer = -1
        Obj.Items.Clear()
        For Each Breakdown In TempBreakdowns
            Select Case True
                Case TypeOf Obj Is CheckedListBox
                    CType(Obj, CheckedListBox).Items.Add(New ComboExItem(Breakdown.Description, Breakdown.Index, ""))
                Case TypeOf Obj Is ListView
                    Dim Lsv As ListView = CType(Obj, ListView)
                    If Lsv.Columns.Count = 0 Then
                        LsvColAdd(Lsv, ColNameBreakdown, ColNameBreakdown, 0, HorizontalAlignment.Left, -1, False)
                        LsvColAdd(Lsv, "Backcolor", "", 0, HorizontalAlignment.Left, -1, False)
                        LsvColWidth(Lsv, 0, True)
                    End If
                    Dim LsvItem As ListViewItem
                    LsvItem = LsvItemAdd(Lsv, False, Breakdown.Index)
                    With LsvItem
                        .Text = BreakdownTitle(Breakdown, Abbreviate, True, ShowOnlyCode)
                        .BackColor = Color.White
                        .SubItems("Backcolor").Text = .BackColor.ToArgb.ToString
                    End With
            End Select
            If Breakdown.Index = Index Then IndexTarget = Obj.items.count - 1
        Next
        If IndexTarget >= 0 Then
            Select Case True
                Case TypeOf Obj Is CheckedListBox
                    Obj.SelectedIndex = IndexTarget
                    Dim MyListbox As CheckedListBox = CType(Obj, CheckedListBox)
                    ' SelectedIndices(0) is the row just selected through SelectedIndex, so the
                    ' selected row also becomes checked.
                    MyListbox.SetItemChecked(MyListbox.SelectedIndices(0), True)
                Case TypeOf Obj Is ListView
                    Dim Lsv As ListViewEx = CType(Obj, ListViewEx)
                    Lsv.Items(IndexTarget).Checked = True
                    Lsv.Items(IndexTarget).EnsureVisible()
                    Lsv.Initialized = True
            End Select
        End If

    End Sub
    ''' <summary>
    ''' With ForceBreakdownMode, a prefix and abbreviation, code "12" and description "&gt;&gt;Unit
    ''' 1" give "[12] Unit 1". ShowOnlyCode returns the bare code and ignores the other options.
    ''' </summary>
    Function BreakdownTitle(Breakdown As StructBreakdown, Abbreviate As Boolean, AddPrefix As Boolean, ShowOnlyCode As Boolean) As String
        Dim BreakdownCat As String = String.Empty
        If ShowOnlyCode Then
            BreakdownCat = Breakdown.Code
        Else
            If ForceBreakdownMode And AddPrefix And Breakdown.Code.ToUpper <> "ALL" Then
                BreakdownCat = "[" & Breakdown.Code & "] "
            End If
            Dim Breakdown1 As String = Breakdown.Description
            If Abbreviate Then Breakdown1 = Breakdown1.Replace(">>", "")
            BreakdownCat &= Breakdown1
        End If
        Return BreakdownCat
    End Function
    ''' <summary>
    ''' Matching ignores case; an empty code or description never matches. Because And binds tighter
    ''' than Or, either match is enough. The result is an array position, or -1 when nothing
    ''' matches.
    ''' </summary>
    Function BreakdownxFind(Code As String, Description As String) As Integer
        BreakdownxFind = -1
        For I As Integer = 0 To TextData.Breakdowns.GetUpperBound(0)
            If Code <> "" And TextData.Breakdowns(I).Code.ToUpper = Code.ToUpper _
            Or Description <> "" And TextData.Breakdowns(I).Description.ToUpper = Description.ToUpper Then
                Return I
            End If
        Next
    End Function
    ''' <summary>
    ''' Returns every array position whose verse list contains Refx, or an empty list when there are
    ''' none.
    ''' </summary>
    Function BreakdownxFindByRefx(Refx As Integer) As List(Of Integer)
        Dim Breakdownxs As New List(Of Integer)
        If TextData.Breakdowns IsNot Nothing Then
            For I As Integer = 0 To TextData.Breakdowns.Length - 1
                If TextData.Breakdowns(I).Refxs.Contains(Refx) Then Breakdownxs.Add(I)
            Next
        End If
        Return Breakdownxs
    End Function
    ''' <summary>
    ''' Returns the first position with this block number; with no match the function ends without
    ''' Return and yields 0.
    ''' </summary>
    Function BreakdownxFromBlockx(Blockx As Integer) As Integer
        For I As Integer = 0 To TextData.Breakdowns.Length - 1
            If TextData.Breakdowns(I).Blockx = Blockx Then Return I
        Next
    End Function

    ''' <summary>
    ''' True only for a breakdown range whose description is "BLOCK" in any letter case; in every
    ''' other case it yields False.
    ''' </summary>
    Function BreakdownIsLeague(Range As StructRange) As Boolean
        With Range
            If .Type = EnumRangeType.Breakdown AndAlso
                TextData.Breakdowns(.Breakdownx).Description.ToUpper = "BLOCK" Then
                Return True
            End If
        End With
    End Function
    ''' <summary>
    ''' Shortens season and lesson words, so "Fall-A Lesson 3" becomes "FA L3".
    ''' </summary>
    Function BreakdownAbbreviate(Arg As String) As String
        BreakdownAbbreviate = Arg
        BreakdownAbbreviate = BreakdownAbbreviate.Replace("Fall-", "F")
        BreakdownAbbreviate = BreakdownAbbreviate.Replace("Spring-", "S")
        BreakdownAbbreviate = BreakdownAbbreviate.Replace("Lesson ", "L")
    End Function
    ''' <summary>
    ''' The running maximum starts at the function's default of 0, so it is never below 0.
    ''' </summary>
    Function BreakdownBlockMax() As Integer
        For Each Rec In TextData.Breakdowns
            If Rec.Blockx > BreakdownBlockMax Then BreakdownBlockMax = Rec.Blockx
        Next
    End Function
End Module
