Partial Public Module ModCommon
#Region "String"
    Private RandomX As New Random

    Public Function Quotes(ByVal Arg As String) As String
        Return """" & Arg & """"
    End Function

    ''' <summary>
    ''' Returns the text before the first Delim and puts the text after it in Rest. Without Delim
    ''' the whole text is returned and Rest is blank.
    ''' </summary>
    Public Function Truncate(ByVal Arg As String, ByVal Delim As String, Optional ByRef Rest As String = "") As String
        Dim Index As Integer = Arg.IndexOf(Delim)
        If Index < 0 Then
            Rest = String.Empty
            Return Arg
        End If
        Rest = Arg.Substring(Index + Delim.Length)
        Return Arg.Substring(0, Index)
    End Function

    Public Function Truncate(ByVal Arg As Double) As Double
        Return Math.Truncate(Arg)
    End Function

    Public Function IsAlpha(ByVal Chr As String, ByVal Extra As String) As Boolean
        Return Chr <> "" AndAlso (Char.IsLetter(Chr, 0) OrElse (Extra <> "" AndAlso Extra.Contains(Chr)))
    End Function

    Public Sub StringAddDelim(ByRef Arg As String, ByVal Delim As String)
        If Arg <> "" Then Arg &= Delim
    End Sub

    Public Function IndexOfCount(ByVal Arg As String, ByVal Find As String) As Integer
        Dim Count As Integer
        Dim Index As Integer = Arg.IndexOf(Find)
        Do While Index >= 0 And Find <> ""
            Count += 1
            Index = Arg.IndexOf(Find, Index + Find.Length)
        Loop
        Return Count
    End Function

    ''' <summary>
    ''' Replaces Length characters from the 0-based Start (as IndexOf gives it) with Repl, which may
    ''' be longer or shorter.
    ''' </summary>
    Public Function MidEquals(ByVal Arg As String, ByVal Start As Integer, ByVal Length As Integer, ByVal Repl As String) As String
        Length = Math.Min(Length, Arg.Length - Start)
        Return Arg.Substring(0, Start) & Repl & Arg.Substring(Start + Length)
    End Function

    Public Function StringCreate(ByVal Chr As String, ByVal Count As Integer) As String
        Return New String(CChar(Chr), Count)
    End Function

    ''' <summary>
    ''' Takes every Brackets pair (such as "&lt;&gt;") that opens from Start out of Arg and returns
    ''' the rest; Tag gets the first bracketed text, brackets included. Length -1 searches to the end.
    ''' </summary>
    Public Function BracketsDelete(ByVal Brackets As String, ByVal Arg As String, Optional ByRef Tag As String = "", Optional ByVal Start As Integer = 0, Optional ByVal Length As Integer = -1, Optional ByVal Trim As Boolean = False) As String
        Dim Limit As Integer = If(Length < 0, Arg.Length, Start + Length)
        Tag = String.Empty
        Do
            Dim Open As Integer = Arg.IndexOf(Brackets.Substring(0, 1), Start, Math.Max(0, Math.Min(Limit, Arg.Length) - Start))
            Dim Close As Integer = If(Open < 0, -1, Arg.IndexOf(Brackets.Substring(1, 1), Open))
            If Close < 0 Then Exit Do
            If Tag = "" Then Tag = Arg.Substring(Open, Close - Open + 1)
            Arg = Arg.Remove(Open, Close - Open + 1)
            Limit -= Close - Open + 1
        Loop
        Return If(Trim, Arg.Trim, Arg)
    End Function

    Public Function StringCase(ByVal Arg As String, ByVal Casing As EnumCase) As String
        If Arg = "" Then Return Arg
        Select Case Casing
            Case EnumCase.Lower : Return Arg.ToLower
            Case EnumCase.Upper : Return Arg.ToUpper
            Case EnumCase.Sentence : Return Arg.Substring(0, 1).ToUpper & Arg.Substring(1).ToLower
            Case EnumCase.FirstLetterCapIgnoreRest : Return Arg.Substring(0, 1).ToUpper & Arg.Substring(1)
            Case EnumCase.Proper : Return StrConv(Arg, VbStrConv.ProperCase)
        End Select
        Return Arg
    End Function

    Public Function StringReplaceAll(ByVal Arg As String, ByVal Find As String, ByVal Repl As String) As String
        If Find = "" Then Return Arg
        If Repl.Contains(Find) Then Return Arg.Replace(Find, Repl)
        Do While Arg.Contains(Find)
            Arg = Arg.Replace(Find, Repl)
        Loop
        Return Arg
    End Function

    ''' <summary>
    ''' Returns the text between the first StartText and the next EndText after it, trimmed of
    ''' spaces and quotes. With Consume the line is cut after EndText, so the same call finds the
    ''' next match. Blank when either is missing.
    ''' </summary>
    Public Function StringGetTextBetween(ByRef Line As String, ByVal StartText As String, ByVal EndText As String, ByVal Consume As Boolean) As String
        Dim Start As Integer = Line.IndexOf(StartText)
        If Start < 0 Then Return String.Empty
        Start += StartText.Length
        Dim Finish As Integer = Line.IndexOf(EndText, Start)
        If Finish < 0 Then Return String.Empty
        StringGetTextBetween = Line.Substring(Start, Finish - Start).Trim.Trim(""""c)
        If Consume Then Line = Line.Substring(Finish + EndText.Length)
    End Function

    Public Function BibleBowlQuiz(ByVal Orgcodex As EnumOrgcodex) As String
        Select Case OrgcodexGetFamily(Orgcodex)
            Case EnumOrgcodex.BBX, EnumOrgcodex.SA, EnumOrgcodex.WBB, EnumOrgcodex.NBB : Return "Bible Bowl"
            Case Else : Return "Bible Quiz"
        End Select
    End Function
#End Region

#Region "Number"
    ''' <summary>
    ''' Rounds to Digits decimal places, up when Up is set and down otherwise.
    ''' </summary>
    Public Function IntegerRoundUD(ByVal Arg As Double, ByVal Digits As Integer, ByVal Up As Boolean) As Double
        Dim Scale As Double = 10 ^ Digits
        Return If(Up, Math.Ceiling(Math.Round(Arg * Scale, 6)), Math.Floor(Math.Round(Arg * Scale, 6))) / Scale
    End Function

    ''' <summary>
    ''' A random integer from Low to High; a High below Low has no upper limit.
    ''' </summary>
    Public Function RandomGet(ByVal Low As Integer, ByVal High As Integer) As Integer
        If High < Low Then Return RandomX.Next(Low, Integer.MaxValue)
        Return RandomX.Next(Low, High + 1)
    End Function

    ''' <summary>
    ''' A random index from Low to High that Used does not mark and that is not Exclude; the index
    ''' is then marked. -1 when every index is used.
    ''' </summary>
    Public Function RandomGetUsed(ByVal Low As Integer, ByVal High As Integer, ByVal Used() As Boolean, ByVal Exclude As Integer) As Integer
        Dim Free As New List(Of Integer)
        For Ix = Low To High
            If Not Used(Ix) And Ix <> Exclude Then Free.Add(Ix)
        Next
        If Free.Count = 0 Then Return -1
        RandomGetUsed = Free(RandomX.Next(Free.Count))
        Used(RandomGetUsed) = True
    End Function

    ''' <summary>
    ''' The same, with the used indexes kept in a list, to which the index drawn is added.
    ''' </summary>
    Public Function RandomGetUsed(ByVal Low As Integer, ByVal High As Integer, ByVal Used As List(Of Integer), ByVal Exclude As Integer) As Integer
        Dim Free As List(Of Integer) = Enumerable.Range(Low, Math.Max(0, High - Low + 1)).Where(Function(Ix) Not Used.Contains(Ix) And Ix <> Exclude).ToList
        If Free.Count = 0 Then Return -1
        RandomGetUsed = Free(RandomX.Next(Free.Count))
        Used.Add(RandomGetUsed)
    End Function
#End Region
End Module
