''' <summary>
''' Shows the support window: the support end date, the announcements page and the list of files
''' that have newer versions on the update server. Load fills the window in order. It formats the
''' date, shows the form, loads announcements, waits for the background version check started by
''' ModSupport.FtpVersionCheck, then lists outdated files from the shared
''' ModFtp.UserVersionCheckFtpFiles. The trouble-report button then uses the number of listed files
''' to decide whether to warn the user first.
''' </summary>
Public Class FrmSupport

    Private Sub FrmSupport_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        'Initialize form
        ModCommon.FrmInit(Me, My.Resources.HelpSupport_16, Nothing, PanBar, New Button() {ButExClose})

        ' The invariant culture keeps the slash separators and the month/day/year order whatever
        ' the user's regional settings are.
        LabPeriod.Text = "This version is eligible for technical support and program updates through " & ModSupport.HelpEnds.ToString("MM/dd/yyyy", System.Globalization.DateTimeFormatInfo.InvariantInfo) & "."

        ' The form is shown before the network calls and the wait loop, so the user sees the
        ' window while the version check finishes.
        Me.Show()

        Dim FtpConnectInfo As ModFtp.StructFtpConnectInfo = ModFtp.FtpConnectInfoGet(ModFtp.EnumFtpConnectTo.BrideRexCom)

        Announcements1.UpdateAnnouncements(FtpConnectInfo.Hostname & "/announcements/updatemanager.html", ModCommon.ProgInfo.Id.ToString, ModCommon.ModInfo.Orgcode)

        'Wait for Version Check Background thread to end
        While ModFtp.FtpResult = ModFtp.EnumFtpResult.Connecting
            ' ModSupport.FtpVersionCheck sets FtpResult to Connecting before it starts its worker,
            ' so this loop keeps polling until that check reports a different result.
            ModCommon.Wait(0.5!, True)
        End While

        'Display outdated files
        If ModFtp.UserVersionCheckFtpFiles.Count > 0 Then

            'Set up listview image list
            Dim ImageList1 As New ImageList()
            ' This is the only image in the list, so it sits at index 0.
            ImageList1.Images.Add(My.Resources.UpdateOutdated)
            LsvExFiles.SmallImageList = ImageList1

            'Set up columns
            ModCommon.LsvColAdd(LsvExFiles, "LocalFilename", "File", 0, HorizontalAlignment.Left, -1, True)
            ModCommon.LsvColAdd(LsvExFiles, "LocalVersion", "Your Version", 75, HorizontalAlignment.Center, -1, False)
            ModCommon.LsvColAdd(LsvExFiles, "RemoteVersion", "New Version", 75, HorizontalAlignment.Center, -1, False)
            ModCommon.LsvColWidth(LsvExFiles, "LocalFilename", True)

            'Add outdated files to the list
            For Each File In ModFtp.UserVersionCheckFtpFiles
                ' The search can return files that are already current, so only strictly older
                ' local versions become rows.
                If File.LocalVersion < File.RemoteVersion Then
                    Dim LviItem As ListViewItem = ModCommon.LsvItemAdd(LsvExFiles, False, "")
                    ModListViewEx.LsvSubitem(LviItem, "LocalFilename", File.LocalFi.Name, 0)
                    ' Subitems are filled by matching column names, so the values stay correct if
                    ' the column order changes.
                    For Each ColumnHeader As ColumnHeader In LsvExFiles.Columns
                        Select Case ColumnHeader.Name
                            Case "LocalVersion"
                                ' A negative local version leaves the Your Version cell blank, so
                                ' -1 shows as an empty cell rather than "-1".
                                If Not File.LocalVersion < 0 Then
                                    LviItem.SubItems(ColumnHeader.Name).Text = File.LocalVersion.ToString
                                End If
                            Case "RemoteVersion"
                                LviItem.SubItems(ColumnHeader.Name).Text = File.RemoteVersion.ToString
                        End Select
                    Next
                End If
            Next
        End If

        ' This also covers a check that returned files none of which were outdated.
        If LsvExFiles.Items.Count = 0 Then
            LabFiles.Text = "All files are up to date."
        End If

    End Sub

    Private Sub ButExTroubleReport_Click(sender As Object, e As EventArgs) Handles ButExTroubleReport.Click

        ' Ask before proceeding with manual trouble report if updates are available
        Dim Go As Boolean = True

        ' The list filled in Load is the only sign of pending updates that this handler uses.
        If LsvExFiles.Items.Count > 0 Then
            ' Button2 (No) is the default, so pressing Enter cancels the report.
            If MessageBox.Show("Updates are available for this program. Run Update Manager to get these files before you submit a trouble report." & vbNewLine & vbNewLine &
                               "Continue with trouble report?", ProgTitle, MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button2) = DialogResult.No Then
                Go = False
            End If
        End If

        If Go Then

            ' Set manual exception report variable
            With FrmException
                .PublicManualReport = True

                ' Show the data entry form
                .ShowDialog()
                ' Disposing the default instance makes the next use of FrmException create a fresh
                ' form with reset fields.
                .Dispose()
            End With

        End If

    End Sub

    Private Sub WebBrowserBulletins_DocumentCompleted(ByVal sender As Object, ByVal e As System.Windows.Forms.WebBrowserDocumentCompletedEventArgs)

    End Sub

End Class
