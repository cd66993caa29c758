' Maps verse memory-filter choices to icon keys, image-list indexes, bitmaps and rich-text glyph
' runs, and decides which verses each filter choice accepts. Most branches depend on the current
' ModCommon.ModInfo.Orgcodex, so the same filter value can produce different keys, glyphs or combo
' entries per organisation. RangeFilterSelectCbi builds the combo list from RangeFilterSelectList,
' labels each entry through RangeFilterSelectImageindex and selects the stored setting, while
' RangeFilterSelectValid applies the chosen filter to one verse index. The rest reads
' TextData.Breakdowns and TextData.Memorys to relate verses, breakdowns and blocks, and
' MemoryDbRead loads memory rows from the organisation's SQLite file.
Partial Module ModSt

#Region "Filter ComboBox"

    ''' <summary>
    ''' Builds the image-list key for one combo filter choice; the result is empty for any choice
    ''' not listed below, such as MemoryNonLevel1 and MemoryNonLevel2.
    ''' </summary>
    Public Function RangeFilterSelectImageKey(ByVal TempOrgcodex As EnumOrgcodex, ByVal RangeFilterSelect As EnumRangeFilterSelect) As String
        '   version 2018.9.8

        Dim FilterIconKey As String = String.Empty

        ' Normalises the organisation used in the key from the current ModInfo value, not from the
        ' argument: BBT and BBTU share the BBT icons, and NAZ or SA borrow the FM icons only when
        ' they appear in OrgcodexFinishThis. Any other organisation keeps the caller's value
        ' unchanged.
        Select Case ModCommon.ModInfo.Orgcodex
            Case EnumOrgcodex.BBT, EnumOrgcodex.BBTU
                TempOrgcodex = EnumOrgcodex.BBT
            Case EnumOrgcodex.NAZ, EnumOrgcodex.SA
                If Array.IndexOf(OrgcodexFinishThis, ModCommon.ModInfo.Orgcodex) >= 0 Then
                    TempOrgcodex = EnumOrgcodex.FM
                End If
        End Select

        Select Case RangeFilterSelect
            Case EnumRangeFilterSelect.AllVerses
                FilterIconKey = ColNameBlank

            ' These organisations get the separate "_All" icon; any other organisation reuses the
            ' plain memory icon for MemoryAny.
            Case EnumRangeFilterSelect.MemoryAny
                Select Case ModCommon.ModInfo.Orgcodex
                    Case EnumOrgcodex.BBT, EnumOrgcodex.BBTU, EnumOrgcodex.FM, EnumOrgcodex.AACS, EnumOrgcodex.NAZ, EnumOrgcodex.SA
                        FilterIconKey = ColNameMemory & TempOrgcodex.ToString & "_All"

                    Case Else
                        FilterIconKey = ColNameMemory & TempOrgcodex.ToString
                End Select

            Case EnumRangeFilterSelect.Memory
                FilterIconKey = ColNameMemory & TempOrgcodex.ToString

            Case EnumRangeFilterSelect.Club300
                FilterIconKey = ColNameMemory & TempOrgcodex.ToString & "_Memory2"

            Case EnumRangeFilterSelect.MemoryMulti
                Select Case ModCommon.ModInfo.Orgcodex
                    Case EnumOrgcodex.CMA
                        FilterIconKey = ColNameMemory & TempOrgcodex.ToString & "_ConsecStart"

                    Case Else
                        FilterIconKey = ColNameMemory & TempOrgcodex.ToString & "_Consec"
                End Select

            Case EnumRangeFilterSelect.MemoryNon
                FilterIconKey = ColNameMemory & TempOrgcodex.ToString & "_Non"

            ' Takes the trailing digit of the enum name as the slot number, so My2 yields the key
            ' "MyVerses2"; this relies on My0 to My3 keeping single-digit names.
            Case EnumRangeFilterSelect.My0, EnumRangeFilterSelect.My1, EnumRangeFilterSelect.My2, EnumRangeFilterSelect.My3
                FilterIconKey = "MyVerses" & Val(RangeFilterSelect.ToString.Substring(RangeFilterSelect.ToString.Length - 1))
        End Select

        Return FilterIconKey

    End Function


    ''' <summary>
    ''' Resolves the key to an index in the shared 16x16 image list, which is the index each
    ''' ImageComboBoxItem stores.
    ''' </summary>
    Public Function RangeFilterSelectImageindex(ByVal TempOrgcodex As EnumOrgcodex, ByVal RangeFilterSelect As EnumRangeFilterSelect) As Integer
        '   version 2018.9.10

        Dim FilterIconKey As String = RangeFilterSelectImageKey(ModCommon.ModInfo.Orgcodex, RangeFilterSelect)
        Dim iImage As Integer = ImageListGetIndex(FrmBitmaps.Iml16x16, FilterIconKey)
        Return iImage

    End Function


    Public Function RangeFilterImageGet(ByVal TempOrgcodex As EnumOrgcodex, ByVal RangeFilter As EnumRangeFilter, ByVal z As EnumRangeFilter) As Bitmap
        '   version 2018.10.10

        Dim Bmp As Bitmap = Nothing
        Dim FilterIconKey As String = RangeFilterImageKey(ModCommon.ModInfo.Orgcodex, RangeFilter, z)
        ' An empty key yields Nothing rather than a lookup, so callers must handle a missing
        ' bitmap.
        If FilterIconKey <> "" Then Bmp = ImageListGetImage(FrmBitmaps.Iml16x16, FilterIconKey)
        Return Bmp

    End Function


    Public Function RangeFilterImageIndex(ByVal TempOrgcodex As EnumOrgcodex, ByVal RangeFilter As EnumRangeFilter, ByVal z As EnumRangeFilter) As Integer
        '   version 2018.10.10

        Dim iImage As Integer
        Dim FilterIconKey As String = RangeFilterImageKey(ModCommon.ModInfo.Orgcodex, RangeFilter, z)

        iImage = ImageListGetIndex(FrmBitmaps.Iml16x16, FilterIconKey)

        Return iImage

    End Function


    ''' <summary>
    ''' Builds the image-list key for a verse's own memory marking, as opposed to the combo filter
    ''' choice; any unmatched organisation and filter pair returns an empty string.
    ''' </summary>
    Public Function RangeFilterImageKey(ByVal TempOrgcodex As EnumOrgcodex, ByVal RangeFilter As EnumRangeFilter, ByVal z As EnumRangeFilter) As String
        '   version 2019.2.5

        Dim FilterIconKey As String = String.Empty
        Dim FilterColoring As String = String.Empty
        Dim Division As EnumDivision

        '   version 2018.10.10
        Select Case TempOrgcodex
            ' BBB shares the BBT memory icons, but only when the caller passes BBB as the
            ' organisation argument.
            Case EnumOrgcodex.BBB
                TempOrgcodex = EnumOrgcodex.BBT
        End Select

        Select Case ModCommon.ModInfo.Orgcodex
            Case EnumOrgcodex.BBY, EnumOrgcodex.BBB
                If RangeFilter = EnumRangeFilter.None Then
                    ' No separator precedes "All" here, unlike the "_All" key built for combo
                    ' entries.
                    FilterIconKey = ColNameMemory & TempOrgcodex.ToString & "All"
                Else
                    If ProgInfo.Id = EnumProgId.QuestionWriter Then
                        ' The division setting is converted to the enum and shifted by one, so the
                        ' key ends in the text of the next enum value after the parsed one.
                        Division = DivisionFromString(ModSettings.SettingsGlobal(0, EnumSettingsGlobal.Division).Str) + 1
                        FilterIconKey = "DivisionWhite" & Division.ToString
                    Else
                        FilterIconKey = "BlankWhite"
                    End If

                End If

            Case EnumOrgcodex.FM, EnumOrgcodex.NAZ, EnumOrgcodex.SA
                Select Case RangeFilter
                    Case EnumRangeFilter.Memory
                        FilterIconKey = ColNameMemory & TempOrgcodex.ToString
                    Case EnumRangeFilter.Consec
                        FilterIconKey = ColNameMemory & TempOrgcodex.ToString & "_Consec"
                    Case EnumRangeFilter.ConsecStart
                        FilterIconKey = ColNameMemory & TempOrgcodex.ToString & "_ConsecStart"
                    Case EnumRangeFilter.ConsecContinue
                        FilterIconKey = ColNameMemory & TempOrgcodex.ToString & "_ConsecContinue"
                    Case EnumRangeFilter.ConsecEnd
                        FilterIconKey = ColNameMemory & TempOrgcodex.ToString & "_ConsecEnd"
                End Select

            Case Else
                Select Case RangeFilter
                    Case EnumRangeFilter.Memory
                        FilterIconKey = ColNameMemory & TempOrgcodex.ToString

                    Case EnumRangeFilter.Club300
                        FilterIconKey = ColNameMemory & TempOrgcodex.ToString & "_Memory2"
                End Select

        End Select

        Return FilterIconKey

    End Function


    ''' <summary>
    ''' Returns an RTF fragment of font, colour and glyph codes that marks verse Refx by its memory
    ''' type, ending with a font reset where needed so text appended after it is not drawn in the
    ''' symbol font. Values of _Memory and _MemoryConsec are tested as booleans, so any nonzero enum
    ''' counts as marked.
    ''' </summary>
    Public Function RangeFilterImageRtzFromRefx(ByVal TempOrgcodex As EnumOrgcodex, ByVal Refx As Integer, ByVal ColorFlag As Boolean, ByVal Fontsize As Integer, ByVal ForRichTextBox As Boolean) As String
        '   version 2018.10.29222

        Dim Rtz As String = String.Empty
        Dim Memory As EnumRangeFilter = TextData.Verses(Refx)._Memory
        Dim MemoryConsec As EnumRangeFilter = TextData.Verses(Refx)._MemoryConsec
        Dim TextAndShading As String

        Select Case ModCommon.ModInfo.Orgcodex
            Case EnumOrgcodex.BBY, EnumOrgcodex.BBB
                ' BBY and BBB emit a marker only in QuestionWriter and Georg; in any other program
                ' the result is empty.
                If Memory Then
                    If ProgInfo.Id = EnumProgId.QuestionWriter Or ProgInfo.Id = EnumProgId.Georg Then
                        Rtz = RtzFontx(EnumSettingsFonts.Text, Fontsize, 0, 0, 0) & RtzColorx(EnumSettingsColors.White, True) & "¤"
                    End If
                End If

            Case EnumOrgcodex.CMA
                If Memory Or MemoryConsec Then
                    ' A single verse or the start of a consecutive run gets the first glyph; any
                    ' other marked verse gets the second, both at 80 percent of the font size.
                    Rtz = RtzFontx(EnumSettingsFonts.Wingdings, Fontsize * 0.8, 0, 0, 0) & If(Memory = EnumRangeFilter.Memory Or MemoryConsec = EnumRangeFilter.ConsecStart, "l", "£")

                    If MemoryConsec Then
                        Rtz &= RtzFontx(EnumSettingsFonts.Wingdings3, Fontsize * 0.8, 0, 0, 0)
                        Select Case MemoryConsec
                            Case EnumRangeFilter.ConsecStart
                                Rtz &= "Ð"
                            Case EnumRangeFilter.ConsecEnd
                                Rtz &= " "
                        End Select
                    End If
                    ' Restores the standard font so later text is not drawn in Wingdings.
                    Rtz &= RtzFontx(EnumSettingsFonts.Standard, Fontsize, 0, 0, 0)
                End If

            Case Else
                If Memory Then
                    ' Black is the default glyph colour; the heading colour replaces it only when
                    ' ColorFlag is set and the organisation is in this list.
                    TextAndShading = RtzColorx(EnumSettingsColors.Black, True)
                    If ColorFlag Then
                        Select Case ModCommon.ModInfo.Orgcodex
                            Case EnumOrgcodex.BBT, EnumOrgcodex.BBTU, EnumOrgcodex.AG, EnumOrgcodex.NAZ, EnumOrgcodex.SA
                                TextAndShading = RtzColorx(EnumSettingsColors.TextHeadings, True)
                        End Select
                    End If

                    Select Case Memory
                        Case EnumRangeFilter.Memory
                            Select Case ModCommon.ModInfo.Orgcodex
                                Case EnumOrgcodex.FM, EnumOrgcodex.NAZ, EnumOrgcodex.SA
                                    Rtz &= RtzColorx(EnumSettingsColors.White, True) & RtzFontx(EnumSettingsFonts.Wingdings3, Fontsize * 0.8, 0, 0, 0)
                                    Rtz &= ">"
                            End Select

                        Case EnumRangeFilter.ConsecStart, EnumRangeFilter.ConsecContinue, EnumRangeFilter.ConsecEnd
                            ' Run arrows use the same colour as the trailing glyph, so start,
                            ' continue and end markers of one run look alike.
                            Rtz &= TextAndShading
                            Rtz &= RtzFontx(EnumSettingsFonts.Wingdings3, Fontsize * 0.8, 0, 0, 0)
                            Select Case Memory
                                Case EnumRangeFilter.ConsecStart
                                    Rtz &= ">"
                                Case EnumRangeFilter.ConsecContinue
                                    Rtz &= "2"
                                Case EnumRangeFilter.ConsecEnd
                                    Rtz &= "<"
                            End Select
                    End Select

                    ' Reapplies the chosen colour because the Memory branch above may have
                    ' switched to white.
                    Rtz &= TextAndShading

                    If ForRichTextBox Then
                        Select Case Memory
                            Case EnumRangeFilter.Memory
                                Select Case ModCommon.ModInfo.Orgcodex
                                    Case EnumOrgcodex.CMA
                                        Rtz &= RtzFontx(EnumSettingsFonts.Wingdings, Fontsize * 1.05, 0, 0, 0) & "o"
                                    Case Else
                                        Rtz &= RtzFontx(EnumSettingsFonts.Wingdings, Fontsize * 1.05, 0, 0, 0) & "l"
                                End Select

                            Case EnumRangeFilter.Club300, EnumRangeFilter.ConsecStart, EnumRangeFilter.ConsecContinue, EnumRangeFilter.ConsecEnd
                                ' Club300 and every consecutive position share one smaller glyph
                                ' at 85 percent size; a plain memory verse gets a larger one at
                                ' 105 percent.
                                Rtz &= RtzFontx(EnumSettingsFonts.Wingdings, Fontsize * 0.85, 0, 0, 0) & "¢"
                        End Select
                    Else
                        Select Case Memory
                            Case EnumRangeFilter.Memory
                                Select Case ModCommon.ModInfo.Orgcodex
                                    Case EnumOrgcodex.CMA
                                        Rtz &= RtzFontx(EnumSettingsFonts.Wingdings, Fontsize * 1.05, 0, 0, 0) & "o"
                                    Case Else
                                        Rtz &= RtzFontx(EnumSettingsFonts.Wingdings, Fontsize * 1.05, 0, 0, 0) & "l"
                                End Select

                            Case EnumRangeFilter.Club300, EnumRangeFilter.ConsecStart, EnumRangeFilter.ConsecContinue, EnumRangeFilter.ConsecEnd
                                Rtz &= RtzFontx(EnumSettingsFonts.Wingdings, Fontsize * 0.85, 0, 0, 0) & "¢"
                        End Select

                    End If
                End If

                ' Runs for every verse in this branch, so even an unmarked verse returns a
                ' non-empty font reset.
                Rtz &= RtzFontx(EnumSettingsFonts.Standard, Fontsize, 0, 0, 0)
        End Select

        Return Rtz

    End Function

