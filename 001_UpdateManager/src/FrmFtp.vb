Imports System.IO
Friend Class FrmFtp

    Public PublicText As String
    Public PublicUseVersions As Boolean
    Public PublicGetQuestions As Boolean

    Public PublicConnectTo As ModFtp.EnumFtpConnectTo
    Public PublicRoute As String
    Public PublicPattern As String
    Public PublicPathTo As String
    Public PublicPathToUpdateables As String
    ''' <summary>
    ''' Receives the full local path of every file whose download succeeded, appended after the
    ''' downloads in ButExOk_Click.
    ''' </summary>
    Public PublicDownloadedFiles As List(Of String) = New List(Of String)
    Public PublicTrackerSavePrefix As String
    ''' <summary>
    ''' Set after the downloads to whether a replacement UpdateManager arrived as
    ''' XUpdateManager.exe.
    ''' </summary>
    Public PublicUpdateManagerFlag As Boolean

    ''' <summary>
    ''' Filled once in Load; list item i is built from entry i, so each item's Tag holds its index
    ''' here even after the list is sorted.
    ''' </summary>
    Private RemoteFtpFiles As List(Of ModFtp.StructFtpFile) = New List(Of ModFtp.StructFtpFile)

    ''' <summary>
    ''' Builds the file list. Columns are added first, then the remote files are fetched and one row
    ''' is added per file. Rows that need updating are pre-checked, and a status message is shown
    ''' last.
    ''' </summary>
    Private Sub FrmFtp_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        FrmInit(Me, My.Resources.Download_16, PublicText, PanBar, New Button() {ButExOk, ButExCancel})

        LsvExFile.SmallImageList = FrmBitmaps.Iml16x16
        LsvColAdd(LsvExFile, "Checkbox", "", 20, HorizontalAlignment.Left, -1, False)
        LsvColAdd(LsvExFile, "File", "File", 0, HorizontalAlignment.Left, -1, False)

        ' The Author and Ques columns depend on the program and organisation. The listed
        ' organisations get neither, CMA gets only Ques, and the rest get both.
        Select Case ProgInfo.Id
            Case EnumProgId.QuestionPro, EnumProgId.QuizPro
                Select Case ModInfo.Orgcodex
                    Case EnumOrgcodex.UPCSR, EnumOrgcodex.UPCJR, EnumOrgcodex.BQF, EnumOrgcodex.BBB, EnumOrgcodex.BBT
                        'Nothing added
                    Case EnumOrgcodex.CMA
                        LsvColAdd(LsvExFile, "Ques", "Ques", 50, HorizontalAlignment.Left, -1, False)
                    Case Else
                        LsvColAdd(LsvExFile, "Author", "Author", 100, HorizontalAlignment.Left, -1, False)
                        LsvColAdd(LsvExFile, "Ques", "Ques", 50, HorizontalAlignment.Left, -1, False)
                End Select
        End Select

        If PublicUseVersions Then
            LsvColAdd(LsvExFile, "RemoteVersion", "New Version", 80, HorizontalAlignment.Left, -1, False)
            LsvColAdd(LsvExFile, "LocalVersion", "Your Version", 80, HorizontalAlignment.Left, -1, False)
        End If
        ' Error and Sort are added for every program, so later lookups by these column names
        ' always find them.
        LsvColAdd(LsvExFile, "Error", "", 175, HorizontalAlignment.Left, -1, True)
        LsvColAdd(LsvExFile, "Sort", "", 0, HorizontalAlignment.Left, -1, False)
        LsvColWidth(LsvExFile, "File", True)
        LsvExFile.Initialized = True

        LsvGroupsAddExt(LsvExFile, Nothing)

        ' Showing and repainting the form before the FTP lookup lets it appear before the possibly
        ' slow remote search.
        Me.Show()
        Me.Refresh()

        RemoteFtpFiles = ModFtp.FtpUpdatesFindFiles(ModInfo.Drivers, PublicConnectTo, PublicRoute, PublicPattern, PublicPathTo, PublicPathToUpdateables, True)
        For Each StrucFtpFile In RemoteFtpFiles
            Dim ItmX As ListViewItem = LsvItemAdd(LsvExFile, False, "")
            ' Records the insertion position before sorting, for example "0" for the first file
            ' and "1" for the second.
            ItmX.Tag = (LsvExFile.Items.Count - 1).ToString
            Dim IndexGroup As Integer = LsvGroupxFindByTag(LsvExFile, StrucFtpFile.LocalFi.Extension)
            ' A file whose extension matches no group tag goes into the last group.
            If IndexGroup = -1 Then IndexGroup = LsvExFile.Groups.Count - 1
            ItmX.Group = LsvExFile.Groups(IndexGroup)
            ' Each row is filled column by column, so a column that was not added above is never
            ' filled.
            For Each LsvColumn As ColumnHeader In LsvExFile.Columns
                Dim Text As String = String.Empty
                Dim ErrLevel As String = String.Empty
                Select Case LsvColumn.Name
                    Case "File"
                        Text = ModFtp.FtpFilenameRemoveTag(StrucFtpFile.RemoteFilenameEdit)
                    Case "Author"
                        Text = StrucFtpFile.Author
                    Case "Ques"
                        ' A question count of -1 means unknown and is shown as "???".
                        If StrucFtpFile.Questions = -1 Then
                            Text = "???"
                        Else
                            Text = StrucFtpFile.Questions.ToString
                        End If
                    Case "Size"
                        Text = StrucFtpFile.Size.ToString("###,###,##0")
                    Case "RemoteVersion"
                        Text = ModInfo.SeasonAndSub & "." & StrucFtpFile.RemoteVersion
                    Case "LocalVersion"
                        Dim Vers As String = String.Empty
                        ' A negative local version leaves the cell blank. For example, with
                        ' LocalVersion 4 it shows SeasonAndSub & ".4".
                        If StrucFtpFile.LocalVersion >= 0 Then Vers = ModInfo.SeasonAndSub & "." & StrucFtpFile.LocalVersion
                        Text = Vers
                    Case "Error"
                        ErrLevel = "Blank"
                        With StrucFtpFile.LocalFi
                            Select Case True
                                ' Only executables other than UpdateManager.exe are tested for
                                ' running. A running one gets error text, which blocks it from
                                ' being checked.
                                Case .Name.ToLower.EndsWith(".exe") And .Name.ToLower <> "UpdateManager.exe".ToLower
                                    Dim FilePath As String = FilenameEdit(.Name, True)
                                    If FileIsRunning(FilePath) Then
                                        ErrLevel = "Error"
                                        Text = "RUNNING: close and rerun UpdateManager"
                                    End If
                            End Select
                        End With
                    Case "Sort" 'Sorted by Group then Filename
                        ' The group index is padded to four digits so a plain text sort orders by
                        ' group first. For example, "0001-b.dat" sorts before "0002-a.dat".
                        Text = IndexGroup.ToString("0000") & "-" & StrucFtpFile.LocalFi.Name
                End Select
                LsvSubitem(ItmX, LsvColumn.Index, Text, ErrLevel)
            Next LsvColumn
            Dim Checked As Boolean = False
            ' A row is wanted when the local file is missing, or when versions are used and the
            ' local version is older. For example, local 3 and remote 5 is wanted; local 5 and
            ' remote 5 is not.
            If Not StrucFtpFile.LocalFi.Exists Or (PublicUseVersions AndAlso StrucFtpFile.LocalVersion < StrucFtpFile.RemoteVersion) Then
                Checked = True
            End If
            If Checked Then
                ' Rows with error text and files whose name contains UNPUBLISHED are never
                ' auto-checked. The user can still check an UNPUBLISHED file by hand.
                If ItmX.SubItems("Error").Text = "" AndAlso Not StrucFtpFile.LocalFi.Name.ToUpper.Contains("UNPUBLISHED") Then ItmX.Checked = True
            End If
        Next StrucFtpFile
        ' Sorts rows by the hidden Sort column, which means by group and then by filename.
        LsvExFile.ListViewItemSorter = New ListViewItemComparer(LsvExFile.Columns("Sort").Index)

        ' OK is disabled when the remote search returned no files.
        ButExOk.Enabled = LsvExFile.Items.Count > 0

        '---Messages---
        Dim Msg As String = String.Empty
        ' An up-to-date result is only reported when nothing ended up checked. The failure results
        ' are always reported.
        Select Case FtpResult
            Case ModFtp.EnumFtpResult.NotConnected, ModFtp.EnumFtpResult.InternetError, ModFtp.EnumFtpResult.FolderDoesNotExist, ModFtp.EnumFtpResult.NoManifest
                'Units and folder missing messaged within
                ModFtp.FtpVersionCheckResultDescrip(PublicGetQuestions)
            Case ModFtp.EnumFtpResult.UpToDate
                If LsvExFile.CheckedItems.Count = 0 Then
                    ModFtp.FtpVersionCheckResultDescrip(PublicGetQuestions)
                End If
            Case ModFtp.EnumFtpResult.NeedsUpdating
                'Nothing truely needed here
        End Select
    End Sub
    ''' <summary>
    ''' Rejects checking a row that has error text. Setting Checked back to False raises this event
    ''' again, but the unchecked branch does nothing.
    ''' </summary>
    Private Sub LsvExFile_ItemChecked(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemCheckedEventArgs) Handles LsvExFile.ItemChecked
        If e.Item.Checked Then
            If e.Item.SubItems("Error").Text <> "" Then
                MessageBox.Show("You cannot download a file with an error.", ProgTitle, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                e.Item.Checked = False
            End If
        End If
    End Sub
    ''' <summary>
    ''' Downloads the checked files, redirects a new UpdateManager.exe to XUpdateManager.exe, copies
    ''' updateable files on request, records the new versions, and reports a count.
    ''' </summary>
    Private Sub ButExOk_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ButExOk.Click
        UpdateCursor(True, Cursors.WaitCursor)
        Me.Hide()
        Dim UpdateSucceededx As Integer

        'Download
        With FrmProgress
            .PublicMessage = EnumMessage.Downloading
            ' Owned by this form, so the progress window stays tied to it while this form is
            ' hidden.
            .Owner = Me
            .Show()
            .Refresh()
        End With

        Dim ListFtpFilesToDownload As List(Of ModFtp.StructFtpFile) = ModFtp.FtpFilesFromCheckedItems(LsvExFile, RemoteFtpFiles)

        If ListFtpFilesToDownload.Count > 0 Then
            Dim FileinfoUpdateables As List(Of FileInfo) = New List(Of FileInfo)

            For r = 0 To ListFtpFilesToDownload.Count - 1
                If ListFtpFilesToDownload(r).LocalFi.Name.ToLower = "UpdateManager.exe".ToLower Then
                    'Endure the current UpdateManager.Exe (rename from UpdateManager.exe) is renamed and download if something better is available
                    Dim Updated As ModFtp.StructFtpFile = ListFtpFilesToDownload(r)
                    ' The new executable is saved beside the old one as XUpdateManager.exe, so
                    ' UpdateManager.exe is not overwritten in place.
                    Updated.LocalFi = New FileInfo(Path.Combine(ListFtpFilesToDownload(r).LocalFi.DirectoryName, "XUpdateManager.exe"))
                    ListFtpFilesToDownload(r) = Updated
                Else
                    'Make sure all other updatable files can be safely updated with this UpdateManager.exe
                    If FileIsUpdateable(ListFtpFilesToDownload(r).LocalFi.FullName) Then FileinfoUpdateables.Add(ListFtpFilesToDownload(r).LocalFi)
                End If
            Next r
            ModFtp.FtpDownload(ListFtpFilesToDownload, "File(s)")
            ' Uses the Success flags of the entries after FtpDownload has run.
            PublicDownloadedFiles.AddRange(From F In ListFtpFilesToDownload Where F.Success Select F.LocalFi.FullName)
            PublicUpdateManagerFlag = ListFtpFilesToDownload.Exists(Function(F) F.Success AndAlso F.LocalFi.Name = "XUpdateManager.exe")
            ' The copy runs only inside UpdateManager itself and only when a target folder was
            ' given. Existing copies there are overwritten.
            If ProgInfo.Id = EnumProgId.UpdateManager Then
                If PublicPathToUpdateables <> "" Then
                    'Sometimes non-updateable files are passed and filtered out above
                    If FileinfoUpdateables.Count > 0 Then
                        For Each FileInfoUpdateable As FileInfo In FileinfoUpdateables
                            Dim DbInfoTemp As New FileInfo(PublicPathToUpdateables & "\" & FileInfoUpdateable.Name)
                            FileInfoUpdateable.CopyTo(DbInfoTemp.FullName, True)
                        Next FileInfoUpdateable
                    End If
                End If
            End If
            ' Each successful file is counted. Its remote version is saved under the plain
            ' filename, with the X prefix dropped, so the versions file keys the executable as
            ' UpdateManager.exe.
            If PublicUseVersions Then
                Dim SettingsFileInfo As New FileInfo(FileVersions)
                For Each Ftp In ListFtpFilesToDownload
                    If Ftp.Success Then
                        UpdateSucceededx += 1
                        Dim Filename As String = Ftp.LocalFi.Name
                        Filename = Filename.Replace("XUpdateManager.exe", "UpdateManager.exe")
                        ' Each save passes a one-by-one settings array holding a single integer
                        ' setting.
                        Dim AllSettings(0, 0) As ModSettingsFile.StructSettings
                        With AllSettings(0, 0)
                            .Key = Filename
                            .Type = ModSettingsFile.EnumSettingsType.Int
                            .Int = Ftp.RemoteVersion
                        End With
                        ModSettingsFile.SettingsSave(0, SettingsFileInfo.FullName, AllSettings)
                    End If
                Next Ftp
            End If
        End If

        ' Closes the progress window on every path, including when nothing was checked.
        FrmProgress.Dispose()
        UpdateCursor(True, Cursors.Default)

        If ProgInfo.Id = EnumProgId.UpdateManager Then
            ' Shown only in UpdateManager, and it reports the count gathered in the version step.
            MessageBox.Show(UpdateSucceededx.ToString & " file(s) successfully updated.", ProgTitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If
    End Sub
End Class
