Imports System.Reflection

''' <summary>
''' Jeopardy-style games from the shipped Segs, Autobonus and Prquestions files, over chapter 1 as
''' in demo mode.
''' </summary>
<Collection("Started")>
Public Class JeopardyTests
    Private ReadOnly Program As StartedProgram

    Public Sub New(Program As StartedProgram)
        Me.Program = Program
    End Sub

    ' The README's start copies the question files to the documents folder, where QuesStart finds
    ' them; they leave it again afterwards, so the other tests see the sample alone. Prepare may
    ' change the copies before QuesStart reads them.
    Private Shared Sub WithShippedSegs(Body As Action, Optional Prepare As Action = Nothing)
        Dim Names() As String = {"Segs BBT.ques", "Autobonus BBT.ques"}
        For Each Name In Names
            File.Copy(Path.Combine(StartedProgram.Data, Name), Path.Combine(PathDocs, Name))
        Next
        Try
            If Prepare IsNot Nothing Then Prepare()
            QuesStart()
            Body()
        Finally
            For Each Name In Names
                File.Delete(Path.Combine(PathDocs, Name))
            Next
            QuesStart()
        End Try
    End Sub

    ' JeopardyFromSegs's arguments for two practice team games over chapter 1; the last one
    ' returns the number of games made.
    Private Shared Function TeamGameArgs() As Object()
        Dim Regulation As New ModQuesRegulationJeopardy.StructQuesRegulationJeopardy With {
            .CompetitionType = ModQues.EnumQuesCompetitionType.PracticeTeam, .Setxs = New List(Of Integer) From {1, 2}, .SetQuesPer = 5,
            .Range = New ModSt.StructRange With {.Type = ModSt.EnumRangeType.Chapters, .Chapters = "1;"}}
        Return {Regulation, False, False, 0}
    End Function

    <Fact>
    Public Sub TeamGameComesFromTheShippedSegs()
        WithShippedSegs(Sub()
            Dim Args() As Object = TeamGameArgs()
            Dim Qds As List(Of ModQues.StructQuesQd)
            Using Form As New FrmSelectJeopardy
                Qds = GetType(FrmSelectJeopardy).GetMethod("JeopardyFromSegs", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(Form, Args)
            End Using

            Assert.Equal(2, Args(3))
            Assert.All(Qds, Sub(Qd) Assert.InRange(Qd.RefxHigh, 1, 26))
            For Setx As Integer = 1 To 2
                Dim Game = Qds.Where(Function(Qd) Qd.Setx = Setx).ToList
                ' Five four-part toss-ups, then the bonus breaks, one of the first three on a context
                ' bonus.
                Assert.Equal(5, Game.Take(5).Count(Function(Qd) Qd.Kind = ModQues.EnumQuesKindBBX.Seg And Qd.Question.Split("▓"c).Length = 4))
                Dim Breaks = Game.Skip(5).ToList
                Assert.NotEmpty(Breaks)
                Assert.All(Breaks, Sub(Qd) Assert.StartsWith("BONUS BREAK", Qd.Header))
                Assert.Contains(Breaks.Take(3), Function(Qd) Qd.Kind = ModQues.EnumQuesKindBBX.BoContext)
            Next
            ' Quiz opens the board on the screen's working area, as its designer's Maximized means, so
            ' every row shows, the bonus breaks too.
            Using Board As New FrmQuizJeopardy With {.PublicQds = Qds.ToArray}
                Board.Show()
                Assert.Equal(Screen.FromControl(Board).WorkingArea.Size, Board.Size)
                Assert.True(Board.ClientRectangle.Contains(Board.PanCatboard.Bounds))
            End Using
            ' The segs and bonuses used are counted in the files.
            Assert.InRange(SQLiteScalar(QuesFileSegs, "SELECT COUNT(*) FROM Segs WHERE SegsUsedCount>0"), 40, 200)
            Assert.InRange(SQLiteScalar(QuesFileAutobonus, "SELECT COUNT(*) FROM Ques WHERE QuesUsedCount>0"), 2, 20)
        End Sub)
    End Sub

    <Fact>
    Public Sub TeamGameEndsWhenNoBonusIsAContextBonus()
        WithShippedSegs(Sub()
            Dim Args() As Object = TeamGameArgs()
            Using Form As New FrmSelectJeopardy
                Dim Worker As New Threading.Thread(Sub() GetType(FrmSelectJeopardy).GetMethod("JeopardyFromSegs", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(Form, Args)) With {.IsBackground = True}
                Worker.Start()
                Assert.True(Worker.Join(TimeSpan.FromSeconds(120)), "the bonus breaks were drawn again and again")
            End Using
            Assert.Equal(2, Args(3))
        End Sub, Sub() SQLiteCmd(Path.Combine(PathDocs, "Autobonus BBT.ques"), "DELETE FROM Ques WHERE QuesKind=" & CInt(ModQues.EnumQuesKindBBX.BoContext)))
    End Sub

    <Fact>
    Public Sub BoardHoldsEveryRowOfALongRound()
        Dim Qds As New List(Of ModQues.StructQuesQd)
        For Cat As Integer = 1 To 8
            Qds.Add(New ModQues.StructQuesQd With {.Setx = 1, .Header = "Category " & Cat,
                .Question = String.Join("▓", Enumerable.Repeat("Who stood up?" & vbLf & "--PETER [Acts 1:15]", 4))})
        Next
        Using Board As New FrmQuizJeopardy With {.PublicQds = Qds.ToArray}
            Board.Show()
            Assert.Equal(32, Board.PanCatboard.Controls.OfType(Of Button).Count(Function(B) B.Text <> ""))
        End Using
    End Sub

End Class
