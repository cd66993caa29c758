''' <summary>
''' Runs a self-quiz over the question records in PublicQds, using PublicQi and
''' PublicQuesFormatSettings to describe and format them. The caller must assign these before the
''' form loads, because Load reads PublicQds.Length and builds one LsvExQ row per record. Each row's
''' Tag holds the index of its record, and selecting a row copies that index into Qx and draws the
''' question through QuizShow, with the answer hidden unless ChkAnswer is set. Show reveals the
''' answer and lights the bulb until TmrTimer fires. Right and Wrong set the row's icon, update
''' QuizRight and QuizWrong, and move on through NextQuiz until no unmarked or wrong rows remain.
''' </summary>
Friend Class FrmQuiz

    Public PublicQi As StructQuesQi
    Public PublicQds() As StructQuesQd
    Public PublicQuesFormatSettings As StructQuesFormatSettings

    ''' <summary>
    ''' QuizRight and QuizWrong count rows marked in this session. Qx is the PublicQds index of the
    ''' question on display, read from the selected row's Tag rather than the row position.
    ''' </summary>
    Private QuizRight, QuizWrong As Integer, Qx As Integer
    ''' <summary>
    ''' Stays False until every row exists. Restoring the check boxes in Load raises their
    ''' CheckedChanged handlers, and the flag keeps those handlers from calling QuizShow, which
    ''' reads SelectedItems(0).
    ''' </summary>
    Private Loaded As Boolean
    Private Sub FrmQuizKeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles Me.KeyDown
        If (e.KeyCode = System.Windows.Forms.Keys.Escape) Then
            Me.Close()
        End If
    End Sub

    Private Sub FrmQuizLoad(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Call FrmInit(Me, ImageListGetImage(FrmBitmaps.Iml16x16, "Quiz"), "Quiz", Nothing, Nothing)

        ButShow.Image = ImageListGetImage(FrmBitmaps.Iml32x32, "QuizShow")
        ButRight.Image = ImageListGetImage(FrmBitmaps.Iml32x32, "QuizRight")
        ButWrong.Image = ImageListGetImage(FrmBitmaps.Iml32x32, "QuizWrong")

        ' Two columns: a label and a value. UpdateStatus addresses the Total, Right and Wrong rows
        ' by position 0, 1 and 2, so they must stay in this order.
        Call LsvColAdd(Me.LsvStats, "", "", 65, HorizontalAlignment.Left, "", False)
        Call LsvColAdd(Me.LsvStats, "", "", 40, HorizontalAlignment.Right, "", False)

        With LsvStats
            .Items.Add(New ListViewItem(New String() {"Total:", PublicQds.Length.ToString}))
            .Items.Add(New ListViewItem(New String() {"Right:", "0"}))
            .Items.Add(New ListViewItem(New String() {"Wrong:", "0"}))
        End With

        With LsvRef
            .SmallImageList = FrmBitmaps.Iml16x16
            .Columns.Add("")
        End With

        Call LsvColWidth(Me.LsvRef, 0%, True)

        ' The keyword option is only visible for BBT and BBB, but its saved value is applied and
        ' used for highlighting under every org.
        ChkKeyword.Visible = OrgcodexIn(EnumOrgcodex.BBT, EnumOrgcodex.BBB)

        ' Setting Checked here fires the CheckedChanged handlers, which write the same values back
        ' to the settings file; Loaded is still False, so nothing is drawn.
        ChkKeyword.Checked = SettingsLocal(0, EnumSettings.QuizChkKeyword).Bool
        ChkAnswer.Checked = SettingsLocal(0, EnumSettings.QuizChkAnswer).Bool

        QuizRight = 0
        QuizWrong = 0

        ' Each row adds to at most one of the two counters, so the Value of QuizRight + QuizWrong
        ' that UpdateStatus sets can reach this maximum but never go past it.
        ProPercent.Maximum = PublicQds.Length
        Call UpdateStatus()

        Call Bulbtimer(False)

        ' Sets how long the bulb stays lit after an answer is revealed, since the Tick handler
        ' turns it off: 3 seconds for BBT and BBB, 30 seconds otherwise.
        Select Case ModInfo.Orgcodex
            Case EnumOrgcodex.BBT, EnumOrgcodex.BBB
                TmrTimer.Interval = 3000 'milliseconds

            Case Else
                TmrTimer.Interval = 30000 'milliseconds

        End Select

        LsvExQ.SmallImageList = FrmBitmaps.Iml16x16
        ' The first column, keyed "RightWrong", has no title; it carries the row's icon, which
        ' records whether the question is unmarked, right, wrong or right after being missed.
        Call LsvColAdd(LsvExQ, "RightWrong", "", 17, HorizontalAlignment.Left, -1, True)

        ' Every org listed below adds a column keyed "Nbr", which QuizShow reads by key from the
        ' selected row.
        Select Case ModInfo.Orgcodex
            Case EnumOrgcodex.BBT, EnumOrgcodex.BBB
                Call LsvColAdd(LsvExQ, "Nbr", "#", 25, HorizontalAlignment.Right, -1, False)
                Call LsvColAdd(LsvExQ, "Ref", "Verse(s)", 100, HorizontalAlignment.Left, -1, False)

            Case EnumOrgcodex.AG, EnumOrgcodex.PH, EnumOrgcodex.UPCJR, EnumOrgcodex.UPCSR
                Call LsvColAdd(LsvExQ, "Set", "Set", 30, HorizontalAlignment.Right, -1, False)
                Call LsvColAdd(LsvExQ, "Nbr", "#", 25, HorizontalAlignment.Right, -1, False)
                Call LsvColAdd(LsvExQ, "Points", "", 17, HorizontalAlignment.Left, -1, True)
                Call LsvColAdd(LsvExQ, EnumQuesModd.AG_Statement.ToString, "", 8, HorizontalAlignment.Left, -1, True)
                Call LsvColAdd(LsvExQ, EnumQuesModd.AG_Scripture.ToString, "", 8, HorizontalAlignment.Left, -1, True)
                Call LsvColAdd(LsvExQ, EnumQuesModd.AG_Application.ToString, "", 8, HorizontalAlignment.Left, -1, True)
                Call LsvColAdd(LsvExQ, "Kind", "", 17, HorizontalAlignment.Left, -1, True)
                Call LsvColAdd(LsvExQ, EnumQuesModd.AG_Complete.ToString, "", 8, HorizontalAlignment.Left, -1, True)
                Call LsvColAdd(LsvExQ, "Ref", "Verse(s)", 65, HorizontalAlignment.Left, -1, False)

            Case EnumOrgcodex.FM
                Call LsvColAdd(LsvExQ, "Set", "Set", 30, HorizontalAlignment.Right, -1, False)
                Call LsvColAdd(LsvExQ, "Nbr", "#", 25, HorizontalAlignment.Right, -1, False)
                Call LsvColAdd(LsvExQ, "Kind", "", 17, HorizontalAlignment.Left, -1, True)
                Call LsvColAdd(LsvExQ, EnumQuesModd.FM_M.ToString, "", 17, HorizontalAlignment.Left, -1, True)
                Call LsvColAdd(LsvExQ, EnumQuesModd.FM_S.ToString, "", 17, HorizontalAlignment.Left, -1, True)
                Call LsvColAdd(LsvExQ, "Ref", "Verse(s)", 65, HorizontalAlignment.Left, -1, False)

            Case EnumOrgcodex.BQF, EnumOrgcodex.NAZ, EnumOrgcodex.AACS
                Call LsvColAdd(LsvExQ, "Set", "Set", 30, HorizontalAlignment.Right, -1, False)
                Call LsvColAdd(LsvExQ, "Nbr", "#", 25, HorizontalAlignment.Right, -1, False)
                Call LsvColAdd(LsvExQ, "Kind", "", 17, HorizontalAlignment.Left, -1, True)
                Call LsvColAdd(LsvExQ, "Ref", "Verse(s)", 65, HorizontalAlignment.Left, -1, False)

            Case EnumOrgcodex.CMA
                Call LsvColAdd(LsvExQ, "Set", "Set", 30, HorizontalAlignment.Right, -1, False)
                Call LsvColAdd(LsvExQ, "Nbr", "#", 25, HorizontalAlignment.Right, -1, False)
                Call LsvColAdd(LsvExQ, "Kind", "", 17, HorizontalAlignment.Left, -1, True)
                Call LsvColAdd(LsvExQ, "Header", "", 50, HorizontalAlignment.Left, -1, False)
                Call LsvColAdd(LsvExQ, "CategoryDescrip", "Int", 50, HorizontalAlignment.Left, -1, False)

            Case EnumOrgcodex.JBQ
                Call LsvColAdd(LsvExQ, "Set", "Set", 30, HorizontalAlignment.Right, -1, False)
                Call LsvColAdd(LsvExQ, "Nbr", "#", 25, HorizontalAlignment.Right, -1, False)
                Call LsvColAdd(LsvExQ, "Points", "", 17, HorizontalAlignment.Left, -1, True)
                Call LsvColAdd(LsvExQ, "Category", "", 17, HorizontalAlignment.Left, -1, True)
                Call LsvColAdd(LsvExQ, "CategoryDescrip", "Category", 115, HorizontalAlignment.Left, -1, False)

        End Select

        Call LsvAutoSizeWidth(Me.LsvExQ)

        PicBoxHiliteQ.Left = LsvExQ.Left + LsvExQ.Width + 5
        Call ControlWidth(PicBoxHiliteQ, ClientSize.Width - PicBoxHiliteQ.Left - 5)

        ' One flag per question, handed to every RandomGetUsed call in the loop below along with
        ' the full index range.
        Dim QsUsed(PublicQds.GetUpperBound(0)) As Boolean

        ' This loop declares its own Qx, which hides the field of the same name, so building the
        ' rows leaves the current-question field untouched.
        For Qx As Integer = 0 To PublicQds.GetUpperBound(0)
            Dim QdRandom As Integer

            ' When PublicQi.SetMax is above zero, rows keep array order; otherwise each row gets
            ' an index from RandomGetUsed, so display order and array order may differ.
            If PublicQi.SetMax > 0 Then
                QdRandom = Qx
            Else
                QdRandom = RandomGetUsed(0, PublicQds.GetUpperBound(0), QsUsed, -1)
            End If

            ' For BBT and BBB the number follows display position, not array index: the third row
            ' shown gets Nbr 3 whatever its QdRandom is.
            Select Case ModInfo.Orgcodex
                Case EnumOrgcodex.BBT, EnumOrgcodex.BBB
                    'add a sequence number
                    PublicQds(QdRandom).Nbr = (Qx + 1)

            End Select

            Dim Lvi As ListViewItem = LsvItemAdd(Me.LsvExQ, False, "")

            Call QuesIndexData(Lvi, PublicQds(QdRandom), PublicQi, False)

            ' The PublicQds index is kept on the row, and the selection, Resize and Click handlers
            ' all get Qx back from it.
            Lvi.Tag = QdRandom

        Next Qx

        Call ControlHeight(LsvExQ, ClientSize.Height - LsvExQ.Top - 3)

        PicBoxHiliteQ.Left = LsvExQ.Left + LsvExQ.Width + 3
        ' Only the highlight panel is anchored on all four sides, so it is the control that grows
        ' and shrinks with the form.
        PicBoxHiliteQ.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
        Call ControlHeight(PicBoxHiliteQ, ClientSize.Height - PicBoxHiliteQ.Top - 3)
        Call ControlWidth(PicBoxHiliteQ, ClientSize.Width - PicBoxHiliteQ.Left - 3)

        PicBulb.Left = ClientSize.Width - PicBulb.Width - 10

        ' Set before the first row is selected, so the selection that follows can reach QuizShow
        ' from the check box handlers as well.
        Loaded = True

        ' Selecting row 0 raises SelectedIndexChanged, which draws the first question.
        Call LsvSelect(Me.LsvExQ, 0)

    End Sub

    Private Sub FrmQuizResize(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Resize
        ' Resize can fire while no row is selected, and QuizShow reads SelectedItems(0).
        ' While Show is still enabled the answer stays hidden.
        If LsvExQ.SelectedItems.Count > 0 Then
            Call QuizShow(Qx, ButShow.Enabled, SettingsLocal(0, EnumSettings.QuizChkAnswer).Bool)
        End If
    End Sub

    Private Sub TmrTimer_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles TmrTimer.Tick
        ' Turning the bulb off also stops the timer, so each lit period ends after a single tick.
        Call Bulbtimer(False)
    End Sub

    Private Sub LsvRef_Click(ByVal sender As Object, ByVal e As EventArgs) Handles LsvRef.Click
        If LsvRef.SelectedItems.Count > 0 Then
            With FrmText
                ' The Tag holds the verse index as a string, written by QuizShow from RefxHigh.
                ' The text form is shown for that verse, owned by this form.
                .PublicRefx = Val(LsvRef.SelectedItems(0).Tag)
                .Owner = Me
                .Show()
                .Activate()
            End With
        End If
    End Sub

    '------------------------------------------------------------------------------
    Private Sub LsvExQ_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles LsvExQ.SelectedIndexChanged
        ' SelectedIndexChanged is raised on deselection too; only a newly selected row is acted
        ' on.
        If LsvExQ.SelectedItems.Count > 0 Then

            Call Bulbtimer(False)

            PicBoxHiliteQ.Clear()

            LsvRef.Items.Clear()

            Qx = Val(LsvExQ.SelectedItems(0).Tag)

            ' Restrict is True, so the answer stays hidden unless the Answer option is on.
            Call QuizShow(Qx, True, SettingsLocal(0, EnumSettings.QuizChkAnswer).Bool)

            ' With answers always shown, the user can mark at once; otherwise Right and Wrong wait
            ' until Show has been pressed.
            ButRight.Enabled = SettingsLocal(0, EnumSettings.QuizChkAnswer).Bool
            ButWrong.Enabled = SettingsLocal(0, EnumSettings.QuizChkAnswer).Bool
            ButShow.Enabled = Not SettingsLocal(0, EnumSettings.QuizChkAnswer).Bool

            If Not SettingsLocal(0, EnumSettings.QuizChkAnswer).Bool Then
                ButShow.Focus()
            End If

        End If

    End Sub

    Private Sub ChkAnswer_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ChkAnswer.CheckedChanged
        ' The option is saved to the local settings file on every toggle, not on close.
        SettingsLocal(0, EnumSettings.QuizChkAnswer).Bool = ChkAnswer.Checked
        Call SettingsSave(0, SettingsLocalFile, SettingsLocal)

        ButShow.Enabled = Not SettingsLocal(0, EnumSettings.QuizChkAnswer).Bool
        ButRight.Enabled = SettingsLocal(0, EnumSettings.QuizChkAnswer).Bool
        ButWrong.Enabled = SettingsLocal(0, EnumSettings.QuizChkAnswer).Bool

        ' Skipped while loading, because the restore in Load arrives before any row is selected.
        If Loaded Then
            Call QuizShow(Qx, True, SettingsLocal(0, EnumSettings.QuizChkAnswer).Bool)
        End If

    End Sub

    Private Sub ChkKeyword_CheckedChanged(sender As Object, e As EventArgs) Handles ChkKeyword.CheckedChanged
        SettingsLocal(0, EnumSettings.QuizChkKeyword).Bool = ChkKeyword.Checked
        Call SettingsSave(0, SettingsLocalFile, SettingsLocal)

        ' The keyword highlight choice only changes formatting, so the same question is simply
        ' drawn again.
        If Loaded Then
            Call QuizShow(Qx, True, SettingsLocal(0, EnumSettings.QuizChkAnswer).Bool)
        End If
    End Sub

    Private Sub ButShow_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ButShow.Click
        ButWrong.Enabled = True
        ButRight.Enabled = True
        ButRight.Focus()
        ButShow.Enabled = False

        ' Restrict is False, so QuizShow skips its hiding step and draws the full question and
        ' answer.
        Call QuizShow(Qx, False, False)
        Call Bulbtimer(True)

    End Sub

    Private Sub ButRight_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ButRight.Click
        ' For an unmarked row (-1), marks it Right and counts it. For a Wrong row, marks it
        ' RightMissed, and the row stays counted as wrong. Any other icon is left alone. In every
        ' case the quiz advances.
        Select Case LsvExQ.SelectedItems(0).ImageIndex
            Case ImageListGetIndex(LsvExQ.SmallImageList, "QuizWrong")
                LsvExQ.SelectedItems(0).ImageIndex = ImageListGetIndex(LsvExQ.SmallImageList, "QuizRightMissed")
            Case -1
                LsvExQ.SelectedItems(0).ImageIndex = ImageListGetIndex(LsvExQ.SmallImageList, "QuizRight")
                QuizRight += 1
                UpdateStatus()

        End Select

        Call NextQuiz()

    End Sub

    Private Sub ButWrong_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ButWrong.Click

        ' For a Right row, the count moves from right to wrong: 3 right and 1 wrong become 2 and
        ' 2. An unmarked row becomes Wrong and is counted. Rows already Wrong or RightMissed keep
        ' their icon and counts.
        Select Case LsvExQ.SelectedItems(0).ImageIndex
            Case ImageListGetIndex(LsvExQ.SmallImageList, "QuizRight")
                LsvExQ.SelectedItems(0).ImageIndex = ImageListGetIndex(LsvExQ.SmallImageList, "QuizWrong")
                QuizRight -= 1
                QuizWrong += 1
                UpdateStatus()

            Case -1
                LsvExQ.SelectedItems(0).ImageIndex = ImageListGetIndex(LsvExQ.SmallImageList, "QuizWrong")
                QuizWrong += 1
                UpdateStatus()

        End Select

        Call NextQuiz()

    End Sub

    Private Sub UpdateStatus()

        LsvStats.Items(0).SubItems(1).Text = PublicQds.Length.ToString
        LsvStats.Items(1).SubItems(1).Text = QuizRight.ToString
        LsvStats.Items(2).SubItems(1).Text = QuizWrong.ToString

        ' Refresh repaints at once, so the counts change before NextQuiz moves the selection.
        ProPercent.Value = QuizRight + QuizWrong

        Refresh()

    End Sub

    Private Sub Bulbtimer(ByVal Onoff As Boolean)

        ' CInt(True) is -1 in Visual Basic, so Abs gives key "Bulb1" for on and "Bulb0" for off.
        PicBulb.Image = ImageListGetImage(FrmBitmaps.Iml32x32, "Bulb" & Math.Abs(CInt(Onoff)).ToString)

        If Onoff Then
            TmrTimer.Start()
        Else
            TmrTimer.Stop()
        End If

    End Sub

    ''' <summary>
    ''' q is a PublicQds index. Restrict asks for the answer to be hidden, and Showanswer overrides
    ''' that and shows everything. Needs a selected row in LsvExQ, because it reads that row's "Nbr"
    ''' text.
    ''' </summary>
    Private Sub QuizShow(ByVal q As Integer, ByVal Restrict As Boolean, ByVal Showanswer As Boolean)

        Dim Qd As StructQuesQd = PublicQds(q)
        Dim QuestionTubo As EnumQuesTubo

        ' Hiding happens only when the answer is not forced on and hiding was asked for. Show
        ' passes Restrict False, so it skips this block.
        If Not Showanswer And Restrict Then
            'usually preserve the answer for quizzing

            Select Case ModInfo.Orgcodex
                Case EnumOrgcodex.BBT, EnumOrgcodex.BBB
                    ' Tossups take the question and answer returned by QuesMap. For bonus
                    ' questions, the full text goes to Answer and Question keeps only the text
                    ' left after QuizRemoveAnswers. Every other org simply blanks the answer.
                    Select Case QuesKindTubo(CType(Qd.Kind, EnumQuesKindBBX))
                        Case EnumQuesTubo.Tossup
                            Dim Qm As StructQuesMap = QuesMap(Qd)
                            Qd.Question = Qm.Question
                            Qd.Answer = Qm.Answer

                        Case EnumQuesTubo.Bonus
                            Qd.Answer = Qd.Question
                            Qd.Question = QuizRemoveAnswers(Qd.Question)

                    End Select

                Case Else
                    Qd.Answer = String.Empty

            End Select

        End If

        ' Worked out after the hiding step, so it sees any edits made there.
        QuestionTubo = QuesQdTubo(Qd)

        With PublicQuesFormatSettings
            .ColorFlag = True
            .Fontx = EnumSettingsFonts.Questions
            .FontSize = SettingsFonts(0, EnumSettingsFonts.Questions).Font.Size
            ' True for every org except BBT and BBB; for those two it is True unless the question
            ' is a bonus.
            .SkipLineBetweenQuesAns = OrgcodexNotIn(EnumOrgcodex.BBT, EnumOrgcodex.BBB) Or (OrgcodexIn(EnumOrgcodex.BBT, EnumOrgcodex.BBB) And QuestionTubo <> EnumQuesTubo.Bonus)
            .ShowVerse = OrgcodexNotIn(EnumOrgcodex.BBT, EnumOrgcodex.BBB)
            .ShowHiliteKeywordsInQuestion = SettingsLocal(0, EnumSettings.QuizChkKeyword).Bool
            .ShowHiliteKeywordsInAnswer = .ShowHiliteKeywordsInQuestion

        End With

        Call QuesPic(PicBoxHiliteQ.PanText, PicBoxHiliteQ.PicText, PublicQi, Qd, LsvExQ.SelectedItems(0).SubItems("Nbr").Text, PublicQuesFormatSettings, True)

        Select Case ModInfo.Orgcodex
            Case EnumOrgcodex.JBQ

            Case Else
                ' JBQ never lists verses. Other orgs list them only when verse text is loaded and
                ' the answer is visible, so references appear only once the answer can be seen.
                If TextData.Verses.GetUpperBound(0) > 0 And (Not Restrict Or SettingsLocal(0, EnumSettings.QuizChkAnswer).Bool) Then
                    LsvRef.Items.Clear()


                    ' References are parsed from the question text. Each one becomes a row in
                    ' LsvRef tagged with RefxHigh, the index LsvRef_Click later opens.
                    Dim Rx() As StructRef = RefGet(Qd.Question, True, True, False)
                    If Rx IsNot Nothing Then
                        For Each Rc As StructRef In Rx
                            With LsvRef.Items.Add(New ListViewItem(New String() {TextData.Verses(Rc.RefxHigh).Ref}, RangeFilterImageIndex(ModInfo.Orgcodex, TextData.Verses(Rc.RefxHigh)._Memory, TextData.Verses(Rc.RefxHigh)._MemoryConsec)))
                                .Tag = Rc.RefxHigh.ToString
                            End With
                        Next Rc

                        Call LsvSelect(Me.LsvRef, 0)

                    End If

                End If

        End Select

        ' Reached from Show, or from a resize after Show, while answers are hidden, so the bulb is
        ' lit as the answer appears.
        If Not Restrict And Not SettingsLocal(0, EnumSettings.QuizChkAnswer).Bool Then
            Call Bulbtimer(True)
        End If

    End Sub

    ''' <summary>
    ''' Looks for the next row still to quiz: one that is unmarked or marked Wrong. Rows marked
    ''' Right or RightMissed are done.
    ''' </summary>
    Private Sub NextQuiz()

        Dim QxIndexNext As Integer = -1
        Dim QxIndexMissed As Integer = -1

        ' The first qualifying row anywhere becomes the fallback. The first one after the current
        ' row becomes the target and ends the scan. With five rows, row 3 current, row 1 Wrong and
        ' row 4 Right, there is no target, so row 1 is chosen.
        For Each Lvi As ListViewItem In LsvExQ.Items
            If Lvi.ImageIndex = -1 Or Lvi.ImageIndex = ImageListGetIndex(Lvi.ImageList, "QuizWrong") Then 'not shown or ShowWrong

                '-----------------------------------------------------------------------------------------
                If QxIndexMissed = -1 Then
                    QxIndexMissed = Lvi.Index
                End If
                '-----------------------------------------------------------------------------------------
                If QxIndexNext = -1 And Lvi.Index > LsvExQ.SelectedItems(0).Index Then
                    QxIndexNext = Lvi.Index
                    Exit For
                End If
                '-----------------------------------------------------------------------------------------
            End If
        Next

        Dim QxIndex As Integer = -1

        ' Without a later row, the search wraps to the earliest qualifying row. QxIndex stays -1
        ' only if no row qualified.
        If QxIndexNext >= 0 Then
            QxIndex = QxIndexNext
        ElseIf QxIndexMissed >= -1 Then
            QxIndex = QxIndexMissed
        End If

        If QxIndex = -1 Then
            MessageBox.Show("You have finished quizzing on the current questions.", ProgTitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
            ButRight.Enabled = False
            ButWrong.Enabled = False
            ButShow.Enabled = False

        Else
            ' Selecting the row raises SelectedIndexChanged, which draws the question and resets
            ' the buttons.
            Call LsvSelect(Me.LsvExQ, QxIndex)
            LsvExQ.EnsureVisible(QxIndex)
            LsvExQ.Focus()

        End If

    End Sub

    ''' <summary>
    ''' Cuts bonus text at each "--" marker, keeping the marker but dropping the rest of that line.
    ''' </summary>
    Private Function QuizRemoveAnswers(ByVal Arg As String) As String

        Arg = Arg.Trim(ControlChars.Lf)
        ' Ensures the last line ends in a line feed, so a "--" on the final line still has a
        ' closing Y.
        Arg &= ControlChars.Lf

        Dim X As Integer = 0

        Do
            ' The search restarts at X, so the loop ends only once MidEquals has taken away the
            ' "--" found there.
            X = Arg.IndexOf("--", X)

            If X = -1 Then
                Exit Do
            End If

            Dim Y As Integer = Arg.IndexOf(ControlChars.Lf, X)

            If Y = -1 Then
                Exit Do
            End If

            ' The span runs from the "--" through the next line feed: for "A -- B" plus a line
            ' feed, X is 2 and Y is 6, giving 5 characters.
            Arg = MidEquals(Arg, X, Y - X + 1, "¶")

        Loop
        ' Each "¶" becomes "--" plus a line feed, including any that were already in the input.
        Arg = StringReplaceAll(Arg, "¶", "--" & ControlChars.Lf)
        Return Arg

    End Function

End Class
