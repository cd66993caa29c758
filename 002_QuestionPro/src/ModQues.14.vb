Partial Module ModQues

    ''' <summary>
    ''' Jeopardy question kinds: the toss-ups of a game are the segmented kind 1, as
    ''' QuesFormat_BBX lays them out.
    ''' </summary>
    Public Enum QuesKind
        Toss_up_only = EnumQuesKindBBX.Seg
    End Enum

#Region "Map"

    ''' <summary>
    ''' Splits Qd.Question, then Qd.Answer, into paragraphs (lines). A line starting "=&lt;" is a left
    ''' comment and "=" an answer comment; a line starting "--", or any other line of Qd.Answer, an
    ''' answer; other lines are questions, and each answer belongs to the question line before it.
    ''' Qd.Answer is left out when the question text has its own "--" answers. Leadin is the first
    ''' question line; Question holds the question lines unless several of them have answers (a
    ''' bonus), part by part in a segment question: its parts are joined by "▓", and Question joins
    ''' their question lines by "▓" again, as QuesFormat_BBX lays the parts out. Answer stays empty,
    ''' as a quiz keeps it while the answer is hidden; QuesMapAnsverses fills it. Answers is Nothing
    ''' when there are none.
    ''' </summary>
    Public Function QuesMap(ByVal Qd As StructQuesQd) As StructQuesMap
        Dim Map As New StructQuesMap With {.Leadin = "", .Question = "", .Answer = ""}
        Dim Pars As New List(Of StructQuesMap.StructMapPar)
        Dim Questions As New List(Of StructQuesMap.StructMapQuestion)
        Dim Answers As New List(Of StructQuesMap.StructMapAnswer)
        ' The first question of each "▓" part.
        Dim PartStarts As New List(Of Integer) From {0}
        ' Qd.Answer counts only when the question text holds no answer lines of its own.
        Dim Sources() As String = {If(Qd.Question, ""), If(Qd.Answer, "")}
        If Sources(0).StartsWith("--") OrElse Sources(0).Contains(vbLf & "--") Then Sources(1) = ""
        For Pass As Integer = 0 To 1
            For Each Line As String In Sources(Pass).Replace(vbCr, "").Replace("▓", vbLf & "▓").Split(ControlChars.Lf)
                Line = Line.Trim
                If Line.StartsWith("▓") Then
                    PartStarts.Add(Questions.Count)
                    Line = Line.Substring(1).Trim
                End If
                If Line = "" Then Continue For
                Dim Zone As EnumQuesZone = If(Pass = 0, EnumQuesZone.Question, EnumQuesZone.Answer)
                Select Case True
                    Case Line.StartsWith("=<") : Zone = EnumQuesZone.CommentLeft
                    Case Line.StartsWith("=") : Zone = EnumQuesZone.CommentAnswer
                    Case Line.StartsWith("--") : Zone = EnumQuesZone.Answer
                End Select
                Pars.Add(New StructQuesMap.StructMapPar With {.Text = Line, .Zone = Zone})
                Select Case Zone
                    Case EnumQuesZone.Question
                        Questions.Add(New StructQuesMap.StructMapQuestion With {.ParX = Pars.Count - 1, .Edit = Line, .AnswerX = -1, .Points = QuesMapPoints(Line)})
                    Case EnumQuesZone.Answer
                        Dim Answer As New StructQuesMap.StructMapAnswer With {.ParX = Pars.Count - 1, .QuestionX = Questions.Count - 1}
                        Answer.Edit = QuesMapAnswerLocation(If(Line.StartsWith("--"), Line.Substring(2), Line), Answer.Location)
                        If Answer.QuestionX >= 0 Then
                            Dim Question As StructQuesMap.StructMapQuestion = Questions(Answer.QuestionX)
                            If Question.AnswerX < 0 Then Question.AnswerX = Answers.Count
                            Question.Nans += 1
                            Questions(Answer.QuestionX) = Question
                        End If
                        Answers.Add(Answer)
                End Select
            Next
        Next
        ' A question without its own points takes those of the lead-in ("for 5 points each").
        For Qx As Integer = 1 To Questions.Count - 1
            If Questions(Qx).Points = 0 Then
                Dim Question As StructQuesMap.StructMapQuestion = Questions(Qx)
                Question.Points = Questions(0).Points
                Questions(Qx) = Question
            End If
        Next
        Map.Pars = Pars.ToArray
        Map.Questions = Questions.ToArray
        If Answers.Count > 0 Then Map.Answers = Answers.ToArray
        If Questions.Count > 0 Then Map.Leadin = Questions(0).Edit
        PartStarts.Add(Questions.Count)
        Dim PartQuestions As New List(Of String)
        For Px As Integer = 0 To PartStarts.Count - 2
            Dim Part As List(Of StructQuesMap.StructMapQuestion) = Questions.GetRange(PartStarts(Px), PartStarts(Px + 1) - PartStarts(Px))
            If Part.Where(Function(Q) Q.AnswerX >= 0).Count <= 1 Then PartQuestions.Add(String.Join(" ", Part.Select(Function(Q) Q.Edit)))
        Next
        Map.Question = String.Join("▓", PartQuestions)
        Return Map
    End Function

    ''' <summary>
    ''' The answer text without its bracketed references; Location gets the first reference
    ''' (Ref with its brackets) and where the answer's words stand in that verse.
    ''' </summary>
    Private Function QuesMapAnswerLocation(ByVal Text As String, ByRef Location As StructLocation) As String
        Location.Ref = String.Empty
        If Text.Contains("[") AndAlso TextData.Verses IsNot Nothing Then
            Dim Refs() As StructRef = RefGet(Text, False, False, False)
            If Refs IsNot Nothing Then
                Location.Ref = Refs(0).Ref
                Location.Refx = Refs(0).RefxLow
                For Each Ref As StructRef In Refs
                    Text = Text.Replace(Ref.Ref, "")
                Next
            End If
        End If
        Text = Text.Trim
        If Location.Refx > 0 AndAlso Location.Refx <= TextData.Verses.GetUpperBound(0) AndAlso Text <> "" Then
            Dim Words() As String = Text.ToUpper.Split({" "c}, StringSplitOptions.RemoveEmptyEntries)
            Dim Parses() As StructParse = ParseGeneric(TextData.Verses(Location.Refx).Text, 0, False)
            For W As Integer = 1 To Parses.Length - Words.Length
                Dim Wx As Integer = 0
                Do While Wx < Words.Length AndAlso Words(Wx).Trim(".,;:!?'""()".ToCharArray) = Parses(W + Wx).Word.ToUpper
                    Wx += 1
                Loop
                If Wx = Words.Length Then
                    Location.Wpos = W
                    Location.Wlen = Words.Length
                    Location.Posi = Parses(W).Posi
                    Exit For
                End If
            Next
        End If
        Return Text
    End Function

    ''' <summary>The points a line names, as in "for 10 points"; 0 when it names none.</summary>
    Private Function QuesMapPoints(ByVal Line As String) As Integer
        Dim Match As System.Text.RegularExpressions.Match = System.Text.RegularExpressions.Regex.Match(Line, "(\d+)\s*points?\b", System.Text.RegularExpressions.RegexOptions.IgnoreCase)
        Return If(Match.Success, CInt(Match.Groups(1).Value), 0)
    End Function

    ''' <summary>
    ''' Readies a map for QuesAnsverses: Answer becomes the answers with their references, so that
    ''' the verses can be listed from it, and with RemoveNumbersFlag the questions lose their
    ''' numbering ("1.", "2-3.", "*.").
    ''' </summary>
    Public Sub QuesMapAnsverses(ByRef Map As StructQuesMap, ByVal RemoveNumbersFlag As Boolean)
        If RemoveNumbersFlag AndAlso Map.Questions IsNot Nothing Then
            For Qx As Integer = 0 To Map.Questions.Length - 1
                Dim ParX As Integer = Map.Questions(Qx).ParX
                Map.Pars(ParX).Text = System.Text.RegularExpressions.Regex.Replace(Map.Pars(ParX).Text, "^[\d\*]+(\s*-\s*[\d\*]+)?\.\s*", "")
                Map.Questions(Qx).Edit = Map.Pars(ParX).Text
            Next
        End If
        Dim AnswerLines As New List(Of String)
        If Map.Answers IsNot Nothing Then
            For Each Answer As StructQuesMap.StructMapAnswer In Map.Answers
                AnswerLines.Add((Answer.Edit & " " & Answer.Location.Ref).Trim)
            Next
        End If
        Map.Answer = String.Join(vbLf, AnswerLines)
    End Sub

    ''' <summary>
    ''' A JBQ answer for print: its lines joined by "¶", alternatives (after " |or| ", or "(or ...)")
    ''' left out unless ShowAlternate, and with ShowId the question's id as a last part.
    ''' </summary>
    Public Function QuesMapAnswerJb(ByVal Qd As StructQuesQd, ByVal ShowAlternate As Boolean, ByVal ShowId As Boolean) As StructQuesMapAnswerJBQ
        Dim Parts As New List(Of String)
        For Each Line As String In If(Qd.Answer, "").Replace(vbCr, vbLf).Split(ControlChars.Lf)
            If Not ShowAlternate Then
                Dim OrAt As Integer = Line.IndexOf(QuesOr.Trim, StringComparison.OrdinalIgnoreCase)
                If OrAt >= 0 Then Line = Line.Substring(0, OrAt)
                Line = System.Text.RegularExpressions.Regex.Replace(Line, "\s*\((or|also)\b[^)]*\)", "", System.Text.RegularExpressions.RegexOptions.IgnoreCase)
            End If
            If Line.Trim <> "" Then Parts.Add(Line.Trim)
        Next
        If ShowId Then Parts.Add("#" & If(Qd.Id > 0, Qd.Id, Qd.Key).ToString)
        Return New StructQuesMapAnswerJBQ With {.AnswerEdited = String.Join("¶", Parts)}
    End Function

    ''' <summary>
    ''' One verse line of the answer block: the bracketed reference and the verse text (text first
    ''' with ReverseLink), the verse's answers in bold and, with ShowKeyword, the keyword
    ''' (TextData.Wordxs(Keywordx)) underlined.
    ''' </summary>
    Public Function QuesAnsversesFormatVerse(ByVal MarkupScheme As ModRtz.EnumMarkupScheme, ByVal FormatSettings As StructQuesFormatSettings, ByVal Qd As StructQuesQd, ByVal Map As StructQuesMap, ByVal Refx As Integer, ByVal Keywordx As Integer, ByVal ReverseLink As Boolean) As String
        If Refx <= 0 OrElse Refx > TextData.Verses.GetUpperBound(0) Then Return String.Empty
        Dim Html As Boolean = (MarkupScheme = ModRtz.EnumMarkupScheme.Html)
        Dim Verse As String = TextData.Verses(Refx).Text
        If Map.Answers IsNot Nothing Then
            For Each Answer As StructQuesMap.StructMapAnswer In Map.Answers
                If Answer.Location.Refx = Refx Then Verse = QuesMarkWords(Verse, Answer.Edit, If(Html, "<b>", ModRtz.RtzBoldON), If(Html, "</b>", ModRtz.RtzBoldOFF))
            Next
        End If
        If FormatSettings.ShowKeyword AndAlso TextData.Wordxs IsNot Nothing AndAlso Keywordx > 0 AndAlso Keywordx <= TextData.Wordxs.GetUpperBound(0) Then
            Verse = QuesMarkWords(Verse, TextData.Wordxs(Keywordx).Word, If(Html, "<u>", ModRtz.RtzUnderlineON), If(Html, "</u>", ModRtz.RtzUnderlineOFF))
        End If
        Dim Link As String = Brackets(TextData.Verses(Refx).Ref)
        Dim Line As String = If(ReverseLink, Verse & " " & Link, Link & " " & Verse)
        ' QuesAnsverses puts line ends only between verse lines, so the first verse starts its own.
        Dim Refs() As StructRef = RefGet(If(Map.Answer, ""), True, False, False)
        Dim Break As String = If(Not Html AndAlso Refs IsNot Nothing AndAlso Refs(0).RefxLow = Refx, vbLf, "")
        Dim Gray As String = ModRtz.RtzColorx(ModSettings.EnumSettingsColors.Gray, FormatSettings.ColorFlag)
        Dim Black As String = ModRtz.RtzColorx(ModSettings.EnumSettingsColors.Used0, FormatSettings.ColorFlag)
        Select Case MarkupScheme
            Case ModRtz.EnumMarkupScheme.Rtf
                Return Break & "\fi" & (FormatSettings.Tabs(1) * -15).ToString & "\li" & (FormatSettings.Tabs(1) * 15).ToString & "\tab " & Gray & Line & Black
            Case ModRtz.EnumMarkupScheme.Html
                Return "<span style='padding-left:20px; display:block; color:gray'>" & Line & "</span>"
            Case Else
                Return Break & "├Li" & FormatSettings.Tabs(1).ToString & "┤" & Gray & Line & Black
        End Select
    End Function

    ''' <summary>
    ''' Wraps every whole-word occurrence of Words in Text, ignoring case; the space before a word goes
    ''' inside, as the Rtz printer measures no trailing spaces before a code.
    ''' </summary>
    Private Function QuesMarkWords(ByVal Text As String, ByVal Words As String, ByVal OnCode As String, ByVal OffCode As String) As String
        If Words Is Nothing OrElse Words.Trim = "" Then Return Text
        Return System.Text.RegularExpressions.Regex.Replace(Text, "\s*\b" & System.Text.RegularExpressions.Regex.Escape(Words.Trim) & "\b", OnCode.Replace("$", "$$") & "$0" & OffCode.Replace("$", "$$"), System.Text.RegularExpressions.RegexOptions.IgnoreCase)
    End Function

