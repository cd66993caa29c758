' Fills ListViewEx selection lists that filter questions: one builder each for categories, levels,
' ratings, difficulty, blocks and memory ranges. Each builder appends rows through LsvItemAdd. It
' fills cells by matching column names and writing text or image keys through LsvSubitem or
' SubItems. It stores on each row's Tag a filter text that names a question field and the value
' that row selects. An optional bold ALL row is added first; afterwards the list can be marked
' Initialized and, when ALL was asked for, item 0 is checked. Which rows, images and tags appear
' depends on ModInfo.Orgcodex, which every builder reads and none changes.
Partial Module ModQues

#Region "ListView Column Names"

    ''' <summary>
    ''' Besides naming columns, these serve as image-key prefixes: level row N gets "Level" &amp; N,
    ''' and rating and difficulty rows insert "BBX_" for BBX and AM, so rating 1 there becomes
    ''' "RatingBBX_1".
    ''' </summary>
    Public Const ColNameQuesLevel As String = "Level"
    Public Const ColNameQuesRating As String = "Rating"
    Public Const ColNameQuesDifficulty As String = "Difficulty"


#End Region

    ''' <summary>
    ''' Builds the category list for one question kind. A given Categorys array sets the rows and
    ''' their order. When it is Nothing, the rows come from QuesCategoryList, with category 0 put
    ''' first if IncludeNoneFlag is set. ShowCategorys False leaves only the optional ALL row. The
    ''' image flags matter only for BBX and AM.
    ''' </summary>
    Public Sub QuesSellistCategory(ByVal LsvEx As ListViewEx, ByVal Kind As Integer, ByVal AllFlag As Boolean, ByVal ShowCategorys As Boolean, ByVal IncludeNoneFlag As Boolean, ByVal InitializeMe As Boolean, ByVal ShowKindImageFlag As Boolean, ByVal ShowCategoryImageFlag As Boolean,
                                   ByVal Categorys() As Integer)
        If Categorys Is Nothing Then
            With New List(Of Integer)
                If IncludeNoneFlag Then .Add(0)
                .AddRange(QuesCategoryList(ModInfo.Orgcodex, Kind, True, Nothing))
                Categorys = .ToArray
            End With
        End If
        If AllFlag Then
            ' The ALL row has Index -1 and no Selectable or Sort text. BBX and AM tag it with the
            ' whole kind, so Kind 4 gives "QuesKind=4". PH accepts category -1 and up, and every
            ' other org accepts category 0 and up.
            Dim Item As ListViewItem = LsvItemAdd(LsvEx, False, "")
            With Item
                .Font = New Font(.Font.Name, .Font.Size, FontStyle.Bold)
                For Each LsxColumn As ColumnHeader In LsvEx.Columns
                    Select Case LsxColumn.Name
                        Case ColNameSellistSelectable
                        Case "Sort"
                        Case "Index" : LsvSubitem(Item, LsxColumn.Name, (-1).ToString, -1)
                        ' No kind image is set on the ALL row when Kind is -1.
                        Case ColNameSellistImage : If Kind <> -1 Then LsvSubitem(Item, LsxColumn.Name, "", QuesImageKind(Kind))
                        Case ColNameSellistImage2
                            ' Only BBX and AM fill the second image column on the ALL row. It
                            ' shows the blank image when category rows show kind images, and the
                            ' kind image otherwise.
                            Select Case ModCommon.ModInfo.Orgcodex
                                Case EnumOrgcodex.BBX, EnumOrgcodex.AM
                                    If ShowKindImageFlag Then
                                        LsvSubitem(Item, LsxColumn.Name, "", QuesImageBlank(Kind))
                                    Else
                                        LsvSubitem(Item, LsxColumn.Name, "", QuesImageKind(Kind))
                                    End If
                            End Select
                        Case "Title"
                            Select Case ModCommon.ModInfo.Orgcodex
                                Case EnumOrgcodex.BBX, EnumOrgcodex.AM
                                    ' BBX and AM title the ALL row with the kind's title in
                                    ' capitals; other orgs use "ALL".
                                    LsvSubitem(Item, LsxColumn.Name, QuesKindTitle(Kind).ToUpper, -1)
                                Case Else
                                    LsvSubitem(Item, LsxColumn.Name, "ALL", -1)
                            End Select
                    End Select
                Next LsxColumn
                Select Case ModInfo.Orgcodex
                    Case EnumOrgcodex.BBX, EnumOrgcodex.AM : .Tag = (String.Concat("QuesKind=", Kind.ToString))
                    Case EnumOrgcodex.PH : .Tag = ("QuesCategory>=-1")
                    Case Else : .Tag = ("QuesCategory>=0")
                End Select
            End With
        End If
        If ShowCategorys AndAlso Categorys IsNot Nothing Then
            For Each CategoryItem As Integer In Categorys
                Dim Item As ListViewItem = LsvItemAdd(LsvEx, False, "")
                With Item
                    ' The row name joins kind and category, so Kind 3 and category 12 give
                    ' "Kind3_12".
                    .Name = ("Kind" & Kind.ToString & "_" & CategoryItem.ToString)
                    For Each LsxColumn As ColumnHeader In LsvEx.Columns
                        Select Case LsxColumn.Name
                            Case ColNameSellistSelectable : .SubItems(LsxColumn.Index).Text = "1"
                            ' Sort text pads both numbers to two digits so that rows order by
                            ' kind, then category, as text: Kind 3 and category 12 give "03-12".
                            ' Values of 100 or more keep all their digits.
                            Case "Sort" : .SubItems(LsxColumn.Index).Text = String.Concat(CInt(Val(Kind)).ToString("00"), "-", CategoryItem.ToString("00")) '20-02
                            Case "Index" : .SubItems(LsxColumn.Index).Text = CategoryItem.ToString '02
                            ' For BBX and AM the image is chosen in priority order: kind image,
                            ' then category image, then blank. CMA leaves the cell empty, and
                            ' every other org shows the category image.
                            Case ColNameSellistImage
                                Select Case ModInfo.Orgcodex
                                    Case EnumOrgcodex.BBX, EnumOrgcodex.AM
                                        If ShowKindImageFlag Then
                                            LsvSubitem(Item, LsxColumn.Index, "", QuesImageKind(Kind))
                                        ElseIf ShowCategoryImageFlag Then
                                            LsvSubitem(Item, LsxColumn.Index, "", QuesImageCategory(Kind, CategoryItem))
                                        Else
                                            LsvSubitem(Item, LsxColumn.Index, "", QuesImageBlank(Kind))
                                        End If
                                    Case EnumOrgcodex.CMA
                                    Case Else
                                        LsvSubitem(Item, LsxColumn.Index, "", QuesImageCategory(Kind, CategoryItem))
                                End Select
                            Case ColNameSellistImage2
                                LsvSubitem(Item, LsxColumn.Index, "", QuesImageCategory(Kind, CategoryItem))
                            Case "Title" : .SubItems(LsxColumn.Index).Text = QuesCategoryTitle(ModInfo.Orgcodex, Kind, CategoryItem, True, False)
                            ' Only kinds 2, 3 and 6 fill the restricted column, with text -1 and
                            ' the column name as image key.
                            Case ColNameSellistRestricted
                                Select Case Kind
                                    Case 2, 3, 6
                                        LsvSubitem(Item, LsxColumn.Index, (-1).ToString, ColNameSellistRestricted)
                                End Select
                        End Select
                    Next
                    Select Case ModInfo.Orgcodex
                        Case EnumOrgcodex.BBX, EnumOrgcodex.AM
                            'keyword index
                            If OrgcodexIn(EnumOrgcodex.BBT, EnumOrgcodex.BBB) And Kind = 0 Then
                                If CategoryItem <> 0 Then
                                    Dim T As String = ModSt.ListidGetCode(QuesCategoryListid(Kind, CategoryItem))
                                    .Tag = ("(QuesListids LIKE '%~" & T & "~%')")
                                Else
                                    .Tag = ("(QuesListids='~')")
                                End If
                            Else
                                ' Otherwise the tag pairs kind and category, for example
                                ' "(QuesKind=3 AND QuesCategory=12)".
                                .Tag = ("(QuesKind=" & Kind.ToString & " AND QuesCategory=" & CategoryItem.ToString & ")")
                            End If
                        ' Other orgs filter on category alone, so rows of different kinds with the
                        ' same category number get the same tag.
                        Case Else : .Tag = ("QuesCategory=" & CategoryItem.ToString)
                    End Select
                End With
            Next
        End If
        ' Unlike the other builders, this one sets Initialized only when the caller asks.
        If InitializeMe Then LsvEx.Initialized = True
        ' Checking item 0 assumes the ALL row added above is the first item in the list.
        If AllFlag Then LsvEx.Items(0).Checked = True
    End Sub
    ''' <summary>
    ''' Builds level rows 0 to 2, plus the optional ALL row, for BBX and AM only. Other orgs get no
    ''' rows, but the list is still marked Initialized.
    ''' </summary>
    Public Sub QuesSellistLevel(ByVal LsvEx As ListViewEx, ByVal AllFlag As Boolean)
        Select Case ModInfo.Orgcodex
            Case EnumOrgcodex.BBX, EnumOrgcodex.AM
                If AllFlag Then
                    Dim Item As ListViewItem = LsvItemAdd(LsvEx, False, "")
                    With Item
                        .Font = New Font(.Font.Name, .Font.Size, FontStyle.Bold)
                        .Tag = "QuesLevel>=0"
                        LsvSubitem(Item, "Index", 0.ToString, -1)
                        ' The ALL row uses Index 0, the same as level 0. It has the text ALL and
                        ' the image key "LevelAll".
                        LsvSubitem(Item, ColNameSellistImage, "ALL", "LevelAll")
                    End With
                End If
                For N As Integer = 0 To 2
                    Dim Item As ListViewItem = LsvItemAdd(LsvEx, False, "")
                    With Item
                        For Each LsxColumn As ColumnHeader In LsvEx.Columns
                            Select Case LsxColumn.Name
                                Case "Index" : LsvSubitem(Item, LsxColumn.Index, N.ToString, -1)
                                ' The image key is the prefix plus the level, so level 2 gives
                                ' "Level2".
                                Case ColNameSellistImage : LsvSubitem(Item, LsxColumn.Index, "", ColNameQuesLevel & N.ToString)
                                Case "Title" : .SubItems(LsxColumn.Index).Text = N.ToString
                            End Select
                        Next
                        .Tag = ("QuesLevel=" & N.ToString)
                    End With
                Next
        End Select
        LsvEx.Initialized = True
        If AllFlag Then LsvEx.Items(0).Checked = True
    End Sub
    ''' <summary>
    ''' Builds rating rows for BBX, AM, CMA, CMB and FM only; other orgs get an empty but
    ''' initialized list.
    ''' </summary>
    Public Sub QuesSellistRating(ByVal LsvEx As ListViewEx, ByVal AllFlag As Boolean)
        Dim BBXstr As String = ""
        Select Case ModInfo.Orgcodex
            Case EnumOrgcodex.BBX, EnumOrgcodex.AM
                BBXstr = "BBX_"
            Case Else
        End Select
        Select Case ModInfo.Orgcodex
            Case EnumOrgcodex.BBX, EnumOrgcodex.AM, EnumOrgcodex.CMA, EnumOrgcodex.CMB, EnumOrgcodex.FM
                If AllFlag Then
                    Dim Item As ListViewItem = LsvItemAdd(LsvEx, False, "")
                    With Item
                        .Font = New Font(.Font.Name, .Font.Size, FontStyle.Bold)
                        .Tag = "QuesRating>=0"
                        LsvSubitem(Item, "Index", 0.ToString, -1)
                        LsvSubitem(Item, ColNameSellistImage, "ALL", "RatingAll")
                    End With
                End If
                ' Count is the last rating and is included. BBX and AM get ratings 0 to 2 (three
                ' rows); CMA, CMB and FM get 0 to 3 (four rows).
                Dim Count As Integer = 3
                Select Case ModInfo.Orgcodex
                    Case EnumOrgcodex.BBX, EnumOrgcodex.AM : Count = 2
                End Select
                For N As Integer = 0 To Count
                    Dim Item As ListViewItem = LsvItemAdd(LsvEx, False, "")
                    With Item
                        For Each LsxColumn As ColumnHeader In LsvEx.Columns
                            Select Case LsxColumn.Name
                                Case "Index" : LsvSubitem(Item, LsxColumn.Name, N.ToString, -1)
                                ' Rating 1 gives the image key "RatingBBX_1" under BBX or AM, and
                                ' "Rating1" under CMA, CMB or FM.
                                Case ColNameSellistImage : LsvSubitem(Item, LsxColumn.Name, "", ColNameQuesRating & BBXstr & N.ToString)
                                Case "Title" : .SubItems(LsxColumn.Name).Text = "rating " & N.ToString
                            End Select
                        Next
                        .Tag = ("QuesRating=" & N.ToString)
                    End With
                Next
        End Select
        LsvEx.Initialized = True
        If AllFlag Then LsvEx.Items(0).Checked = True
    End Sub
    ''' <summary>
    ''' Builds difficulty rows 0 to 2 for BBX and AM only. The rows filter on the QuesSpeed field.
    ''' </summary>
    Public Sub QuesSellistDifficulty(ByVal LsvEx As ListViewEx, ByVal AllFlag As Boolean)
        Dim BBXstr As String = ""
        Select Case ModInfo.Orgcodex
            Case EnumOrgcodex.BBX, EnumOrgcodex.AM
                BBXstr = "BBX_"
            Case Else
        End Select
        Select Case ModInfo.Orgcodex
            Case EnumOrgcodex.BBX, EnumOrgcodex.AM
                If AllFlag Then
                    Dim Item As ListViewItem = LsvItemAdd(LsvEx, False, "")
                    With Item
                        .Font = New Font(.Font.Name, .Font.Size, FontStyle.Bold)
                        .Tag = "QuesSpeed>=0"
                        LsvSubitem(Item, "Index", 0.ToString, -1)
                        ' In this branch BBXstr is always "BBX_", so the ALL image key is
                        ' "DifficultyBBX_All".
                        LsvSubitem(Item, ColNameSellistImage, "ALL", ColNameQuesDifficulty & BBXstr & "All")
                    End With
                End If
                For N As Integer = 0 To 2
                    Dim Item As ListViewItem = LsvItemAdd(LsvEx, False, "")
                    With Item
                        For Each LsxColumn As ColumnHeader In LsvEx.Columns
                            Select Case LsxColumn.Name
                                Case "Index" : LsvSubitem(Item, LsxColumn.Index, N.ToString, -1)
                                ' Difficulty 2 gives the image key "DifficultyBBX_2".
                                Case ColNameSellistImage : LsvSubitem(Item, LsxColumn.Index, "", ColNameQuesDifficulty & BBXstr & N.ToString)
                                Case "Title" : .SubItems(LsxColumn.Index).Text = N.ToString
                            End Select
                        Next
                        .Tag = ("QuesSpeed=" & N.ToString)
                    End With
                Next
        End Select
        LsvEx.Initialized = True
        If AllFlag Then LsvEx.Items(0).Checked = True
    End Sub
    ''' <summary>
    ''' Adds one row for each entry of ModSt.TextData.Blocks, in that order, after an optional ALL
    ''' row whose Tag accepts any QuesPoints of 0 or more.
    ''' </summary>
    Public Sub QuesSellistBlock(ByVal LsvEx As ListViewEx, ByVal AllFlag As Boolean)
        If AllFlag Then
            Dim Item As ListViewItem = LsvItemAdd(LsvEx, False, "")
            With Item
                .Font = New Font(.Font.Name, .Font.Size, FontStyle.Bold)
                LsvSubitem(Item, "Index", (-1).ToString, -1)
                LsvSubitem(Item, "Title", "ALL", -1)
                .Tag = ("QuesPoints>=0")
            End With
        End If
        For Each BlockItem As ModSt.StructBlock In ModSt.TextData.Blocks
            Dim Item As ListViewItem = LsvItemAdd(LsvEx, False, "")
            With Item
                For Each LsxColumn As ColumnHeader In LsvEx.Columns
                    Select Case LsxColumn.Name
                        ' The block number is converted to text implicitly.
                        Case "Index" : Item.SubItems(LsxColumn.Index).Text = BlockItem.Blockx
                        ' The image key joins the org name and the block number, so org BBX and
                        ' block 2 give "BBXBlock2".
                        Case ColNameSellistImage : LsvSubitem(Item, LsxColumn.Index, "", ModInfo.Orgcodex.ToString & "Block" & BlockItem.Blockx.ToString)
                        Case "Title" : .SubItems(LsxColumn.Index).Text = "Block" & BlockItem.Blockx.ToString
                    End Select
                Next
                ' Each block row filters on QuesRating equal to its block number.
                .Tag = ("QuesRating=" & BlockItem.Blockx.ToString)
            End With
        Next
        LsvEx.Initialized = True
        If AllFlag Then LsvEx.Items(0).Checked = True
    End Sub
    ''' <summary>
    ''' Adds one row for each RangeFilters entry, in the order given. The ALL row here gets Index -1
    ''' but no Tag.
    ''' </summary>
    Public Sub QuesSellistMemory(ByVal LsvEx As ListViewEx, ByVal AllFlag As Boolean, ByVal RangeFilters As ModSt.EnumRangeFilter())
        If AllFlag Then
            Dim Item As ListViewItem = LsvItemAdd(LsvEx, False, "")
            With Item
                .Font = New Font(.Font.Name, .Font.Size, FontStyle.Bold)
                LsvSubitem(Item, "Index", (-1).ToString, -1)
                LsvSubitem(Item, "Title", "ALL", -1)
            End With
        End If
        For Each RangeFilter As ModSt.EnumRangeFilter In RangeFilters
            Dim Item As ListViewItem = LsvItemAdd(LsvEx, False, "")
            With Item
                For Each LsxColumn As ColumnHeader In LsvEx.Columns
                    Select Case LsxColumn.Name
                        ' RangeFilterImageIndex gets the current org, the row's filter and None as
                        ' its third argument; its result is the row's image.
                        Case ColNameSellistImage : LsvSubitem(Item, LsxColumn.Index, "", ModSt.RangeFilterImageIndex(ModCommon.ModInfo.Orgcodex, RangeFilter, ModSt.EnumRangeFilter.None))
                        ' The title is the text RangeFilterSelectDescrip returns for the current
                        ' org and this filter.
                        Case "Title" : .SubItems(LsxColumn.Index).Text = ModSt.RangeFilterSelectDescrip(ModCommon.ModInfo.Orgcodex, RangeFilter)
                        ' Converting the enum to text yields its numeric value, not its member
                        ' name.
                        Case "Index" : .SubItems(LsxColumn.Index).Text = RangeFilter
                    End Select
                Next
                ' The tag is "L" followed by the filter's numeric value, so a value of 3 gives
                ' "L3".
                .Tag = ("L" & RangeFilter)
            End With
        Next
        LsvEx.Initialized = True
        If AllFlag Then LsvEx.Items(0).Checked = True
    End Sub

End Module
