' Runs a fixed sequence of FTP checks against the update server when the form loads: it lists the
' update folder, downloads the manifest, uploads a throwaway text file and then deletes it. Each
' check adds one list-view row, with a result icon and a status message. The status variable is
' reset to "Success" before each check and overwritten on failure. Afterwards the text of all rows
' is emailed as a summary, and the shared progress, message and cursor state is reset.
Imports System.IO

Public Class FrmFtpTest
  Private Const ColnameResult As String = "Result"
  Private Const ColnameAction As String = "Action"

  Private Sub FrmFtpTest_Load(sender As Object, e As EventArgs) Handles Me.Load
    FrmInit(Me, ImageListGetImage(FrmBitmaps.Iml16x16, "FtpCheck"), "", PanBar, New Button() {ButExOk})
    UpdateCursor(True, Cursors.WaitCursor)
    LsvExTest.SmallImageList = FrmBitmaps.Iml16x16
    ' This narrow column holds only the success or failure icon, which is set by image key.
    LsvColAdd(LsvExTest, ColnameResult, "", 17, HorizontalAlignment.Left, "", True)
    LsvColAdd(LsvExTest, ColnameAction, ColnameAction, 200, HorizontalAlignment.Left, "", False)
    LsvColAdd(LsvExTest, "Error", "Message", 400, HorizontalAlignment.Left, "", False)
    ' The form is shown before the blocking FTP calls so the rows appear as they are added; each
    ' Refresh repaints the list before the next call.
    Show()
    Dim status As String = "Success"
    Dim lviSub As ListViewItem
    lviSub = LsvItemAdd(LsvExTest, False, "")
    lviSub.SubItems(ColnameAction).Text = "Checking for updates"
    LsvExTest.Refresh()
    ' Any empty result counts as a connection error, including an empty folder.
    Dim FtpFiles = FtpDirFiles(EnumFtpConnectTo.BrideRexCom, "/UpdateManager/" & ModInfo.SeasonAndSub, "", True, False, False)
    If FtpFiles.Count > 0 Then
      LsvSubitem(lviSub, ColnameResult, "", "ActionSuccess")
    Else
      LsvSubitem(lviSub, ColnameResult, "", "ActionFailure")
      status = "Connection error"
    End If
    lviSub.SubItems("Error").Text = status

    status = "Success"
    lviSub = LsvItemAdd(LsvExTest, False, "")
    lviSub.SubItems(ColnameAction).Text = "Downloading a file"
    LsvExTest.Refresh()
    Dim MyRemoteFile As StructFtpFile
    With MyRemoteFile
      ' The manifest goes to a temporary file, which is deleted only after a successful download.
      .LocalFi = New FileInfo(PathAppDataTemp & "\Temp.xml")
      .ConnectTo = EnumFtpConnectTo.BrideRexCom
      .RemoteRoute = "/UpdateManager/" & ModInfo.SeasonAndSub
      .RemoteFilename = "Manifest.xml"
    End With
    FtpDownload(MyRemoteFile, "")
    If MyRemoteFile.Success Then
      LsvSubitem(lviSub, ColnameResult, "", "ActionSuccess")
      MyRemoteFile.LocalFi.Delete()
    Else
      LsvSubitem(lviSub, ColnameResult, "", "ActionFailure")
      status = "Download error"
    End If
    lviSub.SubItems("Error").Text = status

    status = "Success"
    lviSub = LsvItemAdd(LsvExTest, False, "")
    lviSub.SubItems(ColnameAction).Text = "Uploading a file"
    LsvExTest.Refresh()
    ' The random number is zero-padded to ten digits and cut to ten, so 42 gives "0000000042".
    Dim MyTest = New FileInfo(PathDocs & "\" & ModInfo.Orgcodex.ToString & "_" & RandomGet(0, -1).ToString("0000000000").Substring(0, 10) & ExtWithDot(EnumExt.txt))
    FileWriteAllText(MyTest.FullName, "Test", False)
    ' The download struct is reused, with every field the upload needs overwritten.
    MyRemoteFile.LocalFi = MyTest
    MyRemoteFile.ConnectTo = EnumFtpConnectTo.BrideRexCom
    MyRemoteFile.RemoteRoute = "/UpdateManager"
    MyRemoteFile.RemoteFilename = MyTest.Name
    ' The delete row is added only after a successful upload, because otherwise there is no remote
    ' file to remove.
    If FtpUpload(MyRemoteFile, True, "", status) Then
      LsvSubitem(lviSub, ColnameResult, "", "ActionSuccess")
      lviSub.SubItems("Error").Text = status

      status = "Success"
      lviSub = LsvItemAdd(LsvExTest, False, "")
      lviSub.SubItems(ColnameAction).Text = "Deleting a file"
      LsvExTest.Refresh()
      If FtpDelete(EnumFtpConnectTo.BrideRexCom, MyRemoteFile.RemoteRoute, MyTest.Name, "", status) Then
        LsvSubitem(lviSub, ColnameResult, "", "ActionSuccess")
      Else
        LsvSubitem(lviSub, ColnameResult, "", "ActionFailure")
      End If
      lviSub.SubItems("Error").Text = status
    Else
      LsvSubitem(lviSub, ColnameResult, "", "ActionFailure")
    End If
    lviSub.SubItems("Error").Text = status

    ' The first line names the computer, then one line per row with its action and message, joined
    ' with "<br>" breaks.
    Dim lines As New List(Of String) From {"From " & ComputerNameGet}
    For Each lvi As ListViewItem In LsvExTest.Items
      lines.Add(lvi.SubItems(ColnameAction).Text & " - " & lvi.SubItems("Error").Text)
    Next
    EmailSend(EnumFtpConnectTo.BrideRexComEmail, "UpdateManager", "support@vendor.example", "office@vendor.example", "Internet Test Results", Join(lines.ToArray, "<br>"), True, True, False)
    UpdateProgress(True, 0L, 0L, "")
    UpdateMessage(True, "", False)
    UpdateCursor(True, Cursors.Default)
  End Sub

End Class
