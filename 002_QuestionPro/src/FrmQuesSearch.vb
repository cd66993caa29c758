''' <summary>
''' Searches each file in PublicFiles for the text in the search box, then lists the files that
''' matched and, for the selected file, its matching questions with a highlighted preview of the
''' selected one. Search fills SearchedQis and SearchedQds together, adding one entry per listed
''' file in the same order as the LsvExFiles rows, so one file row index picks the matching entry in
''' both lists. The caller sets PublicFiles and PublicSearchText before the form loads.
''' PublicSearchText then holds the last text searched, so the caller can read it back.
''' </summary>
Public Class FrmQuesSearch
    Public PublicSearchText As String = String.Empty
    Public PublicFiles As New List(Of String)
    Private Const Fontsize As Integer = 12
    ''' <summary>
    ''' Entry i of SearchedQis and SearchedQds belongs to row i of LsvExFiles, because Search adds
    ''' to both lists only for files that are also added as rows. Both lists stay Nothing until the
    ''' first search.
    ''' </summary>
    Private SearchedQis As List(Of ModQues.StructQuesQi)
    Private SearchedQds As List(Of ModQues.StructQuesQd())

    Private Sub FrmQuesSearch_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.Escape Then Me.Close()
    End Sub

    Private Sub FrmQuesSearch_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim infile As System.IO.FileInfo
        Dim titlefiles As String

        titlefiles = String.Empty
        ' Sets the window title: one file shows its name, and any other count shows the number,
        ' for example three files gives "Search 3 files".
        If PublicFiles.Count = 1 Then
            infile = New System.IO.FileInfo(PublicFiles(0))
            titlefiles = infile.Name
        Else
            titlefiles = PublicFiles.Count.ToString & " files"
        End If

        ModCommon.FrmInit(Me, My.Resources.Search_32, "Search " & titlefiles, Nothing, Nothing)
        TxtExSearch.Txt.Text = PublicSearchText

        With LsvExFiles
            .CheckBoxes = False
            .MultiSelect = False
            .SmallImageList = FrmBitmaps.Iml16x16
        End With
        ' Fullname has zero width, so the full path is stored on each row but only the short
        ' Filename is visible.
        ModCommon.LsvColAdd(LsvExFiles, "Fullname", "", 0, HorizontalAlignment.Left, -1, False)
        ModCommon.LsvColAdd(LsvExFiles, "Filename", "File", 0, HorizontalAlignment.Left, -1, False)
        ModCommon.LsvColAdd(LsvExFiles, "Ques", "Ques", 45, HorizontalAlignment.Right, -1, False)
        ModCommon.LsvColWidth(LsvExFiles, "Filename", True)

        ModQuesList.QuesListLsvExInit(LsvExQ, ModQuesList.EnumQuesListAction.View, Nothing, False, True, False)
        ' LsvExQ_SelectedIndexChanged returns early until this flag is set, so selection events
        ' raised during setup are ignored.
        LsvExQ.Initialized = True
    End Sub

    Private Sub LsvExFiles_SelectedIndexChanged(sender As Object, e As EventArgs) Handles LsvExFiles.SelectedIndexChanged
        If LsvExFiles.SelectedItems.Count = 0 Then Return

        LsvExQ.Items.Clear()
        ModCommon.PicClear(PicBoxHiliteQ.PicText)
        Dim lsvexfiles_sel As Integer

        lsvexfiles_sel = LsvExFiles.SelectedIndices(0)
        For Each qd In SearchedQds(lsvexfiles_sel)
            Dim lvi As ListViewItem = ModCommon.LsvItemAdd(LsvExQ, False, "")
            ModQues.QuesIndexData(lvi, qd, SearchedQis(lsvexfiles_sel), True)
            ' The Tag holds the row's position as text, so the third row gets "2". The question
            ' selection handler turns it back into a number with Val and passes it to
            ' QuesListDisplay.
            lvi.Tag = (LsvExQ.Items.Count - 1).ToString
        Next

        ModCommon.UpdateProgress(True, 0, 0, "")
    End Sub

    Private Sub LsvExQ_SelectedIndexChanged(sender As Object, e As EventArgs) Handles LsvExQ.SelectedIndexChanged
        If LsvExQ.Initialized = False Then Return
        If LsvExQ.SelectedItems.Count <> 1 Then Return

        Dim lsvexq_tag As Integer = Val(LsvExQ.SelectedItems(0).Tag)
        ' LsvExQ keeps its rows when the file selection is cleared, so index 0 may not exist here.
        If LsvExFiles.SelectedIndices.Count = 0 Then Return
        Dim lsvexfiles_sel As Integer = LsvExFiles.SelectedIndices(0)
        ModQuesList.QuesListDisplay(LsvExQ, PicBoxHiliteQ, Fontsize, SearchedQis(lsvexfiles_sel), SearchedQds(lsvexfiles_sel), Val(LsvExQ.SelectedItems(0).Tag), Nothing, True)
        If LsvExQ.CheckBoxes = True And LsvExQ.SelectedItems.Count > 1 Then
            For Each lvi As ListViewItem In LsvExQ.SelectedItems
                lvi.Checked = True
            Next
            LsvExQ.SelectedItems.Clear()
            ModCommon.PicClear(PicBoxHiliteQ.PicText)
        End If
    End Sub

    Private Sub ButSearch_Click(sender As Object, e As EventArgs) Handles ButSearch.Click
        Search()
    End Sub

    Private Sub TxtExSearch_ReturnPressed(sender As Object) Handles TxtExSearch.ReturnPressed
        Search()
    End Sub

    Private Sub Search()
        Dim searchstring As String

        LsvExFiles.Items.Clear()
        LsvExQ.Items.Clear()
        ModCommon.PicClear(PicBoxHiliteQ.PicText)
        searchstring = TxtExSearch.Txt.Text

        ' An empty search string stops here with a message, and the cleared lists stay empty.
        If searchstring = "" Then
            MessageBox.Show("Enter a word or phrase to find in the question file.", ModCommon.ProgTitle, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Return
        End If

        ModCommon.UpdateCursor(True, Cursors.WaitCursor)
        PublicSearchText = searchstring
        SearchedQis = New List(Of ModQues.StructQuesQi)
        SearchedQds = New List(Of ModQues.StructQuesQd())

        For Each quesfile In PublicFiles
            ' A Nothing result leaves the file out of both the file list and the parallel lists,
            ' which keeps their indices in step.
            Dim qds As ModQues.StructQuesQd() = ModQues.QuesSearchToQd(quesfile, -1, searchstring, True, ModCommon.EnumSortOrder.None)
            If qds IsNot Nothing Then
                Dim lvi As ListViewItem = ModCommon.LsvItemAdd(LsvExFiles, False, "")
                Dim ext As ModCommon.EnumExt = ModCommon.ExtFromFile(quesfile)
                ModListViewEx.LsvSubitem(lvi, "Fullname", quesfile, "")
                ModListViewEx.LsvSubitem(lvi, "Filename", ModCommon.FilenameEdit(quesfile, False), ModCommon.ExtImage(ext))
                ModListViewEx.LsvSubitem(lvi, "Ques", qds.Length.ToString, "")

                Dim qi As ModQues.StructQuesQi = ModQues.QuesFileToQi(quesfile, False)
                SearchedQis.Add(qi)
                SearchedQds.Add(qds)
            End If
        Next

        ' Selecting the only result raises LsvExFiles_SelectedIndexChanged, so that file's
        ' questions appear without a click.
        If LsvExFiles.Items.Count = 1 Then LsvExFiles.Items(0).Selected = True
        ModCommon.UpdateCursor(True, Cursors.Default)
    End Sub
End Class
