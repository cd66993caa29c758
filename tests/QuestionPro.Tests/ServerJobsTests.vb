Imports System.Reflection

''' <summary>
''' The started program's jobs against the update server that tests/servers/start-servers.sh runs
''' on this machine: the update check and Export to Device.
''' </summary>
<Collection("Started")>
Public Class ServerJobsTests
    Private ReadOnly Program As StartedProgram

    Public Sub New(Program As StartedProgram)
        Me.Program = Program
    End Sub

    <Fact>
    Public Sub UpdateCheckListsTheServedFileQuestionProLacks()
        ' The status bar's check, as its background worker runs it. The manifest lists Sample.ques
        ' for QuestionPro, and the program folder has none.
        GetType(ModSupport).GetMethod("FtpVersionCheckDoWork", BindingFlags.NonPublic Or BindingFlags.Static).Invoke(Nothing, {Nothing, Nothing})
        Assert.Equal(ModFtp.EnumFtpResult.NeedsUpdating, FtpResult)
        Assert.Equal("Sample.ques", Assert.Single(UserVersionCheckFtpFiles).RemoteFilenameEdit)
    End Sub

    <Fact>
    Public Sub ExportToDevicePostsTheSyncFileToTheServer()
        Dim Sample As String = Program.SampleCopy
        Dim Qds() As ModQues.StructQuesQd = QuesFileToQd(Sample, "", EnumSortOrder.Key, False).Take(3).ToArray
        Dim Code As String = Guid.NewGuid.ToString("N").Substring(0, 6).ToUpper
        SettingsGlobal(0, 7).Str = Code
        SettingsGlobal(0, 8).Str = ""
        Using Frm As New FrmQuesOutput With {.PublicQi = QuesFileToQi(Sample, True), .PublicQds = Qds}
            Frm.Show()
            Frm.LsvExOutput.Items.Cast(Of ListViewItem).Single(Function(I) CInt(I.Tag) = EnumQuesOutput.Device).Checked = True
            ' Posting is refused once QuesPostExpirationDate has passed, as it has: the device
            ' dialog keeps its OK and New Code disabled. The test begins behind that gate and closes
            ' the dialog with OK itself, with the sync code chosen above.
            Assert.True(Now > ModQues.QuesPostExpirationDate)
            Dim NewCodeEnabled As Boolean? = Nothing
            Using Answers As New Timer With {.Interval = 200}
                AddHandler Answers.Tick, Sub()
                                             For Each Open In Application.OpenForms.OfType(Of Form).Where(Function(F) TypeOf F Is FrmQuesOutputDevice OrElse F.GetType.Name = "MessageBoxForm").ToList
                                                 If TypeOf Open Is FrmQuesOutputDevice Then NewCodeEnabled = DirectCast(Open, FrmQuesOutputDevice).ButExNewCode.Enabled
                                                 Open.DialogResult = DialogResult.OK
                                             Next
                                         End Sub
                Answers.Start()
                GetType(FrmQuesOutput).GetMethod("ButExProcess_Click", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(Frm, {Nothing, EventArgs.Empty})
            End Using
            Assert.False(NewCodeEnabled)
        End Using
        Dim Posted As FileInfo = Assert.Single(New DirectoryInfo(PathAppDataQuestionProSyncFiles).GetFiles(FtpStartsWithSeasonAndOrgcode() & Code & "~*.txt"))
        Dim Served As New ModFtp.StructFtpFile With {.ConnectTo = ModFtp.EnumFtpConnectTo.BrideRexCom, .RemoteRoute = "/app/question-pro_sync",
            .RemoteFilename = Posted.Name, .LocalFi = New FileInfo(Path.Combine(Program.Folder("Served"), Posted.Name))}
        Assert.True(FtpDownload(Served))
        Dim Lines() As String = File.ReadAllLines(Served.LocalFi.FullName)
        Assert.Equal(3, Lines.Length)
        For n As Integer = 0 To 2
            Dim Fields() As String = Lines(n).Split("~"c)
            Assert.Equal({Qds(n).Key.ToString("0000"), Qds(n).Header, Qds(n).Question}, {Fields(0), Fields(9), Fields(10)})
            Assert.Contains("--" & Qds(n).Answer & " [" & TextData.Verses(Qds(n).RefxLow).Ref & "]", Fields(11))
        Next
    End Sub

End Class
