''' <summary>
''' A startup picker shows projects as a grid with one row per orgcode and one column per season,
''' illustrated with cover-art images. Clicking a project cell saves its season and orgcode to
''' settings and closes the form. FormClosing refuses to close until a season is stored, then copies
''' the choice into ModInfo. Closed then records the mode flags. Load finds projects by scanning
''' folder names, which must start with a season followed by an orgcode.
''' </summary>
Class FrmOrg


    Private Sub FrmOrg_Closed(sender As Object, e As EventArgs) Handles Me.Closed
        ' Closed fires only when FormClosing did not cancel, so these flags are set only once a
        ' season selection exists.
        UseOrgForModes = True
        AdminModeFromOrg = ChkAdminMode.Checked
    End Sub

    Private Sub FrmOrg_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        If My.Settings.StartSeasonAndSub = "" Then
            MessageBox.Show("Select a text.")
            ' Keeps the form open until a cell click, or an earlier run, has stored a season.
            e.Cancel = True

        Else
            ModInfo.SeasonAndSub = My.Settings.StartSeasonAndSub
            ' Val reads the leading number, so "12fall" gives season 12.
            ModInfo.Season = CInt(Val(My.Settings.StartSeasonAndSub))
            ModInfo.SeasonSub = SeasonSubFromSeasonAndSub(My.Settings.StartSeasonAndSub)
            ModInfo.Orgcodex = OrgcodeOrgcodex(My.Settings.StartOrgcode)
            ModInfo.Theme = ThemeFromProjects(My.Settings.StartSeasonAndSub, My.Settings.StartOrgcode)
        End If

    End Sub

    Private Sub FrmOrg_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles Me.KeyPress
        Select Case e.KeyChar
            ' Enter closes through the normal path, so the FormClosing check still applies.
            Case ChrW(Keys.Return) : Me.Close()

        End Select
    End Sub

    Private Sub FrmOrg_Load(sender As Object, e As EventArgs) Handles Me.Load
        Dim Ico As Icon = Icon.ExtractAssociatedIcon([System].Reflection.Assembly.GetExecutingAssembly().Location)
        PicProg.Image = Ico.ToBitmap
        LabProg.Text = ProgInfo.Id.ToString

        Me.Height = 600
        ' Stretches the list to the bottom of the client area of the 600 px form, leaving 7 px.
        LsvExOrg.Height = Me.ClientSize.Height - LsvExOrg.Top - 7
        Me.CenterToScreen()

        LsvExOrg.FullRowSelect = False
        LsvColAdd(LsvExOrg, "", "", 0, HorizontalAlignment.Left, "", False)
        LsvColAdd(LsvExOrg, "Orgcode", "", 84, HorizontalAlignment.Left, "", False)

        Dim FolderPattern As String = String.Empty
        Dim Folder As String = String.Empty
        ' The first true flag picks the folder. Development mode takes any folder starting with
        ' "2". Debug mode wants the major version plus SeasonSub, then a space.
        Select Case True
            Case DevelopmentMode : Folder = "C:\Users\DevUser\Documents\Quiz Projects\Development" : FolderPattern = "2*"
            Case DebugMode : Folder = SystemProgramFilesDirectory : FolderPattern = CStr(My.Application.Info.Version.Major) & ModInfo.SeasonSub & " *"
        End Select
        Dim ProjectsWithoutCopy As New List(Of String)
        Dim Info As New IO.DirectoryInfo(Folder)
        ' A folder named "21fall ABC Space Trip" gives season "21fall", orgcode "ABC" and theme
        ' "Space Trip". Names containing " COPY" in any case are skipped, and so are orgcodes not
        ' listed in the slash-delimited ProgInfo.Orgcodes.
        For Each Dir As IO.DirectoryInfo In Info.GetDirectories(FolderPattern)
            If Not Dir.Name.ToUpper.Contains(" COPY") Then
                Dim Parts() As String = Dir.Name.Split(" ")
                Dim DirSeason As String = Parts(0)
                Dim Orgcode As String = Parts(1)
                Dim Theme As String = String.Empty
                If Parts.Length > 2 Then
                    For Cnt As Integer = 2 To Parts.GetUpperBound(0)
                        Theme &= Parts(Cnt) & " "
                    Next
                End If
                Theme = Theme.Trim
                If ProgInfo.Orgcodes.Contains("/" & Orgcode & "/") Then
                    ProjectsWithoutCopy.Add(DirSeason & "~" & Orgcode)
                End If
            End If
        Next

        Dim CoverArtFolders As New List(Of String)
        Dim CoverArt As New IO.DirectoryInfo("C:\Users\DevUser\Documents\Quiz Projects\Graphics\Covers")
        If CoverArt.Exists Then
            ' Only folders starting with "20" are collected. The image list is built at 60x80, and
            ' its width also sets each season column's width.
            For Each Dir As IO.DirectoryInfo In CoverArt.GetDirectories("20*")
                CoverArtFolders.Add(Dir.Name)
            Next
        End If
        Dim Il As ImageList = CoverArtPopImagelist(CoverArtFolders, New Size(60, 80), 6, Nothing, My.Settings.StartSeasonAndSub, My.Settings.StartOrgcode)
        LsvExOrg.SmallImageList = Il
        Dim Quarters As Integer = 6 'assume every orgcode does at least this many quarters
        ' With no project the list is left empty. The first one found sets the first season column.
        If ProjectsWithoutCopy.Count = 0 Then Exit Sub
        Dim FirstSplit() As String = ProjectsWithoutCopy(0).Split("~")
        Dim Season As String = FirstSplit(0)
        Dim Seasons As New List(Of String)
        ' Six columns alternate from the first project's season. A "fall" season steps to the next
        ' number through Val plus 1, and any other season gets "fall" appended, so "21fall" yields
        ' 21fall, 22, 22fall, 23, 23fall, 24.
        For Cnt As Integer = 1 To Quarters
            Seasons.Add(Season)
            LsvColAdd(LsvExOrg, "Col" & Season, Season, Il.ImageSize.Width, HorizontalAlignment.Center, "", True)
            If Season.Contains("fall") Then
                Season = (Val(Season) + 1).ToString
            Else
                Season &= "fall"
            End If
        Next

        Dim LastOrgcodex As EnumOrgcodex?
        ' Enum values are visited in declaration order. Each value gets at most one row, created
        ' at its first project within the season columns; LastOrgcodex stops a second row for the
        ' same value.
        For Each Orgcodex As EnumOrgcodex In [Enum].GetValues(GetType(EnumOrgcodex))
            Dim Lvi As New ListViewItem
            For Each Project As String In ProjectsWithoutCopy
                Dim Split() As String = Project.Split("~")
                Dim SeasonA As String = Split(0)
                Dim OrgcodeA As String = Split(1)
                If Seasons.Contains(SeasonA) Then
                    If OrgcodeA = Orgcodex.ToString Then
                        If Not LastOrgcodex.HasValue OrElse Orgcodex <> LastOrgcodex.Value Then
                            LastOrgcodex = Orgcodex
                            Lvi = LsvItemAdd(LsvExOrg, False, "")
                            With Lvi
                                .BackColor = OrgcodexColor(OrgcodeOrgcodex(OrgcodeA))
                                .ForeColor = Color.White
                                .Font = New Font(.Font.Name, 14, FontStyle.Bold)
                                LsvSubitem(Lvi, "Orgcode", Orgcodex.ToString, "")
                                For Each Season2 In Seasons
                                    ' Every season cell first receives the enum name as its last
                                    ' argument; cells that hold a real project are set again
                                    ' below.
                                    LsvSubitem(Lvi, "Col" & Season2, "", Orgcodex.ToString)
                                Next
                            End With
                        End If
                        Dim Project2 As String = SeasonA & "_" & OrgcodeA.ToLower
                        ' The last argument becomes season, underscore, then the lowercase
                        ' orgcode, for example "21fall_abc".
                        LsvSubitem(Lvi, "Col" & SeasonA, "", Project2)
                        ' Only project cells get a tag, and the mouse handler uses it to tell
                        ' clickable cells apart.
                        Lvi.SubItems("Col" & SeasonA).Tag = SeasonA & "~" & OrgcodeA
                        If SeasonA = My.Settings.StartSeasonAndSub And OrgcodeA = My.Settings.StartOrgcode Then
                            ' Scrolls to the project chosen last time.
                            Lvi.EnsureVisible()
                        End If
                    End If
                End If
            Next
        Next

    End Sub

    Private Sub LsvExOrg_MouseDown(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles LsvExOrg.MouseDown
        Dim Hti As ListViewHitTestInfo = LsvExOrg.HitTest(e.X, e.Y)
        ' Untagged cells, such as the orgcode column and empty seasons, fall through and do
        ' nothing.
        If Hti.SubItem IsNot Nothing AndAlso Hti.SubItem.Tag <> "" Then
            Dim Split() As String = Hti.SubItem.Tag.Split("~")
            My.Settings.StartSeasonAndSub = Split(0)
            My.Settings.StartOrgcode = Split(1)
            ' Saved before Close so that the FormClosing check sees the new season.
            My.Settings.Save()
            Me.Close()
        End If
    End Sub
End Class
