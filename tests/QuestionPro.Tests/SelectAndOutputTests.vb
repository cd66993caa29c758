Imports System.Windows.Forms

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

End Class
