' Holds shared state and helpers for question files. It posts a question file to a remote server
' and runs a background check of its version against the server. It builds and filters
' word-fragment subject lists, loads question segments from a SQLite database, and turns tag
' strings into counted tag records. The version check is split across a BackgroundWorker pair: the
' DoWork handler fills QuesVersionCheckFiles and the completion handler reads it to colour a
' status label. The comparer classes give the orderings used when sorting answers, counts and
' segments.
Imports System.ComponentModel
Imports System.Data.SQLite
Imports System.IO

Partial Module ModQues
    ''' <summary>
    ''' Path of the official question file; only its file name is matched against remote file names
    ''' in the version check.
    ''' </summary>
    Public QuesFileOfficial As String
    ''' <summary>
    ''' Path of the SQLite segments database read by QuesSegsDbLoad, which returns Nothing when this
    ''' file does not exist.
    ''' </summary>
    Public QuesFileSegs As String
    ''' <summary>
    ''' Word prefixes, suffixes and interior fragments shared by enough words to count as subjects,
    ''' filled by QuesWordSubjectCreate.
    ''' </summary>
    Public QuesWordSubjectBegs As List(Of String)
    Public QuesWordSubjectEnds As List(Of String)
    Public QuesWordSubjectMids As List(Of String)
    ''' <summary>
    ''' Status label recoloured by the version check; its Tag text is appended to the message shown.
    ''' </summary>
    Public QuesVersionCheckLab As Label
    Public QuesHomographs As List(Of StructEntry)
    Public QuesHomophones As List(Of StructEntry)
    ''' <summary>
    ''' Words never accepted as subjects, checked both when subjects are built and when they are
    ''' filtered.
    ''' </summary>
    Public QuesNaughtys As String()
    ''' <summary>
    ''' Written by the DoWork handler on the worker thread and read by the completion handler, so it
    ''' is only current after the worker finishes.
    ''' </summary>
    Public QuesVersionCheckFiles As List(Of StructFtpFile)

    ''' <summary>
    ''' Returns True only when the upload succeeds; otherwise the function result keeps its default
    ''' False and no notification is sent.
    ''' </summary>
    Public Function QuesFilePost(Frm As Form, Control As StructSqlControl, Qi As StructQuesQi, LocalFile As String, RemoteFile As String, RemoteRoute As String _
                                 , VersionFlag As Boolean, Author As String, ShowMessages As Boolean) As Boolean

        ' Qi and the control data are written into a temporary copy, so the local file on disk is
        ' left unchanged by posting.
        Dim TempFileQw As New FileInfo(PathAppDataTemp & "\Temp" & ExtWithDot(EnumExt.qwriter))
        Dim ActualFileQw As New FileInfo(LocalFile)

        ActualFileQw.CopyTo(TempFileQw.FullName, True)
        QuesQiSave(TempFileQw.FullName, Qi, False)
        SQLiteDbControlSave(TempFileQw.FullName, Control, False)

        Dim PostFileQw As New FileInfo(LocalFile)
        ' Uploads go into a season-specific subfolder under the remote route.
        Dim Route As String = RemoteRoute & "/" & ModInfo.SeasonAndSub

        If FtpUpload(EnumFtpConnectTo.BrideRexCom, TempFileQw, Route, RemoteFile, False, PostFileQw.Name, "") Then

            Dim Msg As New List(Of String)
            Msg.Add("File posted:")
            Msg.Add("   From: " & Author)
            Msg.Add("   Season: " & ModInfo.Season)
            Msg.Add("   Org: " & ModInfo.Orgcodex.ToString)
            Msg.Add("   File: " & RemoteFile)

            Dim EmailFrom As String = String.Empty
            Dim EmailTo As String = String.Empty
            ' The notification's sender and recipient pair depends on the current organization
            ' code.
            If OrgcodexIn({EnumOrgcodex.BBT, EnumOrgcodex.BBB}) Then
                EmailFrom = "office@league.example"
                EmailTo = "noreply@league.example"
            Else
                EmailFrom = "support@vendor.example"
                EmailTo = "noreply@vendor.example"
            End If
            ' The message lines are joined with HTML line breaks for the email body.
            EmailSend(EnumFtpConnectTo.BrideRexComEmail, ProgInfo.Id.ToString, EmailFrom, EmailTo, "File Posted", Join(Msg.ToArray, "<br>"), False, True, False)

            QuesFilePost = True
        End If

    End Function

    ''' <summary>
    ''' A word is safe only when it is neither a homograph, a homophone, nor a possessive or plural;
    ''' any match falls through to the default False.
    ''' </summary>
    Public Function IsSafeWord(Arg As String) As Boolean

        If Not IsHomo(QuesHomographs, Arg) Then
            If Not IsHomo(QuesHomophones, Arg) Then
                If Not IsPossessiveOrPlural(Arg) Then
                    Return True
                End If
            End If
        End If

    End Function

    ''' <summary>
    ''' Upper-cases the argument and then compares it exactly against each entry's Text, so entries
    ''' only match if their Text is stored in upper case.
    ''' </summary>
    Public Function IsHomo(Homos As List(Of StructEntry), Arg As String) As Boolean
        Arg = Arg.ToUpper
        For Each Homo As StructEntry In Homos
            If Arg = Homo.Text Then Return True
        Next
    End Function

    Public Function IsPossessiveOrPlural(Arg As String) As Boolean

        Arg = Arg.ToUpper

        ' Any "'S" inside the word, or a trailing apostrophe, counts as possessive without a
        ' lookup.
        If Arg.Contains("'S") Or Arg.EndsWith("'") Then
            Return True
        ElseIf Arg.EndsWith("S") Then
            ' A trailing S counts as plural only when the word plus an apostrophe exists in the
            ' word list; for example "KINGS" is tested by looking up "KINGS'".
            Dim WordxKey As Integer = WordWordx(Arg & "'")
            If WordxKey > 0 Then Return True
        End If

    End Function

    ''' <summary>
    ''' Builds subject lists from every word in TextData.Wordxs starting at index 1, skipping
    ''' numbers and common words.
    ''' </summary>
    Private Sub QuesWordSubjectCreate()

        Dim Begs As New List(Of String)
        Dim Ends As New List(Of String)
        Dim Mids As New List(Of String)

        For Wordx = 1 To TextData.Wordxs.Length - 1
            If Val(TextData.Wordxs(Wordx).Word) <> 0 Then Continue For
            If IsCommonWord(TextData.Wordxs(Wordx).Word) Then Continue For
            ' Takes prefixes and suffixes of 1 to 4 characters that are shorter than the word;
            ' "LOVE" gives L, LO, LOV and E, VE, OVE.
            For i = 1 To 4
                If i < TextData.Wordxs(Wordx).Word.Length Then
                    Begs.Add(TextData.Wordxs(Wordx).Word.Substring(0, i))
                    Ends.Add(TextData.Wordxs(Wordx).Word.Substring(TextData.Wordxs(Wordx).Word.Length - i))
                End If
            Next
            ' Interior fragments of 2 to 4 characters never include the first or last letter: j
            ' runs from 1 to Length-i-1. "GRACE" with i=2 gives RA and AC.
            For i = 2 To 4
                Dim Temps As New List(Of String)
                Dim MaxDiscardChars As Integer = TextData.Wordxs(Wordx).Word.Length - i - 1
                For j = 1 To MaxDiscardChars
                    Dim Temp As String = TextData.Wordxs(Wordx).Word.Substring(j, i)
                    ' Fragments are de-duplicated within one word, so a fragment's later count is
                    ' the number of words containing it, not its number of occurrences.
                    If Temps.IndexOf(Temp) = -1 Then Temps.Add(Temp)
                Next
                Mids.AddRange(Temps)
            Next
        Next

        QuesWordSubjectBegs = QuesWordSubjectCreateSave(Begs, "Begs")
        QuesWordSubjectEnds = QuesWordSubjectCreateSave(Ends, "Ends")

        QuesWordSubjectMids = QuesWordSubjectCreateSave(Mids, "Mids")
        ' Every single letter A to Z is always added to Mids after filtering, whatever its
        ' frequency.
        For i = Asc("A") To Asc("Z")
            QuesWordSubjectMids.Add(Chr(i))
        Next

    End Sub

    ''' <summary>
    ''' Sorts the fragments and counts runs of equal values; a value is kept only if it occurs at
    ''' least 4 times, contains no apostrophe and is not in QuesNaughtys.
    ''' </summary>
    Private Function QuesWordSubjectCreateSave(Tests As List(Of String), Tag As String) As List(Of String)

        Tests.Sort()

        Dim Subjects As New List(Of String)
        Dim Count As Integer

        ' The loop runs one past the end with Test left empty, so the last run is still flushed
        ' and checked. For example AB,AB,AB,AB,CD keeps AB, found at i=4.
        For i = 0 To Tests.Count
            Dim Test As String = String.Empty
            If i <= Tests.Count - 1 Then Test = Tests.Item(i)
            Dim Prev As String = String.Empty
            If i > 0 Then Prev = Tests.Item(i - 1)
            If i > 0 And Test <> Prev Then
                If Count >= 4 Then
                    If Prev.IndexOf("'") = -1 And Array.IndexOf(QuesNaughtys, Prev) = -1 Then
                        Subjects.Add(Prev)
                    End If
                End If
                ' The count resets to 0 and the following increment makes it 1 for the first item
                ' of the new run.
                Count = 0
            End If
            Count += 1
        Next

        Return Subjects

    End Function

    ''' <summary>
    ''' Picks a random length from Lengths, then picks a random subject of exactly that length from
    ''' Args.
    ''' </summary>
    Public Function QuesWordSubjectGet(Args As List(Of String), Lengths() As Integer) As String

        Dim Subject As String = String.Empty
        Dim Length As Integer = Lengths(RandomGet(0, Lengths.Length - 1))
        Dim Subjects As List(Of String) = QuesWordSubjectFilter(Args, Length)
        Subject = Subjects(RandomGet(0, Subjects.Count - 1))

        Return Subject

    End Function

    ''' <summary>
    ''' Keeps only words of the requested length, dropping listed excluded words and "FU".
    ''' </summary>
    Private Function QuesWordSubjectFilter(Args As List(Of String), Length As Integer) As List(Of String)

        Dim NewArgs As New List(Of String)
        For Each Arg As String In Args
            If Arg.Length <> Length Then
                'Skip
            ElseIf Array.IndexOf(QuesNaughtys, Arg) <> -1 Then
                'Skip  naughty word
            ElseIf Arg = "FU" Then
                'Skip
            Else
                NewArgs.Add(Arg)
            End If
        Next

        Return NewArgs

    End Function

    ''' <summary>
    ''' Returns Nothing when the database file is missing or the query returns no rows; otherwise it
    ''' returns one segment per row.
    ''' </summary>
    Public Function QuesSegsDbLoad(Range As StructRange, SqlOther As String, ShowProgress As Boolean) As StructQuesSeg()

        Dim Rv As StructQuesSeg() = Nothing

        Dim SegsFile As New FileInfo(QuesFileSegs)
        If SegsFile.Exists Then

            Dim SqlWheres As New List(Of String)
            ' The range clause on SegsRefx is added only when the range has a non-zero Type;
            ' SqlOther is combined with it through SqlWhere.
            If Range.Type Then
                SqlWheres.Add(RangeSql(Range, "SegsRefx", False, False, False))
            End If
            If SqlOther <> "" Then
                SqlWheres.Add(SqlOther)
            End If
            Dim SqlWhereText As String = SqlWhere(SqlWheres)

            Dim LinesCount As Integer
            Dim Line As Integer
            Dim StructQuesSegs As New List(Of StructQuesSeg)

            Dim Cnn As SQLiteConnection = SQLiteConn(QuesFileSegs)
            ' Rows come back ordered by reference, then word position, then word length, and the
            ' array keeps that order.
            Dim Dr As SQLiteDataReader = SQLiteDr(Cnn, "SELECT * FROM Segs" & SqlWhereText & " ORDER BY SegsRefx, SegsWpos, SegsWlen", LinesCount)

            If Dr.HasRows Then
                Do Until Not Dr.Read
                    UpdateProgress(ShowProgress, Line, LinesCount, "")

                    Dim Key As Integer = SqlGetValueInt(Dr, "SegsKey")
                    Dim Guid As New Guid(SqlGetValueStr(Dr, "SegsGuid"))
                    Dim Source As EnumQuesSegsSource = SqlGetValueInt(Dr, "SegsSource")
                    Dim Answer As String = SqlGetValueStr(Dr, "SegsAnswer")
                    Dim Refx As Integer = SqlGetValueInt(Dr, "SegsRefx")
                    Dim Wpos As Integer = SqlGetValueInt(Dr, "SegsWpos")
                    Dim Wlen As Integer = SqlGetValueInt(Dr, "SegsWlen")
                    Dim WordxKey As Integer = SqlGetValueInt(Dr, "SegsWordxKey")
                    Dim Keywordx As Integer = SqlGetValueInt(Dr, "SegsKeywordx")
                    Dim Question As String = SqlGetValueStr(Dr, "SegsQuestion")
                    Dim QuestionRaw As String = SqlGetValueStr(Dr, "SegsQuestionRaw")
                    Dim UsedCount As Integer = SqlGetValueInt(Dr, "SegsUsedCount")
                    Dim Listids As List(Of EnumListid) = QuesSegsListidsGet(SqlGetValueStr(Dr, "SegsListids"))

                    Dim StructQuesSeg As New StructQuesSeg
                    StructQuesSeg.Key = Key
                    StructQuesSeg.Guid = Guid
                    StructQuesSeg.Source = Source
                    StructQuesSeg.Location.Refx = Refx
                    StructQuesSeg.Location.Wpos = Wpos
                    StructQuesSeg.Location.Wlen = Wlen
                    StructQuesSeg.WordxKey = WordxKey
                    StructQuesSeg.Keywordx = Keywordx
                    StructQuesSeg.Listids = Listids
                    StructQuesSeg.Answer = Answer
                    StructQuesSeg.Question = Question
                    StructQuesSeg.QuestionRaw = QuestionRaw
                    StructQuesSeg.UsedCount = UsedCount
                    ' Each loaded segment gets a fresh random value, read by comparers that sort
                    ' on Random.
                    StructQuesSeg.Random = RandomGet(1, -1)
                    StructQuesSegs.Add(StructQuesSeg)
                Loop
                If StructQuesSegs.Count > 0 Then
                    Rv = StructQuesSegs.ToArray
                End If
                ' Resets the progress display once all rows are read.
                UpdateProgress(ShowProgress, 0, 0, "")
            End If

            ' The reader is closed before its connection; both are released even when no rows were
            ' found.
            Dr.Close()
            Dr.Dispose()
            Cnn.Close()
            Cnn.Dispose()

        End If

        Return Rv

    End Function

    ''' <summary>
    ''' Splits codes on "~" and ignores empty pieces, so "A~~B" gives two codes; a code that maps to
    ''' the zero enum value is dropped by the truth test.
    ''' </summary>
    Public Function QuesSegsListidsGet(ListidCodes As String) As List(Of EnumListid)

        Dim Rv As New List(Of EnumListid)
        If ListidCodes <> "" Then
            Dim Codes() As String = ListidCodes.Split(New String() {"~"}, StringSplitOptions.RemoveEmptyEntries)
            For Each Code As String In Codes
                Dim Listid As EnumListid = ListidFromCode(Code)
                If Listid Then
                    Rv.Add(Listid)
                End If
            Next
        End If

        Return Rv

    End Function

    ''' <summary>
    ''' Sorts a copy as an array with the segment comparer, then refills the same list object, so
    ''' every holder of that list sees the new order.
    ''' </summary>
    Public Sub QuesSegsSortFromList(Sortorder As EnumSortOrder, ByRef Segs As List(Of StructQuesSeg))

        Dim Rv() As StructQuesSeg = Segs.ToArray
        Array.Sort(Rv, New IComparerSortQuesSeg(Sortorder))
        Segs.Clear()
        Segs.AddRange(Rv)

    End Sub

    Public Sub QuesFileOpenFixes(File As String)

        Dim Info As New FileInfo(File)
        If Not Info.Exists Then Exit Sub

    End Sub

    ''' <summary>
    ''' Collects the distinct category headers in each set. Qd.Setx must lie between 0 and SetMax,
    ''' and Setxs counts the headers found for each set.
    ''' </summary>
    Public Sub QuesCatboardPost(File As String, Qds() As StructQuesQd, SetMax As Integer, ByRef Qi As StructQuesQi)

        Dim Setids() As List(Of String)
        Dim Setxs() As Integer
        ReDim Setids(SetMax)
        ReDim Setxs(SetMax)

        Dim Setx As Integer
        For Setx = 0 To SetMax
            Setids(Setx) = New List(Of String)
        Next

        For Each Qd As StructQuesQd In Qds
            If Not Setids(Qd.Setx).Contains("{CATEGORY}" & Qd.Header) Then
                Setids(Qd.Setx).Add("{CATEGORY}" & Qd.Header)
                Setxs(Qd.Setx) += 1
            End If
        Next

        Dim Filename As String = FilenameEdit(File, True)

    End Sub

    ''' <summary>
    ''' Merges consecutive sequence records with the same Refx into one entry of Kind 2. RefxLow is
    ''' the first Refx of a group and RefxHigh the last.
    ''' </summary>
    Public Function QuesQdsFromSqs(Range As StructRange) As StructQuesQd()
        Dim Rv() As StructQuesQd = Nothing
        Dim Sqs() As StructSq = SqDbread(Range)
        Dim Qdn As Integer
        Dim RefxPrev As Integer
        If Sqs IsNot Nothing Then
            For Each Sq In Sqs
                ' RefxPrev starts at 0, so the first record with a non-zero Refx always opens a
                ' new entry.
                If RefxPrev <> Sq.Refx Then
                    ReDim Preserve Rv(Qdn)
                    Rv(Qdn).Kind = 2
                    Rv(Qdn).RefxLow = Sq.Refx
                    Qdn += 1
                End If
                StringAddDelim(Rv(Qdn - 1).Question, vbLf)
                ' Appends each question and its answer on separate lines; "=" in the answer
                ' becomes "--".
                Rv(Qdn - 1).Question &= Sq.Question & vbLf & Sq.Answer.Replace("=", "--")
                Rv(Qdn - 1).RefxHigh = Sq.Refx
                RefxPrev = Sq.Refx
            Next
        End If
        ' Returns Nothing when SqDbread returns nothing.
        Return Rv
    End Function

    ''' <summary>
    ''' Builds the per-quiz and total coverage headings from the coverages read from the file.
    ''' </summary>
    Public Function QuesCoveragesPop(File As String, FormatSettings As StructQuesFormatSettings, Setxs As Integer()) As StructQuesFormatSettings

        Dim Rv As StructQuesFormatSettings = FormatSettings
        Rv.Coverages = QuesFileToCoverages(File)

        ' Turns a set index into a quiz number: if the first coverage starts at quiz 3, the offset
        ' is 2 and set 1 maps to quiz 3.
        Dim CoverageOffset As Integer = Rv.Coverages(0).QuizLow - 1

        Dim RefxHigh As Integer

        ' The headings array has slots 0 to 99 and is indexed by set, so each Setx must stay
        ' within that range.
        ReDim Rv.CoverageHeadingByQuiz(99)

        For Each Setx In Setxs
            Dim CoverageEnd As StructQuesCoverage = QuesCoverageFromSetx(Rv.Coverages, Setx + CoverageOffset)

            Dim RefxLow As Integer = 1
            ' In forced breakdown mode the cumulative range starts at the first forced verse
            ' instead of reference 1.
            If ForceBreakdownMode Then RefxLow = ForceBreakdownModeAllVerses(0).Key

            Rv.CoverageHeadingByQuiz(Setx) = "(" & RefxFormat(RefxLow, CoverageEnd.RefxHigh, EnumRefStyle.Maxi) & " New Coverage " & _
                                            RefxFormat(CoverageEnd.RefxLow, CoverageEnd.RefxHigh, EnumRefStyle.Maxi) & " (" & CoverageEnd.NewVerses.ToString & " verses))"
        Next

        ' Keeps the RefxHigh of the last coverage whose RefxHigh is positive.
        For Each Coverage In Rv.Coverages
            If Coverage.RefxHigh > 0 Then RefxHigh = Coverage.RefxHigh
        Next

        Dim RefxHighFormatted As String = String.Empty
        Dim VerseHigh As Integer

        If ForceBreakdownMode Then
            RefxHighFormatted = RefxFormat(RefxHigh, 0, EnumRefStyle.Maxi)
            ' In breakdown mode the verse count comes from the verse's locator; otherwise RefxHigh
            ' itself is used as the count.
            VerseHigh = TextData.Verses(RefxHigh)._Locator
        Else
            RefxHighFormatted = RefxFormat(RefxHigh, 0, EnumRefStyle.Full)
            VerseHigh = RefxHigh
        End If

        Rv.CoverageHeadingTotal = FormatSettings.Qi.Package & " (Thru " & RefxHighFormatted & " – " & VerseHigh.ToString & " verses)"

        Return Rv

    End Function

    ''' <summary>
    ''' Only the AG organization gets auto tags: Quote and Hero give #QUOTE, Essence and Mcat give
    ''' #ESSENCE, and every other case gives an empty string.
    ''' </summary>
    Public Function QuesAutoTagsGet(Qd As StructQuesQd) As String

        Dim Rv As String = String.Empty

        Select Case ModInfo.Orgcodex
            Case EnumOrgcodex.AG
                Select Case Qd.Kind
                    Case StructQuesQd.EnumKind.Quote, StructQuesQd.EnumKind.Hero
                        Rv = "#" & EnumQuesAutoTags.QUOTE.ToString
                    Case StructQuesQd.EnumKind.Essence, StructQuesQd.EnumKind.Mcat
                        Rv = "#" & EnumQuesAutoTags.ESSENCE.ToString
                End Select
        End Select

        Return Rv

    End Function

    ''' <summary>
    ''' TagInfos is passed by reference and shared across all entries, so counts build up over the
    ''' whole set; the returned list holds only tags seen for the first time.
    ''' </summary>
    Public Function QuesTagInfosFromQds(Qds() As StructQuesQd, ByRef TagInfos() As StructQuesTagInfo) As List(Of StructQuesTagInfo)

        Dim Rv As New List(Of StructQuesTagInfo)

        If Not Qds Is Nothing Then
            For Each Qd As StructQuesQd In Qds

                Dim AddTagInfos As List(Of StructQuesTagInfo) = ModQues.QuesTagInfosFromQd(Qd, TagInfos)
                Rv.AddRange(AddTagInfos)

            Next
        End If

        Return Rv

    End Function

    ''' <summary>
    ''' Index 0 holds auto tags and index 1 holds user tags, and that index becomes the Type of a
    ''' new tag record.
    ''' </summary>
    Public Function QuesTagInfosFromQd(Qd As StructQuesQd, ByRef TagInfos() As StructQuesTagInfo) As List(Of StructQuesTagInfo)

        Dim Rv As New List(Of StructQuesTagInfo)
        ' TagInfosMax serves as the next free slot when a new tag is appended.
        Dim TagInfosMax As Integer = ArrayMax(TagInfos)

        Dim Codes() As String = {Qd.AutoTags, Qd.Tags}
        For i As Integer = 0 To Codes.Length - 1
            If Codes(i) <> "" Then

                ' Tags are separated by single spaces after trimming.
                Dim CodeWords() As String = Codes(i).Trim.Split(Chr(32))

                For Each CodeWord As String In CodeWords

                    Dim TagIndex As Integer = -1
                    ' A lookup matches on Text only, so a word that appears as both an auto tag
                    ' and a user tag shares one record, which keeps the Type of whichever came
                    ' first.
                    If Not TagInfos Is Nothing Then TagIndex = Array.FindIndex(TagInfos, Function(TagInfo) TagInfo.Text = CodeWord)

                    If TagIndex = -1 Then

                        Dim TagInfo As New StructQuesTagInfo
                        TagInfo.Type = i
                        TagInfo.Text = CodeWord
                        TagInfo.Count = 0
                        TagInfo.Min = -1
                        TagInfo.Max = -1
                        Rv.Add(TagInfo)

                        TagInfo.Count = 0
                        ReDim Preserve TagInfos(TagInfosMax)
                        TagInfos(TagInfosMax) = TagInfo
                        TagIndex = TagInfosMax
                        TagInfosMax += 1

                    End If

                    ' Every occurrence increments the shared record, including the first
                    ' occurrence that created it.
                    TagInfos(TagIndex).Count += 1

                Next
            End If
        Next

        Return Rv

    End Function

    ''' <summary>
    ''' Runs on the background worker thread and lists remote files whose names start with the
    ''' season and org prefix.
    ''' </summary>
    Public Sub QuesVersionCheckDoWork(ByVal sender As System.Object, ByVal e As System.ComponentModel.DoWorkEventArgs)
        Dim PrefixMask As String = FtpStartsWithSeasonAndOrgcode() & "*"
        QuesVersionCheckFiles = FtpUpdatesFindFiles(ModInfo.Drivers, EnumFtpConnectTo.BrideRexCom, "/Question-Pro/" & ModInfo.SeasonAndSub, PrefixMask, PathAppDataDownloads, "", False)
    End Sub

    ''' <summary>
    ''' Runs after DoWork completes. It compares the local and remote versions of the file whose
    ''' name matches the official file, ignoring case.
    ''' </summary>
    Public Sub QuesVersionCheckRunWorkerCompleted(ByVal sender As System.Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs)

        Dim LocalVersion As Integer
        Dim RemoteVersion As Integer

        If QuesVersionCheckFiles.Count > 0 Then
            Dim OfficialFile As New FileInfo(QuesFileOfficial)
            Dim Filename As String = OfficialFile.Name
            For Each FtpFile As StructFtpFile In QuesVersionCheckFiles
                If FtpFile.RemoteFilenameEdit.ToLower = Filename.ToLower Then
                    RemoteVersion = FtpFile.RemoteVersion
                    LocalVersion = FtpFile.LocalVersion
                End If
            Next
        End If

        ' FtpResult reflects the state left by the FTP listing; connection failures show yellow
        ' and skip the version comparison.
        Select Case FtpResult
            Case EnumFtpResult.NotConnected
                QuesVersionCheckLab.BackColor = Color.Yellow
                QuesVersionCheckLab.Text = "Cannot connect to internet."
            Case EnumFtpResult.InternetError
                QuesVersionCheckLab.BackColor = Color.Yellow
                QuesVersionCheckLab.Text = "Internet error."
            Case Else
                QuesVersionCheckLab.ForeColor = Color.White
                ' The label turns red only when the versions differ and a remote version was
                ' found; a remote version of 0 counts as up to date.
                Select Case LocalVersion <> RemoteVersion And RemoteVersion > 0
                    Case True
                        QuesVersionCheckLab.BackColor = Color.Red
                        QuesVersionCheckLab.Text = "Click here to update: " & QuesVersionCheckLab.Tag
                    Case Else
                        QuesVersionCheckLab.BackColor = Color.Green
                        QuesVersionCheckLab.Text = "Up to date: " & QuesVersionCheckLab.Tag
                End Select
                ' Keeps the label aligned to the right edge of its parent after its text changes.
                QuesVersionCheckLab.Left = QuesVersionCheckLab.Parent.ClientSize.Width - QuesVersionCheckLab.Width
        End Select

    End Sub

    ''' <summary>
    ''' Counts the non-common words over all answers, skipping parse index 0, and divides by 4.
    ''' </summary>
    Public Function QuesSpeedCalc(Qd As StructQuesQd) As Integer
        Dim AvgSpeed As Integer
        Dim Map As StructQuesMap = QuesMap(Qd)
        If Map.Answers IsNot Nothing AndAlso Map.Answers.Length > 0 Then
            Dim answerNwords As Integer
            For Each answer As StructQuesMap.StructMapAnswer In Map.Answers
                Dim parses As StructParse() = ParseGeneric(answer.Edit, 0, True, "")
                For i = 1 To parses.Length - 1
                    If IsCommonWord(parses(i).Word) = False Then answerNwords += 1
                Next
            Next
            Dim answerAvg As Single = answerNwords / 4.0
            ' Exactly 0 gives 0 and exactly 1 (four words) gives 1; any other average gives 2, so
            ' three words (0.75) also give 2.
            Select Case answerAvg
                Case Is = 0 : AvgSpeed = 0
                Case Is = 1 : AvgSpeed = 1
                Case Else : AvgSpeed = 2
            End Select
        End If
        Return AvgSpeed
    End Function

    ''' <summary>
    ''' Orders answers by text length and then by word position; answers equal on both compare as 0.
    ''' </summary>
    Friend Class IComparerSortMapAnswer
        Implements IComparer
        Private SortOrder As EnumSortOrder
        Public Sub New(ByVal InSortOrder As EnumSortOrder)
            SortOrder = InSortOrder
        End Sub

        Private Function IComparer_Compare(ByVal InX As Object, ByVal InY As Object) As Integer Implements IComparer.Compare
            Dim X As StructQuesMap.StructMapAnswer = DirectCast(InX, StructQuesMap.StructMapAnswer)
            Dim Y As StructQuesMap.StructMapAnswer = DirectCast(InY, StructQuesMap.StructMapAnswer)
            Dim rv As Integer

            Select Case SortOrder
                Case EnumSortOrder.ShortestToLongest
                    Select Case True
                        Case X.Edit.Length <> Y.Edit.Length : rv = X.Edit.Length.CompareTo(Y.Edit.Length)
                        Case X.Location.Wpos <> Y.Location.Wpos : rv = X.Location.Wpos.CompareTo(Y.Location.Wpos)
                    End Select
                Case EnumSortOrder.LongestToShortest
                    Select Case True
                        ' Subtracting from 99999 reverses the length order so longer answers come
                        ' first.
                        Case X.Edit.Length <> Y.Edit.Length : rv = (99999 - X.Edit.Length).CompareTo(99999 - Y.Edit.Length)
                        Case X.Location.Wpos <> Y.Location.Wpos : rv = X.Location.Wpos.CompareTo(Y.Location.Wpos)
                    End Select
            End Select

            IComparer_Compare = rv
        End Function
    End Class

    ''' <summary>
    ''' Only the Random order is handled: by random value, then Refx, then text; other orders and
    ''' full ties return 0.
    ''' </summary>
    Friend Class IComparerSortAnswer
        Implements IComparer
        Private SortOrder As EnumSortOrder
        Public Sub New(InSortOrder As EnumSortOrder)
            SortOrder = InSortOrder
        End Sub
        Private Function IComparer_Compare(ByVal InX As Object, ByVal InY As Object) As Integer Implements IComparer.Compare
            Dim X As StructQuesAnswer = DirectCast(InX, StructQuesAnswer)
            Dim Y As StructQuesAnswer = DirectCast(InY, StructQuesAnswer)
            Select Case SortOrder
                Case EnumSortOrder.Random
                    Select Case True
                        Case X.Random <> Y.Random : Return X.Random.CompareTo(Y.Random)
                        Case X.Refx <> Y.Refx : Return X.Refx.CompareTo(Y.Refx)
                        Case X.Text <> Y.Text : Return X.Text.CompareTo(Y.Text)
                    End Select
            End Select
        End Function
    End Class

    ''' <summary>
    ''' The Value order sorts counts from highest to lowest by subtracting from 999, with ties
    ''' broken by question text.
    ''' </summary>
    Friend Class IComparerSortQuesCount
        Implements IComparer
        Private SortOrder As EnumSortOrder
        Public Sub New(InSortOrder As EnumSortOrder)
            SortOrder = InSortOrder
        End Sub
        Private Function IComparer_Compare(ByVal InX As Object, ByVal InY As Object) As Integer Implements IComparer.Compare
            Dim X As StructQuesCount = DirectCast(InX, StructQuesCount)
            Dim Y As StructQuesCount = DirectCast(InY, StructQuesCount)
            Select Case SortOrder
                Case EnumSortOrder.Value
                    Select Case True
                        Case X.Count <> Y.Count : Return (999 - X.Count).CompareTo(999 - Y.Count)
                        Case X.Question <> Y.Question : Return X.Question.CompareTo(Y.Question)
                    End Select
            End Select
        End Function
    End Class

    Partial Friend Class IComparerSortQuesQd
        Implements IComparer
        ''' <summary>
        ''' The sort order chosen at construction and used by this comparer.
        ''' </summary>
        Private SortOrder As EnumSortOrder
        Public Sub New(InSortOrder As EnumSortOrder)
            SortOrder = InSortOrder
        End Sub
    End Class

End Module
