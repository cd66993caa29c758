' Reads and writes rows of the Ques and Coverage tables in an SQLite file. QuesQdSave writes
' StructQuesQd records through one parameterised command from SQLiteParm, and QuesQdMap turns a
' reader row back into a StructQuesQd, so the column names and encodings in the two must stay in
' step: dates as ToBinary values, Guid lists joined with "~", and QuesCategoryName only under the
' PH Orgcodex. QuesQdMap also adjusts each record according to ModInfo.Orgcodex, DemoMode and
' whether the row came from a batch query. The coverage routines store and load quiz-range rows,
' and QuesCoverageFromSetx finds the row for a quiz number. Each public routine opens its own
' connection with SQLiteConn and closes it before returning.
Partial Module ModQues

    ''' <summary>
    ''' Table name passed to both SQLiteKeyMax and SQLiteParm in QuesQdSave.
    ''' </summary>
    Public Const ColNameQuesQues As String = "Ques"

    ''' <summary>
    ''' Qds is ByRef, so what is filled in here reaches the caller: creation dates, new Guids and,
    ''' when Init is set, freshly numbered keys. Init is also passed to SQLiteParm and forces every
    ''' element to be written. ShowProgress only controls the UpdateProgress calls.
    ''' </summary>
    Public Sub QuesQdSave(File As String, ByRef Qds() As StructQuesQd, Init As Boolean, ShowProgress As Boolean)

        '2008. Qds() are searched and written to the Ques set in the file. The 'Key' field is used to find the set corresponding to the Qd.

        Dim i As Integer
        Dim Qd As StructQuesQd
        Dim Cn As SQLite.SQLiteConnection
        Dim Cmd As SQLite.SQLiteCommand
        Dim ColNames() As String
        Dim QxFlag As Boolean
        Dim QuesKey As Integer
        Dim Guids As String
        Dim CountTotal, n As Integer

        ' Nothing writes nothing. An empty array gives an upper bound of -1, so the numbering and
        ' save loops do not run.
        If Qds Is Nothing Then Exit Sub
        QxFlag = ExtFromFile(File) = EnumExt.qx
        Cn = SQLiteConn(File)
        ' Reads the largest existing QuesKey before the transaction starts, so new keys continue
        ' above it.
        If Init Then QuesKey = SQLiteKeyMax(Cn, ColNameQuesQues, "")    'Max value prior to the actual db query.

        ' Numbers the records in array order from the old maximum. For example, with a maximum of
        ' 40 and three records, the keys become 41, 42 and 43.
        If Init Then
            ' CountTotal is the upper bound, not the length, so the loop still reaches the last
            ' element.
            CountTotal = Qds.GetUpperBound(0)
            For n = 0 To CountTotal
                QuesKey = QuesKey + 1
                Qds(n).Key = QuesKey
            Next
        End If

        ' All rows go into one transaction, which is committed at the end of whichever branch
        ' runs.
        SQLiteCmdBegin(Cn)
        ' The three branches differ only in their column lists. This one adds QuesId, PH adds
        ' QuesCategoryName instead, and the last adds neither. A column change must be made in the
        ' matching branch and in QuesQdMap.
        If ProgInfo.Id = EnumProgId.Georg Then
            ColNames = {"QuesKey", "QuesGuid", "QuesGuids", "QuesId", "QuesDateTimeCreated", "QuesDateTimeModified", "QuesAuthor",
                        "QuesSet", "QuesNbr", "QuesKeywordx", "QuesRefxLow", "QuesRefxHigh", "QuesListid", "QuesListid2", "QuesListids",
                        "QuesKind", "QuesCategory", "QuesCategoryName", "QuesPoints", "QuesLevel", "QuesRating", "QuesSpeed", "QuesError",
                        "QuesHeader", "QuesQuestion", "QuesAnswer", "QuesAutoTags", "QuesTags", "QuesStatus", "QuesUsedCount", "QuesBatchKey", "QuesTournKey"}
            ' The command is built once and reused for every row, with only the parameter values
            ' changing. Rows are matched on QuesKey.
            Cmd = SQLiteParm(Cn, ColNameQuesQues, ColNames, "QuesKey=@QuesKey", Init)
            i = 0
            ' The loop variable holds its own copy of each record. i is therefore kept 1-based so
            ' that Qds(i - 1) writes the stamped copy back into the same element.
            For Each Qd In Qds
                i += 1
                ' Progress is reported for every element, including ones that are skipped.
                UpdateProgress(ShowProgress, i, Qds.Length, "")
                ' A record is written when it is flagged SaveMe, when the array holds one element
                ' (as from the single-record overload), or when Init is set.
                If Qd.SaveMe Or Qds.Length = 1 Or Init Then    'As requested and always on single rec.
                    ' Creation date and Guid are filled in only when empty, so later saves keep
                    ' the first values.
                    If Qd.DateTimeCreated = DateTimeNull Then Qd.DateTimeCreated = Date.Now
                    If Qd.Guid = GuidNull Then Qd.Guid = Guid.NewGuid
                    Qds(i - 1) = Qd
                    ' Guids is reset for each record and built as a "~"-separated list, the form
                    ' QuesQdMap splits back into Guid values. A missing or empty list stores an
                    ' empty string.
                    Guids = String.Empty
                    If Qd.Guids IsNot Nothing AndAlso Qd.Guids.Count > 0 Then
                        For Each g As Guid In Qd.Guids
                            StringAddDelim(Guids, "~")
                            Guids += g.ToString
                        Next
                    End If
                    With Cmd
                        .Parameters("@QuesKey").Value = Qd.Key
                        .Parameters("@QuesGuid").Value = Qd.Guid.ToString
                        .Parameters("@QuesGuids").Value = Guids
                        .Parameters("@QuesId").Value = Qd.Id
                        ' Dates are stored as the Int64 from ToBinary and read back with
                        ' Date.FromBinary. The modified date is always the moment of this save.
                        .Parameters("@QuesDateTimeCreated").Value = Qd.DateTimeCreated.ToBinary
                        .Parameters("@QuesDateTimeModified").Value = Date.Now.ToBinary
                        .Parameters("@QuesAuthor").Value = Qd.Author
                        .Parameters("@QuesSet").Value = Qd.Setx
                        .Parameters("@QuesNbr").Value = Qd.Nbr
                        .Parameters("@QuesKeywordx").Value = Qd.Keywordx
                        .Parameters("@QuesRefxLow").Value = Qd.RefxLow
                        .Parameters("@QuesRefxHigh").Value = Qd.RefxHigh
                        .Parameters("@QuesListid").Value = Qd.Listid
                        .Parameters("@QuesListid2").Value = Qd.Listid2
                        ' If(x, "") stores Nothing strings as empty text, so QuesQdMap can call
                        ' Trim on what it reads.
                        .Parameters("@QuesListids").Value = If(Qd.Listids, "")
                        .Parameters("@QuesKind").Value = Qd.Kind
                        .Parameters("@QuesCategory").Value = Qd.Category
                        .Parameters("@QuesCategoryName").Value = Qd.CategoryName
                        .Parameters("@QuesPoints").Value = Qd.Points
                        .Parameters("@QuesLevel").Value = Qd.Level
                        .Parameters("@QuesRating").Value = Qd.Rating
                        .Parameters("@QuesSpeed").Value = Qd.Speed
                        .Parameters("@QuesError").Value = Qd.ErrorLevel
                        .Parameters("@QuesHeader").Value = If(Qd.Header, "")
                        .Parameters("@QuesQuestion").Value = If(Qd.Question, "")
                        .Parameters("@QuesAnswer").Value = If(Qd.Answer, "")
                        .Parameters("@QuesAutoTags").Value = If(Qd.AutoTags, "")
                        .Parameters("@QuesTags").Value = If(Qd.Tags, "")
                        .Parameters("@QuesStatus").Value = Qd.Status
                        .Parameters("@QuesUsedCount").Value = Qd.UsedCount
                        .Parameters("@QuesBatchKey").Value = Qd.BatchKey
                        .Parameters("@QuesTournKey").Value = Qd.TournKey
                        .ExecuteNonQuery()
                    End With
                End If
            Next
            ' Commit comes after the loop, so the rows are written in one transaction. The command
            ' is disposed only after commit.
            SQLiteCmdCommit(Cn)
            Cmd.Dispose()
        ElseIf ModInfo.Orgcodex = EnumOrgcodex.PH Then
            ' Same as the branch above, but with QuesCategoryName in place of QuesId.
            ColNames = {"QuesKey", "QuesGuid", "QuesGuids", "QuesDateTimeCreated", "QuesDateTimeModified", "QuesAuthor",
                        "QuesSet", "QuesNbr", "QuesKeywordx", "QuesRefxLow", "QuesRefxHigh", "QuesListid", "QuesListid2", "QuesListids",
                        "QuesKind", "QuesCategory", "QuesCategoryName", "QuesPoints", "QuesLevel", "QuesRating", "QuesSpeed", "QuesError",
                        "QuesHeader", "QuesQuestion", "QuesAnswer", "QuesAutoTags", "QuesTags", "QuesStatus", "QuesUsedCount", "QuesBatchKey", "QuesTournKey"}
            Cmd = SQLiteParm(Cn, ColNameQuesQues, ColNames, "QuesKey=@QuesKey", Init)
            i = 0
            For Each Qd In Qds
                i += 1
                UpdateProgress(ShowProgress, i, Qds.Length, "")
                If Qd.SaveMe Or Qds.Length = 1 Or Init Then    'As requested and always on single rec.
                    If Qd.DateTimeCreated = DateTimeNull Then Qd.DateTimeCreated = Date.Now
                    If Qd.Guid = GuidNull Then Qd.Guid = Guid.NewGuid
                    Qds(i - 1) = Qd
                    Guids = String.Empty
                    If Qd.Guids IsNot Nothing AndAlso Qd.Guids.Count > 0 Then
                        For Each g As Guid In Qd.Guids
                            StringAddDelim(Guids, "~")
                            Guids += g.ToString
                        Next
                    End If
                    With Cmd
                        .Parameters("@QuesKey").Value = Qd.Key
                        .Parameters("@QuesGuid").Value = Qd.Guid.ToString
                        .Parameters("@QuesGuids").Value = Guids
                        .Parameters("@QuesDateTimeCreated").Value = Qd.DateTimeCreated.ToBinary
                        .Parameters("@QuesDateTimeModified").Value = Date.Now.ToBinary
                        .Parameters("@QuesAuthor").Value = Qd.Author
                        .Parameters("@QuesSet").Value = Qd.Setx
                        .Parameters("@QuesNbr").Value = Qd.Nbr
                        .Parameters("@QuesKeywordx").Value = Qd.Keywordx
                        .Parameters("@QuesRefxLow").Value = Qd.RefxLow
                        .Parameters("@QuesRefxHigh").Value = Qd.RefxHigh
                        .Parameters("@QuesListid").Value = Qd.Listid
                        .Parameters("@QuesListid2").Value = Qd.Listid2
                        .Parameters("@QuesListids").Value = If(Qd.Listids, "")
                        .Parameters("@QuesKind").Value = Qd.Kind
                        .Parameters("@QuesCategory").Value = Qd.Category
                        .Parameters("@QuesCategoryName").Value = Qd.CategoryName
                        .Parameters("@QuesPoints").Value = Qd.Points
                        .Parameters("@QuesLevel").Value = Qd.Level
                        .Parameters("@QuesRating").Value = Qd.Rating
                        .Parameters("@QuesSpeed").Value = Qd.Speed
                        .Parameters("@QuesError").Value = Qd.ErrorLevel
                        .Parameters("@QuesHeader").Value = If(Qd.Header, "")
                        .Parameters("@QuesQuestion").Value = If(Qd.Question, "")
                        .Parameters("@QuesAnswer").Value = If(Qd.Answer, "")
                        .Parameters("@QuesAutoTags").Value = If(Qd.AutoTags, "")
                        .Parameters("@QuesTags").Value = If(Qd.Tags, "")
                        .Parameters("@QuesStatus").Value = Qd.Status
                        .Parameters("@QuesUsedCount").Value = Qd.UsedCount
                        .Parameters("@QuesBatchKey").Value = Qd.BatchKey
                        .Parameters("@QuesTournKey").Value = Qd.TournKey
                        .ExecuteNonQuery()
                    End With
                End If
            Next
            SQLiteCmdCommit(Cn)
            Cmd.Dispose()
        Else
            ' Neither QuesId nor QuesCategoryName is written here, so those columns keep whatever
            ' the row already held.
            ColNames = {"QuesKey", "QuesGuid", "QuesGuids", "QuesDateTimeCreated", "QuesDateTimeModified", "QuesAuthor", "QuesSet", "QuesNbr", "QuesKeywordx", "QuesRefxLow", "QuesRefxHigh",
                        "QuesListid", "QuesListid2", "QuesListids", "QuesKind", "QuesCategory", "QuesPoints", "QuesLevel", "QuesRating", "QuesSpeed", "QuesError", "QuesHeader", "QuesQuestion", "QuesAnswer",
                        "QuesAutoTags", "QuesTags", "QuesStatus", "QuesUsedCount", "QuesBatchKey", "QuesTournKey"}
            Cmd = SQLiteParm(Cn, ColNameQuesQues, ColNames, "QuesKey=@QuesKey", Init)
            i = 0
            For Each Qd In Qds
                i += 1
                UpdateProgress(ShowProgress, i, Qds.Length, "")
                If Qd.SaveMe Or Qds.Length = 1 Or Init Then    'As requested and always on single rec.
                    If Qd.DateTimeCreated = DateTimeNull Then Qd.DateTimeCreated = Date.Now
                    If Qd.Guid = GuidNull Then Qd.Guid = Guid.NewGuid
                    Qds(i - 1) = Qd
                    Guids = String.Empty
                    If Qd.Guids IsNot Nothing AndAlso Qd.Guids.Count > 0 Then
                        For Each g As Guid In Qd.Guids
                            StringAddDelim(Guids, "~")
                            Guids += g.ToString
                        Next
                    End If
                    With Cmd
                        .Parameters("@QuesKey").Value = Qd.Key
                        .Parameters("@QuesGuid").Value = Qd.Guid.ToString
                        .Parameters("@QuesGuids").Value = Guids
                        .Parameters("@QuesDateTimeCreated").Value = Qd.DateTimeCreated.ToBinary
                        .Parameters("@QuesDateTimeModified").Value = Date.Now.ToBinary
                        .Parameters("@QuesAuthor").Value = Qd.Author
                        .Parameters("@QuesSet").Value = Qd.Setx
                        .Parameters("@QuesNbr").Value = Qd.Nbr
                        .Parameters("@QuesKeywordx").Value = Qd.Keywordx
                        .Parameters("@QuesRefxLow").Value = Qd.RefxLow
                        .Parameters("@QuesRefxHigh").Value = Qd.RefxHigh
                        .Parameters("@QuesListid").Value = Qd.Listid
                        .Parameters("@QuesListid2").Value = Qd.Listid2
                        .Parameters("@QuesListids").Value = If(Qd.Listids, "")
                        .Parameters("@QuesKind").Value = Qd.Kind
                        .Parameters("@QuesCategory").Value = Qd.Category
                        .Parameters("@QuesPoints").Value = Qd.Points
                        .Parameters("@QuesLevel").Value = Qd.Level
                        .Parameters("@QuesRating").Value = Qd.Rating
                        .Parameters("@QuesSpeed").Value = Qd.Speed
                        .Parameters("@QuesError").Value = Qd.ErrorLevel
                        .Parameters("@QuesHeader").Value = If(Qd.Header, "")
                        .Parameters("@QuesQuestion").Value = If(Qd.Question, "")
                        .Parameters("@QuesAnswer").Value = If(Qd.Answer, "")
                        .Parameters("@QuesAutoTags").Value = If(Qd.AutoTags, "")
                        .Parameters("@QuesTags").Value = If(Qd.Tags, "")
                        .Parameters("@QuesStatus").Value = Qd.Status
                        .Parameters("@QuesUsedCount").Value = Qd.UsedCount
                        .Parameters("@QuesBatchKey").Value = Qd.BatchKey
                        .Parameters("@QuesTournKey").Value = Qd.TournKey
                        .ExecuteNonQuery()
                    End With
                End If
            Next
            SQLiteCmdCommit(Cn)
            Cmd.Dispose()
        End If

        ' The connection belongs to this routine and is closed here. Calling UpdateProgress with 0
        ' and 0 ends the progress display.
        Cn.Close()
        Cn.Dispose()
        UpdateProgress(ShowProgress, 0, 0, "")

    End Sub

    ''' <summary>
    ''' Wraps Qd in a one-element array, so the Qds.Length = 1 rule always writes it. It then copies
    ''' the element back, so an assigned key, Guid or creation date returns to the caller.
    ''' </summary>
    Public Sub QuesQdSave(File As String, ByRef Qd As StructQuesQd, Init As Boolean) 'For forward compatibility.

        Dim a(0) As StructQuesQd

        a(0) = Qd
        QuesQdSave(File, a, Init, False)
        Qd = a(0)

    End Sub

    ''' <summary>
    ''' Maps the reader's current row into a new record. Qi supplies the fallback author. BatchFlag
    ''' marks rows from a query that also returns QxSet and QxNbr columns. The caller owns Dr and
    ''' moves it between rows.
    ''' </summary>
    Private Function QuesQdMap(Qi As StructQuesQi, Dr As SQLite.SQLiteDataReader, BatchFlag As Boolean) As StructQuesQd

        Dim Qd As StructQuesQd
        Dim Name() As String
        Dim Guids, Name1 As String
        Dim Pos As Integer

        ' Resetting to Nothing gives every field its default. Fields not read below for the
        ' current Orgcodex, such as CategoryName or Extra, stay at their defaults.
        Qd = Nothing
        Qd.Key = SqlGetValueInt(Dr, "QuesKey")
        ' New Guid throws when the stored QuesGuid text is not a valid Guid.
        Qd.Guid = New Guid(SqlGetValueStr(Dr, "QuesGuid"))
        Qd.Guids = New Generic.List(Of Guid)
        Qd.Id = SqlGetValueInt(Dr, "QuesId")
        Qd.DateTimeCreated = Date.FromBinary(SqlGetValueInt(Dr, "QuesDateTimeCreated"))
        Qd.DateTimeModified = Date.FromBinary(SqlGetValueInt(Dr, "QuesDateTimeModified"))
        Qd.Author = SqlGetValueStr(Dr, "QuesAuthor")
        If Qd.Author = "" Then
            Qd.Author = Qi.Author
            If Qd.Author = "" Then Qd.Author = Qi.Copyright
        End If
        Qd.Setx = SqlGetValueInt(Dr, "QuesSet")
        Qd.Nbr = 0
        ' Nbr is read only when Setx is positive, so a record without a set always has number 0.
        If Qd.Setx > 0 Then Qd.Nbr = SqlGetValueInt(Dr, "QuesNbr")
        Qd.Keywordx = SqlGetValueInt(Dr, "QuesKeywordx")
        Qd.RefxLow = SqlGetValueInt(Dr, "QuesRefxLow")
        Qd.RefxHigh = SqlGetValueInt(Dr, "QuesRefxHigh")
        ' A zero high reference means a single reference. For example, RefxLow 1200 with RefxHigh
        ' 0 becomes 1200 to 1200, which range checks such as the chapter filter rely on.
        If Qd.RefxHigh = 0 Then Qd.RefxHigh = Qd.RefxLow
        Qd.Listid = SqlGetValueInt(Dr, "QuesListid")
        Qd.Listid2 = SqlGetValueInt(Dr, "QuesListid2")
        Qd.Listids = SqlGetValueStr(Dr, "QuesListids").Trim
        Qd.Kind = SqlGetValueInt(Dr, "QuesKind")
        Qd.Category = SqlGetValueInt(Dr, "QuesCategory")
        ' Only PH reads CategoryName, matching the only save branch that writes it.
        If ModInfo.Orgcodex = EnumOrgcodex.PH Then Qd.CategoryName = SqlGetValueStr(Dr, "QuesCategoryName")
        Qd.Points = SqlGetValueInt(Dr, "QuesPoints")
        Qd.Level = SqlGetValueInt(Dr, "QuesLevel")
        Qd.Rating = SqlGetValueInt(Dr, "QuesRating")
        Qd.Speed = SqlGetValueInt(Dr, "QuesSpeed")
        Qd.ErrorLevel = SqlGetValueInt(Dr, "QuesError")
        Qd.Header = SqlGetValueStr(Dr, "QuesHeader").Trim
        Qd.Question = SqlGetValueStr(Dr, "QuesQuestion").Trim
        ' Carriage returns are removed from Question, leaving bare line feeds as line breaks.
        Qd.Question = Qd.Question.Replace(vbCr, "")
        Qd.Answer = SqlGetValueStr(Dr, "QuesAnswer").Trim
        Qd.AutoTags = SqlGetValueStr(Dr, "QuesAutoTags").Trim
        Qd.Tags = SqlGetValueStr(Dr, "QuesTags").Trim
        Qd.Guids = New Generic.List(Of Guid)
        Guids = SqlGetValueStr(Dr, "QuesGuids")
        ' An empty column gives an empty list. Each "~"-separated part must parse as a Guid, or
        ' New Guid throws.
        If Guids <> "" Then
            Name = Guids.Split("~")
            For Each Name1 In Name
                Qd.Guids.Add(New Guid(Name1))
            Next
        End If

        Select Case ModInfo.Orgcodex
            Case EnumOrgcodex.UPCSR, EnumOrgcodex.UPCJR
                ' The check is case-insensitive because Header is upper-cased before StartsWith.
                If Qd.Header.ToUpper.StartsWith("EXTRA") Then Qd.Extra = True
            Case EnumOrgcodex.AG    'Mass extra.
                Qd.ShowVersesCount = False
                Qd.ShowVersesFrom = False
                ' ShowVersesFrom is set when the header contains either phrase. ShowVersesCount
                ' also needs a digit two characters before the match. In "Quote 3 consecutive
                ' verses" the match starts at index 8, and index 6 holds "3". Pos > 1 keeps
                ' Substring from going below zero.
                Pos = IndexOfAny(Qd.Header.ToUpper, {"CONSECUTIVE VERSES", "SEPARATE VERSES"}, 0)
                If Pos >= 0 Then
                    Qd.ShowVersesFrom = True
                    If Pos > 1 Then
                        Name1 = Qd.Header.Substring(Pos - 2, 1)
                        If IsNumeric(Name1) Then Qd.ShowVersesCount = True
                    End If
                End If
        End Select

        Select Case ModInfo.Orgcodex
            Case EnumOrgcodex.UPCSR, EnumOrgcodex.UPCJR    'The interim, until we fix the original data.

        End Select

        ' JBQ keeps carriage returns in Answer. Every other Orgcodex removes them.
        Select Case ModInfo.Orgcodex
            Case EnumOrgcodex.JBQ
            Case Else
                Qd.Answer = Qd.Answer.Replace(vbCr, "")
        End Select

        Select Case ModInfo.Orgcodex
            Case EnumOrgcodex.AG
                ' For AG, QuesApostropheFix runs after carriage returns have already been removed.
                Qd.Answer = QuesApostropheFix(Qd.Answer)
        End Select

        Qd.Status = SqlGetValueInt(Dr, "QuesStatus")
        Qd.UsedCount = SqlGetValueInt(Dr, "QuesUsedCount")

        ' Both case lists pass the record through QuesHeaderParse and use its result. Any other
        ' Orgcodex keeps the stored reference fields as read.
        Select Case ModInfo.Orgcodex
            Case EnumOrgcodex.BBT, EnumOrgcodex.BBB    'Fill in the reference fields.
                Qd = QuesHeaderParse(ModInfo.Orgcodex, Qd)
            Case EnumOrgcodex.AG, EnumOrgcodex.PH, EnumOrgcodex.UPCJR, EnumOrgcodex.UPCSR, EnumOrgcodex.FM
                Qd = QuesHeaderParse(ModInfo.Orgcodex, Qd)
        End Select

        Qd.BatchKey = SqlGetValueInt(Dr, "QuesBatchKey")
        Qd.TournKey = SqlGetValueInt(Dr, "QuesTournKey")
        ' For PH, the batch query's QxSet and QxNbr replace the record's own set and number. That
        ' query must return those columns. Other Orgcodex values keep QuesSet and QuesNbr.
        If BatchFlag Then 'For records from batch query, set the set/nbr to the batch's ordering.
            Select Case ModInfo.Orgcodex
                Case EnumOrgcodex.UPCSR, EnumOrgcodex.UPCJR
                Case EnumOrgcodex.PH
                    Qd.Setx = SqlGetValueInt(Dr, "QxSet")
                    Qd.Nbr = SqlGetValueInt(Dr, "QxNbr")
            End Select
        End If

        ' In demo mode, a record whose RefxHigh lies beyond the last allowed chapter keeps its
        ' Answer, but its Header is cleared and its Question replaced. A DemoChapterMax of 0 or
        ' less applies no limit.
        If DemoMode Then
            If DemoChapterMax > 0 AndAlso Qd.RefxHigh > TextData.Chapters(DemoChapterMax).RefxHigh Then
                Qd.Header = ""
                Qd.Question = "QUESTION EXCEEDS DEMO MAX"
            End If
        End If

        Return Qd

    End Function

    ''' <summary>
    ''' SqlWhere turns the caller's condition into the WHERE part, and SQLiteScalar returns the
    ''' single COUNT value.
    ''' </summary>
    Public Function QuesFileToCount(File As String, Sql As String) As Integer

        Dim s As String

        s = "SELECT COUNT(*) AS Total FROM Ques " & SqlWhere(Sql)
        Return SQLiteScalar(File, s)

    End Function

    ''' <summary>
    ''' Returns the largest QuesKey among rows matching the condition, using the same SqlWhere and
    ''' SQLiteScalar path as the count.
    ''' </summary>
    Public Function QuesFileToMax(File As String, Sql As String) As Integer

        Dim s As String

        s = "SELECT MAX(QuesKey) AS Total FROM Ques " & SqlWhere(Sql)
        Return SQLiteScalar(File, s)

    End Function

    ''' <summary>
    ''' Returns Nothing when ChapterChapterx gives no positive chapter. Only records lying wholly
    ''' inside the chapter's reference range are returned. For example, with a chapter spanning 100
    ''' to 150, a record spanning 120 to 130 is included and one spanning 140 to 160 is not.
    ''' </summary>
    Public Function QuesFileToQdFromChapter(File As String, Arg As String) As StructQuesQd()

        Dim Chapterx As Integer

        QuesFileToQdFromChapter = Nothing
        Chapterx = ChapterChapterx(Arg)
        If Chapterx > 0 Then
            QuesFileToQdFromChapter = QuesFileToQd(File, "SELECT * FROM Ques WHERE QuesRefxLow>=" & TextData.Chapters(Chapterx).RefxLow & " AND QuesRefxHigh<=" & TextData.Chapters(Chapterx).RefxHigh, EnumSortOrder.Chrono, False)
        End If

    End Function

    ''' <summary>
    ''' Writes every coverage item in one transaction, with one reused command matched on
    ''' CoverageKey. Init defaults to False and is passed to SQLiteParm.
    ''' </summary>
    Public Sub QuesCoverageSave(File As String, Coverages As Generic.List(Of StructQuesCoverage), Optional Init As Boolean = False)

        Dim Cn As SQLite.SQLiteConnection
        Dim Cmd As SQLite.SQLiteCommand
        Dim ColNames() As String

        Cn = SQLiteConn(File)
        SQLiteCmdBegin(Cn)
        ColNames = {"CoverageKey", "CoverageQuizLow", "CoverageQuizHigh", "CoverageRefxLow", "CoverageRefxHigh", "CoverageNewVerses"}
        Cmd = SQLiteParm(Cn, "Coverage", ColNames, "CoverageKey=@CoverageKey", Init)
        For Each Coverage As StructQuesCoverage In Coverages
            With Cmd
                .Parameters("@CoverageKey").Value = Coverage.Key
                .Parameters("@CoverageQuizLow").Value = Coverage.QuizLow
                .Parameters("@CoverageQuizHigh").Value = Coverage.QuizHigh
                .Parameters("@CoverageRefxLow").Value = Coverage.RefxLow
                .Parameters("@CoverageRefxHigh").Value = Coverage.RefxHigh
                .Parameters("@CoverageNewVerses").Value = Coverage.NewVerses
                .ExecuteNonQuery()
            End With
        Next
        SQLiteCmdCommit(Cn)
        Cmd.Dispose()
        Cn.Close()
        Cn.Dispose()

    End Sub

    ''' <summary>
    ''' Returns the Coverage rows in key order. An empty table gives an empty list, not Nothing.
    ''' </summary>
    Public Function QuesFileToCoverages(File As String) As Generic.List(Of StructQuesCoverage)

        Dim Coverages As New Generic.List(Of StructQuesCoverage)
        Dim Cn As SQLite.SQLiteConnection
        Dim Dr As SQLite.SQLiteDataReader
        Dim Sql As String
        Dim Coverage As StructQuesCoverage
        Dim n As Integer = 0

        Cn = SQLiteConn(File)
        Sql = "SELECT * FROM Coverage ORDER BY CoverageKey"
        Dr = SQLiteDr(Cn, Sql, n)
        If Dr.HasRows Then
            Do While Dr.Read
                Coverage = Nothing
                With Coverage
                    .Key = SqlGetValueInt(Dr, "CoverageKey")
                    .QuizLow = SqlGetValueInt(Dr, "CoverageQuizLow")
                    .QuizHigh = SqlGetValueInt(Dr, "CoverageQuizHigh")
                    .RefxLow = SqlGetValueInt(Dr, "CoverageRefxLow")
                    .RefxHigh = SqlGetValueInt(Dr, "CoverageRefxHigh")
                    .NewVerses = SqlGetValueInt(Dr, "CoverageNewVerses")
                End With
                ' In ForceBreakdownMode, NewVerses is recomputed as the inclusive locator span.
                ' For example, locators 10 and 24 give 15. Both Refx values must be valid indexes
                ' into TextData.Verses.
                If ForceBreakdownMode Then
                    With Coverage
                        Dim locHigh As Integer = TextData.Verses(.RefxHigh)._Locator
                        Dim locLow As Integer = TextData.Verses(.RefxLow)._Locator
                        .NewVerses = locHigh - locLow + 1
                    End With
                End If
                Coverages.Add(Coverage)
            Loop
        End If
        Dr.Close()
        Dr.Dispose()
        Cn.Close()
        Cn.Dispose()

        Return Coverages

    End Function

    ''' <summary>
    ''' Returns the first coverage whose QuizLow to QuizHigh range holds Setx. For example, Setx 5
    ''' against the ranges 1 to 4 and 5 to 8 picks the second.
    ''' </summary>
    Public Function QuesCoverageFromSetx(Coverages As Generic.List(Of StructQuesCoverage), Setx As Integer) As StructQuesCoverage

        Dim Coverage As New StructQuesCoverage

        For Each Item As StructQuesCoverage In Coverages
            If Setx >= Item.QuizLow And Setx <= Item.QuizHigh Then
                Coverage = Item
                Exit For
            End If
        Next
        ' A result with RefxLow 0, including the default returned when nothing matched, shows a
        ' warning. That default is returned with all fields zero.
        If Coverage.RefxLow = 0 Then MessageBox.Show("Coverage not found for quiz " & Setx.ToString, ProgTitle, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        Return Coverage

    End Function

    ''' <summary>
    ''' Owns the connection for QuesConnToQd: it opens the connection before the call and closes it
    ''' after.
    ''' </summary>
    Public Function QuesFileToQd(File As String, Sql As String, SortOrder As EnumSortOrder, ShowProgressFlag As Boolean) As StructQuesQd()
        'A wrapper for the below.

        Dim Cn As SQLite.SQLiteConnection

        Cn = SQLiteConn(File)
        QuesFileToQd = QuesConnToQd(Cn, Sql, SortOrder, ShowProgressFlag)
        Cn.Close()
        Cn.Dispose()

    End Function

End Module
