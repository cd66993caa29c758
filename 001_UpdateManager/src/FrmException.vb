' Shows an error-report dialog for an exception, a single error string or a manual question, and
' builds the report text once when the form loads. The Load handler fills the info labels from
' program data and saved settings. It then appends environment lines, the error details, HTML
' listings of three directories and the lines of the versions file to ReportBase. The OK, Report
' and Clipboard buttons all read ReportBase, so they rely on Load having run first. OK checks the
' input, saves the name and email, and emails the report; when a check fails it sets DialogResult
' to Abort, which the FormClosing handler turns into a cancelled close.
Imports System.Environment
Imports System.Globalization
Imports System.IO
Imports System.Security.Principal

Public Class FrmException
#Region "INTERNAL CONTROL ROUTINES"
    ''' <summary>
    ''' When the OK handler's checks set DialogResult to Abort, cancelling the close here keeps the
    ''' dialog open so the user can fill in the missing fields.
    ''' </summary>
    Private Sub FrmError_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing 'Cancel abort close. This has to be in the .vb. Ref: http://stackoverflow.com/questions/313128/form-close-event-does-not-work
        If Me.DialogResult = DialogResult.Abort Then e.Cancel = True
    End Sub
    ''' <summary>
    ''' The caller sets these before the form loads. PublicManualReport wins over everything, then a
    ''' non-empty PublicErrorText; PublicException is only read when neither applies, so it must not
    ''' be Nothing in that case.
    ''' </summary>
    Public PublicManualReport As Boolean
    Public PublicException As Exception
    Public PublicErrorText As String
    Private Sub FrmException_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load
        FrmInit(Me, Nothing, "", PanBar, {ButExOk, ButExCancel, ButExReport, ButExClipboard})

        If PublicManualReport Then 'Modify display for manual report.
            Me.Text = "Manual Trouble Report"
            LabMessage.Text = ""
            GbxDetails.Text = "Question:"
        Else 'Normal exception message
            LabMessage.Text = "An unrecoverable error has occured. "
            ' Once support has ended, the request for name and email is left out; the end-date
            ' sentence added below takes its place.
            If Now > HelpEnds() Then 'Support ends. Don't ask for the additional information.
            Else 'Support hasn't ends yet.
                LabMessage.Text &= "Please enter your name, email, and a detailed description of what happened, then Click OK."
            End If
        End If

        PicError.Image = My.Resources.Error_48
        ' This check is repeated outside the branch above so that manual reports get it too. With
        ' GbxInfo and OK disabled, only the Report and Clipboard buttons can still get the report
        ' out. The date is formatted with invariant culture so it reads the same on every locale.
        If Now > HelpEnds() Then 'Support ends. Don't ask for the additional information.
            LabMessage.Text &= "Technical Support for this product ended on " & HelpEnds.ToString("MM/dd/yyyy", DateTimeFormatInfo.InvariantInfo) & "."
            GbxInfo.Enabled = False
            ButExOk.Enabled = False
        End If

        'Load defaults if present
        TxtExInfoName.Txt.Text = SettingsException(0, EnumSettingsException.Name).Str
        TxtExInfoEmail.Txt.Text = SettingsException(0, EnumSettingsException.Email).Str
        LabExInfoProgram.LabText = ProgInfo.Id.ToString
        LabExInfoVersion.LabText = ProgInfo.Version
        LabExInfoOp.LabText = My.Computer.Info.OSFullName
        Dim UserName = WindowsIdentity.GetCurrent.Name
        LabExInfoUser.LabText = UserName

        ' The suffix is appended to the Version line so that demo installs can be told apart in
        ' the report.
        Dim DemoModeAdd = String.Empty
        If DemoMode Then DemoModeAdd = " DEMO"
#Region "Create ReportBase for email"
        ReportBase.Add("Org: " & OrgcodexName(ModInfo.Orgcodex, False))
        ReportBase.Add("Program: " & LabExInfoProgram.LabText)
        ReportBase.Add("Purchaser: " & ExceptionPurchaserEmail)
        ReportBase.Add("User: " & ExceptionEmail)
        ReportBase.Add("Version: " & LabExInfoVersion.LabText & DemoModeAdd)
        ReportBase.Add("OpSystem: " & LabExInfoOp.LabText)
        ReportBase.Add("User Name: " & LabExInfoUser.LabText)
        ReportBase.Add("Program Files: " & PathProgFiles)
        ReportBase.Add("ProgData: " & PathAppData)
        ReportBase.Add("Documents: " & PathDocs)
        ReportBase.Add("Last File: " & ExceptionFileLast)
        ReportBase.Add("Last Sql: " & ExceptionSqlLast)
        ReportBase.Add("Last Marker: " & ExceptionMarker)
        ' Select Case True takes the first case that is true, so a manual report ignores any error
        ' text or exception that was passed in.
        Select Case True
            Case PublicManualReport 'Manual issue report.
                ReportBase.Add("MANUAL REPORT")
            Case PublicErrorText <> "" 'Single string error from HTML error capture code in UMSOAP.
                ReportBase.Add(PublicErrorText)
            Case Else 'Traditional Try/Catch exception pass from UpdateManager or LocalManager.
                ReportBase.Add("TargetSite: " & PublicException.TargetSite.ToString)
                ReportBase.Add("ExceptSource: " & PublicException.Source)
                ReportBase.Add("ExceptMessage: " & PublicException.Message)
                ReportBase.Add("Stack Trace: " & PublicException.StackTrace)
        End Select
        ReportBase.Add("")
        ' Each directory is wrapped in separator lines. An empty path adds "DIRECTORY BLANK" and a
        ' missing folder adds "DIRECTORY NOT FOUND" instead of a listing.
        For Each StrFile In {PathProgFiles, PathAppDataDatabases, PathAppDataDownloads}
            ReportBase.Add("====================")
            If StrFile <> "" Then
                Dim DirCurrent = New DirectoryInfo(StrFile)
                If DirCurrent.Exists Then
                    ReportBase.Add("DIRECTORY LISTING FOR: " & StrFile)
                    Dim ReportFiles As List(Of String) = New List(Of String)
                    ReportFiles.Add("<table style=" & Quotes("width:75%") & ">")
                    '
                    For Each HeaderCur In {"File", "Size", "Date/Time"}
                        ReportFiles.Add("<th align=" & Quotes("left") & " style=" & Quotes("border-bottom: thin solid;") & ">" & HeaderCur & "</td>")
                    Next
                    For Each FILCur As FileInfo In DirCurrent.GetFiles("*")
                        Dim FILExt = FILCur.Extension
                        ' The extension is trimmed of its dot before matching. For example,
                        ' "a.dll" has Extension ".dll", which becomes "dll", so the file is
                        ' skipped.
                        Select Case FILCur.Extension.Trim("."c)
                            Case EnumExt.wav.ToString, EnumExt.rtf.ToString, EnumExt.chm.ToString, EnumExt.csv.ToString, "config", "dll", "dic"
                                Continue For 'Do not list sounds or class libraries
                        End Select
                        '
                        ReportFiles.Add("<tr>")
                        ' Writes three cells per row, in the same order as the headers: the name,
                        ' the length in bytes, and the last-write time in invariant 12-hour format
                        ' with AM/PM.
                        For Each FILFeature In {FILCur.Name, FILCur.Length.ToString, FILCur.LastWriteTime.ToString("MM/dd/yyyy hh:mmtt", DateTimeFormatInfo.InvariantInfo)}
                            ReportFiles.Add("<td style=" & Quotes("border-bottom: thin solid;") & ">" & FILFeature & "</td>")
                        Next
                        ReportFiles.Add("</tr>")
                    Next
                    ReportFiles.Add("</table>")
                    ' The whole table is joined with spaces into a single ReportBase entry, so it
                    ' forms one line in the email and in the text report.
                    ReportBase.Add(Join(ReportFiles.ToArray, " "))
                Else
                    ReportBase.Add("DIRECTORY NOT FOUND: " & StrFile)
                End If
            Else
                ReportBase.Add("DIRECTORY BLANK")
            End If
            ReportBase.Add("====================")
        Next
        ReportBase.Add("====================")
        ReportBase.Add("VERSIONS DATA")
        ' When FileVersions is empty, only the "VERSIONS DATA" heading appears and no status line
        ' follows it.
        If FileVersions <> "" Then
            Dim FILOptions = New FileInfo(FileVersions)
            If FILOptions.Exists Then
                ' Blank lines are dropped by RemoveEmptyEntries, and each remaining line becomes
                ' its own report entry.
                Dim LinesData = My.Computer.FileSystem.ReadAllText(FileVersions).Split({vbCrLf}, StringSplitOptions.RemoveEmptyEntries)
                If LinesData IsNot Nothing Then
                    For Each LineCur In LinesData
                        ReportBase.Add(LineCur)
                    Next
                Else
                    ReportBase.Add("EMPTY")
                End If
            Else
                ReportBase.Add("NOT FOUND")
            End If
        End If
        ReportBase.Add("====================")

#End Region

    End Sub

    ''' <summary>
    ''' Filled only by the Load handler; the buttons read it but never change it.
    ''' </summary>
    Private ReportBase As List(Of String) = New List(Of String)
