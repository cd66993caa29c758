' Lists the current user's locally synced question files in a grouped, checkable list, and deletes
' checked files from both the server folder and the local disk. Load defines the columns and calls
' FilesPop. The delete handler builds one StructFtpFile per checked row and passes the batch to
' FtpDelete. It then removes local copies according to each file's result and calls FilesPop again
' to rebuild the list.
Imports System.Net.Http
Imports System.IO
Imports System.Security.Cryptography.X509Certificates

Public Class FrmSyncFiles

  Private Sub FrmSyncFiles_Load(sender As Object, e As EventArgs) Handles MyBase.Load

    FrmInit(Me, ImageListGetImage(FrmBitmaps.ImlQues, "QuesOutputApp"), "Synced Files", PanBar, {ButExClose})

    '....ListView initialization
    LsvExFiles.Initialized = False
    ' The delete handler reads each checked row's local path with the same "Local Fullname" key,
    ' so that key must match in both places.
    LsvColAdd(LsvExFiles, "Checkbox", "", 20, HorizontalAlignment.Left, -1) 'checkbox
    LsvColAdd(LsvExFiles, "Code", "Code")                                   'text
    LsvColAdd(LsvExFiles, "Filename", "Filename", 200)                      'text
    LsvColAdd(LsvExFiles, "Category", "Category", 150)                      'text
    LsvColAdd(LsvExFiles, "Remote Path", "Remote Path", 0)                  'text
    LsvColAdd(LsvExFiles, "Remote Filename", "Remote Filename", 0)          'text
    LsvColAdd(LsvExFiles, "Local Fullname", "Local Fullname", 0)            'text
    LsvExFiles.Initialized = True

    FilesPop()

    Return

  End Sub

  Private Sub ButExDelete_Click(sender As Object, e As EventArgs) Handles ButExDelete.Click

    Dim ErrorBox As String = String.Empty
    Dim Iconx As MessageBoxIcon = MessageBoxIcon.Exclamation

    ' This Do block runs once. Each Exit Do jumps to the message check below, so a missing
    ' selection or a declined prompt ends the handler without touching any file.
    Do

      If LsvExFiles.CheckedItems.Count <= 0 Then
        ErrorBox = "Checkbox at least 1 file."
        Exit Do
      End If

      ' Button2 (No) is the default, so pressing Enter cancels instead of deleting.
      If MessageBox.Show("Delete all checkboxed files from your computer and also the server?",
                          ProgTitle(), MessageBoxButtons.YesNo, MessageBoxIcon.Question,
                          MessageBoxDefaultButton.Button2) <> Windows.Forms.DialogResult.Yes Then Exit Do

      UpdateCursor(True, Cursors.WaitCursor)

      Dim LstStruct As New List(Of ModFtp.StructFtpFile)

      For Each LsviX As ListViewItem In LsvExFiles.CheckedItems

        Dim SfileX As New ModFtp.StructFtpFile()

        SfileX.LocalFi = New FileInfo(LsviX.SubItems("Local Fullname").Text)
        SfileX.ConnectTo = ModFtp.EnumFtpConnectTo.BrideRexCom
        ' The server path is a fixed folder plus the local name, so a local C:\Data\q1.txt maps to
        ' q1.txt in /app/question-pro_sync.
        SfileX.RemoteRoute = "/app/question-pro_sync"
        SfileX.RemoteFilename = SfileX.LocalFi.Name
        LstStruct.Add(SfileX)

      Next

      If FtpDelete(LstStruct, "File(s)", "") = True Then
        Iconx = MessageBoxIcon.Information
      Else
      End If

      ' A local file is deleted only when its own server delete has succeeded.
      For Each SfileX As ModFtp.StructFtpFile In LstStruct
        If SfileX.Success Then SfileX.LocalFi.Delete()
      Next

      FilesPop()

      UpdateCursor(True, Cursors.Default)

      Exit Do

    Loop

    If ErrorBox <> "" Then
      Call MessageBox.Show(ErrorBox, ProgTitle(), MessageBoxButtons.OK, Iconx)
    Else
    End If

  End Sub

  Private Sub FilesPop()

    UpdateCursor(True, Cursors.WaitCursor)

    LsvExFiles.Items.Clear()
    LsvExFiles.Groups.Clear()

    Dim LstQues As List(Of StructQuesSyncFile) = QuesSyncFilesGetFromLocal(UserCurrent.Email)

    If LstQues.Count > 0 Then

      For Each QueX As StructQuesSyncFile In LstQues
        ' Each record adds its own group headed by its Code, so two records that share a Code give
        ' two groups with the same header.
        Dim LsvgX As New ListViewGroup(QueX.Code, HorizontalAlignment.Left)
        LsvExFiles.Groups.Add(LsvgX)
      Next

      Call QuesSyncFilesPopListview(LsvExFiles, LstQues, False)

    End If

    UpdateCursor(True, Cursors.Default)

    Return

  End Sub

End Class

#Region "Resources"

#End Region

#Region "Designer - FrmSyncFiles"


#End Region
