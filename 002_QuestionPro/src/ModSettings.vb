' Defines the global, font and color settings tables, fills them with defaults, and plays the
' program's sound files. SettingsStart sets the order: SettingsGlobalInit gives every slot in row
' 0 of the three arrays a type and a default through SettingsField. SettingsRead is then called on
' each settings file with its array. Last, SettingsGlobalSetMy rebuilds the per-division file
' names from the Division value just read. SettingsQuesInit fills the separate question print
' table, and SoundPlay checks WavsFlag and hands background playback to a worker through a module
' field.
Option Explicit On
Imports System.Drawing
Imports System.IO

Module ModSettings

  'Globals - Common
  Public SettingsGlobalFile As String
  Public SettingsFontsFile As String
  Public SettingsColorsFile As String
  Public SettingsQuesFile As String

  'Study-data tables: each name is the table's and the prefix of its columns
  Public Const SettingsFileprefixWordx As String = "Wordx"
  Public Const SettingsFileprefixConcord As String = "Concord"
  Public Const SettingsFileprefixTwoword As String = "Twoword"
  Public Const SettingsFileprefixCommentary As String = "Commentary"
  Public Const SettingsFileprefixDiscussion As String = "Discussion"
  Public Const SettingsFileprefixSq As String = "Sq"
  Public Const SettingsFileWposLabel As String = "Wpos"
  Public Const SettingsFileKeyLabel As String = "Key"

  ''' <summary>
  ''' Per-division file paths, rebuilt by SettingsGlobalSetMy whenever Division may have changed.
  ''' </summary>
  Public MyVersesFile As String
  Public MyStuffFile As String

  'Enums
  Public Enum EnumSettingsGlobal
    ''' <summary>
    ''' Each member's value is the column index of its slot in SettingsGlobal(0, ...), so adding a
    ''' member here also adds a slot to the array.
    ''' </summary>
    Division
    BypassKeywordHilitingFlag
    PeoplePlacesFlag
    UnderlineTipsFlag
    HiliteStyle
    SearchFullVerseFlag
    SearchShowOutOfRange
    AppLastCode
    AppLastCategory
    ScriptureTextRefx
    FirstRunDriver
    FirstRunAdShown
    WavsFlag
    WavsTheme
    WavsStart
    WavsEnd
    WavsRight
    WavsWrong
    WavsInvalid
    WavsPraise1
    WavsPraise2
    WavsPraise3
    SpeechFlag
    SpeechVoice
    SpeechRate
    ''' <summary>
    ''' Alias with PeoplePlacesFlag's value, so both names read and write the same slot.
    ''' Enum.GetNames still counts it, which makes SettingsGlobal one slot longer than the number of
    ''' distinct values.
    ''' </summary>
    option_people_places = PeoplePlacesFlag
  End Enum
  Public Enum EnumSettingsFonts
    Standard
    Text
    Scripture
    Search
    Questions
    Printed
    Arial
    ArialBlack
    BookAntiqua
    Calibri
    Tahoma
    TimesNewRoman
    SegoeScript
    CourierNew
    BlackChancery
    Wingdings
    Wingdings2
    Wingdings3
    GoffikOutline
    Hussar
    Fontx10ScriptText
    Fontx11TranslationHebrew
    Fontx12TranslationGreek
  End Enum
  Public Enum EnumSettingsColors
    Used0
    Used1
    Used2
    Used3
    Used4
    'Questions
    QuesMisspelled
    QuesHeader
    QuesQuestion
    QuesAnswer
    'Text
    TextHeadings
    TextVerse
    'Generic colors
    Boxes
    White
    Black
    Red
    Blue
    Gray
    LightGray
    GrayFlashcardsHeading
    GrayQuestionsHeading
    DividerGray
    BoxBackgroundGray
    BoxBorderGray
    BoxDividerGray
    LeaderGuideBackground
    LeaderGuideBorder
    'UPCI colors
    UPCI_GrayDivider
    UPCI_OutOfRangeGray 'used for out of range indicator
    UPCI_RefProGold
    UPCI_KeyBlue
    UPCI_People
    UPCI_Places
    UPCI_BodyParts
    UPCI_Animals
    UPCI_FlashcardsBottomUnique
    UPCI_FlashcardsBottomSimilar
    UPCI_FlashcardsBottomRepeated
    UPCI_FlashcardsBottom3Times
    'UPCSR colors
    UPCSR_Experienced
    UPCSR_Intermediate
    'UPCJR colors
    UPCJR_Junior
    UPCJR_Beginner
    Highlight5_Green_Orange
    ''' <summary>
    ''' These five aliases share the UPCI slots: setting FENVAVO_People also changes UPCI_People.
    ''' Because GetNames counts them, SettingsColors has 48 slots while values run only 0 to 42.
    ''' </summary>
    FENVAVO_People = UPCI_People
    FENVAVO_Places = UPCI_Places
    FENVAVO_BodyParts = UPCI_BodyParts
    FENVAVO_Animals = UPCI_Animals
    FENVAVO_RefProGold = UPCI_RefProGold
  End Enum

  'Settings arrays
  Public SettingsGlobal(0, [Enum].GetNames(GetType(EnumSettingsGlobal)).Length - 1) As StructSettings
  Public SettingsFonts(0, [Enum].GetNames(GetType(EnumSettingsFonts)).Length - 1) As StructSettings
  Public SettingsColors(0, [Enum].GetNames(GetType(EnumSettingsColors)).Length - 1) As StructSettings

  ''' <summary>
  ''' Builds the file paths and writes every default. Later SettingsField calls for the same slot
  ''' replace earlier ones, so the organization-specific overrides further down must stay after the
  ''' general defaults.
  ''' </summary>
  Public Sub SettingsGlobalInit()
    'Settings initialization procedure

    'Globals
    SettingsGlobalFile = PathAppDataSettings & "\" & "Display" & ExtWithDot(EnumExt.txt)
    SettingsFontsFile = PathAppDataSettings & "\" & "Fonts" & ExtWithDot(EnumExt.txt)
    SettingsColorsFile = PathAppDataSettings & "\" & "Colors" & ExtWithDot(EnumExt.txt)
    ' UPCJR and UPCSR start with a named division. Any other organization gets an empty Division,
    ' which SettingsGlobalSetMy turns into file names without a division suffix.
    Select Case ModInfo.Orgcodex
      Case EnumOrgcodex.UPCJR
        SettingsField(0, SettingsGlobal, EnumSettingsGlobal.Division, EnumSettingsType.Str, EnumDivision.UPCJR_Junior.ToString)
      Case EnumOrgcodex.UPCSR
        SettingsField(0, SettingsGlobal, EnumSettingsGlobal.Division, EnumSettingsType.Str, EnumDivision.UPCSR_Experienced.ToString)
      Case Else
        SettingsField(0, SettingsGlobal, EnumSettingsGlobal.Division, EnumSettingsType.Str, "")
    End Select
    SettingsField(0, SettingsGlobal, EnumSettingsGlobal.BypassKeywordHilitingFlag, EnumSettingsType.Bool, False)
    ' Both flags default to True or False according to OrgcodexIn(EnumOrgcodex.AG), so only that
    ' check decides them.
    SettingsField(0, SettingsGlobal, EnumSettingsGlobal.PeoplePlacesFlag, EnumSettingsType.Bool, OrgcodexIn(EnumOrgcodex.AG))
    SettingsField(0, SettingsGlobal, EnumSettingsGlobal.UnderlineTipsFlag, EnumSettingsType.Bool, OrgcodexIn(EnumOrgcodex.AG))
    ' Stored as Int, holding the enum's numeric value. For W and WB, the select block after the
    ' colors replaces it with KeywordsColors.
    SettingsField(0, SettingsGlobal, EnumSettingsGlobal.HiliteStyle, EnumSettingsType.Int, ModRtz.EnumHiliteStyle.KeywordsRoundInverse)
    SettingsField(0, SettingsGlobal, EnumSettingsGlobal.SearchFullVerseFlag, EnumSettingsType.Bool, True)
    SettingsField(0, SettingsGlobal, EnumSettingsGlobal.SearchShowOutOfRange, EnumSettingsType.Bool, False)
    SettingsField(0, SettingsGlobal, EnumSettingsGlobal.AppLastCode, EnumSettingsType.Str, "")
    SettingsField(0, SettingsGlobal, EnumSettingsGlobal.AppLastCategory, EnumSettingsType.Str, "")
    SettingsField(0, SettingsGlobal, EnumSettingsGlobal.ScriptureTextRefx, EnumSettingsType.Int, 0)
    SettingsField(0, SettingsGlobal, EnumSettingsGlobal.FirstRunDriver, EnumSettingsType.Bool, True)
    SettingsField(0, SettingsGlobal, EnumSettingsGlobal.FirstRunAdShown, EnumSettingsType.Bool, False)

    'Fonts
    Dim Fontname As String : Fontname = FontnameDefault
    If ProgInfo.Id = EnumProgId.Georg Then Fontname = "Tahoma"
    SettingsField(0, SettingsFonts, EnumSettingsFonts.Standard, EnumSettingsType.Font, New Font(Fontname, 12))
    SettingsField(0, SettingsFonts, EnumSettingsFonts.Text, EnumSettingsType.Font, New Font(Fontname, 14))
    SettingsField(0, SettingsFonts, EnumSettingsFonts.Scripture, EnumSettingsType.Font, New Font(Fontname, 14))
    SettingsField(0, SettingsFonts, EnumSettingsFonts.Search, EnumSettingsType.Font, New Font(Fontname, 14))
    SettingsField(0, SettingsFonts, EnumSettingsFonts.Questions, EnumSettingsType.Font, New Font(Fontname, 12))
    SettingsField(0, SettingsFonts, EnumSettingsFonts.Printed, EnumSettingsType.Font, New Font(Fontname, 11))

    SettingsField(0, SettingsFonts, EnumSettingsFonts.Arial, EnumSettingsType.Font, New Font("Arial", 12))
    SettingsField(0, SettingsFonts, EnumSettingsFonts.ArialBlack, EnumSettingsType.Font, New Font("Arial Black", 12))
    SettingsField(0, SettingsFonts, EnumSettingsFonts.BookAntiqua, EnumSettingsType.Font, New Font("Book Antiqua", 12))
    SettingsField(0, SettingsFonts, EnumSettingsFonts.Calibri, EnumSettingsType.Font, New Font("Calibri", 12))
    SettingsField(0, SettingsFonts, EnumSettingsFonts.SegoeScript, EnumSettingsType.Font, New Font("Segoe Script", 12))
    SettingsField(0, SettingsFonts, EnumSettingsFonts.Tahoma, EnumSettingsType.Font, New Font("Tahoma", 12))
    SettingsField(0, SettingsFonts, EnumSettingsFonts.TimesNewRoman, EnumSettingsType.Font, New Font("Times New Roman", 12))
    SettingsField(0, SettingsFonts, EnumSettingsFonts.CourierNew, EnumSettingsType.Font, New Font("Courier New", 12))
    SettingsField(0, SettingsFonts, EnumSettingsFonts.BlackChancery, EnumSettingsType.Font, New Font("BlackChancery", 12))
    SettingsField(0, SettingsFonts, EnumSettingsFonts.GoffikOutline, EnumSettingsType.Font, New Font("Goffik-Outline", 12))
    SettingsField(0, SettingsFonts, EnumSettingsFonts.Hussar, EnumSettingsType.Font, New Font("Hussar", 12))
    SettingsField(0, SettingsFonts, EnumSettingsFonts.Wingdings, EnumSettingsType.Font, New Font("Wingdings", 12))
    SettingsField(0, SettingsFonts, EnumSettingsFonts.Wingdings2, EnumSettingsType.Font, New Font("Wingdings 2", 12))
    SettingsField(0, SettingsFonts, EnumSettingsFonts.Wingdings3, EnumSettingsType.Font, New Font("Wingdings 3", 12))
    SettingsField(0, SettingsFonts, EnumSettingsFonts.Fontx10ScriptText, EnumSettingsType.Font, New Font(Fontname, 12))
    SettingsField(0, SettingsFonts, EnumSettingsFonts.Fontx11TranslationHebrew, EnumSettingsType.Font, New Font(Fontname, 12))
    SettingsField(0, SettingsFonts, EnumSettingsFonts.Fontx12TranslationGreek, EnumSettingsType.Font, New Font(Fontname, 12))

    'Colors
    SettingsField(0, SettingsColors, EnumSettingsColors.Used0, EnumSettingsType.Color, Color.Black)
    SettingsField(0, SettingsColors, EnumSettingsColors.Used1, EnumSettingsType.Color, Color.Green)
    SettingsField(0, SettingsColors, EnumSettingsColors.Used2, EnumSettingsType.Color, Color.Blue)
    SettingsField(0, SettingsColors, EnumSettingsColors.Used3, EnumSettingsType.Color, Color.Orange)
    SettingsField(0, SettingsColors, EnumSettingsColors.Used4, EnumSettingsType.Color, Color.MediumPurple)
    SettingsField(0, SettingsColors, EnumSettingsColors.TextHeadings, EnumSettingsType.Color, Color.DarkRed)
    SettingsField(0, SettingsColors, EnumSettingsColors.TextVerse, EnumSettingsType.Color, Color.Firebrick)
    ' Only JBQ gets a maroon question header; every other organization keeps black.
    Select Case ModInfo.Orgcodex
      Case EnumOrgcodex.JBQ
        SettingsField(0, SettingsColors, EnumSettingsColors.QuesHeader, EnumSettingsType.Color, Color.Maroon)
      Case Else
        SettingsField(0, SettingsColors, EnumSettingsColors.QuesHeader, EnumSettingsType.Color, Color.Black)
    End Select

    SettingsField(0, SettingsColors, EnumSettingsColors.QuesQuestion, EnumSettingsType.Color, Color.Black)
    SettingsField(0, SettingsColors, EnumSettingsColors.QuesAnswer, EnumSettingsType.Color, Color.Black)
    SettingsField(0, SettingsColors, EnumSettingsColors.QuesMisspelled, EnumSettingsType.Color, Color.Red)

    SettingsField(0, SettingsColors, EnumSettingsColors.Boxes, EnumSettingsType.Color, Color.Black)
    SettingsField(0, SettingsColors, EnumSettingsColors.White, EnumSettingsType.Color, Color.White)
    SettingsField(0, SettingsColors, EnumSettingsColors.Black, EnumSettingsType.Color, Color.Black)
    SettingsField(0, SettingsColors, EnumSettingsColors.Gray, EnumSettingsType.Color, Color.Gray)
    SettingsField(0, SettingsColors, EnumSettingsColors.LightGray, EnumSettingsType.Color, Color.LightGray)
    SettingsField(0, SettingsColors, EnumSettingsColors.DividerGray, EnumSettingsType.Color, Color.Gray)
    ' A near-white fill, one step below pure white on each channel.
    SettingsField(0, SettingsColors, EnumSettingsColors.BoxBackgroundGray, EnumSettingsType.Color, Color.FromArgb(252, 252, 252))
    SettingsField(0, SettingsColors, EnumSettingsColors.BoxBorderGray, EnumSettingsType.Color, Color.Gray)
    SettingsField(0, SettingsColors, EnumSettingsColors.BoxDividerGray, EnumSettingsType.Color, Color.Gray)
    SettingsField(0, SettingsColors, EnumSettingsColors.GrayFlashcardsHeading, EnumSettingsType.Color, ColorTranslator.FromHtml("#666666"))
    SettingsField(0, SettingsColors, EnumSettingsColors.GrayQuestionsHeading, EnumSettingsType.Color, ColorTranslator.FromHtml("#666666"))
    SettingsField(0, SettingsColors, EnumSettingsColors.LeaderGuideBackground, EnumSettingsType.Color, ColorTranslator.FromHtml("#F7F7F7"))
    SettingsField(0, SettingsColors, EnumSettingsColors.LeaderGuideBorder, EnumSettingsType.Color, Color.FromArgb(150, 150, 150))
    SettingsField(0, SettingsColors, EnumSettingsColors.Red, EnumSettingsType.Color, Color.Red)
    SettingsField(0, SettingsColors, EnumSettingsColors.Blue, EnumSettingsType.Color, Color.Blue)

    SettingsField(0, SettingsColors, EnumSettingsColors.UPCI_GrayDivider, EnumSettingsType.Color, Color.FromArgb(235, 235, 235))
    SettingsField(0, SettingsColors, EnumSettingsColors.UPCI_OutOfRangeGray, EnumSettingsType.Color, Color.FromArgb(211, 211, 211))
    SettingsField(0, SettingsColors, EnumSettingsColors.UPCI_KeyBlue, EnumSettingsType.Color, Color.Blue)
    SettingsField(0, SettingsColors, EnumSettingsColors.UPCI_RefProGold, EnumSettingsType.Color, Color.Olive)
    SettingsField(0, SettingsColors, EnumSettingsColors.Highlight5_Green_Orange, EnumSettingsType.Color, Color.Orange)

    ' Light pastel backgrounds for the people, places, body-part and animal categories. The
    ' FENVAVO names reach these same slots through their aliases.
    SettingsField(0, SettingsColors, EnumSettingsColors.UPCI_People, EnumSettingsType.Color, Color.FromArgb(255, 255, 180))
    SettingsField(0, SettingsColors, EnumSettingsColors.UPCI_Places, EnumSettingsType.Color, Color.FromArgb(190, 255, 190))
    SettingsField(0, SettingsColors, EnumSettingsColors.UPCI_BodyParts, EnumSettingsType.Color, Color.FromArgb(255, 242, 204))
    SettingsField(0, SettingsColors, EnumSettingsColors.UPCI_Animals, EnumSettingsType.Color, Color.FromArgb(180, 255, 255))

    SettingsField(0, SettingsColors, EnumSettingsColors.UPCI_FlashcardsBottomUnique, EnumSettingsType.Color, Color.FromArgb(0, 0, 0))
    SettingsField(0, SettingsColors, EnumSettingsColors.UPCI_FlashcardsBottomSimilar, EnumSettingsType.Color, Color.FromArgb(0, 64, 128))
    SettingsField(0, SettingsColors, EnumSettingsColors.UPCI_FlashcardsBottomRepeated, EnumSettingsType.Color, Color.FromArgb(150, 100, 0))
    SettingsField(0, SettingsColors, EnumSettingsColors.UPCI_FlashcardsBottom3Times, EnumSettingsType.Color, Color.FromArgb(200, 0, 0))

    SettingsField(0, SettingsColors, EnumSettingsColors.UPCSR_Experienced, EnumSettingsType.Color, Color.FromArgb(0, 255, 0))
    SettingsField(0, SettingsColors, EnumSettingsColors.UPCSR_Intermediate, EnumSettingsType.Color, Color.FromArgb(255, 255, 0))
    SettingsField(0, SettingsColors, EnumSettingsColors.UPCJR_Junior, EnumSettingsType.Color, Color.FromArgb(255, 0, 0))
    SettingsField(0, SettingsColors, EnumSettingsColors.UPCJR_Beginner, EnumSettingsType.Color, Color.FromArgb(153, 205, 255))

    ' Runs after all general defaults so that its values replace them. It also rewrites a global
    ' setting (HiliteStyle), not only colors. Organizations not listed keep the defaults above.
    Select Case ModInfo.Orgcodex
      Case EnumOrgcodex.W, EnumOrgcodex.WB
        SettingsField(0, SettingsGlobal, EnumSettingsGlobal.HiliteStyle, EnumSettingsType.Int, ModRtz.EnumHiliteStyle.KeywordsColors)
        SettingsField(0, SettingsColors, EnumSettingsColors.Used1, EnumSettingsType.Color, Color.FromArgb(0, 0, 255)) 'blue
        SettingsField(0, SettingsColors, EnumSettingsColors.Used2, EnumSettingsType.Color, Color.FromArgb(0, 128, 0)) 'green
        SettingsField(0, SettingsColors, EnumSettingsColors.Used3, EnumSettingsType.Color, Color.FromArgb(200, 0, 0)) 'red
      Case EnumOrgcodex.BQF
        SettingsField(0, SettingsColors, EnumSettingsColors.QuesQuestion, EnumSettingsType.Color, Color.Blue)
        SettingsField(0, SettingsColors, EnumSettingsColors.QuesAnswer, EnumSettingsType.Color, Color.Green)
    End Select

    'Waves
    SettingsField(0, SettingsGlobal, EnumSettingsGlobal.WavsFlag, EnumSettingsType.Bool, True)
    SettingsField(0, SettingsGlobal, EnumSettingsGlobal.WavsTheme, EnumSettingsType.Str, "")
    SettingsField(0, SettingsGlobal, EnumSettingsGlobal.WavsStart, EnumSettingsType.Str, "")
    SettingsField(0, SettingsGlobal, EnumSettingsGlobal.WavsEnd, EnumSettingsType.Str, "")
    SettingsField(0, SettingsGlobal, EnumSettingsGlobal.WavsRight, EnumSettingsType.Str, "")
    SettingsField(0, SettingsGlobal, EnumSettingsGlobal.WavsWrong, EnumSettingsType.Str, "")
    SettingsField(0, SettingsGlobal, EnumSettingsGlobal.WavsInvalid, EnumSettingsType.Str, "")
    SettingsField(0, SettingsGlobal, EnumSettingsGlobal.WavsPraise1, EnumSettingsType.Str, "")
    SettingsField(0, SettingsGlobal, EnumSettingsGlobal.WavsPraise2, EnumSettingsType.Str, "")
    SettingsField(0, SettingsGlobal, EnumSettingsGlobal.WavsPraise3, EnumSettingsType.Str, "")

    'Speech Synthesis
    SettingsField(0, SettingsGlobal, EnumSettingsGlobal.SpeechFlag, EnumSettingsType.Bool, False)
    SettingsField(0, SettingsGlobal, EnumSettingsGlobal.SpeechVoice, EnumSettingsType.Int, 0)
    SettingsField(0, SettingsGlobal, EnumSettingsGlobal.SpeechRate, EnumSettingsType.Int, 0)

    'Set initial defaults
    SettingsWavsPop("Default")

    'Set my files
    SettingsGlobalSetMy()

  End Sub

  ''' <summary>
  ''' The suffix is a space plus FileDriver's result for the current Division, then TrimEnd. If
  ''' FileDriver returns "ABC", the verses file is "MyVerses ABC" plus the txt extension. If it
  ''' returns empty, the lone space is trimmed and the name is just "MyVerses" plus the extension.
  ''' MyStuff follows the same rule but uses the datadb extension.
  ''' </summary>
  Public Sub SettingsGlobalSetMy()
    'My verse and my stuff files
    MyVersesFile = PathAppDataSettings & "\" & "MyVerses" & (" " & FileDriver(SettingsGlobal(0, EnumSettingsGlobal.Division).Str, False)).TrimEnd & ExtWithDot(EnumExt.txt)
    MyStuffFile = PathAppDataSettings & "\" & "MyStuff" & (" " & FileDriver(SettingsGlobal(0, EnumSettingsGlobal.Division).Str, False)).TrimEnd & ExtWithDot(EnumExt.datadb)
  End Sub

  ''' <summary>
  ''' Derives the five themed sound names from the theme prefix. Theme "Default" gives WavsStart =
  ''' "Default_Start" followed by ExtWithDot(EnumExt.wav). The three praise files are the same for
  ''' every theme. SoundPlay later adds the folder and the "Sound_" prefix.
  ''' </summary>
  Public Sub SettingsWavsPop(ByVal Theme As String)
    'Populate sound file globals from theme
    SettingsGlobal(0, EnumSettingsGlobal.WavsTheme).Str = Theme
    SettingsGlobal(0, EnumSettingsGlobal.WavsStart).Str = Theme & "_Start" & ExtWithDot(EnumExt.wav)
    SettingsGlobal(0, EnumSettingsGlobal.WavsEnd).Str = Theme & "_End" & ExtWithDot(EnumExt.wav)
    SettingsGlobal(0, EnumSettingsGlobal.WavsRight).Str = Theme & "_Right" & ExtWithDot(EnumExt.wav)
    SettingsGlobal(0, EnumSettingsGlobal.WavsWrong).Str = Theme & "_Wrong" & ExtWithDot(EnumExt.wav)
    SettingsGlobal(0, EnumSettingsGlobal.WavsInvalid).Str = Theme & "_Invalid" & ExtWithDot(EnumExt.wav)
    SettingsGlobal(0, EnumSettingsGlobal.WavsPraise1).Str = "Praise1" & ExtWithDot(EnumExt.wav)
    SettingsGlobal(0, EnumSettingsGlobal.WavsPraise2).Str = "Praise2" & ExtWithDot(EnumExt.wav)
    SettingsGlobal(0, EnumSettingsGlobal.WavsPraise3).Str = "Praise3" & ExtWithDot(EnumExt.wav)
  End Sub

  ''' <summary>
  ''' The question print options, all off, and the format indent, in Ques.txt.
  ''' </summary>
  Public Sub SettingsQuesInit()
    ' ReDim sizes the table from the enum's name count, the same way the module-level arrays are
    ' sized.
    SettingsQuesFile = PathAppDataSettings & "\Ques" & ExtWithDot(EnumExt.txt)
    ReDim SettingsQues(0, [Enum].GetNames(GetType(EnumSettingsQues)).Length - 1)
    ' Every question option first becomes a Bool set to False. FormatIndent is then given an Int
    ' type and value 0, so that line must stay after the loop.
    For Each Field As EnumSettingsQues In [Enum].GetValues(GetType(EnumSettingsQues))
      SettingsField(0, SettingsQues, Field, EnumSettingsType.Bool, False)
    Next
    SettingsField(0, SettingsQues, EnumSettingsQues.FormatIndent, EnumSettingsType.Int, 0)
  End Sub

  ''' <summary>
  ''' Defaults come first so that every slot has its type and default value before SettingsRead runs
  ''' on it. SettingsGlobalSetMy comes last so the file names follow the Division read from Display
  ''' settings, not the default one.
  ''' </summary>
  Public Sub SettingsStart()
    'Initialize all settings as well as read them
    SettingsGlobalInit()
    SettingsRead(0, SettingsGlobalFile, SettingsGlobal)
    SettingsRead(0, SettingsFontsFile, SettingsFonts)
    SettingsRead(0, SettingsColorsFile, SettingsColors)
    SettingsGlobalSetMy()
  End Sub

  ''' <summary>
  ''' Carries the path from SoundPlay to SoundPlayInBackground, because the worker's DoWork handler
  ''' gets no argument with the file name.
  ''' </summary>
  Private SoundBackgroundFile As String
  Public Sub SoundPlay(ByVal Filename As String, _
                       ByVal AudioPlayModeTemp As AudioPlayMode, _
                       ByVal Force As Boolean)
    'Play the sound file as indicated
    Dim SoundFile As String
    ' Force plays the sound even when the user has turned sounds off through WavsFlag.
    If SettingsGlobal(0, EnumSettingsGlobal.WavsFlag).Bool Or Force Then
      ' The folder is PathProgFilesCommonInstallFilesSound, and Filename only gets a "Sound_"
      ' prefix. For example, "Default_Right" plus the wav extension becomes Sound_Default_Right
      ' with that extension in the sound folder.
      SoundFile = PathProgFilesCommonInstallFilesSound & "\" & "Sound_" & Filename
      ' Background mode runs on a BackgroundWorker, so the caller returns at once. Other modes
      ' play on the calling thread, and WaitToComplete blocks until the sound ends.
      If AudioPlayModeTemp = AudioPlayMode.Background Then
        SoundBackgroundFile = SoundFile
        With New System.ComponentModel.BackgroundWorker
          AddHandler .DoWork, AddressOf SoundPlayInBackground
          .RunWorkerAsync()
        End With
      Else
        ' Any failure, such as a missing sound file, is caught and dropped, so a sound problem
        ' never stops the caller.
        Try
          My.Computer.Audio.Play(SoundFile, AudioPlayModeTemp)
        Catch ex As Exception
        End Try
      End If
    End If
  End Sub

  ''' <summary>
  ''' Worker body that plays whatever path SoundBackgroundFile holds when it runs. Errors are
  ''' dropped here as well.
  ''' </summary>
  Private Sub SoundPlayInBackground()
    'Play the background sound file
    Try
      My.Computer.Audio.Play(SoundBackgroundFile, AudioPlayMode.Background)
    Catch ex As Exception
    End Try
  End Sub

End Module
