''' <summary>
''' Lets the user choose a range and either draw a number of loose questions or build jeopardy-style
''' sets from the databases in PublicFiles, then passes the result to FrmQuesOutput and, if asked,
''' to a quiz form. Load configures the controls from SettingsLocal and sets Loaded; after that,
''' every change runs UpdateRad, which picks OutputMode, and UpdateSelect, which rebuilds SelectSql
''' and the match count. Generate first saves the settings. In question mode it goes through
''' OutputQuestions and SelectFromQds. In set mode it runs JeopardyFromSegs once per Force value
''' until one pass returns questions. JeopardyFromSegs builds a shuffled driver list with
''' JeopardyDriversGet, fills each set through JeopardyFromSegsGetSet, adds bonuses, and writes used
''' counts back to the seg and autobonus databases.
''' </summary>
Friend Class FrmSelectJeopardy

	''' <summary>
	''' Set to True only when the output dialog returns the Qpro action; nothing in this form sets
	''' it back to False.
	''' </summary>
	Public PublicRefreshFlag As Boolean
	''' <summary>
	''' Database file paths to draw from; they must be assigned before Load, which calls
	''' PublicFiles.ToArray at once; when there is exactly one, its file name becomes the output
	''' heading.
	''' </summary>
	Public PublicFiles As List(Of String)
    ''' <summary>
    ''' Generate takes element 0 as the starting output description, so at least one entry is
    ''' needed; when it holds exactly one entry, each set's Author is the file name of
    ''' PublicFiles(0), otherwise "Misc".
    ''' </summary>
    Public PublicQis As List(Of ModQues.StructQuesQi)

    ''' <summary>
    ''' Number of tries JeopardyFromSegs gives each set number to reach a full set; if all tries
    ''' fail, that set and all later ones are abandoned.
    ''' </summary>
    Private Const AttempMaxForSetGen As Integer = 5

    ''' <summary>
    ''' Assigned only by UpdateRad from the radio buttons; it picks the branch taken by UpdateSelect
    ''' and by Generate.
    ''' </summary>
    Private OutputMode As ModQues.EnumQuesOutputMode
    ''' <summary>
    ''' Filter text rebuilt by UpdateSelect; it is read by OutputQuestions and by the
    ''' available-count link, so it matches the last refresh and not necessarily the current control
    ''' values.
    ''' </summary>
    Private SelectSql As String
    ''' <summary>
    ''' Copy of the range control's value with ReviewFlag cleared, taken on each UpdateSelect; both
    ''' the SQL and the jeopardy regulation range come from it.
    ''' </summary>
    Private SelectRangeMain As ModSt.StructRange
    ''' <summary>
    ''' Read only by SelectFromQds, where True rejects a question whose low or high reference was
    ''' already taken by an earlier pick.
    ''' </summary>
    Private SelectUniqueRefsFlag As Boolean = False
    ''' <summary>
    ''' Stays False until Load has filled every control, so that the change events fired while
    ''' controls are being set up do not run UpdateSelect or UpdateRad against half-initialised
    ''' state.
    ''' </summary>
    Private Loaded As Boolean

	''' <summary>
	''' Sets up the range control, text boxes, combos and category list from SettingsLocal, restores
	''' the saved radio choice, then sets Loaded and runs UpdateRad and UpdateSelect once. Radio
	''' changes made earlier in this method fire their handler but do nothing because Loaded is
	''' still False.
	''' </summary>
	Private Sub FrmSelectJeopardy_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
		Dim CboSelectMax As Integer

		' The chapter-by-chapter set check is offered only in DevelopmentMode.
		ButExChapterSets.Visible = DevelopmentMode

		' Every Show flag, Save and gp must be assigned before Initialize, which builds the
		' control from them; breakdown from/to and units depend on the organisation code, and
		' chapter display is turned off when breakdown mode is forced.
		With RangeMain
			.ShowBreakdownChapters = True
			.ShowBreakdownUnits = False
            .ShowCustom = True
            .ShowCustomVerses = True
            .ShowRangeFilter = True
            .ShowBreakdown = True
            .ShowBreakdownFromTo = ForceBreakdownMode Or OrgcodexIn(EnumOrgcodex.BBB)
            .ShowBreakdownUnits = OrgcodexIn(EnumOrgcodex.BBB)
            .ShowChapters = Not ForceBreakdownMode
            .ShowChaptersMulti = True
            .Save = True
            .gp = RangeFromSettings(EnumSettingsRangeFileType.Main)
            .Initialize()
        End With

        ' The question-count box shows the saved maximum; only AdminMode limits it to four
        ' characters.
        TxtExQuesMax.Txt.Text = SettingsLocal(0, iSetQuesMax).Int.ToString
        If AdminMode Then TxtExQuesMax.Txt.MaxLength = 4
        ' The random box is forced on and hidden, so UpdateSettings always stores True for
        ' iSetQuesRandom, and Generate then orders questions by the Used sort order.
        ChkQuesRandom.Checked = True
        ChkQuesRandom.Visible = False
        LsvExQues0.Visible = AdminMode

        ' The set-count combo lists 1 to 3, or 1 to 10 in AdminMode, and its selection is restored
        ' from the saved number of sets.
        CboSelectMax = 3
        If AdminMode Then CboSelectMax = 10
        For i As Integer = 1 To CboSelectMax
            CboExSetMax.Cbo.Items.Add(i.ToString)
        Next
        CboSelectedIndexFromText(CboExSetMax.Cbo, SettingsLocal(0, iSetSelectSetNbr).Int)
        CboExSetQuesPer.Visible = True
        ' Both items carry the same value 5, so only the text matters: Generate looks for
        ' "individual" in it to pick the competition type, and the saved text restores the
        ' selection.
        CboExSetQuesPer.Cbo.Items.Add(New ComboExItem("Team", 5, "", ""))
        CboExSetQuesPer.Cbo.Items.Add(New ComboExItem("Individual", 5, "", ""))
        CboSelectedIndexFromText(CboExSetQuesPer.Cbo, SettingsLocal(0, EnumSettings.iSetAutorefSetQuesPerText).Str)

        ' Column and category setup for the filter list, followed by per-category counts computed
        ' with an empty SQL filter, meaning no range restriction yet.
        QuesSellistCols(LsvExQues0, True, True, False, True, True, True, False, False, False)
        QuesSellistCategory(LsvExQues0, 0, True, AdminMode, True, True, False, True, Nothing)
		LsvExQues0.Visible = AdminMode

		QuesSellistCounts(PublicFiles.ToArray, LsvExQues0, 0, "")

		' Restores the saved output mode; any stored value other than the two listed leaves both
		' radios unchecked, and UpdateRad then leaves OutputMode at its default.
		Select Case SettingsLocal(0, iSetQuesOutputMode).Int
			Case ModQues.EnumQuesOutputMode.Questions
				RadSelectQues.Checked = True
			Case ModQues.EnumQuesOutputMode.SetRegulation
				RadSelectSet.Checked = True
		End Select

		FrmInit(Me, My.Resources.QuesSelect_16, "Jeopardy-style", PanBar, New Button() {ButExGenerate, ButExClose})
		Loaded = True

		UpdateRad()
		UpdateSelect()
	End Sub

	''' <summary>
	''' Unchecking the old radio also raises this event, so only the newly checked one acts; this
	''' avoids running the refresh twice per switch.
	''' </summary>
	Private Sub RadSelect_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles RadSelectQues.CheckedChanged, RadSelectSet.CheckedChanged
		Dim rad As RadioButton = CType(sender, RadioButton)
		If rad.Checked And Loaded Then
			UpdateRad()
			UpdateSelect()
		End If
	End Sub

	''' <summary>
	''' Any range edit re-runs UpdateSelect so SelectSql, SelectRangeMain and the count stay in step
	''' with the control.
	''' </summary>
	Private Sub RangeMain_RangeChanged() Handles RangeMain.RangeChanged
		UpdateSelect()
	End Sub

	''' <summary>
	''' Checking or unchecking a category changes the list part of the SQL in question mode, so the
	''' filter and count are rebuilt.
	''' </summary>
	Private Sub LsvExQuesFilter_ItemChecked(ByVal sender As Object, ByVal e As EventArgs) Handles LsvExQues0.ItemChecked
		Dim lsv As ListViewEx = CType(sender, ListViewEx)
		UpdateSelect()
	End Sub

	''' <summary>
	''' Opens the totals dialog for the current files and SelectSql as a non-set query; the default
	''' form instance is disposed after closing, so the next access creates a fresh one.
	''' </summary>
	Private Sub LnkAvailable_LinkClicked(ByVal sender As Object, ByVal e As LinkLabelLinkClickedEventArgs) Handles LnkAvailable.LinkClicked
		Dim Qds() As ModQues.StructQuesQd = QuesRangeToQd(PublicFiles.ToArray, SelectSql, False, EnumSortOrder.Chrono, True)

		With FrmQuesTotals
			.PublicFiles = PublicFiles
			.PublicSql = SelectSql
			.PublicSetFlag = False
			.ShowDialog()
			.Dispose()
		End With
	End Sub

	Private Sub ButQuesTextFilterUpdate_Click(ByVal sender As Object, ByVal e As EventArgs)
		UpdateSelect()
	End Sub

    ''' <summary>
    ''' Development check: for every chapter, builds a one-set team regulation with Brute force and
    ''' a custom range covering just that chapter's references, then runs JeopardyFromSegs without
    ''' progress or duplicate-bonus messages. Chapters that return no questions are listed at the
    ''' end. A successful run still writes used counts back through JeopardyFromSegs.
    ''' </summary>
    Private Sub ButExChapterSets_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ButExChapterSets.Click
        Dim GoodNots As New List(Of String)
        Dim Msg As String

        UpdateCursor(True, Cursors.WaitCursor)
        ' Chapter index 0 is skipped; the loop covers indexes 1 to the array's upper bound, and
        ' the progress bar uses the same bound.
        For i As Integer = 1 To TextData.Chapters.GetUpperBound(0)
            UpdateProgress(True, i, TextData.Chapters.GetUpperBound(0), "")

            Dim RegulationJeopardy As ModQuesRegulationJeopardy.StructQuesRegulationJeopardy
            ' A local declared inside a loop keeps its value between passes in Visual Basic, so it
            ' is reset here to stop one chapter's lists and range leaking into the next.
            RegulationJeopardy = Nothing
            With RegulationJeopardy
                .CompetitionType = ModQues.EnumQuesCompetitionType.PracticeTeam
                .Force = ModQuesRegulationJeopardy.EnumQuesRegulationJeopardyForce.Brute
                .Setxs = New List(Of Integer)
                .Setxs.Add(1)
                .SetQuesPer = 5
                .UniqueRefsFlag = False
                With .Range
                    .Type = EnumRangeType.Custom
                    .CustomRefxLow = TextData.Chapters(i).RefxLow
                    .CustomRefxHigh = TextData.Chapters(i).RefxHigh
                End With

                Dim Files As New List(Of String)
                Files.AddRange(PublicFiles)

                ' SetDoneMax is a ByRef counter required by JeopardyFromSegs; here only whether
                ' any questions came back matters.
                Dim SetDoneMax As Integer = 0
                Dim Qds As List(Of ModQues.StructQuesQd) = JeopardyFromSegs(RegulationJeopardy, False, False, SetDoneMax)

                If Qds.Count = 0 Then
                    GoodNots.Add(TextData.Chapters(i).Full)
                End If

            End With
        Next

        UpdateProgress(True, 0, 0, "")
        UpdateCursor(True, Cursors.Default)

        ' With no failures the message says every chapter produced a set; otherwise it lists each
        ' failing chapter's full name, one per line.
        Msg = "A set was found for all chapters"
        If GoodNots.Count > 0 Then
            Msg = "Could not find a set for these chapters:" & vbCrLf & Join(GoodNots.ToArray, vbCrLf)
        End If
        MessageBox.Show(Msg, ProgTitle, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
    End Sub

    ''' <summary>
    ''' Saves settings, generates questions or sets according to OutputMode, reports the outcome,
    ''' then opens FrmQuesOutput with the result and, depending on the action chosen there, a quiz
    ''' form or the refresh flag. The cursor and progress form are restored on both the success and
    ''' failure paths.
    ''' </summary>
    Private Sub ButExGenerate_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ButExGenerate.Click
		Dim QuesFound, SetDoneMax, SelectMax, SetQuesPer As Integer
		Dim Range As String
		Dim RegulationJeopardy As ModQuesRegulationJeopardy.StructQuesRegulationJeopardy
		Dim SetInfos() As ModQues.StructQuesSetInfo
		Dim Qds() As ModQues.StructQuesQd
		Dim Qi As ModQues.StructQuesQi
		Dim FormatSettings As ModQues.StructQuesFormatSettings

        '---save settings
        UpdateSettings()
        ' Settings are written to the settings file before any generation, so the user's choices
        ' persist even if nothing can be generated.
        SettingsSave(0, SettingsLocalFile, SettingsLocal)

        '--do the whole shabang
        UpdateCursor(True, Cursors.WaitCursor)
        ' The progress form is owned by this form and stays visible through the whole generation;
        ' it is disposed at the end of this method.
        With FrmProgress
            .PublicMessage = EnumMessage.Working
            .Owner = Me
            .Show()
            .Refresh()
        End With
        ' The range description used as the output Parameters text, with every hyphen replaced by
        ' an en dash.
        Range = RangeDescrip(SelectRangeMain, EnumRefStyle.Mini, True, True).Replace("-", "–")
        ' These are cleared so that a branch that produces nothing leaves Qds as Nothing, which is
        ' the failure test further down.
        RegulationJeopardy = Nothing
        SetInfos = Nothing
        Qds = Nothing

        Select Case OutputMode
            Case ModQues.EnumQuesOutputMode.Questions
                Dim OrderBy As EnumSortOrder
                ' Because the random box is always checked, this normally picks
                ' EnumSortOrder.Used.
                If SettingsLocal(0, iSetQuesRandom).Bool Then OrderBy = EnumSortOrder.Used Else OrderBy = EnumSortOrder.Chrono
                ' OutputQuestions returns Nothing both when nothing matches and when the user
                ' cancels a short result; QuesFound is filled only when something matched.
                Qds = OutputQuestions(SettingsLocal(0, iSetQuesMax).Int, OrderBy, True, QuesFound)

                'mark off the used questions by each set so their duplicates won't be used next time
                If Not Qds Is Nothing Then
                    ' The Guids collected here are what gets passed to QuesStatusChange after a
                    ' successful output; that later step runs only when the segs are not Jeopardy.
                    QuesRegulationJeopardyUsedInit(RegulationJeopardy.Batch.Used)
                    For Each Qd In Qds
                        RegulationJeopardy.Batch.Used.Guids.Add(Qd.Guid)
                    Next
                End If

            Case ModQues.EnumQuesOutputMode.SetRegulation
                ' The set count comes from the setting that UpdateSettings just copied from the
                ' set-count combo; questions per set are fixed at 5 whichever combo item is
                ' chosen.
                SelectMax = SettingsLocal(0, iSetSelectSetNbr).Int
                SetQuesPer = 5
                With RegulationJeopardy
                    .CompetitionType = ModQues.EnumQuesCompetitionType.PracticeTeam
                    ' The check ignores case, so any combo text containing "individual" selects
                    ' the individual competition type; everything else stays team.
                    If CboExSetQuesPer.Cbo.Text.ToLower.Contains("individual") Then .CompetitionType = ModQues.EnumQuesCompetitionType.PracticeIndi
                    ' Set numbers run from 1 to SelectMax; for example, 3 gives {1, 2, 3}, and
                    ' JeopardyFromSegs generates them in that order.
                    .Setxs = New List(Of Integer)
                    For i As Integer = 1 To SelectMax
                        .Setxs.Add(i)
                    Next
                    .SetQuesPer = SetQuesPer
                    .SetQuesPerText = CboExSetQuesPer.Cbo.Text
                    .SetQuesExtraTu = 0
                    .SetQuesExtraBo = 0
                    ' AdminMode adds one SetQuesExtraTu and one SetQuesExtraBo. A set then counts
                    ' as complete only with 5 + 1 = 6 questions; without AdminMode the target is
                    ' 5.
                    If AdminMode Then
                        .SetQuesExtraTu = 1
                        .SetQuesExtraBo = 1
                    End If
                    .UniqueRefsFlag = False
                    .Range = SelectRangeMain

                    Dim Files As New List(Of String)
                    Files.AddRange(PublicFiles)

                    Dim Qds2 As New List(Of ModQues.StructQuesQd)
                    ' Enum.GetValues returns the Force values in ascending value order, and each
                    ' pass calls JeopardyFromSegs with that Force, which also resets Batch.Used.
                    ' The first pass that returns any questions is kept; if every pass returns
                    ' none, Qds stays Nothing and the failure message is shown.
                    For Each FilterForce As ModQuesRegulationJeopardy.EnumQuesRegulationJeopardyForce In System.Enum.GetValues(GetType(ModQuesRegulationJeopardy.EnumQuesRegulationJeopardyForce))
                        .Force = FilterForce
                        Qds2 = JeopardyFromSegs(RegulationJeopardy, True, True, SetDoneMax)
                        If Qds2.Count > 0 Then
                            Qds = Qds2.ToArray
                            Exit For
                        End If
                    Next
                End With
        End Select

        ' Qds is Nothing when question mode found nothing or was cancelled, or when no Force pass
        ' produced a set.
        If Qds Is Nothing Then
            MessageBox.Show("Could not find a set. Try broadening your chapter range and try again.", ProgTitle, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        Else
            Select Case OutputMode
                Case ModQues.EnumQuesOutputMode.Questions
                    UpdateMessage(True, Qds.Length.ToString & " questions picked from " & QuesFound.ToString & " matches. ", False)
                Case ModQues.EnumQuesOutputMode.SetPreset
                    UpdateMessage(True, "Set generated.", False)
                Case ModQues.EnumQuesOutputMode.SetRegulation
                    UpdateMessage(True, "Sets generated: " & SetDoneMax.ToString, False)
            End Select

            ' The output description starts from the first entry of PublicQis; Segs is set from
            ' the mode so that the quiz dispatch below can choose the form.
            Qi = PublicQis(0)
            Select Case OutputMode
                Case ModQues.EnumQuesOutputMode.Questions
                    Qi.Segs = ModQues.EnumQuesSegs.Segs
                Case ModQues.EnumQuesOutputMode.SetRegulation
                    Qi.Segs = ModQues.EnumQuesSegs.Jeopardy
            End Select

            Qi.Descrip = "Question-Pro Generated"
            Qi.Range = RangeMain.gp
            Qi.QuesMax = Qds.Length
            ' In question mode SelectMax and SetQuesPer are still 0, so SetInfos gets only index 0
            ' and the loop below does not run; for 3 sets it gets indexes 0 to 3, with 1 to 3
            ' filled.
            Qi.SetMax = SelectMax
            Qi.SetQuesPer = SetQuesPer
            Qi.SetInfos = New ModQues.StructQuesSetInfo(SelectMax) {}
            For i As Integer = 1 To SelectMax
                Qi.SetInfos(i).Key = i
                ' Each heading is the organisation's round or set wording followed by the set
                ' number, for example that wording plus " 2" for set 2.
                Qi.SetInfos(i).Heading = OrgcodexVerbiage(EnumVerbiage.RoundSetQuiz) & " " & i.ToString
                If PublicQis.Count = 1 Then
                    Dim fi As New System.IO.FileInfo(PublicFiles(0))
                    Qi.SetInfos(i).Author = fi.Name
                Else
                    Qi.SetInfos(i).Author = "Misc"
                End If
            Next

            ' FormatSettings is reset and filled with the heading from SetHeading, the dashed
            ' range text, SetInfos and the output description.
            FormatSettings = Nothing
            With FormatSettings
                .Heading = SetHeading()
                .Parameters = Range
                .SetInfo = SetInfos
                .Qi = Qi
            End With

            ' Outside AdminMode the output dialog hides RTF, text and clipboard output; the mode
            ' and distribution type come from saved settings.
            With FrmQuesOutput
                .PublicNoRtf = Not AdminMode
                .PublicNoTxt = Not AdminMode
                .PublicNoClipboard = Not AdminMode
                .PublicOutputMode = SettingsLocal(0, iSetQuesOutputMode).Int
                .PublicFormatSettings = FormatSettings
                .PublicFiles = PublicFiles
                .PublicQi = Qi
                .PublicQds = Qds
                .PublicRange = RangeMain.gp
                .PublicDistributionType = SettingsLocal(0, iSetQuesSelectDistributionType).Int
                .ShowDialog()

                If .PublicOutputted Then

                    ' After an actual output, and only when Guids were collected and the segs are
                    ' not Jeopardy, an array of Qd entries carrying only their Guid is built and
                    ' passed to QuesStatusChange over indexes 0 to Length - 1. In Jeopardy mode
                    ' the used counts were already written inside JeopardyFromSegs.
                    If Not RegulationJeopardy.Batch.Used.Guids Is Nothing AndAlso RegulationJeopardy.Batch.Used.Guids.Count > 0 And Qi.Segs <> ModQues.EnumQuesSegs.Jeopardy Then
                        Dim QdsForUsedIncrement(RegulationJeopardy.Batch.Used.Guids.Count - 1) As ModQues.StructQuesQd
                        For j As Integer = 0 To RegulationJeopardy.Batch.Used.Guids.Count - 1
                            QdsForUsedIncrement(j).Guid = RegulationJeopardy.Batch.Used.Guids(j)
                        Next
                        QuesStatusChange(PublicFiles.ToArray, False, False, True, 0, QdsForUsedIncrement.Length - 1, QdsForUsedIncrement)
                    End If

                End If

                ' The action chosen in the output dialog decides what follows: a Quiz action opens
                ' the jeopardy quiz or the plain quiz depending on Segs, and Qpro sets
                ' PublicRefreshFlag.
                Select Case .PublicOutputAction
                    Case ModQues.EnumQuesOutput.Quiz
                        Select Case FormatSettings.Qi.Segs
                            Case ModQues.EnumQuesSegs.Jeopardy
                                With FrmQuizJeopardy
                                    ' The quiz takes the output dialog's format settings rather
                                    ' than the local copy, so any changes made in that dialog
                                    ' carry through.
                                    .PublicQuesFormatSettings = FrmQuesOutput.PublicFormatSettings
                                    .PublicQi = Qi
                                    .PublicQds = Qds
                                    .ShowDialog()
                                    .Dispose()
                                End With
                            Case Else
                                With FrmQuiz
                                    .PublicQuesFormatSettings = FrmQuesOutput.PublicFormatSettings
                                    .PublicQi = Qi
                                    .PublicQds = Qds
                                    .ShowDialog()
                                    .Dispose()
                                End With
                        End Select
                    Case ModQues.EnumQuesOutput.Qpro
                        PublicRefreshFlag = True
                End Select

                ' The output dialog is disposed only after its PublicOutputted, PublicOutputAction
                ' and PublicFormatSettings have been read.
                .Dispose()
            End With

            ' Refreshes the available count, because the used counts may have changed the filter
            ' result.
            UpdateSelect()
        End If

        With FrmProgress
            .Dispose()
        End With
        UpdateCursor(True, Cursors.Default)
    End Sub

    ''' <summary>
    ''' Loads every question matching SelectSql across PublicFiles, lets SelectFromQds pick up to
    ''' SelectMax of them, and sorts the picks by Sortorder. Returns Nothing if nothing matched or
    ''' if the user cancels after being told fewer than SelectMax were found. NFound is written only
    ''' when there is at least one match.
    ''' </summary>
    Private Function OutputQuestions(ByVal SelectMax As Integer, ByVal Sortorder As EnumSortOrder, ByVal Showprogress As Boolean, ByRef NFound As Integer) As ModQues.StructQuesQd()
        Dim ReturnQds() As ModQues.StructQuesQd = Nothing

        '---filter
        Dim QdAll() As ModQues.StructQuesQd = QuesRangeToQd(PublicFiles.ToArray, SelectSql, False, Sortorder, Showprogress)

        '---check
        If QdAll Is Nothing Then
            ' Nothing matched, so the method returns Nothing and leaves NFound untouched.
            MessageBox.Show("No questions were found which match that criteria. Change the criteria and try again.", ProgTitle, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        Else
            NFound = QdAll.Length
            If Showprogress Then UpdateMessage(True, 12, False)

            '---find questions
            Dim SelectedQuesList As List(Of ModQues.StructQuesQd) = SelectFromQds(QdAll, SelectMax)

            '---convert list into array
            ReturnQds = SelectedQuesList.ToArray

            '---sort
            Array.Sort(ReturnQds, New ModQues.IComparerSortQuesQd(Sortorder))

            '---confirm
            If ReturnQds.Length < SelectMax Then
                ' For example, asking for 20 when only 14 were picked shows this prompt; OK
                ' returns the 14, while Cancel returns Nothing, and Generate then reports that no
                ' set was found.
                If MessageBox.Show("Only " & ReturnQds.Length.ToString & " questions matched your search criteria.  Click OK to generate only those questions, or CANCEL to revise your search criteria.", ProgTitle, MessageBoxButtons.OKCancel, MessageBoxIcon.Information) = DialogResult.Cancel Then
                    ReturnQds = Nothing
                End If
            End If

            ' Clears the progress bar and message that SelectFromQds and the loading step left on
            ' screen.
            UpdateProgress(True, 0, 0, "")
            UpdateMessage(True, 0, False)
        End If

        Return ReturnQds
    End Function

    ''' <summary>
    ''' Takes questions in the order given and stops at SelectMax. For the BBT and BBB organisation
    ''' codes it also prefixes each question with an intro taken at random from its allowed list
    ''' ids, plus any ending, first letter or section text. Each kept item gets Setx and Nbr of 0
    ''' and a random Sort from 0 to 10000.
    ''' </summary>
    Private Function SelectFromQds(ByVal Qds() As ModQues.StructQuesQd, ByVal SelectMax As Integer) As List(Of ModQues.StructQuesQd)
        Dim ReturnQds As New List(Of ModQues.StructQuesQd)
        Dim RefxsAdded As New List(Of Integer)
        Dim Use As Boolean
        Dim RefsDuplicate As Boolean

        For Each Qd As ModQues.StructQuesQd In Qds
            Use = True

            '---check against duplicate verses
            If SelectUniqueRefsFlag Then
                ' A question is rejected if either its low or its high reference already appears
                ' among the picks, but only while SelectUniqueRefsFlag is True.
                RefsDuplicate = RefxsAdded.Contains(Qd.RefxLow) Or RefxsAdded.Contains(Qd.RefxHigh)
                If RefsDuplicate Then Use = False
            End If

            '----use
            If Use Then
                ' Progress shows how many have been picked so far out of SelectMax.
                UpdateProgress(True, ReturnQds.Count, SelectMax, "")

                Select Case ModInfo.Orgcodex
                    Case EnumOrgcodex.BBT, EnumOrgcodex.BBB
                        '--do any BBX stuff first
                        Dim Listids As New List(Of ModSt.EnumListid)
                        ' List id codes are separated by "~"; only the ids allowed for the current
                        ' organisation are kept, and BBB allows fewer of them than BBT.
                        If Qd.Listids <> "" Then
                            For Each ListidCode As String In Qd.Listids.Split("~"c)
                                Dim Listid As ModSt.EnumListid = ListidFromCode(ListidCode)
                                Select Case ModInfo.Orgcodex
                                    Case EnumOrgcodex.BBT
                                        Select Case Listid
                                            Case ModSt.EnumListid.Lists1 To ModSt.EnumListid.Lists5, ModSt.EnumListid.Numbers, ModSt.EnumListid.Alliterations,
                                                        ModSt.EnumListid.BackToBacks, ModSt.EnumListid.Pairs, ModSt.EnumListid.Keywords1, ModSt.EnumListid.Keywords2
                                                Listids.Add(Listid)
                                        End Select
                                    Case EnumOrgcodex.BBB
                                        Select Case Listid
                                            Case ModSt.EnumListid.Lists1 To ModSt.EnumListid.Lists5, ModSt.EnumListid.Numbers, ModSt.EnumListid.Pairs,
                                                        ModSt.EnumListid.Keywords1
                                                Listids.Add(Listid)
                                        End Select
                                End Select
                            Next
                        End If

                        Dim TextExtraSeeds As String = String.Empty
                        ' Order matters because the first suffix that fits wins: "KINDNESS"
                        ' matches "NESS" before "S" is tried, and "BOXES" matches "ES" before "S".
                        ' Only single-word answers qualify, and EndWith is added even when other
                        ' list ids are already present.
                        Dim EndWiths() As String = {"NESS", "LESS", "ED", "ING", "ES", "S", "FUL"}
                        For Each look As String In EndWiths
                            If Not Qd.Answer.Contains(" ") AndAlso Qd.Answer.EndsWith(look) Then
                                Listids.Add(ModSt.EnumListid.EndWith)
                                TextExtraSeeds = look
                                Exit For
                            End If
                        Next
                        ' With no list id at all, a single-word answer gets BeginWith with its
                        ' first character, and FromSectionSame is always added, so Listids is
                        ' never empty when the random pick below runs.
                        If Listids.Count = 0 Then
                            If Not Qd.Answer.Contains(" ") Then
                                Listids.Add(ModSt.EnumListid.BeginWith)
                                TextExtraSeeds = Qd.Answer.Substring(0, 1)
                            End If
                            Listids.Add(ModSt.EnumListid.FromSectionSame)
                        End If

                        Dim TextExtra As String = String.Empty
                        ' A uniform pick over the collected ids; for example, with Lists1 and
                        ' EndWith present, each has one chance in two.
                        Dim ListidPick As Integer = RandomGet(0, Listids.Count - 1)
                        Select Case Listids(ListidPick)
                            Case ModSt.EnumListid.BeginWith, ModSt.EnumListid.EndWith
                                TextExtra = " " & TextExtraSeeds
                            Case ModSt.EnumListid.FromSectionSame
                                ' FromSectionSame adds a comma and the section title of the verse
                                ' at the question's low reference.
                                TextExtra = ", " & ModSt.SectionxTitleBBX(ModSt.TextData.Verses(Qd.RefxLow)._Sectionx, True)
                        End Select

                        Dim TextIntro As String = ModSt.ListidTitle(Listids(ListidPick), True)

                        ' The final form is the list-id title, then the extra text with trailing
                        ' spaces removed, then ": " and the original question; for an EndWith pick
                        ' on "KINDNESS" that is the title, then " NESS: ", then the question.
                        Qd.Question = TextIntro & TextExtra.TrimEnd & ": " & Qd.Question
                End Select

                Qd.Setx = 0
                Qd.Nbr = 0
                Qd.Sort = RandomGet(0, 10000)
                ReturnQds.Add(Qd)
                ' References are recorded even when the uniqueness flag is off; the high reference
                ' is added only when it differs from the low one.
                RefxsAdded.Add(Qd.RefxLow)
                If Qd.RefxLow <> Qd.RefxHigh Then RefxsAdded.Add(Qd.RefxHigh)

                ' Stops as soon as SelectMax questions are held; fewer are returned when the input
                ' runs out first.
                If ReturnQds.Count = SelectMax Then Exit For
            End If
        Next

        Return ReturnQds
    End Function

    ''' <summary>
    ''' Turns each question into a seg that keeps its key, Guid, text, low reference, parsed list
    ''' ids and answer word index, then walks the questions. Keys already used are skipped, and so
    ''' are duplicate references when iSetSelectRefsNoDup is on. Each accepted question gets a
    ''' category prefix, and its answer is moved into the question text after a line feed. It
    ''' returns up to SelectMax items.
    ''' </summary>
    Private Function SelectFromSegs(ByVal File As String, ByVal Qds() As ModQues.StructQuesQd, ByVal SelectMax As Integer) As List(Of ModQues.StructQuesQd)
        Dim ReturnQds As New List(Of ModQues.StructQuesQd)
        Dim Segs As New List(Of ModQues.StructQuesSeg)
        Dim Use As Boolean
        Dim UsedRefxs As List(Of Integer)
        Dim UsedKeys As List(Of Integer)

        For Each Qd As ModQues.StructQuesQd In Qds
            Dim Seg As New ModQues.StructQuesSeg
            With Seg
                .Key = Qd.Key
                .Guid = Qd.Guid
                .Question = Qd.Question
                .Answer = Qd.Answer
                .Location.Refx = Qd.RefxLow
                .Listids = QuesSegsListidsGet(Qd.Listids)
                .WordxKey = WordWordx(.Answer)
            End With
            Segs.Add(Seg)
        Next

        UsedRefxs = New List(Of Integer)
        UsedKeys = New List(Of Integer)
        For i As Integer = 0 To Qds.Length - 1
            ' A question already consumed, including one used as the second half of a two-word
            ' pair, is not picked again.
            If Not UsedKeys.Contains(Qds(i).Key) Then
                Dim QdNew As New ModQues.StructQuesQd

                '--check for duplicate verses
                Use = True
                If SettingsLocal(0, iSetSelectRefsNoDup).Bool Then
                    If UsedRefxs.Contains(Qds(i).RefxLow) Or UsedRefxs.Contains(Qds(i).RefxHigh) Then
                        Use = False
                    End If
                End If

                If Use Then
                    Dim Category As ModQues.EnumQuesCategoryBBX = ModQues.EnumQuesCategoryBBX.None
                    Dim CategoryExtra As String = String.Empty

                    Dim ListidCodes() As String = Qds(i).Listids.Split(New String() {"~"}, StringSplitOptions.RemoveEmptyEntries)
                    If ListidCodes.Length = 0 Then
                        ' Draws one of three category types at random until one applies; draw 0
                        ' always sets BeginWith, so the loop ends no later than the first draw of
                        ' 0.
                        Do
                            Select Case RandomGet(0, 2)
                                Case 0
                                    Category = ModQues.EnumQuesCategoryBBX.BeginWith
                                    CategoryExtra = Qds(i).Answer.Substring(0, 1)
                                Case 1
                                    Dim EndWiths() As String = {"ED", "ING", "LY", "NESS", "LESS"}
                                    For Each EndWith As String In EndWiths
                                        ' The last matching group in array order wins, and it must
                                        ' end the answer.
                                        If Qds(i).Answer.EndsWith(EndWith) Then
                                            Category = ModQues.EnumQuesCategoryBBX.EndWith
                                            CategoryExtra = EndWith
                                        End If
                                    Next
                                Case 2
                                    ' As with the endings, the last entry found in the answer
                                    ' wins, so an answer containing both "Z" and "CK" gets "CK".
                                    Dim Contains() As String = {"Z", "CK"}
                                    For Each Contain As String In Contains
                                        If Qds(i).Answer.Contains(Contain) Then
                                            Category = ModQues.EnumQuesCategoryBBX.Contain
                                            CategoryExtra = Contain
                                        End If
                                    Next
                            End Select
                        Loop Until Category <> EnumQuesCategoryBBX.None
                        ' StringPlural gets the extra text's length: 1 for "B", 2 for "CK". The
                        ' result is " the ", then the singular or plural word, then the text
                        ' itself, for example " the letters CK".
                        CategoryExtra = " the " & StringPlural(CategoryExtra.Length, "letter", "letters") & " " & CategoryExtra
                        QdNew = Qds(i)
                    Else
                        '--pick out just one random code and then look for another word in the database to provide the 'B' for this question
                        Dim CodeRand As Integer = RandomGet(0, ListidCodes.Length - 1)
                        Dim Listid As ModSt.EnumListid = ModSt.ListidFromCode(ListidCodes(CodeRand))
                        Category = ModQues.QuesCategoryFromListid(Listid)
                        Select Case Listid
                            Case ModSt.EnumListid.Keywords1, ModSt.EnumListid.Keywords2, ModSt.EnumListid.Manual
                                '--filter out all other keywords and such
                                QdNew = SelectFromSegsFilterForTwoword(Segs.ToArray, SelectRangeMain, Category, Qds(i), UsedRefxs, UsedKeys)
                            Case Else
                                QdNew = Qds(i)
                        End Select
                    End If

                    ' A RefxLow of 0 marks a failed pairing. Only the low reference and key are
                    ' recorded here, because a pair partner's reference and key are recorded
                    ' inside SelectFromSegsFilterForTwoword.
                    If QdNew.RefxLow > 0 Then
                        UpdateProgress(True, ReturnQds.Count, SelectMax, "")
                        UsedRefxs.Add(QdNew.RefxLow)
                        UsedKeys.Add(QdNew.Key)
                        Dim CategoryText As String = QuesCategoryTitle(ModInfo.Orgcodex, 0, Category, True, True) & CategoryExtra
                        QdNew.Question = CategoryText & ". " & QdNew.Question
                        ' Answers without "--" are wrapped as "--answer [reference]"; a paired
                        ' answer is already in that form. The answer is then appended to the
                        ' question and cleared.
                        If Not QdNew.Answer.Contains("--") Then QdNew.Answer = "--" & QdNew.Answer & " [" & TextData.Verses(QdNew.RefxLow).Ref & "]"
                        QdNew.Question += vbLf & QdNew.Answer
                        QdNew.Answer = ""

                        QdNew.Setx = 0
                        QdNew.Nbr = 0
                        QdNew.Sort = RandomGet(0, 10000)
                        ReturnQds.Add(QdNew)
                        ' Exiting here returns at most SelectMax items even if more questions
                        ' remain.
                        If ReturnQds.Count = SelectMax Then Exit For
                    End If
                End If 'refcheck
            End If
        Next

        Return ReturnQds
    End Function

    ''' <summary>
    ''' Finds a second seg to pair with Qd for a two-word question. The category is mapped to a list
    ''' id, the segs are narrowed to that id, and two-word entries for the range and Qd's answer
    ''' word are read in random order. The first entry whose partner word matches an unused seg's
    ''' WordxKey wins: its question is joined with " AND, ", both answers are listed with their
    ''' references, and the partner's reference and key are recorded. With no match, an empty new Qd
    ''' is returned.
    ''' </summary>
    Private Function SelectFromSegsFilterForTwoword(ByVal Segs() As ModQues.StructQuesSeg, ByVal Range As ModSt.StructRange, ByVal Category As ModQues.EnumQuesCategoryBBX, ByVal Qd As ModQues.StructQuesQd, ByRef UsedRefxs As List(Of Integer), ByRef UsedKeys As List(Of Integer)) As ModQues.StructQuesQd
        Dim ReturnQd As New ModQues.StructQuesQd
        Dim SegsFiltered As List(Of ModQues.StructQuesSeg)
        Dim SelectListid As ModSt.EnumListid = ModQues.QuesCategoryListid(ModQues.EnumQuesKindBBX.BoCategory, Category)

        ' An empty target suits this call because keyword and other list-id filters never read it.
        SegsFiltered = SelectFromSegsFilterForListid(Segs, SelectListid, "")

        If SegsFiltered.Count > 0 Then
            Dim WordxAnswerA As Integer = ModSt.WordWordx(Qd.Answer)
            Dim TwowordEntries As ModSt.StructEntry() = ModSt.TwowordDbread(Range, New ModSt.EnumListid() {SelectListid}, WordxAnswerA, -1, EnumSortOrder.Random)
            If Not TwowordEntries Is Nothing Then
                For Each TwowordEntry As ModSt.StructEntry In TwowordEntries
                    For Each SegB As ModQues.StructQuesSeg In SegsFiltered
                        ' A partner must not already be used; its WordxKey has to equal the
                        ' entry's XWordxKey.
                        If Not UsedKeys.Contains(SegB.Key) And SegB.WordxKey = TwowordEntry.XWordxKey Then
                            ReturnQd = Qd
                            ReturnQd.Question += " AND, " & SegB.Question
                            ReturnQd.Answer = "--" & ReturnQd.Answer & " [" & TextData.Verses(Qd.RefxLow).Ref & "]"
                            ReturnQd.Answer += vbLf & "--" & SegB.Answer & " [" & TextData.Verses(SegB.Location.Refx).Ref & "]"
                            UsedRefxs.Add(SegB.Location.Refx)
                            UsedKeys.Add(SegB.Key)
                            Exit For
                        End If
                    Next
                    ' An unset Answer compares equal to "" in Visual Basic, so the outer loop
                    ' keeps going until a partner has filled in the answer.
                    If ReturnQd.Answer <> "" Then Exit For
                Next
            End If
        End If

        Return ReturnQd
    End Function
	''' <summary>
	''' Returns the segs that match a list id. None needs an exact answer match to SelectTarget.
	''' BeginWith, EndWith and Contain need single-word answers that fit the target. Keyword ids
	''' compare Keywordx, and every other id looks in the seg's Listids. All but None also reject
	''' answers that IsCommonWord flags. A Nothing array gives an empty list; with an empty target,
	''' BeginWith, EndWith and Contain accept every single-word, non-common answer, since every
	''' string starts with, ends with and contains "".
	''' </summary>
	Public Function SelectFromSegsFilterForListid(ByVal Segs() As ModQues.StructQuesSeg, ByVal SelectListid As ModSt.EnumListid, ByVal SelectTarget As String) As List(Of ModQues.StructQuesSeg)
		Dim SegsFiltered As New List(Of ModQues.StructQuesSeg)
		Dim Filter As Boolean
		If Not Segs Is Nothing Then
			For Each Seg As ModQues.StructQuesSeg In Segs
				Filter = False
				Select Case SelectListid
					Case ModSt.EnumListid.None
                        If Seg.Answer = SelectTarget Then
                            Filter = True
                        End If
                    Case EnumListid.BeginWith
                        If Seg.Answer.StartsWith(SelectTarget) And Not Seg.Answer.Contains(" ") And Not IsCommonWord(Seg.Answer) Then
                            Filter = True
                        End If
                    Case EnumListid.EndWith
                        If Seg.Answer.EndsWith(SelectTarget) And Not Seg.Answer.Contains(" ") And Not IsCommonWord(Seg.Answer) Then
                            Filter = True
                        End If
                    Case EnumListid.Contain
                        If Seg.Answer.Contains(SelectTarget) And Not Seg.Answer.Contains(" ") And Not IsCommonWord(Seg.Answer) Then
                            Filter = True
                        End If
                    Case ModSt.EnumListid.Keywords1, ModSt.EnumListid.Keywords2
						' Keyword segs are matched on their Keywordx field, not on the Listids
						' collection.
						If Seg.Keywordx = SelectListid And Not IsCommonWord(Seg.Answer) Then
							Filter = True
						End If
                    Case Else
                        If Seg.Listids.Contains(SelectListid) And Not IsCommonWord(Seg.Answer) Then
                            Filter = True
                        End If
                    End Select
                If Filter Then
                    SegsFiltered.Add(Seg)
                End If
            Next
        End If

        Return SegsFiltered
    End Function
    ''' <summary>
    ''' Select Case True takes the first radio that is checked; if neither is checked, OutputMode
    ''' keeps its old value. Set-count controls are enabled only in set mode, and the question-count
    ''' controls only in question mode.
    ''' </summary>
    Private Sub UpdateRad()
        Select Case True
            Case RadSelectQues.Checked
                OutputMode = ModQues.EnumQuesOutputMode.Questions
            Case RadSelectSet.Checked
                OutputMode = ModQues.EnumQuesOutputMode.SetRegulation
        End Select

        LabSetNotice.Visible = RadSelectSet.Checked
        CboExSetMax.Enabled = RadSelectSet.Checked
        CboExSetQuesPer.Enabled = RadSelectSet.Checked
        TxtExQuesMax.Enabled = RadSelectQues.Checked
        ChkQuesRandom.Enabled = RadSelectQues.Checked
    End Sub

    ''' <summary>
    ''' Does nothing until Loaded. It stores settings and takes a fresh copy of the range with
    ''' ReviewFlag cleared. In question mode it adds the checked-category SQL and refreshes the
    ''' per-category counts, then counts matches across every file and shows the total. SelectSql is
    ''' cleared at the start and assigned only at the end.
    ''' </summary>
    Private Sub UpdateSelect()
        Dim SelectSql0 As String
        Dim QdCount As Integer

        If Loaded Then
            UpdateCursor(True, Cursors.WaitCursor)

            '-apply filters
            UpdateSettings()
            Me.SelectSql = ""

            '-get sql
            Me.SelectRangeMain = RangeMain.gp
            Me.SelectRangeMain.ReviewFlag = False

            Dim SelectSqlLsv As String = String.Empty
            Select Case OutputMode
                Case ModQues.EnumQuesOutputMode.Questions
                    ' SqlLsv builds the condition for the checked categories, and SqlParen wraps
                    ' it so it can be combined with the range SQL.
                    SelectSqlLsv = SqlLsv(LsvExQues0)
                    SelectSqlLsv = SqlParen(SelectSqlLsv)
                    Dim NoRange As New ModSt.StructRange
                    ' Per-category counts use the range SQL with no category filter, so each
                    ' category's figure does not depend on which other categories are checked.
                    Dim SqlCnt As String = ModQues.QuesSql(SelectRangeMain, NoRange, False, SettingsLocal(0, iSetQuesSortOutOfStock).Bool, "", False)
                    QuesSellistCounts(PublicFiles.ToArray, LsvExQues0, 0, SqlCnt)
            End Select

            ' In set mode SelectSqlLsv stays empty, so both the count and SelectSql cover the
            ' whole range with no category filter.
            SelectSql0 = ModQues.QuesSql(SelectRangeMain, New ModSt.StructRange, False, SettingsLocal(0, iSetQuesSortOutOfStock).Bool, SelectSqlLsv, False)
            For Each File As String In PublicFiles
                ' The total is the sum of the per-file counts; for example, 40 and 25 across two
                ' files shows 65.
                QdCount += QuesFileToCount(File, SelectSql0)
            Next

            '-display results
            LnkAvailable.Text = QdCount.ToString

            Me.SelectSql = SelectSql0

            UpdateCursor(True, Cursors.Default)
        End If
    End Sub

    ''' <summary>
    ''' Copies the control values into SettingsLocal without writing them to disk; Generate saves
    ''' them afterwards. Val reads the leading number, so "12" gives 12 and an empty box gives 0.
    ''' The questions-per-set text is read from the selected ComboExItem, so an item must be
    ''' selected.
    ''' </summary>
    Private Sub UpdateSettings()
        SettingsLocal(0, iSetQuesOutputMode).Int = OutputMode
        SettingsLocal(0, iSetQuesMax).Int = Val(TxtExQuesMax.Txt.Text)
        SettingsLocal(0, iSetQuesRandom).Bool = ChkQuesRandom.Checked
        SettingsLocal(0, iSetSelectSetNbr).Int = Val(CboExSetMax.Cbo.Text)
        Dim CBExItem As ComboExItem = CType(CboExSetQuesPer.Cbo.SelectedItem, ComboExItem)
        SettingsLocal(0, iSetAutorefSetQuesPerText).Str = CBExItem.Text
    End Sub

    ''' <summary>
    ''' With exactly one database the heading is that file's name passed through FilenameEdit and
    ''' cut at "." by Truncate; with more than one it is fixed text.
    ''' </summary>
    Private Function SetHeading() As String
        Dim ReturnString As String = String.Empty

        If PublicFiles.Count = 1 Then
            ReturnString = Truncate(FilenameEdit(PublicFiles(0), True), ".", "")
        Else
            ReturnString = "Multiple Databases"
        End If

        Return ReturnString
    End Function

    Private Sub ChkOptionsUniqueRefs_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs)

    End Sub

    ''' <summary>
    ''' Loads the autobonus questions and segs for the range; when the segs come back Nothing, it
    ''' returns an empty list. Drivers are built once and shared by every set and attempt, so a
    ''' driver marked Used stays used for later sets. Each set is tried up to AttempMaxForSetGen
    ''' times, then bonuses are merged in for team play; the first set that fails ends generation.
    ''' Used counts of completed sets are then written to the databases. SetDoneMax is incremented
    ''' once for each completed set.
    ''' </summary>
    Private Function JeopardyFromSegs(ByRef RegulationJeopardy As ModQuesRegulationJeopardy.StructQuesRegulationJeopardy, ByVal ShowProgress As Boolean, ByVal ShowDuplicatedMessage As Boolean, ByRef SetDoneMax As Integer) As List(Of ModQues.StructQuesQd)
        Dim Qds As New List(Of ModQues.StructQuesQd)
        Dim Qds2 As List(Of ModQues.StructQuesQd)
        Dim QdAll() As ModQues.StructQuesQd
        Dim SegAll() As ModQues.StructQuesSeg

        QdAll = ModQuesAutobo.QuesAutoboQdsDbLoad(RegulationJeopardy.Range, ShowProgress)

        '--get segs
        SegAll = ModQues.QuesSegsDbLoad(RegulationJeopardy.Range, "", ShowProgress)
        If SegAll IsNot Nothing Then
            Dim Drivers() As ModSt.StructListidInfo

            Drivers = JeopardyDriversGet(RegulationJeopardy, SegAll)

            Dim DuplicatedBonuses As New List(Of String)

            With RegulationJeopardy
                ' Whether the range forms one block, and its chapter-max value, are computed once
                ' here and copied into SetUp below.
                .RangeIsSingleBlock = ModSt.RangeBlockxs(.Range).Count = 1
                .RangeHasChapterMax = ModSt.RangeChaptersMax(.Range)

            End With
            ' Batch.Used is reset on every call, so each Force pass in Generate starts with no
            ' used Guids.
            ModQuesRegulationJeopardy.QuesRegulationJeopardyUsedInit(RegulationJeopardy.Batch.Used)

            '--circulate through all sets
            Dim SetUp As New ModQuesRegulationJeopardy.StructQuesRegulationJeopardy
            With SetUp
                .CompetitionType = RegulationJeopardy.CompetitionType
                .Range = RegulationJeopardy.Range
                .RangeIsSingleBlock = RegulationJeopardy.RangeIsSingleBlock
                .RangeHasChapterMax = RegulationJeopardy.RangeHasChapterMax
                .SetQuesExtraBo = RegulationJeopardy.SetQuesExtraBo
                ModQuesRegulationJeopardy.QuesRegulationJeopardyInit(True, False, SetUp)
            End With

            Dim AllQdsDone As New List(Of ModQues.StructQuesQd)
            For Each Setx As Integer In RegulationJeopardy.Setxs
                Dim SetDoneFlag As Boolean = False
                For SetxTry As Integer = 1 To AttempMaxForSetGen
                    ' The message names the pass from Force and, after the first try, the attempt;
                    ' for example, Pansy on the third try for set 2 reads "Generating set 2 second
                    ' pass attempt 3".
                    Dim ProgressMessage As String = "Generating set " & Setx.ToString
                    Select Case RegulationJeopardy.Force
                        Case ModQuesRegulationJeopardy.EnumQuesRegulationJeopardyForce.Pansy
                            ProgressMessage &= " second pass"
                        Case ModQuesRegulationJeopardy.EnumQuesRegulationJeopardyForce.Brute
                            ProgressMessage &= " third pass"
                    End Select
                    If SetxTry > 1 Then
                        ProgressMessage &= " attempt " & SetxTry.ToString
                    End If
                    UpdateMessage(True, ProgressMessage, False)

                    ' Both set states and SetUp's bonus limits are reset on every attempt, so a
                    ' failed attempt's counts do not carry over.
                    ModQuesRegulationJeopardy.QuesRegulationJeopardySetInit(RegulationJeopardy.Set)
                    ModQuesRegulationJeopardy.QuesRegulationJeopardySetInit(SetUp.Set)

                    ModQuesRegulationJeopardy.QuesRegulationJeopardyBonusLimits(Setx, SetUp)
                    ModQuesRegulationJeopardy.QuesRegulationJeopardyInit(False, True, SetUp)

                    ' Assigned after the set is reset, so every set allows at most one question
                    ' whose text contains "Two-Part".
                    RegulationJeopardy.Set.Limits.TwoPart = 1

                    Dim QdsSet As List(Of ModQues.StructQuesQd) = JeopardyFromSegsGetSet(RegulationJeopardy, Setx, SegAll, ShowProgress, Drivers)

                    ' Only an exact count of SetQuesPer plus SetQuesExtraTu counts as success, for
                    ' example 5 + 0 = 5 without AdminMode; anything else moves on to the next
                    ' attempt.
                    If QdsSet.Count = RegulationJeopardy.SetQuesPer + RegulationJeopardy.SetQuesExtraTu Then
                        SetDoneFlag = True

                        ModQuesRegulationJeopardy.QuesRegulationJeopardyMix(RegulationJeopardy, QdsSet)

                        ' Individual play only renumbers the set; team play first copies the set's
                        ' used Guids into SetUp so bonuses avoid them, then asks for bonuses.
                        Select Case RegulationJeopardy.CompetitionType
                            Case ModQues.EnumQuesCompetitionType.PracticeIndi
                                '--renumber if need
                                Dim QdsRenumbered As List(Of ModQues.StructQuesQd)
                                QdsRenumbered = ModQuesRegulationJeopardy.QuesRegulationJeopardyRenumber(QdsSet)
                                QdsSet.Clear()
                                QdsSet.AddRange(QdsRenumbered)
                            Case Else
                                '--bonuses
                                SetUp.Set.Used.Guids.AddRange(RegulationJeopardy.Set.Used.Guids)
                                ' If the first bonus request returns nothing, SetDoneFlag goes
                                ' back to False; the Exit For below still ends the attempts, so
                                ' the outer check stops every remaining set.
                                Qds2 = ModQuesRegulationJeopardy.QuesRegulationJeopardyBonus(Setx, 10, False, SetUp, QdAll, SegAll, DuplicatedBonuses)
                                If Qds2.Count > 0 Then
                                    Dim Bonus As List(Of ModQues.StructQuesQd) = ModQuesRegulationJeopardy.QuesRegulationJeopardyBonus(Setx, 1, True, SetUp, QdAll, SegAll, DuplicatedBonuses)
                                    Qds2.AddRange(Bonus)
                                    Dim QdsMerged() As ModQues.StructQuesQd = ModQuesRegulationJeopardy.QuesRegulationJeopardyMergeWithBonuses(QdsSet, Qds2)
                                    QdsSet.Clear()
                                    QdsSet.AddRange(QdsMerged)
                                Else
                                    SetDoneFlag = False
                                End If
                        End Select

                        ' Results are kept only when progress was not cancelled; the used counts
                        ' are then incremented, and SetUp's used Guids and the set's questions are
                        ' added to the batch.
                        If SetDoneFlag And Not ProgressCanceled Then
                            '--done
                            ModQuesRegulationJeopardy.QuesJeopardyUsedCountIncrement(SetUp, SegAll, QdAll)

                            RegulationJeopardy.Batch.Used.Guids.AddRange(SetUp.Set.Used.Guids)
                            AllQdsDone.AddRange(QdsSet)
                            SetDoneMax += 1
                        End If

                        Exit For 'setxtrys
                    End If
                Next

                ' With 3 sets requested and set 2 failing, SetDoneMax ends at 1 and only set 1's
                ' questions are returned.
                If Not SetDoneFlag Then Exit For 'Setxs
            Next

            UpdateMessage(True, "", False)

            '--were bonuses duplicated?
            If ShowDuplicatedMessage And DuplicatedBonuses.Count > 0 Then
                MessageBox.Show("Could not find enough unique bonuses based on the range you set, so bonuses were duplicated in these rounds:" & vbCrLf & vbCrLf &
                                                    Join(DuplicatedBonuses.ToArray, vbLf), ProgTitle, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If

            '--write the used counts of the segs and questions back to the databases
            If AllQdsDone.Count > 0 Then
                Qds.AddRange(AllQdsDone)

                Dim SqlUsedCounts As New List(Of String)
                Dim SegsDone As New List(Of Guid)
                For Each SegUsed As Guid In RegulationJeopardy.Batch.Used.Guids
                    If Not SegsDone.Contains(SegUsed) Then
                        SegsDone.Add(SegUsed)
                        Dim IndexX As Integer = Array.FindIndex(SegAll, Function(f) f.Guid = SegUsed)
                        If IndexX >= 0 Then
                            SqlUsedCounts.Add("UPDATE Segs SET SegsUsedCount=" & SegAll(IndexX).UsedCount.ToString &
                                                " WHERE SegsGuid='" & SegUsed.ToString & "'")
                        End If
                    End If
                Next
                Try
                    ' Write failures are reported to the user. The generated sets are still
                    ' returned.
                    ModSql.SQLiteCmd(QuesFileSegs, SqlUsedCounts)
                Catch ex As Exception
                    MessageBox.Show("Could not save the used counts of the segs:" & vbCrLf & ex.Message, ProgTitle, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                End Try

                ' The lists are reused for the question table: the same Guids are looked up in
                ' QdAll, and matches update QuesUsedCount in QuesFileAutobonus.
                SqlUsedCounts.Clear()
                SegsDone.Clear()
                For Each QdUsed As Guid In RegulationJeopardy.Batch.Used.Guids
                    If Not SegsDone.Contains(QdUsed) Then
                        SegsDone.Add(QdUsed)
                        Dim IndexX As Integer = Array.FindIndex(QdAll, Function(f) f.Guid = QdUsed)
                        If IndexX >= 0 Then
                            SqlUsedCounts.Add("UPDATE Ques SET QuesUsedCount=" & QdAll(IndexX).UsedCount.ToString &
                                                " WHERE QuesGuid='" & QdUsed.ToString & "'")
                        End If
                    End If
                Next
                Try
                    ModSql.SQLiteCmd(QuesFileAutobonus, SqlUsedCounts)
                Catch ex As Exception
                    MessageBox.Show("Could not save the used counts of the questions:" & vbCrLf & ex.Message, ProgTitle, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                End Try

            End If


        End If '--if segs


        Return Qds
    End Function

    ''' <summary>
    ''' Builds the shuffled list of list-id drivers that fills each set. Every genre except
    ''' BlankerBloc that has list ids and a nonzero limit for the current organisation contributes
    ''' one entry per list id. Each entry is then copied once per point of its rounded-up percentage
    ''' and given a random key. Sorting on that key gives a random order in which list ids with a
    ''' higher percentage appear more often.
    ''' </summary>
    Private Function JeopardyDriversGet(ByVal RegulationJeopardy As ModQuesRegulationJeopardy.StructQuesRegulationJeopardy, ByVal Segs() As ModQues.StructQuesSeg) As ModSt.StructListidInfo()
        Dim ListidIsEmpty As Integer = 0
        ' Every pass except Brute adds 1 to each genre and list-id limit; for example, BBT Manual
        ' allows 3 questions per set instead of 2, and Brute keeps the base limits.
        If RegulationJeopardy.Force <> ModQuesRegulationJeopardy.EnumQuesRegulationJeopardyForce.Brute Then ListidIsEmpty = 1

        '--setup - collect all the listids and genres
        Dim ListidInfos As New List(Of ModSt.StructListidInfo)
        For Each Genre As ModSt.EnumGenre In System.Enum.GetValues(GetType(ModSt.EnumGenre))
            If Genre = ModSt.EnumGenre.BlankerBloc Then Continue For

            Dim Listids As List(Of ModSt.EnumListid) = ModQuesRegulationJeopardy.QuesRegulationJeopardyListidsFromGenre(Genre)
            If Not Listids Is Nothing Then

                Dim Tables() As Integer = Nothing
                Dim GenreLimit As Integer = 0
                Select Case ModInfo.Orgcodex
                    Case EnumOrgcodex.BBT
                        Select Case Genre
                            Case ModSt.EnumGenre.Spelling : GenreLimit = 1 + ListidIsEmpty
                            Case ModSt.EnumGenre.Keyword : GenreLimit = 1 + ListidIsEmpty
                            Case ModSt.EnumGenre.Manual : GenreLimit = 2 + ListidIsEmpty
                            Case ModSt.EnumGenre.Phrase : GenreLimit = 2 + ListidIsEmpty
                            Case ModSt.EnumGenre.TwoWord : GenreLimit = 1 + ListidIsEmpty
                            Case ModSt.EnumGenre.PutTogether : GenreLimit = 1 + ListidIsEmpty
                            Case ModSt.EnumGenre.Mystery : GenreLimit = 1 + ListidIsEmpty
                        End Select
                    Case EnumOrgcodex.BBB
                        Select Case Genre
                            Case ModSt.EnumGenre.MemoryVerse : GenreLimit = 1
                            Case ModSt.EnumGenre.Spelling
                                ' BBB Spelling gives its list ids their own limits, taken in order
                                ' from this table instead of the default 1.
                                Tables = New Integer() {2, 2}
                                GenreLimit = 2 + ListidIsEmpty
                            Case ModSt.EnumGenre.Keyword : GenreLimit = 1 + ListidIsEmpty
                            Case ModSt.EnumGenre.Manual : GenreLimit = 2 + ListidIsEmpty
                            Case ModSt.EnumGenre.Phrase : GenreLimit = 1 + ListidIsEmpty
                            Case ModSt.EnumGenre.FromSection : GenreLimit = 1 + ListidIsEmpty
                            Case ModSt.EnumGenre.Mystery : GenreLimit = 1 + ListidIsEmpty
                        End Select
                End Select

                If Not Listids Is Nothing And GenreLimit > 0 Then
                    '--add all the selected listids to listidinfos
                    For i As Integer = 0 To Listids.Count - 1
                        Dim ListidLimit As Integer = 1
                        If Tables IsNot Nothing Then ListidLimit = Tables(i)
                        ListidLimit += ListidIsEmpty
                        Dim LII As New ModSt.StructListidInfo
                        With LII
                            .Listid = Listids(i)
                            .ListidLimit = ListidLimit
                            .Genre = Genre
                            .GenreLimit = GenreLimit
                        End With
                        ListidInfos.Add(LII)
                    Next
                End If
            End If
        Next

        '--count percentage
        Dim ListidInfosArray() As ModSt.StructListidInfo = ListidInfos.ToArray
        Dim PercentageAccountedFor As Integer = 0
        ' BeginWith, EndWith, the two FromSection ids and Mystery get fixed shares; the
        ' put-together ids get a Count instead; ChapterId gets nothing. What the fixed shares
        ' leave out of 100 is spread over the counted ids below; with one each of BeginWith,
        ' EndWith, FromSectionSame and Mystery, that is 100 - 85 = 15.
        For i As Integer = 0 To ListidInfosArray.Length - 1
            Select Case ListidInfosArray(i).Listid
                Case ModSt.EnumListid.ChapterId
                '--nothing
                Case ModSt.EnumListid.PutTogetherCommonPhrase, ModSt.EnumListid.PutTogetherNonsensePhrase
                    Dim PutTogethersMax As Object = ModSql.SQLiteScalar(PathProgFiles & "\" & FileWithOrgcode(FilePrquestionsProg) & ExtWithDot(EnumExt.datadb), "SELECT COUNT(PutTogetherKey) FROM PutTogether WHERE PutTogetherListid=" & CInt(ListidInfosArray(i).Listid).ToString)
                    Dim Refxs() As Integer = ModSt.RangeRefxs(RegulationJeopardy.Range, False)
                    Dim Percent As Single = Refxs.Length / ModSt.TextData.Verses.GetUpperBound(0)
                    ' The database row count is halved and scaled by the range's share of verses;
                    ' for example, 200 rows and a range covering a tenth of the verses gives 100 ×
                    ' 0.1 = 10.
                    ListidInfosArray(i).Count = (PutTogethersMax / 2) * Percent

                Case ModSt.EnumListid.BeginWith : ListidInfosArray(i).Percentage = 15
                Case ModSt.EnumListid.EndWith : ListidInfosArray(i).Percentage = 10
                Case ModSt.EnumListid.FromSectionSame, ModSt.EnumListid.FromSectionDifferent : ListidInfosArray(i).Percentage = 30
                Case ModSt.EnumListid.Mystery : ListidInfosArray(i).Percentage = 30
            End Select
            PercentageAccountedFor += ListidInfosArray(i).Percentage
        Next
        Dim PercentageRandom As Integer = 100 - PercentageAccountedFor

        '--count up how many times each listid appears in the database
        For Each Seg As ModQues.StructQuesSeg In Segs
            If Seg.Listids.Count > 0 Then
                For Each Listid As ModSt.EnumListid In Seg.Listids
                    Dim LiiIndex As Integer = Array.FindIndex(ListidInfosArray, Function(f) f.Listid = Listid)
                    If LiiIndex >= 0 Then
                        Select Case Listid
                            Case ModSt.EnumListid.BeginWith, ModSt.EnumListid.EndWith : ListidInfosArray(LiiIndex).Count += 0.4
                            Case ModSt.EnumListid.FromSectionSame, ModSt.EnumListid.FromSectionDifferent, ModSt.EnumListid.Mystery : ListidInfosArray(LiiIndex).Count += 0.5
                            Case Else
                                ListidInfosArray(LiiIndex).Count += 1
                        End Select
                    End If
                Next
            End If
        Next

        '--count up all the counts from above and assign percentages 
        Dim PercentageTotal As Double = 0
        For i As Integer = 0 To ListidInfosArray.Length - 1
            PercentageTotal += ListidInfosArray(i).Count
        Next
        ' Every id with a Count gets that share of the remainder, and this replaces any fixed
        ' percentage; for example, Counts of 30 and 10 with 20 left give 15 and 5. Ids with no
        ' Count keep their fixed share, and the guard means the total is never 0 when it is
        ' divided by.
        For i As Integer = 0 To ListidInfosArray.Length - 1
            If ListidInfosArray(i).Count > 0 Then
                ListidInfosArray(i).Percentage = ListidInfosArray(i).Count / PercentageTotal * PercentageRandom
            End If
        Next
        Dim ListidInfosWithRandomList As New List(Of ModSt.StructListidInfo)
        For i As Integer = 0 To ListidInfosArray.Length - 1
            ' Math.Ceiling rounds each share up, so 4.2 gives 5 copies, while a share of 0 gives
            ' none and drops that id from the drivers.
            Dim PercentageAttempt As Integer = Math.Ceiling(ListidInfosArray(i).Percentage)
            For j As Integer = 1 To PercentageAttempt
                Dim LII As New ModSt.StructListidInfo
                With LII
                    .Listid = ListidInfosArray(i).Listid
                    .ListidLimit = ListidInfosArray(i).ListidLimit
                    .Genre = ListidInfosArray(i).Genre
                    .GenreLimit = ListidInfosArray(i).GenreLimit
                    .Random = RandomGet(0, 99999)
                End With
                ListidInfosWithRandomList.Add(LII)
            Next
        Next

        '--get array now sorted by random number ("percentages")
        Dim GetDrivers() As ModSt.StructListidInfo = ListidInfosWithRandomList.ToArray
        Array.Sort(GetDrivers, New ModSt.IComparerSortListidInfo(EnumSortOrder.Random))

        Return GetDrivers
    End Function

    ''' <summary>
    ''' Walks the drivers in order and asks QuesRegulationJeopardyGen for one question per usable
    ''' driver. A driver is skipped if it is already used or if its list id or genre has reached its
    ''' limit for this set. A "Two-Part" question is accepted only while fewer than Limits.TwoPart
    ''' are in the set. Once SetQuesPer questions are held, SetQuesExtraTu Mystery extras are added.
    ''' The list comes back empty unless both counts are reached exactly.
    ''' </summary>
    Private Function JeopardyFromSegsGetSet(ByRef RegulationJeopardy As ModQuesRegulationJeopardy.StructQuesRegulationJeopardy, ByVal Setx As Integer, ByVal Segs() As ModQues.StructQuesSeg, ByVal ShowProgress As Boolean, ByRef Drivers() As ModSt.StructListidInfo) As List(Of ModQues.StructQuesQd)
        Dim Qds As New List(Of ModQues.StructQuesQd)
        Dim QdsExtra As List(Of ModQues.StructQuesQd)
        Dim QdsBo As List(Of ModQues.StructQuesQd)

        For i As Integer = 0 To Drivers.Length - 1
            Dim Listid As ModSt.EnumListid = Drivers(i).Listid
            Dim Genre As ModSt.EnumGenre = Drivers(i).Genre

            If Not Drivers(i).Used Then
                If Drivers(i).ListidLimit > 0 And RegulationJeopardy.Set.Counts.Listid(Listid) < Drivers(i).ListidLimit Then
                    If Drivers(i).GenreLimit > 0 And RegulationJeopardy.Set.Counts.Genre(Genre) < Drivers(i).GenreLimit Then
                        Dim Qd As ModQues.StructQuesQd = ModQuesRegulationJeopardy.QuesRegulationJeopardyGen(RegulationJeopardy, Segs, Listid, "", ShowProgress)
                        ' A RefxLow of 0 means no question could be generated for that list id, so
                        ' the driver stays unused and can be tried again later.
                        If Qd.RefxLow > 0 Then
                            Dim TwoPartFlag As Boolean = Qd.Question.Contains("Two-Part")
                            If Not TwoPartFlag Or (TwoPartFlag And RegulationJeopardy.Set.Counts.TwoPart < RegulationJeopardy.Set.Limits.TwoPart) Then
                                ' Only this copy of the driver is marked used; other copies of the
                                ' same list id remain, and are limited by the per-set list-id and
                                ' genre counts.
                                Drivers(i).Used = True
                                RegulationJeopardy.Set.Counts.Listid(Listid) += 1
                                RegulationJeopardy.Set.Counts.Genre(Genre) += 1
                                If TwoPartFlag Then
                                    RegulationJeopardy.Set.Counts.TwoPart += 1
                                End If
                                Qd.Setx = Setx
                                If Qds.Count > 0 Then
                                    For Each QdFound As ModQues.StructQuesQd In Qds
                                        ' A repeated header gets "More " prepended; since the
                                        ' comparison is with the original header, a second and a
                                        ' third "Keyword" both become "More Keyword".
                                        If QdFound.Header = Qd.Header Then
                                            Qd.Header = "More " & Qd.Header
                                            Exit For
                                        End If
                                    Next
                                End If
                                Qds.Add(Qd)

                                If Qds.Count = RegulationJeopardy.SetQuesPer Then Exit For
                            End If
                        End If
                    End If
                End If
            End If
        Next

        '--extra tossups
        QdsExtra = New List(Of ModQues.StructQuesQd)
        ' Extras are requested only for a full set, always with the Mystery list id, one call per
        ' SetQuesExtraTu.
        If Qds.Count = RegulationJeopardy.SetQuesPer Then
            For GetExtra As Integer = 1 To RegulationJeopardy.SetQuesExtraTu
                Dim Qd As ModQues.StructQuesQd = ModQuesRegulationJeopardy.QuesRegulationJeopardyGen(RegulationJeopardy, Segs, ModSt.EnumListid.Mystery, "", ShowProgress)
                If Qd.RefxLow > 0 Then
                    Dim XP2 As String = "Mystery! for _____ points: "
                    ' The prefix with its blank for points goes at the start of the question and
                    ' again after each "▓" marker in the question text.
                    Qd.Question = XP2 & Qd.Question.Replace("▓", "▓" & XP2)
                    Qd.Setx = Setx
                    Qd.Header = "EXTRA TOSS-UPS"
                    Qd.Extra = True
                    QdsExtra.Add(Qd)
                End If
            Next
        End If

        '--merge qds with extras
        QdsBo = New List(Of ModQues.StructQuesQd)
        ' A short main set or too few extras returns an empty list, which fails the exact-count
        ' check in JeopardyFromSegs and leads to another attempt.
        If Qds.Count = RegulationJeopardy.SetQuesPer And QdsExtra.Count = RegulationJeopardy.SetQuesExtraTu Then
            QdsBo.AddRange(Qds)
            QdsBo.AddRange(QdsExtra)
        End If

        Return QdsBo
    End Function

End Class
