' Fills question filter lists and turns kind, category, points, modifier and tubo codes into
' titles, SQL conditions and image names, choosing wording by ModInfo.Orgcodex. QuesSellistMods
' adds modifier rows whose Tag holds a SQL condition on QuesHeader, and QuesSellistCounts later
' runs each row's Tag against the Ques table of each SQLite file to fill the Total and Percent
' columns. The QuesLsvTo functions read the Index subitem of checked rows back into integer
' arrays. The QuesListToDescrip functions turn such arrays into comma-separated titles, where -1
' means All. The points helpers map a zero-based points index to a score and can reassign points
' by length or word count.
Option Explicit On


Imports QuestionPro.ModVb
Imports QuestionPro.ModCommon
Imports QuestionPro.ModStJudge
Imports System.Drawing

Partial Module ModQues
    ''' <summary>
    ''' Also serves as the display title for the BBX Category kind in QuesKindTitle.
    ''' </summary>
    Public Const ColNameQuesCategory As String = "Category"
    ''' <summary>
    ''' Modifier rows keep their enum value here because their Index column is set to -1.
    ''' </summary>
    Public Const ColNameSellistIndexAlternate As String = "IndexAlternate"
    ''' <summary>
    ''' Filled by QuesSellistCounts only when a positive Total is given.
    ''' </summary>
    Public Const ColNameSellistPercent As String = "Percent"
    ''' <summary>
    ''' Multiplier for the non-BBX point scale: index 0, 1 and 2 give 10, 20 and 30.
    ''' </summary>
    Public Const QuesJeopardyBonusMax As Integer = 10

    ''' <summary>
    ''' With Modds Nothing, modifiers are chosen by the organization's enum-name prefix, otherwise
    ''' by membership in Modds. Each row's Tag is a SQL fragment that QuesSellistCounts ANDs with
    ''' its own filter. AllowNonModds adds the extra AG rows, and UPC organizations always get a
    ''' "Not Cross Reference" row.
    ''' </summary>
    Public Sub QuesSellistMods(ByRef LsvEx As ListViewEx, ByVal Modds() As EnumQuesModd, ByVal AllFlag As Boolean, ByVal AllowNonModds As Boolean)
        Dim Lsi As ListViewItem
        If AllFlag Then
            Lsi = LsvItemAdd(LsvEx, False, "")
            With Lsi
                .Font = New Font(Lsi.Font.Name, Lsi.Font.Size, FontStyle.Bold)
                ' The ALL row's condition matches any question with a positive key, so its count
                ' becomes the total under the caller's filter.
                .Tag = "QuesKey>0"
                LsvSubitem(Lsi, "Title", "ALL")
            End With
        End If

        ' Modifier rows set Title only when the list has a Title column.
        Dim TitleExists As Boolean = True
        If LsvEx.Columns("Title") Is Nothing Then TitleExists = False

        ' The prefix is the organization name plus "_", e.g. AG gives "AG_" and matches
        ' AG_Statement. Both UPC codes use the shorter "UPC", so enum names such as
        ' UPCI_CrossReference still match.
        Dim Pref As String = ModInfo.Orgcodex.ToString & "_"
        Select Case ModInfo.Orgcodex
            Case EnumOrgcodex.UPCJR, EnumOrgcodex.UPCSR
                Pref = "UPC"
        End Select

        For Each Modd As EnumQuesModd In [Enum].GetValues(GetType(EnumQuesModd))
            Dim OkayFlag As Boolean = True
            ' When an explicit list is given, the prefix test is skipped entirely, so modifiers
            ' from another organization can be shown.
            If Modds Is Nothing Then
                If Not Modd.ToString.StartsWith(Pref) Then OkayFlag = False
            Else
                If Array.IndexOf(Modds, Modd) = -1 Then OkayFlag = False
            End If
            If OkayFlag Then
                Lsi = LsvItemAdd(LsvEx, False, "")
                With Lsi
                    .Name = Modd.ToString
                    LsvSubitem(Lsi, ColNameSellistImage, "", ImageListGetKey(FrmBitmaps.ImlQues, QuesImageModd(Modd)))
                    ' Index is -1 here, so a checked modifier row read by the QuesLsvTo functions
                    ' yields -1, which the QuesListToDescrip functions show as "All".
                    LsvSubitem(Lsi, "Index", "-1")
                    LsvSubitem(Lsi, ColNameSellistIndexAlternate, CInt(Modd).ToString)
                    If TitleExists Then LsvSubitem(Lsi, "Title", QuesModdDescrip(Modd))
                    .Tag = SqlLike("QuesHeader", QuesModdTag(Modd))
                End With
            End If
        Next

        If AllowNonModds Then
            Select Case ModInfo.Orgcodex
                Case EnumOrgcodex.AG
                    Lsi = LsvItemAdd(LsvEx, False, "")
                    With Lsi
                        .Name = "ConsecutiveVerses"
                        LsvSubitem(Lsi, "Title", "Consecutive Verses")
                        LsvSubitem(Lsi, ColNameSellistImage, "", ImageListGetKey(FrmBitmaps.ImlQues, "ModdAG_Consecutive"))
                        .Tag = SqlLike("QuesHeader", "consecutive verses")
                    End With

                    Lsi = LsvItemAdd(LsvEx, False, "")
                    With Lsi
                        .Name = "SingleMultiple"
                        LsvSubitem(Lsi, "Title", "Single Q, Multiple A")
                        LsvSubitem(Lsi, ColNameSellistImage, "", ImageListGetKey(FrmBitmaps.ImlQues, "ModdAG_SingleMultiple"))
                        ' Matches headers that mention "part answer" but not "part ... question",
                        ' i.e. a single question with a multi-part answer.
                        .Tag = SqlNotLike("QuesHeader", "part%question") & " AND " & SqlLike("QuesHeader", "part answer")
                    End With
            End Select
        End If

        ' Uses the same header tag as the UPCI_CrossReference row, negated, so the two rows split
        ' the questions between them.
        Select Case ModInfo.Orgcodex
            Case EnumOrgcodex.UPCJR, EnumOrgcodex.UPCSR
                ' Not Cross References
                Lsi = LsvItemAdd(LsvEx, False, "")
                With Lsi
                    .Name = "Not" & EnumQuesModd.UPCI_CrossReference.ToString
                    LsvSubitem(Lsi, "Title", "Not " & QuesModdDescrip(EnumQuesModd.UPCI_CrossReference))
                    .Tag = SqlNotLike("QuesHeader", QuesModdTag(EnumQuesModd.UPCI_CrossReference))
                End With
        End Select

        ' Items(0) is the ALL row because it was the first row added when AllFlag is set.
        LsvEx.Initialized = True
        If AllFlag Then LsvEx.Items(0).Checked = True
    End Sub

    ''' <summary>
    ''' For each row with a Tag, the count is summed over all files in Files. Percent is Cnt / Total
    ''' * 100 with two decimals, e.g. 25 of 200 gives "12.50".
    ''' </summary>
    Public Sub QuesSellistCounts(ByVal Files() As String, ByVal Lsv As ListView, ByVal Total As Integer, ByVal SqlIn As String)
        For Each Lsi As ListViewItem In Lsv.Items
            Dim Cnt As Integer = 0
            ' Rows without a condition, such as a Nothing Tag, are skipped and keep whatever Total
            ' they already showed.
            If Lsi.Tag <> "" Then
                For I As Integer = 0 To Files.GetUpperBound(0)
                    Dim SqlX As String = SqlAnd(SqlIn, CStr(Lsi.Tag))
                    ' SqlIn is ANDed with the row's Tag before the WHERE clause is built, so each
                    ' count respects both the caller's filter and the row's own condition.
                    SqlX = SqlWhere(SqlX)
                    Dim CntTemp As Integer = SQLiteScalar(Files(I), "SELECT COUNT(*) AS Total FROM Ques " & SqlX)
                    Cnt += CntTemp
                Next
                LsvSubitem(Lsi, "Total", Cnt.ToString)
                If Total > 0 Then LsvSubitem(Lsi, ColNameSellistPercent, (Cnt / Total * 100).ToString("##0.00"))
            End If
        Next
    End Sub

    ''' <summary>
    ''' Row names have the form "Kind3", or "Kind3_5" when a category of 0 or more is given. Only
    ''' exact matches are removed, so removing "Kind3" leaves "Kind3_5" in place.
    ''' </summary>
    Public Sub QuesSellistRemove(ByVal Lsv As ListView, ByVal Kind As Integer, ByVal Category As Integer)
        Dim Name As String = "Kind" & CStr(Kind)
        If Category >= 0 Then Name &= "_" & CStr(Category)
        ' Walks backwards so that removing an item does not shift items that are still to be
        ' checked.
        For I As Integer = Lsv.Items.Count - 1 To 0 Step -1
            ' A length comparison is done before the full string comparison.
            If Lsv.Items(I).Name.Length = Name.Length Then
                If Lsv.Items(I).Name = Name Then
                    Lsv.Items.Remove(Lsv.Items(I))
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Collects the numeric Index subitem of checked rows in list order. It returns Nothing when no
    ''' row is checked, and Val turns non-numeric text into 0.
    ''' </summary>
    Public Function QuesLsvToKind(ByVal Lsv As ListView) As Integer()
        Dim Kinds() As Integer = Nothing, Cnt As Integer
        For Each Lsi As ListViewItem In Lsv.Items
            If Lsi.Checked Then
                ReDim Preserve Kinds(Cnt)
                Kinds(Cnt) = CInt(Val(Lsi.SubItems("Index").Text))
                Cnt += 1
            End If
        Next

        Return Kinds
    End Function

    ''' <summary>
    ''' Same pattern as QuesLsvToKind, for category lists; Nothing when no row is checked.
    ''' </summary>
    Public Function QuesLsvToCategory(ByVal Lsv As ListView) As Integer()
        Dim Points() As Integer = Nothing, Cnt As Integer
        For Each Lsi As ListViewItem In Lsv.Items
            If Lsi.Checked Then
                ReDim Preserve Points(Cnt)
                Points(Cnt) = CInt(Val(Lsi.SubItems("Index").Text))
                Cnt += 1
            End If
        Next

        Return Points
    End Function

    ''' <summary>
    ''' Same pattern, for points lists: each value is a zero-based points index, not a score.
    ''' </summary>
    Public Function QuesLsvToPoints(ByVal Lsv As ListView) As Integer()
        Dim Points() As Integer = Nothing, Cnt As Integer
        For Each Lsi As ListViewItem In Lsv.Items
            If Lsi.Checked Then
                ReDim Preserve Points(Cnt)
                Points(Cnt) = CInt(Val(Lsi.SubItems("Index").Text))
                Cnt += 1
            End If
        Next

        Return Points
    End Function

    ''' <summary>
    ''' Same pattern, for block lists.
    ''' </summary>
    Public Function QuesLsvToBlocks(ByVal Lsv As ListView) As Integer()
        Dim Blocks() As Integer = Nothing, Cnt As Integer
        For Each Lsi As ListViewItem In Lsv.Items
            If Lsi.Checked Then
                ReDim Preserve Blocks(Cnt)
                Blocks(Cnt) = CInt(Val(Lsi.SubItems("Index").Text))
                Cnt += 1
            End If
        Next

        Return Blocks
    End Function
    ''' <summary>
    ''' Reads the Key subitem rather than Index. The array is sized from the checked count, and the
    ''' result is Nothing when no row is checked.
    ''' </summary>
    Public Function QuesLsvCheckedKeys(ByVal Lsv As ListView) As Integer()
        Dim Keys() As Integer = Nothing
        If Lsv.CheckedItems.Count > 0 Then
            ReDim Keys(Lsv.CheckedItems.Count - 1)
            Dim Cnt As Integer
            For Each Lsi As ListViewItem In Lsv.CheckedItems
                Keys(Cnt) = CInt(Val(Lsi.SubItems("Key").Text))
                Cnt += 1
            Next
        End If
        Return Keys
    End Function

    ''' <summary>
    ''' A -1 anywhere in the array returns "All" at once, even if other kinds were listed before it.
    ''' An empty array gives an empty string.
    ''' </summary>
    Public Function QuesListToDescripKind(ByVal Kinds() As Integer) As String
        Dim Txt As String = String.Empty
        For Each Kind As Integer In Kinds
            If Kind = -1 Then GoTo AllExit
            If Txt <> "" Then Txt &= ", "
            Txt &= QuesKindTitle(Kind)
        Next
        Return Txt
AllExit:
        Return "All"
    End Function

    ''' <summary>
    ''' Category titles are requested in singular form, with Formal passed through.
    ''' </summary>
    Public Function QuesListToDescripCategory(ByVal Category() As Integer, ByVal TempOrgcodex As EnumOrgcodex, ByVal Kind As Integer, ByVal Formal As Boolean) As String
        Dim Txt As String = String.Empty
        For Each Category1 As Integer In Category
            If Category1 = -1 Then GoTo AllExit
            If Txt <> "" Then Txt &= ", "
            Txt &= QuesCategoryTitle(TempOrgcodex, Kind, Category1, Formal, True)
        Next
        Return Txt
