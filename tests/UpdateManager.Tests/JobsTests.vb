Imports System.Windows.Forms

' The jobs share the program's globals, so no two tests run at once.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' FrmStart's jobs against the servers that tests/servers/start-servers.sh runs on this machine.
''' </summary>
Public Class JobsTests
    Implements IDisposable
    ''' <summary>
    ''' xUnit builds a new instance for each test, so each test gets its own Root, which Dispose
    ''' deletes with everything the jobs wrote under it.
    ''' </summary>
    Private ReadOnly Root As String = Path.Combine(Path.GetTempPath, "umjobs-" & Guid.NewGuid.ToString("N"))
    ''' <summary>
    ''' Taken when the instance is built, before the test body runs; MailReceived rejects any mail
    ''' written more than one second before it.
    ''' </summary>
    Private ReadOnly Start As Date = Date.Now
    ''' <summary>
    ''' Four levels up from the test binaries to servers/data, which holds the files the server
    ''' serves; downloads are compared byte for byte against them, such as Sample.ques.5.
    ''' </summary>
    Private Shared ReadOnly ServedData As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..", "..", "..", "..", "servers", "data")

    ' The globals as CommonStart sets them for "2024fall BBT Acts", with the folders under Root.
    Public Sub New()
        ' The globals live in modules and outlive each test, so every test starts by setting all
        ' of them again; a test that changes SeasonAndSub (to "selfupdate" or "1999fall") leaves
        ' no trace on the next one.
        ProgInfo.Id = EnumProgId.UpdateManager
        ModInfo.Season = 2024 : ModInfo.SeasonSub = "fall" : ModInfo.SeasonAndSub = "2024fall"
        ModInfo.Orgcodex = EnumOrgcodex.BBT : ModInfo.Orgcode = "BBT"
        ModInfo.Drivers = OrgcodexGetDrivers(EnumOrgcodex.BBT)
        ' Folder creates each folder, so every path the jobs use exists under Root before any job
        ' runs.
        PathProgFiles = Folder("Prog") : PathDocs = Folder("Docs") : PathAppData = Folder("AppData")
        PathAppDataDatabases = Folder("AppData/Databases") : PathAppDataDownloads = Folder("AppData/Downloads")
        PathAppDataLogs = Folder("AppData/Logs") : PathAppDataSettings = Folder("AppData/Settings")
        PathAppDataTemp = Folder("AppData/TempFiles") : PathAppDataUndo = Folder("AppData/Undo")
        ' Versions.txt starts missing in each test, so any version FileGetVersionFromSettings
        ' reports was written by that test's download.
        FileVersions = Path.Combine(Root, "Versions.txt")
        SettingsExceptionInit()
        StatusBarInit(Nothing, New ToolStripStatusLabel, New ToolStripProgressBar, New ToolStripStatusLabel)
        File.WriteAllText(Path.Combine(PathProgFiles, "UpdateManager.exe"), "")
    End Sub

    ''' <summary>
    ''' Runs after each test; deleting recursively also removes downloaded files and folders the
    ''' test made, such as Given.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        Directory.Delete(Root, True)
    End Sub

    ''' <summary>
    ''' CreateDirectory also makes missing parent folders and does nothing when the folder exists,
    ''' so "AppData/Settings" works in any order.
    ''' </summary>
    Private Function Folder(Name As String) As String
        Return Directory.CreateDirectory(Path.Combine(Root, Name)).FullName
    End Function

    ' Answers every message box the code shows with Yes (an OK box just closes).
    Private Shared Function MessageBoxesAnswered() As Timer
        ' A Windows Forms timer ticks on the UI thread, and the modal loop of a message box keeps
        ' pumping messages, so the handler runs while the code under test waits on the box; the
        ' caller's Using disposes the timer, which stops it.
        Dim T As New Timer With {.Interval = 200}
        AddHandler T.Tick, Sub()
                               ' Closing a box changes Application.OpenForms, so the matches are
                               ' copied to a list before any is closed.
                               For Each Frm In Application.OpenForms.OfType(Of Form).Where(Function(F) F.GetType.Name = "MessageBoxForm").ToList
                                   Frm.DialogResult = DialogResult.Yes
                               Next
                           End Sub
        T.Start()
        Return T
    End Function

    ' The newest mail the SMTP server kept since the test started.
    Private Function MailReceived() As String
        Dim Mails = New DirectoryInfo(If(Environment.GetEnvironmentVariable("UM_MAILDIR"), "/var/tmp/um-mail")).GetFiles("*.eml")
        ' Names are ordered as numbers, not text, so 10.eml comes after 9.eml; a name that is not
        ' a number makes CInt throw, and an empty folder makes Last throw.
        Dim Newest = Mails.OrderBy(Function(F) CInt(Path.GetFileNameWithoutExtension(F.Name))).Last
        Assert.True(Newest.LastWriteTime >= Start.AddSeconds(-1), "no new mail")
        Return File.ReadAllText(Newest.FullName)
    End Function

    ' Find Files to Update as FrmStart opens it; OK downloads the files it checked.
    Private Function FindFilesAndDownload(Route As String, Optional Updateables As String = Nothing) As FrmFtp
        ' Without Updateables the data files go to PathAppDataDatabases; PublicUseVersions makes
        ' the form compare against Versions.txt.
        Dim Frm As New FrmFtp With {.PublicConnectTo = ModFtp.EnumFtpConnectTo.BrideRexCom, .PublicRoute = Route,
            .PublicPathTo = PathProgFiles, .PublicPathToUpdateables = If(Updateables, PathAppDataDatabases), .PublicPattern = "", .PublicUseVersions = True}
        ' The timer stays alive through Show and OK, then stops, so no later box is answered.
        Using MessageBoxesAnswered()
            Frm.Show()
            ' Fails here when the listing offered nothing, rather than letting OK download
            ' nothing.
            Assert.NotEmpty(Frm.LsvExFile.CheckedItems)
            ' The private OK handler is called through reflection with no sender, as a click would
            ' call it.
            GetType(FrmFtp).GetMethod("ButExOk_Click", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(Frm, {Nothing, EventArgs.Empty})
        End Using
        ' Callers read only the form's Public results, after it is disposed.
        Frm.Dispose()
        Return Frm
    End Function

    <Fact>
    Public Sub FindFilesDownloadsTheNewerFileAndRecordsItsVersion()
        Dim Frm As FrmFtp = FindFilesAndDownload("/UpdateManager/2024fall")
        ' The served file carries its version as a numeric extension, and it lands without it.
        Assert.Equal(File.ReadAllBytes(Path.Combine(ServedData, "Sample.ques.5")), File.ReadAllBytes(Path.Combine(PathProgFiles, "Sample.ques")))
        ' The downloaded list that QuestionPro's Download reads for its .qshare notice.
        Assert.Equal(File.ReadAllBytes(Path.Combine(ServedData, "Sample.ques.5")), File.ReadAllBytes(Assert.Single(Frm.PublicDownloadedFiles)))
        ' The 5 comes from the ".5" of the served name.
        Assert.Equal(5, FileGetVersionFromSettings("Sample.ques"))
    End Sub

    <Fact>
    Public Sub FindFilesCopiesDataFilesToTheFolderItIsGiven()
        Dim Given As String = Folder("Given")
        ' Given takes the place of PathAppDataDatabases as the folder for data files.
        FindFilesAndDownload("/UpdateManager/2024fall", Given)
        Assert.True(File.Exists(Path.Combine(Given, "Sample.ques")))
    End Sub

    <Fact>
    Public Sub SelfUpdateIsFlaggedOnlyWhenTheNewUpdaterCameDown()
        ' The next test's constructor puts "2024fall" back.
        ModInfo.SeasonAndSub = "selfupdate"
        ' A folder with a file inside holds the name XUpdateManager.exe, so the new updater cannot
        ' be written there and the flag must stay False.
        Dim Blocker = Directory.CreateDirectory(Path.Combine(PathProgFiles, "XUpdateManager.exe"))
        File.WriteAllText(Path.Combine(Blocker.FullName, "x"), "")
        Assert.False(FindFilesAndDownload("/UpdateManager/selfupdate").PublicUpdateManagerFlag)
        ' With the folder gone, the same download can write the file and must raise the flag.
        Blocker.Delete(True)
        Assert.True(FindFilesAndDownload("/UpdateManager/selfupdate").PublicUpdateManagerFlag)
        Assert.True(File.Exists(Path.Combine(PathProgFiles, "XUpdateManager.exe")))
    End Sub

    <Fact>
    Public Sub FailedListingIsNotReportedAsUpToDate()
        ModInfo.SeasonAndSub = "1999fall"
        ' There is no manifest for 1999fall on the server: the list comes back empty, and
        ' FtpResult tells that apart from an empty list that means up to date.
        Assert.Empty(FtpUpdatesFindFiles(Nothing, ModFtp.EnumFtpConnectTo.BrideRexCom, "/UpdateManager/1999fall", "", PathProgFiles, PathAppDataDatabases, False))
        Assert.Equal(ModFtp.EnumFtpResult.NoManifest, FtpResult)
    End Sub

    <Fact>
    Public Sub FileIsUploadedAndDeletedOverFtp()
        ' A new Guid in the name keeps runs from meeting each other's files in the shared server
        ' folder.
        Dim Local As New FileInfo(Path.Combine(PathDocs, "BBT_" & Guid.NewGuid.ToString("N") & ".txt"))
        File.WriteAllText(Local.FullName, "Test")
        ' Lists the server folder again on every call, so the two checks show the state after
        ' upload and after delete.
        Dim Listed = Function() FtpDirFiles(ModFtp.EnumFtpConnectTo.BrideRexCom, "/UpdateManager", "", True).Exists(Function(F) F.RemoteFilename = Local.Name)
        Assert.True(FtpUpload(ModFtp.EnumFtpConnectTo.BrideRexCom, Local, "/UpdateManager", Local.Name, False, "", ""))
        Assert.True(Listed())
        Assert.True(FtpDelete(ModFtp.EnumFtpConnectTo.BrideRexCom, "/UpdateManager", Local.Name, "", ""))
        Assert.False(Listed())
    End Sub

    ' Test Internet's rows: action - message, as its mail lists them.
    Private Function TestInternet() As String()
        Using Frm As New FrmFtpTest
            Frm.Show()
            ' Joined as "action - message", the form in which the mail lists them, so the mail
            ' test can compare the rows directly.
            Return Frm.LsvExTest.Items.Cast(Of ListViewItem).Select(Function(I) I.SubItems("Action").Text & " - " & I.SubItems("Error").Text).ToArray
        End Using
    End Function

    <Fact>
    Public Sub TestInternetMailsEachCheckPassed()
        Dim Rows = TestInternet()
        Assert.Equal({"Checking for updates - Success", "Downloading a file - Success", "Uploading a file - Success", "Deleting a file - Success"}, Rows)
        Dim Mail = MailReceived()
        Assert.Contains("Subject: Internet Test Results", Mail)
        ' The mail body holds the rows joined by "<br>".
        Assert.Contains(String.Join("<br>", Rows), Mail)
    End Sub

    <Fact>
    Public Sub TestInternetShowsAFailedListingAndDownload()
        ' Only the season changes: listing and download fail, while upload and delete still
        ' succeed.
        ModInfo.SeasonAndSub = "1999fall"
        Assert.Equal({"Checking for updates - Connection error", "Downloading a file - Download error", "Uploading a file - Success", "Deleting a file - Success"}, TestInternet())
    End Sub

    <Fact>
    Public Sub TroubleReportAfterSupportEndedStillReachesTheClipboardWithTheQuestion()
        Using Frm As New FrmException With {.PublicManualReport = True}, Answers = MessageBoxesAnswered()
            Frm.Show()
            Assert.True(Now > HelpEnds())
            ' Once HelpEnds has passed, OK stays disabled, and Clipboard is the way left to send
            ' the report.
            Assert.False(Frm.ButExOk.Enabled)
            Assert.Contains("Technical Support for this product ended on 11/30/2024.", Frm.LabMessage.Text)
            Frm.TxtDetails.Text = "Print ends in No printers are installed."
            Frm.ButExClipboard.PerformClick()
        End Using
        ' The details text comes first, followed by a line break and the organisation.
        Assert.Contains("Details: Print ends in No printers are installed." & vbCrLf & "Org: ", Clipboard.GetText)
    End Sub

    <Fact>
    Public Sub ResetEmptiesTheDataFolderAndKeepsTheFoldersTheJobsWriteTo()
        ' A file left from earlier, which the reset must remove.
        File.WriteAllText(Path.Combine(PathAppDataTemp, "old.txt"), "")
        Using Frm As New FrmStart, Answers = MessageBoxesAnswered()
            ' The form is never shown; the handler is called directly, and the timer answers its
            ' confirmation with Yes.
            GetType(FrmStart).GetMethod("ButReset_Click", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(Frm, {Nothing, EventArgs.Empty})
        End Using
        Assert.False(File.Exists(Path.Combine(PathAppDataTemp, "old.txt")))
        ' The folders are emptied but kept, since later jobs write into them.
        Assert.True(Directory.Exists(PathAppDataTemp))
        Assert.True(Directory.Exists(PathAppDataDatabases))
    End Sub

End Class
