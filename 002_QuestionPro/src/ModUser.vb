Imports System.Data.SQLite
Imports System.IO
Imports System.Reflection.Emit
Imports System.Security.Principal
Imports System.Text.RegularExpressions

''' <summary>
''' Holds the current user's validation state and the registration data import. UserCheck decides
''' whether the program runs validated, in demo mode or not at all. The registration functions
''' download a CSV, parse and sort it, then rebuild a SQLite database from it.
''' </summary>
Module ModUser

    ''' <summary>
    ''' Shared state for the whole module. UserCheck fills it, UserValidateRemote uploads its Email,
    ''' Name and Group, and UserRegUpdate compares its Email and writes its Status.
    ''' </summary>
    Public UserCurrent As StructUser
    ''' <summary>
    ''' Set only by UserCheck; UserValidateRemote and UserValidateCode rebuild the same
    ''' "/Users/&lt;SeasonAndSub&gt;" path locally instead of reading this field.
    ''' </summary>
    Public UserRemoteDir As String

    ''' <summary>
    ''' ChangeFlag True skips the saved record, so UserCurrent starts blank with ValCode Nothing,
    ''' which VB treats as equal to "", and with Validated False. Whenever the organisation uses
    ''' codes, the form is then shown. After the dialog, the outcome is judged only from
    ''' UserCurrent.Validated.
    ''' </summary>
    Public Sub UserCheck(Frm As Form, ChangeFlag As Boolean)

        UserRemoteDir = "/Users/" & ModInfo.SeasonAndSub

        ' Resets all fields so that values from an earlier call, such as one made through
        ' UserCodeChange, never carry over.
        UserCurrent = New StructUser

        ' UserDbRead returns a blank user unless the saved record was made on this computer; in
        ' that case Validated is already True.
        If Not ChangeFlag Then UserCurrent = UserDbRead()

        ' True for the listed organisations, and for AG only while no "<ProgId>.user" file exists;
        ' every other case takes the dummy-user branch below.
        If UserCheckWithCode() Then

            ' Check whether we are connected to the Internet.

            Dim Online As Boolean
            ' Ping throws when there is no network or name resolution; the exception is swallowed,
            ' so Online stays False and the offline path is taken.
            Try
                Online = My.Computer.Network.Ping("vendor.example")
            Catch ex As Exception
            End Try

            ' If validation code is not blank...

            If Not UserCurrent.ValCode = "" Then

                ' An online check can revoke a saved validation: Validated is overwritten in both
                ' outcomes, so a code that is no longer on the server turns a saved True into
                ' False.
                If Online Then

                    ' If Internet connected, check whether validation code is still valid online.

                    Dim RemoteFilename = UserValidateCode(UserCurrent.ValCode)

                    ' The returned string is an email address, not a file name. It is only tested
                    ' for emptiness: UserValidateCode returns "" only when no matching remote file
                    ' exists.
                    If Not RemoteFilename = "" Then
                        UserCurrent.Validated = True
                    Else
                        UserCurrent.Validated = False
                    End If

                Else

                    ' Offline, Validated keeps the value that UserDbRead produced.
                    If UserCurrent.Validated Then
                    End If

                End If
            End If

            ' If we are not validated...

            If Not UserCurrent.Validated Then

                ' Flags to determine the action we take.

                Dim Mandatory As Boolean

                ' Only these two programs refuse to run unvalidated; every other program falls
                ' back to demo mode below.
                Select Case ProgInfo.Id
                    Case EnumProgId.QuestionWriter, EnumProgId.ScoreMaster
                        Mandatory = True
                End Select

                Dim ShowForm As Boolean

                ' Free builds always get the form, with no prompt, whether or not the user wants
                ' to enter a code.
                If UserCheckFree() Then

                    ' If we are a free version, show the form.

                    ShowForm = True

                Else

                    If ChangeFlag Then

                        ' If the form was intentionally opened in "change" mode, always show the form.

                        ShowForm = True

                    Else

                        ' If not previously validated, ask if user wants to enter code.

                        Dim Msg As String

                        If Mandatory Then

                            Msg = "You must enter a valication code to validate this software."

                        Else

                            Msg =
                                "Until validated, this software is limited to 1 chapter and some features will be unavailable altogether." & vbCrLf & vbCrLf &
                                "You should receive an email with your validation code within 1-2 business days after purchase. If you have not received it after that time, please email " & "support@vendor.example" & " and we will he happy to look into it." & vbCrLf & vbCrLf &
                                "PLEASE REMEMBER TO CHECK YOUR SPAM FOLDER."

                        End If

                        ' Button2 (No) is the default, so pressing Enter declines. In that case
                        ' the form is skipped and the user drops straight to demo mode, or the
                        ' program ends if validation is mandatory.
                        If MessageBox.Show(
                           Msg & vbCrLf & vbCrLf &
                           "Do you want to enter your validation code now?",
                        ModCommon.ProgTitle(), MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = DialogResult.Yes _
                        Then

                            ShowForm = True

                        End If

                    End If

                End If

                ' The form is shown modally and disposed afterwards, so a Form instance cannot be
                ' passed to UserCheck twice.
                If ShowForm Then
                    With Frm
                        .ShowDialog()
                        .Dispose()
                    End With
                End If

                ' Deal with result of validation.

                If Not UserCurrent.Validated Then
                    ' End terminates the process at once, with no further cleanup in this method.
                    If Mandatory Then
                        End
                    Else
                        DemoMode = True
                    End If
                End If

            End If

            ' Connected to Internet and user is validated - Validate remote code file to avoid expired validation.

            If Online And UserCurrent.Validated Then

                ' This re-uploads the file named by the saved RemoteFilename. UserValidateRemote
                ' swallows any exception, so an upload failure never changes the validation
                ' result.
                UserValidateRemote(UserCurrent.RemoteFilename)

            End If

        Else ' UserCheckWithCode() = False

            ' Create a dummy UserCurrent.

            Dim user As WindowsIdentity = WindowsIdentity.GetCurrent()

            Dim windowsUser As String = user.Name

            windowsUser = windowsUser.Replace("\", "--")
            windowsUser = windowsUser.Replace("/", "--")

            ' Level 1 matters because UserMap reads Email and ComputerId from a file name only
            ' when the level is above 0.
            With UserCurrent
                .ValCode = "AUTO"
                .ProgCode = ProgIdToCode(ProgInfo.Id).ToLower
                .Email = windowsUser
                .ComputerId = ComputerId
                .Level = 1
                .Validated = True
            End With

            ' Layout: prefix, then ValCode~ProgCode~Level~Email~ComputerId.txt. For UserMap to
            ' read this back, the prefix must supply Parts(0), an underscore-separated tag whose
            ' second piece is the orgcode, followed by the "~" separator.
            Dim RemoteFilename = FtpStartsWithSeasonAndOrgcode() & UserCurrent.ValCode & "~" & UserCurrent.ProgCode & "~" & UserCurrent.Level.ToString & "~" & UserCurrent.Email & "~" & UserCurrent.ComputerId & ".txt"

            UserValidateRemote(RemoteFilename)

        End If

        ' Set user specific stuff.

        If UserCurrent.Validated Then
            ' User-specific setup runs only for a validated user, keyed by the validation code
            ' ("AUTO" on the dummy path).
            ModCommon.UserSet(UserCurrent.ValCode)
        End If

    End Sub

    ''' <summary>
    ''' Passes only organisation BBB or SBC combined with QuestionPro through its two filters. Exit
    ''' Function, and reaching End Function, both return the Boolean default False.
    ''' </summary>
    Public Function UserCheckWithReg() As Boolean

        Select Case ModInfo.Orgcodex
            Case EnumOrgcodex.BBB, EnumOrgcodex.SBC
            Case Else
                Exit Function
        End Select

        Select Case ProgInfo.Id
            Case EnumProgId.QuestionPro

            Case Else
                Exit Function
        End Select

    End Function

    ''' <summary>
    ''' Without a Return, any organisation not handled below falls out with the default False.
    ''' </summary>
    Public Function UserCheckWithCode() As Boolean

        Select Case ModInfo.Orgcodex
            Case EnumOrgcodex.BBT, EnumOrgcodex.BBB, EnumOrgcodex.AACS, EnumOrgcodex.MACSA, EnumOrgcodex.OVBQ, EnumOrgcodex.BQF, EnumOrgcodex.FM, EnumOrgcodex.CMA, EnumOrgcodex.NAZ
                Return True

            Case EnumOrgcodex.AG
                ' Enum ToString gives the member name, so for QuestionPro this looks for
                ' "QuestionPro.user" under PathProgFiles.
                Dim FiUser As New FileInfo(PathProgFiles & "\" & ProgInfo.Id.ToString & ".user")
                If Not FiUser.Exists Then
                    Return True
                End If

        End Select

    End Function

    ''' <summary>
    ''' Returns True only when both filters pass: organisation SBC, BQF, BBT or NAZ, and program
    ''' QuestionPro.
    ''' </summary>
    Public Function UserCheckFree() As Boolean

        Select Case ModInfo.Orgcodex
            Case EnumOrgcodex.SBC, EnumOrgcodex.BQF, EnumOrgcodex.BBT, EnumOrgcodex.NAZ

            Case Else
                Exit Function
        End Select

        Select Case ProgInfo.Id
            Case EnumProgId.QuestionPro

            Case Else
                Exit Function
        End Select

        Return True

    End Function

    ''' <summary>
    ''' Parses a remote validation file name into a StructUser. For example,
    ''' "T_ORG~CODE1~quespro~1~a--b~PC7.txt" gives Orgcode "ORG", ValCode "CODE1", ProgCode
    ''' "quespro", Level 1, Email "a--b" and ComputerId "PC7". The name needs at least four "~"
    ''' parts and an underscore in the tag, or the indexing throws.
    ''' </summary>
    Public Function UserMap(Arg As String) As StructUser
        Dim User As New StructUser

        Dim Temp As Object = Arg.Replace(".txt", "")
        Dim Parts As String() = Temp.Split("~")

        Dim Tag = Parts(0)
        Dim TagParts = Tag.Split("_")

        Dim ProgCode = Parts(2)

        ' -1 marks "no program matched" when ProgCode equals none of the codes below.
        Dim UserProgId = CType(-1, EnumProgId)

        ' The code compared for each program is its lower-cased enum name, except that three
        ' programs use the short codes given here. ProgCode must already be lower case to match.
        For Each ProgId As EnumProgId In [Enum].GetValues(GetType(EnumProgId))
            Dim Code = ProgId.ToString
            If ProgId = EnumProgId.QuestionPro Then
                Code = "quespro"
            ElseIf ProgId = EnumProgId.QuestionWriter Then
                Code = "queswriter"
            ElseIf ProgId = EnumProgId.ReferencePro Then
                Code = "refpro"
            End If
            If Code.ToLower = ProgCode Then
                UserProgId = ProgId
                Exit For
            End If
        Next

        With User
            .RemoteFilename = Arg
            .Orgcode = TagParts(1)
            .Orgcodex = OrgcodeOrgcodex(.Orgcode)
            .ValCode = Parts(1)
            .ProgCode = ProgCode
            .ProgId = UserProgId
            ' Val reads only a leading number, so a non-numeric level field becomes 0, and Email
            ' and ComputerId are then left empty.
            .Level = CInt(Val(Parts(3)))
            .Email = ""
            .ComputerId = ""
            If .Level > 0 Then
                .Email = Parts(4)
                .ComputerId = Parts(5)
            End If
            ' For example, Tag "T_ORG", Orgcodex 3 and ValCode "CODE1" give "T_ORG~03~CODE1". The
            ' two-digit padding keeps the string sort in numeric order for values up to 99.
            .SortTag = Tag & "~" & Val(.Orgcodex).ToString("00") & "~" & .ValCode
        End With

        Return User

    End Function

    ''' <summary>
    ''' The file's name carries the code, level, email and computer ID, while its body holds Email,
    ''' Name and Group from UserCurrent, one per line. The file is written to PathAppDataTemp first,
    ''' because FtpUpload takes a FileInfo.
    ''' </summary>
    Public Sub UserValidateRemote(Filename As String)

        ' Attempts to place an ftp file into the remote directory.

        Try

            Dim RemoteLines As New List(Of String)
            RemoteLines.Add(UserCurrent.Email)
            RemoteLines.Add(UserCurrent.Name)
            RemoteLines.Add(UserCurrent.Group)
            Dim fi As New FileInfo(PathAppDataTemp & "\" & Filename)

            FileWriteAllText(fi.FullName, Join(RemoteLines.ToArray, vbCrLf), False)

            Dim RemoteDir = "/Users/" & ModInfo.SeasonAndSub

            FtpUpload(EnumFtpConnectTo.QuestionPro, fi, RemoteDir, fi.Name, True)

        Catch ex As Exception

            ' Any failure, local write or FTP alike, is silently ignored; callers get no signal
            ' either way.
            Exit Sub

        End Try

    End Sub

    ''' <summary>
    ''' Looks for an unclaimed purchase record: the "0*" pattern matches only files whose level
    ''' field starts with 0. It returns the first match's email, a fixed support address if that
    ''' email is empty, or "" after a message when nothing matches. The wait cursor brackets the
    ''' remote listing.
    ''' </summary>
    Public Function UserValidateCode(ValCode As String) As String

        Dim Email As String = String.Empty

        UpdateCursor(True, Cursors.WaitCursor)

        Dim RemoteDir = "/Users/" & ModInfo.SeasonAndSub
        Dim MatchFile = FtpStartsWithSeasonAndOrgcode() & ValCode & "~" & ProgIdToCode(ProgInfo.Id).ToLower & "~" & "0*.txt"
        Dim RemoteFiles = FtpDirFiles(EnumFtpConnectTo.QuestionPro, RemoteDir, MatchFile, False)

        ' A Nothing result and an empty list are both treated as "not found".
        If RemoteFiles IsNot Nothing AndAlso RemoteFiles.Count > 0 Then

            ' Only the first match is used. A level-0 file gets an empty Email from UserMap and so
            ' falls back to the support address; either way the result is non-empty, which is all
            ' UserCheck tests.
            Dim User = UserMap(RemoteFiles(0).RemoteFilename)

            If User.Email = "" Then
                Email = "support@vendor.example"
            Else
                Email = User.Email
            End If

        Else

            MessageBox.Show(Join(New String() {
                     "Validation code not found.", vbCrLf, vbCrLf,
                     "Contact technical support if you think you are receiving this message in error."
                     }, ""),
            ModCommon.ProgTitle(), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)

        End If

        UpdateCursor(True, Cursors.Default)

        Return Email

    End Function

    ''' <summary>
    ''' Within this module only RegValidated and RegPending are ever assigned, by UserRegUpdate.
    ''' </summary>
    Public Enum EnumUserValidateStatus
        NoInternetConnection
        NoCodeEntered
        ValidationFolderMissing
        ValCodeBanned
        ValCodeNotFound
        ComputerBanned
        AlreadyValidated
        PurchasedButNotValidated
        ValCodeGood
        RegPending
        RegValidated
    End Enum

    Public Structure StructUser
        Dim RemoteRoute As String ' eg "/Validate" or "/Validate/Archive
        Dim RemoteFilename As String
        Dim Orgcode As String
        Dim Orgcodex As EnumOrgcodex
        Dim ValCode As String
        Dim ProgCode As String
        Dim ProgId As EnumProgId
        Dim Level As Integer '0=purchased but not validated, 1=purchaser level, 2=sharing leve
        Dim PurchaserEmail As String
        Dim Name As String
        Dim Group As String
        Dim Email As String
        Dim ComputerId As String
        ''' <summary>
        ''' Persisted by UserDbSave. UserDbRead forces it True when the saved ComputerId matches
        ''' this computer, and UserCheck may overwrite it after an online check.
        ''' </summary>
        Dim Validated As Boolean
        Dim Expired As Boolean
        Dim Index As Integer
        ''' <summary>
        ''' Built by UserMap from Tag, the padded Orgcodex and ValCode.
        ''' </summary>
        Dim SortTag As String
        Dim Status As EnumUserValidateStatus
    End Structure

    ''' <summary>
    ''' Downloads the non-alert registration CSV to the file named by UserRegGetFi(False). A
    ''' progress form is shown modelessly and refreshed so it paints before the blocking download,
    ''' then closed once the download returns.
    ''' </summary>
    Public Function UserRegDownloadCsv(IncludeAlerts As Boolean, ShowMessages As Boolean) As Boolean

        ' Ftp download registration csv to Application.Data.

        ModCommon.UpdateCursor(True, Cursors.WaitCursor)

        Dim Success As Boolean

        Dim Frm As New FrmProgress
        With Frm
            .PublicMessage = EnumMessage.Syncing
            .Show()
            .Refresh()
        End With

        Dim RemoteFis As New List(Of ModFtp.StructFtpFile)
        Dim RemoteFi As New ModFtp.StructFtpFile

        RemoteFi.ConnectTo = EnumFtpConnectTo.Custom
        RemoteFi.CustomUrl = UserRegGetUrl(False)
        RemoteFi.LocalFi = UserRegGetFi(False)

        RemoteFis.Add(RemoteFi)

        Success = FtpDownload(RemoteFis, "")

        UpdateCursor(True, Cursors.Default)
        Frm.Close()
        Frm.Dispose()

        If ShowMessages Then
            ' Select Case True runs only the first case that holds. On success nothing is shown.
            ' On failure, an information message appears when the registration database already
            ' exists, otherwise a warning.
            Select Case True
                Case Success

                Case Not Success And FiRegistrationInfo.Exists
                    MessageBox.Show(
                        Join(New String() {
                            "Error syncing to registration data.",
                            "Using previously synced data."}, " "),
                    ModCommon.ProgTitle(), MessageBoxButtons.OK, MessageBoxIcon.Information)

                Case Not FiRegistrationInfo.Exists
                    MessageBox.Show(
                        Join(New String() {
                            "Cannot sync to registration data.",
                            "You must have an internet connection in order to sync."}, " "),
                    ModCommon.ProgTitle(), MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End Select
        End If

        Return Success

    End Function

    ''' <summary>
    ''' The CSV reader fills only Div, the group fields and the player GUID, names and grade.
    ''' GroupKey, PlayerKey, PlayerName and PlayerCount stay at their defaults here.
    ''' </summary>
    Public Structure StructRegInfo
        Public Div As EnumDiv
        Public GroupKey As Integer
        Public GroupGuid As Guid
        Public GroupState As String
        Public GroupCity As String
        Public GroupName As String
        Public GroupNickname As String
        Public GroupEmail As String
        Public PlayerKey As Integer
        Public PlayerGuid As Guid
        Public PlayerName As String
        Public PlayerLastName As String
        Public PlayerFirstName As String
        Public PlayerGrade As Integer
        Public PlayerCount As Integer
    End Structure

    ''' <summary>
    ''' The first row supplies column titles, so columns are matched by name, their order otherwise
    ''' does not matter, and unknown columns are ignored. Any exception, such as a bad GUID, stops
    ''' parsing, but the rows already parsed are still sorted and returned. Outside AdminMode the
    ''' CSV is deleted afterwards, even after a failure.
    ''' </summary>
    Public Function UserRegDownloadReadInfosFromCsv(Fi As FileInfo) As List(Of StructRegInfo)

        Dim ListNew As New List(Of StructRegInfo)

        Try
            Dim RowsList = FileReadCSV(Fi.FullName, False)

            Dim Titles = RowsList(0)

            For RowPos As Integer = 1 To RowsList.Count - 1
                ' The position is the count of rows parsed so far, and the total includes the
                ' title row, so the bar ends one short of full.
                UpdateProgress(True, ListNew.Count, RowsList.Count)

                Dim Info As New StructRegInfo

                Dim Vals = RowsList.Item(RowPos)

                ' A data row longer than the title row throws at Titles(FieldPos), which ends the
                ' whole import through the outer Catch.
                For FieldPos = 0 To Vals.Length - 1

                    Dim FieldName = Titles(FieldPos)

                    Select Case FieldName
                        Case "Division"
                            ' Any division text other than these two leaves Div at the enum's
                            ' default value.
                            Select Case Vals(FieldPos)
                                Case "Teen"
                                    Info.Div = EnumDiv.Teen
                                Case "Beginner"
                                    Info.Div = EnumDiv.Beginner
                            End Select
                        Case "Group GUID"
                            Info.GroupGuid = New Guid(Vals(FieldPos))
                        Case "Group"
                            Info.GroupName = Vals(FieldPos)
                            ' Dots are stripped, so "St. Mark" becomes "St Mark".
                            Info.GroupName = Info.GroupName.Replace(".", "").Trim
                        Case "Group Nickname"
                            Info.GroupNickname = Vals(FieldPos)
                            Info.GroupNickname = Info.GroupNickname.Replace("...", "").Trim
                            Info.GroupNickname = Info.GroupNickname.Replace(".", "").Trim
                        Case "Group City"
                            Info.GroupCity = Vals(FieldPos)
                            ' The city acts as a fallback only when the "Group Nickname" column
                            ' comes before "Group City"; a later nickname column overwrites it,
                            ' even with an empty value.
                            If Info.GroupNickname = "" Then
                                Info.GroupNickname = Info.GroupCity
                            End If
                        Case "Group State"
                            Info.GroupState = Vals(FieldPos)
                            ' Reads GroupName, so this relies on the "Group" column preceding
                            ' "Group State" in the file.
                            If Info.GroupName.Contains("Tanzania") Then
                                Info.GroupState = "TZ"
                            End If
                        Case "Group Head Coach (Owner) Email"
                            Info.GroupEmail = Vals(FieldPos)
                        Case "Player GUID"
                            Info.PlayerGuid = New Guid(Vals(FieldPos))
                        Case "Last Name"
                            Info.PlayerLastName = Vals(FieldPos)
                        Case "First Name"
                            Info.PlayerFirstName = Vals(FieldPos)
                        Case "Grade"
                            ' Val turns a blank or non-numeric grade into 0.
                            Info.PlayerGrade = CInt(Val(Vals(FieldPos)))
                    End Select
                Next

                ' The limit is applied after all columns are read, so a nickname taken from the
                ' city is limited too.
                Info.GroupNickname = StringLengthLimit(Info.GroupNickname, 17)

                ListNew.Add(Info)
            Next

            UpdateProgress(True, 0, 0)

        Catch ex As Exception

        End Try

        Dim List As New List(Of StructRegInfo)

        If ListNew.Count > 0 Then

            Dim Sorted() = ListNew.ToArray
            ' The sort puts rows with the same Div and GroupName next to each other;
            ' UserRegInfosToDb depends on that to emit one group row per run.
            Array.Sort(Sorted, New IComparerSortRegInfos)
            List.AddRange(Sorted)

        End If

        If Not AdminMode Then Fi.Delete()

        Return List

    End Function

    ''' <summary>
    ''' Orders records by division, state, group name, nickname, last name, then first name. Records
    ''' equal on all six keys fall through and return the Integer default 0.
    ''' </summary>
    Public Class IComparerSortRegInfos
        Implements IComparer

        Private Function Compare(InX As Object, InY As Object) As Integer Implements IComparer.Compare

            Dim X As StructRegInfo = DirectCast(InX, StructRegInfo)
            Dim Y As StructRegInfo = DirectCast(InY, StructRegInfo)

            Select Case True
                Case X.Div <> Y.Div
                    Return X.Div.CompareTo(Y.Div)

                Case X.GroupState <> Y.GroupState
                    Return X.GroupState.CompareTo(Y.GroupState)

                Case X.GroupName <> Y.GroupName
                    Return X.GroupName.CompareTo(Y.GroupName)

                Case X.GroupNickname <> Y.GroupNickname
                    Return X.GroupNickname.CompareTo(Y.GroupNickname)

                Case X.PlayerLastName <> Y.PlayerLastName
                    Return X.PlayerLastName.CompareTo(Y.PlayerLastName)

                Case X.PlayerFirstName <> Y.PlayerFirstName
                    Return X.PlayerFirstName.CompareTo(Y.PlayerFirstName)

            End Select

        End Function

    End Class

    ''' <summary>
    ''' The season comes from the first space-delimited word of FiRegistrationInfo.Name, so that
    ''' name must contain a space or Substring throws. For example, the word "7fall" gives Val 7 and
    ''' "7%20FALL", where %20 is an encoded space; any word without "fall" gives SPRING.
    ''' </summary>
    Public Function UserRegGetUrl(Alert As Boolean) As String

        Dim Url As String = "https://account.registry.example/api/API_KEY_PLACEHOLDER/players/"

        If Alert Then
            Url = Url & "alerts"
        Else
            Url = Url & "scoremaster"
        End If

        Dim SeasonName = FiRegistrationInfo.Name.Substring(0, FiRegistrationInfo.Name.IndexOf(" "))
        Dim Season = Val(SeasonName).ToString & "%20"

        If SeasonName.ToLower.Contains("fall") Then
            Season = Season & "FALL"
        Else
            Season = Season & "SPRING"
        End If

        Url = Url & "?season=" & Season

        Return Url

    End Function

    ''' <summary>
    ''' Derives a sibling CSV from the same first word. For example, "7fall" in that folder gives
    ''' "7fall Registration.csv", or "7fall Alerts.csv" when Alert is True.
    ''' </summary>
    Public Function UserRegGetFi(Alert As Boolean) As FileInfo

        Dim SeasonName = FiRegistrationInfo.Name.Substring(0, FiRegistrationInfo.Name.IndexOf(" "))

        Dim Fi As FileInfo

        If Alert Then
            Fi = New FileInfo(FiRegistrationInfo.DirectoryName & "\" & SeasonName & " Alerts.csv")
        Else
            Fi = New FileInfo(FiRegistrationInfo.DirectoryName & "\" & SeasonName & " Registration.csv")
        End If

        Return Fi

    End Function

    ''' <summary>
    ''' Reads the downloaded CSV, deleting it unless in AdminMode, and rebuilds the registration
    ''' database from every row. It then keeps the rows whose group email matches the current user's
    ''' email, ignoring case. An empty import leaves the database untouched and sets the status to
    ''' RegPending.
    ''' </summary>
    Public Function UserRegUpdate() As List(Of StructRegInfo)

        ' Reads user-specific registration entries.

        Dim People As New List(Of StructRegInfo)

        Dim Fi As FileInfo = UserRegGetFi(False)

        Dim RegistrationsAll = UserRegDownloadReadInfosFromCsv(Fi)

        If RegistrationsAll.Count > 0 Then

            ' Always transfer to the database.

            UserRegInfosToDb(RegistrationsAll)

            ' If this email address is in the list and at least two names are listed,
            ' then we are validated.

            For Each Registration In RegistrationsAll
                If Registration.GroupEmail.ToLower = UserCurrent.Email.ToLower Then
                    People.Add(Registration)
                End If
            Next
        End If

        ' Two or more matching rows mean RegValidated; zero or one means RegPending.
        If People.Count >= 2 Then
            UserCurrent.Status = EnumUserValidateStatus.RegValidated
        Else
            UserCurrent.Status = EnumUserValidateStatus.RegPending
        End If

        Return People

    End Function

    ''' <summary>
    ''' Stores one user per program in "User_&lt;ProgCode&gt;" under PathAppData. UserDbRead builds
    ''' the name from ProgIdToCode(ProgInfo.Id), so it finds this file only when ProgCode yields the
    ''' same name. Init is passed through to SQLiteParm, and forced True when the file was just
    ''' created.
    ''' </summary>
    Public Sub UserDbSave(User As StructUser, Optional Init As Boolean = False)

        Dim fi As New IO.FileInfo(PathAppData & "\" & "User_" & User.ProgCode & ExtWithDot(EnumExt.datadb))

        If Not fi.Exists Then
            Dim sql As New List(Of String)
            ' The UserComputerName column stores ComputerId.
            sql.Add("CREATE TABLE User (UserValCode TEXT NULL, UserProgCode TEXT NULL, UserEmail TEXT NULL, UserComputerName TEXT NULL, UserName TEXT NULL, UserGroup TEXT NULL, UserPurchaserEmail TEXT NULL, UserRemoteFile TEXT NULL, UserValidated INTEGER, UserExpired INTEGER )")
            ModSql.SQLiteCreate("", fi.FullName, EnumExt.datadb)
            ModSql.SQLiteCmd(fi.FullName, sql)
            Init = True
        End If

        Dim Conn = ModSql.SQLiteConn(fi.FullName)
        ' The single write is wrapped in a transaction, committed before the connection is closed.
        ModSql.SQLiteCmdBegin(Conn)
        Dim Parm = ModSql.SQLiteParm(Conn, "User", {"UserValCode", "UserProgCode", "UserEmail", "UserComputerName", "UserName", "UserGroup", "UserPurchaserEmail", "UserRemoteFile", "UserValidated", "UserExpired"}, , Init)
        With Parm
            .Parameters("@UserValCode").Value = User.ValCode
            .Parameters("@UserProgCode").Value = User.ProgCode
            .Parameters("@UserEmail").Value = User.Email
            .Parameters("@UserComputerName").Value = User.ComputerId
            .Parameters("@UserName").Value = User.Name
            .Parameters("@UserGroup").Value = User.Group
            .Parameters("@UserPurchaserEmail").Value = User.PurchaserEmail
            .Parameters("@UserRemoteFile").Value = User.RemoteFilename
            ' Booleans go into INTEGER columns; UserDbRead reads them back with SqlGetValueInt.
            .Parameters("@UserValidated").Value = User.Validated
            .Parameters("@UserExpired").Value = User.Expired
            .ExecuteNonQuery()
            .Dispose()
        End With
        ModSql.SQLiteCmdCommit(Conn)
        Conn.Close()
        Conn.Dispose()

    End Sub

    ''' <summary>
    ''' Only the first row of the User table is read. It is adopted only if its ComputerId equals
    ''' this computer's, and then Validated is forced True whatever was stored; otherwise a blank
    ''' user with ValCode "" is returned.
    ''' </summary>
    Public Function UserDbRead() As StructUser

        Dim User As New StructUser
        User.ValCode = ""

        Dim fi As New FileInfo(PathAppData & "\" & "User_" & ProgIdToCode(ProgInfo.Id) & ExtWithDot(EnumExt.datadb))
        If fi.Exists Then

            SQLiteDbControlCheck("", "", fi.FullName, False, True, True, Nothing, "", "")

            Dim Conn As SQLiteConnection = ModSql.SQLiteConn(fi.FullName)
            Dim DR As SQLiteDataReader = ModSql.SQLiteDr(Conn, "SELECT * FROM User")
            DR.Read()
            Dim Temp As New StructUser
            With Temp
                .ValCode = ModSql.SqlGetValueStr(DR, "UserValCode")
                .ProgCode = ModSql.SqlGetValueStr(DR, "UserProgCode")
                .Email = ModSql.SqlGetValueStr(DR, "UserEmail")
                .ComputerId = ModSql.SqlGetValueStr(DR, "UserComputerName")
                .Name = ModSql.SqlGetValueStr(DR, "UserName")
                .Group = ModSql.SqlGetValueStr(DR, "UserGroup")
                .RemoteFilename = ModSql.SqlGetValueStr(DR, "UserRemoteFile")
                .PurchaserEmail = ModSql.SqlGetValueStr(DR, "UserPurchaserEmail")
                .Validated = ModSql.SqlGetValueInt(DR, "UserValidated")
                .Expired = ModSql.SqlGetValueInt(DR, "UserExpired")
            End With
            DR.Close()
            DR.Dispose()
            Conn.Close()
            Conn.Dispose()

            ' Ties a saved validation to the machine, so a database copied from another computer
            ' is ignored.
            If Temp.ComputerId = ComputerId Then
                Temp.Validated = True
                User = Temp
            End If

        End If

        ExceptionPurchaserEmail = UserCurrent.PurchaserEmail
        ExceptionEmail = UserCurrent.Email

        Return User

    End Function

    ''' <summary>
    ''' Builds the database in a temporary sibling file. Every "." in the name becomes "Temp.", so
    ''' "7fall Data.db" becomes "7fall DataTemp.db". That file is copied over FiRegistrationInfo
    ''' only after a full commit, so a failure returns False and leaves the existing database
    ''' unchanged.
    ''' </summary>
    Public Function UserRegInfosToDb(Infos As List(Of StructRegInfo)) As Boolean

        ' Creates initial file and fills in the data.

        Dim conn As SQLiteConnection = Nothing
        Dim ParmPlayer As SQLiteCommand = Nothing
        Dim ParmGroup As SQLiteCommand = Nothing

        Try

            Dim NewFi = New FileInfo(FiRegistrationInfo.DirectoryName & "\" & FiRegistrationInfo.Name.Replace(".", "Temp."))

            SQLiteCreate("", NewFi.FullName, EnumExt.datadb)

            Dim sql As New List(Of String)
            sql.Add("CREATE TABLE [Group] (GroupKey INTEGER, GroupGuid TEXT, GroupDivision INTEGER ,GroupState TEXT NULL, GroupCity TEXT NULL, GroupName TEXT NULL, GroupNickname TEXT NULL, GroupEmail TEXT NULL)")
            sql.Add("CREATE TABLE Player (PlayerKey INTEGER, PlayerGuid TEXT, PlayerGroupGuid TEXT, PlayerGrade INTEGER, PlayerName TEXT)")

            ModSql.SQLiteCmd(NewFi.FullName, sql)

            conn = ModSql.SQLiteConn(NewFi.FullName)
            ModSql.SQLiteCmdBegin(conn)

            ParmPlayer = SQLiteParm(conn, "Player", {"PlayerKey", "PlayerGuid", "PlayerGroupGuid", "PlayerName", "PlayerGrade"}, , True)

            ParmGroup = SQLiteParm(conn, "[Group]", {"GroupKey", "GroupGuid", "GroupDivision", "GroupState", "GroupCity", "GroupName", "GroupNickname", "GroupEmail"}, , True)

            Dim Div As EnumDiv
            Dim GroupName As String = String.Empty
            Dim PlayerKey = 0
            Dim GroupKey = 0

            ' Infos must already be ordered as IComparerSortRegInfos orders them. Otherwise one
            ' group could be split into several group rows with separate keys.
            For Each Info In Infos

                PlayerKey += 1

                ModCommon.UpdateProgress(True, PlayerKey, Infos.Count)

                ' A new group row is written whenever Div or GroupName differs from the previous
                ' record. For example, (Teen, A), (Teen, A), (Teen, B) give GroupKey 1, 1, 2 and
                ' PlayerKey 1, 2, 3.
                If Info.Div <> Div Or Info.GroupName <> GroupName Then

                    Div = Info.Div : GroupName = Info.GroupName

                    GroupKey += 1
                    ParmGroup.Parameters("@GroupKey").Value = GroupKey
                    ' The group's GUID comes from the first record of its run; players link to
                    ' groups through PlayerGroupGuid, not through GroupKey.
                    ParmGroup.Parameters("@GroupGuid").Value = Info.GroupGuid.ToString
                    ParmGroup.Parameters("@GroupDivision").Value = Info.Div
                    ParmGroup.Parameters("@GroupState").Value = Info.GroupState
                    ParmGroup.Parameters("@GroupCity").Value = Info.GroupCity
                    ParmGroup.Parameters("@GroupName").Value = Info.GroupName
                    ParmGroup.Parameters("@GroupNickname").Value = Info.GroupNickname
                    ParmGroup.Parameters("@GroupEmail").Value = Info.GroupEmail
                    ParmGroup.ExecuteNonQuery()

                End If

                ParmPlayer.Parameters("@PlayerKey").Value = PlayerKey
                ParmPlayer.Parameters("@PlayerGuid").Value = Info.PlayerGuid.ToString
                ParmPlayer.Parameters("@PlayerGroupGuid").Value = Info.GroupGuid.ToString
                ' Names are stored as "Last/First".
                ParmPlayer.Parameters("@PlayerName").Value = Info.PlayerLastName & "/" & Info.PlayerFirstName
                ParmPlayer.Parameters("@PlayerGrade").Value = Info.PlayerGrade
                ParmPlayer.ExecuteNonQuery()

            Next

            ModSql.SQLiteCmdCommit(conn)

            ParmPlayer.Dispose()
            ParmGroup.Dispose()

            conn.Close()
            conn.Dispose()

            NewFi.CopyTo(FiRegistrationInfo.FullName, True)
            NewFi.Delete()

            Return True

        Catch ex As Exception

            If ParmPlayer IsNot Nothing Then ParmPlayer.Dispose()
            If ParmGroup IsNot Nothing Then ParmGroup.Dispose()
            If conn IsNot Nothing Then conn.Dispose()

            Return False

        Finally

            ' Runs on both success and failure, so the progress display is always reset.
            UpdateProgress(True, 0, 0)

        End Try

    End Function

    ''' <summary>
    ''' Answering Yes, which is not the default, reruns UserCheck with ChangeFlag True. That starts
    ''' from a blank user, so for code-based organisations the form is always shown; otherwise the
    ''' dummy user is rebuilt.
    ''' </summary>
    Public Sub UserCodeChange(Frm As Form)
        If MessageBox.Show(Join(New String() {
            "Would you like to add or change your validation code?"
                        }, ""),
               ModCommon.ProgTitle(), MessageBoxButtons.YesNo, MessageBoxIcon.Question,
               MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.Yes Then
            UserCheck(Frm, True)
        End If
    End Sub

    ''' <summary>
    ''' Orders users by organisation, then validation code, level and email; users equal on all four
    ''' return the Integer default 0.
    ''' </summary>
    Friend Class IComparerSortUser
        Implements IComparer

        Private Function Compare(InX As Object, InY As Object) As Integer Implements IComparer.Compare

            Dim X As StructUser = DirectCast(InX, StructUser)
            Dim Y As StructUser = DirectCast(InY, StructUser)

            Select Case True
                Case X.Orgcodex <> Y.Orgcodex
                    Return X.Orgcodex.CompareTo(Y.Orgcodex)

                Case X.ValCode <> Y.ValCode
                    Return X.ValCode.CompareTo(Y.ValCode)

                Case X.Level <> Y.Level
                    Return X.Level.CompareTo(Y.Level)

                Case X.Email <> Y.Email
                    Return X.Email.CompareTo(Y.Email)

            End Select

        End Function

    End Class

End Module
