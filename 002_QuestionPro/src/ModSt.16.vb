' Turns English number words in free text into numeric measures, converts numbers back to ordinal
' words, and builds lists of section headings, parenthetical passages, and exclamations or
' questions from the verse data in TextData. EnglishValue makes two passes over the ParseText
' words. The first pass gives each word a value through the cardinal, fraction and ordinal
' lookups, all of which share EnglishValueFind, and flags where a measure ends. The second pass
' adds up runs of values into StructEntry results. The list functions walk verses character by
' character, and the passages they collect can run across verse boundaries.
Option Explicit On
Option Strict On

Imports QuestionPro.ModCommon

Partial Module ModSt

    'Computations

    Public Function EnglishValue(Arg As String, HeaderFlag As Boolean, ByRef Messages As List(Of String)) As StructEntry()
        'generate English measure details
        'e.g. "he gathered threescore and ten disciples around him"..."threescore and ten" = 70

        Dim _EnglishValue() As StructEntry = Nothing
        Dim _EnglishValueCount As Integer
        ' Messages is replaced with a new list on every call, so the caller only ever sees skip
        ' notices from this run.
        Messages = New List(Of String)
        Arg = Arg.Trim()
        ' An empty or all-blank argument gives Nothing, which is the same result as text that
        ' holds no measures.
        If Arg = "" Then Return Nothing
        Dim Word() As StructParse = ParseText(Arg, False, 0, False, "")
        ' These three arrays run parallel to Word and are indexed like it, but both passes start
        ' at 1. Slot 0 therefore stays False or 0, and the I1 - 1 lookups at the first word read
        ' those defaults.
        Dim Measures(Word.GetUpperBound(0)) As Boolean
        Dim Numbers(Word.GetUpperBound(0)) As Boolean
        ' A value of 0 marks a word that is not a number, and -1 marks an "and" that joins two
        ' numbers; the second pass depends on both.
        Dim Values(Word.GetUpperBound(0)) As Single

        For I1 As Integer = 1 To Word.GetUpperBound(0)
            Dim V1 As Single
            ' Val reads only the leading digits, so "1,000" passes this test as 1, and the value
            ' is then taken again with commas stripped to get 1000.
            If Val(Word(I1).Word) > 0 Then
                Measures(I1) = True
                Values(I1) = CSng(Val(Word(I1).Word.Replace(",", "")))
            Else
                Dim I2 As Integer = Word(I1).Word.IndexOf("-")
                ' For a hyphenated word such as "twenty-one", the cardinal part before the hyphen
                ' gives 20 and the part after it adds 1, so the value is 21.
                If I2 >= 0 Then
                    'hyphenated number
                    V1 = EnglishValueToCardinal(Word(I1).Word.Substring(0, I2))
                    If V1 >= 0 Then
                        'first part is number, second part is cardinal, > ten ninety nine
                        Values(I1) = V1
                        V1 = CInt(EnglishValueToCardinal(Word(I1).Word.Substring(I2 + 1)))
                        If V1 >= 0 Then
                            Values(I1) += V1
                        Else
                            V1 = CInt(EnglishValueFromFraction(Word(I1).Word.Substring(I2 + 1), ""))
                            If V1 >= 0 Then
                                'first part is number, second part is fraction, > quarter three quarters
                                Measures(I1) = True
                                ' A fraction after the hyphen divides: "three-quarters" gives 3 /
                                ' 4 = 0.75.
                                Values(I1) /= V1
                            Else
                                V1 = EnglishValueFromOrdinal(Word(I1).Word.Substring(I2 + 1))
                                If V1 >= 0 Then
                                    'first part is number, second part is ordinal, more than twenty-ninth
                                    Measures(I1) = True
                                    Values(I1) += V1
                                    ' Numbers marks the word as an ordinal; later this decides
                                    ' both whether the measure is kept and which list it goes to.
                                    Numbers(I1) = True
                                Else
                                    ' Notices about skipped hyphenated words are recorded only
                                    ' outside headers and only in the two EnglishNum modes.
                                    If Not HeaderFlag Then
                                        Select Case ModInfo.Orgcodex
                                            Case EnumOrgcodex.EnglishNum, EnumOrgcodex.EnglishNonNum
                                                Values(I1) = 0
                                                Messages.Add("Non-numeric hyphenated word skipped: " & Word(I1).Word)
                                        End Select
                                    End If
                                End If
                            End If
                        End If
                    End If
                Else
                    'non-hyphenated number
                    V1 = EnglishValueToCardinal(Word(I1).Word)
                    If V1 >= 0 Then
                        Dim Okay As Boolean = True
                        Select Case ModInfo.Orgcodex
                            Case EnumOrgcodex.EnglishNum, EnumOrgcodex.EnglishNonNum
                                ' In the English modes, "one" is not treated as a number when the
                                ' words around it show a pronoun or article use, as in "the holy
                                ' one", "one another" or "one of whom".
                                Select Case Word(I1).Word.ToUpper
                                    Case "ONE"
                                        If I1 > 1 Then
                                            Select Case Word(I1 - 1).Word.ToUpper
                                                Case "AS", "EVIL", "HOLY", "MIGHTY", "OF", "RIGHTEOUS", "BLESSED", "CHOSEN", "NO", "NOT", "THE", "EVERY", "EACH", "THIS", "LOST", "FIRST", "SECOND", "THIRD"
                                                    Okay = False
                                            End Select
                                        End If

                                        If I1 < Word.Length - 1 Then
                                            Select Case Word(I1 + 1).Word.ToUpper
                                                Case "ANOTHER", "WHO", "DAY", "SABBATH", "IS"
                                                    Okay = False
                                            End Select
                                        End If

                                        If I1 > 1 And I1 < Word.Length - 1 Then
                                            If Word(I1 - 1).Word.ToUpper = "THE" And Word(I1 + 1).Word.ToUpper = "WHO" Then Okay = False
                                        End If

                                        If I1 < Word.Length - 2 Then
                                            If Word(I1 + 1).Word.ToUpper = "OF" And Word(I1 + 2).Word.ToUpper = "WHOM" Then Okay = False
                                        End If
                                End Select
                        End Select

                        If Okay Then
                            Values(I1) = V1
                            'zap uncertain 1/2s, 2/2s, etc.
                            If Values(I1) = 0.5 Then Values(I1 - 1) = 0
                        End If
                    Else
                        ' A singular fraction after "a" is retried in its plural form: "a quarter"
                        ' fails on "QUARTER", matches "QUARTERS" as 4, and is stored as 1 / 4 =
                        ' 0.25.
                        V1 = EnglishValueFromFraction(Word(I1).Word, Word(I1 - 1).Word)
                        If V1 >= 0 Then
                            Measures(I1) = True
                            Values(I1) = 1 / V1
                        Else
                            V1 = EnglishValueFromOrdinal(Word(I1).Word)
                            If V1 >= 0 Then
                                Measures(I1) = True
                                Values(I1) = V1
                                ' An ordinal counts as ordinal when it follows a word other than
                                ' "a" or "one", or when it is "first" or "second". So "the fifth"
                                ' is ordinal, while "one fifth" stays a plain value of 5.
                                If (I1 > 1 AndAlso (Word(I1 - 1).Word.ToUpper <> "A" And Word(I1 - 1).Word.ToUpper <> "ONE")) Or Word(I1).Word.ToUpper = "FIRST" Or Word(I1).Word.ToUpper = "SECOND" Then Numbers(I1) = True
                            Else
                                ' Any other word ends the current measure, except "and" or "a",
                                ' which end it only when they follow an ordinal.
                                Select Case Word(I1).Word.ToUpper
                                    Case "AND", "A"
                                        If Numbers(I1 - 1) Then Measures(I1) = True
                                    Case Else
                                        Measures(I1) = True
                                End Select
                            End If
                        End If
                    End If
                End If
            End If
            ' An "and" after a plain positive number becomes the -1 joiner. In "two hundred and
            ' five", the "and" follows 100 and so joins it to the 5.
            If Word(I1).Word.ToUpper = "AND" And Values(I1 - 1) > 0 And Not Numbers(I1 - 1) Then Values(I1) = -1
            ' When a joiner "and" is followed by a word that is not a number, it is turned back to
            ' 0, so the measure closes there.
            If Values(I1 - 1) = -1 And Values(I1) = 0 Then Values(I1 - 1) = 0
            ' A value of exactly 1 ends its measure unless the next word is hundred or thousand.
            ' "one thousand" is kept together, but a lone "one" stands alone.
            If Values(I1 - 1) = 1 And Values(I1) <> 100 And Values(I1) <> 1000 Then Measures(I1 - 1) = True

            'delimit setting last value
            If Word(I1).Aft.Trim <> "" Or I1 = Word.GetUpperBound(0) Then Measures(I1) = True
        Next

        'pick complete measures

        Dim I3 As Integer = 1
        Dim Sum As Single
        Dim I5 As Integer
        ' The second pass adds up consecutive values. I3 is where the current run starts, I5 is
        ' its last positive word, and Sum is the running total.
        For I4 As Integer = 1 To Word.GetUpperBound(0)
            If Values(I4) > 0 And Sum = 0 Then I3 = I4
            ' Hundred and thousand multiply the running total instead of adding to it: "two
            ' hundred and five" gives 2, then 2 * 100 = 200, skips the -1 joiner, and adds 5 for
            ' 205.
            If (Values(I4) = 100 Or Values(I4) = 1000) And Sum > 0 Then
                Sum = Sum * Values(I4)
            ElseIf Values(I4) <> -1 Then
                Sum += Values(I4)
            End If
            If Values(I4) > 0 Then I5 = I4
            ' A run is closed and may be recorded when its closing word has a measure flag, or is
            ' not a number, while Sum is positive.
            If (Measures(I4) And Sum > 0) Or (Values(I4) = 0 And Sum > 0) Then
                Dim J As Integer = 0
                Dim T As String = String.Empty
                Select Case Word(I3).Word.ToUpper
                    Case "THIRD", "QUARTER", "TENTH", "HUNDRED", "THOUSAND"
                        ' For "a third", "a quarter", "a hundred" and the like, the leading "A"
                        ' goes into the text, and J widens the location by one word to the left.
                        If I3 > 1 AndAlso Word(I3 - 1).Word.ToUpper = "A" Then T = "A " : J = 1
                End Select
                Dim Certain As Boolean = True
                ' Punctuation before or after any word in the run except the last makes it
                ' uncertain, and the run is dropped; this keeps separate phrases from being
                ' joined.
                For I As Integer = I3 To I5
                    T &= Word(I).Word & " "
                    If I <> I5 AndAlso (Word(I).Bef.Trim <> "" Or Word(I).Aft.Trim <> "") Then
                        Certain = False : Exit For
                    End If
                Next
                Dim WritingOrdinal As Boolean = False
                Select Case ModInfo.Orgcodex
                    Case EnumOrgcodex.EnglishWordsNum, EnumOrgcodex.EnglishWordsNonNum
                        WritingOrdinal = True
                End Select
                If Certain Then
                    ' Outside the EnglishWords modes, runs that end on an ordinal are not
                    ' recorded.
                    If WritingOrdinal Or Not Numbers(I4) Then
                        ReDim Preserve _EnglishValue(_EnglishValueCount)
                        With _EnglishValue(_EnglishValueCount)
                            .Text = T
                            .Value = Sum
                            ReDim .Locations(0)
                            .Locations(0).Wpos = I3 - J
                            .Locations(0).Wlen = I5 - I3 + 1 + J
                            ' The list is chosen by the ordinal flag of the closing word I4.
                            If Numbers(I4) Then
                                .Listid = EnumListid.Ordinals
                            Else
                                .Listid = EnumListid.Numbers
                            End If
                        End With
                        _EnglishValueCount += 1
                    End If
                End If
                ' Sum is reset whether or not the run was recorded, so the next positive value
                ' starts a new run.
                Sum = 0
            End If
        Next

        ' If no run was recorded, the array was never allocated and the result is Nothing.
        Return _EnglishValue
    End Function

    ''' <summary>
    ''' Each word table is laid out as value-then-word pairs. The uppercased argument is looked up,
    ''' and the entry just before it gives the numeric value; the result is -1 when the word is
    ''' absent or that entry is not a positive number.
    ''' </summary>
    Private Function EnglishValueFind(Words() As String, Arg As String) As Single
        EnglishValueFind = -1
        Dim I As Integer = Array.IndexOf(Words, Arg.ToUpper)
        If I >= 0 AndAlso Val(Words(I - 1)) > 0 Then EnglishValueFind = CSng(Words(I - 1))
    End Function

    Private Function EnglishValueToCardinal(Arg As String) As Single
        'cardinal numbers
        EnglishValueToCardinal = EnglishValueFind(CardinalWords, Arg)
    End Function

    Private Function EnglishValueFromFraction(Arg As String, WordBefore As String) As Single
        'fraction numbers
        Dim Fractions() As String =
            {"2", "HALF",
             "3", "THIRDS",
             "4", "FOURTHS",
             "4", "QUARTERS",
             "5", "FIFTHS",
             "6", "SIXTHS",
             "7", "SEVENTHS",
             "8", "EIGHTHS",
             "9", "NINTHS",
             "10", "TENTHS",
             "100", "HUNDREDTHS"}
        EnglishValueFromFraction = EnglishValueFind(Fractions, Arg)
        If EnglishValueFromFraction = -1 Then
            ' Only a word before that is exactly "a" triggers the plural retry; this is how the
            ' singular "third" in "a third" gets the value 3.
            If WordBefore <> "" AndAlso WordBefore.ToUpper = "A" Then EnglishValueFromFraction = EnglishValueFind(Fractions, Arg & "S")
        End If
    End Function

    Private Function EnglishValueFromOrdinal(Arg As String) As Single
        'ordinal numbers
        Dim Ordinals() As String =
            {"1", "FIRST",
             "2", "SECOND",
             "3", "THIRD",
             "4", "FOURTH",
             "5", "FIFTH",
             "6", "SIXTH",
             "7", "SEVENTH",
             "8", "EIGHTH",
             "9", "NINTH",
             "10", "TENTH",
             "11", "ELEVENTH",
             "12", "TWELFTH",
             "13", "THIRTEENTH",
             "14", "FOURTEENTH",
             "15", "FIFTEENTH",
             "16", "SIXTEENTH",
             "17", "SEVENTEENTH",
             "18", "EIGHTEENTH",
             "19", "NINETEENTH",
             "20", "TWENTIETH",
             "30", "THIRTIETH",
             "40", "FORTIETH",
             "50", "FIFTIETH",
             "60", "SIXTIETH",
             "70", "SEVENTIETH",
             "80", "EIGHTIETH",
             "90", "NINETIETH",
             "100", "HUNDREDTH",
             "1000", "THOUSANDTH"}
        Return EnglishValueFind(Ordinals, Arg)
    End Function

    Public Function EnglishOrdinalFromValue(Arg As Integer) As String
        'convert numeric value to ordinal for English, e.g. 31 to "THIRTY-FIRST"
        EnglishOrdinalFromValue = String.Empty

        Dim OnesWords() As String = {"", "FIRST", "SECOND", "THIRD", "FOURTH", "FIFTH", "SIXTH", "SEVENTH", "EIGHTH", "NINTH"}
        Dim TensWords() As String = {"", "", "TWENTY", "THIRTY", "FORTY", "FIFTY", "SIXTY", "SEVENTY", "EIGHTY", "NINETY"}
        ' Select Case True takes the first band that fits, so the order of these cases matters.
        Select Case True
            Case Arg < 10
                'zero to nine
                EnglishOrdinalFromValue = OnesWords(Arg)
            Case Arg <= 19
                'ten to nineteen
                Dim TeensWords() As String = {"TENTH", "ELEVENTH", "TWELFTH", "THIRTEENTH", "FOURTEENTH", "FIFTEENTH", "SIXTEENTH", "SEVENTEENTH", "EIGHTEENTH", "NINETEENTH"}
                EnglishOrdinalFromValue = TeensWords(Arg - 10)
            ' For multiples of ten from 20 to 90, the last letter of the tens word is dropped and
            ' "IETH" is added: "TWENTY" becomes "TWENT" and then "TWENTIETH".
            Case Arg <= 90 And Arg.ToString.Substring(Arg.ToString.Length - 1, 1) = "0"
                'twentieth to ninetieth
                Dim TensN As Integer = CInt(Val(Arg.ToString.Substring(0, 1)))
                EnglishOrdinalFromValue = TensWords(TensN).Substring(0, TensWords(TensN).Length - 1) & "IETH"
            ' Other values from 21 to 99 join the tens and ones words with a hyphen: 45 gives
            ' TensN 4, OnesN 5 and "FORTY-FIFTH". Values of 100 and above match no case and give
            ' an empty string.
            Case Arg >= 21 And Arg <= 99
                'twenty-first and higher
                Dim TensN As Integer = CInt(Val(Arg.ToString.Substring(0, 1)))
                Dim OnesN As Integer = Arg - (TensN * 10)
                EnglishOrdinalFromValue = TensWords(TensN) & "-" & OnesWords(OnesN)
        End Select
    End Function

    'Lists

    Public Function ListsFindSections(Range As StructRange) As List(Of StructEntry)
        Dim ListStructEntry As New List(Of StructEntry)
        Dim Sectionxs As New List(Of Integer)
        ' Verses are visited in the order RangeRefxs gives them, and one entry is made per section
        ' the first time any of its verses is seen.
        For Each Refx As Integer In RangeRefxs(Range, True)
            If Sectionxs.Contains(TextData.Verses(Refx)._Sectionx) = False Then
                Sectionxs.Add(TextData.Verses(Refx)._Sectionx)
                Dim MyStructEntry As New StructEntry
                MyStructEntry.Listid = EnumListid.Sections
                MyStructEntry.Text = TextData.Sections(TextData.Verses(Refx)._Sectionx).Heading
                ReDim MyStructEntry.Locations(0)
                ' The location runs from the section's first verse to its last, and Wpos is the
                ' heading's Offset within that section.
                MyStructEntry.Locations(0).Refx = TextData.Sections(TextData.Verses(Refx)._Sectionx).RefxLow
                MyStructEntry.Locations(0).Wpos = TextData.Sections(TextData.Verses(Refx)._Sectionx).Offset
                ' The word length comes from IndexOfCount of spaces in the heading text.
                MyStructEntry.Locations(0).Wlen = IndexOfCount(TextData.Sections(TextData.Verses(Refx)._Sectionx).Heading, " ")
                MyStructEntry.Locations(0).RefxTo = TextData.Sections(TextData.Verses(Refx)._Sectionx).RefxHigh
                MyStructEntry.TextDisplay = MyStructEntry.Text
                MyStructEntry.DisplayRefs = TextData.Sections(TextData.Verses(Refx)._Sectionx).RefRange
                ' DisplayRefxs starts as an empty list, and DisplayRefs takes the section's own
                ' reference range.
                MyStructEntry.DisplayRefxs = New List(Of Integer)
                ListStructEntry.Add(MyStructEntry)
            End If
        Next
        Return ListStructEntry
    End Function

    Public Function ListsFindParentheticals(Range As StructRange, Sortorder As EnumSortOrder) As List(Of StructEntry)
        Dim ListStructEntry As New List(Of StructEntry)
        Dim Offset, R, P As Integer
        Dim T As String
        ' Every verse from 1 onward is scanned, whatever the range; the range only filters where
        ' each parenthetical starts.
        R = 1
        Do
            ' Offset lets the search continue in the same verse after each closing parenthesis
            ' that has already been found.
            P = TextData.Verses(R).Text.IndexOf("(", Offset)
            If P >= 0 Then
                Dim R2 As Integer = R
                Dim P2 As Integer = P
                T = String.Empty
' Characters are added one at a time up to and including ")". At the end of a verse, a space is
' added and the scan moves to the start of the next verse, so one parenthetical can span several
' verses.
E11:            T &= TextData.Verses(R).Text.Substring(P2, 1)
                If TextData.Verses(R).Text.Substring(P2, 1) <> ")" Then
                    If P2 = TextData.Verses(R).Text.Length - 1 Then
                        T &= " "
                        R += 1 : P2 = 0
                    Else
                        P2 += 1
                    End If
                    GoTo E11
                End If
                ' An entry is kept only if its opening parenthesis lies in a verse inside the
                ' range. Both Refx and RefxTo are that starting verse, even when the text ran on
                ' into later verses.
                If RangeRefxIn(Range, R2, False, True) Then
                    Dim MyStructEntry As New StructEntry
                    MyStructEntry.Listid = EnumListid.Parentheticals
                    MyStructEntry.Text = T
                    ReDim MyStructEntry.Locations(0)
                    MyStructEntry.Locations(0).Refx = R2
                    MyStructEntry.Locations(0).RefxTo = R2
                    MyStructEntry.Locations(0).Wpos = PosiToWposFromRefx(R2, P)
                    MyStructEntry.Locations(0).Wlen = StringWordCount(MyStructEntry.Text)
                    ListStructEntry.Add(MyStructEntry)
                End If
                T = ""
                ' R may have moved forward while collecting, so the next search starts from the
                ' closing parenthesis in whichever verse holds it.
                Offset = P2
            Else
                R += 1
                Offset = 0
            End If
        Loop Until R > TextData.Verses.GetUpperBound(0)
        Dim ListStructEntrySorted As New List(Of StructEntry)
        If ListStructEntry.Count > 0 Then
            Dim MyStructEntry() As StructEntry = ListStructEntry.ToArray
            ' Entries are collected in text order and then sorted by IComparerSortEntry using the
            ' requested sort order.
            Array.Sort(MyStructEntry, New IComparerSortEntry(Sortorder))
            ListStructEntrySorted.AddRange(MyStructEntry)
        End If
        Return ListStructEntrySorted
    End Function

    Public Function ListsFindSentences(Range As StructRange, Listid As EnumListid) As List(Of StructEntry)
        Dim ListStructEntry As New List(Of StructEntry)
        Dim P1 As Integer
        Dim Word2 As String = String.Empty
        ' Exclamations search for "!" and Questions search for "?".
        Select Case Listid
            Case EnumListid.Exclamations
                Word2 = "!"
            Case EnumListid.Questions
                Word2 = "?"
        End Select
        For Refx As Integer = 1 To TextData.Verses.GetUpperBound(0)
            If RangeRefxIn(Range, Refx, False, True) Then
                Dim T As String
                P1 = -1
' Each mark found in an in-range verse produces one entry; the search then resumes one character
' past it.
Loop5:          P1 = TextData.Verses(Refx).Text.IndexOf(Word2, P1 + 1)
                If P1 <> -1 Then
                    Dim P2 As Integer = P1
                    Dim R2 As Integer = Refx
                    Dim R3 As Integer = Refx
                    T = TextData.Verses(R2).Text.Substring(P2, 1)
Loop6:
                    Dim I As Integer = 0
                    Dim Found As Boolean = False
                    ' Walking backwards from the mark, characters are prepended until a sentence
                    ' start is found. A start is earlier terminal punctuation, a closing smart
                    ' quote after such punctuation, a space after a right single quote, or an
                    ' opening quote. The stopping character is not included.
                    Do Until P2 = 0
                        P2 -= 1
                        Dim Word3, Word4 As String
                        Word3 = TextData.Verses(R2).Text.Substring(P2, 1)
                        Word4 = String.Empty
                        If P2 > 0 Then
                            Word4 = TextData.Verses(R2).Text.Substring(P2 - 1, 1)
                        End If
                        Dim I4 As Integer = TextData.Verses(R2).Text.IndexOf("," & CharSmartQuoteRight & " ") 'comma smart-quote space
                        Select Case True
                            Case Word3 = "!" Or Word3 = "?" Or Word3 = "."
                                Found = True : Exit Do
                            Case Word3 = CharSmartQuoteRight And (Word4 = "!" Or Word4 = "?" Or Word4 = ".")
                                Found = True : Exit Do
                            Case Word3 = " " And Word4 = "’"
                                Found = True : Exit Do
                            Case Word3 = CharSmartQuoteLeft Or Word3 = "‘"
                                Found = True : Exit Do
                        End Select
                        I += 1
                        R3 = R2
                        T = TextData.Verses(R2).Text.Substring(P2, 1) & T
                        ' Reaching the start of a verse counts as a sentence start only when its
                        ' first character is unchanged by ToUpper.
                        If P2 = 0 Then
                            If Word3 = Word3.ToUpper Then Found = True : Exit Do
                        End If
                    Loop

                    ' If no start is found in this verse, the verse number is prepended in
                    ' brackets and the walk goes on from the end of the previous verse. A mark at
                    ' position 0 goes straight to this step.
                    If Not Found Then
                        T = " [" & TextData.Verses(R2).Nbr.ToString & "] " & T
                        R2 -= 1 : P2 = TextData.Verses(R2).Text.Length
                        GoTo Loop6
                    End If

                    Dim MyStructEntry As New StructEntry
                    MyStructEntry.Listid = Listid
                    MyStructEntry.Text = T.Trim
                    ReDim MyStructEntry.Locations(0)
                    ' R3 is the earliest verse that added a character, so the location runs from
                    ' there to the verse that holds the mark.
                    MyStructEntry.Locations(0).Refx = R3
                    ' Wpos comes from the position where the backward walk stopped, in the verse
                    ' where it stopped.
                    MyStructEntry.Locations(0).Wpos = PosiToWposFromRefx(R2, P2)
                    MyStructEntry.Locations(0).Wlen = IndexOfCount(MyStructEntry.Text, " ")
                    MyStructEntry.Locations(0).RefxTo = Refx
                    ListStructEntry.Add(MyStructEntry)
                    GoTo Loop5
                End If
            End If
        Next
        Return ListStructEntry
    End Function

End Module
