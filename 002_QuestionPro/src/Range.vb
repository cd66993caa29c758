''' <summary>
''' Holds one range selection in HoldRange and edits it through four choices: Breakdown, From/To,
''' Chapters and Custom, plus a filter combo. The host sets the Show and flag properties first, then
''' calls Initialize, which tidies the range and calls UpdateReassign, UpdateShow and UpdateHold, in
''' that order. Initialize sets Loaded last. Until then, settings are not written and most change
''' events are held back. Each choice's dropdown button opens FrmRangePopup with the held range and
''' a reference to this control. Changes to the range are saved through UpdateHold and announced
''' with RangeChanged.
''' </summary>
Friend Class Range
    Public Delegate Sub RangeChangedEventHandler()
    Public Event RangeChanged As RangeChangedEventHandler

    ''' <summary>
    ''' These Hold fields back the public properties below. The Show ones become the visibility of
    ''' the four choices only when UpdateShow runs.
    ''' </summary>
    Private HoldShowBreakdown As Boolean
    Private HoldShowBreakdownFromTo As Boolean
    Private HoldShowChapters As Boolean
    Private HoldShowCustom As Boolean
    Private HoldShowLocator As Boolean
    Private HoldChaptersMultiFlag As Boolean
    Private HoldCustomVersesFlag As Boolean
    Private HoldSave As Boolean
    Private HoldAlternateFlag As Boolean
    Private HoldRestrictFlag As Boolean
    Private HoldShowXP5 As Boolean
    Private HoldShowBreakdownChapters As Boolean
    Private HoldShowBreakdownUnits As Boolean
    ''' <summary>
    ''' The current selection. Every handler edits it in place, and UpdateHold writes parts of it to
    ''' the settings slots of its own RangeFileType.
    ''' </summary>
    Private HoldRange As ModSt.StructRange

    ''' <summary>
    ''' False until the end of Initialize. While False, RangeType checks no button, UpdateHold
    ''' writes nothing, and UpdateShow, RadEx_RadChecked and the filter handler raise no
    ''' RangeChanged.
    ''' </summary>
    Private Loaded As Boolean
    Private FocusBypass As Boolean

    ''' <summary>
    ''' When True, UpdateHold saves the selection to the settings file, but only once Loaded is set.
    ''' </summary>
    Public WriteOnly Property Save() As Boolean
        Set(ByVal Value As Boolean)
            HoldSave = Value
        End Set
    End Property

    Public WriteOnly Property AlternateFlag() As Boolean
        Set(ByVal Value As Boolean)
            ' For the JBQ codex the value is kept as given. For any other codex it is forced to
            ' False unless ForceBreakdownMode is on.
            Select Case ModCommon.ModInfo.Orgcodex
                Case ModCommon.EnumOrgcodex.JBQ
                Case Else
                    If Not ModSt.ForceBreakdownMode Then Value = False
            End Select
            HoldAlternateFlag = Value
        End Set
    End Property

    ''' <summary>
    ''' Stored here and only passed to the popup when the Chapters dropdown is opened.
    ''' </summary>
    Public WriteOnly Property RestrictFlag() As Boolean
        Set(ByVal Value As Boolean)
            HoldRestrictFlag = Value
        End Set
    End Property

    ''' <summary>
    ''' Setting this replaces the whole range without refreshing labels, saving or raising
    ''' RangeChanged. Call UpdateShow and UpdateHold afterwards if those are needed.
    ''' </summary>
    Public Property gp() As ModSt.StructRange
        Get
            gp = HoldRange
        End Get
        Set(ByVal Value As ModSt.StructRange)
            HoldRange = Value
        End Set
    End Property

    Public Property ShowBreakdown() As Boolean
        Get
            ShowBreakdown = HoldShowBreakdown
        End Get
        Set(ByVal Value As Boolean)
            HoldShowBreakdown = Value
        End Set
    End Property

    Public Property ShowBreakdownFromTo() As Boolean
        Get
            ShowBreakdownFromTo = HoldShowBreakdownFromTo
        End Get
        Set(ByVal Value As Boolean)
            HoldShowBreakdownFromTo = Value
        End Set
    End Property

    Public Property ShowBreakdownChapters() As Boolean
        Get
            ShowBreakdownChapters = HoldShowBreakdownChapters
        End Get
        Set(ByVal Value As Boolean)
            HoldShowBreakdownChapters = Value
        End Set
    End Property

    Public Property ShowBreakdownUnits() As Boolean
        Get
            ShowBreakdownUnits = HoldShowBreakdownUnits
        End Get
        Set(ByVal Value As Boolean)
            HoldShowBreakdownUnits = Value
        End Set
    End Property

    Public Property ShowChapters() As Boolean
        Get
            ShowChapters = HoldShowChapters
        End Get
        Set(ByVal Value As Boolean)
            HoldShowChapters = Value
        End Set
    End Property

    Public Property ShowChaptersMulti() As Boolean
        Get
            ShowChaptersMulti = HoldChaptersMultiFlag
        End Get
        Set(ByVal Value As Boolean)
            ' Switching from multi to single chapters trims a list that holds more than one ';'.
            ' For example, "3;5;" has two and is trimmed to one chapter plus ';', while "3;" has
            ' one and is left alone. The flag is stored only after the trim.
            If HoldChaptersMultiFlag And Not Value And HoldRange.Chapters <> "" Then
                If ModCommon.IndexOfCount(HoldRange.Chapters, ";") > 1 Then
                    HoldRange.Chapters = ModCommon.Truncate(HoldRange.Chapters, ";", "") + ";"
                    UpdateShow()
                End If
            End If
            HoldChaptersMultiFlag = Value
        End Set
    End Property

    Public Property ShowCustom() As Boolean
        Get
            ShowCustom = HoldShowCustom
        End Get
        Set(ByVal Value As Boolean)
            HoldShowCustom = Value
        End Set
    End Property

    Public Property ShowLocator() As Boolean
        Get
            ShowLocator = HoldShowLocator
        End Get
        Set(ByVal Value As Boolean)
            HoldShowLocator = Value
        End Set
    End Property

    Public Property ShowCustomVerses() As Boolean
        Get
            ShowCustomVerses = HoldCustomVersesFlag
        End Get
        Set(ByVal Value As Boolean)
            HoldCustomVersesFlag = Value
        End Set
    End Property

    ''' <summary>
    ''' The getter reads the combo's visibility, but the setter sets the panels.
    ''' </summary>
    Public Property ShowRangeFilter() As Boolean
        Get
            ShowRangeFilter = CbiFilter.Visible
        End Get
        Set(ByVal Value As Boolean)
            ' The filter bar shows only if some choice is visible. Those visibilities come from
            ' UpdateShow, so set this after Initialize.
            PanFilterBar.Visible = Value And (RadExBreakdown.Visible Or RadExChapters.Visible Or RadExCustom.Visible)
            PanFilter.Visible = Value
        End Set
    End Property

    Public Property ShowXP5() As Boolean
        Get
            ShowXP5 = HoldShowXP5
        End Get
        Set(ByVal Value As Boolean)
            HoldShowXP5 = Value
        End Set
    End Property

    ''' <summary>
    ''' Call this once, after the Show and flag properties are set. UpdateHold runs before Loaded is
    ''' set, so it saves nothing here, and UpdateShow raises no event here.
    ''' </summary>
    Public Sub Initialize()
        Dim MyButton As Button

        For Each MyButton In New Button() {RadExBreakdown.But, RadExBreakdownFromTo.But, RadExChapters.But, RadExCustom.But}
            With MyButton
                .ImageList = Iml10x10
                .ImageIndex = ModCommon.ImageListGetIndex(Iml10x10, "DropDown")
            End With
        Next

        ' The heading is shown for XP5 mode, or in demo mode for the BBT and BBB codices.
        PanHeading.Visible = HoldShowXP5 Or (ModCommon.DemoMode = True And ModCommon.OrgcodexIn(ModCommon.EnumOrgcodex.BBT, ModCommon.EnumOrgcodex.BBB))
        LabDemoMode.Visible = ModCommon.OrgcodexIn(ModCommon.EnumOrgcodex.BBT, ModCommon.EnumOrgcodex.BBB)

        ' Demo mode leaves only Chapters usable and forces the selection to chapter "1".
        ' UpdateReassign later disables every dropdown button.
        If ModCommon.DemoMode = True Then
            RadExBreakdown.Enabled = False
            RadExBreakdownFromTo.Enabled = False
            RadExCustom.Enabled = False
            RadExLocator.Enabled = False
            RadExChapters.Enabled = True
            RadExChapters.Visible = True
            HoldRange.Type = ModSt.EnumRangeType.Chapters
            HoldRange.Chapters = "1"
        End If

        ChkXP5.Visible = ModCommon.OrgcodexIn(ModCommon.EnumOrgcodex.AG)

        RadExBreakdown.Rad.Text = "Breakdown"
        RadExBreakdownFromTo.Rad.Text = "From/To"
        RadExChapters.Rad.Text = "Chapters"
        RadExCustom.Rad.Text = "Custom"

        ModSt.RangeFilterSelectCbi(CbiFilter, False)

        Select Case HoldRange.Type
            Case ModSt.EnumRangeType.Chapters
                ' In single-chapter mode Val keeps only the leading number. "3;5;" becomes "3;",
                ' and an empty string becomes "0;".
                If HoldChaptersMultiFlag = False Then
                    HoldRange.Chapters = Val(HoldRange.Chapters).ToString + ";"
                End If
            Case ModSt.EnumRangeType.Custom
                ' When verse-level custom ranges are not allowed, both ends are widened to whole
                ' chapters. The low end moves to its chapter's RefxLow and the high end to its
                ' chapter's RefxHigh.
                If ShowCustomVerses = False And Not ModSt.ForceBreakdownMode Then
                    HoldRange.CustomRefxLow = ModSt.TextData.Chapters(ModSt.TextData.Verses(HoldRange.CustomRefxLow).ChapterKey).RefxLow
                    HoldRange.CustomRefxHigh = ModSt.TextData.Chapters(ModSt.TextData.Verses(HoldRange.CustomRefxHigh).ChapterKey).RefxHigh
                End If
        End Select

        RadExBreakdown.Tag = ModSt.EnumRangeType.Breakdown
        RadExBreakdownFromTo.Tag = ModSt.EnumRangeType.BreakdownFromTo
        RadExChapters.Tag = ModSt.EnumRangeType.Chapters
        RadExCustom.Tag = ModSt.EnumRangeType.Custom

        ' With the combo hidden, the filter cannot be chosen. ODBNEXT and ODBXP take it from slot
        ' 10 of settings row 0, and every other codex uses AllVerses.
        If CbiFilter.Visible = False Then
            Select Case ModCommon.ModInfo.Orgcodex
                Case ModCommon.EnumOrgcodex.ODBNEXT, ModCommon.EnumOrgcodex.ODBXP
                    HoldRange.FilterSelect = ModSt.SettingsRanges(0, 10).Int
                Case Else
                    HoldRange.FilterSelect = ModSt.EnumRangeFilterSelect.AllVerses
            End Select
        End If

        ' UpdateReassign runs before UpdateShow sets the choices' visibility, so it judges each
        ' choice by the visibility it had when Initialize was called.
        UpdateReassign()
        UpdateShow()
        UpdateHold()

        Loaded = True
    End Sub

    ''' <summary>
    ''' Each Enable setter re-runs UpdateReassign. If the current choice becomes disabled, the first
    ''' visible, enabled choice takes over.
    ''' </summary>
    Public Property EnableBreakdown() As Boolean
        Get
            EnableBreakdown = RadExBreakdown.Enabled
        End Get
        Set(ByVal value As Boolean)
            RadExBreakdown.Enabled = value
            UpdateReassign()
        End Set
    End Property

    Public Property EnableChapters() As Boolean
        Get
            EnableChapters = RadExChapters.Enabled
        End Get
        Set(ByVal value As Boolean)
            RadExChapters.Enabled = value
            UpdateReassign()
        End Set
    End Property

    Public Property EnableCustom() As Boolean
        Get
            EnableCustom = RadExCustom.Enabled
        End Get
        Set(ByVal value As Boolean)
            RadExCustom.Enabled = value
            UpdateReassign()
        End Set
    End Property

    Public Property EnableRangeFilter() As Boolean
        Get
            EnableRangeFilter = CbiFilter.Enabled
        End Get
        Set(ByVal Value As Boolean)
            CbiFilter.Enabled = Value
            LnkLabFilter.Enabled = Value
            ' After load, disabling resets the combo to its first item. Any change of index goes
            ' through CbiFilter_SelectedIndexChanged, which saves and raises RangeChanged.
            If Loaded AndAlso Not Value Then CbiFilter.SelectedIndex = 0
        End Set
    End Property

    Private Sub LabDemoMode_Click(ByVal sender As Object, ByVal e As EventArgs) Handles LabDemoMode.Click
        MessageBox.Show("Until this software is validated, only the first chapter is selectable.", ModCommon.ProgTitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
    End Sub

    Public WriteOnly Property RangeType() As ModSt.EnumRangeType
        Set(ByVal Value As ModSt.EnumRangeType)
            ' The type is stored even before load. Afterwards only values 0 to 4 are reflected by
            ' checking the matching button; other values are stored but check nothing.
            HoldRange.Type = Value
            If Loaded Then
                If Value >= 0 And Value <= 4 Then
                    Select Case HoldRange.Type
                        Case ModSt.EnumRangeType.Breakdown
                            RadExBreakdown.Rad.Checked = True
                        Case ModSt.EnumRangeType.BreakdownFromTo
                            RadExBreakdownFromTo.Rad.Checked = True
                        Case ModSt.EnumRangeType.Chapters
                            RadExChapters.Rad.Checked = True
                        Case ModSt.EnumRangeType.Custom
                            RadExCustom.Rad.Checked = True
                    End Select
                End If
            End If
        End Set
    End Property

    Public Property RangeFilter() As Integer
        Get
            Dim Result As Integer = -1
            ' With a visible, non-empty combo the selected item's ItemData is returned. Otherwise
            ' the held FilterSelect is returned.
            If CbiFilter.Visible = True AndAlso CbiFilter.Items.Count > 0 Then

                Dim tagItem As ImageComboBoxItem = CType(CbiFilter.SelectedItem, ImageComboBoxItem)
                Result = tagItem.ItemData

            Else
                Result = HoldRange.FilterSelect
            End If
            Return Result
        End Get
        Set(ByVal Value As Integer)

            ' Selects the first item whose ItemData equals Value. With no match the selection
            ' stays as it is. HoldRange.FilterSelect changes only through the SelectedIndexChanged
            ' handler.
            If CbiFilter.Items.Count > 0 Then

                For index As Integer = 0 To CbiFilter.Items.Count - 1

                    Dim tagItem As ImageComboBoxItem = CType(CbiFilter.Items(index), ImageComboBoxItem)

                    If tagItem.ItemData = Value Then
                        CbiFilter.SelectedIndex = index
                        Exit For
                    End If
                Next
            End If

        End Set
    End Property

    ''' <summary>
    ''' Copies the chosen item's ItemData into the range, saves it and notifies listeners. Changes
    ''' made during Initialize are ignored here.
    ''' </summary>
    Private Sub CbiFilter_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles CbiFilter.SelectedIndexChanged
        If Loaded Then
            Dim ItemChosen As ImageComboBoxItem = CType(CbiFilter.SelectedItem, ImageComboBoxItem)
            HoldRange.FilterSelect = ItemChosen.ItemData
            UpdateHold()
            RaiseEvent RangeChanged()
        End If
    End Sub

    Private Sub RadEx_ButClicked(ByVal sender As Object, ByVal e As EventArgs) Handles RadExBreakdown.ButClicked, RadExBreakdownFromTo.ButClicked, RadExChapters.ButClicked, RadExCustom.ButClicked
        Dim MyRadioButtonEx As RadioButtonEx = CType(sender, RadioButtonEx)
        With FrmRangePopup
            ' The popup opens just below the button's right edge. For a button at screen (100,50)
            ' that is 120 wide and 20 high, the point is (100+120−4, 50+20+2) = (216,72).
            Dim ScreenPoint As New Point(CType(Me.PointToScreen(MyRadioButtonEx.Location), Size))
            .PublicPoint = New Point(ScreenPoint.X + MyRadioButtonEx.Width - 4, ScreenPoint.Y + MyRadioButtonEx.Height + 2)
            .PublicRange = HoldRange
            .PublicAlternateFlag = HoldAlternateFlag
            .PublicButton = MyRadioButtonEx.But

            .PublicRangeControl = Me

            .PublicShowBreakdownBlocks = True
            .PublicShowBreakdownUnits = Me.ShowBreakdownUnits
            ' Only the flags that matter to the clicked choice are set. From/To adds nothing
            ' beyond the shared breakdown settings.
            Select Case True
                Case sender Is RadExBreakdown
                    .PublicShowBreakdownChapters = Me.ShowBreakdownChapters
                Case sender Is RadExBreakdownFromTo
                Case sender Is RadExChapters
                    .PublicChaptersMultiFlag = HoldChaptersMultiFlag
                    .PublicRestrictFlag = HoldRestrictFlag
                Case sender Is RadExCustom
                    .PublicCustomVersesFlag = HoldCustomVersesFlag
            End Select
            .Show()
        End With
    End Sub

    ''' <summary>
    ''' Unchecks the other three choices so only one stays checked. It then records the matching
    ''' type, saves, and raises RangeChanged once loaded.
    ''' </summary>
    Private Sub RadEx_RadChecked(ByVal sender As Object, ByVal e As EventArgs) Handles RadExBreakdown.RadChecked, RadExBreakdownFromTo.RadChecked, RadExChapters.RadChecked, RadExCustom.RadChecked
        If Not sender Is RadExBreakdown Then RadExBreakdown.Rad.Checked = False
        If Not sender Is RadExBreakdownFromTo Then RadExBreakdownFromTo.Rad.Checked = False
        If Not sender Is RadExChapters Then RadExChapters.Rad.Checked = False
        If Not sender Is RadExCustom Then RadExCustom.Rad.Checked = False
        Select Case True
            Case sender Is RadExBreakdown
                HoldRange.Type = ModSt.EnumRangeType.Breakdown
            Case sender Is RadExBreakdownFromTo
                HoldRange.Type = ModSt.EnumRangeType.BreakdownFromTo
            Case sender Is RadExChapters
                HoldRange.Type = ModSt.EnumRangeType.Chapters
            Case sender Is RadExCustom
                HoldRange.Type = ModSt.EnumRangeType.Custom
        End Select
        UpdateHold()
        If Loaded Then RaiseEvent RangeChanged()
    End Sub

    Private Sub LnkLabFilter_LinkClicked(ByVal sender As Object, ByVal e As LinkLabelLinkClickedEventArgs) Handles LnkLabFilter.LinkClicked
        ' Shows the verse list dialog modally and disposes it. RangeChanged is raised afterwards
        ' whether or not anything changed.
        With FrmMyStuff
            .PublicMyVerses = True
            .ShowDialog()
            .Dispose()
        End With
        RaiseEvent RangeChanged()
    End Sub

    ''' <summary>
    ''' Toggling XP5 reloads the whole range from the XP5 or Main settings while keeping the current
    ''' range type. UpdateShow also hides Custom while XP5 is checked.
    ''' </summary>
    Private Sub ChkXP5_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles ChkXP5.CheckedChanged
        Dim HoldRangeType As ModSt.EnumRangeType
        HoldRangeType = HoldRange.Type
        If ChkXP5.Checked Then
            HoldRange = ModSt.RangeFromSettings(ModSt.EnumSettingsRangeFileType.XP5)
            HoldRange.XP5Flag = True
        Else
            HoldRange = ModSt.RangeFromSettings(ModSt.EnumSettingsRangeFileType.Main)
            HoldRange.XP5Flag = False
        End If
        HoldRange.Type = HoldRangeType
        UpdateShow()
        ' UpdateShow has already raised RangeChanged once loaded, so listeners receive it twice
        ' here.
        RaiseEvent RangeChanged()
    End Sub

    ''' <summary>
    ''' Makes sure a usable choice is checked. Only Breakdown, Chapters and Custom are tested for
    ''' being hidden or disabled, so a hidden From/To selection is not moved.
    ''' </summary>
    Private Sub UpdateReassign()
        Dim SkipReassignFlag As Boolean

        Select Case HoldRange.Type
            Case ModSt.EnumRangeType.Breakdown
                ' SkipReassignFlag means the current choice is unusable. The loop then hands the
                ' selection to the first visible, enabled choice in enum order.
                If RadExBreakdown.Visible = False Or RadExBreakdown.Enabled = False Then SkipReassignFlag = True
            Case ModSt.EnumRangeType.Chapters
                If RadExChapters.Visible = False Or RadExChapters.Enabled = False Then SkipReassignFlag = True
            Case ModSt.EnumRangeType.Custom
                If RadExCustom.Visible = False Or RadExCustom.Enabled = False Then SkipReassignFlag = True
        End Select
        For RangeType As ModSt.EnumRangeType = ModSt.EnumRangeType.Breakdown To 4
            Dim MyRadioButtonEx As New RadioButtonEx
            Select Case RangeType
                Case ModSt.EnumRangeType.Breakdown
                    MyRadioButtonEx = RadExBreakdown
                Case ModSt.EnumRangeType.BreakdownFromTo
                    MyRadioButtonEx = RadExBreakdownFromTo
                Case ModSt.EnumRangeType.Chapters
                    MyRadioButtonEx = RadExChapters
                Case ModSt.EnumRangeType.Custom
                    MyRadioButtonEx = RadExCustom
            End Select
            With MyRadioButtonEx
                ' For example, if the type is Chapters and RadExChapters is disabled, a visible,
                ' enabled Breakdown becomes the type. Clearing the flag stops any later choice
                ' taking over.
                If .Visible = True And .Enabled = True And (RangeType = HoldRange.Type Or SkipReassignFlag = True) Then
                    HoldRange.Type = RangeType
                    .Rad.Checked = True
                    SkipReassignFlag = False
                End If
                ' In demo mode every dropdown button is disabled, so the popup cannot change the
                ' range.
                If ModCommon.DemoMode Then
                    .But.Enabled = False
                End If
            End With
        Next
    End Sub

    Public Sub UpdateHold()
        ' The file is read first so that slots not written below keep their saved values.
        If Loaded = True And HoldSave = True Then
            ' The row is the range's RangeFileType. Slot 1 holds the type, 2 Breakdownx, 3 and 4
            ' the From/To pair, 5 the chapter string, 6 and 7 the custom verse bounds, 8 and 9 the
            ' custom question bounds under ForceBreakdownMode, and 10 the filter. Each slot is
            ' written only while its choice or panel is visible.
            ModSettingsFile.SettingsRead(HoldRange.RangeFileType, ModSt.SettingsRangeFiles(HoldRange.RangeFileType), ModSt.SettingsRanges)
            If RadExBreakdown.Visible = True Or RadExChapters.Visible = True Or RadExCustom.Visible = True Then
                ModSt.SettingsRanges(HoldRange.RangeFileType, 1).Int = HoldRange.Type
            End If
            If RadExBreakdown.Visible = True Then
                ModSt.SettingsRanges(HoldRange.RangeFileType, 2).Int = HoldRange.Breakdownx
            End If
            If RadExBreakdownFromTo.Visible = True Then
                ModSt.SettingsRanges(HoldRange.RangeFileType, 3).Int = HoldRange.BreakdownxFrom
                ModSt.SettingsRanges(HoldRange.RangeFileType, 4).Int = HoldRange.BreakdownxTo
            End If
            If RadExChapters.Visible = True Then
                ModSt.SettingsRanges(HoldRange.RangeFileType, 5).Str = HoldRange.Chapters
            End If
            If RadExCustom.Visible = True Then
                If ModSt.ForceBreakdownMode Then
                    ModSt.SettingsRanges(HoldRange.RangeFileType, 8).Int = HoldRange.CustomQuesxLow
                    ModSt.SettingsRanges(HoldRange.RangeFileType, 9).Int = HoldRange.CustomQuesxHigh
                Else
                    ModSt.SettingsRanges(HoldRange.RangeFileType, 6).Int = HoldRange.CustomRefxLow
                    ModSt.SettingsRanges(HoldRange.RangeFileType, 7).Int = HoldRange.CustomRefxHigh
                End If
            End If
            If PanFilter.Visible = True Then
                ModSt.SettingsRanges(HoldRange.RangeFileType, 10).Int = HoldRange.FilterSelect
            End If
            ModSettingsFile.SettingsSave(HoldRange.RangeFileType, ModSt.SettingsRangeFiles(HoldRange.RangeFileType), ModSt.SettingsRanges)
        End If
    End Sub

    ''' <summary>
    ''' Sets each choice's visibility from its Show flag, then rebuilds every label. TmpRange is
    ''' filled step by step, switching Type before each RangeDescrip call, so one scratch range
    ''' describes each choice in turn.
    ''' </summary>
    Public Sub UpdateShow()
        Dim TmpRange As ModSt.StructRange

        RadExBreakdown.Visible = HoldShowBreakdown
        RadExBreakdownFromTo.Visible = HoldShowBreakdownFromTo
        RadExChapters.Visible = HoldShowChapters
        RadExCustom.Visible = HoldShowCustom And ChkXP5.Checked = False

        With TmpRange
            TmpRange.Type = ModSt.EnumRangeType.Breakdown
            .Breakdownx = HoldRange.Breakdownx
            RadExBreakdown.Lab.Text = ModSt.RangeDescrip(TmpRange, ModSt.EnumRefStyle.Mini, False, HoldAlternateFlag)
            TmpRange.Type = ModSt.EnumRangeType.BreakdownFromTo
            .BreakdownxFrom = HoldRange.BreakdownxFrom
            .BreakdownxTo = HoldRange.BreakdownxTo
            ' From/To is described with no reference style and without the alternate flag, unlike
            ' the other labels.
            RadExBreakdownFromTo.Lab.Text = ModSt.RangeDescrip(TmpRange, ModSt.EnumRefStyle.None, False, False)
            TmpRange.Type = ModSt.EnumRangeType.Chapters
            .Chapters = HoldRange.Chapters
            Dim Descrip As String = ModSt.RangeDescrip(TmpRange, ModSt.EnumRefStyle.Mini, False, HoldAlternateFlag)
            ' The chapter description is passed through BreakdownDescripEdit before it is shown.
            Descrip = ModSt.BreakdownDescripEdit(Descrip)

            RadExChapters.Lab.Text = Descrip
            TmpRange.Type = ModSt.EnumRangeType.Custom
            .CustomRefxLow = HoldRange.CustomRefxLow
            .CustomRefxHigh = HoldRange.CustomRefxHigh
            .CustomQuesxLow = HoldRange.CustomQuesxLow
            .CustomQuesxHigh = HoldRange.CustomQuesxHigh
            ' Under ForceBreakdownMode the Custom label shows question numbers. Low 5 and high 12
            ' give "#5 - #12".
            If ModSt.ForceBreakdownMode Then
                RadExCustom.Lab.Text = "#" + HoldRange.CustomQuesxLow.ToString + " - #" & HoldRange.CustomQuesxHigh
            Else
                RadExCustom.Lab.Text = ModSt.RangeDescrip(TmpRange, ModSt.EnumRefStyle.Mini, False, HoldAlternateFlag)
            End If
            TmpRange.Type = HoldRange.Type
        End With


        ' Listeners are told after every refresh once Loaded is set, even if the range itself did
        ' not change.
        If Loaded Then RaiseEvent RangeChanged()
    End Sub
End Class
