''' <summary>
''' Builds the question-list grid, draws a chosen question, and opens the question-list dialog for
''' three sources: the auto-bonus file, the segs database and a Guid search. QuesListLsvExInit sets
''' up the grid's columns from the action, program, organization and flags. QuesListDisplay draws
''' one selected entry into a highlight picture box. Each dialog launcher sets FrmQuesList's Public*
''' properties, calls ShowDialog and then Dispose, so the properties must be set before the dialog
''' opens. The Guid helpers find indexes by Guid, map list ids to genres, count Guid use across
''' questions, and expand questions into one row per Guid.
''' </summary>
Module ModQuesList

#Region "AutoBonus"
    ''' <summary>
    ''' Pick turns on grid checkboxes. Edit, or running as QuestionIndex or QuestionPro, adds the
    ''' Status column. View adds neither.
    ''' </summary>
    Public Enum EnumQuesListAction
        View
        Edit
        Pick
    End Enum

    ''' <summary>
    ''' Columns are added in the order they should appear. The Checkbox, UsedCount, Key and Guid
    ''' columns are always present. The set and number columns depend on SetFlag, and the block in
    ''' the middle depends on the organization code. Each zero-width "...SortX" column comes right
    ''' after the visible column it pairs with.
    ''' </summary>
    Public Sub QuesListLsvExInit(LsvEx As ListViewEx, PublicAction As EnumQuesListAction, Qi As StructQuesQi, MultiSelect As Boolean, SetFlag As Boolean, ShowAuthor As Boolean)
        ' Nothing for an Integer is 0, so without checkboxes the Checkbox column is still added,
        ' but with zero width.
        Dim CheckboxSize As Integer = Nothing

        With LsvEx
            .CheckBoxes = (PublicAction = EnumQuesListAction.Pick)
            .MultiSelect = MultiSelect
            ' Multi-select shows plain checkboxes. Single-select uses the radio style instead.
            If MultiSelect Then
                .CheckboxStyle = ListViewEx.EnumCheckboxStyle.None
            Else
                .CheckboxStyle = ListViewEx.EnumCheckboxStyle.Radio
            End If
            .SmallImageList = FrmBitmaps.Iml16x16
        End With

        If LsvEx.CheckBoxes Then CheckboxSize = 20
        LsvColAdd(LsvEx, "Checkbox", "", CheckboxSize, HorizontalAlignment.Left, -1)
        If ShowAuthor Then LsvColAdd(LsvEx, "Author", "", 100, HorizontalAlignment.Left, -1)
        ' Only the QuestionIndex program shows the batch and tournament key columns.
        If ProgInfo.Id = EnumProgId.QuestionIndex Then
            LsvColAdd(LsvEx, "BatchKey", "Bat", 30, HorizontalAlignment.Right, -1)
            LsvColAdd(LsvEx, "TournKey", "Trn", 30, HorizontalAlignment.Right, -1)
        End If

        If SetFlag Then
            LsvColAdd(LsvEx, "Set", OrgcodexVerbiage(EnumVerbiage.RoundSetQuizAbbrev), 32, HorizontalAlignment.Right, -1)
            LsvColAdd(LsvEx, "SetSortX", "", 0, HorizontalAlignment.Left, -1)
            LsvColAdd(LsvEx, "Nbr", "#", 25, HorizontalAlignment.Right, -1)
            LsvColAdd(LsvEx, "NbrSortX", "", 0, HorizontalAlignment.Right, -1)
        End If

        ' Each organization code gets its own column set, and every branch below ends with a Ques
        ' column.
        Select Case ModInfo.Orgcodex
            Case EnumOrgcodex.BBT, EnumOrgcodex.BBB
                LsvColAdd(LsvEx, "Kind", "", 17, HorizontalAlignment.Left, -1, True)
                LsvColAdd(LsvEx, "KindSortX", "", 0, HorizontalAlignment.Left, -1)
                If AdminMode Then
                    LsvColAdd(LsvEx, "Listid", "", 17, HorizontalAlignment.Left, -1, True)
                    LsvColAdd(LsvEx, "ListidSortX", "", 0, HorizontalAlignment.Left, -1)
                    LsvColAdd(LsvEx, "Listid2", "", 17, HorizontalAlignment.Left, -1, True)
                    LsvColAdd(LsvEx, "Listid2SortX", "", 0, HorizontalAlignment.Left, -1)
                End If
                ' Segs lists hold one verse per entry, so the column gets the narrower "Verse"
                ' header at 65 pixels. Other question sets get "Verses" at 100.
                If Qi.Segs = EnumQuesSegs.Segs Then
                    LsvColAdd(LsvEx, "Ref", "Verse", 65, HorizontalAlignment.Left, -1)
                Else
                    LsvColAdd(LsvEx, "Ref", "Verses", 100, HorizontalAlignment.Left, -1)
                End If
                LsvColAdd(LsvEx, "RefSortX", "", 0, HorizontalAlignment.Left, -1)
                LsvColAdd(LsvEx, "Blockx", "Blk", 30, HorizontalAlignment.Left, -1)
                LsvColAdd(LsvEx, "Ques", "Question", 0, HorizontalAlignment.Left, -1)
                ' Rating and Difficulty appear either under QuestionIndex or for Jeopardy question
                ' sets. Rating also needs AdminMode.
                If ProgInfo.Id = EnumProgId.QuestionIndex Or Qi.Segs = EnumQuesSegs.Jeopardy Then
                    If AdminMode Then LsvColAdd(LsvEx, "Rating", "", 17, HorizontalAlignment.Left, -1, True)
                    LsvColAdd(LsvEx, "Difficulty", "", 17, HorizontalAlignment.Left, -1, True)
                End If

            Case EnumOrgcodex.AG, EnumOrgcodex.PH
                LsvColAdd(LsvEx, "Points", "", 17, HorizontalAlignment.Left, -1, True)

                LsvColAdd(LsvEx, EnumQuesModd.AG_Statement.ToString, "", 8, HorizontalAlignment.Left, -1, True)
                LsvColAdd(LsvEx, EnumQuesModd.AG_Scripture.ToString, "", 8, HorizontalAlignment.Left, -1, True)
                LsvColAdd(LsvEx, EnumQuesModd.AG_Application.ToString, "", 8, HorizontalAlignment.Left, -1, True)

                LsvColAdd(LsvEx, "Kind", "", 8, HorizontalAlignment.Left, -1, True)
                LsvColAdd(LsvEx, EnumQuesModd.AG_Complete.ToString, "", 8, HorizontalAlignment.Left, -1, True)
                ' Only PH adds Category, even though PH and AG share this branch.
                If OrgcodexIn(EnumOrgcodex.PH) Then LsvColAdd(LsvEx, "Category", "", 17, HorizontalAlignment.Left, -1, True)

                LsvColAdd(LsvEx, "Ref", "Verse(s)", 65, HorizontalAlignment.Left, -1)
                LsvColAdd(LsvEx, "RefSortX", "", 0, HorizontalAlignment.Left, -1)
                LsvColAdd(LsvEx, "Ques", "Question", 0, HorizontalAlignment.Left, -1)

            Case EnumOrgcodex.JBQ
                LsvColAdd(LsvEx, "Points", "", 17, HorizontalAlignment.Left, -1, True)
                LsvColAdd(LsvEx, "Ques", "Question", 0, HorizontalAlignment.Left, -1)


            Case EnumOrgcodex.UPCJR, EnumOrgcodex.UPCSR
                LsvColAdd(LsvEx, "Points", "", 17, HorizontalAlignment.Left, -1, True)
                LsvColAdd(LsvEx, EnumQuesModd.UPCI_CrossReference.ToString, "", 8, HorizontalAlignment.Left, -1, True)
                LsvColAdd(LsvEx, "Kind", "", 17, HorizontalAlignment.Left, -1, True)
                LsvColAdd(LsvEx, "Rating", "", 17, HorizontalAlignment.Left, -1, True)
                LsvColAdd(LsvEx, "Ref", "Verse(s)", 65, HorizontalAlignment.Left, -1)
                LsvColAdd(LsvEx, "RefSortX", "", 0, HorizontalAlignment.Left, -1)
                ' The "Sec" breakdown column appears only while ForceBreakdownMode is on.
                If ForceBreakdownMode Then LsvColAdd(LsvEx, "Breakdownxs", "Sec", 100, HorizontalAlignment.Left, -1)
                LsvColAdd(LsvEx, "Ques", "Question", 0, HorizontalAlignment.Left, -1)

            Case EnumOrgcodex.AACS, EnumOrgcodex.BQF, EnumOrgcodex.NAZ
                LsvColAdd(LsvEx, "Kind", "", 17, HorizontalAlignment.Left, -1, True)
                LsvColAdd(LsvEx, "Ref", "Verse(s)", 65, HorizontalAlignment.Left, -1)
                LsvColAdd(LsvEx, "RefSortX", "", 0, HorizontalAlignment.Left, -1)
                LsvColAdd(LsvEx, "Ques", "Question", 0, HorizontalAlignment.Left, -1)

            Case EnumOrgcodex.CMA
                LsvColAdd(LsvEx, "Level", "Level", 50, HorizontalAlignment.Left, -1)
                LsvColAdd(LsvEx, "Kind", "", 17, HorizontalAlignment.Left, -1, True)
                LsvColAdd(LsvEx, "Header", "", 50, HorizontalAlignment.Left, -1)
                LsvColAdd(LsvEx, "CategoryDescrip", "Int", 50, HorizontalAlignment.Left, -1)
                LsvColAdd(LsvEx, "Ref", "Verse(s)", 65, HorizontalAlignment.Left, -1)
                LsvColAdd(LsvEx, "RefSortX", "", 0, HorizontalAlignment.Left, -1)
                LsvColAdd(LsvEx, "Ques", "Question", 0, HorizontalAlignment.Left, -1)

            Case EnumOrgcodex.FM
                LsvColAdd(LsvEx, "Kind", "", 17, HorizontalAlignment.Left, -1, True)
                LsvColAdd(LsvEx, EnumQuesModd.FM_M.ToString, "", 10, HorizontalAlignment.Left, -1, True)
                LsvColAdd(LsvEx, EnumQuesModd.FM_S.ToString, "", 10, HorizontalAlignment.Left, -1, True)
                LsvColAdd(LsvEx, "Header", "Header", 100, HorizontalAlignment.Left, -1)
                LsvColAdd(LsvEx, "Ref", "Verse(s)", 100, HorizontalAlignment.Left, -1)
                LsvColAdd(LsvEx, "RefSortX", "", 0, HorizontalAlignment.Left, -1)
                LsvColAdd(LsvEx, "Ques", "Question", 0, HorizontalAlignment.Left, -1)

        End Select

        LsvColAdd(LsvEx, "UsedCount", "Used", 45, HorizontalAlignment.Right, -1)
        If PublicAction = EnumQuesListAction.Edit Or ProgInfo.Id = EnumProgId.QuestionIndex Or ProgInfo.Id = EnumProgId.QuestionPro Then
            LsvColAdd(LsvEx, "Status", "", 17, HorizontalAlignment.Left, -1, True)
        End If
        LsvColAdd(LsvEx, "Key", "Key", 50, HorizontalAlignment.Right, -1)
        ' GuidWidth starts at 0, so the Guid column is zero-width everywhere except QuestionIndex,
        ' where it is 200.
        Dim GuidWidth As Integer
        If ProgInfo.Id = EnumProgId.QuestionIndex Then GuidWidth = 200
        LsvColAdd(LsvEx, "Guid", "", GuidWidth, HorizontalAlignment.Left, -1)
        ' Every branch adds the Ques column with width 0, so its width is set here, after all the
        ' other columns exist.
        LsvColWidth(LsvEx, "Ques", True)
    End Sub

    ''' <summary>
    ''' Does nothing when Ix is outside Qds. That covers -1, when nothing is selected, and indexes
    ''' past the end. Otherwise it forces display options for a compact preview and hands the chosen
    ''' entry to QuesPic, then refreshes the grid.
    ''' </summary>
    Public Sub QuesListDisplay(LsvEx As ListViewEx, PicBoxHilite As PictureBoxHilite, Fontsize As Single, Qi As StructQuesQi, Qds() As StructQuesQd, Ix As Integer, FormatSettings As StructQuesFormatSettings, SetFlag As Boolean)

        If Ix >= 0 And Ix <= Qds.Length - 1 Then
            Dim Qd As New StructQuesQd
            Qd = Qds(Ix)

            Dim NbrDisplay As String
            ' The number text passes SetFlag for both flag arguments, so set and number appear
            ' together or not at all.
            NbrDisplay = QuesNbrDisplay(Qi, Qd, 0, SetFlag, SetFlag)

            Dim SaveFormatSettings As New StructQuesFormatSettings
            SaveFormatSettings = FormatSettings

            ' A font size of 0 or less falls back to 12 points.
            If Fontsize > 0.0F Then
                FormatSettings.FontSize = Fontsize
            Else
                FormatSettings.FontSize = 12.0F
            End If
            FormatSettings.PreJumpUnderline = True
            FormatSettings.ColorFlag = True
            FormatSettings.ShowVerse = False
            FormatSettings.ShowKeyword = False
            FormatSettings.ShowJeopardyPoints = True
            ' The author is shown only for AG and the category only for PH, which matches the grid
            ' columns those codes get.
            FormatSettings.ShowAuthor = OrgcodexIn(EnumOrgcodex.AG)
            FormatSettings.ShowCategory = OrgcodexIn(EnumOrgcodex.PH)
            QuesPic(PicBoxHilite.PanText, PicBoxHilite.PicText, Qi, Qd, NbrDisplay, FormatSettings, True)
            LsvEx.Refresh()

        End If

    End Sub

    ''' <summary>
    ''' Returns -1 when Qds is Nothing or empty, or when no entry has the Guid. The guard matters
    ''' because Array.FindIndex throws on a null array.
    ''' </summary>
    Public Function QuesQdsGuidFindIndex(Qds() As StructQuesQd, TargetGuid As Guid) As Integer
        Dim TargetGuid_ = TargetGuid
        Dim FoundIx As Integer = -1
        If Qds IsNot Nothing AndAlso Qds.Length > 0 Then FoundIx = Array.FindIndex(Qds, Function(f) f.Guid = TargetGuid_)
        Return FoundIx
    End Function

    ''' <summary>
    ''' Works the same as QuesQdsGuidFindIndex, but over segs.
    ''' </summary>
    Public Function QuesSegsGuidFindIndex(Segs() As StructQuesSeg, TargetGuid As Guid) As Integer
        Dim TargetGuid_ = TargetGuid
        Dim FoundIx As Integer = -1
        If Segs IsNot Nothing AndAlso Segs.Length > 0 Then FoundIx = Array.FindIndex(Segs, Function(f) f.Guid = TargetGuid_)
        Return FoundIx
    End Function

#End Region

#Region "Segs"

    ''' <summary>
    ''' Opens the auto-bonus file read-only, sorted by kind and with an empty filter string. The
    ''' dialog result is ignored, so nothing is saved.
    ''' </summary>
    Public Sub QuesListAutoBonus()
        With FrmQuesList

            .PublicAction = EnumQuesListAction.View
            .PublicTitle = FilenameEdit(QuesFileAutobonus, False)
            .PublicSetFlag = False

            .PublicQds = QuesFileToQd(QuesFileAutobonus, "", EnumSortOrder.Kind, True)
            If .ShowDialog = DialogResult.OK Then
            End If
            ' Disposing the VB default form instance means the next use of FrmQuesList creates a
            ' fresh form, so property values from this call are not reused.
            .Dispose()
        End With
    End Sub

    ''' <summary>
    ''' Loads all segs and wraps each one as a question entry, then shows them in the view-only
    ''' list.
    ''' </summary>
    Public Sub QuesListSegs()

        Dim Qds As New List(Of StructQuesQd)
        Dim Segs() As StructQuesSeg = QuesSegsDbLoad(Nothing, "", True)

        For Each Seg In Segs
            Dim Qd As New StructQuesQd
            Qd.Header = "SEG"
            ' The text is the question, a line feed, "--", the answer and the verse reference
            ' passed through Brackets. The lookup dialog below uses vbCrLf and no reference.
            Qd.Question = Seg.Question & vbLf & "--" & Seg.Answer & " " & Brackets(TextData.Verses(Seg.Location.Refx).Ref)
            ' A seg points at one verse, so the low and high references are the same.
            Qd.RefxLow = Seg.Location.Refx
            Qd.RefxHigh = Qd.RefxLow
            Qd.UsedCount = Seg.UsedCount
            ' Points is set to -1 for every seg entry.
            Qd.Points = -1

            Qds.Add(Qd)
        Next

        With FrmQuesList
            .PublicAction = EnumQuesListAction.View
            .PublicTitle = FilenameEdit(QuesFileSegs, False)
            .PublicSetFlag = False

            .PublicQds = Qds.ToArray
            If .ShowDialog = DialogResult.OK Then
            End If
            .Dispose()
        End With

    End Sub

#End Region

#Region "Guid"

    ''' <summary>
    ''' Groups word-list ids into genres. Any id not listed here returns EnumGenre.None.
    ''' </summary>
    Public Function QuesGenreGet(Listid As EnumListid) As EnumGenre
        QuesGenreGet = EnumGenre.None
        Select Case Listid
            Case EnumListid.Keywords1, EnumListid.Keywords2
                QuesGenreGet = EnumGenre.Keyword
            Case EnumListid.ProperPeople, EnumListid.ProperPlaces, EnumListid.ProperGroups, EnumListid.BodyParts, EnumListid.Animals, EnumListid.Colors
                QuesGenreGet = EnumGenre.Manual
            Case EnumListid.BackToBacks, EnumListid.AndOrPairs, EnumListid.Numbers, EnumListid.Alliterations, EnumListid.Possessives
                QuesGenreGet = EnumGenre.Phrase
            Case EnumListid.WordWithinWord, EnumListid.WordsOneLetterDifferent, EnumListid.Anagrams
                QuesGenreGet = EnumGenre.TwoWord
            Case EnumListid.BeginWith, EnumListid.EndWith, EnumListid.Contain
                QuesGenreGet = EnumGenre.LetterPrompt
        End Select
    End Function

    ''' <summary>
    ''' Counts how many times each Guid appears across all questions' Guids lists and returns them
    ''' in first-seen order. Example: Qd1 has {A, B} and Qd2 has {A}, giving [A:2, B:1]. The result
    ''' is Nothing when no question has any Guid. Qds is passed ByRef but is not changed.
    ''' </summary>
    Public Function QuesGuidUsedCountCalc(ByRef Qds() As StructQuesQd) As StructQuesGuidCount()

        Dim GuidCountsIx = 0
        Dim GuidCounts() As StructQuesGuidCount = Nothing

        For Each Qd In Qds
            For Each Guid In Qd.Guids
                Dim Guid_ = Guid
                Dim GuidCountsIxT = -1
                ' This is a linear search per Guid, so the cost grows with the number of Guid
                ' references times the number of distinct Guids.
                If GuidCounts IsNot Nothing Then GuidCountsIxT = Array.FindIndex(GuidCounts, Function(f) f.Guid = Guid_)
                If GuidCountsIxT = -1 Then
                    ' The array grows by one slot for each new Guid, and the new slot's Count
                    ' starts at 0 before the increment below.
                    ReDim Preserve GuidCounts(GuidCountsIx)
                    GuidCounts(GuidCountsIx).Guid = Guid
                    GuidCountsIxT = GuidCountsIx
                    GuidCountsIx += 1
                End If
                GuidCounts(GuidCountsIxT).Count += 1
            Next
        Next

        Return GuidCounts

    End Function

    ''' <summary>
    ''' Produces one output row for each Guid of each question. A question with no Guids produces no
    ''' rows. Only Key, Setx, Nbr, Header, Question, RefxLow and Kind are copied, and every row gets
    ''' an empty Guids list.
    ''' </summary>
    Public Function QuesGuidUsedCountsExpandQds(GuidCounts() As StructQuesGuidCount, Qds() As StructQuesQd) As List(Of StructQuesQd)

        Dim QdsT As New List(Of StructQuesQd)

        For Each Qd In Qds
            Dim NewQd As New StructQuesQd
            NewQd.Key = Qd.Key
            NewQd.Setx = Qd.Setx
            NewQd.Nbr = Qd.Nbr
            NewQd.Header = Qd.Header
            NewQd.Question = Qd.Question
            NewQd.RefxLow = Qd.RefxLow
            NewQd.Kind = Qd.Kind
            NewQd.Guids = New List(Of Guid)
            For Each Guid In Qd.Guids
                NewQd.Guid = Guid
                Dim Guid_ = Guid
                ' GuidCounts is Nothing only when no question has a Guid, and then this loop never
                ' runs. So passing the result of QuesGuidUsedCountCalc for the same Qds is enough.
                Dim QdsIxT = Array.FindIndex(GuidCounts, Function(f) f.Guid = Guid_)
                ' For example, with the counts above, Qd1 yields rows (A, 2) and (B, 1), and Qd2
                ' yields (A, 2).
                If QdsIxT >= 0 Then NewQd.GuidUsedCount = GuidCounts(QdsIxT).Count
                QdsT.Add(NewQd)
            Next
        Next

        Return QdsT

    End Function

    ''' <summary>
    ''' Searches the auto-bonus file and the segs database for one Guid. Matches are tagged with
    ''' their source in Author, and the list is shown with the Author column on. An empty string
    ''' returns at once.
    ''' </summary>
    Public Sub QuesGuidLookup(GuidString As String)

        If GuidString = "" Then Exit Sub

        ' Each single quote is doubled so the value fits inside the single-quoted filter literals
        ' built below.
        Dim SafeGuidString As String = GuidString.Replace("'", "''")

        Dim Qds As New List(Of StructQuesQd)

        Dim QdsA() As StructQuesQd = QuesFileToQd(QuesFileAutobonus, "QuesGuid='" & SafeGuidString & "'", EnumSortOrder.SetNbr, False)
        If QdsA IsNot Nothing Then
            For Each Qd In QdsA
                ' "STATIC" marks rows found in the auto-bonus file, and "SEGS" marks rows found in
                ' the segs database.
                Qd.Author = "STATIC"
                Qds.Add(Qd)
            Next
        End If

        Dim Segs() As StructQuesSeg = QuesSegsDbLoad(Nothing, "SegsGuid='" & SafeGuidString & "'", True)
        If Segs IsNot Nothing Then
            For Each Seg In Segs
                Dim Qd As New StructQuesQd
                Qd.Author = "SEGS"
                Qd.Guid = Seg.Guid
                Qd.Question = Seg.Question & vbCrLf & "--" + Seg.Answer
                Qd.RefxLow = Seg.Location.Refx
                Qds.Add(Qd)
            Next
        End If

        If Qds.Count > 0 Then
            With FrmQuesList
                .PublicAction = EnumQuesListAction.View
                .PublicShowAuthor = True
                ' PublicQi is cleared because the results can come from both sources.
                .PublicQi = Nothing
                .PublicQds = Qds.ToArray
                .ShowDialog()
                .Dispose()
            End With
        Else
            ' A message box appears only when neither source matched.
            MessageBox.Show("Not found")
        End If

    End Sub
#End Region

End Module
