Imports System.Windows.Forms

Public Class SharedPartsTests

    ''' <summary>
    ''' Each call makes a new, empty folder; tests leave it behind.
    ''' </summary>
    Private Shared Function TempDir() As String
        Dim Dir As String = Path.Combine(Path.GetTempPath, "umtest-" & Guid.NewGuid.ToString("N"))
        Directory.CreateDirectory(Dir)
        Return Dir
    End Function

    <Fact>
    Public Sub VersionsFileRecordsEachFileAndReadsItBack()
        ' Points the global versions file at a new path, so nothing from another test is read.
        ModCommon.FileVersions = Path.Combine(TempDir, "Versions.txt")
        ' A one-entry settings array, filled again for each file; each save writes only that
        ' entry.
        Dim Settings(0, 0) As ModSettingsFile.StructSettings
        For Each Entry In {("UpdateManager.exe", 7), ("Sample.ques", 5)}
            Settings(0, 0).Key = Entry.Item1
            Settings(0, 0).Type = ModSettingsFile.EnumSettingsType.Int
            Settings(0, 0).Int = Entry.Item2
            ' The second pass saves Sample.ques to the same file that already holds
            ' UpdateManager.exe.
            SettingsSave(0, ModCommon.FileVersions, Settings)
        Next
        ' The second save keeps the first entry.
        Assert.Equal(7, FileGetVersionFromSettings("UpdateManager.exe"))
        Assert.Equal(5, FileGetVersionFromSettings("Sample.ques"))
        ' A file with no entry reads back as 0.
        Assert.Equal(0, FileGetVersionFromSettings("Missing.exe"))
    End Sub

    <Fact>
    Public Sub ExceptionSettingsKeepNameAndEmailByKey()
        ' The settings folder moves to an empty temp folder before SettingsExceptionInit runs.
        PathAppDataSettings = TempDir()
        SettingsExceptionInit()
        SettingsException(0, 0).Str = "Ann Lee"
        SettingsException(0, 1).Str = "ann@example.org"
        SettingsSave(0, SettingsExceptionFile, SettingsException)
        ' Init again clears the values in memory, as the next assert checks, so the values read
        ' afterwards can only have come from the file.
        SettingsExceptionInit()
        Assert.Equal("", SettingsException(0, 1).Str)
        SettingsRead(0, SettingsExceptionFile, SettingsException)
        Assert.Equal("Ann Lee", SettingsException(0, 0).Str)
        Assert.Equal("ann@example.org", SettingsException(0, 1).Str)
    End Sub

    <Fact>
    Public Sub FilterTakesRemoteVersionFromNumericExtension()
        Dim Files As New List(Of ModFtp.StructFtpFile) From {
            New ModFtp.StructFtpFile With {.RemoteFilename = "Sample.ques.5"},
            New ModFtp.StructFtpFile With {.RemoteFilename = "Manifest.xml"},
            New ModFtp.StructFtpFile With {.RemoteFilename = "Other.txt"}}
        ' "*.*" keeps all three; a numeric last extension is removed into RemoteVersion:
        ' "Sample.ques.5" gives "Sample.ques" and 5, while "Manifest.xml" keeps its name and gets
        ' -1.
        Dim Found = FtpFilterFiles(Files, "*.*")
        Assert.Equal(3, Found.Count)
        Assert.Equal("Sample.ques", Found(0).RemoteFilenameEdit)
        Assert.Equal(5, Found(0).RemoteVersion)
        Assert.Equal("Manifest.xml", Found(1).RemoteFilenameEdit)
        Assert.Equal(-1, Found(1).RemoteVersion)
        ' The pattern also filters: "Other*" matches only Other.txt.
        Assert.Single(FtpFilterFiles(Files, "Other*"))
    End Sub

    <Fact>
    Public Sub ApacheListingGivesNamesDatesAndSizes()
        Dim Lines As New List(Of String) From {
            "<tr><td valign=""top""><img src=""/icons/back.gif"" alt=""[PARENTDIR]""></td><td><a href=""/files/"">Parent Directory</a></td><td>&nbsp;</td><td align=""right"">  - </td><td>&nbsp;</td></tr>",
            "<tr><td valign=""top""><img src=""/icons/image2.gif"" alt=""[IMG]""></td><td><a href=""BBA%20001.gif"">BBA 001.gif</a></td><td align=""right"">2018-01-10 23:10  </td><td align=""right""> 22K</td><td>&nbsp;</td></tr>",
            "<tr><td valign=""top""><img src=""/icons/folder.gif"" alt=""[DIR]""></td><td><a href=""Sub/"">Sub/</a></td><td align=""right"">2023-03-12 23:05  </td><td align=""right"">  - </td><td>&nbsp;</td></tr>"}
        ' The parser is private, so it is reached through reflection.
        Dim Parse = GetType(ModFtp).GetMethod("FtpDirFilesFromApache", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Static)
        Dim Files As List(Of ModFtp.StructFtpFile) = Parse.Invoke(Nothing, New Object() {ModFtp.EnumFtpConnectTo.BrideRexCom, "/UpdateManager/2024fall", Lines})
        ' The Parent Directory row gives no entry; the file and the folder rows give one each.
        Assert.Equal(2, Files.Count)
        Assert.Equal("BBA 001.gif", Files(0).RemoteFilename)
        ' The size column's "22K" is read as 22 × 1000 = 22000.
        Assert.Equal(22000, Files(0).Size)
        Assert.Equal(New Date(2018, 1, 10, 23, 10, 0), Files(0).DateTime)
        Assert.True(Files(1).IsDirectory)
        ' A trailing "/" marks a folder and is not kept in the name.
        Assert.Equal("Sub", Files(1).RemoteFilename)
    End Sub

    <Fact>
    Public Sub ManifestOffersFilesForTheOrgAndProgram()
        Dim Dir As String = TempDir()
        File.WriteAllText(Path.Combine(Dir, "Manifest.xml"),
            "<Root><Filenames>" &
            "<Filename id=""Sample.ques""><ProgIds>~QuestionPro~</ProgIds><Orgcodes>~BBT~</Orgcodes></Filename>" &
            "<Filename id=""Other.ques""><ProgIds>~QuizPro~</ProgIds><Orgcodes>~BBT~</Orgcodes></Filename>" &
            "<Filename id=""St *ORGCODE*.datadb""><ProgIds>~QuestionPro~</ProgIds><Orgcodes>~BBT~AG~</Orgcodes></Filename>" &
            "<Filename id=""Ag.ques""><ProgIds>~QuestionPro~</ProgIds><Orgcodes>~AG~</Orgcodes></Filename>" &
            "</Filenames></Root>")
        ' A path not starting with "/" is joined with "\".
        Dim Found = FtpManifestFilesGet(Dir.Replace("/", "\"), "BBT", Nothing, New List(Of String) From {"QuestionPro"})
        ' Other.ques is for another program and Ag.ques for another organisation, so both drop
        ' out; *ORGCODE* becomes BBT; UpdateManager.exe is added last although the manifest does
        ' not list it.
        Assert.Equal({"Sample.ques", "St BBT.datadb", "UpdateManager.exe"}, Found.Select(Function(F) F.Filename).ToArray)
    End Sub

    <Fact>
    Public Sub OrgcodexChecksTakeSeveralCodes()
        ModInfo.Orgcodex = EnumOrgcodex.UPCJR
        ' OrgcodexIn is True when the current code is any of those given, and OrgcodexNotIn only
        ' when it is none of them.
        Assert.True(OrgcodexIn(EnumOrgcodex.UPCSR, EnumOrgcodex.UPCJR))
        Assert.False(OrgcodexNotIn(EnumOrgcodex.UPCSR, EnumOrgcodex.UPCJR))
        Assert.True(OrgcodexNotIn(EnumOrgcodex.BBT, EnumOrgcodex.AG))
    End Sub

    <Fact>
    Public Sub IniReadReturnsTheLinesOfOneSection()
        Dim Ini As String = Path.Combine(TempDir, "a.ini")
        File.WriteAllText(Ini, "[One]" & vbCrLf & "a=1" & vbCrLf & "b=2" & vbCrLf & "[Two]" & vbCrLf & "c=3" & vbCrLf)
        ' The section name matches regardless of case; its lines run up to the next section
        ' header.
        Assert.Equal({"a=1", "b=2"}, IniRead(Ini, "[one]"))
        ' A section that is not in the file gives Nothing, not an empty array.
        Assert.Null(IniRead(Ini, "[Three]"))
    End Sub

    <Fact>
    Public Sub RadioListKeepsOneCheckedItem()
        ' In Radio style, checking one item unchecks the others, and the only checked item cannot
        ' be unchecked.
        Using Lsv As New ListViewEx With {.CheckBoxes = True, .CheckboxStyle = ListViewEx.EnumCheckboxStyle.Radio}
            Lsv.Items.Add("a") : Lsv.Items.Add("b")
            Lsv.Items(0).Checked = True
            Lsv.Items(1).Checked = True
            Assert.False(Lsv.Items(0).Checked)
            Lsv.Items(1).Checked = False
            Assert.True(Lsv.Items(1).Checked)
        End Using
    End Sub

    <Fact>
    Public Sub SubitemImageIsKeptWithItsText()
        Using Frm As New Form, Lsv As New ListViewEx With {.View = View.Details, .SmallImageList = New ImageList}
            Frm.Controls.Add(Lsv)
            ' The keys map to indexes in order: Blank is 0 and Ok is 1.
            Lsv.SmallImageList.Images.Add("Blank", New Drawing.Bitmap(16, 16))
            Lsv.SmallImageList.Images.Add("Ok", New Drawing.Bitmap(16, 16))
            LsvColAdd(Lsv, "Name", "Name", 50, HorizontalAlignment.Left, "", False)
            ' Only the Result column gets True as the last argument; the Name subitem reports -1.
            LsvColAdd(Lsv, "Result", "Result", 50, HorizontalAlignment.Left, "", True)
            ' Gives the list view its handle before items and subitem images are set and read.
            Frm.CreateControl()
            Dim Item = Lsv.Items.Add("x")
            Item.SubItems.Add("")
            ModListViewEx.LsvSubitem(Item, "Result", "Done", "Ok")
            Dim Cell = ModListViewEx.LsvSubitemGet(Item, "Result")
            Assert.Equal("Done", Cell.pszText)
            Assert.Equal(1, Cell.iImage)
            Assert.Equal(-1, ModListViewEx.LsvSubitemGet(Item, "Name").iImage)
        End Using
    End Sub

    <Fact>
    Public Sub InvalidNameKeepsItsLettersAndOnlyTheLastDot()
        ' The dot between "1" and "2" is removed and the dot before the extension is kept.
        Assert.Equal("Acts 12 review.txt", FilenameRemoveInvalid("Acts 1.2 review.txt"))
    End Sub

End Class
