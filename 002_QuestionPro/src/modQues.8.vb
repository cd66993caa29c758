' Reads question records from SQLite question files into arrays of StructQuesQd, narrows and
' orders them, and renders single records as marked-up text. QuesConnToQd builds the SELECT, maps
' each row through QuesQdMap and stamps it with its file name and a random Sort value; the key,
' search and range loaders reach records through QuesFileToQd and then rewrite Sort so
' IComparerSortQuesQd yields the order they need. QuesFormat and QuesFormatTabs both branch on
' ModCommon.ModInfo.Orgcodex, so text layout and tab stops for one organization must be changed
' together. Module-level SettingsQues and QuesJeopardyPoints are read during formatting and must
' be filled before it.
Imports System.Data.SQLite
Imports System.IO

'***********************************************************************************************************************************
Partial Module ModQues
   ''' <summary>
   ''' Two-dimensional settings table; formatting reads row 0, for example the AG indent at (0,
   ''' FormatIndent).
   ''' </summary>
   Public SettingsQues(,) As ModSettingsFile.StructSettings
   ''' <summary>
   ''' Points shown per question part, indexed by the part's position in QuesFormat_BBX, so it needs
   ''' at least as many entries as a Jeopardy question has parts.
   ''' </summary>
   Public QuesJeopardyPoints() As Integer

   ''' <summary>
   ''' Runs a query against an open connection and returns every row as a StructQuesQd, or Nothing
   ''' when no rows come back. Sql may be a full SELECT, a bare condition or empty. The ORDER BY
   ''' from QuesSqlOrderby is always appended, and the Random and Kind orders are then re-sorted in
   ''' memory.
   ''' </summary>
   Private Function QuesConnToQd(ByRef Conn As SQLiteConnection, ByVal Sql As String, ByVal SortOrder As ModCommon.EnumSortOrder, ByVal ShowProgressFlag As Boolean) As ModQues.StructQuesQd()
      ' The file path is taken from after the first "=" in the connection string. It is then
      ' passed through ModCommon.Truncate with ";" and stripped of surrounding double quotes,
      ' giving a path FileInfo can use.
      Dim ConnFile As String = Conn.ConnectionString.Substring(Conn.ConnectionString.IndexOf("=") + 1)
      Dim FileItem As FileInfo
      Dim QxFlag As Boolean
      Dim Qi As ModQues.StructQuesQi
      Dim QdList As List(Of ModQues.StructQuesQd)
      Dim RowCount As Integer
      Dim Reader As SQLiteDataReader
      Dim Qds() As ModQues.StructQuesQd

      ConnFile = ModCommon.Truncate(ConnFile, ";", "")
      ConnFile = ConnFile.Trim(""""c)
      FileItem = New FileInfo(ConnFile)
      QxFlag = ModCommon.ExtFromFile(ConnFile) = ModCommon.EnumExt.qx
      ' For the PH organization, a caller-supplied query that never mentions Qx turns off the
      ' qx-specific mapping, even when the file has the qx extension.
      If Sql <> "" AndAlso (ModCommon.OrgcodexIn(ModCommon.EnumOrgcodex.PH) And Not Sql.Contains("Qx")) Then QxFlag = False
      ' A null Sql becomes empty here so that ToUpper below cannot fail.
      Sql = If(Sql, "")
      ' Anything not starting with SELECT is treated as a condition. For example, "QuesSet=2"
      ' becomes SELECT * FROM Ques followed by whatever ModSql.SqlWhere builds from it.
      If Not Sql.ToUpper().StartsWith("SELECT") Then Sql = ("SELECT * FROM Ques " & ModSql.SqlWhere(Sql)).Trim()
      ' The ORDER BY is appended unconditionally, so a full SELECT passed in must not carry its
      ' own ORDER BY.
      Sql &= QuesSqlOrderby(SortOrder)
      ' The file's info record is read once before the rows and is handed to QuesQdMap for every
      ' row.
      Qi = QuesConnToQi(Conn, False)
      QdList = New List(Of ModQues.StructQuesQd)
      ' RowCount comes back by reference and serves as the progress-bar total.
      Reader = ModSql.SQLiteDr(Conn, Sql, RowCount)
      If Reader.HasRows Then
         Dim Qd As ModQues.StructQuesQd
         Do While Reader.Read()
            ModCommon.UpdateProgress(ShowProgressFlag, QdList.Count, RowCount, "")
            Qd = QuesQdMap(Qi, Reader, QxFlag)
            Qd.Filename = FileItem.Name
            ' Every record gets a random Sort value; the Random case below sorts on this field.
            Qd.Sort = ModCommon.RandomGet(0, -1)
            QdList.Add(Qd)
         Loop
         ' Resets the progress display once all rows are read.
         ModCommon.UpdateProgress(ShowProgressFlag, 0, 0, "")
      End If
      Reader.Close()
      Reader.Dispose()
      ' Callers test for Nothing rather than for an empty array.
      Qds = Nothing
      If QdList.Count > 0 Then
         Qds = QdList.ToArray()
         ' Random sorts on the random Sort stamped above, and Kind sorts by kind. Every other
         ' order keeps the row order from the SQL ORDER BY.
         Select Case SortOrder
            Case ModCommon.EnumSortOrder.Random
               Array.Sort(Qds, New ModQues.IComparerSortQuesQd(ModCommon.EnumSortOrder.Sort))
            Case ModCommon.EnumSortOrder.Kind
               Array.Sort(Qds, New ModQues.IComparerSortQuesQd(SortOrder))
         End Select
      End If
      Return Qds
   End Function
   ''' <summary>
   ''' For each file whose extension differs from NewExt, the new extension is first written into
   ''' the database's control record, then the file is copied under the new name and the original is
   ''' deleted. The closing message counts every file passed in, including those skipped because
   ''' they already had the extension.
   ''' </summary>
   Public Sub QuesFileConvertExt(ByVal Files() As String, ByVal NewExt As ModCommon.EnumExt, ByVal ShowMessage As Boolean)
      ModCommon.UpdateCursor(True, Cursors.WaitCursor)
      For Each FileName As String In Files
         Dim FileItem As New FileInfo(FileName)
         Dim OldExt As ModCommon.EnumExt = ModCommon.ExtFromFile(FileItem.FullName)
         If Not OldExt = NewExt Then
            Dim SqlControl As ModSql.StructSqlControl = ModSql.SQLiteDbControlRead(FileItem.FullName)
            SqlControl.Extension = ModCommon.ExtWithDot(NewExt)
            ModSql.SQLiteDbControlSave(FileItem.FullName, SqlControl, False)
            ' The old extension text is replaced wherever it occurs in the file name.
            Dim NewFileName As String = Path.Combine(FileItem.DirectoryName, FileItem.Name.Replace(ModCommon.ExtWithDot(OldExt), ModCommon.ExtWithDot(NewExt)))
            FileItem.CopyTo(NewFileName, True)
            FileItem.Delete()
            ' Leaves the current path at the folder of the last file converted.
            ModCommon.PathCurrent = FileItem.DirectoryName
         End If
      Next
      ModCommon.UpdateCursor(True, Cursors.Default)
      If ShowMessage Then MessageBox.Show("Files converted: " & Files.Length.ToString(), ModCommon.ProgTitle(), MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
   End Sub
   ''' <summary>
   ''' Loads the records whose keys are in Keys, then reorders them to match Keys. Each record's
   ''' Sort becomes its position in Keys; for Keys {42, 7, 19}, record 7 gets Sort 1 and ends up
   ''' second. Keys with no record are simply absent. For a key listed twice, IndexOf gives its
   ''' first position, and the record appears once.
   ''' </summary>
   Public Function QuesKeysToQds(ByVal File As String, ByVal Keys() As Integer, ByVal ShowProgressFlag As Boolean) As ModQues.StructQuesQd()
      Dim Sql As String = ModSt.RangeSqlRefxs("QuesKey", "", "", Keys)
      Dim Qds() As ModQues.StructQuesQd = QuesFileToQd(File, Sql, ModCommon.EnumSortOrder.Key, ShowProgressFlag)
      If Qds IsNot Nothing Then
         For X As Integer = 0 To Qds.Length - 1
            Dim Index As Integer = Array.IndexOf(Keys, Qds(X).Key)
            Qds(X).Sort = Index
         Next
         Array.Sort(Qds, New ModQues.IComparerSortQuesQd(ModCommon.EnumSortOrder.Sort))
      End If
      Return Qds
   End Function
   ''' <summary>
   ''' Returns an empty StructQuesQd when the key is not found, so callers must check a field such
   ''' as Key rather than test for Nothing.
   ''' </summary>
   Public Function QuesKeyToQd(ByVal File As String, ByVal Key As Integer) As ModQues.StructQuesQd
      Dim Qd As New ModQues.StructQuesQd
      Dim Qds() As ModQues.StructQuesQd = QuesKeysToQds(File, New Integer() {Key}, False)
      If Qds IsNot Nothing Then Qd = Qds(0)
      Return Qd
   End Function
   ''' <summary>
   ''' Splits SearchKeys on "&amp;", and each term must occur in the question or the answer, the
   ''' terms being joined by ModSql.SqlAnd. SearchKeys is ByRef and is rewritten to the cleaned
   ''' terms joined by " &amp; ". With EditArg, only uppercased letters plus hyphen, apostrophe and
   ''' space pass ModCommon.IsAlpha. The SQL still uses the trimmed original term, not the cleaned
   ''' one.
   ''' </summary>
   Public Function QuesSearchToQd(ByVal File As String, ByVal Setx As Integer, ByRef SearchKeys As String, ByVal EditArg As Boolean, ByVal SortOrder As ModCommon.EnumSortOrder) As ModQues.StructQuesQd()
      Dim Sql As String = String.Empty
      Dim KeyList As New List(Of String)
      Dim Words() As String = SearchKeys.Split("&"c)
      Dim Qds() As ModQues.StructQuesQd

      For Each Item As String In Words
         Dim Word As String = Item.Trim()
         ' Each term is wrapped in % wildcards and quoted by ModSql.SqlTicks, so it matches
         ' anywhere within the text.
         Sql = ModSql.SqlAnd(Sql, "(QuesQuestion LIKE " & ModSql.SqlTicks("%" & Word & "%") & " OR QuesAnswer LIKE " & ModSql.SqlTicks("%" & Word & "%") & ")")
         Dim KeyText As String = String.Empty
         If EditArg Then
            For Each Ch As Char In Word.ToUpper()
               ' For example, with EditArg the term "joy!2" is stored back as "JOY".
               If ModCommon.IsAlpha(CStr(Ch), "-' ") Then KeyText &= CStr(Ch)
            Next
         Else
            KeyText = Word
         End If
         KeyList.Add(KeyText)
      Next
      SearchKeys = Join(KeyList.ToArray(), " & ")
      Qds = Nothing
      ' Only input that reduces to a single empty term gives an empty SearchKeys. Two empty terms
      ' would join to " & " and still run a query.
      If SearchKeys = "" Then
         MessageBox.Show("Not valid search text.", ModCommon.ProgTitle(), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
      Else
         ModCommon.UpdateMessage(True, CStr(5), False)
         ' A negative Setx searches all sets; zero or more restricts the query to that set.
         If Not Setx < 0 Then Sql = Sql & " AND QuesSet=" & Setx.ToString()
         Dim Found() As ModQues.StructQuesQd = QuesFileToQd(File, Sql, SortOrder, False)
         If Found IsNot Nothing Then Qds = Found
         If Qds Is Nothing Then
            Beep()
            ModCommon.UpdateMessage(True, "None found.", False)
         Else
            ModCommon.UpdateMessage(True, Qds.Length.ToString() & " found.", False)
         End If
      End If
      Return Qds
   End Function
   ''' <summary>
   ''' Loads each file in key order and optionally drops records by XP5 reference range. Each kept
   ''' record is stamped with its file index in XDbx, a random value, and a numeric Sort built from
   ''' a text key. All files are then sorted together. The result is Nothing when nothing is kept or
   ''' when SortOrder has the enum value 0.
   ''' </summary>
   Public Function QuesRangeToQd(ByVal Files() As String, ByVal Sql As String, ByVal XP5Flag As Boolean, ByVal SortOrder As ModCommon.EnumSortOrder, ByVal ShowProgress As Boolean) As ModQues.StructQuesQd()
      Dim QdList As New List(Of ModQues.StructQuesQd)
      Dim Result() As ModQues.StructQuesQd
      Dim FileItem As FileInfo
      Dim Qi As ModQues.StructQuesQi
      Dim Qds() As ModQues.StructQuesQd
      Dim Qd As ModQues.StructQuesQd
      Dim KeepFlag As Boolean
      Dim Refxs As List(Of Integer)

      For Dbx As Integer = 0 To Files.GetUpperBound(0)
         FileItem = New FileInfo(Files(Dbx))
         ModCommon.UpdateMessage(ShowProgress, ModCommon.EnumMessage.Loading.ToString(), False)
         Qi = QuesFileToQi(FileItem.FullName, False)
         Qds = QuesFileToQd(FileItem.FullName, Sql, ModCommon.EnumSortOrder.Key, ShowProgress)
         If Qds IsNot Nothing Then
            For Each Qd In Qds
               KeepFlag = True
               ' A record survives only if every reference found in its answer is in
               ' SettingsRangeXP5refxs. An answer with no references is kept.
               If XP5Flag Then
                  Refxs = QuesRefxsGet(Qd.Answer)
                  For Each Refx As Integer In Refxs
                     If Not ModSt.SettingsRangeXP5refxs.Contains(Refx) Then
                        KeepFlag = False
                        Exit For
                     End If
                  Next
               End If
               If KeepFlag Then
                  Qd.XDbx = Dbx
                  Qd.Random = ModCommon.RandomGet(1, -1)
                  ' A negative SortOrder leaves Sort as the loader set it.
                  If Not SortOrder < 0 Then
                     Dim SortText As String = String.Empty
                     Dim RandomNbr As Integer
                     Select Case SortOrder
                        Case ModCommon.EnumSortOrder.Random
                           RandomNbr = ModCommon.RandomGet(1, -1)
                           ' The random number is zero-padded to eight digits, and Substring keeps
                           ' only the first eight if it is longer.
                           SortText = RandomNbr.ToString("00000000").Substring(0, 8)
                        Case ModCommon.EnumSortOrder.Chrono
                           ' Chrono puts the high reference before the low one, four digits each.
                           ' RefxHigh 12 and RefxLow 345 give "00120345".
                           SortText = Qd.RefxHigh.ToString("0000") & Qd.RefxLow.ToString("0000")
                        Case ModCommon.EnumSortOrder.Used
                           RandomNbr = ModCommon.RandomGet(1, -1)
                           SortText = RandomNbr.ToString("00000000").Substring(0, 8)
                           ' Used overwrites the first four digits with the use count, so records
                           ' group by how often they were used and are random within each count. A
                           ' count of 3 with random text "58213904" gives "00033904".
                           SortText = ModCommon.MidEquals(SortText, 0, 4, Qd.UsedCount.ToString("0000"))
                     End Select
                     ' AG application questions get the prefix "1" and all others "2", so the two
                     ' groups sort apart. "1" plus "00120345" becomes Sort 100120345. Any other
                     ' SortOrder leaves SortText empty, giving Sort 1 or 2.
                     Select Case True
                        Case ModCommon.ModInfo.Orgcodex = ModCommon.EnumOrgcodex.AG And Qd.ModdCheck(ModQues.EnumQuesModd.AG_Application)
                           Qd.Sort = CLng(Val("1" & SortText))
                           ' Bracketed {} content is removed from the answers of AG application
                           ' questions only.
                           Qd.Answer = ModCommon.BracketsDelete("{}", Qd.Answer, "", 0, -1, False)
                        Case Else
                           Qd.Sort = CLng(Val("2" & SortText))
                     End Select
                  End If
                  QdList.Add(Qd)
               End If
            Next
         End If
      Next
      ModCommon.UpdateMessage(ShowProgress, CStr(0), False)
      ModCommon.UpdateProgress(ShowProgress, 0, 0, "")
      Result = Nothing
      If QdList.Count > 0 AndAlso SortOrder <> 0 Then
         Result = QdList.ToArray()
         Array.Sort(Result, New ModQues.IComparerSortQuesQd(SortOrder))
      End If
      Return Result
   End Function
   ''' <summary>
   ''' Linear search that returns the first record with the key, or an empty StructQuesQd when there
   ''' is none or Qds is Nothing.
   ''' </summary>
   Public Function QuesQdByKey(ByVal Qds() As ModQues.StructQuesQd, ByVal Key As Integer) As ModQues.StructQuesQd
      Dim Result As New ModQues.StructQuesQd
      If Qds IsNot Nothing Then
         For Each Qd As ModQues.StructQuesQd In Qds
            If Qd.Key = Key Then
               Result = Qd
               Exit For
            End If
         Next
      End If
      Return Result
   End Function
   ''' <summary>
   ''' Returns a copy of Qds followed by the records of QdsAddTo. Because QdsAddTo is ByRef and its
   ''' elements are edited in place, the caller's array also receives the new XDbx and Sort values.
   ''' </summary>
   Public Function QuesQdMerge(ByVal Qds() As ModQues.StructQuesQd, ByRef QdsAddTo() As ModQues.StructQuesQd, ByVal AddToDbx As Integer) As ModQues.StructQuesQd()
      Dim Result() As ModQues.StructQuesQd = Nothing
      If Qds IsNot Nothing Then
         ReDim Result(Qds.GetUpperBound(0))
         Array.Copy(Qds, 0, Result, 0, Qds.Length)
      End If
      If QdsAddTo IsNot Nothing Then
         Dim Count As Integer
         For X As Integer = 0 To QdsAddTo.GetUpperBound(0)
            With QdsAddTo(X)
               .XDbx = AddToDbx
               ' Sort is "1", then QuesJeopardyBonusMax minus Kind, then seven random digits. If
               ' QuesJeopardyBonusMax were 5 and Kind 2, the value would start "13", so these
               ' records order by descending kind and at random within a kind.
               .Sort = CLng("1" & (QuesJeopardyBonusMax - QdsAddTo(X).Kind).ToString() & ModCommon.RandomGet(1, -1).ToString("0000000").Substring(0, 7))
            End With
         Next
         Count = ModCommon.ArrayMax(Result)
         ' The array is sized to Count plus QdsAddTo's length, and the copy begins at index Count,
         ' so Count is taken as the slot after the existing records.
         ReDim Preserve Result(QdsAddTo.GetUpperBound(0) + Count)
         Array.Copy(QdsAddTo, 0, Result, Count, QdsAddTo.Length)
      End If
      Return Result
   End Function
   ''' <summary>
   ''' Formats a copy, so the caller's record keeps its original line breaks. Concatenating
   ''' String.Empty turns a Nothing question or answer into "" before Replace runs. CRLF pairs
   ''' become LF so each organization's formatter sees one kind of break. Organization codes not
   ''' listed yield an empty string.
   ''' </summary>
   Public Function QuesFormat(ByVal MarkupScheme As ModRtz.EnumMarkupScheme, ByVal g As Graphics, ByVal Qi As ModQues.StructQuesQi, ByVal Qd As ModQues.StructQuesQd, ByVal QuesNbr As String, ByVal FormatSettings As ModQues.StructQuesFormatSettings) As String
      Dim QdCopy As New ModQues.StructQuesQd
      QdCopy = Qd
      QdCopy.Question = QuesPurgeLf(QdCopy.Question) & String.Empty
      QdCopy.Answer = QuesPurgeLf(QdCopy.Answer) & String.Empty
      QdCopy.Question = QdCopy.Question.Replace(vbCrLf, vbLf)
      QdCopy.Answer = QdCopy.Answer.Replace(vbCrLf, vbLf)
      Dim Result As String = String.Empty
      Select Case ModCommon.ModInfo.Orgcodex
         Case ModCommon.EnumOrgcodex.BBT, ModCommon.EnumOrgcodex.BBB
            Result = QuesFormat_BBX(MarkupScheme, g, QdCopy, Qi, QuesNbr, FormatSettings)
         Case ModCommon.EnumOrgcodex.AG
            Result = QuesFormat_AG(MarkupScheme, QdCopy, QuesNbr, FormatSettings)
         Case ModCommon.EnumOrgcodex.JBQ
            Result = QuesFormat_JBQ(MarkupScheme, QdCopy, QuesNbr, FormatSettings)
         Case ModCommon.EnumOrgcodex.PH
            Result = QuesFormat_PH(MarkupScheme, QdCopy, QuesNbr, FormatSettings)
         Case ModCommon.EnumOrgcodex.UPCJR, ModCommon.EnumOrgcodex.UPCSR
            Result = QuesFormat_UPCI(MarkupScheme, g, QdCopy, Qi, QuesNbr, FormatSettings)
         Case ModCommon.EnumOrgcodex.AACS
            Result = QuesFormat_AACS(MarkupScheme, QdCopy, QuesNbr, FormatSettings)
         Case ModCommon.EnumOrgcodex.FM
            Result = QuesFormat_FM(MarkupScheme, QdCopy, QuesNbr, FormatSettings)
         Case ModCommon.EnumOrgcodex.BQF
            Result = QuesFormat_BQF(MarkupScheme, QdCopy, QuesNbr, FormatSettings)
         Case ModCommon.EnumOrgcodex.CMA
            Result = QuesFormat_CMA(MarkupScheme, QdCopy, QuesNbr, FormatSettings)
         Case ModCommon.EnumOrgcodex.NAZ
            Result = QuesFormat_NZ(MarkupScheme, QdCopy, QuesNbr, FormatSettings)
      End Select
      Return Result
   End Function
   ''' <summary>
   ''' Returns five tab positions for the current organization. Fixed values are tuned for a
   ''' 10-point font and scaled by FontTemp.Size / 10 before XOffset is added; 20 at 12 points
   ''' becomes 24 plus XOffset. Scaling starts at index 2, or at 1 for FM and BQF, so lower entries
   ''' are neither scaled nor offset, and index 0 stays 0.
   ''' </summary>
   Public Function QuesFormatTabs(ByVal g As Graphics, ByVal FontTemp As Font, ByVal XOffset As Integer, ByVal Width As Integer) As Integer()
      Dim Tabs(4) As Integer
      Dim TabStart As Integer = 2
      Dim FontNumbers As Font
      Select Case ModCommon.ModInfo.Orgcodex
         Case ModCommon.EnumOrgcodex.BBT, ModCommon.EnumOrgcodex.BBB
            Tabs(1) = 20
            Tabs(2) = CInt(Tabs(1) + ModCommon.MeasureTextWidth(g, "--", FontTemp) + 5)
         Case ModCommon.EnumOrgcodex.AG
            Tabs(1) = SettingsQues(0, EnumSettingsQues.FormatIndent).Int
            Tabs(2) = CInt(Tabs(1) + ModCommon.MeasureTextWidth(g, "[Xxx 99:99]", FontTemp) + 5)
         Case ModCommon.EnumOrgcodex.JBQ
            ' JBQ measures its number columns in a fixed 10-point font, and the loop then scales
            ' those widths by the real font size.
            FontNumbers = New Font(FontTemp.Name, 10.0F)
            Tabs(2) = CInt(ModCommon.MeasureTextWidth(g, "999. ", FontNumbers) + 2)
            Tabs(3) = CInt(Tabs(2) + ModCommon.MeasureTextWidth(g, "A. ", FontNumbers) + 5)
            FontNumbers.Dispose()
            Tabs(4) = Tabs(3) + 175
         Case ModCommon.EnumOrgcodex.PH
            Tabs(1) = CInt(ModCommon.MeasureTextWidth(g, "Question:", FontTemp) + FontTemp.Size * 2)
            If ModCommon.ProgInfo.Id = ModCommon.EnumProgId.QuizPro Then
               Tabs(2) = 80
            Else
               Tabs(2) = 150
            End If
         Case ModCommon.EnumOrgcodex.UPCJR, ModCommon.EnumOrgcodex.UPCSR
            Tabs(1) = CInt(ModCommon.MeasureTextWidth(g, "00. ", FontTemp) + 5)
            Tabs(2) = Tabs(1) + 10
            Tabs(3) = CInt(Tabs(2) + ModCommon.MeasureTextWidth(g, "ANS. ", FontTemp) + FontTemp.Size * 2)
         Case ModCommon.EnumOrgcodex.AACS
            Tabs(1) = 25
            Tabs(2) = 55
            Tabs(3) = 80
         Case ModCommon.EnumOrgcodex.FM
            TabStart = 1
            Tabs(1) = CInt(ModCommon.MeasureTextWidth(g, "00. ", FontTemp) + 10)
            Tabs(2) = CInt(Tabs(1) + ModCommon.MeasureTextWidth(g, "(", FontTemp))
         Case ModCommon.EnumOrgcodex.BQF
            TabStart = 1
            Tabs(1) = CInt(ModCommon.MeasureTextWidth(g, "00. ", FontTemp) + 10)
            Tabs(2) = CInt(Tabs(1) + ModCommon.MeasureTextWidth(g, "A. ", FontTemp) + 10)
         Case ModCommon.EnumOrgcodex.CMA
            Tabs(1) = 70
            Tabs(2) = 100
            Tabs(3) = 125
         Case ModCommon.EnumOrgcodex.NAZ
            Tabs(1) = 30
            Tabs(2) = 60
            Tabs(3) = 85
      End Select
      For X As Integer = TabStart To Tabs.GetUpperBound(0)
         Tabs(X) = CInt(Tabs(X) * (FontTemp.Size / 10))
         Tabs(X) += XOffset
      Next
      ' BBT and BBB answer columns are set after scaling at 60% of Width, so they are neither
      ' scaled nor offset.
      Select Case ModCommon.ModInfo.Orgcodex
         Case ModCommon.EnumOrgcodex.BBT, ModCommon.EnumOrgcodex.BBB
            Tabs(3) = CInt(Width * 0.6)
            Tabs(4) = CInt(Tabs(3) + ModCommon.MeasureTextWidth(g, "--", FontTemp) + 5)
      End Select
      Return Tabs
   End Function
   ''' <summary>
   ''' Bible Bowl layout. The header is dropped when settings ask or when Kind is 0. Jeopardy files
   ''' show a boxed header carrying points, and others show a bold colored header line. Kind 1
   ''' questions split on "▓" into parts, each followed by its answer verses. Kind 0 prints the
   ''' question and a plain answer with its reference. Other kinds split on "₿" into sections that
   ''' are each mapped on their own.
   ''' </summary>
   Private Function QuesFormat_BBX(ByVal MarkupScheme As ModRtz.EnumMarkupScheme, ByVal g As Graphics, ByVal Qd As ModQues.StructQuesQd, ByVal Qi As ModQues.StructQuesQi, ByVal QuesNbr As String, ByVal FormatSettings As ModQues.StructQuesFormatSettings) As String
      Dim SuppressHeader As Boolean
      If FormatSettings.ShowSuppressHeader Or Qd.Kind = 0 Then
         Qd.Header = ""
         SuppressHeader = True
      End If
      Dim Result As String = ModRtz.RtzFontx(FormatSettings.Fontx, FormatSettings.FontSize, 0, 0, 0)
      ' A Jeopardy question with a suppressed header gets neither a header nor a question number.
      If SuppressHeader And Not Qi.Segs = ModQues.EnumQuesSegs.Jeopardy Then
         If QuesNbr <> "" Then Result = Result & QuesNbr & ". "
      Else
         If Qi.Segs = ModQues.EnumQuesSegs.Jeopardy Then
            If Not SuppressHeader And Qd.Header <> "" Then
               If ModCommon.AdminMode Then Result = Result & "Guid: " & Qd.Guid.ToString() & vbLf
               Result = Result & ModRtz.RtzBoxONx(ModRtz.EnumBoxStyle.Square, CType(-1, ModSettings.EnumSettingsColors), ModSettings.EnumSettingsColors.Black, ModSettings.EnumSettingsColors.White, False) & Qd.Header & Qd.JeopardyPoints & "├BoxOFF┤" & vbLf
               If Qd.JeopardySubheader <> "" Then Result = Result & Qd.JeopardySubheader & vbCrLf
            End If
         Else
            Result = Result & "├\b1┤" & ModRtz.RtzColorx(ModSettings.EnumSettingsColors.QuesHeader, FormatSettings.ColorFlag) & QuesNbr & Qd.Header & "├\b0┤" & vbLf
         End If
      End If

      Dim Parts() As String
      Dim QdPart As ModQues.StructQuesQd
      Dim Map As ModQues.StructQuesMap
      Dim AnsText As String
      Dim Points As Integer
      If Qd.Kind = 1 Then
         Parts = Qd.Question.Split("▓"c)
         For X As Integer = 0 To Parts.Length - 1
            QdPart = New ModQues.StructQuesQd
            QdPart = Qd
            QdPart.Question = Parts(X)
            If Qi.Segs = ModQues.EnumQuesSegs.Segs Then
               ' In Segs files, the answer and its verse reference are appended to each part's
               ' question before mapping.
               QdPart.Question &= vbLf & "--" & QdPart.Answer & " [" & ModSt.TextData.Verses(QdPart.RefxLow).Ref & "]"
            End If
            Map = QuesMap(QdPart)
            If MarkupScheme = ModRtz.EnumMarkupScheme.Rtf Then Result &= "\fi0\li0 "
            If Qi.Segs = ModQues.EnumQuesSegs.Jeopardy And Qd.Kind = 1 And FormatSettings.ShowJeopardyPoints And Not SuppressHeader Then
               ' Points are looked up by part index X, so part 2 shows QuesJeopardyPoints(2).
               Points = CInt(QuesJeopardyPoints(X).ToString())
               Result = Result & ModRtz.RtzBoxONx(ModRtz.EnumBoxStyle.Square, CType(-1, ModSettings.EnumSettingsColors), ModSettings.EnumSettingsColors.Black, ModSettings.EnumSettingsColors.White, False) & Points.ToString() & "├BoxOFF┤├X" & CStr(30) & "┤"
            End If
            Result = Result & ModRtz.RtzColorx(ModSettings.EnumSettingsColors.Used0, FormatSettings.ColorFlag) & Map.Question
            If Map.Question <> "" Then Result &= vbLf
            If FormatSettings.SkipLineBetweenQuesAns Then Result &= "├Halfline┤"
            AnsText = QuesAnsverses(g, MarkupScheme, FormatSettings, QdPart, Map, True, False, False, "", "")
            AnsText = ModSt.RefNonBreak(AnsText)
            Result &= AnsText
            ' A half line separates parts but does not follow the last one.
            If Parts.Length > 1 And X < Parts.Length - 1 Then
               Result &= vbLf
               Result &= "├Halfline┤"
            End If
         Next
      ElseIf Qd.Kind = 0 Then
         Result = Result & Qd.Question & vbLf
         If FormatSettings.SkipLineBetweenQuesAns Then Result &= "├Halfline┤"
         If Qd.Answer <> "" Then Result = Result & "     --" & Qd.Answer & " " & ModCommon.Brackets(ModSt.TextData.Verses(Qd.RefxHigh).Ref)
         Result &= "├Halfline┤"
      Else
         Dim Lines As New List(Of String)
         Dim Sections() As String = Qd.Question.Split(New String() {"₿"}, StringSplitOptions.RemoveEmptyEntries)
         For Each Section As String In Sections
            ' An empty entry between sections makes Join leave a blank line between them.
            If Lines.Count > 0 Then Lines.Add("")
            Dim QdSection As New ModQues.StructQuesQd
            QdSection.Kind = Qd.Kind
            QdSection.Question = Section
            Dim MapSection As ModQues.StructQuesMap = QuesMap(QdSection)
            Dim SectionText As String
            For Each MapQuestion As ModQues.StructQuesMap.StructMapQuestion In MapSection.Questions
               ' Mapped questions without an answer index are listed as lines ahead of the
               ' section's answer text.
               If MapQuestion.AnswerX = -1 Then Lines.Add(MapQuestion.Edit)
            Next
            SectionText = QuesAnsverses(g, MarkupScheme, FormatSettings, QdSection, MapSection, True, False, False, "", "")
            SectionText = ModSt.RefNonBreak(SectionText)
            Lines.Add(SectionText)
         Next
         Result &= Join(Lines.ToArray(), vbLf)
      End If
      ' The author line is drawn at 70% of the font size in gray after two line breaks.
      If FormatSettings.ShowAuthor Then Result = Result & ModRtz.RtzFontx(FormatSettings.Fontx, CSng(FormatSettings.FontSize * 0.7), 0, 0, 0) & ModRtz.RtzColorx(ModSettings.EnumSettingsColors.Gray, True) & vbCrLf & vbCrLf & "Author: " & Qd.Author
      Return Result
   End Function
   ''' <summary>
   ''' AG layout: a bold colored header with tildes removed, the question, the answer verses, and
   ''' optionally an author line at 80% size with the file name and a tags line. The extra blank
   ''' line between question and answer is added only for RTF output.
   ''' </summary>
   Private Function QuesFormat_AG(ByVal MarkupScheme As ModRtz.EnumMarkupScheme, ByVal Qd As ModQues.StructQuesQd, ByVal QuesNbr As String, ByVal FormatSettings As ModQues.StructQuesFormatSettings) As String
      Qd.Header = If(Qd.Header, "").Replace("~", "")
      Dim Result As String = ModRtz.RtzColorx(ModSettings.EnumSettingsColors.QuesHeader, FormatSettings.ColorFlag) & "├\b1┤" & QuesNbr & Qd.Header & "├\b0┤"
      Result &= vbLf
      Result = Result & ModRtz.RtzColorx(ModSettings.EnumSettingsColors.Used0, FormatSettings.ColorFlag) & Qd.Question & vbLf
      If MarkupScheme = ModRtz.EnumMarkupScheme.Rtf AndAlso FormatSettings.SkipLineBetweenQuesAns Then Result &= vbLf
      Dim Map As ModQues.StructQuesMap = QuesMap(Qd)
      Result = Result & QuesAnsverses(Nothing, MarkupScheme, FormatSettings, Qd, Map, True, False, False, "", "")
      If FormatSettings.ShowAuthor Then
         Dim AuthorText As String = Qd.Author
         If AuthorText <> "" Then AuthorText &= " - "
         ' The file name always follows the author. When both are empty, the line reads "{by }".
         AuthorText &= (" " & Qd.Filename).TrimEnd()
         Result = Result & vbLf & ModRtz.RtzFontx(ModSettings.EnumSettingsFonts.Printed, CSng(FormatSettings.FontSize * 0.8), 0, -1, 0) & "{by " & AuthorText & "}" & ModRtz.RtzFontx(ModSettings.EnumSettingsFonts.Printed, FormatSettings.FontSize, 0, 0, 0)
         Result = Result & vbLf & "TAGS: " & (Qd.AutoTags & " " & Qd.Tags).Trim()
      End If
      Return Result
   End Function
   '***********************************************************************************************************************************
End Module
