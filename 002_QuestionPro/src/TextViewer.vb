' Hosts a verse text viewer: a scroll bar whose value is the current verse index (Refx), an index
' list view beside a rich text box, and chapter and section combo boxes. Initialize builds the
' list columns for the chosen mode, fills the combos and then marks the list view as initialized.
' After that, each change of the scroll value runs through PublicHscTextValueChanged, which syncs
' the list (TextChange or a search of the Refxs list), renders the verse with ShowVerse, syncs the
' section combo and raises RefxChanged. The Tag values on HscText and CboSection, and
' BypassListviewLocate, are re-entrancy guards that keep programmatic selections from feeding back
' into the scroll value.
Option Explicit On
Option Infer Off

Friend Class TextViewer
    Inherits UserControl

#Region "Declarations and Properties"

    ''' <summary>
    ''' Verse lists the verses of the current chapter or breakdown, Refxs lists a caller-supplied
    ''' set of verse indexes, Listid lists database entries for the shown verses, and Slim hides the
    ''' index list entirely.
    ''' </summary>
    Friend Enum EnumTextViewerMode
        Verse
        Refxs
        Listid
        Slim
    End Enum

    ''' <summary>
    ''' Raised at the end of every completed refresh, after HoldRefx has been updated, so handlers
    ''' can read RefxDisplayed.
    ''' </summary>
    Event RefxChanged(sender As Object)
    Event RtxExMouseUp()

    ''' <summary>
    ''' Read by Initialize to choose the layout and columns, so it must be set before Initialize is
    ''' called.
    ''' </summary>
    Property Mode As EnumTextViewerMode
        Get
            Return HoldMode
        End Get
        Set(value As EnumTextViewerMode)
            HoldMode = value
        End Set
    End Property
    Dim HoldMode As EnumTextViewerMode

    ''' <summary>
    ''' Before Initialize the array is only stored; Initialize builds the Refx and Ref columns and
    ''' then fills the list, because UpdateRefxs addresses subitems by those column names.
    ''' </summary>
    WriteOnly Property Refxs As Integer()
        Set(value As Integer())
            HoldRefxs = value
            If LsvExIndex.Initialized Then
                UpdateRefxs()
            End If
        End Set
    End Property
    Dim HoldRefxs As Integer()

    ''' <summary>
    ''' Read only inside Initialize, so changes made afterwards take effect on the next Initialize.
    ''' </summary>
    Property HideChapter As Boolean
        Get
            Return HoldHideChapter
        End Get
        Set(value As Boolean)
            HoldHideChapter = value
        End Set
    End Property
    Dim HoldHideChapter As Boolean

    Property HideSection As Boolean
        Get
            Return HoldHideSection
        End Get
        Set(value As Boolean)
            HoldHideSection = value
        End Set
    End Property
    Dim HoldHideSection As Boolean

    Property ShowBible As Boolean
        Get
            Return HoldShowBible
        End Get
        Set(value As Boolean)
            HoldShowBible = value
        End Set
    End Property
    Dim HoldShowBible As Boolean

    ''' <summary>
    ''' Values above the scroll maximum are ignored. The handler is called explicitly because
    ''' assigning the current value again raises no ValueChanged, so the verse is still re-rendered.
    ''' </summary>
    Property RefxDisplayed As Integer
        Get
            Return HoldRefx
        End Get
        Set(value As Integer)
            If value > HscText.Maximum Then Exit Property
            HscText.Value = value
            HscText_ValueChanged(Nothing, Nothing)
        End Set
    End Property
    Dim HoldRefx As Integer

    ''' <summary>
    ''' Zero means ShowVerse takes the size of the text font from the global font settings.
    ''' </summary>
    Property Fontsize As Single
        Get
            Return HoldFontsize
        End Get
        Set(value As Single)
            HoldFontsize = value
        End Set
    End Property
    Dim HoldFontsize As Single

    WriteOnly Property HiliteMode As StructHiliteMode
        Set(value As StructHiliteMode)
            HoldHiliteMode = value
            HoldHiliteModeSet = True
        End Set
    End Property
    Dim HoldHiliteMode As StructHiliteMode
    ''' <summary>
    ''' Distinguishes an explicitly assigned highlight mode from the default, which ShowVerse
    ''' otherwise builds from the view mode and global settings.
    ''' </summary>
    Dim HoldHiliteModeSet As Boolean

    ''' <summary>
    ''' Tag positions returned by the last HiliteRtx call, used by the mouse-move handler to find
    ''' the tag under the pointer in the text currently shown.
    ''' </summary>
    Dim Htags() As StructHtag
    ''' <summary>
    ''' Set while a Refxs-mode list selection drives the scroll value, so PublicHscTextValueChanged
    ''' does not search for and reselect the same item.
    ''' </summary>
    Dim BypassListviewLocate As Boolean

#End Region

#Region "Initialization"

    Sub Initialize()
        ButMove0.Image = ModCommon.ImageListGetImage(FrmBitmaps.Iml16x16, "ChevronLeft_Black")
        ButMove1.Image = ModCommon.ImageListGetImage(FrmBitmaps.Iml16x16, "ChevronRight_Black")
        ' Listid mode navigates through its entry list (ListidPrevious/ListidNext), so the verse
        ' arrows and reference label are hidden.
        ButMove0.Visible = (Me.HoldMode <> EnumTextViewerMode.Listid)
        ButMove1.Visible = (Me.HoldMode <> EnumTextViewerMode.Listid)
        LabRef.Visible = (Me.HoldMode <> EnumTextViewerMode.Listid)
        LabRefx.Visible = (Me.HoldMode <> EnumTextViewerMode.Listid And OrgcodexIn(EnumOrgcodex.UPCSR, EnumOrgcodex.UPCJR))
        LabSection.Visible = (Me.HoldMode = EnumTextViewerMode.Refxs)
        CboSection.Visible = (Me.HoldMode <> EnumTextViewerMode.Listid)

        Dim BBT2Col As Boolean = False
        Select Case Me.HoldMode
            Case EnumTextViewerMode.Refxs
            Case Else
                ' In every mode except Refxs, the BBT and BBB org codes get the two-column layout
                ' that uses memory-dot images instead of the icon list.
                BBT2Col = OrgcodexIn(EnumOrgcodex.BBT, EnumOrgcodex.BBB)
        End Select

        With Me.LsvExIndex
            If BBT2Col Then
                .SmallImageList = ImageListMemoryDots
            Else
                .SmallImageList = FrmBitmaps.Iml16x16
            End If

            ' Cleared while the list and combos are rebuilt so the selection handlers ignore the
            ' events raised by repopulating them; it is set again only after both combos are
            ' filled.
            .Initialized = False
            .Items.Clear()
            .Columns.Clear()
        End With

        Me.RtxExText.Height = LsvExIndex.Height

        Dim VerseCol As String
        Select Case Me.HoldMode
            Case EnumTextViewerMode.Verse
                VerseCol = "VerseNbr"
                LsvColAdd(Me.LsvExIndex, "", "", 0, HorizontalAlignment.Left, CStr(-1), False)
                If ForceBreakdownMode Then
                    Me.CboChapter.Width = 110
                    Me.LsvExIndex.Width = Me.CboChapter.Width
                    ' In breakdown mode the verse column shows a compact reference plus locator,
                    ' so the list is widened to match the chapter combo.
                    LsvColAdd(Me.LsvExIndex, "VerseNbr", "", 0, HorizontalAlignment.Left, CStr(-1), False)
                    VerseCol = "VerseNbr"
                Else
                    If BBT2Col Then
                        Me.LsvExIndex.Width = 63
                        Me.CboChapter.Width = Me.LsvExIndex.Width
                        Me.RtxExText.Left = Me.LsvExIndex.Left + Me.LsvExIndex.Width + 5
                        LsvColAdd(Me.LsvExIndex, "MemoryDot", "", 0, HorizontalAlignment.Left, CStr(-1), True)
                        VerseCol = "MemoryDot"
                    Else
                        Me.LsvExIndex.Width = 70
                        LsvColAdd(Me.LsvExIndex, "Memory", "", 17, HorizontalAlignment.Left, CStr(-1), True)
                        LsvColAdd(Me.LsvExIndex, "VerseNbr", "", 0, HorizontalAlignment.Right, CStr(-1), False)
                    End If
                    Select Case ModInfo.Orgcodex
                        Case EnumOrgcodex.UPCSR, EnumOrgcodex.UPCJR
                            'no blank column
                        Case Else
                            If BBT2Col = False Then
                                LsvColAdd(Me.LsvExIndex, "Blank", "", 8, HorizontalAlignment.Left, CStr(-1), True)
                            End If
                    End Select
                End If
                ' Auto-sizes whichever column holds the verse label: VerseNbr normally, MemoryDot
                ' in the two-column layout.
                LsvColWidth(Me.LsvExIndex, VerseCol, True)

            Case EnumTextViewerMode.Refxs
                With Me.LsvExIndex
                    .Width = 90
                End With
                LsvColAdd(Me.LsvExIndex, "Refx", "", 0, HorizontalAlignment.Left, "", True)
                LsvColAdd(Me.LsvExIndex, "Memory", "", 17, HorizontalAlignment.Left, "", True)
                LsvColAdd(Me.LsvExIndex, "Ref", "", 65, HorizontalAlignment.Left, "", True)
                LsvAutoSizeWidth(Me.LsvExIndex)

                ' Called here because the Refxs setter skips filling while Initialized is False,
                ' and the columns now exist.
                UpdateRefxs()

                Dim LsvRight As Integer = Me.LsvExIndex.Left + Me.LsvExIndex.Width

                With Me.TableLayoutPanelText
                    .Left = LsvRight + 2
                    .Width = Me.ClientSize.Width - .Left - 3
                End With

                Me.CboSection.Visible = False
                Me.CboChapter.Visible = ForceBreakdownMode
                If Me.CboChapter.Visible Then
                    Me.CboChapter.Width = Me.LsvExIndex.Width
                End If

            Case EnumTextViewerMode.Listid
                Me.LsvExIndex.Width = 300
                ModSt.ListidIndexCols(Me.LsvExIndex, 0)

                With Me.LabListidNone
                    .Left = Me.LsvExIndex.Left + 3
                    .Width = Me.LsvExIndex.Width - (Me.LsvExIndex.Left * 2)
                End With

                LsvColAdd(Me.LsvExIndex, "Refx", "", 0, HorizontalAlignment.Left, "", True)
                LsvColAdd(Me.LsvExIndex, "Ref", "", 65, HorizontalAlignment.Left, "", True)
                LsvAutoSizeWidth(Me.LsvExIndex)

            Case EnumTextViewerMode.Slim
                With Me.LsvExIndex
                    .Width = 0
                    .Left = 0
                    .Visible = False
                End With
                Me.CboChapter.Visible = False
                Me.CboSection.Visible = False
                Me.LabSection.Visible = OrgcodexNotIn(EnumOrgcodex.AACS, EnumOrgcodex.UPCSR, EnumOrgcodex.UPCJR)
        End Select

        'sections
        If HoldHideSection Or ModSt.TextData.Sections Is Nothing Then
            Me.CboSection.Visible = False
            Me.LabSection.Visible = False
        Else
            ' Fills CboSection; the chapter combo is filled below with different flags depending
            ' on breakdown mode.
            ModSt.TextxPop(Nothing, Me.CboSection, Nothing, 0, 0, -1, False, False, True, False)
        End If

        'chapters
        If HoldHideChapter Then
            Me.CboChapter.Visible = False
        Else
            If ForceBreakdownMode Then
                ModSt.TextxPop(Nothing, Me.CboChapter, Nothing, 0, 0, -1, False, False, False, True)
            Else
                ModSt.TextxPop(Nothing, Me.CboChapter, Nothing, 0, 0, -1, False, True, False, True)
            End If
        End If

        Me.LsvExIndex.Initialized = True

        With Me.TableLayoutPanelText
            .Left = Me.LsvExIndex.Left + Me.LsvExIndex.Width + 3
            .Width = Me.ClientSize.Width - .Left - 3
        End With

        'scroll position
        With Me.HscText
            .Minimum = 1
            ' Verses appears to be indexed from 1, so the upper bound is the last valid verse
            ' index and Minimum is 1.
            .Maximum = ModSt.TextData.Verses.GetUpperBound(0)
            Select Case Me.HoldMode
                Case EnumTextViewerMode.Verse, EnumTextViewerMode.Listid, EnumTextViewerMode.Slim
                    ' Refxs mode is not rendered here; it waits for a list selection or an
                    ' assigned value. In Listid mode the handler returns at once.
                    HscText_ValueChanged(Nothing, Nothing)
            End Select
        End With
        ' In Listid mode this loads the entries for the selected chapter or breakdown; otherwise
        ' it moves the scroll value to the first verse of the selected chapter or breakdown.
        CboChapter_SelectedIndexChanged(Nothing, Nothing)
    End Sub

    ''' <summary>
    ''' Re-renders the current verse without moving; in Listid mode the handler returns without
    ''' refreshing.
    ''' </summary>
    Sub UpdateContents()
        HscText_ValueChanged(Nothing, Nothing)
    End Sub

#End Region

#Region "LabRef and listview"

    ''' <summary>
    ''' With nothing selected, Index starts at Count, so the last entry is selected. Before the
    ''' first entry, or with an empty list, it steps to the previous verse instead.
    ''' </summary>
    Sub ListidPrevious()
        If Me.LsvExIndex.Items.Count > 0 Then
            Dim Index As Integer = Me.LsvExIndex.Items.Count
            If Me.LsvExIndex.SelectedItems.Count > 0 Then
                Index = Me.LsvExIndex.SelectedItems(0).Index
            End If
            If Index > 0 Then
                Me.LsvExIndex.Items(Index - 1).Selected = True
            Else
                MoveVerse(0)
            End If
        Else
            MoveVerse(0)
        End If
    End Sub

    ''' <summary>
    ''' With nothing selected, Index starts at -1, so the first entry is selected. Past the last
    ''' entry, or with an empty list, it steps to the next verse.
    ''' </summary>
    Sub ListidNext()
        If Me.LsvExIndex.Items.Count > 0 Then
            Dim Index As Integer = -1
            If Me.LsvExIndex.SelectedItems.Count > 0 Then
                Index = Me.LsvExIndex.SelectedItems(0).Index
            End If
            If Index < (Me.LsvExIndex.Items.Count - 1) Then
                Me.LsvExIndex.Items(Index + 1).Selected = True
            Else
                MoveVerse(1)
            End If
        Else
            MoveVerse(1)
        End If
    End Sub

#End Region

#Region "Event handlers"

    Private Sub RtxExText_KeyDown(sender As Object, e As KeyEventArgs) Handles RtxExText.KeyDown
        Select Case e.KeyCode
            Case Keys.C
                ' Marks the key handled so the rich text box's own copy does not run, and places
                ' only plain text of the selection on the clipboard.
                If e.Control Then
                    e.Handled = True
                    ClipboardSetText(Me.RtxExText.SelectedText, TextDataFormat.Text)
                End If
        End Select
    End Sub

    Private Sub RtxExText_MouseDoubleClick(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles RtxExText.MouseDoubleClick
        RtxSelword(sender, False)
    End Sub

    Private Sub RtxExText_MouseMove(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles RtxExText.MouseMove
        ' Maps the mouse point to a character position and looks it up in the tags from the last
        ' render. A hit shows the tag's identifier as a keyword tooltip; a miss deactivates and
        ' disposes the tooltip.
        Dim Htx() As Integer = ModSt.HtagRtxFind(Me.RtxExText, RtxXySelstart(Me.RtxExText, e.X, e.Y), Htags, 2)
        If Htx IsNot Nothing Then
            Dim Identifier As String = ModSt.HtagPop(Htags, Htx)
            ModSt.HtagShow(Me.TtpHtag, Me.RtxExText, ModRtz.EnumHtagCode.Keyword, Identifier)
        Else
            Me.TtpHtag.Active = False
            Me.TtpHtag.Dispose()
        End If
    End Sub

    Private Sub RtxExText_MouseUp(sender As Object, e As System.EventArgs) Handles RtxExText.MouseUp
        RaiseEvent RtxExMouseUp()
    End Sub

    Private Sub ButMove_Click(sender As Object, e As EventArgs) Handles ButMove0.Click, ButMove1.Click
        ' The direction comes from the last character of the button name: ButMove0 gives 0
        ' (previous) and ButMove1 gives 1 (next).
        Dim Index As Integer = CInt(Val(sender.name.substring(sender.name.length - 1)))

        If DemoMode And (Index = 1) Then
            'listid range must not be exceeded
            Dim ListidRange() As Integer = ModSt.RangeRefxs(Nothing, False)
            ' Only a forward move is blocked, and only when the current verse equals the last
            ' element of the range array.
            If Me.HscText.Value = ListidRange(ListidRange.Length - 1) Then
                Beep()
                Exit Sub
            End If
        End If

        MoveVerse(Index)
    End Sub

    Private Sub HscText_ValueChanged(sender As Object, e As EventArgs) Handles HscText.ValueChanged
        Select Case Me.HoldMode
            ' In Listid mode changing the scroll value never refreshes the view by itself; list
            ' selection calls ShowVerse directly, and other callers use PublicHscTextValueChanged.
            Case EnumTextViewerMode.Listid
                Exit Sub
        End Select
        PublicHscTextValueChanged()
    End Sub

    Private Sub CboSection_SelectedIndexChanged(sender As Object, e As EventArgs) Handles CboSection.SelectedIndexChanged
        If Me.LsvExIndex.Initialized Then
            'value of -1 means advance found: don't change
            If Val(CboSection.Tag) <> -1 Then
                Select Case Me.CboSection.SelectedIndex
                    Case -1
                        'do nothing
                    Case Else
                        ' The combo is zero-based and Sections one-based, so combo index 0 jumps
                        ' to the first verse of section 1.
                        HscText.Value = ModSt.TextData.Sections(CboSection.SelectedIndex + 1).RefxLow
                End Select
            End If
            ' Cleared so that the next user selection is acted on again.
            Me.CboSection.Tag = String.Empty
        End If
    End Sub

    Private Sub CboChapter_SelectedIndexChanged(sender As Object, e As EventArgs) Handles CboChapter.SelectedIndexChanged
        If Me.LsvExIndex.Initialized = False Then Exit Sub

        Select Case Me.HoldMode
            Case EnumTextViewerMode.Listid
                ' Listid mode does not move the verse; it reloads the entry list for the whole
                ' selected breakdown (key read from the item Tag) or chapter (combo index plus
                ' one).
                Dim Range As New ModSt.StructRange
                If ModSt.ForceBreakdownMode Then
                    With CType(CboChapter.SelectedItem, ComboExItem)
                        Dim Breakdownx As Integer = CInt(Val(.Tag))
                        Range.Type = ModSt.EnumRangeType.Breakdown
                        Range.Breakdownx = Breakdownx
                    End With
                Else
                    Range.Type = ModSt.EnumRangeType.Chapters
                    Range.Chapters = CStr(CboChapter.SelectedIndex + 1)
                End If
                PopEntrys(Range)
                Exit Sub
        End Select

        ' A nonzero HscText.Tag means TextChange is running and made this selection itself, so the
        ' jump is skipped to avoid looping.
        If Val(Me.HscText.Tag) = 0 Then
            Dim ToRefx As Integer
            If ModSt.ForceBreakdownMode Then
                With CType(Me.CboChapter.SelectedItem, ComboExItem)
                    Dim Breakdownx As Integer = CInt(Val(.Tag))
                    ToRefx = ModSt.TextData.Breakdowns(Breakdownx).Refxs(0)
                End With
                ' Rebuilds the index for the newly chosen breakdown right away. If the breakdown's
                ' first verse is already the scroll value, the assignment below raises no
                ' ValueChanged, and this call is the only one that updates the index.
                TextChange(False)
            Else
                ToRefx = ModSt.TextData.Chapters(Me.CboChapter.SelectedIndex + 1).RefxLow
            End If
            Me.HscText.Value = ToRefx
        End If
    End Sub

    Private Sub LsvExIndex_SelectedIndexChanged(sender As Object, e As EventArgs) Handles LsvExIndex.SelectedIndexChanged
        Select Case Me.HoldMode
            Case EnumTextViewerMode.Verse
                ' Skipped while TextChange is selecting items itself; each item Tag holds its
                ' verse index as set by TextChange.
                If Val(HscText.Tag) = 0 Then
                    If Me.LsvExIndex.SelectedItems.Count > 0 Then
                        Dim Refx As Integer = CInt(Val(Me.LsvExIndex.SelectedItems(0).Tag))
                        Me.HscText.Value = Refx
                    End If
                End If
            Case EnumTextViewerMode.Refxs
                If Me.LsvExIndex.SelectedItems.Count = 1 Then
                    BypassListviewLocate = True
                    Dim Refx As Integer = CInt(Val(Me.LsvExIndex.SelectedItems(0).SubItems("Refx").Text))
                    ' Assigning an unchanged value raises no ValueChanged, so the handler is
                    ' called directly to refresh the text.
                    If Me.HscText.Value = Refx Then
                        'HscText_ValueChanged will update corresponding listview texts
                        HscText_ValueChanged(Nothing, Nothing)
                    Else
                        Me.HscText.Value = Refx
                    End If
                    BypassListviewLocate = False
                End If
            Case EnumTextViewerMode.Listid
                If Me.LsvExIndex.SelectedItems.Count = 1 Then
                    ' RefSortX holds "refx.wpos.wlen". For example, "1234.5.3" locates verse 1234
                    ' with a highlight at word position 5, length 3. The value must have at least
                    ' three parts.
                    Dim RefSortX As String = Me.LsvExIndex.SelectedItems(0).SubItems("RefSortX").Text
                    If RefSortX <> "" Then
                        Dim RefxLocateArray() As String = RefSortX.ToString.Split("."c)
                        Dim Location As New ModSt.StructLocation
                        Location.Refx = CInt(Val(RefxLocateArray(0)))
                        Location.Wpos = CInt(Val(RefxLocateArray(1)))
                        Location.Wlen = CInt(Val(RefxLocateArray(2)))
                        Dim RefX2 As Integer
                        ' The scroll bar is given the entry's Refx in both modes, because it is
                        ' used as a verse index.
                        If ModSt.ForceBreakdownMode Then
                            RefX2 = Location.Refx
                        Else
                            RefX2 = Location.Refx
                        End If
                        Me.HscText.Value = RefX2
                        ' Needed because the ValueChanged handler returns early in Listid mode;
                        ' the entry list itself is left as it is.
                        ShowVerse(Location)
                    End If
                End If
        End Select
    End Sub

#End Region

#Region "Especialized subs"

    ''' <summary>
    ''' Returns True after syncing, or Nothing (False) when a sync is already in progress, which
    ''' tells PublicHscTextValueChanged to stop. The guard Tag "-1" is set on entry and cleared
    ''' before returning True.
    ''' </summary>
    Private Function TextChange(Force As Boolean) As Boolean
        If Val(HscText.Tag) = 0 Then
            Me.HscText.Tag = "-1"
            'get chapter or breakdown key
            Dim SectionChapterx As Integer
            Dim NewRefxs As New List(Of Integer)
            If ModSt.ForceBreakdownMode Then
                With CType(CboChapter.SelectedItem, ComboExItem)
                    SectionChapterx = CInt(Val(.Tag))
                    For Each Refx As Integer In ModSt.TextData.Breakdowns(SectionChapterx).Refxs
                        ' Only verses whose _Sectionx equals the breakdown key are kept, even if
                        ' the breakdown lists other verse indexes.
                        If ModSt.TextData.Verses(Refx)._Sectionx = SectionChapterx Then
                            NewRefxs.Add(Refx)
                        End If
                    Next
                End With
            Else
                'chapter 
                SectionChapterx = ModSt.TextData.Verses(Me.HscText.Value).ChapterKey
                ' Chapter mode lists every verse index from the chapter's low to high bound,
                ' inclusive.
                Dim RefxLow As Integer = ModSt.TextData.Chapters(SectionChapterx).RefxLow
                Dim RefxHigh As Integer = ModSt.TextData.Chapters(SectionChapterx).RefxHigh
                For Refx As Integer = RefxLow To RefxHigh
                    NewRefxs.Add(Refx)
                Next
            End If

            'CboChapter select chapter/breakdown item
            For Index As Integer = 0 To Me.CboChapter.Items.Count - 1
                Dim ListItem As ComboExItem = CType(Me.CboChapter.Items(Index), ComboExItem)
                Dim ChapterBreakdownx As Integer
                If ModSt.ForceBreakdownMode Then
                    ChapterBreakdownx = CInt(Val(ListItem.Tag))
                Else
                    ' Chapter item tags carry the chapter key as the second "~" field; for
                    ' example, a tag "3~12" selects the item only when the current chapter key is
                    ' 12.
                    Dim TagArray() As String = ListItem.Tag.Split("~"c)
                    ChapterBreakdownx = CInt(Val(TagArray(1)))
                End If
                If ChapterBreakdownx = SectionChapterx Then
                    Me.CboChapter.SelectedIndex = Index
                End If
            Next

            Select Case Me.HoldMode
                Case EnumTextViewerMode.Verse
                    ' LsvExIndex.Tag remembers which chapter or breakdown the list was built for,
                    ' so the list is rebuilt only when that changes or a rebuild is forced.
                    If (Val(Me.LsvExIndex.Tag) <> SectionChapterx) Or Force Then
                        'listview index
                        Me.LsvExIndex.Items.Clear()
                        For Each Refx As Integer In NewRefxs
                            Dim NewItem As ListViewItem = LsvItemAdd(Me.LsvExIndex, False, "")
                            For Each Sub_Item As ColumnHeader In Me.LsvExIndex.Columns
                                Select Case Sub_Item.Name
                                    Case "MemoryDot"
                                        ModListViewEx.LsvSubitem(NewItem, "MemoryDot", "",
                                                              ImageListGetKey(Me.LsvExIndex.SmallImageList, "Memory" & CStr(ModSt.TextData.Verses(Refx)._Memory) &
                                                                              "Nbr" & ModSt.TextData.Verses(Refx).Nbr.ToString))
                                    Case "Memory"
                                        ModListViewEx.LsvSubitem(NewItem, "Memory", "",
                                                              ImageListGetKey(Me.LsvExIndex.SmallImageList, RangeFilterImageKey(ModInfo.Orgcodex, ModSt.TextData.Verses(Refx)._Memory, ModSt.TextData.Verses(Refx)._MemoryConsec)))
                                    Case "VerseNbr"
                                        Dim NewText As String = String.Empty
                                        If ModSt.ForceBreakdownMode Then
                                            ' Breakdown mode shows the mini reference followed by
                                            ' a non-breaking space and the locator in parentheses,
                                            ' with ordinary spaces removed.
                                            NewText = ModSt.RefxFormat(Refx, 0, ModSt.EnumRefStyle.Mini) & ChrW(160) & "(" & CStr(ModSt.TextData.Verses(Refx)._Locator) & ")"
                                            NewText = NewText.Replace(" ", "")
                                        Else
                                            NewText = ModSt.RefxFormat(Refx, 0, ModSt.EnumRefStyle.VerseNbr)
                                        End If
                                        ModListViewEx.LsvSubitem(NewItem, "VerseNbr", NewText, -1)
                                End Select
                            Next
                            With NewItem
                                .Tag = Refx.ToString
                                If Me.HscText.Value = Refx Then
                                    .Selected = True
                                    .EnsureVisible()
                                End If
                            End With
                        Next
                        Me.LsvExIndex.Tag = SectionChapterx.ToString
                    End If

                    Dim RefxString As String = Me.HscText.Value.ToString
                    ' Items are found by the verse index stored in their Tag, so the current verse
                    ' is selected even when the list was not rebuilt.
                    Dim SelectedItem As ListViewItem = LsvFindItem(Me.LsvExIndex, "", RefxString)
                    If SelectedItem IsNot Nothing Then
                        SelectedItem.Selected = True
                        SelectedItem.EnsureVisible()
                    End If
            End Select
            Me.HscText.Tag = ""
            Return True
        End If
        ' Nothing converts to False, which makes PublicHscTextValueChanged abort.
        Return Nothing
    End Function

    ''' <summary>
    ''' Index 0 steps back and 1 steps forward. Results are clamped to 1 through Maximum with a
    ''' beep; for example, from verse 1 a back step beeps and stays on 1.
    ''' </summary>
    Private Sub MoveVerse(Index As Integer)
        Dim Nbr As Integer = Me.HscText.Value
        Select Case Index
            Case 0 : Nbr -= 1
            Case 1 : Nbr += 1
        End Select
        If Nbr < 1 Then Beep() : Nbr = 1
        If Nbr > Me.HscText.Maximum Then Beep() : Nbr = Me.HscText.Maximum
        Me.HscText.Value = Nbr
    End Sub

    Private Sub ShowVerse(Location As ModSt.StructLocation)
        ' The verse comes from the scroll value, not from Location, whose Refx is used only inside
        ' the highlight below.
        Dim Refx As Integer = Me.HscText.Value
        Me.LabRef.Text = ModSt.TextData.Verses(Refx).Ref
        Dim RefxDisplay As Integer
        RefxDisplay = Me.HscText.Value
        If ModSt.ForceBreakdownMode Then
            ' In breakdown mode the label shows the verse's locator instead of its index.
            RefxDisplay = ModSt.TextData.Verses(Refx)._Locator
        End If
        Me.LabRefx.Text = " (" & RefxDisplay.ToString & ")"

        Dim HiliteMode As New ModSt.StructHiliteMode
        If HoldHiliteModeSet Then
            HiliteMode = HoldHiliteMode
        Else
            HiliteMode.Mode = ModRtz.EnumHiliteMode.Keywords
            Select Case HoldMode
                Case EnumTextViewerMode.Listid
                    HiliteMode.Style = ModRtz.EnumHiliteStyle.KeywordsColors
                Case Else
                    HiliteMode.Style = CType(ModSettings.SettingsGlobal(0, EnumSettingsGlobal.HiliteStyle).Int, ModRtz.EnumHiliteStyle)
            End Select
            HiliteMode.PeoplePlacesFlag = ModSettings.SettingsGlobal(0, EnumSettingsGlobal.PeoplePlacesFlag).Bool
        End If
        HiliteMode.Refxs = ModSt.RefxsInit(Refx, 0)

        'Hilites
        Dim Hilites() As ModSt.StructHilite = Nothing
        ' A default location has Wpos 0, so the normal refresh path adds no inverse-square word
        ' highlight.
        If Location.Wpos > 0 Then
            ReDim Hilites(0)
            With Hilites(0)
                .Location = Location
                .Style = ModRtz.EnumHiliteStyle.KeywordsSquareInverse
            End With
        End If

        'fontsize
        Dim Fontsize As Single
        If Me.HoldFontsize = 0 Then
            Fontsize = ModSettings.SettingsFonts(0, EnumSettingsFonts.Text).Font.Size
        Else
            Fontsize = Me.HoldFontsize
        End If

        Me.Htags = ModSt.HiliteRtx(Me.RtxExText, ModSt.TextData.Verses(Refx).Text, HiliteMode, Hilites, True,
                                   1, Fontsize)
    End Sub

    ''' <summary>
    ''' Each item stores its verse index as subitem text rather than in its Tag, and this is the
    ''' value the Refxs-mode handlers compare. The memory icon is set only for a nonzero _Memory
    ''' value.
    ''' </summary>
    Private Sub UpdateRefxs()
        If Me.HoldRefxs IsNot Nothing Then
            Me.LsvExIndex.Items.Clear()
            For Each Refx As Integer In Me.HoldRefxs
                Dim NewItem As ListViewItem = LsvItemAdd(Me.LsvExIndex, False, "")
                With NewItem
                    .SubItems("Refx").Text = Refx.ToString
                    .SubItems("Ref").Text = ModSt.TextData.Verses(Refx).Ref
                    .Tag = ""
                End With
                If ModSt.TextData.Verses(Refx)._Memory = 0 Then
                    'do nothing
                Else
                    ModListViewEx.LsvSubitem(NewItem, "Memory", "", ImageListGetKey(NewItem.ImageList, RangeFilterImageKey(ModInfo.Orgcodex, ModSt.TextData.Verses(Refx)._Memory, ModSt.TextData.Verses(Refx)._MemoryConsec)))
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Does nothing until Initialize has finished. Unlike the private handler, it also runs in
    ''' Listid mode, where it reloads the entries for the current verse.
    ''' </summary>
    Sub PublicHscTextValueChanged()
        If Me.LsvExIndex.Initialized Then
            Me.LabRef.BackColor = Color.Transparent
            Me.LabRef.ForeColor = Color.Black
            Select Case Me.HoldMode
                Case EnumTextViewerMode.Refxs
                    If BypassListviewLocate = False Then
                        Dim ItemFound As Boolean = False
                        For Each Item As ListViewItem In Me.LsvExIndex.Items
                            If Val(Item.SubItems("Refx").Text) = Me.HscText.Value Then
                                ItemFound = True
                                If Item.Selected = False Then
                                    Item.Selected = True
                                    Item.EnsureVisible()
                                End If
                                Exit For
                            End If
                        Next
                        If ItemFound Then
                            Me.LabRef.BackColor = Color.Transparent
                            Me.LabRef.ForeColor = Color.Black
                        Else
                            ' A red label marks a current verse that is not among the supplied
                            ' Refxs, for example when a value is assigned directly.
                            Me.LabRef.BackColor = Color.Red
                            Me.LabRef.ForeColor = Color.White
                        End If
                    End If
                Case Else
                    ' Listid mode also runs TextChange, so the chapter combo tracks the verse;
                    ' Refxs mode takes the branch above instead.
                    If TextChange(False) = False Then
                        Exit Sub
                    End If
            End Select

            ShowVerse(New ModSt.StructLocation)

            Select Case Me.HoldMode
                Case EnumTextViewerMode.Verse, EnumTextViewerMode.Refxs
                    'do nothing

                Case EnumTextViewerMode.Listid
                    Dim Range As New ModSt.StructRange
                    Range.Type = ModSt.EnumRangeType.Custom
                    Range.CustomRefxLow = Me.HscText.Value
                    Range.CustomRefxHigh = Me.HscText.Value
                    PopEntrys(Range)
            End Select

            If ModSt.TextData.Sections IsNot Nothing Then
                If CboSection.Items.Count > 0 Then
                    With Me.CboSection
                        ' The "-1" tag tells CboSection_SelectedIndexChanged not to jump while the
                        ' section is selected programmatically. SectionFind's result is one-based,
                        ' hence the minus one.
                        .Tag = "-1"
                        Dim SectionIndex As Integer = ModSt.SectionFind(Me.HscText.Value) - 1
                        .SelectedIndex = SectionIndex
                        .Tag = String.Empty
                    End With
                End If
                Me.LabSection.Text = ModSt.TextData.Sections(ModSt.TextData.Verses(Me.HscText.Value)._Sectionx).Heading
            End If

            ' Updated even in Refxs mode when the verse is not in the list.
            Me.HoldRefx = Me.HscText.Value

            RaiseEvent RefxChanged(Me)
        End If
    End Sub

    'substitute for listview fill
    Private Sub PopEntrys(Range As StructRange)
        ' Entries are read in chronological order for the list IDs allowed for the current org
        ' code. A Nothing result leaves the list empty and shows the "none" label.
        Me.LsvExIndex.Items.Clear()
        Dim ListidsInclude As List(Of EnumListid) = ModSt.ListidsForOrgcodex(ModInfo.Orgcodex, False, False, False, True, True, False, True, False)
        Dim Entrys() As ModSt.StructEntry = ModSt.ManlistDbread(Range, ListidsInclude.ToArray,
                                                                EnumSortOrder.Chrono, 0, 0, 0, "", False, False, False, False, False)
        If Entrys IsNot Nothing Then
            Me.LabListidNone.Visible = False
            ModSt.ListidIndexData(Me.LsvExIndex, Entrys, 0)
        Else
            Me.LsvExIndex.Items.Clear()
            Me.LabListidNone.Visible = True
        End If
    End Sub

#End Region

End Class
