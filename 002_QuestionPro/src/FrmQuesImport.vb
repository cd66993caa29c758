' Imports quiz questions from an Excel workbook, a plain text file or an RTF document, checks each
' one, lists it with its errors, and on OK writes everything to a question file. ButExImport_Click
' chooses the output extension, builds the file-level Qi and then sends the file to ImportExcel,
' ImportTXT or ImportRTF according to its extension. The text and RTF readers pass each line
' through ImportLinein to an organization-specific ImportOrg_* parser. That parser builds one
' question in QdIn and calls ImportSave when the next question starts. ImportSave numbers and
' validates the question, then appends it to Qds, Errors and the list view, which stay
' index-aligned. The Reading flag and DialogResult = Abort let Cancel stop a running import
' without closing the form, and ButExOk_Click must run after an import because it saves Qi and Qds
' as they stand.
Imports Microsoft.Office.Interop

Friend Class FrmQuesImport
    ''' <summary>
    ''' Starting folder for the browse dialog when no path is saved in local settings; after an FM
    ''' save it is reset to the folder just imported.
    ''' </summary>
    Public PublicPathStartIn As String
    ''' <summary>
    ''' Full path of the file to import, set by the caller or by Browse; UpdatePath enables Import
    ''' only when this file exists.
    ''' </summary>
    Public PublicFileIn As String
    Public PublicPathOut As String 'Defaults to the input file's path.
    ''' <summary>
    ''' When true the set options are hidden and ImportSave forces every question's Nbr and Setx to
    ''' 0.
    ''' </summary>
    Public PublicMarkAsNoSet As Boolean
    Public PublicDisableBrowse As Boolean
    ''' <summary>
    ''' When true, ButExOk_Click archives the saved output file after the success message.
    ''' </summary>
    Public PublicArchive As Boolean
    ''' <summary>
    ''' Copied into Qi at the start of each import; CMA, FM and NAZ overwrite it with their own
    ''' value.
    ''' </summary>
    Public PublicCopyright As String
    ''' <summary>
    ''' A nonzero value forces the output extension and hides the extension choice, overriding
    ''' whatever radio button is checked.
    ''' </summary>
    Public PublicExt As EnumExt

    ''' <summary>
    ''' Heading kinds for Excel imports. A heading matches a member's name with underscores turned
    ''' into spaces (End_Verse matches "END VERSE"), and Book, Chapter and Verse also accept BK, CH
    ''' and VS with or without a trailing dot.
    ''' </summary>
    Private Enum EnumExcelCols
        None
        Book
        Chapter
        Verse
        End_Verse
        Type
        GenType
        Sit
        Reference
        Category
        Points
        Remarks
        Question
        Answer
        [Set]
    End Enum

    ''' <summary>
    ''' File-level info built during the import: per-set author, counts and reference ranges, plus
    ''' the overall custom range that ButExOk_Click saves.
    ''' </summary>
    Private Qi As ModQues.StructQuesQi
    ''' <summary>
    ''' Imported questions in the order read; an index here equals the list item's Tag and the
    ''' matching entry in Errors.
    ''' </summary>
    Private Qds As New List(Of ModQues.StructQuesQd)
    ''' <summary>
    ''' Messages for the question being saved, rebuilt at the start of each ImportSave call.
    ''' </summary>
    Private CurrentQuesErrors As List(Of String)
    ''' <summary>
    ''' One joined error string per question, empty when it has none, kept at the same index as Qds
    ''' so ShowQues can read it.
    ''' </summary>
    Private Errors As New List(Of String)
    ''' <summary>
    ''' One line per individual error, prefixed with the 1-based question number; written to the
    ''' ERRORS text file after the import.
    ''' </summary>
    Private LogErrors As New List(Of String)
    ''' <summary>
    ''' FM answer text built up across calls to ImportOrg_FM until a line ending in ")" completes
    ''' it; cleared after each answer.
    ''' </summary>
    Private Answer As String = String.Empty
    Private QuestionsWithErrors As Integer 'Tracks actual error count. Don't use logerrors object as that could include multiple errors for one question.
    ''' <summary>
    ''' True while a file is being read; Cancel clears it, and the TXT and RTF loops check it after
    ''' every line.
    ''' </summary>
    Private Reading As Boolean
    Private LastRefx As Integer 'For particular situations we use this to temporarily track the last found reference (typically in Q&A situations). Since this var is temp and situational we don't bother to verify it's always init before using and verify it's properly reset. It's not for long term.
    ''' <summary>
    ''' Output extension chosen when Import runs; ButExOk_Click uses it again to name the saved
    ''' file.
    ''' </summary>
    Private Ext As EnumExt
    ''' <summary>
    ''' Author stamped on each question by ImportSave and on the current set by ImportRTF; set from
    ''' the file name or from author lines in the document.
    ''' </summary>
    Private CurrentAuthor As String = String.Empty
    ''' <summary>
    ''' Distinct PH category names in first-seen order, shown in a message at the end of a PH
    ''' import.
    ''' </summary>
    Private Categorys As List(Of String)

    Private Sub FrmQuesImport_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Abort is set by Cancel during a read and by the FM path after saving, so the form stays
        ' open in both cases.
        If DialogResult = Windows.Forms.DialogResult.Abort Then e.Cancel = True
    End Sub

    Private Sub FrmQuesImport_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        FrmInit(Me, My.Resources.FileImport_64, "", PanBar, New Button() {ButExOk, ButExCancel})
        ButExImport.Enabled = False 'Protect from slamming it before a file is selected
        ButExOk.Enabled = False
        LabBasic5.Visible = OrgcodexIn(EnumOrgcodex.AG)
        ' When the caller passed PublicFileIn, this shows its folder and enables Import straight
        ' away.
        UpdatePath()

        'Since we don't want to add confusion (referencing .ques) to the flow of the normal import, have the option usually offer the top most realistic option.
        If PublicExt <> 0 Then
            ' A forced extension hides the choice; otherwise the ques and qdata options only
            ' appear in admin mode.
            FlwOptionsFileExt.Visible = False
        Else
            FlwOptionsFileExt.Visible = True
            RadOptionsFileExtQues.Visible = AdminMode
            RadOptionsFileExtQdata.Visible = AdminMode
        End If

        If PublicMarkAsNoSet Then FlwOptionsSets.Visible = False
        If PublicDisableBrowse Then ButExBrowse.Enabled = False

        ' Organization defaults: UPC systems default to sets on; CMA and NAZ force sets off and
        ' qpro and hide the whole options panel.
        Select Case ModInfo.Orgcodex
            Case EnumOrgcodex.AG
                If AdminMode Then
                    RadOptionsFileExtQdata.Enabled = True
                    RadOptionsFileExtQues.Enabled = True
                End If
            Case EnumOrgcodex.UPCJR, EnumOrgcodex.UPCSR
                RadOptionsSetsYes.Checked = True
            Case EnumOrgcodex.CMA, EnumOrgcodex.NAZ
                RadOptionsSetsNo.Checked = True
                RadOptionsFileExtQpro.Checked = True
                LayOptions.Visible = False
        End Select
        Select Case ProgInfo.Id
            Case EnumProgId.Georg
                RadOptionsFileExtQpro.Checked = True
        End Select
        LsvExInit()
    End Sub

    Private Sub LsvExQ_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles LsvExQ.SelectedIndexChanged
        ' The item's Tag holds the question's index in Qds as text, so Val turns it back into the
        ' index for ShowQues.
        If LsvExQ.SelectedItems.Count > 0 Then ShowQues(Val(LsvExQ.SelectedItems(0).Tag))
    End Sub

    Private Sub ButExDirections_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ButExDirections.Click
        ' Opens the organization's directions document from the common install folder in
        ' write.exe, maximized.
        Shell(Environment.GetFolderPath(Environment.SpecialFolder.System) & "\write.exe " & Quotes(PathProgFilesCommonInstallFiles & "\Import " & ModInfo.Orgcodex.ToString & ExtWithDot(EnumExt.rtf)), AppWinStyle.MaximizedFocus)
    End Sub

    Private Sub ButExBrowse_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ButExBrowse.Click
        Dim Dialogx As New OpenFileDialog
        With Dialogx
            ' Prefers the last imported path from local settings, so the dialog reopens in that
            ' folder with that file preselected.
            If ModMain.SettingsLocal(0, EnumSettingsLocal.PathFileIn).Str <> "" Then
                Dim Fi As IO.FileInfo = New IO.FileInfo(ModMain.SettingsLocal(0, EnumSettingsLocal.PathFileIn).Str)
                .FileName = Fi.Name
                .InitialDirectory = Fi.DirectoryName
            Else
                .InitialDirectory = PublicPathStartIn
            End If
            ' UPC systems may only pick txt or rtf, CMA and NAZ only xlsx, and every other system
            ' may pick any of the three.
            Select Case ModInfo.Orgcodex
                Case EnumOrgcodex.UPCJR, EnumOrgcodex.UPCSR
                    .Filter = FileFilter({EnumExt.txt, EnumExt.rtf}, "txt,rtf")
                Case EnumOrgcodex.CMA, EnumOrgcodex.NAZ
                    .Filter = FileFilter(EnumExt.xlsx)
                Case Else
                    .Filter = FileFilter({EnumExt.txt, EnumExt.rtf, EnumExt.xlsx}, "txt,rtf,excel")
            End Select
            .CheckFileExists = True
            .Multiselect = False
            .AddExtension = True
            .ValidateNames = True
            ' On OK the new path updates the title and Import button, clears the previous results
            ' and is saved to local settings for the next browse.
            If .ShowDialog = Windows.Forms.DialogResult.OK Then
                PublicFileIn = Dialogx.FileName
                UpdatePath()
                ImportClear()
                ModMain.SettingsLocal(0, EnumSettingsLocal.PathFileIn).Str = PublicFileIn
                SettingsSave(0, SettingsLocalFile, ModMain.SettingsLocal)
            End If
            .Dispose()
        End With
    End Sub

    ''' <summary>
    ''' Runs a full import: it resets state, picks the extension, prepares Qi, reads the file, saves
    ''' the last pending question, and then reports totals and writes the error log. Buttons are
    ''' disabled for the duration and enabled again at the end.
    ''' </summary>
    Private Sub ButExImport_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ButExImport.Click
        Dim Points As Integer
        Dim QdIn As ModQues.StructQuesQd
        Dim Setx As Integer
        ' -1 means no zone yet; the line parsers move it between header, question and answer as
        ' they recognize lines.
        Dim Zone As ModQues.EnumQuesZone = -1
        Dim Memory As String = String.Empty 'IMPORTANT: This will persist for the duration of the import...each time a Set changes or new MC category move forward as necessary.
        'This means the memory is carried on through multiple files so make sure to watch and clear out for each system requirements.
        Dim Fi As IO.FileInfo

        LastRefx = 0 'Reset for each loop
        ' Set before reading so that Cancel aborts the import instead of closing the form.
        Reading = True

        UpdateCursor(True, Cursors.WaitCursor)
        ImportClear()

        'Set up the overal Qi
        Select Case True
            ' Select Case True runs only the first true case, so a forced PublicExt wins over the
            ' radio buttons; if none applies, Ext keeps its value from the previous import.
            Case PublicExt <> 0
                Ext = PublicExt
            Case RadOptionsFileExtQwriter.Checked
                Ext = EnumExt.qwriter
            Case RadOptionsFileExtQpro.Checked
                Ext = EnumExt.qpro
            Case RadOptionsFileExtQues.Checked
                Ext = EnumExt.ques
            Case RadOptionsFileExtQdata.Checked
                Ext = EnumExt.qdata
        End Select
        Qi = QuesQiInit(Ext, False, 200)
        With Qi
            .Copyright = PublicCopyright
            Select Case ModInfo.Orgcodex
                Case EnumOrgcodex.AG
                    Select Case True
                        Case PublicFileIn.ToUpper.Contains("MORGAN") : CurrentAuthor = "Alex Morgan"
                        Case PublicFileIn.ToUpper.Contains("RIVERS") : CurrentAuthor = "Sam Rivers"
                    End Select
                Case EnumOrgcodex.CMA
                    If PublicFileIn.ToUpper.Contains("DALTON") Then
                        CurrentAuthor = "Chris Dalton"
                    Else
                        CurrentAuthor = "CQLT"
                    End If
                    .Copyright = CurrentAuthor
                Case EnumOrgcodex.FM
                    .Copyright = "Jamie Holt"
                Case EnumOrgcodex.NAZ
                    CurrentAuthor = "Pat Ellison"
                    .Copyright = CurrentAuthor
            End Select
            ' ImportSave uses 20 questions per set to number questions that have no number of
            ' their own when sets are on.
            .SetQuesPer = 20
        End With
        ' The parsers fill QdIn one question at a time, and ImportSave clears it again after
        ' storing it.
        QdIn = Nothing

        ButExDirections.Enabled = False 'Protect from slamming it
        ButExBrowse.Enabled = False 'Protect from slamming it
        ButExImport.Enabled = False 'Protect from slamming it
        ButExOk.Enabled = False

        ' The file path comes from PublicFileIn, which Browse or the caller sets.
        Fi = New IO.FileInfo(PublicFileIn)
        ' The Excel reader keeps and saves its own questions. The text and RTF readers receive
        ' Zone, QdIn, Setx, Points and Memory ByRef, so parser state carries from line to line.
        Select Case ExtFromFile(Fi.Name)
            Case EnumExt.xlsx
                ImportExcel(Fi)
            Case EnumExt.txt
                ImportTXT(Fi, Zone, QdIn, Setx, Points, Memory)
            Case EnumExt.rtf
                ImportRTF(Fi, Zone, QdIn, Setx, Points, Memory)
        End Select

        ' Clears the status message and progress bar left by the readers.
        UpdateMessage(True, 0, False)
        UpdateProgress(True, 0, 0, "")

        Reading = False

        ' Ext can be csv or xls only through PublicExt. Otherwise this saves the question the text
        ' or RTF parser was still building, because the parsers only save when the next question
        ' starts; after an Excel import QdIn is empty, so ImportSave stores nothing.
        Select Case Ext
            Case EnumExt.csv, EnumExt.xls 'Do nothing
            Case Else
                ImportSave(QdIn, Zone, Setx, Points) 'Save the last item
        End Select

        ' Memory holds "~"-separated references. They are grouped by chapter into lines of the
        ' form chapter name, colon, then comma-joined verse parts, and copied to the clipboard;
        ' two references in one chapter followed by one in the next chapter give two lines, the
        ' first holding both verse parts.
        If Memory <> "" Then
            Dim RefxLast As Integer
            Dim BufferS As String = String.Empty
            Dim Refs As String() = Memory.Split({"~"}, StringSplitOptions.RemoveEmptyEntries)
            For Each Ref In Refs
                Dim RefxLow As Integer
                Dim RefxHigh As Integer
                RefHighLow(Nothing, Brackets(Ref), RefxLow, RefxHigh)

                Dim Chapterx As Integer = TextData.Verses(RefxLow).ChapterKey
                ' RefxLast holds the chapter key of the previous reference, so consecutive
                ' references in the same chapter share one line.
                If Chapterx <> RefxLast Then 'Start new chapter
                    RefxLast = Chapterx
                    If BufferS <> "" Then BufferS &= vbCrLf
                    BufferS &= TextData.Chapters(Chapterx).Maxi & ":"
                Else 'Add to chapter
                    BufferS &= ","
                End If
                Dim x As Integer = Ref.IndexOf(":")
                ' Keeps everything after the first colon, so a verse range stays whole.
                BufferS &= Ref.Substring(x + 1)
            Next
            ClipboardSetText(BufferS, TextDataFormat.Text)
        End If

        'System Specific Summary
        If Qds IsNot Nothing Then
            ' Only questions marked Critical are counted as having errors, and the highest Setx
            ' seen becomes Qi.SetMax.
            Dim CountErrorsCritical As Integer
            Dim CountSets As Integer 'Find the highest set number by finding the last question.
            For Each Qd As ModQues.StructQuesQd In Qds
                If Qd.ErrorLevel = ModQues.EnumQuesErrorLevel.Critical Then CountErrorsCritical += 1
                If Qd.Setx > CountSets Then CountSets = Qd.Setx
            Next
            Qi.SetMax = CountSets

            Dim Filex As New IO.FileInfo(PublicFileIn)
            ' The log sits next to the input file, named from the input name plus " ERRORS" with a
            ' txt extension; it is written even when there are no errors.
            Dim LogFilename As String = Filex.DirectoryName & "\" & ModCommon.FilenameEdit(Filex.Name, True) & " ERRORS" & ExtWithDot(EnumExt.txt)
            FileWriteAllText(LogFilename, Join(LogErrors.ToArray, vbCrLf), False)

            MessageBox.Show(Qds.Count.ToString & " questions scanned." & vbCrLf & CountErrorsCritical.ToString & " with errors.", ProgTitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
            ' The PH reader is the one that fills Categorys, and only PH shows the list.
            If ModInfo.Orgcodex = EnumOrgcodex.PH Then 'Categories not needed for most systems
                MessageBox.Show("Categories:" & vbCrLf & Join(Categorys.ToArray, vbCrLf), ProgTitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
        End If

        ButExDirections.Enabled = True
        ButExBrowse.Enabled = True
        ButExImport.Enabled = True
        ButExOk.Enabled = True
        UpdateCursor(True, Cursors.Default)
    End Sub

    ''' <summary>
    ''' Writes the imported questions to a file named after the input file with the chosen
    ''' extension, in PublicPathOut or else the input folder. The file is created, the questions are
    ''' saved, then the file info is saved again, and the file may be archived afterwards.
    ''' </summary>
    Private Sub ButExOk_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ButExOk.Click
        Dim BufferS As String
        UpdateCursor(True, Cursors.WaitCursor)
        Dim Fi As IO.FileInfo = New IO.FileInfo(PublicFileIn)
        Dim FolderOut As String = Fi.DirectoryName
        If PublicPathOut <> "" Then FolderOut = PublicPathOut
        Dim FoutQues As New IO.FileInfo(FolderOut & "\" & ModCommon.FilenameEdit(Fi.Name, True) & ExtWithDot(Ext))
        FoutQues.Delete() 'We only need to delete .ques since .qdata can be harmlessly overwritten.

        '=== System Specific Properties
        BufferS = String.Empty
        ' For CMA, keywords in the input file name choose the extra text that QuesCreate writes
        ' when it creates the file; other systems pass an empty string.
        Select Case ModInfo.Orgcodex
            Case EnumOrgcodex.AG
                If ProgInfo.Id = EnumProgId.Georg Then PublicArchive = True 'To help with the volume/input burden during this early time of development, Georg and system needs suck in each month. So archive after it is first created each month.
            Case EnumOrgcodex.CMA
                Select Case True
                    Case PublicFileIn.ToUpper.Contains("DISTRICT")
                        BufferS = "<DistrictPassword>" & vbCrLf
                    Case PublicFileIn.ToUpper.Contains("INTERNATIONAL")
                        BufferS = "<InternationalPassword>" & ModInfo.Season
                End Select
        End Select
        ' Order matters: the file is created first, the questions are written into it, and then Qi
        ' is saved over it with its range reset.
        QuesCreate(FoutQues.FullName, Qi, BufferS)
        QuesQdSave(FoutQues.FullName, Qds.ToArray, True, True)
        With Qi
            .Range.Type = -1 'Range on out should always be all (in this case imported) instead of carrying one range from item to item in road stake.
            QuesQiSave(FoutQues.FullName, Qi, False)
        End With
        UpdateCursor(True, Cursors.Default)
        MessageBox.Show("File saved to:" & vbCrLf & FoutQues.FullName, ProgTitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
        If PublicArchive Then QuesArchive(FoutQues.FullName, True, True, New List(Of ModQues.StructQuesPutTogether))

        ' For FM, setting Abort keeps the form open through FormClosing, OK is disabled until the
        ' next import, and the browse dialog reopens in the folder just used so several files can
        ' be imported one after another.
        Select Case ModInfo.Orgcodex
            Case EnumOrgcodex.FM
                DialogResult = Windows.Forms.DialogResult.Abort
                ButExOk.Enabled = False
                PublicPathStartIn = Fi.DirectoryName 'when we call the open dialoge use the last imported directory as a starting point.
                ButExBrowse_Click(Nothing, Nothing)
        End Select
    End Sub

    Private Sub ButExCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ButExCancel.Click
        ' During a read this only raises the Abort flag: the Excel loops stop on it, clearing
        ' Reading stops the text and RTF loops, and FormClosing keeps the form open.
        If Reading Then
            Reading = False
            DialogResult = Windows.Forms.DialogResult.Abort 'Stop the import proceess such as reading the Excel file.
        Else
            DialogResult = Windows.Forms.DialogResult.Cancel
            Close()
        End If
    End Sub

    ''' <summary>
    ''' Shows the folder of the chosen file in the title and enables Import when the file exists; it
    ''' never disables Import.
    ''' </summary>
    Private Sub UpdatePath()
        Text = "Import From:"
        If PublicFileIn <> "" Then
            Dim Fi As New IO.FileInfo(PublicFileIn)
            If Fi.Exists Then
                Text &= " " & Fi.DirectoryName
                LabExFilename.Lab.Text = Fi.Name
                ButExImport.Enabled = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' Builds the list view columns, which later code reaches by name: ImportSave reads the "Set"
    ''' and "Nbr" text of the last row and writes "Count". Zero-width columns ending in SortX are
    ''' hidden, and the columns in between depend on the organization.
    ''' </summary>
    Private Sub LsvExInit()
        With LsvExQ
            .Initialized = True
            .SmallImageList = FrmBitmaps.Iml16x16
        End With
        LsvColAdd(LsvExQ, "", "", 0, HorizontalAlignment.Left, -1, False)
        LsvColAdd(LsvExQ, "Error", "", 17, HorizontalAlignment.Left, -1, True)
        LsvColAdd(LsvExQ, "Count", "", 45, HorizontalAlignment.Center, -1, False)
        LsvColAdd(LsvExQ, "Set", OrgcodexVerbiage(EnumVerbiage.RoundSetQuizAbbrev), 32, HorizontalAlignment.Right, -1, False)
        LsvColAdd(LsvExQ, "SetSortX", "", 0, HorizontalAlignment.Left, -1, False)
        LsvColAdd(LsvExQ, "Nbr", "#", 25, HorizontalAlignment.Right, -1, False)
        LsvColAdd(LsvExQ, "NbrSortX", "", 0, HorizontalAlignment.Right, -1, False)

        Select Case ModInfo.Orgcodex
            Case EnumOrgcodex.BBT
                LsvColAdd(LsvExQ, EnumQuesModd.BBX_2Part.ToString, "", 17, HorizontalAlignment.Left, -1, True)
                LsvColAdd(LsvExQ, "Kind", "", 17, HorizontalAlignment.Left, -1, True)
                LsvColAdd(LsvExQ, "KindSortX", "", 0, HorizontalAlignment.Left, -1, False)
                LsvColAdd(LsvExQ, "Category", "", 17, HorizontalAlignment.Left, -1, True)
                LsvColAdd(LsvExQ, "CategorySortX", "", 0, HorizontalAlignment.Left, -1, False)
                LsvColAdd(LsvExQ, EnumQuesModd.BBX_Quotation.ToString, "", 10, HorizontalAlignment.Left, -1, True)
                LsvColAdd(LsvExQ, "Rating", "", 17, HorizontalAlignment.Left, -1, True)
            Case EnumOrgcodex.AG, EnumOrgcodex.PH
                LsvColAdd(LsvExQ, "Points", "", 17, HorizontalAlignment.Left, -1, True)
                LsvColAdd(LsvExQ, EnumQuesModd.AG_Statement.ToString, "", 8, HorizontalAlignment.Left, -1, True)
                LsvColAdd(LsvExQ, EnumQuesModd.AG_Scripture.ToString, "", 8, HorizontalAlignment.Left, -1, True)
                LsvColAdd(LsvExQ, "Kind", "", 8, HorizontalAlignment.Left, -1, True)
                LsvColAdd(LsvExQ, EnumQuesModd.AG_Complete.ToString, "", 8, HorizontalAlignment.Left, -1, True)
                If OrgcodexIn(EnumOrgcodex.PH) Then LsvColAdd(LsvExQ, "Category", "", 17, HorizontalAlignment.Left, -1, True)
                LsvColAdd(LsvExQ, "Header", "Header", 175, HorizontalAlignment.Left, -1, False)
            Case EnumOrgcodex.JBQ
                LsvColAdd(LsvExQ, "Points", "", 17, HorizontalAlignment.Left, -1, True)
                LsvColAdd(LsvExQ, "Category", "", 17, HorizontalAlignment.Left, -1, True)
                LsvColAdd(LsvExQ, "CategoryDescrip", "Category", 115, HorizontalAlignment.Left, -1, False)
                LsvColAdd(LsvExQ, "Header", "Header", 175, HorizontalAlignment.Left, -1, False)
            Case EnumOrgcodex.UPCJR, EnumOrgcodex.UPCSR
                LsvColAdd(LsvExQ, "Points", "", 17, HorizontalAlignment.Left, -1, True)
                LsvColAdd(LsvExQ, EnumQuesModd.UPCI_CrossReference.ToString, "", 8, HorizontalAlignment.Left, -1, True)
                LsvColAdd(LsvExQ, "Kind", "", 17, HorizontalAlignment.Left, -1, True)
                LsvColAdd(LsvExQ, "Header", "Header", 175, HorizontalAlignment.Left, -1, False)
            Case EnumOrgcodex.AACS, EnumOrgcodex.BQF, EnumOrgcodex.NAZ
                LsvColAdd(LsvExQ, "Kind", "", 17, HorizontalAlignment.Left, -1, True)
            Case EnumOrgcodex.FM
                LsvColAdd(LsvExQ, "Kind", "", 17, HorizontalAlignment.Left, -1, True)
                LsvColAdd(LsvExQ, EnumQuesModd.FM_M.ToString, "", 10, HorizontalAlignment.Left, -1, True)
                LsvColAdd(LsvExQ, EnumQuesModd.FM_S.ToString, "", 10, HorizontalAlignment.Left, -1, True)
                LsvColAdd(LsvExQ, "Header", "Header", 100, HorizontalAlignment.Left, -1, False)
            Case EnumOrgcodex.CMA
                LsvColAdd(LsvExQ, "Kind", "", 17, HorizontalAlignment.Left, -1, True)
                LsvColAdd(LsvExQ, "CategoryDescrip", "Int", 50, HorizontalAlignment.Left, -1, False) 'Only works for initial hard coded import
                LsvColAdd(LsvExQ, "Header", "", 50, HorizontalAlignment.Left, -1, False)
        End Select
        LsvColAdd(LsvExQ, "Ques", "Ques", 175, HorizontalAlignment.Left, -1, False)
        LsvColAdd(LsvExQ, "Answer", "Answer", 0, HorizontalAlignment.Left, -1, False)
        LsvColAdd(LsvExQ, "Ref", "Verse(s)", 80, HorizontalAlignment.Left, -1, False)
        LsvColAdd(LsvExQ, "RefSortX", "", 0, HorizontalAlignment.Left, -1, False)
        LsvColWidth(LsvExQ, "Answer", True)
    End Sub

'=== FileType Specific Import ==========================================================================================
    Private Sub ImportExcel(ByVal Fi As IO.FileInfo)
        ' The workbook is opened read-only, every worksheet is read in turn, and Excel is closed
        ' and its COM objects released at the end.
        Dim Excel As New Excel.Application
        Dim Workbook As Excel.Workbook = Excel.Workbooks.Open(Fi.FullName, True, True)

        For Each xlWorkSheet As Excel.Worksheet In Workbook.Worksheets
            ' Indexed by EnumExcelCols value; a column whose heading is never found keeps 0.
            Dim Colx([Enum].GetValues(GetType(EnumExcelCols)).Length - 1) As Integer 'Log each column's index
            Dim Rowx As Integer

            '=== Get the column headings
            For Colx1 As Integer = 1 To xlWorkSheet.UsedRange.Column + xlWorkSheet.UsedRange.Columns.Count - 1
                ' Headings are read from row 1, from the first to the last used column; adding
                ' UsedRange.Column covers a used range that does not start in column A.
                Dim Header As Object = ExcelImportCell(xlWorkSheet, 1, Colx1).ToUpper
                For Each eFn As EnumExcelCols In [Enum].GetValues(GetType(EnumExcelCols))
                    Dim Buffer As String = String.Empty
                    Select Case eFn
                        Case EnumExcelCols.Book : Buffer = "BK"
                        Case EnumExcelCols.Chapter : Buffer = "CH"
                        Case EnumExcelCols.Verse : Buffer = "VS"
                    End Select
                    Select Case True
                        ' An empty heading cell matches None first, because None has no
                        ' abbreviation, so it never claims a real column. If a heading appears
                        ' twice, the later column wins.
                        Case Header = eFn.ToString.Replace("_", " ").ToUpper, Header = Buffer, Header = Buffer & "."
                            Colx(eFn) = Colx1
                            Exit For
                    End Select
                Next
            Next

            '=== Get any preamble info
            Rowx = 2

            '=== Import
            Select Case ModInfo.Orgcodex
                ' Data starts at row 2. PH rows with an answer but no question continue the
                ' previous answer on a new line, a row with no answer ends the sheet, and a row
                ' with a question saves the question collected so far.
                Case EnumOrgcodex.PH
                    Dim QdIn As New ModQues.StructQuesQd
                    Do
                        Dim Qd As ModQues.StructQuesQd = ImportExcel_PH(xlWorkSheet, Colx, Rowx)
                        If Qd.Answer = "" Then Exit Do
                        If Qd.Question = "" Then
                            QdIn.Answer &= vbCrLf & Qd.Answer
                        Else
                            If QdIn.Question <> "" Then
                                ' The finished question is parsed by the AG header parser, and its
                                ' reference range is taken from the bracketed source at the start
                                ' of the answer.
                                QdIn = ModQues.QuesParse_AG(QdIn)
                                RefHighLow(Nothing, QdIn.Answer, QdIn.RefxLow, QdIn.RefxHigh)
                                If QdIn.RefxLow = 0 AndAlso System.Diagnostics.Debugger.IsAttached Then Stop
                                ImportSave(QdIn, -1, -1, -1)
                            End If
                            QdIn = Qd
                        End If
                        Rowx += 1
                        If DialogResult = Windows.Forms.DialogResult.Abort Then Exit Do
                    Loop
                    'Save the last item!
                    QdIn = ModQues.QuesParse_AG(QdIn)
                    RefHighLow(Nothing, QdIn.Answer, QdIn.RefxLow, QdIn.RefxHigh)
                    If QdIn.RefxLow = 0 AndAlso System.Diagnostics.Debugger.IsAttached Then Stop
                    ImportSave(QdIn, -1, -1, -1)
                Case Else
                    Dim QdIn As ModQues.StructQuesQd
                    Do
                        QdIn = Nothing 'Reset each loop so when the last row of the excel file is reached it is actually empty so the loop can detect and end correctly.
                        ' Only CMA and NAZ have a row reader here; for any other system QdIn stays
                        ' empty, so the first row ends the sheet as a junk sheet.
                        Select Case ModInfo.Orgcodex
                            Case EnumOrgcodex.CMA
                                QdIn = ImportExcel_CMA(xlWorkSheet, Colx, Rowx)
                            Case EnumOrgcodex.NAZ
                                QdIn = ImportExcel_NZ(xlWorkSheet, Rowx)
                                If QdIn.Question = "" And QdIn.Answer = "" Then Exit Do 'NZ doesn't operate off stop words, just always read the column widths.
                        End Select
                        If QdIn.Question = "" And QdIn.Answer = "" Then
                            ' Exit For leaves the worksheet loop itself, so no later worksheet is
                            ' read.
                            If Rowx = 2 Then Exit For 'Silently fail. Certain Excel files can have junk formatting on the Format worksheet that will be imported in any file if more than one sheet exists in the file
                            Exit Do 'Empty row found. End of import.
                        Else
                            ImportSave(QdIn, -1, -1, -1)
                            Rowx += 1
                        End If
                        If DialogResult = Windows.Forms.DialogResult.Abort Then Exit Do
                    Loop
            End Select

            '=== Cleanup
            ExcelReleaseObject(xlWorkSheet)

            ' NAZ reads only the first worksheet; the other systems go on to the next sheet unless
            ' Cancel raised Abort.
            Select Case ModInfo.Orgcodex
                Case EnumOrgcodex.NAZ
                    Exit For
                Case Else 'Do until all workbook pages in file are imported
                    If DialogResult = Windows.Forms.DialogResult.Abort Then Exit For
            End Select
        Next

        'Cleanup
        CType(Workbook, Excel._Workbook).Close(SaveChanges:=False)
        Excel.Quit()
        ExcelReleaseObject(Excel)
        ExcelReleaseObject(Workbook)
    End Sub

    ''' <summary>
    ''' PH single row questions
    ''' </summary>
    Private Function ImportExcel_PH(ByVal xlWorkSheet As Excel.Worksheet, ByVal Colx() As Integer, ByVal Rowx As Integer) As ModQues.StructQuesQd
        ' Static, so an empty Reference cell reuses the last non-empty one across rows; it keeps
        ' its value for the life of this form.
        Static AnswerPrevious As String = String.Empty
        Dim CategoryName As String
        Dim Source As String
        Dim Points As String
        Dim Remarks As String
        Dim Question As String
        Dim Answer As String
        ImportExcel_PH = Nothing
        Source = ExcelImportCell(xlWorkSheet, Rowx, Colx(EnumExcelCols.Reference))
        CategoryName = ExcelImportCell(xlWorkSheet, Rowx, Colx(EnumExcelCols.Category))
        Points = ExcelImportCell(xlWorkSheet, Rowx, Colx(EnumExcelCols.Points))
        Remarks = ExcelImportCell(xlWorkSheet, Rowx, Colx(EnumExcelCols.Remarks))
        Question = ExcelImportCell(xlWorkSheet, Rowx, Colx(EnumExcelCols.Question))
        Answer = ExcelImportCell(xlWorkSheet, Rowx, Colx(EnumExcelCols.Answer))
        ' Line breaks in a question become spaces and double spaces collapse, so a cell written on
        ' several lines reads as one sentence.
        Question = Question.Replace(vbCrLf, " ")
        Question = Question.Replace(vbCr, " ")
        Question = Question.Replace(vbLf, " ")
        Question = StringReplaceAll(Question, "  ", " ")
        Answer = StringReplaceAll(Answer, "  ", " ")
        If Answer <> "" Then
            Dim FromText As String = String.Empty
            ' Moves a "From ..." clause to the end of the remarks behind a "~". For example,
            ' Remarks "Quotation. From Acts 2" has no closing dot, so one is added, FromText
            ' becomes "From Acts 2." and the result is "Quotation. ~From Acts 2."
            Dim FromStart As Integer = Remarks.ToUpper.IndexOf("FROM")
            If FromStart >= 0 Then
                Dim FromEnd As Integer = Remarks.IndexOf(".", FromStart)
                If FromEnd = -1 Then
                    Remarks &= "."
                    FromEnd = Remarks.Length - 1
                End If
                FromText = Remarks.Substring(FromStart, FromEnd - FromStart + 1)
                Remarks = Remarks.Replace(FromText, "").Trim
            End If
            If Remarks <> "" And Not Remarks.EndsWith(".") Then Remarks &= "."
            Remarks &= " "
            If FromText <> "" Then Remarks = Remarks & "~" & FromText
            Remarks = Remarks.Trim
            With ImportExcel_PH
                ' With Points "20" and the example above, the header becomes "20 points.
                ' Quotation. ~From Acts 2."
                .Header = Points & " points. " & Remarks

                Select Case True
                    ' The longer phrases are tested first because "ESSENCE COMPLETION" also
                    ' contains "ESSENCE", and "QUOTATION COMPLETION" also contains "QUOTATION".
                    Case Remarks.ToUpper.Contains("ESSENCE COMPLETION") : .Kind = 4
                    Case Remarks.ToUpper.Contains("ESSENCE") : .Kind = 3
                    Case Remarks.ToUpper.Contains("QUOTATION COMPLETION") : .Kind = 2
                    Case Remarks.ToUpper.Contains("QUOTATION") : .Kind = 1
                    Case Else : .Kind = 0
                End Select

                ' The category number is left unset at -1 and only the name is kept; each new name
                ' is also added to Categorys for the final report.
                .Category = -1
                .CategoryName = CategoryName
                If Not Categorys.Contains(CategoryName) Then Categorys.Add(CategoryName)
                .Question = Question
                If Source = "" Then Source = AnswerPrevious
                AnswerPrevious = Source 'In PH, typically all points have the same source but they want the first time it's mentioned in the top line
                ' The answer begins with the bracketed source, which the caller later turns into
                ' the reference range.
                .Answer = Brackets(Source) & " " & Answer
            End With
        End If
    End Function

    ''' <summary>
    ''' Builds one CMA question from a row using the heading map. It builds the reference range from
    ''' book, chapter and verse cells, normalizes the type code and the separators in the text, and
    ''' derives kind, category and speed from the type.
    ''' </summary>
    Private Function ImportExcel_CMA(ByVal xlWorkSheet As Excel.Worksheet, ByVal Colx() As Integer, ByVal Rowx As Integer) As ModQues.StructQuesQd
        Dim RefxFirst, RefxLast As Integer
        ImportExcel_CMA = Nothing
        Dim BookText As String = ExcelImportCell(xlWorkSheet, Rowx, Colx(EnumExcelCols.Book))
        Dim Chapter As String = ExcelImportCell(xlWorkSheet, Rowx, Colx(EnumExcelCols.Chapter))
        Dim Verse As String = ExcelImportCell(xlWorkSheet, Rowx, Colx(EnumExcelCols.Verse))
        Dim EndVerse As String = ExcelImportCell(xlWorkSheet, Rowx, Colx(EnumExcelCols.End_Verse))
        Dim [Type] As String = ExcelImportCell(xlWorkSheet, Rowx, Colx(EnumExcelCols.Type))
        Dim TypeOnEndVerseCell As String = String.Empty
        ' A type such as "SIT: text" holds the situation text after the colon and becomes type
        ' "SIT"; otherwise the situation comes from the Sit column.
        If [Type].Contains(":") Then
            TypeOnEndVerseCell = [Type].Substring([Type].IndexOf(":") + 1).Trim
            [Type] = "SIT"
        Else
            TypeOnEndVerseCell = ExcelImportCell(xlWorkSheet, Rowx, Colx(EnumExcelCols.Sit))
        End If
        Dim GenType As String = ExcelImportCell(xlWorkSheet, Rowx, Colx(EnumExcelCols.GenType))
        Dim Reference As String = ExcelImportCell(xlWorkSheet, Rowx, Colx(EnumExcelCols.Reference))
        Dim Question2 As String = ExcelImportCell(xlWorkSheet, Rowx, Colx(EnumExcelCols.Question))
        Dim Answer As String = ExcelImportCell(xlWorkSheet, Rowx, Colx(EnumExcelCols.Answer))
        Dim SetRange As String = ExcelImportCell(xlWorkSheet, Rowx, Colx(EnumExcelCols.Set))

        ' The Set cell must spell a regulation level name exactly, or the level defaults to Local.
        Dim RangeType As ModQues.EnumQuesRegulationLevel = ModQues.EnumQuesRegulationLevel.Local
        For Each eRangeType As ModQues.EnumQuesRegulationLevel In [Enum].GetValues(GetType(ModQues.EnumQuesRegulationLevel))
            If SetRange = eRangeType.ToString Then RangeType = eRangeType
        Next

        'Cleaning up the bookname
        BookText = BookText.Trim(ChrW(29)).Replace(" ", "")
        ' A control character and all spaces are removed first, so "1 Cor" becomes "1Cor" before
        ' it is mapped to "1C".
        If BookText = "1Cor" Or BookText = "1Corinthians" Then
            BookText = "1C"
        ElseIf BookText = "2Cor" Or BookText = "2Corinthians" Then
            BookText = "2C"
        End If
        ' A GenType value overrides Type, and "Q2" is treated as "Q".
        If GenType <> "" Then [Type] = GenType
        If [Type] = "Q2" Then [Type] = "Q"
        If EndVerse <> "" Then Verse = Verse & "," & EndVerse

        ' Verse holds "start" or "start,end": part 0 becomes RefxFirst, part 1 RefxLast, and later
        ' parts are resolved but ignored. Verse "3" with EndVerse "5" gives chapter:3 to
        ' chapter:5; a single verse makes both ends equal.
        Dim RefsVerse() As String = Verse.Split(CChar(","))
        For Refx = 0 To RefsVerse.Length - 1
            Dim Ref As Integer = RefRefx(BookText & " " & Chapter & ":" & RefsVerse(Refx)) 'We want to check for errors at the getgo...we're doing a LOT of source manipulation!
            Select Case Refx
                Case 0 : RefxFirst = Ref
                Case 1 : RefxLast = Ref
            End Select
        Next
        If RefxLast = 0 Then RefxLast = RefxFirst

        'More cleaning up
        Question2 = Question2.Replace(vbCrLf, " ")
        ' Both ">>" and "»" become " | ", and every "|" then becomes "»", so "a>>b" ends up as "a
        ' » b" once double spaces collapse.
        Question2 = Question2.Replace(vbCr, " ")
        Question2 = Question2.Replace(vbLf, " ")
        Question2 = Question2.Replace(">>", " | ")
        Question2 = Question2.Replace("»", " | ")
        Answer = Answer.Replace(">>", " | ")
        Answer = Answer.Replace("»", " | ")
        Question2 = Question2.Replace("|", "»")
        Answer = Answer.Replace("|", "»")
        Question2 = StringReplaceAll(Question2, "  ", " ")
        Answer = StringReplaceAll(Answer, "  ", " ")

        ' Only a type that is exactly QUOTE, after trimming and ignoring case, becomes "Q"; the
        ' replacements below rewrite "MACR" and "MACVR" anywhere in the code.
        Select Case [Type].ToUpper.Trim
            Case "QUOTE"
                [Type] = "Q"
        End Select
        [Type] = [Type].Replace("MACR", "CRMA")
        [Type] = [Type].Replace("MACVR", "CVRMA")

        With ImportExcel_CMA
            .Header = [Type]
            .RefxLow = RefxFirst
            .RefxHigh = RefxLast
            .Kind = ModQues.QuesKindFromCode([Type])
            .Level = RangeType
            ' (X & " ").TrimStart gives "" for an empty X and X plus a space otherwise, so the
            ' reference and situation prefixes appear only when present.
            .Question = (Reference & " ").TrimStart & (TypeOnEndVerseCell & " ").TrimStart & Question2
            .Category = ModQues.QuesCategoryGet([Type], .Question)
            .Answer = Answer
            If .Answer <> "" Then
                If .Kind = -1 Then Stop
                ' The answer gets the mini reference in brackets only when there is answer text.
                .Answer &= " " & Brackets(RefxFormat(.RefxLow, .RefxHigh, EnumRefStyle.Mini))
            End If
            ' For kinds 0 and 1, Speed is the number of words before the first »: "Jesus wept »
            ' ..." gives 2. Without a » it is -1, and other kinds keep their default.
            Select Case .Kind
                Case 0, 1 'Quote
                    If ImportExcel_CMA.Question.Contains(ChrW(187)) Then 'If there's a guillemet count the words before it as part of the header text signifying speed.
                        Dim Buffer As String = ModCommon.Truncate(ImportExcel_CMA.Question, ChrW(187), "")
                        .Speed = IndexOfCount(Buffer.Trim, " ") + 1
                    Else
                        .Speed = -1
                    End If
            End Select
        End With
    End Function

    ''' <summary>
    ''' The NAZ layout uses fixed columns 4 to 7 for kind, question, answer and reference, whatever
    ''' the headings say. The single reference fills both ends of the range.
    ''' </summary>
    Private Function ImportExcel_NZ(ByVal xlWorkSheet As Excel.Worksheet, ByVal Rowx As Integer) As ModQues.StructQuesQd
        ImportExcel_NZ = Nothing
        Dim Kind As String = ExcelImportCell(xlWorkSheet, Rowx, 4)
        Dim Question As String = ExcelImportCell(xlWorkSheet, Rowx, 5)
        Dim Answer As String = ExcelImportCell(xlWorkSheet, Rowx, 6)
        Dim RefSrc As String = ExcelImportCell(xlWorkSheet, Rowx, 7)
        Dim Refx As Integer = RefRefx(RefSrc)
        Question = StringPurgeCRLF(Question)
        Answer = StringPurgeCRLF(Answer)
        With ImportExcel_NZ
            .RefxLow = Refx
            .RefxHigh = Refx
            ' An empty kind cell gives -1 instead of being looked up.
            If Kind <> "" Then
                .Kind = QuesKindFromCode(Kind)
            Else
                .Kind = -1
            End If
            .Question = Question
            .Answer = Answer
            ' Only a non-empty answer gets the bracketed full reference appended.
            If .Answer <> "" Then .Answer &= " " & Brackets(TextData.Verses(Refx).Ref)
        End With
    End Function

'=== FileType Specific Import ==========================================================================================
    Private Sub ImportTXT(ByVal Fi As IO.FileInfo, ByRef Zone As ModQues.EnumQuesZone, ByRef QdIn As ModQues.StructQuesQd, ByRef Setx As Integer, ByRef Points As Integer, ByRef Memory As String)
        ' Reads the whole file and splits it on CRLF. Empty lines are dropped by the split; lines
        ' of spaces survive, trim to "" and are then ignored by ImportLinein.
        Dim Indent As Integer
        Dim Linein As String
        Dim Lines() As String

        Lines = My.Computer.FileSystem.ReadAllText(Fi.FullName).Split(New String() {vbCrLf}, StringSplitOptions.RemoveEmptyEntries)

        For Each Linein In Lines
            ' Indent only counts lines here, for the progress bar.
            Indent += 1
            UpdateProgress(True, Indent, Lines.Length, "")
            ' Smart quotes become straight quotes so the parsers' quote handling sees one form.
            Linein = Linein.Replace(CharSmartQuoteLeft, """") 'In case the file uses some smart quotes turn them into regular ones.
            Linein = Linein.Replace(CharSmartQuoteRight, """")
            Linein = Linein.Trim
            'Do not exit on blank line. For FM this is the end of a section! Instead exit on buffer
            ImportLinein(Linein, Zone, QdIn, Setx, Points, Memory)
            If Not Reading Then Exit For
        Next
    End Sub

    ''' <summary>
    ''' Loads the RTF into a hidden RichTextBox and walks its plain text one line at a time,
    ''' splitting on line feed or form feed. Each line is selected so RtzFormatted can return it
    ''' with formatting markers, and the line goes to ImportLinein unless it is a file-info line.
    ''' The file author and set headings are derived at the end.
    ''' </summary>
    Private Sub ImportRTF(ByVal Fi As IO.FileInfo, ByRef Zone As ModQues.EnumQuesZone, ByRef QdIn As ModQues.StructQuesQd, ByRef Setx As Integer, ByRef Points As Integer, ByRef Memory As String)
        Dim BufferS As String
        Dim Filesize As Long = Fi.Length
        Dim Indent As Integer
        Dim LineEnd As Integer
        Dim Strip As String
        Dim Process As Boolean

        BufferS = My.Computer.FileSystem.ReadAllText(Fi.FullName)
        ' The \emdash control word is replaced with an explicit dash in a smaller font; the second
        ' replace catches it when no space follows.
        BufferS = BufferS.Replace("\emdash ", "\fs18 —\fs20 ")
        BufferS = BufferS.Replace("\emdash", "\fs18 —\fs20 ") 'Incase EOF says just \emdash
        Dim rtf As New RichTextBox
        rtf.Rtf = BufferS
        rtf.SelectionStart = 0

        UpdateMessage(True, "Importing...", False)
        Dim CharsMax As Integer = rtf.Text.Length
        Do While Indent < rtf.Text.Length
            ' Searching starts one past Indent, so a separator right at Indent belongs to this
            ' line; an empty line is therefore merged with the line after it.
            LineEnd = rtf.Text.IndexOfAny({CChar(vbLf), ChrW(12)}, Indent + 1)
            If LineEnd = -1 Then LineEnd = rtf.Text.Length

            rtf.SelectionStart = Indent
            rtf.SelectionLength = LineEnd - Indent
            Process = True

            ' By default the line is passed on with formatting markers; UPC systems replace it
            ' with plain selected text below.
            Strip = RtzFormatted(rtf, rtf.SelectionStart, rtf.SelectionLength, False)
            Select Case ModInfo.Orgcodex
                Case EnumOrgcodex.AG
                    Dim Linein As String = rtf.SelectedText
                    ' In AG sampler files a tabbed line holds a chapter heading on the left and
                    ' the author on the right; when the left side parses as a chapter, only the
                    ' author is taken and the line is not imported.
                    If Fi.Name.ToUpper.Contains("SAMPLER") AndAlso Linein.Contains(vbTab) Then 'Two column layout with right side showing chapters for author.
                        Dim Author As String = String.Empty
                        Strip = Truncate(Linein, vbTab, Author)
                        Strip = Strip.Replace("Chapter", "")
                        Strip = StringReplaceAll(Strip, "  ", " ")
                        Dim Chapterx As Integer = ChapterChapterx(Strip)
                        If Chapterx > 0 Then 'Likely a chapter heading that can also include the author line
                            CurrentAuthor = Author.Trim(New Char() {" ", vbTab})
                            CurrentAuthor = CurrentAuthor.Replace("Written by", "")
                            CurrentAuthor = StringReplaceAll(CurrentAuthor, "  ", " ")
                            Process = False
                        End If
                    End If
                    Select Case True
                        Case Linein.ToUpper.StartsWith("AUTHOR:")
                            CurrentAuthor = Linein.Substring(Linein.ToUpper.IndexOf(":") + 1).Trim
                            CurrentAuthor.Trim(New Char() {" ", vbTab})
                            Process = False
                        Case Linein.ToUpper.StartsWith("DESCRIPTION:")
                            Process = False
                            Dim x As Integer = Linein.IndexOf(" ")
                            If x >= 0 Then Qi.Descrip = Linein.Substring(x + 1)
                        Case Linein.ToUpper.StartsWith("COPYRIGHT:")
                            Process = False
                            Dim x As Integer = Linein.IndexOf(" ")
                            If x >= 0 Then Qi.Copyright = Linein.Substring(x + 1)
                        Case Linein = "" OrElse (Linein.ToUpper.StartsWith("CHAPTER ") AndAlso rtf.SelectionFont.Underline) 'This helps some of the inconsistantly manipulated AG docs to be more useful.
                            Process = False
                    End Select
                Case EnumOrgcodex.UPCJR, EnumOrgcodex.UPCSR
                    Strip = rtf.SelectedText
            End Select

            If Process Then
                Dim Linese As New List(Of String)
                Select Case ModInfo.Orgcodex
                    ' FM lines can hold a question and a trailing parenthesised note together. If
                    ' the stripped text contains "? (" (or ". (" when there is no "? ("), does not
                    ' start with "(" and ends with ")", it is split after the first "?" or "."
                    ' into two lines. For example, "Who came? (Jn 1:1)" becomes "Who came?" and "
                    ' (Jn 1:1)".
                    Case EnumOrgcodex.FM
                        Dim Refx As String = RtzFormatStrip(Strip).Trim
                        Refx = Refx.Trim("*"c)
                        'Observing PH doc, double spacing is an intentional way to make it a little more readable so keep those as is normally and single space spaces
                        Refx = StringReplaceAll(Refx, "  ", " ")
                        'Remove dot if no points designation: (1005) Bible doc has these points in the .( ) at the end of the line but lost the decimal.
                        Dim Term As String = "?"
                        Dim x As Integer = Refx.IndexOf("? (")
                        If x = -1 Then
                            Term = "."
                            x = Refx.IndexOf(". (")
                        End If
                        If x >= 0 And Not Refx.StartsWith("(") And Refx.EndsWith(")") Then
                            If IndexOfCount(Strip, Term) > 1 Then Stop
                            x = Strip.IndexOf(Term)
                            Dim FirstPart As String = Strip.Substring(0, x + 1)
                            Dim SecondPart As String = Strip.Substring(x + 1)
                            Linese.Add(FirstPart)
                            Linese.Add(SecondPart)
                        Else
                            Linese.Add(Strip)
                        End If
                    Case Else
                        Linese.Add(Strip)
                End Select
                For Each Linese1 As String In Linese
                    ImportLinein(Linese1, Zone, QdIn, Setx, Points, Memory)
                Next
                ' Count counts processed lines per set, not questions; it only has to be above
                ' zero for the author pass below.
                Qi.SetInfos(Setx).Author = CurrentAuthor
                Qi.SetInfos(Setx).Count += 1
            End If
            ' Steps past the separator to the start of the next line.
            Indent = LineEnd + 1 'Advance
            UpdateProgress(True, Indent, CharsMax, Indent.ToString)
            If Not Reading Then Exit Do
        Loop
        rtf.Dispose()

        'Pull the author for the whole file
        Qi.Author = ""
        ' The first set with lines gives the file author, and any set with a different author
        ' turns it into "Various". Each used set also gets a heading from the chapters of its
        ' lowest and highest references.
        For x As Integer = 0 To Qi.SetMax
            If Qi.SetInfos(x).Count > 0 Then
                If Qi.Author = "" Then
                    Qi.Author = Qi.SetInfos(x).Author
                ElseIf Qi.Author <> Qi.SetInfos(x).Author Then
                    Qi.Author = "Various"
                End If
                Qi.SetInfos(x).Heading = ChapterxFormat(TextData.Verses(Qi.SetInfos(x).RefxLow).ChapterKey, TextData.Verses(Qi.SetInfos(x).RefxHigh).ChapterKey, EnumRefStyle.Full)
            End If
        Next
    End Sub

'=== General non FileType Specific functions ============================================================================
    Private Sub ImportClear()
        ' Resets every per-import collection, counter and display, so results from an earlier
        ' import never mix with the new one.
        Categorys = New List(Of String)
        LsvExQ.Items.Clear()
        LabErrors.Visible = False
        PicBoxHiliteQ.Clear()
        Qds.Clear()
        Errors.Clear()
        LogErrors.Clear()
        QuestionsWithErrors = 0
        LabExErrors.Lab.Text = "0"
        Me.Refresh()
    End Sub

    ''' <summary>
    ''' Normalizes one line of text and passes it to the parser for the current organization. It
    ''' ignores lines that are blank after cleanup, set headings and "continued ... written by"
    ''' lines.
    ''' </summary>
    Private Sub ImportLinein(ByVal Linein As String, ByRef Zone As ModQues.EnumQuesZone, ByRef QdIn As ModQues.StructQuesQd, ByRef Setx As Integer, ByRef Points As Integer, ByRef Memory As String)
        Select Case ModInfo.Orgcodex
            Case EnumOrgcodex.UPCJR, EnumOrgcodex.UPCSR
                ' UPC text is cut at a form feed, and a line starting with "*" is a reference
                ' line: its parentheses become brackets and the whole line is replaced by the
                ' bracketed mini reference, or by nothing when no reference is found.
                Linein = Truncate(Linein, vbFormFeed, "")
                If Linein.StartsWith("*") Then
                    Linein = Linein.Replace("(", "[")
                    Linein = Linein.Replace(")", "]")
                    Dim RefxLow As Integer
                    Dim RefxHigh As Integer
                    RefHighLow(Nothing, Linein, RefxLow, RefxHigh)
                    If RefxLow > 0 Then
                        Linein = Brackets(RefxFormat(RefxLow, RefxHigh, EnumRefStyle.Mini))
                    Else
                        Linein = ""
                    End If
                End If
        End Select
        ' Typographic apostrophes, dashes and ellipses are normalized; both "--" and an em dash
        ' become an em dash followed by a space.
        Linein = Linein.Replace("’s", "'s")
        Linein = Linein.Replace("’t", "'t")
        Linein = Linein.Replace("—", "— ")
        Linein = Linein.Replace("--", "— ")
        Linein = Linein.Replace(vbCr, "")
        Linein = Linein.Replace(vbLf, "")
        Linein = StringReplaceAll(Linein, "…", "...")
        Linein = StringReplaceAll(Linein, "1st Corinthians", "1 Corinthians")
        Linein = StringReplaceAll(Linein, "2nd Corinthians", "2 Corinthians")
        If Linein.Trim = "" Then Exit Sub

        Dim DoImport As Boolean = True
        ' "SET " followed by a positive number anywhere in the line marks a set heading, which is
        ' not imported: "Set 3" is skipped, while "reset the" gives Val 0 and is kept.
        Dim Setp As Integer = Linein.ToUpper.IndexOf("SET ")
        If Setp >= 0 Then
            If Linein.Length > Setp + "SET ".Length Then
                If Val(Linein.Substring(Setp + "SET ".Length)) > 0 Then DoImport = False
            End If
        End If
        If Linein.ToLower.Contains(" continued") And Linein.ToLower.Contains("written by") Then DoImport = False

        If DoImport Then
            ' Only AG, UPC and FM have a line parser here; text lines for any other system are
            ' normalized and then dropped.
            Select Case ModInfo.Orgcodex
                Case EnumOrgcodex.AG
                    ImportOrg_AG(Linein, Zone, QdIn, Setx)
                Case EnumOrgcodex.UPCJR, EnumOrgcodex.UPCSR
                    ImportOrg_UPCI(Linein, Zone, QdIn, Setx, Points)
                Case EnumOrgcodex.FM
                    ImportOrg_FM(Linein, Zone, QdIn, Setx)
            End Select
        End If
    End Sub

    ''' <summary>
    ''' Finishes one question. It splits AG headers, checks for missing parts, numbers the question
    ''' into sets, finds references, widens the file and set ranges, and flags skipped numbers. It
    ''' then stores the question in Qds, Errors and the list view and clears the caller's QdIn
    ''' through ByRef. The last list row serves as the record of the previous question.
    ''' </summary>
    Private Sub ImportSave(ByRef Qd As ModQues.StructQuesQd, ByRef Zone As ModQues.EnumQuesZone, ByRef Setx As Integer, ByRef Points As Integer)
        Dim CountNbr As Integer
        Dim Err As Boolean
        Dim SetLast As Integer = 0
        Dim NbrLast As Integer = 0
        If LsvExQ.Items.Count > 0 Then
            SetLast = Val(LsvExQ.Items(LsvExQ.Items.Count - 1).SubItems("Set").Text)
            NbrLast = Val(LsvExQ.Items(LsvExQ.Items.Count - 1).SubItems("Nbr").Text)
        End If
        ' A question with no header, question or answer is not stored, but Qd is still cleared and
        ' events are still pumped below.
        If Qd.Header <> "" Or Qd.Question <> "" Or Qd.Answer <> "" Then
            Dim Item As ListViewItem
            Select Case ModInfo.Orgcodex
                Case EnumOrgcodex.AG
                    '=== Cleanup
                    Qd.Header = StringReplaceAll(Qd.Header, "  ", " ")
                    'For TR files add in the question and answer to the header if not there.
                    If Qd.Question = "" Then
                        ' AG header with no question: if the header holds more than one ".", the
                        ' text after its last ". " becomes the question. "20 points. Essence. Who
                        ' went?" splits into header "20 points. Essence." and question "Who
                        ' went?".
                        If Qd.Header <> "" AndAlso IndexOfCount(Qd.Header, ".") > 1 Then
                            Dim Indexx As Integer = Qd.Header.Trim.LastIndexOf(". ")
                            If Indexx >= 0 Then
                                Qd.Question = Qd.Header.Substring(Indexx + 1).Trim
                                Qd.Header = Qd.Header.Remove(Indexx + 1).Trim
                            End If
                        End If
                    End If
            End Select

            CurrentQuesErrors = New List(Of String)
            If Qd.Question <> "" Then Qd.Question = StringReplaceAll(Qd.Question, "  ", " ").Trim
            If Qd.Question = "" Then CurrentQuesErrors.Add("No question found")
            If Qd.Answer <> "" Then
                Select Case ModInfo.Orgcodex
                    Case EnumOrgcodex.UPCJR, EnumOrgcodex.UPCSR
                    ' UPC answers keep their spacing; every other system collapses double spaces
                    ' and trims.
                    Case Else
                        Qd.Answer = StringReplaceAll(Qd.Answer, "  ", " ").Trim
                End Select
            End If
            If Qd.Answer = "" Then CurrentQuesErrors.Add("No answer found")

            '=== Secondary Verifications
            Select Case ModInfo.Orgcodex
                Case EnumOrgcodex.AG
                    ' An AG question whose header, question and answer hold "points." more than
                    ' once probably merged two questions.
                    If IndexOfCount(Qd.Header & Qd.Question & Qd.Answer, "points.") > 1 Then CurrentQuesErrors.Add("More than 1 points designation found in this question.")
            End Select

            '=== Finalize Nbr Setx and test for Skipped Nbr
            Select Case True
                ' With sets on, an unnumbered question follows the 20th. After number 7 it gets
                ' 21; after number 22, CountNbr becomes 22 - 20 + 1 = 3 and it gets 23. A numbered
                ' question starts a new set when there is no previous row or its number is lower
                ' than the last. With neither option checked, the parsed Nbr and Setx are kept.
                Case PublicMarkAsNoSet Or RadOptionsSetsNo.Checked
                    Qd.Nbr = 0
                    Qd.Setx = 0
                Case RadOptionsSetsYes.Checked
                    If Qd.Nbr = 0 Then 'Dynamically figure questions per set
                        If NbrLast > Qi.SetQuesPer Then CountNbr = NbrLast - Qi.SetQuesPer
                        CountNbr += 1
                        Qd.Nbr = Qi.SetQuesPer + CountNbr
                    Else
                        If NbrLast = 0 Or Qd.Nbr < NbrLast Then
                            Setx += 1
                            CountNbr = 0
                        End If
                    End If
                    Qd.Setx = Setx
            End Select

            '=== Import not difficult to figure out this as the info can be helpful in locating issues.
            If Qd.RefxLow = 0 Then
                ' Looks for references first in the answer, then in spoken-form references found
                ' in the question, then in the answer's spoken forms. Each search appends what it
                ' finds to the answer, and the range is parsed again after each. Only questions
                ' without the AG_Application modifier are flagged when nothing is found.
                RefHighLow(Nothing, Qd.Answer, Qd.RefxLow, Qd.RefxHigh)
                If Qd.RefxLow = 0 Or Qd.RefxHigh = 0 Then
                    Qd.Answer &= ImportSaveFindRefs(Qd.Question)
                    RefHighLow(Nothing, Qd.Answer, Qd.RefxLow, Qd.RefxHigh)
                    If Qd.RefxLow = 0 Then
                        Qd.Answer &= ImportSaveFindRefs(Qd.Answer)
                        RefHighLow(Nothing, Qd.Answer, Qd.RefxLow, Qd.RefxHigh)
                    End If
                    If Qd.RefxLow = 0 Then
                        If Not Qd.ModdCheck(ModQues.EnumQuesModd.AG_Application) Then CurrentQuesErrors.Add("No valid reference found")
                    End If
                End If
            End If
            ' The file's custom range widens to cover every question; a 0 bound means not set yet.
            If Qi.Range.CustomRefxLow = 0 Or Qd.RefxLow < Qi.Range.CustomRefxLow Then Qi.Range.CustomRefxLow = Qd.RefxLow
            If Qi.Range.CustomRefxHigh = 0 Or Qd.RefxHigh > Qi.Range.CustomRefxHigh Then Qi.Range.CustomRefxHigh = Qd.RefxHigh
            If Setx > 0 Then
                If Qi.SetInfos(Setx).RefxLow = 0 Or Qd.RefxLow < Qi.SetInfos(Setx).RefxLow Then Qi.SetInfos(Setx).RefxLow = Qd.RefxLow
                If Qi.SetInfos(Setx).RefxHigh = 0 Or Qd.RefxHigh > Qi.SetInfos(Setx).RefxHigh Then Qi.SetInfos(Setx).RefxHigh = Qd.RefxHigh
            End If
            If Setx > 0 Then
                ' A question that changes set must be number 1, and one in the same set must be
                ' the last number plus one: Nbr 7 after 5 in the same set is flagged and its Nbr
                ' cell turns red.
                If (SetLast <> Qd.Setx And Qd.Nbr <> 1) Or (SetLast = Qd.Setx And Qd.Nbr <> NbrLast + 1) Then
                    Err = True
                    CurrentQuesErrors.Add("Skipped number")
                End If
            End If

            '=== Save Qd to the list
            If CurrentQuesErrors.Count > 0 Then
                ' Any error marks the question Critical, which the final summary counts.
                Qd.ErrorLevel = ModQues.EnumQuesErrorLevel.Critical
                QuestionsWithErrors += 1
                LabExErrors.Lab.Text = QuestionsWithErrors.ToString
            End If
            Qd.Author = CurrentAuthor
            ' Qds and Errors are appended together, so both lists keep the same index for each
            ' question.
            Qds.Add(Qd)
            Errors.Add(Join(CurrentQuesErrors.ToArray, vbCrLf))

            Select Case ModInfo.Orgcodex
                Case EnumOrgcodex.AG
                Case Else
                    ' Systems other than AG have formatting markers stripped from the question and
                    ' answer before the list row is filled.
                    Qd.Question = RtzFormatStrip(Qd.Question)
                    Qd.Answer = RtzFormatStrip(Qd.Answer)
            End Select
            Item = LsvItemAdd(LsvExQ, False, "")
            ModQues.QuesIndexData(Item, Qd, Qi, True)
            ' The Count column shows the running row number padded to four digits, and the Tag
            ' stores the index into Qds.
            Item.SubItems("Count").Text = LsvExQ.Items.Count.ToString("0000")
            Item.Tag = (Qds.Count - 1).ToString
            If Err Then
                ' Sub-items only show their own back colour when the item style is turned off, so
                ' this is needed for the red Nbr cell.
                Item.UseItemStyleForSubItems = False
                Item.SubItems("Nbr").BackColor = Color.Red
            End If
            Item.EnsureVisible()

            LsvExQ.Refresh()
            ' A question with errors is shown in the preview at once, and each error is logged
            ' with its 1-based number, such as "[3] No answer found".
            If CurrentQuesErrors.Count > 0 Then
                Dim QuesCount As Integer
                QuesCount = Qds.Count - 1
                ShowQues(QuesCount)
                For Each ErrorLine In CurrentQuesErrors
                    LogErrors.Add("[" & (QuesCount + 1).ToString & "] " & ErrorLine)
                Next
            End If
            Zone = -1
        End If

        ' Clears the caller's question through ByRef so the parser starts the next one empty;
        ' DoEvents keeps the form responsive and lets a Cancel click run during the import.
        Qd = Nothing 'Reset for next item
        Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Specifically designed for when a 'Refs:' label was added and search for verses over a range of chapters
    ''' </summary>
    Private Function ImportSaveFindRefs(ByVal Arg As String) As String
        ' Scans the text for references written out in words, chapter by chapter through every
        ' chapter in TextData, and returns each one found as a bracketed mini reference preceded
        ' by a space, ready to be appended to the answer.
        Dim Buffer As String = String.Empty

        ' Semicolons become commas so that verse lists in either style are split the same way.
        Arg = Arg.Replace(";", ",")

        For i = 1 To TextData.Chapters.Length - 1 'Arg comes from the entire Q&A meaning it could have multiple chapters in the hints and trivia. Scan the whole Q&A looking for all sneaked in refs.
            ' The first form is "<book> chapter <n>, verse" followed by verse numbers, with the
            ' plural "s" trimmed off.
            Dim SearchText As String = TextData.Books(TextData.Chapters(i).BookKey).Full & " chapter " & TextData.Chapters(i).Nbr.ToString & ", verse"
            Dim Posx As Integer = Arg.IndexOf(SearchText)
            If Posx >= 0 Then
                Dim ArgVerse As String = Arg.Substring(Posx + SearchText.Length)
                ArgVerse = ArgVerse.TrimStart(New Char() {"s", " "})
                If ArgVerse.Length > 12 Then ArgVerse = ArgVerse.Substring(0, 12) 'No verse can be larger than 12 characters. This will help greatly not pulling wrong verses.
                Do 'Handles multiple verses
                    ' Reads a list of verses. For "3 and 5", 3 is read and removed, "and" is
                    ' dropped, 5 is read, and the loop ends on the empty rest. Only verses that
                    ' resolve to a real reference are added.
                    Dim Versex As Integer = Val(ArgVerse)
                    Dim Refs As String = TextData.Chapters(i).Mini & ":" & Versex.ToString
                    If RefRefx(Refs) > 0 Then Buffer &= " " & Brackets(Refs)
                    ArgVerse = ArgVerse.Trim
                    ArgVerse = ArgVerse.Substring(Versex.ToString.Length).Trim 'Remove the verse so loop below will find more
                    If ArgVerse.StartsWith(",") Or ArgVerse.StartsWith("and") Then
                        ArgVerse = ArgVerse.Replace("and", "")
                        ArgVerse = ArgVerse.TrimStart(New Char() {",", "s", " "})
                        If ArgVerse = "" Then Exit Do
                    Else
                        Exit Do
                    End If
                Loop
            End If

            ' The second form is "<verse>, of <book> chapter <n>": Val reads the two characters
            ' before the comma, so "12, of" gives 12 and " 5, of" gives 5.
            SearchText = ", of " & TextData.Books(TextData.Chapters(i).BookKey).Full & " chapter " & TextData.Chapters(i).Nbr.ToString
            Posx = Arg.IndexOf(SearchText)
            If Posx >= 0 Then
                Dim Versex As Integer = Val(Arg.Substring(Posx - 2))
                Dim RefsText As String = TextData.Chapters(i).Mini & ":" & Versex.ToString
                Buffer &= " " & Brackets(RefsText)
            End If
        Next
        Return Buffer
    End Function

'=== Org Specific Imports ===============================================================================================
    Private Sub ImportOrg_AG(ByVal LineIn As String, ByRef Zone As ModQues.EnumQuesZone, ByRef QdIn As ModQues.StructQuesQd, ByRef Setx As Integer)
        ' Parses one AG line with Zone as its state. A header line saves the previous question and
        ' starts a new one; bold lines may extend the header. The first body line starts the
        ' question, and a line with a chapter:verse pattern switches to the answer for the rest of
        ' the question.
        Dim Strip As String = RtzFormatStrip(LineIn).Trim
        Dim LineBold As Boolean = LineIn.StartsWith("├\b1┤")

        'Hyperlinks get scrambled. Purge them.
        If LineIn.Contains("<https://") Then LineIn = BracketsDelete("<>", LineIn, "", 0, -1, False)

        Select Case True
            ' In the answer, a NOTE: line is kept on its own line.
            Case Zone = ModQues.EnumQuesZone.Answer And Strip.ToUpper.StartsWith("NOTE:")
                QdIn.Answer &= vbCrLf & LineIn
            ' Credit and "substitute questions" lines are skipped unless they contain a question
            ' mark.
            Case Not Strip.Contains(ChrW(63)) AndAlso (Strip.ToUpper.Contains("WRITTEN BY:") Or Strip.ToUpper.StartsWith("SUBSTITUTE QUESTIONS"))
                'Ignore these lines!
            Case Strip.ToUpper.StartsWith("QUESTION_") Or Strip.ToUpper.StartsWith("QUESTION ") Or Strip.ToUpper.StartsWith("QUESTION #") Or Strip.ToUpper.StartsWith("OVERTIME QUESTION") Or Strip.ToUpper.StartsWith("SUBSTITUTE QUESTION") Or Strip.ToUpper.StartsWith("10 POINTS") Or Strip.ToUpper.StartsWith("20 POINTS") Or Strip.ToUpper.StartsWith("30 POINTS") Or Strip.ToUpper.Contains("COMPLETE ANSWER") OrElse Strip.ToUpper.Contains(" PART QUESTION") OrElse Strip.ToUpper.Contains(" PART ANSWER") OrElse (Val(Strip) > 0 And Strip.IndexOf(".") >= 0 And Strip.IndexOf(".") <= 4) 'TR Doc
                ' Any of these markers, or a number with a dot within the first five characters,
                ' starts a new question, so the question built so far is saved first.
                ImportSave(QdIn, Zone, Setx, 0)
                Strip = Strip.Replace("titled ", "titled, ")
                Strip = Strip.Replace("""", "")
                Strip = Strip.Replace(CharSmartQuoteLeft, "")
                Strip = Strip.Replace(CharSmartQuoteRight, "")
                QdIn.Header = Strip
                'This style changed to numeric somewhere in 2021. Convert back to ease adoption and keep other lines normal
                For i = 10 To 30 Step 10
                    ' Spelled point values become digits, so "Twenty points" reads "20 points";
                    ' only the first match is changed.
                    Dim EW As String = NumericToEnglish(i).ToLower
                    If QdIn.Header.ToLower.Contains(EW & " points") Then
                        QdIn.Header = StringReplaceIgnoreCase(QdIn.Header, EW & " points", i.ToString & " points")
                        Exit For
                    End If
                Next
                QdIn.Header = StringReplaceIgnoreCase(QdIn.Header, " part question", "-part question")
                QdIn.Header = StringReplaceIgnoreCase(QdIn.Header, " part answer", "-part answer")
                ' Spelled part counts become digits, starting from 30 and going down, so the
                ' highest matching number is taken first and only one is changed.
                For i = 30 To 2 Step -1
                    Dim EW As String = NumericToEnglish(i).ToLower
                    If QdIn.Header.ToLower.Contains(EW & "-part") Then
                        QdIn.Header = StringReplaceIgnoreCase(QdIn.Header, EW & "-part", i.ToString & "-part")
                        Exit For
                    End If
                Next
                QdIn.Header = If(QdIn.Header, "").Replace("From ", "~From ") 'Helps trick the parser into always showing it on the next line for a cleaner UI. Typically only used when a question is left open and by design.
                QdIn = ModQues.QuesParse_AG(QdIn)
                ' The number is the word after "NUMBER", or else after "QUESTION ": "Question 7"
                ' gives 7 and "Question number 12" gives 12. Overtime questions keep 0, which
                ' ImportSave treats as unnumbered.
                QdIn.Nbr = 0 'Default for non TR systems
                If Not Strip.ToUpper.StartsWith("OVERTIME") Then
                    Dim px As Integer = Strip.ToUpper.IndexOf("NUMBER") 'scan ahead til start of question number
                    If px = -1 Then px = Strip.ToUpper.IndexOf("QUESTION ")
                    If px >= 0 Then
                        Dim vx As Integer = Strip.IndexOf(" ", px + 1)
                        If vx >= 0 Then QdIn.Nbr = Val(Strip.Substring(vx + 1))
                    End If
                End If
                Zone = ModQues.EnumQuesZone.Header
            ' Header lines that start with the bold marker and have no question mark continue the
            ' header.
            Case Zone = ModQues.EnumQuesZone.Header And LineIn.StartsWith("╠\b1╣") And Not LineIn.Contains(ChrW(63))
                QdIn.Header &= LineIn
            Case Else
                LineIn = LineIn.Replace("é", "")
                LineIn = LineIn.Trim
                Dim LineinOK As Boolean = True
                ' Any line containing "PAGE", in any case, is dropped.
                If LineIn.ToUpper.Contains("PAGE") Then LineinOK = False
                If LineinOK Then
                    ' In the question zone, leading bold on and off markers are removed over and
                    ' over until the line starts with text, and an off-space-on sequence collapses
                    ' to one space.
                    If Zone = ModQues.EnumQuesZone.Question Then
                        'Remove verse text in Question text
                        LineIn = LineIn.Replace(ChrW(187) & "\b1" & ChrW(171) & " " & ChrW(187) & "\b0" & ChrW(171), " ")
                        Dim Done As Boolean
                        Do
                            Done = True
                            For Each Tag As String In {ChrW(187) & "\b1" & ChrW(171), ChrW(187) & "\b0" & ChrW(171)}
                                If LineIn.StartsWith(Tag) Then
                                    LineIn = LineIn.Substring(Tag.Length).Trim
                                    Done = False
                                End If
                            Next
                        Loop Until Done
                    End If

                    If LineIn <> "" Then
                        If Zone = ModQues.EnumQuesZone.Header Then
                            Zone = ModQues.EnumQuesZone.Question
                            QdIn.Question = LineIn 'Capture intro question text
                        Else
                            ' Any ":1" to ":9" in the unformatted text counts as a reference, so
                            ' "John 3:16 For God..." moves to the answer zone. The zone only goes
                            ' back at the next header.
                            Dim SplitSrc As String = RtzStrip(LineIn).Replace(vbTab, " ") 'Remove the RTF code here so it doesn't interfere with processing below.
                            Dim LineCount As Integer = 0
                            For x As Integer = 1 To 9
                                LineCount += IndexOfCount(SplitSrc, ":" & x.ToString)
                            Next
                            If LineCount > 0 Then
                                Zone = ModQues.EnumQuesZone.Answer
                            End If

                            Select Case Zone
                                Case ModQues.EnumQuesZone.Question
                                    If QdIn.Question <> "" Then QdIn.Question &= " "
                                    QdIn.Question &= LineIn
                                Case ModQues.EnumQuesZone.Answer
                                    ' The reference is the text up to the first space after the
                                    ' colon, and the rest is verse text. "John 3:16 For God so
                                    ' loved" gives the reference "John 3:16".
                                    Dim VerseText As String = LineIn
                                    Dim Source As String = SplitSrc.TrimStart(New Char() {"("c})
                                    Source = Source.Replace("[", "").Replace("]", "")
                                    Dim Sloc As Integer = Source.IndexOf(":")
                                    If Sloc > 0 Then
                                        Dim Vloc As Integer = Source.IndexOf(" ", Sloc + 1)
                                        If Vloc >= 0 Then
                                            VerseText = Source.Substring(Vloc + 1)
                                            Source = Source.Substring(0, Vloc).Trim(New Char() {","c, ";"c, "."c})
                                        End If
                                    End If
                                    Dim Refx As Integer = RefRefx(Source)
                                    ' A reference to a whole chapter falls back to that chapter's
                                    ' first verse, and ":1" is added to the line so it reads as a
                                    ' verse reference.
                                    If Refx = 0 Then 'Check to see if chapter reseach. Happens all the time!
                                        Dim Chapterx As Integer = ChapterChapterx(Source)
                                        If Chapterx > 0 Then
                                            LineIn = TextData.Chapters(Chapterx).Mini & ":1 " & LineIn
                                            Refx = TextData.Chapters(Chapterx).RefxLow
                                        End If
                                    End If
                                    ' When the text has exactly one book, a bare "3:16" gets that
                                    ' book's mini name added; a colon at index 2 or less means a
                                    ' chapter of at most two digits.
                                    If (Refx = 0 AndAlso Val(Source) > 0) And Source.IndexOf(":") <= 2 And TextData.Books.GetUpperBound(0) = 1 Then 'If no book designated.
                                        Source = TextData.Books(1).Mini & " " & Source
                                        Refx = RefRefx(Source)
                                    End If
                                    LineIn = ModQues.QuesApostropheFix(LineIn) 'Project Hub doc
                                    LineIn = LineIn.Replace(vbTab, " ")
                                    LineIn = LineIn.TrimEnd(New Char() {" "c, CChar(vbCr), CChar(vbLf)})
                                    ' A resolved reference starts a new answer line with its full
                                    ' bracketed form; lines that already start with "[" or have no
                                    ' reference are appended as they are.
                                    If Refx > 0 And Not LineIn.StartsWith("[") Then 'Don't add the name of the omitted verse
                                        StringAddDelim(QdIn.Answer, vbCrLf)
                                        QdIn.Answer &= Brackets(TextData.Verses(Refx).Ref) & " " & LineIn & " "
                                    Else
                                        QdIn.Answer &= LineIn & " "
                                    End If
                                    ' Remembers the last reference found in an answer line.
                                    If Refx > 0 Then LastRefx = Refx
                            End Select
                        End If
                    End If
                End If
        End Select
    End Sub

    ''' <summary>
    ''' RTF file saved in Windows 7 compatibility. Use HTML if you don't get it right.
    ''' </summary>
    Private Sub ImportOrg_UPCI(ByVal LineIn As String, ByRef Zone As ModQues.EnumQuesZone, ByRef QdIn As ModQues.StructQuesQd, ByRef Setx As Integer, ByRef Points As Integer)
        ' Parses one UPC line. Section headings set Points to 0, 1 or 2 for the 10, 20 and 30
        ' point sections. A numbered line saves the previous question and starts a new one. "ANS."
        ' switches to the answer, and other lines add to the current zone.
        For i = 13 To 15 'Tried to print to PDF and lots of Js and Bs so replace when reasonable
            LineIn = LineIn.Replace(i.ToString & "J.", i.ToString & ".")
            LineIn = LineIn.Replace(i.ToString & "B.", "16.")
        Next
        LineIn = LineIn.Trim(New Char() {" ", vbTab})
        ' Points is a section index, not a point value, and stays set for every question until the
        ' next section heading.
        Select Case True
            Case LineIn.ToUpper.IndexOf("10 POINT QUESTIONS") >= 0
                Points = 0
                Exit Sub
            Case LineIn.ToUpper.IndexOf("20 POINT QUESTIONS") >= 0
                Points = 1
                Exit Sub
            Case LineIn.ToUpper.IndexOf("30 POINT QUESTIONS") >= 0
                Points = 2
                Exit Sub
            Case LineIn.ToUpper.Contains("PRACTICE SET") OrElse LineIn.ToUpper.Contains("QUIZ") OrElse LineIn.ToUpper.Contains("PAGE") OrElse LineIn.ToUpper.Contains("BEGINNER") 'Command that are never in front of a question
                'Ignore these lines!
                Exit Sub
            ' "n." with the dot within the first three characters starts a question. The
            ' parenthesised part becomes the header for QuesHeaderParse_UPCI, and the rest of the
            ' line falls through to the question zone below as the question text.
            Case Val(LineIn) > 0 And LineIn.IndexOf(".") <= 2
                ImportSave(QdIn, Zone, Setx, Points)
                Zone = ModQues.EnumQuesZone.Question
                QdIn.Rating = 3
                QdIn.Points = Points
                QdIn.Nbr = Val(LineIn) 'setting a singular number for points and ratings is a last resort in the parsing and will handle the wildcard of non standard question numbering
                Dim Headerx As String = LineIn.Substring(LineIn.IndexOf(".") + 1).Trim
                QdIn.Question = Headerx
                'Pick up lines for Kind and Rating questions
                Dim Buffer As String = String.Empty
                LineIn = BracketsDelete("()", Headerx, Buffer, 0, -1, False).Trim
                If Buffer <> "" Then QdIn.Header = Buffer
                QdIn = ModQues.QuesHeaderParse_UPCI(QdIn)
                ' Question only held the header text for the parse; the line's remaining text is
                ' added to it next.
                QdIn.Question = ""
            Case LineIn.TrimStart.StartsWith("ANS.")
                Zone = ModQues.EnumQuesZone.Answer
                Dim x As Integer = LineIn.IndexOf(".")
                LineIn = LineIn.Substring(x + 1).Trim
        End Select
        ' Lines that start a question or answer also fall through here, so their remaining text is
        ' added to the right part.
        Select Case Zone
            Case ModQues.EnumQuesZone.Question
                QdIn.Question &= " " & LineIn.Trim
            Case ModQues.EnumQuesZone.Answer
                QdIn.Answer &= " " & LineIn.Trim
                Dim SourceAll As String
                Dim Loc As Integer = 0
                ' Removes each parenthesised group from the answer in turn, splits its contents on
                ' commas and appends every resolved reference in brackets. Loc moves past the
                ' removed group, so the loop ends when no more groups are found.
                Do
                    Dim Left As Integer = -1
                    Dim SourcePart As String = String.Empty
                    QdIn.Answer = BracketsDelete("()", QdIn.Answer, SourcePart, Loc, Left, True)
                    If Left = -1 Then Exit Do
                    SourceAll = SourcePart.Substring(1, SourcePart.Length - 2)
                    Dim Sources As String() = SourceAll.Split(New String() {","}, StringSplitOptions.RemoveEmptyEntries)
                    For Each Source In Sources
                        Dim RefxLow As Integer = RefRefx(Source.Trim)
                        If RefxLow > 0 Then QdIn.Answer &= Brackets(TextData.Verses(RefxLow).Ref)
                    Next
                    Loc = Left + 1
                Loop
        End Select
    End Sub

    ''' <summary>
    ''' Parses one FM line. A numbered or tagged line saves the previous question and starts a new
    ''' one, taking its header, kind and part count from the text in parentheses. Answer lines then
    ''' build up in the Answer field until one ends with ")", and the finished answer is turned into
    ''' a reference range and answer text.
    ''' </summary>
    Private Sub ImportOrg_FM(ByVal LineIn As String, ByRef Zone As ModQues.EnumQuesZone, ByRef QdIn As ModQues.StructQuesQd, ByRef Setx As Integer)
        Dim Strip As String = RtzFormatStrip(LineIn).Trim
        Strip = Strip.Trim("*"c) 'Asterisk, bold
        'The Fast Study bible points text by using ## .() (.5) so we'll be able to differentiate by the ? (.5)
        If Strip.Contains(vbTab) Then
            ' A leading five-character "NN.NN" before a tab keeps only its last two digits:
            ' "01.07" becomes "07.".
            Dim x As Integer = Strip.IndexOf(CChar(vbTab))
            Dim filler1 As String = Strip.Substring(0, x)
            If filler1.Length = 5 AndAlso filler1.Substring(2, 1) = "." Then
                Strip = Strip.Replace(filler1, filler1.Substring(3, 2) & ".")
            End If
        End If
        Select Case True
            ' Strip has formatting removed, so a line of only markers or asterisks counts as blank
            ' here and returns the parser to the question zone.
            Case Strip = ""
                Zone = ModQues.EnumQuesZone.Question
            Case Strip.ToUpper.StartsWith("PRACTICE QUIZ") OrElse Strip.ToUpper.StartsWith("CUMULATIVE")
                'Ignore these lines!
            Case Zone = ModQues.EnumQuesZone.Question And ((Val(Strip) = 0 Or Strip.IndexOf(".") = -1) And Not Strip.StartsWith("(") And Not Strip.StartsWith("#."))
                'Ignore these lines!
            Case (Val(Strip) > 0 And Strip.IndexOf(".") >= 0 And Strip.IndexOf(".") <= 3) OrElse Strip.StartsWith("#.") OrElse (Strip.ToLower.StartsWith("(all-ch") Or Strip.ToLower.StartsWith("(x-bk") Or Strip.ToLower.StartsWith("(x-ch"))
                ' A numbered line, a "#." line or a tag such as (x-ch) starts a question; "#."
                ' gives Nbr 0, which ImportSave numbers itself.
                ImportSave(QdIn, Zone, Setx, 0)
                QdIn.Nbr = Val(Strip)
                Strip = Strip.Substring(Strip.IndexOf(".") + 1).Trim
                Dim Headerx As String = String.Empty
                ' The parenthesised text becomes the header and sets the kind: X-CH gives 2, X-BK
                ' 3, QUOTE 1 and anything else 0. The digit before "-PT" gives the part count, so
                ' "3-PT" gives 3.
                BracketsDelete("()", Strip, Headerx, 0, -1, False).Trim()
                If Headerx <> "" Then
                    Headerx = Headerx.Replace("(", "").Replace(")", "").Trim
                    QdIn.Header = Headerx
                    Select Case True
                        Case QdIn.Header.ToUpper.IndexOf("X-CH") >= 0
                            QdIn.Kind = 2
                        Case QdIn.Header.ToUpper.IndexOf("X-BK") >= 0
                            QdIn.Kind = 3
                        Case QdIn.Header.ToUpper.IndexOf("QUOTE") >= 0
                            QdIn.Kind = 1
                        Case Else
                            QdIn.Kind = 0
                    End Select
                    Dim x As Integer = QdIn.Header.ToUpper.IndexOf("-PT")
                    If x >= 0 Then QdIn.XPartsQ = Val(QdIn.Header.Substring(x - 1))
                End If
                ' The question text is the raw line after the first "." and the first ")", with a
                ' leading bold-off marker removed.
                Dim Indexz As Integer
                Indexz = LineIn.IndexOf(".")
                LineIn = LineIn.Substring(Indexz + 1).Trim
                Indexz = LineIn.IndexOf(")")
                If Indexz >= 0 Then
                    LineIn = LineIn.Substring(Indexz + 1).Trim
                    Dim PostCommand As String = ChrW(187) & "\b0" & ChrW(171)
                    If LineIn.StartsWith(PostCommand) Then LineIn = LineIn.Substring(PostCommand.Length).Trim
                End If
                QdIn.Question = LineIn
                Zone = ModQues.EnumQuesZone.Answer
            ' The answer opens with its reference in parentheses and may span lines; it is only
            ' processed once a line ends with ")".
            Case Zone = ModQues.EnumQuesZone.Answer
                Strip = Strip.Trim
                If Answer = "" And Not Strip.StartsWith("(") Then Stop 'The answer begins with the [REF] and the first char is always a ( Paren Left char
                Answer &= Strip & " "
                If Strip.EndsWith(")") Then
                    Answer = Answer.Trim
                    Dim TextSeen As Boolean = False
                    Dim RefSeen As Boolean = False
                    ' The fast path uses the first two words as the reference. "(Jn 3:16 For God
                    ' so loved)" resolves "Jn 3:16", and the answer becomes the text without the
                    ' outer parentheses.
                    Answer = Answer.Trim({" "c, "("c})
                    Dim AnswerSplit As String() = Answer.Split(" "c)
                    'Try the full text of the first two words
                    If AnswerSplit.Length > 1 AndAlso AnswerSplit(1).Contains(":") Then 'If it fails the only other path it to parse and try to figure out what the user is trying to do. Perhaps it reaches a point where it's unworkable.
                        RefHighLow(Nothing, "[" & AnswerSplit(0) & " " & AnswerSplit(1) & "]", QdIn.RefxLow, QdIn.RefxHigh)
                        If QdIn.RefxLow > 0 Then QdIn.Answer = Answer.Trim({" "c, ")"c})
                    End If
                    'If the full text text of the first two doesn't work parse the rest of the answer for a full potential ref
                    If QdIn.RefxLow = 0 Then
                        ' Otherwise each word containing ":" is rebuilt as a reference: the first
                        ' letter is capitalized and a space goes before the first digit, so
                        ' "jn3:16" becomes "Jn 3:16". For single-book texts the book's names are
                        ' also tried as prefixes.
                        Dim ParseStructures As ModCommon.StructParse() = ParseGeneric(Answer, 0, False, "")
                        For Parsex As Integer = 1 To ParseStructures.Length - 1
                            If ParseStructures(Parsex).Word.Contains(":") Then
                                Dim Buffer As String = String.Empty
                                For Charx As Integer = 0 To ParseStructures(Parsex).Word.Length - 1
                                    Dim Value As String = ParseStructures(Parsex).Word.Substring(Charx, 1)
                                    If Charx > 0 And Val(Value) > 0 And Not Buffer.Contains(" ") Then
                                        Buffer &= " "
                                    Else
                                        If Charx = 0 Then Value = Value.ToUpper
                                    End If
                                    Buffer &= Value
                                Next
                                RefHighLow(Nothing, "[" & Buffer & "]", QdIn.RefxLow, QdIn.RefxHigh)
                                If QdIn.RefxLow = 0 And TextData.Books.GetUpperBound(0) = 1 Then 'If no book designated.
                                    'Try words 1 & 2
                                    Buffer = TextData.Books(1).Mini & " " & Buffer
                                    RefHighLow(Nothing, "[" & Buffer & "]", QdIn.RefxLow, QdIn.RefxHigh)
                                    If QdIn.RefxLow = 0 Then
                                        'Try maxi
                                        Buffer = TextData.Books(1).Maxi & " " & Buffer
                                        RefHighLow(Nothing, "[" & Buffer & "]", QdIn.RefxLow, QdIn.RefxHigh)
                                        If QdIn.RefxLow = 0 Then
                                            'Try full
                                            Buffer = TextData.Books(1).Full & " " & Buffer
                                            RefHighLow(Nothing, "[" & Buffer & "]", QdIn.RefxLow, QdIn.RefxHigh)
                                        End If
                                    End If
                                End If
                                If QdIn.RefxLow = 0 Then
                                    ' An unresolved reference asks the user; Cancel stops checking
                                    ' the remaining words.
                                    If MessageBox.Show("Error on ref: " & Buffer & vbCrLf & "at answer:" & vbCrLf & Answer, "Error", MessageBoxButtons.OKCancel, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.Cancel Then Exit For
                                End If
                                ' Reference words are replaced by their bracketed mini form, with
                                ' a line break before a reference that follows both an earlier
                                ' reference and text. Square brackets in text words become
                                ' parentheses.
                                Dim Spaceit As String = String.Empty
                                If RefSeen And TextSeen Then Spaceit = vbCrLf
                                ParseStructures(Parsex).Full = Spaceit & Brackets(RefxFormat(QdIn.RefxLow, QdIn.RefxHigh, EnumRefStyle.Mini)) & " "
                                RefSeen = True
                                TextSeen = False
                            Else
                                TextSeen = True
                                ParseStructures(Parsex).Full = StringReplaceAll(ParseStructures(Parsex).Full, "[", "(")
                                ParseStructures(Parsex).Full = StringReplaceAll(ParseStructures(Parsex).Full, "]", ")")
                            End If
                        Next
                        For Fullx = 1 To ParseStructures.Length - 1
                            If ParseStructures(Fullx).Full <> "" Then
                                QdIn.Answer &= ParseStructures(Fullx).Full
                            End If
                        Next
                        QdIn.Answer = QdIn.Answer.Trim({" "c, ")"c})
                    End If
                    If QdIn.RefxLow = 0 AndAlso System.Diagnostics.Debugger.IsAttached Then Stop
                    ' The next numbered line can start a new question once the answer is done, and
                    ' the shared buffer is cleared for it.
                    Zone = ModQues.EnumQuesZone.Question
                    Answer = ""
                End If
        End Select
    End Sub

    ''' <summary>
    ''' Builds and saves one question from a tab-separated line, so each line is a whole question.
    ''' FTV lines split their third field on "....." into question and answer; lines whose first
    ''' field has "VQ" at its second and third characters use the reference as the question. Other
    ''' lines are question, answer and reference, with the kind taken from "ACCORDING TO" or "WHO
    ''' SAID".
    ''' </summary>
    Private Sub ImportOrg_MC(ByVal LineIn As String)
        Dim Command As String = String.Empty
        Dim LineinArray As String() = LineIn.Split(New String() {vbTab}, StringSplitOptions.RemoveEmptyEntries)
        Dim QD As New ModQues.StructQuesQd
        Dim Refs As String
        Select Case True
            Case LineinArray(0) = "FTV"
                If LineinArray.Length <> 3 Then Stop
                QD.Header = LineinArray(0)
                QD.Kind = 3 'Essence issue
                Command = LineinArray(1)
                Dim QAs As String() = LineinArray(2).Split(New String() {"....."}, StringSplitOptions.RemoveEmptyEntries)
                If QAs.Length <> 2 Then Stop
                QD.Question = QAs(0) & "....."
                QD.Answer = QAs(1)
            Case LineinArray(0).Substring(1, 2) = "VQ" 'Verse Quote
                If LineinArray.Length <> 3 Then Stop
                QD.Header = LineinArray(0)
                QD.Kind = 4 'Essence issue
                Command = LineinArray(1)
                QD.Question = Command
                QD.Answer = LineinArray(2)
            Case Else
                If LineinArray.Length <> 3 Then Stop
                QD.Question = LineinArray(0)
                QD.Answer = LineinArray(1)
                Select Case True
                    Case QD.Question.Length >= "ACCORDING TO".Length AndAlso QD.Question.ToUpper.StartsWith("ACCORDING TO".ToUpper) : QD.Kind = 1
                    Case QD.Question.Length >= "WHO SAID".Length AndAlso QD.Question.ToUpper.StartsWith("WHO SAID".ToUpper) : QD.Kind = 2
                    Case Else : QD.Kind = 0
                End Select
                Command = LineinArray(2)
        End Select
        ' With a single book, a reference missing its book name gets the mini name added before
        ' parsing.
        If TextData.Books.GetUpperBound(0) = 1 Then
            If Not Command.StartsWith(TextData.Books(1).Mini) Then
                Command = TextData.Books(1).Mini & " " & Command
            End If
        End If
        RefHighLow(Nothing, "[" & Command & "]", QD.RefxLow, QD.RefxHigh)
        If (QD.RefxLow = 0 Or QD.RefxHigh = 0) AndAlso System.Diagnostics.Debugger.IsAttached Then Stop
        ' A file name containing "UNPUBLISHED" marks every question from it.
        If PublicFileIn.ToUpper.Contains("UNPUBLISHED") Then QD.Question = "Unpublished " & QD.Question
        Refs = "[" & RefxFormat(QD.RefxLow, QD.RefxHigh, EnumRefStyle.Mini) & "] "
        ' The bracketed mini reference is put in front of the answer so ImportSave finds the range
        ' in it.
        QD.Answer = Refs & QD.Answer
        ImportSave(QD, -1, -1, -1)
    End Sub

    ''' <summary>
    ''' Parses one line from a Q:/A:/R: style document. CurrentKind is Static, so a section heading
    ''' sets the kind for every question after it. "Q:" and "//" lines save the previous question
    ''' and start a new one, "A:" sets the answer, "R:" adds a reference, and other lines continue
    ''' the current zone.
    ''' </summary>
    Private Sub ImportOrg_EF(ByVal LineIn As String, ByRef Zone As ModQues.EnumQuesZone, ByRef QdIn As ModQues.StructQuesQd, ByRef Memory As String)
        Static CurrentKind As ModQues.EnumQuesKindEFC
        Select Case True
            Case LineIn.ToUpper.IndexOf("FINISH THE VERSE") >= 0
                CurrentKind = ModQues.EnumQuesKindEFC.F_Finish_The_Verse
            Case LineIn.ToUpper.IndexOf("REFERENCE") >= 0
                CurrentKind = ModQues.EnumQuesKindEFC.R_Reference
            Case LineIn.StartsWith("//") OrElse LineIn.StartsWith("Type:")
                'Ignore these lines!
            Case LineIn.StartsWith("Q:")
                ' Set 0 and Points 0 are passed as literals, so this path never changes set
                ' numbering.
                ImportSave(QdIn, Zone, 0, 0)
                QdIn.Kind = CurrentKind
                QdIn.Question = LineIn.Substring(2).Trim
                Zone = ModQues.EnumQuesZone.Question
            Case LineIn.StartsWith("A:")
                QdIn.Answer = LineIn.Substring(2).Trim
                Zone = ModQues.EnumQuesZone.Answer
            Case LineIn.StartsWith("R:")
                ' Keeps the text between "R:" and the parenthesis, minus the character just before
                ' it: "R: John 3:16 (x)" gives "John 3:16".
                Dim Temp As Integer = LineIn.IndexOf("(")
                If Temp >= 0 Then LineIn = LineIn.Substring(2, Temp - 3).Trim
                Dim RefxLow As Integer = 0
                Dim RefxHigh As Integer = 0
                RefHighLow(Nothing, Brackets(LineIn), RefxLow, RefxHigh)
                QdIn.Answer &= " " & Brackets(RefxFormat(RefxLow, RefxHigh, EnumRefStyle.Mini))
                ' After a reference, Zone -1 stops later lines from being added until the next
                ' question.
                Zone = -1
            Case LineIn.IndexOf("//") >= 0
                ImportSave(QdIn, Zone, 0, 0)
                QdIn.Kind = CurrentKind
                QdIn.Question = LineIn
                ' "question // answer" puts both on one line; the character just before "//" is
                ' dropped from the question.
                Dim X As Integer = LineIn.IndexOf("//")
                QdIn.Question = LineIn.Substring(0, X - 1).Trim
                QdIn.Answer = LineIn.Substring(X + 2).Trim
                Zone = ModQues.EnumQuesZone.Answer
            Case Else
                ' In a Finish the Verse section, a line that parses as a reference is added to the
                ' answer and to Memory with a "~", and ButExImport_Click copies Memory to the
                ' clipboard later. Zone -1 then keeps the line itself out of the text below.
                Select Case CurrentKind
                    Case ModQues.EnumQuesKindEFC.F_Finish_The_Verse
                        'First remove any refs on the verse
                        Dim RefxLow As Integer = 0
                        Dim RefxHigh As Integer = 0
                        RefHighLow(Nothing, Brackets(LineIn), RefxLow, RefxHigh)
                        If RefxLow > 0 Then
                            QdIn.Answer &= " " & Brackets(RefxFormat(RefxLow, RefxHigh, EnumRefStyle.Mini))
                            Zone = -1
                            Memory &= RefxFormat(RefxLow, RefxHigh, EnumRefStyle.Mini) & "~"
                        End If
                End Select
                Select Case Zone
                    Case ModQues.EnumQuesZone.Question
                        If QdIn.Question <> "" Then QdIn.Question &= " "
                        QdIn.Question &= LineIn
                    Case ModQues.EnumQuesZone.Answer
                        If QdIn.Answer <> "" Then QdIn.Answer &= " "
                        QdIn.Answer &= LineIn
                End Select
        End Select
    End Sub

'=== One off's for specific purposes ====================================================================================
    Private Sub ShowQues(ByVal Ix As Integer)
        ' Draws question Ix in the preview box with fixed settings: 12 point, colour, a blank line
        ' between question and answer, and the keyword only for BBT. It also shows that question's
        ' error text, whose label is hidden when the text is empty.
        Dim QuesNbr As String = ModQues.QuesNbrDisplay(Qi, Qds(Ix), 0, True, True)
        Dim SettingsFormatQ As ModQues.StructQuesFormatSettings = Nothing
        SettingsFormatQ.FontSize = 12
        SettingsFormatQ.ColorFlag = True
        SettingsFormatQ.SkipLineBetweenQuesAns = True
        SettingsFormatQ.ShowKeyword = OrgcodexIn(EnumOrgcodex.BBT)
        ModQues.QuesPic(PicBoxHiliteQ.PanText, PicBoxHiliteQ.PicText, Qi, Qds(Ix), QuesNbr, SettingsFormatQ, True)
        LsvExQ.Refresh()
        LabErrors.Visible = Errors(Ix) <> ""
        LabErrors.Text = Errors(Ix)
    End Sub
End Class
