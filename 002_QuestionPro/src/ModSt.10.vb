' Maps list-category identifiers to and from short text codes and enum names, chooses which
' categories apply to each organisation code, and supports hover hints over tagged regions of
' text. HtagGraXy and HtagRtxFind return the indices of tags under a point or caret position,
' HtagPop joins those tags into one block of text, and HtagShow shows that text in a styled
' tooltip. ListidGetCode is the single code table: ListidFromCode searches it, and
' ListidsGetFromCodes and ListidCodesGetFromListids use it to convert "~"-delimited code strings
' to lists and back. ListidsForOrgcodex builds its result from per-organisation category groups
' chosen by the Include flags.
Imports System.Collections.Generic
Imports System.Data.SQLite
Imports System.Diagnostics
Imports System.Windows.Forms
Imports QuestionPro.ModCommon
Imports QuestionPro.ModDb
Imports QuestionPro.ModRtz
Imports QuestionPro.ModSettings
Imports QuestionPro.ModUtl

Partial Module ModSt

    ''' <summary>
    ''' Replaces every "¤" marker in the box with the image returned by ImageListGetImage, by
    ''' pasting it over each marker. The clipboard is cleared before and after, so anything the user
    ''' had copied is lost.
    ''' </summary>
    Public Sub RtxImageReplace(Rtx As RichTextBox)
        Dim ReadOnlyWas As Boolean
        Dim Pos As Integer

        ' Boxes without a marker return at once, leaving the clipboard and the ReadOnly state
        ' untouched.
        If Rtx.Text.Contains("¤") Then
            Clipboard.Clear()
            Clipboard.SetImage(ImageListGetImage(My.Forms.FrmBitmaps.Iml16x16, RangeFilterImageKey(ModInfo.Orgcodex, EnumRangeFilter.Memory, EnumRangeFilter.None)))

            ' ReadOnly is lifted so Paste can change the text, and the saved value is put back
            ' after the loop.
            ReadOnlyWas = Rtx.ReadOnly
            Rtx.ReadOnly = False

            Do
                ' Pos starts at zero, and each search begins where the last replacement ended.
                ' Find returns -1 once no marker is left.
                Pos = Rtx.Find("¤", Pos, RichTextBoxFinds.None)
                If Pos = -1 Then Exit Do
                Rtx.SelectionStart = Pos
                Rtx.SelectionLength = 1
                Rtx.Paste()
                ' The pasted image takes the single character position of the marker it replaced,
                ' so the next search starts one position later. For markers at 3 and 9, the first
                ' paste leaves Pos at 4 and the next Find returns 9.
                Pos += 1
            Loop

            ' Moves the caret back to the start before RtxLock runs, so the box does not stay
            ' scrolled to the last replaced marker.
            Rtx.SelectionStart = 0
            Rtx.ReadOnly = ReadOnlyWas
            RtxLock(Rtx, False, True)
            Clipboard.Clear()
        End If
    End Sub

    ''' <summary>
    ''' Builds hint text from the tags whose indices are in Htagx, with one StringAddDelim call per
    ''' index so entries are separated by line breaks. Returns an empty string when Htagx is
    ''' Nothing, which is what HtagGraXy and HtagRtxFind return when nothing matches.
    ''' </summary>
    Public Function HtagPop(Htags() As StructHtag, Htagx() As Integer) As String
        Dim S As String = ""

        If Htagx IsNot Nothing Then
            For Each I As Integer In Htagx
                StringAddDelim(S, vbCrLf)
                ' A tag with a Listid above zero shows its list title, indented eight spaces, and
                ' its Text is then ignored. Only tags without a Listid show their Text.
                Select Case True
                    Case Htags(I).Listid > 0
                        S = S & "        " & ListidTitle(CType(Htags(I).Listid, EnumListid), True)
                    Case Htags(I).Text <> ""
                        S &= Htags(I).Text
                End Select
            Next
        End If

        Return S
    End Function

    ''' <summary>
    ''' Shows Text in a custom balloon tooltip on Cnt. Each call replaces the caller's ToolTip
    ''' through ByRef, so the caller must keep passing the same variable.
    ''' </summary>
    Public Sub HtagShow(ByRef ttp As ToolTip, Cnt As Object, Code As EnumHtagCode, Text As String)
        If ttp Is Nothing Then Exit Sub
        If ttp.Active Then
            ' The text is kept in Tag, so repeated calls with the same text, such as on every
            ' mouse move over one tag, leave the visible tip alone instead of rebuilding it.
            If Text = ttp.Tag Then Exit Sub
        End If

        ' The old tooltip is always disposed. When Text is empty, no new one is created, and this
        ' is how the hint is hidden.
        ttp.Active = False
        ttp.Dispose()

        Dim BackColor As Color, ForeColor As Color

        If Text <> "" Then
            ttp = New ToolTip
            ttp.Tag = Text
            ttp.ToolTipIcon = ToolTipIcon.None

            ' Only List and Keyword codes set colours and attach the tip to the control. For any
            ' other code SetToolTip is not called, and both colours keep their default Color
            ' value.
            Select Case Code
                Case EnumHtagCode.List
                    ttp.ToolTipTitle = "CATEGORY:"
                    ttp.SetToolTip(Cnt, Text)
                    ForeColor = Color.White
                    BackColor = Color.Firebrick
                Case EnumHtagCode.Keyword
                    ttp.SetToolTip(Cnt, Text)
                    ForeColor = Color.White
                    BackColor = SettingsColors(0, EnumSettingsColors.Used2).Color
            End Select

            ttp.Active = True
            ' The tip shows at once and hides after 3000 ms, and ShowAlways lets it appear even
            ' when the form is not active.
            ttp.AutoPopDelay = 3000
            ttp.InitialDelay = 0
            ttp.ReshowDelay = 0
            ttp.ShowAlways = True

            Dim Tip As New CustomTip
            Tip.CustomBalloon(ttp, ForeColor, BackColor, 0)
        End If
    End Sub

    ''' <summary>
    ''' Hit-tests a point against the tag rectangles and returns the indices, in array order, of
    ''' tags with the given code that contain it. Returns Nothing, not an empty array, when there
    ''' are no tags or no hits.
    ''' </summary>
    Public Function HtagGraXy(ByRef Htags() As StructHtag, HtagCode As Integer, X As Long, Y As Long) As Integer()
        Dim Found() As Integer = Nothing
        Dim Count As Integer

        If Htags IsNot Nothing Then
            For I As Integer = 0 To Htags.GetUpperBound(0)
                ' Both corners are inclusive. A tag with X1=10, X2=20, Y1=5, Y2=15 matches the
                ' point (20,15) but not (21,15).
                If X >= Htags(I).X1 And Y >= Htags(I).Y1 Then
                    If X <= Htags(I).X2 And Y <= Htags(I).Y2 Then
                        If Htags(I).Code = HtagCode Then
                            ' The array grows by one element for each hit. Count is the next free
                            ' slot, and the array ends up exactly Count elements long.
                            ReDim Preserve Found(Count)
                            Found(Count) = I
                            Count += 1
                        End If
                    End If
                End If
            Next
        End If

        Return Found
    End Function

    ''' <summary>
    ''' The text-position version of HtagGraXy. It returns the indices of tags with the given code
    ''' whose character range contains Selstart, or Nothing when none do.
    ''' </summary>
    Public Function HtagRtxFind(Rtx As RichTextBox, Selstart As Long, Htags() As StructHtag, HtagCode As Integer) As Integer()
        Dim Found() As Integer = Nothing
        Dim Count As Integer

        If Htags IsNot Nothing Then
            For I As Integer = 0 To Htags.GetUpperBound(0)
                ' The range runs from Selstart to Selstart+Sellength-1 inclusive. A tag at 10 with
                ' length 4 covers 10 to 13, so a caret at 14 misses it. A tag with length 0 never
                ' matches.
                If Selstart >= Htags(I).Selstart And Selstart <= Htags(I).Selstart + Htags(I).Sellength - 1 Then
                    If Htags(I).Code = HtagCode Then
                        ReDim Preserve Found(Count)
                        Found(Count) = I
                        Count += 1
                    End If
                End If
            Next
        End If

        Return Found
    End Function

    ''' <summary>
    ''' Gives the short code stored for each category. Codes must stay distinct because
    ''' ListidFromCode returns the first match. Enum values with no Case here return Nothing.
    ''' </summary>
    Public Function ListidGetCode(Listid As EnumListid) As String
        Select Case Listid
            Case EnumListid.None : ListidGetCode = ""
            ' Keywords and Keywords1Heading share "KEY". Reading "KEY" back therefore gives
            ' whichever of the two Enum.GetValues lists first, which is the one with the lower
            ' value.
            Case EnumListid.Keywords, EnumListid.Keywords1Heading : ListidGetCode = "KEY"
            Case EnumListid.Keywords1 : ListidGetCode = "1X"
            Case EnumListid.Keywords2 : ListidGetCode = "2X"
            Case EnumListid.Keywords3 : ListidGetCode = "3X"
            Case EnumListid.Keywords4 : ListidGetCode = "4X"
            Case EnumListid.WordPhrase2 : ListidGetCode = "PHRASE2"
            Case EnumListid.WordPhrase3 : ListidGetCode = "PHRASE3"
            Case EnumListid.Uniques : ListidGetCode = "UNIQ"
            Case EnumListid.Pairs : ListidGetCode = "PAIR"
            Case EnumListid.Phrases : ListidGetCode = "PHRASE"
            Case EnumListid.BackToBacks : ListidGetCode = "BTBKEY"          '   12.18.18
            Case EnumListid.AndOrPairs : ListidGetCode = "ANDOR"
            Case EnumListid.WordWithinWord : ListidGetCode = "WIW"
            Case EnumListid.WordsOneLetterDifferent : ListidGetCode = "W1LD"
            Case EnumListid.Anagrams : ListidGetCode = "ANAG"
            Case EnumListid.DropLetter : ListidGetCode = "DROPA"
            Case EnumListid.AddLetter : ListidGetCode = "ADDA"
            Case EnumListid.Parentheticals : ListidGetCode = "PAREN"
            Case EnumListid.Exclamations : ListidGetCode = "EXCL"
            Case EnumListid.Questions : ListidGetCode = "QUES"
            Case EnumListid.OldTestaments : ListidGetCode = "OLDTEST"
            Case EnumListid.Details : ListidGetCode = "DETAILS"
            Case EnumListid.Sections : ListidGetCode = "SECS"
            Case EnumListid.NumbersAll : ListidGetCode = "NUMALL"
            Case EnumListid.Numbers : ListidGetCode = "NUM"
            Case EnumListid.Ordinals : ListidGetCode = "ORD"
            Case EnumListid.Alliterations : ListidGetCode = "ALLIT"
            Case EnumListid.Possessives : ListidGetCode = "POSS"
            Case EnumListid.Propers : ListidGetCode = "PROPERS"
            Case EnumListid.ProperPeople : ListidGetCode = "PEOPLE"
            Case EnumListid.ProperPlaces : ListidGetCode = "PLACES"
            Case EnumListid.ProperGroups : ListidGetCode = "NATS"           '   12.18.18
            Case EnumListid.Divine : ListidGetCode = "DIVINE"           '   12.18.18
            Case EnumListid.BodyParts : ListidGetCode = "BODY"           '   12.18.18
            Case EnumListid.Animals : ListidGetCode = "ANIM"
            Case EnumListid.Foods : ListidGetCode = "FOOD"
            Case EnumListid.Colors : ListidGetCode = "COLOR"
            Case EnumListid.PutTogether : ListidGetCode = "WPUT"
            Case EnumListid.PutTogetherCommonPhrase : ListidGetCode = "WPUTC"
            Case EnumListid.PutTogetherNonsensePhrase : ListidGetCode = "WPUTN"
            Case EnumListid.BeginWith : ListidGetCode = "WBEG"
            Case EnumListid.EndWith : ListidGetCode = "WEND"
            Case EnumListid.Contain : ListidGetCode = "WCON"
            Case EnumListid.Acrostic : ListidGetCode = "ACROST"
            Case EnumListid.AcrosticFinal : ListidGetCode = "ACROSF"
            Case EnumListid.Abc : ListidGetCode = "ABC"
            Case EnumListid.ChainLink : ListidGetCode = "CHAIN"
            Case EnumListid.WordLadder : ListidGetCode = "LADDER"
            Case EnumListid.Verse : ListidGetCode = "VERSE"
            Case EnumListid.MemoryDots : ListidGetCode = "MEM"
            Case EnumListid.Concordance : ListidGetCode = "CONCORD"
            Case EnumListid.KeywordsChapter : ListidGetCode = "KEYCHAP"     '   12.18.18
        End Select

    End Function

    ''' <summary>
    ''' Reverse lookup by linear search over every enum value through ListidGetCode. An unknown code
    ''' gives None.
    ''' </summary>
    Public Function ListidFromCode(Code As String) As EnumListid
        Dim L As EnumListid = EnumListid.None

        For Each E As EnumListid In [Enum].GetValues(GetType(EnumListid))
            If ListidGetCode(E) = Code Then
                L = E
                Exit For
            End If
        Next

        Return L
    End Function

    ''' <summary>
    ''' Parses a code string such as "~1X~NUM~" into [Keywords1, Numbers], the inverse of
    ''' ListidCodesGetFromListids. Splitting with RemoveEmptyEntries drops the empty pieces made by
    ''' the leading and trailing "~".
    ''' </summary>
    Public Function ListidsGetFromCodes(ListidCodes As String) As List(Of EnumListid)
        Dim L As New List(Of EnumListid)

        If ListidCodes <> "" Then

            Dim Items() = ListidCodes.Split(New [String]() {"~"}, StringSplitOptions.RemoveEmptyEntries)

            For Each Item In Items
                Dim Listid As EnumListid = ListidFromCode(Item)
                ' The enum value is tested as a number, so unknown codes, which give None from
                ' ListidFromCode, are skipped along with any other value equal to zero.
                If Listid Then L.Add(Listid)
            Next
        End If

        Return L

    End Function

    ''' <summary>
    ''' Wraps each code in "~" delimiters, so [Keywords1, Numbers] becomes "~1X~NUM~", and an empty
    ''' list gives "~". Every code is both preceded and followed by "~", so a search for "~NUM~"
    ''' cannot match inside "~NUMALL~".
    ''' </summary>
    Public Function ListidCodesGetFromListids(Listids As List(Of EnumListid)) As String
        Dim Code As String = "~"
        For Each Listid In Listids
            Code &= ListidGetCode(Listid) & "~"
        Next

        Return Code
    End Function

    ''' <summary>
    ''' Converts an enum member name to its value and returns None when no name matches. The
    ''' comparison is case-sensitive.
    ''' </summary>
    Public Function ListidFromString(Arg As String) As EnumListid

        Dim Listid As EnumListid = EnumListid.None
        Select Case Arg

            '   CORRECTIONS 1.23.2018
            '   names of selected listids
            Case "ProperPeopleMen",
                "ProperPeopleWomen",
                 "Falsegods"

                Return EnumListid.ProperPeople

        End Select


        For Each E As EnumListid In [Enum].GetValues(GetType(EnumListid))
            If Arg = E.ToString Then
                Listid = E
                Exit For
            End If
        Next

        Return Listid
    End Function

    ''' <summary>
    ''' Membership test. Contains throws if ListIds is Nothing.
    ''' </summary>
    Public Function ListidIn(ListIds As List(Of EnumListid), Target As EnumListid) As Boolean
        Return (ListIds.Contains(Target))
    End Function

    ''' <summary>
    ''' Returns the categories that apply to an organisation code. Each organisation first fills
    ''' separate groups, then the groups whose Include flag is set are joined in this fixed order:
    ''' phrases, keywords, semis, manuals, two-word, sentences, hidden. The result can be empty.
    ''' </summary>
    Public Function ListidsForOrgcodex(Orgcodex As EnumOrgcodex, _
                                            IncludePhrases As Boolean, _
                                            IncludeKeywordsAll As Boolean, _
                                            IncludeKeywordsDetail As Boolean, _
                                            IncludeSemis As Boolean, _
                                            IncludeManuals As Boolean, _
                                            IncludeTwoWords As Boolean, _
                                            IncludeSentences As Boolean, _
                                            IncludeHidden As Boolean) _
                                                                    As List(Of EnumListid)

        '   Id pairs (<2 words), phrases (3 words), backtobacks, andorpairs
        Dim ListidsPhrases As New List(Of EnumListid)
        ' Never filled. IncludeKeywordsAll works through the Keywords entry in
        ' ListidsKeywordsDetail instead.
        Dim ListidsKeywordsAll As New List(Of EnumListid)       '   rare!
        Dim ListidsKeywordsDetail As New List(Of EnumListid)
        Dim ListidsSemis As New List(Of EnumListid)
        Dim ListidsManuals As New List(Of EnumListid)
        Dim ListidsTwoWords As New List(Of EnumListid)
        Dim ListidsSentences As New List(Of EnumListid)         '   whole sentences
        Dim ListidsHidden As New List(Of EnumListid)
        Dim Listids As New List(Of EnumListid)

        Select Case Orgcodex
            Case EnumOrgcodex.BBT
                '   exclamations do not work well -- answer is both part of question and part of exclamation.
                ListidsPhrases.Add(EnumListid.Phrases)
                ListidsKeywordsDetail.Add(EnumListid.Keywords)        '   admin Keywords1 are "Keywords1" not Keywords
                ListidsKeywordsDetail.Add(EnumListid.Keywords1)
                ListidsKeywordsDetail.Add(EnumListid.Keywords2)
                ' Outside admin mode this organisation offers only the first two keyword levels.
                If AdminMode Then       '   mar.22
                    ListidsKeywordsDetail.Add(EnumListid.Keywords3)
                    ListidsKeywordsDetail.Add(EnumListid.Keywords4)
                End If

                ListidsSemis.Add(EnumListid.BackToBacks)                'BTBKEY
                ListidsSemis.Add(EnumListid.Alliterations)      '   ALLIT
                ListidsSemis.Add(EnumListid.Possessives)        '   POSS
                ListidsSemis.Add(EnumListid.Numbers)            '   NUM
                ListidsSemis.Add(EnumListid.AndOrPairs)         '   ANDOR

                ListidsManuals.Add(EnumListid.ProperPeople)
                ListidsManuals.Add(EnumListid.ProperPlaces)
                ListidsManuals.Add(EnumListid.ProperGroups)
                ListidsManuals.Add(EnumListid.BodyParts)        '   BODY
                ListidsManuals.Add(EnumListid.Animals)          '   ANIM
                ListidsManuals.Add(EnumListid.Foods)            '   FOOD
                ListidsManuals.Add(EnumListid.Colors)           '   COLOR

                ListidsTwoWords.Add(EnumListid.WordWithinWord)          '   WIW
                ListidsTwoWords.Add(EnumListid.WordsOneLetterDifferent) '   W1LD
                ListidsTwoWords.Add(EnumListid.Anagrams)                '   ANAG
                ListidsTwoWords.Add(EnumListid.DropLetter)              '   DROPA
                ListidsTwoWords.Add(EnumListid.AddLetter)               '   ADDA

                ListidsSentences.Add(EnumListid.Parentheticals)         ' PAREN

                ' Ordinals go only into the hidden group, so they are returned only when
                ' IncludeHidden is set.
                ListidsHidden.Add(EnumListid.Ordinals)                  'ORD    hide ordinals because confusing with the concept of numbers as key.

            Case EnumOrgcodex.BBB
                ListidsKeywordsDetail.Add(EnumListid.Keywords)    '   emph.m.3
                ListidsKeywordsDetail.Add(EnumListid.Keywords1)

                ListidsSemis.Add(EnumListid.Numbers)            '   NUM
                ListidsSemis.Add(EnumListid.AndOrPairs)         '   ANDOR

                ListidsManuals.Add(EnumListid.ProperPeople)
                ListidsManuals.Add(EnumListid.ProperPlaces)
                ListidsManuals.Add(EnumListid.ProperGroups)
                ListidsManuals.Add(EnumListid.BodyParts)        '   BODY
                ListidsManuals.Add(EnumListid.Animals)          '   ANIM
                ListidsManuals.Add(EnumListid.Foods)            '   FOOD
                ListidsManuals.Add(EnumListid.Colors)           '   COLOR

            Case EnumOrgcodex.AG
                ListidsKeywordsDetail.Add(EnumListid.Keywords)
                ListidsKeywordsDetail.Add(EnumListid.Keywords1)
                ListidsKeywordsDetail.Add(EnumListid.Keywords2) '    2X - lore preceded by classifier is a key word
                ListidsKeywordsDetail.Add(EnumListid.Keywords3) '    3X - very important
                ListidsKeywordsDetail.Add(EnumListid.Keywords4)

                ListidsManuals.Add(EnumListid.ProperPeople)
                ListidsManuals.Add(EnumListid.ProperPlaces)

                ListidsSentences.Add(EnumListid.Parentheticals)
                ListidsSentences.Add(EnumListid.Questions)
                ListidsSentences.Add(EnumListid.Exclamations)
                ListidsSentences.Add(EnumListid.OldTestaments)

            Case EnumOrgcodex.UPCJR
                ' The keyword levels for this organisation depend on the KeywordOccursHiliteLimit
                ' setting. A value of 1 gives only Keywords1, and any other value gives Keywords
                ' through Keywords3.
                Select Case KeywordOccursHiliteLimit
                    Case 1                  '   normal
                        ListidsKeywordsDetail.Add(EnumListid.Keywords1)
                    Case Else               '   should almost never used except for debug
                        ListidsKeywordsDetail.Add(EnumListid.Keywords)
                        ListidsKeywordsDetail.Add(EnumListid.Keywords1)
                        ListidsKeywordsDetail.Add(EnumListid.Keywords2)
                        ListidsKeywordsDetail.Add(EnumListid.Keywords3)
                End Select
                ListidsManuals.Add(EnumListid.ProperPeople)
                ListidsManuals.Add(EnumListid.ProperPlaces)
                ListidsManuals.Add(EnumListid.Animals)
                ListidsSentences.Add(EnumListid.Questions)

            Case EnumOrgcodex.UPCSR
                ListidsKeywordsDetail.Add(EnumListid.Keywords)        '   admin Keywords1 are "Keywords1" not Keywords
                ListidsKeywordsDetail.Add(EnumListid.Keywords1)
                ListidsKeywordsDetail.Add(EnumListid.Keywords2)
                ListidsKeywordsDetail.Add(EnumListid.Keywords3)

                ListidsManuals.Add(EnumListid.ProperPeople)
                ListidsManuals.Add(EnumListid.ProperPlaces)
                ListidsManuals.Add(EnumListid.BodyParts)        '   BODY
                ListidsManuals.Add(EnumListid.Animals)          '   ANIM
                ListidsManuals.Add(EnumListid.Foods)            '   FOOD
                ListidsManuals.Add(EnumListid.Colors)           '   COLOR

                ListidsSentences.Add(EnumListid.Questions)
                ListidsSentences.Add(EnumListid.Exclamations)

            Case EnumOrgcodex.FM
                ListidsPhrases.Add(EnumListid.Uniques)
                ListidsPhrases.Add(EnumListid.Pairs)
                ListidsPhrases.Add(EnumListid.Numbers)

                ListidsKeywordsDetail.Add(EnumListid.Keywords)
                ListidsKeywordsDetail.Add(EnumListid.Keywords1)
                ListidsKeywordsDetail.Add(EnumListid.Keywords2)

                ListidsManuals.Add(EnumListid.ProperPeople)
                ListidsManuals.Add(EnumListid.ProperPlaces)
                ListidsManuals.Add(EnumListid.ProperGroups)

            Case EnumOrgcodex.BQF
                ListidsPhrases.Add(EnumListid.Numbers)

                ListidsKeywordsDetail.Add(EnumListid.Keywords1)

                ListidsManuals.Add(EnumListid.ProperPeople)
                ListidsManuals.Add(EnumListid.ProperPlaces)

            Case EnumOrgcodex.CMA
                ListidsKeywordsDetail.Add(EnumListid.Keywords1)
                ListidsKeywordsDetail.Add(EnumListid.WordPhrase2)
                ListidsKeywordsDetail.Add(EnumListid.WordPhrase3)
                ListidsManuals.Add(EnumListid.ProperPeople)
                ListidsManuals.Add(EnumListid.ProperPlaces)


            ' Non-admin users get the combined Propers and NumbersAll categories. Admin mode adds
            ' the finer categories alongside them, so both kinds are returned together.
            Case EnumOrgcodex.NAZ, EnumOrgcodex.SA

                ListidsKeywordsDetail.Add(EnumListid.Keywords)
                ListidsKeywordsDetail.Add(EnumListid.Keywords1)
                ListidsKeywordsDetail.Add(EnumListid.Keywords2)
                ListidsKeywordsDetail.Add(EnumListid.Keywords3)

                ListidsManuals.Add(EnumListid.Propers)
                If AdminMode Then
                    ListidsManuals.Add(EnumListid.ProperPeople)
                    ListidsManuals.Add(EnumListid.ProperGroups)
                    ListidsManuals.Add(EnumListid.ProperPlaces)
                    ListidsManuals.Add(EnumListid.Divine)
                End If

                ListidsSemis.Add(EnumListid.NumbersAll)
                If AdminMode Then
                    ListidsSemis.Add(EnumListid.Numbers)
                    ListidsSemis.Add(EnumListid.Ordinals)
                End If


            ' Any organisation not listed above gets the basic keyword levels and proper people
            ' and places.
            Case Else

                ListidsKeywordsDetail.Add(EnumListid.Keywords)
                ListidsKeywordsDetail.Add(EnumListid.Keywords1)
                ListidsKeywordsDetail.Add(EnumListid.Keywords2)

                ListidsManuals.Add(EnumListid.ProperPeople)
                ListidsManuals.Add(EnumListid.ProperPlaces)

        End Select

        '   ADD TO LISTIDS
        If IncludePhrases Then
            If ListidsPhrases.Count > 0 Then
                Listids.AddRange(ListidsPhrases)
            End If
        End If

        ' The keyword group serves two flags. Keywords is kept only for IncludeKeywordsAll, and
        ' the numbered levels and WordPhrase2/3 are kept only for IncludeKeywordsDetail. Example:
        ' BBT outside admin mode with only the detail flag set gives Keywords1 then Keywords2.
        If IncludeKeywordsAll Or IncludeKeywordsDetail Then
            If ListidsKeywordsDetail.Count > 0 Then
                For Each L As EnumListid In ListidsKeywordsDetail
                    Dim Include As Boolean = True
                    Select Case True
                        ' An empty Case body keeps Include at True. Only the Case Else branch
                        ' turns it off.
                        Case IncludeKeywordsAll And L = EnumListid.Keywords
                        Case IncludeKeywordsDetail And (L = EnumListid.Keywords1 Or L = EnumListid.Keywords2 Or L = EnumListid.Keywords3 Or L = EnumListid.Keywords4 Or L = EnumListid.WordPhrase2 Or L = EnumListid.WordPhrase3)
                        Case Else
                            Include = False
                    End Select
                    If Include Then Listids.Add(L)
                Next
            End If

        End If

        If IncludeSemis Then
            If ListidsSemis.Count > 0 Then
                Listids.AddRange(ListidsSemis)
            End If
        End If

        If IncludeManuals Then
            If ListidsManuals.Count > 0 Then
                Listids.AddRange(ListidsManuals)
            End If
        End If

        If IncludeTwoWords Then
            If ListidsTwoWords.Count > 0 Then
                Listids.AddRange(ListidsTwoWords)
            End If
        End If

        If IncludeSentences Then
            If ListidsSentences.Count > 0 Then
                Listids.AddRange(ListidsSentences)
            End If
        End If

        ' Hidden categories go last, so callers that show the list in order see them after all the
        ' others.
        If IncludeHidden Then
            If ListidsHidden.Count > 0 Then
                Listids.AddRange(ListidsHidden)
            End If
        End If

        Return Listids
    End Function

End Module