AllExit:
        Return "All"
    End Function
    ''' <summary>
    ''' Uses titles with the amount shown, e.g. "20 points" for index 0 under BBT.
    ''' </summary>
    Public Function QuesListToDescripPoints(ByVal Points() As Integer) As String
        Dim Txt As String = String.Empty
        For Each Point As Integer In Points
            If Point = -1 Then GoTo AllExit
            If Txt <> "" Then Txt &= ", "
            Txt &= QuesPointsTitle(Point, True)
        Next
        Return Txt
AllExit:
        Return "All"
    End Function

    ''' <summary>
    ''' Only BBT and BBB tell toss-ups from bonuses. Any other organization gets "All", and a tubo
    ''' value not listed under BBT/BBB gives an empty string.
    ''' </summary>
    Public Function QuesTuboTitle(ByVal Tubo As EnumQuesTubo) As String
        Dim Txt As String = String.Empty
        Select Case ModInfo.Orgcodex
            Case EnumOrgcodex.BBT, EnumOrgcodex.BBB
                Select Case Tubo
                    Case EnumQuesTubo.Tossup : Txt = "Toss-up"
                    Case EnumQuesTubo.Bonus : Txt = "Bonus"
                End Select
            Case Else
                Txt = "All"
        End Select
        Return Txt
    End Function

    ''' <summary>
    ''' ORs a "QuesKind=" condition for each kind that QuesKinds returns for this organization and
    ''' tubo. The result is wrapped in parentheses so it keeps its meaning when ANDed with other
    ''' conditions.
    ''' </summary>
    Public Function QuesTuboSql(ByVal Tubo As EnumQuesTubo) As String
        Dim Tmp As String = String.Empty

        For Each Kind As EnumQuesKindBBX In QuesKinds(ModInfo.Orgcodex, Tubo)
            Tmp = SqlOr(Tmp, "QuesKind=" & CInt(Kind))
        Next
        Return "(" & Tmp & ")"
    End Function

    ''' <summary>
    ''' The same integer means a different kind in each organization, so the enum used to read Kind
    ''' depends on ModInfo.Orgcodex. An organization not listed here gets an empty string.
    ''' </summary>
    Public Function QuesKindTitle(ByVal Kind As Integer) As String
        Dim Txt As String = String.Empty
        Select Case ModInfo.Orgcodex
            Case EnumOrgcodex.BBT, EnumOrgcodex.BBB
                Select Case Kind
                    Case EnumQuesKindBBX.All : Txt = "All"
                    Case EnumQuesKindBBX.Jeopardy_style : Txt = "Jeopardy-style"
                    Case EnumQuesKindBBX.Context : Txt = "Context"
                    Case EnumQuesKindBBX.MemoryVerse : Txt = "Memory Verse"
                    Case EnumQuesKindBBX.Category : Txt = ColNameQuesCategory
                    Case EnumQuesKindBBX.Concordance : Txt = "Concordance"
                    Case EnumQuesKindBBX.ChapterID : Txt = "Chapter ID"
                    Case EnumQuesKindBBX.Theme : Txt = "Theme"
                End Select

            Case EnumOrgcodex.AG, EnumOrgcodex.PH
                Select Case Kind
                    Case EnumQuesKindAG.Basic : Txt = "Basic"
                    Case EnumQuesKindAG.Quotation : Txt = "Quotation"
                    Case EnumQuesKindAG.QuotationCompletion : Txt = "Quotation Completion"
                    Case EnumQuesKindAG.Essence : Txt = "Essence"
                    Case EnumQuesKindAG.EssenceCompletion : Txt = "Essence Completion"
                End Select

            Case EnumOrgcodex.UPCJR, EnumOrgcodex.UPCSR
                Select Case Kind
                    Case EnumQuesKindUPC.Direct : Txt = "Direct"
                    Case EnumQuesKindUPC.Quotation : Txt = "Quotation"
                    Case EnumQuesKindUPC.QuotationCompletion : Txt = "Quotation Completion"
                    Case EnumQuesKindUPC.TwoPart : Txt = "2-Part"
                    Case EnumQuesKindUPC.N_MultiplePart : Txt = "3+Parts"
                    Case EnumQuesKindUPC.LocateThisVerse : Txt = "Locate this Verse"
                End Select

            Case EnumOrgcodex.AACS
                Dim Enum1 As EnumQuesKindAACS = CType(Kind, EnumQuesKindAACS)
                Select Case Kind
                    Case EnumQuesKindAACS.QuoteKeyword : Txt = "Quote (Keyword)"
                    Case EnumQuesKindAACS.QuoteReference : Txt = "Quote (Reference)"
                    ' Values without a fixed title take their title from the enum member name: the
                    ' first two characters are dropped and underscores become spaces.
                    Case Else : Txt = Enum1.ToString.Substring(2).Replace("_", " ")
                End Select

            Case EnumOrgcodex.FM
                Dim Enum1 As EnumQuesKindFM = CType(Kind, EnumQuesKindFM)
                Select Case Kind
                    Case EnumQuesKindFM.QuoteReference : Txt = "Quote/Reference"
                    Case Else : Txt = Enum1.ToString.Substring(2).Replace("_", " ")
                End Select

            Case EnumOrgcodex.BQF
                Dim Enum1 As EnumQuesKindBQF = CType(Kind, EnumQuesKindBQF)
                Select Case Enum1
                    Case EnumQuesKindBQF.O_Who : Txt = "Who/Whom/Whose"
                    ' Under BQF the name keeps its underscores; only the two-character prefix is
                    ' dropped.
                    Case Else : Txt = Enum1.ToString.Substring(2)
                End Select

            Case EnumOrgcodex.CMA
                Txt = CType(Kind, EnumQuesKindCMA).ToString.Substring(2).Replace("_", " ")

            Case EnumOrgcodex.NAZ
                Dim Enum1 As EnumQuesKindNZ = CType(Kind, EnumQuesKindNZ)
                Select Case Kind
                    Case EnumQuesKindNZ.FinishVerse : Txt = "Finish Verse"
                    Case EnumQuesKindNZ.FinishVerseRef : Txt = "Finish Verse/Ref."
                    Case EnumQuesKindNZ.BookChapter : Txt = "Book/chapter"
                    Case Else : Txt = Enum1.ToString.Substring(2).Replace("_", " ")
                End Select

        End Select

        Return Txt
    End Function

    ''' <summary>
    ''' Only BBT and BBB have category titles; other organizations get an empty string. A category
    ''' of -1 falls back to the kind title. Singular picks singular wording, and Formal = False
    ''' lowercases the result.
    ''' </summary>
    Public Function QuesCategoryTitle(
     ByVal TempOrgcodex As EnumOrgcodex,
     ByVal Kind As Integer, ByVal Category As Integer, ByVal Formal As Boolean, ByVal Singular As Boolean) _
     As String
        Dim Txt As String = String.Empty
        Select Case TempOrgcodex
            Case EnumOrgcodex.BBT, EnumOrgcodex.BBB
                If Category = -1 Then
                    Txt = QuesKindTitle(Kind)
                Else
                    ' StringPlural receives 1 or 2 to choose between "Word" and "Words".
                    Dim Plural As Integer = 2
                    If Singular Then Plural = 1
                    Select Case CType(Category, EnumQuesCategoryBBX)
                        Case EnumQuesCategoryBBX.None : Txt = "None"
                        Case EnumQuesCategoryBBX.OnceUsed : Txt = "Once Used " & StringPlural(Plural, "Word", "Words")
                        Case EnumQuesCategoryBBX.TwiceUsed : Txt = "Twice Used " & StringPlural(Plural, "Word", "Words")
                        Case EnumQuesCategoryBBX.Verse : Txt = StringPlural(CInt(Math.Abs(Val(Not Singular)) + 1), "Verse", "Verses")
                        Case EnumQuesCategoryBBX.AllWords : Txt = "All Of the words"
                        Case EnumQuesCategoryBBX.WordInChapters : Txt = "Word in Chapters"
                        Case EnumQuesCategoryBBX.PhraseInChapters : Txt = "Phrase in Chapters"
                        Case EnumQuesCategoryBBX.PutTogether : Txt = "Put Words Together"
                        Case EnumQuesCategoryBBX.PutTogetherCommonPhrase : Txt = "Common Phrase"
                        Case EnumQuesCategoryBBX.PutTogetherNonsensePhrase : Txt = "Nonsense Phrase"

                        Case EnumQuesCategoryBBX.BeginWith, EnumQuesCategoryBBX.EndWith, EnumQuesCategoryBBX.Contain
                            Select Case Category
                                ' Singular uses the third-person verb: "Begins With" against
                                ' "Begin With".
                                Case EnumQuesCategoryBBX.BeginWith : If Singular Then Txt = "Begins With" Else Txt = "Begin With"
                                Case EnumQuesCategoryBBX.EndWith : If Singular Then Txt = "Ends With" Else Txt = "End With"
                                Case EnumQuesCategoryBBX.Contain : If Singular Then Txt = "Contains" Else Txt = "Contain"
                            End Select


                        Case EnumQuesCategoryBBX.BackToBack : Txt = ListidTitle(EnumListid.BackToBacks, True)
                        ' Singular forms are fixed text, while plural forms come from the list
                        ' title.
                        Case EnumQuesCategoryBBX.People : If Singular Then Txt = "person" Else Txt = ListidTitle(EnumListid.ProperPeople, True)
                        Case EnumQuesCategoryBBX.Nationalities : If Singular Then Txt = "proper named group" Else Txt = ListidTitle(EnumListid.ProperGroups, True)

                        Case EnumQuesCategoryBBX.WordWithinWord
                            If Formal Then
                                Txt = "Word Within Word"
                            Else
                                If Singular Then Txt = "a word Within a word" Else Txt = "words within words"
                            End If

                        Case EnumQuesCategoryBBX.WordsOneLetterDifferent : Txt = "Words That Differ By One Letter"
                        Case EnumQuesCategoryBBX.Acrostic : Txt = "Acrostic"
                        Case EnumQuesCategoryBBX.AcrosticFinal : Txt = "Acrostic Final Answer"
                        Case EnumQuesCategoryBBX.Abc : Txt = "A-B-C"
                        Case EnumQuesCategoryBBX.ChainLink : Txt = "Chain Link"
                        Case EnumQuesCategoryBBX.WordLadder : Txt = "Word Ladder"
                        Case EnumQuesCategoryBBX.BuildA : Txt = "Build A"


                        ' Other categories map to a list id. For the singular form, the last
                        ' character of the plural list title is dropped, e.g. a title "Names"
                        ' would give "Name".
                        Case Else
                            Dim Listid As EnumListid = QuesCategoryListid(-1, Category)
                            If Singular Then
                                Txt = ListidTitle(Listid, True).Substring(0, ListidTitle(Listid, True).Length - 1)
                            Else
                                Txt = ListidTitle(Listid, True)
                            End If
                    End Select
                    ' Lowercasing applies to every title chosen above, fixed text included.
                    If Not Formal Then Txt = Txt.ToLower()
                End If
        End Select
        Return Txt
    End Function

    ''' <summary>
    ''' BBT/BBB: (index + 1) * 5 + 15, so 0, 1 and 2 give 20, 25 and 30. AG, PH and UPC: (index + 1)
    ''' * 10, giving 10, 20 and 30. Other organizations give 0.
    ''' </summary>
    Public Function QuesPointsValue(ByVal Points As Integer) As Integer
        Dim Pts As Integer
        Select Case ModInfo.Orgcodex
            Case EnumOrgcodex.BBT, EnumOrgcodex.BBB
                Pts = (Points + 1) * 5 + 15
            Case EnumOrgcodex.AG, EnumOrgcodex.PH, EnumOrgcodex.UPCJR, EnumOrgcodex.UPCSR
                Pts = (Points + 1) * QuesJeopardyBonusMax
        End Select
        Return Pts
    End Function

    ''' <summary>
    ''' BBT/BBB always return "N points" whatever ShowAmount is. AG/PH/UPC return "10 Points" when
    ''' ShowAmount is set and just " Points", with its leading space, when it is not.
    ''' </summary>
    Public Function QuesPointsTitle(ByVal Points As Integer, ByVal ShowAmount As Boolean) As String
        Dim Txt As String = String.Empty
        Dim Before As String = String.Empty
        Dim After As String = String.Empty
        Dim PointsStr As String = QuesPointsValue(Points).ToString
        Select Case ModInfo.Orgcodex
            Case EnumOrgcodex.BBT, EnumOrgcodex.BBB
                Txt = PointsStr & " points"
            Case EnumOrgcodex.AG, EnumOrgcodex.PH, EnumOrgcodex.UPCJR, EnumOrgcodex.UPCSR
                Before = PointsStr
                Txt = " Points"
        End Select
        If ShowAmount Then Txt = (Before & Txt & After).Trim()
        Return Txt
    End Function

    ''' <summary>
    ''' Returns how many point levels the current organization's points enum defines, or 0 for
    ''' organizations not listed.
    ''' </summary>
    Public Function QuesPointsLength(ByVal Orgodex As EnumOrgcodex)
        Dim Length As Integer
        Select Case ModInfo.Orgcodex
            Case EnumOrgcodex.BBT, EnumOrgcodex.BBB
                Length = [Enum].GetValues(GetType(EnumQuesPointsBBX)).Length
            Case EnumOrgcodex.AG, EnumOrgcodex.PH, EnumOrgcodex.UPCJR, EnumOrgcodex.UPCSR
                Length = [Enum].GetValues(GetType(EnumQuesPointsAG)).Length
        End Select
        Return Length
    End Function

    ''' <summary>
    ''' Tallies how many questions have each Points index and shows the tally in a message box, one
    ''' line per EnumQuesPointsAG member. Points must be 0 to 2 to fit the Counts array.
    ''' </summary>
    Public Sub QuesPointsCountAG(ByVal Qds() As StructQuesQd)
        Dim Counts(2) As Integer
        For I As Integer = 0 To Qds.GetUpperBound(0)
            Counts(Qds(I).Points) += 1
        Next
        Dim Txt As String = String.Empty
        For Each Pts As EnumQuesPointsAG In [Enum].GetValues(GetType(EnumQuesPointsAG))
            Txt &= Pts.ToString & ": " & Counts(CInt(Pts)) & vbCrLf
        Next
        MessageBox.Show(Txt)
    End Sub

    ''' <summary>
    ''' Works on a sorted copy, so the caller's array keeps its order. Questions are taken in the
    ''' order IComparerSortQuesQd gives for EnumSortOrder.Length. The first 40% get index 0, the
    ''' next 45% get index 1 and the rest get index 2. Each result is marked SaveMe, and the
    ''' distribution is then shown.
    ''' </summary>
    Public Function QuesPointsCalcAG_ByPercentage(ByVal Qds() As StructQuesQd) As StructQuesQd()
        Dim Qds2() As StructQuesQd = Nothing
        Dim Quds(Qds.GetUpperBound(0)) As StructQuesQd
        Qds.CopyTo(Quds, 0)
        Array.Sort(Quds, New IComparerSortQuesQd(EnumSortOrder.Length))

        ReDim Qds2(Quds.GetUpperBound(0))
        ' Group sizes are rounded with CInt. For 100 questions they are 40, 45 and 9999, so items
        ' 0-39 get 0, items 40-84 get 1 and items 85-99 get 2. The 9999 keeps the last group open
        ' for lists shorter than that.
        Dim Percentages() As Integer = {CInt(0.4 * Quds.Length), CInt(0.45 * Quds.Length), 9999}
        Dim Counts(Percentages.GetUpperBound(0)) As Integer
        Dim Pts As Integer

        For I As Integer = 0 To Quds.Length - 1
            ' The header's points text is rebuilt from the old index in lowercase "N points" form.
            ' Only that exact text is replaced, e.g. "10 points" becomes "20 points" when index 0
            ' moves to 1.
            Dim OldTitle As String = ((Quds(I).Points + 1) * QuesJeopardyBonusMax).ToString & " points"

            Dim NewTitle As String = ((Pts + 1) * QuesJeopardyBonusMax).ToString & " points"

            Qds2(I) = Quds(I)
            Qds2(I).Points = Pts
            Qds2(I).Header = Qds2(I).Header.Replace(OldTitle, NewTitle)

            Qds2(I).SaveMe = True
            Counts(Pts) += 1
            ' A group closes only when its count equals its quota, so a quota of 0 (one question:
            ' CInt(0.4) = 0) never closes and everything stays at index 0.
            If Counts(Pts) = Percentages(Pts) Then Pts += 1
        Next

        QuesPointsCountAG(Qds2)

        Return Qds2
    End Function

    ''' <summary>
    ''' Bracketed text is passed through BracketsDelete before the words are counted. AG: up to 9
    ''' words gives 0, 10-20 gives 1, more gives 2. PH: up to 4 gives 0, 5-15 gives 1, more gives 2.
    ''' For example, 18 words gives 1 under AG and 2 under PH. Other organizations always give 0.
    ''' </summary>
    Public Function QuesPointsCalcAG_ByWords(ByVal Arg As String) As Integer
        Dim Points As Integer
        Arg = BracketsDelete("[]", Arg)
        Dim Words As Integer = StringWordCount(Arg)

        Select Case ModInfo.Orgcodex
            Case EnumOrgcodex.AG
                Select Case Words
                    Case Is <= 9 : Points = 0
                    Case Is <= 20 : Points = 1
                    Case Else : Points = 2
                End Select

            Case EnumOrgcodex.PH
                Select Case Words
                    Case Is <= 4 : Points = 0
                    Case Is <= 15 : Points = 1
                    Case Else : Points = 2
                End Select
        End Select
        Return Points
    End Function

    ''' <summary>
    ''' Returns the header text that QuesSellistMods searches for with SqlLike. Modifiers not
    ''' listed, such as the BBX ones, get an empty string.
    ''' </summary>
    Public Function QuesModdTag(ByVal Modd As EnumQuesModd) As String
        Dim Txt As String = String.Empty
        Select Case Modd
            Case EnumQuesModd.AG_Statement : Txt = "STATEMENT"
            Case EnumQuesModd.AG_Scripture : Txt = "SCRIPTURE TEXT"
            Case EnumQuesModd.AG_ChapterAnalysis : Txt = "CHAPTER ANALYSIS"
            Case EnumQuesModd.AG_Application : Txt = "APPLICATION"
            Case EnumQuesModd.AG_MultiQ : Txt = "-PART QUESTION"
            Case EnumQuesModd.AG_MultiA : Txt = "-PART ANSWER"
            Case EnumQuesModd.AG_Complete : Txt = "COMPLETE"
            Case EnumQuesModd.UPCI_CrossReference : Txt = "CROSS REFERENCE"
            Case EnumQuesModd.FM_M : Txt = "-PT"
            Case EnumQuesModd.FM_S : Txt = "STATEMENT"

        End Select
        Return Txt
    End Function

    ''' <summary>
    ''' Display titles for the list's Title column; modifiers not listed get an empty string.
    ''' </summary>
    Public Function QuesModdDescrip(ByVal Modd As EnumQuesModd) As String
        Dim Txt As String = String.Empty
        Select Case Modd
            Case EnumQuesModd.BBX_2Part : Txt = "2 Part"
            Case EnumQuesModd.BBX_2Answer : Txt = "2 Answer"
            Case EnumQuesModd.BBX_3Answer : Txt = "3 Answer"
            Case EnumQuesModd.BBX_Quotation : Txt = "Quotation"
            Case EnumQuesModd.AG_Statement : Txt = "Statement"
            Case EnumQuesModd.AG_Scripture : Txt = "Scripture Text"
            Case EnumQuesModd.AG_ChapterAnalysis : Txt = "Chapter Analysis"
            Case EnumQuesModd.AG_Application : Txt = "Application"
            Case EnumQuesModd.AG_MultiQ : Txt = "Multi-Part Q"
            Case EnumQuesModd.AG_MultiA : Txt = "Multi-Part A"
            Case EnumQuesModd.AG_Complete : Txt = "Complete Answer"
            Case EnumQuesModd.UPCI_CrossReference : Txt = "Cross Reference"
            Case EnumQuesModd.FM_M : Txt = "Multiple"
            Case EnumQuesModd.FM_S : Txt = "Statement/Question"

        End Select
        Return Txt
    End Function

    ''' <summary>
    ''' Builds "TuboBBX_" plus the tubo name plus the png extension from ExtWithDot. Blank inserts
    ''' "_Blank" before each dot, so with ".png" the Tossup image becomes
    ''' "TuboBBX_Tossup_Blank.png".
    ''' </summary>
    Public Function QuesImageTubo(ByVal Tubo As EnumQuesTubo, ByVal Blank As Boolean) As String
        Dim Image As String = "TuboBBX_" & Tubo.ToString & ExtWithDot(EnumExt.png)
        If Blank Then Image = Image.Replace(".", "_Blank.")
        Return Image
    End Function

    ''' <summary>
    ''' Same naming scheme with a "PartsBBX_" prefix and no blank form.
    ''' </summary>
    Public Function QuesImageParts(ByVal Parts As EnumQuesParts) As String
        Dim Image As String = "PartsBBX_" & Parts.ToString & ExtWithDot(EnumExt.png)
        Return Image
    End Function

End Module
