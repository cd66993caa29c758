' Builds highlighting markup for verse references and keywords, and fills a RichTextBox with a
' list of search entries. Output comes in three schemes: a bracketed "├…┤" token markup (Rtz, also
' used as the carrier for Rtf output) that RtzToRtf converts later, and HTML tags. HiliteStyleOn
' maps a scheme and style to an opening token. HiliteRef writes a line's reference prefix and
' advances the caller's ByRef Selstart by the visible characters it adds. RtxDisplay wraps the
' whole document: it locks window painting and shows a wait cursor, builds one line per entry
' through RtxDisplayLine (which calls HiliteRef and HiliteFormat), then loads the RTF, scrolls to
' a "¶" marker and restores painting and cursor.
Partial Module ModSt

    ''' <summary>
    ''' Returns an empty string for any scheme and style pair not listed, except in the Rtf scheme,
    ''' whose Case Else falls back to underline. KeywordOccursx is the keyword's occurrence number
    ''' and picks its colour or variant.
    ''' </summary>
    Public Function HiliteStyleOn(HiliteMode As StructHiliteMode, HiliteStyle As EnumHiliteStyle, KeywordOccursx As Integer) As String

        Dim HiliteStyleOnx As String = String.Empty
        ' The Html branches index row 0 of SettingsColors directly with this occurrence number, so
        ' it must be a valid colour index there.
        Dim KeywordOccursx_c As Integer = KeywordOccursx

        Select Case HiliteMode.Scheme
            Case EnumMarkupScheme.Rtz
                Select Case HiliteStyle
                    Case EnumHiliteStyle.Color1
                        HiliteStyleOnx = "├cf1┤"
                    Case EnumHiliteStyle.Color2
                        HiliteStyleOnx = "├cf2┤"
                    Case EnumHiliteStyle.KeywordsColors, EnumHiliteStyle.ConcordanceDot
                        ' KeywordsColors and ConcordanceDot share one colour token, with the
                        ' number taken from RtzKeywordColorx.
                        HiliteStyleOnx = "├cf" & RtzKeywordColorx(KeywordOccursx, True) & "┤"
                    Case EnumHiliteStyle.ConcordanceDotBlack
                        ' A black concordance dot becomes a bar only when the mode's own style is
                        ' KeywordsBar and the count is positive. In every other case it produces
                        ' no markup.
                        If HiliteMode.Style = EnumHiliteStyle.KeywordsBar Then
                            If KeywordOccursx > 0 Then
                                HiliteStyleOnx = RtzBarHighONx(KeywordOccursx, EnumSettingsColors.Black, HiliteMode.Fitb)
                            End If
                        End If
                    Case EnumHiliteStyle.KeywordsBar
                        Dim BaseColor As EnumSettingsColors = HiliteMode.BaseColorx
                        ' The MILEDEX org code replaces the mode's base bar colour with light
                        ' gray. Every other org code keeps HiliteMode.BaseColorx.
                        Select Case ModInfo.Orgcodex
                            Case EnumOrgcodex.MILEDEX : BaseColor = EnumSettingsColors.LightGray
                        End Select
                        HiliteStyleOnx = RtzBarHighONx(KeywordOccursx, BaseColor, HiliteMode.Fitb)
                    Case EnumHiliteStyle.KeywordsSquareInverse
                        ' The inverse boxes use the same RtzBoxONx call as the box styles, but
                        ' with -1 in the second position and the keyword's own colour in the
                        ' third.
                        HiliteStyleOnx = RtzBoxONx(EnumBoxStyle.Square, -1, RtzKeywordColorx(KeywordOccursx, True), EnumSettingsColors.White, HiliteMode.Fitb)
                    Case EnumHiliteStyle.KeywordsRoundInverse
                        HiliteStyleOnx = RtzBoxONx(EnumBoxStyle.Round, -1, RtzKeywordColorx(KeywordOccursx, True), EnumSettingsColors.White, HiliteMode.Fitb)
                    Case EnumHiliteStyle.KeywordsSquareBW
                        ' Only occurrences 1 and 2 are handled. Occurrence 2 gives the same call
                        ' as BoxSquare. Occurrence 0 or 3 and above falls through and returns an
                        ' empty string.
                        Select Case KeywordOccursx
                            Case 1
                                HiliteStyleOnx = RtzBoxONx(EnumBoxStyle.Square, -1, EnumSettingsColors.Black, EnumSettingsColors.White, HiliteMode.Fitb)
                            Case 2
                                HiliteStyleOnx = RtzBoxONx(EnumBoxStyle.Square, EnumSettingsColors.Black, EnumSettingsColors.White, EnumSettingsColors.Black, HiliteMode.Fitb)
                        End Select
                    Case EnumHiliteStyle.KeywordsRoundBW
                        ' Round counterpart of the square BW case: 1 uses the -1 variant, 2
                        ' matches BoxRound, and any other count returns empty.
                        Select Case KeywordOccursx
                            Case 1
                                HiliteStyleOnx = RtzBoxONx(EnumBoxStyle.Round, -1, EnumSettingsColors.Black, EnumSettingsColors.White, HiliteMode.Fitb)
                            Case 2
                                HiliteStyleOnx = RtzBoxONx(EnumBoxStyle.Round, EnumSettingsColors.Black, EnumSettingsColors.White, EnumSettingsColors.Black, HiliteMode.Fitb)
                        End Select
                    Case EnumHiliteStyle.BoxSquare
                        HiliteStyleOnx = RtzBoxONx(EnumBoxStyle.Square, EnumSettingsColors.Black, EnumSettingsColors.White, EnumSettingsColors.Black, HiliteMode.Fitb)
                    Case EnumHiliteStyle.BoxRound
                        HiliteStyleOnx = RtzBoxONx(EnumBoxStyle.Round, EnumSettingsColors.Black, EnumSettingsColors.White, EnumSettingsColors.Black, HiliteMode.Fitb)
                    Case EnumHiliteStyle.ShadeGrayWithBlackSquare
                        HiliteStyleOnx = RtzBoxONx(EnumBoxStyle.Square, EnumSettingsColors.Black, EnumSettingsColors.LightGray, EnumSettingsColors.Black, HiliteMode.Fitb)
                    Case EnumHiliteStyle.ShadeBlackWithWhiteSquare
                        HiliteStyleOnx = RtzBoxONx(EnumBoxStyle.Square, EnumSettingsColors.Black, EnumSettingsColors.Black, EnumSettingsColors.White, HiliteMode.Fitb)
                    Case EnumHiliteStyle.ShadeBlackWithWhiteRound
                        HiliteStyleOnx = RtzBoxONx(EnumBoxStyle.Round, EnumSettingsColors.Black, EnumSettingsColors.Black, EnumSettingsColors.White, HiliteMode.Fitb)
                    Case EnumHiliteStyle.ShadeWhiteWithBlackRound
                        HiliteStyleOnx = RtzBoxONx(EnumBoxStyle.Round, EnumSettingsColors.Black, EnumSettingsColors.White, EnumSettingsColors.Black, HiliteMode.Fitb)
                    Case EnumHiliteStyle.BoldItalicUnderline
                        HiliteStyleOnx = "├\b1┤├\i1┤├\b1┤├\ul1┤"
                    Case EnumHiliteStyle.BoldItalic, EnumHiliteStyle.ConcordanceBoldItalic
                        HiliteStyleOnx = "├\b1┤├\i1┤"
                    Case EnumHiliteStyle.Bold, EnumHiliteStyle.ConcordanceBold
                        HiliteStyleOnx = "├\b1┤"
                    Case EnumHiliteStyle.Italic
                        HiliteStyleOnx = "├\i1┤"
                    Case EnumHiliteStyle.Underline
                        HiliteStyleOnx = "├\ul1┤"
                End Select
            Case EnumMarkupScheme.Rtf
                Select Case HiliteStyle
                    Case EnumHiliteStyle.Color1 : HiliteStyleOnx = "├cf1┤"
                    Case EnumHiliteStyle.Color2 : HiliteStyleOnx = "├cf2┤"
                    Case EnumHiliteStyle.KeywordsColors, EnumHiliteStyle.ConcordanceDot
                        ' In Rtf, keyword colouring honours the global bypass flag in row 0 of
                        ' SettingsGlobal. When the flag is set, the result is empty and keywords
                        ' stay plain. The Rtz branch above does not check this flag.
                        If SettingsGlobal(0, EnumSettingsGlobal.BypassKeywordHilitingFlag).Bool = False Then
                            HiliteStyleOnx = "├cf" & RtzKeywordColorx(KeywordOccursx, True) & "┤"
                        End If
                    Case EnumHiliteStyle.KeywordsSquareInverse, EnumHiliteStyle.KeywordsRoundInverse
                        If SettingsGlobal(0, EnumSettingsGlobal.BypassKeywordHilitingFlag).Bool = False Then
                            ' Square and round inverse look the same in Rtf: colour index 12 plus
                            ' a Highlight token carrying the occurrence number, e.g.
                            ' "├cf12├Highlight3┤" for occurrence 3.
                            HiliteStyleOnx = "├cf" & 12 & "├Highlight" & KeywordOccursx.ToString & "┤"
                        End If
                    ' An empty case returns an empty string. Without it, this style would reach
                    ' Case Else and be underlined.
                    Case EnumHiliteStyle.ConcordanceDotBlack
                    Case EnumHiliteStyle.ConcordanceBold : HiliteStyleOnx = "├\b1┤"
                    Case EnumHiliteStyle.ConcordanceBoldItalic : HiliteStyleOnx = "├\b1┤├\i1┤"
                    ' Unlike the keyword colour cases, the occurrence number is used as the colour
                    ' index as is, without going through RtzKeywordColorx.
                    Case EnumHiliteStyle.ConcordanceUnderline : HiliteStyleOnx = "├cf" & KeywordOccursx.ToString & "┤├\ul1┤"
                    Case EnumHiliteStyle.BoldItalic : HiliteStyleOnx = "├\b1┤├\i1┤"
                    Case EnumHiliteStyle.Bold : HiliteStyleOnx = "├\b1┤"
                    Case EnumHiliteStyle.Italic : HiliteStyleOnx = "├\i1┤"
                    ' Every remaining style, including None and Underline, is underlined in Rtf.
                    Case Else : HiliteStyleOnx = "├\ul1┤"
                End Select
            Case EnumMarkupScheme.Html
                Select Case HiliteStyle
                    ' The HTML branches emit font tags whose colour is the hex form of a colour
                    ' from row 0 of SettingsColors.
                    Case EnumHiliteStyle.Color1 : HiliteStyleOnx = HtmlTag("font", New String() {"color", ColorToHexString(SettingsColors(0, EnumSettingsColors.Used1).Color)})
                    Case EnumHiliteStyle.Color2 : HiliteStyleOnx = HtmlTag("font", New String() {"color", ColorToHexString(SettingsColors(0, EnumSettingsColors.Used2).Color)})
                    Case EnumHiliteStyle.KeywordsColors : HiliteStyleOnx = HtmlTag("font", New String() {"color", ColorToHexString(SettingsColors(0, KeywordOccursx_c).Color)})
                    ' Emits a numbered placeholder tag, e.g. "<x3>" for occurrence 3, with no
                    ' styling of its own.
                    Case EnumHiliteStyle.KeywordsRaw : HiliteStyleOnx = "<x" & KeywordOccursx.ToString & ">"
                    Case EnumHiliteStyle.KeywordsSquareInverse
                        ' Inverse in HTML gives white text on a background of the keyword's
                        ' colour, carried by an inline style on an anchor tag.
                        Dim Style As String = HtmlStyle("color", ColorToHexString(Color.White), "background-color", ColorToHexString(SettingsColors(0, KeywordOccursx_c).Color))
                        HiliteStyleOnx = HtmlTag("a", New String() {"style", Style})
                    Case EnumHiliteStyle.Bold : HiliteStyleOnx = "<b>"
                    Case EnumHiliteStyle.Italic : HiliteStyleOnx = "<i>"
                    ' KeywordsBar and Underline have empty cases, so HTML output gets no opening
                    ' markup for them.
                    Case EnumHiliteStyle.KeywordsBar
                    Case EnumHiliteStyle.Underline
                End Select
        End Select

        Return HiliteStyleOnx

    End Function

    ''' <summary>
    ''' Builds the reference prefix of a line as Rtz markup. Selstart counts only visible characters
    ''' (tabs, image, reference text, prompt, separators); tokens in "├…┤" add nothing to it.
    ''' Callers that pass a literal instead of a variable never see the increments.
    ''' </summary>
    Public Function HiliteRef(HiliteMode As StructHiliteMode, Refx As Integer, HtagFlag As Boolean, Fontsize As Single, ShowPrompt As Boolean, ByRef Selstart As Long) As String

        ' Integer conversion rounds, so at Fontsize 12 both values are 10. RefPointX sizes the
        ' memory image. The second value is the reference font size and also scales TabXProp.
        Dim RefPointX As Integer = Fontsize * 0.8
        Dim RefPointXPropMiledexS As Integer = Fontsize * 0.8
        Dim TabPosX As Integer = 30
        ' By default the second tab stop is 25 past the first. MILEDEX and FENVAVO override both
        ' stops below.
        Dim TabPosXPropMiledexS As Integer = TabPosX + 25
        Select Case ModInfo.Orgcodex
            Case EnumOrgcodex.MILEDEX, EnumOrgcodex.FENVAVO
                TabPosX = 0 : TabPosXPropMiledexS = 40
        End Select
        ' "/" is floating division here, and the Integer conversion rounds to nearest. At Fontsize
        ' 12, RefPointXPropMiledexS is 10 (9.6 rounded) and TabXProp is 30 * 10 / 12 = 25.
        ' TabXPropMiledexS is 55. For MILEDEX and FENVAVO the values are 0 and 40.
        Dim TabXProp As Integer = TabPosX * (RefPointXPropMiledexS / 12)
        Dim TabXPropMiledexS As Integer = TabPosXPropMiledexS * (Fontsize / 12)

        ' Every result starts with the X token carrying XStart, so RefStyle None returns only that
        ' token.
        Dim HiliteRefx As String = "├X" & HiliteMode.XStart.ToString & "┤"

        Select Case HiliteMode.RefStyle
            Case EnumRefStyle.None
            Case EnumRefStyle.VerseNbrImage
                ' The image style draws the verse number from its memory values between two tab
                ' tokens. It adds no reference text and leaves Selstart unchanged.
                HiliteRefx &= "├ZTab" & TabXProp.ToString & "┤"
                Dim ImageBitmap As Bitmap = MemoryDotDrawImage(Nothing, Nothing, 20, 0, TextData.Verses(Refx)._Memory, TextData.Verses(Refx).Nbr, SettingsColors(0, EnumSettingsColors.TextVerse).Color)
                Dim RtzImageString As String = GetEmbedImageString(ImageBitmap)
                HiliteRefx &= RtzImageString
                HiliteRefx &= "├ZTab" & TabXPropMiledexS.ToString & "┤"
            Case Else
                ' The memory image is added only when either memory field is non-zero. It counts
                ' as one position in Selstart.
                If TextData.Verses(Refx)._Memory <> 0 Or TextData.Verses(Refx)._MemoryConsec <> 0 Then
                    If HiliteMode.ColorFlag Then HiliteRefx &= "├cf" & 0 & "┤"

                    HiliteRefx &= RangeFilterImageRtzFromRefx(ModInfo.Orgcodex, Refx, HiliteMode.ColorFlag, RefPointX, HiliteMode.Scheme = EnumMarkupScheme.Rtf)

                    Selstart += 1
                End If

                ' Htag tokens of type 3 wrap the reference text and carry Refx, so the text can be
                ' matched back to its verse.
                If HtagFlag Then HiliteRefx &= "├HtagOn" & 3 & "~" & Refx.ToString & "~~~┤"

                ' In Rtf, both VerseNbr and Mini get a real tab before the text, adding 1 to
                ' Selstart. Non-Rtf VerseNbr uses a tab token instead, and non-Rtf Mini gets
                ' nothing.
                Select Case HiliteMode.RefStyle
                    Case EnumRefStyle.VerseNbr
                        If HiliteMode.Scheme = EnumMarkupScheme.Rtf Then
                            HiliteRefx += vbTab
                            Selstart += 1
                        Else
                            HiliteRefx &= "├ZTab" & TabXProp.ToString & "┤"
                        End If
                    Case EnumRefStyle.Mini
                        If HiliteMode.Scheme = EnumMarkupScheme.Rtf Then
                            HiliteRefx += vbTab
                            Selstart += 1
                        End If
                End Select

                ' The reference uses a reduced font size. CInt(True) is -1 in Visual Basic, so the
                ' underline flag goes in as -1 or 0.
                HiliteRefx &= RtzFontx(EnumSettingsFonts.Text, RefPointXPropMiledexS, -1, 0, CInt(HiliteMode.RefUnderline))
                If HiliteMode.ColorFlag Then HiliteRefx &= "├cf" & 10 & "┤"
                Dim RefText As String = String.Empty
                ' Breakdown mode forces the Maxi format and skips the brackets, whatever the mode
                ' asks for.
                If ForceBreakdownMode Then
                    RefText = RefxFormat(Refx, 0, EnumRefStyle.Maxi)
                Else
                    RefText = RefxFormat(Refx, 0, HiliteMode.RefStyle)
                    If HiliteMode.RefBrackets Then RefText = "[" & RefText & "]"
                End If
                HiliteRefx &= RefText
                ' Brackets are part of RefText, so they add 2 to Selstart when present.
                Selstart += RefText.Length
                If HtagFlag Then HiliteRefx &= "├HtagOff" & 3 & "┤"

                ' VerseNbr ends here: it restores the text font size, adds a tab or tab token, and
                ' skips both the prompt and the skip-line handling.
                Select Case HiliteMode.RefStyle
                    Case EnumRefStyle.VerseNbr
                        HiliteRefx &= RtzFontx(EnumSettingsFonts.Text, Fontsize, 0, 0, 0)
                        If HiliteMode.Scheme = EnumMarkupScheme.Rtf Then
                            HiliteRefx += vbTab : Selstart += 1
                        Else
                            HiliteRefx &= "├ZTab" & TabXPropMiledexS.ToString & "┤"
                        End If
                        Return HiliteRefx
                    Case Else 'put in ref prompt
                        If ShowPrompt Then
                            Dim RefPrompt As String = MemoryGet(Refx).Prompt
                            ' The prompt is added only when non-empty. Selstart grows by the ", "
                            ' separator plus its length, e.g. 7 for a five-character prompt.
                            If RefPrompt <> "" Then HiliteRefx &= ", " & RefPrompt : Selstart += 2 + RefPrompt.Length
                        End If

                        ' With RefSkipLine, the text starts on the next line (one character).
                        ' Otherwise Rtf gets a tab and other schemes get " – ", which counts as 3.
                        If HiliteMode.RefSkipLine Then
                            HiliteRefx &= vbLf
                            HiliteRefx &= RtzFontx(EnumSettingsFonts.Text, Fontsize, 0, 0, 0) 'revert to normal
                            Selstart += 1
                        Else
                            HiliteRefx &= RtzFontx(EnumSettingsFonts.Text, Fontsize, 0, 0, 0) 'revert to normal
                            If HiliteMode.Scheme = EnumMarkupScheme.Rtf Then
                                HiliteRefx += vbTab : Selstart += 1
                            Else
                                HiliteRefx &= " – " : Selstart += 3
                            End If
                        End If
                End Select
        End Select

        Return HiliteRefx

    End Function

    ''' <summary>
    ''' Reads Uniques and Pairs entries for one reference (low and high both Refx) in chronological
    ''' order, and makes one highlight per entry at its first location. Returns Nothing when the
    ''' read yields Nothing. Uniques become Color1 or Bold, Pairs become Color2 or Italic, depending
    ''' on ColorFlag.
    ''' </summary>
    Public Function HilitesFromPhrase(Refx As Integer, ColorFlag As Boolean) As StructHilite()
        Dim HilitesFromPhrasex() As StructHilite = Nothing
        Dim TempEntrys() As StructEntry = ManlistDbread(New StructRange With {.Type = EnumRangeType.Custom, .CustomRefxLow = Refx, .CustomRefxHigh = Refx}, {EnumListid.Uniques, EnumListid.Pairs}, EnumSortOrder.Chrono, 0, 0, 0, "", False, False, False, False, False)
        If TempEntrys IsNot Nothing Then
            ' The array is sized to exactly the entry count, so index ix lines up with
            ' TempEntrys(ix).
            ReDim HilitesFromPhrasex(0 To TempEntrys.GetUpperBound(0))
            For ix = 0 To TempEntrys.Length - 1
                With HilitesFromPhrasex(ix)
                    If ColorFlag Then
                        Select Case TempEntrys(ix).Listid
                            Case EnumListid.Uniques : .Style = EnumHiliteStyle.Color1
                            Case EnumListid.Pairs : .Style = EnumHiliteStyle.Color2
                        End Select
                    Else
                        Select Case TempEntrys(ix).Listid
                            Case EnumListid.Uniques : .Style = EnumHiliteStyle.Bold
                            Case EnumListid.Pairs : .Style = EnumHiliteStyle.Italic
                        End Select
                    End If
                    .Location = TempEntrys(ix).Locations(0)
                    .Listid = TempEntrys(ix).Listid
                End With
            Next
        End If
        Return HilitesFromPhrasex
    End Function

    ''' <summary>
    ''' Assembles a complete RTF document from the entries and assigns it to Rtx. The header holds
    ''' the font, colour and tab tables. RtfTabTable returns DotPointXMax by reference, and that
    ''' value later sets the width of narrow lines.
    ''' </summary>
    Public Sub RtxDisplay(Rtx As RichTextBox, Range As StructRange, TempEntrys() As StructEntry, FullVerse As Boolean, ConsolidateVerses As Boolean, ShowCodes As Boolean, ShowOutOfRange As Boolean, RefUnderlineFlag As Boolean, HtagFlag As Boolean, HiliteStyle As EnumHiliteStyle, Fontsize As Single)

        Dll.LockWindowUpdate(Rtx.Handle.ToInt32)
        UpdateCursor(True, Cursors.WaitCursor)

        Dim Rtfx As String = "{\rtf1\ansi\ansicpg1252\deff0\deflang1033" & RtfFontTable(False) & RtfColorTable()

        Dim TabTablex As EnumTabTable = Nothing
        ' ShowCodes picks a tab table that leaves room for the b/e/x code column that
        ' RtxDisplayLine writes.
        If ShowCodes Then
            TabTablex = EnumTabTable.RefWithCodes
        Else
            TabTablex = EnumTabTable.Ref
        End If
        Dim DotPointX, DotPointXMax As Long
        Rtfx &= RtfTabTable(TabTablex, Fontsize, DotPointX, DotPointXMax)


        If TempEntrys IsNot Nothing Then

            Dim TempEntrysNew() As StructEntry = Nothing
            Dim H As Integer
            Dim PriorLineRefx As Integer
            Dim Wposarx As Integer
            ' Merges adjacent entries with the same Refx into one line whose Hilite array has one
            ' element per merged entry, all in HiliteStyle. Example: refs 5, 5, 7 give two lines,
            ' the first with two highlights. Non-adjacent repeats of a Refx stay separate.
            If ConsolidateVerses Then
                For Each Entryx As StructEntry In TempEntrys
                    With Entryx
                        If Not (ConsolidateVerses = True And (.Locations(0).Refx = PriorLineRefx)) Then
                            PriorLineRefx = .Locations(0).Refx
                            ReDim Preserve TempEntrysNew(H)
                            TempEntrysNew(H) = Entryx
                            Wposarx = 0
                            H += 1
                        End If
                        ' Each pass grows the current line's Hilite array by one and keeps the
                        ' earlier highlights.
                        ReDim Preserve TempEntrysNew(H - 1).Hilite(Wposarx)
                        With TempEntrysNew(H - 1).Hilite(Wposarx)
                            .Style = HiliteStyle
                            .Location = Entryx.Locations(0)
                        End With
                        Wposarx += 1
                    End With
                Next
            Else
                ' Arrays are reference types, so highlights added below also appear in the
                ' caller's TempEntrys.
                TempEntrysNew = TempEntrys
                For ix = 0 To TempEntrysNew.GetUpperBound(0)
                    ' Entries that already carry highlights keep them. Any entry without one gets
                    ' a single highlight at its first location.
                    If TempEntrysNew(ix).Hilite Is Nothing Then
                        ReDim TempEntrysNew(ix).Hilite(0)
                        With TempEntrysNew(ix).Hilite(0)
                            .Style = HiliteStyle
                            .Location = CType(TempEntrysNew(ix), StructEntry).Locations(0)
                        End With
                    End If
                Next
            End If

            Dim RangeNew As StructRange = Nothing
            RangeNew = Range
            If ShowOutOfRange Then
                Select Case ModInfo.Orgcodex
                    Case EnumOrgcodex.MILEDEX, EnumOrgcodex.FENVAVO : RangeNew.FilterSelect = Range.FilterSelect
                End Select
            End If
            If TempEntrysNew IsNot Nothing Then
                Dim RemoveBreak As String = String.Empty
                Dim E As Integer
                Dim Progressx As Integer
                For Each Entryx As StructEntry In TempEntrysNew
                    Progressx += 1
                    UpdateProgress(True, Progressx, TempEntrysNew.Length, "")
                    ' Entries with Refx 0 always count as in range.
                    Dim InRange As Boolean = RangeRefxIn(RangeNew, Entryx.Locations(0).Refx, False, True) Or (Entryx.Locations(0).Refx = 0)
                    Dim InRangeFilter As Boolean = False
                    ' Out-of-range lines are shown only when asked. MILEDEX and FENVAVO also
                    ' require them to pass the filter selection alone, and other org codes show
                    ' them all. They get no keyword highlighting.
                    If Not InRange And ShowOutOfRange Then
                        Select Case ModInfo.Orgcodex
                            Case EnumOrgcodex.MILEDEX, EnumOrgcodex.FENVAVO
                                If RangeRefxIn(New StructRange With {.FilterSelect = Range.FilterSelect}, Entryx.Locations(0).Refx, False, True) Then
                                    InRangeFilter = True
                                End If
                            Case Else : InRangeFilter = True
                        End Select
                    End If
                    If InRange Or InRangeFilter Then
                        ' "¶" marks the entry to scroll to. After loading, Find locates the first
                        ' marker, deletes it and scrolls the caret there.
                        If Entryx.FormatScrollTo Then RemoveBreak &= "¶"
                        ' Division binds before subtraction. Example: a width of 600, DotPointXMax
                        ' of 900 and Fontsize 12 give 600 - 900/9 - scrollbar width, i.e. 500
                        ' minus the scrollbar.
                        RemoveBreak &= RtxDisplayLine(Rtx, Entryx, FullVerse, ConsolidateVerses, ShowCodes, Rtx.ClientSize.Width - DotPointXMax / (Fontsize - 3) - SystemInformation.VerticalScrollBarWidth, RefUnderlineFlag, HiliteStyle, Fontsize, InRange, HtagFlag)
                        ' A divider is a line of 50 em dashes closed as its own paragraph.
                        If Entryx.FormatDivider Then RemoveBreak &= StringCreate("—", 50) & "\par "
                    End If
                Next
                ' The whole body is converted from Rtz to Rtf once. Only then is the document
                ' closed with "}" and loaded.
                RemoveBreak = RtzToRtf(RemoveBreak)
                Rtfx &= RemoveBreak & "}" : Rtx.Rtf = Rtfx
                E = Rtx.Find("¶")
                If E >= 0 Then
                    With Rtx
                        .SelectionStart = E
                        .SelectionLength = 1
                        .SelectedText = ""
                        .ScrollToCaret()
                    End With
                End If
                ' When no marker is found, the caret goes to the start of the text.
                If E = -1 Then Rtx.SelectionStart = 0
            End If
        End If

        ' Resets progress, restores the cursor and releases the paint lock taken at the start, on
        ' every path through the method.
        UpdateProgress(True, 0, 0, "")
        UpdateCursor(True, Cursors.Default)
        Dll.LockWindowUpdate(IntPtr.Zero.ToInt32)

    End Sub

    ''' <summary>
    ''' Returns the Rtz markup for one entry, always ending in "\par ". Each call also appends
    ''' "Refx.Wpos/" to Rtx.Tag, so the Tag builds up a list of the locations in display order.
    ''' </summary>
    Private Function RtxDisplayLine(ByRef Rtx As RichTextBox, Entry As StructEntry, FullVerse As Boolean, ConsolidateVerses As Boolean, ShowCodes As Boolean, WidthMax As Integer, RefUnderlineFlag As Boolean, HiliteStyle As EnumHiliteStyle, Fontsize As Single, InRange As Boolean, HtagFlag As Boolean) As String

        Dim HiliteMode As New StructHiliteMode
        HiliteMode.Scheme = EnumMarkupScheme.Rtf
        If InRange Then HiliteMode.Mode = EnumHiliteMode.Keywords : HiliteMode.Style = EnumHiliteStyle.KeywordsColors Else HiliteMode.Mode = EnumHiliteMode.None : HiliteMode.Style = EnumHiliteStyle.None
        HiliteMode.RefStyle = EnumRefStyle.Mini
        HiliteMode.RefUnderline = False
        HiliteMode.RefBrackets = True
        ' Highlighting is limited to the entry's own reference. The Mini style with brackets and
        ' colour gives the short bracketed reference.
        HiliteMode.Refxs = RefxsInit(Entry.Locations(0).Refx, 0)
        HiliteMode.ColorFlag = True
        ' People and places are highlighted in every program except Pririlor.
        HiliteMode.PeoplePlacesFlag = (ProgInfo.Id <> EnumProgId.Pririlor)
        HiliteMode.KeywordOccursHiliteLimit = KeywordOccursHiliteLimit
        Rtx.Tag &= Entry.Locations(0).Refx.ToString & "." & Entry.Locations(0).Wpos.ToString & "/"

        Dim RtxLine As String = String.Empty

        ' Entries with a count get a heading first: the entry text and its count in white on a
        ' gold background, in a font 1.1 times larger. The font and background are then reset
        ' before the line break.
        If Entry.Occurs > 0 Then
            RtxLine &= RtzFontx(EnumSettingsFonts.Search, Fontsize * 1.1, -1, 0, 0) & RtzColorx(EnumSettingsColors.White, True) &
                RtzBackcolorx(EnumSettingsColors.FENVAVO_RefProGold, True) & Entry.Text &
                " — " & Entry.Occurs.ToString & " " & StringPlural(Entry.Occurs, "time", "times") &
                RtzBackcolorx(EnumSettingsColors.White, True) & RtzFontx(EnumSettingsFonts.Search, Fontsize, 0, 0, 0) & vbCrLf
        End If

        If Entry.Locations(0).Refx > 0 Then

            ' Shaded references and out-of-range lines get a light gray background. Shading is
            ' reset to white after the reference, but an out-of-range line stays gray to its end.
            If Entry.FormatReferenceShaded Then
                RtxLine &= RtzBackcolorx(EnumSettingsColors.LightGray, True)
            Else
                If InRange Then
                    RtxLine &= RtzBackcolorx(EnumSettingsColors.White, True)
                Else
                    RtxLine &= RtzBackcolorx(EnumSettingsColors.LightGray, True)
                End If
            End If

            ' The literal 0 passed for Selstart means HiliteRef's position count is dropped here.
            Dim RefText As String = HiliteRef(HiliteMode, Entry.Locations(0).Refx, False, Fontsize, False, 0)
            RtxLine &= RefText

            If Entry.FormatReferenceShaded Then
                RtxLine &= RtzBackcolorx(EnumSettingsColors.White, True)
            End If

            ' The code column shows "b" in black when the first highlight is at word 1, and "e"
            ' when the last highlight ends at the verse's last word. Otherwise the letters are
            ' white on the white background. KeywordWordCount is the number of spaces plus one.
            If ShowCodes Then
                Dim KeywordWordCount As Integer = IndexOfCount(Entry.Text, " ") + 1
                RtxLine &= RtzFontx(EnumSettingsFonts.Search, Fontsize * 0.6, 0, 0, 0)
                If Entry.Hilite(0).Location.Wpos = 1 Then
                    RtxLine &= RtzColorx(EnumSettingsColors.Black, True)
                Else
                    RtxLine &= RtzColorx(EnumSettingsColors.White, True)
                End If
                RtxLine &= "b" & RtzFontx(EnumSettingsFonts.Search, Fontsize * 0.3, 0, 0, 0) & " "

                RtxLine &= RtzFontx(EnumSettingsFonts.Search, Fontsize * 0.6, 0, 0, 0)
                ' Example: in a 20-word verse, a two-word keyword ends the verse when it starts at
                ' Wpos 20 - 2 + 1 = 19.
                If Entry.Hilite(Entry.Hilite.Length - 1).Location.Wpos = TextData.Verses(Entry.Locations(0).Refx).Words - KeywordWordCount + 1 Then
                    RtxLine &= RtzColorx(EnumSettingsColors.Black, True)
                Else
                    RtxLine &= RtzColorx(EnumSettingsColors.White, True)
                End If
                RtxLine &= "e" & RtzFontx(EnumSettingsFonts.Search, Fontsize * 0.3, 0, 0, 0) & " "

                If ConsolidateVerses Then
                    ' Consolidated lines with more than one highlight show a count, e.g. "x3" for
                    ' three merged entries.
                    If Entry.Hilite.Length > 1 Then
                        RtxLine &= RtzColorx(EnumSettingsColors.Black, True)
                        RtxLine &= RtzFontx(EnumSettingsFonts.Search, Fontsize * 0.6, 0, 0, 0) & "x" & Entry.Hilite.Length.ToString
                    End If
                End If
                RtxLine &= vbTab
            End If

            'text of verse
            If DemoMode AndAlso Entry.Locations(0).Refx > TextData.Chapters(DemoChapterMax).RefxHigh Then
                RtxLine &= "Exceeds demo limit."
            Else
                HiliteMode.Scheme = EnumMarkupScheme.Rtf

                If FullVerse Then
                    ' Full mode highlights the whole verse text, then adds a small-font spacer and
                    ' an extra paragraph break.
                    RtxLine &= HiliteFormat(TextData.Verses(Entry.Locations(0).Refx).Text, HiliteMode, Entry.Hilite, HtagFlag, Nothing, 0, 3, Fontsize, "")
                    If ForceBreakdownMode Then
                        RtxLine &= FenvavoLocatorGet(Entry.Locations(0).Refx, True)
                    End If
                    RtxLine &= RtzFontx(EnumSettingsFonts.Search, Fontsize * 0.4, -1, 0, 0)
                    RtxLine &= "\par "
                Else
                    'narrow field

                    Dim Offsetx As Integer
                    ' Narrow mode takes an excerpt around the word that fits WidthMax. Offsetx
                    ' comes back by reference as the number of words cut from the front.
                    Dim TextRefText As String = ContextOfWord(Entry.Locations(0), WidthMax, True, False, Offsetx, SettingsFonts(0, EnumSettingsFonts.Search).Font.Name, Fontsize)
                    HiliteMode.Offset = Offsetx
                    For ixx = 0 To Entry.Hilite.GetUpperBound(0)
                        ' Each highlight is set to the entry's first word position minus the
                        ' offset, so positions count from the excerpt start. Example: Wpos 12 with
                        ' an offset of 8 gives 4.
                        Entry.Hilite(ixx).Location.Wpos = Entry.Locations(0).Wpos - Offsetx
                    Next
                    RtxLine &= HiliteFormat(TextRefText, HiliteMode, Entry.Hilite, False, Nothing, 0, 3, Fontsize, "")
                    If ForceBreakdownMode Then
                        RtxLine &= FenvavoLocatorGet(Entry.Locations(0).Refx, True)
                    End If
                End If

                ' Entries with Wpos 0 get every occurrence of their text in the line shown white
                ' on black, then switched back to black on white.
                If Entry.Text <> "" And Entry.Locations(0).Wpos = 0 Then
                    RtxLine = RtxLine.Replace(Entry.Text, RtzColorx(EnumSettingsColors.White, True) & RtzBackcolorx(EnumSettingsColors.Black, True) & Entry.Text & RtzColorx(EnumSettingsColors.Black, True) & RtzBackcolorx(EnumSettingsColors.White, True))
                End If
            End If
        Else
            ' Lines without a positive Refx are just a blank in a 3-point font, which makes a thin
            ' spacer line.
            RtxLine &= RtzFontx(EnumSettingsFonts.Search, 3, 0, 0, 0) & " "
        End If

        RtxLine &= "\par "

        Return RtxLine


    End Function

End Module
