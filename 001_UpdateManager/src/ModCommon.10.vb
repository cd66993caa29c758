Partial Public Module ModCommon
#Region "Data files"
    ''' <summary>Base name of the program-folder data file holding the PutTogether table.</summary>
    Public Const FilePrquestionsProg As String = "Prquestions"
#End Region

#Region "Parse"
    Private Const ParsePunctuation As String = ".,;:!?""()[]{}-" & ChrW(8220) & ChrW(8221) & CharSingleSmartQuoteLeft & CharSingleSmartQuoteRight & DashBig & DashMed & CharEllipsis & CharParagraph

    Private Function ParseDelim(ByVal C As Char, ByVal UseSpaceAsOnlyDelimiter As Boolean) As Boolean
        Return If(UseSpaceAsOnlyDelimiter, C = " "c, Char.IsWhiteSpace(C) OrElse C = DashBig)
    End Function

    ''' <summary>
    ''' Splits Arg into words, numbered from 1; element 0 holds only text before the first word. A
    ''' word's leading punctuation is its Bef, and its trailing punctuation plus the delimiters after
    ''' it its Aft, so joining every Bef, Word and Aft gives Arg back. Posi is the 0-based position of
    ''' the word in Arg. Delimiters are white space and em dashes, or spaces only with
    ''' UseSpaceAsOnlyDelimiter. Nwords above 0 stops after that many words. ParseWords gets the words
    ''' joined by single spaces, and PosiRaw is each word's 0-based position there.
    ''' </summary>
    Public Function ParseGeneric(ByVal Arg As String, ByVal Nwords As Integer, ByVal UseSpaceAsOnlyDelimiter As Boolean, Optional ByRef ParseWords As String = "") As StructParse()
        Dim Parses As New List(Of StructParse) From {New StructParse With {.Full = "", .Word = "", .Bef = "", .Aft = ""}}
        Dim Pos As Integer
        ParseWords = ""
        If Arg Is Nothing Then Arg = ""
        Do While Pos < Arg.Length AndAlso (Nwords <= 0 OrElse Parses.Count <= Nwords)
            Dim TokEnd As Integer = Pos
            Do While TokEnd < Arg.Length AndAlso Not ParseDelim(Arg(TokEnd), UseSpaceAsOnlyDelimiter)
                TokEnd += 1
            Loop
            Dim GapEnd As Integer = TokEnd
            Do While GapEnd < Arg.Length AndAlso ParseDelim(Arg(GapEnd), UseSpaceAsOnlyDelimiter)
                GapEnd += 1
            Loop
            Dim Tok As String = Arg.Substring(Pos, TokEnd - Pos)
            Dim Gap As String = Arg.Substring(TokEnd, GapEnd - TokEnd)
            Dim WordBeg As Integer = 0
            Do While WordBeg < Tok.Length AndAlso ParsePunctuation.IndexOf(Tok(WordBeg)) >= 0
                WordBeg += 1
            Loop
            If WordBeg = Tok.Length Then
                ' Punctuation alone, or the delimiters at the start, joins the previous element.
                Dim Last As StructParse = Parses(Parses.Count - 1)
                Last.Aft &= Tok & Gap
                Last.Full &= Tok & Gap
                Parses(Parses.Count - 1) = Last
            Else
                Dim WordEnd As Integer = Tok.Length
                Do While ParsePunctuation.IndexOf(Tok(WordEnd - 1)) >= 0
                    WordEnd -= 1
                Loop
                Dim P As New StructParse With {.Bef = Tok.Substring(0, WordBeg), .Word = Tok.Substring(WordBeg, WordEnd - WordBeg), .Aft = Tok.Substring(WordEnd) & Gap, .Posi = Pos + WordBeg}
                P.Full = P.Bef & P.Word & P.Aft
                StringAddDelim(ParseWords, " ")
                P.PosiRaw = ParseWords.Length
                ParseWords &= P.Word
                Parses.Add(P)
            End If
            Pos = GapEnd
        Loop
        Return Parses.ToArray
    End Function

    ''' <summary>
    ''' Joins elements BegWord to EndWord (-1: the first and the last) as Bef, Word and Aft. EndDelim
    ''' leaves out the Bef of the first and the Aft of the last. VerseNbrLines starts a new line at
    ''' each number word (a verse number) that follows text.
    ''' </summary>
    Public Function ParsesJoin(ByVal Parses As StructParse(), Optional ByVal BegWord As Integer = -1, Optional ByVal EndWord As Integer = -1, Optional ByVal EndDelim As Boolean = False, Optional ByVal VerseNbrLines As Boolean = False) As String
        ParsesJoin = ""
        If Parses Is Nothing Then Exit Function
        If BegWord < 0 Then BegWord = 0
        If EndWord < 0 OrElse EndWord > Parses.GetUpperBound(0) Then EndWord = Parses.GetUpperBound(0)
        For W As Integer = BegWord To EndWord
            With Parses(W)
                If VerseNbrLines AndAlso ParsesJoin.Trim <> "" AndAlso IsNumeric(.Word) Then ParsesJoin = ParsesJoin.TrimEnd(" "c) & vbLf
                ParsesJoin &= If(EndDelim And W = BegWord, "", .Bef) & .Word & If(EndDelim And W = EndWord, "", .Aft)
            End With
        Next
    End Function

    Public Function ParseWordxIn(ByVal Parses As StructParse(), ByVal WordxKey As Integer) As Boolean
        Return Parses IsNot Nothing AndAlso Parses.Skip(1).Any(Function(P) P.WordxKey = WordxKey)
    End Function
