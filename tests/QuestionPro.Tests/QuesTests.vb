''' <summary>
''' Question files, their control record and the regulation set generator, on the started program
''' and copies of the shipped sample file (24 toss-ups over Acts 1–3, each with its own Guid).
''' </summary>
<Collection("Started")>
Public Class QuesTests
    ''' <summary>
    ''' xUnit hands in the one StartedProgram shared by the Started collection; its SampleCopy
    ''' supplies the sample file that each test reads and changes.
    ''' </summary>
    Private ReadOnly Program As StartedProgram

    Public Sub New(Program As StartedProgram)
        Me.Program = Program
    End Sub

    <Fact>
    Public Sub ChangedAndAddedQuestionsComeBackFromTheFile()
        ' Start is a second early so that the InRange check on DateTimeModified further down has
        ' some slack for a time stamped right at the start of the save.
        Dim Start As Date = Date.Now.AddSeconds(-1)
        Dim File As String = Program.SampleCopy
        ' An empty condition with Key order reads all 24 questions by key, so an added question
        ' should come back last.
        Dim Qds() As ModQues.StructQuesQd = QuesFileToQd(File, "", EnumSortOrder.Key, False)
        Assert.Equal(24, Qds.Length)
        With Qds(0)
            .Question = "To whom was the former treatise written?" : .Answer = "O Theophilus"
            ' Only SaveMe marks Qds(0) for writing; Qds(1), left unmarked, is checked at the end
            ' to show it was not rewritten.
            .RefxLow = 1 : .RefxHigh = 2 : .Setx = 2 : .Nbr = 13 : .SaveMe = True
        End With
        QuesQdSave(File, Qds, False, False)
        ' DateTimeCreated is set to a fixed value so the check below shows it is kept as given,
        ' not stamped. Guids lists two other questions' Guids and must come back unchanged.
        Dim Added As New ModQues.StructQuesQd With {.Guid = Guid.NewGuid, .Guids = New List(Of Guid) From {Qds(2).Guid, Qds(3).Guid},
            .DateTimeCreated = New Date(2024, 9, 1, 8, 30, 0), .Header = "TOSS-UP", .Question = "Who took the lame man by the right hand?",
            .Answer = "Peter", .RefxLow = 80, .RefxHigh = 81, .Setx = 3, .Nbr = 1}
        ' The save must hand the new row's key back in Added, a structure, and the test expects
        ' 25, one past the 24 rows already there.
        QuesQdSave(File, Added, True)
        Assert.Equal(25, Added.Key)

        Dim Back() As ModQues.StructQuesQd = QuesFileToQd(File, "", EnumSortOrder.Key, False)
        Assert.Equal(25, Back.Length)
        For Each Pair In {(Qds(0), Back(0)), (Added, Back(24))}
            Dim Saved = Pair.Item1, Read = Pair.Item2
            Assert.Equal({Saved.Question, Saved.Answer, Saved.Guid.ToString}, {Read.Question, Read.Answer, Read.Guid.ToString})
            Assert.Equal({Saved.RefxLow, Saved.RefxHigh, Saved.Setx, Saved.Nbr}, {Read.RefxLow, Read.RefxHigh, Read.Setx, Read.Nbr})
            Assert.Equal(Saved.DateTimeCreated, Read.DateTimeCreated)
            ' The save must stamp DateTimeModified on both the changed question and the added one.
            Assert.InRange(Read.DateTimeModified, Start, Date.Now)
        Next
        Assert.Equal(Added.Guids, Back(24).Guids)
        ' Of many questions only those marked SaveMe are written.
        Assert.Equal(Qds(1).DateTimeModified, Back(1).DateTimeModified)
    End Sub

    <Fact>
    Public Sub ControlCheckRefusesAWrongPasswordOrExtension()
        Dim File As String = Program.SampleCopy
        SQLiteDbControlSave(File, New ModSql.StructSqlControl With {.Extension = ".ques", .Password = "Acts 1:8", .Driver = ""}, False)
        Dim Code As String = "", Text As String = ""
        ' A wrong password fails the check with Code "X"; the right one passes with Code ""
        ' cleared.
        Assert.False(SQLiteDbControlCheck("", "", File, True, False, True, New ModSql.StructSqlControl With {.Password = "Acts 2:38"}, Code, Text))
        Assert.Equal("X", Code)
        Assert.True(SQLiteDbControlCheck("", "", File, True, False, True, New ModSql.StructSqlControl With {.Password = "Acts 1:8"}, Code, Text))
        Assert.Equal("", Code)
        ' With the right password, renaming to .qpro still fails, so the check compares the file's
        ' extension with the Extension stored in the control record.
        Dim Renamed As String = Path.ChangeExtension(File, ".qpro")
        IO.File.Move(File, Renamed)
        Assert.False(SQLiteDbControlCheck("", "", Renamed, True, False, True, New ModSql.StructSqlControl With {.Password = "Acts 1:8"}, Code, Text))
        Assert.Equal("X", Code)
    End Sub

    <Fact>
    Public Sub RangeConditionTakesTheQuestionsOfTheChapters()
        Dim Range As New ModSt.StructRange With {.Type = ModSt.EnumRangeType.Chapters, .Chapters = "1;3;"}
        ' QuesSql turns the range into the condition QuesFileToQd reads by; chapters are given as
        ' a list with each one ended by a semicolon.
        Dim Qds() As ModQues.StructQuesQd = QuesFileToQd(Program.SampleCopy, QuesSql(Range, Nothing, False, False, "", False), EnumSortOrder.Key, False)
        ' Acts 2 is verses 27 to 73; the sample has 8 questions there.
        Assert.Equal(16, Qds.Length)
        ' A question whose verses overlap 27–73 in any way would belong to chapter 2.
        Assert.DoesNotContain(Qds, Function(Qd) Qd.RefxHigh >= 27 And Qd.RefxLow <= 73)
    End Sub

    '--- Regulation sets

    Private Function Sample() As List(Of ModQues.StructQuesQd)
        ' Each call reads the file anew, so every QuesRegulationSets call gets its own list.
        Return QuesFileToQd(Program.SampleCopy, "", EnumSortOrder.Used, False).ToList
    End Function

    ''' <summary>
    ''' QuesRegulationInit must run first: a structure's Setxs list starts as Nothing, and AddRange
    ''' needs it filled.
    ''' </summary>
    Private Shared Function Regulation(Setxs As Integer(), SetQuesPer As Integer, Optional AddSubs As Boolean = False, Optional BruteForce As Boolean = False) As ModQuesRegulation.StructQuesRegulation
        Dim R As New ModQuesRegulation.StructQuesRegulation
        QuesRegulationInit(True, True, R)
        R.Setxs.AddRange(Setxs) : R.SetQuesPer = SetQuesPer : R.AddSubsFlag = AddSubs : R.BruteForceFlag = BruteForce
        Return R
    End Function

    ''' <summary>
    ''' Extra False gives a set's regular questions; Extra True gives its substitutes.
    ''' </summary>
    Private Shared Function InSet(Qds() As ModQues.StructQuesQd, Setx As Integer, Extra As Boolean) As ModQues.StructQuesQd()
        Return Qds.Where(Function(Qd) Qd.Setx = Setx And Qd.Extra = Extra).ToArray
    End Function

    <Fact>
    Public Sub SetsHoldSetQuesPerAndUpToFiveSubstitutesNoneTwice()
        Dim R = Regulation({1, 2}, 8, AddSubs:=True)
        Dim NFound As Integer, SetInfos() As ModQues.StructQuesSetInfo = Nothing
        Dim Qds = QuesRegulationSets(R, Sample, New List(Of ModQues.StructQuesQd), False, NFound, SetInfos)
        Assert.Equal(2, NFound)
        ' 8 + 5 in set 1 leave 11 of the 24 for set 2: 8 and 3 substitutes.
        Assert.Equal({8, 5, 8, 3}, {InSet(Qds, 1, False).Length, InSet(Qds, 1, True).Length, InSet(Qds, 2, False).Length, InSet(Qds, 2, True).Length})
        Assert.Equal(Qds.Length, Qds.Select(Function(Qd) Qd.Guid).Distinct.Count)
        ' Set 1's numbers run 1 to 13 across its 8 regulars and 5 substitutes together.
        Assert.Equal(Enumerable.Range(1, 13), Qds.Where(Function(Qd) Qd.Setx = 1).Select(Function(Qd) Qd.Nbr).OrderBy(Function(N) N))
    End Sub

    <Fact>
    Public Sub RegulationDropsASetThatCannotBeFilledPracticeKeepsItShort()
        Dim NFound As Integer, SetInfos() As ModQues.StructQuesSetInfo = Nothing
        ' Three sets of 10 need 30 questions but the sample has 24: sets 1 and 2 take 20, leaving
        ' 4, so regulation drops set 3.
        Dim R = Regulation({1, 2, 3}, 10)
        Dim Qds = QuesRegulationSets(R, Sample, New List(Of ModQues.StructQuesQd), False, NFound, SetInfos)
        Assert.Equal(2, NFound)
        Assert.Equal(20, Qds.Length)
        Assert.DoesNotContain(Qds, Function(Qd) Qd.Setx = 3)
        ' With the fourth argument True, set 3 is kept with the 4 left, and SetInfos, read at the
        ' set number, reports 10 − 4 = 6 short.
        Qds = QuesRegulationSets(R, Sample, New List(Of ModQues.StructQuesQd), True, NFound, SetInfos)
        Assert.Equal(3, NFound)
        Assert.Equal(4, InSet(Qds, 3, False).Length)
        Assert.Contains("(6 short)", SetInfos(3).Subheading)
    End Sub

    <Fact>
    Public Sub BruteForceRepeatsQuestionsOfEarlierSetsOnly()
        Dim NFound As Integer, SetInfos() As ModQues.StructQuesSetInfo = Nothing
        ' Each set still gets 10 different questions. The 24 distinct Guids overall show that
        ' every question is used and the 6 missing are made up by repeats.
        Dim Qds = QuesRegulationSets(Regulation({1, 2, 3}, 10, BruteForce:=True), Sample, New List(Of ModQues.StructQuesQd), False, NFound, SetInfos)
        Assert.Equal(3, NFound)
        For Setx As Integer = 1 To 3
            Assert.Equal(10, InSet(Qds, Setx, False).Select(Function(Qd) Qd.Guid).Distinct.Count)
        Next
        Assert.Equal(24, Qds.Select(Function(Qd) Qd.Guid).Distinct.Count)
    End Sub

    '--- Rules the jobs rest on

    <Fact>
    Public Sub FontsAndColorsComeBackAsTheSettingsFormSavedThem()
        ' A fractional size and a combined style check that both survive the round trip through
        ' the file.
        Dim Saved As New Font(FontFamily.GenericSerif, 13.5F, FontStyle.Bold Or FontStyle.Italic)
        SettingsFonts(0, EnumSettingsFonts.Questions).Font = Saved
        SettingsColors(0, EnumSettingsColors.QuesHeader).Color = Color.FromArgb(18, 52, 86)
        SettingsSave(0, SettingsFontsFile, SettingsFonts)
        SettingsSave(0, SettingsColorsFile, SettingsColors)
        ' SettingsStart reloads both tables from the files just written, replacing the values in
        ' memory.
        SettingsStart()
        Dim Read As Font = SettingsFonts(0, EnumSettingsFonts.Questions).Font
        Assert.Equal({Saved.Name, Saved.Size.ToString, Saved.Style.ToString}, {Read.Name, Read.Size.ToString, Read.Style.ToString})
        ' ToArgb is compared because Color equality also weighs a colour's name and kind, which a
        ' colour read back may not share.
        Assert.Equal(Color.FromArgb(18, 52, 86).ToArgb, SettingsColors(0, EnumSettingsColors.QuesHeader).Color.ToArgb)
    End Sub

    <Fact>
    Public Sub RtzStripRemovesEveryCode()
        ' Font, bold and restore codes are mixed in; stripping them must leave the text and its
        ' spaces exactly as they were.
        Dim Marked As String = RtzFontx(EnumSettingsFonts.Questions, 12, 1) & "Silver and gold" & RtzBoldON & " have I none" & RtzBoldOFF & "; but such as I have" & RtzFontRestore
        Assert.Equal("Silver and gold have I none; but such as I have", RtzStrip(Marked))
    End Sub

End Class
