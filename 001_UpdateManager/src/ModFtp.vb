Imports System.IO
Imports System.Net
Imports System.Net.Http
Imports System.Windows.Forms
Imports System.Xml

Public Module ModFtp

  ''' <summary>
  ''' Name of the update program itself. FtpManifestFilesGet adds it to every manifest result under
  ''' the orgcode ZZ, before any filtering, so it is returned even when Manifest.xml does not list
  ''' it.
  ''' </summary>
  Public Const UpdateManagerExe As String = "UpdateManager.exe"

  'App & ProgramData Routes
  Public Const RouteBibleGateway As String = "/BibleGateway"
  ''' <summary>
  ''' Routes are appended directly to a host's Hostname or Ftpname, so each starts with a slash and
  ''' has no trailing one; file URLs then add "/" and the filename.
  ''' </summary>
  Public Const RouteAnnouncements As String = "/announcements"
  Public Const RouteDownloads As String = "/downloads"
  Public Const RouteQuestionPro As String = "/Question-Pro"
  Public Const RouteQuestionWriter As String = "/Question-Writer"
  Public Const RouteQuestionWriterProofers As String = "/Question-Writer Proofers"
  Public Const RouteQuizPro As String = "/Quiz-Pro"
  Public Const RouteUsers As String = "/Users"
  Public Const RouteUpdateManager As String = "/UpdateManager"
  Public Const RouteAppMods As String = "/app/mods"
  Public Const RouteAppSplash As String = "/app/splash"
  Public Const RouteQuestionProSync As String = "/app/question-pro_sync"
  Public Const RouteQuestionProCodes As String = "/app/question-pro_codes"
  Public Const RouteBlitz As String = "/wwwroot/blitz"
  Public Const RouteScoreMaster As String = "/Score-Master"
  Public Const RouteScoreProCodes As String = "/app/score-pro_codes"
  Public Const RouteScoreProScores As String = "/app/score-pro_scores"

  ''' <summary>
  ''' FtpRead overwrites these two after every HTTP read, so they hold the last response and its
  ''' status; FtpDebugContent is not assigned anywhere in this module.
  ''' </summary>
  Public FtpDebugResponse As HttpResponseMessage
  Public FtpDebugResponseStatusCode As HttpStatusCode
  Public FtpDebugContent As String

  Public Const FtpCatalogFilename As String = "=catalog.txt"
  Public UserVersionCheckFtpFiles As List(Of StructFtpFile)
  ''' <summary>
  ''' Module-wide status of the last update check. FtpUpdatesFindFiles sets it to Connecting first,
  ''' FtpDirFiles and FtpUpdatesFindFilesGet set InternetError on exceptions, and before a check
  ''' runs it holds the enum's zero value, NoManifest.
  ''' </summary>
  Public FtpResult As EnumFtpResult

  ''' <summary>
  ''' One HttpClient shared by every HTTP read in the module; callers block on .Result rather than
  ''' awaiting.
  ''' </summary>
  Public Client As New HttpClient

  ''' <summary>
  ''' Maps a connection target to its host record: Hostname is the base for HTTP reads and
  ''' downloads, Ftpname the base for FTP commands. Custom and any target without a Case, such as
  ''' the Email members, get only ConnectTo, so their strings stay Nothing and concatenated URLs
  ''' reduce to the bare route.
  ''' </summary>
  Public Function FtpConnectInfoGet(ConnectTo As EnumFtpConnectTo) As StructFtpConnectInfo
    Dim SFtpConnectInfo As New StructFtpConnectInfo

    SFtpConnectInfo.ConnectTo = ConnectTo
    Select Case ConnectTo

      Case EnumFtpConnectTo.Custom

      ' Four targets share one host record, so listings, uploads and deletes through any of them
      ' reach the same place.
      Case EnumFtpConnectTo.BrideRexCom, EnumFtpConnectTo.App, EnumFtpConnectTo.QuestionPro, EnumFtpConnectTo.Reports
        SFtpConnectInfo.Hostname = "https://files.example/files"
        SFtpConnectInfo.Ftpname = "ftp://files.example/files"
        SFtpConnectInfo.Username = "FTP_USERNAME_1"
        SFtpConnectInfo.Password = "FTP_PASSWORD_1"

      Case EnumFtpConnectTo.BrideRexNet
        SFtpConnectInfo.Hostname = "ftp://files-two.example"
        SFtpConnectInfo.Ftpname = "ftp://files-two.example"
        SFtpConnectInfo.Username = "FTP_USERNAME_2"
        SFtpConnectInfo.Password = "FTP_PASSWORD_2"

      Case EnumFtpConnectTo.AlteViaOrg
        SFtpConnectInfo.Hostname = "http://stats.example/ftp"
        SFtpConnectInfo.Ftpname = "ftp://stats.example/ftp"
        SFtpConnectInfo.Username = "FTP_USERNAME_3"
        SFtpConnectInfo.Password = "FTP_PASSWORD_3"

    End Select

    Return SFtpConnectInfo
  End Function

  ''' <summary>
  ''' Single-item form: stamps the target onto the entry and passes a one-element list to the list
  ''' overload, returning its overall result.
  ''' </summary>
  Public Function FtpCreateDirectory(ConnectTo As EnumFtpConnectTo, FtpFile As StructFtpFile, Optional Subject As String = "") As Boolean
    Dim SFtpFiles As New List(Of StructFtpFile)
    Dim Success As Boolean

    FtpFile.ConnectTo = ConnectTo
    SFtpFiles.Add(FtpFile)
    Success = FtpCreateDirectory(SFtpFiles, Subject)
    FtpFile = SFtpFiles(0)

    Return Success
  End Function

  ''' <summary>
  ''' Sends an FTP MKD to Ftpname plus RemoteRoute for each entry, so RemoteRoute names the
  ''' directory to create. A failing entry does not stop the loop; the result is False if any
  ''' request threw.
  ''' </summary>
  Public Function FtpCreateDirectory(FtpFiles As List(Of StructFtpFile), Optional Subject As String = "") As Boolean
    Dim Success As Boolean = True
    Dim Files As New List(Of StructFtpFile)
    Dim Count As Integer

    ' "(s)" is a plural marker in Subject: "folder(s)" becomes "folders" for several entries and
    ' "folder" for one.
    If Subject <> "" Then
      If FtpFiles.Count > 1 Then
        Subject = Subject.Replace("(s)", "s")
      Else
        Subject = Subject.Replace("(s)", "")
      End If
      UpdateMessage(True, "Creating " & Subject & "...", False)
    End If

    For Each SFtpFile As StructFtpFile In FtpFiles

      ' Progress is shown only for runs of more than one entry with a subject; Count is 1-based,
      ' so the last entry shows Count = FtpFiles.Count.
      If Subject <> "" AndAlso FtpFiles.Count > 1 Then
        Count += 1
        UpdateProgress(True, Count, FtpFiles.Count, SFtpFile.RemoteRoute)
      End If

      Dim SFtpConnectInfo As StructFtpConnectInfo = FtpConnectInfoGet(SFtpFile.ConnectTo)
      Dim RequestUri As String = SFtpConnectInfo.Ftpname & SFtpFile.RemoteRoute

      Try

        Dim CreateRequest As FtpWebRequest = DirectCast(WebRequest.Create(RequestUri), FtpWebRequest)
        CreateRequest.Credentials = New NetworkCredential(SFtpConnectInfo.Username, SFtpConnectInfo.Password)
        CreateRequest.Method = "MKD"
        ' GetResponse is what actually sends the command; an error reply from the server arrives
        ' as an exception and is handled by the Catch.
        Dim Response As FtpWebResponse = DirectCast(CreateRequest.GetResponse, FtpWebResponse)
        Response.Close()
        SFtpFile.Success = True

      Catch ex As Exception
        Success = False

      End Try

      Files.Add(SFtpFile)
    Next
    FtpFiles = Files

    ' Summary line, e.g. three entries with subject "folder(s)" give "Create 3 folders - SUCCESS".
    If Subject <> "" Then
      Dim MsgCreate As String = "Create "
      If FtpFiles.Count > 1 Then MsgCreate &= FtpFiles.Count.ToString & " "
      MsgCreate &= Subject & " - "
      If Success Then
        UpdateMessage(True, MsgCreate & "SUCCESS", False)
      Else
        UpdateMessage(True, MsgCreate & "FAILURE", False)
      End If
      ' Zero of zero with an empty caption resets the progress display after the run.
      UpdateProgress(True, 0, 0, "")
    End If

    Return Success
  End Function

  ''' <summary>
  ''' Builds one entry from the arguments and defers to the list overload, passing ErrorMessage
  ''' through by reference.
  ''' </summary>
  Public Function FtpDelete(ConnectTo As EnumFtpConnectTo, RemoteRoute As String, RemoteFilename As String, Subject As String, ByRef ErrorMessage As String) As Boolean
    Dim SFtpFiles As New List(Of StructFtpFile)
    Dim SFtpFile As StructFtpFile
    Dim Success As Boolean

    SFtpFile = New StructFtpFile
    SFtpFile.ConnectTo = ConnectTo
    SFtpFile.RemoteRoute = RemoteRoute
    SFtpFile.RemoteFilename = RemoteFilename
    SFtpFiles.Add(SFtpFile)
    Success = FtpDelete(SFtpFiles, Subject, ErrorMessage)

    Return Success
  End Function

  ''' <summary>
  ''' Sends DELE to Ftpname + RemoteRoute + "/" + RemoteFilename for each entry. Failures do not
  ''' stop the loop; ErrorMessage keeps only the last exception text and the result stays False once
  ''' any entry fails.
  ''' </summary>
  Public Function FtpDelete(FtpFiles As List(Of StructFtpFile), Subject As String, ByRef ErrorMessage As String) As Boolean
    Dim Success As Boolean = True
    Dim Count As Integer

    If Subject <> "" Then
      If FtpFiles.Count > 1 Then
        Subject = Subject.Replace("(s)", "s")
      Else
        Subject = Subject.Replace("(s)", "")
      End If
      UpdateMessage(True, "Deleting " & Subject & "...", False)
    End If

    For Index = 0 To FtpFiles.Count - 1
      Dim SFtpFile As StructFtpFile = FtpFiles(Index)

      If Subject <> "" AndAlso FtpFiles.Count > 1 Then
        Count += 1
        UpdateProgress(True, Count, FtpFiles.Count, SFtpFile.RemoteFilename)
      End If

      Dim SFtpConnectInfo As StructFtpConnectInfo = FtpConnectInfoGet(SFtpFile.ConnectTo)
      Dim RequestUri As String = SFtpConnectInfo.Ftpname & SFtpFile.RemoteRoute & "/" & SFtpFile.RemoteFilename

      Try

        Dim DeleteRequest As FtpWebRequest = DirectCast(WebRequest.Create(RequestUri), FtpWebRequest)
        DeleteRequest.Credentials = New NetworkCredential(SFtpConnectInfo.Username, SFtpConnectInfo.Password)
        DeleteRequest.Method = "DELE"
        Dim Response As FtpWebResponse = DirectCast(DeleteRequest.GetResponse, FtpWebResponse)
        Response.Close()
        SFtpFile.Success = True
        ' StructFtpFile is a value type, so the changed copy must be stored back at Index for the
        ' caller's list to show Success.
        FtpFiles(Index) = SFtpFile

      Catch ex As Exception
        ErrorMessage = ex.Message
        Success = False

      End Try

    Next

    If Subject <> "" Then
      Dim MsgDelete As String = "Delete "
      If FtpFiles.Count > 1 Then MsgDelete &= FtpFiles.Count.ToString & " "
      MsgDelete &= Subject & " - "
      If Success Then
        UpdateMessage(True, MsgDelete & "SUCCESS", False)
      Else
        UpdateMessage(True, MsgDelete & "FAILURE", False)
      End If
      UpdateProgress(True, 0, 0, "")
    End If

    Return Success
  End Function

  ''' <summary>
  ''' Lists a remote directory. It first reads Hostname + Route over HTTP and parses the returned
  ''' index. If that read is refused with 403, or the body is flagged by FtpReadLines, it falls back
  ''' to credentialed FTP listing commands. With RequireHtaccess True there is no fallback and the
  ''' result is empty. The list is then filtered by Pattern, which also fills RemoteFilenameEdit and
  ''' RemoteVersion.
  ''' </summary>
  Public Function FtpDirFiles(ConnectTo As EnumFtpConnectTo, Route As String, Pattern As String, RequireHtaccess As Boolean, Optional ByRef HtaccessError As Boolean = False, Optional ByRef OnCellData As Boolean = False) As List(Of StructFtpFile)
    Dim FtpFiles As New List(Of StructFtpFile)
    Dim DirFiles As New List(Of StructFtpFile)

    Try
      Dim ListOfLinesOrHtaccessError As List(Of String) = FtpReadLines(ConnectTo, Route, HtaccessError, OnCellData)

      If HtaccessError Or OnCellData Then
        If Not RequireHtaccess Then
          Select Case ConnectTo
            Case EnumFtpConnectTo.BrideRexCom, EnumFtpConnectTo.BrideRexNet, EnumFtpConnectTo.App, EnumFtpConnectTo.QuestionPro, EnumFtpConnectTo.Reports
              DirFiles = FtpDirFilesWithCredsFromApache(ConnectTo, Route)
            Case EnumFtpConnectTo.AlteViaOrg
              DirFiles = FtpDirFilesWithCredsFromWindows(ConnectTo, Route)
          End Select
        End If
      Else
        Select Case ConnectTo
          Case EnumFtpConnectTo.BrideRexCom, EnumFtpConnectTo.BrideRexNet, EnumFtpConnectTo.App, EnumFtpConnectTo.QuestionPro, EnumFtpConnectTo.Reports
            DirFiles = FtpDirFilesFromApache(ConnectTo, Route, ListOfLinesOrHtaccessError)
          Case EnumFtpConnectTo.AlteViaOrg
            DirFiles = FtpDirFilesFromWindows(ConnectTo, Route, ListOfLinesOrHtaccessError)
        End Select
      End If
    Catch ex As Exception
      ' An exception anywhere above leaves DirFiles as the empty list it started as, so filtering
      ' still runs and an empty list is returned.
      FtpResult = EnumFtpResult.InternetError
    End Try

    FtpFiles = FtpFilterFiles(DirFiles, Pattern)

    Return FtpFiles
  End Function

  ''' <summary>
  ''' Parses an Apache-style HTML index. Only table rows that start with a valign cell are kept, and
  ''' the parent-directory row is skipped. The href value gives the name, and a trailing slash marks
  ''' a directory.
  ''' </summary>
  Private Function FtpDirFilesFromApache(ConnectTo As EnumFtpConnectTo, Route As String, Lines As List(Of String)) As List(Of StructFtpFile)
    Dim FtpFiles As New List(Of StructFtpFile)

    For Each Line In Lines
      Line = Line.Trim
      ' Both the date cell and the size cell open with this right-aligned cell tag.
      Dim TextBetweenDups As String = "<td align=" & Quotes("right") & ">"
      If Line.StartsWith("<tr><td valign=") And Not Line.Contains("Parent Directory") Then 'Apache Linux
        'Example: <tr><td valign="TOP"><img src="/icons/folder.gif" alt="[DIR]"></td><td><a href="042-CE_LAT-230101618.00-download-Player_5">042-CE_LAT-230101618.00-download-Player_5/</a></td><td align="right">2023-03-12 23:05  </td><td align="right">  - </td><td>&nbsp;</td></tr>
        'Example: <tr><td valign="TOP"><img src="/icons/image2.gif" alt="[IMG]"></td><td><a href="BBA_001.gif">BBA_001.gif</a></td><td align="right">2018-01-10 23:10  </td><td align="right"> 22K</td><td>&nbsp;</td></tr>
        Dim Filename As String = StringGetTextBetween(Line, "a href=", ">", True)
        ' Only %20 and &amp; are undone; any other percent or entity escape stays in the name.
        Filename = Filename.Replace("%20", " ")
        Filename = Filename.Replace("&amp;", "&")
        Dim IsDirectory As Boolean = False
        If Filename.EndsWith("/") Then
          IsDirectory = True
          Filename = Filename.TrimEnd("/"c)
        End If
        Dim DateStr As String = StringGetTextBetween(Line, TextBetweenDups, "</td>", True)
        Dim SizeStr As String = StringGetTextBetween(Line, TextBetweenDups, "</td>", True)
        Dim Bytes As Long
        If SizeStr.Contains("K") Then
          Bytes = Val(SizeStr.Replace("K", "")) * 1000
        ElseIf SizeStr.Contains("M") Then
          Bytes = Val(SizeStr.Replace("M", "")) * 1000000
        Else
          Bytes = Val(SizeStr)
        End If
        Dim SFtpFile As StructFtpFile
        SFtpFile = New StructFtpFile
        SFtpFile.ConnectTo = ConnectTo
        SFtpFile.RemoteRoute = Route
        SFtpFile.RemoteFilename = Filename
        ' The date cell text is parsed by CDate; a cell it cannot parse throws, which ends the
        ' listing through FtpDirFiles' Catch.
        SFtpFile.DateTime = CDate("#" & DateStr & "#")
        SFtpFile.Size = Bytes
        SFtpFile.IsDirectory = IsDirectory
        FtpFiles.Add(SFtpFile)
      End If
    Next

    Return FtpFiles
  End Function

  ''' <summary>
  ''' Parses an IIS-style HTML listing where each line holds date, time, AM/PM, size and an anchor;
  ''' lines without "A HREF=" are ignored.
  ''' </summary>
  Private Function FtpDirFilesFromWindows(ConnectTo As EnumFtpConnectTo, Route As String, Lines As List(Of String)) As List(Of StructFtpFile)
    Dim FtpFiles As New List(Of StructFtpFile)

    For Each Line In Lines
      Line = Line.Trim
      If Not Line.Contains("[To Parent Directory]") Then
        If Line.Contains("A HREF=") Then
          Line = Line.Trim
          Dim IndexOf As Integer
          Dim SearchFor As String
          SearchFor = " "
          ' Each IndexOf/Substring/Trim step takes one field and drops the spaces after it, so
          ' column padding of any width is tolerated.
          IndexOf = Line.IndexOf(SearchFor)
          Dim MonthDay As String = Line.Substring(0, IndexOf)
          Line = Line.Substring(IndexOf + SearchFor.Length).Trim
          SearchFor = " "
          IndexOf = Line.IndexOf(SearchFor)
          Dim TimeYear As String = Line.Substring(0, IndexOf)
          Line = Line.Substring(IndexOf + SearchFor.Length).Trim
          SearchFor = " "
          IndexOf = Line.IndexOf(SearchFor)
          Dim AmPm As String = Line.Substring(0, IndexOf)
          Line = Line.Substring(IndexOf + SearchFor.Length).Trim
          SearchFor = " "
          IndexOf = Line.IndexOf(SearchFor)
          Dim SizeStr As String = Line.Substring(0, IndexOf)
          Line = Line.Substring(IndexOf + SearchFor.Length).Trim
          SearchFor = ">"
          IndexOf = Line.IndexOf(SearchFor)
          ' Everything after the first ">" is the link text, and removing "</A>" leaves the name.
          ' A size column that is not numeric makes CLng throw, ending the whole listing in
          ' FtpDirFiles' Catch.
          Dim Filename As String = Line.Substring(IndexOf + 1)
          Filename = Filename.Replace("</A>", "")
          Filename = Filename.Replace("%20", " ")
          Filename = Filename.Replace("&amp;", "&")
          Dim SFtpFile As StructFtpFile
          SFtpFile = New StructFtpFile
          SFtpFile.ConnectTo = ConnectTo
          SFtpFile.RemoteRoute = Route
          SFtpFile.RemoteFilename = Filename
          SFtpFile.DateTime = CDate("#" & MonthDay & " " & TimeYear & " " & AmPm & "#")
          SFtpFile.Size = CLng(SizeStr)
          FtpFiles.Add(SFtpFile)
        End If
      End If
    Next

    Return FtpFiles
  End Function

  ''' <summary>
  ''' FTP fallback for Unix-style listings. NLST supplies the names, sorted here so the output is
  ''' alphabetical, while LIST supplies long lines used only for sizes. The date comes from one
  ''' extra request per file, so n files cost n + 2 FTP requests. Errors from either listing
  ''' propagate to FtpDirFiles.
  ''' </summary>
  Private Function FtpDirFilesWithCredsFromApache(ConnectTo As EnumFtpConnectTo, Route As String) As List(Of StructFtpFile)
    Dim FtpFiles As New List(Of StructFtpFile)

    Dim Lines1 As List(Of String) = FtpDirListing(ConnectTo, Route, "NLST")
    Dim Lines2 As List(Of String) = FtpDirListing(ConnectTo, Route, "LIST")
    If Lines1.Count > 0 Then
      Lines1.Sort()
      For Each Filename In Lines1
        ' NLST may return paths; only the part after the last slash is kept.
        Filename = Filename.Substring(Filename.LastIndexOf("/") + 1)
        ' Current- and parent-directory entries are skipped.
        If Filename = "." OrElse Filename = ".." Then Continue For
        Dim SizeStr As String = String.Empty
        For Each Line In Lines2
          ' The LIST line for a name is the first one ending in a space plus that name; with no
          ' match SizeStr stays empty and Val gives 0.
          If Line.EndsWith(" " & Filename) Then
            Dim IndexOf As Integer
            Dim SearchFor As String
            ' Four space-separated fields are dropped (permissions, link count, owner, group), so
            ' the size is the next field.
            SearchFor = " "
            IndexOf = Line.IndexOf(SearchFor)
            Line = Line.Substring(IndexOf + SearchFor.Length).Trim
            SearchFor = " "
            IndexOf = Line.IndexOf(SearchFor)
            Line = Line.Substring(IndexOf + SearchFor.Length).Trim
            SearchFor = " "
            IndexOf = Line.IndexOf(SearchFor)
            Line = Line.Substring(IndexOf + SearchFor.Length).Trim
            SearchFor = " "
            IndexOf = Line.IndexOf(SearchFor)
            Line = Line.Substring(IndexOf + SearchFor.Length).Trim
            SearchFor = " "
            IndexOf = Line.IndexOf(SearchFor)
            SizeStr = Line.Substring(0, IndexOf)
            Exit For
          End If
        Next
        ' FtpGetFileDate never throws; a failed lookup gives Date.MinValue.
        Dim DirDate As Date = FtpGetFileDate(ConnectTo, Route, Filename)
        Dim SFtpFile As New StructFtpFile
        SFtpFile = Nothing
        SFtpFile.ConnectTo = ConnectTo
        SFtpFile.RemoteFilename = Filename
        SFtpFile.DateTime = DirDate
        SFtpFile.Size = Val(SizeStr)
        FtpFiles.Add(SFtpFile)
      Next
    End If

    Return FtpFiles
  End Function

  ''' <summary>
  ''' FTP fallback for Windows-style LIST output; each line is split into date, time, size and a
  ''' remaining name, as in the sample below.
  ''' </summary>
  Private Function FtpDirFilesWithCredsFromWindows(ConnectTo As EnumFtpConnectTo, Route As String) As List(Of StructFtpFile)
    Dim FtpFiles As New List(Of StructFtpFile)

    Dim Lines As List(Of String) = FtpDirListing(ConnectTo, Route, "LIST")
    For Each Line In Lines
      '11-18-17  02:44PM                 1894 BBA_001.gif
      Dim SFtpFile As New StructFtpFile
      Dim IndexOf As Integer
      Dim SearchFor As String
      ' Date and time are peeled off first (AM/PM is attached to the time, as in the sample), then
      ' the size; whatever remains, spaces included, is the filename.
      SearchFor = " "
      IndexOf = Line.IndexOf(SearchFor)
      Dim MonthDay As String = Line.Substring(0, IndexOf)
      Line = Line.Substring(IndexOf + SearchFor.Length).Trim
      SearchFor = " "
      IndexOf = Line.IndexOf(SearchFor)
      Dim TimeYear As String = Line.Substring(0, IndexOf)
      Line = Line.Substring(IndexOf + SearchFor.Length).Trim
      SearchFor = " "
      IndexOf = Line.IndexOf(SearchFor)
      Dim SizeStr As String = Line.Substring(0, IndexOf)
      Line = Line.Substring(IndexOf + SearchFor.Length).Trim
      Dim Filename As String = Line
      Filename = Filename.Replace("%20", " ")
      Filename = Filename.Replace("&amp;", "&")
      SFtpFile.ConnectTo = ConnectTo
      SFtpFile.RemoteRoute = Route
      SFtpFile.RemoteFilename = Filename
      ' The sample line gives "#11-18-17 02:44PM#" to CDate.
      SFtpFile.DateTime = CDate("#" & MonthDay & " " & TimeYear & "#")
      ' Val returns 0 for a size column that does not start with a number.
      SFtpFile.Size = Val(SizeStr)
      FtpFiles.Add(SFtpFile)
    Next

    Return FtpFiles
  End Function

  ''' <summary>
  ''' Runs one FTP listing command (NLST or LIST) on Ftpname + Route and returns its raw response
  ''' lines. Exceptions are not caught here, so they reach FtpDirFiles.
  ''' </summary>
  Private Function FtpDirListing(ConnectTo As EnumFtpConnectTo, Route As String, Method As String) As List(Of String)
    Dim Lines As New List(Of String)

    'Webrequest
    Dim SFtpConnectInfo As StructFtpConnectInfo = FtpConnectInfoGet(ConnectTo)
    Dim RequestUri As String = SFtpConnectInfo.Ftpname & Route
    Dim Request As FtpWebRequest = DirectCast(WebRequest.Create(RequestUri), FtpWebRequest)
    Request.Credentials = New NetworkCredential(SFtpConnectInfo.Username, SFtpConnectInfo.Password)
    Request.Method = Method
    Dim Response As FtpWebResponse = DirectCast(Request.GetResponse, FtpWebResponse)
    Dim Stream As Stream = Response.GetResponseStream
    Using Reader As StreamReader = New StreamReader(Stream)
      ' Peek returning -1 marks the end of the stream; the Nothing check guards the final
      ' ReadLine.
      Do Until Reader.Peek = -1
        Dim Line As String = Reader.ReadLine
        If Not Line Is Nothing Then
          Lines.Add(Line)
        End If
      Loop
    End Using
    Response.Close()

    Return Lines
  End Function

  ''' <summary>
  ''' Asks the server for one file's modification time using the GetDateTimestamp method.
  ''' </summary>
  Private Function FtpGetFileDate(ConnectTo As EnumFtpConnectTo, Route As String, Filename As String) As Date
    Dim DateTimeStamp As Date = Nothing

    Dim SFtpConnectInfo As StructFtpConnectInfo = FtpConnectInfoGet(ConnectTo)
    Dim RequestUri As String = SFtpConnectInfo.Ftpname & Route & "/" & Filename

    Try

      Dim req As FtpWebRequest = DirectCast(FtpWebRequest.Create(New Uri(RequestUri)), FtpWebRequest)

      req.UseBinary = True

      req.Credentials = New NetworkCredential(SFtpConnectInfo.Username, SFtpConnectInfo.Password)
      req.Method = WebRequestMethods.Ftp.GetDateTimestamp
      Dim res As FtpWebResponse = DirectCast(req.GetResponse(), FtpWebResponse)
      DateTimeStamp = res.LastModified

      res.Close()
    Catch ex As Exception

    End Try

    ' On any failure this returns Nothing, i.e. Date.MinValue, so one bad entry does not abort the
    ' listing.
    Return DateTimeStamp
  End Function

  ''' <summary>
  ''' Applies a wildcard pattern split on "*". No star means a prefix only, one star a prefix and
  ''' suffix, two stars a prefix, infix and suffix. Empty parts match anything, so an empty pattern
  ''' keeps every file. With three or more stars all three tests stay empty and every file passes.
  ''' E.g. "Quiz*.exe" keeps names that start with "Quiz" and end with ".exe". Matching is
  ''' case-sensitive.
  ''' </summary>
  Public Function FtpFilterFiles(FtpFiles As List(Of StructFtpFile), Pattern As String) As List(Of StructFtpFile)
    Dim FtpFilesMatching As New List(Of StructFtpFile)

    If FtpFiles.Count > 0 Then
      Dim StartsWith As String = String.Empty
      Dim Contains As String = String.Empty
      Dim EndsWith As String = String.Empty
      Dim PatternParts() As String = Pattern.Split("*"c)
      Dim NeedPartsCount As Boolean = True
      ' NeedPartsCount is always True, so DoTest is True exactly when the part count matches.
      Dim DoTest As Boolean = NeedPartsCount = (PatternParts.Length = 1)
      If DoTest Then
        StartsWith = PatternParts(0)
      Else
        DoTest = NeedPartsCount = (PatternParts.Length = 2)
        If DoTest Then
          StartsWith = PatternParts(0)
          EndsWith = PatternParts(1)
        Else
          DoTest = NeedPartsCount = (PatternParts.Length = 3)
          If DoTest Then
            StartsWith = PatternParts(0)
            Contains = PatternParts(1)
            EndsWith = PatternParts(2)
          End If
        End If
      End If
      For Each SFtpFile As StructFtpFile In FtpFiles
        If (StartsWith = "" Or SFtpFile.RemoteFilename.StartsWith(StartsWith)) And
         (Contains = "" Or SFtpFile.RemoteFilename.Contains(Contains)) And
         (EndsWith = "" Or SFtpFile.RemoteFilename.EndsWith(EndsWith)) Then
          ' A numeric final extension is read as a version. E.g. "Data.xml.12" gives RemoteVersion
          ' 12 and RemoteFilenameEdit "Data.xml", while "Data.xml" keeps its full name with
          ' RemoteVersion -1.
          SFtpFile.RemoteFilenameEdit = SFtpFile.RemoteFilename
          SFtpFile.RemoteVersion = -1
          Dim DotPos As Integer = SFtpFile.RemoteFilename.LastIndexOf(".")
          If DotPos >= 0 Then
            Dim Ext As String = SFtpFile.RemoteFilename.Substring(DotPos + 1)
            If IsNumeric(Ext) Then
              SFtpFile.RemoteVersion = Val(Ext)
              SFtpFile.RemoteFilenameEdit = SFtpFile.RemoteFilename.Substring(0, DotPos)
            End If
          End If
          FtpFilesMatching.Add(SFtpFile)
        End If
      Next
    End If

    Return FtpFilesMatching
  End Function

  ''' <summary>
  ''' Wraps one entry in a list and copies the updated structure, with Success and ErrorMessage,
  ''' back to the caller through ByRef.
  ''' </summary>
  Public Function FtpDownload(ByRef FtpFile As StructFtpFile, Optional Subject As String = "") As Boolean
    Dim SFtpFiles As New List(Of StructFtpFile)
    Dim Success As Boolean

    SFtpFiles.Add(FtpFile)
    Success = FtpDownload(SFtpFiles, "")
    FtpFile = SFtpFiles(0)

    Return Success
  End Function

  ''' <summary>
  ''' Fetches each entry with HTTP GET and writes the bytes to its LocalFi, which must be set
  ''' beforehand. Custom entries use CustomUrl as given; others use Hostname + RemoteRoute + "/" +
  ''' RemoteFilename. A status other than 200 writes nothing and leaves that entry's Success False
  ''' without changing the overall result. A Nothing or empty list returns False.
  ''' </summary>
  Public Function FtpDownload(ByRef FtpFiles As List(Of StructFtpFile), Optional Subject As String = "") As Boolean
    Dim Success As Boolean

    If Not FtpFiles Is Nothing AndAlso FtpFiles.Count > 0 Then
      Success = True
      ' Array elements of a structure can have fields assigned in place, unlike List items, so
      ' work is done on an array that is copied back at the end.
      Dim SFtpFiles() As StructFtpFile = FtpFiles.ToArray

      If Subject <> "" Then
        If SFtpFiles.Length > 1 Then
          Subject = Subject.Replace("(s)", "s")
        Else
          Subject = Subject.Replace("(s)", "")
        End If
        UpdateMessage(True, "Downloading " & Subject & "...", False)
      End If

      For Index = 0 To SFtpFiles.Length - 1

        If Subject <> "" AndAlso SFtpFiles.Length > 0 Then UpdateProgress(True, Index + 1, SFtpFiles.Length, SFtpFiles(Index).LocalFi.Name)

        Dim RequestUri As String

        If SFtpFiles(Index).ConnectTo = EnumFtpConnectTo.Custom Then
          RequestUri = SFtpFiles(Index).CustomUrl
        Else
          Dim SFtpConnectInfo As StructFtpConnectInfo = FtpConnectInfoGet(SFtpFiles(Index).ConnectTo)
          RequestUri = SFtpConnectInfo.Hostname & SFtpFiles(Index).RemoteRoute & "/" & SFtpFiles(Index).RemoteFilename
        End If

        Try
          'Read bytes from internet
          Dim RequestMessage As New HttpRequestMessage(HttpMethod.Get, RequestUri)
          ' .Result blocks the calling thread until the response arrives; network exceptions land
          ' in the Catch below.
          Dim ResponseMessage As HttpResponseMessage = Client.SendAsync(RequestMessage).Result
          If ResponseMessage.StatusCode = HttpStatusCode.OK Then
            Dim Bytes As Byte() = ResponseMessage.Content.ReadAsByteArrayAsync().Result
            'Delete old file, once the new one has come
            Try
              ' Errors from the delete are ignored; WriteAllBytes creates or overwrites the file,
              ' so the write decides the outcome.
              SFtpFiles(Index).LocalFi.Delete()
            Catch ex As Exception

            End Try
            File.WriteAllBytes(SFtpFiles(Index).LocalFi.FullName, Bytes)
            SFtpFiles(Index).Success = True
          End If

        Catch ex As Exception
          SFtpFiles(Index).ErrorMessage = ex.Message
          Success = False
        End Try

      Next

      If Subject <> "" Then
        Dim MsgDate As String = "Download "
        If SFtpFiles.Length > 1 Then
          Subject = Subject.Replace("(s)", "s")
          MsgDate &= SFtpFiles.Length.ToString & " "
        Else
          Subject = Subject.Replace("(s)", "")
        End If
        MsgDate &= Subject & " - "
        If Success Then
          UpdateMessage(True, MsgDate & "SUCCESS", False)
        Else
          UpdateMessage(True, MsgDate & "FAILURE", False)
        End If
        UpdateProgress(True, 0, 0, "")
      End If

      ' The caller's list object is refilled from the updated array rather than replaced.
      FtpFiles.Clear()
      FtpFiles.AddRange(SFtpFiles)
    End If

    Return Success
  End Function

  ''' <summary>
  ''' Strips the prefix built by FtpStartsWithSeasonAndOrgcode. E.g. with prefix "S1_AB~",
  ''' "S1_AB~Quiz.txt" becomes "Quiz.txt"; names without the prefix come back unchanged.
  ''' </summary>
  Public Function FtpFilenameRemoveTag(Filename As String) As String
    Dim FilenameReturn As String = Filename
    Dim StartsWith As String = FtpStartsWithSeasonAndOrgcode()
    If StartsWith <> "" Then
      If Filename.StartsWith(StartsWith) Then
        FilenameReturn = Filename.Substring(StartsWith.Length)
      End If
    End If
    Return FilenameReturn
  End Function

  ''' <summary>
  ''' Each checked item's Tag holds the index of its entry in FtpFiles. The entry gets that row's
  ''' ListviewIndex, written back so the caller's list carries it too. When nothing is checked the
  ''' user is prompted and an empty list is returned.
  ''' </summary>
  Public Function FtpFilesFromCheckedItems(LsvEx As ListViewEx, FtpFiles As List(Of StructFtpFile)) As List(Of StructFtpFile)
    Dim FtpFilesChecked As New List(Of StructFtpFile)
    For Each Lvi As ListViewItem In LsvEx.CheckedItems
      Dim Index As Integer = Val(Lvi.Tag)
      Dim _FtpFile As StructFtpFile = FtpFiles(Index)
      _FtpFile.ListviewIndex = Lvi.Index
      FtpFiles(Index) = _FtpFile
      FtpFilesChecked.Add(FtpFiles(Index))
    Next
    If FtpFilesChecked.Count = 0 Then
      MessageBox.Show("Checkbox some files.")
    End If
    Return FtpFilesChecked
  End Function

  ''' <summary>
  ''' Reads Manifest.xml under PathOrUrl and returns, sorted by filename, the entries that apply to
  ''' TargetOrgcode and to any of ProgIds, plus the update program itself. Orgcodes and ProgIds in
  ''' the XML are "~"-delimited lists. Any exception, such as a missing file or missing node,
  ''' returns an empty list, because results are copied out only after sorting.
  ''' </summary>
  Public Function FtpManifestFilesGet(PathOrUrl As String, TargetOrgcode As String, TargetDrivers As List(Of String), ProgIds As List(Of String)) As List(Of StructFtpManifestFile)
    Dim SFtpManifestFiles As New List(Of StructFtpManifestFile)

    Dim Drivers As New List(Of String)
    ' For the AG orgcode type the only driver is the orgcode itself. Otherwise the supplied
    ' drivers are used, falling back to the orgcode when none are given.
    Dim Orgcodex As EnumOrgcodex = OrgcodeOrgcodex(TargetOrgcode)
    Select Case Orgcodex
      Case EnumOrgcodex.AG
        Drivers.Add(TargetOrgcode)
      Case Else
        If Not TargetDrivers Is Nothing AndAlso TargetDrivers.Count > 0 Then
          Drivers.AddRange(TargetDrivers)
        Else
          Drivers.Add(TargetOrgcode)
        End If
    End Select

    Try

      ' A leading slash joins with "/"; anything else is joined as a Windows path with "\".
      If PathOrUrl.StartsWith("/") Then
        PathOrUrl &= "/Manifest.xml"
      Else
        PathOrUrl &= "\Manifest.xml"
      End If
      Dim XmlDoc As XmlDocument = XmlGetDoc(PathOrUrl)

      If Not XmlDoc Is Nothing Then

        Dim SFtpManifestFilesFound As New List(Of StructFtpManifestFile)

        'Add updatemanager.exe
        Dim SFtpManifestFile As StructFtpManifestFile
        ' Added before the loop, so it skips the orgcode and ProgIds checks below.
        SFtpManifestFile = Nothing
        SFtpManifestFile.Orgcodes = "ZZ"
        SFtpManifestFile.Filename = UpdateManagerExe
        SFtpManifestFile.ProgIds = "~" & EnumProgId.UpdateManager.ToString & "~"
        SFtpManifestFilesFound.Add(SFtpManifestFile)

        'Add all other files
        Dim XmlNodeFilenames As XmlNode = XmlDoc.SelectSingleNode("/Root/Filenames")
        For Each XmlNodeFilename As XmlNode In XmlNodeFilenames.ChildNodes
          Dim SFtpManifestFilesAdd As New List(Of StructFtpManifestFile)
          Dim SFtpManifestFileAdd As StructFtpManifestFile
          SFtpManifestFileAdd = Nothing
          ' Each child of /Root/Filenames gives its name in the id attribute and may carry ProgIds
          ' and Orgcodes child elements.
          SFtpManifestFileAdd.Filename = XmlNodeFilename.Attributes("id").Value
          For Each XmlNodeFilenameChild As XmlNode In XmlNodeFilename.ChildNodes
            Select Case XmlNodeFilenameChild.Name
              Case "ProgIds"
                SFtpManifestFileAdd.ProgIds = XmlNodeFilenameChild.InnerText
              Case "Orgcodes"
                SFtpManifestFileAdd.Orgcodes = XmlNodeFilenameChild.InnerText
            End Select
          Next
          ' Placeholder expansion. "*ORGCODE*" becomes the target orgcode once. "*ORGCODEDRIVER*"
          ' yields one deduplicated entry per driver, e.g. "Data_*ORGCODEDRIVER*.xml" with drivers
          ' A and B gives Data_A.xml and Data_B.xml. A name containing "*ORGCODE" without either
          ' full token adds nothing, and with no TargetOrgcode the name is kept verbatim.
          If TargetOrgcode <> "" And SFtpManifestFileAdd.Filename.Contains("*ORGCODE") Then
            If SFtpManifestFileAdd.Filename.Contains("*ORGCODE*") Then
              SFtpManifestFileAdd.Filename = SFtpManifestFileAdd.Filename.Replace("*ORGCODE*", TargetOrgcode)
              SFtpManifestFilesAdd.Add(SFtpManifestFileAdd)
            ElseIf SFtpManifestFileAdd.Filename.Contains("*ORGCODEDRIVER*") Then
              Dim Filenames As New List(Of String)
              For Each Driver In Drivers
                Dim SFtpManifestFileAux As New StructFtpManifestFile
                SFtpManifestFileAux = SFtpManifestFileAdd
                SFtpManifestFileAux.Filename = SFtpManifestFileAux.Filename.Replace("*ORGCODEDRIVER*", Driver)
                If Not Filenames.Contains(SFtpManifestFileAux.Filename) Then
                  Filenames.Add(SFtpManifestFileAux.Filename)
                  SFtpManifestFilesAdd.Add(SFtpManifestFileAux)
                End If
              Next
            End If
          Else
            SFtpManifestFilesAdd.Add(SFtpManifestFileAdd)
          End If
          ' An empty TargetOrgcode accepts every entry; otherwise Orgcodes must contain "~AB~" for
          ' orgcode AB. A Nothing ProgIds list accepts every entry, an empty one accepts none, and
          ' otherwise one matching id is enough.
          If TargetOrgcode = "" Or ((SFtpManifestFileAdd.Orgcodes.Contains("~" & TargetOrgcode & "~"))) Then
            Dim Add As Boolean = False
            If ProgIds IsNot Nothing Then
              For Each ProgId In ProgIds
                Add = (ProgIds Is Nothing OrElse SFtpManifestFileAdd.ProgIds.Contains("~" & ProgId & "~"))
                If Add Then Exit For
              Next
            Else
              Add = True
            End If
            If Add Then
              SFtpManifestFilesFound.AddRange(SFtpManifestFilesAdd)
            End If
          End If
        Next

        'Sort array of ftpmanifestfiles
        If SFtpManifestFilesFound.Count > 0 Then
          Dim SFtpManifestFilesArray() As StructFtpManifestFile = SFtpManifestFilesFound.ToArray
          ' Sorts by Filename through IComparerFtpManifestFileSort, so the result is alphabetical
          ' rather than in manifest order.
          Array.Sort(SFtpManifestFilesArray, New IComparerFtpManifestFileSort(EnumSortOrder.Alpha))
          SFtpManifestFiles.AddRange(SFtpManifestFilesArray)
        End If

      End If

    Catch ex As Exception

    End Try

    Return SFtpManifestFiles
  End Function

  ''' <summary>
  ''' HTTP GET of Hostname + Route, returning the body on status 200. A 403 sets HtaccessError; any
  ''' other status returns an empty string without a flag. HtaccessError is only ever set to True
  ''' here, so the caller must start it False. HttpClient exceptions are not caught.
  ''' </summary>
  Public Function FtpRead(ConnectTo As EnumFtpConnectTo, Route As String, ByRef HtaccessError As Boolean) As String
    Dim Result As String = String.Empty

    Dim SFtpConnectInfo As StructFtpConnectInfo = FtpConnectInfoGet(ConnectTo)
    Dim RequestUri As String = SFtpConnectInfo.Hostname & Route

    Dim requestMessage As New HttpRequestMessage(HttpMethod.Get, RequestUri)
    Dim responseMessage As HttpResponseMessage = Client.SendAsync(requestMessage).Result
    If responseMessage.StatusCode = HttpStatusCode.OK Then
      Using reader As StreamReader = New StreamReader(responseMessage.Content.ReadAsStreamAsync().Result)
        Result = reader.ReadToEnd()
      End Using
    ElseIf responseMessage.StatusCode = HttpStatusCode.Forbidden Then
      HtaccessError = True
    End If
    FtpDebugResponse = responseMessage
    FtpDebugResponseStatusCode = responseMessage.StatusCode

    Return Result
  End Function

  Public Function FtpReadLines(ConnectTo As EnumFtpConnectTo, Route As String, ByRef HtaccessError As Boolean, ByRef OnCellData As Boolean) As List(Of String)
    'Returns an empty list if not found
    Dim Lines As New List(Of String)
    Dim Result As String = FtpRead(ConnectTo, Route, HtaccessError)
    If Result <> "" Then
      ' A body starting with these bytes is not treated as a text listing; it is flagged through
      ' OnCellData, so FtpDirFiles takes the FTP fallback instead.
      If Result.StartsWith(Chr(31) & "�" & Chr(8) & Chr(0)) Then
        OnCellData = True
      Else
        ' Splitting on both newline and "<br>" covers listings separated either way, and empty
        ' pieces are dropped. A trailing carriage return is left in place for the parsers' Trim to
        ' remove.
        Lines.AddRange(Result.Split({vbLf, "<br>"}, StringSplitOptions.RemoveEmptyEntries))
      End If
    End If
    Return Lines
  End Function

  Public Function FtpStartsWithSeasonAndOrgcode() As String
    ' Prefix form is SeasonAndSub, "_", Orgcodex, "~"; FtpFilenameRemoveTag strips exactly this
    ' string.
    Dim StartsWith As String = ModInfo.SeasonAndSub & "_" & ModInfo.Orgcodex.ToString & "~"
    Return StartsWith
  End Function

  ''' <summary>
  ''' Entry point of an update check. It lists remote files together with their local versions. On
  ''' the update-manager route it keeps only manifest entries for the relevant program ids. Any
  ''' other route returns every listed file. Finally it turns FtpResult into an outcome.
  ''' </summary>
  Public Function FtpUpdatesFindFiles(Drivers As List(Of String), ConnectTo As EnumFtpConnectTo, Route As String, Pattern As String, PathTo As String, PathToUpateables As String, ShowMessages As Boolean) As List(Of StructFtpFile)
    'Some ftp files Or zero files on failure
    Dim SFtpFilesReturn As New List(Of StructFtpFile)
    Dim TargetOrgcodes As New List(Of String)

    ' Connecting means "no error yet"; the final block only replaces it when it is still
    ' Connecting.
    FtpResult = EnumFtpResult.Connecting
    If Not Drivers Is Nothing AndAlso Drivers.Count > 0 Then
      TargetOrgcodes.AddRange(Drivers)
    Else
      TargetOrgcodes.Add(ModInfo.Orgcodex.ToString)
    End If

    Dim SFtpFiles As List(Of StructFtpFile) = FtpUpdatesFindFilesGet(ConnectTo, Route, Pattern, PathTo, PathToUpateables, ShowMessages)

    'Filter manifest
    If Route.ToLower.Contains(RouteUpdateManager.ToLower) Then
      Dim ProgIds As New List(Of String)
      ' The update program collects ids for every program: all enum values in development mode,
      ' otherwise one per .exe in PathProgFiles, with hyphens removed before lookup. Any other
      ' program asks only for its own id, taken from its executable's name.
      If ProgInfo.Id = EnumProgId.UpdateManager Then
        If DevelopmentMode Then
          For Each ProgId In DirectCast([Enum].GetValues(GetType(EnumProgId)), EnumProgId())
            ProgIds.Add(ProgId.ToString)
          Next
        Else
          Dim DirInfoStandard As New IO.DirectoryInfo(PathProgFiles)
          For Each FileInfo In DirInfoStandard.GetFiles("*.exe")
            Dim Exe As String = (FilenameEdit(FileInfo.Name.Replace("-", ""), True))
            Dim ProgId As EnumProgId = ProgIdGet(Exe)
            ProgIds.Add(ProgId.ToString)
          Next
        End If
      Else
        Dim FileInfo As FileInfo = New FileInfo(System.Reflection.Assembly.GetExecutingAssembly.Location)
        Dim ProgId As EnumProgId = ProgIdGet(FilenameEdit(FileInfo.Name, True))
        ProgIds.Add(ProgId.ToString)
      End If
      Dim SFtpConnectInfoCCI As StructFtpConnectInfo = FtpConnectInfoGet(EnumFtpConnectTo.BrideRexCom)
      ' The manifest is always read from this fixed target's Hostname under the update-manager
      ' route and the current season folder, whatever ConnectTo was passed.
      Dim PathOrUrl As String = SFtpConnectInfoCCI.Hostname & RouteUpdateManager & "/" & ModInfo.SeasonAndSub
      Dim SFtpManifestFiles As List(Of StructFtpManifestFile) = FtpManifestFilesGet(PathOrUrl, ModInfo.Orgcode, ModInfo.Drivers, ProgIds)
      If SFtpManifestFiles.Count > 0 Then
        For Each SFtpFileManifestFilesFound As StructFtpFile In SFtpFiles
          For Each SFtpManifestFileFound As StructFtpManifestFile In SFtpManifestFiles
            ' A file qualifies when its version-stripped name equals a manifest name and either
            ' the caller is the update program or the remote version is higher. E.g. local 3
            ' against Data.xml.4 qualifies. A missing local file (-1) qualifies against any
            ' version from 0 up, while an unversioned remote (-1) never does.
            If SFtpFileManifestFilesFound.RemoteFilenameEdit = SFtpManifestFileFound.Filename Then
              If ProgInfo.Id = EnumProgId.UpdateManager Or SFtpFileManifestFilesFound.LocalVersion < SFtpFileManifestFilesFound.RemoteVersion Then
                SFtpFilesReturn.Add(SFtpFileManifestFilesFound)
                Exit For
              End If
            End If
          Next
        Next
      Else
        FtpResult = EnumFtpResult.NoManifest
      End If
    Else
      For Each SFtpFile As StructFtpFile In SFtpFiles
        SFtpFilesReturn.Add(SFtpFile)
      Next
    End If

    If FtpResult <> EnumFtpResult.Connecting Then
      'Keeps NoManifest or InternetError
    ElseIf SFtpFilesReturn.Count = 0 Then
      FtpResult = EnumFtpResult.UpToDate
    Else
      FtpResult = EnumFtpResult.NeedsUpdating
    End If

    Return SFtpFilesReturn
  End Function

  ''' <summary>
  ''' Lists Route with the FTP fallback allowed and drops names containing "manifest" in any case or
  ''' unfit as a local filename. Each remaining entry gets a local path of PathTo plus its
  ''' version-stripped name. It also gets that file's version, or -1 when the file is absent, so any
  ''' versioned remote counts as newer.
  ''' </summary>
  Private Function FtpUpdatesFindFilesGet(ConnectTo As EnumFtpConnectTo, Route As String, Pattern As String, PathTo As String, PathToUpdateables As String, ShowMessages As Boolean) As List(Of StructFtpFile)
    Dim SFtpFiles As New List(Of StructFtpFile)

    Try

      Dim SFtpFilesDir As List(Of StructFtpFile) = FtpDirFiles(ConnectTo, Route, Pattern, False)
      If SFtpFilesDir.Count > 0 Then
        For Each SFtpFileDir As StructFtpFile In SFtpFilesDir
          If Not SFtpFileDir.RemoteFilename.ToLower.Contains("manifest") AndAlso FtpIsPlainFilename(SFtpFileDir.RemoteFilenameEdit) Then
            Dim PathToLocal As String = PathTo
            SFtpFileDir.LocalFi = New FileInfo(PathToLocal & "\" & SFtpFileDir.RemoteFilenameEdit)
            If SFtpFileDir.LocalFi.Exists Then
              ' The local version is looked up by FileGetVersionFromSettings from the local name,
              ' not read from the file's contents.
              SFtpFileDir.LocalVersion = FileGetVersionFromSettings(SFtpFileDir.LocalFi.Name)
            Else
              SFtpFileDir.LocalVersion = -1
            End If
            SFtpFiles.Add(SFtpFileDir)
          End If
        Next
      End If

    Catch ex As Exception
      FtpResult = EnumFtpResult.InternetError
    End Try

    Return SFtpFiles
  End Function

  ''' <summary>
  ''' Rejects names containing characters not allowed in a filename, and names made only of dots and
  ''' spaces such as "..". Null or empty returns True.
  ''' </summary>
  Private Function FtpIsPlainFilename(Filename As String) As Boolean
    If String.IsNullOrEmpty(Filename) Then Return True
    If Filename.IndexOfAny(Path.GetInvalidFileNameChars) >= 0 Then Return False
    Return Filename.Trim("."c, " "c).Length > 0
  End Function

  ''' <summary>
  ''' Builds one entry from the arguments and defers to the list overload. Size is left at 0, so no
  ''' byte progress is shown.
  ''' </summary>
  Public Function FtpUpload(ConnectTo As EnumFtpConnectTo, LocalFi As FileInfo, RemoteRoute As String, RemoteFilename As String, DeleteAfterUpload As Boolean, Optional Subject As String = "", Optional ByRef ErrorMessage As String = "") As Boolean
    Dim SFtpFiles As New List(Of StructFtpFile)
    Dim SFtpFile As StructFtpFile
    Dim Success As Boolean

    SFtpFile = New StructFtpFile
    SFtpFile.ConnectTo = ConnectTo
    SFtpFile.LocalFi = LocalFi
    SFtpFile.RemoteRoute = RemoteRoute
    SFtpFile.RemoteFilename = RemoteFilename
    SFtpFiles.Add(SFtpFile)
    Success = FtpUpload(SFtpFiles, DeleteAfterUpload, Subject, ErrorMessage)

    Return Success
  End Function

  ''' <summary>
  ''' Wraps an existing entry in a list; the entry's Size feeds the progress total.
  ''' </summary>
  Public Function FtpUpload(FtpFile As StructFtpFile, DeleteAfterUpload As Boolean, Subject As String, ByRef ErrorMessage As String) As Boolean
    Dim FtpFiles As New List(Of StructFtpFile)
    Dim Success As Boolean

    FtpFiles.Add(FtpFile)
    Success = FtpUpload(FtpFiles, DeleteAfterUpload, Subject, ErrorMessage)

    Return Success
  End Function

  ''' <summary>
  ''' Sends each file with STOR to Ftpname + RemoteRoute + "/" + RemoteFilename, reading the whole
  ''' local file into memory first. Progress is weighted by the entries' Size fields, not by file
  ''' count, and is skipped when they sum to 0. ErrorMessage keeps only the last failure.
  ''' </summary>
  Public Function FtpUpload(FtpFiles As List(Of StructFtpFile), DeleteAfterUpload As Boolean, Subject As String, ByRef ErrorMessage As String) As Boolean
    Dim Success As Boolean = True

    'Get total bytes
    Dim BytesTotal As Long
    For Each FtpFile In FtpFiles
      BytesTotal += FtpFile.Size
    Next

    If Subject <> "" Then
      If FtpFiles.Count > 1 Then
        Subject = Subject.Replace("(s)", "s")
      Else
        Subject = Subject.Replace("(s)", "")
      End If
      UpdateMessage(True, "Uploading " & Subject & "...", False)
    End If

    Dim BytesCurrent As Long
    For Index = 0 To FtpFiles.Count - 1
      Dim FtpFile As StructFtpFile = FtpFiles(Index)

      If Subject <> "" AndAlso FtpFiles.Count > 1 AndAlso BytesTotal > 0 Then
        ' The bar advances before the upload, so it shows the bytes of the current file as already
        ' sent.
        BytesCurrent += FtpFile.Size
        UpdateProgress(True, BytesCurrent, BytesTotal, FtpFile.LocalFi.Name)
      End If

      Dim SFtpConnectInfo As StructFtpConnectInfo = FtpConnectInfoGet(FtpFile.ConnectTo)
      Dim RequestUri As String = SFtpConnectInfo.Ftpname & FtpFile.RemoteRoute & "/" & FtpFile.RemoteFilename

      Try

        Dim UploadRequest As FtpWebRequest = DirectCast(WebRequest.Create(RequestUri), FtpWebRequest)
        UploadRequest.Credentials = New NetworkCredential(SFtpConnectInfo.Username, SFtpConnectInfo.Password)
        UploadRequest.Method = "STOR"
        UploadRequest.UsePassive = True
        UploadRequest.UseBinary = True
        UploadRequest.KeepAlive = False
        Dim FileContents As Byte() = File.ReadAllBytes(FtpFile.LocalFi.FullName)
        UploadRequest.ContentLength = FileContents.Length
        Using RequestStream As Stream = UploadRequest.GetRequestStream
          RequestStream.Write(FileContents, 0, FileContents.Length)
          RequestStream.Close()
        End Using
        FtpFile.Success = True
        FtpFiles(Index) = FtpFile
        ' The local file is removed only after the stream closed without error. If Delete throws,
        ' the entry is already marked Success but the overall result becomes False.
        If DeleteAfterUpload Then FtpFile.LocalFi.Delete()

      Catch ex As Exception
        ErrorMessage = ex.Message
        Success = False
      End Try
    Next

    If Subject <> "" Then
      Dim MsgUpload As String = "Upload "
      If FtpFiles.Count > 1 Then MsgUpload &= FtpFiles.Count.ToString & " "
      MsgUpload &= Subject & " - "
      If Success Then
        UpdateMessage(True, MsgUpload & "SUCCESS", False)
      Else
        UpdateMessage(True, MsgUpload & "FAILURE", False)
      End If
      UpdateProgress(True, 0, 0, "")
    End If

    Return Success
  End Function

  ''' <summary>
  ''' Sets static ServicePointManager options, restricting the protocol to TLS 1.2, then GETs the
  ''' URL; only a 200 counts as existing. Task.Run sends from a thread-pool thread before blocking.
  ''' Network exceptions are not caught.
  ''' </summary>
  Public Function FtpUrlExists(Url As String) As Boolean
    Dim Success As Boolean

    ServicePointManager.Expect100Continue = True
    ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls12
    Dim requestMessage As New HttpRequestMessage(HttpMethod.Get, Url)
    Dim responseMessage As HttpResponseMessage = Task.Run(Function() Client.SendAsync(requestMessage)).Result
    If responseMessage.StatusCode = HttpStatusCode.OK Then Success = True

    Return Success
  End Function

  ''' <summary>
  ''' Shows FtpResult as a message box. NoManifest shares the generic connection-error text here,
  ''' and UpToDate is worded differently for the update program or a question fetch.
  ''' </summary>
  Public Sub FtpVersionCheckResultDescrip(GetQuestions As Boolean)
    Dim Msg As String = String.Empty
    Select Case FtpResult
      Case EnumFtpResult.Connecting
        Msg = "Connecting To the internet To see If any files need To be updated."
      Case EnumFtpResult.NotConnected
        Msg = "This computer Is Not connected To the internet, Or access Is being blocked."
      Case EnumFtpResult.InternetError, EnumFtpResult.NoManifest
        Msg = "Error connecting To the internet To check file status."
      Case EnumFtpResult.FolderDoesNotExist
        Msg = "Update information Not found. This product's support period might have expired."
      Case EnumFtpResult.NeedsUpdating
        Msg = "One or more of your files need to be updated. Close this program and run Update Manager to fix this problem."
      Case EnumFtpResult.UpToDate
        If ProgInfo.Id = EnumProgId.UpdateManager Or GetQuestions Then
          Msg = "No new files available for download."
        Else
          Msg = "All files are up to date!"
        End If
    End Select
    MessageBox.Show(Msg, ProgTitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
  End Sub

  ''' <summary>
  ''' Sets the status icon and status text for a given result. Unlike the message box, NoManifest
  ''' gets its own text here. A result without a Case leaves the image unchanged and sends an empty
  ''' status.
  ''' </summary>
  Public Sub FtpVersionCheckTssbImage(ByRef ToolStripSplitButtonTemp As ToolStripSplitButton, Result As EnumFtpResult)
    With ToolStripSplitButtonTemp
      Dim Status As String = String.Empty
      Select Case Result
        Case EnumFtpResult.NoManifest
          .Image = My.Resources.UpdateError
          Status = "No manifest found"
        Case EnumFtpResult.Connecting
          .Image = My.Resources.UpdateChecking
          Status = "Checking for updates..."
        Case EnumFtpResult.FolderDoesNotExist
          .Image = My.Resources.UpdateError
          Status = "This version of " & ProgTitle() & " is no longer supported."
        Case EnumFtpResult.NotConnected, EnumFtpResult.InternetError
          .Image = My.Resources.UpdateError
          Status = "Connection Error"
        Case EnumFtpResult.NeedsUpdating
          .Image = My.Resources.UpdateOutdated
          Status = ProgTitle() & " needs updating (click icon at left for details)"
        Case EnumFtpResult.UpToDate
          .Image = My.Resources.UpdateOk
          Status = ProgTitle() & " is up to date"
      End Select
      UpdateMessage(True, Status, False)
    End With
  End Sub

#Region "Classes"

  ''' <summary>
  ''' Non-generic comparer used by Array.Sort on StructFtpManifestFile arrays. Alpha compares
  ''' Filename with String.CompareTo, which is culture-sensitive; any other order returns 0 for
  ''' every pair.
  ''' </summary>
  Friend Class IComparerFtpManifestFileSort
    Implements IComparer

    Private SortOrder As EnumSortOrder

    Sub New(InSortOrder As EnumSortOrder)
      SortOrder = InSortOrder
    End Sub

    Private Overloads Function Compare(InX As Object, InY As Object) As Integer Implements IComparer.Compare
      Dim Result As Integer
      ' Both arguments are unboxed to the structure, so the array must contain only
      ' StructFtpManifestFile values.
      Dim X As StructFtpManifestFile = InX
      Dim Y As StructFtpManifestFile = InY
      Select Case SortOrder
        Case EnumSortOrder.Alpha
          Result = X.Filename.CompareTo(Y.Filename)
      End Select
      Return Result
    End Function

  End Class

#End Region

#Region "Enums"

  ''' <summary>
  ''' Custom is the zero value, so a new StructFtpFile has ConnectTo = Custom, which FtpDownload
  ''' answers from CustomUrl.
  ''' </summary>
  Public Enum EnumFtpConnectTo
    Custom
    BrideRexCom
    BrideRexNet
    AlteViaOrg
    BrideRexComEmail
    BrideRexNetEmail
    AlteViaOrgEmail
    App
    QuestionPro
    Reports
  End Enum

  ''' <summary>
  ''' NoManifest is the zero value, so FtpResult holds it until a check sets something else.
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

#End Region

#Region "Structures"

  ''' <summary>
  ''' Hostname is used for HTTP reads and downloads, Ftpname for every FTP command; both are joined
  ''' directly with a route.
  ''' </summary>
  Public Structure StructFtpConnectInfo
    Dim ConnectTo As EnumFtpConnectTo
    Dim Hostname As String
    Dim Ftpname As String
    Dim Username As String
    Dim Password As String
  End Structure

  ''' <summary>
  ''' One remote entry as it moves through listing, filtering, comparison and transfer.
  ''' FtpFilterFiles fills RemoteFilenameEdit and RemoteVersion, and FtpUpdatesFindFilesGet fills
  ''' LocalFi and LocalVersion. The transfer methods set Success per entry.
  ''' </summary>
  Public Structure StructFtpFile
    Dim ConnectTo As EnumFtpConnectTo
    Dim RemoteRoute As String
    Dim RemoteFilename As String
    ''' <summary>
    ''' Remote name without a numeric trailing extension; this is what manifest names and local
    ''' filenames are matched against.
    ''' </summary>
    Dim RemoteFilenameEdit As String
    Dim RemoteVersion As Integer
    Dim CustomUrl As String
    Dim IsDirectory As Boolean
    Dim Size As Long
    Dim DateTime As Date
    Dim Universal As Boolean
    Dim Author As String
    Dim Questions As Integer
    Dim LocalFilename As String
    Dim LocalVersion As Integer
    Dim LocalFi As FileInfo
    Dim Success As Boolean
    Dim ErrorMessage As String
    Dim ListviewIndex As Integer
    Dim Delete As Boolean
  End Structure

  ''' <summary>
  ''' ProgIds and Orgcodes hold "~"-delimited lists such as "~A~B~", matched by searching for
  ''' "~value~".
  ''' </summary>
  Public Structure StructFtpManifestFile
    Dim Filename As String
    Dim ProgIds As String
    Dim Orgcodes As String
  End Structure

#End Region

End Module
