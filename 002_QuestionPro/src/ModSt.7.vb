' Builds marked-up text for one passage by splitting it into word parses and stacking several
' parallel markup layers around each word, then joining them into one string. HiliteFormat fills a
' verse-jump layer itself and calls the hilite, keyword, manlist and htag helpers to fill their
' own layers. It then builds the cross-reference and underline layers and concatenates everything
' in a fixed nesting order. Every layer array shares the parse array's upper bound and is walked
' from index 1, while HiliteHot is shared between the hilite and keyword passes. TwiceUsedGetRefxs
' supplies the cross-reference layer with the other verse that a twice-used word appears in.
Imports QuestionPro.ModCommon
Imports QuestionPro.ModRtz
Imports QuestionPro.ModSettings

Partial Module ModSt

    ''' <summary>
    ''' Hilites, Htags and HtagSelstart are ByRef: Htags may be grown, and HtagSelstart ends up
    ''' advanced by the plain-text length of every word parse, so a caller can lay tags from
    ''' successive calls end to end. Fontx and Fontsize only matter for Rtf and Rtz when FontBypass
    ''' is off.
    ''' </summary>
    Public Function HiliteFormat(ByVal Arg As String, ByVal HiliteMode As StructHiliteMode, Optional ByRef Hilites() As StructHilite = Nothing, Optional ByVal HtagFlag As Boolean = False, Optional ByRef Htags() As StructHtag = Nothing, Optional ByRef HtagSelstart As Long = 0, Optional ByVal Fontx As Integer = EnumSettingsFonts.Standard, Optional ByVal Fontsize As Single = 0, Optional ByVal InsertBeforeAft As String = "") As String

        ' ============================================================================================
        ' given unformatted text arg, format it according to hilitestyle, htags, and hilites
        ' ============================================================================================

        Dim x As Integer
        Dim a As Integer
        Dim b As Integer
        Dim Refx As Integer
        Dim HtagMax As Integer
        Dim Parses() As StructParse
        Dim ParseLayer1Verse() As StructParse
        Dim LayerManlists() As StructParse
        Dim LayerHilites() As StructParse
        Dim LayerKeywords() As StructParse
        Dim LayerHtags() As StructParse
        Dim LayerCrossRefs() As StructParse
        Dim HiliteHot() As Integer
        Dim Beg As String
        Dim Prefix As String
        Dim Sufix As String
        Dim RefxOther As Integer
        Dim RefxOtherOrder As Integer
        Dim RefxOtherCount As Integer
        Dim UsedList As List(Of Integer)
        Dim hx As String
        Dim BoxE As String
        Dim BoxS As String

        ' HtagMax is the next free slot in Htags. It starts at the current count, and the helpers
        ' receive it by reference so they can append further tags.
        If Htags IsNot Nothing Then HtagMax = Htags.Length

        ' A lone apostrophe between spaces is glued to the text before it with ChrW(127), and the
        ' last step of the method turns ChrW(127) back into a space. The padding and trim leave
        ' exactly one trailing space; e.g. "a ' b" becomes "a" & ChrW(127) & "' b ".
        Arg = (Arg & Space(1)).Replace(Space(1) & "'" & Space(1), ChrW(127) & "'" & Space(1)).Trim & Space(1)

        ' For Rtf only, one verse-level tag spanning the whole padded text is appended at the
        ' current selection start, before any word tags.
        If HtagFlag And HiliteMode.HtagVersesFlag Then
            If HiliteMode.Scheme = EnumMarkupScheme.Rtf Then
                ReDim Preserve Htags(HtagMax)
                With Htags(HtagMax)
                    .Code = EnumHtagCode.Verse
                    .Location.Refx = HiliteMode.Refxs(0)
                    .Selstart = HtagSelstart
                    .Sellength = Arg.Length
                End With
                HtagMax += 1
            End If
        End If

        If HiliteMode.Refxs IsNot Nothing Then Refx = HiliteMode.Refxs(0) ' this will always be there for studies except first-ever parse
        ' Every loop below reads word parses from index 1 up to the upper bound and skips index 0.
        Parses = ParseText(Arg, True, 0, False, "")

        ' Prompterizer mode keeps only the first character of each word and leaves the Bef and Aft
        ' text intact.
        If HiliteMode.Prompterizer Then
            For jpos As Integer = 1 To Parses.Length - 1
                Parses(jpos).Word = Parses(jpos).Word.Substring(0, 1)
            Next
        End If

        ' Trimming the last word's Aft drops the single trailing space added above.
        If HiliteMode.RemoveLastSpace Then Parses(Parses.Length - 1).Aft = Parses(Parses.Length - 1).Aft.Trim

        ' ParseLayer1Verse holds jump and whole-verse markers; at assembly, entry j wraps outside
        ' word j's own Bef and Aft text.
        ReDim ParseLayer1Verse(Parses.GetUpperBound(0))

        ' jump orgcodex stuff:
        If HiliteMode.JumpFlag Then
            ' JumpBeg and JumpEnd are used as word positions in this verse; a JumpBeg of 0 means
            ' no jump marker at all.
            If TextData.Verses(HiliteMode.Refxs(0)).JumpBeg > 0 Then
                a = TextData.Verses(HiliteMode.Refxs(0)).JumpBeg
                b = TextData.Verses(HiliteMode.Refxs(0)).JumpEnd
                Select Case ModInfo.Orgcodex
                    Case EnumOrgcodex.WEY, EnumOrgcodex.STR
                        ' A circular range is only possible for the Entry and RtrvlEntry
                        ' divisions, and only when JumpEndingFlag is set.
                        Dim JumpCircular As Boolean = False
                        Select Case HiliteMode.Division
                            Case EnumDivision.Entry, EnumDivision.RtrvlEntry
                                JumpCircular = HiliteMode.JumpEndingFlag
                        End Select
                        ' Trimming the Aft of word a lets the slash marker sit directly after the
                        ' word rather than after its space.
                        Parses(a).Aft = Parses(a).Aft.Trim
                        BoxS = RtzBarHighONx(EnumBarStyle.Tight, EnumSettingsColors.Black, False)
                        BoxE = "├BarHighOFF┤"
                        ' Circular case, e.g. a = 7 and b = 3: word 3 gets a bold backslash, the
                        ' box runs from word 1 to the last word, and word 7 is followed by a bold
                        ' slash.
                        If JumpCircular And b > 0 And b <= a Then
                            ' handle the "circular" name ranges. Jump the end to the beg instead of force top of entry for beg
                            ParseLayer1Verse(b).Bef = "├\b1┤\"
                            ParseLayer1Verse(1).Bef &= "├\b1┤" & BoxS
                            ParseLayer1Verse(Parses.GetUpperBound(0)).Aft = BoxE & "├\b0┤"
                            ParseLayer1Verse(a).Aft &= "├\b1┤/"
                            Parses(Parses.GetUpperBound(0)).Aft = Parses(Parses.GetUpperBound(0)).Aft.Trim
                        Else
                            ' normal beg jump up to this verse refx
                            Select Case HiliteMode.Scheme
                                ' Non-circular case: Html and Rtf only add a slash after word a,
                                ' while Rtz also bolds and boxes words 1 through a.
                                Case EnumMarkupScheme.Html
                                    ParseLayer1Verse(a).Aft &= "/ "
                                Case EnumMarkupScheme.Rtf
                                    ParseLayer1Verse(a).Aft = RtzColorx(EnumSettingsColors.Red, True) & "\b1 / \b0 " & RtzColorx(EnumSettingsColors.Black, True)
                                Case EnumMarkupScheme.Rtz
                                    ParseLayer1Verse(1).Bef = "├\b1┤" & BoxS
                                    ParseLayer1Verse(a).Aft = BoxE & "├\b1┤/├\b0┤"
                                    ' When JumpCircular is set but b <= a does not hold, Rtz also
                                    ' marks word b with a bold backslash and reopens the box there
                                    ' until the end of the text.
                                    If JumpCircular Then ' circular to end of entry
                                        ' supported markups are rtf and rtz only (super rare with html)
                                        Select Case HiliteMode.Scheme
                                            Case EnumMarkupScheme.Rtf
                                                ParseLayer1Verse(b).Bef = RtzColorx(EnumSettingsColors.Red, True) & "\b1 \\\b0 " & RtzColorx(EnumSettingsColors.Black, True)
                                            Case EnumMarkupScheme.Rtz
                                                ParseLayer1Verse(b).Bef = "├\b1┤\" & BoxS
                                        End Select
                                        Parses(Parses.GetUpperBound(0)).Aft = Parses(Parses.GetUpperBound(0)).Aft.Trim
                                        ParseLayer1Verse(Parses.GetUpperBound(0)).Aft = BoxE & "├\b0┤"
                                    End If
                            End Select
                        End If
                        ' Every WEY and STR jump ends here and skips the generic handling below.
                        GoTo JumpDone
                End Select

                ' For CMA with JumpBeg above 5, no slash is placed after word a; instead a bold
                ' double bar follows the last word, the same for Rtf and Rtz.
                If ModInfo.Orgcodex = EnumOrgcodex.CMA And a > 5 Then
                    ' v04 Paul's poetic in CMA
                    Select Case HiliteMode.Scheme
                        Case EnumMarkupScheme.Rtf
                            ParseLayer1Verse(Parses.GetUpperBound(0)).Aft = "├\b1┤ǁ├\b0┤"
                        Case EnumMarkupScheme.Rtz
                            ParseLayer1Verse(Parses.GetUpperBound(0)).Aft = "├\b1┤ǁ├\b0┤"
                    End Select
                Else
                    ' Otherwise the marker follows word a. Rtf uses a red bold slash and then
                    ' restores black, Rtz picks its form by orgcodex, and Html gets nothing here.
                    Parses(a).Aft = Parses(a).Aft.Trim

                    Select Case HiliteMode.Scheme
                        Case EnumMarkupScheme.Rtf
                            ParseLayer1Verse(a).Aft = RtzColorx(EnumSettingsColors.Red, True) & "\b1 / \b0 " & RtzColorx(EnumSettingsColors.Black, True)
                        Case EnumMarkupScheme.Rtz
                            Select Case ModInfo.Orgcodex
                                Case EnumOrgcodex.ABB, EnumOrgcodex.FUL, EnumOrgcodex.LIS
                                    ' ABB, FUL and LIS bold every word from the first one through
                                    ' the slash after word a.
                                    ParseLayer1Verse(1).Bef = "├\b1┤"
                                    ParseLayer1Verse(a).Aft = "/ ├\b0┤"
                                Case EnumOrgcodex.CMA
                                    ParseLayer1Verse(a).Aft = "├\b1┤/ ├\b0┤"
                                Case EnumOrgcodex.EXW, EnumOrgcodex.ETY
                                    ' EXW and ETY bold words 1 through a but end with a space
                                    ' rather than a slash.
                                    ParseLayer1Verse(1).Bef = "├\b1┤"
                                    ParseLayer1Verse(a).Aft = " ├\b0┤"
                                Case Else
                                    ParseLayer1Verse(a).Aft = "/ "
                            End Select
                    End Select
                End If
