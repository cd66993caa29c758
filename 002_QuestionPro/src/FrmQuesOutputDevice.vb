' Lets the user pick or create a sync code and a category for posting question files, and saves
' that choice to the global settings. On load the form fills the code list with the current user's
' codes from local records, creating one if there are none. It does this only while the posting
' expiration date has not passed. New codes are recorded as an empty file whose name holds the
' code, and that file is uploaded by FTP before the list is rebuilt. A failed OK check sets the
' Abort result, which the closing handler uses to keep the dialog open.
Imports System.Globalization
Imports System.IO

Public Class FrmQuesOutputDevice

    ''' <summary>
    ''' Holds every code read from local records, including other users' codes that are not listed,
    ''' so CodeGen can avoid reusing them.
    ''' </summary>
    Private UsedCodes As New List(Of String)

    Private Sub FrmQuesOutputDevice_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing

        ' ButExOk_Click sets Abort when validation fails, so cancelling here keeps the dialog open
        ' for correction.
        If Me.DialogResult = DialogResult.Abort Then e.Cancel = True

    End Sub

    Private Sub FrmQuesOutputDevice_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        FrmInit(Me, ImageListGetImage(FrmBitmaps.ImlQues, "QuesOutputApp"), "", PanBar, {ButExOk, ButExCancel})

        Select Case ModInfo.Orgcodex
            Case EnumOrgcodex.QZS, EnumOrgcodex.ESV
            Case Else
                LabLicense.Text = LabLicense.Text.Replace("sponsors", "coaches").Replace("players", "quizzers")
        End Select

        ' The default name is the date, then "at", then the time, with hyphens instead of colons;
        ' the invariant culture keeps the digits and separators fixed.
        TxtExFile.Txt.Text = Date.Now.ToString("yyyy-MM-dd", DateTimeFormatInfo.InvariantInfo) & "at" & Date.Now.ToString("HH-mm-ss", DateTimeFormatInfo.InvariantInfo)

        TxtExCategory.Txt.Text = SettingsGlobal(0, 8).Str

        LabExpiration.Text &= ModQues.QuesPostExpirationDate.ToString("MMM dd, yyyy")

        If Date.Now > ModQues.QuesPostExpirationDate Then
            ButExOk.Enabled = False
            ButExNewCode.Enabled = False
            LabError.Text = "This software can no longer post question files."
        Else
            With LsvExCodes
                .Initialized = False
                LsvColAdd(LsvExCodes, "Checkbox", "", 20, HorizontalAlignment.Left, -1, False)
                LsvColAdd(LsvExCodes, "Code", "Code", 100, HorizontalAlignment.Left, -1, False)
                .Initialized = True
            End With
            CodesPop()
            ' Makes sure the user has at least one code to pick from.
            If LsvExCodes.Items.Count = 0 Then CodeGen()
        End If

    End Sub

    Private Sub ButExNewCode_Click(sender As Object, e As EventArgs) Handles ButExNewCode.Click

        CodeGen()

    End Sub

    Private Sub ButExOk_Click(sender As Object, e As EventArgs) Handles ButExOk.Click

        Dim errors As String = String.Empty

        If Date.Now > ModQues.QuesPostExpirationDate Then
            errors = "The expiration date for posting question files has passed. This software can no longer post question files."
        ElseIf TxtExFile.Txt.Text.Trim = "" Then
            errors = "Cannot leave file name blank."
        ElseIf LsvExCodes.CheckedItems.Count = 0 Then
            errors = "Please choose a sync code."
        Else
            ' Only the first checked code is saved, even if several are checked.
            SettingsGlobal(0, 7).Str = LsvExCodes.CheckedItems(0).SubItems("Code").Text
            SettingsGlobal(0, 8).Str = TxtExCategory.Txt.Text
            SettingsSave(0, SettingsGlobalFile, SettingsGlobal)
        End If

        If errors <> "" Then
            MessageBox.Show(errors, ProgTitle, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Me.DialogResult = DialogResult.Abort
        End If

    End Sub

    Private Sub CodesPop()

        UpdateCursor(True, Cursors.WaitCursor)
        UsedCodes.Clear()
        LsvExCodes.Items.Clear()

        For Each code In QuesSyncCodesGetFromLocal()
            Dim item As ListViewItem
            If code.Email = UserCurrent.Email Then
                item = LsvItemAdd(LsvExCodes, False, "")
                With item
                    For Each head As ColumnHeader In LsvExCodes.Columns
                        Select Case head.Name
                            Case "Code"
                                .SubItems(head.Name).Text = code.Code
                        End Select
                    Next
                    ' Pre-checks the code saved last time.
                    If code.Code = SettingsGlobal(0, 7).Str Then .Checked = True
                End With
            End If
            ' This runs for every code, not only the listed ones.
            UsedCodes.Add(code.Code)
        Next

        UpdateCursor(True, Cursors.Default)
        ' With no codes, OK is disabled and the error label is shown.
        ButExOk.Enabled = LsvExCodes.Items.Count > 0
        LabError.Visible = LsvExCodes.Items.Count = 0

    End Sub

    Private Sub CodeGen()

        UpdateCursor(True, Cursors.WaitCursor)

        Dim QuesSyncCode As String = "NOCODE"

        ' An admin with no listed codes gets the fixed code ADMINS instead of a random one.
        If AdminMode And LsvExCodes.Items.Count = 0 Then
            QuesSyncCode = "ADMINS"
        Else
            ' Generate new code
            Dim codenew As Integer
            While codenew < 50
                Dim C As Integer = 6
                Dim QuesSyncCodes As New List(Of String)
                Dim QuesSyncCodeNew As String = AlphaCode(C, QuesSyncCodes, "")
                ' A candidate that is already taken is dropped, and the loop draws another.
                If Not UsedCodes.Contains(QuesSyncCodeNew) Then
                    QuesSyncCode = QuesSyncCodeNew
                    Exit While
                End If
            End While
        End If

        ' The new code is saved as the selected one, so CodesPop checks it when it rebuilds the
        ' list.
        SettingsGlobal(0, 7).Str = QuesSyncCode
        ModSettingsFile.SettingsSave(0, ModSettings.SettingsGlobalFile, ModSettings.SettingsGlobal)

        ' Create new file
        Dim newfile As New FileInfo(PathAppDataQuestionProSyncCodes & "\" & FtpStartsWithSeasonAndOrgcode() & UserCurrent.Email & "~" & QuesSyncCode & ".txt")
        ' The file is empty; the code and the owner's email are carried in the file name, split by
        ' "~".
        My.Computer.FileSystem.WriteAllText(newfile.FullName, "", False)
        FtpUpload(ModFtp.EnumFtpConnectTo.Reports, newfile, "/app/question-pro_codes", newfile.Name, False, "", "")

        UpdateCursor(True, Cursors.Default)
        ' Rebuilds the list so that it shows the new code.
        CodesPop()

    End Sub

End Class
