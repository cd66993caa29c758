Imports System.ComponentModel
Imports System.IO
Imports System.Net
Imports System.Text

Partial Module ModSt
    ''' <summary>
    ''' Each formatting marker is a one-character string embedded in verse text. Start/end pairs
    ''' bracket a run of formatted text, and single markers such as the paragraph and list-item ones
    ''' stand alone.
    ''' </summary>
    Public Const BibleFormatBlockEnd As String = "░"
    Public Const BibleFormatBlockStart As String = "█"
    Public Const BibleFormatBoldEnd As String = "◌"
    Public Const BibleFormatBoldStart As String = "●"
    Public Const BibleFormatBoxEnd As String = "□"
    Public Const BibleFormatBoxStart As String = "■"
    Public Const BibleFormatItalicEnd As String = "⁞"
    Public Const BibleFormatItalicStart As String = "Ḭ"
    Public Const BibleFormatListEnd As String = "≠"
    Public Const BibleFormatListItem As String = "▬"
    Public Const BibleFormatListStart As String = "≡"
    Public Const BibleFormatOutBlockStart As String = "▌"
    Public Const BibleFormatParagraph As String = "╠"
    Public Const BibleFormatParagraphNoIndent As String = "║"
    Public Const BibleFormatPoetryEnd As String = "♪"
    Public Const BibleFormatPoetryItem1 As String = "☼"
    Public Const BibleFormatPoetryItem2 As String = "›"
    Public Const BibleFormatPoetryItem3 As String = "»"
    Public Const BibleFormatPoetryStart As String = "♫"
    ''' <summary>
    ''' Holds the 15 paragraph-level markers. Each one-character constant becomes one Char here, so
    ''' the array can feed character-set searches.
    ''' </summary>
    Public BibleFormatParagraphTags() As Char = {BibleFormatParagraph, BibleFormatParagraphNoIndent, BibleFormatPoetryStart, BibleFormatPoetryItem1, BibleFormatPoetryItem2, BibleFormatPoetryItem3, BibleFormatPoetryEnd, BibleFormatBlockStart, BibleFormatBlockEnd, BibleFormatOutBlockStart, BibleFormatListStart, BibleFormatListItem, BibleFormatListEnd, BibleFormatBoxStart, BibleFormatBoxEnd}
    ''' <summary>
    ''' Holds the same 15 paragraph markers plus the bold and italic start/end markers, 19 in all.
    ''' BibleFormattingPurge strips exactly this set.
    ''' </summary>
    Public BibleFormatTags() As Char = {BibleFormatBoldStart, BibleFormatBoldEnd, BibleFormatItalicStart, BibleFormatItalicEnd, BibleFormatParagraph, BibleFormatParagraphNoIndent, BibleFormatPoetryStart, BibleFormatPoetryItem1, BibleFormatPoetryItem2, BibleFormatPoetryItem3, BibleFormatPoetryEnd, BibleFormatBlockStart, BibleFormatBlockEnd, BibleFormatOutBlockStart, BibleFormatListStart, BibleFormatListItem, BibleFormatListEnd, BibleFormatBoxStart, BibleFormatBoxEnd}
    ''' <summary>
    ''' String keys naming data columns, kept as constants so every reference spells a column the
    ''' same way.
    ''' </summary>
    Public Const ColNameBlank As String = "Blank"
    Public Const ColNameBreakdown As String = "Breakdown"
    Public Const ColNameChapterx As String = "Chapterx"
    Public Const ColNameSectionx As String = "Sectionx"
    Public Const ColNameItem As String = "Item"
    Public Const ColNameListid As String = "Listid"
    Public Const ColNameListid2 As String = "Listid2"
    Public Const ColNameListid2SortX As String = "Listid2SortX"
    Public Const ColNameListidCount As String = "ListidCount"
    Public Const ColNameListidSortX As String = "ListidSortX"
    Public Const ColNameListidTitle As String = "ListidTitle"
    Public Const ColNameMemory As String = "Memory"
    Public Const ColNameMemoryDot As String = "MemoryDot"
    Public Const ColNameOccurs As String = "Occurs"
    Public Const ColNameRef As String = "Ref"
    Public Const ColNameRefSortX As String = "RefSortX"
    Public Const ColNameRefx As String = "Refx"
    Public Const ColNameSection As String = "Section"
    Public Const ColNameSequence As String = "Sequence"
    Public Const ColNameSortX As String = "SortX"
    Public Const ColNameVerseNbr As String = "VerseNbr"
    Public Const ColNameWord As String = "Word"
    Public Const ColNameWpos As String = "Wpos"
    Public Const ColNameJumpBeg As String = "JumpBeg"
    Public Const ColNameText As String = "Text"

    ''' <summary>
    ''' Set by TextStart for AG only: the Index of the first breakdown whose Description starts with
    ''' "XP5-ALL". It keeps its prior value (0 by default) if no breakdown matches.
    ''' </summary>
    Public AG_XP5_Breakdownx As Integer
    ''' <summary>
    ''' Flat list of numeral/word pairs: an even index holds the numeral text and the next index
    ''' holds its upper-case word, e.g. ".5" then "HALF". "100" and "1000" each appear twice so both
    ''' singular and plural words map to the same numeral.
    ''' </summary>
    Private CardinalWords() As String = {".5", "HALF", "1", "ONE", "2", "TWO", "3", "THREE", "4", "FOUR", "5", "FIVE", "6", "SIX", "7", "SEVEN", "8", "EIGHT", "9", "NINE", "10", "TEN", "11", "ELEVEN", "12", "TWELVE", "13", "THIRTEEN", "14", "FOURTEEN", "15", "FIFTEEN", "16", "SIXTEEN", "17", "SEVENTEEN", "18", "EIGHTEEN", "19", "NINETEEN", "20", "TWENTY", "30", "THIRTY", "40", "FORTY", "50", "FIFTY", "60", "SIXTY", "70", "SEVENTY", "80", "EIGHTY", "90", "NINETY", "100", "HUNDRED", "100", "HUNDREDS", "1000", "THOUSAND", "1000", "THOUSANDS", "10000", "TENS OF THOUSANDS"}
    ''' <summary>
    ''' Read by TextStart before anything else. When set, SettingsRangeInit sizes the question range
    ''' from ForceBreakdownModeUniqueVerses, and TextStart fills each verse's breakdown list.
    ''' </summary>
    Public ForceBreakdownMode As Boolean
    Public ForceBreakdownModeAllVerses() As StructTextData.StructVerse = Nothing
    Public ForceBreakdownModeSections() As StructTextData.StructSection = Nothing
    Public ForceBreakdownModeUniqueVerses() As StructTextData.StructVerse = Nothing
    Public ImageListMemoryDots As New ImageList
    Public Const GlobalKeywordUsingOccurs As Boolean = False
    ''' <summary>
    ''' Upper keyword-occurrence limit. TextStart uses it to replace the hilite limit for BBT under
    ''' certain programs and admin users.
    ''' </summary>
    Public Const KeywordOccursProcessLimit As Integer = 4
    ''' <summary>
    ''' The three limits below all start from TextStartKeywordOccursHiliteLimit; TextStart then
    ''' raises individual ones per organization.
    ''' </summary>
    Public KeywordOccursHiliteLimit As Integer
    Public KeywordOccursLimitForStudyTextHiliting As Integer
    Public KeywordOccursLimitForLists As Integer
    Public MemoryVersesFound As Boolean
    ''' <summary>
    ''' TextStart clears this and adds four empty inner lists before MyStuffVerseRead, so code
    ''' indexing inner lists 0 to 3 needs TextStart to have run.
    ''' </summary>
    Public MyVerses As New List(Of List(Of Integer))
    Public ReclassifyKeywordsFlag As Boolean
    ''' <summary>
    ''' One file path per EnumSettingsRangeFileType name, indexed by the enum value. This assumes
    ''' the enum values run 0 to count-1.
    ''' </summary>
    Public SettingsRangeFiles(System.Enum.GetNames(GetType(EnumSettingsRangeFileType)).Length - 1) As String
    ''' <summary>
    ''' Settings grid: one row per range file type and one column per EnumSettingsRange name. Rows
    ''' are filled by SettingsRangeInit and then ModSettingsFile.SettingsRead.
    ''' </summary>
    Public SettingsRanges(System.Enum.GetNames(GetType(EnumSettingsRangeFileType)).Length - 1, System.Enum.GetNames(GetType(EnumSettingsRange)).Length - 1) As ModSettingsFile.StructSettings
    ''' <summary>
    ''' Only element 0 of these lists is read here, by SettingsRangeInit for the XP5 file types, so
    ''' they must hold at least one item before that call.
    ''' </summary>
    Public SettingsRangeXP5breakdownxs As List(Of Integer)
    Public SettingsRangeXP5refxs As List(Of Integer)
    Public SettingsRangeXP5chapterxs As List(Of Integer)
    Public TextData As StructTextData

    ''' <summary>
    ''' Writes default values for one range file type into its row of TempSettings and returns,
    ''' through File, the path of that type's settings file. TextStart calls it just before
    ''' ModSettingsFile.SettingsRead for the same type, file and grid.
    ''' </summary>
    Public Sub SettingsRangeInit(RangeFileTypex As ModSt.EnumSettingsRangeFileType, ByRef File As String, ByRef TempSettings(,) As ModSettingsFile.StructSettings)
        Dim ChapterxHigh As Integer = TextData.Chapters.GetUpperBound(0)
        ' In demo mode the highest chapter is capped, so the default custom reference range ends
        ' at the demo chapter's last reference rather than the book's.
        If DemoMode Then ChapterxHigh = ModCommon.DemoChapterMax
        Dim Ext As String = String.Empty
        Select Case RangeFileTypex
            ' Main and XP5 files default to a breakdown range type; the two review types default
            ' to a chapter range type.
            Case EnumSettingsRangeFileType.Main, EnumSettingsRangeFileType.XP5
                SettingsField(CInt(RangeFileTypex), TempSettings, EnumSettingsRange.Type, ModSettingsFile.EnumSettingsType.Int, EnumRangeType.Breakdown)
            Case EnumSettingsRangeFileType.Review, EnumSettingsRangeFileType.XP5Review
                SettingsField(CInt(RangeFileTypex), TempSettings, EnumSettingsRange.Type, ModSettingsFile.EnumSettingsType.Int, EnumRangeType.Chapters)
        End Select
        Select Case RangeFileTypex
            Case EnumSettingsRangeFileType.Main, EnumSettingsRangeFileType.Review
                SettingsField(CInt(RangeFileTypex), TempSettings, ModSt.EnumSettingsRange.Breakdownx, ModSettingsFile.EnumSettingsType.Int, 0)
                SettingsField(CInt(RangeFileTypex), TempSettings, ModSt.EnumSettingsRange.BreakdownxFrom, ModSettingsFile.EnumSettingsType.Int, 1)
                SettingsField(CInt(RangeFileTypex), TempSettings, ModSt.EnumSettingsRange.BreakdownxTo, ModSettingsFile.EnumSettingsType.Int, 1)
                ' The chapter default is a semicolon-terminated list; here it holds only chapter
                ' 1, giving "1;".
                SettingsField(CInt(RangeFileTypex), TempSettings, ModSt.EnumSettingsRange.Chapters, ModSettingsFile.EnumSettingsType.Str, $"1{";"}")
                SettingsField(CInt(RangeFileTypex), TempSettings, EnumSettingsRange.XP5, ModSettingsFile.EnumSettingsType.Bool, False)
            Case EnumSettingsRangeFileType.XP5, EnumSettingsRangeFileType.XP5Review
                ' XP5 types take their breakdown and chapter defaults from the first entries of
                ' the XP5 lists. The call fails if those lists are Nothing or empty.
                SettingsField(CInt(RangeFileTypex), TempSettings, ModSt.EnumSettingsRange.Breakdownx, ModSettingsFile.EnumSettingsType.Int, SettingsRangeXP5breakdownxs(0))
                SettingsField(CInt(RangeFileTypex), TempSettings, ModSt.EnumSettingsRange.BreakdownxFrom, ModSettingsFile.EnumSettingsType.Int, SettingsRangeXP5breakdownxs(0))
                SettingsField(CInt(RangeFileTypex), TempSettings, ModSt.EnumSettingsRange.BreakdownxTo, ModSettingsFile.EnumSettingsType.Int, SettingsRangeXP5breakdownxs(0))
                SettingsField(CInt(RangeFileTypex), TempSettings, ModSt.EnumSettingsRange.Chapters, ModSettingsFile.EnumSettingsType.Str, $"{SettingsRangeXP5chapterxs(0)}{";"}")
                SettingsField(CInt(RangeFileTypex), TempSettings, EnumSettingsRange.XP5, ModSettingsFile.EnumSettingsType.Bool, True)
                ' Ext builds the file-name infix: "XP5" here, then "Review" is appended for review
                ' types. For example, XP5Review gives "XP5Review" and Review alone gives "Review".
                Ext = "XP5"
        End Select
        Select Case RangeFileTypex
            Case EnumSettingsRangeFileType.Review, EnumSettingsRangeFileType.XP5Review
                Ext &= "Review"
        End Select
        SettingsField(CInt(RangeFileTypex), TempSettings, ModSt.EnumSettingsRange.FilterSelect, ModSettingsFile.EnumSettingsType.Int, ModSt.EnumRangeFilterSelect.AllVerses)

        ' JBQ gets no custom reference range. Every other organization defaults to references 1
        ' through the last reference of the highest chapter.
        Select Case ModInfo.Orgcodex
            Case EnumOrgcodex.JBQ
            Case Else
                SettingsField(CInt(RangeFileTypex), TempSettings, EnumSettingsRange.CustomRefxLow, ModSettingsFile.EnumSettingsType.Int, 1)
                SettingsField(CInt(RangeFileTypex), TempSettings, EnumSettingsRange.CustomRefxHigh, ModSettingsFile.EnumSettingsType.Int,
                              TextData.Chapters(ChapterxHigh).RefxHigh)
        End Select
        Select Case ModInfo.Orgcodex
            ' For UPC organizations the default question range spans every verse, counted from the
            ' unique force-breakdown verses when that mode is on.
            Case EnumOrgcodex.UPCJR, EnumOrgcodex.UPCSR
                Dim Max As Integer
                If ForceBreakdownMode Then
                    Max = ForceBreakdownModeUniqueVerses.Length
                Else
                    Max = TextData.Verses.Length
                End If
                SettingsField(CInt(RangeFileTypex), TempSettings, EnumSettingsRange.CustomQuesxLow, ModSettingsFile.EnumSettingsType.Int, 1)
                SettingsField(CInt(RangeFileTypex), TempSettings, EnumSettingsRange.CustomQuesxHigh, ModSettingsFile.EnumSettingsType.Int, Max)
            Case EnumOrgcodex.JBQ
                SettingsField(CInt(RangeFileTypex), TempSettings, EnumSettingsRange.CustomQuesxLow, ModSettingsFile.EnumSettingsType.Int, 1)
                ' With no blocks loaded, the JBQ high question number defaults to 1; otherwise it
                ' is the QuesxHigh of the last block.
                If TextData.Blocks Is Nothing Then
                    SettingsField(CInt(RangeFileTypex), TempSettings, EnumSettingsRange.CustomQuesxHigh, ModSettingsFile.EnumSettingsType.Int, 1)
                Else
                    SettingsField(CInt(RangeFileTypex), TempSettings, EnumSettingsRange.CustomQuesxHigh, ModSettingsFile.EnumSettingsType.Int, TextData.Blocks(TextData.Blocks.GetUpperBound(0)).QuesxHigh)
                End If
            ' Organizations not listed get a 0..0 question range.
            Case Else
                SettingsField(CInt(RangeFileTypex), TempSettings, EnumSettingsRange.CustomQuesxLow, ModSettingsFile.EnumSettingsType.Int, 0)
                SettingsField(CInt(RangeFileTypex), TempSettings, EnumSettingsRange.CustomQuesxHigh, ModSettingsFile.EnumSettingsType.Int, 0)
        End Select
        ' Stores the file type inside the row itself, so the settings carry their own type.
        SettingsField(CInt(RangeFileTypex), TempSettings, EnumSettingsRange.RangeFileType, ModSettingsFile.EnumSettingsType.Int, RangeFileTypex)
        ' Builds the path from the settings folder, "\Range", Ext, the program Id, the division
        ' suffix and the txt extension. FileDriver returns "" outside UPC, so (" " & "").TrimEnd
        ' adds nothing. For UPCSR in the Experienced division it adds " UPCSR_Experienced".
        File = $"{PathAppDataSettings}{"\Range"}{Ext}{ProgInfo.Id}{(" " & FileDriver("", False)).TrimEnd}{ExtWithDot(EnumExt.txt)}"
    End Sub

    ''' <summary>
    ''' Startup sequence. The order matters: the force-breakdown flag and the division are needed by
    ''' the range defaults, and the databases must be read before the manual lists, breakdown search
    ''' and verse breakdowns use TextData.
    ''' </summary>
    Public Sub TextStart()
        ForceBreakdownMode = ForceBreakdownModeGet()
        ' CMA with no saved division gets the organization's default division, so
        ' DivisionFromString gets a real value.
        If SettingsGlobal(0, EnumSettingsGlobal.Division).Str = "" Then
            Select Case ModInfo.Orgcodex
                Case EnumOrgcodex.CMA
                    SettingsGlobal(0, EnumSettingsGlobal.Division).Str = OrgcodexDefaultDivision.ToString
            End Select
        End If
        Dim Division As EnumDivision = DivisionFromString(SettingsGlobal(0, EnumSettingsGlobal.Division).Str)
        ' Keywords are reclassified only for UPCSR in the Experienced division and for all CMA
        ' divisions.
        ReclassifyKeywordsFlag = False
        Select Case ModInfo.Orgcodex
            Case EnumOrgcodex.UPCSR
                Select Case Division
                    Case EnumDivision.UPCSR_Experienced
                        ReclassifyKeywordsFlag = True
                End Select
            Case EnumOrgcodex.CMA
                ReclassifyKeywordsFlag = True
        End Select

        ' Non-JBQ organizations open (or create) the SQLite study database for the current
        ' division file before StDbRead loads it.
        Select Case ModInfo.Orgcodex
            Case EnumOrgcodex.JBQ
            Case Else
                Dim File As String = FileDriver("", False)
                Dim Ext As String = ""
                Dim MyFileSt As String = FileSt(False)
                Dim OpenNow As Boolean = True
                Dim OpenFailCreate As Boolean = True
                Dim OpenPathSql As Boolean = True
                Dim SqlControl As New ModSql.StructSqlControl
                Dim SqlPw As String = ""
                Dim SqlPwDecryption As String = ""
                ModSql.SQLiteDbControlCheck(File, Ext, MyFileSt, OpenNow, OpenFailCreate, OpenPathSql, SqlControl, SqlPw, SqlPwDecryption)
                StDbRead()
        End Select
        OrgDbread(True)

        ' Loads manual lists for this organization's list ids in chronological order, then
        ' ManlistSyncWithVerse links them to verses.
        TextData.Manlists = ManlistDbread(Nothing, ListidsForOrgcodex(ModInfo.Orgcodex, False, False, False, True, True, False, False, False).ToArray, EnumSortOrder.Chrono, 0, 0, 0, "", False, False, False, False, False)
        ManlistSyncWithVerse()

        Select Case ModInfo.Orgcodex
            Case EnumOrgcodex.AG
                ' If is used so that a Nothing Breakdowns array gives an empty loop instead of an
                ' exception.
                For Each Breakdown As StructBreakdown In If(TextData.Breakdowns, New StructBreakdown() {})
                    If Breakdown.Description.StartsWith("XP5-ALL") Then
                        AG_XP5_Breakdownx = Breakdown.Index
                        Exit For
                    End If
                Next
        End Select

        ' Initializes and reads every range settings file. XP5 and XP5Review are required only for
        ' AG, and all other types are required for everyone except JBQ, which reads none.
        Select Case ModInfo.Orgcodex
            Case EnumOrgcodex.JBQ
            Case Else
                For Each RangeFileType As EnumSettingsRangeFileType In System.Enum.GetValues(GetType(EnumSettingsRangeFileType))
                    Dim Required As Boolean = False
                    Select Case RangeFileType
                        Case EnumSettingsRangeFileType.XP5, EnumSettingsRangeFileType.XP5Review
                            Select Case ModInfo.Orgcodex
                                Case EnumOrgcodex.AG
                                    Required = True
                            End Select
                        Case Else
                            Required = True
                    End Select
                    If Required Then
                        SettingsRangeInit(RangeFileType, SettingsRangeFiles(RangeFileType), SettingsRanges)
                        ModSettingsFile.SettingsRead(RangeFileType, SettingsRangeFiles(RangeFileType), SettingsRanges)
                    End If
                Next
        End Select

        ' The division is read again after the range settings are loaded, and the keyword limits
        ' use this second reading.
        Dim Division2 As EnumDivision = DivisionFromString(SettingsGlobal(0, EnumSettingsGlobal.Division).Str)

        ' Example: BBB gets a hilite limit of 1, then its study-text limit is raised to 2 below,
        ' while its list limit stays 1.
        KeywordOccursHiliteLimit = TextStartKeywordOccursHiliteLimit(Division2)
        KeywordOccursLimitForStudyTextHiliting = KeywordOccursHiliteLimit
        KeywordOccursLimitForLists = KeywordOccursHiliteLimit

        ' For BBT the hilite limit becomes 4 (KeywordOccursProcessLimit) under Georg, or under
        ' QuestionWriter and TestWriter when an AdminX or Primary user is in admin mode. The
        ' study-text and list limits keep the base value of 2.
        Select Case ModInfo.Orgcodex
            Case EnumOrgcodex.BBT
                Select Case ProgInfo.Id
                    Case EnumProgId.Georg
                        KeywordOccursHiliteLimit = KeywordOccursProcessLimit
                End Select
                If AdminMode Then
                    Select Case UserIs
                        Case EnumUserIs.AdminX, EnumUserIs.Primary
                            Select Case ProgInfo.Id
                                Case EnumProgId.QuestionWriter, EnumProgId.TestWriter
                                    KeywordOccursHiliteLimit = KeywordOccursProcessLimit
                            End Select
                    End Select
                End If
            Case EnumOrgcodex.BBB, EnumOrgcodex.BBL
                KeywordOccursLimitForStudyTextHiliting = 2
        End Select

        ' In force-breakdown mode each verse from index 1 up gets its breakdown list by looking up
        ' breakdowns that contain its reference.
        If ForceBreakdownMode Then
            For i As Integer = 1 To TextData.Verses.GetUpperBound(0)
                TextData.Verses(i)._Breakdownxs = BreakdownxFindByRefx(i)
            Next
        End If

        Dim Fi As New FileInfo(MyStuffFile)
        Select Case ModInfo.Orgcodex
            Case EnumOrgcodex.JBQ
            Case Else
                ' The personal-verses file is created if it does not exist, so MyStuffVerseRead
                ' always has a file to read.
                If Not Fi.Exists Then
                    MyStuffCreate()
                End If
                MyVerses.Clear()
                For i As Integer = 0 To 3
                    Dim MyVersesList As New List(Of Integer)
                    MyVerses.Add(MyVersesList)
                Next
                MyStuffVerseRead(False)
                MemoryDotsLoad()
        End Select

        ' Georg, PowerPlay and QuestionPro skip the first-use text download. Other programs do it
        ' only for the listed organizations, and only when the local text file is missing.
        Select Case ProgInfo.Id
            Case EnumProgId.Georg, EnumProgId.PowerPlay, EnumProgId.QuestionPro
            Case Else
                Select Case ModInfo.Orgcodex
                    Case EnumOrgcodex.AG, EnumOrgcodex.AG_BBT, EnumOrgcodex.BBL, EnumOrgcodex.PH, EnumOrgcodex.FM, EnumOrgcodex.BBT, EnumOrgcodex.BBB
                        Dim Fi2 As New FileInfo($"{PathAppData}{"\BibleGateway"}{ExtWithDot(EnumExt.txt)}")
                        If Not Fi2.Exists Then
                            ' Choosing Cancel ends the whole application immediately through End.
                            ' OK shows the wait cursor and starts the download.
                            If MessageBox.Show($"{"Welcome! This software must synchronize the Scripture Text from BibleGateway.com on first use. Click OK to proceed, CANCEL to exit."}", ProgTitle, MessageBoxButtons.OKCancel, MessageBoxIcon.Information,
                                               MessageBoxDefaultButton.Button1) = DialogResult.Cancel Then
                                End
                            End If
                            UpdateCursor(True, Cursors.WaitCursor)
                            ' The remote file is named from the season and the organization code,
                            ' e.g. "<season>_AG.txt". It is fetched from a folder named after the
                            ' season and saved to the local path checked above.
                            Dim File2 As String = ModInfo.SeasonAndSub & "_" & ModInfo.Orgcodex.ToString & ".txt"
                            Dim LsFi As New ModFtp.StructFtpFile
                            LsFi.ConnectTo = ModFtp.EnumFtpConnectTo.BrideRexCom
                            LsFi.RemoteRoute = "/BibleGateway/" & ModInfo.SeasonAndSub
                            LsFi.RemoteFilename = File2
                            LsFi.LocalFi = Fi2
                            ModFtp.FtpDownload(LsFi, "")
                            UpdateCursor(True, Cursors.Default)
                        End If
                End Select
        End Select
    End Sub

    Private Sub TextStartBibleGateway(BibleFamily As String, Biblex As ModSt.EnumBiblex, Chapterx As Integer)
        Dim Sb As New StringBuilder
        With Sb
            .Append($"{"http://www.biblegateway.com/bible"}")
            .Append($"{"?language=english"}")
            .Append($"{"&version="}{BibleFamily}")
            .Append($"{"&passage="}{TextData.Books(TextData.Chapters(Chapterx).BookKey).Full}{"+"}{TextData.Chapters(Chapterx).Nbr.ToString}")
        End With
        Dim wc As New WebClient()
        Dim utf8 As New UTF8Encoding()
        Dim webData As String = utf8.GetString(wc.DownloadData(Sb.ToString))
    End Sub
    ''' <summary>
    ''' Returns the base keyword-occurrence hilite limit for the current organization. Only UPC
    ''' looks at the division: UPCJR_Beginner gives 1 and every other UPC division gives 3.
    ''' Organizations not listed get 2.
    ''' </summary>
    Public Function TextStartKeywordOccursHiliteLimit(Division As EnumDivision) As Integer
        Dim ReturnValue As Integer
        Select Case ModInfo.Orgcodex
            Case EnumOrgcodex.BBT
                ReturnValue = 2
            Case EnumOrgcodex.BBB
                ReturnValue = 1
            Case EnumOrgcodex.UPCJR, EnumOrgcodex.UPCSR
                Select Case Division
                    Case EnumDivision.UPCJR_Beginner
                        ReturnValue = 1
                    Case Else
                        ReturnValue = 3
                End Select
            Case EnumOrgcodex.PH
                ReturnValue = 1
            Case EnumOrgcodex.AACS
                ReturnValue = 2
            Case EnumOrgcodex.FM
                ReturnValue = 2
            Case EnumOrgcodex.BQF, EnumOrgcodex.CMA
                ReturnValue = 1
            Case EnumOrgcodex.NAZ, EnumOrgcodex.SA
                ReturnValue = 3
            Case Else
                ReturnValue = 2
        End Select
        Return ReturnValue
    End Function
    ''' <summary>
    ''' Maps a Bible name to an EnumBiblex member by matching member names. It returns the enum's
    ''' default value when nothing matches.
    ''' </summary>
    Public Function BibleToBiblex(ByVal Bible As String) As EnumBiblex
        Dim ReturnValue As EnumBiblex
        ' A name such as "NIV_BG" yields the prefix "NIV", which is also compared against each
        ' member name, so a tagged name still matches its member.
        Dim p As Integer = Bible.IndexOf("_BG")
        Dim Biblex As String = String.Empty
        If p >= 0 Then
            Biblex = Bible.Substring(0, p)
        End If
        If Bible.Contains("-") Then Bible = Truncate(Bible, "-", "")
        ' Walks integer values from None up to the name count minus 1. It reaches every member
        ' only if the values are consecutive from None. The first member matching either the whole
        ' (possibly truncated) name or the prefix wins.
        For i As EnumBiblex = EnumBiblex.None To System.Enum.GetNames(GetType(EnumBiblex)).Length - 1
            If Bible = i.ToString Or i.ToString = Biblex Then
                ReturnValue = i
                Exit For
            End If
        Next
        Return ReturnValue
    End Function
    ''' <summary>
    ''' Collapses every member whose name starts with "KJV" to "KJV", e.g. KJV_UPCI and KJVQ both
    ''' give "KJV". Any other member returns its own name.
    ''' </summary>
    Public Function BiblexFamily(ByVal Biblex As EnumBiblex) As String
        Dim ReturnValue As String
        Select Case CBool(Biblex.ToString.StartsWith("KJV"))
            Case True
                ReturnValue = "KJV"
            Case Else
                ReturnValue = Biblex.ToString
        End Select
        Return ReturnValue
    End Function
    ''' <summary>
    ''' Default translation per organization. Organizations not listed get NIV.
    ''' </summary>
    Public Function BiblexFromOrgcodex(ByVal Orgcodex As EnumOrgcodex) As EnumBiblex
        Dim ReturnValue As EnumBiblex = EnumBiblex.None
        Select Case Orgcodex
            Case EnumOrgcodex.BBT, EnumOrgcodex.BBB
                ReturnValue = EnumBiblex.CSB
            Case EnumOrgcodex.AG, EnumOrgcodex.PH
                ReturnValue = EnumBiblex.NLT
            Case EnumOrgcodex.UPCJR, EnumOrgcodex.UPCSR
                ReturnValue = EnumBiblex.KJV_UPCI
            Case EnumOrgcodex.AACS
                ReturnValue = EnumBiblex.KJV_AACS
            Case EnumOrgcodex.BQF, EnumOrgcodex.SIM
                ReturnValue = EnumBiblex.ESV
            Case EnumOrgcodex.MACSA
                ReturnValue = EnumBiblex.KJV_AACS
            Case EnumOrgcodex.OVBQ
                ReturnValue = EnumBiblex.KJV_AACS
            Case Else
                ReturnValue = EnumBiblex.NIV
        End Select
        Return ReturnValue
    End Function
    ''' <summary>
    ''' Builds an image key from the family, e.g. KJV_AACS gives "BibleKJV".
    ''' </summary>
    Public Function BiblexImageKey(ByVal Biblex As EnumBiblex) As String
        Dim ReturnValue As String = ""
        ReturnValue = "Bible" & BiblexFamily(Biblex)
        Return ReturnValue
    End Function
    ''' <summary>
    ''' Abbrev defaults to the member name and KJV variants share "KJV". A member not listed, such
    ''' as NLT, has an empty full name, so asking for it with FullNameFlag True returns "".
    ''' </summary>
    Public Function BiblexDescrip(ByVal Biblex As EnumBiblex, ByVal FullNameFlag As Boolean) As String
        Dim ReturnValue As String
        Dim Abbrev As String = Biblex.ToString
        Dim Full As String = String.Empty
        Select Case Biblex
            Case EnumBiblex.CSB
                Full = "Christian Standard Bible"
            Case EnumBiblex.NIV
                Abbrev = "NIV"
                Full = "New International Version"
            Case EnumBiblex.ESV
                Abbrev = "ESV"
                Full = "English Standard Version"
            Case EnumBiblex.NKJV
                Full = "New King James Version"
            Case EnumBiblex.KJVQ, EnumBiblex.KJV, EnumBiblex.AKJV, EnumBiblex.KJV_UPCI, EnumBiblex.KJV_AACS
                Abbrev = "KJV"
                Full = "King James Version"
        End Select
        ReturnValue = Biblex.ToString
        If FullNameFlag Then
            ReturnValue = Full
        Else
            ReturnValue = Abbrev
        End If
        Return ReturnValue
    End Function
    Public Function BiblexCopyright(ByVal Biblex As EnumBiblex) As String
        Dim ReturnValue As String = String.Empty
        Select Case Biblex
            Case EnumBiblex.CSB
                ReturnValue = "Unless otherwise noted, all Scripture quotations are taken from the Christian Standard Bible®, Copyright © 2017 by Holman Bible Publishers. Used by permission. Christian Standard Bible® and CSB® are federally registered trademarks of Holman Bible Publishers."
            Case EnumBiblex.NIV
                ReturnValue = "Scriptures taken from the Holy Bible, New International Version® NIV®. Copyright © 1973, 1978, 1984, 2011 by Biblica, Inc.® Used by permission of Zondervan. All rights reserved worldwide. www.zondervan.com The " & Quotes("NIV") & " And " & Quotes("New International Version") & " are trademarks registered In the United States Patent And Trademark Office by Biblica, Inc.™"
            Case EnumBiblex.ESV
                ReturnValue = "Scripture quotations are from The ESV® Bible (The Holy Bible, English Standard Version®), Copyright ©2001 by Crossway, a publishing ministry Of Good News Publishers. ESV Text Edition: 2025."
            Case EnumBiblex.NKJV
                ReturnValue = "Scripture taken from the New King James Version®. Copyright © 1982 by Thomas Nelson, Inc. Used by permission."
            Case EnumBiblex.NLT
                ReturnValue = "Scripture quotations are taken from the Holy Bible, New Living Translation, copyright 1996, 2004. Used by permission Of Tyndale House Publishers, Inc., Wheaton, Illinois 60189. All rights reserved."
            Case EnumBiblex.KJVQ, EnumBiblex.KJV, EnumBiblex.AKJV, EnumBiblex.KJV_UPCI, EnumBiblex.KJV_AACS
                ReturnValue = "Public Domain."
        End Select
        Return ReturnValue
    End Function
    ''' <summary>
    ''' Removes every occurrence of all 19 markers in BibleFormatTags. For example, a bold-start
    ''' marker, "Jesus", a bold-end marker, " wept" becomes "Jesus wept". Markers outside that array
    ''' stay.
    ''' </summary>
    Public Function BibleFormattingPurge(ByVal Arg As String) As String
        Dim S As String
        For Each C As Char In BibleFormatTags
            S = C
            Arg = Arg.Replace(S, "")
        Next
        Return Arg
    End Function
    ''' <summary>
    ''' Window title text: UPC organizations show the short division description, and others show
    ''' the translation family. A Biblex of zero converts to False, so then no Bible name is added.
    ''' </summary>
    Public Function FrmGetTitleWithBible(ByVal Valcode As String, ByVal Validated As Boolean) As String
        Dim Bible As String = String.Empty
        Select Case ModInfo.Orgcodex
            Case EnumOrgcodex.UPCJR, EnumOrgcodex.UPCSR
                Dim DivIx As Integer = DivisionFromString(SettingsGlobal(0, EnumSettingsGlobal.Division).Str)
                Bible = DivisionDescrip(DivIx, False, False).Trim
            Case Else
                If TextData.Bible.Biblex Then
                    Bible = BiblexFamily(TextData.Bible.Biblex).Trim
                End If
        End Select
        Dim ReturnValue As String = FormGetTitle(Bible, Valcode, Validated)
        Return ReturnValue
    End Function
    ''' <summary>
    ''' Gives the division suffix used in file names. Only UPC organizations get one; every other
    ''' organization returns "" whatever Driver holds. An empty Driver becomes the current
    ''' division's name.
    ''' </summary>
    Public Function FileDriver(Driver As String, UseMajorDriver As Boolean) As String
        Dim ReturnValue As String = Driver
        Select Case ModInfo.Orgcodex
            Case EnumOrgcodex.UPCJR, EnumOrgcodex.UPCSR
                If Driver = "" Then ReturnValue = DivisionFromString(SettingsGlobal(0, EnumSettingsGlobal.Division).Str).ToString
                ' With UseMajorDriver, the two minor divisions map to their parent division even
                ' when Driver was given. For example, UPCSR_Intermediate gives "UPCSR_Experienced"
                ' and UPCJR_Beginner gives "UPCJR_Junior".
                If UseMajorDriver Then
                    Select Case DivisionFromString(SettingsGlobal(0, EnumSettingsGlobal.Division).Str)
                        Case EnumDivision.UPCSR_Intermediate
                            ReturnValue = EnumDivision.UPCSR_Experienced.ToString
                        Case EnumDivision.UPCJR_Beginner
                            ReturnValue = EnumDivision.UPCJR_Junior.ToString
                    End Select
                End If
            Case Else
                ReturnValue = ""
        End Select
        Return ReturnValue
    End Function
End Module
