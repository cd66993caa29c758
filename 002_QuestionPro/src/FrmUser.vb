Option Strict On
Option Explicit On

Public Class FrmUser
    ''' <summary>
    ''' Two start-up paths: when UserCheckFree returns True the form fills in "FREE" and runs the
    ''' code-button handler at once, skipping the stored user details; otherwise it refills both
    ''' steps from UserCurrent.
    ''' </summary>
    Private Sub FrmUser_Load(sender As System.Object, e As System.EventArgs) Handles Me.Load

        Dim bolUserLoaded As Boolean

        FrmInit(Me, My.Resources.User_16, Buttons:={ButExCode, ButExInfo})

        Me.Text &= " for " & ProgTitle() & " " & ProgInfo.Version

        ' String.Replace swaps every occurrence of the literal phrase in the welcome text for the
        ' name BibleBowlQuiz returns for the current org code.
        LabWelcome.Text = LabWelcome.Text.Replace("Bible Bowl", BibleBowlQuiz(ModInfo.Orgcodex))

        PicCodeStep.Image = ImageListGetImage(FrmBitmaps.Iml32x32, "Step1")
        PicInfoStep.Image = ImageListGetImage(FrmBitmaps.Iml32x32, "Step2")

        LabExCodeComputerId.Lab.Text = ComputerId

        bolUserLoaded = UserCheckFree()
        If bolUserLoaded Then
            TxtExCode.Txt.Text = "FREE"
            ' Nothing is passed for sender and e because the handler reads neither.
            ButExCode_Click(Nothing, Nothing)
        Else
            ' Sizes the form to the code step alone; Step2 resizes again once the info panel is
            ' shown.
            UpdateHeight()
            TxtExCode.Focus()
            TxtExCode.Txt.Focus()
            TxtExCode.Txt.Text = UserCurrent.ValCode
            TxtExInfoEmail.Txt.Text = UserCurrent.Email
            TxtExInfoName.Txt.Text = UserCurrent.Name
            TxtExInfoGroup.Txt.Text = UserCurrent.Group
            LabExCodeLicensee.Lab.Text = UserCurrent.PurchaserEmail
            ' The code step is marked complete only when a code was stored, and step 2 opens only
            ' if the saved status is ValCodeGood.
            If UserCurrent.ValCode<>"" Then

                PicCodeComplete.Image = ImageListGetImage(FrmBitmaps.Iml32x32, "Complete")
                If UserCurrent.Status = EnumUserValidateStatus.ValCodeGood Then
                    Step2()
                End If
            End If
        End If
    End Sub

    Private Sub LabExCodeComputerId_LabMouseClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles LabExCodeComputerId.LabMouseClick
        Dim strText As String
        strText = LabExCodeComputerId.Lab.Text
        ClipboardSetText(strText, TextDataFormat.Text)
        ' The same text read from the label is copied to the clipboard and echoed back, so the
        ' user sees exactly what was copied.
        MessageBox.Show("Computer Id Pasted to clipboard:" & vbCrLf & vbCrLf & strText, ProgTitle(), MessageBoxButtons.OK)
    End Sub

    Private Sub ButExCode_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ButExCode.Click
        Dim code As String
        Dim status As EnumUserValidateStatus
        code=TxtExCode.Txt.Text
        ' The special codes are matched exactly, before any trimming, and each case exits early,
        ' so the general validation below never runs for them.
        select case code
            Case "STSTAUG", "REV25"
                LabExCodeLicensee.Lab.Text="support@briderex.com"

                ' The command is the season/org prefix, then the typed code, then the lowercased
                ' program code, then "~0", joined by tildes.
                Dim FtpCommand2 As String = FtpStartsWithSeasonAndOrgcode() & TxtExCode.Txt.Text & "~" & ProgIdToCode(ProgInfo.Id).ToLower() & "~0"
                UserValidateRemote(FtpCommand2)

                ' Step 2 opens here without the code step's Complete image being set.
                Step2()
                TxtExInfoEmail.Focus()
                TxtExInfoEmail.Txt.Focus()
                exit sub

            Case "TESTER"
                TxtExInfoEmail.Txt.Text="test.user@mail.example"
                TxtExInfoName.Txt.Text="Tester"
                TxtExInfoGroup.Txt.Text= "Orlando"

                Step2()
                TxtExInfoEmail.Focus()
                TxtExInfoEmail.Txt.Focus()
                exit sub
        End Select

        status = EnumUserValidateStatus.NoCodeEntered
        If TxtExCode.Txt.Text.Trim() = "" Then

            MessageBox.Show("No code entered.", ProgTitle(), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        Else
            Dim email As String
            ' UserValidateCode returns the licensee email; an empty string means the code was not
            ' accepted, and the form then stays on step 1.
            email=UserValidateCode(TxtExCode.Txt.Text.Trim())
            If email<>"" then
                LabExCodeLicensee.Lab.Text = email

                PicCodeComplete.Image = ImageListGetImage(FrmBitmaps.Iml32x32, "Complete")
                status = EnumUserValidateStatus.ValCodeGood
                Step2()
                TxtExInfoEmail.Focus()
                TxtExInfoEmail.Txt.Focus()
            End If
        End If
    End Sub

    Private Sub ButExInfo_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ButExInfo.Click
        Dim PurchaserEmail As String
        Dim ValCode As String
        Dim Email As String
        Dim Name As String
        Dim Group As String
        Dim ProgCode As String

        PurchaserEmail=LabExCodeLicensee.Lab.Text
        ValCode=TxtExCode.Txt.Text
        Email=TxtExInfoEmail.Txt.Text
        Name=TxtExInfoName.Txt.Text
        Group=TxtExInfoGroup.Txt.Text
        ProgCode = ProgIdToCode(ProgInfo.Id).ToLower()
        
        ' All three fields must be non-empty; whitespace-only text passes this check.
        If Email = "" Or Name = "" Or Group = "" Then
            MessageBox.Show("Information missing.", ProgTitle(), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        Else
            UpdateCursor(True, Cursors.WaitCursor)
            Dim sendFtp As Boolean
            If UserCurrent.ValCode="" Then sendFtp = True
            Dim message As String=string.Empty
            Dim messageIcon As MessageBoxIcon

            PicInfoComplete.Image = ImageListGetImage(FrmBitmaps.Iml32x32, "Complete")

            ' The code is stored upper-cased and the email lower-cased, and RemoteFilename is
            ' built after both are set because it reads them back from UserCurrent.
            with UserCurrent
                .PurchaserEmail=PurchaserEmail
                .ValCode=TxtExCode.TxtText.ToUpper()
                .Email=TxtExInfoEmail.TxtText.ToLower()
                .Name=TxtExInfoName.TxtText
                .Group=TxtExInfoGroup.TxtText
                .ProgCode=ProgIdToCode(ProgInfo.Id).ToLower()
                .ComputerId=ComputerId

                ' For example, code "ABC" and program code "xy" give the prefix, then ABC~xy~1~,
                ' then the email, a tilde, the computer id and ".txt".
                .RemoteFilename=FtpStartsWithSeasonAndOrgcode() & UserCurrent.ValCode & "~" & UserCurrent.ProgCode & "~1~" & UserCurrent.Email & "~" & UserCurrent.ComputerId & ".txt"
                .Validated=True
            End with

            UserDbSave(UserCurrent, false)

            UpdateCursor(True, Cursors.Default)

            If message <> "" Then MessageBox.Show(message, ProgTitle(), MessageBoxButtons.OK, messageIcon)

            ' Setting DialogResult to OK lets a caller that used ShowDialog know the details were
            ' saved.
            DialogResult = DialogResult.OK
            Me.Close()
        End If

    End Sub

    ''' <summary>
    ''' Locks the code step so the accepted code cannot change, then shows the info panel and refits
    ''' the form.
    ''' </summary>
    Private Sub Step2()
        ButExCode.Visible = False
        TxtExCode.Enabled = False

        LabInfoTitle.Visible=True
        SplitContainerInfo.Visible=True
        UpdateHeight()
    End Sub

    Private Sub UpdateHeight()
        ' The height follows FlowMain's bottom edge plus a 50-pixel margin; for example, Top 10
        ' and Height 300 give 360. It must be recomputed after visibility changes so it picks up
        ' FlowMain's current size.
        Me.Height = FlowMain.Height+FlowMain.Top+50
    End Sub
End Class