#End Region

#Region "Header"

    ''' <summary>
    ''' Reads the organisation's header fields into Qd (kind, points, parts, modifiers); an
    ''' organisation without header rules gets Qd back as it was.
    ''' </summary>
    Public Function QuesHeaderParse(ByVal Orgcodex As EnumOrgcodex, ByVal Qd As StructQuesQd) As StructQuesQd
        Qd.Header = If(Qd.Header, "")
        Select Case Orgcodex
            Case EnumOrgcodex.BBT, EnumOrgcodex.BBB : Qd = QuesHeaderParse_BBX(Qd)
            Case EnumOrgcodex.AG, EnumOrgcodex.PH : Qd = QuesHeaderParse_AG(Qd)
            Case EnumOrgcodex.UPCJR, EnumOrgcodex.UPCSR : Qd = QuesHeaderParse_UPCI(Qd)
            Case EnumOrgcodex.FM : Qd = QuesHeaderParse_FM(Qd)
        End Select
        Return Qd
    End Function

    ''' <summary>
    ''' BBX headers: the BBX_ modifiers named as in QuesModdDescrip ("2 Part", "Two-Part",
    ''' "3 Answers", "Quotation"), the points ("25 points"), and the references from question and
    ''' answer when RefxLow is not set yet.
    ''' </summary>
    Public Function QuesHeaderParse_BBX(ByVal Qd As StructQuesQd) As StructQuesQd
        Dim Head As String = " " & If(Qd.Header, "").ToUpper.Replace("-", " ") & " "
        Head = Head.Replace(" TWO ", " 2 ").Replace(" THREE ", " 3 ")
        Qd.Modds = ""
        For Each Modd As EnumQuesModd In [Enum].GetValues(GetType(EnumQuesModd))
            If Modd.ToString.StartsWith("BBX_") AndAlso Head.Contains(" " & QuesModdDescrip(Modd).ToUpper) Then Qd.ModdsAddRemove(Modd, True)
        Next
        For Each Points As EnumQuesPointsBBX In [Enum].GetValues(GetType(EnumQuesPointsBBX))
            If Head.Contains(" " & Points.ToString.Substring(1) & " POINTS") Then Qd.Points = Points
        Next
        If Qd.RefxLow = 0 AndAlso TextData.Verses IsNot Nothing Then RefHighLow(Nothing, Qd.Question & " " & Qd.Answer, Qd.RefxLow, Qd.RefxHigh)
        Return Qd
    End Function

    ''' <summary>
    ''' The parameters line under a print heading; with ShowRangeOfSet a set's print adds the range
    ''' its questions cover.
    ''' </summary>
    Public Function QuesHeadingParameters(ByVal FormatSettings As StructQuesFormatSettings, ByVal Qds() As StructQuesQd, ByVal Setx As Integer, ByVal SetFlag As Boolean) As String
        Dim Txt As String = If(FormatSettings.Parameters, "")
        If SetFlag AndAlso FormatSettings.ShowRangeOfSet AndAlso Qds IsNot Nothing Then
            Dim RefxLow As Integer, RefxHigh As Integer
            For Each Qd As StructQuesQd In Qds
                If Qd.Setx = Setx AndAlso Qd.RefxLow > 0 Then
                    If RefxLow = 0 OrElse Qd.RefxLow < RefxLow Then RefxLow = Qd.RefxLow
                    RefxHigh = Math.Max(RefxHigh, Math.Max(Qd.RefxLow, Qd.RefxHigh))
                End If
            Next
            If RefxLow > 0 Then
                StringAddDelim(Txt, " — ")
                Txt &= "Range: " & ModSt.RefxFormat(RefxLow, RefxHigh, ModSt.EnumRefStyle.Mini)
            End If
        End If
        Return Txt
    End Function

    ''' <summary>The copyright notice of the loaded Bible, centred in Width from X.</summary>
    Public Function QuesCopyrightNotice(ByVal g As Graphics, ByVal X As Single, ByVal Width As Single) As String
        Return ModRtz.RtzJustify(g, HorizontalAlignment.Center, ModSt.BiblexCopyright(TextData.Bible.Biblex), CInt(X), CInt(Width), "")
    End Function

#End Region

#Region "Pictures"

    ''' <summary>
    ''' Draws the question into Pic, as wide as Pan and as tall as it needs, and returns the
    ''' bitmap; ScrollTop shows its top.
    ''' </summary>
    Public Function QuesPic(ByVal Pan As Panel, ByVal Pic As PictureBox, ByVal Qi As StructQuesQi, ByVal Qd As StructQuesQd, ByVal QuesNbr As String, ByVal FormatSettings As StructQuesFormatSettings, ByVal ScrollTop As Boolean) As Bitmap
        Return QuesPicDraw(Pan, Pic, Qi, New List(Of StructQuesQd) From {Qd}, New List(Of String) From {QuesNbr}, FormatSettings, ScrollTop)
    End Function

    ''' <summary>
    ''' Draws the questions one below the other, numbered as in the lists, into the picture box of
    ''' Pan (added when Pan has none) and returns the bitmap.
    ''' </summary>
    Public Function QuesListToPic(ByVal Pan As Panel, ByVal Qi As StructQuesQi, ByVal Qds As List(Of StructQuesQd), ByVal FormatSettings As StructQuesFormatSettings) As Bitmap
        Dim Pic As PictureBox = Pan.Controls.OfType(Of PictureBox).FirstOrDefault
        If Pic Is Nothing Then
            Pic = New PictureBox With {.Location = New Point(0, 0)}
            Pan.Controls.Add(Pic)
        End If
        Dim Nbrs As New List(Of String)
        For Ix As Integer = 0 To Qds.Count - 1
            Nbrs.Add(QuesNbrDisplay(Qi, Qds(Ix), Ix + 1, True, True))
        Next
        Return QuesPicDraw(Pan, Pic, Qi, Qds, Nbrs, FormatSettings, True)
    End Function

    Private Function QuesPicDraw(ByVal Pan As Panel, ByVal Pic As PictureBox, ByVal Qi As StructQuesQi, ByVal Qds As List(Of StructQuesQd), ByVal Nbrs As List(Of String), ByVal FormatSettings As StructQuesFormatSettings, ByVal ScrollTop As Boolean) As Bitmap
        Dim Width As Integer = Pan.ClientSize.Width - 5
        If Width <= SystemInformation.VerticalScrollBarWidth OrElse Qds Is Nothing Then Return Nothing
        If FormatSettings.FontSize <= 0 Then FormatSettings.FontSize = 12
        Dim FontQues As New Font(SettingsFonts(0, FormatSettings.Fontx).Font.Name, FormatSettings.FontSize)
        FormatSettings.Width = Width - SystemInformation.VerticalScrollBarWidth
        Dim Bmp As Bitmap = Nothing
        Dim Lines As New List(Of String)
        ' A first pass on a one-pixel-high bitmap gives the height the lines take.
        Dim Grafx As Graphics = GraphicsInit(Width, 1, Color.White, Bmp)
        FormatSettings.Tabs = QuesFormatTabs(Grafx, FontQues, 0, FormatSettings.Width)
        ModRtz.PrintStart(False, ModPrint.EnumPaperSize.Letter, FontQues, 1, -1, 0, False)
        For Ix As Integer = 0 To Qds.Count - 1
            If Ix > 0 Then Lines.Add(ModRtz.RtzDivider(ModRtz.RtzDividerDot, ModSettings.EnumSettingsColors.LightGray, 0, FormatSettings.Width))
            Dim Rtz As String = ModRtz.RtzFontx(FormatSettings.Fontx, FormatSettings.FontSize, 0, 0, 0) & QuesFormat(ModRtz.EnumMarkupScheme.Rtz, Grafx, Qi, Qds(Ix), Nbrs(Ix), FormatSettings)
            Lines.AddRange(ModRtz.RtzParse(Grafx, False, Rtz, FormatSettings.Width, 0, 0, False, False))
        Next
        ModRtz.PrintLines(Grafx, Lines.ToArray, 0)
        Grafx.Dispose()
        Bmp.Dispose()
        Grafx = GraphicsInit(Width, CInt(ModRtz.PrintY) + 5, Color.White, Bmp)
        ModRtz.PrintStart(False, ModPrint.EnumPaperSize.Letter, FontQues, 1, -1, 0, False)
        ModRtz.PrintLines(Grafx, Lines.ToArray, 0)
        Grafx.Dispose()
        Pic.Image = Bmp
        Pic.Size = Bmp.Size
        If ScrollTop Then Pan.AutoScrollPosition = New Point(0, 0)
        Return Bmp
    End Function

#End Region

#Region "Categories and kinds"

    ''' <summary>
    ''' The word list of a BBX category, found by name (both enums share most names); a category
    ''' without a list of its own (None, -1, Uncategorized) takes the list of its bonus kind, as
    ''' BoConcordance gives Concordance.
    ''' </summary>
    Public Function QuesCategoryListid(ByVal Kind As Integer, ByVal Category As Integer) As EnumListid
        Dim Name As String = CType(Category, EnumQuesCategoryBBX).ToString
        If Category = EnumQuesCategoryBBX.Uncategorized Then Category = EnumQuesCategoryBBX.None
        Select Case CType(Category, EnumQuesCategoryBBX)
            Case EnumQuesCategoryBBX.OnceUsed : Name = EnumListid.Keywords1.ToString
            Case EnumQuesCategoryBBX.TwiceUsed : Name = EnumListid.Keywords2.ToString
            Case EnumQuesCategoryBBX.AllWords : Name = EnumListid.Keywords.ToString
            Case EnumQuesCategoryBBX.WordInChapters : Name = EnumListid.KeywordsChapter.ToString
            Case EnumQuesCategoryBBX.PhraseInChapters : Name = EnumListid.Phrases.ToString
            Case EnumQuesCategoryBBX.BackToBack : Name = EnumListid.BackToBacks.ToString
            Case EnumQuesCategoryBBX.People : Name = EnumListid.ProperPeople.ToString
            Case EnumQuesCategoryBBX.Places : Name = EnumListid.ProperPlaces.ToString
            Case EnumQuesCategoryBBX.Nationalities : Name = EnumListid.ProperGroups.ToString
            Case EnumQuesCategoryBBX.Alliteration : Name = EnumListid.Alliterations.ToString
            Case EnumQuesCategoryBBX.CommonPhrase : Name = EnumListid.PutTogetherCommonPhrase.ToString
            Case EnumQuesCategoryBBX.Non_SensePhrase : Name = EnumListid.PutTogetherNonsensePhrase.ToString
            Case EnumQuesCategoryBBX.TwoWord : Name = EnumListid.WordPhrase2.ToString
            Case EnumQuesCategoryBBX.WordPyramid : Name = EnumListid.AddLetter.ToString
            Case EnumQuesCategoryBBX.RainbowMiracle : Name = EnumListid.Colors.ToString
            Case Is <= EnumQuesCategoryBBX.None
                Name = CType(Kind, EnumQuesKindBBX).ToString
                If Name.StartsWith("Bo") Then Name = Name.Substring(2)
                If Name = "FromTheSection" Then Name = EnumListid.FromSectionSame.ToString
        End Select
        Dim ListidName As String = [Enum].GetNames(GetType(EnumListid)).FirstOrDefault(Function(N) String.Equals(N, Name, StringComparison.OrdinalIgnoreCase))
        If ListidName Is Nothing Then Return EnumListid.None
        Return CType([Enum].Parse(GetType(EnumListid), ListidName), EnumListid)
    End Function

    ''' <summary>The category whose word list is Listid (the first in enum order); None for none.</summary>
    Public Function QuesCategoryFromListid(ByVal Listid As EnumListid) As EnumQuesCategoryBBX
        If Listid = EnumListid.None Then Return EnumQuesCategoryBBX.None
        For Each Category As EnumQuesCategoryBBX In [Enum].GetValues(GetType(EnumQuesCategoryBBX))
            If Category <> EnumQuesCategoryBBX.None AndAlso Category <> EnumQuesCategoryBBX.Uncategorized AndAlso QuesCategoryListid(-1, Category) = Listid Then Return Category
        Next
        Return EnumQuesCategoryBBX.None
    End Function

    ''' <summary>
    ''' The upper-case phrases that name a category in a question: its titles, singular and plural,
    ''' formal and not. Nothing for None, Uncategorized and for organisations without category titles.
    ''' </summary>
    Public Function QuesTagsFromCategory(ByVal Kind As EnumQuesKindBBX, ByVal Category As EnumQuesCategoryBBX) As List(Of String)
        If Category = EnumQuesCategoryBBX.None OrElse Category = EnumQuesCategoryBBX.Uncategorized Then Return Nothing
        Dim Tags As New List(Of String)
        For Each Singular As Boolean In {True, False}
            For Each Formal As Boolean In {True, False}
                Dim Tag As String = QuesCategoryTitle(ModInfo.Orgcodex, Kind, Category, Formal, Singular).ToUpper.Trim
                If Tag <> "" AndAlso Not Tags.Contains(Tag) Then Tags.Add(Tag)
            Next
        Next
        If Tags.Count = 0 Then Return Nothing
        Select Case Category
            Case EnumQuesCategoryBBX.BeginWith : Tags.AddRange({"START WITH", "STARTS WITH"})
            Case EnumQuesCategoryBBX.OnceUsed : Tags.Add("ONCE-USED")
            Case EnumQuesCategoryBBX.TwiceUsed : Tags.Add("TWICE-USED")
        End Select
        Return Tags
    End Function

    ''' <summary>
    ''' Category when one of Tags stands in Arg as whole words (ignoring case), else None. Posi gets
    ''' the position of the earliest tag found, -1 for none.
    ''' </summary>
    Public Function QuesCategoryTagsCheck(ByVal Arg As String, ByVal Category As EnumQuesCategoryBBX, ByVal Tags() As String, ByRef Posi As Integer) As EnumQuesCategoryBBX
        Posi = -1
        For Each Tag As String In Tags
            Dim Match As System.Text.RegularExpressions.Match = System.Text.RegularExpressions.Regex.Match(Arg, "\b" & System.Text.RegularExpressions.Regex.Escape(Tag) & "\b", System.Text.RegularExpressions.RegexOptions.IgnoreCase)
            If Match.Success AndAlso (Posi < 0 OrElse Match.Index < Posi) Then Posi = Match.Index
        Next
        Return If(Posi >= 0, Category, EnumQuesCategoryBBX.None)
    End Function

    ''' <summary>
    ''' The CMA category of a type code (EnumQuesCategoryCMA), -1 for an unknown code. A plain quote
    ''' or finish (Q, FT) whose question names a verse range is the two-verse kind (Q2V, F2V).
    ''' </summary>
    Public Function QuesCategoryGet(ByVal Code As String, ByVal Question As String) As Integer
        Code = If(Code, "").Trim.ToUpper
        If System.Text.RegularExpressions.Regex.IsMatch(If(Question, ""), "\d+:\d+\s*[-,–]\s*\d+") Then
            Select Case Code
                Case EnumQuesCategoryCMA.Q.ToString : Code = EnumQuesCategoryCMA.Q2V.ToString
                Case EnumQuesCategoryCMA.FT.ToString : Code = EnumQuesCategoryCMA.F2V.ToString
            End Select
        End If
        For Each Category As EnumQuesCategoryCMA In [Enum].GetValues(GetType(EnumQuesCategoryCMA))
            If Category.ToString = Code Then Return Category
        Next
        Return -1
    End Function

    ''' <summary>
    ''' The kinds of an organisation, in value order. Only BBX has toss-up and bonus kinds, chosen by
    ''' Tubo (None: all); the others have all their kinds for any Tubo.
    ''' </summary>
    Public Function QuesKinds(ByVal Orgcodex As EnumOrgcodex, ByVal Tubo As EnumQuesTubo) As Integer()
        Dim KindType As Type = Nothing
        Select Case Orgcodex
            Case EnumOrgcodex.BBX, EnumOrgcodex.BBT, EnumOrgcodex.BBB, EnumOrgcodex.Bee, EnumOrgcodex.Bowl
                Dim Kinds As New List(Of Integer)
                For Each Kind As EnumQuesKindBBX In [Enum].GetValues(GetType(EnumQuesKindBBX))
                    If Kind >= 0 AndAlso (Tubo = EnumQuesTubo.None OrElse QuesKindTubo(Kind) = Tubo) Then Kinds.Add(Kind)
                Next
                Return Kinds.Distinct.ToArray
            Case EnumOrgcodex.AG, EnumOrgcodex.PH : KindType = GetType(EnumQuesKindAG)
            Case EnumOrgcodex.UPCJR, EnumOrgcodex.UPCSR : KindType = GetType(EnumQuesKindUPCI)
            Case EnumOrgcodex.AACS : KindType = GetType(EnumQuesKindAACS)
            Case EnumOrgcodex.FM : KindType = GetType(EnumQuesKindFM)
            Case EnumOrgcodex.BQF : KindType = GetType(EnumQuesKindBQF)
            Case EnumOrgcodex.CMA : KindType = GetType(EnumQuesKindCMA)
            Case EnumOrgcodex.NAZ : KindType = GetType(EnumQuesKindNZ)
            Case Else : Return New Integer() {}
        End Select
        Return [Enum].GetValues(KindType).Cast(Of Object).Select(Function(Kind) Convert.ToInt32(Kind)).Distinct.ToArray
    End Function

#End Region

#Region "Text"

    ''' <summary>Typographic apostrophes and single quotes become "'".</summary>
    Public Function QuesApostropheFix(ByVal Arg As String) As String
        If Arg Is Nothing Then Return Nothing
        For Each C As Char In {ChrW(8216), ChrW(8217), ChrW(8219), ChrW(8242), ChrW(700), ChrW(180), "`"c}
            Arg = Arg.Replace(C, "'"c)
        Next
        Return Arg
    End Function

    ''' <summary>
    ''' Line ends become LF, blank lines are dropped and the text loses its leading and trailing
    ''' line ends. Nothing stays Nothing.
    ''' </summary>
    Public Function QuesPurgeLf(ByVal Arg As String) As String
        If Arg Is Nothing Then Return Nothing
        Arg = Arg.Replace(vbCrLf, vbLf).Replace(vbCr, vbLf)
        Arg = System.Text.RegularExpressions.Regex.Replace(Arg, "\n[ \t]*(?=\n)", "")
        Return Arg.Trim(ControlChars.Lf)
    End Function

    ''' <summary>
    ''' For one-line (device) output: line ends and "¶" become "&lt;br&gt;", and the ends are
    ''' trimmed.
    ''' </summary>
    Public Function QuesPurgeParagraph(ByVal Arg As String) As String
        If Arg Is Nothing Then Return ""
        Arg = Arg.Trim.Replace(vbCrLf, vbLf).Replace(vbCr, vbLf)
        Return Arg.Replace(vbLf, "<br>").Replace("¶", "<br>")
    End Function

    ''' <summary>
    ''' Word and the other forms of its stem: plural, possessives, -ed and -ing, in Word's case
    ''' (upper case when Word is). With the text's word list loaded, only forms found in it count.
    ''' </summary>
    Public Function WordGetAllPossibleForms(ByVal Word As String) As List(Of String)
        Dim Forms As New List(Of String)
        If Word Is Nothing OrElse Word.Trim = "" Then Return Forms
        Word = Word.Trim
        Forms.Add(Word)
        Dim W As String = Word.ToLower
        Dim Stems As New List(Of String)
        For Each Ending As String In {"'s", "s'", "ies", "es", "s", "ed", "ing"}
            If W.EndsWith(Ending) AndAlso W.Length > Ending.Length + 1 AndAlso Not (Ending = "s" AndAlso W.EndsWith("ss")) Then
                Dim Stem As String = W.Substring(0, W.Length - Ending.Length)
                Stems.Add(If(Ending = "ies", Stem & "y", Stem))
                If Ending = "es" OrElse Ending = "ed" OrElse Ending = "ing" Then Stems.Add(Stem & "e")
                ' A doubled last consonant is undone: "stopped" gives "stop".
                If (Ending = "ed" OrElse Ending = "ing") AndAlso Stem.Length > 2 AndAlso Stem(Stem.Length - 1) = Stem(Stem.Length - 2) Then Stems.Add(Stem.Substring(0, Stem.Length - 1))
                Exit For
            End If
        Next
        If Stems.Count = 0 Then Stems.Add(W)
        For Each Stem As String In Stems
            Dim StemE As String = If(Stem.EndsWith("e"), Stem.Substring(0, Stem.Length - 1), Stem)
            Dim Plural As String = Stem & "s"
            If Stem.EndsWith("y") AndAlso Stem.Length > 1 AndAlso Not "aeiou".Contains(Stem(Stem.Length - 2)) Then
                Plural = Stem.Substring(0, Stem.Length - 1) & "ies"
            ElseIf Stem.EndsWith("s") OrElse Stem.EndsWith("x") OrElse Stem.EndsWith("z") OrElse Stem.EndsWith("ch") OrElse Stem.EndsWith("sh") Then
                Plural = Stem & "es"
            End If
            For Each Form As String In {Stem, Plural, Stem & "'s", Plural & "'", StemE & "ed", StemE & "ing"}
                If Word = Word.ToUpper Then Form = Form.ToUpper
                If Not Forms.Contains(Form) AndAlso (TextData.Wordxs Is Nothing OrElse WordWordx(Form.ToUpper) > 0) Then Forms.Add(Form)
            Next
        Next
        Return Forms
    End Function

#End Region

End Module
