''' <summary>
''' Lets the user mark verses in up to four personal lists and saves those marks to a SQLite file.
''' On load, the phrases and keywords tabs are removed, and the verses tab is kept only when
''' PublicMyVerses is set. The load then runs the tab click handler once to fill the grid.
''' LoadMyVerses builds one row per verse: the row Tag holds the verse index, and each ColumnMy cell
''' Tag holds an image key ending in the list number or "X". Cell clicks toggle those keys, and OK
''' rewrites both the in-memory MyVerses lists and the MyStuffVerse table from the cell tags in one
''' transaction.
''' </summary>
Friend Class FrmMyStuff
    Public PublicPathStudyPro As String
    Public PublicMyVerses As Boolean

    Private Sub FrmMyStuff_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        FrmInit(Me, My.Resources.FileOptions_64, "My Stuff", PanBar, New Button() {ButExOk, ButExCancel})

        TabMain.ImageList = Iml16x16

        '-- Delete myPhases for Short Term
        TabMain.TabPages.Remove(TabMain.TabPages(TabMyPhrases.Name))
        '-- Delete myKeywords for Short Term
        TabMain.TabPages.Remove(TabMain.TabPages(TabMyKeywords.Name))

        '-- My Verses
        If PublicMyVerses Then
            TabMain.TabPages(TabMyVerses.Name).ImageIndex = ImageListGetIndex(TabMain.ImageList, "MyStuffVerses")
        Else
            TabMain.TabPages.Remove(TabMain.TabPages(TabMyVerses.Name))
        End If

        ' Mono leaves the tab that a removal selects hidden until it is shown.
        TabMain.SelectedTab?.Show()
        ' Calling the handler directly with Nothing loads the tab that is selected after the
        ' removals, without waiting for a user click.
        TabMain_Click(Nothing, Nothing)
    End Sub

    Private Sub TabMain_Click(ByVal sender As Object, ByVal e As EventArgs) Handles TabMain.Click
        Dim TabSelected As String

        ' A tab whose Tag evaluates to -1 is not loaded, but it still receives focus through
        ' Cleanup.
        If Val(TabMain.SelectedTab.Tag) = -1 Then
            GoTo Cleanup
        End If

        UpdateCursor(True, Cursors.WaitCursor)

        '-- To redraw

        TabMain.SelectedTab.Tag = True
        TabSelected = TabMain.SelectedTab.Name


        '-- MyVerses
        If (TabSelected = TabMyVerses.Name) Then
            ' LoadMyVerses rebuilds the grid from MyVerses, so revisiting the tab drops any
            ' toggles not yet saved with OK.
            LoadMyVerses()
        End If

        UpdateCursor(True, Cursors.Default)
Cleanup:
        UpdateTabSelected()
    End Sub

    Private Sub GrdMyVerses_CellContentClick(ByVal sender As Object, ByVal e As DataGridViewCellEventArgs) Handles GrdMyVerses.CellContentClick
        Dim MyNumber As Integer
        Dim Imagex As String

        ' A click on a header cell reports index -1, which has no cell to toggle.
        If e.RowIndex < 0 Or e.ColumnIndex < 0 Then
            GoTo Cleanup
        End If

        MyNumber = -1

        '-- MyVerses
        If GrdMyVerses.Columns(e.ColumnIndex).Name.StartsWith("ColumnMy") Then
            ' Only the last character of the column name is read, so "ColumnMy2" yields list 2.
            MyNumber = Val(GrdMyVerses.Columns(e.ColumnIndex).Name.Substring(GrdMyVerses.Columns(e.ColumnIndex).Name.Length - 1))
        End If

        If MyNumber < 0 Then
            GoTo Cleanup
        End If

        Imagex = "MyVerses" & MyNumber.ToString
        ' This toggles the mark. A cell tagged "MyVerses2" becomes "MyVersesX", and any other tag,
        ' such as "MyVersesX", becomes "MyVerses2".
        If GrdMyVerses.Rows(e.RowIndex).Cells(e.ColumnIndex).Tag = Imagex Then
            Imagex = Imagex.Replace(MyNumber.ToString, "X")
        End If

        GrdMyVerses.Rows(e.RowIndex).Cells(e.ColumnIndex).Value = ImageListGetImage(FrmBitmaps.Iml16x16, Imagex)
        ' The Tag mirrors the shown image, so the next click and ButExOk read the state from it.
        GrdMyVerses.Rows(e.RowIndex).Cells(e.ColumnIndex).Tag = Imagex

Cleanup:
        Exit Sub
    End Sub

    Private Sub ButExOk_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ButExOk.Click
        Dim tp As TabPage
        Dim cnStd As SQLite.SQLiteConnection
        Dim sCmd As String
        Dim Ix0, Ix As Integer
        Dim rx As DataGridViewRow

        For Each tp In TabMain.TabPages
            Select Case tp.Name
                Case TabMyVerses.Name
                    '-- Database Connect
                    cnStd = SQLiteConn(QuestionPro.MyStuffFile)

                    '-- Begin Transaction
                    SQLiteCmdBegin(cnStd)

                    ' The table is emptied and then rewritten inside the transaction, so
                    ' afterwards it holds exactly the current grid marks.
                    sCmd = "DELETE FROM MyStuffVerse"
                    SQLiteCmd(cnStd, sCmd, False)

                    For Ix0 = 0 To MyVerses.Count - 1
                        MyVerses(Ix0).Clear()
                        For Each rx In GrdMyVerses.Rows
                            ' A tag without "X" means the verse belongs to list Ix0. The row Tag
                            ' holds that verse's index as text.
                            If Not (rx.Cells("ColumnMy" & Ix0.ToString).Tag.contains("X")) Then
                                Ix = Val(rx.Tag)
                                MyVerses(Ix0).Add(Ix)

                                '-- Save Verse in DataBase
                                Dim cmdVerse As SQLite.SQLiteCommand = SQLiteParm(cnStd, "MyStuffVerse", {"MyStuffVerseIndex", "MyStuffVerseKey"}, "", True)
                                With cmdVerse
                                    .Parameters("@MyStuffVerseIndex").Value = Ix0
                                    .Parameters("@MyStuffVerseKey").Value = Ix
                                    .ExecuteNonQuery()
                                End With
                                cmdVerse.Dispose()
                            End If
                        Next
                    Next

                    '-- End Transaction
                    SQLiteCmdCommit(cnStd)

                    '-- Database Close
                    cnStd.Close()
                    cnStd.Dispose()
            End Select
        Next
    End Sub

    Private Sub UpdateTabSelected()
        '-- Load remaining GUI Elements from Active Tab
        Select Case TabMain.SelectedTab.Name
            Case TabMyVerses.Name
                GrdMyVerses.Focus()
            Case TabMyKeywords.Name
                LsvExMyKeywordsListid.Focus()
            Case TabMyPhrases.Name
                LsvExMyPhrases.Focus()
        End Select
    End Sub

    Private Sub LoadMyVerses()
        Dim i As Integer
        Dim rx As DataGridViewRow
        Dim Irefx() As Integer

        GrdMyVerses.Rows.Clear()

        Irefx = RangeRefxs(Nothing, True)
        ' Rows are added in the same order as Irefx, so each row's Index maps directly to its
        ' verse index.
        GrdMyVerses.Rows.Add(Irefx.Length)
        For Each rx In GrdMyVerses.Rows
            i = Irefx(rx.Index)

            Dim MyRef As String = TextData.Verses(i).Ref

            rx.Tag = i.ToString

            ' Unfiltered verses show a blank image; others show an image chosen from the memory
            ' state and its consecutive count.
            Select Case TextData.Verses(i)._Memory
                Case EnumRangeFilter.FilterNothing
                    rx.Cells("ColumnMemory").Value = ImageListGetImage(FrmBitmaps.Iml16x16, "Blank")

                Case Else
                    rx.Cells("ColumnMemory").Value = ImageListGetImage(FrmBitmaps.Iml16x16, RangeFilterImageKey(ModInfo.Orgcodex, TextData.Verses(i)._Memory, TextData.Verses(i)._MemoryConsec))
            End Select

            rx.Cells("ColumnVerse").Value = MyRef

            '-- MyVerses
            For Its As Integer = 0 To 3
                Dim Key As String = "MyVerses"
                Dim Value As String = "X"
                ' A verse contained in list 2 gets the key "MyVerses2" in ColumnMy2; otherwise
                ' that cell gets "MyVersesX".
                If MyVerses(Its).Count > 0 AndAlso MyVerses(Its).Contains(i) Then
                    Value = Its.ToString
                End If
                Key &= Value
                rx.Cells("ColumnMy" & Its.ToString).Value = ImageListGetImage(FrmBitmaps.Iml16x16, Key)
                rx.Cells("ColumnMy" & Its.ToString).Tag = Key
            Next
        Next
    End Sub

End Class
