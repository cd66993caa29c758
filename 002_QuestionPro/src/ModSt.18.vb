' Works out, for each verse, how many leading or trailing words set it apart from every other
' verse (its jump point), saves those points, and turns them into sortable entries, marked verse
' text and logo images. JumpCalc fills JumpBeg or JumpEnd on a verse array by comparing growing
' word runs across all verses. JumpSave writes those values to the Verse table, and JumpMark reads
' JumpBeg back to mark the verse text. JumpToEntry either computes fresh forward jumps or reuses
' the stored ones in TextData.Verses, builds one entry per requested verse, and orders it with
' IComparerSortEntry. The two comparer classes choose their keys from the sort order passed to
' their constructor and fall back through further keys until two items differ.
Partial Module ModSt

    ''' <summary>
    ''' Returns True when any list the uppercased word belongs to falls in the enum range
    ''' BibleNameFirstName through BibleNameHumanPlural. The check relies on the declaration order
    ''' of EnumListid. Unknown words, words with no lists, and words only in other lists reach the
    ''' end of the function and get the Boolean default, False.
    ''' </summary>
    Public Function IsProperName(Arg As String) As Boolean
        Dim Listids As List(Of EnumListid)
        Dim Wordx As Integer

        ' The word is looked up in uppercase, so the check ignores case; a result of 0 or less
        ' means the word is not known and the function returns False.
        Wordx = ModSt.WordWordx(Arg.ToUpper)
        If Wordx > 0 Then
            Listids = WordxListids(Wordx, False)
            If Listids.Count > 0 Then
                For Each Listid In Listids
                    Select Case Listid
                        ' One matching list is enough, so the loop returns on the first hit even
                        ' if later lists would fall outside the range.
                        Case Global.QuestionPro.ModSt.EnumListid.BibleNameFirstName To Global.QuestionPro.ModSt.EnumListid.BibleNameHumanPlural
                            Return True

                        ' Place names through family names are listed separately but take no
                        ' action, so these lists alone never make the word count as a proper name.
                        Case Global.QuestionPro.ModSt.EnumListid.BibleNamePlace To Global.QuestionPro.ModSt.EnumListid.FamilyName

                        Case Else

                    End Select
                Next
            End If
        End If

    End Function

    ''' <summary>
    ''' Finds, for each verse, the shortest run of words from its start (or from its end when
    ''' Reverse is set) that no other verse in the array shares. It stores that run's length as
    ''' JumpBeg, or the word position where the run starts as JumpEnd. Each verse is compared with
    ''' every other verse for each run length, so the cost grows with the square of the verse count
    ''' times the run length.
    ''' </summary>
    Public Sub JumpCalc(ByRef JumpVerses() As StructTextData.StructVerse, Reverse As Boolean)
        ' Parses, one per verse, holds that verse's parse fields, already reversed when Reverse is
        ' set. VerseLens keeps each verse's parse upper bound, which is used as its word count
        ' below.
        Dim Parses(JumpVerses.GetUpperBound(0)) As List(Of ModCommon.StructParse)
        Dim ParsesTemp() As ModCommon.StructParse
        Dim VerseLens(JumpVerses.GetUpperBound(0)) As Integer
        Dim TextStr As String
        Dim JumpStr As String
        Dim CountWords As Integer

        For V = 0 To JumpVerses.GetUpperBound(0)
            Parses(V) = New List(Of ModCommon.StructParse)
            ' The raw text is uppercased and each apostrophe followed by a space is removed before
            ' parsing, so neither case nor those apostrophes can make two verses look different.
            ParsesTemp = ModSt.ParseText(Text:=JumpVerses(V).Raw.ToUpper.Replace("' ", " "),
                                         JumpBegAddDelim:=False,
                                         JumpEndTextPos:=0,
                                         ToggleCarryOver:=False,
                                         DelayParsePassage:="")
            VerseLens(V) = ParsesTemp.GetUpperBound(0)
            If Reverse Then
                ' The reversed copy runs from the upper bound down to index 1, so index 0 of the
                ' parse is left out. The forward copy below keeps all elements.
                For P = ParsesTemp.GetUpperBound(0) To 1 Step -1
                    Parses(V).Add(ParsesTemp(P))
                Next
            Else
                Parses(V).AddRange(ParsesTemp)
            End If
        Next
        ' Second pass: with every verse parsed, each verse's run is compared against all others at
        ' the same length.
        For V = 0 To JumpVerses.GetUpperBound(0)
            ModCommon.UpdateProgress(True, V, JumpVerses.Length - 1, "Calculating jumps...")
            ParsesTemp = Parses(V).ToArray
            JumpStr = String.Empty
            ' W grows one word at a time; JumpStr ends as the first run that no other verse
            ' matches. If every length up to the verse's full length is shared, JumpStr is simply
            ' the last run tried.
            For W = 0 To ParsesTemp.GetUpperBound(0)
                JumpStr = ModCommon.ParsesJoin(Parses:=ParsesTemp, BegWord:=0, EndWord:=W, EndDelim:=False, VerseNbrLines:=False).Trim
                Dim Break As Boolean = False
                ' Break is set when some other verse has the same run at this length, meaning the
                ' run is not yet unique and W must grow.
                For Match = 0 To JumpVerses.GetUpperBound(0)
                    Dim MatchParses() As ModCommon.StructParse
                    MatchParses = Parses(Match).ToArray
                    If Not V = Match Then
                        Dim MatchStr = ModCommon.ParsesJoin(Parses:=MatchParses, BegWord:=0, EndWord:=W, EndDelim:=False, VerseNbrLines:=False).Trim
                        If MatchStr = JumpStr Then
                            Break = True
                            Exit For
                        End If
                    End If
                Next
                If Not Break Then
                    Exit For
                End If
            Next
            ' The unique run is counted in words again, because the joined text is what was
            ' compared, not the field count.
            CountWords = ModCommon.StringWordCount(JumpStr.Trim)

            If Reverse Then
                ' In reverse mode the run counts back from the last word. For example, VerseLens
                ' 10 and a 3-word run give JumpEnd 10 - 3 + 1 = 8, covering words 8 to 10. Values
                ' below 1 are raised to 1.
                JumpVerses(V).JumpEnd = VerseLens(V) - CountWords + 1
                If JumpVerses(V).JumpEnd < 1 Then
                    JumpVerses(V).JumpEnd = 1
                End If
            Else
                ' A forward run can count more words than the verse's upper bound, so it is
                ' capped. For example, a verse unique after 3 words gets JumpBeg 3.
                If CountWords > VerseLens(V) Then
                    CountWords = VerseLens(V)
                End If
                JumpVerses(V).JumpBeg = CountWords
            End If
        Next
        ' Closing progress call with zero counts and empty text once all verses are done.
        ModCommon.UpdateProgress(True, 0, 0, "")
    End Sub

    ''' <summary>
    ''' Writes each verse's JumpBeg and JumpEnd back to the Verse table, one UPDATE per verse, in a
    ''' single call to SQLiteCmd.
    ''' </summary>
    Public Sub JumpSave(JumpVerses() As StructTextData.StructVerse)
        Dim Sqls As New List(Of String)

        For Each JumpVerse In JumpVerses
            ' Verses with Key 0 or below have no database row to update and are skipped.
            If JumpVerse.Key > 0 Then
                Sqls.Add("UPDATE Verse SET VerseJumpBeg=" & JumpVerse.JumpBeg.ToString & ", VerseJumpEnd=" & JumpVerse.JumpEnd.ToString & " WHERE VerseKey=" & JumpVerse.Key.ToString)
            End If
        Next

        ' All statements are collected first and passed together, so none is run until the whole
        ' list is built.
        ModSql.SQLiteCmd(ModSt.FileSt(False), Sqls)
    End Sub

    ''' <summary>
    ''' Builds one entry per verse index in Refxs, holding the verse's jump text and its word span.
    ''' The entries are then ordered according to JumpOption. Returns Nothing when Refxs is empty.
    ''' </summary>
    Public Function JumpToEntry(Refxs() As Integer, JumpOption As Global.QuestionPro.ModSt.EnumJumpConfig, WholeVerseWithDelim As Boolean, Delim As String) As StructEntry()
        Dim Entrys As List(Of StructEntry)
        Dim JumpEntrys() As StructEntry
        Dim Verses(TextData.Verses.GetUpperBound(0)) As StructTextData.StructVerse
        Dim ParseFields() As StructParse
        Dim SectionxMatch As Integer
        Dim EntryWordx As Integer
        Dim Chrono As New List(Of StructTextData.StructVerse)
        Dim ChronoArray() As StructTextData.StructVerse

        ' For the TNP and NET orgcodes, forward jumps are recomputed from the current verse texts.
        ' For all others, the JumpBeg and JumpEnd already held in TextData.Verses are used.
        Select Case ModInfo.Orgcodex
            Case EnumOrgcodex.TNP, EnumOrgcodex.NET
                'Sort the verses chronologially based on verse jump, not verse text order 

                For V = 1 To TextData.Verses.GetUpperBound(0)
                    ' Copying starts at index 1, so slot 0 is not part of the comparison.
                    Chrono.Add(TextData.Verses(V))
                Next
                ChronoArray = Chrono.ToArray
                ' JumpCalc works on the copy, so TextData.Verses keeps its own jump values.
                JumpCalc(ChronoArray, False)

                ' Each verse goes back into the slot given by its Key, which assumes a verse's Key
                ' equals its index. Slot 0 stays at its default.
                For Each Verse In ChronoArray
                    Verses(Verse.Key) = Verse
                Next

            Case Else 'Just copy the input array
                ' Array assignment makes Verses refer to the same array as TextData.Verses, so the
                ' size allocated in the declaration is not used here.
                Verses = TextData.Verses
        End Select

        'Run through each literal section and add to Entry's begining at the punctuation or first word of the precise section
        Entrys = New List(Of StructEntry)
        ' Each entry has exactly one location. Refx and Locator always come from TextData.Verses,
        ' even when the jump values come from the recomputed copy.
        For S = 0 To Refxs.GetUpperBound(0)
            Dim Entry As New StructEntry
            Entry.Locations = New StructLocation(0) {}
            Entry.Locations(0).Refx = Refxs(S)
            Entry.Locations(0).Locator = TextData.Verses(Refxs(S))._Locator

            Select Case JumpOption
                Case EnumJumpConfig.Jump, EnumJumpConfig.Alphabetical
                    ' Forward jumps always start at word 1 and span JumpBeg words, so Wlen below
                    ' equals JumpBeg.
                    Entry.Locations(0).Wpos = 1

                    EntryWordx = Verses(Refxs(S)).JumpBeg
                    ' With WholeVerseWithDelim the entry keeps the whole verse with Delim inserted
                    ' after the jump word. For example, JumpBeg 3 and Delim "/" give "w1 w2 w3/ w4
                    ' ...", keeping any punctuation that follows w3. Without it, the entry holds
                    ' only the first JumpBeg words, in uppercase.
                    If WholeVerseWithDelim Then
                        ParseFields = ModSt.ParseText(Text:=Verses(Refxs(S)).Text,
                                                      JumpBegAddDelim:=False,
                                                      JumpEndTextPos:=0,
                                                      ToggleCarryOver:=False,
                                                      DelayParsePassage:="")
                        ' When JumpBeg points past the parsed fields, the delimiter is appended to
                        ' the last field instead, marking the end of the verse.
                        If EntryWordx > ParseFields.Length - 1 Then
                            ParseFields(ParseFields.GetUpperBound(0)).Aft &= Delim & " "
                        Else
                            ParseFields(EntryWordx).Aft = ParseFields(EntryWordx).Aft.Trim & Delim & " "
                        End If
                        Entry.Text = ModCommon.ParsesJoin(Parses:=ParseFields,
                                                          BegWord:=-1, EndWord:=-1,
                                                          EndDelim:=False, VerseNbrLines:=False)
                    Else
                        Entry.Text = ParseWords(Verses(Refxs(S)).Text, 0, Verses(Refxs(S)).JumpBeg, False, False).ToUpper
                    End If

                    Entry.Locations(0).Wlen = EntryWordx

                Case EnumJumpConfig.ReverseAlphabetical, EnumJumpConfig.Reverse, EnumJumpConfig.ReverseAlphabeticalByChapter
                    'Reverse fill entry from end
                    ParseFields = ModSt.ParseText(Text:=Verses(Refxs(S)).Text,
                                                      JumpBegAddDelim:=False,
                                                      JumpEndTextPos:=0,
                                                      ToggleCarryOver:=False,
                                                      DelayParsePassage:="")
                    ' The text is built from the last word back to JumpEnd, so it reads backwards
                    ' and sorts by the verse's ending. For example, upper bound 10 and JumpEnd 8
                    ' give "W10 W9 W8 ", Wpos 8 and Wlen 10 - 8 + 1 = 3.
                    For W = ParseFields.GetUpperBound(0) To Verses(Refxs(S)).JumpEnd Step -1
                        Entry.Text &= ParseFields(W).Word.ToUpper & " "
                    Next
                    Entry.Locations(0).Wpos = Verses(Refxs(S)).JumpEnd
                    Entry.Locations(0).Wlen = ParseFields.Length - Verses(Refxs(S)).JumpEnd

                    ' TextTag holds the same span in normal reading order. It replaces Text after
                    ' sorting, so the order follows the reversed words while the shown text reads
                    ' forwards.
                    Entry.TextTag = ModSt.ParseWords(Verses(Entry.Locations(0).Refx).Text, Entry.Locations(0).Wpos, Entry.Locations(0).Wpos + Entry.Locations(0).Wlen - 1, False, False).ToUpper
            End Select
            Entrys.Add(Entry)
        Next
        ModCommon.UpdateProgress(True, 0, 0, "")

        JumpEntrys = Nothing
        If Entrys.Count > 0 Then
            JumpEntrys = Entrys.ToArray
            ' Only the alphabetical options are sorted. Jump and Reverse keep the order of Refxs.
            ' The Alpha comparer orders by Text, then by Locator, Refx and Wpos.
            Select Case JumpOption
                Case EnumJumpConfig.Alphabetical,
                     EnumJumpConfig.ReverseAlphabetical,
                     EnumJumpConfig.ReverseAlphabeticalByChapter
                    Array.Sort(Array:=JumpEntrys, comparer:=New IComparerSortEntry(ModCommon.EnumSortOrder.Alpha))
            End Select

            ' Regrouping keeps the alphabetical order within each group, because entries are taken
            ' in their sorted order for each chapter or section in turn. An entry whose verse's
            ' section or chapter is outside the looped range is not carried over.
            If JumpOption = EnumJumpConfig.ReverseAlphabeticalByChapter Then
                Dim JumpChapterEntrys As List(Of StructEntry) = New List(Of StructEntry)
                If ForceBreakdownMode Then
                    'Consider each section sucession as new chapter
                    For S = 0 To ForceBreakdownModeSections.Length - 1
                        ' Sections are matched by index from 0 to the section count minus 1.
                        For Each JumpEntry In JumpEntrys
                            If TextData.Verses(JumpEntry.Locations(0).Refx)._Sectionx = S Then
                                JumpChapterEntrys.Add(JumpEntry)
                            End If
                        Next
                    Next
                Else
                    'Use chapter breaks
                    For C = 1 To TextData.Chapters.GetUpperBound(0)
                        ' Chapters are matched by key from 1 to the upper bound of
                        ' TextData.Chapters.
                        For Each JumpEntry In JumpEntrys
                            If TextData.Verses(JumpEntry.Locations(0).Refx).ChapterKey = C Then
                                JumpChapterEntrys.Add(JumpEntry)
                            End If
                        Next
                    Next
                End If
                JumpEntrys = JumpChapterEntrys.ToArray
            End If

            ' For every reverse option, the backwards sort text is swapped for its forward
            ' TextTag. This step must stay after all sorting and regrouping.
            Select Case JumpOption
                Case ModSt.EnumJumpConfig.ReverseAlphabetical, ModSt.EnumJumpConfig.Reverse, ModSt.EnumJumpConfig.ReverseAlphabeticalByChapter
                    For D = 0 To JumpEntrys.GetUpperBound(0)
                        JumpEntrys(D).Text = JumpEntrys(D).TextTag
                    Next
            End Select
        End If

        Return JumpEntrys
    End Function

    ''' <summary>
    ''' Returns the verse text with "/ " placed after its jump word, so the jump point shows in the
    ''' text. If JumpBeg is 0 the text is returned unmarked.
    ''' </summary>
    Public Function JumpMark(Refx As Integer) As String
        Dim Str As String
        Dim Fields() As ModCommon.StructParse

        Str = String.Empty

        Fields = ModCommon.ParseGeneric(ModSt.TextData.Verses(Refx).Text, 0, True, "")
        If ModSt.TextData.Verses(Refx).JumpBeg > 0 Then
            ' The field's trailing text is trimmed before the slash is added, so the mark sits
            ' right against the word and its punctuation.
            Fields(ModSt.TextData.Verses(Refx).JumpBeg).Aft = Fields(ModSt.TextData.Verses(Refx).JumpBeg).Aft.Trim & "/ "
        End If
        Str = ModCommon.ParsesJoin(Parses:=Fields, BegWord:=-1, EndWord:=-1, EndDelim:=False, VerseNbrLines:=False)

        Return Str
    End Function

    ''' <summary>
    ''' Draws Logo into ImageRect, optionally with a letter-spaced title above it, and returns the
    ''' drawn size. ImageRect is ByRef: on return it holds the final position and size, which the
    ''' caller can use for layout.
    ''' </summary>
    Public Function ImageDraw(g As Graphics, Logo As Bitmap, Align As ModCommon.EnumAlign, ResizeFactor As Single, MaxHeight As Integer, MaxWidth As Integer, AddTitle As Boolean, TitleColor As Color, ByRef ImageRect As Rectangle) As Size
        Dim ImageSize As New Size
        ImageSize.Width = ImageRect.Width
        ImageSize.Height = ImageRect.Height

        ' A ResizeFactor of 0 is treated as 1, so an unset factor cannot shrink the image to
        ' nothing.
        If ResizeFactor = 0 Then
            ResizeFactor = 1
        End If

        Dim TitleHeight As Single
        Dim Scale As Single
        ' A zero width means no size was given. The logo starts at half size and shrinks in steps
        ' of 0.05 until it fits MaxHeight, where a MaxHeight of 0 means no limit. For example, a
        ' 400-pixel-high logo with MaxHeight 150 goes 200, 180, 160, then stops at 140 with scale
        ' 0.35.
        If ImageRect.Width = 0 Then
            Scale = 0.5
            Do
                ImageSize.Width = CInt(Logo.Width * Scale * ResizeFactor)
                ImageSize.Height = CInt(Logo.Height * Scale * ResizeFactor)
                If MaxHeight = 0 Or ImageSize.Height <= MaxHeight Then
                    Exit Do
                End If
                ' Scale - 0.05 is a Double, so it is converted back to Single.
                Scale = CSng(Scale - 0.05)
            Loop
        End If

        Select Case Align
            Case ModCommon.EnumAlign.Center
                ' Centering shifts X by half the spare width. For example, MaxWidth 300 and an
                ' image width of 200 move X right by 50.
                ImageRect.X = CInt(ImageRect.X + (MaxWidth / 2 - ImageSize.Width / 2))
        End Select

        TitleHeight = 0
        If AddTitle Then
            Select Case ModCommon.ModInfo.Orgcodex
                Case ModCommon.EnumOrgcodex.BBB
                    Dim OffsetY As Integer = -8
                    ' The title font is a third of the image height, so the title scales with the
                    ' logo.
                    Dim FontSize As Single = CSng(ImageSize.Height / 3)
                    Dim TitleFont As New Font("Arial", FontSize, FontStyle.Regular)
                    Dim Title As String = "BEGINNER"
                    Dim CharWidths(Title.Length - 1) As Single
                    Dim TotalWidth As Single = 0
                    Dim Gap, Spacing, PosX As Single

                    For C = 0 To Title.Length - 1
                        CharWidths(C) = ModCommon.MeasureTextWidth(g, Title.Substring(C, 1), TitleFont)
                        TotalWidth += CharWidths(C)
                    Next
                    Gap = ImageSize.Width - TotalWidth
                    ' The space left after measuring each letter is split evenly over the gaps
                    ' between letters (7 for an 8-letter title), so the title spans exactly the
                    ' image width. If the letters are wider than the image, Spacing is negative
                    ' and the letters are drawn closer together.
                    Spacing = Gap / (Title.Length - 1)
                    PosX = ImageRect.X
                    For C = 0 To Title.Length - 1
                        Dim CharRect As New Rectangle(CInt(PosX), ImageRect.Y + OffsetY, ImageSize.Width, TitleFont.Height)
                        Using TitleBrush As New SolidBrush(TitleColor)
                            g.DrawString(Title.Substring(C, 1), TitleFont, TitleBrush, CharRect)
                        End Using
                        PosX += CharWidths(C) + Spacing
                    Next
                    ' The -8 offset lifts the title above ImageRect.Y. The image is pushed down
                    ' only by the font height minus 8, so the two overlap slightly.
                    TitleHeight = TitleFont.Height + OffsetY
                    TitleFont.Dispose()
            End Select
        End If

        ' The title height is added before the rectangle is drawn, so the image sits below the
        ' title. Without a title the offset is 0.
        ImageRect.Y = CInt(ImageRect.Y + TitleHeight)
        ImageRect.Width = ImageSize.Width
        ImageRect.Height = ImageSize.Height
        g.InterpolationMode = System.Drawing.Drawing2D.InterpolationMode.HighQualityBicubic
        g.SmoothingMode = System.Drawing.Drawing2D.SmoothingMode.AntiAlias
        g.TextRenderingHint = System.Drawing.Text.TextRenderingHint.AntiAlias
        g.CompositingQuality = System.Drawing.Drawing2D.CompositingQuality.HighQuality
        ' The whole source bitmap is drawn into the rectangle, scaling it to ImageSize.
        g.DrawImage(Logo, ImageRect, 0, 0, Logo.Width, Logo.Height, GraphicsUnit.Pixel)

        Return ImageSize
    End Function

    ''' <summary>
    ''' Builds a logo name from a prefix, an optional division or orgcode name, and Arg. For
    ''' example, Georg False, AddOrgcode True, Division None, UseFamilyLogo True and BBB give
    ''' "LogoBBT_" followed by Arg. No extension is added, so Arg must carry any that is needed.
    ''' </summary>
    Public Function LogoGetFile(PathLogos As String, TempOrgcodex As ModCommon.EnumOrgcodex, Division As ModCommon.EnumDivision, AddOrgcode As Boolean, UseFamilyLogo As Boolean, Arg As String, Georg As Boolean) As String
        Dim FileName As String = String.Empty

        If Georg Then
            ' With Georg the name begins with the folder and a backslash and has no "Logo" prefix.
            ' Otherwise it begins with "Logo" and no folder.
            FileName = PathLogos & "\"
        Else
            FileName &= "Logo"
        End If

        If UseFamilyLogo Then
            Select Case TempOrgcodex
                Case ModCommon.EnumOrgcodex.BBB
                    ' The family logo swaps BBB for BBT. Other orgcodes are unchanged.
                    TempOrgcodex = ModCommon.EnumOrgcodex.BBT
            End Select
        End If

        If AddOrgcode Then
            If Division <> ModCommon.EnumDivision.None Then
                ' A division takes precedence over the orgcode. The enum's member name is what
                ' gets appended.
                FileName &= Division.ToString
            Else
                FileName &= TempOrgcodex.ToString
            End If
        End If

        FileName = FileName & "_" & Arg

        Return FileName
    End Function

    ''' <summary>
    ''' Orders concordance items by the sort order given to the constructor. Each Select Case True
    ''' goes to the first key that differs. Items equal on every key, or a sort order not handled
    ''' here, compare as 0.
    ''' </summary>
    Public Class IComparerSortConcord : Implements System.Collections.IComparer
        Private SortOrder As ModCommon.EnumSortOrder
        Public Sub New(InSortOrder As ModCommon.EnumSortOrder)
            SortOrder = InSortOrder
        End Sub

        Private Function ModCommon_IComparerSortConcord_Compare(InX As Object, InY As Object) As Integer Implements System.Collections.IComparer.Compare

            Dim X As StructConcord
            Dim Y As StructConcord
            Dim Result As Integer

            X = DirectCast(InX, StructConcord)
            Y = DirectCast(InY, StructConcord)
            Select Case SortOrder
                Case ModCommon.EnumSortOrder.Chrono
                    ' Chrono orders by verse index, then by word position.
                    Select Case True
                        Case X.Location.Refx <> Y.Location.Refx
                            Result = X.Location.Refx.CompareTo(Y.Location.Refx)
                        Case X.Location.Wpos <> Y.Location.Wpos
                            Result = X.Location.Wpos.CompareTo(Y.Location.Wpos)
                    End Select
                Case ModCommon.EnumSortOrder.Alpha
                    Select Case True
                        Case X.WordxKey <> Y.WordxKey
                            Result = X.WordxKey.CompareTo(Y.WordxKey)
                        Case X.Location.Refx <> Y.Location.Refx
                            Result = X.Location.Refx.CompareTo(Y.Location.Refx)
                        Case X.Location.Wpos <> Y.Location.Wpos
                            Result = X.Location.Wpos.CompareTo(Y.Location.Wpos)
                    End Select
                Case ModCommon.EnumSortOrder.WordxByLocator
                    Select Case True
                        Case X.WordxKey <> Y.WordxKey
                            Result = X.WordxKey.CompareTo(Y.WordxKey)
                        Case X.Location.Locator <> Y.Location.Locator
                            Result = X.Location.Locator.CompareTo(Y.Location.Locator)
                        Case X.Location.Wpos <> Y.Location.Wpos
                            Result = X.Location.Wpos.CompareTo(Y.Location.Wpos)
                    End Select
            End Select

            Return Result
        End Function
    End Class

    ''' <summary>
    ''' Orders StructEntry items for Array.Sort by the sort order given to the constructor. Several
    ''' orders read chapter, section, locator or number from the shared TextData.Verses, so that
    ''' data must be loaded before sorting. Most orders look only at the first location.
    ''' </summary>
    Public Class IComparerSortEntry : Implements System.Collections.IComparer
        Private SortOrder As ModCommon.EnumSortOrder
        Public Sub New(InSortOrder As ModCommon.EnumSortOrder)
            SortOrder = InSortOrder
        End Sub

        ''' <summary>
        ''' As in the concordance comparer, the result stays 0 when all keys match or the sort order
        ''' has no case here.
        ''' </summary>
        Private Function ModCommon_IComparerSortEntry_Compare(InX As Object, InY As Object) As Integer Implements System.Collections.IComparer.Compare

            Dim X, Y As ModSt.StructEntry
            Dim Result As Integer

            X = DirectCast(InX, ModSt.StructEntry)
            Y = DirectCast(InY, ModSt.StructEntry)
            Select Case SortOrder
                Case ModCommon.EnumSortOrder.Key
                    Result = X.Key.CompareTo(Y.Key)
                ' Chrono orders by verse index, word position, Posi and Wlen, then by Listid, so
                ' shorter spans come first at the same position.
                Case ModCommon.EnumSortOrder.Chrono
                    Select Case True
                        Case X.Locations(0).Refx <> Y.Locations(0).Refx
                            Result = X.Locations(0).Refx.CompareTo(Y.Locations(0).Refx)
                        Case X.Locations(0).Wpos <> Y.Locations(0).Wpos
                            Result = X.Locations(0).Wpos.CompareTo(Y.Locations(0).Wpos)
                        Case X.Locations(0).Posi <> Y.Locations(0).Posi
                            Result = X.Locations(0).Posi.CompareTo(Y.Locations(0).Posi)
                        Case X.Locations(0).Wlen <> Y.Locations(0).Wlen
                            Result = X.Locations(0).Wlen.CompareTo(Y.Locations(0).Wlen)
                        Case X.Listid <> Y.Listid
                            Result = X.Listid.CompareTo(Y.Listid)
                    End Select
                ' ChronoHigh compares the locators of the verses at ChronoHighRefx rather than the
                ' entry's own locations.
                Case ModCommon.EnumSortOrder.ChronoHigh
                    Select Case True
                        Case ModSt.TextData.Verses(X.ChronoHighRefx)._Locator <> ModSt.TextData.Verses(Y.ChronoHighRefx)._Locator
                            Result = ModSt.TextData.Verses(X.ChronoHighRefx)._Locator.CompareTo(ModSt.TextData.Verses(Y.ChronoHighRefx)._Locator)
                        Case X.ChronoHighWpos <> Y.ChronoHighWpos
                            Result = X.ChronoHighWpos.CompareTo(Y.ChronoHighWpos)
                    End Select
                ' Text is compared with String.CompareTo, which follows the current culture rather
                ' than ordinal order. Locator, Refx and Wpos break ties.
                Case ModCommon.EnumSortOrder.Alpha
                    Select Case True
                        Case X.Text <> Y.Text
                            Result = X.Text.CompareTo(Y.Text)
                        Case X.Locations(0).Locator <> Y.Locations(0).Locator
                            Result = X.Locations(0).Locator.CompareTo(Y.Locations(0).Locator)
                        Case X.Locations(0).Refx <> Y.Locations(0).Refx
                            Result = X.Locations(0).Refx.CompareTo(Y.Locations(0).Refx)
                        Case X.Locations(0).Wpos <> Y.Locations(0).Wpos
                            Result = X.Locations(0).Wpos.CompareTo(Y.Locations(0).Wpos)
                    End Select
                ' Groups by the chapter of the first location's verse before comparing text.
                Case ModCommon.EnumSortOrder.AlphaByChapter
                    Select Case True
                        Case ModSt.TextData.Verses(X.Locations(0).Refx).ChapterKey <> ModSt.TextData.Verses(Y.Locations(0).Refx).ChapterKey
                            Result = ModSt.TextData.Verses(X.Locations(0).Refx).ChapterKey.CompareTo(ModSt.TextData.Verses(Y.Locations(0).Refx).ChapterKey)
                        Case X.Text <> Y.Text
                            Result = X.Text.CompareTo(Y.Text)
                        Case X.Locations(0).Locator <> Y.Locations(0).Locator
                            Result = X.Locations(0).Locator.CompareTo(Y.Locations(0).Locator)
                        Case X.Locations(0).Refx <> Y.Locations(0).Refx
                            Result = X.Locations(0).Refx.CompareTo(Y.Locations(0).Refx)
                        Case X.Locations(0).Wpos <> Y.Locations(0).Wpos
                            Result = X.Locations(0).Wpos.CompareTo(Y.Locations(0).Wpos)
                    End Select
                ' Groups by the section of the last location's verse, so multi-location entries
                ' are placed by where they end.
                Case ModCommon.EnumSortOrder.AlphaBySection
                    Select Case True
                        Case ModSt.TextData.Verses(X.Locations(X.Locations.Length - 1).Refx)._Sectionx <> ModSt.TextData.Verses(Y.Locations(Y.Locations.Length - 1).Refx)._Sectionx
                            Result = ModSt.TextData.Verses(X.Locations(X.Locations.Length - 1).Refx)._Sectionx.CompareTo(ModSt.TextData.Verses(Y.Locations(Y.Locations.Length - 1).Refx)._Sectionx)
                        Case X.Text <> Y.Text
                            Result = X.Text.CompareTo(Y.Text)
                        Case X.Locations(0).Locator <> Y.Locations(0).Locator
                            Result = X.Locations(0).Locator.CompareTo(Y.Locations(0).Locator)
                        Case X.Locations(0).Refx <> Y.Locations(0).Refx
                            Result = X.Locations(0).Refx.CompareTo(Y.Locations(0).Refx)
                        Case X.Locations(0).Wpos <> Y.Locations(0).Wpos
                            Result = X.Locations(0).Wpos.CompareTo(Y.Locations(0).Wpos)
                    End Select
                ' Alt sorts on TextTag. JumpToEntry fills TextTag only for the reverse jump
                ' options.
                Case ModCommon.EnumSortOrder.Alt
                    Select Case True
                        Case X.TextTag <> Y.TextTag
                            Result = X.TextTag.CompareTo(Y.TextTag)
                        Case X.Locations(0).Refx <> Y.Locations(0).Refx
                            Result = X.Locations(0).Refx.CompareTo(Y.Locations(0).Refx)
                        Case X.Locations(0).Wpos <> Y.Locations(0).Wpos
                            Result = X.Locations(0).Wpos.CompareTo(Y.Locations(0).Wpos)
                    End Select
                ' Random and Used both order by the Random field, so the order is only as random
                ' as the values put in it.
                Case ModCommon.EnumSortOrder.Random, ModCommon.EnumSortOrder.Used
                    Result = X.Random.CompareTo(Y.Random)
                Case ModCommon.EnumSortOrder.Kind
                    Select Case True
                        Case X.Listid <> Y.Listid
                            Result = X.Listid.CompareTo(Y.Listid)
                        Case X.Locations(0).Refx <> Y.Locations(0).Refx
                            Result = X.Locations(0).Refx.CompareTo(Y.Locations(0).Refx)
                        Case X.Locations(0).Wpos <> Y.Locations(0).Wpos
                            Result = X.Locations(0).Wpos.CompareTo(Y.Locations(0).Wpos)
                    End Select
                ' Orders by the verse's Nbr, so verses with the same number in different chapters
                ' sit together.
                Case ModCommon.EnumSortOrder.VerseNbr
                    Dim Nbr1 = ModSt.TextData.Verses(X.Locations(0).Refx).Nbr
                    Dim Nbr2 = ModSt.TextData.Verses(Y.Locations(0).Refx).Nbr
                    Select Case True
                        Case Nbr1 <> Nbr2
                            Result = Nbr1.CompareTo(Nbr2)
                        Case X.Locations(0).Refx <> Y.Locations(0).Refx
                            Result = X.Locations(0).Refx.CompareTo(Y.Locations(0).Refx)
                        Case X.Locations(0).Wpos <> Y.Locations(0).Wpos
                            Result = X.Locations(0).Wpos.CompareTo(Y.Locations(0).Wpos)
                    End Select
                ' Within the same word, ties are broken by Random, which mixes that word's
                ' occurrences.
                Case ModCommon.EnumSortOrder.WordxKey
                    Select Case True
                        Case X.WordxKey <> Y.WordxKey
                            Result = X.WordxKey.CompareTo(Y.WordxKey)
                        Case X.Random <> Y.Random
                            Result = X.Random.CompareTo(Y.Random)
                    End Select
                Case ModCommon.EnumSortOrder.WordxByLocator 'Used in picking a random word to find in text
                    Select Case True
                        Case X.WordxKey <> Y.WordxKey
                            Result = X.WordxKey.CompareTo(Y.WordxKey)
                        Case X.Locations(0).Locator <> Y.Locations(0).Locator
                            Result = X.Locations(0).Locator.CompareTo(Y.Locations(0).Locator)
                        Case X.Locations(0).Wpos <> Y.Locations(0).Wpos
                            Result = X.Locations(0).Wpos.CompareTo(Y.Locations(0).Wpos)
                        Case X.Locations(0).Posi <> Y.Locations(0).Posi
                            Result = X.Locations(0).Posi.CompareTo(Y.Locations(0).Posi)
                        Case X.Locations(0).Wlen <> Y.Locations(0).Wlen
                            Result = X.Locations(0).Wlen.CompareTo(Y.Locations(0).Wlen)
                        Case X.Listid <> Y.Listid
                            Result = X.Listid.CompareTo(Y.Listid)
                    End Select
                Case ModCommon.EnumSortOrder.Locator
                    Select Case True
                        Case X.Locations(0).Locator <> Y.Locations(0).Locator
                            Result = X.Locations(0).Locator.CompareTo(Y.Locations(0).Locator)
                        Case X.Locations(0).Wpos <> Y.Locations(0).Wpos
                            Result = X.Locations(0).Wpos.CompareTo(Y.Locations(0).Wpos)
                        Case X.Locations(0).Posi <> Y.Locations(0).Posi
                            Result = X.Locations(0).Posi.CompareTo(Y.Locations(0).Posi)
                        Case X.Locations(0).Wlen <> Y.Locations(0).Wlen
                            Result = X.Locations(0).Wlen.CompareTo(Y.Locations(0).Wlen)
                        Case X.Listid <> Y.Listid
                            Result = X.Listid.CompareTo(Y.Listid)
                    End Select
                ' LocatorHigh uses the last location throughout, ordering entries by where they
                ' end.
                Case ModCommon.EnumSortOrder.LocatorHigh
                    Select Case True
                        Case X.Locations(X.Locations.Length - 1).Locator <> Y.Locations(Y.Locations.Length - 1).Locator
                            Result = X.Locations(X.Locations.Length - 1).Locator.CompareTo(Y.Locations(Y.Locations.Length - 1).Locator)
                        Case X.Locations(X.Locations.Length - 1).Wpos <> Y.Locations(Y.Locations.Length - 1).Wpos
                            Result = X.Locations(X.Locations.Length - 1).Wpos.CompareTo(Y.Locations(Y.Locations.Length - 1).Wpos)
                        Case X.Locations(X.Locations.Length - 1).Posi <> Y.Locations(Y.Locations.Length - 1).Posi
                            Result = X.Locations(X.Locations.Length - 1).Posi.CompareTo(Y.Locations(Y.Locations.Length - 1).Posi)
                        Case X.Locations(X.Locations.Length - 1).Wlen <> Y.Locations(Y.Locations.Length - 1).Wlen
                            Result = X.Locations(X.Locations.Length - 1).Wlen.CompareTo(Y.Locations(Y.Locations.Length - 1).Wlen)
                        Case X.Listid <> Y.Listid
                            Result = X.Listid.CompareTo(Y.Listid)
                    End Select
                ' Groups entries by word length, shortest first, then orders them randomly within
                ' each length.
                Case ModCommon.EnumSortOrder.WlenRandom
                    Select Case True
                        Case X.Locations(0).Wlen <> Y.Locations(0).Wlen
                            Result = X.Locations(0).Wlen.CompareTo(Y.Locations(0).Wlen)
                        Case X.Random <> Y.Random
                            Result = X.Random.CompareTo(Y.Random)
                    End Select
                Case ModCommon.EnumSortOrder.Listid
                    Select Case True
                        Case X.Listid <> Y.Listid
                            Result = X.Listid.CompareTo(Y.Listid)
                        Case X.Locations(0).Refx <> Y.Locations(0).Refx
                            Result = X.Locations(0).Refx.CompareTo(Y.Locations(0).Refx)
                        Case X.Locations(0).Wpos <> Y.Locations(0).Wpos
                            Result = X.Locations(0).Wpos.CompareTo(Y.Locations(0).Wpos)
                        Case X.Locations(0).Posi <> Y.Locations(0).Posi
                            Result = X.Locations(0).Posi.CompareTo(Y.Locations(0).Posi)
                    End Select
                ' Value takes priority, then Text, then position.
                Case ModCommon.EnumSortOrder.Value
                    Select Case True
                        Case X.Value <> Y.Value
                            Result = X.Value.CompareTo(Y.Value)
                        Case X.Text <> Y.Text
                            Result = X.Text.CompareTo(Y.Text)
                        Case X.Locations(0).Refx <> Y.Locations(0).Refx
                            Result = X.Locations(0).Refx.CompareTo(Y.Locations(0).Refx)
                        Case X.Locations(0).Wpos <> Y.Locations(0).Wpos
                            Result = X.Locations(0).Wpos.CompareTo(Y.Locations(0).Wpos)
                    End Select
            End Select

            ' Result keeps its default of 0 when no key differs.
            Return Result
        End Function
    End Class

    Private Partial Class IComparerSortHilite
        Implements System.Collections.IComparer
    End Class
End Module
