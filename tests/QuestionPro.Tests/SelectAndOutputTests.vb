''' <summary>
''' What Select leads to, on the started program and the shipped sample file: the quiz, Print
''' (to the printer that tests/servers/start-printer.sh sets up), My Stuff's verse grid and the
''' Range drop-downs.
''' </summary>
<Collection("Started")>
Public Class SelectAndOutputTests
    Private ReadOnly Program As StartedProgram

    Public Sub New(Program As StartedProgram)
        Me.Program = Program
    End Sub

    Private Function Sample() As ModQues.StructQuesQd()
        Return QuesFileToQd(Program.SampleCopy, "", EnumSortOrder.Key, False)
    End Function

    ' Presses OK on the dialogs the code opens (message boxes, the printer dialog).
    Private Shared Function DialogsAnswered() As Timer
        Dim T As New Timer With {.Interval = 200}
        AddHandler T.Tick, Sub()
                               For Each Frm In Application.OpenForms.OfType(Of Form).Where(Function(F) F.Modal).ToList
                                   Dim Ok As Button = CType(Frm.AcceptButton, Button)
                                   If Ok IsNot Nothing Then Ok.PerformClick() Else Frm.DialogResult = DialogResult.OK
                               Next
                           End Sub
        T.Start()
        Return T
    End Function

    '--- Quiz, as Select opens it after Output > Quiz

    Private Function QuizShown(Qd As ModQues.StructQuesQd) As FrmQuiz
        Dim Quiz As New FrmQuiz With {.PublicQi = QuesFileToQi(Program.SampleCopy, True), .PublicQds = {Qd}}
        Quiz.Show()
        Return Quiz
    End Function

    Private Shared Function Pixels(Quiz As FrmQuiz) As Integer()
        Dim Bmp As Bitmap = CType(Quiz.PicBoxHiliteQ.PicText.Image, Bitmap)
        Return Enumerable.Range(0, Bmp.Width * Bmp.Height).Select(Function(P) Bmp.GetPixel(P Mod Bmp.Width, P \ Bmp.Width).ToArgb).ToArray
    End Function

    <Fact>
    Public Sub QuizWithShowAnswerOffHidesTheTossUpsAnswerUntilShow()
        Using Quiz = QuizShown(Sample(0))
            Quiz.ChkAnswer.Checked = False
            Dim Hidden As Integer = Quiz.PicBoxHiliteQ.PicText.Image.Height
            Quiz.ButShow.PerformClick()
            Assert.True(Quiz.PicBoxHiliteQ.PicText.Image.Height > Hidden, "no answer line appeared")
        End Using
    End Sub

    <Fact>
    Public Sub QuizWithShowAnswerOffShowsEveryPartOfASegmentQuestion()
        ' A four-part segment toss-up as a Jeopardy-style game holds it, its parts joined by "▓".
        Dim Parts() As String = {"What was the field called?" & vbLf & "--ACELDAMA [Acts 1:19]",
            "With whom was Matthias numbered?" & vbLf & "--ELEVEN APOSTLES [Acts 1:26]",
            "What came from heaven?" & vbLf & "--A SOUND [Acts 2:2]",
            "What appeared unto them?" & vbLf & "--CLOVEN TONGUES [Acts 2:3]"}
        Dim Hidden As New List(Of Integer)
        Dim Shown As Integer
        For Each Question As String In {Parts(0), String.Join("▓", Parts)}
            Dim Qd As ModQues.StructQuesQd = Sample(0)
            Qd.Kind = EnumQuesKindBBX.Seg
            Qd.Question = Question
            Using Quiz = QuizShown(Qd)
                Quiz.ChkAnswer.Checked = False
                Hidden.Add(Quiz.PicBoxHiliteQ.PicText.Image.Height)
                Quiz.ButShow.PerformClick()
                Shown = Quiz.PicBoxHiliteQ.PicText.Image.Height
            End Using
        Next
        ' Hidden, the four parts take more lines than the first alone, and fewer than with answers.
        Assert.True(Hidden(1) > Hidden(0), "only the first part shown")
        Assert.True(Shown > Hidden(1), "answers shown before Show")
    End Sub

    <Fact>
    Public Sub QuizMarkKeywordMarksTheKeywordsOfTheAnswer()
        ' A segment toss-up lists its answer as an answer line; "Aceldama" is used once in Acts.
        Dim Qd As ModQues.StructQuesQd = Sample(7)
        Qd.Kind = EnumQuesKindBBX.Seg
        Using Quiz = QuizShown(Qd)
            Quiz.ChkAnswer.Checked = True
            Quiz.ChkKeyword.Checked = False
            Dim Plain = Pixels(Quiz)
            Quiz.ChkKeyword.Checked = True
            Assert.NotEqual(Plain, Pixels(Quiz))
        End Using
    End Sub

    <Fact>
    Public Sub QuizMarkKeywordMarksTheKeywordsOfABonusQuestionLine()
        ' "reward" and "headlong" are used once in Acts (1:18); the answer has no keyword.
        Dim Qd As ModQues.StructQuesQd = Sample(0)
        Qd.Kind = EnumQuesKindBBX.BoContext
        Qd.Question = "For 10 points, in Acts 1:18:" & vbLf & "Who bought a field with the reward of iniquity and fell headlong?" & vbLf & "--This man [Acts 1:18]"
        Using Quiz = QuizShown(Qd)
            Quiz.ChkAnswer.Checked = True
            Quiz.ChkKeyword.Checked = False
            Dim Plain = Pixels(Quiz)
            Quiz.ChkKeyword.Checked = True
            Assert.NotEqual(Plain, Pixels(Quiz))
        End Using
    End Sub

    '--- Output > Print

    <Fact>
    Public Sub PrintWritesTheQuestionsAndAnswersOnThePage()
        Dim PrintDir As New DirectoryInfo(If(Environment.GetEnvironmentVariable("QP_PRINTDIR"), "/var/tmp/qp-print"))
        Dim Start As Date = Date.Now.AddSeconds(-1)
        Using Output As New FrmQuesOutput With {.PublicQi = QuesFileToQi(Program.SampleCopy, True), .PublicQds = Sample()}, Answers = DialogsAnswered()
            Output.Show()
            Output.LsvExOutput.Items.Cast(Of ListViewItem).Single(Function(I) CType(I.Tag, EnumQuesOutput) = EnumQuesOutput.Print).Checked = True
            Output.ButExProcess.PerformClick()
        End Using
        ' cups-pdf writes the job's PDF a moment after it is queued.
        Dim Text As String = ""
        For Wait As Integer = 1 To 100
            Dim Pdf As FileInfo = PrintDir.GetFiles("*.pdf").Where(Function(F) F.LastWriteTime >= Start).OrderBy(Function(F) F.LastWriteTime).LastOrDefault
            If Pdf IsNot Nothing Then
                Using ToText = Diagnostics.Process.Start(New Diagnostics.ProcessStartInfo("pdftotext", "-layout """ & Pdf.FullName & """ -") With {.UseShellExecute = False, .RedirectStandardOutput = True, .RedirectStandardError = True})
                    Text = ToText.StandardOutput.ReadToEnd
                    ToText.WaitForExit()
                End Using
                If Text.Contains("--A prophet") Then Exit For
            End If
            Threading.Thread.Sleep(200)
        Next
        ' The longest question wraps inside the page, and the last question closes the list.
        Assert.Contains("John truly baptized with water; but with what were the apostles to be baptized not many days", Text)
        Assert.Contains("--The Holy Ghost [Acts 1:5]", Text)
        Assert.Contains("--A prophet [Acts 3:22]", Text)
    End Sub

    <Fact>
    Public Sub PrintGoesOnPastAQuestionTallerThanAPage()
        Dim Qds = Sample()
        Qds(0).Question = String.Join(" ", Enumerable.Repeat("Silver and gold have I none;", 400))
        Using Output As New FrmQuesOutput With {.PublicQi = QuesFileToQi(Program.SampleCopy, True), .PublicQds = Qds}, Answers = DialogsAnswered()
            Output.Show()
            Output.LsvExOutput.Items.Cast(Of ListViewItem).Single(Function(I) CType(I.Tag, EnumQuesOutput) = EnumQuesOutput.Print).Checked = True
            ' The print runs on this thread, so only another one can end a print that starts over forever.
            Using Watch As New Threading.Timer(Sub(S) Environment.FailFast("Print started again from the first question, page after page"), Nothing, 120000, Threading.Timeout.Infinite)
                Output.ButExProcess.PerformClick()
            End Using
        End Using
    End Sub

    '--- My Stuff, from Select's Verse Filter

    <Fact>
    Public Sub MyStuffVerseGridShowsTheVerses()
        Using Frm As New FrmMyStuff With {.PublicMyVerses = True}
            Frm.Show()
            Dim Grid As DataGridView = Frm.GrdMyVerses
            Assert.Equal("Acts 1:1", Grid.Rows(0).Cells("ColumnVerse").Value)
            Dim Cell As Rectangle = Grid.GetCellDisplayRectangle(Grid.Columns("ColumnVerse").Index, 0, False)
            Using Bmp As New Bitmap(Grid.Width, Grid.Height)
                Grid.DrawToBitmap(Bmp, New Rectangle(Point.Empty, Grid.Size))
                Dim Inked = Enumerable.Range(Cell.Left, Cell.Width).SelectMany(Function(X) Enumerable.Range(Cell.Top, Cell.Height).Select(Function(Y) Bmp.GetPixel(X, Y).GetBrightness))
                Assert.Contains(Inked, Function(B) B < 0.5)
            End Using
        End Using
    End Sub

    '--- Range drop-downs

    ' The range panel as Select sets it up for BBT.
    Private Shared Function RangeShown(Host As Form) As Range
        Dim R As New Range With {.ShowBreakdown = True, .ShowBreakdownChapters = True, .ShowChapters = True, .ShowChaptersMulti = True,
            .ShowCustom = True, .ShowCustomVerses = True, .Save = True, .gp = RangeFromSettings(ModSt.EnumSettingsRangeFileType.Main)}
        Host.Controls.Add(R)
        R.Initialize()
        Return R
    End Function

    <Fact>
    Public Sub RangePopupSetsTheChaptersOnceValidated()
        Using Host As New Form
            Host.Show()
            Try
                ' Unvalidated, as UserCheck leaves the program when no code is found.
                DemoMode = True
                Assert.False(RangeShown(Host).RadExChapters.But.Enabled)
                ' Validated, as UserCheck leaves it after a valid code; the test sets it.
                DemoMode = False
                Dim R As Range = RangeShown(Host)
                R.RadExChapters.Rad.Checked = True
                R.RadExChapters.But.PerformClick()
                Dim Popup As FrmRangePopup = Application.OpenForms.OfType(Of FrmRangePopup).Single
                Assert.Equal({"Acts 1", "Acts 2", "Acts 3"}, Popup.ClbDetail.Items.Cast(Of Object).Select(Function(I) I.ToString))
                Popup.ClbDetail.SetItemChecked(2, True)
                ' Clicking elsewhere deactivates the popup, which saves the range.
                GetType(Form).GetMethod("OnDeactivate", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(Popup, {EventArgs.Empty})
                Assert.Equal("1;3;", R.gp.Chapters)
            Finally
                DemoMode = False
            End Try
        End Using
        SettingsRead(ModSt.EnumSettingsRangeFileType.Main, SettingsRangeFiles(ModSt.EnumSettingsRangeFileType.Main), SettingsRanges)
        Assert.Equal("1;3;", RangeFromSettings(ModSt.EnumSettingsRangeFileType.Main).Chapters)
    End Sub

End Class