#End Region

#Region "Filter"

    ''' <summary>
    ''' Returns whether verse Refx passes the combo filter; Valid starts False, so an unlisted
    ''' choice rejects every verse.
    ''' </summary>
    Public Function RangeFilterSelectValid(ByVal RangeFilterSelect As EnumRangeFilterSelect, ByVal Refx As Integer, Optional ByVal ConsecAll As Boolean = False) As Boolean
        '   version 2018.11.29

        Dim Valid As Boolean
        Dim FoundFlag As Boolean

        Select Case RangeFilterSelect
            Case EnumRangeFilterSelect.AllVerses
                Valid = True

            Case EnumRangeFilterSelect.MemoryAny
                ' Either memory field being nonzero is enough for MemoryAny.
                Valid = TextData.Verses(Refx)._Memory Or TextData.Verses(Refx)._MemoryConsec

            Case EnumRangeFilterSelect.Memory
                Valid = TextData.Verses(Refx)._Memory = EnumRangeFilter.Memory

            Case EnumRangeFilterSelect.Club300
                Valid = TextData.Verses(Refx)._Memory = EnumRangeFilter.Club300

            Case EnumRangeFilterSelect.MemoryMulti
                Select Case ModCommon.ModInfo.Orgcodex
                    Case EnumOrgcodex.CMA
                        Valid = TextData.Verses(Refx)._MemoryConsec = EnumRangeFilter.ConsecStart
                    Case Else
                        ' With ConsecAll every verse of a consecutive run passes; without it only
                        ' the run's first verse does, so a run is counted once.
                        If ConsecAll Then
                            Valid = TextData.Verses(Refx)._Memory = EnumRangeFilter.ConsecStart Or TextData.Verses(Refx)._Memory = EnumRangeFilter.ConsecContinue Or TextData.Verses(Refx)._Memory = EnumRangeFilter.ConsecEnd
                        Else
                            Valid = TextData.Verses(Refx)._Memory = EnumRangeFilter.ConsecStart
                        End If
                End Select

            Case EnumRangeFilterSelect.MemoryNon
                ' Both fields must be None, so a verse that is only part of a consecutive run is
                ' not treated as non-memory.
                Valid = TextData.Verses(Refx)._Memory = EnumRangeFilter.None And TextData.Verses(Refx)._MemoryConsec = EnumRangeFilter.None

            Case EnumRangeFilterSelect.MemoryNonLevel1, EnumRangeFilterSelect.MemoryNonLevel2
                If TextData.Verses(Refx)._Memory = EnumRangeFilter.None Then
                    ' Scans this verse and up to two earlier ones, skipping indexes at or below
                    ' zero, for a verse numbered 1 or any memory marking. Example: Refx 10 with
                    ' verse 9 marked passes Level1 and fails Level2. A marked verse itself fails
                    ' both levels.
                    For Refx2 As Integer = Refx To Refx - 2 Step -1
                        If Refx2 > 0 Then
                            If TextData.Verses(Refx2).Nbr = 1 Or TextData.Verses(Refx2)._Memory > EnumRangeFilter.None Then
                                FoundFlag = True
                                Exit For
                            End If
                        End If
                    Next

                    Select Case RangeFilterSelect
                        Case EnumRangeFilterSelect.MemoryNonLevel1
                            Valid = FoundFlag
                        Case EnumRangeFilterSelect.MemoryNonLevel2
                            Valid = Not FoundFlag
                    End Select
                End If

            Case EnumRangeFilterSelect.My0, EnumRangeFilterSelect.My1, EnumRangeFilterSelect.My2, EnumRangeFilterSelect.My3
                Dim i As Integer = Val(RangeFilterSelect.ToString.Substring(RangeFilterSelect.ToString.Length - 1))
                ' Same trailing-digit rule as the icon key, so My3 reads slot 3 of MyVerses.
                If MyVerses(i).Contains(Refx) Then Valid = True
        End Select

        Return Valid

    End Function

    ''' <summary>
    ''' Refills the combo with the allowed choices and selects the one saved in range setting 10.
    ''' </summary>
    Public Sub RangeFilterSelectCbi(ByRef Cbi As ImageComboBox, ByVal AllVersesOnlyFlag As Boolean)
        '   version 2018.9.9

        Cbi.ImageList = FrmBitmaps.Iml16x16
        Cbi.Items.Clear()
        Dim iSelect As Integer
        Dim RangeFilterSelects As EnumRangeFilterSelect() = RangeFilterSelectList(AllVersesOnlyFlag)
        For Each EnumRangeFilterSelect As EnumRangeFilterSelect In RangeFilterSelects
            RangeFilterSelectCbiItem(Cbi, EnumRangeFilterSelect)

            ' Items are added one at a time, so Count minus one is the index of the item just
            ' added.
            If EnumRangeFilterSelect = SettingsRanges(0, 10).Int Then iSelect = Cbi.Items.Count - 1
        Next

        ' If the saved choice is not in the list, iSelect stays 0, which is always AllVerses
        ' because RangeFilterSelectList adds it first.
        Cbi.SelectedIndex = iSelect

    End Sub

    Private Sub RangeFilterSelectCbiItem(ByRef Cbi As ImageComboBox, ByVal RangeFilterSelect As EnumRangeFilterSelect)
        '   version 2018.10.9

        Cbi.Items.Add(New ImageComboBoxItem(RangeFilterSelectDescrip(ModCommon.ModInfo.Orgcodex, RangeFilterSelect), RangeFilterSelectImageindex(ModCommon.ModInfo.Orgcodex, RangeFilterSelect), RangeFilterSelect, ""))

    End Sub

    ''' <summary>
    ''' AllVerses is always first; with AllVersesOnlyFlag it is the only choice.
    ''' </summary>
    Private Function RangeFilterSelectList(ByVal AllVersesOnlyFlag As Boolean) As EnumRangeFilterSelect()
        '   version 2018.11.29

        Dim List As List(Of EnumRangeFilterSelect) = New List(Of EnumRangeFilterSelect)

        List.Add(EnumRangeFilterSelect.AllVerses)

        If Not AllVersesOnlyFlag Then
            Select Case ModCommon.ModInfo.Orgcodex
                Case EnumOrgcodex.BBT
                    List.AddRange({EnumRangeFilterSelect.Memory, EnumRangeFilterSelect.MemoryNon})
                    ' The two level filters are offered only for BBT and only in admin mode.
                    If AdminMode Then List.AddRange({EnumRangeFilterSelect.MemoryNonLevel1, EnumRangeFilterSelect.MemoryNonLevel2})
                Case EnumOrgcodex.BBB
                    List.AddRange({EnumRangeFilterSelect.Memory})
                Case EnumOrgcodex.AG, EnumOrgcodex.PH, EnumOrgcodex.AACS
                    List.AddRange({EnumRangeFilterSelect.Memory, EnumRangeFilterSelect.MemoryNon})
                Case EnumOrgcodex.FM, EnumOrgcodex.NAZ, EnumOrgcodex.SA
                    List.AddRange({EnumRangeFilterSelect.MemoryAny, EnumRangeFilterSelect.Memory, EnumRangeFilterSelect.MemoryMulti})
                Case EnumOrgcodex.CMA
                    List.AddRange({EnumRangeFilterSelect.MemoryAny, EnumRangeFilterSelect.Memory, EnumRangeFilterSelect.Club300})
            End Select

            Select Case ModCommon.ModInfo.Orgcodex
                Case Else

                    ' My0 to My3 are added for every organisation by adding to My0, which requires
                    ' the four values to stay consecutive in the enum.
                    For i As Integer = 0 To 3
                        Dim r As EnumRangeFilterSelect = EnumRangeFilterSelect.My0 + i
                        List.Add(r)
                    Next
            End Select
        End If

        Return List.ToArray

    End Function

