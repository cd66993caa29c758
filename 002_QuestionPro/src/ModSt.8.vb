' Turns one verse's parsed words into formatting layers and hover tags. Each routine walks the
' Parse array from word 1 to its upper bound and writes markup strings into the Bef and Aft fields
' of a layer array that shares Parse's indices. For the Rtf scheme, the routines also append
' StructHtag records carrying selection start and length, growing Htags by one slot at a time.
' HtagMax is the next free slot, so callers must pass the same Htags and HtagMax ByRef to every
' routine in turn. Markup is written as tokens between ├ and ┤, and HiliteStyleOff supplies the
' closing token for each style.
Option Strict Off
Option Explicit On
Imports System.Collections.Generic
Imports System.Data.SQLite
Imports System.Drawing
Imports System.Windows.Forms

Partial Module ModSt

    ''' <summary>
    ''' Applies each entry of Hilites to the words of Parse, writing opening and closing markup into
    ''' LayerHilites. It records in HiliteHot, for each affected word, the index of the hilite that
    ''' reached it last, so later hilites overwrite earlier ones. A hilite targets either every
    ''' occurrence of a word (Word set) or a span of word positions (Location.Wpos and Wlen).
    ''' </summary>
    Private Sub HiliteFormatHilites(ByVal HtagFlag As Boolean, ByRef Htags As StructHtag(), ByRef HtagMax As Integer, ByVal HiliteMode As StructHiliteMode, ByRef Parse As StructParse(), ByRef LayerHilites As StructParse(), ByRef Hilites As StructHilite(), ByRef HiliteHot As Integer(), ByVal Fontx As Integer, ByVal Fontsize As Single)

        Dim KeywordOccursHiliteLimitX As Integer

        ' The module-wide limit is the default, and a positive limit in the mode overrides it. A
        ' zero or negative mode value keeps the module default.
        KeywordOccursHiliteLimitX = KeywordOccursHiliteLimit
        If HiliteMode.KeywordOccursHiliteLimit > 0 Then KeywordOccursHiliteLimitX = HiliteMode.KeywordOccursHiliteLimit

        For HilitePtr As Integer = 0 To Hilites.GetUpperBound(0)
            ' Htags are only collected for the Rtf scheme when HtagFlag is set. ReDim Preserve
            ' grows the array to HtagMax + 1 and the new slot is filled before HtagMax advances.
            If HtagFlag And HiliteMode.Scheme = EnumMarkupScheme.Rtf Then
                If Hilites(HilitePtr).Location.Wpos > 0 And Hilites(HilitePtr).Location.Wlen > 0 Then
                    ReDim Preserve Htags(HtagMax)
                    With Htags(HtagMax)
                        .Code = EnumHtagCode.Hilite
                        .Location = Hilites(HilitePtr).Location
                        .Selstart = Parse(Hilites(HilitePtr).Location.Wpos).Posi
                        ' The length runs from the first word's start to the end of the last word,
                        ' with the last index clamped to Parse. For example, a first word at Posi
                        ' 10 and a last word at Posi 20 with 5 letters give 20 - 10 + 5 = 15.
                        .Sellength = Parse(Math.Min(Hilites(HilitePtr).Location.Wpos + Hilites(HilitePtr).Location.Wlen - 1, Parse.GetUpperBound(0))).Posi - Parse(Hilites(HilitePtr).Location.Wpos).Posi + Parse(Math.Min(Hilites(HilitePtr).Location.Wpos + Hilites(HilitePtr).Location.Wlen - 1, Parse.GetUpperBound(0))).Word.Length
                    End With
                    HtagMax += 1
                End If
            End If

            ' Select Case True takes the first true branch, so a hilite with a Word never uses its
            ' Location, even when that is also set.
            Select Case True
                Case Hilites(HilitePtr).Word <> ""
                    For WordPtr As Integer = 1 To Parse.GetUpperBound(0)
                        ' Only the Parse word is uppercased, so the hilite Word matches only if it
                        ' is stored in uppercase. Bef is appended, so it stacks with earlier
                        ' hilites on the same word, while Aft is replaced.
                        If Parse(WordPtr).Word.ToUpper() = Hilites(HilitePtr).Word Then
                            HiliteHot(WordPtr) = HilitePtr
                            LayerHilites(WordPtr).Bef += HiliteStyleOn(HiliteMode, Hilites(HilitePtr).Style, TextData.Wordxs(Parse(WordPtr).WordxKey).Keyword)
                            If Hilites(HilitePtr).Bold Then LayerHilites(WordPtr).Bef += "├\b1┤"
                            LayerHilites(WordPtr).Aft = HiliteStyleOff(HiliteMode.Scheme, Hilites(HilitePtr).Style)
                            If Hilites(HilitePtr).Bold Then LayerHilites(WordPtr).Aft += "├\b0┤"
                        End If
                    Next

                Case Hilites(HilitePtr).Location.Wpos > 0 And Hilites(HilitePtr).Location.Wlen > 0
                    Dim Wordx1 As Integer
                    Dim Wordx2 As Integer

                    Wordx1 = Hilites(HilitePtr).Location.Wpos
                    Wordx2 = Hilites(HilitePtr).Location.Wpos + Hilites(HilitePtr).Location.Wlen - 1
                    ' A span running past the end of the verse is cut off at the last parsed word.
                    If Wordx2 > Parse.GetUpperBound(0) Then Wordx2 = Parse.GetUpperBound(0)

                    Select Case Hilites(HilitePtr).Style

                        Case EnumHiliteStyle.ConcordanceDot, EnumHiliteStyle.ConcordanceDotBlack, EnumHiliteStyle.ConcordanceBold, EnumHiliteStyle.ConcordanceBoldItalic
                            Dim KeywordOneX As Integer
                            KeywordOneX = 0
                            ' KeywordOneX stays 0 when the mode style is KeywordsColors or when
                            ' the word's Keyword exceeds HiliteMode.KeywordOccursHiliteLimit. That
                            ' is the mode's own value, not the fallback held in
                            ' KeywordOccursHiliteLimitX.
                            If HiliteMode.Style <> EnumHiliteStyle.KeywordsColors Then
                                If Not (TextData.Wordxs(Parse(Hilites(HilitePtr).Location.Wpos).WordxKey).Keyword > HiliteMode.KeywordOccursHiliteLimit) Then KeywordOneX = TextData.Wordxs(Parse(Hilites(HilitePtr).Location.Wpos).WordxKey).Keyword
                            End If

                            Select Case Hilites(HilitePtr).Style
                                Case EnumHiliteStyle.ConcordanceDot, EnumHiliteStyle.ConcordanceDotBlack
                                    ' Dot styles replace the word text in Parse with a single
                                    ' Wingdings character and then switch back to the font Fontx,
                                    ' so the original word text is gone from Parse afterwards.
                                    Parse(Hilites(HilitePtr).Location.Wpos).Word = RtzFontx(EnumSettingsFonts.Wingdings, Fontsize, 0, 0, 0) + "u" + RtzFontx(CType(Fontx, EnumSettingsFonts), Fontsize, 0, 0, 0)
                            End Select
                            ' Both ends are assigned, not appended, so any markup already set
                            ' there by an earlier hilite is replaced.
                            LayerHilites(Wordx1).Bef = HiliteStyleOn(HiliteMode, Hilites(HilitePtr).Style, KeywordOneX)
                            LayerHilites(Wordx2).Aft = HiliteStyleOff(HiliteMode.Scheme, Hilites(HilitePtr).Style)

                        Case EnumHiliteStyle.KeywordsRaw, EnumHiliteStyle.KeywordsBar, EnumHiliteStyle.KeywordsSquareInverse, EnumHiliteStyle.KeywordsRoundInverse, EnumHiliteStyle.ShadeGrayWithBlackSquare, EnumHiliteStyle.ShadeBlackWithWhiteSquare, EnumHiliteStyle.ShadeBlackWithWhiteRound

                            ' PosiStart is the character offset of the current word from the start
                            ' of the span. It assumes one separator character between words, which
                            ' is the + 1 in the update at the end of the loop.
                            Dim PosiStart As Integer
                            PosiStart = 0
                            For WordPtr As Integer = Wordx1 To Wordx2
                                HiliteHot(WordPtr) = HilitePtr

                                Dim KeywordNum As Integer
                                KeywordNum = TextData.Wordxs(Parse(WordPtr).WordxKey).Keyword
                                ' Keyword numbers above the effective limit become 0 before the
                                ' opening markup is built.
                                If KeywordNum > KeywordOccursHiliteLimitX Then KeywordNum = 0

                                ' Only the first word's Bef is replaced. Later words append to a
                                ' Bef that the previous pass already set to the style-off token,
                                ' so the style is closed and reopened at every word boundary.
                                If WordPtr = Wordx1 Then
                                    LayerHilites(WordPtr).Bef = HiliteStyleOn(HiliteMode, Hilites(HilitePtr).Style, KeywordNum)
                                    If Hilites(HilitePtr).Bold Then LayerHilites(WordPtr).Bef += "├\b1┤"
                                Else
                                    LayerHilites(WordPtr).Bef += HiliteStyleOn(HiliteMode, Hilites(HilitePtr).Style, KeywordNum)
                                End If

                                If WordPtr = Wordx2 Then
                                    ' A PosiLen of 0 closes the style after the whole last word.
                                    ' Otherwise the closing token is inserted inside that word.
                                    ' For example, with "in beginning" and PosiLen 5, PosiStart is
                                    ' 3 on the second word, so the result is "be", then the off
                                    ' token, then "ginning".
                                    If Hilites(HilitePtr).Location.PosiLen = 0 Then
                                        LayerHilites(WordPtr).Aft = HiliteStyleOff(HiliteMode.Scheme, Hilites(HilitePtr).Style)
                                        If Hilites(HilitePtr).Bold Then LayerHilites(WordPtr).Aft += "├\b0┤"
                                    Else
                                        Dim Word As String
                                        Word = Parse(WordPtr).Word
                                        Parse(WordPtr).Word = Word.Substring(0, Hilites(HilitePtr).Location.PosiLen - PosiStart) + (HiliteStyleOff(HiliteMode.Scheme, Hilites(HilitePtr).Style))
                                        If Hilites(HilitePtr).Location.PosiLen - PosiStart < Word.Length Then Parse(WordPtr).Word += Word.Substring(Hilites(HilitePtr).Location.PosiLen - PosiStart)
                                    End If
                                Else
                                    ' Spaces after each word except the last become non-breaking
                                    ' spaces, which keeps the highlighted run on one line.
                                    Parse(WordPtr).Aft = Parse(WordPtr).Aft.Replace(" ", ChrW(&HA0))
                                    LayerHilites(WordPtr + 1).Bef = HiliteStyleOff(HiliteMode.Scheme, Hilites(HilitePtr).Style)
                                End If
                                PosiStart += Parse(WordPtr).Word.Length + 1
                            Next

                        Case EnumHiliteStyle.BoldItalicUnderline, EnumHiliteStyle.BoldItalic, EnumHiliteStyle.Bold, EnumHiliteStyle.Italic, EnumHiliteStyle.Underline

                            ' These styles open only at the first word and close only at the last
                            ' word, but every word in the span is still marked in HiliteHot.
                            For WordKey As Integer = Wordx1 To Wordx2
                                HiliteHot(WordKey) = HilitePtr
                                Dim WordxOne As Integer
                                WordxOne = TextData.Wordxs(Parse(WordKey).WordxKey).Keyword
                                If WordKey = Wordx1 Then
                                    LayerHilites(WordKey).Bef = HiliteStyleOn(HiliteMode, Hilites(HilitePtr).Style, WordxOne)
                                    If Hilites(HilitePtr).Bold Then LayerHilites(WordKey).Bef += "├\b1┤"
                                End If
                                If WordKey = Wordx2 Then
                                    LayerHilites(WordKey).Aft = HiliteStyleOff(HiliteMode.Scheme, Hilites(HilitePtr).Style)
                                    If Hilites(HilitePtr).Bold Then LayerHilites(WordKey).Aft += "├\b0┤"
                                End If
                            Next

                        Case Else
                            ' In Factsheet mode the remaining styles produce no markup and do not
                            ' mark HiliteHot.
                            If HiliteMode.Mode <> EnumHiliteMode.Factsheet Then
                                Dim WordxOne As Integer
                                WordxOne = TextData.Wordxs(Parse(Hilites(HilitePtr).Location.Wpos).WordxKey).Keyword
                                LayerHilites(Wordx1).Bef = HiliteStyleOn(HiliteMode, Hilites(HilitePtr).Style, WordxOne)
                                If Hilites(HilitePtr).Bold Then LayerHilites(Wordx1).Bef += "├\b1┤"
                                LayerHilites(Wordx2).Aft = HiliteStyleOff(HiliteMode.Scheme, Hilites(HilitePtr).Style)
                                If Hilites(HilitePtr).Bold Then LayerHilites(Wordx2).Aft += "├\b0┤"
                                For x As Integer = Wordx1 To Wordx2
                                    HiliteHot(x) = HilitePtr
                                Next
                            End If
                    End Select
            End Select
        Next

    End Sub

    ''' <summary>
    ''' Writes list markup for the list entries of the verse HiliteMode.Refxs(0) into LayerManlists.
    ''' For Rtf it can add List Htags, and for Rtz it can embed inline tags. HiliteMode.Offset
    ''' converts each entry's absolute word position into an index into Parse.
    ''' </summary>
    Private Sub HiliteFormatManlists(ByVal HiliteMode As StructHiliteMode, ByVal HtagFlag As Boolean, ByRef Htags As StructHtag(), ByRef HtagMax As Integer, ByVal HtagSelstart As Long, ByRef Parse As StructParse(), ByRef LayerManlists As StructParse())

        Dim Entries As New List(Of StructEntry)

        ' In color-coded mode each list entry is split on spaces into one-word entries. For
        ' example, an entry at Wpos 4 with three words yields entries at Wpos 4, 5 and 6, each
        ' with Wlen 1.
        If HiliteMode.ColorCodedFlag = True Then
            For x1 As Integer = TextData.Verses(HiliteMode.Refxs(0))._EntryStartx To TextData.Verses(HiliteMode.Refxs(0))._EntryStartx + TextData.Verses(HiliteMode.Refxs(0))._EntryMax - 1
                Dim Words As String()
                Words = TextData.Manlists(x1).Text.Split(" "c)
                For Wordx As Integer = 0 To Words.Length - 1
                    Dim Entry2 As New StructEntry
                    With Entry2
                        .Text = Words(Wordx)
                        .Listid = TextData.Manlists(x1).Listid
                        ReDim .Locations(0)
                        .Locations(0).Refx = TextData.Manlists(x1).Locations(0).Refx
                        .Locations(0).Wpos = TextData.Manlists(x1).Locations(0).Wpos + Wordx
                        .Locations(0).Wlen = 1
                    End With
                    Entries.Add(Entry2)
                Next
            Next
        Else
            For Entryx As Integer = TextData.Verses(HiliteMode.Refxs(0))._EntryStartx To TextData.Verses(HiliteMode.Refxs(0))._EntryStartx + TextData.Verses(HiliteMode.Refxs(0))._EntryMax - 1
                Entries.Add(TextData.Manlists(Entryx))
            Next
        End If

        For Each Entry1 As StructEntry In Entries
            ' Entries with list ids 11, 12 and Phrases get no markup and no Htag.
            Select Case Entry1.Listid
                Case CType(11, EnumListid), CType(12, EnumListid), EnumListid.Phrases
                    Continue For
            End Select

            Dim Wordx1 As Integer
            Wordx1 = Entry1.Locations(0).Wpos - HiliteMode.Offset
            ' Entries whose first word falls outside 1 to the upper bound of Parse are skipped
            ' entirely, including their Htag. The last word is clamped to the upper bound.
            If Wordx1 > 0 And Wordx1 <= Parse.GetUpperBound(0) Then
                Dim Wordx2 As Integer
                Wordx2 = Entry1.Locations(0).Wpos + Entry1.Locations(0).Wlen - 1 - HiliteMode.Offset
                If Wordx2 > Parse.GetUpperBound(0) Then Wordx2 = Parse.GetUpperBound(0)

                If HiliteMode.PeoplePlacesFlag And HiliteMode.ColorCodedFlag Then

                    Dim Color11 As EnumSettingsColors
                    Color11 = CType(-1, EnumSettingsColors)
                    Select Case Entry1.Listid
                        Case EnumListid.ProperPeople
                            Color11 = EnumSettingsColors.FENVAVO_People
                        Case EnumListid.ProperPlaces
                            Color11 = EnumSettingsColors.FENVAVO_Places
                        Case EnumListid.BodyParts
                            Color11 = EnumSettingsColors.FENVAVO_BodyParts
                        Case EnumListid.Animals
                            Color11 = EnumSettingsColors.FENVAVO_Animals
                    End Select

                    ' Color11 stays -1 for list ids other than the four handled above, and those
                    ' entries get no box.
                    If Color11 >= 0 Then
                        Dim WordxX As Integer
                        WordxX = WordWordx(Entry1.Text)
                        Dim Color3 As EnumSettingsColors
                        Color3 = EnumSettingsColors.Black
                        ' The entry text's Keyword value selects the third color: 1 to 3 map to
                        ' Used1 to Used3, and any other value leaves it Black.
                        Select Case TextData.Wordxs(WordxX).Keyword
                            Case 1 : Color3 = EnumSettingsColors.Used1
                            Case 2 : Color3 = EnumSettingsColors.Used2
                            Case 3 : Color3 = EnumSettingsColors.Used3
                        End Select
                        LayerManlists(Wordx1).Bef = RtzBoxONx(EnumBoxStyle.Square, CType(-1, EnumSettingsColors), Color11, Color3, False)
                        LayerManlists(Wordx2).Aft = "├BoxOFF┤"
                    End If

                Else
                    Dim UnderlineWordFlag As Boolean
                    Dim ItalicWordFlag As Boolean
                    Dim UnderlineListFlag As Boolean
                    UnderlineWordFlag = False
                    ItalicWordFlag = False
                    UnderlineListFlag = False

                    ' Bold, italic or underline is applied only when the mode flag and the global
                    ' people-and-places option are both on. For SYSAFEN, the jump goes straight to
                    ' underlining and skips the per-list and per-organisation choices.
                    If HiliteMode.PeoplePlacesFlag And ModSettings.SettingsGlobal(0, EnumSettingsGlobal.option_people_places).Bool Then
                        Select Case ModInfo.Orgcodex
                            Case EnumOrgcodex.SYSAFEN
                                UnderlineListFlag = True
                                GoTo zzSkip1
                        End Select

                        Select Case Entry1.Listid
                            Case EnumListid.ProperPeople
                                UnderlineWordFlag = True
                            Case EnumListid.ProperPlaces
                                ItalicWordFlag = True
                        End Select

                        Select Case ModInfo.Orgcodex
                            Case EnumOrgcodex.DRARIVIO, EnumOrgcodex.BELTETRA
                                Select Case HiliteMode.Style
                                    Case EnumHiliteStyle.KeywordsColors
                                        If Entry1.Locations(0).Wlen > 1 Then
                                            UnderlineListFlag = True
                                        End If
                                End Select
                        End Select
zzSkip1:

                        If HtagFlag = True And HiliteMode.HtagListsFlag = True Then
                            UnderlineListFlag = True
                        End If

                        ' Each block assigns rather than appends, so the last flag that is set
                        ' wins: underline over italic over bold. Note that UnderlineWordFlag emits
                        ' bold markers.
                        If UnderlineWordFlag = True Then
                            LayerManlists(Wordx1).Bef = "├\b1┤"
                            LayerManlists(Wordx2).Aft = "├\b0┤"
                        End If
                        If ItalicWordFlag = True Then
                            LayerManlists(Wordx1).Bef = "├\i1┤"
                            LayerManlists(Wordx2).Aft = "├\i0┤"
                        End If
                        If UnderlineListFlag = True Then
                            LayerManlists(Wordx1).Bef = "├\ul1┤"
                            LayerManlists(Wordx2).Aft = "├\ul0┤"
                        End If
                    End If
                End If ' PEOPLE & PLACES

                ' Under Rtz, the inline tag replaces any formatting set above and carries the list
                ' id, Wpos and Wlen. Under Rtf, a record is appended instead and the formatting
                ' stays.
                If HtagFlag = True Then
                    Select Case HiliteMode.Scheme
                        Case EnumMarkupScheme.Rtz
                            LayerManlists(Wordx1).Bef = "├HtagOn" & 1 & "~" & Entry1.Listid & "~" & Entry1.Locations(0).Wpos.ToString() & "~" & Entry1.Locations(0).Wlen.ToString() & "┤"
                            LayerManlists(Wordx2).Aft = "├HtagOff" & 1 & "┤"
                        Case EnumMarkupScheme.Rtf
                            ReDim Preserve Htags(HtagMax)
                            With Htags(HtagMax)
                                .Code = EnumHtagCode.List
                                .Text = Entry1.Text
                                .Location = Entry1.Locations(0)
                                .Listid = Entry1.Listid
                                ' Selstart adds the word's Posi to the caller's base HtagSelstart.
                                ' Sellength is the length of the entry text, not of the clamped
                                ' word span.
                                .Selstart = HtagSelstart + Parse(Entry1.Locations(0).Wpos - HiliteMode.Offset).Posi
                                .Sellength = Entry1.Text.Length
                            End With
                            HtagMax += 1
                    End Select
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Adds hover tags per word into LayerHtag, or as Htags for Rtf. Keyword tags list
    ''' cross-referenced verses with context, and word tags carry the word itself.
    ''' </summary>
    Private Sub HiliteFormatHtag(ByVal HiliteMode As StructHiliteMode, ByVal HtagFlag As Boolean, ByRef Htags As StructHtag(), ByRef HtagMax As Integer, ByVal HtagSelstart As Long, ByRef Parse As StructParse(), ByRef LayerHtag As StructParse())

        For Wordx = 1 To Parse.GetUpperBound(0)
            ' Only words whose Keyword value is above 1 and at most
            ' HiliteMode.KeywordOccursHiliteLimit qualify. No module default applies here, so a
            ' limit of 0 disables keyword tags.
            If HiliteMode.HtagKeywordsFlag = True And TextData.Wordxs(Parse(Wordx).WordxKey).Keyword > 1 And TextData.Wordxs(Parse(Wordx).WordxKey).Keyword <= HiliteMode.KeywordOccursHiliteLimit Then
                Dim Verses As String = String.Empty
                ' WordxXref returns the cross-referenced entries for this word in the current
                ' verse. Nothing means there are no references and no Htags are added.
                Dim Entries As StructEntry() = WordxXref(Parse(Wordx).WordxKey, HiliteMode.Refxs(0), 0)
                If Not Entries Is Nothing Then
                    For Each Entry1 As StructEntry In Entries
                        Dim Context1 As String = ContextOfWord(Entry1.Locations(0), 250, True, True, Nothing, SettingsFonts(0, EnumSettingsFonts.Search).Font.Name, 10)
                        ' Under Rtf, each reference becomes its own Htag on the same word.
                        ' Otherwise the references are joined into Verses, one "reference —
                        ' context" line per entry.
                        If HiliteMode.Scheme = EnumMarkupScheme.Rtf Then
                            ReDim Preserve Htags(HtagMax)
                            With Htags(HtagMax)
                                .Code = EnumHtagCode.Keyword
                                .Location.Refx = HiliteMode.Refxs(0)
                                .Location.Wpos = Wordx
                                .Location.Wlen = 1
                                .Selstart = HtagSelstart + Parse(Wordx).Posi
                                .Sellength = Parse(Wordx).Word.Length
                                .Text = TextData.Verses(Entry1.Locations(0).Refx).Ref + " — " + Context1
                            End With
                            HtagMax += 1
                        Else
                            ModCommon.StringAddDelim(Verses, vbNewLine)
                            Verses += TextData.Verses(Entry1.Locations(0).Refx).Ref + " — " + Context1
                        End If
                    Next
                End If
                ' Under Rtz the tag is written even when Verses is empty.
                If HiliteMode.Scheme = EnumMarkupScheme.Rtz Then
                    LayerHtag(Wordx).Bef = "├HtagOn" & 2 & "~" & Verses & "~" & Wordx.ToString() & "~" & "1" & "┤"
                    LayerHtag(Wordx).Aft = "├HtagOff" & 2 & "┤"
                End If
            End If
            ' Word tags are handled after keyword tags. Under Rtz they overwrite LayerHtag, so a
            ' word that qualifies for both carries only the word tag. Under Rtf, both records are
            ' kept.
            If HiliteMode.HtagWordsFlag = True Then
                Select Case HiliteMode.Scheme
                    Case EnumMarkupScheme.Rtz
                        LayerHtag(Wordx).Bef = "├HtagOn" & 5 & "~" & Parse(Wordx).Word & "~" & Wordx.ToString() & "~" & "1" & "┤"
                        LayerHtag(Wordx).Aft = "├HtagOff" & 5 & "┤"
                    Case EnumMarkupScheme.Rtf
                        ReDim Preserve Htags(HtagMax)
                        With Htags(HtagMax)
                            .Code = EnumHtagCode.Words
                            .Location.Refx = HiliteMode.Refxs(0)
                            .Location.Wpos = Wordx
                            .Location.Wlen = 1
                            ' The start here is based on Posi - 1, whereas the keyword Htag above
                            ' uses Posi.
                            .Selstart = HtagSelstart + Parse(Wordx).Posi - 1
                            .Sellength = Parse(Wordx).Word.Length
                            .Text = Parse(Wordx).Word
                        End With
                        HtagMax += 1
                End Select
            End If
        Next
    End Sub

    ''' <summary>
    ''' Returns the closing markup for a highlight style under a markup scheme. It returns an empty
    ''' string when the Rtz or Html scheme has no case for the style, and for any other scheme.
    ''' Under Rtf, an unlisted style falls back to underline off.
    ''' </summary>
    Public Function HiliteStyleOff(ByVal MarkupScheme As EnumMarkupScheme, ByVal HiliteStyle As EnumHiliteStyle) As String
        Dim x As String

        x = String.Empty

        Select Case MarkupScheme

            Case EnumMarkupScheme.Rtz
                Select Case HiliteStyle
                    Case EnumHiliteStyle.KeywordsColors, EnumHiliteStyle.Color1, EnumHiliteStyle.Color2
                        x = "├cf0┤"
                    Case EnumHiliteStyle.ConcordanceDot
                        x = "├cf0┤"
                    Case EnumHiliteStyle.KeywordsBar, EnumHiliteStyle.ConcordanceDotBlack
                        x = "├BarHighOFF┤"
                    Case EnumHiliteStyle.KeywordsSquareInverse, EnumHiliteStyle.KeywordsRoundInverse
                        ' Inverse and box styles close the box and then reset the text color to
                        ' cf0.
                        x = "├BoxOFF┤" + "├cf0┤"
                    Case EnumHiliteStyle.KeywordsSquareBW, EnumHiliteStyle.KeywordsRoundBW, EnumHiliteStyle.BoxSquare, EnumHiliteStyle.BoxRound, EnumHiliteStyle.ShadeGrayWithBlackSquare, EnumHiliteStyle.ShadeBlackWithWhiteSquare, EnumHiliteStyle.ShadeBlackWithWhiteRound, EnumHiliteStyle.ShadeWhiteWithBlackRound
                        x = "├BoxOFF┤"
                        x += "├cf0┤"
                    Case EnumHiliteStyle.BoldItalicUnderline
                        x = "├\b0┤" + "├\i0┤" + "├\b0┤" + "├\ul0┤"
                    Case EnumHiliteStyle.BoldItalic, EnumHiliteStyle.ConcordanceBoldItalic
                        x = "├\b0┤" + "├\i0┤"
                    Case EnumHiliteStyle.Bold, EnumHiliteStyle.ConcordanceBold
                        x = "├\b0┤"
                    Case EnumHiliteStyle.Italic
                        x = "├\i0┤"
                    Case EnumHiliteStyle.Underline
                        x = "├\ul0┤"
                End Select

            Case EnumMarkupScheme.Rtf
                Select Case HiliteStyle
                    Case EnumHiliteStyle.KeywordsColors, EnumHiliteStyle.Color1, EnumHiliteStyle.Color2
                        x = "├cf0┤"
                    Case EnumHiliteStyle.ConcordanceDot
                        x = "├cf0┤"
                    Case EnumHiliteStyle.KeywordsSquareInverse, EnumHiliteStyle.KeywordsRoundInverse
                        ' Under Rtf, the inverse styles reset the color and emit a Highlight token
                        ' with 12 inside the same bracket.
                        x = "├cf0├Highlight" & 12 & "┤"
                    ' ConcordanceDotBlack returns an empty string under Rtf, so no closing markup
                    ' is written for it.
                    Case EnumHiliteStyle.ConcordanceDotBlack
                    Case EnumHiliteStyle.ConcordanceBold
                        x = "├\b0┤"
                    Case EnumHiliteStyle.ConcordanceBoldItalic
                        x = "├\b0┤" + "├\i0┤"
                    Case EnumHiliteStyle.ConcordanceUnderline
                        x = "├cf0┤" + "├\ul0┤"
                    Case EnumHiliteStyle.BoldItalic
                        x = "├\b0┤" + "├\i0┤"
                    Case EnumHiliteStyle.Bold
                        x = "├\b0┤"
                    Case EnumHiliteStyle.Italic
                        x = "├\i0┤"
                    Case Else
                        x = "├\ul0┤"
                End Select

            Case EnumMarkupScheme.Html
                Select Case HiliteStyle
                    Case EnumHiliteStyle.KeywordsColors
                        ' KeywordsColors under Html returns a font tag whose color is black, as
                        ' built by ModCommon.HtmlTag, rather than a plain closing tag.
                        x = ModCommon.HtmlTag("font", "color", ModCommon.ColorToHexString(Color.Black))
                    Case EnumHiliteStyle.KeywordsRaw
                        x = "</x>"
                    Case EnumHiliteStyle.KeywordsSquareInverse
                        x = "</a>"
                    Case EnumHiliteStyle.BoldItalic
                        x = "</b></i>"
                    Case EnumHiliteStyle.Bold
                        x = "</b>"
                    Case EnumHiliteStyle.Italic
                        x = "</i>"
                    ' KeywordsBar has no Html closing markup and returns an empty string.
                    Case EnumHiliteStyle.KeywordsBar
                End Select

        End Select

        Return x
    End Function

End Module
