Imports System.Data.SQLite
Imports System.Globalization

Partial Module ModQues

    ''' <summary>Parts of a Jeopardy toss-up, one per board column (QuesRegulationJeopardySegsFromQd).</summary>
    Private Const QuesJeopardyParts As Integer = 4

    ''' <summary>The static bonuses of the Jeopardy generator ("Autobonus ORG"), set by QuesStart.</summary>
    Public QuesFileAutobonus As String
    ''' <summary>The AG XP5 (Contender) questions ("XP5 AG"), full path in lower case, set by QuesStart.</summary>
    Public QuesFileAgXP5 As String

    ''' <summary>
    ''' Prepares the question state read later: the Jeopardy points per part and the program's own
    ''' question files (official, segs, autobonus, XP5), found by name in the Databases, Downloads
    ''' and documents folders; BBT and BBB also get the word lists of the Jeopardy generator.
    ''' </summary>
    Public Sub QuesStart()
        ReDim QuesJeopardyPoints(QuesJeopardyParts - 1)
        For X As Integer = 0 To QuesJeopardyParts - 1
            QuesJeopardyPoints(X) = (X + 1) * QuesJeopardyBonusMax
        Next
        QuesFileOfficial = QuesFileFind("Official")
        QuesFileSegs = QuesFileFind("Segs")
        QuesFileAutobonus = QuesFileFind("Autobonus")
        QuesFileAgXP5 = QuesFileFind("XP5")
        QuesVersionCheckFiles = New List(Of StructFtpFile)
        If OrgcodexIn(EnumOrgcodex.BBT, EnumOrgcodex.BBB) And QuesWordSubjectBegs Is Nothing Then
            QuesHomographs = New List(Of StructEntry)
            For Each Wordx In TextData.Wordxs
                If Wordx.HomographFlag Then QuesHomographs.Add(New StructEntry With {.Key = Wordx.Key, .WordxKey = Wordx.Key, .Text = Wordx.Word.ToUpper})
            Next
            ' No homophone or excluded-word list ships with the text.
            QuesHomophones = New List(Of StructEntry)
            QuesNaughtys = New String() {}
            QuesWordSubjectCreate()
        End If
    End Sub

    ''' <summary>
    ''' The first question file named "Base ORG" (a download may carry the season tag before it);
    ''' when there is none, that name in the Databases folder, which callers then find missing.
    ''' </summary>
    Private Function QuesFileFind(Base As String) As String
        Dim Name As String = FileWithOrgcode(Base)
        Dim Exts() As EnumExt = {EnumExt.ques, EnumExt.qpro, EnumExt.qused, EnumExt.qwriter, EnumExt.qshare, EnumExt.qofficial}
        For Each Folder As String In {PathAppDataDatabases, PathAppDataDownloads, PathDocs}
            Dim Di As New IO.DirectoryInfo(Folder)
            If Di.Exists Then
                For Each Fi As IO.FileInfo In Di.GetFiles("*" & Name & ".*")
                    If Array.IndexOf(Exts, ExtFromFile(Fi.Name)) >= 0 AndAlso String.Equals(FilenameEdit(FtpFilenameRemoveTag(Fi.Name), True), Name, StringComparison.OrdinalIgnoreCase) Then Return Fi.FullName
                Next
            End If
        Next
        Return PathAppDataDatabases & "\" & Name & ExtWithDot(EnumExt.ques)
    End Function

    ''' <summary>The result of the last online check, the question files' one included.</summary>
    Public ReadOnly Property QuesVersionCheckResult As EnumFtpResult
        Get
            Return FtpResult
        End Get
    End Property

    ''' <summary>
    ''' Posting to the device app ends with the support period of this season's version.
    ''' </summary>
    Public ReadOnly Property QuesPostExpirationDate As Date
        Get
            Return HelpEnds()
        End Get
    End Property

    ''' <summary>
    ''' Sets every question of File (or only the toss-ups or bonuses) back to unused: used count 0
    ''' and status Avail. Held questions stay held unless HoldFlag is set.
    ''' </summary>
    Public Sub QuesReset(File As String, Tubo As EnumQuesTubo, HoldFlag As Boolean)
        Dim Sql As String = "UPDATE Ques SET QuesUsedCount=0, QuesStatus=CASE WHEN " & If(HoldFlag, "QuesStatus<>@Avail", "QuesStatus=@Used") & " THEN @Avail ELSE QuesStatus END"
        If Tubo <> EnumQuesTubo.None Then Sql &= SqlWhere(QuesTuboSql(Tubo))
        Using Cn As SQLiteConnection = SQLiteConn(File), Cmd As New SQLiteCommand(Sql, Cn)
            Cmd.Parameters.AddWithValue("@Avail", CInt(EnumQuesStatus.Avail))
            If Not HoldFlag Then Cmd.Parameters.AddWithValue("@Used", CInt(EnumQuesStatus.Used))
            Cmd.ExecuteNonQuery()
        End Using
    End Sub

    ''' <summary>
    ''' Marks the questions Low to High of Qds as outputted in Files(Qd.XDbx), found by Guid:
    ''' StatusFlag turns Avail into Used, BatchFlag stamps the file's next batch key, UsedCountFlag
    ''' adds one use.
    ''' </summary>
    Public Sub QuesStatusChange(Files() As String, StatusFlag As Boolean, BatchFlag As Boolean, UsedCountFlag As Boolean, Low As Integer, High As Integer, Qds() As StructQuesQd)
        If Qds Is Nothing Then Exit Sub
        Dim Sets As New List(Of String)
        If StatusFlag Then Sets.Add("QuesStatus=CASE WHEN QuesStatus=@Avail THEN @Used ELSE QuesStatus END")
        If BatchFlag Then Sets.Add("QuesBatchKey=@BatchKey")
        If UsedCountFlag Then Sets.Add("QuesUsedCount=QuesUsedCount+1")
        If Sets.Count = 0 Then Exit Sub
        For Filex As Integer = 0 To Files.GetUpperBound(0)
            Dim Guids As New List(Of String)
            For X As Integer = Low To High
                If Qds(X).XDbx = Filex Then Guids.Add(Qds(X).Guid.ToString)
            Next
            If Guids.Count = 0 Then Continue For
            Using Cn As SQLiteConnection = SQLiteConn(Files(Filex)), Cmd As New SQLiteCommand("UPDATE Ques SET " & String.Join(", ", Sets) & " WHERE QuesGuid=@Guid", Cn)
                If StatusFlag Then
                    Cmd.Parameters.AddWithValue("@Avail", CInt(EnumQuesStatus.Avail))
                    Cmd.Parameters.AddWithValue("@Used", CInt(EnumQuesStatus.Used))
                End If
                If BatchFlag Then
                    Using CmdMax As New SQLiteCommand("SELECT IFNULL(MAX(QuesBatchKey), 0) + 1 FROM Ques", Cn)
                        Cmd.Parameters.AddWithValue("@BatchKey", CmdMax.ExecuteScalar())
                    End Using
                End If
                Cmd.Parameters.Add("@Guid", DbType.String)
                SQLiteCmdBegin(Cn)
                For Each Guid As String In Guids
                    Cmd.Parameters("@Guid").Value = Guid
                    Cmd.ExecuteNonQuery()
                Next
                SQLiteCmdCommit(Cn)
            End Using
        Next
    End Sub

    '--- SQL

    ''' <summary>
    ''' The condition for questions whose references lie in Range (or, with ReviewFlag, in
    ''' RangeReview), unused when NewOnlyFlag is set, and matching SqlOther. SelectFlag gives the
    ''' whole SELECT on the Ques table instead of the condition.
    ''' </summary>
    Public Function QuesSql(Range As StructRange, RangeReview As StructRange, ReviewFlag As Boolean, NewOnlyFlag As Boolean, SqlOther As String, SelectFlag As Boolean) As String
        Dim Sql As String = RangeSql(Range, "QuesRefx", True, False, False)
        If ReviewFlag And Sql <> "" Then Sql = SqlParen(SqlOr(Sql, RangeSql(RangeReview, "QuesRefx", True, False, False)))
        If NewOnlyFlag Then Sql = SqlAnd(Sql, "QuesStatus=" & CInt(EnumQuesStatus.Avail))
        Sql = SqlAnd(Sql, SqlParen(SqlOther))
        If SelectFlag Then Sql = "SELECT * FROM Ques" & SqlWhere(Sql)
        Return Sql
    End Function

    ''' <summary>The ORDER BY for SortOrder; "" for the orders sorted after loading (Random, Sort).</summary>
    Public Function QuesSqlOrderby(SortOrder As EnumSortOrder) As String
        Dim Cols As String = String.Empty
        Select Case SortOrder
            Case EnumSortOrder.Key : Cols = "QuesKey"
            Case EnumSortOrder.Chrono, EnumSortOrder.ChronoLow : Cols = "QuesRefxLow, QuesRefxHigh, QuesKey"
            Case EnumSortOrder.ChronoHigh : Cols = "QuesRefxHigh, QuesRefxLow, QuesKey"
            Case EnumSortOrder.SetNbr : Cols = "QuesSet, QuesNbr, QuesKey"
            Case EnumSortOrder.Kind : Cols = "QuesKind, QuesKey"
            Case EnumSortOrder.Alpha : Cols = "QuesQuestion, QuesKey"
            Case EnumSortOrder.Answer : Cols = "QuesAnswer, QuesKey"
            Case EnumSortOrder.Used : Cols = "QuesUsedCount, QuesKey"
            Case EnumSortOrder.Listid : Cols = "QuesListid, QuesKey"
        End Select
        Return If(Cols = "", "", " ORDER BY " & Cols)
    End Function

    Public Function QuesSqlSets(Setxs() As Integer) As String
        Return "QuesSet IN (" & String.Join(",", Setxs) & ")"
    End Function

    ''' <summary>
    ''' The Wordx condition for a word game: words beginning with, ending with or containing
    ''' Subject, which is always shorter than the word and, for Contain, inside it.
    ''' </summary>
    Public Function QuesSqlWordgamePattern(Category As EnumQuesCategoryBBX, Subject As String) As String
        Select Case Category
            Case EnumQuesCategoryBBX.BeginWith : Return "WordxWord LIKE " & SqlTicks(Subject & "_%")
            Case EnumQuesCategoryBBX.EndWith : Return "WordxWord LIKE " & SqlTicks("%_" & Subject)
            Case EnumQuesCategoryBBX.Contain : Return "WordxWord LIKE " & SqlTicks("_%" & Subject & "%_")
        End Select
        Return String.Empty
    End Function

    '--- Selection lists

    ''' <summary>
    ''' Clears LsvEx and lays out the columns the QuesSellist fillers write: the hidden Selectable,
    ''' the hidden Index, IndexAlternate and Sort keys, the two image columns, Title, Restricted,
    ''' Total and Percent. Title takes the width left, less a scroll bar with ScrollBarsFlag.
    ''' </summary>
    Public Sub QuesSellistCols(LsvEx As ListViewEx, SelectableFlag As Boolean, IndexFlag As Boolean, ImageFlag As Boolean, Image2Flag As Boolean, TitleFlag As Boolean,
                               TotalFlag As Boolean, PercentFlag As Boolean, RestrictedFlag As Boolean, ScrollBarsFlag As Boolean)
        With LsvEx
            .Initialized = False
            .Items.Clear()
            .Columns.Clear()
            .SmallImageList = FrmBitmaps.ImlQues
        End With
        LsvColAdd(LsvEx, "Checkbox", "", If(LsvEx.CheckBoxes, 20, 0), HorizontalAlignment.Left, -1, False)
        If SelectableFlag Then LsvColAdd(LsvEx, ColNameSellistSelectable, "", 0, HorizontalAlignment.Left, -1, False)
        If IndexFlag Then
            LsvColAdd(LsvEx, "Index", "", 0, HorizontalAlignment.Left, -1, False)
            LsvColAdd(LsvEx, ColNameSellistIndexAlternate, "", 0, HorizontalAlignment.Left, -1, False)
            LsvColAdd(LsvEx, "Sort", "", 0, HorizontalAlignment.Left, -1, False)
        End If
        ' Without a Title column the ALL rows write their text into the image column.
        If ImageFlag Then LsvColAdd(LsvEx, ColNameSellistImage, "", If(TitleFlag, 17, 45), HorizontalAlignment.Left, -1, True)
        If Image2Flag Then LsvColAdd(LsvEx, ColNameSellistImage2, "", 17, HorizontalAlignment.Left, -1, True)
        If TitleFlag Then LsvColAdd(LsvEx, "Title", "", 100, HorizontalAlignment.Left, -1, False)
        If RestrictedFlag Then LsvColAdd(LsvEx, ColNameSellistRestricted, "", 17, HorizontalAlignment.Left, -1, True)
        If TotalFlag Then LsvColAdd(LsvEx, "Total", "", 40, HorizontalAlignment.Right, -1, False)
        If PercentFlag Then LsvColAdd(LsvEx, ColNameSellistPercent, "", 45, HorizontalAlignment.Right, -1, False)
        If TitleFlag Then LsvColWidth(LsvEx, "Title", ScrollBarsFlag)
    End Sub

    ''' <summary>
    ''' Fills LsvEx with one row per set of Qi from 1 on (re-read from File with ReadFlag), the
    ''' empty ones only with ShowEmptyFlag. SetSortX holds the set number; set Setx is selected.
    ''' </summary>
    Public Sub QuesSetsLsv(File As String, ByRef Qi As StructQuesQi, LsvEx As ListViewEx, Setx As Integer, ReadFlag As Boolean, ShowEmptyFlag As Boolean,
                           ShowAuthorFlag As Boolean, ShowHeadingFlag As Boolean, ShowCountFlag As Boolean, CheckAllFlag As Boolean,
                           ShowErrorFlag As Boolean, InitializeMe As Boolean, ShowSubheadingFlag As Boolean)
        If ReadFlag Then QuesFileToSetInfos(File, Qi)
        With LsvEx
            .Initialized = False
            .Items.Clear()
            .Columns.Clear()
            .SmallImageList = FrmBitmaps.Iml16x16
        End With
        LsvColAdd(LsvEx, "Checkbox", "", If(LsvEx.CheckBoxes, 20, 0), HorizontalAlignment.Left, -1, False)
        LsvColAdd(LsvEx, ColNameQuesSet, OrgcodexVerbiage(EnumVerbiage.RoundSetQuizAbbrev), 35, HorizontalAlignment.Right, -1, False)
        LsvColAdd(LsvEx, ColNameQuesSetSortX, "", 0, HorizontalAlignment.Left, -1, False)
        If ShowErrorFlag Then LsvColAdd(LsvEx, ColNameQuesError, "", 17, HorizontalAlignment.Left, -1, True)
        If ShowCountFlag Then LsvColAdd(LsvEx, "Count", "Ques", 40, HorizontalAlignment.Right, -1, False)
        If ShowHeadingFlag Then LsvColAdd(LsvEx, "Heading", "Heading", 150, HorizontalAlignment.Left, -1, False)
        If ShowSubheadingFlag Then LsvColAdd(LsvEx, "Subheading", "", 150, HorizontalAlignment.Left, -1, False)
        If ShowAuthorFlag Then LsvColAdd(LsvEx, ColNameQuesAuthor, "Author", 100, HorizontalAlignment.Left, -1, False)
        If Qi.SetInfos IsNot Nothing Then
            For X As Integer = 1 To Qi.SetInfos.GetUpperBound(0)
                Dim SetInfo As StructQuesSetInfo = Qi.SetInfos(X)
                If SetInfo.Count = 0 And Not ShowEmptyFlag Then Continue For
                Dim Item As ListViewItem = LsvItemAdd(LsvEx, False, "")
                LsvSubitem(Item, ColNameQuesSet, X.ToString)
                LsvSubitem(Item, ColNameQuesSetSortX, X.ToString("000"))
                If ShowErrorFlag Then LsvSubitem(Item, ColNameQuesError, "", ColNameQuesError & CInt(If(SetInfo.ErrorLevelDistribution > SetInfo.ErrorLevel, SetInfo.ErrorLevelDistribution, SetInfo.ErrorLevel)).ToString)
                If ShowCountFlag Then LsvSubitem(Item, "Count", SetInfo.Count.ToString)
                If ShowHeadingFlag Then LsvSubitem(Item, "Heading", If(SetInfo.Heading, ""))
                If ShowSubheadingFlag Then LsvSubitem(Item, "Subheading", If(SetInfo.Subheading, ""))
                If ShowAuthorFlag Then LsvSubitem(Item, ColNameQuesAuthor, If(SetInfo.Author, ""))
                Item.Checked = CheckAllFlag
                If X = Setx Then
                    Item.Selected = True
                    Item.EnsureVisible()
                End If
            Next
        End If
        If ShowHeadingFlag Then LsvColWidth(LsvEx, "Heading", True)
        If InitializeMe Then LsvEx.Initialized = True
    End Sub

    '--- Files

    ''' <summary>A new file header: fresh Guid, no range, SetMax + 1 set entries keyed by set number.</summary>
    Public Function QuesQiInit(Ext As EnumExt, JeopardyFlag As Boolean, SetMax As Integer) As StructQuesQi
        Dim Qi As New StructQuesQi With {.Guid = Guid.NewGuid, .DateTimeCreated = Date.Now, .Ext = Ext, .Descrip = "", .Author = "", .Copyright = "", .Valcode = "",
                                         .Theme = ModInfo.Theme, .Package = "", .CodeValidThru = "", .SetMax = SetMax, .Range = New StructRange,
                                         .Segs = If(JeopardyFlag, EnumQuesSegs.Jeopardy, EnumQuesSegs.None)}
        ReDim Qi.SetInfos(SetMax)
        For Setx As Integer = 0 To SetMax
            Qi.SetInfos(Setx).Key = Setx
        Next
        Return Qi
    End Function

    ''' <summary>
    ''' Creates the question file File anew for the current driver, with Password (or none), its
    ''' Info, SetInfo, Ques and Coverage tables, and writes Qi with its set entries into it.
    ''' </summary>
    Public Sub QuesCreate(File As String, Qi As StructQuesQi, Password As String)
        SQLiteCreate(FileDriver("", False), File, ExtFromFile(File), Password)
        SQLiteCmd(File, {
            "CREATE TABLE Info (InfoGuid TEXT, InfoDateTimeCreated INTEGER, InfoDescrip TEXT, InfoAuthor TEXT, InfoCopyright TEXT, InfoValcode TEXT, InfoTheme TEXT, InfoPackage TEXT, InfoCodeValidThru TEXT, " &
            "InfoSetMax INTEGER, InfoSetQuesPer INTEGER, InfoSegs INTEGER, InfoRangeType INTEGER, InfoRangeBreakdownx INTEGER, InfoRangeChapters TEXT, InfoRangeCustomRefxLow INTEGER, InfoRangeCustomRefxHigh INTEGER)",
            "CREATE TABLE SetInfo (SetInfoKey INTEGER PRIMARY KEY, SetInfoCode TEXT, SetInfoAuthor TEXT, SetInfoHeading TEXT, SetInfoSubheading TEXT)",
            "CREATE TABLE Ques (QuesKey INTEGER PRIMARY KEY, QuesGuid TEXT, QuesGuids TEXT, QuesId INTEGER, QuesDateTimeCreated INTEGER, QuesDateTimeModified INTEGER, QuesAuthor TEXT, " &
            "QuesSet INTEGER, QuesNbr INTEGER, QuesKeywordx INTEGER, QuesRefxLow INTEGER, QuesRefxHigh INTEGER, QuesListid INTEGER, QuesListid2 INTEGER, QuesListids TEXT, QuesKind INTEGER, " &
            "QuesCategory INTEGER, QuesCategoryName TEXT, QuesPoints INTEGER, QuesLevel INTEGER, QuesRating INTEGER, QuesSpeed INTEGER, QuesError INTEGER, QuesHeader TEXT, QuesQuestion TEXT, " &
            "QuesAnswer TEXT, QuesAutoTags TEXT, QuesTags TEXT, QuesStatus INTEGER, QuesUsedCount INTEGER, QuesBatchKey INTEGER, QuesTournKey INTEGER)",
            "CREATE TABLE Coverage (CoverageKey INTEGER PRIMARY KEY, CoverageQuizLow INTEGER, CoverageQuizHigh INTEGER, CoverageRefxLow INTEGER, CoverageRefxHigh INTEGER, CoverageNewVerses INTEGER)"})
        QuesQiSave(File, Qi, True)
    End Sub

    ''' <summary>
    ''' Copies File into the Backups folder, named by month with MonthlyFlag (one archive a month)
    ''' or by the minute. PutTogethers are written into the copy's PutTogether table.
    ''' </summary>
    Public Sub QuesArchive(File As String, MonthlyFlag As Boolean, ShowMessage As Boolean, PutTogethers As List(Of StructQuesPutTogether))
        Dim Fi As New IO.FileInfo(File)
        Dim Stamp As String = Date.Now.ToString(If(MonthlyFlag, "yyyy-MM", "yyyy-MM-dd HH-mm"), DateTimeFormatInfo.InvariantInfo)
        Dim ArchiveFile As String = PathDocsBackups & "\" & FilenameEdit(Fi.Name, True) & " " & Stamp & Fi.Extension
        Fi.CopyTo(ArchiveFile, True)
        If PutTogethers IsNot Nothing AndAlso PutTogethers.Count > 0 Then
            Using Cn As SQLiteConnection = SQLiteConn(ArchiveFile)
                SQLiteCmd(Cn, "CREATE TABLE IF NOT EXISTS PutTogether (PutTogetherKey INTEGER PRIMARY KEY, PutTogetherListid INTEGER, PutTogetherWords TEXT, PutTogetherClues TEXT)", False)
                SQLiteCmdBegin(Cn)
                Using Cmd As SQLiteCommand = SQLiteParm(Cn, "PutTogether", {"PutTogetherListid", "PutTogetherWords", "PutTogetherClues"}, "", True)
                    For Each PutTogether As StructQuesPutTogether In PutTogethers
                        Cmd.Parameters("@PutTogetherListid").Value = CInt(EnumListid.PutTogether)
                        Cmd.Parameters("@PutTogetherWords").Value = If(PutTogether.Words, "")
                        Cmd.Parameters("@PutTogetherClues").Value = If(PutTogether.Clues Is Nothing, "", String.Join("~", PutTogether.Clues))
                        Cmd.ExecuteNonQuery()
                    Next
                End Using
                SQLiteCmdCommit(Cn)
            End Using
        End If
        If ShowMessage Then MessageBox.Show("File archived to:" & vbCrLf & ArchiveFile, ProgTitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
    End Sub

    ''' <summary>
    ''' Writes Qds into a new question file of type Ext with Qi's header and set entries. An empty
    ''' File asks for a name in the documents folder; a cancelled prompt writes nothing.
    ''' </summary>
    Public Sub QuesOutputToDb(Qi As StructQuesQi, Qds() As StructQuesQd, File As String, Ext As EnumExt)
        If Qds Is Nothing Then Exit Sub
        If File = "" Then
            Dim DefaultFilename As String = "Output on " & Date.Now.ToString("MM-dd-yyyy") & " at " & Date.Now.ToString("HH-mm-ss")
            File = InputBox("Enter a filename, or press enter to use default name:" & vbCrLf & DefaultFilename, "Enter Filename", DefaultFilename)
            If File = "" Then Exit Sub
            File = PathDocs & "\" & FilenameRemoveInvalid(File.Replace(":", "-")) & ExtWithDot(Ext)
        End If
        Dim Setxs As List(Of Integer) = QuesSetxsFromQds(Qds)
        Dim QiNew As StructQuesQi = QuesQiInit(Ext, Qi.Segs = EnumQuesSegs.Jeopardy, If(Setxs.Count > 0, Setxs.Max, 0))
        With QiNew
            .Descrip = Qi.Descrip : .Author = Qi.Author : .Copyright = Qi.Copyright : .Valcode = Qi.Valcode : .Theme = Qi.Theme
            .Package = Qi.Package : .CodeValidThru = Qi.CodeValidThru : .Range = Qi.Range : .SetQuesPer = Qi.SetQuesPer
            If Qi.SetInfos IsNot Nothing Then
                For Setx As Integer = 0 To Math.Min(.SetMax, Qi.SetInfos.GetUpperBound(0))
                    .SetInfos(Setx) = Qi.SetInfos(Setx)
                    .SetInfos(Setx).Key = Setx
                Next
            End If
        End With
        UpdateCursor(True, Cursors.WaitCursor)
        QuesCreate(File, QiNew, "")
        ' A copy, so the new keys do not reach the caller's questions.
        QuesQdSave(File, CType(Qds.Clone, StructQuesQd()), True, True)
        UpdateCursor(True, Cursors.Default)
        MessageBox.Show("File saved to:" & vbCrLf & File, ProgTitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
    End Sub

    ''' <summary>
    ''' Formats Qds as for print, numbered with NbrFlag and under set headings with SetFlag, as RTF
    ''' for the Rtf action and plain text otherwise, into File (extension added) or, when File is
    ''' empty, onto the clipboard.
    ''' </summary>
    Public Sub QuesOutputToText(Action As EnumQuesOutput, Qi As StructQuesQi, Qds() As StructQuesQd, SetFlag As Boolean, NbrFlag As Boolean,
                                FormatSettings As StructQuesFormatSettings, File As String, ShowMessage As Boolean)
        If Qds Is Nothing Then Exit Sub
        Dim RtfFlag As Boolean = Action = EnumQuesOutput.Rtf
        Dim Scheme As ModRtz.EnumMarkupScheme = If(RtfFlag, ModRtz.EnumMarkupScheme.Rtf, ModRtz.EnumMarkupScheme.Rtz)
        Dim Bmp As Bitmap = Nothing
        Dim g As Graphics = GraphicsInit(20, 20, Color.White, Bmp)
        If FormatSettings.FontSize = 0 Then FormatSettings.FontSize = SettingsFonts(0, FormatSettings.Fontx).Font.Size
        ' The width of a letter page inside 1-inch margins, as print has it.
        If FormatSettings.Width = 0 Then FormatSettings.Width = 650
        If FormatSettings.Tabs Is Nothing Then FormatSettings.Tabs = QuesFormatTabs(g, New Font(SettingsFonts(0, FormatSettings.Fontx).Font.Name, FormatSettings.FontSize), 0, FormatSettings.Width)
        Dim Parts As New List(Of String)
        For X As Integer = 0 To Qds.Length - 1
            If SetFlag AndAlso (X = 0 OrElse Qds(X).Setx <> Qds(X - 1).Setx) Then
                Dim Heading As String = OrgcodexVerbiage(EnumVerbiage.RoundSetQuiz) & " " & Qds(X).Setx.ToString
                If Qi.SetInfos IsNot Nothing AndAlso Qds(X).Setx <= Qi.SetInfos.GetUpperBound(0) AndAlso If(Qi.SetInfos(Qds(X).Setx).Heading, "") <> "" Then Heading = Qi.SetInfos(Qds(X).Setx).Heading
                Parts.Add("├\b1┤" & Heading & "├\b0┤")
            End If
            Parts.Add(QuesFormat(Scheme, g, Qi, Qds(X), If(NbrFlag, QuesNbrDisplay(Qi, Qds(X), X + 1, SetFlag, True), ""), FormatSettings))
        Next
        g.Dispose()
        Bmp.Dispose()
        Dim Text As String = Join(Parts.ToArray, vbLf & vbLf)
        If RtfFlag Then
            Text = ModRtz.RtfIntroCodes & RtfFontTable(False) & RtfColorTable() & RtzToRtf(Text) & "}"
        Else
            ' Indent and tab codes become tabs, as in RtzToRtf; every other markup code goes.
            Text = System.Text.RegularExpressions.Regex.Replace(Text, "(" & ModRtz.RtzIndent & "|" & ModRtz.RtzTab & ")[^┤]*┤", vbTab)
            Text = ModRtz.RtzStrip(Text).Replace(vbLf, vbCrLf)
        End If
        Dim Msg As String
        If File = "" Then
            ClipboardSetText(Text, If(RtfFlag, TextDataFormat.Rtf, TextDataFormat.Text))
            Msg = "Questions copied to the clipboard."
        Else
            File &= ExtWithDot(If(RtfFlag, EnumExt.rtf, EnumExt.txt))
            FileWriteAllText(File, Text, False)
            Msg = "File saved to:" & vbCrLf & File
        End If
        If ShowMessage Then MessageBox.Show(Msg, ProgTitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
    End Sub

    ''' <summary>The set numbers above 0 found in Qds, ascending; empty for Nothing.</summary>
    Public Function QuesSetxsFromQds(Qds() As StructQuesQd) As List(Of Integer)
        Dim Setxs As New List(Of Integer)
        If Qds IsNot Nothing Then Setxs.AddRange(Qds.Select(Function(Qd) Qd.Setx).Where(Function(Setx) Setx > 0).Distinct.OrderBy(Function(Setx) Setx))
        Return Setxs
    End Function

    ''' <summary>
    ''' Critical when set Setx of the file does not hold each of the numbers 1 to Qi.SetQuesPer
    ''' exactly once; numbers past SetQuesPer are substitutes and pass.
    ''' </summary>
    Public Function QuesErrorDistribution(Conn As SQLiteConnection, Setx As Integer, Qi As StructQuesQi) As EnumQuesErrorLevel
        Dim Nbrs As New List(Of Integer)
        Using Cmd As New SQLiteCommand("SELECT QuesNbr FROM Ques WHERE QuesSet=@Setx", Conn)
            Cmd.Parameters.AddWithValue("@Setx", Setx)
            Using Dr As SQLiteDataReader = Cmd.ExecuteReader()
                Do While Dr.Read()
                    Nbrs.Add(SqlGetValueInt(Dr, "QuesNbr"))
                Loop
            End Using
        End Using
        For Nbr As Integer = 1 To Qi.SetQuesPer
            If Nbrs.IndexOf(Nbr) < 0 OrElse Nbrs.IndexOf(Nbr) <> Nbrs.LastIndexOf(Nbr) Then Return EnumQuesErrorLevel.Critical
        Next
        Return EnumQuesErrorLevel.None
    End Function

    ''' <summary>
    ''' The put-together phrases of Listid in the program's question data whose first and last
    ''' words occur in Range; empty when the data file is missing.
    ''' </summary>
    Public Function QuesQwriterPutTogethersDbread(Range As StructRange, Listid As EnumListid) As List(Of StructQuesPutTogether)
        Dim PutTogethers As New List(Of StructQuesPutTogether)
        Dim File As String = PathProgFiles & "\" & FileWithOrgcode(FilePrquestionsProg) & ExtWithDot(EnumExt.datadb)
        If Not IO.File.Exists(File) Then Return PutTogethers
        Dim Words As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase)
        For Each Refx As Integer In RangeRefxs(Range, False)
            For Each Parse As StructParse In ParseGeneric(TextData.Verses(Refx).Text, 0, False)
                Words.Add(Parse.Word)
            Next
        Next
        Using Cn As SQLiteConnection = SQLiteConn(File), Cmd As New SQLiteCommand("SELECT * FROM PutTogether WHERE PutTogetherListid=@Listid ORDER BY PutTogetherKey", Cn)
            Cmd.Parameters.AddWithValue("@Listid", CInt(Listid))
            Using Dr As SQLiteDataReader = Cmd.ExecuteReader()
                Do While Dr.Read()
                    Dim PutTogether As New StructQuesPutTogether With {.Words = SqlGetValueStr(Dr, "PutTogetherWords").Trim,
                                                                      .Clues = SqlGetValueStr(Dr, "PutTogetherClues").Split("~"c).ToList}
                    Dim PhraseWords() As String = PutTogether.Words.Split(" "c)
                    If Words.Contains(PhraseWords(0)) AndAlso Words.Contains(PhraseWords(PhraseWords.Length - 1)) Then PutTogethers.Add(PutTogether)
                Loop
            End Using
        End Using
        Return PutTogethers
    End Function

    '--- References and numbers

    ''' <summary>Every verse the bracketed references of a question text name, ascending, each once.</summary>
    Public Function QuesRefxsGet(Text As String) As List(Of Integer)
        Return RefxsGet(If(Text, ""))
    End Function

    ''' <summary>True when a reference in Text names one of Refxs.</summary>
    Public Function QuesRefsIn(Text As String, Refxs As List(Of Integer)) As Boolean
        Return QuesRefxsGet(Text).Exists(Function(Refx) Refxs.Contains(Refx))
    End Function

    ''' <summary>True when Refx lies outside Range, the material the file covers: a review question.</summary>
    Public Function QuesReview(Range As StructRange, Refx As Integer) As Boolean
        Return Refx > 0 AndAlso Not RangeRefxIn(Range, Refx, False, False)
    End Function

    ''' <summary>
    ''' Numbers Qds in their order, from 1 in each set with SetFlag and straight through without.
    ''' Jeopardy games keep their numbers.
    ''' </summary>
    Public Sub QuesRenumber(Qds() As StructQuesQd, Qi As StructQuesQi, SetFlag As Boolean)
        If Qds Is Nothing OrElse Qi.Segs = EnumQuesSegs.Jeopardy Then Exit Sub
        Dim Nbr As Integer
        For X As Integer = 0 To Qds.Length - 1
            If SetFlag AndAlso X > 0 AndAlso Qds(X).Setx <> Qds(X - 1).Setx Then Nbr = 0
            Nbr += 1
            Qds(X).Nbr = Nbr
        Next
    End Sub

    ''' <summary>
    ''' The question's number: its number in the set with SetFlag, otherwise Ordinal; "" when that is
    ''' 0. FormatFlag gives it as QuesFormat wants it ("12." and, before AG and PH headers, "12. ");
    ''' BBT and BBB add their own ". ".
    ''' </summary>
    Public Function QuesNbrDisplay(Qi As StructQuesQi, Qd As StructQuesQd, Ordinal As Integer, SetFlag As Boolean, FormatFlag As Boolean) As String
        Dim Nbr As Integer = If(SetFlag AndAlso Qd.Nbr > 0, Qd.Nbr, Ordinal)
        If Nbr <= 0 Then Return String.Empty
        If Not FormatFlag OrElse OrgcodexIn(EnumOrgcodex.BBT, EnumOrgcodex.BBB) Then Return Nbr.ToString
        If OrgcodexIn(EnumOrgcodex.AG, EnumOrgcodex.PH) Then Return Nbr.ToString & ". "
        Return Nbr.ToString & "."
    End Function

    ''' <summary>
    ''' The point tier of question Nbr of a UPC set: the junior divisions run 1-6, 7-12 and 13 on
    ''' (the 13-15 cross-reference questions and their beginner replacement 16), the senior ones
    ''' 1-10, 11-16 and 17 on.
    ''' </summary>
    Public Function QuesPointsFromNbr(Driver As String, Nbr As Integer) As EnumQuesPointsAG
        Dim Limits() As Integer = If(Driver.StartsWith(EnumOrgcodex.UPCJR.ToString), {6, 12}, {10, 16})
        If Nbr <= Limits(0) Then Return EnumQuesPointsAG.X10
        If Nbr <= Limits(1) Then Return EnumQuesPointsAG.X20
        Return EnumQuesPointsAG.X30
    End Function

End Module

Public Module ModQuestionxs

    ''' <summary>
    ''' Kinds whose questions carry no answer verses. They follow the UPC kinds, so no stored UPC
    ''' kind reads as one of them.
    ''' </summary>
    Public Enum EnumQuesKinds
        MultipleChoice = ModQues.EnumQuesKindUPC.LocateThisVerse + 1
        Feud
        Puzzle
    End Enum

End Module
