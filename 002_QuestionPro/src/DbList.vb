' Lists question database files from a set of folders in a checkbox list view, and controls which
' rows may be checked at the same time. cj rebuilds the view: it scans each folder in Dirs for
' files whose extension is in Exts, reads each file's control record and question info, and passes
' each file to DbListData, which fills the row column by column and puts it in a group. Checking a
' row runs VerifyPassword and then VerifyFileExt; both may uncheck rows, which re-enters the same
' handler, and then ItemChecked is raised. The list's Initialized flag is cleared during a rebuild
' so that check changes made while filling are ignored. For BQF, a background worker compares
' question versions, and UpdateCheckQuesRunWorkerCompleted writes the result into each row's
' Message cell.
Imports System.ComponentModel

Friend Class DbList

    ''' <summary>
    ''' Raised for every check change that arrives while the list is initialized, including rejected
    ''' checks and the unchecks made by VerifyPassword or VerifyFileExt, so listeners must read
    ''' e.Item.Checked rather than assume it.
    ''' </summary>
    Public Event ItemChecked(sender As Object, e As System.Windows.Forms.ItemCheckedEventArgs)

    ''' <summary>
    ''' Full path of the checked twriter or tused file, or empty when none is checked. VerifyFileExt
    ''' resets and refills it on each check or uncheck.
    ''' </summary>
    Public PublicTestFile As String

    ''' <summary>
    ''' Folders scanned by cj, in order; the first is shown in LabPath. When it is Nothing, cj lists
    ''' no files.
    ''' </summary>
    Public Property Dirs As String()
        Get
            Return HoldDirs
        End Get
        Set(ByVal value As String())
            HoldDirs = value
        End Set
    End Property
    Private HoldDirs() As String

    ''' <summary>
    ''' Extensions cj accepts; a file gets a row only when the value ExtFromFile returns for its
    ''' name is found in this array.
    ''' </summary>
    Public Property Exts As ModCommon.EnumExt()
        Get
            Return HoldExts
        End Get
        Set(ByVal value As ModCommon.EnumExt())
            HoldExts = value
        End Set
    End Property
    Private HoldExts() As ModCommon.EnumExt

    Private Sub LsvExDb_ItemChecked(sender As Object, e As Windows.Forms.ItemCheckedEventArgs) Handles LsvExDb.ItemChecked
        'must pass VerifyPassword first and then VerifyFileExt
        If LsvExDb.Initialized Then
            ' Unchecking only refreshes PublicTestFile. VerifyPassword may uncheck the item itself,
            ' which re-enters here with Checked False.
            If e.Item.Checked Then
                ' A refused password has already unchecked the item, and that nested uncheck ran
                ' VerifyFileExt, so it is run here only on success.
                If VerifyPassword(e.Item) = True Then
                    VerifyFileExt()
                End If
            Else
                VerifyFileExt()
            End If
            RaiseEvent ItemChecked(sender, e)
        End If
    End Sub

    ''' <summary>
    ''' Keeps Initialized False for the whole rebuild so LsvExDb_ItemChecked ignores checks made
    ''' while filling; it is set back to True before the single-row auto check, so that check goes
    ''' through the normal verification.
    ''' </summary>
    Public Sub cj()
        Dim Fi As IO.FileInfo
        Dim Ext As ModCommon.EnumExt

        ModCommon.UpdateCursor(True, Cursors.WaitCursor)
        LsvExDb.Initialized = False
        LsvExDb.Items.Clear()

        ' Columns are rebuilt on every call because DbListData, VerifyPassword and VerifyFileExt
        ' find subitems by column name, such as Fullname, Error and Message.
        DbListCols(LsvExDb)

        If (HoldDirs IsNot Nothing) Then
            ' The label doubles each ampersand so it is shown literally instead of as a mnemonic
            ' prefix; LabPath_Click undoes this before opening the path.
            LabPath.Text = HoldDirs(0).Replace("&", "&&")
            For Each FullPath In HoldDirs
                Dim Di As New IO.DirectoryInfo(FullPath)
                ' Folders that do not exist are skipped without a message.
                If Di.Exists Then
                    For Each Fi In Di.GetFiles("*")
                        Ext = ModCommon.ExtFromFile(Fi.Name)
                        If Array.IndexOf(HoldExts, Ext) >= 0 Then
                            'database
                            Dim Control As New ModSql.StructSqlControl
                            Dim MessageText As String = String.Empty
                            Dim MessageCode As String = String.Empty
                            Dim Qi As ModQues.StructQuesQi = Nothing
                            Dim GetQi As Boolean = True
                            ' On a successful control check the row is added only when GetQi stays
                            ' True. In QuestionPro, a twriter file with a non-blank password gets
                            ' no row at all. When the check fails, the row is still added with an
                            ' empty Qi, so its Error and Message columns can show MessageCode and
                            ' MessageText.
                            If ModSql.SQLiteDbControlCheck(ModSt.FileDriver("", False), ModSt.FileDriver("", True), Fi.FullName, True, False, False, Control, MessageCode, MessageText) Then
                                If MessageText <> "" AndAlso MessageText.ToUpper.Contains("DIVISION") = True Then
                                    'skip databases with Division
                                    GetQi = False
                                    MessageCode = "X"
                                ElseIf ProgInfo.Id = EnumProgId.QuestionPro _
                                  And Fi.Extension = ExtWithDot(EnumExt.twriter) _
                                  And Control.Password.Trim <> "" Then
                                    GetQi = False
                                End If
                                If GetQi Then
                                    ' The open fixes run before the question info is read, so the
                                    ' values read reflect the fixed file.
                                    ModQues.QuesFileOpenFixes(Fi.FullName)
                                    ' Question info is not read for tused files, so their rows are
                                    ' built from a default Qi.
                                    If Ext <> EnumExt.tused Then
                                        Qi = ModQues.QuesFileToQi(Fi.FullName, False)
                                    End If
                                    DbListData(LsvExDb, Fi, Control, Qi, MessageCode, MessageText)
                                End If
                            Else
                                DbListData(LsvExDb, Fi, Control, Qi, MessageCode, MessageText)
                            End If
                        End If
                    Next
                End If
            Next
        End If
        LsvExDb.SortGroups(SortOrder.Ascending)

        Select Case ModInfo.Orgcodex
            Case EnumOrgcodex.BQF
                ' - Only gathers new versions of BQF.
                Select Case ModInfo.Orgcodex
                    Case EnumOrgcodex.BQF, EnumOrgcodex.CMA
                        ' Each row's Message cell turns yellow with a waiting text until the
                        ' worker completes; clearing UseItemStyleForSubItems is what lets the
                        ' subitem colors show.
                        For Each Item As Windows.Forms.ListViewItem In LsvExDb.Items
                            Item.UseItemStyleForSubItems = False
                            With Item.SubItems("Message")
                                .ForeColor = Color.Black
                                .BackColor = Color.Yellow
                                If LsvExDb.Items.Count > 0 Then
                                    .Text = "Checking for updated questions..."
                                Else
                                    .Text = "Checking for questions..."
                                End If
                            End With
                        Next
                End Select
                ' The worker runs QuesVersionCheckDoWork off the UI thread, and its completion
                ' runs UpdateCheckQuesRunWorkerCompleted. cj does not wait for it, so the list is
                ' marked initialized and the cursor is reset before the version results arrive.
                Dim MyWorker = New BackgroundWorker
                With MyWorker
                    AddHandler .DoWork, AddressOf ModQues.QuesVersionCheckDoWork
                    AddHandler .RunWorkerCompleted, AddressOf UpdateCheckQuesRunWorkerCompleted
                    .RunWorkerAsync()
                End With
        End Select

        LsvExDb.Initialized = True

        Select Case ProgInfo.Id
            Case EnumProgId.QuestionPro
                ' Only a lone row with no error code, and with nothing selected, is passed to
                ' ModCommon.LsvCheck.
                If LsvExDb.Items.Count = 1 AndAlso (LsvExDb.SelectedItems.Count = 0 And LsvExDb.Items(0).SubItems("Error").Text = "") Then
                    ModCommon.LsvCheck(LsvExDb, 0)
                End If
        End Select
        ModCommon.UpdateCursor(True, Cursors.Default)
    End Sub

    ''' <summary>
    ''' Rebuilds the list from disk with cj, then checks again the files that were checked before
    ''' and are still listed, matched on their full path.
    ''' </summary>
    Public Sub RefreshList()
        ' Full paths are captured before cj clears the items; they are matched case-sensitively
        ' against the rebuilt Fullname cells.
        Dim CheckedFullnames As New List(Of String)
        For Each Item As ListViewItem In LsvExDb.CheckedItems
            CheckedFullnames.Add(Item.SubItems("Fullname").Text)
        Next
        cj()
        For Each Item As ListViewItem In LsvExDb.Items
            ' cj has set Initialized back to True, so each restored check re-enters
            ' LsvExDb_ItemChecked and is verified again; it can be refused, for example when a
            ' password is asked for again.
            If CheckedFullnames.Contains(Item.SubItems("Fullname").Text) Then Item.Checked = True
        Next
    End Sub

    Private Sub DbListCols(ByVal Lsv As ListViewEx)
        Dim CheckboxWidth As Integer

        Lsv.SmallImageList = FrmBitmaps.Iml16x16
        Lsv.Columns.Clear()
        ' Without checkboxes the Checkbox column gets width 0.
        If Lsv.CheckBoxes Then CheckboxWidth = 20
        ModCommon.LsvColAdd(Lsv, "Checkbox", "", CheckboxWidth, HorizontalAlignment.Left, -1, False)
        ModCommon.LsvColAdd(Lsv, "Lock", "", 17, HorizontalAlignment.Left, -1, True)
        ModCommon.LsvColAdd(Lsv, "Image", "", 17, HorizontalAlignment.Left, -1, True)
        ModCommon.LsvColAdd(Lsv, "File", "File", 225, HorizontalAlignment.Left, -1, False)
        ModCommon.LsvColAdd(Lsv, "Filename", "", 225, HorizontalAlignment.Left, -1, False)
        ' Zero width hides the full path while keeping it readable for RefreshList,
        ' VerifyPassword, VerifyFileExt and ButDelete_Click.
        ModCommon.LsvColAdd(Lsv, "Fullname", "", 0, HorizontalAlignment.Left, -1, False)
        ModCommon.LsvColAdd(Lsv, "Range", "Chapters", 150, HorizontalAlignment.Left, -1, False)
        ModCommon.LsvColAdd(Lsv, "QuesMax", "Ques", 50, HorizontalAlignment.Right, -1, False)
        ' For BQF the SetsWithQues column is not created, so DbListData never fills a Sets value.
        Select Case ModInfo.Orgcodex
            Case EnumOrgcodex.BQF
            Case Else
                ModCommon.LsvColAdd(Lsv, "SetsWithQues", "Sets", 40, HorizontalAlignment.Right, -1, False)
        End Select
        ModCommon.LsvColAdd(Lsv, "Copyright", "Author", 150, HorizontalAlignment.Left, -1, False)
        ModCommon.LsvColAdd(Lsv, "Error", "", 17, HorizontalAlignment.Left, -1, True)
        ModCommon.LsvColAdd(Lsv, "Message", "Message", 0, HorizontalAlignment.Left, -1, False)
        ModCommon.LsvColWidth(Lsv, "Message", True)
    End Sub

    ''' <summary>
    ''' Adds one row and fills it by walking the columns by name. Text and Image are reset for each
    ''' column, and a subitem is written only when one of them is non-empty. The row is then placed
    ''' in a group chosen by Qi.Segs.
    ''' </summary>
    Private Sub DbListData(ByVal Lsv As Windows.Forms.ListView, ByVal Fi As IO.FileInfo, ByVal Control As ModSql.StructSqlControl, ByVal Qi As ModQues.StructQuesQi, ByVal MessageCode As String, ByVal MessageText As String)
        Dim Ext As ModCommon.EnumExt
        Dim Item As ListViewItem
        Dim Text As String
        Dim Image As String
        Dim Group As ListViewGroup
        Dim Key As String

        Ext = ModCommon.ExtGet(Control.Extension)
        Item = ModCommon.LsvItemAdd(Lsv, False, "")
        For Each Col As ColumnHeader In Lsv.Columns
            Text = String.Empty
            Image = String.Empty
            Select Case Col.Name
                Case "Lock"
                    Dim ValueId As Integer
                    ' Lock value: 0 for a blank password, 2 when the lowercased full path is in
                    ' DbPasswordsOk, otherwise 1. Only value 1 stores the password in Item.Tag.
                    ' VerifyPassword asks for a password only when Tag is non-empty.
                    If (If(Control.Password, "").Trim = String.Empty) = True Then
                        'public
                        ValueId = 0
                    ElseIf (ModDbPassword.DbPasswordsOk.IndexOf(Fi.FullName.ToLower) >= 0) = True Then
                        'password known
                        ValueId = 2
                    Else
                        'closed
                        ValueId = 1
                    End If
                    Image = "Lock" & ValueId.ToString
                    Select Case ValueId
                        Case 0, 2
                            'already public or known password
                            Item.Tag = String.Empty
                        Case 1
                            'password not known; closed
                            Item.Tag = Control.Password.Trim
                    End Select
                Case "Image"
                    If Control.Extension <> "" Then
                        Image = ModCommon.ExtImage(Ext)
                    End If
                Case "File"
                    Select Case ModInfo.Orgcodex
                        Case EnumOrgcodex.BQF
                            ' For BQF the visible File cell shows Qi.Descrip; the hidden Filename
                            ' and Fullname columns still hold the real name for matching.
                            Text = Qi.Descrip
                        Case Else
                            Text = Fi.Name
                    End Select
                Case "Filename"
                    Text = Fi.Name
                Case "Fullname"
                    Text = Fi.FullName
                Case "Range"
                    ' Range stays blank whenever a message code exists. A custom range shows its
                    ' first and last chapter; other ranges use RangeDescrip with each hyphen
                    ' widened to a spaced en dash.
                    If MessageCode = "" Then
                        If Qi.Range.Type = ModSt.EnumRangeType.Custom Then
                            Dim X = ModSt.RangeChapterxs(Qi.Range)
                            If X IsNot Nothing Then
                                Text = ModSt.ChapterxFormat(X(0), X(X.Length - 1), ModSt.EnumRefStyle.Mini)
                            End If
                        Else
                            Text = ModSt.RangeDescrip(Qi.Range, ModSt.EnumRefStyle.Mini, True, True).Replace("-", " – ")
                        End If
                    End If
                Case "QuesMax"
                    ' Jeopardy databases show ** instead of a question count.
                    If Qi.Segs <> ModQues.EnumQuesSegs.Jeopardy Then
                        Text = Qi.QuesMax.ToString
                    Else
                        Text = "**"
                    End If
                Case "SetsWithQues"
                    Text = Qi.SetsWithQues.ToString
                Case "Copyright"
                    If Qi.Copyright <> Nothing Then
                        If Qi.Copyright.Trim <> "" Then
                            Text = Qi.Copyright
                        Else
                            Text = Qi.Author
                        End If
                    End If
                Case "Error"
                    ' The code text is kept in the Error cell because cj and VerifyPassword read
                    ' it back. X gets the error icon, and any other non-empty code gets the info
                    ' icon.
                    If MessageCode <> "" Then
                        Select Case MessageCode
                            Case "X"
                                Image = "MessageError"
                            Case Else
                                Image = "MessageInfo"
                        End Select
                        Text = MessageCode
                    End If
                Case "Message"
                    ' Only codes X and LT produce message text; other codes leave the cell empty.
                    Select Case MessageCode
                        Case "X"
                            Text = "ERROR: " & MessageText
                        Case "LT"
                            Text = MessageText
                    End Select
            End Select
            If Text <> "" Or Image <> "" Then ModListViewEx.LsvSubitem(Item, Col.Index, Text, Image)
        Next

        'Get Key, Text and Tag from Qi
        Key = String.Empty
        Text = String.Empty
        Select Case Qi.Segs
            Case ModQues.EnumQuesSegs.None
                Key = ModCommon.ExtDescrip(Ext)
                Text = "3" & CInt(Ext).ToString
            Case ModQues.EnumQuesSegs.Segs
                Key = "Generate Jeopardy-style questions and games!"
                Text = "1"
            Case ModQues.EnumQuesSegs.Jeopardy
                Key = "Print previously created Jeopardy-style games"
                Text = "2"
        End Select
        Group = New ListViewGroup(Key)
        Group.Tag = Text

        'Update group for Item
        For Each PrevGroup As ListViewGroup In Lsv.Groups
            If PrevGroup.Tag = Group.Tag Then
                Item.Group = PrevGroup
                Exit For
            End If
        Next
        ' A new group is added only when no existing group carries this tag.
        If Item.Group Is Nothing Then
            Lsv.Groups.Add(Group)
            Item.Group = Group
        End If

    End Sub

    ''' <summary>
    ''' Returns False and unchecks the row when it is refused. An empty error code with an empty Tag
    ''' passes at once, and error codes other than empty, X and LT also pass. IsTest is set only for
    ''' CMA, DSF and FM inside QuestionPro.
    ''' </summary>
    Private Function VerifyPassword(ByVal Item As ListViewItem) As Boolean
        Dim Result As Boolean = True
        Select Case Item.SubItems("Error").Text
            Case ""
                'ok
                Dim Password As String = Item.Tag
                If Password <> "" Then
                    Dim DbFullname As String = Item.SubItems("Fullname").Text
                    Dim IsTest As Boolean
                    Select Case ModInfo.Orgcodex
                        Case EnumOrgcodex.CMA, EnumOrgcodex.DSF, EnumOrgcodex.FM
                            If ProgInfo.Id = EnumProgId.QuestionPro Then IsTest = True
                    End Select
                    Dim IsLocalPassword As Boolean
                    If ModDbPassword.DbPasswordCheck(DbFullname, Password, IsTest, IsLocalPassword) Then
                        ' Clearing Tag means later checks of this row do not ask again. A local
                        ' password is also removed from the file's control record and shown as
                        ' Lock0, while any other accepted password is shown as Lock2.
                        Item.Tag = String.Empty
                        If IsLocalPassword Then
                            Dim Control As ModSql.StructSqlControl = ModSql.SQLiteDbControlRead(DbFullname)
                            Control.Password = ""
                            ModSql.SQLiteDbControlSave(DbFullname, Control, False)
                            ModListViewEx.LsvSubitem(Item, "Lock", "", "Lock0")
                        Else
                            ModListViewEx.LsvSubitem(Item, "Lock", "", "Lock2")
                        End If
                    Else
                        Item.Selected = False
                        ' This uncheck re-enters LsvExDb_ItemChecked, which runs VerifyFileExt and
                        ' raises ItemChecked before control returns here.
                        Item.Checked = False
                        Result = False
                    End If
                End If
            Case "X"
                'cannot select
                System.Windows.Forms.MessageBox.Show("Cannot select this database.", ModCommon.ProgTitle, Windows.Forms.MessageBoxButtons.OK, Windows.Forms.MessageBoxIcon.Warning)
                Item.Checked = False
                Result = False
            Case "LT"
                'lite
                System.Windows.Forms.MessageBox.Show("This feature is not available in the Lite version. Upgrade today to unlock all features by visiting shop.example", ModCommon.ProgTitle, Windows.Forms.MessageBoxButtons.OK, Windows.Forms.MessageBoxIcon.Information)
                Item.Checked = False
                Result = False
        End Select
        Return Result
    End Function

    ''' <summary>
    ''' Walks the checked rows in list order and rebuilds PublicTestFile. A conflict is raised only
    ''' when an earlier row already set PublicTestFile. For example, with twriter then qpro, the
    ''' qpro row gives the different-types message; with qpro then twriter, both stay checked; with
    ''' two twriter rows, the second gives the one-test message.
    ''' </summary>
    Private Sub VerifyFileExt()
        'do not allow different extensions at same time
        Dim SelectedCount As Integer
        Dim Msg As String = String.Empty
        Dim MixError, TestError As Boolean
        Dim Item As ListViewItem
        Dim Fullname As String

        PublicTestFile = String.Empty

        For ItemIndex As Integer = 0 To LsvExDb.Items.Count - 1
            If LsvExDb.Items(ItemIndex).Checked Then
                Item = LsvExDb.Items(ItemIndex)
                Fullname = Item.SubItems("Fullname").Text

                'make sure all files have same extension
                If SelectedCount > 0 Then
                    Dim Fi As New IO.FileInfo(Fullname)
                    If PublicTestFile <> "" Then
                        If (Not MixError) And Fi.Extension <> ExtWithDot(EnumExt.twriter) And Fi.Extension <> ExtWithDot(EnumExt.tused) Then
                            Msg = "Cannot select databases of different types."
                            MixError = True
                        ElseIf (Not TestError) Then
                            Msg = "Only 1 test database can be selected."
                            TestError = True
                        End If
                    End If
                End If
                If Msg <> "" Then
                    Windows.Forms.MessageBox.Show(Msg, ModCommon.ProgTitle, Windows.Forms.MessageBoxButtons.OK, Windows.Forms.MessageBoxIcon.Warning)
                    ' Unchecking re-enters LsvExDb_ItemChecked, which refreshes PublicTestFile and
                    ' forwards the event for unchecked rows.
                    LsvExDb.Items(ItemIndex).Checked = False
                    LsvExDb.Items(ItemIndex).Selected = False
                    ' The loop stops at the first conflict; the uncheck above reruns this method,
                    ' which then recomputes PublicTestFile over the remaining checked rows.
                    Exit For
                End If

                'select item
                SelectedCount += 1
                Dim Fi2 As New IO.FileInfo(Fullname)
                Select Case ModCommon.ExtFromFile(Fi2.Name)
                    Case EnumExt.qpro, EnumExt.qwriter
                        'ignore
                    Case EnumExt.twriter, EnumExt.tused
                        PublicTestFile = Fullname
                End Select

            End If
        Next

    End Sub

    ''' <summary>
    ''' For BQF, each row looks for a remote entry with the same lowercased filename, and the last
    ''' match wins. Without a match both versions stay -1, so the row is shown as up to date. For
    ''' example, remote 5 with local 4 is marked red, and remote 5 with local 5 is marked green.
    ''' </summary>
    Private Sub UpdateCheckQuesRunWorkerCompleted(sender As Object, e As RunWorkerCompletedEventArgs)
        Select Case ModInfo.Orgcodex
            Case EnumOrgcodex.BQF
                For Each MainItem As Windows.Forms.ListViewItem In LsvExDb.Items
                    Dim LocalVersion As Integer = -1
                    Dim RemoteVersion As Integer = -1
                    If QuesVersionCheckFiles.Count > 0 Then
                        For Each CheckFile In QuesVersionCheckFiles
                            Dim VisibleFilename As String = MainItem.SubItems("Filename").Text
                            If CheckFile.RemoteFilenameEdit.ToLower = VisibleFilename.ToLower Then
                                RemoteVersion = CheckFile.RemoteVersion
                                LocalVersion = CheckFile.LocalVersion
                            End If
                        Next
                    End If
                    'Verify questions
                    With MainItem
                        .UseItemStyleForSubItems = False
                        .SubItems("Message").ForeColor = Color.Black
                        Select Case QuesVersionCheckResult
                            Case ModFtp.EnumFtpResult.NotConnected
                                .SubItems("Message").BackColor = Color.Yellow
                                .SubItems("Message").Text = "Cannot connect to internet."
                            Case ModFtp.EnumFtpResult.InternetError
                                .SubItems("Message").BackColor = Color.Yellow
                                .SubItems("Message").Text = "Internet error."
                            Case Else
                                .SubItems("Message").ForeColor = Color.White
                                Select Case True
                                    Case RemoteVersion > 0 AndAlso LocalVersion <> RemoteVersion
                                        .SubItems("Message").BackColor = Color.Red
                                        .SubItems("Message").Text = "Questions need updating"
                                    Case Else
                                        .SubItems("Message").BackColor = Color.Green
                                        .SubItems("Message").Text = "Questions are up to date"
                                End Select
                        End Select
                    End With
                Next
        End Select

        ' Runs for every organisation, although cj starts the worker only for BQF. Remote files
        ' that no row matches are collected and shown in one message after FtpFilenameRemoveTag is
        ' applied to each name.
        If ModQues.QuesVersionCheckFiles.Count > 0 Then

            'Get new filenames
            Dim Filenames As New List(Of String)
            For Each Item As Windows.Forms.ListViewItem In LsvExDb.Items
                Filenames.Add(Item.SubItems("Filename").Text.ToLower)
            Next

            'Get new filenames that exist in FTP but not local
            Dim Results As New List(Of String)
            For Each CheckFile In ModQues.QuesVersionCheckFiles
                ' This comparison ignores case, like the version match above.
                If Not Filenames.Contains(CheckFile.RemoteFilenameEdit.ToLower) Then
                    Results.Add(ModFtp.FtpFilenameRemoveTag(CheckFile.RemoteFilenameEdit))
                End If
            Next

            'Display new filenames
            If Results.Count > 0 Then
                MessageBox.Show("New files available:" & vbNewLine & vbNewLine & Join(Results.ToArray, vbNewLine) & vbNewLine & vbNewLine & "Click DOWNLOAD icon above.", ModCommon.ProgTitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If

        End If

    End Sub

    ''' <summary>
    ''' QuesStart runs first, then the list is rebuilt, then the first folder path is handed to
    ''' Process.Start with its doubled ampersands undone.
    ''' </summary>
    Private Sub LabPath_Click(sender As Object, e As EventArgs) Handles LabPath.Click
        ModQues.QuesStart()
        cj()
        Call System.Diagnostics.Process.Start(LabPath.Text.Replace("&&", "&"))
    End Sub

    Private Sub ButDelete_Click(sender As Object, e As EventArgs) Handles ButDelete.Click
        If LsvExDb.CheckedItems.Count > 0 Then
            ' The confirmation defaults to No. After deleting each checked file, cj rebuilds the
            ' list, which also drops every check.
            If MessageBox.Show("Delete checkboxed files?", ModCommon.ProgTitle, MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = DialogResult.Yes Then
                For Each Item As ListViewItem In LsvExDb.CheckedItems
                    Dim Fi As New IO.FileInfo(Item.SubItems("Fullname").Text)
                    Fi.Delete()
                Next
                Me.cj()
            End If
        Else
            MessageBox.Show("No files checkboxed to delete.", ModCommon.ProgTitle, MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End If
    End Sub

End Class
