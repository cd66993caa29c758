' Drives the application's main window. It shows a file list of question files, menu buttons and
' links that open dialogs, and tailors visibility, paths and behaviour to the active platform code
' in ModInfo.Orgcodex. Most question handlers follow the same order: check that a file is ticked,
' set a wait cursor, call DbSelectOpen to fill the shared QproFiles/QproQis lists, hand those
' lists to a modal form, then call DbSelectClose and restore the cursor. UpdateEnabled recomputes
' which buttons are usable whenever the ticked files change or a dialog may have changed the files
' on disk.
Imports System.IO
Imports QuestionPro.ModCommon.EnumOrgcodex

Namespace NamespaceMain
Public Class FrmMain
    Inherits DevComponents.DotNetBar.Metro.MetroAppForm

    ''' <summary>
    ''' Full paths of the question files chosen by DbSelectOpen, rebuilt on every call. The list is
    ''' index-aligned with QproQis.
    ''' </summary>
    Private QproFiles As New List(Of String)
    Private QproQis As New List(Of ModQues.StructQuesQi)

    ''' <summary>
    ''' Load runs the startup sequence in order: layout and links, commandline file import, showing
    ''' the form, configuring and filling the file list, platform-specific startup, button enabling,
    ''' update check and announcements.
    ''' </summary>
    Private Sub FrmMain_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        Dim Vals() As String

        Call StatusBarInit(ToolStripSplitButton1, ToolStripStatusLabelMessage, ToolStripProgressBar1, ToolStripStatusLabelProgress)
        StatusStrip1.BackColor = Color.SteelBlue

        'Admin links for autobo and segs
        Select Case ModInfo.Orgcodex
            ' The autobo and segs maintenance links appear only for BBT/BBB and only in admin
            ' mode. For other codes they keep their designer visibility.
            Case BBT, BBB
                LnkAutoboList.Visible = AdminMode
                LnkAutoboReset.Visible = AdminMode
                LnkSegsList.Visible = AdminMode
                LnkSegsReset.Visible = AdminMode
        End Select

        'Update links
        Select Case ModInfo.Orgcodex
            ' The app link is placed 10 pixels below the driver button and aligned with the file
            ' list. LnkBasic5 is then stacked 5 pixels below it, whether or not LnkApp was shown.
            Case BBT, BBB, AG, UPCJR, UPCSR, AACS, BQF, CMA, NAZ
                LnkApp.Text = "Get the Bible Quizzer App!"
                With LnkApp
                    .Top = ButDriver.Top + ButDriver.Height + 10
                    .Left = DbList1.Left
                    .Visible = True
                End With
        End Select

        LnkBasic5.Left = LnkApp.Left
        LnkBasic5.Top = LnkApp.Top + LnkApp.Height + 5

        UpdateAboutInfo(LabAbout, LnkWeb)
        Select Case ModInfo.Orgcodex
            Case BBT, BBB
                ' The About picture is chosen by platform group. Any code not listed falls back to
                ' About_ZZ.
                PicAbout.Image = My.Resources.About_BB
            Case UPCJR, UPCSR
                PicAbout.Image = My.Resources.About_UP
            Case Else
                PicAbout.Image = My.Resources.About_ZZ
        End Select

        UpdateDriver()

        ButtonItemFileImport.Visible = AdminMode
        ' Download appears only for the listed codes. Question Sets is hidden only for JBQ and
        ' BQF.
        ButtonItemDownload.Visible = OrgcodexIn(BBT, BBB, AG, UPCSR, UPCJR, BQF, CMA, NAZ)
        ButtonItemQuesSets.Visible = OrgcodexNotIn(JBQ, BQF)

        'Load commandline files... program will close
        Dim Filename = Commandline(True)
        ' A non-empty commandline filename means the program was started with a file to import.
        If Filename <> "" Then
            Dim FiNew As New FileInfo(Filename)
            ' The test uses Contains on the upper-cased full path, so any path that holds ".ZIP"
            ' anywhere takes this branch, including one where it is part of a folder name. The
            ' single file is copied into PathDocs, overwriting a same-named file, and then End
            ' terminates the whole process.
            If FiNew.FullName.ToUpper.Contains(".ZIP") Then
                Dim FiTo As New FileInfo(PathDocs & "\" & FiNew.Name)
                FiNew.CopyTo(FiTo.FullName, True)
                MessageBox.Show(FiNew.Name & " loaded." & vbCrLf & vbCrLf & "Re-start Question-Pro when you have copied all desired files.", ProgTitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
                End
            Else
                ' Every .qpro file in the same folder as the given file is copied, not just the
                ' given file. For example, opening C:\x\a.qpro while C:\x also holds b.qpro copies
                ' both into PathDocs, overwriting existing copies, and lists both names in the
                ' message.
                Dim FilenameList As New List(Of String)
                For Each FiName As FileInfo In FiNew.Directory.GetFiles("*" & ExtWithDot(EnumExt.qpro))
                    Dim FiTo As New FileInfo(PathDocs & "\" & FiName.Name)
                    FiName.CopyTo(FiTo.FullName, True)
                    FilenameList.Add(FiTo.Name)
                Next
                MessageBox.Show("File(s) loaded:" & vbCrLf & Join(FilenameList.ToArray, vbCrLf), ProgTitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
        End If

        ' The form is made visible here, after any commandline import and before the file list is
        ' configured and refreshed.
        Show()

        'Set DbList initial directories 
        Vals = Nothing
        ' Vals stays Nothing for JBQ and for any code not listed. In that case the file list's
        ' folders and extensions are not set here and no refresh happens.
        Select Case ModInfo.Orgcodex
            Case BBT, BBB, AG, PH, UPCJR, UPCSR, AACS, FM, CMA, NAZ
                Vals = {PathDocs, PathAppDataDownloads, PathAppDataDatabases}
            Case JBQ
                'Files path set by platform
            Case BQF
                Vals = {PathAppDataDownloads}
        End Select
        If Vals IsNot Nothing Then
            With DbList1
                .Dirs = Vals

                'Exts
                Dim ExtList As New List(Of EnumExt)
                Select Case ModInfo.Orgcodex
                    ' For BBT/BBB, qwriter files are listed only in admin mode. Every other
                    ' platform always lists all six extensions.
                    Case BBT, BBB
                        ExtList.AddRange({EnumExt.ques, EnumExt.qused, EnumExt.qpro, EnumExt.qshare, EnumExt.tused})
                        If AdminMode Then ExtList.Add(EnumExt.qwriter)
                    Case Else
                        ExtList.AddRange({EnumExt.ques, EnumExt.qused, EnumExt.qpro, EnumExt.qwriter, EnumExt.qshare, EnumExt.tused})
                End Select
                .Exts = ExtList.ToArray

                .RefreshList()
            End With

        End If

        'For freeware only open Community Questions (fixed set file)
        Select Case ModInfo.Orgcodex
            ' BBT/BBB switch the list to radio-style checkboxes so only one file can be ticked,
            ' then start the test setup. JBQ hides the list and opens the selection dialog at
            ' once; that handler then works from the official question file, because DbSelectOpen
            ' ignores ticks for JBQ.
            Case BBT, BBB
                DbList1.LsvExDb.CheckboxStyle = ListViewEx.EnumCheckboxStyle.Radio
                'Set up test
                TestStart()
            Case JBQ
                Me.itemPanel1.BackgroundImage = My.Resources.QuestionPro
                DbList1.Visible = False
                ButtonItemQuesSelect_Click(Nothing, Nothing)
        End Select

        ' Buttons are enabled only after the list has been filled and any initial selection or
        ' test setup has run.
        Call UpdateEnabled()

        'Check for updates
        Call FtpVersionCheck(SettingsLocal(0, EnumSettingsLocal.VersionCheckFlag).Bool)

        'Update announcements
        Announcements1.UpdateAnnouncements("", "", "")
    End Sub

    ''' <summary>
    ''' Resize has no body, so resizing triggers no extra layout.
    ''' </summary>
    Private Sub FrmMain_Resize(sender As Object, e As EventArgs) Handles Me.Resize

    End Sub

    Private Sub ButtonItemFileValidation_Click(sender As Object, e As EventArgs) Handles ButtonItemFileValidation.Click
        ModUser.UserCodeChange(FrmUser)
    End Sub

    ''' <summary>
    ''' Import starts in PathDocs and writes its output there, using the last input file stored in
    ''' local settings. Afterwards the list is refreshed so new files appear and buttons reflect
    ''' them.
    ''' </summary>
    Private Sub ButtonItemFileImport_Click(sender As System.Object, e As System.EventArgs) Handles ButtonItemFileImport.Click
        With FrmQuesImport
            .PublicFileIn = SettingsLocal(0, EnumSettingsLocal.PathFileIn).Str
            .PublicPathStartIn = PathDocs
            .PublicPathOut = PathDocs
            .ShowDialog()
            .Dispose()
        End With

        DbList1.RefreshList()
        UpdateEnabled()
    End Sub

    Private Sub ButtonItemFileOptions_Click(sender As System.Object, e As System.EventArgs) Handles ButtonItemFileOptions.Click
        With FrmSettings
            .PublicFonts = True
            .PublicMyStuff = True
            .ShowDialog()
            .Dispose()
        End With
    End Sub

    Private Sub ButtonItemFileExit_Click(sender As System.Object, e As System.EventArgs) Handles ButtonItemFileExit.Click
        Close()
    End Sub

    ''' <summary>
    ''' The download dialog is given a route built from the season, a filename pattern of the
    ''' season-and-org prefix plus "*", and the downloads folder as target. Versioned download is
    ''' used only for BQF and CMA.
    ''' </summary>
    Private Sub ButtonItemDownload_Click(sender As System.Object, e As System.EventArgs) Handles ButtonItemDownload.Click
        Dim DownloadedFiles As New List(Of String)
        UpdateCursor(True, Cursors.WaitCursor)

        With FrmFtp
            .PublicConnectTo = EnumFtpConnectTo.BrideRexCom
            .PublicRoute = "/Question-Pro/" & ModInfo.SeasonAndSub
            .PublicPattern = ""
            ' This assignment replaces the empty pattern set on the line before, so the prefix
            ' pattern is the one the dialog receives.
            .PublicPattern = FtpStartsWithSeasonAndOrgcode() & "*"
            .PublicPathTo = PathAppDataDownloads
            .PublicUseVersions = OrgcodexIn(BQF, CMA)
            .PublicGetQuestions = True
            .ShowDialog()
            DownloadedFiles = .PublicDownloadedFiles
            .Dispose()
        End With

        DbList1.RefreshList()
        UpdateEnabled()
        UpdateCursor(True, Cursors.Default)

        ' The content notice is shown at most once, after the loop. It appears only if at least
        ' one downloaded path contains the qshare extension, and the name in it depends on the
        ' platform group.
        If DownloadedFiles.Count > 0 Then
            Dim Usage = String.Empty
            For Each Fullname In DownloadedFiles
                If Fullname.Contains(ExtWithDot(EnumExt.qshare)) Then
                    Select Case ModInfo.Orgcodex
                        Case BBT, BBB
                            Usage = "Bible Bowl"
                        Case Else
                            Usage = "BrideRex"
                    End Select
                End If
            Next

            If Usage <> "" Then
                MessageBox.Show("NOTICE:" & vbCrLf & Usage & " is not responsible for the content of shared files (.qshare)", ProgTitle, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End If
        End If
    End Sub

    ''' <summary>
    ''' The first file's Segs mode picks the dialog: Segs opens the Jeopardy-style selector,
    ''' anything else opens the normal selector. Both receive all chosen files and may ask for a
    ''' list refresh when they close.
    ''' </summary>
    Private Sub ButtonItemQuesSelect_Click(sender As System.Object, e As System.EventArgs) Handles ButtonItemQuesSelect.Click
        If NoFileSelected() Then Exit Sub
        UpdateCursor(True, Cursors.WaitCursor)
        DbSelectOpen()
        ' Ticked items that are not question files (for example tused) are skipped by
        ' DbSelectOpen, so the lists can be empty even though NoFileSelected passed.
        If QproQis.Count = 0 Then
            DbSelectClose()
            UpdateCursor(True, Cursors.Default)
            Exit Sub
        End If

        If QproQis(0).Segs = ModQues.EnumQuesSegs.Segs Then
            With FrmSelectJeopardy
                .PublicQis = QproQis
                .PublicFiles = QproFiles
                .ShowDialog()
                If .PublicRefreshFlag Then DbList1.RefreshList()
                .Dispose()
            End With
        Else
            With FrmSelect
                .PublicQis = QproQis
                .PublicFiles = QproFiles
                .ShowDialog()
                If .PublicRefreshFlag Then DbList1.RefreshList()
                .Dispose()
            End With
        End If

        DbSelectClose()
        UpdateCursor(True, Cursors.Default)
    End Sub

    ''' <summary>
    ''' Works on the first chosen file only. Sets are loaded for it, the user picks sets, the
    ''' questions in those sets are read in set-number order, and the result goes to the output
    ''' dialog and optionally to a quiz.
    ''' </summary>
    Private Sub ButtonItemQuesSets_Click(sender As System.Object, e As System.EventArgs) Handles ButtonItemQuesSets.Click
        If NoFileSelected() Then Exit Sub

        UpdateCursor(True, Cursors.WaitCursor)
        DbSelectOpen()

        QuesFileToSetInfos(QproFiles(0), QproQis(0))

        With FrmQuesSets
            .PublicShowPrintActionFlag = False
            .PublicCheckAllFlag = True
            .PublicFile = QproFiles(0)
            .PublicQi = QproQis(0)
            If .ShowDialog() = Windows.Forms.DialogResult.OK Then
                ' The SQL filter is built from the set indexes chosen in the dialog. The returned
                ' question data is Nothing-checked below before any output is offered.
                Dim SetSearchInfoOut = QuesFileToQd(QproFiles(0), QuesSqlSets(.PublicSetxs), EnumSortOrder.SetNbr, False)

                'For AACS, mix the set TU regulations
                Select Case ModInfo.Orgcodex
                    Case AACS
                        ' For AACS, the regulation mix is applied once per chosen set, from index
                        ' 0 to the upper bound, on the same question data.
                        For Set1 = 0 To .PublicSetxs.GetUpperBound(0)
                            QuesRegulationMix(Nothing, SetSearchInfoOut, .PublicSetxs(Set1), False)
                        Next

                End Select

                If SetSearchInfoOut IsNot Nothing Then
                    Dim QuesFormatSettings As New ModQues.StructQuesFormatSettings
                    QuesFormatSettings.SetInfo = QproQis(0).SetInfos
                    QuesFormatSettings.Heading = QproQis(0).Descrip
                    ' A blank description falls back to an edited form of the file name as the
                    ' heading.
                    If QuesFormatSettings.Heading.Trim = "" Then QuesFormatSettings.Heading = FilenameEdit(QproFiles(0), True)

                    Select Case ModInfo.Orgcodex
                        Case BBT, BBB
                        Case Else
                            QuesFormatSettings.Copyright = QproQis(0).Copyright
                    End Select

                    If ModInfo.Orgcodex = PH Then QuesFormatSettings.BBowlFlag = True

                    With FrmQuesOutput
                        .PublicNoTxt = False
                        .PublicNoRtf = False
                        .PublicNoClipboard = False
                        .PublicOutputMode = ModQues.EnumQuesOutputMode.SetPreset
                        .PublicFormatSettings = QuesFormatSettings
                        .PublicFiles = QproFiles
                        .PublicQi = QproQis(0)
                        .PublicQds = SetSearchInfoOut
                        If .ShowDialog() = Windows.Forms.DialogResult.OK Then
                            ' Quiz output opens the quiz form with the format settings as the
                            ' output dialog left them. Qpro or Qshare output creates files, so the
                            ' list is refreshed.
                            Select Case .PublicOutputAction
                                Case ModQues.EnumQuesOutput.Quiz
                                    With FrmQuiz
                                        .PublicQuesFormatSettings = FrmQuesOutput.PublicFormatSettings
                                        .PublicQi = QproQis(0)
                                        .PublicQds = SetSearchInfoOut
                                        .ShowDialog()
                                        .Dispose()
                                    End With
                                Case ModQues.EnumQuesOutput.Qpro, ModQues.EnumQuesOutput.Qshare
                                    DbList1.RefreshList()
                            End Select
                        End If
                        .Dispose()
                    End With
                End If
            End If

            ' The sets dialog is disposed whether or not the user confirmed it.
            .Dispose()
        End With

        DbSelectClose()
        UpdateCursor(True, Cursors.Default)
    End Sub

    ''' <summary>
    ''' Resets usage on every chosen file after a Yes/No confirmation. The prompt says "in all
    ''' CHECKED files" except on BQF and JBQ, where it ends with just "?".
    ''' </summary>
    Private Sub ButtonItemQuesReset_Click(sender As System.Object, e As System.EventArgs) Handles ButtonItemQuesReset.Click
        Dim Msg As String
        Dim MsgReset = "all questions"
        Dim MsgFiles = String.Empty

        If NoFileSelected() Then Exit Sub

        Select Case ModInfo.Orgcodex
            Case BQF, JBQ
                MsgFiles = "?"
            Case Else
                MsgFiles = " in all CHECKED files?"
        End Select
        Msg = "Reset " & MsgReset & MsgFiles
        If MessageBox.Show(Msg, ProgTitle, MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.No Then Exit Sub

        UpdateCursor(True, Cursors.WaitCursor)
        DbSelectOpen()

        'Process all files
        Dim ResetFiles As New List(Of String)
        ResetFiles.AddRange(QproFiles)

        'Autobo bonus handling
        Select Case ModInfo.Orgcodex
            Case BBT, BBB
                ' For BBT/BBB, when the first chosen file is the practice file, for example a path
                ' ending in "\practice bbb" plus the ques extension when the code is BBB, the
                ' autobonus file is reset too. The comparison is case-insensitive because the path
                ' is lower-cased.
                If (QproFiles(0).ToLower.EndsWith("\practice " & ModInfo.Orgcodex.ToString.ToLower & ExtWithDot(EnumExt.ques))) Then
                    ResetFiles.Add(ModQues.QuesFileAutobonus)
                End If

                'Reset segs
                If File.Exists(ModQues.QuesFileSegs) Then SQLiteCmd(ModQues.QuesFileSegs, "UPDATE Segs SET SegsUsedCount=0")
        End Select

        For Each FileQ In ResetFiles
            ' Each file is reset with no tubo filter.
            QuesReset(FileQ, ModQues.EnumQuesTubo.None, False)
        Next

        DbSelectClose()
        UpdateCursor(True, Cursors.Default)
        ' The completion message is shown only after every file in ResetFiles has been processed.
        UpdateMessage(True, "Reset complete.", False)
    End Sub

    ''' <summary>
    ''' Lists the first chosen file's questions. Listed platforms open the list in edit mode with
    ''' multi-select; all others open it view-only. Questions ticked in the list are then sent to
    ''' output.
    ''' </summary>
    Private Sub ButtonItemQuesList_Click(sender As System.Object, e As System.EventArgs) Handles ButtonItemQuesList.Click
        If NoFileSelected() Then Exit Sub
        UpdateCursor(True, Cursors.WaitCursor)
        DbSelectOpen()
        If QproFiles.Count = 0 Then
            DbSelectClose()
            UpdateCursor(True, Cursors.Default)
            Exit Sub
        End If
        Dim Quesxs() As Integer = Nothing
        With FrmQuesList
            Select Case ModInfo.Orgcodex
                Case BBT, BBB, AG, UPCSR, UPCJR, AACS, NAZ, JBQ
                    .PublicFileToEdit = QproFiles(0)
                    .PublicAction = ModQuesList.EnumQuesListAction.Edit
                    .PublicMultiSelect = True
                Case Else
                    .PublicAction = ModQuesList.EnumQuesListAction.View
            End Select

            .PublicTitle = FilenameEdit(QproFiles(0), False)
            .PublicQi = QuesFileToQi(QproFiles(0), False)
            ' A file with at least one set (SetMax above 0) is sorted by set number initially;
            ' otherwise questions are sorted chronologically.
            .PublicSetFlag = .PublicQi.SetMax > 0
            Dim SortInit = EnumSortOrder.Chrono
            If .PublicSetFlag Then SortInit = EnumSortOrder.SetNbr
            .PublicQds = QuesFileToQd(QproFiles(0), "", SortInit, True)
            ' Checked keys are read before the list form is disposed. They stay Nothing if the
            ' dialog was not confirmed, which skips the output step.
            If .ShowDialog() = Windows.Forms.DialogResult.OK Then Quesxs = QuesLsvCheckedKeys(.LsvExQ)
            .Dispose()
            If Quesxs IsNot Nothing Then
                Dim Qds() As ModQues.StructQuesQd = QuesKeysToQds(QproFiles(0), Quesxs, True)
                With FrmQuesOutput
                    ' Output from the list cannot go back to a database file or to a quiz; it
                    ' offers the questions only for other outputs.
                    .PublicNoDb = True
                    .PublicNoQuiz = True
                    .PublicOutputMode = ModQues.EnumQuesOutputMode.Questions
                    .PublicFiles = QproFiles
                    .PublicQi = QproQis(0)
                    .PublicQds = Qds
                    .ShowDialog()
                    .Dispose()
                End With
            End If
        End With

        DbSelectClose()
        UpdateCursor(True, Cursors.Default)

        Select Case ModInfo.Orgcodex
            ' AACS refreshes the list after editing so the changed totals shown in the list are
            ' current.
            Case AACS
                'To update total del/new/chg on Open dialog upon closing list
                DbList1.RefreshList()
                UpdateEnabled()
        End Select
    End Sub

    Private Sub ButtonItemQuesTotals_Click(sender As System.Object, e As System.EventArgs) Handles ButtonItemQuesTotals.Click
        If NoFileSelected() Then Exit Sub
        UpdateCursor(True, Cursors.WaitCursor)
        DbSelectOpen()
        With FrmQuesTotals
            .PublicFiles = QproFiles
            .ShowDialog()
            .Dispose()
        End With
        DbSelectClose()
        UpdateCursor(True, Cursors.Default)
    End Sub

    ''' <summary>
    ''' The search works on the Fullname of every ticked item directly, without DbSelectOpen. The
    ''' last search text is reloaded from local settings before the dialog and saved back after it,
    ''' whatever the dialog result.
    ''' </summary>
    Private Sub ButtonItemQuesSearch_Click(sender As System.Object, e As System.EventArgs) Handles ButtonItemQuesSearch.Click
        If NoFileSelected() Then Exit Sub
        'get default search string
        Dim SearchDefault As String = SettingsLocal(0, EnumSettingsLocal.FindText).Str

        With FrmQuesSearch
            .PublicSearchText = SearchDefault
            For Each Lsvi As ListViewItem In DbList1.LsvExDb.CheckedItems
                .PublicFiles.Add(Lsvi.SubItems("Fullname").Text)
            Next
            .ShowDialog()

            SettingsLocal(0, EnumSettingsLocal.FindText).Str = .PublicSearchText
            SettingsSave(0, SettingsLocalFile, SettingsLocal)

            .Dispose()
        End With
    End Sub

    Private Sub ButtonItemSyncFiles_Click(sender As Object, e As EventArgs) Handles ButtonItemSyncFiles.Click
        UpdateCursor(True, Cursors.WaitCursor)
        With FrmSyncFiles
            .ShowDialog()
            .Dispose()
        End With
        UpdateCursor(True, Cursors.Default)

    End Sub

    Private Sub ButtonItemHelp_Click(sender As System.Object, e As System.EventArgs) Handles ButtonItemHelp.Click
        ' Clicking the Help item itself only expands its submenu.
        ButtonItemHelp.Expanded = True
    End Sub

    Private Sub ButtonItemHelpContents_Click(sender As System.Object, e As System.EventArgs) Handles ButtonItemHelpContents.Click
        HelpShow(Me)
    End Sub

    Private Sub ButtonItemHelpSupport_Click(sender As System.Object, e As System.EventArgs) Handles ButtonItemHelpSupport.Click
        HelpSupport()
    End Sub

    Private Sub ButtonItemInfoAbout_Click(sender As System.Object, e As System.EventArgs) Handles ButtonItemInfoAbout.Click
        SplashAbout()
    End Sub

    Private Sub ButtonItemInfoResources_Click(sender As System.Object, e As System.EventArgs) Handles ButtonItemInfoResources.Click
        InfoResources()
    End Sub

    Private Sub LnkWeb_LinkClicked(sender As System.Object, e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LnkWeb.LinkClicked
        InternetBrowser("", "", EnumInternetPage.Shop)
    End Sub

    Private Sub LnkAbout_LinkClicked_1(sender As System.Object, e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LnkAbout.LinkClicked
        SplashAbout()
    End Sub

    ''' <summary>
    ''' The store search name shown in the message depends on the platform group: BQPOWERS for
    ''' UPCJR/UPCSR, the generic name otherwise.
    ''' </summary>
    Private Sub LnkApp_LinkClicked(sender As System.Object, e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LnkApp.LinkClicked
        Dim Org = String.Empty
        Select Case ModInfo.Orgcodex
            Case UPCJR, UPCSR
                Org = "BQPOWERS"
            Case Else
                Org = "BIBLE QUIZZER"
        End Select

        MessageBox.Show("Don't forget to get the app... you can send output from Question-Pro directly to your device!" & vbCrLf & vbCrLf & "Free Bible Quizzer app requires purchase of module corresponding to current season." & vbCrLf & vbCrLf & "Available for Android and Apple!" & vbCrLf & vbCrLf & "Search " & Org & " in Google Play or the iTunes appstore.", ProgTitle, MessageBoxButtons.OK, MessageBoxIcon.Information)

    End Sub

    Private Sub LnkBasic5_LinkClicked(sender As System.Object, e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LnkBasic5.LinkClicked
        MessageBox.Show("To automatically load the Basic5 files:" & vbCrLf & "(you must have purchased the Basic5 separately)" & vbCrLf & vbCrLf &
                        "FROM ZIP FILE:" & vbCrLf &
                        ">Close Question-Pro" & vbCrLf &
                        ">Open the zip folder you downloaded" & vbCrLf &
                        ">Double-click on each file name one at a time until they are all copied" & vbCrLf &
                        ">Re-start Question-Pro", ProgTitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
    End Sub

    ''' <summary>
    ''' Every tick change updates the shared TestFile from the list and then recomputes button
    ''' states.
    ''' </summary>
    Private Sub DbList1_ItemChecked(sender As System.Object, e As System.Windows.Forms.ItemCheckedEventArgs) Handles DbList1.ItemChecked
        TestFile = DbList1.PublicTestFile
        UpdateEnabled()
    End Sub

    ''' <summary>
    ''' On UPCJR/UPCSR the click does nothing; UpdateDriver also disables the button for them.
    ''' </summary>
    Private Sub ButDriver_Click(sender As System.Object, e As System.EventArgs) Handles ButDriver.Click
        Select Case ModInfo.Orgcodex
            Case UPCJR, UPCSR
            Case Else
                ProcessDriver()
        End Select
    End Sub

    ''' <summary>
    ''' Opens settings in driver mode for the listed codes. Afterwards the title, driver image, file
    ''' list and buttons are refreshed, since the driver choice can change which files and title
    ''' apply.
    ''' </summary>
    Private Sub ProcessDriver()
        With FrmSettings
            .PublicDriver = OrgcodexIn(UPCSR, UPCJR, FM, CMA, NAZ)
            .ShowDialog()
            .Dispose()
        End With

        UpdateDriver()
        DbList1.RefreshList()
        UpdateEnabled()
    End Sub

    ''' <summary>
    ''' The window title comes from the current user's code and validated flag. Load calls this, and
    ''' so does ProcessDriver after settings close.
    ''' </summary>
    Public Sub UpdateDriver()
        Text = FrmGetTitleWithBible(ModUser.UserCurrent.ValCode, ModUser.UserCurrent.Validated)
        UpdateDriverImage(ButDriver, False)

        Select Case ModInfo.Orgcodex
            Case UPCJR, UPCSR
                ButDriver.Enabled = False
            Case FM
                ButDriver.Visible = False
        End Select
    End Sub


    ''' <summary>
    ''' Derives every question button's enabled state from the ticked items in the list. A ticked
    ''' item whose QuesMax column shows "**" marks the selection as not containing question files.
    ''' </summary>
    Private Sub UpdateEnabled()
        Dim IncludesQuesFiles As Boolean

        Dim Ext As EnumExt
        Dim Qi As New ModQues.StructQuesQi
        Dim NbrSets As Boolean

        If DbList1.LsvExDb.CheckedItems.Count > 0 Then
            IncludesQuesFiles = True
            For Each Lsvi As ListViewItem In DbList1.LsvExDb.CheckedItems
                Dim Fullname As String
                Fullname = Lsvi.SubItems("Fullname").Text
                Ext = ExtFromFile(Fullname)
                ' Qi is overwritten on each pass, so after the loop it holds the last ticked
                ' file's info. That last file alone decides the Segs test for Totals. With nothing
                ' ticked, Qi keeps its default value.
                Qi = QuesFileToQi(Fullname, False)
                If Lsvi.SubItems("QuesMax").Text = "**" Then IncludesQuesFiles = False
            Next
        End If

        Dim ChekdCount = DbList1.LsvExDb.CheckedItems.Count
        ' TypicalFlag is true only when exactly one item is ticked. Sets needs that single file.
        Dim TypicalFlag = ChekdCount = 1

        Select Case ModInfo.Orgcodex
            ' On BQF and JBQ, NbrSets is never set, so the Sets button stays disabled there.
            Case BQF, JBQ
                'Any checked file is a questionfile for these platforms
                IncludesQuesFiles = True
            Case Else
                'option to open sets
                ChekdCount = DbList1.LsvExDb.CheckedItems.Count
                If ChekdCount = 1 Then
                    ' Val reads the leading number of the SetsWithQues column. For example "3"
                    ' gives 3, so sets are available; a blank or non-numeric value gives 0.
                    NbrSets = Val(DbList1.LsvExDb.CheckedItems(0).SubItems("SetsWithQues").Text) > 0
                End If
        End Select

        ButtonItemQuesSelect.Enabled = (ChekdCount > 0) And IncludesQuesFiles
        ButtonItemQuesSets.Enabled = TypicalFlag And NbrSets
        ButtonItemQuesList.Enabled = (ChekdCount = 1) And IncludesQuesFiles
        ' Totals is disabled when the last ticked file is in Segs mode, even if other ticked files
        ' are not.
        ButtonItemQuesTotals.Enabled = (ChekdCount > 0) And IncludesQuesFiles And Qi.Segs <> ModQues.EnumQuesSegs.Segs
        ButtonItemQuesReset.Enabled = (ChekdCount > 0) And IncludesQuesFiles
        ButtonItemQuesSearch.Enabled = (ChekdCount > 0) And IncludesQuesFiles

        LnkBasic5.Visible = OrgcodexIn(AG)
    End Sub

    ''' <summary>
    ''' Rebuilds the shared file and info lists from scratch. JBQ always uses the official question
    ''' file and ignores the list. Other platforms take only ticked files with one of five question
    ''' extensions, so tused files are skipped and the lists can end up empty.
    ''' </summary>
    Private Sub DbSelectOpen()
        QproFiles.Clear()
        QproQis.Clear()

        Select Case ModInfo.Orgcodex
            Case JBQ
                QproFiles.Add(ModQues.QuesFileOfficial)
                QproQis.Add(ModQues.QuesFileToQi(ModQues.QuesFileOfficial, False))
            Case Else
                For Each Lsvi As ListViewItem In DbList1.LsvExDb.CheckedItems
                    Dim Fi As New FileInfo(Lsvi.SubItems("Fullname").Text)
                    Dim Ext As EnumExt = ExtFromFile(Fi.Name)
                    Select Case Ext
                        Case EnumExt.qpro, EnumExt.ques, EnumExt.qwriter, EnumExt.qused, EnumExt.qshare
                            QproFiles.Add(Fi.FullName)
                            Dim Qi = ModQues.QuesFileToQi(Fi.FullName, False)
                            QproQis.Add(Qi)
                    End Select
                Next
        End Select
    End Sub

    ''' <summary>
    ''' Does nothing, so QproFiles and QproQis keep their contents until the next DbSelectOpen
    ''' clears them.
    ''' </summary>
    Private Sub DbSelectClose()
        'Nothing
    End Sub

    Private Sub LnkAutoboList_LinkClicked(sender As System.Object, e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LnkAutoboList.LinkClicked
        ModQuesList.QuesListAutoBonus()
    End Sub

    ''' <summary>
    ''' Zeroes the used count of every question in the autobonus file, making all its questions
    ''' available again.
    ''' </summary>
    Private Sub LnkAutoboReset_LinkClicked(sender As System.Object, e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LnkAutoboReset.LinkClicked
        'Reset autobo
        ModSql.SQLiteCmd(ModQues.QuesFileAutobonus, "UPDATE Ques SET QuesUsedCount=0")
    End Sub

    Private Sub LnkSegsList_LinkClicked(sender As System.Object, e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LnkSegsList.LinkClicked
        ModQuesList.QuesListSegs()
    End Sub

    ''' <summary>
    ''' Zeroes the used count of every segment row in the segs file.
    ''' </summary>
    Private Sub LnkSegsReset_LinkClicked(sender As System.Object, e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LnkSegsReset.LinkClicked
        'Reset segments
        ModSql.SQLiteCmd(ModQues.QuesFileSegs, "UPDATE Segs SET SegsUsedCount=0")
    End Sub

    ''' <summary>
    ''' Returns True and warns the user only when no item is ticked. Otherwise the function result
    ''' keeps its default of False.
    ''' </summary>
    Private Function NoFileSelected() As Boolean
        If DbList1.LsvExDb.CheckedItems.Count = 0 Then
            MessageBox.Show("Checkbox a file.", ProgTitle, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            NoFileSelected = True
        End If
    End Function

End Class
End Namespace
