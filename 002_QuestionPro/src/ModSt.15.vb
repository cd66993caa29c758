' Reads study data from SQLite databases into arrays and formats some of it for display. The
' keyword and two-word readers query the file W.FileSt. The commentary, discussion and Sq readers
' open separate data files named through FileWithOrgcode. Each reader builds a WHERE clause from
' the Range with RangeSql, opens a connection and a reader, and fills an array sized from the Rows
' count passed through X.SQLiteDr. It then trims the array and closes and disposes the reader
' before the connection. The other helpers build markup for question and answer text, cut a window
' of verse text around a word by measured pixel width, map keys to blocks and look up number
' words. All of them read the shared TextData arrays (Wordxs, Verses, Blocks), so those must be
' loaded first.
Imports System.Data.SQLite
Imports A = QuestionPro.ModCommon
Imports S = QuestionPro.ModSettings
Imports W = QuestionPro.ModSt
Imports X = QuestionPro.ModSql


Partial Module ModSt


    ''' <summary>
    ''' Builds one entry per run of consecutive joined rows with the same word key, and collects
    ''' every occurrence of that word as a location. It returns Nothing when no row matches. The
    ''' query's sort order is what lets each word arrive as a contiguous run, so changing the ORDER
    ''' BY changes how entries are grouped.
    ''' </summary>
    Public Function KeywordDbread(Range As StructRange, Listid As EnumListid, KeywordOccursLimit As Integer, Key As Integer, BreakOnMultipleRefs As Boolean, SortOrder As EnumSortOrder) As StructEntry()

        ' reads Wordx/Concord where:
        ' Listid specifies the Keyword Listid(s) to retrieve if KeywordOccursLimit is greater than 0, further filters by KeywordOccurs <= KeywordOccursLimit
        ' or Key is a single Wordx.Key; Range is the scope
        ' returned array presorted by Wordx.Word, Concord.Refx, Concord.Wpos

        Dim Sql As String = ""
        ' A positive Key selects that one word and ignores Range, Listid and KeywordOccursLimit
        ' entirely.
        If Key > 0 Then
            Sql = SqlAnd(Sql, "WordxKey=" & Key.ToString)
        Else
            Sql = SqlAnd(Sql, RangeSql(Range, S.SettingsFileprefixConcord & "Refx"))
            Dim WhereSub As String = ""
            Dim KeywordLow As Integer
            ' Any Listid not listed here leaves KeywordLow at its default of 0, which falls into
            ' the all-keywords case below.
            Select Case Listid
                Case EnumListid.Keywords
                    KeywordLow = 0
                Case EnumListid.Keywords1, EnumListid.Keywords1Heading
                    KeywordLow = 1
                Case EnumListid.Keywords2
                    KeywordLow = 2
                Case EnumListid.Keywords3
                    KeywordLow = 3
                Case EnumListid.Keywords4
                    KeywordLow = 4
            End Select
            Select Case KeywordLow
                Case 0 '  Keywords; all
                    ' Selects every word whose Keyword column is between 1 and
                    ' KeywordOccursHiliteLimit inclusive. For example, with a limit of 4, the
                    ' values 1 through 4 qualify.
                    WhereSub = S.SettingsFileprefixWordx & "Keyword>0 AND " & S.SettingsFileprefixWordx & "Keyword<=" & ModSt.KeywordOccursHiliteLimit.ToString
                Case 1 To 4 '  Keyword1 to Keyword4
                    WhereSub = S.SettingsFileprefixWordx & "Keyword=" & KeywordLow.ToString
            End Select
            Sql = SqlAnd(Sql, WhereSub)
            ' Adds a second upper bound on the same Keyword column, so the tighter bound wins. For
            ' example, Keywords3 with a limit of 2 produces Keyword=3 AND Keyword<=2, which
            ' matches nothing.
            If KeywordOccursLimit > 0 Then
                Sql = SqlAnd(Sql, S.SettingsFileprefixWordx & "Keyword<=" & KeywordOccursLimit.ToString)
            End If
        End If

        Dim SQLiteConn As SQLiteConnection = X.SQLiteConn(W.FileSt)
        Dim Rows As Integer = -1
        ' The inner join pairs each concordance row with its word row. Ordering by word, then
        ' Refx, then word position groups each word's rows together and puts its latest occurrence
        ' last.
        Dim SQLiteDr As SQLiteDataReader = X.SQLiteDr(SQLiteConn, "SELECT * FROM " & S.SettingsFileprefixWordx & " INNER JOIN " & S.SettingsFileprefixConcord & " ON " & S.SettingsFileprefixWordx & "Key=" & S.SettingsFileprefixConcord & "WordxKey " & "WHERE " & Sql & " ORDER BY " & S.SettingsFileprefixWordx & "Word, " & S.SettingsFileprefixConcord & "Refx, " & S.SettingsFileprefixConcord & S.SettingsFileWposLabel, Rows)

        Dim Keywords() As StructEntry = Nothing

        If SQLiteDr.HasRows Then

            ' Both arrays are sized for the worst case of one entry per row. KeywordxEntryEntrx
            ' counts the entries actually started and is trimmed to later.
            Keywords = New StructEntry(Rows - 1) {}
            Dim KeywordXWordxKey As Integer
            Dim KeywordxEntryEntrx As Integer
            Dim Locations(Rows - 1) As List(Of StructLocation)

            While SQLiteDr.Read

                Dim Refx As Integer = SqlGetValueInt(SQLiteDr, S.SettingsFileprefixConcord & "Refx")
                Dim Wpos As Integer = SqlGetValueInt(SQLiteDr, S.SettingsFileprefixConcord & S.SettingsFileWposLabel)
                Dim Wordx As Integer = SqlGetValueInt(SQLiteDr, S.SettingsFileprefixConcord & S.SettingsFileprefixWordx & "Key")
                Dim KeywordOccurs As Integer = TextData.Wordxs(Wordx).Occurs
                Dim Listed As Boolean = True
                If Listed Then
                    ' A new entry begins whenever the word key changes. With BreakOnMultipleRefs,
                    ' every row starts its own entry, so a word found in three verses yields three
                    ' entries holding one location each.
                    If KeywordXWordxKey <> Wordx Or BreakOnMultipleRefs Then ' Wordx has changed
                        KeywordXWordxKey = Wordx
                        With Keywords(KeywordxEntryEntrx) ' initialize
                            .Random = RandomGet(1, -1)
                            .WordxKey = Wordx
                            .Text = TextData.Wordxs(.WordxKey).Word
                            ' Occurs comes from the database Keyword column, while Listid comes
                            ' from the in-memory TextData word table.
                            .Occurs = SqlGetValueInt(SQLiteDr, S.SettingsFileprefixWordx & "Keyword")
                            .Listid = TextData.Wordxs(Wordx).Keyword
                            .Refxs = New List(Of Integer)
                        End With
                        Locations(KeywordxEntryEntrx) = New List(Of StructLocation)
                        ' After this increment, KeywordxEntryEntrx - 1 is the index of the entry
                        ' that the current row belongs to.
                        KeywordxEntryEntrx += 1
                    End If
                    Dim LocationX As New StructLocation
                    With LocationX
                        .Refx = Refx
                        .Wpos = Wpos
                        ' Each concordance row marks a single word, so the location length is
                        ' always 1.
                        .Wlen = 1
                        If ForceBreakdownMode Then
                            .Locator = TextData.Verses(.Refx)._Locator
                        End If
                    End With
                    Locations(KeywordxEntryEntrx - 1).Add(LocationX)
                    With Keywords(KeywordxEntryEntrx - 1)
                        ' Refxs keeps each verse only once, even when the word occurs several
                        ' times in it.
                        If Not .Refxs.Contains(Refx) Then
                            .Refxs.Add(Refx)
                        End If
                        ' Rows within a word arrive in Refx and position order, so after the loop
                        ' these fields hold the entry's last occurrence.
                        .ChronoHighRefx = Refx
                        .ChronoHighWpos = Wpos
                    End With
                End If
            End While

            If KeywordxEntryEntrx > 0 Then
                ' Only Keywords is trimmed; Locations keeps its full size, and just the first
                ' KeywordxEntryEntrx lists are copied across.
                ReDim Preserve Keywords(KeywordxEntryEntrx - 1)
                For I As Integer = 0 To Keywords.Length - 1
                    Keywords(I).Locations = Locations(I).ToArray
                Next
                ' Random order skips sorting and leaves the query's word order; every entry has
                ' still been given a Random value.
                If SortOrder <> EnumSortOrder.Random Then
                    Array.Sort(Keywords, New IComparerSortEntry(SortOrder))
                End If
            End If
        End If

        SQLiteDr.Close()
        SQLiteDr.Dispose()
        SQLiteConn.Close()
        SQLiteConn.Dispose()

        Return Keywords

    End Function

    ''' <summary>
    ''' Returns the other occurrences of a word outside verse Refx, or Nothing when there are none.
    ''' With UniqueOnly, it keeps only the first location that ConcordDbread yields for each verse.
    ''' For example, if the word occurs in verses 5, 5 and 7 and Refx is 7, UniqueOnly gives one
    ''' location in verse 5; otherwise it gives two.
    ''' </summary>
    Public Function KeywordCrossRefs(WordxKey As Integer, Refx As Integer, UniqueOnly As Boolean) As StructLocation()

        Dim Locations() As StructLocation = Nothing

        Dim ConcordEntries() As StructConcord = ConcordDbread(Nothing, EnumSearchBy.WordxKey, WordxKey)
        If ConcordEntries IsNot Nothing Then
            Dim Locs As New List(Of StructLocation)
            Dim Refxs As New List(Of Integer)
            For Each ConcordEntry As StructConcord In ConcordEntries
                ' The current verse is always excluded. Refxs records every verse added, so the
                ' duplicate check only matters when UniqueOnly is set.
                If ConcordEntry.Location.Refx <> Refx And (Not UniqueOnly Or Not Refxs.Contains(ConcordEntry.Location.Refx)) Then
                    Locs.Add(ConcordEntry.Location)
                    Refxs.Add(ConcordEntry.Location.Refx)
                End If
            Next
            If Locs.Count > 0 Then
                Locations = Locs.ToArray
            End If
        End If

        Return Locations

    End Function

    ''' <summary>
    ''' Returns one entry per matching row of the two-word table, with the lead word's text as the
    ''' entry text. It returns Nothing when no row matches.
    ''' </summary>
    Public Function TwowordDbread(Range As StructRange, Listids() As EnumListid, Leadx As Integer, Targx As Integer, SortOrder As EnumSortOrder) As StructEntry()

        ' reads and returns Twoword entries where:
        ' within Range
        ' any one of Listids; if -1 then all Listids
        ' and Lead and Targ

        ' do where clause
        Dim Sql As String = ""
        If Listids IsNot Nothing Then
            Dim WhereSub As String = ""
            ' Each positive Listid adds an OR term. Values of 0 or below are skipped, so a list
            ' made only of such values adds no Listid term.
            For Each EnumListid As EnumListid In Listids
                If EnumListid > 0 Then
                    Sql = SqlOr(Sql, S.SettingsFileprefixTwoword & "Listid=" & CInt(EnumListid))
                End If
            Next
            Sql = SqlAnd(Sql, WhereSub)
        End If
        ' Targx = -1 filters on the lead word alone, any other Targx also requires that target,
        ' and a Leadx of 0 or below adds no word filter.
        If Leadx > 0 And Targx = -1 Then ' single word
            Sql = SqlAnd(Sql, S.SettingsFileprefixTwoword & "Leadx=" & Leadx.ToString)
        ElseIf Leadx > 0 Then ' two words
            Sql = SqlAnd(Sql, S.SettingsFileprefixTwoword & "Leadx=" & Leadx.ToString & " AND " & S.SettingsFileprefixTwoword & "Targx=" & Targx.ToString)
        End If
        Dim WhereConcord As String = SqlWhere(RangeSql(Range, S.SettingsFileprefixConcord & "Refx"))
        ' The subquery lists every word key that occurs in the concordance within Range. Lead and
        ' target must each occur somewhere in the Range, though not necessarily in the same verse.
        Dim WhereSubA As String = "(SELECT " & S.SettingsFileprefixConcord & "WordxKey FROM " & S.SettingsFileprefixConcord & WhereConcord & " GROUP BY " & S.SettingsFileprefixConcord & "WordxKey)"
        Sql = SqlAnd(Sql, S.SettingsFileprefixTwoword & "Leadx IN " & WhereSubA & " AND " & S.SettingsFileprefixTwoword & "Targx IN " & WhereSubA)

        ' open connection
        Dim SQLiteDr As SQLiteDataReader
        Dim SQLiteConn As SQLiteConnection = X.SQLiteConn(W.FileSt)
        Dim Rows As Integer = -1
        ' There is no ORDER BY, so with Random order the rows stay in whatever order SQLite
        ' returns them.
        SQLiteDr = X.SQLiteDr(SQLiteConn, "SELECT * FROM " & S.SettingsFileprefixTwoword & " WHERE " & Sql, Rows)

        ' read entries
        Dim Twowords() As StructEntry = Nothing
        If SQLiteDr.HasRows Then
            Dim I As Integer
            ' Every row read is kept, so the array is filled to Rows entries and needs no
            ' trimming.
            Twowords = New StructEntry(Rows - 1) {}
            Do While SQLiteDr.Read
                With Twowords(I)
                    ' Locations is preallocated with KeywordOccursHiliteLimit empty slots; this
                    ' method does not fill them.
                    ReDim .Locations(KeywordOccursHiliteLimit - 1)
                    .Listid = SqlGetValueInt(SQLiteDr, S.SettingsFileprefixTwoword & "Listid")
                    ' WordxKey holds the lead word and XWordxKey holds the target word.
                    .WordxKey = SqlGetValueInt(SQLiteDr, S.SettingsFileprefixTwoword & "Leadx")
                    .XWordxKey = SqlGetValueInt(SQLiteDr, S.SettingsFileprefixTwoword & "Targx")
                    .Random = RandomGet(1, -1)
                    .Text = TextData.Wordxs(.WordxKey).Word
                End With
                I += 1
            Loop
            Select Case SortOrder
                Case EnumSortOrder.Random
                Case Else
                    Array.Sort(Twowords, New IComparerSortEntry(SortOrder))
            End Select
        End If

        ' close connection
        SQLiteDr.Close()
        SQLiteDr.Dispose()
        SQLiteConn.Close()
        SQLiteConn.Dispose()

        ' done
        Return Twowords

    End Function

    ''' <summary>
    ''' Opens the commentary file, filters rows by RefxLow within Range, and keeps the rows that
    ''' pass the three category flags, in key order.
    ''' </summary>
    Public Function CommentaryDbread(Range As StructRange, Outline As Boolean, Comments As Boolean, Noverse As Boolean) As StructCommentary()

        ' read Commentary items within Range
        ' return Items or Nothing if none found
        ' sorted by Commentary.Key

        Dim Commentaries() As StructCommentary = Nothing

        Dim Sql As String = RangeSql(Range, S.SettingsFileprefixCommentary & "RefxLow")

        Dim SQLiteConn As SQLiteConnection = X.SQLiteConn(PathProgFiles & "\" & FileWithOrgcode("Commentary") & ExtWithDot(A.EnumExt.datadb))
        Dim Rows As Integer = -1
        Dim SQLiteDr As SQLiteDataReader = X.SQLiteDr(SQLiteConn, "SELECT * FROM " & S.SettingsFileprefixCommentary & " WHERE " & Sql & " ORDER BY " & S.SettingsFileprefixCommentary & S.SettingsFileKeyLabel, Rows)

        If SQLiteDr.HasRows Then

            ' Sized for every row and trimmed after filtering; if no row passes the filter, the
            ' result becomes Nothing.
            ReDim Commentaries(Rows - 1)

            Dim ItemxEntryEntrx As Integer
            While SQLiteDr.Read

                Dim Level As String = SqlGetValueStr(SQLiteDr, S.SettingsFileprefixCommentary & "Level")
                Dim Hot As Boolean = SqlGetValueInt(SQLiteDr, S.SettingsFileprefixCommentary & "Hot") <> 0

                ' And binds tighter than Or in VB, so a row is kept when Outline is set and Level
                ' is non-empty, when Comments is set with a blank Level and Hot, or when Noverse
                ' is set with a blank Level and not Hot. A whitespace-only Level passes the
                ' Outline test, because that test is untrimmed, and also counts as blank for the
                ' other two.
                Dim Selected As Boolean
                '  filter
                Selected = Outline And Level <> "" _
                        Or Comments And Level.Trim = "" And Hot _
                        Or Noverse And Level.Trim = "" And Not Hot
                If Selected Then

                    With Commentaries(ItemxEntryEntrx)
                        .RefxLow = CInt(SqlGetValueInt(SQLiteDr, S.SettingsFileprefixCommentary & "RefxLow"))
                        .RefxHigh = CInt(SqlGetValueInt(SQLiteDr, S.SettingsFileprefixCommentary & "RefxHigh"))
                        .Level = Level
                        .Levelx = CInt(SqlGetValueInt(SQLiteDr, S.SettingsFileprefixCommentary & "Levelx"))
                        .Hot = Hot
                        .Comment = SqlGetValueStr(SQLiteDr, S.SettingsFileprefixCommentary & "Comment")
                    End With

                    ItemxEntryEntrx += 1
                End If
            End While

            If ItemxEntryEntrx > 0 Then
                ReDim Preserve Commentaries(ItemxEntryEntrx - 1)
            Else
                Commentaries = Nothing
            End If
        End If

        SQLiteDr.Close()
        SQLiteDr.Dispose()
        SQLiteConn.Close()
        SQLiteConn.Dispose()

        Return Commentaries

    End Function

    ''' <summary>
    ''' Reads discussion questions and answers whose Refx falls in Range and that also pass the
    ''' Range's FilterSelect test. The query has no ORDER BY, and the result is Nothing when nothing
    ''' qualifies.
    ''' </summary>
    Public Function DiscussionDbread(Range As StructRange) As StructDiscussion()

        Dim Records() As StructDiscussion = Nothing

        Dim SQLiteConn As SQLiteConnection = X.SQLiteConn(PathProgFiles & "\" & FileWithOrgcode("Commentary") & ExtWithDot(A.EnumExt.datadb))
        Dim Rows As Integer = -1
        Dim SQLiteDr As SQLiteDataReader = X.SQLiteDr(SQLiteConn, "SELECT * FROM " & S.SettingsFileprefixDiscussion & " WHERE " & RangeSql(Range, S.SettingsFileprefixDiscussion & "Refx"), Rows)

        If SQLiteDr.HasRows Then

            ' ReDim Preserve on an array that is still Nothing simply allocates it.
            ReDim Preserve Records(Rows - 1)

            Dim RecordEntrx As Integer
            While SQLiteDr.Read
                Dim Refx As Integer = SqlGetValueInt(SQLiteDr, S.SettingsFileprefixDiscussion & "Refx")
                ' The SQL limits rows by Refx range only; the FilterSelect test is then applied
                ' row by row in code.
                If RangeFilterSelectValid(Range.FilterSelect, Refx) Then
                    With Records(RecordEntrx)
                        .Refx = Refx
                        .Question = SqlGetValueStr(SQLiteDr, S.SettingsFileprefixDiscussion & "Question")
                        .Answer = SqlGetValueStr(SQLiteDr, S.SettingsFileprefixDiscussion & "Answer")
                    End With
                    RecordEntrx += 1
                End If
            End While
            If RecordEntrx > 0 Then
                ReDim Preserve Records(RecordEntrx - 1)
            Else
                Records = Nothing
            End If
        End If

        SQLiteDr.Close()
        SQLiteDr.Dispose()
        SQLiteConn.Close()
        SQLiteConn.Dispose()

        Return Records

    End Function

    ''' <summary>
    ''' Returns Nothing without opening anything when the Sq data file does not exist. Rows are
    ''' collected in a list, so no count-based sizing is needed.
    ''' </summary>
    Public Function SqDbread(Range As StructRange) As StructSq()

        ' returns Sq entries within Range 
        ' sorted by Refx only

        Dim Sq() As StructSq = Nothing

        Dim Where As String = SqlWhere(RangeSql(Range, S.SettingsFileprefixSq & "Refx"))
        Dim Sql As String = "SELECT * FROM " & S.SettingsFileprefixSq & Where & " ORDER BY " & S.SettingsFileprefixSq & "Refx"

        Dim FileInfo As New IO.FileInfo(PathProgFiles & "\" & FileWithOrgcode("Sq") & ExtWithDot(A.EnumExt.datadb))
        If FileInfo.Exists Then
            Dim SQLiteConn As SQLiteConnection = X.SQLiteConn(FileInfo.FullName)
            Dim Rows As Integer = -1
            Dim SQLiteDr As SQLiteDataReader = X.SQLiteDr(SQLiteConn, Sql, Rows)
            If SQLiteDr.HasRows Then
                Dim SqGlist As New List(Of StructSq)
                While SQLiteDr.Read
                    Dim Refx As Integer = SqlGetValueInt(SQLiteDr, S.SettingsFileprefixSq & "Refx")
                    ' Applies the per-row FilterSelect test, passing the extra True argument that
                    ' DiscussionDbread does not pass.
                    If RangeFilterSelectValid(Range.FilterSelect, Refx, True) Then
                        Dim SqG As New StructSq
                        With SqG
                            .Refx = Refx
                            .Question = SqlGetValueStr(SQLiteDr, S.SettingsFileprefixSq & "Question")
                            .Answer = SqlGetValueStr(SQLiteDr, S.SettingsFileprefixSq & "Answer")
                        End With
                        SqGlist.Add(SqG)
                    End If
                End While
                If SqGlist.Count > 0 Then
                    Sq = SqGlist.ToArray
                End If
            End If
            SQLiteDr.Close()
            SQLiteDr.Dispose()
            SQLiteConn.Close()
            SQLiteConn.Dispose()
        End If

        Return Sq

    End Function

    ''' <summary>
    ''' Inside this function the parameter X and the local S hide the module aliases X (ModSql) and
    ''' S (ModSettings). Here S means the font-and-colour prefix, and X means the question indent.
    ''' </summary>
    Public Function SqFormat(
                            Arg As String,
                            HiliteMode As StructHiliteMode,
                            SqBullet As EnumSqBullet,
                            X As Integer,
                            XBullet As Integer,
                            XAnswer As Integer,
                            Colorx As Integer,
                            Fontx As String, Fontsize As Single,
                            BoldAnswerFlag As Boolean,
                            RemoveNbrs As Boolean,
                            RemoveRefs As Boolean,
                            CondenseFlag As Boolean
                            ) As String


        ' CInt of True is -1 and of False is 0. S is appended after each indent token and after
        ' the arrow glyph to restore the text font and colour.
        Dim S As String = RtzFontx(Fontx, Fontsize, CInt(BoldAnswerFlag)) & "├cf" & Colorx & "┤"
        Dim SqNbrs As New List(Of String)
        ' Builds the 16 prefixes "1." through "8." and "1-" through "8-".
        For I As Integer = 1 To 8
            SqNbrs.Add(I.ToString & ".")
            SqNbrs.Add(I.ToString & "-")
        Next

        Dim SqT As String = ""
        Dim SqQAs() As String = Arg.Split({vbLf}, StringSplitOptions.None)

        For I As Integer = 0 To SqQAs.Length - 1
            If SqQAs(I) <> "" Then
                If CondenseFlag Then
                    ' The separator is a comma and space when condensed and a line feed otherwise.
                    StringAddDelim(SqT, ", ")
                Else
                    StringAddDelim(SqT, vbLf)
                End If
                If RemoveRefs Then ' remove explicit refs
                    ' Bracketed references are removed after the empty-line check, so a line that
                    ' held only a reference is still emitted as an empty item.
                    SqQAs(I) = BracketsDelete("[]", SqQAs(I),,,, False)
                    SqQAs(I) = SqQAs(I).Trim
                End If
                Dim AnswerFlag As Boolean = False
                Dim Xx As Integer = 0
                Select Case True
                    Case SqQAs(I).StartsWith("=") ' answer
                        AnswerFlag = True
                        SqQAs(I) = SqQAs(I).Substring(1)
                        ' Condensed output emits the bullet and indent only for the line at index
                        ' 0, so if the first line is empty, no condensed line gets them.
                        If Not CondenseFlag Or I = 0 Then
                            Dim Sub1 As String = "├X" & XBullet.ToString & "┤"
                            Select Case SqBullet
                                Case EnumSqBullet.Dashes ' dashes
                                    Sub1 = Sub1 & "--"
                                Case EnumSqBullet.Arrow ' arrow
                                    ' The arrow style switches to a Wingdings3 run in colour index
                                    ' 13, writes its glyph, and then appends S to return to the
                                    ' text font.
                                    Sub1 = Sub1 & RtzFontx(EnumSettingsFonts.Wingdings3, Fontsize) & "├cf" & 13 & "┤}" & S
                            End Select
                            SqT = SqT & Sub1
                        End If
                        Xx = XAnswer
                    ' Only "1." to "8." and "1-" to "8-" mark a numbered question, so "9." or
                    ' "10." falls through to the answer case. A line shorter than two characters
                    ' is treated as an unnumbered answer.
                    Case SqQAs(I).Length >= 2 AndAlso SqNbrs.IndexOf(SqQAs(I).Substring(0, 2)) >= 0 ' numbered question
                        Xx = X
                    Case Else ' unnumbered answer (or question)
                        AnswerFlag = True
                        Xx = XAnswer
                End Select
                ' Adds an indent token: X for numbered questions and XAnswer for answers.
                If Not CondenseFlag Or I = 0 Then
                    SqT = SqT & "├Li" & Xx.ToString & "┤" & S
                End If
                If HiliteMode.Mode <> EnumHiliteMode.None Then
                    Dim HiliteModeX As New StructHiliteMode
                    HiliteModeX = HiliteMode
                    ' When BoldAnswerFlag is set, answer lines are highlighted with
                    ' BoldEverything, while questions keep the caller's highlight mode.
                    If BoldAnswerFlag And AnswerFlag Then
                        HiliteModeX.BoldEverything = True
                    End If
                    SqQAs(I) = HiliteFormat(SqQAs(I), HiliteModeX,,, Nothing, 0,, Fontsize)
                End If
                SqT = SqT & SqQAs(I)
                If BoldAnswerFlag Then
                    ' When BoldAnswerFlag is set, a bold-off token follows every emitted line,
                    ' questions included.
                    SqT = SqT & "├\b0┤"
                End If
            End If
        Next

        Return SqT

    End Function

    ''' <summary>
    ''' Any Orgcodex other than the three listed reaches no Return, so the function yields the
    ''' default EnumDivision value.
    ''' </summary>
    Public Function OrgcodexDefaultDivision() As EnumDivision

        ' returns default division per Orgcodex
        ' primarily used to quickly assign initial word division

        Select Case A.ModInfo.Orgcodex
            Case EnumOrgcodex.UPCJR
                Return EnumDivision.UPCJR_Junior
            Case EnumOrgcodex.UPCSR
                Return EnumDivision.UPCSR_Experienced
            Case EnumOrgcodex.CMA
                Return EnumDivision.CMA
        End Select

    End Function

    Public Function OrgcodexFinishThis() As EnumOrgcodex()

        ' Builds a new three-element array on each call.
        Return {EnumOrgcodex.FM, EnumOrgcodex.CMA, EnumOrgcodex.NAZ}

    End Function

    ''' <summary>
    ''' Parses are indexed by word position starting at 1. Index 0 is never included in the result,
    ''' even when the whole verse is returned.
    ''' </summary>
    Public Function ContextOfWord(Location As StructLocation, WidthMax As Integer, Abbreviate As Boolean, UpperCaseFlag As Boolean, ByRef ConcordOffset As Integer, Fontname As String, Fontsize As Single) As String

        ' provides standardized verse text around specified wpos
        ' Abbreviate sets Word='XX'
        ' uses StructText.Verses
        ' if WidthMax = 0 returns entire verse

        Dim BreakToEndalso As Boolean = True
        Dim VerseText As String = TextData.Verses(Location.Refx).Text
        Dim InclusiveOnlyOpt As Boolean = False
        Dim Offset As Integer = 0 '  offset is not applicable in this process
        Dim Settings As Boolean = False
        Dim Abbrevs As String = ""
        Dim Parses() As ModCommon.StructParse = ParseText(VerseText, InclusiveOnlyOpt, Offset, Settings, Abbrevs)

        ' if location is a phrase, keep only its first word visible
        For I As Integer = Location.Wpos To Location.Wpos + Location.Wlen - 1
            ' For a phrase, later words lose their text and preceding punctuation, and every word
            ' but the last loses its trailing text. The phrase then renders as the first word's
            ' Bef and Word followed by the last word's Aft.
            If I <> Location.Wpos Then '  only first word is visible
                Parses(I).Bef = ""
                Parses(I).Word = ""
            End If
            If I <> Location.Wpos + Location.Wlen - 1 Then
                Parses(I).Aft = ""
            End If
        Next

        ' get abbreviated entry word
        Dim EntryWord As String = Parses(Location.Wpos).Word
        If Abbreviate Then
            EntryWord = "XX"
        Else

            ' get proper Entryword case
            If UpperCaseFlag Then
                EntryWord = EntryWord.ToUpper
            End If

        End If

        ' get length of base entry word
        Dim WordLength As Integer
        Using WordFont As New Drawing.Font(Fontname, Fontsize)
            ' The starting width is the pixel width of the located word, plus its leading text and
            ' the trailing text of the phrase's last word.
            WordLength = CInt(MeasureWidth(Parses(Location.Wpos).Bef & EntryWord & Parses(Location.Wpos + Location.Wlen - 1).Aft, WordFont))
        End Using

        Dim StartX As Integer
        Dim EndX As Integer
        If WidthMax = 0 Then
            StartX = 1 '  return entire verse if width=0
            EndX = Parses.GetUpperBound(0)
        Else

            ' step outwards alternately from start and end until reach width or b/y of phrase
            StartX = Location.Wpos
            EndX = Location.Wpos + Location.Wlen - 1
            Dim F_endStart As Boolean
            Dim F_endLast As Boolean
            Dim F_endToggle As Boolean

            Dim MeasureFont As New Drawing.Font(Fontname, Fontsize)
            ' Grows the window one word at a time, alternating left and right. The first neighbour
            ' that would push the total past WidthMax ends growth on both sides. For example, with
            ' WidthMax 100 and a word 30 wide: a left neighbour of 40 gives 70, a right neighbour
            ' of 20 gives 90, and a next left word of 15 would give 105, so the window stops at
            ' those three words.
            Do

                Dim WordLengthX As Integer = 0
                Select Case F_endToggle
                    Case False ' step at start
                        If StartX > 1 Then
                            WordLengthX = CInt(MeasureWidth(Parses(StartX - 1).Bef & Parses(StartX - 1).Word & Parses(StartX - 1).Aft, MeasureFont))
                            If WordLengthX + WordLength > WidthMax Then '  next word is too big
                                Exit Do '  done
                            Else
                                StartX = StartX - 1
                            End If
                        Else
                            F_endStart = True
                        End If
                    Case Else ' step at end
                        ' BreakToEndalso is True, so this test always holds on the right-hand
                        ' step.
                        If F_endToggle = BreakToEndalso Then
                            Select Case EndX < Parses.GetUpperBound(0)
                                Case True
                                    WordLengthX = CInt(MeasureWidth(Parses(EndX + 1).Bef & Parses(EndX + 1).Word & Parses(EndX + 1).Aft, MeasureFont))
                                    If WordLengthX + WordLength > WidthMax Then '  next word is too big
                                        Exit Do '  done
                                    Else
                                        EndX = EndX + 1
                                    End If
                                Case Else
                                    F_endLast = True
                            End Select
                        End If
                End Select
                ' WordLengthX stays 0 when a side is already exhausted, so the total is unchanged
                ' on that step.
                WordLength = WordLength + WordLengthX
                F_endToggle = Not F_endToggle
            Loop Until F_endStart And F_endLast
            MeasureFont.Dispose()
        End If

        ' prepare base text
        Dim BaseText As String = ""
        For I As Integer = StartX To EndX
            Dim WordX As String = Parses(I).Word
            If I = Location.Wpos Then
                If UpperCaseFlag Then
                    WordX = WordX.ToUpper
                End If
            End If
            BaseText = BaseText & Parses(I).Bef & WordX & Parses(I).Aft
        Next

        ' ConcordOffset is the number of parsed words before the window, so the word at position p
        ' is the (p - ConcordOffset)th word shown.
        ConcordOffset = CInt(StartX - 1)
        ContextOfWord = BaseText

    End Function

    ''' <summary>
    ''' Scans every block. If key ranges overlapped, the last matching block would win, and a key in
    ''' no block returns 0.
    ''' </summary>
    Public Function KeyBlock(Key As Integer) As Integer

        ' return 1-based block no where Key occurs

        Dim RetVal As Integer

        For I As Integer = 0 To TextData.Blocks.GetUpperBound(0)
            If Key >= TextData.Blocks(I).QuesxLow And Key <= TextData.Blocks(I).QuesxHigh Then
                RetVal = I + 1
            End If
        Next

        Return RetVal

    End Function

    ''' <summary>
    ''' Looks up the number's current-culture string form and returns the entry that follows it in
    ''' CardinalWords. For example, if the array held "3" then "three", an argument of 3 would
    ''' return "three". A value with no match returns an empty string.
    ''' </summary>
    Public Function EnglishCardinalToText(Arg As Single) As String

        Dim Words As String = EnglishTextFind(CardinalWords, Arg)

        Return Words

    End Function

    Private Function EnglishTextFind(Words() As String, Arg As Single) As String

        Dim RetVal As String = ""
        ' The match compares whole strings, so 3 and 3.0 both format as "3" and find the same
        ' element.
        Dim Index As Integer = Array.IndexOf(Words, Arg.ToString)
        If Index >= 0 Then
            RetVal = Words(Index + 1)
        End If

        Return RetVal

    End Function

    ''' <summary>
    ''' Returns the Value of the first entry from EnglishValue. When EnglishValue returns Nothing,
    ''' no Return is reached and the Single result is 0. Messages is passed straight through to
    ''' EnglishValue.
    ''' </summary>
    Public Function EnglishTextToValue(Arg As String, HeaderFlag As Boolean, ByRef Messages As List(Of String)) As Single

        Dim Entries() As StructEntry = EnglishValue(Arg, HeaderFlag, Messages)

        If Entries IsNot Nothing Then
            Return Entries(0).Value
        End If

    End Function

End Module
