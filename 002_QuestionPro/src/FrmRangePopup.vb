' A drop-down editor for the range held by a Range control. Before showing the form, the caller
' sets the Public fields, and Load reads them. Load then builds one editor chosen by
' PublicRange.Type: a breakdown list view, two side-by-side radio list views for a from/to
' breakdown pair, a multi-column checked list of chapters (or of breakdowns in forced breakdown
' mode), or low/high combo boxes for a custom span. When the form loses activation, RangeSave
' copies the controls back into PublicRange, hands it to the Range control and closes the form.
Imports System.ComponentModel
Imports System.Windows.Forms.ListView

Friend Class FrmRangePopup
    Public PublicRangeControl As Range
    Public PublicButton As Button
    ''' <summary>
    ''' Screen anchor for the popup: Load places the form's right edge at X and its top at Y, and
    ''' CalcHeight keeps the lists above the bottom of the primary screen measured from Y.
    ''' </summary>
    Public PublicPoint As Point
    Public PublicChaptersMultiFlag As Boolean
    Public PublicCustomVersesFlag As Boolean
    Public PublicAlternateFlag As Boolean
    ''' <summary>
    ''' Edited field by field in RangeSave and then assigned to PublicRangeControl.gp.
    ''' </summary>
    Public PublicRange As ModSt.StructRange
    ''' <summary>
    ''' In forced breakdown mode, limits the chapter list to breakdowns whose code starts with "SEC"
    ''' (case-insensitive). It also makes RangeSave take each checked item's Tag as the saved index
    ''' instead of its list position.
    ''' </summary>
    Public PublicRestrictFlag As Boolean
    Public PublicShowBreakdownBlocks As Boolean
    Public PublicShowBreakdownChapters As Boolean
    Public PublicShowBreakdownUnits As Boolean
    ''' <summary>
    ''' Set only at the end of Load, so ClbDetail_ItemCheck ignores the check events raised while
    ''' items are added with their initial states.
    ''' </summary>
    Private Loaded As Boolean
    ''' <summary>
    ''' True only while ClbGroup's message box is open, so the Deactivate that the box causes
    ''' neither saves nor closes the popup.
    ''' </summary>
    Private MessageBypass As Boolean
    ''' <summary>
    ''' Two list views (index 0 = From, 1 = To), created in Load only for the BreakdownFromTo type.
    ''' </summary>
    Private LsvExBreakdownFromTo(1) As ListViewEx

    ''' <summary>
    ''' Losing activation is the commit: clicking anywhere outside the popup restores the "DropDown"
    ''' arrow and saves the edits.
    ''' </summary>
    Private Sub FrmRangePopup_Deactivate(sender As Object, e As EventArgs) Handles Me.Deactivate
        If Not MessageBypass Then
            PublicButton.ImageIndex = ModCommon.ImageListGetIndex(PublicButton.ImageList, "DropDown")
            RangeSave()
        End If
    End Sub

    Private Sub FrmRangePopup_Load(sender As Object, e As EventArgs) Handles Me.Load
        Dim ListBreakdowns As List(Of ModSt.StructBreakdown)
        Dim FromX As Integer
        Dim FromY As Long
        Dim ColumnLimit As Integer
        Dim ItemText As String
        Dim Counter As Integer
        Dim FirstChapter As Integer
        Dim LastChapter As Integer
        Dim Add As Boolean
        Dim Orgcodex As ModCommon.EnumOrgcodex
        Dim ChapterMax As Integer
        Dim ChapterX As Integer
        Dim QuestionxLow As Integer
        Dim QuestionxHigh As Integer

        ' The custom editor never shows verse pickers in forced breakdown mode.
        If ModSt.ForceBreakdownMode Then PublicCustomVersesFlag = False

        ' The caller's button shows "DropUp" while the popup is open; Deactivate switches it back.
        PublicButton.ImageIndex = ModCommon.ImageListGetIndex(PublicButton.ImageList, "DropUp")
        ButClear.Image = ModCommon.ImageListGetImage(PublicRangeControl.Iml10x10, "Clear")

        LsvExDetails.Width = 176
        LsvExDetails.Height = 79
        LsvExDetails.HideSelection = True

        Select Case PublicRange.Type
            Case ModSt.EnumRangeType.Breakdown
                LsvExDetails.Visible = True
                ListBreakdowns = ModSt.BreakdownsFilter(True, False, PublicShowBreakdownChapters, PublicShowBreakdownUnits, True, PublicRangeControl.ShowXP5, PublicRange.XP5Flag)
                ModSt.BreakdownListPop(LsvExDetails, ListBreakdowns, PublicRange.Breakdownx, False, False)
                ' One column with 2 px added to each row's height.
                CalcHeight(LsvExDetails, 1, 2)
            Case ModSt.EnumRangeType.BreakdownFromTo
                ' FromY holds the x offset. List 0 sits at x = 0 and starts on BreakdownxFrom, and
                ' list 1 sits at half the panel width and starts on BreakdownxTo. Each list is
                ' half the panel wide and the panel's full height; for example, a 300 px panel
                ' gives two 150 px lists, the second at x = 150.
                For Columns As Integer = 0 To 1
                    LsvExBreakdownFromTo(Columns) = New ListViewEx
                    PanMain.Controls.Add(LsvExBreakdownFromTo(Columns))
                    Select Case Columns
                        Case 0
                            FromY = 0
                            FromX = PublicRange.BreakdownxFrom
                        Case 1
                            FromY = CLng(PanMain.Width / 2)
                            FromX = PublicRange.BreakdownxTo
                    End Select
                    With LsvExBreakdownFromTo(Columns)
                        .CheckBoxes = True
                        .CheckboxFromSelected = True
                        ' Radio-style checkboxes; RangeSave reads a list only when exactly one of
                        ' its items is checked.
                        .CheckboxStyle = ListViewEx.EnumCheckboxStyle.Radio
                        .HeaderStyle = ColumnHeaderStyle.None
                        .HideSelection = False
                        .FullRowSelect = True
                        .Location = New Point(CInt(FromY), 0)
                        .MultiSelect = False
                        .Scrollable = True
                        .Size = New Size(CInt(PanMain.Width / 2), PanMain.Height)
                        .View = View.Details
                        .Visible = True
                    End With
                    ListBreakdowns = ModSt.BreakdownsFilter(False, False, PublicShowBreakdownChapters, PublicShowBreakdownUnits, True, PublicRangeControl.ShowXP5, PublicRange.XP5Flag)
                    ModSt.BreakdownListPop(LsvExBreakdownFromTo(Columns), ListBreakdowns, FromX, True, True)
                Next
            Case ModSt.EnumRangeType.Chapters
                With ClbDetail
                    .Visible = True
                    .MultiColumn = True
                    .ColumnWidth = 55
                End With
                ' Select Case True runs the first case that is true, so PublicAlternateFlag wins
                ' over forced breakdown mode. The alternate case adds no items here.
                Select Case True
                    Case PublicAlternateFlag
                        ColumnLimit = 3
                    Case ModSt.ForceBreakdownMode
                        ColumnLimit = 3
                        ' In forced mode, every breakdown is a candidate. Its array index is kept
                        ' as a string in Tag, and it starts checked if RangeChaptersIn finds that
                        ' index in PublicRange.Chapters.
                        For Counter = 0 To UBound(ModSt.TextData.Breakdowns)
                            If Not PublicRestrictFlag Or ModSt.TextData.Breakdowns(Counter).Code.ToUpper.StartsWith("SEC") Then
                                Dim item As ComboExItem
                                Dim textTemp As String = ModSt.BreakdownDescripEdit(ModSt.TextData.Breakdowns(Counter).Description)
                                item = New ComboExItem
                                item.Text = textTemp
                                item.Tag = Counter.ToString
                                ClbDetail.Items.Add(item, ModSt.RangeChaptersIn(PublicRange.Chapters, Counter))
                            End If
                        Next
                    Case Else
                        ColumnLimit = 3
                        LastChapter = ModSt.TextData.Chapters.GetUpperBound(0)
                        ' Chapters are numbered from 1, so array slot 0 is never listed. For the
                        ' AG organisation, when XP5Flag is set, only chapters in
                        ' SettingsRangeXP5chapterxs are listed.
                        For Counter = 1 To LastChapter
                            Add = True
                            Orgcodex = ModCommon.ModInfo.Orgcodex
                            Select Case Orgcodex
                                Case ModCommon.EnumOrgcodex.AG
                                    If PublicRange.XP5Flag And Not ModSt.SettingsRangeXP5chapterxs.Contains(Counter) Then
                                        Add = False
                                    End If
                            End Select
                            If Add Then
                                ItemText = ModSt.TextData.Chapters(Counter).Mini
                                ' Skipped chapters make a chapter's list position differ from its
                                ' number, so ChapterMax counts the added items and the check is
                                ' reapplied by position. For example, if only chapters 1 and 3 are
                                ' kept, chapter 3 sits at index 1.
                                ChapterMax = ChapterMax + 1
                                ClbDetail.Items.Add(ItemText, ModSt.RangeChaptersIn(PublicRange.Chapters, Counter))
                                ClbDetail.SetItemChecked(ChapterMax - 1, ModSt.RangeChaptersIn(PublicRange.Chapters, Counter))
                            End If
                        Next
                End Select
                ' Clearing is offered only when several chapters may be chosen.
                ButClear.Visible = PublicChaptersMultiFlag
                ClbDetail.Visible = True
                ' Three columns with 6 px added to each row's height.
                CalcHeight(ClbDetail, ColumnLimit, 6)
                If Not PublicChaptersMultiFlag Then
                    ' In single-choice mode, the one checked chapter is also selected so it shows
                    ' as the current choice.
                    If ClbDetail.CheckedItems.Count = 1 Then
                        ClbDetail.SelectedItem = ClbDetail.CheckedItems(0)
                    End If
                End If

            Case ModSt.EnumRangeType.Custom
                CboCustomVersexLow.Visible = PublicCustomVersesFlag
                CboCustomVersexHigh.Visible = PublicCustomVersesFlag
                ' Without verse pickers, each chapter combo widens by the width of its hidden
                ' verse combo.
                If Not PublicCustomVersesFlag Then
                    CboCustomChapterxLow.Width += CboCustomVersexLow.Width
                    CboCustomChapterxHigh.Width += CboCustomVersexHigh.Width
                End If
                If PublicAlternateFlag Or ModSt.ForceBreakdownMode Then
                    If ModSt.ForceBreakdownMode Then
                        ' Question-number mode lists "#n" entries. The stored numbers become list
                        ' positions by subtracting 1 (CustomQuesxLow 5 selects index 4), and
                        ' RangeSave adds the 1 back.
                        QuestionxLow = 1
                        QuestionxHigh = ModSt.ForceBreakdownModeAllVerses.Length
                    ElseIf PublicAlternateFlag Then
                        QuestionxLow = ModSt.TextData.Blocks(0).QuesxLow
                        QuestionxHigh = ModSt.TextData.Blocks(ModSt.TextData.Blocks.GetUpperBound(0)).QuesxHigh
                    End If
                    For Counter = QuestionxLow To QuestionxHigh
                        CboCustomChapterxLow.Items.Add("#" & Counter.ToString)
                        CboCustomChapterxHigh.Items.Add("#" & Counter.ToString)
                    Next
                    ' High is set before Low. Each assignment runs CustomClick, so when Low is
                    ' set, High already holds its stored position rather than the empty -1.
                    CboCustomChapterxHigh.SelectedIndex = PublicRange.CustomQuesxHigh - 1
                    CboCustomChapterxLow.SelectedIndex = PublicRange.CustomQuesxLow - 1
                Else

                    'old way
                    ChapterMax = ModSt.TextData.Chapters.GetUpperBound(0)
                    For ChapterX = 1 To ChapterMax
                        CboCustomChapterxLow.Items.Add(ModSt.TextData.Chapters(ChapterX).Mini)
                        CboCustomChapterxHigh.Items.Add(ModSt.TextData.Chapters(ChapterX).Mini)
                    Next
                    ' The chapters to preselect are found from the chapter key of the stored first
                    ' and last verse references.
                    FirstChapter = ModSt.TextData.Verses(PublicRange.CustomRefxLow).ChapterKey
                    LastChapter = ModSt.TextData.Verses(PublicRange.CustomRefxHigh).ChapterKey
                    ' These assignments run CustomClick, which refills the verse combos for the
                    ' chosen chapter and defaults them to its first or last verse. The stored
                    ' verses are applied only afterwards, as offsets from the chapter's first
                    ' reference.
                    CboCustomChapterxHigh.SelectedIndex = LastChapter - 1
                    CboCustomChapterxLow.SelectedIndex = FirstChapter - 1
                    If PublicCustomVersesFlag Then
                        ' Example: a chapter whose RefxLow is 120 and a CustomRefxLow of 124
                        ' select verse index 4.
                        CboCustomVersexLow.SelectedIndex = PublicRange.CustomRefxLow - ModSt.TextData.Chapters(FirstChapter).RefxLow
                        CboCustomVersexHigh.SelectedIndex = PublicRange.CustomRefxHigh - ModSt.TextData.Chapters(LastChapter).RefxLow
                    End If
                End If
                PanCustom.Visible = True
                ' The custom panel is moved to the top-left and the form takes the panel's height.
                PanCustom.Location = New Point(0, 0)
                Height = PanCustom.Height
        End Select
        ' The form is never shorter than 45 px.
        If Height < 45 Then Height = 45
        Location = New Point(PublicPoint.X - Width, PublicPoint.Y)
        Loaded = True

    End Sub

    ''' <summary>
    ''' For the Breakdown type, or when only one chapter may be chosen, the list acts like a radio
    ''' group. A check is handed to ModCommon.ClbCheckbox with the selected index, and an uncheck is
    ''' refused by forcing NewValue back to Checked. The Static flag persists between calls and
    ''' skips events raised while one is still being handled.
    ''' </summary>
    Private Sub ClbDetail_ItemCheck(sender As Object, e As ItemCheckEventArgs) Handles ClbDetail.ItemCheck
        Static AlreadyChecked As Boolean

        If Loaded Then
            If PublicRange.Type = ModSt.EnumRangeType.Breakdown Or Not PublicChaptersMultiFlag Then
                If Not AlreadyChecked Then
                    AlreadyChecked = True
                    If e.NewValue = CheckState.Checked Then
                        ModCommon.ClbCheckbox(e, ClbDetail, ClbDetail.SelectedIndices(0))
                    Else
                        e.NewValue = CheckState.Checked
                    End If
                    AlreadyChecked = False
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' A check on an item whose ItemData is -1 shows a message and is undone. Any other check goes
    ''' to ModCommon.ClbCheckbox and refills ClbDetail with the breakdown list, and unchecking is
    ''' always refused. The Static flag skips nested events while one is being handled.
    ''' </summary>
    Private Sub ClbGroup_ItemCheck(sender As Object, e As ItemCheckEventArgs) Handles ClbGroup.ItemCheck

        Static AlreadyChecked As Boolean
        Dim ClbGroupItem As ComboExItem

        If AlreadyChecked Then Exit Sub
        AlreadyChecked = True

        If e.NewValue = CheckState.Checked Then
            ClbGroupItem = ClbGroup.Items.Item(ClbGroup.SelectedIndices(0))

            If ClbGroupItem.ItemData = -1 Then
                ' The message box takes focus from the popup; MessageBypass stops Deactivate from
                ' saving and closing it.
                MessageBypass = True
                MessageBox.Show("If your league breakdown is not listed, or the one listed is wrong, we will be glad to fix it! Please go to menu View/Support Center and fill out a Trouble Report.", ModCommon.ProgTitle, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                MessageBypass = False
                e.NewValue = CheckState.Unchecked
                ' The selection moves back to the first item that is still checked.
                If ClbGroup.CheckedItems.Count > 0 Then ClbGroup.SelectedIndex = ClbGroup.CheckedIndices.Item(0)
            Else
                ModCommon.ClbCheckbox(e, ClbGroup, ClbGroup.SelectedIndices(0))
                Dim ListBreakdowns As List(Of ModSt.StructBreakdown) = ModSt.BreakdownsFilter(False, True, PublicShowBreakdownChapters, PublicShowBreakdownUnits, True, PublicRangeControl.ShowXP5, PublicRange.XP5Flag)
                ModSt.BreakdownListPop(ClbDetail, ListBreakdowns, PublicRange.Breakdownx, False, False)
            End If

        Else
            e.NewValue = CheckState.Checked
        End If
        AlreadyChecked = False

    End Sub

    Private Sub CboCustomChapterxLow_SelectedIndexChanged(sender As Object, e As EventArgs) Handles CboCustomChapterxLow.SelectedIndexChanged
        CustomClick(0)
    End Sub

    Private Sub CboCustomChapterxHigh_SelectedIndexChanged(sender As Object, e As EventArgs) Handles CboCustomChapterxHigh.SelectedIndexChanged
        CustomClick(1)
    End Sub

    ''' <summary>
    ''' Index 0 means the Low chapter combo changed and 1 means the High one. The other combo is
    ''' moved to match so that Low never exceeds High; for example, picking Low 5 while High is 2
    ''' sets High to 5. That assignment raises the other combo's event and runs this method again
    ''' for it.
    ''' </summary>
    Private Sub CustomClick(Index As Integer)
        Dim ChapterX As Integer
        Dim ComboVerse As ComboBox
        Dim RefxLow As Integer
        Dim RefxHigh As Integer
        Dim Refx As Integer

        If CboCustomChapterxLow.SelectedIndex > CboCustomChapterxHigh.SelectedIndex Then
            If Index = 0 Then
                CboCustomChapterxHigh.SelectedIndex = CboCustomChapterxLow.SelectedIndex
            Else
                CboCustomChapterxLow.SelectedIndex = CboCustomChapterxHigh.SelectedIndex
            End If
        End If
        ' The verse combo for the changed side is refilled with the chapter's verses (chapter =
        ' position + 1), then defaulted to the first verse for Low or the last verse for High.
        If PublicCustomVersesFlag Then
            If Index = 0 Then
                ComboVerse = CboCustomVersexLow
                ChapterX = CboCustomChapterxLow.SelectedIndex + 1
            Else
                ComboVerse = CboCustomVersexHigh
                ChapterX = CboCustomChapterxHigh.SelectedIndex + 1
            End If
            ComboVerse.Items.Clear()
            RefxLow = ModSt.TextData.Chapters(ChapterX).RefxLow
            RefxHigh = ModSt.TextData.Chapters(ChapterX).RefxHigh
            For Refx = RefxLow To RefxHigh
                ComboVerse.Items.Add(ModSt.RefxFormat(Refx, 0, ModSt.EnumRefStyle.VerseNbr))
            Next
            Select Case Index
                Case 0
                    ComboVerse.SelectedIndex = 0
                Case 1
                    ComboVerse.SelectedIndex = ComboVerse.Items.Count - 1
            End Select
        End If
    End Sub

    ''' <summary>
    ''' Sizes a list and the form together. The list is given enough rows for its items spread over
    ''' ColMax columns, each row being the first item's height plus ItemHeightAddTo. Obj is
    ''' late-bound, so it works for both list kinds.
    ''' </summary>
    Private Sub CalcHeight(Obj As Object, ColMax As Integer, ItemHeightAddTo As Integer)
        Dim ItemHeight As Integer
        Dim DivTotal As Object
        Dim ClbHeight As Integer

        Select Case True
            Case TypeOf Obj Is CheckedListBox
                ' With no items, ItemHeight stays 0, so only the padding counts.
                If Obj.items.count > 0 Then ItemHeight = Obj.GetItemHeight(0)
            Case TypeOf Obj Is ListView
                If Obj.items.count > 0 Then ItemHeight = Obj.GetItemRect(0).Height
            Case Else
                ItemHeight = 17
        End Select
        ItemHeight += ItemHeightAddTo
        ' Int(x + 0.9) rounds up any fraction of at least 0.1. For example, 10 items in 3 columns
        ' gives Int(4.23) = 4 rows; with 17 px items plus 6 px of padding, that makes 92 px.
        DivTotal = Int(Obj.Items.Count / ColMax + 0.9)
        ClbHeight = DivTotal * ItemHeight

        ' The list is capped so its bottom stays 50 px above the bottom of the primary screen,
        ' measured from PublicPoint.Y, and it is never shorter than 20 px.
        If PublicPoint.Y + ClbHeight > Screen.PrimaryScreen.Bounds.Height - 50 Then
            ClbHeight = Screen.PrimaryScreen.Bounds.Height - PublicPoint.Y - 50
        End If
        If ClbHeight < 20 Then ClbHeight = 20
        Obj.Height = ClbHeight
        Me.Height = Obj.Height

    End Sub

    ''' <summary>
    ''' Called from Deactivate. It reads back whichever editor Load built, stores the result on the
    ''' Range control, runs UpdateHold then UpdateShow, and then closes and disposes the form.
    ''' </summary>
    Private Sub RangeSave()
        Dim ChapterX As Integer
        Dim Counter As Integer
        Dim Breakdown As String = String.Empty

        Select Case PublicRange.Type
            Case ModSt.EnumRangeType.Breakdown
                ' A breakdown may be held in ClbDetail (after ClbGroup refills it) or in
                ' LsvExDetails; the first visible one is read. Nothing checked stores 0.
                Select Case True
                    Case ClbDetail.Visible
                        If ClbDetail.CheckedItems.Count > 0 Then
                            Dim MyListBoxItem As ComboExItem = ClbDetail.Items.Item(ClbDetail.CheckedIndices(0))
                            PublicRange.Breakdownx = MyListBoxItem.ItemData
                        Else
                            PublicRange.Breakdownx = 0
                        End If
                    Case LsvExDetails.Visible
                        If LsvExDetails.CheckedItems.Count > 0 Then
                            ' Val turns a non-numeric Tag into 0.
                            PublicRange.Breakdownx = CInt(Val(LsvExDetails.CheckedItems(0).Tag))
                        Else
                            PublicRange.Breakdownx = 0
                        End If
                End Select
            Case ModSt.EnumRangeType.BreakdownFromTo
                ' A From or To list without exactly one checked item leaves its previous value
                ' unchanged.
                If LsvExBreakdownFromTo(0).CheckedItems.Count = 1 Then
                    PublicRange.BreakdownxFrom = CInt(Val(LsvExBreakdownFromTo(0).CheckedItems(0).Tag))
                End If
                If LsvExBreakdownFromTo(1).CheckedItems.Count = 1 Then
                    PublicRange.BreakdownxTo = CInt(Val(LsvExBreakdownFromTo(1).CheckedItems(0).Tag))
                End If
            Case ModSt.EnumRangeType.Chapters
                ' Builds a semicolon-terminated list such as "2;5;7;", or an empty string when
                ' nothing is checked. In forced mode, the list position is the index; otherwise
                ' ChapterChapterx maps the item text back to a chapter number, and
                ' PublicRestrictFlag overrides both with the item's Tag.
                For Counter = 0 To ClbDetail.Items.Count - 1
                    If ClbDetail.GetItemChecked(Counter) Then
                        Dim ChapterText As String
                        Dim Item As ComboExItem
                        If ModSt.ForceBreakdownMode Then
                            ChapterX = Counter
                        Else
                            ChapterText = ClbDetail.Items(Counter).ToString
                            ChapterX = ModSt.ChapterChapterx(ChapterText)
                        End If
                        If PublicRestrictFlag Then
                            Item = ClbDetail.Items(Counter)
                            ChapterX = CInt(Val(Item.Tag))
                        End If
                        Breakdown = Breakdown & ChapterX.ToString & ";"
                    End If
                Next
                PublicRange.Chapters = Breakdown
            Case ModSt.EnumRangeType.Custom
                ' Question mode stores list position + 1. Verse mode stores the chapter's first
                ' reference plus the verse combo position. Chapter-only mode stores the span from
                ' the Low chapter's first reference to the High chapter's last.
                If PublicAlternateFlag Or ModSt.ForceBreakdownMode Then
                    PublicRange.CustomQuesxLow = CboCustomChapterxLow.SelectedIndex + 1
                    PublicRange.CustomQuesxHigh = CboCustomChapterxHigh.SelectedIndex + 1
                Else
                    If PublicCustomVersesFlag Then
                        PublicRange.CustomRefxLow = ModSt.TextData.Chapters(CboCustomChapterxLow.SelectedIndex + 1).RefxLow + CboCustomVersexLow.SelectedIndex
                        PublicRange.CustomRefxHigh = ModSt.TextData.Chapters(CboCustomChapterxHigh.SelectedIndex + 1).RefxLow + CboCustomVersexHigh.SelectedIndex
                    Else
                        PublicRange.CustomRefxLow = ModSt.TextData.Chapters(CboCustomChapterxLow.SelectedIndex + 1).RefxLow
                        PublicRange.CustomRefxHigh = ModSt.TextData.Chapters(CboCustomChapterxHigh.SelectedIndex + 1).RefxHigh
                    End If
                End If
        End Select
        PublicRangeControl.gp = PublicRange
        PublicRangeControl.UpdateHold()
        PublicRangeControl.UpdateShow()
        Me.Close()
        MyBase.Dispose()

    End Sub

    ''' <summary>
    ''' Visible only in multi-choice chapter mode, where ClbDetail_ItemCheck lets unchecks through,
    ''' so every item can be cleared.
    ''' </summary>
    Private Sub ButClear_Click(sender As Object, e As EventArgs) Handles ButClear.Click
        For Counter As Integer = 0 To ClbDetail.Items.Count - 1
            If ClbDetail.GetItemChecked(Counter) Then
                ClbDetail.SetItemChecked(Counter, False)
            End If
        Next
    End Sub

End Class
