' Shared helpers for a Windows Forms program: they pick the displayed program title, map program
' identifiers to codes and display names, open a browser at a page chosen by organization code,
' send email over SMTP, and provide small utilities for user names, validation codes, icons and
' font sizing. Several members read module state in ModInfo and ProgInfo, so those must be set
' before the calls. Routines that wait on the user or the network switch to the wait cursor
' through UpdateCursor and restore the default cursor afterward. The single-address EmailSend puts
' its address into a list and hands off to the list overload, which does the actual sending.
Option Explicit On
Option Infer Off
Imports System.Windows.Forms
Imports System.Text
Imports System.Net.Mail
Imports System.Net.Mime
Imports System.IO
Imports System.Exception
Imports System.Convert
Imports System.Math
Imports System.Diagnostics
Imports System.Drawing
Imports System.Drawing.Color
Imports System.Drawing.Printing

Partial Public Module ModCommon
    Private Counter As Integer

    ''' <summary>
    ''' Select Case True tests the cases in order and the first true one wins. The fixed title for
    ''' the QuizPro id under the two listed organization codes therefore beats the assembly Title.
    ''' An empty Title falls back to the assembly name.
    ''' </summary>
    Public Function ProgTitle() As String
        Dim TempProgTitle As String = String.Empty
        Select Case True
            Case ProgInfo.Id = EnumProgId.QuizPro And
                            OrgcodexIn(EnumOrgcodex.UPCSR, EnumOrgcodex.UPCJR)
                TempProgTitle = "Learn-Pro"
            Case My.Application.Info.Title <> ""
                TempProgTitle = My.Application.Info.Title
            Case Else
                TempProgTitle = My.Application.Info.AssemblyName
        End Select
        ProgTitle = TempProgTitle
    End Function

    ''' <summary>
    ''' Removes every hyphen and every ".exe" from Arg, then compares the result case-sensitively
    ''' with each enum member name. For example, "Quiz-Pro.exe" becomes "QuizPro" and matches
    ''' EnumProgId.QuizPro. With no match the result stays at -1 cast to EnumProgId, so callers must
    ''' check for it.
    ''' </summary>
    Public Function ProgIdGet(ByVal Arg As String) As EnumProgId
        ProgIdGet = CType(-1, EnumProgId)
        For Each TempProgId As EnumProgId In System.Enum.GetValues(GetType(EnumProgId))
            If TempProgId.ToString = Arg.Replace("-", "").Replace(".exe", "") Then
                ProgIdGet = TempProgId
                Exit For
            End If
        Next
    End Function
    ''' <summary>
    ''' Ids without a case here, including the -1 that ProgIdGet returns on no match, give
    ''' "NOTFOUND".
    ''' </summary>
    Public Function ProgIdToCode(ByVal ProgId As EnumProgId) As String
        Dim TempProgCode As String = String.Empty
        Select Case ProgId
            Case EnumProgId.QuizPro
                TempProgCode = "QUIZPRO"
            Case EnumProgId.StudyPro
                TempProgCode = "STUDYPRO"
            Case EnumProgId.CoachPro
                TempProgCode = "COACHPRO"
            Case EnumProgId.QuestionPro
                TempProgCode = "QUESPRO"
            Case EnumProgId.QuestionWriter
                TempProgCode = "QUESWRITER"
            Case EnumProgId.ScoreMaster
                TempProgCode = "SCOREMASTER"
            Case EnumProgId.ReferencePro
                TempProgCode = "REFPRO"
            Case EnumProgId.PowerPlay
                TempProgCode = "POWERPLAY"
            Case Else
                TempProgCode = "NOTFOUND"
        End Select
        ProgIdToCode = TempProgCode
    End Function
    ''' <summary>
    ''' Takes the enum member name as a string, not the enum value. Names without a case are
    ''' returned unchanged; for example, "PowerPlay" comes back as "PowerPlay".
    ''' </summary>
    Public Function ProgIdToName(ByVal ProgId As String) As String
        Dim TempProgName As String = String.Empty
        Select Case ProgId
            Case EnumProgId.CoachPro.ToString
                TempProgName = "Coach-Pro"
            Case EnumProgId.QuestionPro.ToString
                TempProgName = "Question-Pro"
            Case EnumProgId.QuestionWriter.ToString
                TempProgName = "Question-Writer"
            Case EnumProgId.QuizPro.ToString
                TempProgName = "Quiz-Pro"
            Case EnumProgId.ReferencePro.ToString
                TempProgName = "Reference-Pro"
            Case EnumProgId.ScoreMaster.ToString
                TempProgName = "Score-Master"
            Case EnumProgId.StudyPro.ToString
                TempProgName = "Study-Pro"
            Case Else
                TempProgName = ProgId
        End Select
        ProgIdToName = TempProgName
    End Function

    ''' <summary>
    ''' Opens the shop page for the current organization code after asking the user, with the title
    ''' and prompt built from ProgTitle and AlteViaQuiz.
    ''' </summary>
    Public Sub InfoResources()
        InternetBrowser(ProgTitle() & ": More Resources", AlteViaQuiz(ModInfo.Orgcodex) & " Resources",
                           EnumInternetPage.Shop)
    End Sub

    ''' <summary>
    ''' With an empty Prompt the browser opens at once. With a non-empty Prompt an OK/Cancel box
    ''' shows the URL, and only OK launches it. The cursor is reset to the default on every path.
    ''' </summary>
    Public Sub InternetBrowser(Title As String, Prompt As String, InternetPage As EnumInternetPage)
        UpdateCursor(True, Cursors.WaitCursor)
        Dim NewUrl As String = InternetSite(InternetPage)
        ' Here ShowMessage means "launch the browser", and it starts true only when there is no
        ' prompt to confirm.
        Dim ShowMessage As Boolean = Prompt = ""
        If Prompt <> "" Then
            Prompt += vbLf & vbLf & "Click OK to launch browser and go to:"
            If MessageBox.Show(Prompt & vbLf & vbLf & "          " _
                        & NewUrl, Title, MessageBoxButtons.OKCancel, MessageBoxIcon.Information,
                            MessageBoxDefaultButton.Button1) = DialogResult.OK Then
                ShowMessage = True
            End If
        End If
        If ShowMessage Then
            Try
                ' Starting a process with a URL relies on the shell's default handler. Any
                ' exception is caught and turned into a message that shows the URL for manual
                ' entry.
                Process.Start(NewUrl)
            Catch ex As Exception
                MessageBox.Show("Error launching browswer. This usually means that no default browswer was found. " _
                              & "You will have to manually start a browser and navigate to:" & vbCrLf & vbCrLf & NewUrl,
                              ProgTitle, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End Try
        End If
        UpdateCursor(True, Cursors.Default)
    End Sub

    Public Function InternetSite(InternetPage As EnumInternetPage) As String
        Dim TempSite As String = String.Empty
        Select Case InternetPage
            Case EnumInternetPage.Shop
                Select Case ModInfo.Orgcodex
                    Case EnumOrgcodex.UPC, EnumOrgcodex.UPCSR
                        TempSite = "http://www.league.example"
                    Case EnumOrgcodex.SBW, EnumOrgcodex.SBWJR
                        TempSite = "http://www.partner.example"
                    Case Else
                        TempSite = "https://" & ModInfo.Orgcodex.ToString.ToLower & ".vendor.example"
                End Select
            Case EnumInternetPage.Support
                TempSite = "http://support.vendor.example"
        End Select
        InternetSite = TempSite
    End Function

    Public Function EmailSend(ConnectTo As ModFtp.EnumFtpConnectTo, DisplayFromName As String,
                        AddressToEmail As String, ReplyToEmail As String, Subject As String, Body As String,
                        UseSubjectForMessage As Boolean, IsBodyHtml As Boolean,
                        ShowMessage As Boolean) As Boolean
        'Optionally sends email and optionally displays message
        'Returns true if email sent successfully, false if not sent successfully
        Dim AddressToEmails As New List(Of String)
        AddressToEmails.Add(AddressToEmail)
        EmailSend = EmailSend(ConnectTo, DisplayFromName,
                           AddressToEmails, ReplyToEmail, Subject, Body,
                           UseSubjectForMessage, IsBodyHtml, ShowMessage)
    End Function
    ''' <summary>
    ''' ConnectTo picks the server, the sender account (also used as the login name) and the port. A
    ''' value outside the three cases leaves Host empty and Port 0, so the client raises an
    ''' exception inside the Try and the function returns False.
    ''' </summary>
    Public Function EmailSend(ConnectTo As ModFtp.EnumFtpConnectTo, DisplayFromName As String,
                        AddressToEmails As List(Of String), ReplyToEmail As String, Subject As String, Body As String,
                        UseSubjectForMessage As Boolean, IsBodyHtml As Boolean,
                        ShowMessage As Boolean) As Boolean
        'Sends email
        'Returns true if email sent successfully, false if not sent successfully

        Dim Host As String = String.Empty
        Dim AddressFromEmail As String = String.Empty
        Dim Password As String = String.Empty
        Dim Port As Integer
        Select Case ConnectTo
            Case ModFtp.EnumFtpConnectTo.BrideRexComEmail
                Host = "mail.vendor.example"
                AddressFromEmail = "software@vendor.example"
                Password = "<SMTP_PASSWORD>"
                Port = 587   'SSL
            Case ModFtp.EnumFtpConnectTo.BrideRexNetEmail
                Host = "sm04.internetmailserver.net"
                AddressFromEmail = "noreply@vendor-net.example"
                Password = "<SMTP_PASSWORD>"
                Port = 587   'SSL
            Case ModFtp.EnumFtpConnectTo.AlteViaOrgEmail
                Host = "sm05.internetmailserver.net"
                AddressFromEmail = "softuser@league.example"
                Password = "<SMTP_PASSWORD>"
                Port = 587   'SSL
        End Select

        ' This is the label used in both result dialogs: "Email" unless the subject is asked for.
        Dim EmailMessage As String = "Email"
        If UseSubjectForMessage Then EmailMessage = Subject

        ' The wait cursor stays on through the blocking Send and is restored after the Try block.
        UpdateCursor(True, Cursors.WaitCursor)
        Dim MailClient As SmtpClient = Nothing
        Dim Mail As MailMessage = Nothing
        Try
            MailClient = New SmtpClient
            With MailClient
                .Credentials = New System.Net.NetworkCredential(AddressFromEmail, Password)
                .Port = Port
                .Host = Host
                .EnableSsl = True
            End With
            Mail = New MailMessage
            With Mail
                ' UTF8 encoding of the display name keeps non-ASCII sender names intact.
                .From = New Net.Mail.MailAddress(AddressFromEmail, DisplayFromName, System.Text.Encoding.UTF8)
                ' Every list entry becomes a To recipient. A malformed address throws here, before
                ' Send, so nothing is sent and the failure dialog lists all recipients.
                For Each Recipient As String In AddressToEmails
                    .To.Add(Recipient)
                Next
                .Subject = Subject
                .Body = Body
                .IsBodyHtml = IsBodyHtml
                .Priority = Net.Mail.MailPriority.High
                ' Asks the server for a delivery notice only if delivery fails.
                .DeliveryNotificationOptions = DeliveryNotificationOptions.OnFailure
                If ReplyToEmail <> "" Then .ReplyToList.Add(ReplyToEmail)
            End With
            MailClient.Send(Mail)
            If ShowMessage Then MessageBox.Show(EmailMessage & vbCrLf & vbCrLf & "Sent successfully.",
                                               ProgTitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
            ' The result is set only after Send returns. On any exception it keeps the Boolean
            ' default of False.
            EmailSend = True
        Catch ex As Exception
            ' The failure dialog shows the sender, each recipient on its own line and the full
            ' exception text to help diagnosis.
            If ShowMessage Then MessageBox.Show(EmailMessage & vbCrLf & vbCrLf & "NOT sent successfully:" & vbCrLf _
                                             & "From: " & AddressFromEmail & vbCrLf _
                                             & "To: " & Join(AddressToEmails.ToArray, vbCrLf) & vbCrLf & ex.ToString,
                                             ProgTitle, MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            ' Finally disposes the message and the client whether or not the send succeeded.
            If Mail IsNot Nothing Then Mail.Dispose()
            If MailClient IsNot Nothing Then MailClient.Dispose()
        End Try
        UpdateCursor(True, Cursors.Default)
    End Function

    ''' <summary>
    ''' Differs from the list overload: ReplyTo comes before AddressTo, there is one recipient with
    ''' a display name, the body is always HTML, and a fixed blind copy is optional. The failure
    ''' dialog gives no details.
    ''' </summary>
    Public Function EmailSend(FtpConnectTo As ModFtp.EnumFtpConnectTo, DisplayFrom As String, ReplyTo As String,
                        AddressTo As String, DisplayTo As String,
                        Subject As String, Body As String, UseSubjectForMessage As Boolean,
                        BlindCopy As Boolean, ShowMessage As Boolean) As Boolean
        'Sends email
        'Returns true if email sent successfully, false if not sent successfully

        Dim Host As String = String.Empty
        Dim AddressFrom As String = String.Empty
        Dim Password As String = String.Empty
        Dim Port As Integer
        Select Case FtpConnectTo
            Case ModFtp.EnumFtpConnectTo.BrideRexComEmail
                Host = "mail.vendor.example"
                AddressFrom = "noreply@vendor.example"
                Password = "<SMTP_PASSWORD>"
                Port = 25
            Case ModFtp.EnumFtpConnectTo.AlteViaOrgEmail
                Host = "smtp.gmail.com"
                AddressFrom = "software@league.example"
                Password = "<SMTP_PASSWORD>"
                Port = 587
        End Select

        Dim EmailMessage As String = "Email"
        If UseSubjectForMessage Then EmailMessage = Subject

        UpdateCursor(True, Cursors.WaitCursor)
        Dim Mail As MailMessage = Nothing
        Dim MailClient As SmtpClient = Nothing
        Try
            Dim AddrFrom As MailAddress = New MailAddress(AddressFrom, DisplayFrom)
            Dim AddrTo As MailAddress = New MailAddress(AddressTo, DisplayTo)
            Mail = New MailMessage(AddrFrom, AddrTo)
            With Mail
                ' Adds a Message-Id of the form "<guid@host>", with a fresh GUID for each message
                ' and the chosen server host as the domain.
                .Headers.Add("Message-Id", String.Format("<{0}@{1}>", Guid.NewGuid.ToString(), Host))
                .IsBodyHtml = True
                .Subject = Subject
                .Body = Body
                .Priority = Net.Mail.MailPriority.High
                If BlindCopy Then .Bcc.Add("shop@vendor.example")
                If ReplyTo <> "" Then .ReplyToList.Add(ReplyTo)
                Dim path As String = " "
                If path <> " " Then
                    Dim attch As System.Net.Mail.Attachment = New System.Net.Mail.Attachment(path)
                    .Attachments.Add(attch)
                End If
            End With
            ' The client is built on port 25, and a positive Port then overrides it, so the two
            ' listed connections end on 25 and 587.
            MailClient = New SmtpClient(Host, 25)
            With MailClient
                .EnableSsl = True
                .UseDefaultCredentials = False
                .Credentials = New System.Net.NetworkCredential(AddressFrom, Password)
                If Port > 0 Then MailClient.Port = Port
                .DeliveryMethod = SmtpDeliveryMethod.Network
                ' The timeout is in milliseconds, so 100000 allows Send up to 100 seconds.
                .Timeout = 100000
            End With
            MailClient.Send(Mail)
            If ShowMessage Then MessageBox.Show(EmailMessage & vbCrLf & vbCrLf & "Sent successfully.",
                                               ProgTitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
            EmailSend = True
        Catch ex As Exception
            If ShowMessage Then MessageBox.Show(EmailMessage & vbCrLf & vbCrLf & "NOT sent successfully.",
                                               ProgTitle, MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            If Mail IsNot Nothing Then Mail.Dispose()
            If MailClient IsNot Nothing Then MailClient.Dispose()
        End Try
        UpdateCursor(True, Cursors.Default)
    End Function

    ''' <summary>
    ''' Fills a 50-space buffer through Dll.GetUserName and returns the text before the first
    ''' Chr(0). If the buffer holds no Chr(0), IndexOf returns -1 and Substring throws.
    ''' </summary>
    Public Function GetUserName() As String
        Dim TempUserName As String = New String(Chr(32), 50)
        Dim IndexEnd As Integer
        Dim TempLength As Integer = 50
        IndexEnd = Dll.GetUserName(TempUserName, TempLength)
        GetUserName = TempUserName.Substring(0, TempUserName.IndexOf(Chr(0)))
    End Function

    ''' <summary>
    ''' Uppercases Seed, sums the squares of the character codes, prefixes "9999" so at least four
    ''' digits exist, keeps the last four, and prepends "ZZ". For example, "ab" becomes "AB",
    ''' 65²+66² = 4225+4356 = 8581, "99998581" gives "ZZ8581". An empty seed sums to 0, so "99990"
    ''' gives "ZZ9990". Long holds the sum, so long seeds cannot overflow.
    ''' </summary>
    Public Function UserValcodeGen(ByVal Seed As String) As String
        Dim TempValcode As String = String.Empty
        Seed = Seed.ToUpper
        Dim TempValue As Long
        For Index As Integer = 0 To Seed.Length - 1
            Dim TempAsc As Integer = Asc(Seed.Substring(Index, 1))
            TempValue += (TempAsc * TempAsc)
        Next
        Dim TempValcodeTemp As String = "9999" & TempValue.ToString
        TempValcode = "ZZ" & TempValcodeTemp.Substring(TempValcodeTemp.Length - 4)
        UserValcodeGen = TempValcode
    End Function

    ''' <summary>
    ''' Returns the first label for UPC and UPCSR and the second label for every other organization
    ''' code. InfoResources uses this text in its prompt.
    ''' </summary>
    Public Function AlteViaQuiz(TempOrgcodex As EnumOrgcodex) As String
        Dim TempAlteViaQuiz As String = String.Empty
        Select Case TempOrgcodex
            Case EnumOrgcodex.UPC, EnumOrgcodex.UPCSR
                TempAlteViaQuiz = "AlteVia"
            Case Else
                TempAlteViaQuiz = "Bible Quiz"
        End Select
        AlteViaQuiz = TempAlteViaQuiz
    End Function

    ''' <summary>
    ''' CType throws if Img is not a Bitmap. GetHicon gives an unmanaged handle, so the icon is
    ''' cloned before Dll.DestroyIcon releases that handle. The release is skipped when the
    ''' Mono.Runtime type is found.
    ''' </summary>
    Public Function BmpIcon(ByVal Img As Image) As System.Drawing.Icon
        Dim pic As Bitmap, pichicon As IntPtr
        pic = CType(Img, Bitmap)
        pichicon = pic.GetHicon()
        Dim TempIcon As System.Drawing.Icon = CType(System.Drawing.Icon.FromHandle(pichicon).Clone(), System.Drawing.Icon)
        If Type.GetType("Mono.Runtime") Is Nothing Then Dll.DestroyIcon(pichicon)
        Return TempIcon
    End Function

    ''' <summary>
    ''' Bold sets the base style, and italic and underline are OR-ed onto it. For example, bold plus
    ''' underline gives Bold Or Underline, and all three false give Regular.
    ''' </summary>
    Public Function FontSet(Fontname As String, Fontsize As Single, Bold As Boolean, Italic As Boolean,
                               Underline As Boolean) As Drawing.Font
        Dim TempFontStyle As FontStyle = FontStyle.Regular
        If Bold Then TempFontStyle = FontStyle.Bold
        If Italic Then TempFontStyle = TempFontStyle Or FontStyle.Italic
        If Underline Then TempFontStyle = TempFontStyle Or FontStyle.Underline
        FontSet = New Font(Fontname, Fontsize, TempFontStyle)
    End Function

    ''' <summary>
    ''' Starts at the font's size and lowers it in 0.5 steps until the measured text fits strictly
    ''' inside both WidthMax and HeightMax reduced by Padding. For example, 12 tries 12, then 11.5,
    ''' then 11. Each trial font is disposed right after measuring. If no size fits, the size
    ''' reaches 0 and the Font constructor throws.
    ''' </summary>
    Public Function FontsizeGetAdjusted(g As Graphics, Font As Font, WidthMax As Single, HeightMax As Single,
                                           Padding As Single, Arg As String) As Single
        FontsizeGetAdjusted = Font.Size
        Dim TempFont As Font
        Dim TempSize As SizeF
        Do
            TempFont = New Font(Font.Name, FontsizeGetAdjusted, Font.Style)
            TempSize = g.MeasureString(Arg, TempFont)
            TempFont.Dispose()
            If TempSize.Width < WidthMax - Padding And TempSize.Height < HeightMax - Padding Then Exit Do
            FontsizeGetAdjusted -= 0.5
        Loop
    End Function

    ''' <summary>
    ''' After IntegerRoundUD, the fractional part is snapped to a half step: up to 0.3 drops to .0,
    ''' up to 0.6 becomes .5, and higher rounds up to the next whole number. For example, 10.2 gives
    ''' 10, 10.4 gives 10.5 and 10.7 gives 11.
    ''' </summary>
    Public Function FontsizeRound(Fontsize As Single) As Single
        Fontsize = IntegerRoundUD(Fontsize, 1, True)
        Dim TempFontsizeFractional As Single = Fontsize - Truncate(Fontsize)
        Select Case TempFontsizeFractional
            Case Is <= 0.3F
                TempFontsizeFractional = 0
            Case Is <= 0.6F
                TempFontsizeFractional = 0.5
            Case Else
                TempFontsizeFractional = 1
        End Select
        FontsizeRound = Truncate(Fontsize) + TempFontsizeFractional
    End Function

End Module
