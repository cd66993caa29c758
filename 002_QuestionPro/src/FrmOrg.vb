' A picker form that lists season and orgcode folders found on disk as rows under six season
' columns, each cell sized to the cover art images, and lets a click pick one pair. Load scans a
' root folder chosen by DevelopmentMode or DebugMode and keeps names whose second space-separated
' part is listed in ProgInfo.Orgcodes. It then builds one row per EnumOrgcodex value that has
' folders. Clicking a tagged cell saves the pair to My.Settings and closes the form. FormClosing
' keeps the form open while no start season is stored and otherwise fills ModInfo from the saved
' values. Closed then records the admin mode choice.
Imports System.IO
Imports System.Reflection
Friend Class FrmOrg

    Private Sub FrmOrg_Closed(sender As Object, e As EventArgs) Handles Me.Closed

        ' Closed runs only after FormClosing has let the close go ahead, so these globals are set
        ' only once a start season is stored.
        UseOrgForModes = True
        AdminModeFromOrg = ChkAdminMode.Checked

    End Sub
    Private Sub FrmOrg_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing

        ' Enter and cell clicks both call Close, so each way out passes this check; cancelling
        ' keeps the picker open.
        If My.Settings.StartSeasonAndSub = "" Then
            MessageBox.Show("Select a text.")
            e.Cancel = True
        Else
            ModInfo.SeasonAndSub = My.Settings.StartSeasonAndSub
            ' Val reads only the leading digits, so a stored value such as "2024fall" gives a
            ' Season of 2024.
            ModInfo.Season = Val(My.Settings.StartSeasonAndSub)
            ModInfo.SeasonSub = SeasonSubFromSeasonAndSub(My.Settings.StartSeasonAndSub)
            ModInfo.Orgcodex = OrgcodeOrgcodex(My.Settings.StartOrgcode)
            ModInfo.Theme = ThemeFromProjects(My.Settings.StartSeasonAndSub, My.Settings.StartOrgcode)

        End If
    End Sub
    Private Sub FrmOrg_KeyPress(sender As Object, e As KeyPressEventArgs) Handles Me.KeyPress

        Select Case e.KeyChar
            ' Enter goes through Close, so it still hits the FormClosing check.
            Case ChrW(Keys.Return)
                Close()
        End Select

    End Sub
    Private Sub FrmOrg_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load

        'GET ICON
        Dim icConIcon As Icon = Icon.ExtractAssociatedIcon(Assembly.GetExecutingAssembly().Location)
        'SET PROGRAM LOGO
        PicProg.Image = icConIcon.ToBitmap
        'SET PROGRAM NAME 
        LabProg.Text = ProgInfo.Id.ToString

        'DISPLAY
        Me.Height = 600

        ' Fits the list to the client area below its top with a 7 pixel margin, so it must follow
        ' the height change.
        LsvExOrg.Height = Me.ClientSize.Height - LsvExOrg.Top - 7
        CenterToScreen()

        'LISTVIEW
        LsvExOrg.FullRowSelect = False
        ' The zero-width first column holds the item text, so all visible data goes in subitems.
        LsvColAdd(LsvExOrg, "", "", 0, HorizontalAlignment.Left, "", False)
        LsvColAdd(LsvExOrg, "Orgcode", "", 84, HorizontalAlignment.Left, "", False)

        Dim strRootFolder As String = String.Empty
        Dim strSearchPattern As String = String.Empty

        'answers without days
        Select Case True
            ' Select Case True takes the first flag that is True, so DevelopmentMode wins when
            ' both are set.
            Case Is = DevelopmentMode
                strRootFolder = "C:\Users\DevUser\Documents\Studio Projects\Development"
                strSearchPattern = "2*"
            Case Is = DebugMode
                strRootFolder = SystemProgramFilesDirectory
                strSearchPattern = My.Application.Info.Version.Major & ModInfo.SeasonSub & " *"
        End Select
        Dim strYearFolders As New List(Of String)
        Dim diYearFolder As New DirectoryInfo(strRootFolder)
        'CYCLE THROUGH THE SELECTED FOLDERS
        For Each diYear As DirectoryInfo In diYearFolder.GetDirectories(strSearchPattern)
            ' Names are read as "<season> <orgcode> [more words]", so "2024fall AB 9 AM" yields
            ' "2024fall~AB"; names containing " COPY" are skipped.
            If Not diYear.Name.ToUpper.Contains(" COPY") Then
                Dim strSplit() As String = diYear.Name.Split(" ")
                Dim strSplit0 As String = strSplit(0)
                Dim strOrgcode As String = strSplit(1)
                Dim strTime As String = String.Empty
                'FOR HR ONLY
                If strSplit.Length > 2 Then
                    For i As Integer = 2 To strSplit.GetUpperBound(0)
                        strTime &= strSplit(i) & " "
                    Next
                End If
                strTime = strTime.Trim
                ' Slashes around the code make it match only a whole entry in the list, so "AB"
                ' does not match inside "/ABC/".
                If ProgInfo.Orgcodes.Contains("/" & strOrgcode & "/") Then
                    strYearFolders.Add(strSplit0 & "~" & strOrgcode)
                End If
            End If
        Next

        Dim strCoverartFolders As New List(Of String)
        Dim strRootCoverartFolder As String = "C:\Users\DevUser\Documents\Studio Projects\Graphics\Covers"
        Dim diCoverartyFolder As New DirectoryInfo(strRootCoverartFolder)
        If diCoverartyFolder.Exists Then
            For Each diCoverartyYear As DirectoryInfo In diCoverartyFolder.GetDirectories("20*")
                strCoverartFolders.Add(diCoverartyYear.Name)
            Next
        End If

        ' The image width also becomes the width of each season column added below.
        Dim ilstImage As ImageList = CoverArtPopImagelist(strCoverartFolders, New Size(60, 80), 6, Nothing, My.Settings.StartSeasonAndSub, My.Settings.StartOrgcode)
        LsvExOrg.SmallImageList = ilstImage

        Dim intColCount As Integer = 6
        ' The first matching folder's season starts the columns. With no matching folders,
        ' the list is left empty.
        If strYearFolders.Count = 0 Then Exit Sub
        Dim strDetail() As String = strYearFolders(0).Split("~")
        Dim strSeason As String = strDetail(0)

        Dim colSeasons As New List(Of String)
        ' Seasons alternate between a plain year and its "fall" form: "2024" gives 2024, 2024fall,
        ' 2025, 2025fall, 2026, 2026fall, because Val("2024fall")+1 is 2025.
        For i = 1 To intColCount
            colSeasons.Add(strSeason)

            LsvColAdd(LsvExOrg, "Col" & strSeason, strSeason, ilstImage.ImageSize.Width, HorizontalAlignment.Center, "", True)

            If strSeason.Contains("fall") Then
                strSeason = (Val(strSeason) + 1).ToString
            Else
                strSeason &= "fall"
            End If
        Next

        'LIST
        Dim strLastOrgcodex As EnumOrgcodex? = Nothing
        ' Rows follow enum declaration order. A row is created at the first folder for a code, and
        ' later folders for the same code add cells to that row. Codes with no folders, and
        ' folders whose season is outside the six columns, get nothing.
        For Each strOrgCodex As EnumOrgcodex In [Enum].GetValues(GetType(EnumOrgcodex))
            Dim lviOrgCodex As New ListViewItem
            'CYCLE THROUGH ITEMS FOR A GROUPING OF answers
            For Each strYearFolder As String In strYearFolders
                Dim strSplit() As String = strYearFolder.Split("~")
                Dim strSeasonFolder As String = strSplit(0)
                Dim strOrgcodeFolder As String = strSplit(1)

                If colSeasons.Contains(strSeasonFolder) Then
                    If strOrgcodeFolder = strOrgCodex.ToString Then
                        If Not strLastOrgcodex.HasValue OrElse strOrgCodex <> strLastOrgcodex.Value Then
                            strLastOrgcodex = strOrgCodex
                            lviOrgCodex = LsvItemAdd(LsvExOrg, False, "")
                            lviOrgCodex.BackColor = OrgcodexColor(OrgcodeOrgcodex(strOrgcodeFolder))
                            lviOrgCodex.ForeColor = Color.White
                            lviOrgCodex.Font = New Font(lviOrgCodex.Font.Name, 14, FontStyle.Bold)
                            LsvSubitem(lviOrgCodex, "Orgcode", strOrgCodex.ToString, "")

                            'FOR ODD CELLS HIGHLIGHT
                            For Each strSeasonx As String In colSeasons
                                ' Each season cell of a new row first gets the orgcode, so cells
                                ' with no folder still exist before matching cells are set again
                                ' below.
                                LsvSubitem(lviOrgCodex, "Col" & strSeasonx, "", strOrgCodex.ToString)
                            Next

                        End If

                        Dim strFile As String = strSeasonFolder & "_" & strOrgcodeFolder.ToLower
                        LsvSubitem(lviOrgCodex, "Col" & strSeasonFolder, "", strFile)
                        ' The tag, such as "2024fall~AB", is what the mouse handler splits back
                        ' into season and orgcode.
                        lviOrgCodex.SubItems("Col" & strSeasonFolder).Tag = strSeasonFolder & "~" & strOrgcodeFolder

                        'SCROLL TO NEWLEST VERSION
                        If strSeasonFolder = My.Settings.StartSeasonAndSub And strOrgcodeFolder = My.Settings.StartOrgcode Then
                            lviOrgCodex.EnsureVisible()
                        End If

                    End If
                End If

            Next

        Next


    End Sub

    Private Sub LsvExOrg_MouseDown(sender As Object, e As MouseEventArgs) Handles LsvExOrg.MouseDown
        '29
        Dim objHitTest As ListViewHitTestInfo = LsvExOrg.HitTest(e.X, e.Y)
        Select Case True
            ' A click that misses a subitem, or lands on an untagged cell, matches neither action
            ' case and does nothing.
            Case objHitTest.SubItem Is Nothing
            Case objHitTest.SubItem.Tag <> ""
                '29.21, SECONDARY COLUMN TAG/ITEM IDENTIFIER
                Dim strTag() As String = objHitTest.SubItem.Tag.Split("~")
                My.Settings.StartSeasonAndSub = strTag(0)
                My.Settings.StartOrgcode = strTag(1)
                ' Settings are saved before Close because FormClosing reads the start season and
                ' orgcode back from My.Settings.
                My.Settings.Save()
                Close()
        End Select
    End Sub

End Class
