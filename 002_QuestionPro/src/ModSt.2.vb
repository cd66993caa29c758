' Builds data file paths, sizes the hint prefix for fill-in-the-blank words, looks up words, and
' turns a StructRange into labels, lists of verse indexes (refxs), chapter lists and SQL filter
' text. RangeFromSettings reads a range from a row of SettingsRanges. RangeRefxs expands a range
' into a deduplicated, filtered refx list, and RangeSql hands that list to RangeSqlRefxs, which
' merges consecutive numbers into runs of ">= And <=" clauses. RangeRefxIn tests one refx against
' largely the same per-type rules, and RangeChapterxs maps ranges to chapter numbers. Results
' depend on shared state: TextData, ModInfo.Orgcodex, ForceBreakdownMode, DemoMode and
' DemoChapterMax, so TextData must be loaded before any range call.
Option Explicit On
Imports System.Data.SQLite
Partial Module ModSt

    ''' <summary>
    ''' Builds the path in PathProgFiles as base name, a space, a code, and then the extension from
    ''' ExtWithDot. The code is the Orgcodex enum name unless DriverGet returns non-empty text,
    ''' which replaces it. For example, with Orgcodex CMA and no driver, the name is "St CMA" plus
    ''' the extension.
    ''' </summary>
    Public Function FileSt(Optional NormalFlag As Boolean = False) As String
        'used for St.datadb and Orown.datadb
        Dim FileNameBase As String = String.Empty
        ' "StGeorg" is chosen only for the Georg program id, and NormalFlag forces the plain "St"
        ' base even there.
        If ProgInfo.Id <> EnumProgId.Georg Or NormalFlag Then
            FileNameBase = "St"
        Else
            FileNameBase = "StGeorg"
        End If

        Dim IsCMA As Boolean
        ' IsCMA is True only for the CMA code and tells DriverGet which lookup to make.
        Select Case ModInfo.Orgcodex
            Case EnumOrgcodex.CMA : IsCMA = True
        End Select

        Dim Orgcodex As String = ModInfo.Orgcodex.ToString
        Dim Driver As String = DriverGet(IsCMA)
        If Driver <> "" Then Orgcodex = Driver

        FileSt = PathProgFiles & "\" & FileNameBase & " " & Orgcodex & ExtWithDot(EnumExt.datadb)

    End Function

    ''' <summary>
    ''' Uses the same naming scheme as FileSt with a fixed "Org " base. An empty Driver argument
    ''' triggers a DriverGet(False) lookup, and if that is also empty the Orgcodex enum name is
    ''' used.
    ''' </summary>
    Public Function FileOrg(Driver As String) As String
        'used for StGeorg.datadb

        Dim Orgcodex As String = ModInfo.Orgcodex.ToString
        If Driver = "" Then Driver = DriverGet(False)
        If Driver <> "" Then Orgcodex = Driver

        FileOrg = PathProgFiles & "\Org " & Orgcodex & ExtWithDot(EnumExt.datadb)

    End Function

    ''' <summary>
    ''' Returns how many leading characters are shown rather than asked. Text whose Val is non-zero
    ''' (it starts with a number) gets 0 and any other text gets 1. Words longer than three
    ''' characters get 2 when they open with one of the listed letter pairs. For example, "Thank"
    ''' gives 2, "Cat" gives 1 because it is too short, and "Unite" gives 1 because it is excluded.
    ''' </summary>
    Public Function FitbGetPrefixLength(Arg As String) As Integer
        'this is so that the answer word does not include the prefix
        FitbGetPrefixLength = 0
        If Val(Arg) = 0 Then
            FitbGetPrefixLength = 1
            If Arg.Length > 3 Then
                ' The third character is tested on the original casing before uppercasing. Index 2
                ' is always present because the length is above 3.
                Dim StartsWithVowel As Boolean = IsVowel(Arg.Substring(2, 1), "")
                Arg = Arg.ToUpper
                Select Case True
                    ' "CH" counts as a two-letter prefix only when IsVowel accepts the following
                    ' character.
                    Case Arg.StartsWith("CH") And StartsWithVowel : FitbGetPrefixLength = 2
                    Case Arg.StartsWith("EX") Or Arg.StartsWith("KN") Or Arg.StartsWith("PH") Or Arg.StartsWith("PS") Or Arg.StartsWith("SH") Or Arg.StartsWith("TH") Or Arg.StartsWith("TW") Or Arg.StartsWith("WH") : FitbGetPrefixLength = 2
                    ' The exclusion list is compared against the whole uppercased word. "UNITES"
                    ' stays at 1, but a longer form such as "UNITEDLY" would get 2.
                    Case (Arg.StartsWith("UN") And Array.IndexOf({"UNIFY", "UNITE", "UNITED", "UNITES", "UNITING", "UNITY"}, Arg) = -1) : FitbGetPrefixLength = 2
                End Select
            End If
        End If
    End Function

    ''' <summary>
    ''' Returns the index in TextData.Wordxs of the first entry equal to Arg, ignoring case. It
    ''' returns 0 for empty text or when no entry matches, so index 0 serves as "no word".
    ''' </summary>
    Public Function WordWordx(Arg As String) As Integer
        WordWordx = 0
        If Arg <> "" Then
            ' Slot 0 of the shared table is overwritten with a space, so a match there also yields
            ' 0, the same result as not found.
            TextData.Wordxs(0).Word = " "
            Dim ArgFind As Integer = Array.FindIndex(Of StructTextData.StructWordx)(TextData.Wordxs, Function(x) String.Equals(x.Word, Arg, StringComparison.OrdinalIgnoreCase))
            If ArgFind >= 0 Then WordWordx = ArgFind
        End If
    End Function

    ''' <summary>
    ''' Returns True only when the word has a real index (above 0) and ConcordDbread returns a
    ''' non-Nothing result for that word key within the range.
    ''' </summary>
    Public Function WordValid(Range As StructRange, Arg As String) As Boolean
        WordValid = False
        Dim WordxTemp As Integer = WordWordx(Arg)
        If WordxTemp > 0 Then
            Dim ConcordTemp() As StructConcord = ConcordDbread(Range, EnumSearchBy.WordxKey, WordxTemp, "", True)
            If ConcordTemp IsNot Nothing Then WordValid = True
        End If
    End Function

    Public Function RangeFromSettings(RangeFileTypex As EnumSettingsRangeFileType) As StructRange
        ' Each range kind has one row in SettingsRanges, and its columns 0 to 11 map in this fixed
        ' order onto the fields. Reordering the stored columns requires changing this mapping.
        ' ReviewFlag and Refxs are not set here, so they keep their defaults.
        RangeFromSettings = New StructRange With {
            .RangeFileType = SettingsRanges(CInt(RangeFileTypex), 0).Int,
            .Type = SettingsRanges(CInt(RangeFileTypex), 1).Int,
            .Breakdownx = SettingsRanges(CInt(RangeFileTypex), 2).Int,
            .BreakdownxFrom = SettingsRanges(CInt(RangeFileTypex), 3).Int,
            .BreakdownxTo = SettingsRanges(CInt(RangeFileTypex), 4).Int,
            .Chapters = SettingsRanges(CInt(RangeFileTypex), 5).Str,
            .CustomRefxLow = SettingsRanges(CInt(RangeFileTypex), 6).Int,
            .CustomRefxHigh = SettingsRanges(CInt(RangeFileTypex), 7).Int,
            .CustomQuesxLow = SettingsRanges(CInt(RangeFileTypex), 8).Int,
            .CustomQuesxHigh = SettingsRanges(CInt(RangeFileTypex), 9).Int,
            .FilterSelect = SettingsRanges(CInt(RangeFileTypex), 10).Int,
            .XP5Flag = SettingsRanges(CInt(RangeFileTypex), 11).Bool}
    End Function

    ''' <summary>
    ''' Produces a short label for the range. Any exception while reading TextData, such as a
    ''' breakdown index out of bounds, returns "unknown" instead of failing.
    ''' </summary>
    Public Function RangeDescrip(Range As StructRange, RefStyle As EnumRefStyle, TitleFlag As Boolean, AlternateFlag As Boolean) As String
        RangeDescrip = String.Empty
        ' The alternate block or question-number style is honoured only for JBQ and is switched
        ' off for every other organisation.
        If ModInfo.Orgcodex <> EnumOrgcodex.JBQ Then AlternateFlag = False
        Try
            Select Case Range.Type
                Case EnumRangeType.None
                    RangeDescrip = "All"
                Case EnumRangeType.Breakdown
                    If ForceBreakdownMode Then
                        RangeDescrip = TextData.Breakdowns(Range.Breakdownx).Code
                    Else
                        RangeDescrip = BreakdownDescripEdit(TextData.Breakdowns(Range.Breakdownx).Description)
                    End If
                Case EnumRangeType.BreakdownFromTo
                    If ForceBreakdownMode Then
                        RangeDescrip = TextData.Breakdowns(Range.BreakdownxFrom).Code & "-" & TextData.Breakdowns(Range.BreakdownxTo).Code
                    Else
                        RangeDescrip = BreakdownDescripEdit(TextData.Breakdowns(Range.BreakdownxFrom).Description) & " - " & BreakdownDescripEdit(TextData.Breakdowns(Range.BreakdownxTo).Description)
                    End If
                Case EnumRangeType.Chapters
                    ' The count is the number of ";" characters, which matches the number of
                    ' chapters when every entry ends with ";", as in "1;" from RangeSqlInit.
                    Dim ChaptersCount As Integer = IndexOfCount(Range.Chapters, ";")
                    If ForceBreakdownMode Then
                        If ChaptersCount = 1 Then
                            ' Val reads only the leading number, so "7;" selects breakdown 7.
                            RangeDescrip = BreakdownDescripEdit(TextData.Breakdowns(CInt(Val(Range.Chapters))).Description)
                        Else
                            RangeDescrip = ChaptersCount.ToString & " sections"
                        End If
                    Else
                        ' Up to three chapters are named individually; more give a count label
                        ' such as "5 chapters".
                        If ChaptersCount > 3 Then
                            RangeDescrip = ChaptersCount.ToString & " chapters"
                        Else
                            RangeDescrip = RangeDescripChapters(Range.Chapters, RefStyle, TitleFlag, AlternateFlag)
                        End If
                    End If
                Case EnumRangeType.Custom
                    If AlternateFlag Or ForceBreakdownMode Then
                        ' Question bounds are joined with an en dash, for example "#10–25".
                        RangeDescrip = "#" & Range.CustomQuesxLow & "–" & Range.CustomQuesxHigh
                    Else
                        RangeDescrip = RefxFormat(Range.CustomRefxLow, Range.CustomRefxHigh, RefStyle)
                    End If
            End Select
        Catch ex As Exception
            RangeDescrip = "unknown"
        End Try
    End Function

    ''' <summary>
    ''' Joins the chapter numbers from RangeChaptersSplit. The alternate style separates raw numbers
    ''' with " | ", and otherwise entries are joined with commas using either breakdown descriptions
    ''' or ChapterxFormat text.
    ''' </summary>
    Private Function RangeDescripChapters(Chapters As String, RefStyle As EnumRefStyle, TitleFlag As Boolean, AlternateFlag As Boolean) As String
        RangeDescripChapters = String.Empty
        Dim ChaptersArray() As Integer = RangeChaptersSplit(Chapters)
        For CntChapters = 0 To ChaptersArray.GetUpperBound(0)
            Dim ChaptersTemp As String = String.Empty
            If AlternateFlag Then
                If RangeDescripChapters <> "" Then RangeDescripChapters &= " | "
                ChaptersTemp = ChaptersArray(CntChapters).ToString
            Else
                StringAddDelim(RangeDescripChapters, ",")
                If ForceBreakdownMode Then
                    ChaptersTemp = TextData.Breakdowns(ChaptersArray(CntChapters)).Description
                Else
                    ChaptersTemp = ChapterxFormat(ChaptersArray(CntChapters), 0, RefStyle)
                End If
            End If
            ' At the sixth entry (index 5) " etc" is appended instead and the loop stops, so at
            ' most five entries are listed.
            If CntChapters = 5 Then
                RangeDescripChapters &= " etc"
                Exit For
            Else
                RangeDescripChapters &= ChaptersTemp
            End If
        Next
        ' The title is singular or plural based on the split array length, for example "Chapters
        ' 3,4".
        If TitleFlag Then RangeDescripChapters = RangeChaptersTitle(AlternateFlag, ChaptersArray.Length > 1) & " " & RangeDescripChapters
    End Function

    ''' <summary>
    ''' Gives "Block" in the alternate style and "Chapter" otherwise, adding "s" when MultiFlag is
    ''' set.
    ''' </summary>
    Public Function RangeChaptersTitle(AlternateFlag As Boolean, MultiFlag As Boolean) As String
        RangeChaptersTitle = String.Empty
        If AlternateFlag Then
            RangeChaptersTitle = "Block"
        Else
            RangeChaptersTitle = "Chapter"
        End If
        If MultiFlag Then RangeChaptersTitle &= "s"
    End Function

    ''' <summary>
    ''' Turns a ";"-separated chapter string into integers, for example "3;5;" becomes {3,5}. Empty
    ''' input is treated as chapter 1. Non-numeric entries become 0 through Val.
    ''' </summary>
    Public Function RangeChaptersSplit(Chapters As String) As Integer()
        RangeChaptersSplit = Nothing
        If Chapters = "" Then Chapters = "1"
        ' RemoveEmptyEntries drops the empty piece left by a trailing ";". Input made only of ";"
        ' yields a zero-length array because ReDim with upper bound -1 creates an empty array.
        Dim ChaptersList() As String = Chapters.Split(New String() {";"}, StringSplitOptions.RemoveEmptyEntries)
        ReDim RangeChaptersSplit(ChaptersList.GetUpperBound(0))
        For CntChapters = 0 To ChaptersList.GetUpperBound(0)
            RangeChaptersSplit.SetValue(CInt(Val(ChaptersList(CntChapters))), CntChapters)
        Next
    End Function

    ''' <summary>
    ''' Returns a WHERE fragment for the range, or an empty string for the None type.
    ''' </summary>
    Public Function RangeSql(Range As StructRange, Field As String, Optional LowHighFlag As Boolean = False, Optional ChapterFlag As Boolean = False, Optional QuesFlag As Boolean = False) As String
        RangeSql = String.Empty

        ' QuesFlag is honoured for JBQ, and for other organisations only in ForceBreakdownMode.
        If ModInfo.Orgcodex = EnumOrgcodex.JBQ Then
        Else
            If ForceBreakdownMode = False Then QuesFlag = False
        End If

        ' When no field is given, QuesKey is used if QuesFlag is set and QuesRefx otherwise. Every
        ' range type makes the same choice.
        If Field = "" Then
            Select Case Range.Type
                Case EnumRangeType.None
                    If QuesFlag = True Then Field = "QuesKey" Else Field = "QuesRefx"
                Case EnumRangeType.Breakdown
                    If QuesFlag = True Then Field = "QuesKey" Else Field = "QuesRefx"
                Case EnumRangeType.BreakdownFromTo
                    If QuesFlag = True Then Field = "QuesKey" Else Field = "QuesRefx"
                Case EnumRangeType.Chapters
                    If QuesFlag = True Then Field = "QuesKey" Else Field = "QuesRefx"
                Case EnumRangeType.Custom
                    If QuesFlag = True Then Field = "QuesKey" Else Field = "QuesRefx"
            End Select
        End If

        Dim Low As String = String.Empty
        Dim High As String = String.Empty
        ' With LowHighFlag, the suffixes address paired columns such as QuesRefxLow and
        ' QuesRefxHigh, which RangeSqlRefxs checks separately.
        If LowHighFlag Then
            Low = "Low"
            High = "High"
        End If

        Select Case Range.Type
            Case EnumRangeType.None

            Case Else
                ' RangeRefxs always returns at least one entry, so RangeSqlRefxs receives an array
                ' in every non-None case.
                Dim Refxs() As Integer = RangeRefxs(Range, False)
                If Refxs IsNot Nothing Then RangeSql = RangeSqlRefxs(Field, Low, High, Refxs)
                ' The fragment is wrapped unless it both starts with "(" and ends with ")", so it
                ' can be combined with other clauses.
                If RangeSql.StartsWith("(") = False Or RangeSql.EndsWith(")") = False Then RangeSql = SqlParen(RangeSql)
        End Select

    End Function

    ''' <summary>
    ''' For JBQ the chapter text is a comma list that may contain hyphen ranges, and it is first
    ''' rewritten into ";" form, so "1-3,5" becomes "1;2;3;5;". The chapters are then sorted and
    ''' merged into runs, and each run becomes one bounded clause, joined with " Or ".
    ''' </summary>
    Private Function RangeSqlChapters(InRange As StructRange, InChapters As String, Field As String, Low As String, High As String, ChapterFlag As Boolean, QuesFlag As Boolean) As String
        RangeSqlChapters = String.Empty

        If ModInfo.Orgcodex = EnumOrgcodex.JBQ Then
            Dim ChaptersNew As String = String.Empty

            Dim ChaptersList() As String = InChapters.Split(","c)
            For Each Chapters As String In ChaptersList

                If Chapters.Contains("-") Then
                    Dim ChaptersFromTo() As String = Chapters.Split("-"c)
                    Dim ChaptersFrom As Integer = CInt(Val(ChaptersFromTo(0)))
                    Dim ChaptersTo As Integer = CInt(Val(ChaptersFromTo(1)))
                    For CntChapters = ChaptersFrom To ChaptersTo
                        ChaptersNew &= CntChapters.ToString & ";"
                    Next
                Else
                    ChaptersNew &= Val(Chapters) & ";"
                End If

            Next

            InChapters = ChaptersNew
        End If

        RangeSqlChapters = String.Empty

        Dim ChaptersArray() As Integer = RangeChaptersSplit(InChapters)
        ' Sorting is required because the run merge below only compares each chapter with the one
        ' before it.
        Array.Sort(ChaptersArray)   '<——— sort so chapters are ascending
        Dim ChaptersArrayFrom() As Integer = Nothing
        Dim ChaptersArrayTo() As Integer = Nothing
        Dim ChaptersArrayCount As Integer
        For CntChapters = 0 To ChaptersArray.GetUpperBound(0)
            ' In demo mode, chapters above DemoChapterMax are dropped. Since the list is
            ' ascending, every later chapter is dropped as well.
            If DemoMode = False Or (DemoMode And ChaptersArray(CntChapters) <= DemoChapterMax) Then
                ' A chapter one above its predecessor extends the current run, so {2,3,4,7} gives
                ' runs 2–4 and 7–7.
                If CntChapters > 0 AndAlso ChaptersArray(CntChapters) = ChaptersArray(CntChapters - 1) + 1 Then
                    ChaptersArrayTo(ChaptersArrayCount - 1) = ChaptersArray(CntChapters)
                Else
                    ReDim Preserve ChaptersArrayFrom(ChaptersArrayCount)
                    ChaptersArrayFrom(ChaptersArrayCount) = ChaptersArray(CntChapters)
                    ReDim Preserve ChaptersArrayTo(ChaptersArrayCount)
                    ChaptersArrayTo(ChaptersArrayCount) = ChaptersArray(CntChapters)
                    ChaptersArrayCount += 1
                End If
            End If
        Next
        For cntChaptersArray = 0 To ChaptersArrayCount - 1
            If RangeSqlChapters <> "" Then RangeSqlChapters &= " Or "
            Dim ChapterLow As Integer
            Dim ChapterHigh As Integer
            ' With ChapterFlag or QuesFlag the bounds are the chapter numbers themselves.
            ' Otherwise they become the first refx of the run's first chapter and the last refx of
            ' its last chapter.
            If ChapterFlag Or QuesFlag Then
                ChapterLow = ChaptersArrayFrom(cntChaptersArray)
                ChapterHigh = ChaptersArrayTo(cntChaptersArray)
            Else
                ChapterLow = TextData.Chapters(ChaptersArrayFrom(cntChaptersArray)).RefxLow
                ChapterHigh = TextData.Chapters(ChaptersArrayTo(cntChaptersArray)).RefxHigh
            End If
            ' For example, with Field "QuesRefx" and the Low and High suffixes, run 2–4 yields
            ' "(QuesRefxLow>=2 And QuesRefxHigh<=4)".
            RangeSqlChapters &= "(" & Field & Low & ">=" & ChapterLow.ToString & " And " & Field & High & "<=" & ChapterHigh.ToString & ")"
        Next

        If RangeSqlChapters.StartsWith("(") = False Then
            RangeSqlChapters = SqlParen(RangeSqlChapters)
        End If

    End Function

    ''' <summary>
    ''' Works on a sorted copy, so the caller's array order is untouched. It groups consecutive
    ''' refxs into runs and ORs one clause per run.
    ''' </summary>
    Public Function RangeSqlRefxs(Field As String, Low As String, High As String, RefxsIn() As Integer) As String
        'this function takes the supplied refx and creates a sql that combines their from and thrus
        RangeSqlRefxs = String.Empty

        If RefxsIn Is Nothing = False Then

            Dim RefxsTemp(RefxsIn.GetUpperBound(0)) As Integer

            'first make a table of refxs(rules) with no gaps
            Array.Copy(RefxsIn, RefxsTemp, RefxsIn.Length)
            Array.Sort(RefxsTemp)

            Dim RefxLast As Integer = -1
            Dim RefxsFrom As New List(Of Integer)
            Dim RefxsTo As New List(Of Integer)
            For cntRefxsTemp = 0 To RefxsTemp.GetUpperBound(0)
                ' Zero and negative entries are skipped. Because RefxLast starts at -1, the first
                ' positive value always opens a new run.
                If RefxsTemp(cntRefxsTemp) > 0 Then
                    If RefxsTemp(cntRefxsTemp) <> RefxLast + 1 Then
                        RefxsFrom.Add(RefxsTemp(cntRefxsTemp))
                        RefxsTo.Add(RefxsTemp(cntRefxsTemp))
                    Else
                        RefxsTo(RefxsTo.Count - 1) = RefxsTemp(cntRefxsTemp)
                    End If
                    RefxLast = RefxsTemp(cntRefxsTemp)
                End If
            Next

            For Cntx = 0 To RefxsFrom.Count - 1
                ' For example, {5,1,2,3,9} sorts to {1,2,3,5,9} and gives runs 1–3, 5–5 and 9–9,
                ' each written as "(Field>=a And Field<=b)" on the Low column.
                RangeSqlRefxs = SqlOr(RangeSqlRefxs, SqlParen(Field & Low & ">=" & RefxsFrom(Cntx).ToString & " And " & Field & Low & "<=" & RefxsTo(Cntx).ToString))
            Next

            ' More than one "(" means several runs, so the whole OR chain is wrapped before any
            ' AND is added.
            If IndexOfCount(RangeSqlRefxs, "(") > 1 Then RangeSqlRefxs = SqlParen(RangeSqlRefxs)

            ' When distinct Low and High suffixes are given, a copy of the clause with every
            ' occurrence of the Low text replaced by the High text is ANDed on. Both columns must
            ' then fall inside the runs. The field name itself must not contain the Low text, or
            ' it would be rewritten too.
            If Low <> "" And High <> "" And Low <> High Then
                Dim RangeSqlGroupHigh As String = StringReplaceAll(RangeSqlRefxs, Low, High)
                RangeSqlRefxs = SqlAnd(RangeSqlRefxs, RangeSqlGroupHigh)
                RangeSqlRefxs = SqlParen(RangeSqlRefxs)
            End If

        End If

    End Function

    ''' <summary>
    ''' Gives a default range of breakdown 0, which RangeRefxIn and RangeChapterxs treat as the
    ''' whole text. The chapter and custom fields are prefilled with 1 so that switching type has
    ''' valid values.
    ''' </summary>
    Public Function RangeSqlInit() As StructRange
        RangeSqlInit = New StructRange With {
            .Type = EnumRangeType.Breakdown,
            .Breakdownx = 0,
            .Chapters = "1;",
            .CustomRefxLow = 1,
            .CustomRefxHigh = 1}
    End Function

    ''' <summary>
    ''' Expands a range into refxs, then removes duplicates, applies the filter selection and the
    ''' demo chapter limit. The None type is handled as a custom range from 1 to the last index of
    ''' TextData.Verses, leaving index 0 out.
    ''' </summary>
    Public Function RangeRefxs(Range As StructRange, ConsecAll As Boolean) As Integer()
        If Range.Type = EnumRangeType.None Then
            Range.Type = EnumRangeType.Custom
            Range.CustomRefxLow = 1
            Range.CustomRefxHigh = TextData.Verses.GetUpperBound(0)
        End If

        Dim RefxsTemp As New List(Of Integer)
        Select Case Range.Type
            Case EnumRangeType.Breakdown, EnumRangeType.BreakdownFromTo
                Dim BreakdownxList As New List(Of Integer)
                Select Case Range.Type
                    Case EnumRangeType.Breakdown : BreakdownxList.Add(Range.Breakdownx)
                    Case EnumRangeType.BreakdownFromTo
                        ' In ForceBreakdownMode, breakdowns whose code starts with "SEC" (any
                        ' case) are left out. Otherwise BBB keeps only codes starting with "SEG",
                        ' and other organisations take every breakdown from From to To.
                        If ForceBreakdownMode Then
                            For CntBreakdownx = Range.BreakdownxFrom To Range.BreakdownxTo
                                If TextData.Breakdowns(CntBreakdownx).Code.ToUpper.StartsWith("SEC") = False Then
                                    BreakdownxList.Add(CntBreakdownx)
                                End If
                            Next
                        Else
                            Select Case ModInfo.Orgcodex
                                Case EnumOrgcodex.BBB
                                    For CntBreakdownx = Range.BreakdownxFrom To Range.BreakdownxTo
                                        If TextData.Breakdowns(CntBreakdownx).Code.ToUpper.StartsWith("SEG") Then
                                            BreakdownxList.Add(CntBreakdownx)
                                        End If
                                    Next
                                Case Else
                                    For CntBreakdownx = Range.BreakdownxFrom To Range.BreakdownxTo
                                        BreakdownxList.Add(CntBreakdownx)
                                    Next
                            End Select
                        End If
                End Select
                For Each Breakdownx In BreakdownxList
                    ' Breakdown indexes beyond the table are ignored instead of raising an error.
                    If Breakdownx <= TextData.Breakdowns.GetUpperBound(0) Then
                        RefxsTemp.AddRange(TextData.Breakdowns(Breakdownx).Refxs)
                    End If
                Next
            Case EnumRangeType.Chapters
                ' RangeChapterxs has already applied the demo limits, and each chapter contributes
                ' every refx from its RefxLow to its RefxHigh inclusive.
                Dim ChapterxsTemp() As Integer = RangeChapterxs(Range)
                If ChapterxsTemp IsNot Nothing Then
                    For Each ChapterxTemp In ChapterxsTemp
                        For CntRefxsTemp = TextData.Chapters(ChapterxTemp).RefxLow To TextData.Chapters(ChapterxTemp).RefxHigh
                            RefxsTemp.Add(CntRefxsTemp)
                        Next
                    Next
                End If
            Case EnumRangeType.Custom
                If ForceBreakdownMode Then
                    ' A low bound of 0 means all questions, from 1 to the length of
                    ' ForceBreakdownModeUniqueVerses. Question numbers are 1-based, hence the "-
                    ' 1" when indexing the array.
                    If Range.CustomQuesxLow = 0 Then
                        Range.CustomQuesxLow = 1
                        Range.CustomQuesxHigh = ForceBreakdownModeUniqueVerses.Length
                    End If
                    For CntQuesx = Range.CustomQuesxLow To Range.CustomQuesxHigh
                        RefxsTemp.Add(ForceBreakdownModeUniqueVerses(CntQuesx - 1).Key)
                    Next
                Else
                    For CntRefxsTemp = Range.CustomRefxLow To Range.CustomRefxHigh
                        RefxsTemp.Add(CntRefxsTemp)
                    Next
                End If
            Case EnumRangeType.Refxs
                RefxsTemp.AddRange(Range.Refxs)
        End Select

        Dim Refxs As New List(Of Integer)
        ' First-seen order is kept. List.Contains is a linear scan, so this step grows
        ' quadratically with the range size.
        For Each RefxTemp In RefxsTemp
            If Not Refxs.Contains(RefxTemp) Then
                If RangeFilterSelectValid(Range.FilterSelect, RefxTemp, ConsecAll) Then
                    ' In demo mode, only verses whose ChapterKey is at most DemoChapterMax are
                    ' kept.
                    If DemoMode = False OrElse DemoMode AndAlso TextData.Verses(RefxTemp).ChapterKey <= DemoChapterMax Then
                        Refxs.Add(RefxTemp)
                    End If
                End If
            End If
        Next

        RangeRefxs = Nothing
        ' An empty result is replaced by {1}, so callers always receive at least one refx and
        ' never Nothing.
        If Refxs.Count = 0 Then Refxs.Add(1)
        RangeRefxs = Refxs.ToArray

    End Function

    ''' <summary>
    ''' Tests one refx against the range using largely the same per-type rules as RangeRefxs, but
    ''' without expanding the list. Any case that never assigns the result returns False.
    ''' </summary>
    Public Function RangeRefxIn(Range As StructRange, Refx As Integer, CheckReview As Boolean, ConsecAll As Boolean) As Boolean

        Select Case Range.Type
            Case EnumRangeType.None

                RangeRefxIn = True

            Case EnumRangeType.Breakdown
                ' Breakdown 0, or any breakdown in ForceBreakdownMode, accepts every refx, subject
                ' to the filter at the end.
                If ForceBreakdownMode Or Range.Breakdownx = 0 Then
                    RangeRefxIn = True
                Else
                    If TextData.Breakdowns(Range.Breakdownx).Refxs.Contains(Refx) = True Then RangeRefxIn = True
                End If

            Case EnumRangeType.BreakdownFromTo
                For CntBreakdownx = Range.BreakdownxFrom To Range.BreakdownxTo
                    Dim CodeUpper As String = TextData.Breakdowns(CntBreakdownx).Code.ToUpper
                    ' Applies the same selection rule as RangeRefxs: skip "SEC" codes in
                    ' ForceBreakdownMode, otherwise keep only "SEG" codes for BBB and all codes
                    ' for others. The loop stops at the first breakdown that holds the refx.
                    If If(ForceBreakdownMode, CodeUpper.StartsWith("SEC") = False, ModInfo.Orgcodex <> EnumOrgcodex.BBB OrElse CodeUpper.StartsWith("SEG")) Then
                        If TextData.Breakdowns(CntBreakdownx).Refxs.Contains(Refx) Then RangeRefxIn = True : Exit For
                    End If
                Next

            Case EnumRangeType.Chapters
                If ForceBreakdownMode Then
                    ' In ForceBreakdownMode the chapter entries are breakdown indexes, not chapter
                    ' numbers.
                    Dim ChaptersList() As String = Range.Chapters.Split(New String() {";"}, StringSplitOptions.RemoveEmptyEntries)
                    For Each Chapters As String In ChaptersList
                        Dim Chapter As Integer = CInt(Val(Chapters))
                        If TextData.Breakdowns(Chapter).Refxs.Contains(Refx) = True Then
                            RangeRefxIn = True
                            Exit For
                        End If
                    Next
                Else
                    Dim ChapterxTemp As Integer = TextData.Verses(Refx).ChapterKey
                    RangeRefxIn = RangeChaptersIn(Range.Chapters, ChapterxTemp)
                    ' In review, any chapter before the first listed one is also accepted. With
                    ' Chapters "4;6;", Val gives 4, so chapters 1 to 3 also pass.
                    If CheckReview = True And Range.ReviewFlag = True And ChapterxTemp < Val(Range.Chapters) Then RangeRefxIn = True
                End If

            Case EnumRangeType.Custom
                If ForceBreakdownMode Then
                    ' In ForceBreakdownMode, the verse's _Locator is compared with the
                    ' question-number bounds instead of the refx.
                    If TextData.Verses(Refx)._Locator >= Range.CustomQuesxLow And TextData.Verses(Refx)._Locator <= Range.CustomQuesxHigh Then RangeRefxIn = True
                Else
                    Dim RangeLow As Integer = Range.CustomRefxLow
                    ' Review widens the lower bound to 1, so every earlier refx also counts.
                    If CheckReview = True And Range.ReviewFlag = True Then RangeLow = 1
                    RangeRefxIn = Refx >= RangeLow And Refx <= Range.CustomRefxHigh
                End If

            Case EnumRangeType.Refxs
                If Range.Refxs Is Nothing Then
                    RangeRefxIn = False
                Else
                    RangeRefxIn = Array.IndexOf(Range.Refxs, Refx) >= 0
                End If
        End Select

        ' The filter selection is checked last and can reject a refx that any case above accepted,
        ' including the None type.
        If RangeFilterSelectValid(Range.FilterSelect, Refx, ConsecAll) = False Then RangeRefxIn = False

    End Function

    ''' <summary>
    ''' Returns through the ByRef arguments the smallest and largest refx of the range, using the
    ''' consecutive-all filter mode. Because RangeRefxs never returns an empty array, both outputs
    ''' are always assigned.
    ''' </summary>
    Public Sub RangeRefxLowHigh(Range As StructRange, ByRef RefxLow As Integer, ByRef RefxHigh As Integer)
        Dim Refxs() As Integer = RangeRefxs(Range, True)
        If Refxs IsNot Nothing Then
            ' After sorting, these are the lowest and highest entries.
            Array.Sort(Refxs)
            RefxLow = Refxs(0)
            RefxHigh = Refxs(Refxs.Length - 1)
        End If
    End Sub

    ''' <summary>
    ''' Wrapping both the list and the number in ";" makes the match exact, so chapter 1 does not
    ''' match "11;12;". The match is textual, so an entry such as "02" does not match chapter 2.
    ''' Empty text returns False.
    ''' </summary>
    Public Function RangeChaptersIn(Chapters As String, Chapterx As Integer) As Boolean
        If Chapters <> "" Then
            If (";" & Chapters & ";").Contains(";" & Chapterx.ToString & ";") Then
                RangeChaptersIn = True
            End If
        End If
    End Function

    ''' <summary>
    ''' Counts the chapters left after RangeChapterxs applies the demo limits. It returns 0 when
    ''' none remain.
    ''' </summary>
    Public Function RangeChaptersMax(Range As StructRange) As Integer
        Dim ChapterxsTemp() As Integer = RangeChapterxs(Range)
        If ChapterxsTemp IsNot Nothing Then
            RangeChaptersMax = ChapterxsTemp.Length
        End If
    End Function

    ''' <summary>
    ''' Collects the distinct positive Blockx values, in first-seen order, of breakdowns whose first
    ''' refx lies in the range. Review and consecutive-all are not applied. Each breakdown
    ''' considered must have at least one refx.
    ''' </summary>
    Public Function RangeBlockxs(Range As StructRange) As List(Of Integer)
        RangeBlockxs = New List(Of Integer)
        For Each Breakdown In TextData.Breakdowns
            If Breakdown.Blockx > 0 Then
                If RangeRefxIn(Range, Breakdown.Refxs(0), False, False) Then
                    If RangeBlockxs.Contains(Breakdown.Blockx) = False Then
                        RangeBlockxs.Add(Breakdown.Blockx)
                    End If
                End If
            End If
        Next
    End Function

    ''' <summary>
    ''' Maps a range to chapter numbers, then applies the demo limits. It returns Nothing when
    ''' nothing is left. The None type is treated as breakdown 0, which means every chapter from 1
    ''' to the last index of TextData.Chapters.
    ''' </summary>
    Public Function RangeChapterxs(Range As StructRange) As Integer()
        Dim Chapterxs As New List(Of Integer)
        If Range.Type = EnumRangeType.None Then
            Range.Type = EnumRangeType.Breakdown : Range.Breakdownx = 0
        End If
        Select Case Range.Type
            Case EnumRangeType.Breakdown
                If Range.Breakdownx = 0 Then
                    For Cntx = 1 To TextData.Chapters.GetUpperBound(0)
                        Chapterxs.Add(Cntx)
                    Next
                Else
                    ' ChapterxLast starts at 0, and a chapter is added whenever it differs from
                    ' the previous verse's chapter. A chapter that reappears after another one is
                    ' added again.
                    Dim ChapterxLast As Integer
                    For Each Refx In TextData.Breakdowns(Range.Breakdownx).Refxs
                        Dim Chapterx As Integer = TextData.Verses(Refx).ChapterKey
                        If Chapterx <> ChapterxLast Then
                            Chapterxs.Add(Chapterx)
                            ChapterxLast = Chapterx
                        End If
                    Next
                End If
            Case EnumRangeType.BreakdownFromTo
                Dim Refxs As New List(Of Integer)
                For cntBreakdownx = Range.BreakdownxFrom To Range.BreakdownxTo
                    For Each Refx In TextData.Breakdowns(cntBreakdownx).Refxs
                        If Refxs.Contains(Refx) = False Then Refxs.Add(Refx)
                    Next
                Next
                ' Refxs gathered from several breakdowns are deduplicated and sorted first, so
                ' each chapter appears once when refx order follows chapter order.
                Refxs.Sort()
                Dim ChapterxLast As Integer
                For Each Refx In Refxs
                    Dim Chapterx As Integer = TextData.Verses(Refx).ChapterKey
                    If Chapterx <> ChapterxLast Then
                        ChapterxLast = Chapterx
                        Chapterxs.Add(Chapterx)
                    End If
                Next
            Case EnumRangeType.Chapters
                ' Entries are taken as written, without sorting or removing duplicates.
                Chapterxs.AddRange(RangeChaptersSplit(Range.Chapters))
            Case EnumRangeType.Custom
                For Cntx2 = Range.CustomRefxLow To Range.CustomRefxHigh
                    Dim ChapterTemp As Integer = TextData.Verses(Cntx2).ChapterKey
                    If Chapterxs.Contains(ChapterTemp) = False Then Chapterxs.Add(ChapterTemp)
                Next
            Case EnumRangeType.Refxs
                For Each Refx In Range.Refxs
                    Dim ChapterTemp As Integer = TextData.Verses(Refx).ChapterKey
                    If Chapterxs.Contains(ChapterTemp) = False Then Chapterxs.Add(ChapterTemp)
                Next
        End Select

        RangeChapterxs = Nothing
        If Chapterxs.Count > 0 Then
            Dim ChapterxsNew As New List(Of Integer)
            ' A demo run with XP5Flag keeps only the first chapter, whatever DemoChapterMax is.
            If DemoMode And Range.XP5Flag Then
                ChapterxsNew.Add(Chapterxs(0))
            Else
                For Each Chapterx In Chapterxs
                    If DemoMode = False OrElse (DemoMode AndAlso Chapterx <= DemoChapterMax) Then
                        ChapterxsNew.Add(Chapterx)
                    End If
                Next
            End If
            If ChapterxsNew.Count > 0 Then RangeChapterxs = ChapterxsNew.ToArray
        End If

    End Function

    ''' <summary>
    ''' Returns True when the filtered refx count equals the last index of TextData.Verses. Since
    ''' RangeRefxs removes duplicates and never uses index 0, this means every verse from 1 upward
    ''' is included.
    ''' </summary>
    Public Function RangeWholeText(Range As StructRange) As Boolean
        Dim Refxs() As Integer = RangeRefxs(Range, True)
        If Refxs IsNot Nothing Then
            If Refxs.Length = TextData.Verses.GetUpperBound(0) Then RangeWholeText = True
        End If
    End Function

    ''' <summary>
    ''' Labels a filter according to ModInfo.Orgcodex. Club300 has text only for CMA and is empty
    ''' for every other organisation.
    ''' </summary>
    Public Function RangeFilterDescrip(RangeFilter As EnumRangeFilter) As String
        RangeFilterDescrip = String.Empty
        Select Case RangeFilter
            Case EnumRangeFilter.Memory
                Select Case ModInfo.Orgcodex

                    Case EnumOrgcodex.CMA : RangeFilterDescrip = "Club150 only"
                    Case EnumOrgcodex.Donjey, EnumOrgcodex.JBQ : RangeFilterDescrip = "Singles"
                    Case Else : RangeFilterDescrip = VerbiageForMemoryVerse()
                End Select
            Case EnumRangeFilter.Club300
                Select Case ModInfo.Orgcodex
                    Case EnumOrgcodex.CMA : RangeFilterDescrip = "Club300 only"
                End Select
        End Select
    End Function

    ''' <summary>
    ''' The word "Verses" or "Questions" follows the TempOrgcodex argument, while the Memory and
    ''' multiple-verse labels follow ModInfo.Orgcodex.
    ''' </summary>
    Public Function RangeFilterSelectDescrip(TempOrgcodex As EnumOrgcodex, RangeFilterSelect As EnumRangeFilterSelect) As String
        RangeFilterSelectDescrip = String.Empty
        Dim TermVerses As String = "Verses"
        Select Case TempOrgcodex
            Case EnumOrgcodex.JBQ : TermVerses = "Questions"
        End Select
        Select Case RangeFilterSelect
            Case EnumRangeFilterSelect.AllVerses : RangeFilterSelectDescrip = "All " & TermVerses
            Case EnumRangeFilterSelect.MemoryAny : RangeFilterSelectDescrip = "All " & VerbiageForMemoryVerse()
            Case EnumRangeFilterSelect.Memory : RangeFilterSelectDescrip = RangeFilterDescrip(EnumRangeFilter.Memory)
            Case EnumRangeFilterSelect.Club300 : RangeFilterSelectDescrip = RangeFilterDescrip(EnumRangeFilter.Club300)
            Case EnumRangeFilterSelect.MemoryMulti
                Select Case ModInfo.Orgcodex
                    Case EnumOrgcodex.Donjey, EnumOrgcodex.JBQ : RangeFilterSelectDescrip = "Multiples"
                    Case Else : RangeFilterSelectDescrip = "Multi Verse"
                End Select
            Case EnumRangeFilterSelect.MemoryNon : RangeFilterSelectDescrip = "Non-" & VerbiageForMemoryVerse()
            Case EnumRangeFilterSelect.MemoryNonLevel1 : RangeFilterSelectDescrip = "Non-" & VerbiageForMemoryVerse() & " Level1"
            Case EnumRangeFilterSelect.MemoryNonLevel2 : RangeFilterSelectDescrip = "Non-" & VerbiageForMemoryVerse() & " Level2"
            Case EnumRangeFilterSelect.My0, EnumRangeFilterSelect.My1, EnumRangeFilterSelect.My2, EnumRangeFilterSelect.My3
                ' Takes the last character of the enum name and adds 1, with no space after the
                ' term. For example, My2 gives "MyVerses3", and My0 under JBQ gives
                ' "MyQuestions1".
                RangeFilterSelectDescrip = "My" & TermVerses & (Val(RangeFilterSelect.ToString.Substring(RangeFilterSelect.ToString.Length - 1)) + 1).ToString
        End Select
    End Function

End Module
