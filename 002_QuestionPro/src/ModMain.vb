' Defines the local settings table: a one-row array whose columns are named by EnumSettingsLocal,
' plus older names that resolve to the same column indexes. SettingsLocalInit sets the settings
' file path and passes each column's value type and default to SettingsField, with some defaults
' chosen by ModInfo.Orgcodex. The enum values, the alias constants and the array width all come
' from the one member list, so they stay in step when members change.
Imports System.Net.Http
Imports System.Net.Http.Headers
Imports System.Runtime.Serialization.Json

Module ModMain

  Public SettingsLocalFile As String
  ''' <summary>
  ''' One row, and one column per EnumSettingsLocal member, so adding a member grows the array by
  ''' itself; with the 24 members listed and PathFileIn, an older name of ImportFile, columns run
  ''' 0 to 24.
  ''' </summary>
  Public SettingsLocal(0, [Enum].GetNames(GetType(EnumSettingsLocal)).Length - 1) As ModSettingsFile.StructSettings

  ''' <summary>
  ''' Members take the values 0, 1, 2 and so on in declaration order, and those values are the
  ''' column indexes: VersionCheckFlag is column 0 and ImportFile is column 23. Inserting a member
  ''' shifts every later column and every alias defined from it.
  ''' </summary>
  Public Enum EnumSettingsLocal

    '....version/modify control
    VersionCheckFlag

    '....selection
    SelectOuputMode
    SelectNewOnlyFlag
    SelectUniqueRefsFlag
    SelectAdjustPointsFlag
    SelectBruteForceFlag
    SelectClub150forQFTVsFlag
    SelectClub300forQFTVsFlag
    SelectQuesMax
    SelectSetMax
    SelectSetDescription
    SelectBlanks
    SelectReviews
    SelectQuotesScheme
    SelectQuotesPercent
    SelectDistributionType
    SelectRandomFlag
    SelectBBowlFlag
    SelectAddSubsFlag
    SelectXP5checked

    '....quiz
    QuizShowAnswerFlag
    QuizShowKeywordFlag

    '....common edit text
    FindText

    '....import
    ImportFile
    ''' <summary>
    ''' Equal to ImportFile, so code using either name reaches column 23.
    ''' </summary>
    PathFileIn = ImportFile

  End Enum

  ''' <summary>
  ''' Older names of SettingsLocal columns.
  ''' </summary>
  Public Enum EnumSettings
    ''' <summary>
    ''' Each alias is defined from an EnumSettingsLocal member and follows it if columns move:
    ''' QuizChkAnswer is 20, QuizChkKeyword is 21 and iSetAutorefSetQuesPerText is 10.
    ''' </summary>
    QuizChkAnswer = EnumSettingsLocal.QuizShowAnswerFlag
    QuizChkKeyword = EnumSettingsLocal.QuizShowKeywordFlag
    iSetAutorefSetQuesPerText = EnumSettingsLocal.SelectSetDescription
  End Enum
  ''' <summary>
  ''' These Integer constants give other names for the same columns; for example,
  ''' iSetQuesSortOutOfStock is SelectNewOnlyFlag, column 2. iSetAutorefSetQuesPerText gives column
  ''' 10 both here and in EnumSettings.
  ''' </summary>
  Public Const iSetQuesOutputMode As Integer = EnumSettingsLocal.SelectOuputMode
  Public Const iSetQuesSortOutOfStock As Integer = EnumSettingsLocal.SelectNewOnlyFlag
  Public Const iSetSelectRefsNoDup As Integer = EnumSettingsLocal.SelectUniqueRefsFlag
  Public Const iSetQuesMax As Integer = EnumSettingsLocal.SelectQuesMax
  Public Const iSetSelectSetNbr As Integer = EnumSettingsLocal.SelectSetMax
  Public Const iSetQuesSelectDistributionType As Integer = EnumSettingsLocal.SelectDistributionType
  Public Const iSetQuesRandom As Integer = EnumSettingsLocal.SelectRandomFlag
  Public Const iSetAutorefSetQuesPerText As Integer = EnumSettingsLocal.SelectSetDescription

  Public Sub SettingsLocalInit()

    ' The path is the settings folder, a backslash, the program Id and the extension from
    ' ExtWithDot, so each program Id gets its own settings file.
    SettingsLocalFile = PathAppDataSettings & "\" & ProgInfo.Id.ToString + ExtWithDot(EnumExt.txt)

    ' Every call passes row 0 (the only row of SettingsLocal), then the column, its value type and
    ' its default.
    SettingsField(0, SettingsLocal, EnumSettingsLocal.VersionCheckFlag, ModSettingsFile.EnumSettingsType.Bool, True)

    SettingsField(0, SettingsLocal, EnumSettingsLocal.SelectOuputMode, ModSettingsFile.EnumSettingsType.Int, 0)
    ' JBQ and BQF default SelectNewOnlyFlag to False; any other Orgcodex defaults it to True.
    Select Case ModInfo.Orgcodex
      Case EnumOrgcodex.JBQ, EnumOrgcodex.BQF
        SettingsField(0, SettingsLocal, EnumSettingsLocal.SelectNewOnlyFlag, ModSettingsFile.EnumSettingsType.Bool, False)
      Case Else
        SettingsField(0, SettingsLocal, EnumSettingsLocal.SelectNewOnlyFlag, ModSettingsFile.EnumSettingsType.Bool, True)
    End Select
    ' Only BQF defaults SelectUniqueRefsFlag to False, so under JBQ it is True while
    ' SelectNewOnlyFlag is False.
    Select Case ModInfo.Orgcodex
      Case EnumOrgcodex.BQF
        SettingsField(0, SettingsLocal, EnumSettingsLocal.SelectUniqueRefsFlag, ModSettingsFile.EnumSettingsType.Bool, False)
      Case Else
        SettingsField(0, SettingsLocal, EnumSettingsLocal.SelectUniqueRefsFlag, ModSettingsFile.EnumSettingsType.Bool, True)
    End Select
    SettingsField(0, SettingsLocal, EnumSettingsLocal.SelectAdjustPointsFlag, ModSettingsFile.EnumSettingsType.Bool, False)
    SettingsField(0, SettingsLocal, EnumSettingsLocal.SelectBruteForceFlag, ModSettingsFile.EnumSettingsType.Bool, False)

    SettingsField(0, SettingsLocal, EnumSettingsLocal.SelectClub150forQFTVsFlag, ModSettingsFile.EnumSettingsType.Bool, False)
    SettingsField(0, SettingsLocal, EnumSettingsLocal.SelectClub300forQFTVsFlag, ModSettingsFile.EnumSettingsType.Bool, False)

    ' SelectQuesMax defaults to 50 and SelectQuotesPercent to 15, while SelectSetMax, SelectBlanks
    ' and SelectQuotesScheme start at 0.
    SettingsField(0, SettingsLocal, EnumSettingsLocal.SelectQuesMax, ModSettingsFile.EnumSettingsType.Int, 50)
    SettingsField(0, SettingsLocal, EnumSettingsLocal.SelectRandomFlag, ModSettingsFile.EnumSettingsType.Bool, True)
    SettingsField(0, SettingsLocal, EnumSettingsLocal.SelectSetMax, ModSettingsFile.EnumSettingsType.Int, 0)
    SettingsField(0, SettingsLocal, EnumSettingsLocal.SelectSetDescription, ModSettingsFile.EnumSettingsType.Str, "")
    SettingsField(0, SettingsLocal, EnumSettingsLocal.SelectBlanks, ModSettingsFile.EnumSettingsType.Int, 0)
    SettingsField(0, SettingsLocal, EnumSettingsLocal.SelectQuotesScheme, ModSettingsFile.EnumSettingsType.Int, 0)
    SettingsField(0, SettingsLocal, EnumSettingsLocal.SelectQuotesPercent, ModSettingsFile.EnumSettingsType.Int, 15)
    SettingsField(0, SettingsLocal, EnumSettingsLocal.SelectBBowlFlag, ModSettingsFile.EnumSettingsType.Bool, True)
    SettingsField(0, SettingsLocal, EnumSettingsLocal.SelectAddSubsFlag, ModSettingsFile.EnumSettingsType.Bool, False)
    SettingsField(0, SettingsLocal, EnumSettingsLocal.SelectXP5checked, ModSettingsFile.EnumSettingsType.Bool, False)


    ' BQF starts with the WeightedChapter distribution; every other Orgcodex starts with None.
    Select Case ModInfo.Orgcodex
      Case EnumOrgcodex.BQF
        SettingsField(0, SettingsLocal, EnumSettingsLocal.SelectDistributionType, ModSettingsFile.EnumSettingsType.Int, ModQues.EnumQuesRegulationDistributionType.WeightedChapter)
      Case Else
        SettingsField(0, SettingsLocal, EnumSettingsLocal.SelectDistributionType, ModSettingsFile.EnumSettingsType.Int, ModQues.EnumQuesRegulationDistributionType.None)
    End Select

    '....quiz
    SettingsField(0, SettingsLocal, EnumSettingsLocal.QuizShowAnswerFlag, ModSettingsFile.EnumSettingsType.Bool, True)
    SettingsField(0, SettingsLocal, EnumSettingsLocal.QuizShowKeywordFlag, ModSettingsFile.EnumSettingsType.Bool, True)

    '....common edit text
    SettingsField(0, SettingsLocal, EnumSettingsLocal.FindText, ModSettingsFile.EnumSettingsType.Str, "")

    '....import
    SettingsField(0, SettingsLocal, EnumSettingsLocal.ImportFile, ModSettingsFile.EnumSettingsType.Str, "")


    Return

  End Sub

  Public Sub SpeechLoad(LsvEx As ListViewEx)

    Return

  End Sub

  Public Sub SpeechDemo(Voicex As Integer, Rate As Integer)

    Return

  End Sub

End Module