#End Region

#Region "String"
    Private ReadOnly CommonWords As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase) From {
        "a", "about", "after", "against", "all", "also", "am", "an", "and", "any", "are", "art", "as", "at",
        "be", "because", "been", "before", "being", "both", "but", "by", "can", "could", "did", "didst", "do",
        "does", "doth", "each", "either", "even", "every", "for", "from", "had", "has", "hast", "hath", "have",
        "he", "her", "hers", "herself", "him", "himself", "his", "how", "i", "if", "in", "into", "is", "it",
        "its", "itself", "may", "me", "might", "mine", "more", "most", "much", "must", "my", "myself", "neither",
        "no", "nor", "not", "now", "o", "of", "off", "on", "one", "only", "or", "other", "our", "ours",
        "ourselves", "out", "over", "own", "same", "shall", "shalt", "she", "should", "so", "some", "such",
        "than", "that", "the", "thee", "their", "theirs", "them", "themselves", "then", "there", "therefore",
        "these", "they", "thine", "this", "those", "thou", "though", "through", "thus", "thy", "thyself", "to",
        "too", "under", "unto", "up", "upon", "us", "very", "was", "we", "were", "what", "when", "where",
        "whether", "which", "while", "who", "whom", "whose", "why", "will", "wilt", "with", "would", "ye", "yet",
        "you", "your", "yours", "yourself", "yourselves"}

    ''' <summary>
    ''' True for English function words (articles, pronouns, prepositions, conjunctions, auxiliaries,
    ''' including the older Bible forms such as thee and hath), which never make good keywords.
    ''' </summary>
    Public Function IsCommonWord(ByVal Word As String) As Boolean
        Return Word IsNot Nothing AndAlso CommonWords.Contains(Word.Trim)
    End Function

    Public Function IsVowel(ByVal Chr As String, ByVal Extra As String) As Boolean
        Return Chr <> "" AndAlso ("AEIOU" & Extra).ToUpper.IndexOf(Char.ToUpper(Chr(0))) >= 0
    End Function

    Public Function Brackets(ByVal Arg As String) As String
        Return "[" & Arg & "]"
    End Function

    ''' <summary>Substring that clamps Start and Length to Arg instead of throwing.</summary>
    Public Function FixSubstring(ByVal Arg As String, ByVal Start As Integer, ByVal Length As Integer) As String
        If Arg Is Nothing Then Return ""
        Start = Math.Max(0, Math.Min(Start, Arg.Length))
        Return Arg.Substring(Start, Math.Max(0, Math.Min(Length, Arg.Length - Start)))
    End Function

    ''' <summary>The lowest index, from StartIndex on, at which any of Targets occurs; -1 for none.</summary>
    Public Function IndexOfAny(ByVal Arg As String, ByVal Targets() As String, ByVal StartIndex As Integer) As Integer
        IndexOfAny = -1
        For Each Target In Targets
            Dim Index As Integer = Arg.IndexOf(Target, StartIndex)
            If Index >= 0 AndAlso (IndexOfAny < 0 OrElse Index < IndexOfAny) Then IndexOfAny = Index
        Next
    End Function

    Public Function DelimFirst(ByVal Arg As String, ByVal Delims() As String) As Integer
        Return IndexOfAny(Arg, Delims, 0)
    End Function

    Public Function StringContainsAny(ByVal Arg As String, ByVal Targets() As String) As Boolean
        Return Targets.Any(Function(Target) Arg.Contains(Target))
    End Function

    Public Function StringLengthLimit(ByVal Arg As String, ByVal Max As Integer) As String
        Return If(Arg Is Nothing OrElse Arg.Length <= Max, Arg, Arg.Substring(0, Max))
    End Function

    ''' <summary>"ABC" gives "A·B·C".</summary>
    Public Function StringLetterDividers(ByVal Arg As String) As String
        Return String.Join(CharLetterSeparator, Arg.Select(Function(C) C.ToString))
    End Function

    Public Function StringPlural(ByVal Count As Integer, ByVal Singular As String, ByVal Plural As String) As String
        Return If(Count = 1, Singular, Plural)
    End Function

    ''' <summary>Line breaks become spaces, and the ends are trimmed.</summary>
    Public Function StringPurgeCRLF(ByVal Arg As String) As String
        Return If(Arg, "").Replace(vbCrLf, " ").Replace(vbCr, " ").Replace(vbLf, " ").Trim
    End Function

    Public Function StringReplaceIgnoreCase(ByVal Arg As String, ByVal Find As String, ByVal Repl As String) As String
        If Arg = "" Or Find = "" Then Return Arg
        Return Text.RegularExpressions.Regex.Replace(Arg, Text.RegularExpressions.Regex.Escape(Find), Repl.Replace("$", "$$"), Text.RegularExpressions.RegexOptions.IgnoreCase)
    End Function

    ''' <summary>The number of words as ParseGeneric counts them.</summary>
    Public Function StringWordCount(ByVal Arg As String) As Integer
        Return ParseGeneric(Arg, 0, False).Length - 1
    End Function

    ''' <summary>True when Word is one of Arg's words, ignoring case and punctuation.</summary>
    Public Function StringWordIsIn(ByVal Arg As String, ByVal Word As String) As Boolean
        Dim Words As String = ""
        ParseGeneric(Arg, 0, False, Words)
        Return (" " & Words & " ").ToUpper.Contains(" " & Word.Trim.ToUpper & " ")
    End Function

    ''' <summary>The word that ends before Index, spaces before Index skipped.</summary>
    Public Function StringWordBefore(ByVal Arg As String, ByVal Index As Integer) As String
        Dim Before As String = Arg.Substring(0, Math.Max(0, Math.Min(Index, Arg.Length))).TrimEnd
        Return Before.Substring(Before.LastIndexOfAny({" "c, ControlChars.Tab, ControlChars.Lf}) + 1)
    End Function

    ''' <summary>12 gives "twelve", 122 "one hundred twenty-two", in lower case.</summary>
    Public Function NumericToEnglish(ByVal Arg As Long) As String
        Dim Ones() As String = {"zero", "one", "two", "three", "four", "five", "six", "seven", "eight", "nine", "ten", "eleven", "twelve", "thirteen", "fourteen", "fifteen", "sixteen", "seventeen", "eighteen", "nineteen"}
        Dim Tens() As String = {"", "", "twenty", "thirty", "forty", "fifty", "sixty", "seventy", "eighty", "ninety"}
        Dim Scales() As Long = {1000000000000, 1000000000, 1000000, 1000, 100}
        Dim Names() As String = {"trillion", "billion", "million", "thousand", "hundred"}
        If Arg < 0 Then Return "minus " & NumericToEnglish(-Arg)
        If Arg < 20 Then Return Ones(CInt(Arg))
        If Arg < 100 Then Return Tens(CInt(Arg \ 10)) & If(Arg Mod 10 > 0, "-" & Ones(CInt(Arg Mod 10)), "")
        Dim S As Integer = Array.FindIndex(Scales, Function(Scale) Arg >= Scale)
        Return NumericToEnglish(Arg \ Scales(S)) & " " & Names(S) & If(Arg Mod Scales(S) > 0, " " & NumericToEnglish(Arg Mod Scales(S)), "")
    End Function

    ''' <summary>A random code of Length characters from Chars (blank: A to Z) that Used does not hold.</summary>
    Public Function AlphaCode(ByVal Length As Integer, ByVal Used As List(Of String), ByVal Chars As String) As String
        If Chars = "" Then Chars = "ABCDEFGHIJKLMNOPQRSTUVWXYZ"
        Do
            AlphaCode = ""
            For I As Integer = 1 To Length
                AlphaCode &= Chars(RandomX.Next(Chars.Length))
            Next
        Loop While Used IsNot Nothing AndAlso Used.Contains(AlphaCode)
    End Function
#End Region

#Region "Number"
    Public Function IsEven(ByVal Arg As Integer) As Boolean
        Return Arg Mod 2 = 0
    End Function

    Public Function IsOdd(ByVal Arg As Integer) As Boolean
        Return Arg Mod 2 <> 0
    End Function

    Public Function IntegerCheckMin(ByVal Arg As Integer, ByVal Min As Integer) As Integer
        Return Math.Max(Arg, Min)
    End Function

    ''' <summary>The largest value; 0 for none.</summary>
    Public Function IntegerGetMax(ByVal Args() As Integer) As Integer
        Return If(Args Is Nothing OrElse Args.Length = 0, 0, Args.Max)
    End Function

    ''' <summary>An array 0 to Upper with every element Value.</summary>
    Public Function IntegerInit(ByVal Upper As Integer, ByVal Value As Integer) As Integer()
        Return Enumerable.Repeat(Value, Upper + 1).ToArray
    End Function

    ''' <summary>The indexes 0 to Count - 1 in random order.</summary>
    Public Function IntegerRandomizers(ByVal Count As Integer) As Integer()
        Return ArrayRandomize(Enumerable.Range(0, Count).ToArray)
    End Function
#End Region

#Region "Controls"
    ''' <summary>Selects the item whose text is Text (ignoring case), else the first item, and returns its index.</summary>
    Public Function CboSelectedIndexFromText(ByVal Cbo As ComboBox, ByVal Text As String) As Integer
        Dim Index = Cbo.FindStringExact(Text)
        Cbo.SelectedIndex = If(Index < 0 AndAlso Cbo.Items.Count > 0, 0, Index)
        Return Cbo.SelectedIndex
    End Function

    ''' <summary>Sets the height; a size of 0 or less, as with a minimized form, is skipped.</summary>
    Public Sub ControlHeight(ByVal Ctl As Control, ByVal Height As Integer)
        If Height > 0 Then Ctl.Height = Height
    End Sub

    ''' <summary>Sets the width; a size of 0 or less, as with a minimized form, is skipped.</summary>
    Public Sub ControlWidth(ByVal Ctl As Control, ByVal Width As Integer)
        If Width > 0 Then Ctl.Width = Width
    End Sub

    Private MeasureGraphics As Graphics

    ''' <summary>MeasureTextWidth without a Graphics of the caller's.</summary>
    Public Function MeasureWidth(ByVal Arg As String, ByVal FontTemp As Font) As Single
        If MeasureGraphics Is Nothing Then MeasureGraphics = Graphics.FromImage(New Bitmap(1, 1))
        Return MeasureTextWidth(MeasureGraphics, Arg, FontTemp)
    End Function

    Public Function MeasureHeight(ByVal Arg As String, ByVal FontTemp As Font) As Single
        If MeasureGraphics Is Nothing Then MeasureGraphics = Graphics.FromImage(New Bitmap(1, 1))
        Return MeasureTextHeight(MeasureGraphics, Arg, FontTemp)
    End Function
#End Region
End Module

Public Module ModBitmapConverter
    ''' <summary>The image as an RTF picture group (PNG) shown at 96 dpi, 15 twips a pixel.</summary>
    Public Function GetEmbedImageString(ByVal Image As Image) As String
        Using Ms As New IO.MemoryStream
            Image.Save(Ms, Imaging.ImageFormat.Png)
            Return "{\pict\pngblip\picw" & Image.Width & "\pich" & Image.Height & "\picwgoal" & Image.Width * 15 &
                   "\pichgoal" & Image.Height * 15 & " " & BitConverter.ToString(Ms.ToArray).Replace("-", "") & "}"
        End Using
    End Function
End Module

Public Module ModDbPassword
    ''' <summary>Lower-cased full names of the locked files whose password was given this session.</summary>
    Public DbPasswordsOk As New List(Of String)

    ''' <summary>
    ''' Asks for the password of DbFullname and compares it with Password, the one its control
    ''' record holds. A match is remembered in DbPasswordsOk and sets IsLocalPassword, so that the
    ''' caller takes the password off the file, except for a test file (IsTest), which stays locked.
    ''' </summary>
    Public Function DbPasswordCheck(ByVal DbFullname As String, ByVal Password As String, ByVal IsTest As Boolean, ByRef IsLocalPassword As Boolean) As Boolean
        IsLocalPassword = False
        Dim Entered As String = InputBox("Password for " & IO.Path.GetFileName(DbFullname) & ":", If(IsTest, "Test password", ProgTitle))
        If Entered = "" Then Return False
        If Entered.Trim <> Password.Trim Then
            MessageBox.Show("Wrong password.", ProgTitle, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Return False
        End If
        If Not DbPasswordsOk.Contains(DbFullname.ToLower) Then DbPasswordsOk.Add(DbFullname.ToLower)
        IsLocalPassword = Not IsTest
        Return True
    End Function
End Module
