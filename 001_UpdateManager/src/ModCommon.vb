' Sets up the program's shared state at startup and exposes it through module-level fields that
' the rest of the program reads. CommonStart is the entry point: it detects the run mode from the
' install path, works out season, org code and theme, builds the folder name, creates the data
' folders, chooses program and document paths, and sets up registration, logging, version tracking
' and announcements. ProgInfo.Id and ProgInfo.Orgcodes must be filled before CommonStart runs,
' because it branches on them. CommonStartPathDocsInit and DriversGet depend on PathDocs,
' PathProgFiles and ModInfo.Orgcodex, so they only give meaningful results after CommonStart has
' set those fields.
Imports System.ComponentModel
Imports System.Drawing.Printing
Imports System.Globalization
Imports System.IO
Imports System.Reflection
Imports System.Security.AccessControl
Imports System.Security.Principal

Partial Module ModCommon
  ''' <summary>
  ''' Filled only in development mode, with the single drive letter of a ready volume whose label
  ''' matches; otherwise it stays empty.
  ''' </summary>
  Public NetworkHardDrive As String = String.Empty
  Public Const PrinterPDF = "PrimoPDF"
  ''' <summary>
  ''' Fixed notice texts for printed or exported material; they differ only in wording.
  ''' </summary>
  Public Const DuplicationCmaQuestionWriters = "©Northwind Software. FOR QUESTION WRITER USE ONLY. Please do not duplicate or distribute."
  Public Const DuplicationProhibited = "Please do not copy or scan. Thank you for your cooperation and integrity!"
  Public Const DuplicateBrideRex = "©Northwind Software - Please do not copy or scan. Thank you for your cooperation and integrity!"
  Public Const DuplicationProprietary = "Please do not copy or scan. Thank you for your cooperation and integrity!. Proprietary content. Must be surrendered upon request."
  Public Const DuplicationPermitted = "Duplication is permitted within a single group only"
  Public Const Duplication5Users = "Duplication is permitted for up to 5 users within a single group only, subject to the terms of the license."
  ''' <summary>
  ''' Both structures are filled by CommonStart; ModInfo holds season, org code, theme and drivers
  ''' for the whole program.
  ''' </summary>
  Public ProgInfo As StructProgInfo
  Public ModInfo As StructModInfo
  ''' <summary>
  ''' Stays unset until CommonStart assigns the Tahoma constant.
  ''' </summary>
  Public FontnameDefault As String
  Public Const FontnameWingdings = "Wingdings"
  Public Const FontnameWingdings2 = "Wingdings 2"
  Public Const FontnameWingdings3 = "Wingdings 3"
  Public Const CopyrightNbb = "©Scripture League"
  Public Const CopyrightPrinolor = "©Sam Example"
  Public Const CopyrightBqr = "©Northwind Software"
  Public Const CopyrightGph = "©Contoso Press"
  Public Const FONTNAME_ARIAL As String = "Arial"
  Public Const FONTNAME_ARIALBLACK As String = "Arial Black"
  Public Const FONTNAME_BOOKANTIQUA As String = "Book Antiqua"
  Public Const FONTNAME_CALIBRI As String = "Calibri"
  Public Const FONTNAME_MSSANSSERIF As String = "Microsoft Sans Serif"
  Public Const FONTNAME_SEGOESCRIPT As String = "Segoe Script"
  Public Const FONTNAME_TAHOMA As String = "Tahoma"
  Public Const FONTNAME_TIMESNEWROMAN As String = "Times New Roman"
  Public Const FONTNAME_COURIER As String = "Courier New"
  Public Const FONTNAME_BLACKCHANCERY As String = "BlackChancery"
  Public Const FONTNAME_GOFFIKOUTLINE As String = "Goffik-Outline"
  Public Const FONTNAME_HUSSAR As String = "Hussar"
  Public Const HtmlBr As String = "<br>"
  Public Const HtmlBoldON As String = "<b>"
  Public Const HtmlBoldOFF As String = "</b>"
  Public Const HtmlItalicON As String = "<i>"
  Public Const HtmlItalicOFF As String = "</i>"
  Public Const HtmlUnderlineON As String = "<u>"
  Public Const HtmlUnderlineOFF As String = "</u>"
  Public Const HtmlBlockON As String = "<Blockquote>"
  Public Const HtmlBlockOFF As String = "</Blockquote>"
  ''' <summary>
  ''' CharSpaceNonbreaking and CharNonbreaking hold the same character, so either name produces
  ''' identical text.
  ''' </summary>
  Public Const CharSpaceNonbreaking As String = ChrW(160)
  Public Const CharSpaceThin As String = ChrW(8201)
  Public Const CharSpaceHair As String = ChrW(8202)
  Public Const CharQuote As String = Chr(34)
  Public Const CharSingleSmartQuoteLeft As String = ChrW(8216)
  Public Const CharSingleSmartQuoteRight As String = ChrW(8217)
  ''' <summary>
  ''' CharUndoDelim and CharJeopardySplitter use the same code point, so text holding that character
  ''' cannot show which of the two put it there.
  ''' </summary>
  Public Const CharUndoDelim As String = ChrW(9619)
  Public Const CharParagraph As String = ChrW(182)
  Public Const CharCopyright As String = ChrW(169)
  Public Const CharRegistered As String = ChrW(174)
  Public Const CharReplaceWithImage As String = ChrW(164)
  Public Const CharRtzDelim As String = ChrW(8734)
  Public Const CharNonbreaking As String = ChrW(160)
  Public Const CharDot As String = ChrW(8226)
  Public Const CharBullet As String = ChrW(125)
  Public Const CharEllipsis As String = ChrW(8230)
  Public Const CharEndnoteMarkBeg As String = ChrW(9556)
  Public Const CharEndnoteMarkEnd As String = ChrW(9559)
  Public Const CharOtherThanLeft As String = ChrW(123)
  Public Const CharOtherThanRight As String = ChrW(125)
  Public Const CharJeopardySplitter As String = ChrW(9619)
  Public Const CharBonusSplitter As String = ChrW(8383)
  Public Const CharListviewOwnerDraw As String = ChrW(1422)
  Public Const RtzEnd As String = ChrW(9508)
  Public Const CharJump As String = ChrW(47)
  Public Const CharJumpNotValid As String = ChrW(449)
  Public Const CharLetterSeparator As String = ChrW(183)
  Public Const DashBig As String = ChrW(8212)
  Public Const DashMed As String = ChrW(8211)
  ''' <summary>
  ''' A string in date-literal form, not a Date value, so callers must convert it before comparing
  ''' with dates.
  ''' </summary>
  Public Const DateBlank As String = "#1/1/1900#"
  Public DateTimeNull As Date = "#1/1/0001 12:00:00 AM#"
  Public TimeNull As String = "Mon 12:00 AM"
  Public TopOfPageY As Single = -10
  ''' <summary>
  ''' These are variables rather than constants because Chr above 127 depends on the system ANSI
  ''' code page at run time and cannot be used in a Const; CommonStart assigns them again.
  ''' </summary>
  Public CharSmartQuoteLeft As String = Chr(147)
  Public CharSmartQuoteRight As String = Chr(148)
  ''' <summary>
  ''' Entries are uppercase, so any lookup against this list must uppercase the word first to match.
  ''' </summary>
  Public Prepositions() As String = {"ABOARD", "ABOUT", "ABOVE", "ACROSS", "AFTER", "AGAINST", "ALONG", "AMID", "AMONG", "ANTI", "AROUND", "AS", "AT",
    "BEFORE", "BEHIND", "BELOW", "BENEATH", "BESIDE", "BESIDES", "BETWEEN", "BEYOND", "BY", "CONCERNING", "CONSIDERING", "DESPITE", "DOWN", "DURING",
    "EXCEPT", "EXCEPTING", "EXCLUDING", "FOLLOWING", "FOR", "FROM", "IN", "INSIDE", "INTO", "LIKE", "MINUS", "NEAR", "OF", "OFF",
    "ON", "ONTO", "OPPOSITE", "OUTSIDE", "OVER", "PAST", "PER", "PLUS", "REGARDING", "SINCE", "THAN", "THROUGH", "TO", "TOWARD",
    "TOWARDS", "UNDER", "UNDERNEATH", "UNLIKE", "UNTIL", "UP", "UPON", "VERSUS", "VIA", "WITH", "WITHIN", "WITHOUT"}
  Public GuidNull As New Guid("00000000-0000-0000-0000-000000000000")


  Public Const IndexColWidthCheckbox As Integer = 20
  Public Const IndexColWidthImage32 As Integer = 40
  Public Const IndexColWidthImage As Integer = 17
  Public Const IndexColWidthImageMid As Integer = 10
  Public Const IndexColWidthImageSlim As Integer = 8
  Public Const IndexColWidthTextNum1 As Integer = 15
  Public Const IndexColWidthTextNum2 As Integer = 25
  Public Const IndexColWidthTextNum3 As Integer = 30
  Public Const IndexColWidthTextNum4 As Integer = 45
  Public Const IndexColWidthTextNum5 As Integer = 50
  Public Const IndexColWidthCategory As Integer = 115
  Public Const IndexColWidthRef As Integer = 65
  Public Const IndexColWidthRefRange As Integer = 100
  ''' <summary>
  ''' Column keys for grids and lists; ColNameFileDescrip and ColnameFileDisplayFilename both
  ''' resolve to "File", so they cannot tell two columns apart by name.
  ''' </summary>
  Public Const ColNameTotal As String = "Total"
  Public Const ColNameBackcolor = "Backcolor"
  Public Const ColNameCheckbox = "Checkbox"
  Public Const ColNameKey As String = "Key"
  Public Const ColNameGuid As String = "Guid"
  Public Const ColNameGuidUsedCount As String = "GuidUsedCount"
  Public Const ColnameCode As String = "Code"
  Public Const ColnameRemotePath As String = "Remote Path"
  Public Const ColnameRemoteFilename As String = "Remote Filename"
  Public Const ColnameLocalFullname As String = "Local Fullname"
  Public Const ColnameEmail As String = "Email"
  Public Const ColnamePath As String = "Path"
  Public Const ColNameSeason As String = "Season"
  Public Const ColNameOrgcodex As String = "Orgcodex"
  Public Const ColNameOrgcode As String = "Orgcode"
  Public Const ColNameTheme As String = "Theme"
  Public Const ColNameSort As String = "Sort"
  Public Const ColNameElement As String = "Element"
  Public Const ColNameWordxKey As String = "WordxKey"
  Public Const ColNameOrder As String = "Order"
  Public Const ColNameLocationType As String = "LocationType"
  Public Const ColNameLocation As String = "Location"
  Public Const ColNameBookmark As String = "Bookmark"
  Public Const ColNameEntry As String = "Entry"
  Public Const ColNameStatus As String = "Status"
  Public Const ColnameOrgcodeImage As String = "OrgcodeImage"
  Public Const ColnameProgramImage As String = "ProgramImage"
  Public Const ColNameLock As String = "Lock"
  Public Const ColNameImage As String = "Image"
  Public Const ColNameImageSortX As String = "ImageSortX"
  Public Const ColNameFileDescrip As String = "File"
  Public Const ColnameCategory As String = "Category"
  Public Const ColNameFilename As String = "Filename"
  Public Const ColNameFullname As String = "Fullname"
  Public Const ColNameRange As String = "Range"
  Public Const ColNameRangeSortX As String = "RangeSortX"
  Public Const ColNameTarget As String = "Target"
  Public Const ColNameQuesMax As String = "QuesMax"
  Public Const ColNameSetsWithQues As String = "SetsWithQues"
  Public Const ColNameCopyright As String = "Copyright"
  Public Const ColNameError As String = "Error"
  Public Const ColNameMessage As String = "Message"
  Public Const ColNameCurrent As String = "Current"
  Public Const ColNameFileRemoteUrl As String = "RemoteUrl"
  Public Const ColNameFileRemoteFilename As String = "RemoteFilename"
  Public Const ColNameFileRemoteDateTime As String = "RemoteDateTime"
  Public Const ColNameFileRemoteVersion As String = "RemoteVersion"
  Public Const ColNameFileRemoteVersionNbr As String = "RemoteVersionNbr"
  Public Const ColNameFileLocalFilename As String = "LocalFilename"
  Public Const ColNameFileLocalVersion As String = "LocalVersion"
  Public Const ColnameFileDisplayFilename As String = "File"
  Public Const ColNameAuthor As String = "Author"
  Public Const ColNameQues As String = "Ques"
  Public Const ColNameSize As String = "Size"
  Public Const ColNameBreakdownTitle As String = "BreakdownTitle"
  Public Const ColNameBreakdownCode As String = "BreakdownCode"
  Public Const ColNameBreakdownWords As String = "BreakdownWords"
  Public Const ColNameBreakdownVerses As String = "BreakdownVerses"
  Public Const ColNameBreakdownMemorys As String = "BreakdownMemory"
  Public Const ColNameBreakdownMemorys2 As String = "BreakdownMemorys2"
  Public Const ColNameBreakdownMultis As String = "BreakdownMulti"
  Public Const ColNameBreakdownTotal As String = "BreakdownTotal"
  Public Const ColNameBreakdownKeywordVerses As String = "BreakdownKeywordVerses"
  Public Const ColNameBreakdownKeywords1 As String = "BreakdownKeywords1"
  Public Const ColNameBreakdownKeywords2 As String = "BreakdownKeywords2"
  Public Const ColNameChapterName As String = "ChapterName"
  Public Const ColNameChapterSortX As String = "ChapterSortX"
  Public Const ColNameChapterWords As String = "ChapterWords"
  Public Const ColNameChapterVerseMax As String = "ChapterVerseMax"
  Public Const ColNameChapterMemory As String = "ChapterMemory"
  Public Const ColNameChapterSecondary As String = "ChapterSecondary"
  Public Const ColNameChapterRefxLowHigh As String = "ChapterRefxLowHigh"
  Public Const ColNameMyPhrasesEntry As String = "Word/Phrase"
  Public Const ColNameMyPhrasesOccurs As String = "Occurs"
  Public Const ColNameMyKeywordsEntry As String = "MyKeywordsEntry"
  Public Const ColNameMyKeywordsRef1 As String = "MyKeywordsRef1"
  Public Const ColNameMyKeywordsRef2 As String = "MyKeywordsRef2"
  Public Const ColNameMyKeywordsWordxKey As String = "MyKeywordsWordxKey"
  Public Const ColNameChapters As String = "Chapters"
  Public Const ColNameChaptersSortx As String = "ColChaptersSortx"
  Public Const ColNameDescription As String = "Description"
  Public Const ColNameMax As String = "Max"
  Public Const ColNameDoneCount As String = "Done"
  Public Const ColNameLeftCount As String = "Left"
  Public Const ColNameMissedCount As String = "Missed"
  Public Const ColNameBookmarkedCount As String = "Bookmarked"
  Public Const ColNameReason As String = "Reason"
  ''' <summary>
  ''' CommonStart sets this to True on every start.
  ''' </summary>
  Public SqlAllowPassword As Boolean
  Public AnnouncementsShowing As Boolean
  ''' <summary>
  ''' CommonStart writes these same developer folders as literals, so editing a constant here does
  ''' not change the paths CommonStart builds.
  ''' </summary>
  Public Const PathGarvirioProjects As String = "C:\Users\DevUser\Documents\Dev Projects"
  Public Const PathGarvirioProjectsData As String = "C:\Users\DevUser\Documents\Dev Projects\Data"
  Public Const PathGarvirioProjectsDataBibles As String = "C:\Users\DevUser\Documents\Dev Projects\Data\Bibles"
  Public Const PathGarvirioProjectsDevelopment As String = "C:\Users\DevUser\Documents\Dev Projects\Development"
  Public Const PathGarvirioWeb As String = "C:\Users\DevUser\Documents\Dev Web"
  Public Const PathGarvirioWebFtp As String = "C:\Users\DevUser\Documents\Dev Web\Ftp\files"
  Public Const PathGarvirioWebWebsites As String = "C:\Users\DevUser\Documents\Dev Web\Websites"
  ''' <summary>
  ''' Both are assigned by CommonStart from the season and the chosen databases folder.
  ''' </summary>
  Public FiRegistrationInfo As FileInfo
  Public FiRegistrationAlert As FileInfo
  Public PathProgFiles As String
  Public PathProgFilesCommonHelp As String
  Public PathProgFilesCommonInstallFiles As String
  Public PathProgFilesCommonInstallFilesSound As String
  Public PathProgFilesCommonSpashBackground As String
  Public PathBracketDrivers As String
  Public PathAppCommon As String
  Public PathAppData As String
  Public PathAppDataDatabases As String
  Public PathAppDataDownloads As String
  Public PathAppDataSettings As String
  Public PathAppDataUndo As String
  Public PathAppDataTemp As String
  Public PathAppDataLogs As String
  Public PathAppDataQuestionProSyncCodes As String
  Public PathAppDataQuestionProSyncFiles As String
  Public PathDocs As String
  Public PathDocsBackups As String
  ''' <summary>
  ''' When this file exists, its whole text replaces PathDocs during startup.
  ''' </summary>
  Public FiSettingsDefaultDocsFolder As FileInfo
  ''' <summary>
  ''' Starts as PathDocs each time CommonStartPathDocsInit runs.
  ''' </summary>
  Public PathCurrent As String
  ''' <summary>
  ''' Text settings file in the common data folder that records the last build number seen for the
  ''' executable.
  ''' </summary>
  Public FileVersions As String
  Public FileLog As String
  Public AnnouncementsFilename As String
  Public AnnouncementsUrl As String
  Public UseOrgForModes As Boolean
  Public AdminModeFromOrg As Boolean
  ''' <summary>
  ''' Set from the lowercased base directory: DebugMode when it contains the projects folder name,
  ''' DevelopmentMode when it contains a development subfolder. AdminMode copies DevelopmentMode.
  ''' </summary>
  Public DevelopmentMode As Boolean
  Public DebugMode As Boolean
  Public AdminMode As Boolean
  Public DemoMode As Boolean
  Public UserIs As EnumUserIs
  Public ProgressCanceled As Boolean
  Public StatusBarSplitButtonCheck As ToolStripSplitButton
  Public StatusBarLabelMessage As ToolStripLabel
  Public StatusBarProgressBar As ToolStripProgressBar
  Public StatusBarLabelProgress As ToolStripLabel
  Public ExceptionFileLast As String
  Public ExceptionSqlLast As String
  Public ExceptionMarker As String
  Public ExceptionPurchaserEmail As String
  Public ExceptionEmail As String
  ''' <summary>
  ''' Filled by CommonStart through ComputerNameGet.
  ''' </summary>
  Public ComputerId As String = String.Empty
  Public SystemProgramFilesDirectory As String = String.Empty
  Public DemoChapterMax As Integer = 1
  ''' <summary>
  ''' A single PrintDocument created when the module is initialized and shared across the program.
  ''' </summary>
  Public PdocGlobal As New PrintDocument

  ''' <summary>
  ''' Proprietary turns on the expiry check. An OptionalSeason above zero takes season, sub, org
  ''' code and theme from the arguments, which skips the org dialog and the parsing of the folder
  ''' name.
  ''' </summary>
  Public Sub CommonStart(ByVal Proprietary As Boolean, Optional OptionalSeason As Integer = 0, Optional OptionalSeasonSub As String = "", Optional OptionalOrgcode As String = "", Optional OptionalTheme As String = "")
    Dim ProgFolder As String = String.Empty
    Dim i As Integer
    Dim SeasonAndSub As String
    Dim RegistrationFilename As String
    Dim StrArray() As String
    Dim DriveLetters() As String

    ' The path is lowercased so the substring tests ignore case.
    DebugMode = AppDomain.CurrentDomain.BaseDirectory.ToLower.Contains("dev projects")
    DevelopmentMode = AppDomain.CurrentDomain.BaseDirectory.ToLower.Contains("\development\")
    ' Uses the 32-bit Program Files folder when it exists, and the plain one otherwise.
    Dim di As New DirectoryInfo("C:\Program Files (x86)")
    If di.Exists Then
      SystemProgramFilesDirectory = di.FullName
    Else
      SystemProgramFilesDirectory = "C:\Program Files"
    End If
    ' IsReady is checked first because reading VolumeLabel on a drive that is not ready throws.
    ' When several drives match, the last one in the list wins.
    If DevelopmentMode Then
      Dim Drives As DriveInfo() = DriveInfo.GetDrives()
      If Drives IsNot Nothing Then
        For Each drive As DriveInfo In Drives
          If drive.IsReady Then
            If drive.VolumeLabel.ToUpper = "MY BOOK" Then
              NetworkHardDrive = drive.Name.Substring(0, 1)
            End If
          End If
        Next
      End If
    End If

    FontnameDefault = FONTNAME_TAHOMA

    ' The limit date is built as a string from a fixed month and day plus a year of Major+1; for
    ' major version 24 the year part is "25". The string is converted to a Date for the
    ' comparison, and End stops the process at once.
    If Proprietary Then
      If Date.Now > "#08/01/" & (Val(My.Application.Info.Version.Major) + 1).ToString & "#" Then
        MessageBox.Show("This proprietary software has expired.", ProgTitle, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End
      End If
    End If

    ' Assigned again here so the values come from Chr under the code page in effect at startup.
    CharSmartQuoteLeft = Chr(147)
    CharSmartQuoteRight = Chr(148)
    ' The install folder; its Name is parsed below for org code and theme.
    Dim DiCurrent As New DirectoryInfo(AppDomain.CurrentDomain.BaseDirectory)
    If OptionalSeason > 0 Then
      ModInfo.Season = OptionalSeason
      ModInfo.SeasonSub = OptionalSeasonSub
      ModInfo.SeasonAndSub = ModInfo.Season.ToString & ModInfo.SeasonSub
      ModInfo.Orgcodex = OrgcodeOrgcodex(OptionalOrgcode)
      ModInfo.Theme = OptionalTheme
    Else
      ' Season comes from the major version. A minor version of 1 adds the "fall" suffix, and any
      ' other minor leaves SeasonSub unchanged, so version 24.1 gives "24fall" and 24.0 gives
      ' "24".
      ModInfo.Season = My.Application.Info.Version.Major
      Select Case My.Application.Info.Version.Minor
        Case 1
          ModInfo.SeasonSub = "fall" '* Next season
      End Select

      ModInfo.SeasonAndSub = ModInfo.Season.ToString & ModInfo.SeasonSub

      ' Select Case True runs the first case that is true. In development or debug mode an org
      ' dialog is shown, and the folder-name parsing below is skipped.
      Select Case True
        Case DevelopmentMode, DebugMode
          Dim Frm As FrmOrg = My.Forms.FrmOrg
          Frm.ShowDialog()
          Frm.Dispose()
          Frm = Nothing
        Case Else
          ' -1 marks "no org code found yet" and is tested after the loop.
          ModInfo.Orgcodex = CType(-1, EnumOrgcodex)
          For Each Item As EnumOrgcodex In [Enum].GetValues(GetType(EnumOrgcodex))
            ' The folder name must start with season, a space, the code and another space. "24fall
            ' CMA Rivers" matches CMA, but "24fall CMA" without a theme does not match, because of
            ' the trailing space. The first enum member that matches wins.
            If DiCurrent.Name.StartsWith(ModInfo.SeasonAndSub & " " & Item.ToString & " ") Then
              ModInfo.Orgcodex = CType(Item, EnumOrgcodex)
              Exit For
            End If
          Next
          If ModInfo.Orgcodex = CType(-1, EnumOrgcodex) Then
            ' Fallback: takes only the first matching data file. In its edited name, the second
            ' space-separated word is split at underscores and the first piece is used as the org
            ' code. This needs at least one space in the edited name.
            For Each Item As FileInfo In DiCurrent.GetFiles("St *.datadb")
              StrArray = FilenameEdit(Item.Name, True).Split(" "c)
              Dim StrDrive As String = StrArray(1)
              DriveLetters = StrDrive.Split("_"c)
              Dim OrgcodeNew As String = DriveLetters(0)
              ModInfo.Orgcodex = OrgcodeOrgcodex(OrgcodeNew)
              Exit For
            Next
          End If
          ' The theme is the folder name with the season prefix and then the org prefix removed,
          ' so "24fall CMA Rivers" becomes "Rivers". An unmatched prefix stays in place.
          ModInfo.Theme = DiCurrent.Name
          ModInfo.SeasonAndSub = ModInfo.Season.ToString & ModInfo.SeasonSub
          ModInfo.Theme = StringRemoveStartsWith(ModInfo.Theme, ModInfo.SeasonAndSub & " ")
          ModInfo.Theme = StringRemoveStartsWith(ModInfo.Theme, ModInfo.Orgcodex.ToString & " ")
      End Select
    End If
    ModInfo.Orgcode = ModInfo.Orgcodex.ToString
    ' For example, "24fall" and build 305 give "24fall.305".
    ProgInfo.Version = ModInfo.SeasonAndSub & "." & My.Application.Info.Version.Build.ToString
    ' TrimEnd drops the trailing space when Theme is empty, so the result is "24 CMA" instead of
    ' "24 CMA ".
    ProgFolder = ModInfo.SeasonAndSub & " " & ModInfo.Orgcodex.ToString & (" " & ModInfo.Theme).TrimEnd
    ModInfo.Drivers = OrgcodexGetDrivers(ModInfo.Orgcodex)
    ' ScoreMasterStats skips the family lookup and the compatibility check. Every other program
    ' exits when its org code is not in ProgInfo.Orgcodes.
    Select Case ProgInfo.Id
      Case EnumProgId.ScoreMasterStats
      Case Else
        ModInfo.OrgCodexFamily = OrgcodexGetFamily(ModInfo.Orgcodex)
        If Not ProgInfo.Orgcodes.Contains(ModInfo.Orgcodex.ToString) Then
          MessageBox.Show("Org control file not compatible with this program: " & ModInfo.Orgcodex.ToString, ProgTitle, MessageBoxButtons.OK, MessageBoxIcon.Error)
          End
        End If
    End Select

    ' The per-machine folder is created only if it is missing, with Modify rights for the built-in
    ' Users group that inherit to subfolders and files, so every local account can write there.
    ' The rights on an existing folder are left unchanged.
    PathAppCommon = "C:\ProgramData\Northwind Software\" & ProgFolder
    Dim DiAppCommon As New DirectoryInfo(PathAppCommon)
    If Not DiAppCommon.Exists Then
      Dim dSecurity As New DirectorySecurity()
      Dim sid As New SecurityIdentifier(WellKnownSidType.BuiltinUsersSid, Nothing)
      ' Add the FileSystemAccessRule to the security settings.
      dSecurity.AddAccessRule(New FileSystemAccessRule(sid, FileSystemRights.Modify, InheritanceFlags.ContainerInherit Or InheritanceFlags.ObjectInherit,
        PropagationFlags.None, AccessControlType.Allow))
      ' Create a new directory
      Directory.CreateDirectory(DiAppCommon.FullName, dSecurity)
    End If
    ' Per-user folders. CreateDirectory does nothing when the folder already exists, so this runs
    ' on every start.
    PathAppData = Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData) & "\Northwind Software\" & ProgFolder
    My.Computer.FileSystem.CreateDirectory(PathAppData)
    PathAppDataDatabases = PathAppData & "\Databases"
    My.Computer.FileSystem.CreateDirectory(PathAppDataDatabases)
    PathAppDataDownloads = PathAppData & "\Downloads"
    My.Computer.FileSystem.CreateDirectory(PathAppDataDownloads)
    PathAppDataLogs = PathAppData & "\Logs"
    My.Computer.FileSystem.CreateDirectory(PathAppDataLogs)
    PathAppDataSettings = PathAppData & "\Settings"
    My.Computer.FileSystem.CreateDirectory(PathAppDataSettings)
    PathAppDataTemp = PathAppData & "\TempFiles"
    My.Computer.FileSystem.CreateDirectory(PathAppDataTemp)
    PathAppDataUndo = PathAppData & "\Undo"
    My.Computer.FileSystem.CreateDirectory(PathAppDataUndo)
    ' Sync folders are made only for these two program ids; for the others, the two path fields
    ' stay unset.
    Select Case ProgInfo.Id
      Case EnumProgId.QuestionPro, EnumProgId.ScoreMaster
        PathAppDataQuestionProSyncCodes = PathAppData & "\Question-Pro Sync Codes"
        My.Computer.FileSystem.CreateDirectory(PathAppDataQuestionProSyncCodes)
        PathAppDataQuestionProSyncFiles = PathAppData & "\Question-Pro Sync Files"
        My.Computer.FileSystem.CreateDirectory(PathAppDataQuestionProSyncFiles)
    End Select

    FiSettingsDefaultDocsFolder = New FileInfo(PathAppDataSettings & "\DefaultDocsFolder.txt")
    ' In development mode, or for the Georg program, all paths point into the developer tree:
    ' Georg uses a subfolder of the project folder, and development uses the development tree.
    Select Case True
      Case DevelopmentMode Or ProgInfo.Id = EnumProgId.Georg
        Dim devbase As String = String.Empty

        If DevelopmentMode Then
          devbase = "C:\Users\DevUser\Documents\Dev Projects\Development" & "\" + ProgFolder
        Else
          devbase = "C:\Users\DevUser\Documents\Dev Projects\" & ProgFolder & "\Georg"
        End If
        PathProgFiles = devbase & "\Program Files"
        PathDocs = devbase & "\Documents"
        PathProgFilesCommonHelp = "C:\Users\DevUser\Documents\Dev Projects\Data\Help"
        PathProgFilesCommonInstallFiles = "C:\Users\DevUser\Documents\Dev Projects\Data\Install Files"
        PathProgFilesCommonInstallFilesSound = PathProgFilesCommonInstallFiles & "\Sound"
        PathProgFilesCommonSpashBackground = "C:\Users\DevUser\Documents\Dev Projects\Graphics\SplashBackground " + ModInfo.SeasonAndSub
        PathBracketDrivers = "C:\Users\DevUser\Documents\Dev Projects\Data\Bracket Drivers"
      ' In debug mode the program files are looked up under the system Program Files folder. In a
      ' release build the real install folder is used, and ProgFolder becomes that folder's name,
      ' so the Documents path follows the folder's actual name. Shared assets all resolve to the
      ' program folder.
      Case Else
        If DebugMode Then
          PathProgFiles = SystemProgramFilesDirectory & "\" & ProgFolder
        Else
          ProgFolder = DiCurrent.Name
          PathProgFiles = DiCurrent.FullName.TrimEnd("\"c)
        End If
        PathProgFilesCommonHelp = PathProgFiles
        PathProgFilesCommonInstallFiles = PathProgFiles
        PathProgFilesCommonInstallFilesSound = PathProgFiles
        PathProgFilesCommonSpashBackground = PathProgFiles
        PathBracketDrivers = PathProgFiles
        PathDocs = Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments) & "\" & ProgFolder
    End Select

    ' The file's text is used as it is, with no trimming, so it must contain only the folder path.
    If FiSettingsDefaultDocsFolder.Exists Then
      PathDocs = My.Computer.FileSystem.ReadAllText(FiSettingsDefaultDocsFolder.FullName)
    End If
    ' Must run after the final PathDocs is known, because it creates that folder and sets
    ' PathCurrent from it.
    CommonStartPathDocsInit()

    ' This runs before the registration paths below, so for Georg the registration and alerts
    ' files also resolve into the program folder.
    Select Case ProgInfo.Id
      Case EnumProgId.Georg
        PathAppDataDatabases = PathProgFiles
    End Select

    SqlAllowPassword = True

    ' AdminMode decides whether the registration file is read from the developer data tree or from
    ' the databases folder.
    AdminMode = DevelopmentMode

    '* registration
    SeasonAndSub = ModInfo.SeasonAndSub
    ' For example, the name is "24fall Registration" plus the data extension.
    RegistrationFilename = SeasonAndSub & " Registration" & ExtWithDot(EnumExt.datadb)
    If AdminMode Then
      FiRegistrationInfo = New FileInfo("C:\Users\DevUser\Documents\Dev Projects\Data\Score-Master\Registration\" & RegistrationFilename)
    Else
      FiRegistrationInfo = New FileInfo(PathAppDataDatabases & "\" & RegistrationFilename)
    End If
    ' Uses only Season, without the sub, so "24" and "24fall" share one alerts file.
    FiRegistrationAlert = New FileInfo(PathAppDataDatabases & "\Alerts " & ModInfo.Season.ToString & ExtWithDot(EnumExt.datadb))

    ' Old logs are purged before the new log name is set. The timestamp uses the invariant culture
    ' and hyphens in place of colons, so the name is valid and the same on any locale.
    LogFilePurge()
    FileLog = PathAppDataLogs & "\" & ProgInfo.Id.ToString & " " & Date.Now.ToString("yyyy-MM-dd HH-mm-ss", DateTimeFormatInfo.InvariantInfo) & ExtWithDot(EnumExt.txt)
    LogFileWrite("Program started")

    ComputerId = ComputerNameGet()

    ' The build number is written only when it differs from the stored one. A failed save is
    ' caught and ignored, so startup still finishes.
    FileVersions = DiAppCommon.FullName & "\Versions" & ExtWithDot(EnumExt.txt)
    i = FileGetVersionFromSettings(My.Application.Info.AssemblyName & ExtWithDot(EnumExt.exe))
    If i <> My.Application.Info.Version.Build Then
      Dim Settings(0, 0) As ModSettingsFile.StructSettings
      With Settings(0, 0)
        .Key = My.Application.Info.AssemblyName & ExtWithDot(EnumExt.exe)
        .Type = ModSettingsFile.EnumSettingsType.Int
        .Int = My.Application.Info.Version.Build
      End With
      Try
        SettingsSave(0, FileVersions, Settings)
      Catch ex As Exception

      End Try
    End If

    ' The program id is lowercased in the name, and the URL is the fixed web folder followed by
    ' this name.
    AnnouncementsFilename = ModInfo.SeasonAndSub & "_" & ModInfo.Orgcodex.ToString & "_" & ProgInfo.Id.ToString.ToLower & ".html"
    AnnouncementsUrl = "https://www.northwind.example/software/" & AnnouncementsFilename
  End Sub

  ''' <summary>
  ''' Can be called again after PathDocs changes: it creates Documents and Backups and resets
  ''' PathCurrent to the new folder.
  ''' </summary>
  Public Sub CommonStartPathDocsInit()
    My.Computer.FileSystem.CreateDirectory(PathDocs)
    PathCurrent = PathDocs
    PathDocsBackups = PathDocs & "\Backups"
    My.Computer.FileSystem.CreateDirectory(PathDocsBackups)
  End Sub

  ''' <summary>
  ''' Lists driver names from data files in PathProgFiles, with the file pattern chosen by org code:
  ''' "St" files for N and KNOWN, "Org" files for CMA and AG. For any other code the pattern stays
  ''' empty. Each name is passed through Truncate at a space and then at a dot before it is added.
  ''' </summary>
  Public Function DriversGet() As List(Of String)
    Dim ReturnThis As New List(Of String)
    Dim StrFileExt As String = String.Empty
    Select Case ModInfo.Orgcodex
      Case EnumOrgcodex.N, EnumOrgcodex.KNOWN
        StrFileExt = "St *.datadb"
      Case EnumOrgcodex.CMA, EnumOrgcodex.AG
        StrFileExt = "Org *.datadb"
    End Select
    Dim di As New DirectoryInfo(PathProgFiles)
    For Each Item As FileInfo In di.GetFiles(StrFileExt)
      Dim Str As String = String.Empty
      Truncate(Item.Name, " ", Str)
      Str = Truncate(Str, ".")
      ReturnThis.Add(Str)
    Next
    Return ReturnThis
  End Function

  ''' <summary>
  ''' Assumes a four-character season prefix: "2024fall" gives "fall", and input of four characters
  ''' or fewer gives an empty string. A two-digit season such as "24fall" gives "ll".
  ''' </summary>
  Public Function SeasonSubFromSeasonAndSub(ByVal Arg As String) As String
    Dim ReturnThis As String = String.Empty
    If Arg.Length > 4 Then
      ReturnThis = Arg.Substring(4)
    End If
    Return ReturnThis
  End Function

  ''' <summary>
  ''' Removes the prefix once, and only when Arg starts with it, using the default case-sensitive,
  ''' culture-aware StartsWith. For example, "24fall CMA Rivers" with "24fall " gives "CMA Rivers",
  ''' and an empty prefix returns Arg unchanged.
  ''' </summary>
  Public Function StringRemoveStartsWith(ByVal Arg As String, ByVal StartsWith As String) As String
    Dim ReturnThis As String = Arg
    If ReturnThis.StartsWith(StartsWith) Then
      ReturnThis = ReturnThis.Substring(StartsWith.Length)
    End If
    Return ReturnThis
  End Function
End Module