JumpDone:
            End If
        End If

        ' These assignments replace, rather than append to, any jump markup already placed before
        ' the first word and after the last word.
        If HiliteMode.UnderlineEverything And HiliteMode.Scheme <> EnumMarkupScheme.Html Then
            ParseLayer1Verse(1).Bef = RtzBarHighONx(EnumBarStyle.Tight, EnumSettingsColors.Black, False)
            ParseLayer1Verse(Parses.GetUpperBound(0)).Aft = "├BarHighOFF┤"
        End If

        ' Each layer has one entry per word, so entry j of every layer wraps word j.
        ReDim LayerKeywords(Parses.GetUpperBound(0))
        ReDim LayerManlists(Parses.GetUpperBound(0))
        ReDim LayerHilites(Parses.GetUpperBound(0))
        ReDim LayerHtags(Parses.GetUpperBound(0))
        ' HiliteHot is initialized through IntegerInit with -1, the value the keyword pass treats
        ' as unclaimed. Keyword markup is only applied where the entry is still -1 after the
        ' hilite pass, so the order of the next two calls matters.
        HiliteHot = IntegerInit(Parses.GetUpperBound(0), -1)

        If Hilites IsNot Nothing Then HiliteFormatHilites(HtagFlag, Htags, HtagMax, HiliteMode, Parses, LayerHilites, Hilites, HiliteHot, Fontx, Fontsize)
        If HiliteMode.Mode Then HiliteFormatKeywords(HiliteMode, HtagFlag, Htags, HtagMax, Parses, LayerKeywords, HiliteHot)

        ' Manlist markup is limited to these orgcodexes and to verses with a non-negative
        ' _EntryStartx.
        Select Case ModInfo.Orgcodex
            Case EnumOrgcodex.KJV, EnumOrgcodex.ASV, EnumOrgcodex.WEY, EnumOrgcodex.STR
                If HiliteMode.Refxs IsNot Nothing Then
                    If HiliteMode.Refxs(0) > 0 And TextData.Verses(HiliteMode.Refxs(0))._EntryStartx >= 0 Then
                        HiliteFormatManlists(HiliteMode, HtagFlag, Htags, HtagMax, HtagSelstart, Parses, LayerManlists)
                    End If
                End If
        End Select

        If HtagFlag And (HiliteMode.HtagWordsFlag Or HiliteMode.HtagKeywordsFlag) Then HiliteFormatHtag(HiliteMode, HtagFlag, Htags, HtagMax, HtagSelstart, Parses, LayerHtags)

        ReDim LayerCrossRefs(Parses.GetUpperBound(0))

        ' Cross-reference markers are only built for words whose Keyword value is 2. For example,
        ' with one use in verse 10 and one in verse 40, SameVerseCount is 1 against an Occurs of
        ' 2, so a marker naming the other verse is added to the word.
        If HiliteMode.ColorCodedFlag And HiliteMode.CrossRefFlag Then
            For j As Integer = 1 To Parses.GetUpperBound(0)
                Dim k As Integer = TextData.Wordxs(Parses(j).WordxKey).Keyword
                If k = 2 Then
                    UsedList = TwiceUsedGetRefxs(Parses(j).WordxKey, HiliteMode.Refxs(0), RefxOther, RefxOtherCount)
                    ' A single same-verse hit whose Occurs is below the Keyword value gets the
                    ' fixed exp marker instead of a reference.
                    If RefxOtherCount = 1 And TextData.Wordxs(Parses(j).WordxKey).Occurs < TextData.Wordxs(Parses(j).WordxKey).Keyword Then
                        LayerCrossRefs(j).Aft = "╚0<exp>╝"
                    Else
                        If RefxOtherCount <> TextData.Wordxs(Parses(j).WordxKey).Occurs Then
                            ' The counters and affixes are reset for each word, so a word carries
                            ' at most one reference, numbered 0.
                            RefxOtherOrder = 0
                            x = 0
                            Prefix = String.Empty
                            Sufix = String.Empty
                            Beg = String.Empty
                            ' When the word appears in exactly two distinct verses, the other
                            ' verse is parsed. The reference gets "b" if the word is that verse's
                            ' first word, or "e" if it is its last; the first-word test wins.
                            If UsedList.Count = 2 Then
                                Dim UsedParses() As StructParse = ParseGeneric(TextData.Verses(RefxOther).Text, 0, False, "")
                                Select Case True
                                    Case UsedParses(1).Word = Parses(j).Word
                                        ' used as first word
                                        Beg = "b"
                                    Case UsedParses(UsedParses.GetUpperBound(0)).Word = Parses(j).Word
                                        ' used as last word
                                        Beg = "e"
                                End Select
                            End If
                            ' The label is the padded ref with spaces removed. When Books has
                            ' upper bound 1, the book name is dropped as well.
                            hx = RefPad(TextData.Verses(RefxOther).Ref)
                            If TextData.Books.GetUpperBound(0) = 1 Then
                                hx = hx.Replace(TextData.Books(1).Maxi, "") ' be sure to remove book v2
                            End If
                            hx = hx.Replace(Space(1), "") & Beg
                            ' References outside SubsetDivisionRefs are boxed in light gray; with
                            ' no subset list, nothing is boxed.
                            If HiliteMode.SubsetDivisionRefs IsNot Nothing Then
                                If Not HiliteMode.SubsetDivisionRefs.Contains(TextData.Verses(RefxOther).Ref) Then
                                    hx = RtzBoxONx(EnumBoxStyle.Square, CType(-1, EnumSettingsColors), EnumSettingsColors.LightGray, EnumSettingsColors.Black, False) & hx & "├BoxOFF┤"
                                End If
                            End If
                            Dim BeforeOrAfter As Boolean = False
                            ' In ForceBreakdownMode, earlier or later is decided by comparing
                            ' _Locator values; otherwise the verse indexes are compared directly.
                            If ForceBreakdownMode Then
                                Dim RefxLocatorx As Integer = TextData.Verses(HiliteMode.Refxs(0))._Locator
                                Dim RefxOtherLocatorx As Integer = TextData.Verses(RefxOther)._Locator
                                If RefxOtherLocatorx < RefxLocatorx Then
                                    BeforeOrAfter = True
                                Else
                                    BeforeOrAfter = False
                                End If
                            Else
                                If RefxOther < HiliteMode.Refxs(0) Then
                                    BeforeOrAfter = True
                                End If
                            End If
                            ' An earlier verse goes in the Bef layer with "<" and any other in the
                            ' Aft layer with ">", e.g. "╚0<" & label & "╝".
                            If BeforeOrAfter Then
                                Prefix &= "╚" & RefxOtherOrder.ToString & "<" & hx & "╝"
                                RefxOtherOrder += 1
                            Else
                                Sufix &= "╚" & x.ToString & ">" & hx & "╝"
                                x += 1
                            End If
                            If Prefix <> "" Then LayerCrossRefs(j).Bef = Prefix
                            If Sufix <> "" Then LayerCrossRefs(j).Aft = Sufix
                        End If
                    End If
                End If
            Next
        End If

        Dim LayerUnderline() As StructParse
        ReDim LayerUnderline(Parses.GetUpperBound(0))
        ' Inline start markers in the parse text choose a thick red or blue low bar. End markers
        ' are removed and the Aft is trimmed, and the closing bar regains its trailing space
        ' during assembly.
        If HiliteMode.ColorCodedFlag And HiliteMode.RedUnderlinesFlag Then
            For j As Integer = 1 To Parses.GetUpperBound(0)
                If Parses(j).Bef.Contains("▐→?█") Then
                    Parses(j).Bef = Parses(j).Bef.Replace("▐→?█", "")
                    LayerUnderline(j).Bef = RtzBarLowONx(EnumBarStyle.Thick, EnumSettingsColors.Red)
                ElseIf Parses(j).Bef.Contains("▐→!█") Then
                    Parses(j).Bef = Parses(j).Bef.Replace("▐→!█", "")
                    LayerUnderline(j).Bef = RtzBarLowONx(EnumBarStyle.Thick, EnumSettingsColors.Blue)
                End If
                If Parses(j).Aft.Contains("←▌?█") Then
                    Parses(j).Aft = Parses(j).Aft.Replace("←▌?█", "")
                    Parses(j).Aft = Parses(j).Aft.Trim
                    LayerUnderline(j).Aft = "├BarLowOFF┤"
                ElseIf Parses(j).Aft.Contains("←▌!█") Then
                    Parses(j).Aft = Parses(j).Aft.Replace("←▌!█", "")
                    Parses(j).Aft = Parses(j).Aft.Trim
                    LayerUnderline(j).Aft = "├BarLowOFF┤"
                End If
            Next
        End If

        Dim Fin As String = String.Empty
        Dim FinAft As String = String.Empty
        ' Layers nest symmetrically around the word: underline outermost, then verse markers,
        ' parse text, cross-refs, manlists, keywords, hilites, and htags innermost.
        ' InsertBeforeAft sits just before the word's own Aft.
        For j As Integer = 1 To Parses.GetUpperBound(0)
            Dim Before As String = String.Empty
            Dim After As String = String.Empty
            If HiliteMode.Fitb Then
                Before = "▐→"
                After = "←▌"
            End If
            Dim NewWord As String = Parses(j).Word
            ' Once-used words are replaced by a fixed blank, but the original word still drives
            ' the Htag offset.
            If HiliteMode.OnceUsedWordFitbFlag Then
                If TextData.Wordxs(Parses(j).WordxKey).Occurs = 1 Then
                    NewWord = "____________"
                End If
            End If

            ' (LayerUnderline(j).Aft & Space(1)).TrimStart yields an empty string when no bar
            ' closes here. When one does, it yields "├BarLowOFF┤ ", which puts back the space
            ' trimmed from Aft.
            Fin &= LayerUnderline(j).Bef & ParseLayer1Verse(j).Bef & Parses(j).Bef & LayerCrossRefs(j).Bef & LayerManlists(j).Bef & LayerKeywords(j).Bef & LayerHilites(j).Bef & LayerHtags(j).Bef & Before & NewWord & After & LayerHtags(j).Aft & LayerHilites(j).Aft & LayerKeywords(j).Aft & LayerManlists(j).Aft & LayerCrossRefs(j).Aft & InsertBeforeAft & Parses(j).Aft & ParseLayer1Verse(j).Aft & (LayerUnderline(j).Aft & Space(1)).TrimStart
            ' Offsets advance by the unformatted text only (underline markers removed,
            ' Prompterizer letters kept), never by the markup length.
            HtagSelstart += (Parses(j).Bef & Parses(j).Word & Parses(j).Aft).Length
        Next

        Dim FinBef As String = String.Empty
        ' With FontBypass set, no font, color or background prefix is emitted, and Html never gets
        ' one.
        If HiliteMode.FontBypass = False Then
            Select Case HiliteMode.Scheme
                Case EnumMarkupScheme.Rtf, EnumMarkupScheme.Rtz
                    If Fontsize > 0 Then
                        ' CInt of a Boolean gives -1 for True and 0 for False, and that is what
                        ' RtzFontx receives for bold and italic.
                        FinBef = RtzFontx(Fontx, Fontsize, CInt(HiliteMode.BoldEverything), CInt(HiliteMode.ItalicEverything), 0)
                    End If
                    ' For Rtf and Rtz, the base color, a white background and the ☺ marker precede
                    ' the text whether or not a font command was added.
                    FinBef &= "├cf" & HiliteMode.BaseColorx.ToString & "┤" & RtzBackcolorx(EnumSettingsColors.White, True) & "☺"
                Case EnumMarkupScheme.Html
            End Select
        End If

        ' Closing tags for BoldEverything and ItalicEverything are appended regardless of
        ' FontBypass or scheme.
        If HiliteMode.BoldEverything Then FinAft &= "├\b0┤"
        If HiliteMode.ItalicEverything Then FinAft &= "├\i0┤"

        FinBef &= HiliteMode.InsertFormatting & Fin & FinAft
        ' ChrW(127) placeholders from the start turn back into spaces, including any that ended up
        ' inside markup.
        FinBef = FinBef.Replace(ChrW(127), Space(1))

        Return FinBef
    End Function

    ''' <summary>
    ''' Returns the distinct verse indexes holding WordxKey, in the order the concordance read
    ''' returns them. OtherRefx ends as the last distinct index that differs from TargetRefx, or 0
    ''' if there is none. SameVerseCount counts hits in the same verse as the first hit; e.g. hits
    ''' in verses 5, 5, 9 with target 5 give [5, 9], OtherRefx 9 and SameVerseCount 2.
    ''' </summary>
    Public Function TwiceUsedGetRefxs(ByVal WordxKey As Integer, ByVal TargetRefx As Integer, ByRef OtherRefx As Integer, ByRef SameVerseCount As Integer) As List(Of Integer)

        OtherRefx = 0
        SameVerseCount = 0
        TwiceUsedGetRefxs = New List(Of Integer)

        Dim Concords() As StructConcord = ConcordDbread(Nothing, EnumSearchBy.WordxKey, WordxKey, "", False)
        ' No concordance rows means an empty list with both outputs left at 0.
        If Concords Is Nothing Then Exit Function
        For Each Concord As StructConcord In Concords
            If Not TwiceUsedGetRefxs.Contains(Concord.Location.Refx) Then
                TwiceUsedGetRefxs.Add(Concord.Location.Refx)
                If Concord.Location.Refx <> TargetRefx Then
                    OtherRefx = Concord.Location.Refx
                End If
            End If
            If Concord.Location.Refx = Concords(0).Location.Refx Then
                SameVerseCount += 1
            End If
        Next
    End Function

    ''' <summary>
    ''' Fills LayerKeywords with style on/off markup for each word not already claimed by a hilite.
    ''' Boldness depends on the hilite mode and on the word's Keyword value, capped by an occurrence
    ''' limit.
    ''' </summary>
    Private Sub HiliteFormatKeywords(ByVal HiliteMode As StructHiliteMode, ByVal HtagFlag As Boolean, ByRef Htags() As StructHtag, ByRef HtagMax As Integer, ByRef Parses() As StructParse, ByRef LayerKeywords() As StructParse, ByRef HiliteHot() As Integer)

        Dim KeywordsOccursHiliteLimitTemp As Integer
        Dim Bold As Boolean
        Dim KeywordOccurs As Integer
        Dim FirstDone As Boolean
        Dim HiliteStyle As EnumHiliteStyle

        ' A positive per-call limit overrides the global KeywordOccursHiliteLimit.
        KeywordsOccursHiliteLimitTemp = KeywordOccursHiliteLimit
        If HiliteMode.KeywordOccursHiliteLimit > 0 Then KeywordsOccursHiliteLimitTemp = HiliteMode.KeywordOccursHiliteLimit

        Dim Uniques As New List(Of StructEntry)

        ' Uniques mode reads the Uniques and Pairs list entries for a range covering only the
        ' single verse. With more than one refx the list stays empty, and no word is bolded
        ' through it.
        Select Case HiliteMode.Mode
            Case EnumHiliteMode.Uniques
                If HiliteMode.Refxs IsNot Nothing Then
                    If HiliteMode.Refxs.Length = 1 Then
                        Dim rr As New StructRange
                        Dim iu() As StructEntry
                        Dim up() As StructEntry
                        rr.Type = EnumRangeType.Custom
                        rr.CustomRefxLow = HiliteMode.Refxs(0)
                        rr.CustomRefxHigh = rr.CustomRefxLow
                        iu = ManlistDbread(rr, New EnumListid() {EnumListid.Uniques}, EnumSortOrder.Chrono, 0, 0, 0, "", False, False, False, False, False)
                        If iu IsNot Nothing Then Uniques.AddRange(iu)
                        up = ManlistDbread(rr, New EnumListid() {EnumListid.Pairs}, EnumSortOrder.Chrono, 0, 0, 0, "", False, False, False, False, False)
                        If up IsNot Nothing Then Uniques.AddRange(up)
                    End If
                End If
        End Select

        For j As Integer = 1 To Parses.GetUpperBound(0)
            HiliteStyle = HiliteMode.Style
            If HiliteHot(j) = -1 Then
                Bold = False
                KeywordOccurs = TextData.Wordxs(Parses(j).WordxKey).Keyword
                ' Keyword values above the limit count as 0; e.g. with a limit of 5, a value of 7
                ' becomes 0.
                If KeywordOccurs > KeywordsOccursHiliteLimitTemp Then KeywordOccurs = 0
                ' With OnlyInRefx set, keywords absent from that verse's raw text, matched
                ' upper-cased, are dropped.
                If KeywordOccurs > 0 AndAlso HiliteMode.OnlyInRefx > 0 Then
                    If Not StringWordIsIn(TextData.Verses(HiliteMode.OnlyInRefx).Raw, Parses(j).Word.ToUpper) Then
                        ' word parse is not in verse
                        KeywordOccurs = 0
                    End If
                End If
                If HiliteMode.Mode = EnumHiliteMode.Uniques Then
                    For Each Unique As StructEntry In Uniques
                        ' A word belongs to an entry when j lies between Wpos and Wpos + Wlen - 1
                        ' of its first location, e.g. Wpos 4 and Wlen 2 cover words 4 and 5. The
                        ' first matching entry decides the style (Bold for Uniques, BoldItalic for
                        ' Pairs) and sets KeywordOccurs to -1.
                        If j >= Unique.Locations(0).Wpos And j <= Unique.Locations(0).Wpos + Unique.Locations(0).Wlen - 1 Then
                            Bold = True
                            KeywordOccurs = -1
                            Select Case Unique.Listid
                                Case EnumListid.Uniques
                                    HiliteStyle = EnumHiliteStyle.Bold
                                Case EnumListid.Pairs
                                    HiliteStyle = EnumHiliteStyle.BoldItalic
                            End Select
                            Exit For
                        End If
                    Next
                Else
                    Select Case True
                        ' In KeywordsUsingOccurs, any word within the limit is bold and
                        ' KeywordOccurs is reloaded from Keyword, so the OnlyInRefx drop does not
                        ' apply in this mode.
                        Case HiliteMode.Mode = EnumHiliteMode.KeywordsUsingOccurs AndAlso Not (TextData.Wordxs(Parses(j).WordxKey).Keyword > KeywordsOccursHiliteLimitTemp)
                            Bold = TextData.Wordxs(Parses(j).WordxKey).Keyword <= KeywordsOccursHiliteLimitTemp
                            KeywordOccurs = TextData.Wordxs(Parses(j).WordxKey).Keyword
                        Case KeywordOccurs <> 0
                            Select Case HiliteMode.Mode
                                Case EnumHiliteMode.Keywords
                                    Bold = KeywordOccurs > 0
                                Case EnumHiliteMode.KeywordsOnceUsed
                                    Bold = KeywordOccurs = 1
                                Case EnumHiliteMode.KeywordsFirst
                                    ' FirstDone persists across the loop, so KeywordsFirst bolds
                                    ' only the first keyword in the text.
                                    If Not FirstDone Then
                                        If KeywordOccurs <> 0 Then
                                            Bold = True
                                            FirstDone = True
                                        End If
                                    End If
                                ' Chapter and Verse modes keep boldness only when WordxChapterx or
                                ' WordxRefx returns True for the chapter key or the refx of
                                ' Refxs(0).
                                Case EnumHiliteMode.KeywordsChapter
                                    Bold = KeywordOccurs > 0
                                    If Bold Then
                                        If Not WordxChapterx(Parses(j).WordxKey, TextData.Verses(HiliteMode.Refxs(0)).ChapterKey) Then
                                            Bold = False
                                        End If
                                    End If
                                Case EnumHiliteMode.KeywordsVerse
                                    Bold = KeywordOccurs > 0
                                    If Bold Then
                                        If Not WordxRefx(Parses(j).WordxKey, HiliteMode.Refxs(0)) Then
                                            Bold = False
                                        End If
                                    End If
                            End Select
                    End Select
                End If

                ' With ColorCodedFlag, every unclaimed word gets style markup, not only bold ones,
                ' and KeywordOccurs is passed on to HiliteStyleOn. BoldAlsoKeywords adds the
                ' KeywordsBold tags only for positive counts.
                If HiliteMode.ColorCodedFlag Or Bold Then
                    LayerKeywords(j).Bef = HiliteStyleOn(HiliteMode, HiliteStyle, KeywordOccurs)
                    If HiliteMode.BoldAlsoKeywords And KeywordOccurs > 0 Then LayerKeywords(j).Bef &= "├KeywordsBold1┤"

                    LayerKeywords(j).Aft = HiliteStyleOff(HiliteMode.Scheme, HiliteStyle)
                    If HiliteMode.BoldAlsoKeywords And KeywordOccurs > 0 Then LayerKeywords(j).Aft &= "├KeywordsBold0┤"
                End If
            End If
        Next
    End Sub

End Module
