' Fills a list view or combo box with navigation entries, renders study text into a rich text box,
' and supports both. The entries are breakdowns, or book, chapter and section headings, and each
' carries a tag that encodes a range. TextxPop adds every entry through TextxPopItem, using tags
' such as "C~chapter~low~high" or a bare breakdown index. TextxToRange parses that same tag format
' back into a StructRange, so the two must stay in step, and TextxCboDraw owner-draws the combo
' items. StudyTextRtxEx suspends redraw, writes an RTF header, and hands off to the paragraph
' formatter or the verse-by-verse formatter by organisation code; the paragraph formatter splits
' each verse into chunks and appends each one as an RTF fragment wrapped in the same header codes.
Imports System.Drawing.Imaging
Imports System.Drawing.Drawing2D
Imports System.Data.SQLite
Imports System.Drawing.Text

Partial Module ModSt

    ''' <summary>
    ''' Rebuilds the entries of LsvEx, or of Cbo when LsvEx is Nothing, and then selects one. With
    ''' ForceBreakdownMode on it lists filtered breakdowns, and with no flag set it lists every
    ''' breakdown. Otherwise it walks verse indexes and adds a book, chapter or section entry at the
    ''' verse where each one starts. Breakdown entries are tagged with the breakdown index, the
    ''' others with letter~key~low~high.
    ''' </summary>
    Public Sub TextxPop(ByVal LsvEx As ListViewEx,
                        ByVal Cbo As ComboBox,
                        ByVal Range As StructRange,
                        ByVal SelectedIx As Integer,
                        ByVal SelectedRefx As Integer,
                        ByVal SelectedBreakdownx As Integer,
                        ByVal BookFlag As Boolean,
                        ByVal ChapterFlag As Boolean,
                        ByVal SectionFlag As Boolean,
                        ByVal AbbrevFlag As Boolean)

        ' X, Y and Z hold the chapter key, the book key and the section index of the current
        ' verse.
        Dim X As Integer
        Dim Y As Integer
        Dim Z As Integer
        Dim ItemX As Integer

        ' ChapterxOld starts at 0, the Integer default, and remembers the last chapter that passed
        ' the entry test, so a chapter still gets an entry when the verse list enters it after its
        ' first verse.
        Dim ChapterxOld As Integer
        Dim Breakdowns As List(Of StructBreakdown)
        Dim Breakdown As StructBreakdown
        Dim Text As String
        Dim LoXs As List(Of Integer)

        ' The list view is reset to two columns, and the "Backcolor" column later receives each
        ' entry's background colour as an ARGB number from TextxPopItem. Initialized stays False
        ' until filling is done.
        If LsvEx IsNot Nothing Then
            LsvEx.Columns.Clear()
            LsvEx.Initialized = False
            LsvEx.Font = New Font(FontnameDefault, 9)
            LsvColAdd(LsvEx, "Entry", "", 0, HorizontalAlignment.Left, -1, False)
            LsvColAdd(LsvEx, "Backcolor", "", 0, HorizontalAlignment.Left, -1, False)
            LsvColWidth(LsvEx, 0, True)
        End If

        'Added 1/27/18
        Select Case ModInfo.Orgcodex
            ' For these organisation codes section entries are never listed, whatever the caller
            ' passed.
            Case EnumOrgcodex.FM,
                 EnumOrgcodex.MHC,
                 EnumOrgcodex.AACS
                SectionFlag = False
        End Select

        ' Only one control is filled; the list view wins when both are given.
        If LsvEx IsNot Nothing Then LsvEx.Items.Clear() _
           Else If Cbo IsNot Nothing Then Cbo.Items.Clear()

        ' Breakdown titles here can be abbreviated. The tag is the bare breakdown index with no
        ' "~", which TextxToRange reads as a chapter range while ForceBreakdownMode is on.
        If ForceBreakdownMode Then
            Breakdowns = BreakdownsFilter(False, False, False, False, True, False, False)
            For Each Breakdownx In Breakdowns
                Text = BreakdownTitle(Breakdownx, AbbrevFlag, True, False)
                TextxPopItem(LsvEx, Cbo, Text, Breakdownx.Index.ToString, Color.Black, Color.White, True, False)
            Next Breakdownx

        ElseIf Not BookFlag And
               Not ChapterFlag And
               Not SectionFlag Then

            ' With no heading kind requested, every breakdown is listed by description with its
            ' index as tag, which TextxToRange turns into a breakdown range.
            For Each Breakdownx In TextData.Breakdowns
                TextxPopItem(LsvEx, Cbo, Breakdownx.Description, Breakdownx.Index.ToString, Color.Black, Color.White, True, False)
            Next Breakdownx

        Else
            LoXs = New List(Of Integer)

            ' For FM the new list is replaced by a reference to the first breakdown's own verse
            ' list; other codes take their verse indexes from RangeRefxs.
            Select Case ModInfo.Orgcodex
                Case EnumOrgcodex.FM
                    LoXs = TextData.Breakdowns(0).Refxs

                Case Else
                    LoXs.AddRange(RangeRefxs(Nothing, False))
            End Select

            ' Each verse index can yield up to three entries, in the order book, chapter, section,
            ' so headings follow their parent in the list.
            For Each Refx In LoXs

                X = TextData.Verses(Refx).ChapterKey
                Y = TextData.Chapters(X).BookKey
                Z = SectionFind(Refx)

                ' A book entry appears only at the book's first verse, in upper case, tagged
                ' B~book~low~high.
                If BookFlag Then
                    If Y <= TextData.Books.GetUpperBound(0) Then
                        If TextData.Books(Y).RefxLow = Refx Then
                            Text = TextData.Books(Y).Full.ToUpper
                            TextxPopItem(LsvEx, Cbo, Text, "B~" & Y.ToString & "~" &
                                        TextData.Books(Y).RefxLow.ToString & "~" & TextData.Books(Y).RefxHigh.ToString,
                                         Color.Black, Color.White, True, False)
                        End If
                    End If
                End If

                If ChapterFlag Then

                    If X <= TextData.Chapters.GetUpperBound(0) Then

                        ' Either test opens a chapter entry: the verse is the chapter's first, or
                        ' the chapter differs from the last one seen. For example, if the list
                        ' starts at a chapter's fifth verse, the first test fails but the chapter
                        ' differs from the stored 0. The entry is still made, and ChapterxOld then
                        ' blocks repeats for that chapter's later verses.
                        If TextData.Chapters(X).RefxLow = Refx Or X <> ChapterxOld Then
                            ChapterxOld = X
                            Dim ChapterxText As String = String.Empty

                            If AbbrevFlag Then
                                ChapterxText = ChapterxFormat(X, 0, EnumRefStyle.Mini)
                            Else
                                ChapterxText = ChapterxFormat(X, 0, EnumRefStyle.Full)
                            End If

                            ' When book entries are shown, chapters are plain black on white and
                            ' not bold; without books they are bold white on black.
                            Dim Backcolor As Color = Color.Black
                            Dim Forecolor As Color = Color.White
                            If BookFlag Then
                                Backcolor = Color.White
                                Forecolor = Color.Black
                            End If

                            Dim UseChapterFlag As Boolean = False

                            ' For FM and MHC a chapter is listed only if at least one verse
                            ' between its low and high index falls in Range. The scan stops at the
                            ' first hit.
                            Select Case ModInfo.Orgcodex
                                Case EnumOrgcodex.FM,
                                     EnumOrgcodex.MHC

                                    Dim Refx1 As Integer = TextData.Chapters(X).RefxLow
                                    Dim Refx2 As Integer = TextData.Chapters(X).RefxHigh
                                    For RangeX = Refx1 To Refx2
                                        If RangeRefxIn(Range, RangeX, False, True) Then
                                            UseChapterFlag = True
                                            Exit For
                                        End If
                                    Next RangeX

                                Case Else
                                    UseChapterFlag = True
                            End Select

                            If UseChapterFlag Then
                                TextxPopItem(LsvEx, Cbo, ChapterxText, "C~" & X.ToString & "~" & TextData.Chapters(X).RefxLow.ToString & "~" &
                                         TextData.Chapters(X).RefxHigh.ToString, Backcolor, Forecolor, Not BookFlag, False)
                            End If
                        End If
                    End If

                End If

                ' Section entries appear at the section's first verse as maroon text on white, not
                ' bold; in the combo box the heading is prefixed with five spaces.
                If SectionFlag AndAlso
                    TextData.Sections IsNot Nothing Then
                    If Z <= TextData.Sections.GetUpperBound(0) Then
                        If TextData.Sections(Z).RefxLow = Refx Then
                            Dim Indent As String = String.Empty
                            If Cbo IsNot Nothing Then
                                Indent = "     "
                            End If
                            TextxPopItem(LsvEx, Cbo, Indent & TextData.Sections(Z).Heading, "S~" & Z.ToString & "~" &
                                         TextData.Sections(Z).RefxLow.ToString & "~" & TextData.Sections(Z).RefxHigh,
                                         Color.White, Color.Maroon, False, False)
                        End If
                    End If
                End If
            Next Refx

        End If

        ' After filling, the entry to check is chosen by priority. First a verse index is matched
        ' against the third tag field, the entry's low verse. Next a breakdown index is matched
        ' against the whole tag, and last a plain position is clamped to the last item. ItemX
        ' stays 0 when nothing matches, so the first item is checked.
        If LsvEx IsNot Nothing Then
            LsvEx.Initialized = True
            If SelectedRefx > 0 Then

                For Each Item As ListViewItem In LsvEx.Items
                    Dim Tag As String() = Item.Tag.split("~")
                    If Val(Tag(2)) = SelectedRefx Then
                        ItemX = Item.Index
                        Exit For
                    End If
                Next Item

            ElseIf SelectedBreakdownx >= 0 Then

                For Each Item As ListViewItem In LsvEx.Items
                    If Val(Item.Tag) = SelectedBreakdownx Then
                        ItemX = Item.Index
                        Exit For
                    End If
                Next Item

            ElseIf SelectedIx >= 0 Then
                ItemX = SelectedIx
                If SelectedIx > LsvEx.Items.Count - 1 Then
                    ItemX = LsvEx.Items.Count - 1
                End If
            End If

            ' Skipped on an empty list, where no item 0 exists.
            If LsvEx.Items.Count > 0 Then LsvEx.Items(ItemX).Checked = True

        Else
            ' For example, with 3 items and SelectedIx 7 the combo selects index 2. With no items
            ' the index becomes -1, which leaves nothing selected.
            If Cbo IsNot Nothing Then
                If SelectedIx > Cbo.Items.Count - 1 Then SelectedIx = Cbo.Items.Count - 1
                Cbo.SelectedIndex = SelectedIx
            End If
        End If

    End Sub

    ''' <summary>
    ''' Appends one entry to the list view, or to the combo box when no list view is given. Colours
    ''' and font style apply only to list view entries; the combo item keeps just the text and tag.
    ''' </summary>
    Private Sub TextxPopItem(ByVal LsvEx As ListViewEx,
                                ByVal Cbo As ComboBox,
                                ByVal Text As String,
                                ByVal Tag As String,
                                ByVal Backcolor As Color,
                                ByVal Forecolor As Color,
                                ByVal BoldFlag As Boolean,
                                ByVal ItalicFlag As Boolean)

        Dim Item As ListViewItem

        If LsvEx IsNot Nothing Then
            Item = LsvItemAdd(LsvEx, False, "")
            With Item
                ' Style starts as FontStyle.Regular, which is zero, and the flags are OR-ed in, so
                ' both flags give bold italic. The font keeps the item's current name and size.
                Dim Style As FontStyle
                If BoldFlag Then Style = Style Or FontStyle.Bold
                If ItalicFlag Then Style = Style Or FontStyle.Italic
                .Font = New Font(.Font.Name, Item.Font.Size, Style)
                .BackColor = Backcolor
                .ForeColor = Forecolor
                .Text = Text
                .Tag = Tag
                ' The background colour is also stored as its ARGB integer in the Backcolor
                ' column.
                .SubItems("Backcolor").Text = Backcolor.ToArgb.ToString
            End With

        ElseIf Cbo IsNot Nothing Then
            Cbo.Items.Add(New ComboExItem(Text, 0, Tag))

        End If

    End Sub

    ''' <summary>
    ''' Owner-draw handler that picks a font and colours from the item's tag and passes them to
    ''' CboDrawitem. A tag with no "-" is drawn bold 10-point black on white, and so is one whose
    ''' third "-" field is 0. Any other tag is drawn italic 9-point white on maroon.
    ''' </summary>
    Public Sub TextxCboDraw(ByVal Cbo As ComboBox,
                            ByVal e As System.Windows.Forms.DrawItemEventArgs)

        Dim Cm As ComboExItem
        Dim Tag As String()
        Dim Font As Font
        Dim Forecolor As Color
        Dim Backcolor As Color

        ' Returns before indexing when the box has no items.
        If Cbo.Items.Count = 0 Then Exit Sub

        Cm = Cbo.Items(e.Index)
        Tag = Cm.Tag.Split("-")
        Font = New Font(FontnameDefault, 9, FontStyle.Regular)
        Font.Dispose()

        If Tag.Length = 1 Then
            Font = FontSet(FontnameDefault, 10, True, False, False)
            Forecolor = Color.Black
            Backcolor = Color.White

        ElseIf Val(Tag(2)) = 0 Then
            Font = FontSet(FontnameDefault, 10, True, False, False)
            Forecolor = Color.Black
            Backcolor = Color.White

        Else
            Font = FontSet(FontnameDefault, 9, False, True, False)
            Forecolor = Color.White
            Backcolor = Color.Maroon
        End If

        CboDrawitem(Cbo, Font, Forecolor, Backcolor, e)
        ' The font is disposed once CboDrawitem has used it.
        Font.Dispose()

    End Sub

    ''' <summary>
    ''' Parses an entry tag from TextxPop into a range. For example, "S~4~515~612" gives a custom
    ''' range from verse 515 to 612 with Sectionx 4, while B and C tags give the same custom range
    ''' and their key field is ignored. A tag without "~" is read as a number: a chapter range when
    ''' ForceBreakdownMode is on, otherwise a breakdown range.
    ''' </summary>
    Public Function TextxToRange(ByVal Arg As String) As StructRange

        'B~20~515~612

        Dim A As Integer
        Dim B As String()
        TextxToRange = New StructRange

        If Arg.Contains("~") Then
            B = Arg.Split("~")
            TextxToRange.Type = EnumRangeType.Custom
            If B(0) = "S" Then
                TextxToRange.Sectionx = Val(B(1))
            End If
            TextxToRange.CustomRefxLow = Val(B(2))
            TextxToRange.CustomRefxHigh = Val(B(3))

        Else
            A = Val(Arg)
            If ForceBreakdownMode Then
                TextxToRange.Type = EnumRangeType.Chapters
                TextxToRange.Chapters = A.ToString
            Else
                TextxToRange.Type = EnumRangeType.Breakdown
                TextxToRange.Breakdownx = A
            End If
        End If

    End Function

    ''' <summary>
    ''' Clears Rtx and fills it with the study text for a chapter, a section or a list of verse
    ''' indexes, returning the StructHtag array from the chosen formatter. Redraw is suspended
    ''' through LockWindowUpdate for the whole build and released at the end with IntPtr.Zero. The
    ''' wait cursor and a status message are shown in the meantime.
    ''' </summary>
    Public Function StudyTextRtxEx(ByRef Rtx As RichTextBoxEx,
                                   ByVal Chapterx As Integer,
                                   ByVal Sectionx As Integer,
                                   ByVal Refxs As List(Of Integer)) As StructHtag()

        '17MAR2013 - I have finally completed a new paragraph-based study text function which can replace StudyTextRtx.  Now I can experiment with
        '            a number of new things, like indenting the paragraphs (difficult, but possible using RTF), e.g. (\fi-360\li360 is standard start paragraph)
        '            Another thing I want to do is put the memory color code in the margin

        ModCommon.UpdateCursor(True, Cursors.WaitCursor)
        Dll.LockWindowUpdate(Rtx.Handle)
        ModCommon.UpdateMessage(True, 6, False)

        Rtx.Clear()
        ' The header declares RTF 1, ANSI with code page 1252, default font 0 and language 1033,
        ' followed by the font, colour and tab tables. The group is left open: the formatters put
        ' it before each fragment and close it with "}", so every inserted fragment carries the
        ' same tables.
        Dim Codes As String = "{\rtf1\ansi\ansicpg1252\deff0\deflang1033" & RtfFontTable(False) & RtfColorTable()
        Codes &= RtfTabTable(0, SettingsFonts(0, EnumSettingsFonts.Scripture).Font.Size)
        Rtx.Rtf = Codes

        StudyTextRtxEx = Nothing

        ' AACS and KJVA texts are laid out by paragraph; every other code is laid out verse by
        ' verse.
        Select Case ModInfo.Orgcodex
            Case EnumOrgcodex.AACS, EnumOrgcodex.KJVA
                StudyTextRtxEx = StudyTextRtxExFormatForParagraph(Rtx, Codes, Chapterx, Sectionx, Refxs)

            Case Else
                StudyTextRtxEx = StudyTextRtxExFormatForVXV(Rtx, Codes, Chapterx, Sectionx, Refxs)
        End Select


        '---end of paragraph=based code

        Rtx.SelectionStart = 0
        ' With the caret at the start, the view scrolls back to the top before redraw is unlocked.
        Rtx.ScrollToCaret()
        ModCommon.UpdateMessage(True, 0, False)
        ModCommon.Dll.LockWindowUpdate(IntPtr.Zero)
        ModCommon.UpdateCursor(True, Cursors.Default)

    End Function

    ''' <summary>
    ''' Writes each verse as one or more paragraph chunks. A nonzero chapter index replaces Refxs
    ''' with that chapter's verses and is checked before the section index; with both at 0 the
    ''' caller's list is kept. Each verse may get a centred chapter heading, section headings placed
    ''' at a word offset, a memory-dot image with its number, marker-based indentation and the
    ''' highlighted text of each chunk.
    ''' </summary>
    Private Function StudyTextRtxExFormatForParagraph(ByRef Rtx As RichTextBoxEx,
                                                      ByVal Codes As String,
                                                      ByVal TargetChapterx As Integer,
                                                      ByVal TargetSectionx As Integer,
                                                      ByVal Refxs As List(Of Integer)) As StructHtag()

        '17MAR2013 - I have finally completed a new paragraph-based study text function which can replace StudyTextRtx.  Now I can experiment with
        '            a number of new things, like indenting the paragraphs (difficult, but possible using RTF), e.g. (\fi-360\li360 is standard start paragraph)
        '            Another thing I want to do is put the memory color code in the margin

        Dim SectionsPrinted As New List(Of Integer)
        ' Steps of 50 serve both as RichTextBox indents, which are in pixels, and as tab stops.
        ' The marker cases below pick their hanging indent from this table.
        Dim Tabs As Integer() = {50, 100, 150, 200, 250}

        If TargetChapterx > 0 Then
            Refxs = ChapterxRefxs(TargetChapterx)
        ElseIf TargetSectionx > 0 Then
            Refxs = SectionxRefxs(TargetSectionx)
        End If

        Dim Font As Font = SettingsFonts(0, EnumSettingsFonts.Scripture).Font
        ' Chapter headings use twice the scripture font size, section headings 1.2 times.
        Dim Fontxmed As Object = Font.Size * 2
        Dim Fontxmini As Object = Font.Size * 1.2

        ' The box stays writable while building and is made read-only again at the end.
        Rtx.ReadOnly = False

        Rtx.SelectionFont = FontSet(Font.Name, Font.Size, False, False, False)
        Rtx.SelectionColor = SettingsColors(0, EnumSettingsColors.Used0).Color

        Dim ChapterxOld As Integer = -1

        For X = 0 To Refxs.Count - 1

            Dim Refx As Integer = Refxs(X)

            ModCommon.UpdateProgress(True, X, Refxs.Count - 1, "")

            ' True only at a chapter's first verse, so a verse list that starts mid-chapter gets
            ' no chapter heading.
            Dim ChapterStartFlag As Boolean = Refx = TextData.Chapters(TextData.Verses(Refx).ChapterKey).RefxLow

            If ChapterStartFlag Then

                With Rtx

                    ' SelectionStart above 0 means text has already been written, so a blank line
                    ' separates the heading from the previous chapter; the first heading needs
                    ' none.
                    If .SelectionStart > 0 Then
                        .SelectionFont = FontSet(Font.Name, Font.Size, False, False, False)
                        .SelectedText = vbLf & vbLf
                    End If

                    .SelectionFont = FontSet(Font.Name, Fontxmed, True, False, False)
                    .SelectionColor = SettingsColors(0, EnumSettingsColors.TextHeadings).Color
                    .SelectionAlignment = HorizontalAlignment.Center
                    .SelectedText = ChapterxFormat(TextData.Verses(Refx).ChapterKey, 0, EnumRefStyle.Full)

                    .SelectionFont = FontSet(Font.Name, Font.Size, False, False, False)
                    .SelectedText = vbLf
                End With

            End If

            ' Offset counts the words of this verse's chunks already written. It is compared with
            ' a section's word offset to place the heading inside the verse.
            Dim Offset As Integer = 0
            Dim FirstParagraphFlag As Boolean = True

            ' Splits on the paragraph tag characters and returns the pieces in their original
            ' order.
            Dim ParagraphChunks As List(Of String) = StudyTextRtxExFormatForParagraphChunks(TextData.Verses(Refx).Formatted, BibleFormatParagraphTags)

            For Each Chunk As String In ParagraphChunks

                Chunk = Chunk.Trim

                ' A heading is written before the chunk at which the running word count equals the
                ' section's offset, and only once per section. For example, offset 0 puts it
                ' before the first chunk, while offset 12 with a 12-word first chunk puts it
                ' before the second. If no chunk boundary lands exactly on the offset, no heading
                ' is written.
                If RefxStartsSection(Refx, 0, False) AndAlso
                   Offset = TextData.Sections(TextData.Verses(Refx)._Sectionx).Offset Then
                    If Not SectionsPrinted.Contains(TextData.Verses(Refx)._Sectionx) Then
                        With Rtx

                            If .SelectionStart > 0 Then
                                .SelectionFont = FontSet(Font.Name, Font.Size, False, False, False)
                                .SelectedText = vbLf
                                ' After a chapter heading, which ended with its own line feed, one
                                ' line feed is enough; otherwise a blank line is added.
                                If Not ChapterStartFlag Then .SelectedText = vbLf
                            End If

                            .SelectionFont = FontSet(Font.Name, Fontxmini, True, True, False)
                            .SelectionColor = SettingsColors(0, EnumSettingsColors.TextHeadings).Color
                            .SelectionIndent = 0
                            .SelectionHangingIndent = 0
                            .SelectionAlignment = HorizontalAlignment.Left
                            .SelectedText = TextData.Sections(TextData.Verses(Refx)._Sectionx).Heading & vbLf
                            ' A half-size empty line leaves a small gap beneath the heading.
                            .SelectionFont = FontSet(Font.Name, Font.Size * 0.5, False, False, False)
                            .SelectedText = vbLf

                        End With

                        SectionsPrinted.Add(TextData.Verses(Refx)._Sectionx)

                    End If

                Else
                    '270517
                    Select Case True
                        ' Chunks led by or containing these markers start on a new line, but only
                        ' when no section heading was considered for this chunk.
                        Case Chunk.StartsWith("╠"), Chunk.StartsWith("║"), Chunk.StartsWith("♫"), Chunk.Contains("☼"), Chunk.Contains("›"), Chunk.Contains("»"), Chunk.StartsWith("█"), Chunk.StartsWith("≡"),
                              Chunk.StartsWith("▬")
                            Rtx.SelectedText = vbLf
                    End Select

                    Select Case True
                        ' These three add a second line feed at 0.8 times the font size, giving a
                        ' smaller gap.
                        Case Chunk.StartsWith("╠"), Chunk.StartsWith("║"),
                                Chunk.StartsWith("≡")
                            Rtx.SelectionFont = FontSet(Font.Name, Font.Size * 0.8, False, False, False)
                            Rtx.SelectedText = vbLf
                    End Select
                End If

                Rtx.SelectionAlignment = HorizontalAlignment.Left

                ' Select Case True takes the first case that matches, so order decides; a chunk
                ' starting with "▌" keeps that indent even if it also contains "»". The indent is
                ' 50, with hanging indent 50, 100, 150 or 200 for "▌", "☼"/"▬", "›" and "»".
                Select Case True
                    Case Chunk.StartsWith("▌")
                        Rtx.SelectionIndent = Tabs(0)
                        Rtx.SelectionHangingIndent = Tabs(0)

                    Case Chunk.Contains("☼"), Chunk.StartsWith("▬")
                        Rtx.SelectionIndent = Tabs(0)
                        Rtx.SelectionHangingIndent = Tabs(1)

                    Case Chunk.Contains("›")
                        Rtx.SelectionIndent = Tabs(0)
                        Rtx.SelectionHangingIndent = Tabs(2)

                    Case Chunk.Contains("»")
                        Rtx.SelectionIndent = Tabs(0)
                        Rtx.SelectionHangingIndent = Tabs(3)

                    ' These reset indentation; "╠" also sets the tab stops and starts with a tab.
                    Case Chunk.StartsWith("╠")
                        Rtx.SelectionIndent = 0
                        Rtx.SelectionHangingIndent = 0
                        Rtx.SelectionTabs = Tabs
                        Rtx.SelectedText = vbTab

                    Case Chunk.StartsWith("║")
                        Rtx.SelectionIndent = 0
                        Rtx.SelectionHangingIndent = 0

                End Select

                ' Only before a verse's first chunk, a memory-dot bitmap showing the verse number
                ' is turned into an RTF picture string. It is inserted at the end, wrapped in the
                ' header codes.
                If FirstParagraphFlag Then

                    Rtx.SelectionStart = Rtx.Text.Length
                    Dim Bitmap As Bitmap = MemoryDotDrawImage(Nothing, Nothing, 20, 0, TextData.Verses(Refx)._Memory, TextData.Verses(Refx).Nbr, SettingsColors(0, EnumSettingsColors.TextVerse).Color)
                    Dim EmbedCodes As String = ModBitmapConverter.GetEmbedImageString(Bitmap)
                    Rtx.SelectedRtf = Codes & EmbedCodes & "}"
                    FirstParagraphFlag = False
                End If

                ' After the image, "☼", "›" and "»" chunks are moved one, two or three tab stops
                ' in, with the caret placed at the end first.
                Select Case True
                    Case Chunk.Contains("☼")
                        Rtx.SelectionStart = Rtx.Text.Length
                        Rtx.SelectionTabs = Tabs
                        Rtx.SelectedText = vbTab
                    Case Chunk.Contains("›")
                        Rtx.SelectionStart = Rtx.Text.Length
                        Rtx.SelectionTabs = Tabs
                        Rtx.SelectedText = vbTab & vbTab
                    Case Chunk.Contains("»")
                        Rtx.SelectionStart = Rtx.Text.Length
                        Rtx.SelectionTabs = Tabs
                        Rtx.SelectedText = vbTab & vbTab & vbTab
                End Select

                ' Highlighting settings: RTF output, keywords shown as inverse squares, an
                ' underlined verse-number reference, and colours, people and places, and htag
                ' lists all turned on.
                Dim Hilite As StructHiliteMode = Nothing
                Hilite.Scheme = EnumMarkupScheme.Rtf
                Hilite.Mode = EnumHiliteMode.Keywords
                Hilite.Style = EnumHiliteStyle.KeywordsSquareInverse
                Hilite.Refxs = RefxsInit(Refx, 0)
                Hilite.RefStyle = EnumRefStyle.VerseNbr
                Hilite.RefUnderline = True
                Hilite.ColorFlag = True
                Hilite.PeoplePlacesFlag = True
                Hilite.HtagListsFlag = True


                ' Formatting markers are purged before counting, so Offset counts words of the
                ' plain text. It is raised before the chunk is written, which affects only the
                ' section test of the next chunk.
                Dim Purged As String = BibleFormattingPurge(Chunk)
                Dim Wordcount As Integer = ModCommon.StringWordCount(Purged)

                Offset += Wordcount

                ' Inside this function its own name stands for its return value, so HiliteFormat
                ' receives the StructHtag array that goes back to the caller, along with the
                ' current caret position.
                Dim Text = HiliteFormat(Purged, Hilite, Nothing, True, StudyTextRtxExFormatForParagraph, Rtx.SelectionStart, 2, Font.Size, "")

                Text = RtzToRtf(Text)

                Rtx.SelectionStart = Rtx.Text.Length
                ' Each chunk is inserted at the end as its own RTF fragment, placed after the
                ' header codes and closed by "}".
                Rtx.SelectedRtf = Codes & Text & "}"

            Next Chunk

            ChapterxOld = TextData.Verses(Refx).ChapterKey

        Next X

        ' A final line break ends the text before the box is made read-only.
        Rtx.SelectionStart = Rtx.Text.Length
        Rtx.SelectedText = vbCrLf
        Rtx.ReadOnly = True
        Clipboard.Clear()

        ' Clears the progress display.
        ModCommon.UpdateProgress(True, 0, 0, "")

    End Function

    ''' <summary>
    ''' Splits a verse's formatted text into chunks that each begin with a delimiter, except
    ''' possibly the first. It cuts from the end, taking the last delimiter and everything after it;
    ''' if the character just before it is also a delimiter, the cut moves back one so the pair
    ''' stays together. For example, with D as a delimiter, "abDcdDDef" yields "DDef", "Dcd" and
    ''' "ab", which are reversed to "ab", "Dcd", "DDef". Empty text gives an empty list.
    ''' </summary>
    Private Function StudyTextRtxExFormatForParagraphChunks(ByVal Arg As String, ByVal Delims As Char()) As List(Of String)

        Dim Paragraphs As New List(Of String)

        Do Until Arg = ""

            Dim X As Integer = Arg.LastIndexOfAny(Delims)
            ' With no delimiter left, X is 0, so the rest becomes one chunk and the loop ends.
            If X = -1 Then X = 0
            If X > 0 Then
                ' Assigning the remainder to a Char takes its first character, the one just before
                ' the delimiter. Only one preceding delimiter is joined, so with three in a row
                ' the first one becomes its own chunk.
                Dim Delim As Char = Arg.Substring(X - 1)
                If Array.IndexOf(Delims, Delim) >= 0 Then
                    X -= 1
                End If
            End If
            Dim Text As String = Arg.Substring(X)
            Paragraphs.Add(Text)
            Arg = Arg.Substring(0, X)

        Loop

        StudyTextRtxExFormatForParagraphChunks = New List(Of String)
        For A = (Paragraphs.Count - 1) To 0 Step -1
            StudyTextRtxExFormatForParagraphChunks.Add(Paragraphs(A))
        Next A

    End Function

    ''' <summary>
    ''' Builds Rtz markup for a verse reference: a start marker carrying Hilite.XStart, then the
    ''' memory image if the verse has one, then the verse number and a space. The number uses a
    ''' smaller font and colour 10, and the font then returns to Fontsize. Selstart is advanced by
    ''' the characters added: one for the image plus the length of the number with its space.
    ''' </summary>
    Private Function StudyTextRtxExFormatForParagraphRef(ByVal Refx As Integer,
                                                         ByVal Fontsize As Single,
                                                         ByRef Selstart As Long) As String

        'MEMORY FORMATTING

        Dim Hilite As StructHiliteMode = New StructHiliteMode
        Hilite.Scheme = EnumMarkupScheme.Rtf
        Hilite.Refxs = RefxsInit(Refx, 0)
        Hilite.RefStyle = EnumRefStyle.VerseNbr
        Hilite.ColorFlag = True

        ' Both sizes are 0.8 times Fontsize, converted to Integer by rounding; for example, 12
        ' gives 9.6, stored as 10.
        Dim MemorySize As Integer = Fontsize * 0.8
        Dim VersenbrSize As Integer = Fontsize * 0.8
        Dim Text As String = "├X" & Hilite.XStart.ToString & "┤"
        ' When either memory filter is set, colour 0 is selected and the image is added; it counts
        ' as one character for Selstart.
        If TextData.Verses(Refx)._Memory <> EnumRangeFilter.None Or
           TextData.Verses(Refx)._MemoryConsec <> EnumRangeFilter.None Then
            If Hilite.ColorFlag Then Text &= "├cf" & 0 & "┤"
            Text &= RangeFilterImageRtzFromRefx(ModInfo.Orgcodex, Refx, Hilite.ColorFlag, MemorySize, Hilite.Scheme = EnumMarkupScheme.Rtf)
            Selstart += 1
        End If
        Text &= RtzFontx(EnumSettingsFonts.Text, VersenbrSize, -1, 0, Hilite.RefUnderline)                        'was lngSelStart
        If Hilite.ColorFlag Then Text &= "├cf" & 10 & "┤"

        Dim Versenbr As String = RefxFormat(Refx, 0, Hilite.RefStyle) & " "

        Text &= Versenbr
        Selstart += Versenbr.Length                                         'was lngSelStart
        Text &= RtzFontx(EnumSettingsFonts.Text, Fontsize, 0, 0, 0)

        Return Text

    End Function

End Module