#Region "Form Buttons"
    Private Sub ButExOk_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ButExOk.Click
        Select Case True
            ' The name and email are checked before the details, so the user fixes them in that
            ' order.
            Case TxtExInfoName.Txt.Text = "" Or TxtExInfoEmail.Txt.Text = ""
                MessageBox.Show("You must enter your name and email.", ProgTitle, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                TxtExInfoName.Focus()
                Me.DialogResult = DialogResult.Abort
            Case TxtDetails.Text = ""
                MessageBox.Show("Enter a DETAILED desription of what you were doing when the crash occurred. Error reports with garbage entered for this field will be ignored.", ProgTitle, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                TxtDetails.Focus()
                Me.DialogResult = DialogResult.Abort
            Case Else
                ' The name and email are saved only after the input passes the checks, so the next
                ' report opens prefilled.
                SettingsException(0, EnumSettingsException.Name).Str = TxtExInfoName.Txt.Text
                SettingsException(0, EnumSettingsException.Email).Str = TxtExInfoEmail.Txt.Text
                SettingsSave(0, SettingsExceptionFile, SettingsException)
                Dim EmailBody As List(Of String) = New List(Of String)
                EmailBody.AddRange(ReportBase)
                EmailBody.Add("Name: " & TxtExInfoName.Txt.Text)
                EmailBody.Add("Email: " & TxtExInfoEmail.Txt.Text)
                ' The Report button's Tag is placed in the email between the contact lines and the
                ' details, just as the two text reports below put it ahead of the details.
                EmailBody.Add(ButExReport.Tag)
                EmailBody.Add("Details: " & TxtDetails.Text)
                '
                Dim Subject = "Error Report / " & ModInfo.Season & " " & ModInfo.Orgcodex.ToString & " / " & ProgTitle() & " / " & TxtExInfoName.Txt.Text
                ' The entries are joined with <br> breaks, which matches the HTML table markup
                ' already inside ReportBase.
                Dim Body As String = Join(EmailBody.ToArray, "<br>")
                EmailSend(EnumFtpConnectTo.BrideRexComEmail, TxtExInfoEmail.Txt.Text, "support@vendor.example", TxtExInfoEmail.Txt.Text, Subject, Body, True, True, True)
        End Select
    End Sub

    Private Sub ButExReport_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ButExReport.Click
        ' Unlike the email, this text puts the Tag and the details first, leaves out the name and
        ' email, and joins the lines with CRLF, so the tables show as raw markup.
        Dim ReportText = ButExReport.Tag & vbCrLf & "Details: " & TxtDetails.Text & vbCrLf & Join(ReportBase.ToArray, vbCrLf)
        MessageBox.Show(ReportText, ProgTitle, MessageBoxButtons.OK, MessageBoxIcon.Error)
    End Sub
    Private Sub ButExClipboard_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ButExClipboard.Click
        ' Builds the same text as the Report button, giving users a way to send the report
        ' themselves when OK is disabled because support has ended.
        Dim ReportText = ButExReport.Tag & vbCrLf & "Details: " & TxtDetails.Text & vbCrLf & Join(ReportBase.ToArray, vbCrLf)
        ClipboardSetText(ReportText, TextDataFormat.Text)
        MessageBox.Show("The report has been copied to your clipboard. You may now email it to support at support@vendor.example", ProgTitle, MessageBoxButtons.OK, MessageBoxIcon.Error)
    End Sub
#End Region

#End Region

End Class
