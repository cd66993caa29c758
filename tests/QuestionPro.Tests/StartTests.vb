Imports System.Windows.Forms

' The program's state lives in module globals, so no two tests run at once.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' QuestionPro started as My/MyApplication.vb starts it, for "2024fall BBT Acts", up to the
''' licence check (UserCheck) and the splash, which are left out: every folder lies under Root and
''' the shipped data is copied in.
''' </summary>
Public Class StartedProgram
    Implements IDisposable
    Public ReadOnly Root As String = Path.Combine(Path.GetTempPath, "qptest-" & Guid.NewGuid.ToString("N"))
    Public Shared ReadOnly Data As String = Path.GetFullPath(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..", "..", "..", "..", "..", "002_QuestionPro", "data"))
    Public Const SampleName As String = "2024fall BBT Acts Sample.ques"

    Public Sub New()
        Directory.CreateDirectory(Root)
        Try
            Start()
        Catch
            Dispose()
            Throw
        End Try
    End Sub

    Private Sub Start()
        ' CommonStart builds its folders from LocalApplicationData (XDG_DATA_HOME under Mono), reads
        ' the documents folder from Settings\DefaultDocsFolder.txt there, and makes "C:\ProgramData\..."
        ' relative to the current folder; all three are pointed into Root.
        Environment.CurrentDirectory = Root
        Environment.SetEnvironmentVariable("XDG_DATA_HOME", Folder("AppData"))
        Dim Docs As String = Folder("Docs")
        File.WriteAllText(Path.Combine(Folder("AppData/Northwind Software/2024fall BBT Acts/Settings"), "DefaultDocsFolder.txt"), Docs)
        File.Copy(Path.Combine(Data, SampleName), Path.Combine(Docs, SampleName))

        ProgInfo.Id = EnumProgId.QuestionPro
        ProgInfo.Orgcodes = "/BBT/BBB/AG/UPCJR/UPCSR/AACS/PH/FM/BQF/CMA/"
        CommonStart(False, 2024, "fall", "BBT", "Acts")
        ' CommonStart takes the exe's folder as PathProgFiles; the text, organisation and Jeopardy phrase files go there.
        PathProgFiles = Folder("Prog")
        For Each Name In {"St BBT.datadb", "Org BBT.datadb", "Prquestions BBT.datadb"}
            File.Copy(Path.Combine(Data, Name), Path.Combine(PathProgFiles, Name))
        Next
        SettingsExceptionInit()
        SettingsRead(0, SettingsExceptionFile, SettingsException)
        SettingsQuesInit()
        SettingsRead(0, SettingsQuesFile, SettingsQues)
        SettingsLocalInit()
        SettingsRead(0, SettingsLocalFile, SettingsLocal)
        SettingsStart()
        SettingsGlobal(0, 0).Str = DriverGet(True)
        TextStart()
        QuesStart()
        ' FrmMain's status bar, where the jobs report their progress.
        StatusBarInit(Nothing, New ToolStripStatusLabel, New ToolStripProgressBar, New ToolStripStatusLabel)
    End Sub

    Public Function Folder(Name As String) As String
        Return Directory.CreateDirectory(Path.Combine(Root, Name)).FullName
    End Function

    ''' <summary>A fresh copy of the shipped sample question file under Root.</summary>
    Public Function SampleCopy() As String
        Dim Copy As String = Path.Combine(Folder(Guid.NewGuid.ToString("N")), SampleName)
        File.Copy(Path.Combine(Data, SampleName), Copy)
        Return Copy
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        Environment.CurrentDirectory = Path.GetTempPath
        Directory.Delete(Root, True)
    End Sub
End Class

<CollectionDefinition("Started")>
Public Class StartedCollection
    Implements ICollectionFixture(Of StartedProgram)
End Class

<Collection("Started")>
Public Class StartTests
    Private ReadOnly Program As StartedProgram

    Public Sub New(Program As StartedProgram)
        Me.Program = Program
    End Sub

    <Fact>
    Public Sub StartLoadsTheTextAndListsTheSampleFile()
        Assert.Equal(EnumOrgcodex.BBT, ModInfo.Orgcodex)
        Assert.Equal(99, TextData.Verses.Count(Function(V) V.Text <> ""))
        Assert.StartsWith("The former treatise have I made, O Theophilus", TextData.Verses(1).Text)
        Assert.Equal("Acts 3:26", TextData.Verses(99).Ref)
        ' FrmMain's file list, filled as FrmMain.Load fills it for BBT.
        Using List As New DbList
            List.Dirs = {PathDocs, PathAppDataDownloads, PathAppDataDatabases}
            List.Exts = {EnumExt.ques, EnumExt.qused, EnumExt.qpro, EnumExt.qshare, EnumExt.tused}
            List.RefreshList()
            Dim Row As ListViewItem = Assert.Single(List.LsvExDb.Items.Cast(Of ListViewItem))
            Assert.Equal(StartedProgram.SampleName, Row.SubItems("File").Text)
            Assert.Equal("24", Row.SubItems("QuesMax").Text)
            Assert.Equal("", Row.SubItems("Error").Text)
        End Using
    End Sub

End Class
