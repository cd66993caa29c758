Imports Chilkat
Imports System.IO
Imports System.Net
Imports System.Security.Cryptography
Imports System.Xml
Imports System.Net.Mail
Imports System.Net.Http
Imports System.Net.Http.Headers

''' <summary>
''' Moves files between this program and remote servers. Chilkat FTP sessions list, download,
''' upload, delete and catalogue remote files, while HttpClient scrapes web directory pages, reads
''' an XML manifest and downloads updates. Most FTP operations come as a pair of overloads: one
''' opens its own session through Ftp2Connect and closes it with Ftp2Disconnect, and the other does
''' the work on a session that is already open, so several steps can share one connection. Module
''' fields carry state between calls. FtpConnectInfo holds the target picked by the latest connect,
''' FtpBusy marks an open session, and FtpResult keeps the outcome that the status button and popup
''' later show.
''' </summary>
Public Module ModFtp2
    ''' <summary>
    ''' Passed to UnlockComponent in Ftp2Connect before the session is configured; if it is
    ''' rejected, the connect returns Nothing.
    ''' </summary>
    Public Const Ftp2UnlockCode As String = "<CHILKAT_UNLOCK_CODE>"
    ''' <summary>
    ''' HttpClientDirListing strips this prefix from a listing URL to build each file's RemotePath,
    ''' so paths are stored relative to this base.
    ''' </summary>
    Public Const UrlBrideRexFiles As String = "https://www.vendor.example/files"
    ''' <summary>
    ''' HttpClientUpdatesFind appends ModInfo.SeasonAndSub to this, and ManifestFilesGet then
    ''' appends "/Manifest.xml" to find the manifest for the season.
    ''' </summary>
    Public Const UrlUpdateManager As String = "https://www.vendor.example/files/UpdateManager/"
    Public Const PathQuestionProSync As String = "/app/question-pro_sync"
    Public Const PathQuestionProCodes As String = "/app/question-pro_codes"
    ''' <summary>
    ''' Directory listings skip any item whose name contains this text. CatalogCreate names its
    ''' output StartsWith followed by this text, so a catalog never lists itself.
    ''' </summary>
    Public Const FtpCatalogFilename As String = "=catalog.txt"

    ''' <summary>
    ''' Replaced on every Ftp2Connect call. Code that reads BaseFolder after connecting gets the
    ''' folder of the target that ConnectInfoGet actually chose, which may differ from the one
    ''' requested.
    ''' </summary>
    Public FtpConnectInfo As New StructConnectInfo
    ''' <summary>
    ''' Set on each connect. Ftp2_OnPercentDone reads it to choose between driving FrmProgress
    ''' directly and calling UpdateProgress.
    ''' </summary>
    Public FtpUseProgressDialog As Boolean
    ''' <summary>
    ''' Set true once the component is unlocked and a connection is attempted. It goes back to false
    ''' when the connect or binary-mode step fails, or in Ftp2Disconnect.
    ''' </summary>
    Public FtpBusy As Boolean
    ''' <summary>
    ''' Outcome of the latest connect, listing or update check. It starts as Connecting, and later
    ''' steps overwrite it; FtpVersionCheckResultDescrip reads it rather than taking a parameter.
    ''' </summary>
    Public FtpResult As EnumFtpResult
    Public UserVersionCheckFiles As List(Of StructHttpClientFile)

    ''' <summary>
    ''' Text shown beside the percentage in progress updates; the download and upload loops set it
    ''' per file before each transfer starts.
    ''' </summary>
    Private Ftp2ProgressMessage As String
    ''' <summary>
    ''' One shared HttpClient serves every request in this module, so connections are reused and the
    ''' client is never disposed per call.
    ''' </summary>
    Public Client As New HttpClient

    ''' <summary>
    ''' States of a version check or FTP listing. FtpVersionCheckTssbImage maps each value to an
    ''' icon, and FtpVersionCheckResultDescrip maps them to popup text.
    ''' </summary>
    Public Enum EnumFtpResult
        NoManifest
        Connecting
        NotConnected
        InternetError
        FolderDoesNotExist
        NeedsUpdating
        UpToDate
    End Enum

    ''' <summary>
    ''' Remote targets accepted by ConnectInfoGet. The three email values have no case there, so the
    ''' returned info carries only ConnectTo with empty host and credentials.
    ''' </summary>
    Public Enum EnumConnectTo
        BrideRexComHttp
        BrideRexComSoftwareFiles
        BrideRexComSoftwareClient
        BrideRexNetFtp
        AlteViaOrgFtp
        BrideRexComEmail
        BrideRexNetEmail
        AlteViaOrgEmail
    End Enum

    ''' <summary>
    ''' Result of a listing. Exists is false when the directory could not be entered. Files stays
    ''' Nothing when nothing matched, so callers test both.
    ''' </summary>
    Public Structure Ftp2Directory
        Public Exists As Boolean
        Public Files() As Ftp2File
    End Structure

    ''' <summary>
    ''' One remote entry. Name is the raw remote name. NameEdited drops a trailing numeric extension
    ''' and a leading tilde, and Version holds that number, or -1 when there is none.
    ''' </summary>
    Public Structure Ftp2File
        Public Path As String
        Public Name As String
        Public Size As Long
        Public [DateTime] As Date
        Public IsDirectory As Boolean
        Public NameEdited As String
        Public Version As Integer
        Public Author As String
        Public Questions As Integer
        'For Upload/Download only
        Public LocalVersion As Integer
        ''' <summary>
        ''' Local file to write on download or read on upload; the transfer loops set Success per
        ''' entry after each attempt.
        ''' </summary>
        Public LocalFi As FileInfo
        Public Success As Boolean
        Public NewVersion As Integer 'For Update
        Public ConnectTo As EnumConnectTo 'For Update
    End Structure

    ''' <summary>
    ''' Filled only by ConnectInfoGet. Protocol and BaseUrl serve web addresses, while Hostname, the
    ''' credentials and BaseFolder serve the FTP session.
    ''' </summary>
    Public Structure StructConnectInfo
        Public ConnectTo As EnumConnectTo
        Public Protocol As String
        Public Hostname As String
        Public Username As String
        Public Password As String
        Public BaseFolder As String
        Public BaseUrl As String
        Public LocalFolder As String
    End Structure

    ''' <summary>
    ''' Passed ByRef to HttpClientDownloadFiles, which writes per-file Success and ErrorMessage and
    ''' an overall Success back into it.
    ''' </summary>
    Public Structure StructHttpClientData
        Public Credentials As NetworkCredential
        Public Files() As StructHttpClientFile
        Public Success As Boolean
        Public ErrorMessages As List(Of String) 'Operational (non project specific) error messages: e.g. Connecting
    End Structure

    ''' <summary>
    ''' Built by HttpClientDirListing from one row of a web directory page. LocalFilename drops the
    ''' season-and-orgcode prefix and the numeric version extension that RemoteFilename still
    ''' carries.
    ''' </summary>
    Public Structure StructHttpClientFile

        Public RemoteUrl As String
        Public RemotePath As String
        Public RemoteFilename As String
        Public RemoteVersion As Integer
        Public Size As Long
        Public [DateTime] As Date
        Public Universal As Boolean 'download if user has access to any orgcode version (for updatable docs)
        Public Author As String
        Public Questions As Integer

        Public LocalFilename As String
        ''' <summary>
        ''' Set to -1 when the local file is absent; otherwise it is read from settings under the
        ''' local file name, and compared against RemoteVersion.
        ''' </summary>
        Public LocalVersion As Integer
        Public LocalFi As FileInfo

        Public Success As Boolean
        Public ErrorMessage As String
    End Structure

    ''' <summary>
    ''' One manifest entry. ProgIds and Orgcodes are tilde-delimited lists and are matched by
    ''' searching for "~value~", so an id must be wrapped in tildes on both sides to count.
    ''' </summary>
    Public Structure StructManifestFile
        Public Filename As String
        Public ProgIds As String
        Public Orgcodes As String
    End Structure

    'Ftp Sync (Uses Ftp2 & FtpCmd) etc... ----------------------------------------

    Public Function FtpStartsWithSeasonAndOrgcode() As String
        ' Returns an empty prefix for seasons up to 2020, and callers treat an empty result as "no
        ' prefix filtering". For example, with SeasonAndSub "2024" and Orgcodex AG the result is
        ' "2024_AG~".
        FtpStartsWithSeasonAndOrgcode = String.Empty
        'Limits files found to organization only files
        If ModInfo.Season > 2020 Then
            FtpStartsWithSeasonAndOrgcode = ModInfo.SeasonAndSub & "_" & ModInfo.Orgcodex.ToString & "~"
        End If
    End Function

    Public Function FtpPathForTrackers(ByVal Ftp As Chilkat.Ftp2)
        ' Builds the trackers folder under the current base folder. For example, with BaseFolder
        ' "/client", season 2024 and Orgcodex AG the result is "/client/Trackers/2024_AG/".
        FtpPathForTrackers = FtpConnectInfo.BaseFolder & "/Trackers/" & ModInfo.Season.ToString & "_" & ModInfo.Orgcodex.ToString & "/"
    End Function

    ''' <summary>
    ''' Sets the status button's icon from Result and posts matching text through UpdateMessage.
    ''' Connecting shows the checking icon, so the button can be updated before and after a check.
    ''' </summary>
    Public Sub FtpVersionCheckTssbImage(ByRef ToolStripSplitButtonTemp As ToolStripSplitButton, ByVal Result As EnumFtpResult)
        With ToolStripSplitButtonTemp
            Dim message As String = String.Empty
            Select Case Result
                Case EnumFtpResult.NoManifest
                    .Image = My.Resources.UpdateError
                    message = "No manifest found"
                Case EnumFtpResult.Connecting
                    .Image = My.Resources.UpdateChecking
                    message = "Checking for updates..."
                Case EnumFtpResult.FolderDoesNotExist
                    .Image = My.Resources.UpdateError
                    message = "This version of " & ProgTitle() & " is no longer supported."
                Case EnumFtpResult.NotConnected, EnumFtpResult.InternetError
                    .Image = My.Resources.UpdateError
                    message = "Connection Error"
                Case EnumFtpResult.NeedsUpdating
                    .Image = My.Resources.UpdateOutdated
                    message = ProgTitle() & " needs Updating (click icon at left for details)"
                Case EnumFtpResult.UpToDate
                    .Image = My.Resources.UpdateOk
                    message = ProgTitle() & " is up to date"
            End Select
            UpdateMessage(True, message, False)
        End With
    End Sub

    ''' <summary>
    ''' Shows a popup describing the module-level FtpResult, so call it only after a check has set
    ''' that value. GetQuestions only changes the wording for the up-to-date case.
    ''' </summary>
    Public Sub FtpVersionCheckResultDescrip(ByVal GetQuestions As Boolean)

        'Format completion message for popup
        Dim description As String = String.Empty
        Select Case FtpResult
            Case EnumFtpResult.Connecting
                description = "Connecting to the internet to see if any files need to be updated."
            Case EnumFtpResult.NotConnected
                description = "This computer is not connected to the internet, or access is being blocked."
            Case EnumFtpResult.InternetError
                description = "Error connecting to the internet to check file status."
            Case EnumFtpResult.FolderDoesNotExist
                description = "Update information not found. This product's support period might have expired."
            Case EnumFtpResult.NeedsUpdating
                description = "One or more of your files need to be updated. Close this program and run Update Manager to fix this problem."
            Case EnumFtpResult.UpToDate
                ' Update Manager and question lookups say no new files are available instead of
                ' claiming that everything is up to date.
                If ProgInfo.Id = EnumProgId.UpdateManager Or GetQuestions Then
                    description = "No new files available for download."
                Else
                    description = "All files are up to date!"
                End If
        End Select
        MessageBox.Show(description, ProgTitle(), MessageBoxButtons.OK, MessageBoxIcon.Information)

    End Sub

    ''' <summary>
    ''' Does nothing unless ShowMessages is true. In Update Manager, access-denied and file-in-use
    ''' errors mean program files are locked, so a "close all programs" notice replaces the raw
    ''' error text.
    ''' </summary>
    Public Sub Ftp2Error(ByVal ShowMessages As Boolean, ByVal ErrorText As String)
        If ShowMessages Then
            Dim showMe As Boolean = True
            If ProgInfo.Id = EnumProgId.UpdateManager AndAlso (ErrorText.ToLower.Contains("access is denied") Or ErrorText.ToLower.Contains("because it is being used by another process")) Then
                MessageBox.Show("You must close all programs (on all user accounts) before attempting to update with Update Manager.", ProgTitle(), MessageBoxButtons.OK, MessageBoxIcon.Error)
                showMe = False
            End If
            If showMe Then MessageBox.Show(ErrorText, ProgTitle(), MessageBoxButtons.OK, MessageBoxIcon.Error)
        End If
    End Sub

    ''' <summary>
    ''' Returns an open, binary-mode session, or Nothing if unlocking, connecting or switching to
    ''' binary fails. Callers must test for Nothing and must pass any non-Nothing result to
    ''' Ftp2Disconnect. FtpResult is left at Connecting here; the caller sets NotConnected.
    ''' </summary>
    Public Function Ftp2Connect(ByVal ConnectTo As EnumConnectTo, ByVal UseEvents As Boolean, ByVal ShowMessages As Boolean, ByVal UseProgressDialog As Boolean) As Chilkat.Ftp2
        FtpUseProgressDialog = UseProgressDialog
        FtpResult = EnumFtpResult.Connecting
        Ftp2Connect = New Chilkat.Ftp2
        With Ftp2Connect
            ' The component is unlocked first; the connection properties below are set only when
            ' this succeeds.
            Dim success As Boolean = .UnlockComponent(Ftp2UnlockCode)
            If Not success Then
                Ftp2Error(ShowMessages, .LastErrorText)
                Ftp2Connect = Nothing
            Else
                FtpBusy = True
                ' ConnectInfoGet may redirect ConnectTo, so host, credentials and base folder all
                ' come from the info it returns rather than from the requested value.
                FtpConnectInfo = ConnectInfoGet(ConnectTo)
                .Hostname = FtpConnectInfo.Hostname
                .Username = FtpConnectInfo.Username
                .Password = FtpConnectInfo.Password
                .EnableEvents = UseEvents

                ' In passive mode the client opens the data connections, which lets transfers pass
                ' through firewalls and NAT that block server-initiated connections.
                .Passive = True

                ' Asks the server for each file's size before a transfer so percent-done events
                ' can be computed for downloads.
                .AutoGetSizeForProgress = True

                Dim success4 As Boolean = .Connect()
                If Not success4 Then
                    ' Writes the error text to ftpError.txt, resolved against the current working
                    ' directory, before the object is disposed and its error state is lost.
                    .SaveLastError("ftpError.txt")
                    .Dispose()
                    FtpBusy = False
                    Ftp2Connect = Nothing
                Else
                    ' Binary type transfers bytes unchanged; ASCII mode could rewrite line endings
                    ' and corrupt executables and data files.
                    Dim success5 As Boolean = .SetTypeBinary()
                    If Not success5 Then
                        .Disconnect()
                        .Dispose()
                        FtpBusy = False
                        Ftp2Connect = Nothing
                    End If
                End If
            End If
        End With
    End Function

    ''' <summary>
    ''' Closes and disposes the session, so the object is unusable afterwards, and clears FtpBusy.
    ''' It expects a session that Ftp2Connect actually returned, not Nothing.
    ''' </summary>
    Public Sub Ftp2Disconnect(ByRef Ftp2 As Chilkat.Ftp2)

        Ftp2.Disconnect()
        Ftp2.Dispose()
        FtpBusy = False

    End Sub

    ''' <summary>
    ''' Returns ChangeRemoteDir's result and shows the server error only when ShowMessages is true.
    ''' </summary>
    Public Function Ftp2ChangeDirectory(ByRef Ftp As Chilkat.Ftp2, ByVal Directory As String, ByVal ShowMessages As Boolean) As Boolean
        Ftp2ChangeDirectory = Ftp.ChangeRemoteDir(Directory)
        If Not Ftp2ChangeDirectory Then Ftp2Error(ShowMessages, Ftp.LastErrorText)
    End Function

    ''' <summary>
    ''' Returns CreateRemoteDir's result and shows the server error only when ShowMessages is true.
    ''' </summary>
    Public Function Ftp2CreateDirectory(ByRef Ftp As Chilkat.Ftp2, ByVal Directory As String, ByVal ShowMessages As Boolean) As Boolean
        Ftp2CreateDirectory = Ftp.CreateRemoteDir(Directory)
        If Not Ftp2CreateDirectory Then Ftp2Error(ShowMessages, Ftp.LastErrorText)
    End Function

    ''' <summary>
    ''' Opens and closes its own session around the session-based overload. If the connect fails, it
    ''' returns an empty directory with Exists false and sets FtpResult to NotConnected.
    ''' </summary>
    Public Function Ftp2GetDirectoryListing(ByVal ConnectTo As EnumConnectTo, ByVal Directory As String, ByVal StartsWithFilter As String, ByVal Pattern As String, ByVal IncludeSubDirectories As Boolean, ByVal ShowMessages As Boolean) As Ftp2Directory
        Ftp2GetDirectoryListing = New Ftp2Directory
        Dim ftp = Ftp2Connect(ConnectTo, False, ShowMessages, False)
        If ftp IsNot Nothing Then
            Ftp2GetDirectoryListing = Ftp2GetDirectoryListing(ftp, Directory, StartsWithFilter, Pattern, IncludeSubDirectories, ShowMessages)
            Ftp2Disconnect(ftp)
        Else
            FtpResult = EnumFtpResult.NotConnected
        End If
    End Function

    ''' <summary>
    ''' Enters Directory, then lists only the entries that match StartsWithFilter and Pattern,
    ''' parsing each name into NameEdited and Version. The session's current directory is left at
    ''' Directory, which later relative operations depend on.
    ''' </summary>
    Public Function Ftp2GetDirectoryListing(ByRef Ftp As Chilkat.Ftp2, ByVal Directory As String, ByVal StartsWithFilter As String, _
                                            ByVal Pattern As String, ByVal IncludeSubDirectories As Boolean, ByVal ShowMessages As Boolean) As Ftp2Directory
        Ftp2GetDirectoryListing = New Ftp2Directory
        'Patterns need work: "a*" results in "a*.htm" not "a*.html"
        'Returns matching files in directory. Use "" to get all.
        '"a§", "a*" or "a*.htm"
        '"big§u?.jpg" or "big§u5.jpg", or "big*5.jpg"
        'StartWithFilter specialized; makes sure that files and directories only within orgcode; all else results in not Exists content set

        Dim success As Boolean = Ftp.ChangeRemoteDir(Directory)
        ' A directory that cannot be entered is reported as FolderDoesNotExist, which the status
        ' button shows as an unsupported version.
        If Not success Then
            Ftp2Error(ShowMessages, Ftp.LastErrorText)
            FtpResult = EnumFtpResult.FolderDoesNotExist
            Ftp2GetDirectoryListing.Exists = False
        Else
            Ftp2GetDirectoryListing.Exists = True

            'Set the matching wildcard pattern
            Dim listPattern As String = StartsWithFilter
            ' Builds the server-side pattern. For example, filter "2024_AG~" and pattern "*.txt"
            ' give "2024_AG~**.txt", which collapses to "2024_AG~*.txt"; an empty filter and empty
            ' pattern leave the pattern empty, which lists everything.
            If StartsWithFilter <> "" Then listPattern &= "*"
            listPattern &= Pattern
            listPattern = ModCommon.StringReplaceAll(listPattern, "**", "*")
            ' NumFilesAndDirs below fetches the current remote directory's listing through this
            ' pattern, so the pattern must be set first.
            Ftp.ListPattern = listPattern

            'Get the # of files (and subdirectories) contained in the directory
            Dim listFiles = New List(Of Ftp2File)

            Dim i As Long
            ' A negative count means the listing failed; Exists stays true but Files stays
            ' Nothing.
            Dim numFiles As Long = Ftp.NumFilesAndDirs
            If numFiles < 0 Then
            Else
                For i = 0 To numFiles - 1
                    'An item is either a file or subdirectory.
                    'Get the next filename (or subdirectory) name.
                    Dim item = Ftp.GetFilename(i)
                    ' Catalog files are never returned, so they are neither downloaded, deleted by
                    ' pattern nor catalogued again.
                    If Not item.Contains(FtpCatalogFilename) Then
                        ' Rechecks the prefix on the client side, so only names that truly begin
                        ' with the orgcode filter survive, whatever the server's pattern matching
                        ' returns.
                        If StartsWithFilter = "" Or item.StartsWith(StartsWithFilter) Then

                            'If IsDirectory = True, it contains the name of a (non-empty) subdirectory
                            Dim isDirectory = Ftp.GetIsDirectory(i)

                            'File only:
                            Dim name As String = String.Empty
                            Dim ext As String = String.Empty
                            If isDirectory Then
                                name = item
                            Else
                                Dim lastPeriodIndex As Integer = item.LastIndexOf(".")
                                If lastPeriodIndex >= 0 Then
                                    name = item.Substring(0, lastPeriodIndex)
                                    ext = item.Substring(lastPeriodIndex)
                                End If
                            End If

                            ' Parses a trailing numeric extension as the version. For example,
                            ' "rules.pdf.12" gives version 12 and NameEdited "rules.pdf", while
                            ' "rules.pdf" keeps version -1 and its full name because "pdf" is not
                            ' numeric.
                            Dim version As Integer = -1
                            Dim nameNoVersion = item
                            Dim nameLastPeriodIndex As Integer = item.LastIndexOf(".")
                            If nameLastPeriodIndex >= 0 Then
                                Dim versionString = item.Substring(nameLastPeriodIndex + 1)
                                If IsNumeric(versionString) Then
                                    version = Val(versionString)
                                    nameNoVersion = item.Substring(0, nameLastPeriodIndex)
                                End If
                            End If

                            Dim author As String = String.Empty
                            Dim questions As Integer = -1

                            ' A leading tilde is dropped from the edited name only; Name keeps the
                            ' raw remote name that is used for transfers and deletes.
                            If nameNoVersion.StartsWith("~") Then nameNoVersion = nameNoVersion.Substring(1)

                            ' Subdirectories are included only on request; plain files are always
                            ' kept.
                            If IncludeSubDirectories Or Not isDirectory Then
                                Dim success5 As String = Ftp.LastErrorText

                                Dim file As New Ftp2File
                                With file
                                    .Path = Directory
                                    .Name = item
                                    .Size = Ftp.GetSize(i)
                                    .IsDirectory = isDirectory
                                    .DateTime = Ftp.GetLastModifiedTime(i)
                                    .Version = version
                                    .NameEdited = nameNoVersion
                                    .Author = author
                                    .Questions = questions
                                End With
                                listFiles.Add(file)
                            End If
                        End If
                    End If
                Next i
                ' Files stays Nothing when nothing matched, rather than becoming an empty array,
                ' so callers test for Nothing.
                If listFiles.Count > 0 Then
                    'Exists was set earlier
                    Ftp2GetDirectoryListing.Files = listFiles.ToArray
                End If
            End If
        End If
    End Function

    ''' <summary>
    ''' Returns False when the connect fails, the same as when the file is missing.
    ''' </summary>
    Public Function Ftp2FileExists(ByVal ConnectTo As EnumConnectTo, ByVal Path As String, ByVal Arg As String, ByVal ShowMessages As Boolean) As Boolean
        Dim ftp = Ftp2Connect(ConnectTo, False, ShowMessages, False)
        If ftp IsNot Nothing Then
            Ftp2FileExists = Ftp2FileExists(ftp, Path, Arg, ShowMessages)
            Ftp2Disconnect(ftp)
        End If

    End Function

    ''' <summary>
    ''' True only when exactly one entry in Path matches Arg. A missing directory, no match, or
    ''' several matches all give False.
    ''' </summary>
    Public Function Ftp2FileExists(ByRef Ftp As Chilkat.Ftp2, ByVal Path As String, ByVal Arg As String, ByVal ShowMessages As Boolean) As Boolean
        Dim directory = Ftp2GetDirectoryListing(Ftp, Path, "", Arg, False, ShowMessages)
        If directory.Exists Then
            If directory.Files IsNot Nothing AndAlso directory.Files.Length = 1 Then
                Ftp2FileExists = True
            End If
        End If
    End Function

    ''' <summary>
    ''' Opens its own session, deletes the given files, then disconnects; it returns False if the
    ''' connect fails.
    ''' </summary>
    Public Function Ftp2Delete(ByVal ConnectTo As EnumConnectTo, ByVal Files() As Ftp2File, ByVal ShowMessages As Boolean) As Boolean
        Dim ftp = Ftp2Connect(ConnectTo, False, ShowMessages, False)
        If ftp IsNot Nothing Then
            Ftp2Delete = Ftp2Delete(ftp, Files, ShowMessages)
            Ftp2Disconnect(ftp)
        End If

    End Function

    ''' <summary>
    ''' Deletes each file by its full remote path and continues past failures. The result is False
    ''' if any delete failed, per-file Success records each outcome, and a Nothing array returns
    ''' True.
    ''' </summary>
    Public Function Ftp2Delete(ByRef Ftp As Chilkat.Ftp2, ByVal Files() As Ftp2File, ByVal ShowMessages As Boolean) As Boolean
        Ftp2Delete = True
        If Files IsNot Nothing Then
            Dim previousPath As String = String.Empty
            For I = 0 To Files.Length - 1
                ' The directory is changed only when the path differs from the previous file's, so
                ' consecutive files sharing a folder reuse the current directory.
                If Files(I).Path <> previousPath Then
                    Ftp.ChangeRemoteDir(Files(I).Path)
                    previousPath = Files(I).Path
                End If
                Files(I).Success = Ftp.DeleteRemoteFile(Files(I).Path & "/" & Files(I).Name)
                If Not Files(I).Success Then
                    Ftp2Error(ShowMessages, Ftp.LastErrorText)
                    Ftp2Delete = False
                End If
            Next
        End If
    End Function

    ''' <summary>
    ''' Opens its own session for a pattern delete; it returns False if the connect fails.
    ''' </summary>
    Public Function Ftp2DeleteMatching(ByVal ConnectTo As EnumConnectTo, ByVal Path As String, ByVal Arg As String, ByVal ShowMessages As Boolean) As Boolean
        Dim ftp = Ftp2Connect(ConnectTo, False, ShowMessages, False)
        If ftp IsNot Nothing Then
            Ftp2DeleteMatching = Ftp2DeleteMatching(ftp, Path, Arg, ShowMessages)
            Ftp2Disconnect(ftp)
        End If
    End Function

    ''' <summary>
    ''' True only when at least one file was deleted. A missing directory, or a pattern matching
    ''' nothing, returns False.
    ''' </summary>
    Public Function Ftp2DeleteMatching(ByRef Ftp As Chilkat.Ftp2, ByVal Path As String, ByVal Pattern As String, ByVal ShowMessages As Boolean) As Boolean
        If Not Ftp.ChangeRemoteDir(Path) Then
            Ftp2Error(ShowMessages, Ftp.LastErrorText)
        Else
            Dim numDeleted = Ftp.DeleteMatching(Pattern)
            If numDeleted > 0 Then Ftp2DeleteMatching = True
        End If
    End Function

    ''' <summary>
    ''' Wraps one file in a one-element array. Ftp2File is a structure, so the array holds a copy:
    ''' the per-file Success lands in the copy, and the caller sees only the returned Boolean.
    ''' </summary>
    Public Function Ftp2Download(ByRef Ftp As Chilkat.Ftp2, ByRef File As Ftp2File, ByVal ShowProgress As Boolean, ByVal ShowMessages As Boolean) As Boolean
        Dim files(0) As Ftp2File
        files(0) = File
        Ftp2Download = Ftp2Download(Ftp, files, ShowProgress, ShowMessages)
    End Function

    ''' <summary>
    ''' Events are enabled only when ShowProgress is true, so percent-done callbacks fire only when
    ''' progress is to be shown.
    ''' </summary>
    Public Function Ftp2Download(ByVal ConnectTo As EnumConnectTo, ByRef Files() As Ftp2File, ByVal ShowProgress As Boolean, ByVal ShowMessages As Boolean) As Boolean
        Dim ftp = Ftp2Connect(ConnectTo, ShowProgress, ShowMessages, False)
        If ftp IsNot Nothing Then
            Ftp2Download = Ftp2Download(ftp, Files, ShowProgress, ShowMessages)
            Ftp2Disconnect(ftp)
        End If

    End Function

    ''' <summary>
    ''' Downloads each file to its LocalFi path, changing directory only when the path changes. Each
    ''' result is recorded in Files, and the function returns False if any transfer failed or a
    ''' cancel skipped remaining files.
    ''' </summary>
    Public Function Ftp2Download(ByRef Ftp As Chilkat.Ftp2, ByRef Files() As Ftp2File, ByVal ShowProgress As Boolean, ByVal ShowMessages As Boolean) As Boolean
        Ftp2Download = True
        Dim successCount As Integer
        If Files IsNot Nothing Then

            ' Percent-done events feed either the progress dialog or the status progress, through
            ' Ftp2_OnPercentDone.
            AddHandler Ftp.OnFtpPercentDone, AddressOf Ftp2_OnPercentDone
            UpdateMessage(ShowProgress, EnumMessage.Downloading, False)

            Dim previousPath As String = String.Empty
            For i = 0 To Files.Length - 1
                If Files(i).Path <> previousPath Then
                    Ftp.ChangeRemoteDir(Files(i).Path)
                    previousPath = Files(i).Path
                End If
                Dim name As String = Files(i).LocalFi.Name
                Ftp2ProgressMessage = name
                ' The old local file is removed before the transfer, so a failed download leaves
                ' no stale copy under that name.
                If Files(i).LocalFi.Exists Then Files(i).LocalFi.Delete()
                Files(i).Success = Ftp.GetFile(Files(i).Path & "/" & Files(i).Name, Files(i).LocalFi.FullName)
                If Not Files(i).Success Then
                    Ftp2Error(ShowMessages, Ftp.LastErrorText)
                    Ftp2Download = False
                Else
                    successCount += 1
                End If
                ' A cancel is checked after each file, so the current transfer always finishes.
                ' For example, cancelling during the 3rd of 5 files stops after it and returns
                ' False; cancelling on the last file leaves the result unchanged.
                If ProgressCanceled Then
                    If i < Files.Length - 1 Then Ftp2Download = False
                    Exit For
                End If
            Next
            ' Clears the status message and resets the progress bar once the loop ends, whether it
            ' completed or was cancelled.
            UpdateMessage(ShowProgress, 0, False)
            UpdateProgress(ShowProgress, 0, 0, "")
            If ShowMessages Then MessageBox.Show(successCount.ToString & " files downloaded.", ProgTitle(), MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If
    End Function

    ''' <summary>
    ''' Downloads every file in BaseFolder/RemoteDir that matches the filter and pattern into
    ''' LocalDir. Only when all downloads succeed are the remote copies deleted and the list
    ''' returned in Files, so the remote folder acts as an outbox. No matches or a failed connect
    ''' returns False.
    ''' </summary>
    Public Function Ftp2DownloadByPattern(ByVal ConnectTo As EnumConnectTo, ByVal RemoteDir As String, ByVal StartsWithFilter As String, ByVal Pattern As String, ByVal LocalDir As String, ByVal ShowProgress As Boolean, ByVal ShowMessage As Boolean, ByRef Files() As Ftp2File) As Boolean
        Dim ftp = Ftp2Connect(ConnectTo, ShowProgress, ShowMessage, False)
        If ftp IsNot Nothing Then
            Dim remotePath = FtpConnectInfo.BaseFolder & "/" & RemoteDir
            Dim directory = Ftp2GetDirectoryListing(ftp, remotePath, StartsWithFilter, Pattern, False, ShowMessage)
            If directory.Files IsNot Nothing AndAlso directory.Files.Length > 0 Then
                For I = 0 To directory.Files.Length - 1
                    ' Local names use NameEdited, so a version suffix and a leading tilde are
                    ' dropped; for example, "results.csv.4" is saved as "results.csv".
                    directory.Files(I).LocalFi = New System.IO.FileInfo(LocalDir & "\" & directory.Files(I).NameEdited)
                Next
                Ftp2DownloadByPattern = Ftp2Download(ftp, directory.Files, ShowProgress, ShowMessage)
                If Ftp2DownloadByPattern Then
                    Files = directory.Files
                    ' The remote delete runs only after every download succeeded, so nothing is
                    ' removed from the server that has not arrived locally.
                    Ftp2Delete(ftp, directory.Files, True)
                End If
            End If
            Ftp2Disconnect(ftp)
        End If
    End Function

    ''' <summary>
    ''' Opens its own session for the upload and closes it afterwards; it returns False if the
    ''' connect fails.
    ''' </summary>
    Public Function Ftp2Upload(ByVal ConnectTo As EnumConnectTo, ByRef Files() As Ftp2File, ByVal ShowProgress As Boolean, ByVal ShowMessages As Boolean) As Boolean
        Dim ftp = Ftp2Connect(ConnectTo, ShowProgress, ShowMessages, False)
        If ftp IsNot Nothing Then
            Ftp2Upload = Ftp2Upload(ftp, Files, ShowProgress, ShowMessages)
            Ftp2Disconnect(ftp)
        End If
    End Function

    ''' <summary>
    ''' Uploads each LocalFi to Path/Name and continues past failures. It returns False if any
    ''' upload failed, and a cancel is honoured only after a file that succeeded.
    ''' </summary>
    Public Function Ftp2Upload(ByRef Ftp As Chilkat.Ftp2, ByRef Files() As Ftp2File, ByVal ShowProgress As Boolean, ByVal ShowMessages As Boolean) As Boolean
        Ftp2Upload = True
        If Files IsNot Nothing Then

            ' Unlike the download loop, the progress handler is attached only when ShowProgress is
            ' true.
            If ShowProgress Then AddHandler Ftp.OnFtpPercentDone, AddressOf Ftp2_OnPercentDone
            UpdateMessage(ShowProgress, EnumMessage.Uploading, False)

            Dim previousPath As String = String.Empty
            For I = 0 To Files.Length - 1
                If Files(I).Path <> previousPath Then
                    Ftp.ChangeRemoteDir(Files(I).Path)
                    previousPath = Files(I).Path
                End If
                ' The file name appears in progress updates only when messages are shown;
                ' otherwise the progress text is blank.
                If ShowMessages Then Ftp2ProgressMessage = Files(I).Name Else Ftp2ProgressMessage = ""
                Dim remoteFilename = Files(I).Path & "/" & Files(I).Name
                Files(I).Success = Ftp.PutFile(Files(I).LocalFi.FullName, remoteFilename)
                If Not Files(I).Success Then
                    Ftp2Error(ShowMessages, Ftp.LastErrorText)
                    Ftp2Upload = False
                Else
                    If ProgressCanceled Then Exit For
                End If
            Next
            UpdateMessage(ShowProgress, 0, False)
            UpdateProgress(ShowProgress, 0, 0, "")
        End If
    End Function

    ''' <summary>
    ''' Percent-done callback. It sets FrmProgress's bar to a 1–100 range when FtpUseProgressDialog
    ''' is set, and otherwise reports through UpdateProgress against 100 with the current file's
    ''' name.
    ''' </summary>
    Private Sub Ftp2_OnPercentDone(ByVal sender As Object, ByVal args As Chilkat.FtpPercentDoneEventArgs)
        If FtpUseProgressDialog Then
            With FrmProgress
                .ProgressBar1.Style = ProgressBarStyle.Blocks
                .ProgressBar1.Minimum = 1
                .ProgressBar1.Maximum = 100
                .ProgressBar1.Value = args.PercentDone
                .Refresh()
            End With
        Else
            UpdateProgress(True, args.PercentDone, 100, Ftp2ProgressMessage)
        End If
    End Sub
    ''' <summary>
    ''' Posting is blocked when a Locked.txt marker exists in the season-and-orgcode Score-Master
    ''' folder. A failed connection also makes Ftp2FileExists return False, which counts here as
    ''' unlocked.
    ''' </summary>
    Public Function FtpUnlocked(ByRef Ftp As Chilkat.Ftp2)
        Dim unlocked As Boolean
        If Ftp2FileExists(EnumConnectTo.BrideRexComSoftwareFiles, FtpConnectInfo.BaseFolder & "/Score-Master/" & ModInfo.Season.ToString & "_" & ModInfo.Orgcodex.ToString, "Locked.txt", False) Then
            UpdateMessage(True, "Error posting.", False)
            MessageBox.Show("LOCKED: This program is no longer able to post data.", ProgTitle(), MessageBoxButtons.OK, MessageBoxIcon.Error)
        Else
            unlocked = True
        End If
        Return unlocked
    End Function
    ''' <summary>
    ''' Posts one local file to BaseFolder &amp; RemoteDir over a single session, optionally showing
    ''' a progress form. Existing copies are removed first. With VersionFlag the name gets a version
    ''' one above the one found, so "scores.txt.3" on the server leads to uploading "scores.txt.4",
    ''' and with no existing copy the upload is "scores.txt.1".
    ''' </summary>
    Public Function FtpSend(ByVal Frm As Form, ByVal ConnectTo As EnumConnectTo, ByVal LocalFile As String, ByVal RemoteDir As String, _
                            ByVal RemoteFile As String, ByVal VersionFlag As Boolean, ByVal ShowMessage As Boolean) As Boolean
        If ShowMessage Then
            UpdateCursor(True, Cursors.WaitCursor)
            With FrmProgress
                .PublicMessage = EnumMessage.Uploading
                .Owner = Frm
                .Show()
                .Refresh()
            End With
        End If
        ' Connects with events and error messages on, whatever ShowMessage says, so connection
        ' errors are always reported.
        Dim ftp = Ftp2Connect(ConnectTo, True, True, False)
        Dim newVersion As Integer
        If ftp IsNot Nothing Then
            'Deletes any existing file; uses existing file only to get version
            Dim directory = Ftp2GetDirectoryListing(ftp, FtpConnectInfo.BaseFolder & RemoteDir, "", RemoteFile & "*", False, ShowMessage)
            ' The upload happens only when the remote directory exists; otherwise the function
            ' returns False and still disconnects.
            If directory.Exists Then
                If directory.Files IsNot Nothing Then
                    For Each file In directory.Files
                        ' With VersionFlag every file whose name starts with RemoteFile is
                        ' deleted, and newVersion takes the version of the last match in listing
                        ' order. Without VersionFlag only an exact, case-insensitive name match is
                        ' deleted.
                        If VersionFlag Then
                            If file.Name.ToLower.StartsWith(RemoteFile.ToLower) Then
                                newVersion = file.Version
                                Ftp2DeleteMatching(ftp, file.Path, file.Name, True)
                            End If
                        Else
                            If file.Name.ToLower = RemoteFile.ToLower Then
                                Ftp2DeleteMatching(ftp, FtpConnectInfo.BaseFolder & RemoteDir, file.Name, True)
                            End If
                        End If
                    Next
                End If
                If VersionFlag Then
                    ' For example, newVersion 0, meaning no earlier versioned copy, gives ".1",
                    ' and newVersion 3 gives ".4".
                    RemoteFile &= "." & (newVersion + 1).ToString
                End If
                Dim files(0) As Ftp2File
                With files(0)
                    .Path = FtpConnectInfo.BaseFolder & RemoteDir
                    .Name = RemoteFile
                    .LocalFi = New FileInfo(LocalFile)
                End With

                ' Reuses the open session, with progress and messages on, to upload the single
                ' file.
                FtpSend = Ftp2Upload(ftp, files, True, True)

                If ShowMessage Then
                    If FtpSend Then
                        MessageBox.Show("File posted successfully — Thank You!", ProgTitle(), MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Else
                        MessageBox.Show("ERROR: File NOT posted.", ProgTitle(), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    End If
                End If
            End If
            Ftp2Disconnect(ftp)

        End If
        ' The progress form shown at the start is disposed and the cursor restored only when
        ' ShowMessage was set, matching the setup above.
        If ShowMessage Then
            FrmProgress.Dispose()
            UpdateCursor(True, Cursors.Default)
        End If
    End Function

    ''' <summary>
    ''' Returns connection details for a target after applying a redirect rule. For the
    ''' software-files and software-client values, programs other than Pririlor, None, ScoreMaster
    ''' and ScoreMasterStats are sent to the software-client target for older seasons: up to 2024
    ''' for AG and BCfrC, and up to 2025 for every other orgcode. For example, AG in 2025 stays on
    ''' the files target, while another orgcode in 2025 is redirected.
    ''' </summary>
    Public Function ConnectInfoGet(ByVal ConnectTo As EnumConnectTo) As ModFtp2.StructConnectInfo
        If ConnectTo = ModFtp2.EnumConnectTo.BrideRexComSoftwareFiles Or
           ConnectTo = ModFtp2.EnumConnectTo.BrideRexComSoftwareClient Then
            If ProgInfo.Id <> EnumProgId.Pririlor And
                    ProgInfo.Id <> EnumProgId.None And
                    ProgInfo.Id <> EnumProgId.ScoreMaster And
                    ProgInfo.Id <> EnumProgId.ScoreMasterStats Then
                Select Case ModInfo.Orgcodex
                    Case EnumOrgcodex.AG, EnumOrgcodex.BCfrC
                        If ModInfo.Season <= 2024 Then
                            ConnectTo = ModFtp2.EnumConnectTo.BrideRexComSoftwareClient
                        End If
                    Case Else
                        If ModInfo.Season <= 2025 Then
                            ConnectTo = ModFtp2.EnumConnectTo.BrideRexComSoftwareClient
                        End If
                End Select
            End If
        End If

        ' ConnectTo here is the value after any redirect. Values without a case return info with
        ' only ConnectTo set.
        ConnectInfoGet = New StructConnectInfo
        With ConnectInfoGet
            .ConnectTo = ConnectTo
            Select Case ConnectTo
                Case EnumConnectTo.BrideRexComHttp
                    .Protocol = "https://"
                    .Hostname = "www.vendor.example"
                    .Username = "webuser@vendor.example"
                    .Password = "<PASSWORD>"
                    .BaseFolder = ""
                    .BaseUrl = .BaseFolder
                    .LocalFolder = ""
                Case EnumConnectTo.BrideRexComSoftwareFiles
                    .Protocol = "https://"
                    .Hostname = "www.vendor.example"
                    .Username = "software@vendor.example"
                    .Password = "<PASSWORD>"
                    .BaseFolder = ""
                    ' BaseUrl joins protocol, host and folder for web access, while BaseFolder is
                    ' the FTP-side root that listing and upload paths are built on.
                    .BaseUrl = .Protocol & .Hostname & "/files"
                    .LocalFolder = "files"
                Case EnumConnectTo.BrideRexComSoftwareClient
                    .Protocol = "ftp://"
                    .Hostname = "ftp.vendor.example"
                    .Username = "clientuser@vendor.example"
                    .Password = "<PASSWORD>"
                    .BaseFolder = "/client"
                    .BaseUrl = .Protocol & .Hostname & .BaseFolder
                    .LocalFolder = "client"
                Case EnumConnectTo.BrideRexNetFtp
                    .Hostname = "ftp.vendor-net.example"
                    .Username = "0000001|ftpuser1"
                    .Password = "<PASSWORD>"
                    .BaseFolder = ""
                    .BaseUrl = .BaseFolder
                    .LocalFolder = ""
                Case EnumConnectTo.AlteViaOrgFtp
                    .Hostname = "www.league.example"
                    .Username = "0000002|ftpuser2"
                    .Password = "<PASSWORD>"
                    .BaseFolder = "/ftp"
                    .BaseUrl = .BaseFolder
                    .LocalFolder = ""
            End Select
        End With
    End Function

    ''' <summary>
    ''' Scrapes a web directory-index page and returns the entries that match Pattern, split on
    ''' stars. For example, "abc*.txt" means starts with "abc" and ends with ".txt", and "a*b*c"
    ''' adds a contains-"b" test. Three or more stars leave every part empty, so every entry
    ''' matches.
    ''' </summary>
    Public Function HttpClientDirListing(ByVal Url As String, ByVal Pattern As String) As List(Of StructHttpClientFile)
        HttpClientDirListing = New List(Of StructHttpClientFile)

        Dim startWith As String = String.Empty
        Dim contains As String = String.Empty
        Dim endsWith As String = String.Empty
        Dim patternParts() As String = Pattern.Split("*")
        If patternParts.Length = 1 Then
            startWith = patternParts(0)
        ElseIf patternParts.Length = 2 Then
            startWith = patternParts(0)
            endsWith = patternParts(1)
        ElseIf patternParts.Length = 3 Then
            startWith = patternParts(0)
            contains = patternParts(1)
            endsWith = patternParts(2)
        End If

        ' Markers used to pull the link target, the name and the size or date cell out of each
        ' table row.
        Dim preData As String = "a href="
        Dim preName As String = ">"
        Dim preSize As String = "<td align=" & Quotes("right") & ">"
        Dim postSize As String = "</td>"

        ' Season-and-orgcode prefix stripped from local names below; it is empty for seasons up to
        ' 2020, in which case no stripping happens.
        Dim orgcodePrefix = FtpStartsWithSeasonAndOrgcode()

        ' Any exception, including a failed request or an unparsable date, ends the scan, returns
        ' the entries collected so far and sets FtpResult to InternetError.
        Try
            Dim source = HttpClientRead(Url)
            ' Splits on LF and drops empty lines; each table row must sit on its own line for the
            ' row test below to match.
            Dim lines() As String = source.Split(New String() {vbLf}, StringSplitOptions.RemoveEmptyEntries)
            For Each line In lines
                ' Only table rows are parsed, and the parent-directory link row is skipped so ".."
                ' is never listed.
                If line.StartsWith("<tr><td valign=") And Not line.Contains("Parent Directory") Then
                    Dim name As String = StringGetTextBetween(line, preData, preName, True)
                    ' Decodes encoded spaces and ampersands so names match manifest entries and
                    ' local files.
                    name = name.Replace("%20", " ")
                    name = name.Replace("&amp;", "&")
                    Dim day As String = StringGetTextBetween(line, preSize, postSize, True)
                    Dim space As String = StringGetTextBetween(line, preSize, postSize, True)
                    Dim size As Long
                    ' Converts the size column to bytes with decimal multipliers. For example,
                    ' "12K" gives 12000 and "1.5M" gives 1500000; a number without a suffix is
                    ' taken as bytes.
                    If space.Contains("K") Then
                        size = Val(space.Replace("K", "")) * 1000
                    ElseIf space.Contains("M") Then
                        size = Val(space.Replace("M", "")) * 1000000
                    Else
                        size = Val(space)
                    End If
                    ' An empty part always passes, so a pattern with no star matches by prefix
                    ' only.
                    If (startWith = "" Or name.StartsWith(startWith)) And _
                       (contains = "" Or name.Contains(contains)) And _
                       (endsWith = "" Or name.EndsWith(endsWith)) Then
                        Dim file As New StructHttpClientFile
                        ' RemotePath is the URL with the files base removed, so it is relative to
                        ' that base.
                        file.RemotePath = Url.Replace(UrlBrideRexFiles, "")
                        file.RemoteFilename = name
                        file.RemoteUrl = Url & "/" & name
                        file.RemoteVersion = -1
                        ' Wraps the cell text in # so CDate reads it as a date literal; text it
                        ' cannot read throws and ends the scan.
                        file.DateTime = CDate("#" & day & "#")
                        file.Size = size

                        file.LocalFilename = name
                        ' The prefix is removed only when the name starts with it. For example,
                        ' "2024_AG~rules.pdf.7" becomes "rules.pdf.7", and the version step then
                        ' gives version 7 and local name "rules.pdf".
                        If orgcodePrefix <> "" Then
                            If file.LocalFilename.StartsWith(orgcodePrefix) Then
                                file.LocalFilename = file.LocalFilename.Replace(orgcodePrefix, "")
                            End If
                        End If
                        Dim nameLastPeriodIndex As Integer = file.LocalFilename.LastIndexOf(".")
                        If nameLastPeriodIndex >= 0 Then
                            Dim versionString = file.LocalFilename.Substring(nameLastPeriodIndex + 1)
                            If IsNumeric(versionString) Then
                                file.RemoteVersion = Val(versionString)
                                file.LocalFilename = file.LocalFilename.Substring(0, nameLastPeriodIndex)
                            End If
                        End If
                        HttpClientDirListing.Add(file)
                    End If
                End If
            Next
        Catch ex As Exception
            'Failure
            FtpResult = EnumFtpResult.InternetError
        End Try

    End Function
    ''' <summary>
    ''' Opens a session and catalogues through it. If the connect fails, the inner overload still
    ''' runs with Nothing and catalogues only AdditionalFiles.
    ''' </summary>
    Public Function CatalogCreate(ByVal ConnectTo As EnumConnectTo, ByVal RemoteDir As String, ByVal StartsWith As String, _
                                  ByVal AdditionalFiles As List(Of Ftp2File), ByVal ShowMessages As Boolean) As String
        Dim ftp = Ftp2Connect(ConnectTo, True, True, False)
        CatalogCreate = CatalogCreate(ftp, RemoteDir, StartsWith, AdditionalFiles, ShowMessages)
        If ftp IsNot Nothing Then Ftp2Disconnect(ftp)
    End Function

    ''' <summary>
    ''' Writes a sorted, tab-separated catalog of AdditionalFiles plus the remote files starting
    ''' with StartsWith in RemoteDir into the temp folder. It returns the file path, or an empty
    ''' string when there is nothing to catalogue.
    ''' </summary>
    Public Function CatalogCreate(ByRef Ftp As Chilkat.Ftp2, ByVal RemoteDir As String, ByVal StartsWith As String, _
                                  ByVal AdditionalFiles As List(Of Ftp2File), ByVal ShowMessages As Boolean) As String
        'Creates catalog file from files on remote directories & a list of additional files
        CatalogCreate = String.Empty
        UpdateCursor(ShowMessages, Cursors.WaitCursor)
        UpdateMessage(ShowMessages, "Creating catalog for " & RemoteDir, False)

        'This method only collects the top filenames in a directory (no subdirectories)
        Dim listFiles = New List(Of Ftp2File)
        'Connect and list remote files 
        If AdditionalFiles IsNot Nothing Then listFiles.AddRange(AdditionalFiles)
        If Ftp IsNot Nothing Then
            ' The listing always shows errors, whatever ShowMessages says, and a missing directory
            ' adds nothing.
            Dim directory = Ftp2GetDirectoryListing(Ftp, RemoteDir, "", StartsWith & "*", False, True)
            If directory.Exists Then
                If directory.Files IsNot Nothing Then
                    For Each file In directory.Files
                        ' The name is lowercased before the test, and the catalog filename
                        ' constant is lowercase, so any casing of a catalog file is excluded.
                        If Not file.Name.ToLower.Contains(FtpCatalogFilename) Then
                            listFiles.Add(file)
                        End If
                    Next
                End If
            End If
        End If

        'Create content from remote files
        Dim catLines = New List(Of String)
        For Each file In listFiles
            Dim structFile As New StructHttpClientFile
            With structFile
                .RemoteFilename = file.Name
                .LocalFilename = file.NameEdited
                'Remove orgcode from filename for storage in catalog
                If StartsWith <> "" Then .LocalFilename = .LocalFilename.Replace(StartsWith, "")
                .DateTime = file.DateTime
                .Size = file.Size
                .RemoteVersion = file.Version
                .Universal = False
                Dim catLine = CatalogLine(structFile)
                catLines.Add(catLine)
            End With
        Next

        'Write catalog file to file (must be UTF8 for difference viewer to compare with remote file on ftp) 
        If catLines.Count > 0 Then
            ' Lines begin with "Local:", so sorting orders them by local name and gives a stable
            ' file to compare.
            catLines.Sort()
            Dim file As IO.FileInfo
            ' Named after the prefix, so each orgcode gets its own catalog; for example,
            ' "2024_AG~=catalog.txt" in the temp folder. An existing file of that name is
            ' overwritten.
            file = New IO.FileInfo(PathAppDataTemp & "\" & StartsWith & FtpCatalogFilename)
            My.Computer.FileSystem.WriteAllText(file.FullName, Join(catLines.ToArray, vbNewLine), False)
            CatalogCreate = file.FullName
        Else
            ' No file is written when nothing was found, and the function returns an empty string.
            If ShowMessages Then MessageBox.Show("No files found to catalog for:" & vbNewLine & RemoteDir)
        End If

        UpdateMessage(ShowMessages, "", False)
        UpdateCursor(ShowMessages, Cursors.Default)

    End Function

    ''' <summary>
    ''' Formats one catalog row as tab-separated key:value fields, with Universal written as Y or N.
    ''' The version key is followed by a space, unlike the other keys.
    ''' </summary>
    Private Function CatalogLine(ByVal File As StructHttpClientFile) As String
        Dim all As String = "N"
        If File.Universal Then all = "Y"
        CatalogLine = "Local:" & File.LocalFilename & vbTab & _
            "Remote:" & File.RemoteFilename & vbTab & _
            "Version: " & File.RemoteVersion.ToString & vbTab & _
            "DateTime:" & File.DateTime.ToString & vbTab & _
            "Size:" & File.Size.ToString & vbTab & _
            "All:" & all
    End Function

    ''' <summary>
    ''' Reads Manifest.xml from a folder or URL and returns the entries from /Root/Filenames that
    ''' apply to the target orgcode and programs, with orgcode placeholders expanded and the list
    ''' sorted by filename. Each entry needs an "id" attribute and optional ProgIds and Orgcodes
    ''' children. Any exception yields an empty list, because results are copied out only at the
    ''' end.
    ''' </summary>
    Public Function ManifestFilesGet(ByVal PathOrUrl As String, ByVal TargetOrgcode As String, _
                                     ByVal TargetDrivers As List(Of String), ByVal ProgIds As List(Of String)) As List(Of StructManifestFile)
        'ProgId set can be null to check all programs for orgcode
        'All Files are returned if target orgcode is empty
        ManifestFilesGet = New List(Of StructManifestFile)

        'Determines Orgcode and Drivers --------------------------------

        Dim TargetOrgcodes As New List(Of String)
        ' AG orgcodes expand only to the target orgcode. Others expand to every driver when
        ' drivers are given, falling back to the target orgcode.
        Select Case OrgcodeOrgcodex(TargetOrgcode)
            Case EnumOrgcodex.AG
                TargetOrgcodes.Add(TargetOrgcode)
            Case Else
                If TargetDrivers IsNot Nothing AndAlso TargetDrivers.Count > 0 Then
                    TargetOrgcodes.AddRange(TargetDrivers)
                Else
                    TargetOrgcodes.Add(TargetOrgcode)
                End If
        End Select

        Try
            ' The separator follows the path kind: "/" for URLs and "\" for local folders.
            If PathOrUrl.StartsWith("http") Then
                PathOrUrl &= "/Manifest.xml"
            Else
                PathOrUrl &= "\Manifest.xml"
            End If

            ' When XmlGetDoc returns Nothing, the list stays empty.
            Dim xdoc As XmlDocument = XmlGetDoc(PathOrUrl)
            If xdoc IsNot Nothing Then
                Dim allFiles = New List(Of StructManifestFile)
                Dim filenamesParent As XmlNode = xdoc.SelectSingleNode("/Root/Filenames")
                For Each filenamesNode As XmlNode In filenamesParent.ChildNodes

                    Dim filesNew = New List(Of StructManifestFile)

                    Dim fileNew = New StructManifestFile
                    fileNew.Filename = filenamesNode.Attributes("id").Value
                    For Each filenamesChildNode As XmlNode In filenamesNode.ChildNodes
                        Select Case filenamesChildNode.Name
                            Case "ProgIds"
                                fileNew.ProgIds = filenamesChildNode.InnerText
                            Case "Orgcodes"
                                fileNew.Orgcodes = filenamesChildNode.InnerText
                        End Select
                    Next
                    'Expands *ORGCODE or *ORGCODEDRIVER goes into copies for each driver 
                    If TargetOrgcode <> "" And fileNew.Filename.Contains("*ORGCODE") Then
                        If fileNew.Filename.Contains("*ORGCODE*") Then
                            fileNew.Filename = fileNew.Filename.Replace("*ORGCODE*", TargetOrgcode)
                            filesNew.Add(fileNew)
                        ElseIf fileNew.Filename.Contains("*ORGCODEDRIVER*") Then
                            Dim filenames = New List(Of String)
                            For Each driver In TargetOrgcodes
                                Dim fileNewDriver As New StructManifestFile
                                fileNewDriver = fileNew
                                fileNewDriver.Filename = fileNewDriver.Filename.Replace("*ORGCODEDRIVER*", driver)
                                If Not filenames.Contains(fileNewDriver.Filename) Then
                                    filenames.Add(fileNewDriver.Filename)
                                    filesNew.Add(fileNewDriver)
                                End If
                            Next
                        End If
                    Else
                        filesNew.Add(fileNew)
                    End If

                    ' An entry is kept when no orgcode is targeted, or when its Orgcodes list
                    ' holds the code wrapped in tildes; for example, "~AG~BC~" matches "AG".
                    If TargetOrgcode = "" Or fileNew.Orgcodes.Contains("~" & TargetOrgcode & "~") Then
                        Dim needProgIdAllowed As Boolean = False
                        ' A Nothing program list accepts every entry; otherwise one matching
                        ' program id is enough.
                        If ProgIds IsNot Nothing Then
                            For Each progId In ProgIds
                                If ProgIds Is Nothing OrElse fileNew.ProgIds.Contains("~" & progId & "~") Then
                                    needProgIdAllowed = True
                                    Exit For
                                End If
                            Next
                        Else
                            needProgIdAllowed = True
                        End If
                        If needProgIdAllowed Then
                            allFiles.AddRange(filesNew)
                        End If
                    End If
                Next
                If allFiles.Count > 0 Then
                    Dim allFilesArray() = allFiles.ToArray
                    ' Sorted by filename so callers get a stable order whatever order the manifest
                    ' uses.
                    Array.Sort(allFilesArray, New IComparerSortManifestFile(EnumSortOrder.Alpha))
                    ManifestFilesGet.AddRange(allFilesArray)
                End If
            End If
        Catch ex As Exception
        End Try

    End Function

    ''' <summary>
    ''' Downloads each file in turn, blocking on the request. On status 200 it replaces the local
    ''' file and marks the file successful. The overall Success is set true only by the first file
    ''' and cleared by any later failure, so it ends true only when every file succeeded.
    ''' </summary>
    Public Sub HttpClientDownloadFiles(ByRef HttpClientData As StructHttpClientData)

        If HttpClientData.Files IsNot Nothing AndAlso HttpClientData.Files.Length > 0 Then
            For I = 0 To HttpClientData.Files.Length - 1
                Try
                    'Set up request
                    Dim request As New HttpRequestMessage(HttpMethod.Get, HttpClientData.Files(I).RemoteUrl)
                    Dim result As HttpResponseMessage = Client.SendAsync(request).Result
                    If result.StatusCode = HttpStatusCode.OK Then
                        Dim byteArray As Byte() = result.Content().ReadAsByteArrayAsync().Result
                        'Delete local file
                        Try
                            ' A failed delete is ignored; WriteAllBytes overwrites the file
                            ' anyway.
                            HttpClientData.Files(I).LocalFi.Delete()
                        Catch ex As Exception

                        End Try
                        File.WriteAllBytes(HttpClientData.Files(I).LocalFi.FullName, byteArray)

                        'Success
                        HttpClientData.Files(I).Success = True
                        If I = 0 Then HttpClientData.Success = True
                    Else
                        HttpClientData.Success = False
                    End If
                Catch ex As Exception
                    'Failure
                    HttpClientData.Files(I).ErrorMessage = ex.Message
                    HttpClientData.Success = False
                End Try
            Next
        End If

    End Sub

    ''' <summary>
    ''' Lists updatable web files and decides which need downloading. A URL containing
    ''' "updatemanager", in any case, switches to manifest mode; any other URL takes every listed
    ''' file. FtpResult ends as InternetError, UpToDate or NeedsUpdating.
    ''' </summary>
    Public Function HttpClientUpdatesFind(ByVal Drivers As List(Of String), ByVal Url As String, _
                                          ByVal Pattern As String, ByVal PathTo As String, ByVal PathToUpdateables As String, _
                                          ByVal ShowMessages As Boolean) As List(Of StructHttpClientFile)
        'Scans Web server files to find updateable (NOT manifest files)
        HttpClientUpdatesFind = New List(Of StructHttpClientFile)

        Dim targetDrivers As New List(Of String)
        ' The drivers list falls back to the current orgcode.
        If Drivers IsNot Nothing AndAlso Drivers.Count > 0 Then
            targetDrivers.AddRange(Drivers)
        Else
            targetDrivers.Add(ModInfo.Orgcodex.ToString)
        End If

        FtpResult = EnumFtpResult.Connecting
        Dim httpClientFiles = HttpClientUpdatesFindGetFiles(Url, Pattern, PathTo, PathToUpdateables, ShowMessages)

        'Determine if no manifest required (UpdateManager Updates)
        If Url.ToLower.Contains("updatemanager") Then
            'UpdateManager update - Look for files in manifest
            Dim progIds = New List(Of String)
            ' Update Manager collects program ids from every .exe in the program folder, with
            ' hyphens removed; any other program uses only its own executable's id.
            If ProgInfo.Id = EnumProgId.UpdateManager Then
                'Loop through exe files in usersoft
                Dim dirInfo As New IO.DirectoryInfo(PathProgFiles)
                Dim fis() As IO.FileInfo = dirInfo.GetFiles("*.exe")
                For Each fi In fis
                    Dim name As String = FilenameEdit(fi.Name.Replace("-", ""), True)
                    Dim progId As EnumProgId = ProgIdGet(name)
                    progIds.Add(progId.ToString)
                Next
            Else
                Dim fi As New IO.FileInfo(Diagnostics.Process.GetCurrentProcess.MainModule.FileName)
                Dim progId As EnumProgId = ProgIdGet(FilenameEdit(fi.Name, True))
                progIds.Add(progId.ToString)
            End If
            ' The manifest is read from the season folder under the Update Manager base, filtered
            ' by the current orgcode, drivers and program ids.
            Dim manifestFiles = ManifestFilesGet(UrlUpdateManager & ModInfo.SeasonAndSub, ModInfo.Orgcode, ModInfo.Drivers, progIds)
            If manifestFiles.Count > 0 Then
                'Find all updatable files
                For Each httpClientFile In httpClientFiles
                    For Each manifestFile In manifestFiles
                        If httpClientFile.LocalFilename = manifestFile.Filename Then
                            'UpdateManager update; ver=-1 (up to date), ver=0 (needs update)
                            'Orgcode version
                            If ProgInfo.Id = EnumProgId.UpdateManager Or httpClientFile.LocalVersion < httpClientFile.RemoteVersion Then
                                HttpClientUpdatesFind.Add(httpClientFile)
                                Exit For
                            End If
                        End If
                    Next
                Next
            Else
                ' NoManifest is set here, but the final status below is chosen from InternetError
                ' or the number of files found.
                FtpResult = EnumFtpResult.NoManifest
            End If
        Else
            'Program update - use all updatable
            For Each httpClientFile In httpClientFiles
                HttpClientUpdatesFind.Add(httpClientFile)
            Next
        End If

        ' An internet error from the listing is kept; otherwise an empty result means UpToDate and
        ' anything found means NeedsUpdating, replacing any earlier value.
        If FtpResult = EnumFtpResult.InternetError Then
        ElseIf HttpClientUpdatesFind.Count = 0 Then
            FtpResult = EnumFtpResult.UpToDate
        Else
            FtpResult = EnumFtpResult.NeedsUpdating
        End If

    End Function

    ''' <summary>
    ''' Turns the web listing into candidate files. Update Manager's own executable and any manifest
    ''' or catalog file are excluded. Each remaining file gets a local target path and local
    ''' version.
    ''' </summary>
    Private Function HttpClientUpdatesFindGetFiles(ByVal Url As String, ByVal Pattern As String, ByVal PathTo As String, ByVal PathToUpdateables As String, ByVal ShowMessages As Boolean) As List(Of StructHttpClientFile)
        HttpClientUpdatesFindGetFiles = New List(Of StructHttpClientFile)

        Try
            Dim httpClientFiles = HttpClientDirListing(Url, Pattern)
            If httpClientFiles.Count > 0 Then
                'Find all updatable files
                For Each httpClientFile In httpClientFiles
                    If httpClientFile.RemoteFilename.ToLower <> "updatemanager.exe" And _
                        Not httpClientFile.RemoteFilename.ToLower.Contains("manifest") And _
                        Not httpClientFile.RemoteFilename.ToLower.Contains("catalog") Then
                        Dim targetPath = PathTo
                        ' Files that FileIsUpdateable accepts go to the separate updatables folder
                        ' when one is given; all others go to PathTo.
                        If PathToUpdateables <> "" AndAlso FileIsUpdateable(httpClientFile.LocalFilename) Then targetPath = PathToUpdateables
                        httpClientFile.LocalFi = New FileInfo(targetPath & "\" & httpClientFile.LocalFilename)
                        If httpClientFile.LocalFi.Exists Then
                            ' Missing local files get version -1, so any versioned remote file
                            ' counts as newer.
                            httpClientFile.LocalVersion = FileGetVersionFromSettings(httpClientFile.LocalFi.Name)
                        Else
                            httpClientFile.LocalVersion = -1
                        End If
                        HttpClientUpdatesFindGetFiles.Add(httpClientFile)
                    End If
                Next
            End If
        Catch ex As Exception
            FtpResult = EnumFtpResult.InternetError
        End Try
    End Function

    ''' <summary>
    ''' Returns the page body on status 200 and an empty string on any other status; a failed
    ''' request throws to the caller. The TLS 1.2 setting is process-wide and applies before the
    ''' request is sent.
    ''' </summary>
    Public Function HttpClientRead(ByVal Url As String) As String
        HttpClientRead = String.Empty

        'Tell .net security that this is ok
        ServicePointManager.Expect100Continue = True
        ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls12
        Dim request As New HttpRequestMessage(HttpMethod.Get, Url)

        Dim result As HttpResponseMessage = Client.SendAsync(request).Result
        If result.StatusCode = HttpStatusCode.OK Then
            Using sr As New StreamReader(result.Content.ReadAsStreamAsync().Result)
                HttpClientRead = sr.ReadToEnd()
            End Using
        End If
    End Function

    ''' <summary>
    ''' Compares two Ftp2File entries. Only the Chrono order compares anything, and it compares by
    ''' Name; every other order reports the items as equal.
    ''' </summary>
    Friend Class IComparerSortFtp2File
        Implements IComparer
        Private SortOrder As EnumSortOrder
        Public Sub New(ByVal InSortOrder As EnumSortOrder)
            Me.SortOrder = InSortOrder
        End Sub

        Function Compare(ByVal InX As Object, ByVal InY As Object) As Integer Implements IComparer.Compare
            Dim itemX As Ftp2File = DirectCast(InX, Ftp2File)
            Dim itemY As Ftp2File = DirectCast(InY, Ftp2File)
            Dim result As Integer
            Select Case Me.SortOrder
                Case EnumSortOrder.Chrono
                    result = itemX.Name.CompareTo(itemY.Name)
            End Select
            Return result
        End Function 'Compare
    End Class

    ''' <summary>
    ''' Compares two manifest entries. Only the Alpha order compares anything, using
    ''' String.CompareTo on Filename, which follows the current culture; every other order reports
    ''' the items as equal.
    ''' </summary>
    Friend Class IComparerSortManifestFile
        Implements IComparer
        Private SortOrder As EnumSortOrder
        Public Sub New(ByVal InSortOrder As EnumSortOrder)
            Me.SortOrder = InSortOrder
        End Sub

        Function Compare(ByVal InX As Object, ByVal InY As Object) As Integer Implements IComparer.Compare
            Dim itemX As StructManifestFile = DirectCast(InX, StructManifestFile)
            Dim itemY As StructManifestFile = DirectCast(InY, StructManifestFile)
            Dim result As Integer
            Select Case Me.SortOrder
                Case EnumSortOrder.Alpha
                    result = itemX.Filename.CompareTo(itemY.Filename)
            End Select
            Return result
        End Function 'Compare
    End Class

End Module
