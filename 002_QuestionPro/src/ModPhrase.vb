Public Module ModPhrase
    Public Structure StructPhraseList
        Public Wlen As Integer
        Public Phrases As List(Of StructPhrase)

    End Structure
    Public Structure StructPhrase
        Public Wpos As Integer
        Public Wlen As Integer
        Public Posi As Integer
        Public Length As Integer
        Public Text As String

    End Structure
    ''' <summary>
    ''' get the text of passed reference and returns as list(of String) Words
    ''' </summary>
    ''' <param name="Refx">Reference index for ModSt.Textdata.Verses </param>
    ''' <returns>Returns the words of verse specified</returns>
    ''' <remarks></remarks>
    Public Function VerseWordsGet(ByVal Refx As Integer) As List(Of String)
        Dim Words As New List(Of String), i As Integer
        Dim t As String, ParsesX() As StructParse

        t = ModSt.TextData.Verses(Refx).Text
        ParsesX = ParseGeneric(t, 0, False, "")
        ' Element 0 of the parses is skipped, so words start at index 1. Words are upper-cased so
        ' comparisons ignore case.
        For i = 1 To ParsesX.Length - 1
            Words.Add(ParsesX(i).Word.ToUpper)
        Next
        Return Words

    End Function
    ''' <summary>
    ''' Get the phrases from parsed text. Use this for getting phrases of Phraser and 
    ''' Phrase differentiator
    ''' </summary>
    ''' <param name="Arg">The string to be parsed. All the parses will be searched for phrases</param>
    ''' <param name="SmallestWlen">The smallest number of words in the phrase to be searched</param>
    ''' <returns>Returns a list of Structphraselists</returns>
    ''' <remarks></remarks>
    Public Function PhraseListsGet(ByVal Arg As String, ByVal SmallestWlen As Integer) _
                            As List(Of StructPhraseList)

        Dim Phrase As String, ParsesX() As StructParse
        Dim StructPhraseListX As StructPhraseList, StructPhraseX As StructPhrase
        Dim StructPhraseLists As New List(Of StructPhraseList)

        If Arg = "" Then Return StructPhraseLists
        'get the elements of parses
        ParsesX = ParseGeneric(Arg, 0, False, "")
        'do this for wlen and decrement words length
        For wlen As Integer = ParsesX.Length - 1 To 1 Step -1
            StructPhraseListX = New StructPhraseList
            StructPhraseListX.Wlen = wlen
            StructPhraseListX.Phrases = New List(Of StructPhrase)
            'do this for parses
            'add phrase start with each parses
            For WposX As Integer = 1 To ParsesX.GetUpperBound(0)
                'end wpos must not be beyond the parses end + 1
                If WposX + wlen - 1 > ParsesX.GetUpperBound(0) Then
                    Exit For
                End If
                Phrase = ParsesJoin(ParsesX, WposX, WposX + wlen - 1).Trim
                Dim key As String = WposX.ToString("000") & "~" & wlen.ToString("000") & "~" & Phrase
                ' Posi and Length stay 0 here; only Wpos, Wlen and Text are set.
                StructPhraseX = New StructPhrase
                StructPhraseX.Wpos = WposX
                StructPhraseX.Wlen = wlen
                StructPhraseX.Text = Phrase
                StructPhraseListX.Phrases.Add(StructPhraseX)
            Next

            StructPhraseLists.Add(StructPhraseListX)
            If wlen = SmallestWlen Then Exit For
        Next

        Return StructPhraseLists

    End Function
    ''' <summary>
    ''' Verse grammarchecker. Get the phrases used in this verse.
    ''' </summary>
    ''' <param name="OriginalPhraseLists"> list of phraselists of original text</param>
    ''' <param name="ComparisonPhraseLists">list of phraselists of comparison text</param>
    ''' <returns>Returns list of StructPhrase the comparison of which are the same as the original</returns>
    ''' <remarks></remarks>
    Public Function PhraseListsGetSamePhrases(ByVal OriginalPhraseLists As List(Of StructPhraseList),
                                           ByVal ComparisonPhraseLists As List(Of StructPhraseList)) As List(Of StructPhrase)

        Dim StructPhrases As New List(Of StructPhrase), PhraseLocks As New List(Of Integer)

        'Do this for the original phrases
        For Each OriginalPhraseList As StructPhraseList In OriginalPhraseLists
            'get from the biggest to the smallest
            Dim ComparisonPhrases As List(Of StructPhrase) = _
                                 PhraseListFilter(ComparisonPhraseLists, OriginalPhraseList.Wlen)
            'if there is no comparison phrase of wlen, continue to look again
            If Not (OriginalPhraseList.Phrases.Count > 0 And ComparisonPhrases.Count > 0) Then Continue For
            'look for phrases similar with original
            For Each OriginalPhrase As StructPhrase In OriginalPhraseList.Phrases
                For Each ComparisonPhrase As StructPhrase In ComparisonPhrases
                    'exit if phrase lock is found. That means it is used already.    
                    If OriginalPhrase.Text = ComparisonPhrase.Text And
                        Math.Abs(OriginalPhrase.Wpos - ComparisonPhrase.Wpos) <= 10 And
                        OriginalPhrase.Wlen > 1 Then
                        Dim include As Boolean = True
                        ' A match is taken only if none of its words in the comparison text is
                        ' already locked, so each word belongs to at most one shared phrase. The
                        ' original lists are walked in the order given, and PhraseListsGet gives
                        ' them longest first, so longer matches claim words before shorter ones.
                        For WposX As Integer = ComparisonPhrase.Wpos To ComparisonPhrase.Wpos + ComparisonPhrase.Wlen - 1
                            If PhraseLocks.Contains(WposX) Then
                                include = False
                                Exit For
                            End If
                        Next
                        If include Then
                            ' The stored phrase carries comparison positions, so the result
                            ' indexes into the comparison text, not the original.
                            StructPhrases.Add(ComparisonPhrase)
                            For WposX As Integer = ComparisonPhrase.Wpos To ComparisonPhrase.Wpos + ComparisonPhrase.Wlen - 1
                                PhraseLocks.Add(WposX)
                            Next
                            ' Each original phrase is matched to at most one comparison phrase,
                            ' and the first unlocked one in list order wins.
                            Exit For
                        End If
                    End If
                Next
            Next
        Next

        Return StructPhrases

    End Function
    ''' <summary>
    ''' Filter the phraselists for the wlen. Get only the phrases of wlen
    ''' </summary>
    ''' <param name="PhrastLists">List of phraselists</param>
    ''' <param name="Wlen">Word length of phraselist requested</param>
    ''' <returns>Returns List of phrases with words length wlen</returns>
    ''' <remarks></remarks>
    Public Function PhraseListFilter(ByVal PhrastLists As List(Of StructPhraseList), ByVal Wlen As Integer) _
                            As List(Of StructPhrase)

        Dim StructPhrases As New List(Of StructPhrase)

        If 0 >= PhrastLists.Count Then
            ' No lists gives an empty list rather than Nothing.
            Return StructPhrases
        Else
            For Each PhraseList As StructPhraseList In PhrastLists
                If PhraseList.Wlen <> Wlen Then
                    Continue For
                Else
                    ' The stored list itself is returned, not a copy, and only the first list with
                    ' this Wlen is used.
                    StructPhrases = PhraseList.Phrases
                    Exit For
                End If
            Next
        End If

        Return StructPhrases

    End Function
    ''' <summary>
    ''' Get the phrases longer by a word (1 sequence is equal to 1 phrase)
    ''' </summary>
    ''' <param name="Arg">The string to be used</param>
    ''' <param name="Phrases">The phrases that are to be removed in the string</param>
    ''' <returns>Returns the differenet phrases in list of phrase</returns>
    ''' <remarks></remarks>
    Public Function PhraseGetDifferent(ByVal Arg As String, ByVal Phrases As List(Of StructPhrase)) _
                         As List(Of StructPhrase)

        Dim StructPhrases As New List(Of StructPhrase)
        Dim Parses() = ParseGeneric(Arg, 0, False, "")

        If Not Parses Is Nothing Then
            For Each Phrase As StructPhrase In Phrases
                For wpos As Integer = Phrase.Wpos To Phrase.Wpos + Phrase.Wlen - 1
                    ' Every phrase's Wpos range must lie within the words of Arg, or the index
                    ' fails, so pass phrases found in this same text.
                    Parses(wpos).Common = True
                Next
            Next
        End If
        If Not Parses Is Nothing AndAlso Parses.GetUpperBound(0) > 0 Then
            Dim BEF As Boolean = False
            Dim WposList As New List(Of Integer)
            Dim WlenList As New List(Of Integer)
            'get the first difference location and number of words
            For wpos As Integer = 1 To Parses.GetUpperBound(0)
                If Not Parses(wpos).Common Then
                    If BEF = False Then
                        BEF = True
                        WposList.Add(wpos)
                        WlenList.Add(1)
                    Else
                        WlenList(WposList.Count - 1) += 1
                    End If
                Else
                    BEF = False

                End If

            Next

            For i As Integer = 0 To WposList.Count - 1
                Dim StructPhrase As New StructPhrase
                StructPhrase.Wpos = WposList(i)
                StructPhrase.Wlen = WlenList(i)
                ' Posi backs up over the text before the first word, and Length is the trimmed
                ' text length; these are the values PhraseUnderline selects.
                StructPhrase.Posi = Parses(WposList(i)).Posi - Parses(WposList(i)).Bef.Length
                StructPhrase.Text = ParsesJoin(Parses, StructPhrase.Wpos, StructPhrase.Wpos +
                                                StructPhrase.Wlen - 1).Trim
                StructPhrase.Length = StructPhrase.Text.Length
                StructPhrases.Add(StructPhrase)
            Next

        End If

        Return StructPhrases

    End Function
    ''' <summary>
    ''' Convert the list of phrases into list of phraselists
    ''' </summary>
    ''' <param name="Phrases">List of phrases to be converted</param>
    ''' <returns>Returns the converted phraselist</returns>
    ''' <remarks></remarks>
    Public Function PhraseConvertToPhraseLists(ByVal Phrases As List(Of StructPhrase)) As List(Of StructPhraseList)

        Dim PhraseLists As New List(Of StructPhraseList), wlen As Integer
        If Phrases.Count > 0 Then
            For Each Phrase As StructPhrase In Phrases
                ' Only adjacent phrases of equal Wlen share a list, and because wlen starts at 0
                ' the first phrase opens one. Lengths 3, 3, 2, 3 give three lists: two phrases of
                ' 3, one of 2, one of 3.
                If Phrase.Wlen <> wlen Then
                    Dim PhraseList As New StructPhraseList
                    PhraseList.Wlen = Phrase.Wlen
                    PhraseList.Phrases = New List(Of StructPhrase)
                    PhraseList.Phrases.Add(Phrase)
                    PhraseLists.Add(PhraseList)
                    wlen = Phrase.Wlen
                Else
                    ' The structure is a copy, so writing it back keeps the stored element in
                    ' step.
                    Dim PhraseList As StructPhraseList = PhraseLists(PhraseLists.Count - 1)
                    PhraseList.Phrases.Add(Phrase)
                    PhraseLists(PhraseLists.Count - 1) = PhraseList
                End If
            Next
        End If

        Return PhraseLists

    End Function
    ''' <summary>
    ''' Underline the given phrases in TextBox 
    ''' </summary>
    ''' <param name="RtxEx">The RichtTextBoxEx of the the text</param>
    ''' <param name="Phrases">List of phrases to be underlined</param>
    ''' <remarks></remarks>
    Public Sub PhraseUnderline(ByVal RtxEx As RichTextBoxEx, ByVal Phrases As List(Of StructPhrase))

        For Each Phrase As StructPhrase In Phrases
            RtxEx.SelectionStart = Phrase.Posi
            RtxEx.SelectionLength = Phrase.Length
            ' The new font has only the underline style, so bold or italic in the selection is
            ' replaced.
            RtxEx.SelectionFont = New Drawing.Font(RtxEx.SelectionFont, FontStyle.Underline)
            RtxEx.SelectionLength = 0
        Next
        ' This leaves nothing selected and the caret at the start.
        RtxEx.SelectionStart = 0

    End Sub
    ''' <summary>
    ''' Get the phraase that doesn't contains all caps words
    ''' </summary>
    ''' <param name="Arg">The string to be phrase; gotton</param>
    ''' <returns>Returns list of phrases with no all caps words</returns>
    ''' <remarks></remarks>
    Public Function PhraseGetWithoutAllCapsWords(ByVal Arg As String) As List(Of StructPhrase)

        Dim StructPhrases As New List(Of StructPhrase)
        ' A space is put between a closing and an opening smart quote that touch, before parsing.
        Arg = Arg.Replace(CharSmartQuoteRight & CharSmartQuoteLeft, CharSmartQuoteRight & " " & CharSmartQuoteLeft)
        Dim GodSyns() = {"I", "O", "LORD", "GOD"}
        Dim ParsesX() As StructParse = ParseGeneric(Arg, 0, False, "")
        Dim MustBeContinued As Boolean
        For i As Integer = 1 To ParsesX.Length - 1
            ' An all-caps word ends the current phrase, except the listed words, which count as
            ' ordinary words. Words with no letters also equal their upper case and so end a
            ' phrase.
            If ParsesX(i).Word = ParsesX(i).Word.ToUpper And Not Array.IndexOf(GodSyns, ParsesX(i).Word) > -1 Then
                MustBeContinued = False
            Else
                ' A word whose preceding text holds an opening smart quote starts a new phrase
                ' even in the middle of a run.
                If Not MustBeContinued Or ParsesX(i).Bef.Contains(CharSmartQuoteLeft) Then
                    Dim Structphrase As New StructPhrase
                    Structphrase.Wpos = i
                    StructPhrases.Add(Structphrase)
                End If
                MustBeContinued = True
                ' The branch above always runs for the first kept word, so a last phrase exists
                ' here.
                Dim LastPhrase As StructPhrase = StructPhrases(StructPhrases.Count - 1)
                With LastPhrase
                    .Text &= ParsesJoin(ParsesX, i, i)
                    .Wlen += 1
                End With
                StructPhrases(StructPhrases.Count - 1) = LastPhrase
            End If
        Next

        Return StructPhrases

    End Function
    ''' <summary>
    ''' Get the phrases that are not marked as commons in their attributes
    ''' </summary>
    ''' <param name="Parses">The parses whose attribute will be used for filtering</param>
    ''' <returns>Returns the list of phrases that are not marked common</returns>
    ''' <remarks></remarks>
    Public Function PhraseGetNotMarked(ByVal Parses() As StructParse) As List(Of StructPhrase)
        Dim StructPhrases As New List(Of StructPhrase), MustContinue As Boolean

        ' Runs of words not marked Common become phrases, and a marked word ends the run.
        For wpos As Integer = 1 To Parses.Length - 1
            If Parses(wpos).Common Then
                MustContinue = False
            Else
                If Not MustContinue Then
                    Dim StructPhrase As New StructPhrase
                    StructPhrase.Wpos = wpos
                    StructPhrases.Add(StructPhrase)
                End If

                Dim LastPhrase As StructPhrase = StructPhrases(StructPhrases.Count - 1)
                With LastPhrase
                    .Text &= ParsesJoin(Parses, wpos, wpos)
                    .Wlen += 1
                End With
                StructPhrases(StructPhrases.Count - 1) = LastPhrase
                MustContinue = True
            End If

        Next

        Return StructPhrases

    End Function

    Public Function VerbiageForMemoryVerse() As String
        Dim Menu As String = String.Empty
        ' The label depends on the organization, and any code not listed gets "Memory Verses".
        Select Case ModInfo.Orgcodex
            Case EnumOrgcodex.AG
                Menu = "Primary Verses"
            Case EnumOrgcodex.MACSA, EnumOrgcodex.OVBQ
                Menu = "FTVs"
            Case EnumOrgcodex.FM, EnumOrgcodex.BQF
                Menu = "Quotes"
            Case EnumOrgcodex.CMA
                Menu = "Key Verses"
            Case Else
                Menu = "Memory Verses"
        End Select
        Return Menu
    End Function
End Module
