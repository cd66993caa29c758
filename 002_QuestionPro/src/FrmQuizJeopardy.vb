''' <summary>
''' Builds a clickable quiz board from the loaded questions for one chosen set and opens each
''' clicked square as its own question. On load, each question is tagged as bonus or extra from its
''' header, the title shows individual or team format, and the set numbers fill the set selector.
''' Choosing a set rebuilds ShowQds, one list of squares per board row, then lays out a category
''' panel and a row of buttons for each list. A click decodes the button's Tag back into a row and
''' column of ShowQds and passes that single square to FrmQuesShow as a modal dialog.
''' </summary>
Friend Class FrmQuizJeopardy
    Public PublicQi As ModQues.StructQuesQi
    Public PublicQds() As ModQues.StructQuesQd
    Public PublicQuesFormatSettings As ModQues.StructQuesFormatSettings
    Private Const LeftMargin As Integer = 10
    ''' <summary>
    ''' One list per board row, each holding that row's squares in column order. The set handler
    ''' rebuilds it, and ButPoints_Click reads it through each button's Tag.
    ''' </summary>
    Private ShowQds As List(Of ModQues.StructQuesQd)() = Nothing
    ''' <summary>
    ''' They are resized to fit the rows and squares of the selected round.
    ''' </summary>
    Private PanCats(0 To 6) As Panel
    ''' <summary>
    ''' Indexed by row and column and redimensioned to rows by MaxCount whenever a set is chosen.
    ''' </summary>
    Private ButPoints(0 To 6, 0 To 5) As Button
    ''' <summary>
    ''' The square clicked most recently, grayed on the next click. It is reset on rebuild because
    ''' that button has been disposed.
    ''' </summary>
    Private LastBut As Button = Nothing
    Private CatboardCatColor As Color = ColorTranslator.FromHtml("#154360")                         'Catboard category color
    Private CatboardAvailableTossupColor As Color = ColorTranslator.FromHtml("#AF7AC5")             'Catboard available color
    ''' <summary>
    ''' Back color of squares in a Bonus Breaks row.
    ''' </summary>
    Private CatboardAvailableBonusColor As Color = ColorTranslator.FromHtml("#6C3483")
    ''' <summary>
    ''' Back color of squares in an extra row.
    ''' </summary>
    Private CatboardAvailableExtraColor As Color = ColorTranslator.FromHtml("#62C6C6")
    Private CatboardUsedColor As Color = Color.LightGray                                            'Catboard used color
    ''' <summary>
    ''' True only when every question is toss-up only, which selects individual format.
    ''' </summary>
    Private IndiFlag As Boolean

    Private Sub FrmQuizJeopardy_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Mono cannot maximize a fixed border, so the board takes the working area, as Maximized would.
        Bounds = Screen.FromControl(Me).WorkingArea
        IndiFlag = True
        Dim CurrentSet As Integer
        For CurrentQ As Integer = 0 To PublicQds.Length - 1
            If PublicQds(CurrentQ).Kind <> ModQues.QuesKind.Toss_up_only Then IndiFlag = False
            ' Header tests ignore case: BONUS anywhere marks a bonus, and EXTRA at the start marks
            ' an extra. Both flags are written back into the array and steer how rows are built.
            If PublicQds(CurrentQ).Header.ToUpper.Contains("BONUS") Then PublicQds(CurrentQ).JeopardyBonus = True
            If PublicQds(CurrentQ).Header.ToUpper.StartsWith("EXTRA") Then PublicQds(CurrentQ).Extra = True
        Next

        Text &= " — "
        If IndiFlag Then
            Text &= "INDIVIDUAL FORMAT"
        Else
            Text &= "TEAM FORMAT"
        End If

        For Each Qd As ModQues.StructQuesQd In PublicQds
            ' A set is added each time Setx differs from the previous question, so sets appear in
            ' file order. A set that returns after another is listed again, and a leading set 0
            ' matches the initial CurrentSet and is not added.
            If Qd.Setx <> CurrentSet Then
                CboExSet.Cbo.Items.Add(Qd.Setx.ToString)
                CurrentSet = Qd.Setx
            End If
        Next
        ' Selecting the first set raises the selection handler, so the first board is built right
        ' away.
        If CboExSet.Cbo.Items.Count > 0 Then CboExSet.Cbo.SelectedIndex = 0
    End Sub

    Private Sub HowToToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles HowToToolStripMenuItem.Click
        Dim HowList As New List(Of String)
        HowList.Add("● Click a square to reveal the question")
        HowList.Add("● When each category is complete, click the BONUS button to reveal a bonus for each team")
        MessageBox.Show(Join(HowList.ToArray, vbLf), ModCommon.ProgTitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
    End Sub

    Private Sub CboExSet_CboSelectedIndexChanged(sender As Object, e As EventArgs) Handles CboExSet.CboSelectedIndexChanged
        Dim ThisSet As Integer = Val(CboExSet.Cbo.SelectedItem)
        ' The loop runs backward because disposing a control removes it from the collection. Fonts
        ' are gathered first because each button and label got its own Font object, which is
        ' released separately after its control.
        For i As Integer = PanCatboard.Controls.Count - 1 To 0 Step -1
            Dim OldCtl As Control = PanCatboard.Controls(i)
            Dim OldFonts As New List(Of Font)
            If TypeOf OldCtl Is Button Then OldFonts.Add(OldCtl.Font)
            For Each OldChild As Control In OldCtl.Controls
                OldFonts.Add(OldChild.Font)
            Next
            OldCtl.Dispose()
            For Each OldFont As Font In OldFonts
                OldFont.Dispose()
            Next
        Next
        LastBut = Nothing
        PanCatboard.Controls.Clear()

        ' For a 1000-pixel form: overall 950, square 95, category panel 475.
        Dim OverallWidth As Integer = Me.Width * 0.95
        Dim SquareWidth As Integer = OverallWidth / 10
        Dim CatWidth As Integer = SquareWidth * 5

        Dim Left As Integer
        Dim Top As Integer = LeftMargin
        Dim RowHeight As Integer = 90
        Dim TopSpacing As Integer = 5

        ShowQds = Nothing
        Dim CurrentQd As Integer
        Dim LastEnterBonusQd As Integer = 0
        Dim CurrentShowQds As Integer = -1
        Dim MaxCount As Integer = 0
        Dim CurrentBonusQds As Integer = 0
        For CurrentQd = 0 To PublicQds.Length - 1
            If PublicQds(CurrentQd).Setx = ThisSet Then
                ' Extra questions split two ways. An extra toss-up opens a new row of segments and
                ' records it in LastEnterBonusQd, and a later extra bonus is appended to that row.
                If PublicQds(CurrentQd).Extra Then
                    If PublicQds(CurrentQd).JeopardyBonus Then
                        Dim ElimBonusQd As New ModQues.StructQuesQd
                        ElimBonusQd = PublicQds(CurrentQd)
                        ElimBonusQd.Header = "Extra Bonus"
                        ShowQds(LastEnterBonusQd).Add(ElimBonusQd)
                    Else
                        'extra toss-up
                        LastEnterBonusQd = CurrentBonusQds

                        ' ReDim Preserve grows the row array by one while keeping the rows already
                        ' built.
                        ReDim Preserve ShowQds(CurrentBonusQds)
                        ShowQds(CurrentBonusQds) = New List(Of ModQues.StructQuesQd)
                        ' Each segment becomes one square whose question text is the question and
                        ' answer joined by a line break.
                        Dim ElimsSegs() As ModQues.StructQuesSeg = ModQuesRegulationJeopardy.QuesRegulationJeopardySegsFromQd(PublicQds(CurrentQd))
                        For Each Elim As ModQues.StructQuesSeg In ElimsSegs
                            Dim ElimQd As New ModQues.StructQuesQd
                            ElimQd.Header = "Extra Toss-up"
                            ElimQd.Question = Elim.Question & ControlChars.CrLf & Elim.Answer
                            ElimQd.Kind = QuesKind.Toss_up_only
                            ElimQd.RefxLow = Elim.Location.Refx
                            ElimQd.RefxHigh = Elim.Location.Refx
                            ShowQds(LastEnterBonusQd).Add(ElimQd)
                        Next
                        CurrentBonusQds += 1
                    End If
                ElseIf PublicQds(CurrentQd).JeopardyBonus Then
                    ' All non-extra bonus questions share one row, created the first time one is
                    ' met and located afterwards by CurrentShowQds.
                    If CurrentShowQds = -1 Then
                        CurrentShowQds = CurrentBonusQds
                        ReDim Preserve ShowQds(CurrentBonusQds)
                        ShowQds(CurrentBonusQds) = New List(Of ModQues.StructQuesQd)
                        CurrentBonusQds += 1
                    End If
                    ShowQds(CurrentShowQds).Add(PublicQds(CurrentQd))
                Else
                    ' A regular category becomes its own row, one square per segment.
                    ReDim Preserve ShowQds(CurrentBonusQds)
                    ShowQds(CurrentBonusQds) = New List(Of ModQues.StructQuesQd)
                    Dim ElimsSegs() As ModQues.StructQuesSeg = ModQuesRegulationJeopardy.QuesRegulationJeopardySegsFromQd(PublicQds(CurrentQd))
                    Dim CurrentElim As Integer = 0
                    For Each Elim As ModQues.StructQuesSeg In ElimsSegs
                        Dim ElimQd As New ModQues.StructQuesQd
                        ' A "(" after position 0 splits the header: "Science (Physics)" gives
                        ' header "Science" and subheader "(Physics)".
                        Dim ExpIdx As Integer = PublicQds(CurrentQd).Header.IndexOf("(")
                        If ExpIdx > 0 Then
                            ElimQd.Header = PublicQds(CurrentQd).Header.Substring(0, ExpIdx).Trim
                            ElimQd.JeopardySubheader = PublicQds(CurrentQd).Header.Substring(ExpIdx)
                        Else
                            ElimQd.Header = PublicQds(CurrentQd).Header
                        End If
                        ' The segment index picks the point value from QuesJeopardyPoints, so the
                        ' first segment gets entry 0.
                        ElimQd.JeopardyPoints = " for " & ModQues.QuesJeopardyPoints(CurrentElim).ToString & " Points"
                        ElimQd.Question = Elim.Question & ControlChars.CrLf & Elim.Answer
                        ElimQd.Kind = QuesKind.Toss_up_only
                        ElimQd.RefxLow = Elim.Location.Refx
                        ElimQd.RefxHigh = Elim.Location.Refx
                        ShowQds(CurrentBonusQds).Add(ElimQd)
                        CurrentElim += 1
                    Next
                    CurrentBonusQds += 1
                End If
                ' MaxCount is recomputed after every question and ends as the length of the
                ' longest row, which sets the board's column count.
                For Each ShowRow As List(Of ModQues.StructQuesQd) In ShowQds
                    If ShowRow.Count > MaxCount Then MaxCount = ShowRow.Count
                Next
            End If
        Next

        ' The arrays are redimensioned without Preserve, so the previous board's references are
        ' dropped.
        ReDim PanCats(ShowQds.Length - 1)
        ReDim ButPoints(ShowQds.Length - 1, MaxCount - 1)
        For CurrentBin As Integer = 0 To ShowQds.Length - 1
            Dim CategoryHeader As String = ShowQds(CurrentBin)(0).Header
            ' A line break goes before "(" so a header that still holds it wraps in the panel.
            If CategoryHeader.IndexOf("(") > 0 Then CategoryHeader = CategoryHeader.Replace("(", vbLf & "(")
            Dim ExtraFlag As Boolean = CategoryHeader.ToUpper.StartsWith("EXTRA")
            Dim BonusBreaksFlag As Boolean = CategoryHeader.ToUpper.StartsWith("BONUS BREAK")
            ' Any row whose header starts with Bonus Break is titled "Bonus Breaks".
            If BonusBreaksFlag Then CategoryHeader = "Bonus Breaks"
            Left = LeftMargin
            PanCats(CurrentBin) = New Panel
            With PanCats(CurrentBin)
                .Top = Top
                .Left = Left
                .Width = CatWidth
                .Height = RowHeight
                .BorderStyle = BorderStyle.FixedSingle
                .BackColor = CatboardCatColor
                .ForeColor = Color.White
            End With
            PanCatboard.Controls.Add(PanCats(CurrentBin))

            Dim LabHeight As Integer = RowHeight
            Dim CatListHeight As Integer = 0
            ' With a subheader, the header label gets 60% of the row, so a 90-pixel row becomes 54
            ' for the header and 36 for the subheader.
            If ShowQds(CurrentBin)(0).JeopardySubheader <> "" Then
                LabHeight *= 0.6
                CatListHeight = RowHeight - LabHeight
            End If
            Dim LabelHeader As Object = New Label
            With LabelHeader
                .Top = 0
                .Left = Left
                .Width = CatWidth
                .Height = LabHeight
                .BorderStyle = BorderStyle.None
                .Font = New Font("Microsoft Sans Serif", 25, FontStyle.Bold)
                .ForeColor = Color.White
                .TextAlign = ContentAlignment.MiddleLeft
                .Text = CategoryHeader
            End With
            PanCats(CurrentBin).Controls.Add(LabelHeader)

            Dim LabelSubheader As Object = New Label
            With LabelSubheader
                .Top = LabHeight
                .Left = Left
                .Width = CatWidth
                .Height = CatListHeight
                .BorderStyle = BorderStyle.None
                .Font = New Font("Microsoft Sans Serif", 15, FontStyle.Bold)
                .ForeColor = Color.White
                .TextAlign = ContentAlignment.TopLeft
                .Text = ShowQds(CurrentBin)(0).JeopardySubheader
                ' A zero-height subheader label means no subheader, so it is hidden.
                If .Height = 0 Then .Visible = False
            End With
            PanCats(CurrentBin).Controls.Add(LabelSubheader)
            ' Squares begin after the category panel plus spacing.
            Left += PanCats(CurrentBin).Width + TopSpacing

            ' Every row gets MaxCount buttons, and those past the row's own count are hidden, so
            ' the columns line up across rows.
            For p As Integer = 0 To MaxCount - 1
                ButPoints(CurrentBin, p) = New Button
                With ButPoints(CurrentBin, p)
                    .Top = Top
                    .Left = Left
                    .Width = SquareWidth
                    .Height = RowHeight
                    .Font = New Font(.Font.Name, 40, FontStyle.Bold)
                    .ForeColor = Color.White
                    .TabStop = False
                    If p < ShowQds(CurrentBin).Count Then
                        If ExtraFlag Then
                            .BackColor = CatboardAvailableExtraColor
                            ' In extra rows, the cutoff between Tu and Bo labels depends on
                            ' IndiFlag.
                            If p < ShowQds(CurrentBin).Count - Math.Abs(Val(Not IndiFlag)) Then
                                .Text = "Tu"
                            Else
                                .Text = "Bo"
                            End If
                        ElseIf BonusBreaksFlag Then
                            .BackColor = CatboardAvailableBonusColor
                            .Text = "B" & (p + 1).ToString
                            ' Bonus break squares are disabled in individual format.
                            .Enabled = Not IndiFlag
                        Else
                            .BackColor = CatboardAvailableTossupColor
                            ' Regular squares show the point value for their column, the same
                            ' value the square's JeopardyPoints text was built from.
                            .Text = ModQues.QuesJeopardyPoints(p).ToString
                        End If
                    Else
                        .Visible = False
                    End If
                    ' The row and column are encoded as "row~column" and parsed back by
                    ' ButPoints_Click.
                    .Tag = CurrentBin.ToString & "~" & p.ToString
                End With
                AddHandler ButPoints(CurrentBin, p).Click, AddressOf ButPoints_Click
                PanCatboard.Controls.Add(ButPoints(CurrentBin, p))
                Left += ButPoints(CurrentBin, p).Width + TopSpacing
            Next
            Top += RowHeight + TopSpacing
        Next

        ' The board panel is sized to the right edge of the widest row and the bottom of the last
        ' row.
        PanCatboard.Width = Left + TopSpacing + 3
        PanCatboard.Height = Top + TopSpacing + 3
    End Sub

    Private Sub ButPoints_Click(sender As Object, e As EventArgs)
        ' The previous square turns gray and the new one red, so only the current square is
        ' highlighted.
        If LastBut IsNot Nothing Then LastBut.BackColor = Color.Gray

        Dim ClickBut As Button = sender
        ClickBut.BackColor = Color.Red
        LastBut = ClickBut

        Dim BoxIds() As String = ClickBut.Tag.split("~")
        Dim CatIdx As Integer = Val(BoxIds(0))
        Dim PtIdx As Integer = Val(BoxIds(1))
        Dim CurSq As ModQues.StructQuesQd = ShowQds(CatIdx)(PtIdx)
        ' The stored square is a structure copy, so the cleared subheader has to be written back
        ' into the list to persist.
        CurSq.JeopardySubheader = ""
        ShowQds(CatIdx)(PtIdx) = CurSq
        '============  SHOWS QUESTION
        PublicQuesFormatSettings.FontSize = 20
        ' The dialog is sized to 75% of this form and shows only the clicked square. It is
        ' disposed after closing, so each click uses a new default instance.
        With FrmQuesShow
            .PublicQuesFormatSettings = PublicQuesFormatSettings
            .PublicQuesFormatSettings.SkipLineBetweenQuesAns = True
            .PublicWidth = Me.Width * 0.75
            .PublicHeight = Me.Height * 0.75
            .PublicQi = PublicQi
            .PublicQds = New List(Of ModQues.StructQuesQd)
            .PublicQds.Add(ShowQds(CatIdx)(PtIdx))
            .ShowDialog()
            .Dispose()
        End With
    End Sub
End Class
