''' <summary>
''' Start window of the updater: on load it sets up the form and status bar and shows announcements
''' fetched from a page on the FTP connection's host. The buttons open an FTP test dialog, wipe and
''' rebuild the app-data folders, file a manual trouble report, or run the update. The update path
''' configures FrmFtp with a season-specific route, the target folders and version checking, then
''' shows it modally. If FrmFtp reports that the updater itself must be replaced, the code writes a
''' batch file to the temp folder and starts it elevated. The window then closes so that the running
''' executable can be swapped.
''' </summary>
Public Class FrmStart

    Private Sub FrmStart_Load(sender As Object, e As EventArgs) Handles Me.Load
        FrmInit(Me, Nothing, FormGetTitle("", "", True), PanBar, New Button() {ButExOk, ButExCancel})

        ButExOk.Text = "Find Files to Update"

        StatusBarInit(Nothing, ToolStripStatusLabelMessage, ToolStripProgressBar1, ToolStripStatusLabelProgress)

        Dim ThisFtpConnectInfoX = FtpConnectInfoGet(EnumFtpConnectTo.BrideRexCom)
        ' The announcements URL is the FTP host name joined to a fixed page path, so it follows
        ' whatever host the connection info supplies.
        Dim Url As String = String.Concat(ThisFtpConnectInfoX.Hostname,
            "/announcements/updatemanager.html")
        Announcements1.UpdateAnnouncements(Url, ProgInfo.Id.ToString, ModInfo.Orgcode)

    End Sub

    Private Sub ButTest_Click(sender As Object, e As EventArgs) Handles ButExTest.Click
        With FrmFtpTest
            .ShowDialog()
            .Dispose()
        End With
    End Sub

    Private Sub ButReset_Click(sender As Object, e As EventArgs) Handles ButExReset.Click
        Dim Message = String.Concat("Are you sure you want to reset? This will delete all program settings for all ",
            BibleBowlQuiz(ModInfo.Orgcodex), " software.")
        ' The default button is Button2 (No), so pressing Enter cancels, and any answer other than
        ' Yes leaves everything untouched.
        If MessageBox.Show(Message, ProgTitle, MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button2) <> DialogResult.Yes Then
            Exit Sub
        End If

        Dim ThesePaths() As String = {PathAppData}
        For Each ThisPath In ThesePaths
            Dim ThisDirInfo As New IO.DirectoryInfo(ThisPath)
            If ThisDirInfo.Exists Then
                ' The recursive delete removes every subfolder and file under the app-data root.
                ThisDirInfo.Delete(True)
            End If
        Next
        ' The jobs write into these folders, so they are made again as CommonStart makes them.
        For Each ThisPath In {PathAppDataDatabases, PathAppDataDownloads, PathAppDataLogs, PathAppDataSettings, PathAppDataTemp, PathAppDataUndo}
            IO.Directory.CreateDirectory(ThisPath)
        Next

        MessageBox.Show("Done.", ProgTitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
    End Sub

    Private Sub ButExCancel_Click(sender As Object, e As EventArgs) Handles ButExCancel.Click
        Me.Close()
    End Sub

    Private Sub ButExOk_Click(sender As Object, e As EventArgs) Handles ButExOk.Click
        UpdateCursor(True, Cursors.WaitCursor)

        With FrmFtp
            .PublicConnectTo = EnumFtpConnectTo.BrideRexCom
            ' The route includes the season-and-sub value, so each season pulls from its own
            ' server folder.
            .PublicRoute = "/UpdateManager/" & ModInfo.SeasonAndSub
            .PublicPathTo = PathProgFiles
            .PublicPathToUpdateables = PathAppDataDatabases
            .PublicPattern = String.Empty
            .PublicUseVersions = True
            .ShowDialog()

            ' The flag is read after ShowDialog returns but before Dispose below, while the form's
            ' state is still available.
            If .PublicUpdateManagerFlag = True Then
                ' create a bat file to replace updatemanager.exe
                Dim Lines As New List(Of String) From {
                        "@ECHO off",
                        "ECHO Updating Update Manager... PLEASE DO NOT CLOSE THIS WINDOW>CON",
                        "SET delay=10",
                        "TIMEOUT /t %delay% >nul",
                        "DEL " & Quotes(PathProgFiles & "\UpdateManager.exe"),
                        "REN " & Quotes(PathProgFiles & "\XUpdateManager.exe") & " " & Quotes("UpdateManager.exe"),
                        "ECHO All done>CON",
                        "SET delay=2",
                        "TIMEOUT /t %delay% >nul"
                        }
                Dim FiBatch As New IO.FileInfo(String.Concat(PathAppDataTemp,
                            "\", "UpdateManager.exe".Replace(".exe", ".bat")))
                If FiBatch.Exists Then FiBatch.Delete()
                ' Passing False writes no byte-order mark; with one, stray bytes would precede
                ' "@ECHO off" and cmd would misread the first command.
                Dim encoding = New System.Text.UTF8Encoding(False)
                Using s As New IO.StreamWriter(FiBatch.FullName, False, encoding)
                    s.WriteLine(Join(Lines.ToArray, vbCrLf))
                End Using
                Try
                    Dim ThisProcStartInfo As New ProcessStartInfo
                    With ThisProcStartInfo
                        .FileName = FiBatch.FullName
                        ' The "runas" verb works only with UseShellExecute and requests elevation;
                        ' if the user declines, Process.Start throws, and the Catch below reports
                        ' it.
                        .Verb = "runas"
                        .UseShellExecute = True
                    End With
                    ' The Using block only releases the process handle and does not wait for it.
                    ' The batch file's ten-second TIMEOUT gives this program time to close, so its
                    ' executable is no longer locked when DEL runs.
                    Using ThisProcess = Process.Start(ThisProcStartInfo)

                    End Using
                Catch ex As Exception
                    MessageBox.Show(String.Concat("Update Manager could not be updated. ", ex.Message),
                        ProgTitle, MessageBoxButtons.OK, MessageBoxIcon.Error)
                End Try


            End If

            .Dispose()
        End With

        UpdateCursor(True, Cursors.Default)

        ' The form closes after every update attempt, and this close is what lets the batch file
        ' replace the executable.
        Close()

    End Sub

    Private Sub ButExTroubleReport_Click(sender As Object, e As EventArgs) Handles ButExTroubleReport.Click
        With FrmException
            ' Marks the report as user-initiated rather than raised by an exception.
            .PublicManualReport = True
            .ShowDialog()
            .Dispose()
        End With
    End Sub

End Class
