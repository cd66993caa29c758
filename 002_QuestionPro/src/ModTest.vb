''' <summary>
''' Stores a test (cover settings, sections, and per-section questions and answers) in a SQLite
''' file, and rearranges its question and answer arrays in memory. TestCreate builds the four
''' tables. The TestPopRs writers and the TestPop readers move StructTestTi and each section's
''' StructTestTq and StructTestTa arrays in and out, storing order as a sequence equal to the array
''' index. A question's Codex is an index into its section's answer array, so TestBlanksAdd,
''' TestMatAnswersAlpha and TestMatQuestionsMix keep both arrays in step. TestStart must run before
''' TestCodeConvert; TestPopTa and TestPopTq read the file named in TestFile, and TestPopRsS writes
''' from the shared TestTi.
''' </summary>
Module ModTest
    Public Enum EnumTestElement
        Cover = 0
        Section
        AnswerKey
        AnswerSheet
        ClassmarkerKey
    End Enum
    ''' <summary>
    ''' Upper bound, not count, of TestCode60, so the table holds 61 codes at indexes 0 to 60.
    ''' </summary>
    Public Const TestAnswerChoicesMax As Integer = 60
    ''' <summary>
    ''' One blank built by BlanksQaFind: Question is the sentence with the blank shown as five
    ''' underscores, and Answer is the removed word in upper case.
    ''' </summary>
    Public Structure StructBlanksQa
        Dim Question, Answer As Object
    End Structure
    ''' <summary>
    ''' A group of blanks handed to TestBlanksAdd, which reads Qa and copies Refx onto every
    ''' question it writes.
    ''' </summary>
    Public Structure StructBlanks
        Dim Refx, Sort As Integer
        Dim Used As Boolean
        Dim Qa() As StructBlanksQa
    End Structure
    ''' <summary>
    ''' One answer choice. Its position in the array, stored as AnswerSeq, is what a question's
    ''' Codex points to, and Dat is stored in AnswerDat.
    ''' </summary>
    Public Structure StructTestTa
        Dim Seq As Integer
        Dim Text As String
        Dim Dat As Integer
    End Structure
    ''' <summary>
    ''' Test-wide settings mirrored by the Info row, plus the sections, which TestPopTi loads
    ''' ordered by SectionSeq.
    ''' </summary>
    Public Structure StructTestTi
        Dim Descrip As String
        Dim QuesMax As Integer
        Dim Range As ModSt.StructRange
        Dim CoverTournament, CoverTitle, CoverText As String
        Dim CoverAuthor, CoverInstructions As String
        ''' <summary>
        ''' Key is the SectionKey that ties questions and answers to this section; Newpage and
        ''' Columns pass through integer flags in the file, where 0 is False and any other value
        ''' True.
        ''' </summary>
        Structure StructTestSec
            Dim Key, Rec As Integer
            <VBFixedString(30)> Dim Title As String
            <VBFixedString(100)> Dim Subtitle As String
            Dim Type As EnumTestSecType
            Dim QuestionMax As Integer
            Dim Directions As String
            Dim Newpage As Boolean
            Dim Columns As Boolean
        End Structure
        Dim Secs() As StructTestSec
    End Structure
    ''' <summary>
    ''' One question. Codex is the index of its answer in the section's answer array, or -1 for
    ''' none, and Refx is copied from StructBlanks.Refx when the question comes from blanks.
    ''' </summary>
    Public Structure StructTestTq
        Dim Seq As Integer
        Dim Text As String
        Dim Codex As Integer
        Dim Refx As Integer
    End Structure
    ''' <summary>
    ''' Stored as its integer value in SectionType; Fitb and Matching change how TestMatQuestionsMix
    ''' groups questions.
    ''' </summary>
    Public Enum EnumTestSecType
        Fitb = 0
        Matching
        MultipleChoice
        OneQuestion
    End Enum
    ''' <summary>
    ''' Answer-code table filled by TestStart: indexes 0 to 29 hold upper-case letter combinations,
    ''' 30 to 59 the same in lower case, and 60 holds ABCDE.
    ''' </summary>
    Public TestCode60(TestAnswerChoicesMax) As String
    ''' <summary>
    ''' Path of the test database that TestPopTa and TestPopTq read from.
    ''' </summary>
    Public TestFile As String
    ''' <summary>
    ''' Shared test settings; TestPopRsS saves the section at a given index of TestTi.Secs and may
    ''' set its Key.
    ''' </summary>
    Public TestTi As StructTestTi
    Public TestTqs() As StructTestTq = Nothing
    Public TestTas() As StructTestTa = Nothing
    ''' <summary>
    ''' Fills TestCode60 from 31 letter combinations. The first 30 go in upper case, then the same
    ''' 30 in lower case, then ABCDE once, so the 61 entries fill indexes 0 to 60 exactly.
    ''' </summary>
    Public Sub TestStart()
        'setup the answer codes
        Dim TestCodeDummy() = {"A", "B", "C", "D", "E",
                                "AB", "AC", "AD", "AE", "BC", "BD", "BE", "CD", "CE", "DE",
                                "ABC", "ABD", "ABE", "ACD", "ACE", "ADE", "BCD", "BCE", "BDE", "CDE",
                                "ABCD", "ABCE", "ABDE", "ACDE", "BCDE", "ABCDE"}
        Dim I, J As Integer
        ' Length - 2 stops before the final ABCDE so it is placed only once, at index 60; J starts
        ' at 0 and keeps counting across both loops.
        For I = 0 To TestCodeDummy.Length - 2
            TestCode60(J) = TestCodeDummy(I)
            J += 1
        Next I
        For I = 0 To TestCodeDummy.Length - 2
            TestCode60(J) = TestCodeDummy(I).ToLower
            J += 1
        Next I
        TestCode60(J) = TestCodeDummy(TestCodeDummy.GetUpperBound(0))
    End Sub
    ''' <summary>
    ''' Creates the file through SQLiteCreate, then runs all four CREATE TABLE statements in one
    ''' SQLiteCmd call; questions and answers link to a section only through their SectionKey
    ''' columns.
    ''' </summary>
    Public Sub TestCreate(File As String)
        SQLiteCreate("", File, EnumExt.twriter, "")
        Dim Fu As New List(Of String)
        'info
        Fu.Add("CREATE TABLE Info " &
                   "(InfoDbId INTEGER, " &
                   "InfoCopyright TEXT, " &
                   "InfoDescrip TEXT, " &
                   "InfoQuesMax INTEGER, " &
                   "InfoRangeType INTEGER, " &
                   "InfoRangeBreakdownx INTEGER, " &
                   "InfoRangeChapters TEXT NULL, " &
                   "InfoRangeCustomRefxLow INTEGER, " &
                   "InfoRangeCustomRefxHigh INTEGER, " &
                   "InfoCoverTournament TEXT, " &
                   "InfoCoverTitle TEXT, " &
                   "InfoCoverText TEXT, " &
                   "InfoCoverAuthor TEXT, " &
                   "InfoCoverInstructions TEXT " &
                    ")")
        'sections
        Fu.Add("CREATE TABLE Section " &
               "(SectionKey INTEGER PRIMARY KEY, " &
               "SectionSeq INTEGER, " &
               "SectionType INTEGER, " &
               "SectionQuestionMax INTEGER, " &
               "SectionTitle TEXT, " &
               "SectionDirections TEXT, " &
               "SectionNewpageFlag INTEGER, " &
               "SectionColumnsFlag INTEGER, " &
               "SectionBubbleTestFlag INTEGER, " &
               "SectionBubbleTestReviewFlag INTEGER " &
               ")")
        'question
        Fu.Add("CREATE TABLE Question " &
               "(QuestionKey INTEGER PRIMARY KEY, " &
               "QuestionSectionKey INTEGER, " &
               "QuestionSeq INTEGER, " &
               "QuestionText TEXT, " &
               "QuestionCodex INTEGER, " &
               "QuestionRefx INTEGER " &
               ")")
        'answers
        Fu.Add("CREATE TABLE Answer " &
               "(AnswerKey INTEGER PRIMARY KEY, " &
               "AnswerSectionKey INTEGER, " &
               "AnswerSeq INTEGER, " &
               "AnswerText TEXT, " &
               "AnswerDat INTEGER " &
               ")")
        SQLiteCmd(File, Fu)
    End Sub
    ''' <summary>
    ''' Writes the Info row from Ti between SQLiteCmdBegin and SQLiteCmdCommit, with an empty where
    ''' clause and Init passed to SQLiteParm unchanged; InfoDbId and InfoCopyright are not set here.
    ''' </summary>
    Public Sub TestPopRsI(File As String, Ti As StructTestTi, Optional Init As Boolean = False)
        Dim Fi As System.Data.SQLite.SQLiteConnection = SQLiteConn(File)
        Dim Fc As System.Data.SQLite.SQLiteCommand
        SQLiteCmdBegin(Fi)
        Fc = SQLiteParm(Fi, "Info",
                        {"InfoDescrip", "InfoQuesMax", "InfoRangeType", "InfoRangeBreakdownx", "InfoRangeChapters", "InfoRangeCustomRefxLow", "InfoRangeCustomRefxHigh",
                        "InfoCoverTournament", "InfoCoverTitle", "InfoCoverText", "InfoCoverAuthor", "InfoCoverInstructions"},
                        "", Init)
        With Fc
            .Parameters("@InfoDescrip").Value = Ti.Descrip
            .Parameters("@InfoQuesMax").Value = Ti.QuesMax
            .Parameters("@InfoRangeType").Value = Ti.Range.Type
            .Parameters("@InfoRangeBreakdownx").Value = Ti.Range.Breakdownx
            .Parameters("@InfoRangeChapters").Value = Ti.Range.Chapters
            .Parameters("@InfoRangeCustomRefxLow").Value = Ti.Range.CustomRefxLow
            .Parameters("@InfoRangeCustomRefxHigh").Value = Ti.Range.CustomRefxHigh
            ' Each cover field is stored with surrounding blanks removed and one space added:
            ' Nothing or "" becomes " ", and "  Quiz " becomes "Quiz ".
            .Parameters("@InfoCoverTournament").Value = (Ti.CoverTournament + " ").Trim + " "
            .Parameters("@InfoCoverTitle").Value = (Ti.CoverTitle + " ").Trim + " "
            .Parameters("@InfoCoverText").Value = (Ti.CoverText + " ").Trim + " "
            .Parameters("@InfoCoverAuthor").Value = (Ti.CoverAuthor + " ").Trim + " "
            .Parameters("@InfoCoverInstructions").Value = (Ti.CoverInstructions + " ").Trim + " "
            .ExecuteNonQuery()
        End With
        SQLiteCmdCommit(Fi)
        Fc.Dispose()
        Fi.Close()
        Fi.Dispose()
    End Sub
    ''' <summary>
    ''' Rebuilds a StructTestTi from the file: the first Info row, then every Section row ordered by
    ''' SectionSeq. With no section rows, Secs stays Nothing.
    ''' </summary>
    Public Function TestPopTi(File As String) As StructTestTi
        Dim NewTi As StructTestTi = Nothing
        Dim Fi As System.Data.SQLite.SQLiteConnection = SQLiteConn(File)
        Dim Fsql As String, Fr, Fr2 As Data.SQLite.SQLiteDataReader
        'Info
        Fsql = "SELECT * FROM Info"
        Fr = SQLiteDr(Fi, Fsql, 0)
        ' Only the first Info row is read.
        Fr.Read()
        With NewTi
            .Descrip = SqlGetValueStr(Fr, "InfoDescrip")
            .QuesMax = SqlGetValueInt(Fr, "InfoQuesMax")
            .Range = New ModSt.StructRange With {.Type = SqlGetValueInt(Fr, "InfoRangeType"), .Breakdownx = SqlGetValueInt(Fr, "InfoRangeBreakdownx"), .Chapters = SqlGetValueStr(Fr, "InfoRangeChapters"), .CustomRefxLow = SqlGetValueInt(Fr, "InfoRangeCustomRefxLow"), .CustomRefxHigh = SqlGetValueInt(Fr, "InfoRangeCustomRefxHigh")}
            .CoverTournament = SqlGetValueStr(Fr, "InfoCoverTournament")
            .CoverTitle = SqlGetValueStr(Fr, "InfoCoverTitle")
            .CoverText = SqlGetValueStr(Fr, "InfoCoverText")
            .CoverAuthor = SqlGetValueStr(Fr, "InfoCoverAuthor")
            .CoverInstructions = SqlGetValueStr(Fr, "InfoCoverInstructions")
        End With
        'sections
        Fsql = "SELECT * FROM Section ORDER BY SectionSeq"
        Dim I As Integer
        Fr2 = SQLiteDr(Fi, Fsql, 0)
        Do While Fr2.Read
            ' ReDim Preserve keeps earlier sections while adding slot I, so array position follows
            ' SectionSeq order.
            ReDim Preserve NewTi.Secs(I)
            With NewTi.Secs(I)
                .Key = SqlGetValueInt(Fr2, "SectionKey")
                .Type = SqlGetValueInt(Fr2, "SectionType")
                .QuestionMax = SqlGetValueInt(Fr2, "SectionQuestionMax")
                .Title = SqlGetValueStr(Fr2, "SectionTitle")
                .Directions = SqlGetValueStr(Fr2, "SectionDirections")
                .Newpage = SqlGetValueInt(Fr2, "SectionNewpageFlag")
                .Columns = SqlGetValueInt(Fr2, "SectionColumnsFlag")
            End With
            I += 1
        Loop
        Fr2.Close()
        Fr2.Dispose()
        Fr.Close()
        Fr.Dispose()
        Fi.Close()
        Fi.Dispose()
        Return NewTi
    End Function
    ''' <summary>
    ''' Saves TestTi.Secs(Index). With Init set, the section first gets a new key, the value
    ''' returned by SQLiteKeyMax plus one, and that key stays in TestTi for later question and
    ''' answer writes.
    ''' </summary>
    Public Sub TestPopRsS(File As String, Index As Integer, Init As Boolean)
        Dim Fi As System.Data.SQLite.SQLiteConnection = SQLiteConn(File)
        If Init Then TestTi.Secs(Index).Key = SQLiteKeyMax(Fi, "Section", "") + 1
        SQLiteCmdBegin(Fi)
        Dim Fc As System.Data.SQLite.SQLiteCommand = SQLiteParm(Fi, "Section",
                                                        {"SectionKey", "SectionSeq", "SectionType", "SectionQuestionMax", "SectionTitle", "SectionDirections",
                                                        "SectionNewpageFlag", "SectionColumnsFlag"},
                                                        "SectionKey=@SectionKey", Init)
        With Fc
            .Parameters("@SectionKey").Value = TestTi.Secs(Index).Key
            ' SectionSeq is the array index, so the ORDER BY SectionSeq in TestPopTi restores this
            ' order.
            .Parameters("@SectionSeq").Value = Index
            .Parameters("@SectionType").Value = TestTi.Secs(Index).Type
            .Parameters("@SectionQuestionMax").Value = TestTi.Secs(Index).QuestionMax
            ' A space is appended, so a Nothing title or directions text is stored as " ".
            .Parameters("@SectionTitle").Value = TestTi.Secs(Index).Title + " "
            .Parameters("@SectionDirections").Value = TestTi.Secs(Index).Directions + " "
            .Parameters("@SectionNewpageFlag").Value = TestTi.Secs(Index).Newpage
            .Parameters("@SectionColumnsFlag").Value = TestTi.Secs(Index).Columns
            .ExecuteNonQuery()
        End With
        SQLiteCmdCommit(Fi)
        Fc.Dispose()
        Fi.Close()
        Fi.Dispose()
    End Sub

    ''' <summary>
    ''' Writes one Answer row per element of Tas for the section, with the array index as AnswerSeq.
    ''' A non-zero Max first replaces Tas with Max blank choices (Text " ", Dat 0) and is passed to
    ''' SQLiteParm as its Init flag. With Max 0, the existing entries are written, matched by
    ''' section and sequence.
    ''' </summary>
    Public Sub TestPopRsA(File As String, SectionKey As Integer, ByRef Tas() As StructTestTa,
                          Optional Max As Integer = Nothing)
        If Max <> 0 Then
            ReDim Tas(Max - 1)
            For J As Integer = 0 To Max - 1
                With Tas(J)
                    .Seq = J
                    .Text = " "
                    .Dat = False
                End With
            Next J
        End If
        Dim Fi As System.Data.SQLite.SQLiteConnection = SQLiteConn(File)
        SQLiteCmdBegin(Fi)
        Dim Fc As System.Data.SQLite.SQLiteCommand = SQLiteParm(Fi, "Answer",
                                            {"AnswerSectionKey", "AnswerSeq", "AnswerText", "AnswerDat"},
                                            "AnswerSectionKey=@AnswerSectionKey AND AnswerSeq=@AnswerSeq", Max > 0)
        ' AnswerSeq is J, not Tas(J).Seq, so stored order follows the array positions.
        For J As Integer = 0 To Tas.GetUpperBound(0)
            With Fc
                .Parameters("@AnswerSectionKey").Value = SectionKey
                .Parameters("@AnswerSeq").Value = J
                .Parameters("@AnswerText").Value = Tas(J).Text + " "
                .Parameters("@AnswerDat").Value = Tas(J).Dat
                .ExecuteNonQuery()
            End With
        Next
        SQLiteCmdCommit(Fi)
        Fc.Dispose()
        Fi.Close()
        Fi.Dispose()
    End Sub
    ''' <summary>
    ''' Reads a section's answers from TestFile ordered by AnswerSeq. With IncludeBlanks false,
    ''' entries whose text trims to empty are dropped, which compacts the array: later positions no
    ''' longer equal AnswerSeq, so a Codex saved against the full array can point elsewhere. Returns
    ''' Nothing when the section has no rows; Seq is left at 0.
    ''' </summary>
    Public Function TestPopTa(SectionKey As Integer, IncludeBlanks As Boolean) As StructTestTa()
        Dim Fl() As StructTestTa = Nothing
        Dim Fi As System.Data.SQLite.SQLiteConnection = SQLiteConn(TestFile)
        'get answers
        Dim Fr As Data.SQLite.SQLiteDataReader = SQLiteDr(Fi, "SELECT * FROM Answer WHERE AnswerSectionKey=" & SectionKey.ToString & " ORDER BY AnswerSeq", -1)
        If Fr.HasRows Then
            Dim FL2 As New List(Of StructTestTa)
            Do While Fr.Read
                Dim Text As String = SqlGetValueStr(Fr, "AnswerText")
                If (IncludeBlanks Or Text.Trim <> "") Then
                    Dim NewTa As New StructTestTa
                    With NewTa
                        .Text = Text
                        .Dat = SqlGetValueInt(Fr, "AnswerDat")
                    End With
                    FL2.Add(NewTa)
                End If
            Loop
            Fl = FL2.ToArray
        End If
        Fr.Close() : Fr.Dispose()
        Fi.Close() : Fi.Dispose()
        Return Fl
    End Function
    ''' <summary>
    ''' Question counterpart of TestPopRsA: a non-zero Max resets Tq to Max blank questions with
    ''' Codex -1 (no answer) and Refx 0, and QuestionSeq is the array index.
    ''' </summary>
    Public Sub TestPopRsQ(File As String, SectionKey As Integer, ByRef Tq() As StructTestTq,
                          Optional Max As Integer = Nothing)
        If Max <> 0 Then
            ReDim Tq(Max - 1)
            For J As Integer = 0 To Max - 1
                With Tq(J)
                    .Seq = J
                    .Refx = 0
                    .Text = " "
                    .Codex = -1
                End With
            Next J
        End If
        Dim Fi As System.Data.SQLite.SQLiteConnection = SQLiteConn(File)
        SQLiteCmdBegin(Fi)
        Dim Fc As System.Data.SQLite.SQLiteCommand = SQLiteParm(Fi, "Question",
                                            {"QuestionSectionKey", "QuestionSeq", "QuestionText", "QuestionCodex", "QuestionRefx"},
                                            "QuestionSectionKey=@QuestionSectionKey AND QuestionSeq=@QuestionSeq", Max > 0)
        For J As Integer = 0 To Tq.GetUpperBound(0)
            With Fc
                .Parameters("@QuestionSectionKey").Value = SectionKey
                .Parameters("@QuestionSeq").Value = J
                .Parameters("@QuestionText").Value = Tq(J).Text + " "
                .Parameters("@QuestionCodex").Value = Tq(J).Codex
                .Parameters("@QuestionRefx").Value = Tq(J).Refx
                .ExecuteNonQuery()
            End With
        Next
        SQLiteCmdCommit(Fi)
        Fc.Dispose()
        Fi.Close()
        Fi.Dispose()
    End Sub
    ''' <summary>
    ''' Question counterpart of TestPopTa, with the same blank filtering, the same compaction and
    ''' the same Nothing result for a section without rows.
    ''' </summary>
    Public Function TestPopTq(SectionKey As Integer, IncludeBlanks As Boolean) As StructTestTq()
        Dim Tq() As StructTestTq = Nothing
        Dim Fi As System.Data.SQLite.SQLiteConnection = SQLiteConn(TestFile)
        Dim Fsql As String = "SELECT * FROM Question WHERE QuestionSectionKey=" & SectionKey.ToString & " ORDER BY QuestionSeq"
        Dim Fr As Data.SQLite.SQLiteDataReader = SQLiteDr(Fi, Fsql, 0)
        If Fr.HasRows Then
            Dim FL2 As New List(Of StructTestTq)
            Do While Fr.Read
                Dim Text As String = SqlGetValueStr(Fr, "QuestionText")
                If (IncludeBlanks Or Text.Trim <> "") Then
                    Dim NewTq As New StructTestTq
                    With NewTq
                        .Text = Text
                        .Codex = SqlGetValueInt(Fr, "QuestionCodex")
                        .Refx = SqlGetValueInt(Fr, "QuestionRefx")
                    End With
                    FL2.Add(NewTq)
                End If
            Loop
            Tq = FL2.ToArray
        End If
        Fr.Close() : Fr.Dispose()
        Fi.Close() : Fi.Dispose()
        Return Tq
    End Function
    ''' <summary>
    ''' Display label for a section type; a value outside the enum gives an empty string.
    ''' </summary>
    Public Function TestSecTypeDescrip(SecType As EnumTestSecType) As String
        Dim Msg As String = String.Empty
        Select Case SecType
            Case EnumTestSecType.Fitb : Msg = "Fitb"
            Case EnumTestSecType.Matching : Msg = "Matching"
            Case EnumTestSecType.MultipleChoice : Msg = "Multiple Choice"
            Case EnumTestSecType.OneQuestion : Msg = "One Question"
        End Select
        Return Msg
    End Function
    ''' <summary>
    ''' Sorts the answers alphabetically and repoints each question's Codex to its answer's new
    ''' position. Answer texts are captured first because the sort moves entries. Example: Ta =
    ''' PEAR, APPLE and a question with Codex 0 captures PEAR; after sorting, Ta = APPLE, PEAR and
    ''' the lookup returns 1. Questions with Codex -1 stay as they are.
    ''' </summary>
    Public Sub TestMatAnswersAlpha(ByRef Ta() As StructTestTa, ByRef Tq() As StructTestTq)
        UpdateCursor(True, Cursors.WaitCursor)
        Dim Text(Tq.GetUpperBound(0)) As String
        For I As Integer = 0 To Tq.GetUpperBound(0)
            Dim WText As String = String.Empty
            If Tq(I).Codex >= 0 Then
                If Ta(Tq(I).Codex).Text <> "" Then WText = Ta(Tq(I).Codex).Text.Trim
            End If
            Text(I) = WText
        Next I
        'sort the questions
        TestMatAnswersAlphaSort(Ta)
        'set the codex
        For I As Integer = 0 To Tq.GetUpperBound(0)
            If Tq(I).Codex >= 0 Then
                ' The lookup returns the first entry equal to the captured text, ignoring case and
                ' spaces, or the first blank one. Because blanks sort last, the matching entry is
                ' reached first, and questions sharing an answer text get the same index.
                Tq(I).Codex = TestBlanksAddAnswers(Ta, Text(I))
            End If
        Next I
        UpdateCursor(True, Cursors.Default)
    End Sub
    ''' <summary>
    ''' Exchange sort comparing trimmed upper-case text, O(n squared). Blank or Nothing text
    ''' compares as Chr(255), so those entries move behind the filled ones. Entries are swapped
    ''' whole, so each stored text keeps its original case and spacing.
    ''' </summary>
    Private Sub TestMatAnswersAlphaSort(ByRef Ta() As StructTestTa)
        For I As Integer = 0 To Ta.GetUpperBound(0) - 1
            For J As Integer = I + 1 To Ta.GetUpperBound(0)
                Dim Text1 As String = If(Ta(I).Text, String.Empty).Trim.ToUpper
                Dim Text2 As String = If(Ta(J).Text, String.Empty).Trim.ToUpper
                If Text1 = String.Empty Then Text1 = Chr(255)
                If Text2 = String.Empty Then Text2 = Chr(255)
                If Text1 > Text2 Then
                    Dim T As New StructTestTa
                    T = Ta(I)
                    Ta(I) = Ta(J)
                    Ta(J) = T
                End If
            Next J
        Next I
    End Sub
    ''' <summary>
    ''' Shuffles questions into a new array of the same size. In a Matching section every non-blank
    ''' question is an anchor; in other sections only non-blank questions starting with "*" are.
    ''' Anchors are placed once each, in the order RandomGetUsed draws indexes 0 to Jmaxs - 1
    ''' against Used. In Fitb, the non-"*" questions after an anchor travel with it as one block.
    ''' Questions not reached this way are left out, and trailing slots are blank with Codex -1.
    ''' </summary>
    Public Sub TestMatQuestionsMix(SectionType As EnumTestSecType, ByRef Tq() As StructTestTq)
        UpdateCursor(True, Cursors.WaitCursor)
        'count the questions and setup array
        Dim QuestionsX() As Integer = Nothing, Jmaxs As Integer
        For I As Integer = 0 To Tq.GetUpperBound(0)
            If Tq(I).Text <> "" AndAlso Tq(I).Text.Trim <> "" Then
                If SectionType = EnumTestSecType.Matching Or Tq(I).Text.Substring(0, 1) = "*" Then
                    ReDim Preserve QuestionsX(Jmaxs)
                    QuestionsX(Jmaxs) = I
                    Jmaxs += 1
                End If
            End If
        Next I
        Dim Used(Jmaxs) As Boolean
        'mix them up
        Dim Qti(Tq.GetUpperBound(0)) As StructTestTq
        Dim J As Integer
        For I As Integer = 0 To Qti.GetUpperBound(0)
            With Qti(I)
                .Text = ""
                .Codex = -1
                .Refx = 0
            End With
        Next
        For I As Integer = 0 To Jmaxs - 1
            Dim K As Object = QuestionsX(RandomGetUsed(0, Jmaxs - 1, Used, -1))
            Do
                Qti(J) = Tq(K)
                J += 1
                ' Outside Fitb, only the anchor moves; a block also ends at the last slot of Qti
                ' or at the last question of Tq.
                If SectionType <> EnumTestSecType.Fitb Or J > Tq.GetUpperBound(0) Or K = Tq.GetUpperBound(0) Then Exit Do
                ' Example: Fitb questions *A, b, *C with *C drawn first give *C, *A, b.
                If Tq(K + 1).Text <> "" AndAlso (Tq(K + 1).Text.Trim <> "" And Tq(K + 1).Text.Substring(0, 1) <> "*") Then
                    K += 1
                Else
                    Exit Do
                End If
            Loop
        Next
        Tq = Qti
        UpdateCursor(True, Cursors.Default)
    End Sub
    Public Function TestBlanksAdd(Blanks As ModTest.StructBlanks, Start As Integer, ShowMessageFlag As Boolean,
                                  ByRef Tq() As StructTestTq, ByRef Ta() As StructTestTa) As Integer
        Dim TestTq(Tq.GetUpperBound(0)) As StructTestTq
        Dim TestTa(Ta.GetUpperBound(0)) As StructTestTa
        Array.Copy(Tq, TestTq, Tq.Length)
        Array.Copy(Ta, TestTa, Ta.Length)
        Dim CountAdd As Integer
        For I As Integer = 0 To Blanks.Qa.GetUpperBound(0)
            'add to test answers if unique
            Dim X As Integer = TestBlanksAddAnswers(TestTa, Blanks.Qa(I).Answer)
            If X >= 0 Then
                TestTa(X).Text = Blanks.Qa(I).Answer.ToUpper
                CountAdd += 1
                'update question array
                If Start + I <= TestTq.GetUpperBound(0) Then
                    With TestTq(Start + I)
                        .Text = Blanks.Qa(I).Question
                        ' Line feed characters are stripped; carriage returns stay.
                        .Text = .Text.Replace(vbLf, "")
                        .Refx = Blanks.Refx
                        .Codex = X
                    End With
                Else
                    If ShowMessageFlag Then MessageBox.Show("Question limit exceeded.", ModCommon.ProgTitle, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    CountAdd = Nothing : Exit For
                End If
            Else
                If ShowMessageFlag Then MessageBox.Show("Answer limit exceeded.", ModCommon.ProgTitle, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                CountAdd = Nothing : Exit For
            End If
        Next
        If CountAdd > 0 Then
            Tq = TestTq
            Ta = TestTa
        End If
        Return CountAdd
    End Function
    ''' <summary>
    ''' Returns the first index whose text equals Ans, ignoring case and surrounding spaces, or
    ''' whose text is blank, whichever comes first, and -1 when every entry holds other text. A
    ''' match placed after a blank is not reached. Nothing texts become "" in the passed array, and
    ''' the caller sees this because the array is shared.
    ''' </summary>
    Private Function TestBlanksAddAnswers(Ta() As StructTestTa, Ans As String) As Integer
        Dim Index As Integer = -1
        For I As Integer = 0 To Ta.GetUpperBound(0)
            If Ta(I).Text Is Nothing Then Ta(I).Text = ""
            If Ta(I).Text.ToUpper.Trim = Ans.ToUpper.Trim Or Ta(I).Text.Trim = "" Then
                Index = I : Exit For
            End If
        Next I
        Return Index
    End Function
    ''' <summary>
    ''' Returns the upper-case code for Ix, so both 0 and 30 give A. When ModInfo.Orgcodex is BBB,
    ''' Ix is reduced by 5 until it is at most 4 and mapped to one letter: 7 gives 2, which is C.
    ''' </summary>
    Public Function TestCodeConvert(Ix As Integer) As String
        Dim F As String = TestCode60(Ix).ToUpper
        Select Case ModInfo.Orgcodex
            Case EnumOrgcodex.BBB
                Do While Ix > 4
                    Ix -= 5
                Loop
                F = Chr(65 + Ix)
        End Select
        Return F
    End Function
    ''' <summary>
    ''' Turns parsed text into fill-in-the-blank questions. Entries from index 1 are joined in
    ''' order. Each adds Bef, then either its Word and Aft when Common, or five underscores and Aft,
    ''' which closes a question whose answer is Word in upper case. Returns Nothing when no entry is
    ''' a blank.
    ''' </summary>
    Public Function BlanksQaFind(Parse() As StructParse, BubbleTestFlag As Boolean) As StructBlanksQa()
        Dim Qa() As StructBlanksQa = Nothing, Ques As String = String.Empty
        ' Only the first question gets the "*" prefix, because Ques is reset after each blank;
        ' TestMatQuestionsMix treats a "*" question as the start of a block.
        If BubbleTestFlag Then Ques = "*"
        Dim I, J As Integer
        For I = 1 To Parse.GetUpperBound(0)
            Ques &= Parse(I).Bef
            If Not Parse(I).Common Then
                Ques &= "_____" & Parse(I).Aft
                'found a blank
                ReDim Preserve Qa(J)
                With Qa(J)
                    .Question = Ques
                    .Answer = Parse(I).Word.ToUpper
                    Ques = String.Empty
                End With
                J += 1
            Else
                'add the text after
                Ques &= Parse(I).Word & Parse(I).Aft
            End If
        Next I
        ' Text after the last blank joins the last question. Example: Bef "The ", Word "cat", Aft
        ' " sat" (a blank), then Bef " on ", Word "mat", Aft "." (Common) give "The _____ sat on
        ' mat." with answer CAT.
        If J > 0 Then Qa(J - 1).Question &= Ques
        Return Qa
    End Function
End Module
