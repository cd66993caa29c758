Imports System.IO

Public Class FrmUserReg

    ''' <summary>
    ''' False until "Check Again" is clicked, so the first status update on load shows "not found"
    ''' unless the caller set this before showing the form.
    ''' </summary>
    Public PublicRegDownloaded As Boolean

    Private Const ColNamePlayer As String = "Player"
    Private Const ColNameGrade As String = "Grade"

    Private Sub FrmUserReg_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        FrmInit(Me, My.Resources.User_16, "", Nothing, ButExCode, ButExInfo)
        Me.Text &= " for " & ProgTitle() & " " & ProgInfo.Version

        LabWelcome.Text = LabWelcome.Text.Replace("Bible Bowl", BibleBowlQuiz(ModInfo.Orgcodex))

        ' The first column holds the item text, which is always empty here.
        LsvColAdd(LsvExPlayers, "", "", 0, HorizontalAlignment.Left, -1, False)
        LsvColAdd(LsvExPlayers, ColNamePlayer, ColNamePlayer, 0, HorizontalAlignment.Left, -1, False)
        LsvColAdd(LsvExPlayers, ColNameGrade, ColNameGrade, 50, HorizontalAlignment.Right, -1, False)
        LsvColWidth(LsvExPlayers, ColNamePlayer, True)

        PicCodeStep.Image = ImageListGetImage(FrmBitmaps.Iml32x32, "Step1")
        PicInfoStep.Image = ImageListGetImage(FrmBitmaps.Iml32x32, "Step2")

        LabExCodeComputerId.Lab.Text = ComputerId

        UpdateHeight()

        TxtExCode.Focus()
        TxtExCode.Txt.Focus()

        TxtExCode.Txt.Text = UserCurrent.Email
        TxtExInfoEmail.Txt.Text = UserCurrent.Email
        TxtExInfoName.Txt.Text = UserCurrent.Name
        TxtExInfoGroup.Txt.Text = UserCurrent.Group

        UpdateStatus()

    End Sub

    Private Sub LabExCodeComputerId_LabMouseClick(sender As Object, e As EventArgs) Handles LabExCodeComputerId.LabMouseClick

        Dim strText As String = LabExCodeComputerId.Lab.Text

        ClipboardSetText(strText, TextDataFormat.Text)

        MessageBox.Show("Computer Id Pasted to clipboard:" & vbCrLf & vbCrLf & strText, ProgTitle(), MessageBoxButtons.OK)

    End Sub

    Private Sub ButExCode_Click(sender As Object, e As EventArgs) Handles ButExCode.Click

        ' UpdateStatus matches on UserCurrent.Email, not the text box, so the email has to be
        ' stored before the status refresh.
        UserCurrent.Email = TxtExCode.Txt.Text

        ' do not force lookup internet
        UserDbSave(UserCurrent, False)

        ' see if registration information exists
        PublicRegDownloaded = UserRegDownloadCsv(False, False)

        ' update status
        UpdateStatus()

    End Sub

    Private Sub ButExInfo_Click(sender As Object, e As EventArgs) Handles ButExInfo.Click

        ' go save record

        Dim strEmail As String = TxtExCode.Txt.Text
        Dim strInfoEmail As String = TxtExInfoEmail.Txt.Text
        Dim strInfoName As String = TxtExInfoName.Txt.Text
        Dim strInfoGroup As String = TxtExInfoGroup.Txt.Text
        Dim strIsDownload As String = ProgIdToCode(ProgInfo.Id).ToLower
        ' Stays False unless the user has no validation code yet. It is passed straight to
        ' UserDbSave.
        Dim blnPublicValDownload As Boolean
        Dim strError As String
        Dim iconMsg As MessageBoxIcon

        ' All three fields must be non-empty; whitespace alone passes.
        If strInfoEmail = "" Or strInfoName = "" Or strInfoGroup = "" Then
            MessageBox.Show("Information missing.", ProgTitle(), MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Exit Sub
        End If

        ' set cursor
        UpdateCursor(True, Cursors.WaitCursor)

        ' see if this is initial download
        If UserCurrent.ValCode = "" Then
            ' this is the user's first download; will be generating a public validation code
            blnPublicValDownload = True
        End If

        ' reset messages
        strError = ""

        ' update picture
        PicInfoComplete.Image = ImageListGetImage(FrmBitmaps.Iml32x32, "Complete")

        ' copy entered information into the user record
        UserCurrent.Name = strInfoName
        UserCurrent.Group = strInfoGroup

        ' go update user and download new cert
        UserDbSave(UserCurrent, blnPublicValDownload)

        ' reset cursor
        UpdateCursor(True, Cursors.Default)

        ' show error, if any
        If strError <> "" Then MessageBox.Show(strError, ProgTitle(), MessageBoxButtons.OK, iconMsg)

        ' set result (indicates to calling routine that reg record was added/updated)
        DialogResult = DialogResult.OK

        ' close this form
        Close()

    End Sub

    Private Sub Step2()

        ButExCode.Visible = False
        TxtExCode.Enabled = False
        LabInfoTitle.Visible = True
        SplitContainerInfo.Visible = True

        UpdateHeight()

    End Sub

    Private Sub UpdateHeight()

        ' FlowMain shrinks with hidden sections, so the form follows it. With the designer values
        ' this is 81 + 325 + 50 = 456.
        Me.Height = FlowMain.Height + FlowMain.Top + 50

    End Sub

    Private Sub UpdateStatus()

        ' clear list
        LsvExPlayers.Items.Clear()
        ' Hidden first so an earlier "not found" message goes away once a later download succeeds.
        LabStatus.Visible = False

        ' see if worksheet was properly downloaded
        If PublicRegDownloaded Then

            ' see if email was entered
            If UserCurrent.Email <> "" Then

                ' file should be here
                Dim fi As FileInfo = UserRegGetFi(False)

                ' read contents into memory
                Dim lstReg As List(Of StructRegInfo) = UserRegDownloadReadInfosFromCsv(fi)

                ' make sure there are entries
                If lstReg.Count > 0 Then

                    ' update local sqlite db
                    UserRegInfosToDb(lstReg)

                    ' loop thru and look for current user
                    For Each item As StructRegInfo In lstReg
                        ' compare emails ignoring case
                        If item.GroupEmail.ToLower = UserCurrent.Email.ToLower Then
                            ' found user, show them
                            Dim lviItem As ListViewItem
                            ' Only rows whose group email matches are listed, but all downloaded
                            ' rows were already written to the local database above.
                            lviItem = LsvItemAdd(LsvExPlayers, False, "")
                            For Each colhdr As ColumnHeader In LsvExPlayers.Columns
                                Select Case colhdr.Name
                                    Case ColNamePlayer
                                        ' Subitems are looked up by the column's Name, so the
                                        ' names given in LsvColAdd must stay equal to
                                        ' ColNamePlayer and ColNameGrade. The text is
                                        ' "Last/First".
                                        lviItem.SubItems(colhdr.Name).Text = item.PlayerLastName & "/" & item.PlayerFirstName
                                    Case ColNameGrade
                                        lviItem.SubItems(colhdr.Name).Text = item.PlayerGrade.ToString
                                End Select
                            Next
                        End If
                    Next

                Else

                    ' zero entries; something bad happened
                End If
            Else

                ' no head sponsor email entered yet

            End If
        Else

            ' no registrations found
            LabStatus.Text = "No registration information found yet."
            LabStatus.Visible = True

        End If

        ' The count comes from the rows just added, so it drops to 0 when the download failed, no
        ' email is set, the file had no entries or none matched.
        LabRegisteredPlayersCount.Text = LsvExPlayers.Items.Count.ToString

    End Sub

End Class
