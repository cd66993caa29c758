' Lets the user pick questions from the caller's question files, either as a filtered list or as
' generated sets, and passes the result to the output dialog. Load sets up the controls for the
' current Orgcodex and restores their values from SettingsLocal. Almost every control event then
' goes to UpdateSelect, which writes the controls back to SettingsLocal, rebuilds the cached SQL
' filters and range snapshots, and refreshes the available counts. ButExGenerate_Click reuses
' those cached values. Questions mode goes through OutputQuestions and SelectFromQds; set modes
' fill QuesRegulation and generate over the GenerateFiles list that FilesCheckForErrors builds.
' The Loaded flag keeps every handler from querying before Load ends, and PublicFiles and
' PublicQis must be filled before the form is shown.
Option Explicit On

Imports System.IO

Friend Class FrmSelect
    '
    '   Form variables
    '
    Public PublicRefreshFlag As Boolean
    ''' <summary>
    ''' Question file paths supplied by the caller. Every count and every query loops over all of
    ''' them, and when there is exactly one file it supplies the set heading and the author name.
    ''' </summary>
    Public PublicFiles As List(Of String)
    ''' <summary>
    ''' Only element 0 is read: it is the starting value of the Qi sent to output. The list's Count
    ''' also chooses the author text: a count of 1 gives the first file's name, anything else gives
    ''' "Misc".
    ''' </summary>
    Public PublicQis As List(Of ModQues.StructQuesQi)
    ''' <summary>
    ''' Column names for GrdSetDistribution. The chapter label and the available question count are
    ''' filled by the distribution handler, and the Pick column holds the number the user types for
    ''' each chapter.
    ''' </summary>
    Private Const GrdColNameChapter As String = "GrdColChapter"
    Private Const GrdColNameQues As String = "GrdColQues"
    Private Const GrdColNamePick As String = "GrdColPick"
    '
    Private Const GrdColNameTag As String = "GrdColTag"
    Private Const GrdColNameCount As String = "GrdColCount"
    Private Const GrdColNameMin As String = "GrdColMin"
    Private Const GrdColNameMax As String = "GrdColMax"
    '
    Private FiAgXP5 As System.IO.FileInfo
    '
    Private OutputMode As ModQues.EnumQuesOutputMode
    ''' <summary>
    ''' SQL filters rebuilt on every UpdateSelect and read later by ButExGenerate_Click and
    ''' LnkAvailable. All covers the main and review ranges together, Main covers the main range
    ''' only, and Review covers the review range only; Review is empty outside the set modes.
    ''' </summary>
    Private SelectSqlAll As String
    Private SelectSqlMain As String
    Private SelectSqlReview As String
    ''' <summary>
    ''' Snapshot of RangeMain.gp taken by UpdateSelect, with ReviewFlag cleared. Under
    ''' SpecificChapter distribution its chapters are replaced by those with a positive pick.
    ''' Generation uses this snapshot rather than reading the range control again.
    ''' </summary>
    Private SelectRangeMain As ModSt.StructRange
    ''' <summary>
    ''' Reset to Nothing on every UpdateSelect. It is set again only when reviews are requested and
    ''' a review range applies. The overlap check in ButExGenerate_Click reads it.
    ''' </summary>
    Private SelectRangeReview As ModSt.StructRange
    ''' <summary>
    ''' True for the orgs that show the review range controls. When it is False, UpdateSelect
    ''' derives the review range from the start of the main range instead.
    ''' </summary>
    Private ShowReviewRangeFlag As Boolean
    '
    Private AppQuesFilex As Integer
    Private Xp5Filex As Integer
    ''' <summary>
    ''' The file list actually passed to set generation, rebuilt on every FilesCheckForErrors call.
    ''' For AG it can begin with the official file and the XP5 file and leave the XP5 file out of
    ''' the caller's list.
    ''' </summary>
    Private GenerateFiles As List(Of String)
    '
    Private Loaded As Boolean
    '
    Private QuesRegulation As ModQuesRegulation.StructQuesRegulation = Nothing
    '
    '   Form Events
    '
    Private Sub FrmSelect_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        '
        '   Local variables
        '
        Dim I As Integer
        ' N is the highest set count offered in CboExSetMax for the current org.
        Dim N As Integer
        Dim Shrink As Integer
        '
        '   Init form variables
        '
        Select Case ModCommon.ModInfo.Orgcodex
            ' AG replaces the official radio caption outright. Every other org appends its own set
            ' or quiz word, in lower case, to both set radio captions.
            Case ModCommon.EnumOrgcodex.AG
                RadSelectSetOfficial.Text = "Practice Set"
            Case Else
                RadSelectSetOfficial.Text &= " " & ModCommon.OrgcodexVerbiage(ModCommon.EnumVerbiage.RoundSetQuiz).ToLower
                RadSelectSetPractice.Text &= " " & ModCommon.OrgcodexVerbiage(ModCommon.EnumVerbiage.RoundSetQuiz).ToLower
        End Select
        ' Only CMA sees the practice set radio, so the other orgs choose between the questions
        ' mode and the official set mode.
        RadSelectSetPractice.Visible = OrgcodexIn(ModCommon.EnumOrgcodex.CMA)
        '
        '   Init Range controls
        '
        With RangeMain
            '
            '   Left-over spaghetti
            '
            Select Case ModInfo.Orgcodex
                ' JBQ offers only custom ranges with AlternateFlag. Other orgs depend on
                ' ForceBreakdownMode: in that mode they get breakdown from-to plus custom;
                ' otherwise they get chapter breakdowns, multi-chapter picks and custom verses.
                Case ModCommon.EnumOrgcodex.JBQ
                    .ShowChapters = False
                    .ShowCustom = True
                    .AlternateFlag = True
                Case Else
                    '
                    '   For main range, if force breakdown mode, only breakdown from-to
                    '
                    If (ForceBreakdownMode) Then
                        .ShowBreakdown = False
                        .ShowBreakdownFromTo = True
                        .ShowChapters = False
                        .ShowCustom = True
                    Else
                        .ShowBreakdown = True
                        .ShowBreakdownChapters = True
                        .ShowBreakdownUnits = False
                        .ShowChapters = True
                        .ShowChaptersMulti = True
                        .ShowCustom = True
                        .ShowCustomVerses = True
                    End If
            End Select
            .ShowRangeFilter = True
            ' Only AG shows the XP5 checkbox. The saved XP5 state picks the XP5 or the Main
            ' settings slot for RangeFromSettings, so the restored range matches the checkbox that
            ' is set again just before RangeMain_RangeChanged is called below.
            .ShowXP5 = (ModCommon.ModInfo.Orgcodex = ModCommon.EnumOrgcodex.AG)
            .Save = True
            If (SettingsLocal(0, EnumSettingsLocal.SelectXP5checked).Bool) Then
                .gp = RangeFromSettings(ModSt.EnumSettingsRangeFileType.XP5)
            Else
                .gp = RangeFromSettings(ModSt.EnumSettingsRangeFileType.Main)
            End If
            ' Initialize runs only after all the Show flags and gp are assigned, so it sees the
            ' final setup.
            .Initialize()
        End With
        '
        '   Init GbxOptions controls
        '
        GbxOptions.Visible = OrgcodexNotIn(ModCommon.EnumOrgcodex.JBQ)
        ' Each option checkbox is visible only for the orgs listed, but its Checked state is
        ' always restored. A hidden option can therefore still carry a saved value through
        ' UpdateSettings into QuesRegulation.
        ChkOptionsNewOnly.Visible = OrgcodexNotIn(ModCommon.EnumOrgcodex.JBQ, ModCommon.EnumOrgcodex.BQF)
        ChkOptionsNewOnly.Checked = SettingsLocal(0, EnumSettingsLocal.SelectNewOnlyFlag).Bool
        ChkOptionsUniqueRefs.Visible = OrgcodexNotIn(ModCommon.EnumOrgcodex.JBQ)
        ChkOptionsUniqueRefs.Checked = SettingsLocal(0, EnumSettingsLocal.SelectUniqueRefsFlag).Bool
        ChkOptionsAdjustPoints.Visible = OrgcodexIn(ModCommon.EnumOrgcodex.AG, ModCommon.EnumOrgcodex.PH)
        ChkOptionsAdjustPoints.Checked = SettingsLocal(0, EnumSettingsLocal.SelectAdjustPointsFlag).Bool
        ChkOptionsBruteForce.Visible = OrgcodexIn(ModCommon.EnumOrgcodex.AG, ModCommon.EnumOrgcodex.AACS, ModCommon.EnumOrgcodex.CMA)
        ChkOptionsBruteForce.Checked = SettingsLocal(0, EnumSettingsLocal.SelectBruteForceFlag).Bool
        ChkOptionsClub150forQFTVs.Visible = OrgcodexIn(ModCommon.EnumOrgcodex.CMA)
        ChkOptionsClub150forQFTVs.Checked = SettingsLocal(0, EnumSettingsLocal.SelectClub150forQFTVsFlag).Bool
        ChkOptionsClub300forQFTVs.Visible = OrgcodexIn(ModCommon.EnumOrgcodex.CMA)
        ChkOptionsClub300forQFTVs.Checked = SettingsLocal(0, EnumSettingsLocal.SelectClub300forQFTVsFlag).Bool
        '
        '   Init question range controls
        '
        TxtExQuesMax.Txt.Text = SettingsLocal(0, EnumSettingsLocal.SelectQuesMax).Int.ToString
        ' The maximum question count is restored as text. UpdateSettings later reads it back with
        ' Val, so text that is not a number is saved as 0.
        ChkQuesRandom.Checked = SettingsLocal(0, EnumSettingsLocal.SelectRandomFlag).Bool
        '
        '   Init set range controls
        '
        CboExSetMax.LabText = "Total " & ModCommon.OrgcodexVerbiage(ModCommon.EnumVerbiage.RoundSetQuizPlural).ToLower & ":"
        '
        '   Depending on organization, what are each id's set maximums?
        '
        Select Case ModInfo.Orgcodex
            ' The set counts offered are 1 to 5 for CMA and AGPRN, 1 to 99 for AACS, 1 to 30 for
            ' BQF and 1 to 20 for everyone else. BQF then also gets 35 to 60 in steps of 5, so its
            ' list ends 30, 35, 40, 45, 50, 55, 60.
            Case ModCommon.EnumOrgcodex.CMA, ModCommon.EnumOrgcodex.AGPRN
                N = 5
            Case ModCommon.EnumOrgcodex.AACS
                N = 99
            Case ModCommon.EnumOrgcodex.BQF
                N = 30
            Case Else
                N = 20
        End Select
        For I = 1 To N
            CboExSetMax.Cbo.Items.Add(I.ToString)
        Next
        Select Case ModInfo.Orgcodex
            Case ModCommon.EnumOrgcodex.BQF
                For I = 35 To 60 Step 5
                    CboExSetMax.Cbo.Items.Add(I.ToString)
                Next
        End Select
        CboSelectedIndexFromText(CboExSetMax.Cbo, SettingsLocal(0, EnumSettingsLocal.SelectSetMax).Int)
        '
        '   Depending on organization, what are each id's quesper and available setper options?
        '   possible to specify both as the same value or different values
        '
        Select Case ModInfo.Orgcodex
            ' For these orgs, each EnumRegulationSetType member whose name starts with the org
            ' code and an underscore becomes one item. The display text is the name's second
            ' underscore segment and ItemData holds the enum value, so a member named ABC_X shows
            ' as "X" and ABC_X_Y also shows only "X".
            Case ModCommon.EnumOrgcodex.AG, ModCommon.EnumOrgcodex.UPCJR, ModCommon.EnumOrgcodex.UPCSR, ModCommon.EnumOrgcodex.AACS, ModCommon.EnumOrgcodex.CMA
                For Each RegType As ModQuesRegulation.EnumRegulationSetType In [Enum].GetValues(GetType(ModQuesRegulation.EnumRegulationSetType))
                    If (RegType.ToString.StartsWith(ModInfo.Orgcode & "_")) Then
                        Dim Parts() As String
                        Parts = RegType.ToString.Split(CChar("_"))
                        CboExSetQuesPer.Cbo.Items.Add(New ComboExItem(Parts(1), CInt(RegType), "", ""))
                    End If
                Next
            Case ModCommon.EnumOrgcodex.BQF
                For I = 25 To 100 Step 5
                    ' BQF offers 25 to 100 questions per set in steps of 5. Every item is
                    ' BQF_Custom with the number copied into Tag. Generation falls back to that
                    ' Tag when QuesRegulationSetTypeQuesPer returns 0.
                    CboExSetQuesPer.Cbo.Items.Add(New ComboExItem(I.ToString, ModQuesRegulation.EnumRegulationSetType.BQF_Custom, I.ToString, ""))
                Next
            Case Else
                ' All other orgs get a single Custom item with the text "20" and an empty Tag.
                CboExSetQuesPer.Cbo.Items.Add(New ComboExItem("20", ModQuesRegulation.EnumRegulationSetType.Custom, "", ""))
        End Select
        ' The restore matches on item text, because UpdateSettings saves the selected item's Text
        ' as SelectSetDescription.
        CboSelectedIndexFromText(CboExSetQuesPer.Cbo, SettingsLocal(0, EnumSettingsLocal.SelectSetDescription).Str)
        Select Case ModInfo.Orgcodex
            Case ModCommon.EnumOrgcodex.AG, ModCommon.EnumOrgcodex.CMA
                ' For AG and CMA only the caption changes. The checkbox still sets BruteForceFlag
                ' in UpdateSelect.
                ChkOptionsBruteForce.Text = "Allow repeats"
        End Select
        '
        '   Look for ag xp5 file and update accordingly
        '
        Select Case ModInfo.Orgcodex
            Case ModCommon.EnumOrgcodex.AG
                ' FiAgXP5 is created only for AG, and LabAgXP5 is made visible only here. That
                ' keeps LabAgXP5_Click, which reads FiAgXP5, to the AG case.
                FiAgXP5 = New System.IO.FileInfo(QuesFileAgXP5)
                If (FiAgXP5.Exists) Then
                    LabAgXP5.BackColor = Color.Green
                    LabAgXP5.Text = "XP5 file FOUND"
                Else
                    LabAgXP5.BackColor = Color.Red
                    LabAgXP5.Text = "XP5 file NOT FOUND" & vbCrLf & "Click here for details"
                End If
                LabAgXP5.Visible = True
        End Select
        '
        '   Init set review controls
        '
        '   Note:
        '       Setting items.add any numbers in CboSelectedIndexFromText
        '       translates to the index number
        '
        Select Case ModCommon.ModInfo.Orgcodex
            ' BBT, BBB and JBQ hide the review combo and never add items to it. UpdateSettings
            ' then reads its empty text through Val, so their saved review count is always 0.
            Case ModCommon.EnumOrgcodex.BBT, ModCommon.EnumOrgcodex.BBB
                CboExSetReviewMax.Visible = False
            Case ModCommon.EnumOrgcodex.JBQ
                CboExSetReviewMax.Visible = False
            Case ModCommon.EnumOrgcodex.BQF
                ' BQF reviews are percentages from 0 to 50 in steps of 5, shown with "%". Val
                ' stops at the percent sign, so "25%" is saved as 25. Generation turns the
                ' percentage into a question count, for example 20% of 50 questions per set gives
                ' 10.
                For I = 0 To 50 Step 5
                    CboExSetReviewMax.Cbo.Items.Add(I.ToString & "%")
                Next
                CboSelectedIndexFromText(CboExSetReviewMax.Cbo, SettingsLocal(0, EnumSettingsLocal.SelectReviews).Int.ToString & "%")
            Case ModCommon.EnumOrgcodex.CMA
                ' CMA offers 0, 10, 25 or 50 under a percent label. Generation divides by 100 only
                ' for BQF, so for CMA the chosen value is used as given.
                CboExSetReviewMax.Lab.Text = "Review %:"
                Dim ReviewAr() As Integer = {0, 10, 25, 50}
                For Each N2 As Integer In ReviewAr
                    CboExSetReviewMax.Cbo.Items.Add(N2.ToString)
                Next
                CboSelectedIndexFromText(CboExSetReviewMax.Cbo, SettingsLocal(0, EnumSettingsLocal.SelectReviews).Int.ToString)
            Case Else
                ' Every other org chooses from 0 to 10 review questions.
                For I = 0 To 10
                    CboExSetReviewMax.Cbo.Items.Add(I.ToString)
                Next
                CboSelectedIndexFromText(CboExSetReviewMax.Cbo, SettingsLocal(0, EnumSettingsLocal.SelectReviews).Int.ToString)
        End Select
        '
        '   Init set blank controls
        '
        Select Case ModCommon.ModInfo.Orgcodex
            ' Only AG is offered a blank count, from 0 to 3. Other orgs leave this combo empty, so
            ' their saved blank count parses to 0.
            Case ModCommon.EnumOrgcodex.AG
                For I = 0 To 3
                    CboExSetBlankMax.Cbo.Items.Add(I.ToString)
                Next
                CboSelectedIndexFromText(CboExSetBlankMax.Cbo, SettingsLocal(0, EnumSettingsLocal.SelectBlanks).Int.ToString)
                CboExSetBlankMax.Visible = True
        End Select
        '
        '   Init set heading
        '
        LabSetHeading.Visible = ModCommon.AdminMode
        ' The heading controls appear in admin mode, and also for the orgs in ShowReviewRangeFlag
        ' just below, where they are filled with SetHeading.
        TxtSetHeading.Visible = ModCommon.AdminMode
        '
        '   Init set review range
        '
        ShowReviewRangeFlag = OrgcodexIn(ModCommon.EnumOrgcodex.AG, ModCommon.EnumOrgcodex.AACS, ModCommon.EnumOrgcodex.FM, ModCommon.EnumOrgcodex.BQF, ModCommon.EnumOrgcodex.CMA, ModCommon.EnumOrgcodex.NAZ)
        ' Only these orgs configure the two review range controls. RangeMain_RangeChanged later
        ' decides which of the two is visible.
        If (ShowReviewRangeFlag) Then
            LabSetHeading.Visible = True
            TxtSetHeading.Visible = True
            TxtSetHeading.Text = SetHeading()
            With RangeReview
                '
                '   Left-over spaghetti
                '
                .ShowBreakdown = False
                .ShowBreakdownFromTo = False
                .ShowBreakdown = False
                .ShowChapters = True
                .ShowChaptersMulti = True
                .RadExChapters.Rad.Visible = False
                .RadExChapters.But.Enabled = True
                .RadExChapters.Lab.Enabled = True
                .ShowXP5 = False
                .Save = True
                ' These two values are written into the shared settings rows before
                ' RangeFromSettings reads them back. They are therefore applied on every load,
                ' whatever had been saved in those rows.
                ModSt.SettingsRanges(1, 0).Int = 1
                ModSt.SettingsRanges(1, 1).Int = 3
                .gp = ModSt.RangeFromSettings(ModSt.EnumSettingsRangeFileType.Review)
                .Initialize()
            End With
            '
            '   Init set review range for XP5
            '
            With RangeReviewXP5
                '
                '   Left-over spaghetti
                '
                .ShowBreakdown = True
                .ShowBreakdownFromTo = False
                .ShowBreakdown = True
                .ShowChapters = False
                .ShowChaptersMulti = False
                .RadExBreakdown.Rad.Visible = False
                .RadExBreakdown.But.Enabled = True
                .RadExBreakdown.Lab.Enabled = True
                .ShowXP5 = False
                .Save = True
                ' The same pattern for the row used by the XP5 review range, which also forces the
                ' flag at position 11 to True before that range is read.
                ModSt.SettingsRanges(3, 0).Int = 3
                ModSt.SettingsRanges(3, 1).Int = 1
                ModSt.SettingsRanges(3, 11).Bool = True
                .gp = ModSt.RangeFromSettings(ModSt.EnumSettingsRangeFileType.XP5Review)
                .Initialize()
            End With
        End If
        '
        '   Init text range control
        '
        RangeMain.ChkXP5.Checked = SettingsLocal(0, EnumSettingsLocal.SelectXP5checked).Bool
        ' Loaded is still False at this point, so the UpdateSelect calls inside return at once and
        ' FilesCheckForErrors builds GenerateFiles without showing any message. Only the
        ' visibility of the tags and review ranges is settled here.
        RangeMain_RangeChanged()
        '
        ' Init divider checkboxes
        '
        ChkSetBBowlFlag.Visible = ModCommon.OrgcodexIn(ModCommon.EnumOrgcodex.PH)
        ' Both divider checkboxes restore their saved state even when hidden, and UpdateSettings
        ' saves them back unchanged.
        ChkSetBBowlFlag.Checked = SettingsLocal(0, EnumSettingsLocal.SelectBBowlFlag).Bool
        ChkSetAddSubsFlag.Visible = ModCommon.OrgcodexIn(ModCommon.EnumOrgcodex.AG)
        ChkSetAddSubsFlag.Checked = SettingsLocal(0, EnumSettingsLocal.SelectAddSubsFlag).Bool
        ChkSetAppQues.Visible = ModCommon.OrgcodexIn(ModCommon.EnumOrgcodex.AG)
        '
        '   Init set distribution
        '
        Dim DistributionTypes() As ModQues.EnumQuesRegulationDistributionType
        ' DistributionTypes left as Nothing means no distribution choice. For BBT, BBB, AG, PH and
        ' JBQ the group is hidden and the tags group moves up and grows to fill the tab.
        DistributionTypes = Nothing
        Select Case ModCommon.ModInfo.Orgcodex
            Case ModCommon.EnumOrgcodex.BBT, ModCommon.EnumOrgcodex.BBB, ModCommon.EnumOrgcodex.AG, ModCommon.EnumOrgcodex.PH, ModCommon.EnumOrgcodex.JBQ
                GbxSetDistribution.Visible = False
                GbxSetTags.Top = FlwSet.Top - 4
                GbxSetTags.Height = TabSet.Height - (GbxSetTags.Top * 2)
            Case ModCommon.EnumOrgcodex.UPCJR, ModCommon.EnumOrgcodex.UPCSR
                If (ForceBreakdownMode) Then
                    ' In ForceBreakdownMode UPC gets a one-element array that holds the enum's
                    ' zero value, so exactly one distribution item is listed.
                    ReDim DistributionTypes(0)
                Else
                    DistributionTypes = {ModQues.EnumQuesRegulationDistributionType.None, ModQues.EnumQuesRegulationDistributionType.EvenChapter}
                End If
            Case ModCommon.EnumOrgcodex.AACS
                DistributionTypes = {ModQues.EnumQuesRegulationDistributionType.None, ModQues.EnumQuesRegulationDistributionType.EvenChapter, ModQues.EnumQuesRegulationDistributionType.WeightedChapter}
            Case ModCommon.EnumOrgcodex.BQF
                DistributionTypes = {ModQues.EnumQuesRegulationDistributionType.None, ModQues.EnumQuesRegulationDistributionType.EvenChapter, ModQues.EnumQuesRegulationDistributionType.WeightedChapter, ModQues.EnumQuesRegulationDistributionType.SpecificChapter}
            Case Else
                DistributionTypes = {ModQues.EnumQuesRegulationDistributionType.None, ModQues.EnumQuesRegulationDistributionType.EvenChapter, ModQues.EnumQuesRegulationDistributionType.WeightedChapter}
        End Select
        If (DistributionTypes IsNot Nothing) Then
            With CboExSetDistribution
                For Each DistributionType As ModQues.EnumQuesRegulationDistributionType In DistributionTypes
                    .Cbo.Items.Add(New ComboExItem(DistribtionTypeDescrip(DistributionType), CInt(DistributionType), "", ""))
                Next
                .Visible = True
            End With
            ' The saved type is restored by ItemData. Without SpecificChapter no chapter grid is
            ' needed, so the group shrinks to 42 pixels.
            CboExSetDistribution.SelectedIndexFromItemData(SettingsLocal(0, EnumSettingsLocal.SelectDistributionType).Int)
            If (Array.IndexOf(DistributionTypes, ModQues.EnumQuesRegulationDistributionType.SpecificChapter) = -1) Then GbxSetDistribution.Height = 42
        End If
        '
        '   Possible beta test files
        '
        Select Case ModCommon.ModInfo.Orgcodex
            Case ModCommon.EnumOrgcodex.CMA, ModCommon.EnumOrgcodex.AGPRN
                ' For CMA and AGPRN the notice appears when there is exactly one file and its
                ' edited name contains "PRACTICE" in any case.
                If (PublicFiles.Count = 1) Then
                    Dim Filename As String
                    Filename = ModCommon.FilenameEdit(PublicFiles.Item(0), True)
                    If (Filename.ToUpper.Contains("PRACTICE")) Then
                        LabQuesNotice.Visible = True
                    End If
                End If
            Case ModCommon.EnumOrgcodex.AG
                GbxSetTags.Visible = True
        End Select
        '
        '   Init listviews and filters
        '   Remember to change details in other files for all filters
        '   Files: ListViewEx, FrmSelect, FrmQuesPractice
        '
        Select Case ModCommon.ModInfo.Orgcodex
            ' CMA and AGPRN lay two lists side by side, three in admin mode, each an equal share
            ' of GbxQues with 5-pixel gaps. For example, a group 600 wide with two lists gives
            ' (600 - 3 - 15) / 2 = 291 each. Each list's bottom stops 5 pixels above
            ' LabQuesNotice.
            Case ModCommon.EnumOrgcodex.CMA, ModCommon.EnumOrgcodex.AGPRN
                LabOptionsDifficulty.Text = "Toss-up difficulty:"
                Dim Lsv As ListViewEx
                Dim Ctls As List(Of ListViewEx)
                Ctls = New List(Of ListViewEx)
                Ctls.AddRange(New ListViewEx() {LsvExQues0, LsvExQues1})
                If (AdminMode) Then Ctls.Add(LsvExQues2)
                For I = 0 To Ctls.Count - 1
                    Lsv = Ctls(I)
                    Lsv.Height = LabQuesNotice.Top - Ctls(I).Top - 5
                    Lsv.Width = CInt((GbxQues.Width - 3 - ((Ctls.Count + 1) * 5)) / Ctls.Count)
                    If (I > 0) Then Lsv.Left = Ctls(I - 1).Left + Ctls(I - 1).Width + 5
                    Lsv.Visible = True
                Next I

                QuesSellistCols(LsvExQues0, False, True, True, True, True, True, False, False, False)
                QuesSellistTubo(LsvExQues0, ModQues.EnumQuesTubo.Tossup, False, AdminMode, AdminMode, False, True)

                QuesSellistCols(LsvExQues1, False, True, True, True, True, True, False, False, False)
                QuesSellistTubo(LsvExQues1, ModQues.EnumQuesTubo.Bonus, False, AdminMode, AdminMode, False, True)

                LsvExQues2.Visible = False

                QuesSellistCols(LsvExOptionsDifficulty, False, True, True, False, False, True, False, False, False)
                QuesSellistDifficulty(LsvExOptionsDifficulty, True)

                ' The counts are filled here with an empty where clause. UpdateSelect refills them
                ' later with the current filter in questions mode.
                QuesSellistCounts(PublicFiles.ToArray, LsvExQues0, 0, "")
                QuesSellistCounts(PublicFiles.ToArray, LsvExQues1, 0, "")
                QuesSellistCounts(PublicFiles.ToArray, LsvExOptionsDifficulty, 0, "")
            Case Else
                ' Every other org first stretches all three lists down to 8 pixels above the
                ' bottom of their parent.
                Dim Lsvs() As ListViewEx = {LsvExQues0, LsvExQues1, LsvExQues2}
                For Each Lsv As ListViewEx In Lsvs
                    Dim Ctl As Control
                    Ctl = Lsv
                    Ctl.Height = Lsv.Parent.Height - Lsv.Top - 8
                    Ctl.Visible = True
                Next

                Select Case ModCommon.ModInfo.Orgcodex
                    Case ModCommon.EnumOrgcodex.BBT, ModCommon.EnumOrgcodex.BBB, ModCommon.EnumOrgcodex.UPCJR, ModCommon.EnumOrgcodex.UPCSR
                        ' For BBT, BBB and UPC, lists 1 and 2 stack to the right of list 0. List 1
                        ' is fixed at 120 pixels and list 2 starts 5 pixels below it, growing by
                        ' the height that list 1 gave up, less 1.
                        For I = 1 To 2
                            With Lsvs(I)
                                .Width = GbxQues.Width - LsvExQues1.Left - 5
                                .Height = CInt((Lsvs(0).Height / 2) - 2)
                            End With
                        Next
                        Dim Height As Integer
                        Height = LsvExQues1.Height
                        LsvExQues1.Height = 120
                        LsvExQues2.Location = New Point(LsvExQues1.Left, LsvExQues1.Top + LsvExQues1.Height + 5)
                        LsvExQues2.Height += Height - LsvExQues1.Height - 1
                End Select

                Select Case ModCommon.ModInfo.Orgcodex
                    ' Each org fills its lists with a different mix of points, kind, mods and
                    ' category filters through the QuesSellist helpers.
                    Case ModCommon.EnumOrgcodex.AG
                        QuesSellistCols(LsvExQues0, True, True, True, False, True, True, False, False, False)
                        QuesSellistPoints(LsvExQues0, True, True, False)
                        QuesSellistCols(LsvExQues1, True, True, True, False, True, True, False, False, True)
                        QuesSellistKind(LsvExQues1, ModQues.EnumQuesTubo.Tossup, False, True, True, Nothing, Nothing)
                        QuesSellistCols(LsvExQues2, True, True, True, False, True, True, False, False, True)
                        QuesSellistMods(LsvExQues2, Nothing, True, True)
                    Case ModCommon.EnumOrgcodex.JBQ
                        LsvExQues0.Width -= 25
                        LsvExQues1.Left -= 25
                        LsvExQues1.Width += 25
                        QuesSellistCols(LsvExQues0, True, True, True, False, True, True, False, False, False)
                        QuesSellistPoints(LsvExQues0, True, True, False)
                        QuesSellistCols(LsvExQues1, True, True, True, False, True, True, False, False, False)
                        QuesSellistCategory(LsvExQues1, -1, True, True, False, True, False, False, Nothing)
                    Case ModCommon.EnumOrgcodex.PH
                        QuesSellistCols(LsvExQues0, True, True, True, False, True, True, False, False, False)
                        QuesSellistPoints(LsvExQues0, True, True, False)
                        QuesSellistCols(LsvExQues1, True, True, True, False, True, True, False, False, True)
                        QuesSellistKind(LsvExQues1, ModQues.EnumQuesTubo.Tossup, False, True, True, Nothing, Nothing)
                        QuesSellistCols(LsvExQues2, True, True, True, False, True, True, False, False, True)
                        QuesSellistCategory(LsvExQues2, -1, True, True, False, True, False, False, Nothing)
                    Case ModCommon.EnumOrgcodex.UPCJR, ModCommon.EnumOrgcodex.UPCSR
                        PanOptionsDifficulty.Visible = True
                        QuesSellistCols(LsvExOptionsDifficulty, True, True, True, False, False, True, False, False, False)
                        QuesSellistRating(LsvExOptionsDifficulty, True)
                        ' UPC shows the per-set combo only when it has more than one item.
                        ' RangeMain_RangeChanged runs again here, once the difficulty panel has
                        ' been made visible.
                        CboExSetQuesPer.Visible = (CboExSetQuesPer.Cbo.Items.Count > 1)
                        RangeMain_RangeChanged()
                        QuesSellistCols(LsvExQues0, True, True, True, False, True, True, False, False, False)
                        QuesSellistPoints(LsvExQues0, True, True, False)
                        QuesSellistCols(LsvExQues1, True, True, True, False, True, True, False, False, False)
                        QuesSellistKind(LsvExQues1, ModQues.EnumQuesTubo.Tossup, False, True, True, Nothing, Nothing)
                        QuesSellistCols(LsvExQues2, True, True, True, False, True, True, False, False, False)
                        QuesSellistMods(LsvExQues2, Nothing, True, True)
                    ' AACS, BQF and NAZ use a single list 200 pixels wide. GbxQues is anchored
                    ' left and narrowed to that width plus equal margins; CMA does the same below
                    ' with 250 pixels.
                    Case ModCommon.EnumOrgcodex.AACS, ModCommon.EnumOrgcodex.BQF, ModCommon.EnumOrgcodex.NAZ
                        LsvExQues0.Width = 200
                        GbxQues.Anchor = AnchorStyles.Left
                        GbxQues.Width = LsvExQues0.Width + (LsvExQues0.Left * 2)
                        QuesSellistCols(LsvExQues0, True, True, True, False, True, True, False, False, False)
                        QuesSellistKind(LsvExQues0, ModQues.EnumQuesTubo.Tossup, False, True, True, Nothing, Nothing)
                    Case ModCommon.EnumOrgcodex.FM
                        LsvExQues0.Width = 220
                        QuesSellistCols(LsvExQues0, True, True, True, False, True, True, False, False, False)
                        QuesSellistKind(LsvExQues0, ModQues.EnumQuesTubo.Tossup, False, True, True, Nothing, Nothing)
                        LsvExQues1.Left = LsvExQues0.Left + LsvExQues0.Width + 3
                        LsvExQues1.Width = 220
                        QuesSellistCols(LsvExQues1, True, True, True, False, True, True, False, False, False)
                        QuesSellistMods(LsvExQues1, Nothing, True, True)
                    Case ModCommon.EnumOrgcodex.CMA
                        LsvExQues0.Width = 250
                        GbxQues.Anchor = AnchorStyles.Left
                        GbxQues.Width = LsvExQues0.Width + (LsvExQues0.Left * 2)
                        QuesSellistCols(LsvExQues0, True, True, True, False, True, True, False, False, False)
                        QuesSellistKind(LsvExQues0, ModQues.EnumQuesTubo.Tossup, False, True, True, Nothing, Nothing)
                End Select
                Dim Lsvs2() As System.Windows.Forms.ListView = {LsvExQues0, LsvExQues1, LsvExQues2}
                ' Any list that received no items is hidden, so an org that fills only one or two
                ' lists shows just those.
                For Each Lsv As ListView In Lsvs2 : Lsv.Visible = (Lsv.Items.Count > 0) : Next
                If (Shrink > 0) Then
                    With PanDetails
                        .Width -= Shrink
                        Width -= Shrink
                        CenterToScreen()
                    End With
                End If
        End Select
        '
        '   What do you want to do?
        '
        Select Case SettingsLocal(0, EnumSettingsLocal.SelectOuputMode).Int
            ' The saved mode maps 0 to questions, 2 to official sets and 1 to practice sets. Any
            ' other value leaves every radio unchecked, and UpdateRad then leaves OutputMode as it
            ' is.
            Case 0
                RadSelectQues.Checked = True
            Case 2
                RadSelectSetOfficial.Checked = True
            Case 1
                RadSelectSetPractice.Checked = True
        End Select
        '
        '   Save location, size and column order
        '
        PanDetails.Height = 376
        ' The details panel height is fixed before FrmInit sets the icon, the title and the bar
        ' buttons for this form.
        ModCommon.FrmInit(Me, My.Resources.QuesSelect_16, "Select Questions", PanBar, New Button() {ButExGenerate, ButExClose})
        '
        '   Form initialized
        '
        Loaded = True
        ' Loaded is set just before this point, so this UpdateRad and UpdateSelect pair is the
        ' first pass that actually queries the files.
        UpdateRad()
        UpdateSelect()
    End Sub
    ''' <summary>
    ''' A radio change fires for both the button being cleared and the button being set. Only the
    ''' newly checked button does the work, and only after Load. The tab control is hidden while the
    ''' mode, the tab and the counts change.
    ''' </summary>
    Private Sub RadSelect_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles RadSelectQues.CheckedChanged, RadSelectSetOfficial.CheckedChanged, RadSelectSetPractice.CheckedChanged
        '
        '   Handles just a bunch of questions, official set
        '
        With CType(sender, RadioButton)
            If (.Checked And Loaded) Then
                TabControlDetails.Visible = False
                UpdateRad()
                UpdateSelect()
                TabControlDetails.Visible = True
            End If
        End With
    End Sub
    ''' <summary>
    ''' Runs both from the range event and directly from Load. The distribution handler runs first,
    ''' so a SpecificChapter grid is rebuilt for the new chapters; that handler may call
    ''' UpdateSelect itself, so UpdateSelect can run twice here. FilesCheckForErrors comes last; it
    ''' rebuilds GenerateFiles and can clear the XP5 checkbox.
    ''' </summary>
    Private Sub RangeMain_RangeChanged() Handles RangeMain.RangeChanged
        '
        '   Handles all select changes
        '
        CboExSetDistribution_CboSelectedIndexChanged(Nothing, Nothing)
        '
        '   Show/hide tags nonsense
        '
        Select Case ModCommon.ModInfo.Orgcodex
            Case ModCommon.EnumOrgcodex.AG
                ' For AG, a checked XP5 box hides the tags and the normal review range and shows
                ' the XP5 review range. An unchecked box does the reverse.
                GbxSetTags.Visible = (Not RangeMain.ChkXP5.Checked)
                RangeReview.Visible = (Not RangeMain.ChkXP5.Checked)
                RangeReviewXP5.Visible = RangeMain.ChkXP5.Checked
                If (RangeMain.ChkXP5.Checked) Then
                    RangeReviewXP5.UpdateShow()
                Else
                    RangeReview.UpdateShow()
                End If
            Case Else
                ' Other orgs show the normal review range only when their org allows it and
                ' ForceBreakdownMode is off.
                RangeReview.Visible = (ShowReviewRangeFlag And Not ForceBreakdownMode)
                RangeReviewXP5.Visible = False
                RangeReview.UpdateShow()
        End Select
        UpdateSelect()
        FilesCheckForErrors()
    End Sub
    Private Sub RangeReview_RangeChanged() Handles RangeReview.RangeChanged
        '
        '   Handles review changes
        '
        UpdateSelect()
    End Sub
    Private Sub ChkOptionsNewOnly_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles ChkOptionsNewOnly.CheckedChanged
        '
        '   Handles new only click
        '
        UpdateSelect()
    End Sub
    Private Sub ChkOptionsTournamentMix_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs)
        '
        '   Handles tournament mix click
        '
        UpdateSelect()
    End Sub
    Private Sub ChkOptionsClub150forQFTVs_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles ChkOptionsClub150forQFTVs.CheckedChanged
        '
        '   Handles club 150 click
        '
        UpdateSelect()
    End Sub
    Private Sub ChkOptionsClub300forQFTVs_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles ChkOptionsClub300forQFTVs.CheckedChanged
        '
        '   Handles club 300 click
        '
        UpdateSelect()
    End Sub
    ''' <summary>
    ''' Unchecking the last difficulty item skips UpdateSelect, so the counts still show the
    ''' previous filter until another change.
    ''' </summary>
    Private Sub LsvExOptionsDifficulty_ItemChecked(ByVal sender As Object, ByVal e As ItemCheckedEventArgs) Handles LsvExOptionsDifficulty.ItemChecked
        '
        '   Handles difficulty click
        '
        If (LsvExOptionsDifficulty.CheckedItems.Count > 0) Then UpdateSelect()
    End Sub
    Private Sub CboExSetReviewMax_CboSelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles CboExSetReviewMax.CboSelectedIndexChanged
        '
        '   Handles set review max event
        '
        UpdateSelect()
    End Sub
    ''' <summary>
    ''' Checking is refused when QuesFileOfficial does not exist. The forced uncheck raises this
    ''' handler again, but with Checked False it does nothing.
    ''' </summary>
    Private Sub ChkSetAppQues_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles ChkSetAppQues.CheckedChanged
        Dim Fi As System.IO.FileInfo
        Fi = New System.IO.FileInfo(QuesFileOfficial)
        If (Not Fi.Exists) Then
            If (ChkSetAppQues.Checked) Then
                ChkSetAppQues.Checked = False
                MessageBox.Show("Application question file not found. Cannot select this option.", ModCommon.ProgTitle, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Returns early while no distribution item is selected, which covers orgs whose combo is
    ''' empty. For SpecificChapter it rebuilds the grid with one row per chapter of the main range.
    ''' Each row holds the chapter's question count summed over all files, and its Tag holds the
    ''' chapter index that UpdateSelect and generation read later.
    ''' </summary>
    Private Sub CboExSetDistribution_CboSelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles CboExSetDistribution.CboSelectedIndexChanged
        '
        '   Hides/shows specific distribution grid
        '
        If (CboExSetDistribution.Cbo.SelectedItem Is Nothing) Then Exit Sub
        Dim CboEx As ComboExItem = CType(CboExSetDistribution.Cbo.SelectedItem, ComboExItem)
        Dim DistributionType As ModQues.EnumQuesRegulationDistributionType = CType(CboEx.ItemData, ModQues.EnumQuesRegulationDistributionType)
        Select Case DistributionType
            Case ModQues.EnumQuesRegulationDistributionType.None, ModQues.EnumQuesRegulationDistributionType.EvenChapter, ModQues.EnumQuesRegulationDistributionType.WeightedChapter
                UpdateSelect()
            Case ModQues.EnumQuesRegulationDistributionType.SpecificChapter
                Dim Chapterxs As Integer()
                UpdateCursor(True, Cursors.WaitCursor)
                GrdSetDistribution.Rows.Clear()
                Chapterxs = RangeChapterxs(RangeMain.gp)
                For Each Chapterx As Integer In Chapterxs
                    Dim SelectSql As String
                    Dim Count As Integer
                    ' A one-chapter Chapters range is turned into SQL on QuesRefx, so each file's
                    ' count covers just that chapter.
                    SelectSql = RangeSql(New StructRange() With {.Type = EnumRangeType.Chapters, .Chapters = Chapterx.ToString}, "QuesRefx", True, False, False)
                    Count = 0
                    For Each Filename As String In PublicFiles
                        Count += QuesFileToCount(Filename, SelectSql)
                    Next
                    GrdSetDistribution.Rows.Add()
                    Dim Row As DataGridViewRow
                    Row = GrdSetDistribution.Rows(GrdSetDistribution.Rows.Count - 1)
                    With Row
                        .Cells(GrdColNameChapter).Value = ModSt.TextData.Chapters(Chapterx).Mini
                        .Cells(GrdColNameQues).Value = Count.ToString
                        .Tag = Chapterx.ToString
                    End With
                Next
                UpdateCursor(True, Cursors.Default)
        End Select
        ' The grid is shown only for SpecificChapter. The other types have already called
        ' UpdateSelect in their own branch.
        GrdSetDistribution.Visible = (DistributionType = EnumQuesRegulationDistributionType.SpecificChapter)
    End Sub
    ''' <summary>
    ''' The checks happen elsewhere. UpdateSelect turns Pick text into numbers through Val and
    ''' builds the range from chapters with a positive pick. The total is compared with the set size
    ''' only when Generate is clicked.
    ''' </summary>
    Private Sub GrdSetDistribution_CellValueChanged(ByVal sender As Object, ByVal e As DataGridViewCellEventArgs) Handles GrdSetDistribution.CellValueChanged
        '
        '   Check to make sure value is less than the number of questions in the chapter
        '
        UpdateSelect()
    End Sub
    Private Sub LsvExQuesFilter_ItemChecked(sender As Object, e As EventArgs) Handles LsvExQues0.ItemChecked, LsvExQues1.ItemChecked, LsvExQues2.ItemChecked
        '
        '   Handles note click by user
        '
        Dim Lsv As ListViewEx
        Lsv = CType(sender, ListViewEx)
        UpdateSelect()
    End Sub
    ''' <summary>
    ''' The message depends on FiAgXP5, created at load. FileInfo caches Exists after its first
    ''' read, so a file added while the form is open can still be reported as missing.
    ''' </summary>
    Private Sub LabAgXP5_Click(ByVal sender As Object, ByVal e As EventArgs) Handles LabAgXP5.Click
        '
        '   Handle XP5 file click
        '
        Dim Msg As String
        Msg = String.Empty
        If (FiAgXP5.Exists = False) Then
            Msg = "The XP5 file can be found in the Basic5 and Study Guide Plus packages. " & _
"Follow the instructions found on the first window of Question-Pro to load the file properly. " & _
"This file must be present in order to generate official sets for the XP5 division. " & _
"The Basic5 or Study Guid Plus can be purchased separately from MyHealthyChurch.com"
        Else
            Msg = "The XP5 file is loaded and ready to go! In order to generate official sets for XP5, " & _
"you must select an XP5 breakdown from the Breakdown list in the Range box."
        End If
        MessageBox.Show(Msg, ModCommon.ProgTitle, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
    End Sub
    ''' <summary>
    ''' Shows the totals form for the cached SelectSqlAll with PublicSetFlag False. The default form
    ''' instance is disposed afterwards, so the next click gets a new one.
    ''' </summary>
    Private Sub LnkAvailable_LinkClicked(ByVal sender As Object, ByVal e As LinkLabelLinkClickedEventArgs) Handles LnkAvailable.LinkClicked
        '
        '   How many matches
        '
        With FrmQuesTotals
            .PublicFiles = PublicFiles
            .PublicSql = SelectSqlAll
            .PublicSetFlag = False
            .ShowDialog()
            .Dispose()
        End With
    End Sub
    Private Sub ButQuesTextFilterUpdate_Click(sender As Object, e As EventArgs) Handles ButQuesTextFilterUpdate.Click
        '
        '   Handles question filter update
        '
        UpdateSelect()
    End Sub
    Private Sub ButExGenerate_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ButExGenerate.Click
        '
        '   Local variables
        '
        Dim NFound As Integer
        Dim NSet As Integer
        Dim NSetQuesPer As Integer
        Dim NReviewMax As Integer
        Dim NTotal As Integer
        Dim Parameters As String
        Dim SetInfos() As ModQues.StructQuesSetInfo
        Dim Qds() As ModQues.StructQuesQd
        '
        '   Update settings
        '
        UpdateSettings()
        ' UpdateSettings has already copied the controls into SettingsLocal. Adding the XP5 state
        ' and writing the file before any check means the choices persist even if generation is
        ' then refused or cancelled.
        SettingsLocal(0, EnumSettingsLocal.SelectXP5checked).Bool = RangeMain.ChkXP5.Checked
        SettingsSave(0, SettingsLocalFile, SettingsLocal)
        '
        '   Make sure of sure for set pick
        '
        If (SettingsLocal(0, EnumSettingsLocal.SelectReviews).Int > 0) Then
            ' The overlap check runs only when reviews are requested, and never for JBQ.
            Select Case ModCommon.ModInfo.Orgcodex
                Case ModCommon.EnumOrgcodex.JBQ
                Case Else
                    Dim ReviewChapterxs() As Integer
                    ' ReviewChapterxs holds the chapter indexes of the review range captured by the
                    ' last UpdateSelect. Any chapter that is also in the main range blocks
                    ' generation until one of the two changes.
                    ReviewChapterxs = RangeChapterxs(SelectRangeReview)
                    ' A Nothing result from RangeChapterxs skips the check. Otherwise every review
                    ' chapter is looked up among the chapters of RangeMain.gp, and the full names
                    ' of those found are listed in the message.
                    If (ReviewChapterxs IsNot Nothing) Then
                        Dim Overlaps As List(Of String)
                        Overlaps = New List(Of String)
                        Dim Existing() As Integer
                        Existing = RangeChapterxs(RangeMain.gp)
                        For Each ReviewChapterx As Integer In ReviewChapterxs
                            If (Array.IndexOf(Of Integer)(Existing, ReviewChapterx) >= 0) Then
                                Overlaps.Add(TextData.Chapters(ReviewChapterx).Full)
                            End If
                        Next
                        If (Overlaps.Count > 0) Then
                            Dim Msg As String
                            Msg = "There is overlap between the text range you have set for review and the " & _
"main text range. You must correct this before you can continue, or set review to 0. " & _
"Overlapped chapters are:" & vbCrLf & vbCrLf & Join(Overlaps.ToArray, vbCrLf)
                            MessageBox.Show(Msg, ModCommon.ProgTitle, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                            Exit Sub
                        End If
                    End If
            End Select
        End If
        '
        '   Begin
        '
        UpdateCursor(True, Cursors.WaitCursor)
        ' From here on, every exit path disposes FrmProgress and restores the default cursor,
        ' including the two early returns in the set branch.
        With FrmProgress
            .PublicMessage = ModCommon.EnumMessage.Working
            .Owner = Me
            .Show()
            .Refresh()
        End With
        '
        '   Get parameters for use in set
        '
        Parameters = RangeDescrip(SelectRangeMain, ModSt.EnumRefStyle.Mini, True, True).Replace("-", "–")
        '
        '   Run query to find matches
        '   Which depends on output mode
        '   For Question results output mode, look for the filter NFound
        '       which is also useful for tossup/reviews
        '
        SetInfos = Nothing
        Qds = Nothing
        Select Case OutputMode
            ' The random flag wins. Without it JBQ keeps the natural order and all other orgs sort
            ' chronologically.
            Case ModQues.EnumQuesOutputMode.Questions
                Dim Order As ModCommon.EnumSortOrder
                If (SettingsLocal(0, EnumSettingsLocal.SelectRandomFlag).Bool) Then
                    Order = ModCommon.EnumSortOrder.Random
                Else
                    Select Case ModCommon.ModInfo.Orgcodex
                        Case ModCommon.EnumOrgcodex.JBQ
                            Order = ModCommon.EnumSortOrder.None
                        Case Else
                            Order = ModCommon.EnumSortOrder.Chrono
                    End Select
                End If
                ' OutputQuestions returns Nothing when nothing matches or when the user cancels a
                ' short result. Qds then stays Nothing and the output step below is skipped.
                Qds = OutputQuestions(SettingsLocal(0, EnumSettingsLocal.SelectQuesMax).Int, Order, True, NFound)
            Case ModQues.EnumQuesOutputMode.SetPractice, ModQues.EnumQuesOutputMode.SetRegulation
                ' FilesCheckForErrors rebuilds GenerateFiles for this run. A True result, which
                ' only AG XP5 problems produce, stops generation.
                If (FilesCheckForErrors()) Then
                    FrmProgress.Dispose()
                    UpdateCursor(True, Cursors.Default)
                    Exit Sub
                End If
                Dim SetType As ModQuesRegulation.EnumRegulationSetType
                ' The set type comes from the selected per-set item's ItemData. When the
                ' regulation table gives 0 questions per set, the count comes from the item's Tag,
                ' which only BQF items carry; the BQF item "40" then yields 40.
                SetType = CType(CType(CboExSetQuesPer.Cbo.SelectedItem, ComboExItem).ItemData, ModQuesRegulation.EnumRegulationSetType)
                NSetQuesPer = ModQuesRegulation.QuesRegulationSetTypeQuesPer(SetType)
                If (NSetQuesPer = 0) Then NSetQuesPer = CInt(Val(CType(CboExSetQuesPer.Cbo.SelectedItem, ComboExItem).Tag))
                NSet = SettingsLocal(0, EnumSettingsLocal.SelectSetMax).Int
                Dim QuesBufferPer As Integer
                ' QuesBufferPer equals the per-set count, except for BBT and BBB in the INT2 or
                ' INT3 division, where it is 15. It is used only for the SpecificChapter total
                ' check.
                QuesBufferPer = NSetQuesPer
                Select Case ModCommon.ModInfo.Orgcodex
                    Case ModCommon.EnumOrgcodex.BBT, ModCommon.EnumOrgcodex.BBB
                        If (ModCommon.DivisionFromString(ModSettings.SettingsGlobal(0, EnumSettingsGlobal.Division).Str) = EnumDivision.INT2 Or ModCommon.DivisionFromString(ModSettings.SettingsGlobal(0, EnumSettingsGlobal.Division).Str) = EnumDivision.INT3) Then QuesBufferPer = 15
                End Select
                Dim SelectForSet(,) As Integer
                Select Case ModCommon.ModInfo.Orgcodex
                    Case ModCommon.EnumOrgcodex.JBQ
                        'nop
                    Case Else
                        ' Reviews stay 0 when the main range is the whole text, and for JBQ, whose
                        ' branch is empty. BQF turns its percentage into a count rounded by CInt,
                        ' for example 25% of 25 gives 6.25 and so 6; other orgs use the saved
                        ' value as a count.
                        If (Not ModSt.RangeWholeText(RangeMain.gp)) Then
                            Select Case ModCommon.ModInfo.Orgcodex
                                Case ModCommon.EnumOrgcodex.BQF
                                    NReviewMax = CInt((SettingsLocal(0, EnumSettingsLocal.SelectReviews).Int / 100) * NSetQuesPer)
                                Case Else
                                    NReviewMax = SettingsLocal(0, EnumSettingsLocal.SelectReviews).Int
                            End Select
                        End If
                        ' Sized by set count and chapter upper bound. Sets run from 1, so row 0 is
                        ' never written. The array is filled only for SpecificChapter and
                        ' otherwise stays all zeros, yet it is still passed as
                        ' SpecificChapterxLimit; for JBQ it stays Nothing.
                        ReDim SelectForSet(SettingsLocal(0, EnumSettingsLocal.SelectSetMax).Int, TextData.Chapters.GetUpperBound(0))
                        Select Case SettingsLocal(0, EnumSettingsLocal.SelectDistributionType).Int
                            Case ModQues.EnumQuesRegulationDistributionType.SpecificChapter
                                Dim Row As DataGridViewRow
                                ' Each row with a positive Pick gives that number to every set for
                                ' that chapter. NTotal adds each pick once per chapter, not once
                                ' per set, because it is compared with a single set's size.
                                For Each Row In GrdSetDistribution.Rows
                                    Dim Nques As Integer
                                    Nques = CInt(Row.Cells(GrdColNamePick).Value)
                                    If (Nques > 0) Then
                                        Dim Chapterx As Integer
                                        Chapterx = CInt(Val(Row.Tag))
                                        For Nbr As Integer = 1 To NSet
                                            SelectForSet(Nbr, Chapterx) = Nques
                                        Next
                                        '
                                        '   Increment total number of questions
                                        '
                                        NTotal += Nques
                                    End If
                                Next
                                ' The picks must add up exactly to the set size minus the reviews.
                                ' For example, 20 per set with 4 reviews needs picks totalling 16;
                                ' any other total aborts with an explanation.
                                If (NTotal <> QuesBufferPer - NReviewMax) Then
                                    MessageBox.Show("You have specified " & NTotal.ToString & " questions, but you need a total of " & (QuesBufferPer - NReviewMax).ToString & " questions. (" & QuesBufferPer.ToString & " per " & OrgcodexVerbiage(EnumVerbiage.RoundSetQuiz).ToLower & " minus " & NReviewMax.ToString & " review)", ModCommon.ProgTitle, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                                    FrmProgress.Dispose()
                                    UpdateCursor(True, Cursors.Default)
                                    Exit Sub
                                End If
                        End Select
                End Select
                '
                '   Set up for set generation
                '
                With QuesRegulation
                    ' QuesRegulation was rebuilt by the last UpdateSelect with the option flags.
                    ' Here the set fields are laid on top, starting with set numbers 1 through
                    ' NSet.
                    .Setxs = New List(Of Integer)
                    For I = 1 To NSet
                        .Setxs.Add(I)
                    Next
                    .SetType = SetType
                    .SetDescrip = CType(CboExSetQuesPer.Cbo.SelectedItem, ComboExItem).Text
                    .SetQuesPer = NSetQuesPer
                    .SetQuesPerText = CboExSetQuesPer.Cbo.Text
                    .BBowlFlag = SettingsLocal(0, EnumSettingsLocal.SelectBBowlFlag).Bool
                    .AppQuesFlag = ChkSetAppQues.Checked
                    .XP5Flag = RangeMain.gp.XP5Flag
                    .XP5Filex = Xp5Filex
                    .AddSubsFlag = ChkSetAddSubsFlag.Checked
                    .DistributionType = CType(SettingsLocal(0, EnumSettingsLocal.SelectDistributionType).Int, ModQues.EnumQuesRegulationDistributionType)
                    .SpecificChapterxLimit = SelectForSet
                    .Range = SelectRangeMain
                    .RangeReview = SelectRangeReview
                    .SelectBlanks = SettingsLocal(0, EnumSettingsLocal.SelectBlanks).Int
                    .SelectReviews = NReviewMax
                    ' For the orgs not listed, a main range that starts at reference 1 gets no
                    ' reviews. This matches UpdateSelect, which builds no derived review range in
                    ' that case.
                    Select Case ModCommon.ModInfo.Orgcodex
                        Case ModCommon.EnumOrgcodex.AGPRN, ModCommon.EnumOrgcodex.AACS, ModCommon.EnumOrgcodex.BQF, ModCommon.EnumOrgcodex.FM, ModCommon.EnumOrgcodex.NAZ
                            'nop
                        Case Else
                            Dim Chapterxs() As Integer
                            Chapterxs = ModSt.RangeRefxs(SelectRangeMain, False)
                            If (Chapterxs IsNot Nothing) Then
                                If (Chapterxs(0) = 1) Then .SelectReviews = 0
                            End If
                    End Select
                    ' UpdateTags returns Nothing unless the org is AG and some tag row has a Min
                    ' or a Max.
                    .TagInfos = UpdateTags()
                    Select Case ModCommon.ModInfo.Orgcodex
                        Case ModCommon.EnumOrgcodex.BQF
                            ' Parameters holds the short range description with hyphens turned
                            ' into en dashes. BQF adds the distribution name so that it appears in
                            ' the printed parameters.
                            Parameters &= " | Distribution: " & DistribtionTypeDescrip(QuesRegulation.DistributionType)
                    End Select
                End With
                '
                '   2023-03-12 : JBQ Not a set type
                '
                Select Case ModCommon.ModInfo.Orgcodex
                    Case ModCommon.EnumOrgcodex.JBQ
                        ' JBQ does not go through QuesRegulationGen. It uses only the first file
                        ' and the combined SQL.
                        Qds = QuesRegulation_JBQ(PublicFiles(0), SelectSqlAll, NFound, QuesRegulation)
                    Case Else
                        Dim Size As String
                        Dim SelectReview As String
                        Size = String.Empty
                        SelectReview = String.Empty
                        Select Case ModCommon.ModInfo.Orgcodex
                            ' AG passes the main-only SQL, plus the separate review SQL when
                            ' reviews remain. Every other org passes the combined SQL with an
                            ' empty review string. In all cases the files come from GenerateFiles,
                            ' not PublicFiles.
                            Case ModCommon.EnumOrgcodex.AG
                                Size = SelectSqlMain
                                If (QuesRegulation.SelectReviews > 0) Then SelectReview = SelectSqlReview
                            Case Else
                                Size = SelectSqlAll
                        End Select
                        Qds = ModQuesRegulation.QuesRegulationGen(OutputMode, GenerateFiles.ToArray, Size, SelectReview, QuesRegulation, NFound, SetInfos)
                End Select
        End Select
        '
        '   Another pass for tossup or reviews
        '
        If (Qds IsNot Nothing) Then
            ' A Qds of Nothing means nothing was produced or the user cancelled. Only the cleanup
            ' at the end runs then.
            Select Case OutputMode
                Case ModQues.EnumQuesOutputMode.Questions
                    UpdateMessage(True, Qds.Length.ToString & " questions picked from " & NFound.ToString & " matches. ", True)
                Case ModQues.EnumQuesOutputMode.SetPractice, ModQues.EnumQuesOutputMode.SetRegulation
                    UpdateMessage(True, "Sets generated: " & NFound.ToString, True)
                Case ModQues.EnumQuesOutputMode.SetPreset
                    UpdateMessage(True, "Set generated.", True)
            End Select
            '
            '   Create generic qi
            '   Question order information
            '   Note settings:
            '       Instructor wants no book in print
            '       Instructor wants chapter ref in print
            '       Instructor wants one bonus line
            '       Instructor wants answer in print
            '
            Dim Qi As ModQues.StructQuesQi
            ' Qi starts from PublicQis(0) and gets the totals of this run. SetInfos is sized NSet
            ' + 1 because sets are numbered from 1.
            Qi = PublicQis(0)
            With Qi
                .Descrip = "Question-Pro Generated"
                .QuesMax = Qds.Length
                .SetMax = NSet
                .SetQuesPer = NSetQuesPer
                '
                '   Set information
                '
                ReDim .SetInfos(NSet)
                ' In questions mode NSet is 0, so this loop is skipped and SetInfos has one
                ' element. SelectFromQds sets every Setx to 0, so the counting loop below puts all
                ' picked questions into that element.
                For Nbr = 1 To NSet
                    .SetInfos(Nbr).Count = 0
                    .SetInfos(Nbr).Key = Nbr
                    If (QuesRegulation.SubHeadings IsNot Nothing) Then .SetInfos(Nbr).Subheading = QuesRegulation.SubHeadings(Nbr)
                    ' The author is the first file's name when PublicQis holds exactly one entry;
                    ' otherwise it is "Misc".
                    If (PublicQis.Count = 1) Then
                        Dim Fi As System.IO.FileInfo
                        Fi = New System.IO.FileInfo(PublicFiles.Item(0))
                        .SetInfos(Nbr).Author = Fi.Name
                    Else
                        .SetInfos(Nbr).Author = "Misc"
                    End If
                Next
                ' Each Qd's Setx is used as a position in SetInfos, so it must lie between 0 and
                ' NSet.
                For Each Qd As ModQues.StructQuesQd In Qds
                    .SetInfos(Qd.Setx).Count += 1
                Next
            End With
            Dim FormatSettings As ModQues.StructQuesFormatSettings
            FormatSettings = Nothing
            ' A heading typed by the user wins. A blank box falls back to SetHeading.
            If (TxtSetHeading.Text <> "") Then
                FormatSettings.Heading = TxtSetHeading.Text
            Else
                FormatSettings.Heading = SetHeading()
            End If
            Select Case ModCommon.ModInfo.Orgcodex
                Case ModCommon.EnumOrgcodex.PH
                    FormatSettings.BBowlFlag = SettingsLocal(0, EnumSettingsLocal.SelectBBowlFlag).Bool
            End Select
            FormatSettings.Parameters = Parameters
            FormatSettings.SetInfo = SetInfos
            ' Column layout is used only for JBQ and only when there is a per-set size. That size
            ' is 0 in questions mode.
            FormatSettings.UseColumns = OrgcodexIn(ModCommon.EnumOrgcodex.JBQ) And Qi.SetQuesPer > 0
            FormatSettings.Qi = Qi
            FormatSettings.Filenames = New List(Of String)
            For Each Filename As String In PublicFiles
                Dim Fi As System.IO.FileInfo
                Fi = New System.IO.FileInfo(Filename)
                FormatSettings.Filenames.Add(Fi.Name)
            Next
            '
            '   Send to output form
            '
            With FrmQuesOutput
                ' The output mode sent on is the saved integer, which UpdateSettings took from
                ' OutputMode.
                .PublicQuesRegulation = QuesRegulation
                .PublicOutputMode = CType(SettingsLocal(0, EnumSettingsLocal.SelectOuputMode).Int, ModQues.EnumQuesOutputMode)
                .PublicFormatSettings = FormatSettings
                .PublicFiles = PublicFiles
                .PublicQi = Qi
                .PublicQds = Qds
                .PublicRange = RangeMain.gp
                .PublicDistributionType = CType(SettingsLocal(0, EnumSettingsLocal.SelectDistributionType).Int, ModQues.EnumQuesRegulationDistributionType)
                .ShowDialog()
                ' After real output, the status of the chosen questions is changed in every file.
                ' JBQ does this only in mode 0 and passes different flags.
                If (.PublicOutputted) Then
                    Select Case ModCommon.ModInfo.Orgcodex
                        Case ModCommon.EnumOrgcodex.JBQ
                            If (SettingsLocal(0, EnumSettingsLocal.SelectOuputMode).Int = 0) Then QuesStatusChange(PublicFiles.ToArray, False, False, True, 0, Qds.Length - 1, Qds)
                        Case Else
                            QuesStatusChange(PublicFiles.ToArray, True, True, True, 0, Qds.Length - 1, Qds)
                    End Select
                End If
                ' The Qpro action sets the caller's refresh flag. The Quiz action opens the quiz
                ' form with the output form's format settings, which are read before that form is
                ' disposed.
                Select Case .PublicOutputAction
                    Case ModQues.EnumQuesOutput.Qpro
                        PublicRefreshFlag = True
                    Case ModQues.EnumQuesOutput.Quiz
                        With FrmQuiz
                            .PublicQuesFormatSettings = FrmQuesOutput.PublicFormatSettings
                            .PublicQi = Qi
                            .PublicQds = Qds
                            .ShowDialog()
                            .Dispose()
                        End With
                End Select
                .Dispose()
            End With
            ' UpdateSelect runs again so the available counts reflect the files after output and
            ' status changes.
            UpdateSelect()
        End If
        FrmProgress.Dispose()
        UpdateCursor(True, Cursors.Default)
    End Sub
    '
    '   Form functions
    '
    Private Function OutputQuestions(ByVal SelectMax As Integer, ByVal Sortorder As ModCommon.EnumSortOrder, ByVal Showprogress As Boolean, ByRef NFound As Integer) As ModQues.StructQuesQd()
        '
        '   Output questions if set is not specified
        '
        Dim Qds As ModQues.StructQuesQd()
        Qds = Nothing
        '
        '   Look for questions which match filter(s) (BiblePref will not allow repeats)
        '
        Dim Qds2() As ModQues.StructQuesQd
        ' Matches are gathered across all files with SelectSqlAll and the XP5 flag of
        ' RangeMain.gp, in the requested order. Nothing means no match at all.
        Qds2 = QuesRangeToQd(PublicFiles.ToArray, SelectSqlAll, RangeMain.gp.XP5Flag, Sortorder, Showprogress)
        If (Qds2 Is Nothing) Then
            MessageBox.Show("No questions were found which match that criteria. Change the criteria and try again.", ModCommon.ProgTitle, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        Else
            '
            '   Change character sets for office files
            '
            NFound = Qds2.Length
            If (Showprogress) Then UpdateMessage(True, EnumMessage.ReFormatting, False)
            '
            '   Select questions with BiblePref restrictions
            '
            Dim Qds2s As List(Of ModQues.StructQuesQd)
            ' SelectFromQds keeps at most SelectMax of the matches. Array.Sort then orders that
            ' subset with a comparer built from the same sort order.
            Qds2s = SelectFromQds(Qds2, SelectMax)
            Qds = Qds2s.ToArray
            Array.Sort(Qds, New ModQues.IComparerSortQuesQd(Sortorder))
            ' When fewer than SelectMax are kept, Cancel drops the whole result and OK keeps the
            ' shorter list.
            If (Qds.Length < SelectMax) Then
                If (MessageBox.Show("Only " & Qds.Length.ToString & " questions matched your search criteria.  Click OK to generate only those questions, or CANCEL to revise your search criteria.", ModCommon.ProgTitle, MessageBoxButtons.OKCancel, MessageBoxIcon.Information) = DialogResult.Cancel) Then
                    Qds = Nothing
                End If
            End If
            UpdateProgress(True, 0, 0, "")
            UpdateMessage(True, EnumMessage.Clear, False)
        End If
        ' The result is Nothing after no match or after a cancel, and the caller skips output in
        ' both cases.
        OutputQuestions = Qds
    End Function
    ''' <summary>
    ''' Walks Qds in the given order and keeps each one until SelectMax are kept. With unique refs
    ''' on, except for JBQ, a Qd is skipped when its low or high reference was used by a kept one.
    ''' Only the ends are recorded: after keeping 10-12, a Qd at 12 is skipped but one at 11 passes.
    ''' A SelectMax of 0 or less never equals the count, so every eligible Qd is kept.
    ''' </summary>
    Private Function SelectFromQds(ByVal Qds As ModQues.StructQuesQd(), ByVal SelectMax As Integer) As List(Of ModQues.StructQuesQd)
        '
        '   Select from qds for use as bible bowl
        '   Fill directly into qi
        '
        Dim Result As List(Of ModQues.StructQuesQd)
        Dim RefxsUsed As List(Of Integer)
        Result = New List(Of ModQues.StructQuesQd)
        RefxsUsed = New List(Of Integer)
        For Each Qd As ModQues.StructQuesQd In Qds
            Dim OkayFlag As Boolean
            OkayFlag = True
            '
            '   Unique references only
            '
            Select Case ModCommon.ModInfo.Orgcodex
                Case ModCommon.EnumOrgcodex.JBQ
                    'nop
                Case Else
                    If (SettingsLocal(0, EnumSettingsLocal.SelectUniqueRefsFlag).Bool) Then
                        If (RefxsUsed.Contains(Qd.RefxLow) Or RefxsUsed.Contains(Qd.RefxHigh)) Then OkayFlag = False
                    End If
            End Select
            If (OkayFlag) Then
                '
                '   Add this question
                '
                UpdateProgress(True, Result.Count, SelectMax, "")
                ' Set and number are reset, and each kept Qd gets a random Sort value from
                ' RandomGet(0, 10000).
                Qd.Setx = 0
                Qd.Nbr = 0
                Qd.Sort = RandomGet(0, 10000)
                Result.Add(Qd)
                RefxsUsed.Add(Qd.RefxLow)
                If (Qd.RefxLow <> Qd.RefxHigh) Then RefxsUsed.Add(Qd.RefxHigh)
                If (Result.Count = SelectMax) Then Exit For
            End If
        Next
        Return Result
    End Function
    ''' <summary>
    ''' Tries to join Qd with a second segment of the same category. It takes the category's listid,
    ''' gets the matching segments and reads two-word entries for Qd's answer word within Range in
    ''' random order. The first unused segment whose WordxKey equals an entry's XWordxKey is joined
    ''' onto the question and the answer. UsedRefxs and UsedKeys grow only on success; the result is
    ''' Nothing when there is no pair.
    ''' </summary>
    Private Function SelectFromSegsFilterForTwoword(ByVal Segs() As ModQues.StructQuesSeg, ByVal Range As ModSt.StructRange, ByVal Category As ModQues.EnumQuesCategoryBBX, ByVal Qd As ModQues.StructQuesQd, ByRef UsedRefxs As List(Of Integer), ByRef UsedKeys As List(Of Integer)) As ModQues.StructQuesQd
        '
        '   Varibles
        '
        Dim WordxQd As Integer
        Dim TwordSelected As ModSt.StructEntry
        Dim Twords As ModSt.StructEntry()
        Dim Keys As List(Of ModQues.StructQuesSeg)
        Dim ListidCategory As ModSt.EnumListid
        Dim Qd2 As ModQues.StructQuesQd
        Dim Found As Boolean
        '
        '   Get segs which match category
        '   Init
        '
        Qd2 = Nothing
        ListidCategory = ModQues.QuesCategoryListid(ModQues.EnumQuesKindBBX.BoCategory, Category)
        Keys = SelectFromSegsFilterForListid(Segs, ListidCategory, "")
        If (Keys.Count > 0) Then
            ' The answer is turned into a word index, so the two-word lookup starts from that
            ' word.
            WordxQd = ModSt.WordWordx(Qd.Answer)
            '
            '   Get any words (not copiers) which match category answer in line and range
            '
            Twords = ModSt.TwowordDbread(Range, {ListidCategory}, WordxQd, -1, ModCommon.EnumSortOrder.Random)
            If (Twords IsNot Nothing) Then
                '
                '   Look for two-lines which match
                '
                For Each TwordSelected In Twords
                    For Each QsSeg In Keys
                        If (Not UsedKeys.Contains(QsSeg.Key) And QsSeg.WordxKey = TwordSelected.XWordxKey) Then
                            '
                            '   Found it! Stop right there
                            '
                            Qd2 = Qd
                            With Qd2
                                .Question += " AND, " & QsSeg.Question
                                ' The joined answer has two lines, "--first [ref]" and "--second
                                ' [ref]". Each reference comes from its own part: Qd's low
                                ' reference and the segment's location.
                                .Answer = "--" & .Answer & " [" & ModSt.TextData.Verses(Qd.RefxLow).Ref & "]"
                                .Answer += vbLf & "--" & QsSeg.Answer & " [" & ModSt.TextData.Verses(QsSeg.Location.Refx).Ref & "]"
                            End With
                            UsedRefxs.Add(QsSeg.Location.Refx)
                            UsedKeys.Add(QsSeg.Key)
                            Found = True
                            Exit For
                        End If
                    Next
                    ' Found stops the outer loop once the inner loop has paired a segment, so at
                    ' most one segment is joined.
                    If (Found) Then Exit For
                Next
            End If
        End If
        Return Qd2
    End Function
    ''' <summary>
    ''' Filters segments by listid. Pref needs an answer exactly equal to SelectTarget. Keyword and
    ''' Synonym compare Keywordx with the listid. BeginWith, EndWith and Contain accept single words
    ''' only: with EndWith "eth", "goeth" passes and "he goeth" fails on its space. Any other listid
    ''' needs membership in Listids, and every case except Pref rejects common words. Segs of
    ''' Nothing gives an empty list.
    ''' </summary>
    Public Function SelectFromSegsFilterForListid(ByVal Segs() As ModQues.StructQuesSeg, ByVal SelectListid As ModSt.EnumListid, Optional ByVal SelectTarget As String = "") As List(Of ModQues.StructQuesSeg)
        '
        '   Hardhat
        '   Filter segment sort by BibleWord dictionary listid
        '   Default will return empty list
        '   SelectListid validation is done here instead of up the food chain
        '
        Dim Result As List(Of ModQues.StructQuesSeg)
        Result = New List(Of ModQues.StructQuesSeg)
        If (Segs IsNot Nothing) Then
            For Each Seg As ModQues.StructQuesSeg In Segs
                Dim Okay As Boolean
                Okay = False
                Select Case SelectListid
                    Case ModSt.EnumListid.Pref
                        If (Seg.Answer = SelectTarget) Then Okay = True
                    Case ModSt.EnumListid.Keyword, ModSt.EnumListid.Synonym
                        If (Seg.Keywordx = SelectListid And Not ModCommon.IsCommonWord(Seg.Answer)) Then Okay = True
                    Case ModSt.EnumListid.BeginWith
                        If (Seg.Answer.StartsWith(SelectTarget) And Not Seg.Answer.Contains(" ") And Not ModCommon.IsCommonWord(Seg.Answer)) Then Okay = True
                    Case ModSt.EnumListid.EndWith
                        If (Seg.Answer.EndsWith(SelectTarget) And Not Seg.Answer.Contains(" ") And Not ModCommon.IsCommonWord(Seg.Answer)) Then Okay = True
                    Case ModSt.EnumListid.Contain
                        If (Seg.Answer.Contains(SelectTarget) And Not Seg.Answer.Contains(" ") And Not ModCommon.IsCommonWord(Seg.Answer)) Then Okay = True
                    Case Else
                        If (Seg.Listids.Contains(SelectListid) And Not ModCommon.IsCommonWord(Seg.Answer)) Then Okay = True
                End Select
                If (Okay) Then Result.Add(Seg)
            Next
        End If
        Return Result
    End Function
    Private Sub UpdateRad()
        '
        '   Select output mode
        '
        ' Select Case True picks the first radio button whose Checked is True, testing in the
        ' order Questions, Official, Practice. If none is checked, OutputMode keeps its previous
        ' value.
        Select Case True
            Case RadSelectQues.Checked
                OutputMode = ModQues.EnumQuesOutputMode.Questions
            Case RadSelectSetOfficial.Checked
                OutputMode = ModQues.EnumQuesOutputMode.SetRegulation
            Case RadSelectSetPractice.Checked
                OutputMode = ModQues.EnumQuesOutputMode.SetPractice
        End Select
        ' Questions mode brings TabQues to the front and both set modes bring TabSet, looked up by
        ' tab page name.
        Select Case OutputMode
            Case ModQues.EnumQuesOutputMode.Questions
                TabControlDetails.SelectedTab = TabControlDetails.TabPages("TabQues")
            Case ModQues.EnumQuesOutputMode.SetRegulation, ModQues.EnumQuesOutputMode.SetPractice
                TabControlDetails.SelectedTab = TabControlDetails.TabPages("TabSet")
        End Select
    End Sub
    ''' <summary>
    ''' Does nothing until Loaded is set. Otherwise it saves the controls, snapshots the ranges,
    ''' resets QuesRegulation with the option flags and builds the list filters (Sql1), set filters
    ''' (Sql2), text filter (Sql3) and difficulty filter (Sql0). From these it forms SelectSqlAll,
    ''' SelectSqlMain and SelectSqlReview, then counts matches in every file, refills the tag grid
    ''' and updates the link text.
    ''' </summary>
    Private Sub UpdateSelect()
        '
        '   Look for matches
        '   Get parameters (voices, chapters, players (bibles), books, matches)
        '
        Dim ReviewFlag As Boolean
        If (Loaded) Then
            UpdateCursor(True, Cursors.WaitCursor)
            UpdateSettings()
            SelectRangeMain = RangeMain.gp
            SelectRangeMain.ReviewFlag = False
            QuesRegulation = Nothing
            ' QuesRegulation is cleared and initialised again, so any set fields left by an
            ' earlier generation are dropped.
            QuesRegulationInit(True, True, QuesRegulation)
            With QuesRegulation
                .UniqueRefsFlag = SettingsLocal(0, EnumSettingsLocal.SelectUniqueRefsFlag).Bool
                .AdjustPointsFlag = SettingsLocal(0, EnumSettingsLocal.SelectAdjustPointsFlag).Bool
                .BruteForceFlag = SettingsLocal(0, EnumSettingsLocal.SelectBruteForceFlag).Bool
                .Club150forQFTVsFlag = SettingsLocal(0, EnumSettingsLocal.SelectClub150forQFTVsFlag).Bool
                .Club300forQFTVsFlag = SettingsLocal(0, EnumSettingsLocal.SelectClub300forQFTVsFlag).Bool
            End With
            SelectRangeReview = Nothing
            '
            '   Look for questions which match difficulty and question type
            '
            Dim Sql1 As String
            Dim Sql2 As String
            Dim Sql3 As String
            Dim NQuestions() As Integer
            Dim SelectSqls As List(Of String)
            Dim QuesTagInfos() As ModQues.StructQuesTagInfo
            Sql1 = String.Empty
            Sql2 = String.Empty
            Sql3 = String.Empty
            Select Case OutputMode
                Case ModQues.EnumQuesOutputMode.Questions
                    Dim Where As String
                    Select Case ModCommon.ModInfo.Orgcodex
                        ' CMA and AGPRN OR their tossup and bonus lists together. Other orgs AND
                        ' the three lists, each in parentheses, so a question must satisfy every
                        ' list that has a filter.
                        Case ModCommon.EnumOrgcodex.CMA, ModCommon.EnumOrgcodex.AGPRN
                            Sql1 = ModSql.SqlLsv(LsvExQues0)
                            Sql1 = ModSql.SqlOr(Sql1, ModSql.SqlLsv(LsvExQues1))
                            Sql1 = ModSql.SqlParen(Sql1)
                        Case Else
                            Dim Range As String
                            Dim Book As String
                            Dim Ref As String
                            Range = ModSql.SqlLsv(LsvExQues0)
                            Range = ModSql.SqlParen(Range)
                            Book = ModSql.SqlLsv(LsvExQues1)
                            Book = ModSql.SqlParen(Book)
                            Ref = ModSql.SqlLsv(LsvExQues2)
                            Ref = ModSql.SqlParen(Ref)
                            Sql1 = ModSql.SqlAnd(Sql1, Range)
                            Sql1 = ModSql.SqlAnd(Sql1, Book)
                            Sql1 = ModSql.SqlAnd(Sql1, Ref)
                    End Select
                    If (TxtExTextFilter.Txt.Text <> "") Then
                        ' The text filter matches the question or the answer anywhere, through
                        ' LIKE with % on both sides. SqlTicks quotes the pattern. It is built only
                        ' in questions mode.
                        Sql3 = "(QuesQuestion LIKE " & SqlTicks("%" & TxtExTextFilter.Txt.Text & "%") & " OR QuesAnswer LIKE " & SqlTicks("%" & TxtExTextFilter.Txt.Text & "%") & ")"
                    End If
                    ' The list counts use the range, new-only and text filters but not the list
                    ' selections themselves, so each item shows what it would add.
                    Where = QuesSql(SelectRangeMain, Nothing, False, SettingsLocal(0, EnumSettingsLocal.SelectNewOnlyFlag).Bool, Sql3, False)
                    QuesSellistCounts(PublicFiles.ToArray, LsvExQues0, 0, Where)
                    QuesSellistCounts(PublicFiles.ToArray, LsvExQues1, 0, Where)
                    QuesSellistCounts(PublicFiles.ToArray, LsvExQues2, 0, Where)
                    Select Case ModCommon.ModInfo.Orgcodex
                        Case ModCommon.EnumOrgcodex.UPCJR, ModCommon.EnumOrgcodex.UPCSR
                            QuesSellistCounts(PublicFiles.ToArray, LsvExOptionsDifficulty, 0, Where)
                    End Select
                Case ModQues.EnumQuesOutputMode.SetRegulation, ModQues.EnumQuesOutputMode.SetPractice
                    '
                    '   Chapter distribution
                    '
                    Dim TypeDistribution As ModQues.EnumQuesRegulationDistributionType
                    TypeDistribution = CType(SettingsLocal(0, EnumSettingsLocal.SelectDistributionType).Int, ModQues.EnumQuesRegulationDistributionType)
                    Select Case TypeDistribution
                        Case ModQues.EnumQuesRegulationDistributionType.SpecificChapter
                            ' Under SpecificChapter the range becomes two-digit chapter indexes,
                            ' each followed by ";". Picks on chapters 3 and 12 give "03;12;".
                            ' EndEdit commits a cell still being typed, and each Pick is written
                            ' back as a number. With an empty grid only the type changes.
                            SelectRangeMain.Type = EnumRangeType.Chapters
                            If (GrdSetDistribution.Rows.Count > 0) Then
                                SelectRangeMain.Chapters = ""
                                GrdSetDistribution.EndEdit()
                                Dim CalcSetChapters As String
                                CalcSetChapters = String.Empty
                                For Each Row As DataGridViewRow In GrdSetDistribution.Rows
                                    Dim Pick As String
                                    Pick = CStr(Row.Cells(GrdColNamePick).Value)
                                    Row.Cells(GrdColNamePick).Value = Val(Pick)
                                    If (Val(Pick) > 0) Then
                                        Dim Chapterx As Integer
                                        Chapterx = CInt(Val(Row.Tag))
                                        SelectRangeMain.Chapters &= Chapterx.ToString("00") & ";"
                                    End If
                                Next
                            End If
                    End Select
                    '
                    '   Update master select range and main select range
                    '   2022-04-30 : Bibles: Update chapters from distribution to range for set reviews
                    '
                    Select Case ModCommon.ModInfo.Orgcodex
                        Case ModCommon.EnumOrgcodex.AACS
                            ' AACS leaves out Application questions. The status filter added next
                            ' applies to every org and drops hidden questions.
                            Sql2 = "QuesKind<>" & CInt(ModQues.EnumQuesKind.Application)
                    End Select
                    '
                    '   What about status 2?
                    '
                    Sql2 = ModSql.SqlAnd(Sql2, "QuesStatus<>" & CInt(ModQues.EnumQuesStatus.Hide))
                    '
                    '   Set range to search among for review
                    '
                    If (SettingsLocal(0, EnumSettingsLocal.SelectReviews).Int > 0) Then
                        Select Case OutputMode
                            Case ModQues.EnumQuesOutputMode.SetRegulation, ModQues.EnumQuesOutputMode.SetPractice
                                If (ShowReviewRangeFlag) Then
                                    ReviewFlag = True
                                    SelectRangeReview = RangeReview.gp
                                Else
                                    Dim Chapterxs() As Integer
                                    Chapterxs = ModSt.RangeRefxs(RangeMain.gp, False)
                                    If (Chapterxs IsNot Nothing) Then
                                        If (ForceBreakdownMode) Then
                                            Dim Locator As Integer
                                            ' In breakdown mode the smallest _Locator among the
                                            ' main references sets the review bound. A lowest
                                            ' locator of 40 gives custom question numbers 1 to 39,
                                            ' and a lowest locator of 1 gives no review.
                                            Locator = 9999
                                            For Each Chapterx As Integer In Chapterxs
                                                If (ModSt.TextData.Verses(Chapterx)._Locator < Locator) Then Locator = ModSt.TextData.Verses(Chapterx)._Locator
                                            Next
                                            If (Locator > 1) Then
                                                ReviewFlag = True
                                                With SelectRangeReview
                                                    .Type = EnumRangeType.Custom
                                                    .CustomQuesxLow = 1
                                                    .CustomQuesxHigh = Locator - 1
                                                End With
                                            End If
                                        Else
                                            ' Review covers references from 1 through the
                                            ' reference just before the main range. A main range
                                            ' starting at reference 1 gets no review.
                                            If (Chapterxs(0) <> 1) Then
                                                ReviewFlag = True
                                                With SelectRangeReview
                                                    .Type = EnumRangeType.Custom
                                                    .CustomRefxLow = 1
                                                    .CustomRefxHigh = Chapterxs(0) - 1
                                                End With
                                            End If
                                        End If
                                    End If
                                End If
                        End Select
                    End If
            End Select
            '
            '   Options filter
            '   Which contains paste - Specific Chapter, New, Breakdown
            '
            Sql2 = ModSql.SqlAnd(Sql2, Sql3)
            ' SelectSqlAll includes the review range when ReviewFlag is set, while SelectSqlMain
            ' never does; both carry the kind, status and text filters.
            SelectSqlAll = QuesSql(SelectRangeMain, SelectRangeReview, ReviewFlag, SettingsLocal(0, EnumSettingsLocal.SelectNewOnlyFlag).Bool, Sql2, False)
            SelectSqlMain = QuesSql(SelectRangeMain, Nothing, False, SettingsLocal(0, EnumSettingsLocal.SelectNewOnlyFlag).Bool, Sql2, False)
            '
            '   Difficulty filter
            '
            Dim Sql0 As String
            Sql0 = String.Empty
            ' The difficulty list takes part only while PanOptionsDifficulty is visible.
            If (PanOptionsDifficulty.Visible) Then Sql0 = ModSql.SqlParen(ModSql.SqlLsv(LsvExOptionsDifficulty))
            '
            '   Add filters
            '
            SelectSqlAll = ModSql.SqlAnd(SelectSqlAll, Sql1)
            ' The list and difficulty filters are added to both the combined and the main SQL, so
            ' the counts and the generation see the same filter.
            SelectSqlAll = ModSql.SqlAnd(SelectSqlAll, Sql0)
            SelectSqlMain = ModSql.SqlAnd(SelectSqlMain, Sql1)
            SelectSqlMain = ModSql.SqlAnd(SelectSqlMain, Sql0)
            '
            '   Set reviews
            '
            SelectSqlReview = ""
            ' The review SQL exists only in the set modes. With XP5 checked it uses the XP5 review
            ' range. Otherwise it uses the range derived above, or RangeReview.gp when no review
            ' was flagged.
            If (OutputMode = ModQues.EnumQuesOutputMode.SetRegulation Or OutputMode = ModQues.EnumQuesOutputMode.SetPractice) Then
                If (RangeMain.ChkXP5.Checked) Then
                    SelectSqlReview = QuesSql(RangeReviewXP5.gp, Nothing, False, SettingsLocal(0, EnumSettingsLocal.SelectNewOnlyFlag).Bool, Sql2, False)
                Else
                    SelectSqlReview = QuesSql(If(ReviewFlag, SelectRangeReview, RangeReview.gp), Nothing, False, SettingsLocal(0, EnumSettingsLocal.SelectNewOnlyFlag).Bool, Sql2, False)
                End If
                SelectSqlReview = ModSql.SqlAnd(SelectSqlReview, Sql1)
                SelectSqlReview = ModSql.SqlAnd(SelectSqlReview, Sql0)
            End If
            '
            '   Get qty available
            '
            ReDim NQuestions(1)
            '
            '   Match segs?
            '
            SelectSqls = New List(Of String)
            ' NQuestions(0) counts main matches and NQuestions(1) counts review matches, which are
            ' added only when ReviewFlag is set.
            SelectSqls.Add(SelectSqlMain)
            If (ReviewFlag) Then SelectSqls.Add(SelectSqlReview)
            QuesTagInfos = Nothing
            For Each Filename As String In PublicFiles
                For I = 0 To SelectSqls.Count - 1
                    Select Case ModCommon.ModInfo.Orgcodex
                        ' AG loads the Qds themselves so that tag counts build up across all files
                        ' and both queries.
                        Case ModCommon.EnumOrgcodex.AG
                            Dim Qds() As ModQues.StructQuesQd
                            Qds = ModQues.QuesFileToQd(Filename, SelectSqls(I), ModCommon.EnumSortOrder.None, True)
                            ModQues.QuesTagInfosFromQds(Qds, QuesTagInfos)
                            If (Qds IsNot Nothing) Then NQuestions(I) += Qds.Length
                        ' CMA also runs the regulation filter, so its count honours the option
                        ' flags set on QuesRegulation above.
                        Case ModCommon.EnumOrgcodex.CMA
                            Dim Qds() As ModQues.StructQuesQd
                            Qds = ModQues.QuesFileToQd(Filename, SelectSqls(I), ModCommon.EnumSortOrder.None, True)
                            Qds = ModQuesRegulation.QuesRegulationFilterQds(QuesRegulation, Qds)
                            If (Qds IsNot Nothing) Then NQuestions(I) += Qds.Length
                        ' Every other org counts matches directly with SQL, without loading
                        ' questions.
                        Case Else
                            NQuestions(I) += ModQues.QuesFileToCount(Filename, SelectSqls(I))
                    End Select
                Next
            Next
            '
            '   Reset tag grid
            '   Fill tag grid
            '
            GrdSetsTags.Rows.Clear()
            ' The rows were cleared just before, so typed Min and Max values are lost on every
            ' refresh. Tags are sorted alphabetically, user tags are shown in salmon, and the
            ' first Min cell is selected.
            If (QuesTagInfos IsNot Nothing AndAlso QuesTagInfos.Length > 0) Then
                Array.Sort(QuesTagInfos, New IComparerSortQuesTagInfo(ModCommon.EnumSortOrder.Alpha))
                For Each QuesTagInfo As ModQues.StructQuesTagInfo In QuesTagInfos
                    GrdSetsTags.Rows.Add()
                    Dim Row As DataGridViewRow
                    Row = GrdSetsTags.Rows(GrdSetsTags.Rows.Count - 1)
                    If (QuesTagInfo.Type = ModQues.EnumQuesTagType.User) Then
                        Row.Cells(GrdColNameTag).Style.BackColor = Color.Salmon
                        Row.Cells(GrdColNameCount).Style.BackColor = Color.Salmon
                    End If
                    Row.Cells(GrdColNameTag).Value = QuesTagInfo.Text
                    Row.Cells(GrdColNameCount).Value = QuesTagInfo.Count
                Next
                If (GrdSetsTags.Rows.Count > 0) Then
                    GrdSetsTags.ClearSelection()
                    GrdSetsTags.Rows(0).Cells(GrdColNameMin).Selected = True
                End If
            End If
            '
            '   Update
            '
            LnkAvailable.Text = NQuestions(0).ToString
            If (ReviewFlag) Then LnkAvailable.Text += " + " & NQuestions(1).ToString & " review"
            UpdateCursor(True, Cursors.Default)
        End If
    End Sub
    ''' <summary>
    ''' AG only. Each row with a Min or a Max becomes an entry, and a blank side stays -1. Min "2"
    ''' with Max blank gives Min 2 and Max -1, and Val turns text that is not a number into 0. The
    ''' result is Nothing when no row qualifies.
    ''' </summary>
    Private Function UpdateTags() As ModQues.StructQuesTagInfo()
        '
        '   Update tags
        '
        Dim Result As ModQues.StructQuesTagInfo()
        Result = Nothing
        Select Case ModCommon.ModInfo.Orgcodex
            Case ModCommon.EnumOrgcodex.AG
                Dim List As List(Of ModQues.StructQuesTagInfo)
                List = New List(Of ModQues.StructQuesTagInfo)
                For Each Row As DataGridViewRow In GrdSetsTags.Rows
                    '
                    '   Check Min, Max
                    '   Add to structure
                    '
                    Dim Min As String
                    Dim Max As String
                    Min = CStr(Row.Cells(GrdColNameMin).Value)
                    Max = CStr(Row.Cells(GrdColNameMax).Value)
                    If (Min <> "" Or Max <> "") Then
                        Dim [Structure] As ModQues.StructQuesTagInfo
                        [Structure] = Nothing
                        [Structure].Text = CStr(Row.Cells(GrdColNameTag).Value)
                        [Structure].Min = -1
                        [Structure].Max = -1
                        If (Min <> "") Then [Structure].Min = CInt(Val(Min))
                        If (Max <> "") Then [Structure].Max = CInt(Val(Max))
                        List.Add([Structure])
                    End If
                Next
                If (List.Count > 0) Then Result = List.ToArray
        End Select
        Return Result
    End Function
    Private Sub UpdateSettings()
        '
        '   Update settings
        '
        SettingsLocal(0, EnumSettingsLocal.SelectOuputMode).Int = OutputMode
        ' The controls are copied into SettingsLocal in memory only; the settings file is written
        ' in ButExGenerate_Click. Each text field is read through Val, so empty text is saved as
        ' 0.
        SettingsLocal(0, EnumSettingsLocal.SelectNewOnlyFlag).Bool = ChkOptionsNewOnly.Checked
        SettingsLocal(0, EnumSettingsLocal.SelectUniqueRefsFlag).Bool = ChkOptionsUniqueRefs.Checked
        SettingsLocal(0, EnumSettingsLocal.SelectAdjustPointsFlag).Bool = ChkOptionsAdjustPoints.Checked
        SettingsLocal(0, EnumSettingsLocal.SelectBruteForceFlag).Bool = ChkOptionsBruteForce.Checked
        SettingsLocal(0, EnumSettingsLocal.SelectClub150forQFTVsFlag).Bool = ChkOptionsClub150forQFTVs.Checked
        SettingsLocal(0, EnumSettingsLocal.SelectClub300forQFTVsFlag).Bool = ChkOptionsClub300forQFTVs.Checked
        SettingsLocal(0, EnumSettingsLocal.SelectQuesMax).Int = CInt(Val(TxtExQuesMax.Txt.Text))
        SettingsLocal(0, EnumSettingsLocal.SelectRandomFlag).Bool = ChkQuesRandom.Checked
        SettingsLocal(0, EnumSettingsLocal.SelectSetMax).Int = CInt(Val(CboExSetMax.Cbo.Text))
        Dim CboEx As ComboExItem
        CboEx = DirectCast(CboExSetQuesPer.Cbo.SelectedItem, ComboExItem)
        SettingsLocal(0, EnumSettingsLocal.SelectSetDescription).Str = CboEx.Text
        SettingsLocal(0, EnumSettingsLocal.SelectBlanks).Int = CInt(Val(CboExSetBlankMax.Cbo.Text))
        SettingsLocal(0, EnumSettingsLocal.SelectReviews).Int = CInt(Val(CboExSetReviewMax.Cbo.Text))
        SettingsLocal(0, EnumSettingsLocal.SelectBBowlFlag).Bool = ChkSetBBowlFlag.Checked
        SettingsLocal(0, EnumSettingsLocal.SelectAddSubsFlag).Bool = ChkSetAddSubsFlag.Checked
        ' The distribution type is saved only while its group is visible. Otherwise the earlier
        ' saved value stays and is still read by UpdateSelect and generation.
        If (GbxSetDistribution.Visible) Then
            Dim CboEx2 As ComboExItem
            CboEx2 = DirectCast(CboExSetDistribution.Cbo.SelectedItem, ComboExItem)
            SettingsLocal(0, EnumSettingsLocal.SelectDistributionType).Int = CInt(CboEx2.ItemData)
        End If
    End Sub
    Private Function SetHeading() As String
        Dim Result As String
        Result = String.Empty
        ' A single file gives its edited file name, passed through Truncate with "."; several
        ' files give "Multiple Databases".
        If (PublicFiles.Count = 1) Then
            Result = ModCommon.Truncate(ModCommon.FilenameEdit(PublicFiles.Item(0), True), ".", "")
        Else
            Result = "Multiple Databases"
        End If
        Return Result
    End Function
    ''' <summary>
    ''' Display text for a distribution type, used for the combo items and for the BQF parameters
    ''' line. BQF labels the weighted type "by words", and any unlisted value gives an empty string.
    ''' </summary>
    Private Function DistribtionTypeDescrip(ByVal DistributionType As ModQues.EnumQuesRegulationDistributionType) As String
        Dim Result As String
        Result = String.Empty
        Select Case DistributionType
            Case ModQues.EnumQuesRegulationDistributionType.None
                Result = "Random"
            Case ModQues.EnumQuesRegulationDistributionType.EvenChapter
                Result = "Even Chapter"
            Case ModQues.EnumQuesRegulationDistributionType.WeightedChapter
                Select Case ModCommon.ModInfo.Orgcodex
                    Case ModCommon.EnumOrgcodex.BQF
                        Result = "Weighted Chapter (by words)"
                    Case Else
                        Result = "Weighted Chapter"
                End Select
            Case ModQues.EnumQuesRegulationDistributionType.SpecificChapter
                Result = "Specific Chapter"
        End Select
        Return Result
    End Function
    ''' <summary>
    ''' Runs on every main range change and again before set generation. It resets GenerateFiles and
    ''' the two indexes. For AG the order is the official file when application questions are
    ''' checked, then the XP5 file when XP5 is flagged, then the caller's files. It returns True
    ''' when XP5 is flagged but its file is missing or no other file remains.
    ''' </summary>
    Private Function FilesCheckForErrors() As Boolean
        '
        '   Init
        '
        Dim Result As Boolean
        Dim Nqueried As Integer
        '
        '   AG: checks for application and AG xp5 file
        '
        AppQuesFilex = -1
        Xp5Filex = -1
        GenerateFiles = New List(Of String)
        Select Case ModCommon.ModInfo.Orgcodex
            Case ModCommon.EnumOrgcodex.AG
                If (ChkSetAppQues.Checked) Then
                    ModQues.QuesFileOpenFixes(ModQues.QuesFileOfficial)
                    GenerateFiles.Add(ModQues.QuesFileOfficial)
                    AppQuesFilex = GenerateFiles.Count - 1
                End If
                If (RangeMain.gp.XP5Flag) Then
                    GenerateFiles.Add(ModQues.QuesFileAgXP5)
                    Xp5Filex = GenerateFiles.Count - 1
                End If
                For Each Filename As String In PublicFiles
                    ' A caller file is left out only when the XP5 flag is set and its lower-case
                    ' path equals QuesFileAgXP5. Nqueried counts the files that remain.
                    If (Not RangeMain.gp.XP5Flag Or Filename.ToLower <> ModQues.QuesFileAgXP5) Then
                        GenerateFiles.Add(Filename)
                        Nqueried += 1
                    End If
                Next
                Dim FiXP5 As System.IO.FileInfo
                FiXP5 = New System.IO.FileInfo(ModQues.QuesFileAgXP5)
                Dim Msg As String
                Msg = String.Empty
                ' Both XP5 errors clear the XP5 checkbox and return True. The message is shown
                ' only after Load, so the check run during Load stays silent.
                If (RangeMain.gp.XP5Flag And (Not FiXP5.Exists)) Then
                    Msg = "XP5 file not found. Click the XP5 message in red for more information."
                    RangeMain.ChkXP5.Checked = False
                    Result = True
                ElseIf (RangeMain.gp.XP5Flag And Nqueried = 0) Then
                    Msg = "In order to generate XP5 sets, you must checkbox at least one file other than the Contender Study Questions."
                    RangeMain.ChkXP5.Checked = False
                    Result = True
                End If
                If (Loaded And Msg <> "") Then MessageBox.Show(Msg, ModCommon.ProgTitle, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            ' Every other org generates over all the caller's files and never reports an error.
            Case Else
                GenerateFiles.AddRange(PublicFiles)
        End Select

        Return Result
    End Function
End Class