#End Region

#Region "Ranges"

    ''' <summary>
    ''' Finds the breakdown holding the verse and returns its block; when none holds it, breakdown
    ''' 0's block is returned.
    ''' </summary>
    Public Function BlockxFromRefx(ByVal Refx As Integer) As Integer
        ' version 2019.4.30 : breakdowns shift

        Dim Breakdownx As Integer = BreakdownxFromRefx(Refx)
        Dim Blockx As Integer = TextData.Breakdowns(Breakdownx).Blockx
        Return Blockx

    End Function


    ''' <summary>
    ''' Returns the first breakdown with the given block, or a default structure when none matches.
    ''' </summary>
    Public Function BreakdownFromBlock(ByVal Blockx As Integer) As StructBreakdown
        ' version 2016.7.28

        Dim BreakdownX As New StructBreakdown

        For Each Breakdown As StructBreakdown In TextData.Breakdowns
            If Breakdown.Blockx = Blockx Then
                BreakdownX = Breakdown
                Exit For
            End If
        Next

        Return BreakdownX

    End Function

    ''' <summary>
    ''' Example: with both flags set and block 3 the result is "Block 3"; with only IncludeBlockNbr
    ''' it is " 3" with a leading space; with neither it is empty.
    ''' </summary>
    Public Function BreakdownxToBlockAndLesson(ByVal Arg As Integer, ByVal IncludeBlock As Boolean, ByVal IncludeBlockNbr As Boolean) As String
        ' version 2019.4.30 : breakdowns shift

        Dim Format As String = String.Empty

        If IncludeBlock Then Format &= "Block"
        If IncludeBlockNbr Then Format &= " " & TextData.Breakdowns(Arg).Blockx.ToString

        Return Format

    End Function

    Public Function BreakdownxFromRefx(ByVal Refx As Integer) As Integer
        '   version 2019.4.30: breakdown shift

        Dim Breakdownx As Integer

        ' Expands every breakdown's verse list, but only breakdowns with a positive block can
        ' match; the first match wins, and the default of 0 is returned when none contains Refx.
        For i = 0 To TextData.Breakdowns.GetUpperBound(0)
            Dim Refs = RangeRefxs(New StructRange With {.Type = EnumRangeType.Breakdown, .Breakdownx = i}, False)

            If TextData.Breakdowns(i).Blockx > 0 Then
                If Array.IndexOf(Refs, Refx) >= 0 Then
                    Breakdownx = i
                    Exit For
                End If
            End If
        Next

        Return Breakdownx
    End Function


    ''' <summary>
    ''' Collects verses in breakdown order, skipping index 0 and codes beginning with "Sec"; a verse
    ''' in several breakdowns appears once, at its first position.
    ''' </summary>
    Public Function BreakdownsGetStudyOrderRefxs() As List(Of Integer)
        ' version 2019.4.30: breakdown shift

        Dim ListRefx As List(Of Integer) = New List(Of Integer)

        For Each BreakdownX In TextData.Breakdowns
            If BreakdownX.Index > 0 Then
                If Not BreakdownX.Code.StartsWith("Sec") And BreakdownX.Refxs.Count > 0 Then
                    For Each Refx In BreakdownX.Refxs
                        ' List.Contains is a linear scan, so time grows with the square of the
                        ' verse count.
                        If Not ListRefx.Contains(Refx) Then ListRefx.Add(Refx)
                    Next
                End If
            End If
        Next

        Return ListRefx

    End Function

#End Region

#Region "Memory"

    ''' <summary>
    ''' Returns the memory entry starting at verse Refx; when TextData.Memorys is Nothing or no
    ''' entry starts there, a default structure is returned.
    ''' </summary>
    Public Function MemoryGet(ByVal Refx As Integer) As StructTextData.StructMemory
        '	version 2018.10.29222

        Dim Memory2 As New StructTextData.StructMemory

        '   arg Refx
        If TextData.Memorys IsNot Nothing Then
            For Each Memory As StructTextData.StructMemory In TextData.Memorys
                If Memory.RefxLow = Refx Then
                    Memory2 = Memory
                    Exit For
                End If
            Next Memory
        End If

        Return Memory2

    End Function

    ''' <summary>
    ''' Example: heading "A" and prompt "B" give "A, B"; an empty prompt gives "A" with no comma.
    ''' </summary>
    Public Function MemoryVersePromptFormat(ByVal Memory As StructTextData.StructMemory) As String
        '   version 2018.10.31
        '   function BlockStudyGetHeading

        Dim Value As String = String.Empty
        Dim PromptFormat As String = String.Empty
        If Memory.Prompt <> "" Then PromptFormat = ", " & Memory.Prompt

        Value = Memory.Heading & PromptFormat

        Return Value

    End Function

    ''' <summary>
    ''' Loads memory rows for the range, adding a MemoryType condition only when RangeFilter is
    ''' nonzero. Rows come ordered by start verse, and entries with the same start list the longer
    ''' range first.
    ''' </summary>
    Public Function MemoryDbRead(ByVal Range As StructRange, ByVal RangeFilter As EnumRangeFilter) As StructTextData.StructMemory()
        '   version 2023.5.26

        Dim MemorySql As String = RangeSql(Range, "MemoryRefxLow", False, False, False)
        If RangeFilter Then MemorySql = SqlAnd(MemorySql, "MemoryType=" & CInt(RangeFilter))
        MemorySql = SqlWhere(MemorySql)

        Dim Memories As New List(Of StructTextData.StructMemory)

        Dim Cn = SQLiteConn(FileOrg(""))
        Dim iRecord As Integer = -1
        Dim Dr = SQLiteDr(Cn, "Select * FROM Memory" & MemorySql & " ORDER BY MemoryRefxLow, MemoryRefxHigh DESC", iRecord)

        If Dr.HasRows Then
            While Dr.Read
                Dim Memory = New StructTextData.StructMemory

                Memory.Type = SqlGetValueInt(Dr, "MemoryType")
                ' Null text columns become empty strings so later comparisons with "" work.
                Memory.Heading = If(SqlGetValueStr(Dr, "MemoryHeading"), "")
                Memory.HeadingFull = If(SqlGetValueStr(Dr, "MemoryHeadingFull"), "")
                Memory.Prompt = If(SqlGetValueStr(Dr, "MemoryPrompt"), "")
                Memory.Segs = If(SqlGetValueStr(Dr, "MemorySegs"), "")
                Memory.RefxLow = SqlGetValueInt(Dr, "MemoryRefxLow")
                Memory.RefxHigh = SqlGetValueInt(Dr, "MemoryRefxHigh")

                Memory.Refxs = New List(Of Integer)
                Dim s As String = SqlGetValueStr(Dr, "MemoryRefxs")
                If s <> "" Then
                    ' Stored verse indexes are comma-separated and parsed with Val, so a
                    ' non-numeric piece becomes 0.
                    Dim List = s.Split(","c)
                    For Each Strx As String In List
                        Memory.Refxs.Add(Val(Strx))
                    Next
                End If

                Memory.Random = RandomGet(0, -1)

                ' With no stored heading, both the short and full headings are built from the
                ' verse range.
                If Memory.Heading = "" Then
                    Memory.Heading = RefxFormat(Memory.RefxLow, Memory.RefxHigh, EnumRefStyle.Mini)
                    Memory.HeadingFull = RefxFormat(Memory.RefxLow, Memory.RefxHigh, EnumRefStyle.Full)
                End If

                ' With no stored list, the list is filled from RefxLow to RefxHigh inclusive, e.g.
                ' 5 to 7 gives 5, 6, 7.
                If Memory.Refxs.Count = 0 Then
                    For i As Integer = Memory.RefxLow To Memory.RefxHigh
                        Memory.Refxs.Add(i)
                    Next
                End If

                Memories.Add(Memory)
            End While
        End If

        ' Reader and connection are closed only after all rows are read.
        Dr.Close()
        Dr.Dispose()
        Cn.Close()
        Cn.Dispose()

        Dim Mem() As StructTextData.StructMemory = Nothing
        ' When there are no rows the result is Nothing, not an empty array, so callers must test
        ' for Nothing.
        If Memories.Count > 0 Then Mem = Memories.ToArray
        Return Mem

    End Function


    ''' <summary>
    ''' Rebuilds the memory-dot image list: three memory types times 80 numbers give 240 images.
    ''' </summary>
    Public Sub MemoryDotsLoad()
        '   version 2018.9.22


        With ImageListMemoryDots
            ' Clearing first lets a reload, for example after a colour change, replace the images
            ' rather than add duplicates.
            .Images.Clear()
            .ImageSize = New Size(40, 20)
            .ColorDepth = ColorDepth.Depth32Bit
            .TransparentColor = Color.Fuchsia
        End With

        For Each MemoryType As EnumRangeFilter In {EnumRangeFilter.None, EnumRangeFilter.Memory, EnumRangeFilter.Club300}
            For Nbr = 1 To 80
                Dim MyImage As Bitmap = MemoryDotDrawImage(Nothing, Nothing, 20, 10, MemoryType, Nbr, SettingsColors(0, EnumSettingsColors.TextVerse).Color)
                ' Concatenating the enum uses its numeric value, not its name, so keys join
                ' ColNameMemory, the number, "Nbr" and the verse number.
                ImageListMemoryDots.Images.Add(ColNameMemory & MemoryType & "Nbr" & Nbr.ToString, MyImage)
            Next Nbr
        Next MemoryType

    End Sub

    ''' <summary>
    ''' Prefixes Delim and puts each "|" boundary on a new line starting with Delim. Example: Segs
    ''' "a|b" with Delim "#" gives "#a", a line feed, then "#b"; empty Segs gives Delim alone.
    ''' </summary>
    Public Function MemorySegsFormatForParsing(ByVal Segs As String, ByVal Delim As String) As String
        '   version V_20171004

        Dim Format = Delim & Segs.Replace("|", vbLf & Delim)

        Return Format

    End Function

#End Region


End Module
