' Reads and writes the header and per-set details of a question file kept as a SQLite database.
' Saving starts in QuesQiSave, which writes the Info row and then, if set details exist, hands off
' to QuesQiSaveSetInfo; each opens its own connection and transaction and commits before closing.
' Loading goes through QuesFileToQi or QuesConnToQi, which fill a StructQuesQi from the first Info
' row plus question totals, and can also fill set details through QuesConnToSetInfos.
' QuesFileToSetInfos refreshes set details and running totals on a structure the caller already
' holds. For the AG organization code, Valcode can travel through the InfoPackage column.
Imports System.Data.SQLite
Imports System.IO

Partial Module ModQues

    ''' <summary>
    ''' Init is passed unchanged to SQLiteParm here and to the set-info save. Set details are
    ''' written only after the Info transaction has been committed and its connection closed.
    ''' </summary>
    Public Sub QuesQiSave(File As String, Qi As StructQuesQi, Optional Init As Boolean = False)

        ' A range type of -1 is turned into a Custom range whose ends are widened to whole
        ' chapters. For example, a low ref inside a chapter is replaced by that chapter's RefxLow,
        ' and the high ref by its own chapter's RefxHigh. The converted values are what get stored
        ' below.
        If Qi.Range.Type = -1 Then
            With Qi.Range
                .Type = EnumRangeType.Custom
                .CustomRefxLow = TextData.Chapters(TextData.Verses(.CustomRefxLow).ChapterKey).RefxLow
                .CustomRefxHigh = TextData.Chapters(TextData.Verses(.CustomRefxHigh).ChapterKey).RefxHigh
            End With
        End If

        Dim Conn = SQLiteConn(File)
        SQLiteCmdBegin(Conn)

        ' From season 2028 on, Valcode gets its own InfoValcode column. Earlier seasons use a
        ' column list without it, and Valcode is either dropped or carried in InfoPackage.
        If ModInfo.Season >= 2028 Then

            Dim Cmd = SQLiteParm(Conn, "Info", {
                "InfoGuid",
                "InfoDateTimeCreated",
                "InfoDescrip",
                "InfoAuthor",
                "InfoCopyright",
                "InfoValcode",
                "InfoTheme",
                "InfoPackage",
                "InfoCodeValidThru",
                "InfoSetMax",
                "InfoSetQuesPer",
                "InfoSegs",
                "InfoRangeType",
                "InfoRangeBreakdownx",
                "InfoRangeChapters",
                "InfoRangeCustomRefxLow",
                "InfoRangeCustomRefxHigh"
                }, "", Init)

            With Cmd
                .Parameters("@InfoGuid").Value = Qi.Guid.ToString
                ' ToBinary packs the date and its Kind into one 64-bit integer. QuesConnToQi turns
                ' it back with Date.FromBinary.
                .Parameters("@InfoDateTimeCreated").Value = Qi.DateTimeCreated.ToBinary
                ' The If(x, "") form stores an empty string in place of Nothing, so the string
                ' columns are never given a null.
                .Parameters("@InfoDescrip").Value = If(Qi.Descrip, "")
                .Parameters("@InfoAuthor").Value = If(Qi.Author, "")
                .Parameters("@InfoCopyright").Value = If(Qi.Copyright, "")
                .Parameters("@InfoValcode").Value = If(Qi.Valcode, "")
                .Parameters("@InfoTheme").Value = If(Qi.Theme, "")
                .Parameters("@InfoPackage").Value = If(Qi.Package, "")
                .Parameters("@InfoCodeValidThru").Value = If(Qi.CodeValidThru, "")
                .Parameters("@InfoSetMax").Value = Qi.SetMax
                .Parameters("@InfoSetQuesPer").Value = Qi.SetQuesPer
                .Parameters("@InfoSegs").Value = Qi.Segs
                .Parameters("@InfoRangeType").Value = Qi.Range.Type
                .Parameters("@InfoRangeBreakdownx").Value = Qi.Range.Breakdownx
                .Parameters("@InfoRangeChapters").Value = Qi.Range.Chapters
                .Parameters("@InfoRangeCustomRefxLow").Value = Qi.Range.CustomRefxLow
                .Parameters("@InfoRangeCustomRefxHigh").Value = Qi.Range.CustomRefxHigh
                .ExecuteNonQuery()
            End With
            ' The commit must come before the connection is closed, or the Info write would not be
            ' kept.
            SQLiteCmdCommit(Conn)
            Cmd.Dispose()

        Else

            Dim Cmd = SQLiteParm(Conn, "Info", {
                "InfoGuid",
                "InfoDateTimeCreated",
                "InfoDescrip",
                "InfoAuthor",
                "InfoCopyright",
                "InfoTheme",
                "InfoPackage",
                "InfoCodeValidThru",
                "InfoSetMax",
                "InfoSetQuesPer",
                "InfoSegs",
                "InfoRangeType",
                "InfoRangeBreakdownx",
                "InfoRangeChapters",
                "InfoRangeCustomRefxLow",
                "InfoRangeCustomRefxHigh"
                }, "", Init)

            With Cmd
                .Parameters("@InfoGuid").Value = Qi.Guid.ToString
                .Parameters("@InfoDateTimeCreated").Value = Qi.DateTimeCreated.ToBinary
                .Parameters("@InfoDescrip").Value = If(Qi.Descrip, "")
                .Parameters("@InfoAuthor").Value = If(Qi.Author, "")
                .Parameters("@InfoCopyright").Value = If(Qi.Copyright, "")
                .Parameters("@InfoTheme").Value = If(Qi.Theme, "")
                ' For AG, the Valcode value is stored in InfoPackage and Package itself is not
                ' saved. QuesConnToQi reverses this mapping when it loads.
                If ModInfo.Orgcodex = EnumOrgcodex.AG Then
                    .Parameters("@InfoPackage").Value = If(Qi.Valcode, "")
                Else
                    .Parameters("@InfoPackage").Value = If(Qi.Package, "")
                End If
                .Parameters("@InfoCodeValidThru").Value = If(Qi.CodeValidThru, "")
                .Parameters("@InfoSetMax").Value = Qi.SetMax
                .Parameters("@InfoSetQuesPer").Value = Qi.SetQuesPer
                .Parameters("@InfoSegs").Value = Qi.Segs
                .Parameters("@InfoRangeType").Value = Qi.Range.Type
                .Parameters("@InfoRangeBreakdownx").Value = Qi.Range.Breakdownx
                .Parameters("@InfoRangeChapters").Value = Qi.Range.Chapters
                .Parameters("@InfoRangeCustomRefxLow").Value = Qi.Range.CustomRefxLow
                .Parameters("@InfoRangeCustomRefxHigh").Value = Qi.Range.CustomRefxHigh
                .ExecuteNonQuery()
            End With
            SQLiteCmdCommit(Conn)
            Cmd.Dispose()

        End If

        Conn.Close()
        Conn.Dispose()

        ' A structure with no SetInfos array leaves the SetInfo table untouched.
        If Qi.SetInfos IsNot Nothing Then
            QuesQiSaveSetInfo(File, Qi, Init)
        End If

    End Sub

    Private Sub QuesQiSaveSetInfo(File As String, Qi As StructQuesQi, Optional Init As Boolean = False)

        Dim Conn = SQLiteConn(File)
        SQLiteCmdBegin(Conn)

        Dim Fields = {
            "SetInfoKey",
            "SetInfoCode",
            "SetInfoAuthor",
            "SetInfoHeading",
            "SetInfoSubheading"
        }
        ' A single parameterised command is reused for every set, keyed by SetInfoKey. Only the
        ' parameter values change on each pass through the loop.
        Dim Cmd = SQLiteParm(Conn, "SetInfo", Fields, "SetInfoKey=@SetInfoKey", Init)
        ' Every array entry is written, including index 0 and entries never filled, whose Key is
        ' whatever the structure holds.
        For Each SetInfo In Qi.SetInfos
            With Cmd
                .Parameters("@SetInfoKey").Value = SetInfo.Key
                .Parameters("@SetInfoCode").Value = If(SetInfo.Code, "")
                .Parameters("@SetInfoAuthor").Value = If(SetInfo.Author, "")
                .Parameters("@SetInfoHeading").Value = If(SetInfo.Heading, "")
                .Parameters("@SetInfoSubheading").Value = If(SetInfo.Subheading, "")
                .ExecuteNonQuery()
            End With
        Next
        SQLiteCmdCommit(Conn)
        Cmd.Dispose()

        Conn.Close()
        Conn.Dispose()

    End Sub

    ''' <summary>
    ''' Opens the file, delegates all reading to QuesConnToQi, then closes the connection.
    ''' </summary>
    Public Function QuesFileToQi(File As String, SetInfosFlag As Boolean) As StructQuesQi

        Dim Conn = SQLiteConn(File)
        QuesFileToQi = QuesConnToQi(Conn, SetInfosFlag)
        Conn.Close()
        Conn.Dispose()

    End Function

    Public Function QuesConnToQi(Conn As SQLiteConnection, SetInfosFlag As Boolean) As StructQuesQi
        QuesConnToQi = Nothing

        Dim Temp As String
        ' Recovers the file path from the connection string to find the extension. The text after
        ' the first '=' is reduced by Truncate and then stripped of double quotes. For example,
        ' Data Source="C:\q\a.qx" becomes C:\q\a.qx.
        Temp = Conn.ConnectionString.Substring(Conn.ConnectionString.IndexOf("=") + 1)
        Temp = Truncate(Temp, ";", "")
        Temp = Temp.Trim(""""c)
        QuesConnToQi.Ext = ExtFromFile(Temp)

        Dim Dr = SQLiteDr(Conn, "SELECT * FROM Info", 0)
        ' Only the first Info row is read. The result of Read is not checked, so the code expects
        ' the table to hold a row.
        Dr.Read()
        QuesConnToQi.DateTimeCreated = Date.FromBinary(SqlGetValueInt(Dr, "InfoDateTimeCreated"))
        QuesConnToQi.Guid = New System.Guid(SqlGetValueStr(Dr, "InfoGuid"))
        QuesConnToQi.Descrip = SqlGetValueStr(Dr, "InfoDescrip")
        QuesConnToQi.Author = SqlGetValueStr(Dr, "InfoAuthor")
        QuesConnToQi.Copyright = SqlGetValueStr(Dr, "InfoCopyright")
        QuesConnToQi.Theme = SqlGetValueStr(Dr, "InfoTheme")
        QuesConnToQi.Valcode = SqlGetValueStr(Dr, "InfoValcode")
        ' Mirrors the save mapping: for AG, InfoPackage fills Valcode over any InfoValcode value,
        ' and Package is left empty.
        If ModInfo.Orgcodex = EnumOrgcodex.AG Then
            QuesConnToQi.Valcode = SqlGetValueStr(Dr, "InfoPackage")
        Else
            QuesConnToQi.Package = SqlGetValueStr(Dr, "InfoPackage")
        End If
        QuesConnToQi.CodeValidThru = SqlGetValueStr(Dr, "InfoCodeValidThru")
        QuesConnToQi.SetMax = SqlGetValueInt(Dr, "InfoSetMax")
        QuesConnToQi.SetQuesPer = SqlGetValueInt(Dr, "InfoSetQuesPer")
        QuesConnToQi.Segs = SqlGetValueInt(Dr, "InfoSegs")
        QuesConnToQi.Range = New StructRange With {
            .Type = SqlGetValueInt(Dr, "InfoRangeType"),
            .Breakdownx = SqlGetValueInt(Dr, "InfoRangeBreakdownx"),
            .Chapters = SqlGetValueStr(Dr, "InfoRangeChapters"),
            .CustomRefxLow = SqlGetValueInt(Dr, "InfoRangeCustomRefxLow"),
            .CustomRefxHigh = SqlGetValueInt(Dr, "InfoRangeCustomRefxHigh")
        }
        ' Here SetsWithQues receives the highest QuesSet number. QuesFileToSetInfos instead counts
        ' sets above zero that have questions.
        QuesConnToQi.QuesMax = QuesConnToQuesMax(Conn)
        QuesConnToQi.SetsWithQues = QuesConnToSetMax(Conn)
        ' Bounds 0..SetMax give SetMax+1 entries, so a set number indexes directly. For example,
        ' SetMax 10 gives 11 entries.
        ReDim QuesConnToQi.SetInfos(QuesConnToQi.SetMax)
        If SetInfosFlag Then
            ' Passing -1 asks for counts of all sets, not just one.
            QuesConnToSetInfos(Conn, QuesConnToQi.SetInfos, -1)
        End If

        ' The Info reader stays open while the count queries run on the same connection, and is
        ' closed only here.
        Dr.Close()
        Dr.Dispose()

    End Function

    Private Function QuesConnToQuesMax(ByRef Conn As SQLiteConnection) As Integer

        ' COUNT returns one row even for an empty table, so an empty Ques table gives 0.
        Dim Dr = SQLiteDr(Conn, "SELECT COUNT(QuesKey) AS Total FROM Ques", 0)
        With Dr
            If .HasRows Then
                .Read()
                QuesConnToQuesMax = SqlGetValueInt(Dr, "Total")
            End If
            .Close()
            .Dispose()
        End With

    End Function

    Private Function QuesConnToSetMax(ByRef Conn As SQLiteConnection) As Integer

        ' Gives the highest set number used by any question.
        Dim Dr = SQLiteDr(Conn, "SELECT MAX(QuesSet) AS Max FROM Ques", 0)
        With Dr
            If .HasRows Then
                .Read()
                QuesConnToSetMax = SqlGetValueInt(Dr, "Max")
            End If
            .Close()
            .Dispose()
        End With

    End Function
    ''' <summary>
    ''' Qi is updated in place: totals are zeroed and SetInfos is reallocated before anything is
    ''' read. Any exception is swallowed, leaving whatever had been filled before the failure.
    ''' </summary>
    Public Sub QuesFileToSetInfos(File As String, ByRef Qi As StructQuesQi)

        Dim Conn = SQLiteConn(File)

        Try

            'Clear old data
            Qi.QuesMax = 0
            Qi.SetsWithQues = 0
            ReDim Qi.SetInfos(Qi.SetMax)

            ' The check is case-sensitive. A .qx file keeps the blank array and zero totals.
            If Not File.EndsWith(".qx") Then

                QuesConnToSetInfos(Conn, Qi.SetInfos, -1)

                'Minor processing
                For Setx = 0 To Qi.SetInfos.GetUpperBound(0)

                    ' Set 0 gets no error distribution, and it is not counted in SetsWithQues, but
                    ' its questions still count toward QuesMax. For example, counts 3, 5 and 0 for
                    ' sets 0-2 give QuesMax 8 and SetsWithQues 1.
                    If Setx > 0 AndAlso Qi.SetInfos(Setx).Count > 0 Then

                        'Error extensions
                        Qi.SetInfos(Setx).ErrorLevelDistribution = QuesErrorDistribution(Conn, Setx, Qi)

                    End If

                    'Add to totals
                    Qi.QuesMax += Qi.SetInfos(Setx).Count
                    If Setx > 0 AndAlso Qi.SetInfos(Setx).Count > 0 Then
                        Qi.SetsWithQues += 1
                    End If

                Next

            End If

        Catch ex As Exception
            'Corrupt file
        End Try

        Conn.Close()
        Conn.Dispose()

    End Sub
    ''' <summary>
    ''' Works in two passes. The first pass fills per-set question counts and the highest error
    ''' level from Ques. The second fills code, author and headings from SetInfo. TargetSetx -1
    ''' means all sets; any other value limits only the first pass.
    ''' </summary>
    Public Sub QuesConnToSetInfos(ByRef Conn As SQLiteConnection, ByRef SetInfos() As StructQuesSetInfo, TargetSetx As Integer)

        'Vars:
        Dim WhereClause As String
        Dim Dr As SQLiteDataReader

        'Fill counts and Error levels
        WhereClause = String.Empty
        If TargetSetx > -1 Then
            WhereClause = " WHERE QuesSet=" & TargetSetx.ToString
        End If
        ' The source column is "Ques" plus ColNameQuesError, aliased back to ColNameQuesError so
        ' the read below can use that name. TargetSetx is an Integer, so the WHERE text holds only
        ' digits.
        Dr = SQLiteDr(Conn, "SELECT QuesSet, COUNT(QuesKey) AS Total, MAX(Ques" & ColNameQuesError & ") AS " & ColNameQuesError & " FROM Ques" & WhereClause & " GROUP BY QuesSet", 0)
        ' With no question rows, only a valid target set is reset, and this is the only place
        ' ErrorLevelDistribution is cleared. With -1, existing values are kept.
        If Not Dr.HasRows Then
            If TargetSetx >= 0 And TargetSetx <= SetInfos.GetUpperBound(0) Then
                With SetInfos(TargetSetx)
                    .Count = 0
                    .ErrorLevel = EnumQuesErrorLevel.None
                    .ErrorLevelDistribution = EnumQuesErrorLevel.None
                End With
            End If
        Else
            Do While Dr.Read()
                Dim Setx = SqlGetValueInt(Dr, "QuesSet")
                ' Set numbers beyond the array bound are skipped. Author is cleared here so the
                ' second pass sets it only for sets that have a SetInfo row.
                If Setx <= SetInfos.GetUpperBound(0) Then
                    With SetInfos(Setx)
                        .Count = SqlGetValueInt(Dr, "Total")
                        .ErrorLevel = SqlGetValueInt(Dr, ColNameQuesError)
                        .Author = ""
                    End With
                End If
            Loop
        End If
        Dr.Close()
        Dr.Dispose()

        'Fill details
        Dr = SQLiteDr(Conn, "SELECT * FROM SetInfo ORDER BY SetInfoKey", 0)
        Do While Dr.Read()
            Dim SetInfoKey = SqlGetValueInt(Dr, "SetInfoKey")
            ' SetInfo rows whose key is beyond the array bound are ignored, just as in the count
            ' pass.
            If SetInfoKey <= SetInfos.GetUpperBound(0) Then
                With SetInfos(SetInfoKey)
                    .Key = SetInfoKey
                    .Code = SqlGetValueStr(Dr, "SetInfoCode")
                    .Author = SqlGetValueStr(Dr, "SetInfoAuthor")
                    .Heading = SqlGetValueStr(Dr, "SetInfoHeading")
                    .Subheading = SqlGetValueStr(Dr, "SetInfoSubheading")
                End With
            End If
        Loop
        Dr.Close()
        Dr.Dispose()

    End Sub

    ''' <summary>
    ''' Wraps the single Qd in a one-element array and calls the array overload with both flags
    ''' False.
    ''' </summary>
    Public Sub QuesQdSave(File As String, ByRef Qd As StructQuesQd)
        QuesQdSave(File, {Qd}, False, False)
    End Sub

End Module
