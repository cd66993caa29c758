' Provides the shared enums and record structures used across the program, plus helpers for
' cover-art image lists, theme lookups and question sync listings. Sync codes and sync files carry
' all their data in their filenames, which are split on "~". The names come either from a remote
' folder listed through ModFtp or from local app-data folders. QuesSyncFilesGetFromLocal lists the
' remote files first, so that each local file with the same name can take the remote route and
' timestamp. Parsed files then fill ListView rows, grouped by orgcode or by code. The cover-art
' helpers scale each image into a frame of a chosen color and load it into an ImageList keyed by
' its edited filename.
Imports System.Drawing.Imaging
Imports System.IO
Imports System.Net.Http
Imports System.Runtime.InteropServices
Imports System.Text.RegularExpressions

Partial Public Module ModCommon

#Region "CONSTANTS"
#End Region ' CONSTANTS

#Region "ENUMS"

  Public Enum EnumAlign
    Left
    Right
    Center
    Bullet
    Enumeration
    Indent
    Column
    Near
  End Enum

  Public Enum EnumCase
    None
    Lower
    Upper
    Sentence
    FirstLetterCapIgnoreRest
    Proper
  End Enum

  Public Enum EnumDiv
    Teen
    Junior
    Beginner
  End Enum

  Public Enum EnumDivision
    None
    BB_Teen
    BB_Junior
    BB_Beginner
    AG_TBQ
    AG_XP5
    PH_Masters
    PH_BibleBowl
    PH_Junior
    UPCJR_Junior
    UPCJR_Beginner
    UPCSR_Experienced
    UPCSR_Intermediate
    CMA
    CMA_CMD
    CMA_WCD
    UPCJR_Senior
    UPCSR_Invitational
    Entry
    INT2
    INT3
    RtrvlEntry
  End Enum

  Public Enum EnumExt
    None
    cardsdb
    datadb
    qdata
    qindex
    qofficial
    qpro
    qproofer
    qrater
    qshare
    ques
    qused
    qwriter
    qx
    scoremaster
    tused
    twriter
    undo
    bmp
    chm
    csv
    dic
    exe
    html
    msi
    png
    rtf
    txt
    wav
    xls
    xlsx
    zip
  End Enum

  Public Enum EnumInternetPage
    Shop
    Support
  End Enum

  Public Enum EnumMessage
    None
    Working
    Saving
    Printing
    Proofing
    Searching
    Displaying
    Downloading
    Uploading
    Selecting
    Resetting
    Sorting
    Filtering
    Loading
    Validating
    Syncing
    Clear
    ReFormatting
  End Enum

  ''' <summary>
  ''' Members from NFBBI onward have no explicit value, so VB numbers them upward from the last one
  ''' given: NFBBI is 100, AHBBO is 101, and so on.
  ''' </summary>
  Public Enum EnumOrgcodex
    BBX = 0
    BBT = 1
    BBB = 2
    AG = 11
    PH = 12
    UPCI = 20
    UPCJR = 21
    UPCSR = 22
    AACS = 31
    MACSA = 32
    OVBQ = 33
    BQF = 41
    FM = 42
    CMA = 51
    NAZ = 52
    SA = 53
    WBB = 54
    SIM = 91
    JBQ = 92
    NBB = 93
    ZZ = 99
    NFBBI
    AHBBO
    NABI
    ABC
    UPC
    SBW
    SBWJR
    EducationalConnections
    LibraryConnection
    USQS
    WMC
    N
    KNOWN
    EVLEDEX
    PRILANEX
    TORLENOR
    FENVAZO
    ABB
    AddendaLG
    AG_BBT
    AGPRN
    AM
    ASV
    BBL
    BBQX
    BBTU
    BBY
    BC
    Bee
    BELTETRA
    Bowl
    BQ
    BTCGA
    CMB
    Donjey
    DRARIVIO
    DSF
    ELDEREL
    EnglishNonNum
    EnglishNum
    EnglishWordsNonNum
    EnglishWordsNum
    ESV
    ETY
    EXW
    Fenvavo
    FenvavoTest
    FUL
    Jos21
    KJV
    KJVA
    LIS
    Lordevan
    MHC
    MILEDEX
    MOEP
    Nas
    NasIso
    NET
    NIV
    NIVUK
    ODBNEXT
    ODBXP
    PJST
    Pririlor
    PririlorTrans
    QZS
    RAP
    SBC
    SLG
    STR
    SYSAFEN
    Syvavex
    SyvavexTrans
    TD
    Thor
    TNP
    VGL
    VGM
    VGT
    VGT_1
    W
    WB
    Wescott21
    WEY
  End Enum

  Public Enum EnumProgId
    Admin
    AdminSales
    BibleBowlScore
    Georg
    CoachPro
    PowerPlay
    QuestionIndex
    QuestionPro
    QuestionWriter
    QuizPro
    ReferencePro
    ScoreMaster
    ScoreMasterStats
    StudyPro
    TestWriter
    UpdateManager
    Android
    Apple
    Pririlor
  End Enum

  Public Enum EnumSortOrder
    None
    Key
    Chrono
    ChronoLow
    ChronoHigh
    Alpha
    AlphaByChapter
    AlphaBySection
    Answer
    Kind
    SetNbr
    Random
    Number
    Value
    Length
    Sort
    Block
    VerseNbr
    WordxKey
    WordxByLocator
    Locator
    LocatorHigh
    Used
    BatchUsed
    Alt
    WlenRandom
    ShortestToLongest
    LongestToShortest
    Listid
    UpciCrossVerses
    UpciUniqueBeginnings
    QuizProScoreByWho
    QuizProScoreByHigh
  End Enum

  Public Enum EnumUserIs
    OrdinaryPerson
    OfficialWriter
    Belvabex
    Talsalio
    MomOrDad
    AdminX
    Primary
  End Enum

  Public Enum EnumVerbiage
    MemoryVerse
    BlockMonth
    RoundSetQuiz
    RoundSetQuizAbbrev
    RoundSetQuizPlural
  End Enum

