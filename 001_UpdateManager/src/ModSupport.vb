' Supplies help and support services: opening the matching help file, showing the support form,
' working out when support ends, and running the update-version check in the background.
' FtpVersionCheck sets ModFtp.FtpResult to Connecting and hooks the status bar button to
' HelpSupport before it starts a BackgroundWorker. The worker stores its file list in
' ModFtp.UserVersionCheckFtpFiles. FrmSupport polls FtpResult and reads that list, and the
' completion handler redraws the status button image from FtpResult.
Imports System.ComponentModel

Public Module ModSupport

    Public Sub HelpShow(ByVal Frm As Form)

        'Show help file and add proper file extension
        Dim HelpFile As String = ModCommon.PathProgFilesCommonHelp & "\" & My.Application.Info.AssemblyName

        'Adjust Help File Name
        HelpFile = HelpFile.Replace("Learn-Pro", "Quiz-Pro")
        ' These are plain substring replacements on the full path, so several program names share
        ' one help file.
        HelpFile = HelpFile.Replace("Sword-Drill", "Quiz-Pro")
        HelpFile = HelpFile.Replace("SwordDrill", "Quiz-Pro")
        HelpFile = HelpFile.Replace("Xtras", "Study-Pro")

        'Construct help file name
        Dim HelpValidations() As String = {HelpFile,
                                           HelpFile & "_" & ModCommon.ModInfo.Orgcodex.ToString,
                                           HelpFile & "_" & "ZZ"}
        ' Candidates are tried in order: the plain name, then the name with the org code suffix,
        ' then the "_ZZ" name. The first existing .chm is opened, and if none exists nothing is
        ' shown.
        For Each Validation As String In HelpValidations
            Dim Fi As New IO.FileInfo(Validation & ".chm")
            If Fi.Exists Then
                ' Err.HelpFile is set to the found path before it is passed to Help.ShowHelp.
                Err.HelpFile = Fi.FullName
                Help.ShowHelp(Frm, Err.HelpFile)
                Exit Sub
            End If
        Next

    End Sub

    Public Sub HelpSupport()

        ' Show support form
        With FrmSupport
            .ShowDialog()
            ' Disposing the default instance means the next call builds a new form, so Load runs
            ' again and rereads the version check results.
            .Dispose()
        End With

    End Sub

    Public Function HelpEnds() As Date

        ' Set support period
        Dim SupportPeriod As String = String.Empty
        ' With an empty SeasonSub, the end month and day depend on the org code. Any non-empty
        ' SeasonSub uses one fixed month and day.
        If ModCommon.ModInfo.SeasonSub = "" Then
            Select Case ModCommon.ModInfo.Orgcodex
                Case EnumOrgcodex.EVLEDEX, EnumOrgcodex.PRILANEX
                    ' The string is built in VB date-literal form from the season year and is
                    ' converted by CDate at the end.
                    SupportPeriod = "#" & ModCommon.ModInfo.Season.ToString & "/8/31#"
                Case EnumOrgcodex.TORLENOR, EnumOrgcodex.FENVAZO
                    SupportPeriod = "#" & ModCommon.ModInfo.Season.ToString & "/4/30#"
                Case Else
                    SupportPeriod = "#" & ModCommon.ModInfo.Season.ToString & "/5/30#"
            End Select
        Else
            SupportPeriod = "#" & ModCommon.ModInfo.Season.ToString & "/11/30#"
        End If

        ' Return it
        HelpEnds = CDate(SupportPeriod)

    End Function

    Public Sub FtpVersionCheck(ByVal DoIt As Boolean)

        If DoIt Then
            ' HelpSupport takes no parameters and is attached through VB relaxed delegate
            ' conversion, so clicking the status button opens the support form.
            AddHandler ModCommon.StatusBarSplitButtonCheck.Click, AddressOf HelpSupport
            ModFtp.FtpVersionCheckTssbImage(ModCommon.StatusBarSplitButtonCheck, ModFtp.EnumFtpResult.Connecting)
            ModCommon.StatusBarSplitButtonCheck.Text = ""
            ModFtp.FtpResult = ModFtp.EnumFtpResult.Connecting
            With New BackgroundWorker
                AddHandler .DoWork, AddressOf FtpVersionCheckDoWork
                AddHandler .RunWorkerCompleted, AddressOf FtpVersionCheckRunWorkerCompleted
                .RunWorkerAsync()
            End With
        End If

    End Sub

    Private Sub FtpVersionCheckDoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs)

        ' Runs on the worker thread. It compares files under the season's remote UpdateManager
        ' folder with the local program and database folders, and stores the result where
        ' FrmSupport reads it.
        ModFtp.UserVersionCheckFtpFiles = ModFtp.FtpUpdatesFindFiles(ModCommon.ModInfo.Drivers, ModFtp.EnumFtpConnectTo.BrideRexCom, "/UpdateManager/" & ModCommon.ModInfo.SeasonAndSub, "", ModCommon.PathProgFiles, ModCommon.PathAppDataDatabases, False)

    End Sub

    Private Sub FtpVersionCheckRunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs)

        ' The image shows whatever FtpResult holds once the search has returned.
        ModFtp.FtpVersionCheckTssbImage(ModCommon.StatusBarSplitButtonCheck, ModFtp.FtpResult)

    End Sub

End Module
