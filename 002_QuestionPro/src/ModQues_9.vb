' Fills one ListView row for a question: for every column of the item's ListView, QuesIndexData
' chooses a text and an image key from the fields of Qd (and sometimes Qi) by matching the column
' name, then passes both to LsvSubitem. The constants are the column names the Select Case
' matches. Columns ending in SortX hold zero-padded keys, so plain string sorting puts rows in
' numeric order. ModInfo.Orgcodex changes key widths, image key prefixes and which cells get
' filled. The item must already belong to a ListView, because its Columns and Index are read.
Imports System.Drawing.Imaging
Imports System.Windows.Forms.VisualStyles.VisualStyleElement

Partial Module ModQues

    ''' <summary>
    ''' Column names compared with ColumnHeader.Name in QuesIndexData; a column whose name matches
    ''' none of the cases still gets a call with empty text and image.
    ''' </summary>
    Public Const ColNameQuesParts As String = "Parts"
    Public Const ColNameQuesPartsSortX As String = "PartsSortX"
    Public Const ColNameQuesTubo As String = "Tubo"
    Public Const ColNameQuesTuboSortX As String = "TuboSortX"
    Public Const ColNameQuesKindSortX As String = "KindSortX"
    Public Const ColNameQuesCategorySortX As String = "CategorySortX"
    Public Const ColNameQuesCategoryDescrip As String = "CategoryDescrip"
    Public Const ColNameQuesPoints As String = "Points"
    Public Const ColNameQuesStatus As String = "Status"
    Public Const ColNameQuesDateTimeCreated As String = "DateTimeCreated"
    Public Const ColNameQuesDateTimeModified As String = "DateTimeModified"
    Public Const ColNameQuesRef As String = "Ref"
    Public Const ColNameQuesRefSortX As String = "RefSortX"
    Public Const ColNameQuesRefLow As String = "RefLow"
    Public Const ColNameQuesRefLowSortX As String = "RefLowSortX"
    Public Const ColNameQuesRefHigh As String = "RefHigh"
    Public Const ColNameQuesRefHighSortX As String = "RefHighSortX"
    Public Const ColNameQuesBlockx As String = "Blockx"
    Public Const ColNameQuesBreakdownxs As String = "Breakdownxs"
    Public Const ColNameQuesReview As String = "Review"
    Public Const ColNameQuesBatchKey As String = "BatchKey"
    Public Const ColNameQuesTournKey As String = "TournKey"
    Public Const ColNameQuesSet As String = "Set"
    Public Const ColNameQuesSetSortX As String = "SetSortX"
    Public Const ColNameQuesNbr As String = "Nbr"
    Public Const ColNameQuesNbrSortX As String = "NbrSortX"
    Public Const ColNameQuesUsedCount As String = "UsedCount"
    Public Const ColNameQuesError As String = "Error"
    Public Const ColNameQuesHeader As String = "Header"
    Public Const ColNameQuesAnswer As String = "Answer"
    Public Const ColNameQuesAuthor As String = "Author"
    ''' <summary>
    ''' Marker looked for with Contains in the question text to flag a question as two-part in the
    ''' Parts and PartsSortX columns.
    ''' </summary>
    Public Const QuesTwoPartTagBbx As String = "Two-Part"

    ''' <summary>
    ''' Item is read through Item.ListView, so it must already be added to a list; Item.Index + 1
    ''' gives the 1-based row position used for the Nbr column.
    ''' </summary>
    Public Sub QuesIndexData(ByRef Item As ListViewItem, Qd As StructQuesQd, Qi As StructQuesQi, SetFlag As Boolean)
        Dim Tubo As EnumQuesTubo = QuesQdTubo(Qd)
        ' Shared suffix for several sort keys, e.g. Setx 3 and Nbr 12 give "003-0012", so set
        ' sorts first and number second.
        Dim SetNbr As String = Qd.Setx.ToString("000") + "-" + Qd.Nbr.ToString("0000")
        Dim BBX As String = String.Empty
        ' The "BBX_" prefix is used only for the Rating and Difficulty image keys further down.
        Select Case ModInfo.Orgcodex
            Case EnumOrgcodex.BBX, EnumOrgcodex.BBQX
                BBX = "BBX_"
        End Select

        For Each Col As ColumnHeader In Item.ListView.Columns
            Dim s As String = String.Empty
            Dim Image As String = String.Empty
            Select Case Col.Name
                Case ColNameQuesAuthor
                    s = Qd.Author
                Case "Key"
                    ' Key width depends on the organisation code: Key 7 shows as "007" for BBX,
                    ' BBQX and JBQ, and "0007" for BQF and all others.
                    Select Case ModInfo.Orgcodex
                        Case EnumOrgcodex.BBX, EnumOrgcodex.BBQX
                            s = Qd.Key.ToString("000")
                        Case EnumOrgcodex.JBQ
                            s = Qd.Key.ToString("000")
                        Case EnumOrgcodex.BQF
                            s = Qd.Key.ToString("0000")
                        Case Else
                            s = Qd.Key.ToString("0000")
                    End Select
                Case "Guid"
                    s = Qd.Guid.ToString
                Case "GuidUsedCount"
                    s = Qd.GuidUsedCount.ToString
                Case ColNameQuesDateTimeCreated
                    ' Invariant culture and a year-first layout with seven fractional digits make
                    ' the text sort in time order as a plain string.
                    s = Qd.DateTimeCreated.ToString("yyyy/MM/dd HH:mm:ss.fffffff", System.Globalization.DateTimeFormatInfo.InvariantInfo)
                Case ColNameQuesDateTimeModified
                    s = Qd.DateTimeModified.ToString("yyyy/MM/dd HH:mm:ss.fffffff", System.Globalization.DateTimeFormatInfo.InvariantInfo)
                Case ColNameQuesError
                    ' Image key is the column name joined to the level, e.g. ErrorLevel 2 gives
                    ' "Error2".
                    Image = ColNameQuesError & Qd.ErrorLevel
                    s = Qd.ErrorLevel
                Case ColNameQuesStatus
                    s = Qd.Status
                    Image = ColNameQuesStatus + Qd.Status.ToString
                Case ColNameQuesBatchKey
                    ' A key of zero or less leaves the cell blank instead of showing 0; Set below
                    ' works the same way.
                    If Qd.BatchKey > 0 Then s = Qd.BatchKey.ToString
                Case ColNameQuesTournKey
                    If Qd.TournKey > 0 Then s = Qd.TournKey.ToString
                Case ColNameQuesSet
                    If Qd.Setx > 0 Then s = Qd.Setx.ToString
                Case ColNameQuesSetSortX, ColNameQuesNbrSortX
                    ' Both sort columns share one key: SetNbr plus the two-digit numeric value of
                    ' Tubo, e.g. a value of 1 gives "003-0012-01".
                    s = SetNbr + "-" + Val(Tubo).ToString("00")
                Case ColNameQuesNbr
                    s = QuesNbrDisplay(Qi, Qd, Item.Index + 1, SetFlag, False)
                Case ColNameQuesKindSortX, ColNameQuesCategorySortX
                    ' Sorting by this key groups rows by Kind, then Category, then low reference.
                    s = Qd.Kind.ToString("00") + "-" + Qd.Category.ToString("00") + "-" + Qd.RefxLow.ToString("0000")
                Case ColNameSellistListid
                    ' Math.Abs drops any sign of the Tubo value before padding to two digits.
                    s = Math.Abs(Tubo).ToString("00") + "."
                    ' For Bonus rows the category found from Listid supplies both image and
                    ' digits; if Listid is 0 or no positive category comes back, the text stays as
                    ' the Tubo part plus SetNbr, e.g. "02.-003-0012".
                    If Tubo = EnumQuesTubo.Bonus Then
                        If Qd.Listid <> 0 Then
                            Dim CategoryBBX As EnumQuesCategoryBBX = QuesCategoryFromListid(Qd.Listid)
                            If CategoryBBX > 0 Then
                                Image = QuesImageCategory(Qd.Kind, CategoryBBX)
                                s = s + Val(CategoryBBX).ToString("00")
                            End If
                        End If
                    Else
                        ' For other Tubo values Listid itself gives the image key and digits, e.g.
                        ' Tubo 1 and Listid 5 give "01.05-003-0012".
                        Image = ListidImageKey(Qd.Listid)
                        s = s + Val(Qd.Listid).ToString("00")
                    End If
                    s = s + "-" + SetNbr
                Case "ListidSortX"
                    s = Qd.Listid
                Case "Listid2"
                    ' Only Bonus rows fill this column; s starts empty, so the text is just the
                    ' two-digit category.
                    If Tubo = EnumQuesTubo.Bonus Then
                        If Qd.Listid2 <> 0 Then
                            Dim CategoryBBX As EnumQuesCategoryBBX = QuesCategoryFromListid(Qd.Listid2)
                            If CategoryBBX > 0 Then
                                Image = QuesImageCategory(Qd.Kind, CategoryBBX)
                                s = s + Val(CategoryBBX).ToString("00")
                            End If
                        End If
                    End If
                Case "Listid2SortX"
                    s = Qd.Listid2
                Case ColNameQuesParts
                    Dim TwoPart As Boolean = True
                    ' The two-part tag is searched in the question text, as the sort key below does.
                    If TwoPart = Qd.Question.Contains(QuesTwoPartTagBbx) Then
                        Image = QuesImageParts(EnumQuesParts.TwoPart)
                        s = "2"
                    End If
                Case ColNameQuesPartsSortX
                    Dim TwoPart As Boolean = True
                    ' Sort order is "0" for two-part, "1" for Tossup and "2" for the rest, so
                    ' two-part questions sort first.
                    If TwoPart = Qd.Question.Contains(QuesTwoPartTagBbx) Then
                        s = "0" '2-Part
                    ElseIf TwoPart = (Tubo = EnumQuesTubo.Tossup) Then
                        s = "1" 'Tossup
                    Else
                        s = "2" 'Toss-Up/Bonus (Groups to Bottom when Sorting)
                    End If
                Case ColNameQuesTubo
                    Image = QuesImageTubo(Tubo, False)
                    s = Math.Abs(Tubo).ToString("0")
                Case ColNameQuesTuboSortX
                    s = Math.Abs(Tubo).ToString("0") + "-" + SetNbr
                Case ColNameQuesPoints
                    ' For BBX and BBQX points appear only on Bonus rows; other organisation codes
                    ' always show them.
                    Dim Eval As Boolean = False
                    Select Case ModInfo.Orgcodex
                        Case EnumOrgcodex.BBX, EnumOrgcodex.BBQX
                            If Tubo = EnumQuesTubo.Bonus Then Eval = True
                        Case Else
                            Eval = True
                    End Select
                    If Eval Then
                        Image = QuesImagePoints(Qd.Points)
                        s = Qd.Points
                    End If
                Case "Kind"
                    Image = QuesImageKind(Qd.Kind)
                    s = Math.Abs(Tubo).ToString("00") + "." + Qd.Kind.ToString("00") + "-" + SetNbr
                Case ColNameQuesCategory
                    Image = QuesImageCategory(Qd.Kind, Qd.Category)
                    s = Qd.Category.ToString("00") + "-" + SetNbr
                Case ColNameQuesCategoryDescrip
                    ' For CMA only Hole and TextHole questions get a category title; every other
                    ' code shows it for all kinds.
                    Select Case ModInfo.Orgcodex
                        Case EnumOrgcodex.CMA
                            Select Case Qd.Kind
                                Case EnumQuesKind.Hole, EnumQuesKind.TextHole
                                    s = QuesCategoryTitle(ModInfo.Orgcodex, 0, Qd.Category, False, False)
                            End Select
                        Case Else
                            s = QuesCategoryTitle(ModInfo.Orgcodex, 0, Qd.Category, False, False)
                    End Select
                Case EnumQuesModd.AG_Statement.ToString, EnumQuesModd.AG_Scripture.ToString, EnumQuesModd.AG_Application.ToString,
                     EnumQuesModd.AG_Complete.ToString, EnumQuesModd.AG_ChapterAnalysis.ToString, EnumQuesModd.UPCI_CrossReference.ToString, EnumQuesModd.FM_M.ToString, EnumQuesModd.FM_S.ToString
                    ' A column named AG_ChapterAnalysis matches no inner case and so always shows
                    ' Blank; that flag is shown in the AG_Complete column, where it is tested
                    ' second and so replaces the Complete image when both are set.
                    Select Case Col.Name
                        Case EnumQuesModd.AG_Statement.ToString
                            If Qd.ModdCheck(EnumQuesModd.AG_Statement) Then Image = QuesImageModd(EnumQuesModd.AG_Statement)
                        Case EnumQuesModd.AG_Scripture.ToString
                            If Qd.ModdCheck(EnumQuesModd.AG_Scripture) Then Image = QuesImageModd(EnumQuesModd.AG_Scripture)
                        Case EnumQuesModd.AG_Application.ToString
                            If Qd.ModdCheck(EnumQuesModd.AG_Application) Then Image = QuesImageModd(EnumQuesModd.AG_Application)
                        Case EnumQuesModd.AG_Complete.ToString
                            If Qd.ModdCheck(EnumQuesModd.AG_Complete) Then Image = QuesImageModd(EnumQuesModd.AG_Complete)
                            If Qd.ModdCheck(EnumQuesModd.AG_ChapterAnalysis) Then Image = QuesImageModd(EnumQuesModd.AG_ChapterAnalysis)
                        Case EnumQuesModd.FM_M.ToString
                            If Qd.XPartsQ > 1 Then Image = QuesImageModd(EnumQuesModd.FM_M)
                        Case EnumQuesModd.FM_S.ToString
                            If Qd.ModdFM_S Then Image = QuesImageModd(EnumQuesModd.FM_S)
                        Case EnumQuesModd.UPCI_CrossReference.ToString
                            If Qd.ModdUPCI_CrossReference Then Image = QuesImageModd(EnumQuesModd.UPCI_CrossReference)
                    End Select
                    ' A set image also puts "1" in the text, so flagged rows sort apart from rows
                    ' with the "Blank" image.
                    If Image <> "" Then s = "1" Else Image = "Blank"
                Case ColNameQuesRefLow
                    s = RefxFormat(Qd.RefxLow, 0, EnumRefStyle.Mini)
                Case ColNameQuesRefLowSortX
                    ' A missing low reference gets "9999-9999", which sorts after any four-digit
                    ' pair such as "0123-0456".
                    If Qd.RefxLow = 0 Then s = "9999-9999" Else s = Qd.RefxLow.ToString("0000") + "-" + Qd.RefxHigh.ToString("0000")
                Case ColNameQuesRefHigh
                    s = RefxFormat(Qd.RefxHigh, 0, EnumRefStyle.Mini)
                Case ColNameQuesRefHighSortX
                    ' Same idea with high before low, so the column orders rows by their ending
                    ' reference.
                    If Qd.RefxHigh = 0 Then s = "9999-9999" Else s = Qd.RefxHigh.ToString("0000") + "-" + Qd.RefxLow.ToString("0000")
                Case ColNameQuesRef
                    ' FM, BBX and BBQX always show the low-high range, JBQ shows "#" and the key,
                    ' and other codes show a range only when RefxHigh is above zero.
                    Select Case ModInfo.Orgcodex
                        Case EnumOrgcodex.FM, EnumOrgcodex.BBX, EnumOrgcodex.BBQX
                            s = RefxFormat(Qd.RefxLow, Qd.RefxHigh, EnumRefStyle.Mini)
                        Case EnumOrgcodex.JBQ
                            s = "#" + Qd.Key.ToString
                        Case Else
                            If Qd.RefxHigh > 0 Then s = RefxFormat(Qd.RefxLow, Qd.RefxHigh, EnumRefStyle.Mini)
                    End Select
                Case ColNameQuesRefSortX
                    ' The blank test here is on RefxHigh, while the key itself is low then high.
                    If Qd.RefxHigh = 0 Then s = "9999-9999" Else s = Qd.RefxLow.ToString("0000") + "-" + Qd.RefxHigh.ToString("0000")
                Case ColNameQuesBlockx
                    ' A stored Blockx wins; otherwise the blocks are worked out from the
                    ' references found in the question text.
                    If Qd.Blockx > 0 Then
                        s = Qd.Blockx.ToString
                    Else
                        Dim L As New List(Of Integer)
                        Dim Refxs As List(Of Integer) = QuesRefxsGet(Qd.Question)
                        If Refxs.Count > 0 Then
                            For Each Refx As Integer In Refxs
                                Dim Blockx As Integer = BlockxFromRefx(Refx)
                                ' Distinct block numbers are kept and sorted, so references in
                                ' blocks 3, 1 and 3 give "1,3"; StringAddDelim is called before
                                ' each number for the comma.
                                If Not L.Contains(Blockx) Then L.Add(Blockx)
                            Next
                            L.Sort()
                            For Each Blockx As Integer In L
                                StringAddDelim(s, ",")
                                s = s + Blockx.ToString
                            Next
                        End If
                    End If
                Case ColNameQuesReview
                    If QuesReview(Qi.Range, Qd.RefxLow) Then Image = ColNameQuesReview
                Case ColNameQuesBreakdownxs
                    Dim Breakdownxs As New List(Of Integer)
                    ' Breakdown indexes come from the low verse and, when it differs, the high
                    ' verse, so one verse's list is not added twice.
                    If TextData.Verses(Qd.RefxLow)._Breakdownxs IsNot Nothing Then Breakdownxs.AddRange(TextData.Verses(Qd.RefxLow)._Breakdownxs)
                    If Qd.RefxLow <> Qd.RefxHigh Then
                        If TextData.Verses(Qd.RefxHigh)._Breakdownxs IsNot Nothing Then Breakdownxs.AddRange(TextData.Verses(Qd.RefxHigh)._Breakdownxs)
                    End If
                    ' Sorting puts equal indexes next to each other, so comparing with
                    ' LastBreakdownx is enough to skip repeats; breakdowns with no Refxs are left
                    ' out.
                    Breakdownxs.Sort()
                    Dim LastBreakdownx As Integer
                    For Each Breakdownx As Integer In Breakdownxs
                        If TextData.Breakdowns(Breakdownx).Refxs.Count > 0 Then
                            If Breakdownx <> LastBreakdownx Then
                                s = s + TextData.Breakdowns(Breakdownx).Description + " "
                                LastBreakdownx = Breakdownx
                            End If
                        End If
                    Next
                Case ColNameQuesHeader
                    ' If() turns a null Header into an empty string before the "~" characters are
                    ' removed.
                    s = If(Qd.Header, "").Replace("~", "")
                Case ColNameQuesQues
                    ' Jeopardy questions show their Header in this column instead of the question
                    ' text.
                    If Qi.Segs = EnumQuesSegs.Jeopardy Then s = Qd.Header Else s = Qd.Question
                    ' Text with the "├" marker goes through RtzFormatStrip first, so the cell
                    ' shows plain text.
                    If s.Contains("├") Then s = RtzFormatStrip(s)
                    Select Case ModInfo.Orgcodex
                        Case EnumOrgcodex.BBX, EnumOrgcodex.BBQX
                            s = Truncate(s, vbLf, "")
                        Case EnumOrgcodex.JBQ
                            ' For JBQ, slashes and the "QUOTATION QUESTION. " prefix are removed
                            ' from the text.
                            s = s.Replace("/", "")
                            s = s.Replace("QUOTATION QUESTION. ", "")
                    End Select
                Case ColNameQuesAnswer
                    s = Qd.Answer
                Case ColNameQuesLevel
                    s = Qd.Level.ToString
                Case ColNameQuesRating
                    ' Image key is column name, optional "BBX_" prefix and value, e.g. Rating 3
                    ' under BBX gives "RatingBBX_3"; Difficulty is built the same way from Speed.
                    Image = ColNameQuesRating + BBX + Qd.Rating.ToString
                    s = Qd.Rating.ToString
                Case ColNameQuesDifficulty
                    Image = ColNameQuesDifficulty + BBX + Qd.Speed.ToString
                    s = Qd.Speed.ToString
                Case ColNameQuesUsedCount
                    ' Three-digit padding keeps string order equal to numeric order for counts up
                    ' to 999.
                    s = Qd.UsedCount.ToString("000")
            End Select
            ' Called for every column, so columns no case fills are set to empty text and image.
            LsvSubitem(Item, Col.Index, s, Image)
        Next
        ' The Key string is stored in Tag, letting the row be matched back to its question.
        Item.Tag = Qd.Key.ToString
    End Sub

End Module