#End Region ' ENUMS

  ''' <summary>
  ''' Holds one record as an ordered list of field name/value pairs; because it is a list, the same
  ''' field name may appear more than once.
  ''' </summary>
  Public Structure StructJsonRecord
    Public Fields As List(Of KeyValuePair(Of String, String))
  End Structure

  ''' <summary>
  ''' A named table made of such records.
  ''' </summary>
  Public Structure StructJsonTable
    Public Name As String
    Public Records As List(Of StructJsonRecord)
  End Structure

  Public Structure StructModInfo
    Public Season As Integer
    Public SeasonSub As String
    Public SeasonAndSub As String
    Public Orgcode As String
    Public Orgcodex As EnumOrgcodex
    Public OrgCodexFamily As EnumOrgcodex
    Public Theme As String
    Public Drivers As List(Of String)
  End Structure

  Public Structure StructParse
    Public Full As String
    Public Word As String
    Public Bef As String
    Public Aft As String
    Public Posi As Integer
    Public PosiRaw As Integer
    Public WordxKey As Integer
    Public Common As Boolean
    Public Width As Single
    Public Hot As Boolean
  End Structure

  Public Structure StructProgInfo
    Public Id As EnumProgId
    Public Version As String
    Public Orgcodes As Object
  End Structure

  Public Structure StructQuesSyncCode
    Public SeasonAndOrgcode As String
    Public Email As String
    Public Code As String
  End Structure

  Public Structure StructQuesSyncFile
    Public RemoteDateTime As Date
    Public RemoteRoute As String
    Public RemoteFilename As String
    Public LocalFullname As String
    Public SeasonAndOrgcode As String
    Public Orgcode As String
    Public Code As String
    Public DisplayFilename As String
    Public DisplayCategory As String
    Public Email As String
  End Structure

  Public Structure StructXmlNode
    Public Tag As String
    Public Value As String
  End Structure

  ''' <summary>
  ''' Makes one image for each file whose name starts with "20" in each season-and-sub folder. The
  ''' image key is the name after FilenameEdit(name, True). The second "_"-separated part of that
  ''' name is read as the orgcode, so every such name needs at least one underscore. Adding to this
  ''' list is not tied to an order of calls.
  ''' </summary>
  Public Function CoverArtPopImagelist(SeasonAndSubs As List(Of String), ImageSize As Size, Bordersize As Integer, Backcolor As Color, StartSeasonAndSub As String, StartOrgcode As String) As ImageList
    Dim Iml As New ImageList
    Iml.ColorDepth = ColorDepth.Depth32Bit
    Iml.ImageSize = ImageSize
    For Each SeasonAndSub As String In SeasonAndSubs
      Dim Di As New DirectoryInfo("C:\Users\Belvabex\Documents\GARVIRIO Projects\Graphics\Covers\" & SeasonAndSub)
      For Each Fi As FileInfo In Di.GetFiles("20*")
        Dim Parts() As String = FilenameEdit(Fi.Name, True).Split("_"c)
        Dim OrgcodeUpper As String = Parts(1).ToUpper
        Dim Bc As Color = Backcolor
        ' The file that matches the start season and orgcode gets a fuchsia frame so it stands out
        ' from the rest.
        If Fi.Name = CoverArtFilename(StartSeasonAndSub, StartOrgcode, "") Then
          Bc = Color.Fuchsia
        ElseIf Backcolor = Nothing Then
          Bc = OrgcodexColor(OrgcodeOrgcodex(OrgcodeUpper))
        End If
        Dim Bmp As Bitmap = CoverArtGetImage(Fi, Iml.ImageSize, Bordersize, Bc)
        Iml.Images.Add(FilenameEdit(Fi.Name, True), Bmp)
      Next
    Next
    Return Iml
  End Function

  ''' <summary>
  ''' Returns a bitmap of the full ImageSize. The source is scaled to ImageSize minus Bordersize in
  ''' each dimension and drawn inset, so Backcolor shows as a frame. For example, a size of 100x140
  ''' with a border of 10 draws a 90x130 image at (5,5). When the file does not exist, a blank
  ''' bitmap of the requested size comes back with nothing drawn on it.
  ''' </summary>
  Public Function CoverArtGetImage(Fi As FileInfo, ImageSize As Size, Bordersize As Integer, Backcolor As Color) As Bitmap
    Dim Bmp As New Bitmap(ImageSize.Width, ImageSize.Height)
    If Fi.Exists Then
      Using Src As Image = Image.FromFile(Fi.FullName), Img As New Bitmap(Src, ImageSize.Width - Bordersize, ImageSize.Height - Bordersize), G As Graphics = Graphics.FromImage(Bmp)
        G.Clear(Backcolor)
        ' CInt rounds halves to even, so an odd border gives an uneven frame. A border of 5 puts
        ' the image at 2 (2.5 rounds down), and a border of 7 puts it at 4 (3.5 rounds up).
        Dim PosX As Integer = CInt(Bordersize / 2)
        Dim PosY As Integer = CInt(Bordersize / 2)
        G.DrawImage(Img, PosX, PosY)
      End Using
    End If
    Return Bmp
  End Function

  ''' <summary>
  ''' Looks for lines that start with "&lt;SeasonAndSub&gt; &lt;Orgcode&gt;" and takes the trimmed
  ''' rest of the line as the theme. Each match overwrites the one before, so the last matching line
  ''' wins, and "UNKNOWN" is returned when nothing matches.
  ''' </summary>
  Public Function ThemeFromProjects(SeasonAndSub As String, Orgcode As String) As String
    Dim Theme As String = "UNKNOWN"
    ' Lines are split only on CRLF, and blank lines are dropped before matching.
    Dim Lines() As String = My.Computer.FileSystem.ReadAllText("C:\Users\Belvabex\Documents\GARVIRIO Projects\Themes.txt").Split(New String() {vbCrLf}, StringSplitOptions.RemoveEmptyEntries)
    For Each Line As String In Lines
      Dim Key As String = SeasonAndSub & " " & Orgcode
      If Line.StartsWith(Key) Then Theme = Line.Substring(Key.Length).Trim
    Next
    Return Theme
  End Function

  ''' <summary>
  ''' Passes the folder name through StringRemoveStartsWith twice, first with the season and a
  ''' trailing space, then with the orgcode, and then trims what is left.
  ''' </summary>
  Public Function ThemeFromFolderName(SeasonAndSub As String, Orgcode As String, Folder As String) As String
    Dim Theme As String = Folder
    Theme = StringRemoveStartsWith(Theme, SeasonAndSub & " ")
    Theme = StringRemoveStartsWith(Theme, Orgcode)
    Theme = Theme.Trim
    Return Theme
  End Function

  ''' <summary>
  ''' Lists the remote codes folder for names beginning with StartsWith and parses each name into a
  ''' code record. No file contents are read.
  ''' </summary>
  Public Function QuesSyncCodesGetFromRemote(StartsWith As String) As List(Of StructQuesSyncCode)
    Dim Codes As New List(Of StructQuesSyncCode)
    Dim FtpFiles As List(Of ModFtp.StructFtpFile) = ModFtp.FtpDirFiles(ModFtp.EnumFtpConnectTo.App, "/app/question-pro_codes", StartsWith & "*", False, False, False)
    For Each FtpFile As ModFtp.StructFtpFile In FtpFiles
      Dim SyncCode As StructQuesSyncCode = QuesSyncCodeFilenameParse(FtpFile.RemoteFilename)
      Codes.Add(SyncCode)
    Next
    Return Codes
  End Function

  ''' <summary>
  ''' Does the same for every file in the local sync-codes folder.
  ''' </summary>
  Public Function QuesSyncCodesGetFromLocal() As List(Of StructQuesSyncCode)
    Dim Codes As New List(Of StructQuesSyncCode)
    Dim Di As New DirectoryInfo(PathAppDataQuestionProSyncCodes)
    For Each Fi As FileInfo In Di.GetFiles("*")
      Dim SyncCode As StructQuesSyncCode = QuesSyncCodeFilenameParse(Fi.Name)
      Codes.Add(SyncCode)
    Next
    Return Codes
  End Function

  ''' <summary>
  ''' The edited filename must have at least three "~" parts, in the order season-and-orgcode,
  ''' email, code. With fewer parts, indexing throws.
  ''' </summary>
  Private Function QuesSyncCodeFilenameParse(Filename As String) As StructQuesSyncCode
    Dim SyncCode As StructQuesSyncCode = Nothing
    Dim Parts() As String = FilenameEdit(Filename, True).Split("~"c)
    SyncCode.SeasonAndOrgcode = Parts(0)
    SyncCode.Email = Parts(1)
    SyncCode.Code = Parts(2)
    Return SyncCode
  End Function

  ''' <summary>
  ''' Names containing "=catalog.txt" are skipped. After each remaining name is parsed, the FTP
  ''' listing's route, name and timestamp overwrite the parsed remote fields.
  ''' </summary>
  Public Function QuesSyncFilesGetFromRemote(Pattern As String, QuesSyncCodes As List(Of StructQuesSyncCode)) As List(Of StructQuesSyncFile)
    Dim SyncFiles As New List(Of StructQuesSyncFile)
    Dim FtpFiles As List(Of ModFtp.StructFtpFile) = ModFtp.FtpDirFiles(ModFtp.EnumFtpConnectTo.App, "/app/question-pro_sync", Pattern, False, False, False)
    If FtpFiles.Count > 0 Then
      For Each FtpFile As ModFtp.StructFtpFile In FtpFiles
        If Not FtpFile.RemoteFilename.Contains("=catalog.txt") Then
          Dim SyncFile As StructQuesSyncFile = QuesSyncFilenameParse(FtpFile.RemoteFilename)
          SyncFile.RemoteRoute = FtpFile.RemoteRoute
          SyncFile.RemoteFilename = FtpFile.RemoteFilename
          SyncFile.RemoteDateTime = FtpFile.DateTime
          SyncFiles.Add(SyncFile)
        End If
      Next
    End If
    Return SyncFiles
  End Function

  ''' <summary>
  ''' The remote pattern combines the season-and-orgcode prefix, "*~", Email and ".*", so only this
  ''' email's remote files are listed. Local files with "~&lt;Email&gt;" in their name are then
  ''' parsed and paired with remote files by exact name. A local file with no remote twin keeps its
  ''' own name as RemoteFilename, an empty route and a default date.
  ''' </summary>
  Public Function QuesSyncFilesGetFromLocal(Email As String) As List(Of StructQuesSyncFile)
    Dim SyncFiles As New List(Of StructQuesSyncFile)
    Dim RemoteFiles As List(Of StructQuesSyncFile) = QuesSyncFilesGetFromRemote(ModFtp.FtpStartsWithSeasonAndOrgcode() & "*~" & Email & ".*", Nothing)
    Dim Di As New DirectoryInfo(PathAppDataQuestionProSyncFiles)
    For Each Fi As FileInfo In Di.GetFiles("*~" & Email & "*")
      Dim SyncFile As StructQuesSyncFile = QuesSyncFilenameParse(Fi.Name)
      SyncFile.LocalFullname = Fi.FullName
      ' FindIndex runs on an array copy of the remote list and compares names case-sensitively. It
      ' returns -1 when no name matches.
      Dim Index As Integer = Array.FindIndex(RemoteFiles.ToArray, Function(Rf As StructQuesSyncFile) Rf.RemoteFilename = Fi.Name)
      If Not Index < 0 Then
        SyncFile.RemoteRoute = RemoteFiles(Index).RemoteRoute
        SyncFile.RemoteFilename = RemoteFiles(Index).RemoteFilename
        SyncFile.RemoteDateTime = RemoteFiles(Index).RemoteDateTime
      End If
      SyncFiles.Add(SyncFile)
    Next
    Return SyncFiles
  End Function

  ''' <summary>
  ''' After FilenameEdit, the "~" parts are: 0 season_orgcode, 1 code, 2 display, 3 email. The
  ''' display part may be "category=filename" or just a filename. For example,
  ''' "S_ORG~CODE~Cat=Name~mail" gives orgcode "ORG", code "CODE", category "Cat", filename "Name"
  ''' and email "mail". Fewer than four parts, or a season part with no "_", makes indexing throw.
  ''' </summary>
  Public Function QuesSyncFilenameParse(Filename As String) As StructQuesSyncFile
    Dim SyncFile As StructQuesSyncFile = Nothing
    Dim Parts() As String = FilenameEdit(Filename, True).Split("~"c)
    Dim SeasonAndOrgcode As String = Parts(0)
    Dim SyncCode As String = Parts(1)
    Dim Display As String = Parts(2)
    Dim SeasonParts() As String = SeasonAndOrgcode.Split("_"c)
    Dim Orgcode As String = SeasonParts(1)
    Dim DisplayFilename As String = String.Empty
    Dim DisplayCategory As String = String.Empty
    Dim DisplayParts() As String = Display.Split("="c)
    ' Only exactly one "=" splits out a category. With more than one, the else branch keeps only
    ' the text before the first "=" and the category stays empty: "a=b=c" gives filename "a".
    If DisplayParts.Length = 2 Then
      DisplayCategory = DisplayParts(0)
      DisplayFilename = DisplayParts(1)
    Else
      DisplayFilename = DisplayParts(0)
    End If
    Dim SyncEmail As String = Parts(3)
    ' RemoteFilename is set to the name as passed, before FilenameEdit. Callers that know the real
    ' remote name overwrite it afterwards.
    SyncFile.RemoteFilename = Filename
    SyncFile.SeasonAndOrgcode = SeasonAndOrgcode
    SyncFile.Orgcode = Orgcode
    SyncFile.Code = SyncCode
    SyncFile.DisplayFilename = DisplayFilename
    SyncFile.DisplayCategory = DisplayCategory
    SyncFile.Email = SyncEmail
    Return SyncFile
  End Function

  ''' <summary>
  ''' Appends one row per sync file. The row's group is found by LsvGroupTextFind using the orgcode
  ''' or the code, depending on GroupByOrgcode. Only columns whose Name matches one of the
  ''' column-name constants below get text, and the other cells stay as LsvItemAdd left them.
  ''' </summary>
  Public Sub QuesSyncFilesPopListview(LsvEx As ListView, SyncFiles As List(Of StructQuesSyncFile), GroupByOrgcode As Boolean)
    For Each SyncFile As StructQuesSyncFile In SyncFiles
      Dim Lvi As ListViewItem = LsvItemAdd(LsvEx, False, "")
      ' Turning this off lets each cell keep its own style rather than the row's.
      Lvi.UseItemStyleForSubItems = False
      Dim GroupText As String = String.Empty
      If GroupByOrgcode Then
        GroupText = SyncFile.Orgcode
      Else
        GroupText = SyncFile.Code
      End If
      Dim GroupIndex As Integer = LsvGroupTextFind(LsvEx, GroupText)
      Lvi.Group = LsvEx.Groups(GroupIndex)
      For Each Col As ColumnHeader In LsvEx.Columns
        Select Case Col.Name
          Case ColNameOrgcodex
            ' Stores a token made of a marker character, "Orgcodex_" and the orgcode, not the
            ' plain orgcode.
            Lvi.SubItems(Col.Name).Text = "֎Orgcodex_" & SyncFile.Orgcode
          Case ColnameCode
            Lvi.SubItems(Col.Name).Text = SyncFile.Code
          Case ColNameFilename
            Lvi.SubItems(Col.Name).Text = SyncFile.DisplayFilename
          Case ColnameCategory
            Lvi.SubItems(Col.Name).Text = SyncFile.DisplayCategory
          Case ColnameEmail
            Lvi.SubItems(Col.Name).Text = SyncFile.Email
          Case ColnameRemotePath
            Lvi.SubItems(Col.Name).Text = SyncFile.RemoteRoute
          Case ColnameRemoteFilename
            Lvi.SubItems(Col.Name).Text = SyncFile.RemoteFilename
          Case ColnameLocalFullname
            Lvi.SubItems(Col.Name).Text = SyncFile.LocalFullname
        End Select
      Next
    Next
  End Sub

  ''' <summary>
  ''' Opens the file with its associated program. A thrown exception counts as failure, and so does
  ''' a Nothing result, which Process.Start returns when no new process is started. On failure the
  ''' user sees the saved path and is offered the containing folder.
  ''' </summary>
  Public Sub ProcessStart(Fi As FileInfo)
    Dim Failed As Boolean
    Try
      Dim P As Process = Process.Start(Fi.FullName)
      If P IsNot Nothing Then
      Else
        Failed = True
      End If
    Catch ex As Exception
      Failed = True
    End Try
    If Failed Then
      If MessageBox.Show("The file was saved to:" & vbCrLf & Fi.FullName & vbCrLf & vbCrLf & "An error occurred attempting to display the file, so you will need to locate it and open it manually." & vbCrLf & vbCrLf & "Would you like to open the file location?", ProgTitle(), MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1) = DialogResult.Yes Then Process.Start(Fi.DirectoryName)
    End If
  End Sub

  ''' <summary>
  ''' Win32 declarations. LockWindowUpdate takes a window handle, and 0 releases the lock.
  ''' GetUserNameA is the ANSI form: it fills a preallocated string buffer and writes the length
  ''' back through nSize.
  ''' </summary>
  Public Class Dll
    Public Declare Function LockWindowUpdate Lib "user32" (ByVal Hwndlock As Integer) As Integer
    Public Declare Function GetUserName Lib "advapi32.dll" Alias "GetUserNameA" (ByVal lpBuffer As String, ByRef nSize As Integer) As Integer
    Public Declare Function DestroyIcon Lib "user32.dll" (ByVal hIcon As IntPtr) As Boolean
    Private Declare Auto Function SHGetFileInfo Lib "shell32.dll" (ByVal pszPath As String, ByVal dwFileAttributes As Integer, ByRef psfi As SHFILEINFO, ByVal cbFileInfo As Integer, ByVal uFlags As Integer) As IntPtr

    ''' <summary>
    ''' The ByValTStr sizes (260 and 80) lay the strings inline, as the native structure expects.
    ''' Changing them would break the marshalled layout and the size passed as cbFileInfo.
    ''' </summary>
    Private Structure SHFILEINFO
      Public hIcon As IntPtr
      Public iIcon As Integer
      Public dwAttributes As Integer
      <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=260)>
      Public szDisplayName As String
      <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=80)>
      Public szTypeName As String
    End Structure
  End Class

  ''' <summary>
  ''' Orders items only by the length of their ToString text. Items of equal length compare as 0, so
  ''' this comparer leaves their order among themselves unset. For example, "abc" against "de"
  ''' returns 1.
  ''' </summary>
  Public Class IComparerSortStringByLength
    Implements IComparer

    Private Function Compare(X As Object, Y As Object) As Integer Implements IComparer.Compare
      Dim LenX As Integer = X.ToString.Length
      Dim LenY As Integer = Y.ToString.Length
      Return LenX.CompareTo(LenY)
    End Function
  End Class

  ''' <summary>
  ''' Compares the text of X before its first space, ignoring case, against the whole of Y. With
  ''' Array.BinarySearch, X is the stored entry and Y the search key, so "Apple pie" against "apple"
  ''' returns 0. Every X must contain a space.
  ''' </summary>
  Public Class IComparerSearchStringCaseInsensitive
    Implements IComparer

    Private Function Compare(InX As Object, InY As Object) As Integer Implements IComparer.Compare
      Dim StrX As String = DirectCast(InX, String)
      Dim StrY As String = DirectCast(InY, String)
      Return New CaseInsensitiveComparer().Compare(StrX.Substring(0, StrX.IndexOf(" ")), StrY)
    End Function
  End Class

End Module
