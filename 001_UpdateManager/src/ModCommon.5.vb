' Shared module helpers for drawing rounded, labelled code badges, mapping the EnumOrgcodex and
' EnumDivision values to names, colours, wording and division lists, reading one section of an
' INI-style file, and driving a status-bar message and progress display. Much of the lookup code
' reads the global ModInfo.Orgcodex rather than a parameter, so its results change with the
' current code. Division handling relies on the enum naming rule that a division is named after
' its code, optionally followed by "_" and a suffix. StatusBarInit stores the status-bar controls
' in module fields, and UpdateMessage and UpdateProgress then write to those fields, so
' StatusBarInit has to run first.
Imports System.Drawing.Drawing2D
Imports System.Drawing.Text

Partial Public Module ModCommon
#Region "Info"

    ' Fields
#End Region

#Region "Class"
#Region "Statusbar"
  
#End Region
#End Region

#Region "Color"
    ''' <summary>
    ''' Fills a rounded shape built by RectangleRoundedGetPath, then centres Text over it, shrinking
    ''' the font until the text fits; when Font is Nothing, FONTNAME_ARIAL at 12 points is used
    ''' instead.
    ''' </summary>
    Private Sub RectangleRoundedFill(ByVal g As Graphics, ByVal Font As Font, ByVal Text As String, ByVal Rect As Rectangle, ByVal Backcolor As Color, ByVal Forecolor As Color, ByVal ArcSize As Integer, ByVal Border As Boolean)
        Using path As GraphicsPath = New GraphicsPath
            RectangleRoundedGetPath(path, Rect, ArcSize, Border)
            Using fillBrush As New SolidBrush(Backcolor)
                g.FillPath(fillBrush, path)
            End Using
        End Using
        If Text <> "" Then
            If Font Is Nothing Then Font = New Font(FONTNAME_ARIAL, 12)
            Dim brush As New SolidBrush(Forecolor)
            Dim sf As New StringFormat With {
                .LineAlignment = StringAlignment.Center,
                .Alignment = StringAlignment.Center
            }
            ' The text box starts one pixel left of and above Rect, and reaches one pixel past its
            ' right edge and three pixels past its bottom edge, so glyphs get a little room before
            ' DrawStringShrink makes the font smaller.
            Dim rect0 As Rectangle = New Rectangle(Rect.X - 1, Rect.Y - 1, Rect.Width + 2, Rect.Height + 4)
            DrawStringShrink(g, Text, Font, brush, rect0, sf, 0.5)
            brush.Dispose()
            sf.Dispose()
        End If
    End Sub
    ''' <summary>
    ''' Outlines the same rounded path that RectangleRoundedFill fills, using a one-pixel pen in the
    ''' given colour.
    ''' </summary>
    Private Sub RectangleRoundedBorder(ByVal g As Graphics, ByVal Rect As Rectangle, ByVal Backcolor As Color, ByVal ArcSize As Integer, ByVal Border As Boolean)
        Using path As GraphicsPath = New GraphicsPath
            RectangleRoundedGetPath(path, Rect, ArcSize, Border)
            Using borderPen As New Pen(Backcolor)
                g.DrawPath(borderPen, path)
            End Using
        End Using
    End Sub
    ''' <summary>
    ''' ArcSize is the side length of the square that each corner arc is drawn in, so the corner
    ''' radius is half of it. With Border set, the shape grows by one pixel on every side.
    ''' </summary>
    Private Sub RectangleRoundedGetPath(ByVal Path As GraphicsPath, ByVal Rect As Rectangle, ByVal ArcSize As Integer, ByVal Border As Boolean)
        Dim borderWidth As Integer
        If Border Then borderWidth = 1

        With Path
            .StartFigure()
            Dim TopY As Integer = Rect.Y - borderWidth
            Dim LeftX As Integer = Rect.X - borderWidth
            ' Example without border, for Rect (1,1,28,14) and ArcSize 7: the arcs sit at x 1 and
            ' 22 and at y 1 and 8, so the shape spans x 1 to 29 and y 1 to 15.
            Dim BottomArcY As Integer = Rect.Y + Rect.Height - ArcSize + borderWidth
            Dim RightArcX As Integer = Rect.X + Rect.Width - ArcSize + borderWidth
            ' The arcs are added clockwise from the top-left corner. GraphicsPath joins each arc
            ' to the previous one with a straight side, and CloseFigure adds the last side back to
            ' the start.
            .AddArc(New Rectangle(LeftX, TopY, ArcSize, ArcSize), 180, 90)
            .AddArc(New Rectangle(RightArcX, TopY, ArcSize, ArcSize), 270, 90)
            .AddArc(New Rectangle(RightArcX, BottomArcY, ArcSize, ArcSize), 0, 90)
            .AddArc(New Rectangle(LeftX, BottomArcY, ArcSize, ArcSize), 90, 90)
            .CloseFigure()
        End With
    End Sub
    ''' <summary>
    ''' Builds "#RRGGBB" in uppercase and drops alpha; for example, (255,128,0) gives "#FF8000".
    ''' </summary>
    Public Function ColorToHexString(ByVal Color As Color) As String
        Dim HexChars As Char() = {"0"c, "1"c, "2"c, "3"c,
                            "4"c, "5"c, "6"c, "7"c,
                            "8"c, "9"c, "A"c, "B"c,
                            "C"c, "D"c, "E"c, "F"c}
        Dim bytes As Byte() = New Byte(2) {Color.R, Color.G, Color.B}
        Dim shades As Char() = New Char(((bytes.Length * 2) - 1)) {}
        For x As Integer = 0 To (bytes.Length) - 1
            Dim b As Integer = bytes(x)
            ' The high nibble comes first: 128 >> 4 = 8 gives "8", and 128 And &HF = 0 gives "0".
            shades(x * 2) = HexChars(b >> 4)
            shades(x * 2 + 1) = HexChars(b And &HF)
        Next
        ColorToHexString = "#" + New String(shades)
    End Function
#End Region
#Region "Orgcodex"
    ''' <summary>
    ''' Matches Arg against each enum name exactly, with case counted. When nothing matches, the
    ''' result stays -1 cast to EnumOrgcodex.
    ''' </summary>
    Public Function OrgcodeOrgcodex(ByVal Arg As String) As EnumOrgcodex
        OrgcodeOrgcodex = -1
        For Each org As EnumOrgcodex In [Enum].GetValues(GetType(EnumOrgcodex))
            If org.ToString = Arg Then
                OrgcodeOrgcodex = org
                Exit For
            End If
        Next
    End Function
    ''' <summary>
    ''' Returns the names of the divisions for Orgcodex's family, leaving out any "_ALL" entries,
    ''' because DivisionList is called with IncludeAll False.
    ''' </summary>
    Public Function OrgcodexGetDrivers(ByVal Orgcodex As EnumOrgcodex) As List(Of String)
        OrgcodexGetDrivers = New List(Of String)
        Dim Divisions As List(Of EnumDivision) = DivisionList(Orgcodex, False)
        For Each div As EnumDivision In Divisions
            OrgcodexGetDrivers.Add(div.ToString)
        Next
    End Function
    ''' <summary>
    ''' BBB and BBT both map to BBX, which lets them share the BBX divisions in DivisionList. Every
    ''' other value maps to itself.
    ''' </summary>
    Public Function OrgcodexGetFamily(ByVal Orgcodex As EnumOrgcodex) As EnumOrgcodex
        OrgcodexGetFamily = Orgcodex
        Select Case Orgcodex
            Case EnumOrgcodex.BBB, EnumOrgcodex.BBT : OrgcodexGetFamily = EnumOrgcodex.BBX
            Case EnumOrgcodex.AG : OrgcodexGetFamily = EnumOrgcodex.AG
            Case EnumOrgcodex.PH : OrgcodexGetFamily = EnumOrgcodex.PH
            Case Else : OrgcodexGetFamily = Orgcodex
        End Select
    End Function

    Public Function OrgcodexGetSubs(ByVal Orgcodex As EnumOrgcodex) As List(Of EnumOrgcodex)
        Dim Orgs As EnumOrgcodex() = Nothing
        Select Case Orgcodex
            ' A value of -1 leaves Orgs as Nothing, so the result is an empty list.
            Case -1 'All
            ' Any member of the BBX family expands to both BBT and BBB, and UPCI expands to UPCJR
            ' and UPCSR. Any other value gives a one-item list holding itself.
            Case EnumOrgcodex.BBX, EnumOrgcodex.BBT, EnumOrgcodex.BBB : Orgs = New EnumOrgcodex() {EnumOrgcodex.BBT, EnumOrgcodex.BBB}
            Case EnumOrgcodex.UPCI : Orgs = New EnumOrgcodex() {EnumOrgcodex.UPCJR, EnumOrgcodex.UPCSR}
            Case Else : Orgs = New EnumOrgcodex() {Orgcodex}
        End Select
        OrgcodexGetSubs = New List(Of EnumOrgcodex)
        If Not (Orgs Is Nothing) Then OrgcodexGetSubs.AddRange(Orgs)
    End Function
    ''' <summary>
    ''' For each code, draws a 30x16 badge that carries the code's name, filled with the code's
    ''' colour, and adds it to Iml under the key "Orgcodex_" plus the name.
    ''' </summary>
    Public Sub OrgcodeImagesLoad(ByVal Iml As ImageList, ByVal Orgcodexs As EnumOrgcodex())
        Dim fontsize As Single = 10
        Dim backcolor As Color = Color.White
        Dim forecolor As Color = Color.Transparent
        Dim fontCulture As New Font(FONTNAME_CALIBRI, fontsize, FontStyle.Bold)
        Dim arcSize As Integer = 7
        Dim sf As New StringFormat(StringFormatFlags.NoWrap) With {
                .LineAlignment = StringAlignment.Center,
                .Alignment = StringAlignment.Center
            }

        For Each orgcode In Orgcodexs
            Dim color As Color = OrgcodexColor(orgcode)

            ' The bitmap is not disposed here, because Iml.Images holds it after Add.
            Dim btm As New Bitmap(30, 16)
            Using g As Graphics = Graphics.FromImage(btm)
            g.SmoothingMode = SmoothingMode.HighQuality
            g.TextRenderingHint = TextRenderingHint.ClearTypeGridFit
            g.CompositingQuality = CompositingQuality.HighQuality
            g.Clear(Color.White)

            Dim rectangleLocation As Point = New Point(1, 1)
            Dim rectangleSize As Size = New Size(28, 14)
            ' A 28x14 shape at (1,1) leaves a one-pixel white margin around the badge.
            RectangleRoundedDraw(g, fontCulture, orgcode.ToString, New Rectangle(rectangleLocation.X, rectangleLocation.Y, rectangleSize.Width, rectangleSize.Height),
                                 arcSize, color, Color.White, forecolor, False)

            End Using
            Iml.Images.Add("Orgcodex_" & orgcode.ToString, btm)
        Next
        fontCulture.Dispose()
        sf.Dispose()
    End Sub
    ''' <summary>
    ''' Returns an empty string for any code not listed.
    ''' </summary>
    Public Function OrgcodexName(ByVal OrgCodex As ModCommon.EnumOrgcodex, Optional ByVal Abbreviate As Boolean = False) As String
        Dim Arg As String = String.Empty
        Select Case OrgCodex
            Case EnumOrgcodex.BBB, EnumOrgcodex.BBT
                Select Case OrgCodex
                    Case EnumOrgcodex.BBT
                        Arg = "Teen"
                    Case EnumOrgcodex.BBB
                        Arg = "Beginner"
                End Select
                ' Abbreviate only changes BBB and BBT, dropping the " Bible Bowl" suffix so that
                ' "Teen" or "Beginner" is left.
                If Not Abbreviate Then
                    If ModInfo.Season > 2021 Or ModInfo.SeasonSub <> "" Then
                        Arg = Arg & " Bible Bowl"
                    Else
                        Arg = Arg & " Bible Bowl"
                    End If
                End If
            Case EnumOrgcodex.JBQ
                Arg = "A/G JBQ"
            Case EnumOrgcodex.AG
                Arg = "Assemblies of God"
            Case EnumOrgcodex.PH
                Arg = "IPHC"
            Case EnumOrgcodex.UPCSR
                Arg = "UPCI Sr"
            Case EnumOrgcodex.UPCJR
                Arg = "UPCI Jr"
            Case EnumOrgcodex.AACS
                Arg = "AACS Bible Quiz"
            Case EnumOrgcodex.MACSA
                Arg = "MACSA"
            Case EnumOrgcodex.OVBQ
                Arg = "OVBQ"
            Case EnumOrgcodex.FM
                Arg = "Free Methodist"
            Case EnumOrgcodex.BQF
                Arg = "Bible Quiz Fellowship"
            Case EnumOrgcodex.CMA
                Arg = "CMA"
            Case EnumOrgcodex.NAZ
                Arg = "Nazarene"
            Case EnumOrgcodex.SA
                Arg = "Salvation Army Bible Bowl"
            Case EnumOrgcodex.WBB
                Arg = "Wesleyan Bible Bowl"
            Case EnumOrgcodex.SIM
                Arg = "Scripture in Mind"
        End Select

        OrgcodexName = Arg
    End Function
    ''' <summary>
    ''' Any code not listed, as well as -1, gets Gray.
    ''' </summary>
    Public Function OrgcodexColor(ByVal TempOrgcodex As EnumOrgcodex) As Color
        Dim returnvalue As Color = Color.Gray

        Select Case TempOrgcodex
            Case EnumOrgcodex.BBT : returnvalue = Color.FromArgb(54, 96, 146)
            Case EnumOrgcodex.BBB : returnvalue = Color.FromArgb(149, 179, 215)
            Case EnumOrgcodex.AG : returnvalue = Color.Teal
            Case EnumOrgcodex.PH : returnvalue = Color.FromArgb(111, 225, 225)
            Case EnumOrgcodex.UPCJR : returnvalue = Color.FromArgb(204, 153, 255)
            Case EnumOrgcodex.UPCSR : returnvalue = Color.FromArgb(153, 102, 255)
            Case EnumOrgcodex.AACS : returnvalue = Color.FromArgb(255, 0, 0)
            Case EnumOrgcodex.MACSA : returnvalue = Color.FromArgb(255, 124, 128)
            Case EnumOrgcodex.OVBQ : returnvalue = Color.FromArgb(255, 204, 204)
            Case EnumOrgcodex.BQF : returnvalue = Color.FromArgb(0, 102, 0)
            Case EnumOrgcodex.FM : returnvalue = Color.FromArgb(204, 204, 0)
            Case EnumOrgcodex.CMA : returnvalue = Color.FromArgb(226, 107, 10)
            Case EnumOrgcodex.NAZ : returnvalue = Color.FromArgb(151, 71, 6)
            Case EnumOrgcodex.SA : returnvalue = Color.FromArgb(157, 105, 0)
            Case EnumOrgcodex.WBB : returnvalue = Color.FromArgb(205, 205, 0)
            Case EnumOrgcodex.SIM : returnvalue = Color.FromArgb(0, 102, 0)
            Case EnumOrgcodex.JBQ : returnvalue = Color.Orange
            Case Else : returnvalue = Color.Gray
        End Select
        Return returnvalue
    End Function
    ''' <summary>
    ''' Tells whether the global ModInfo.Orgcodex is one of the given codes. When the array is
    ''' Nothing, the result stays at its default of False.
    ''' </summary>
    Public Function OrgcodexIn(ParamArray OrgCodexs() As EnumOrgcodex) As Boolean
        If Not OrgCodexs Is Nothing Then OrgcodexIn = Array.IndexOf(OrgCodexs, ModInfo.Orgcodex) >= 0
    End Function
    ''' <summary>
    ''' A single-code call is wrapped in a one-item array and sent on to the ParamArray overload.
    ''' </summary>
    Public Function OrgcodexIn(ByVal Arg As EnumOrgcodex) As Boolean
        Return OrgcodexIn(New EnumOrgcodex() {Arg})
    End Function
    ''' <summary>
    ''' The reverse test of OrgcodexIn, except that a Nothing array also returns False instead of
    ''' True.
    ''' </summary>
    Public Function OrgcodexNotIn(ByVal ParamArray Arg() As EnumOrgcodex) As Boolean
        If Not Arg Is Nothing Then OrgcodexNotIn = Array.IndexOf(Arg, ModInfo.Orgcodex) = -1
    End Function
    Public Function OrgcodexNotIn(ByVal Arg As EnumOrgcodex) As Boolean
        Return OrgcodexNotIn(New EnumOrgcodex() {Arg})
    End Function
    ''' <summary>
    ''' Picks the term used for the current ModInfo.Orgcodex, falling back to a default word in each
    ''' group. A Verbiage value not handled here gives an empty string.
    ''' </summary>
    Public Function OrgcodexVerbiage(ByVal Verbiage As EnumVerbiage) As String
        Dim Versename As String = String.Empty
        Select Case Verbiage
            Case EnumVerbiage.MemoryVerse
                Select Case ModInfo.Orgcodex
                    Case EnumOrgcodex.BBT, EnumOrgcodex.BBB : Versename = "Memory"
                    Case EnumOrgcodex.AG : Versename = "Primary"
                    Case EnumOrgcodex.CMA : Versename = "Key"
                    Case Else : Versename = "Memory"
                End Select
            Case EnumVerbiage.BlockMonth
                Select Case ModInfo.Orgcodex
                    Case EnumOrgcodex.BBT, EnumOrgcodex.BBB : Versename = "Block"
                    Case EnumOrgcodex.AG : Versename = "Meet"
                    Case Else : Versename = "Month"
                End Select
            Case EnumVerbiage.RoundSetQuiz
                Select Case ModInfo.Orgcodex
                    Case EnumOrgcodex.BBT, EnumOrgcodex.BBB : Versename = "Round"
                    Case EnumOrgcodex.UPCSR, EnumOrgcodex.UPCJR, EnumOrgcodex.BQF : Versename = "Quiz"
                    Case Else : Versename = "Set"
                End Select
            Case EnumVerbiage.RoundSetQuizAbbrev
                Select Case ModInfo.Orgcodex
                    Case EnumOrgcodex.BBT, EnumOrgcodex.BBB : Versename = "Rnd"
                    Case EnumOrgcodex.UPCSR, EnumOrgcodex.UPCJR, EnumOrgcodex.BQF : Versename = "Qz"
                    Case Else : Versename = "Set"
                End Select
            Case EnumVerbiage.RoundSetQuizPlural
                Select Case ModInfo.Orgcodex
                    Case EnumOrgcodex.BBT, EnumOrgcodex.BBB : Versename = "Rounds"
                    Case EnumOrgcodex.UPCSR, EnumOrgcodex.UPCJR, EnumOrgcodex.BQF : Versename = "Quizzes"
                    Case Else : Versename = "Sets"
                End Select
        End Select
        Return Versename
    End Function
#End Region
#Region "Division"
    ''' <summary>
    ''' Returns divisions in the order that Enum.GetValues gives them, sorted by underlying value.
    ''' </summary>
    Public Function DivisionList(ByVal Orgcodex As EnumOrgcodex, ByVal IncludeAll As Boolean) As List(Of EnumDivision)
        DivisionList = New List(Of EnumDivision)
        Dim Family As EnumOrgcodex = OrgcodexGetFamily(Orgcodex)
        For Each div As EnumDivision In [Enum].GetValues(GetType(EnumDivision))
            ' A division belongs to the family if its name equals the family name or starts with
            ' the family name plus "_". For example, UPCSR_Experienced belongs to UPCSR.
            If div.ToString = Family.ToString Or div.ToString.StartsWith(Family.ToString & "_") Then
                ' The "_ALL" filter tests the name given in Orgcodex, not the family, so for BBT
                ' the entry looked for is "BBT_ALL".
                If IncludeAll Or Not (div.ToString.Contains(Orgcodex.ToString & "_ALL")) Then
                    DivisionList.Add(div)
                End If
            End If
            ' This reads the global ModInfo.Orgcodex, not the parameter. While it is FM, the loop
            ' stops once the first matching division is collected.
            If ModInfo.Orgcodex = EnumOrgcodex.FM And DivisionList.Count = 1 Then Exit For
        Next
    End Function
    ''' <summary>
    ''' Matching ignores case. Arg can be a full division name, or only the suffix after the current
    ''' global code: with UPCSR current, "experienced" resolves to UPCSR_Experienced. An empty Arg,
    ''' or no match, gives None.
    ''' </summary>
    Public Function DivisionFromString(ByVal Arg As String) As EnumDivision
        DivisionFromString = EnumDivision.None
        If Arg <> "" Then
            For Each div As EnumDivision In [Enum].GetValues(GetType(EnumDivision))
                If Arg.ToUpper = div.ToString.ToUpper Or ModInfo.Orgcodex.ToString.ToUpper & "_" & Arg.ToUpper = div.ToString.ToUpper Then
                    DivisionFromString = div
                    Exit For
                End If
            Next
        End If
    End Function
    Public Function DivisionSub(ByVal Division As EnumDivision) As String
        DivisionSub = String.Empty
        Dim parts As String() = Division.ToString.Split("_"c)
        ' Returns the text between the first and second underscores, so UPCSR_Experienced gives
        ' "Experienced". The division name must contain an underscore, or parts(1) is out of
        ' range.
        DivisionSub = parts(1)
    End Function
    ''' <summary>
    ''' Returns a fixed default division for three codes, and None for every other code.
    ''' </summary>
    Public Function DivisionMain() As EnumDivision
        DivisionMain = EnumDivision.None
        Select Case ModInfo.Orgcodex
            Case EnumOrgcodex.AG : DivisionMain = EnumDivision.AG_TBQ
            Case EnumOrgcodex.UPCSR : DivisionMain = EnumDivision.UPCSR_Experienced
            Case EnumOrgcodex.UPCJR : DivisionMain = EnumDivision.UPCJR_Junior
            Case Else
        End Select
    End Function
    Public Function DivisionDescrip(ByVal Division As EnumDivision, ByVal Base As Boolean, ByVal RollUp As Boolean) As String
        DivisionDescrip = String.Empty
        If Base Then
            ' Base strips the current code's prefix: with UPCSR current, UPCSR_Experienced gives
            ' "Experienced". A name without that prefix comes back whole.
            DivisionDescrip = Division.ToString.Replace(ModInfo.Orgcodex.ToString & "_", "")
        Else
            Select Case ModInfo.Orgcodex
                Case EnumOrgcodex.UPCSR, EnumOrgcodex.UPCJR
                    ' RollUp folds the divisions from both UPC codes into "Senior" and "Junior".
                    ' Any other division falls through and returns an empty string.
                    If RollUp Then
                        Select Case Division
                            Case EnumDivision.UPCSR_Experienced, EnumDivision.UPCJR_Senior
                                DivisionDescrip = "Senior" : Exit Function
                            Case EnumDivision.UPCSR_Invitational, EnumDivision.UPCJR_Junior
                                DivisionDescrip = "Junior" : Exit Function
                        End Select
                    Else
                        ' IndexOf returns -1 when there is no underscore, so the whole name is
                        ' kept.
                        DivisionDescrip = Division.ToString.Substring(Division.ToString.IndexOf("_") + 1)
                        If DivisionDescrip = "" Then DivisionDescrip = ModInfo.Orgcodex.ToString
                    End If
                Case EnumOrgcodex.CMA
                    Select Case Division
                        Case EnumDivision.CMA : DivisionDescrip = "from BQ Leadership Team" : Exit Function
                        ' Calls itself with Base True to get the suffix, so CMA_X would give "from
                        ' X".
                        Case Else : DivisionDescrip = "from " & ModCommon.DivisionDescrip(Division, True, False) : Exit Function
                    End Select
            End Select
        End If
    End Function
#End Region
    ''' <summary>
    ''' Returns the lines of the section whose header line equals Tag, ignoring case, up to the next
    ''' line that starts with "[". The result is Nothing if the file is missing, the header is
    ''' absent, or the section has no lines.
    ''' </summary>
    Public Function IniRead(ByVal File As String, ByVal Tag As String) As String()
        IniRead = Nothing
        Dim file1 As New IO.FileInfo(File)
        If file1.Exists Then
            ' Splits only on CRLF and drops empty lines, so every line has at least one character
            ' for the Substring check below.
            Dim lines As String() = My.Computer.FileSystem.ReadAllText(File).Split(New String() {vbCrLf}, StringSplitOptions.RemoveEmptyEntries)
            Dim FoundTop As Boolean
            Dim Counter As Integer
            For Each line In lines
                Select Case True
                    ' The header test comes first, so the matching header does not also count as
                    ' the line that ends the section.
                    Case line.ToUpper = Tag.ToUpper : FoundTop = True
                    Case line.Substring(0, 1) = "[" : If FoundTop Then Exit For
                    Case Else
                        If FoundTop Then
                            ' The array grows by one element for each line kept.
                            ReDim Preserve IniRead(Counter)
                            IniRead.SetValue(line, Counter)
                            Counter += 1
                        End If
                End Select
            Next
        End If
    End Function

#Region "Progressbar"
    Public Sub StatusBarInit(ByRef StatusBarSplitButtonCheckTemp As ToolStripSplitButton, ByRef StatusBarLabelMessageTemp As ToolStripLabel, ByRef StatusBarProgressBarTemp As ToolStripProgressBar, ByRef StatusBarLabelProgressTemp As ToolStripLabel)
        ' The split button is replaced only when one is passed. The other three controls are
        ' always stored and then written to at once, so they must not be Nothing.
        If Not (StatusBarSplitButtonCheckTemp Is Nothing) Then StatusBarSplitButtonCheck = StatusBarSplitButtonCheckTemp
        StatusBarLabelMessage = StatusBarLabelMessageTemp
        StatusBarProgressBar = StatusBarProgressBarTemp
        StatusBarLabelProgress = StatusBarLabelProgressTemp
        StatusBarLabelMessage.Text = ""
        StatusBarProgressBar.Visible = False
        StatusBarLabelProgress.Text = ""
    End Sub

    ''' <summary>
    ''' Numeric strings up to 1000 are read as EnumMessage values: None gives an empty string, and
    ''' any other value gives its enum name plus "...". Other text, or numbers above 1000, comes
    ''' back unchanged, so "2048" stays "2048".
    ''' </summary>
    Public Function MessageText(ByVal Arg As String) As String
        MessageText = String.Empty
        If IsNumeric(Arg) AndAlso CDbl(Arg) <= 1000 Then
            Dim Value As EnumMessage = CInt(Val(Arg))
            Select Case Value
                Case EnumMessage.None
                Case Else : MessageText = Value.ToString & "..."
            End Select
        Else
            MessageText = Arg
        End If
    End Function
    Public Sub UpdateMessage(ByVal ShowFlag As Boolean, ByVal Message As String, Optional ByVal Temporary As Boolean = False)
        If ShowFlag AndAlso Not (StatusBarLabelMessage Is Nothing) Then
            ' The cursor is saved before DoEvents and put back afterwards, in case message
            ' processing changes it.
            Dim CursorCurrent As Cursor = Cursor.Current
            Message = MessageText(Message)
            If Message <> StatusBarLabelMessage.Text Then
                StatusBarLabelMessage.Text = Message
                StatusBarLabelMessage.Visible = True
                ' DoEvents lets the label repaint while long work keeps the UI thread busy.
                Application.DoEvents()
            End If
            ' A message marked "Temp" is cleared by the next UpdateProgress call that has ShowFlag
            ' set.
            StatusBarLabelMessage.Tag = If(Temporary, "Temp", Nothing)
            UpdateCursor(True, CursorCurrent)
        End If
    End Sub
    Public Sub UpdateProgress(ByVal ShowFlag As Boolean, ByVal Current As Long, Optional ByVal Max As Long = 0, Optional ByVal Message As String = "")
        Dim Value As Single
        If ShowFlag Then
            ' StatusBarLabelMessage is used here without a Nothing check, so StatusBarInit must
            ' have run before this point.
            If StatusBarLabelMessage.Tag = "Temp" Then StatusBarLabelMessage.Text = ""

            If Not (StatusBarProgressBar Is Nothing) Then
                ' Percentage of Current over Max; for example, 30 of 120 gives 25. If either value
                ' is zero or negative, the percentage stays 0, and values over 100 are capped at
                ' 100.
                If Current > 0 And Max > 0 Then Value = (Current / Max) * 100
                If Value > 100 Then Value = 100
                If Value <> StatusBarProgressBar.Value Then StatusBarProgressBar.Value = Value
                ' A Max of zero hides the bar, so calling with only Current = 0 hides it.
                If Max = 0 Then
                    StatusBarProgressBar.Visible = False
                Else
                    StatusBarProgressBar.Visible = True
                End If
            End If

            If Not (StatusBarLabelProgress Is Nothing) Then

                ' Current = 0 with no Message writes an empty string, which clears the progress
                ' label.
                If (Message <> "" Or Current = 0) AndAlso Message <> StatusBarLabelProgress.Text Then
                    StatusBarLabelProgress.Text = Message
                    StatusBarLabelProgress.Visible = True
                End If

                If Not (StatusBarProgressBar Is Nothing) Or Not (StatusBarLabelProgress Is Nothing) Then
                    Dim CursorCurrent As Cursor = Cursor.Current
                    Application.DoEvents()
                    UpdateCursor(True, CursorCurrent)
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Sets the cursor back to CursorCurrent when ShowFlag is set and the cursor has changed.
    ''' </summary>
    Public Sub UpdateCursor(ByVal ShowFlag As Boolean, ByVal CursorCurrent As Cursor)
        If ShowFlag And Cursor.Current <> CursorCurrent Then
            Cursor.Current = CursorCurrent
        End If
    End Sub
#End Region

#Region "Drawing"
    Public Function MeasureTextWidth(ByVal g As Graphics, ByVal Arg As String, ByVal FontTemp As Font) As Single
        MeasureTextWidth = 0
        Select Case Arg
            Case "" : Exit Function
            Case " " : MeasureTextWidth = g.MeasureString(Arg, FontTemp).Width
            Case Else
                ' Trailing spaces are not measured by default, nor under Mono the non-breaking
                ' spaces that ModRtz prints them as. They are trimmed and one space is put in
                ' front so it still counts, e.g. "ab  " becomes " ab". Arg must not be Nothing.
                If Arg.Substring(Arg.Length - 1) = " " Or Arg.Substring(Arg.Length - 1) = ChrW(160) Then Arg = " " & Arg.TrimEnd
                ' The range covers the whole string after trimming, including the leading space
                ' that was added.
                Dim ranges() As CharacterRange = {New CharacterRange(0, Arg.Length)}
                Dim format As New StringFormat
                format = StringFormat.GenericTypographic
                format.SetMeasurableCharacterRanges(ranges)

                ' The very large layout width keeps the text on one line, so the result is the
                ' width of a single line.
                MeasureTextWidth = g.MeasureString(Arg, FontTemp, 9999999, format).Width


        End Select
    End Function
    ''' <summary>
    ''' MeasureText returns the height through its ByRef argument straight into this function's
    ''' result. The width is written to a temporary copy of the literal 0 and thrown away.
    ''' </summary>
    Function MeasureTextHeight(ByRef g As Graphics, ByVal Arg As String, ByVal FontTemp As Font) As Single
        MeasureText(g, Arg, FontTemp, 0, MeasureTextHeight)
    End Function
    Public Sub MeasureText(ByRef g As Graphics, ByVal Arg As String, ByVal TempFont As Font, ByRef Textwidth As Single, ByRef Textheight As Single)
        Dim sizeTypoString As SizeF
        If Arg = " " Then
            sizeTypoString = g.MeasureString(Arg, TempFont)
            Textwidth = sizeTypoString.Width
        Else
            ' Unlike MeasureTextWidth, this trims both ends before putting one space in front, so
            ' "ab " becomes " ab".
            If Arg.Substring(Arg.Length - 1) = " " Then Arg = " " & Arg.Trim()
            sizeTypoString = g.MeasureString(Arg, TempFont, Integer.MaxValue, StringFormat.GenericTypographic)
            Textwidth = sizeTypoString.Width
        End If
        ' Adds a fixed 0.05 to every measured width, including the single-space case.
        Textwidth = Textwidth + 0.05
        Textheight = sizeTypoString.Height

    End Sub
    ''' <summary>
    ''' Lowers the font size by 0.25 points at a time until the text fits inside Rect less Gap in
    ''' both width and height. For example, 12 points tries 11.75, then 11.5, and so on.
    ''' </summary>
    Public Sub DrawStringShrink(ByVal g As Graphics, ByVal Arg As String, ByVal InFont As Font, ByVal InBrush As Brush, ByVal Rect As Rectangle, ByVal Sf As StringFormat, ByVal Gap As Single)
        Dim workingFont As Font
        Dim FontSize As Single = InFont.Size
        Do While True
            workingFont = New Font(InFont.Name, FontSize, InFont.Style)
            ' Measures with the default string format, not with Sf, although the text is drawn
            ' with Sf.
            Dim textSize As SizeF = g.MeasureString(Arg, workingFont)
            If textSize.Width <= (Rect.Width - Gap) And textSize.Height <= (Rect.Height - Gap) Then Exit Do
            workingFont.Dispose()
            FontSize = FontSize - 0.25
        Loop
        'Draw string to screen.
        g.DrawString(Arg, workingFont, InBrush, Rect, Sf)
        workingFont.Dispose()
    End Sub
    ''' <summary>
    ''' Draws Arg rotated to read from bottom to top, centred in Rect. The origin is first moved to
    ''' Rect's top-left corner, then the axes are rotated.
    ''' </summary>
    Public Sub DrawStringVertical(ByVal g As Graphics, ByVal Rect As Rectangle, ByVal Forecolor As Color, ByVal Font As Font, ByVal Arg As String)
        Dim StringSize As SizeF = g.MeasureString(Arg, Font)
        Dim strFormat As StringFormat = New StringFormat
        Dim fontX As Single = Rect.X
        Dim fontY As Single = Rect.Y
        Dim stateG As GraphicsState = g.Save()
        g.TranslateTransform(fontX, fontY)
        g.RotateTransform(270.0F)
        ' After the 270-degree rotation, local x points up and local y points right. For a 20x100
        ' Rect and 40x12 text, the point is (-70,4), so the text runs from y 70 up to y 30 and
        ' sits at x 4 to 16.
        Dim ptFont As Point = New Point(-(Rect.Height / 2) - (StringSize.Width / 2), (Rect.Width / 2) - (StringSize.Height / 2))
        Using textBrush As New SolidBrush(Forecolor)
            g.DrawString(Arg, Font, textBrush, ptFont, strFormat)
        End Using
        strFormat.Dispose()
        ' Restores the transform that was saved before the rotation, so later drawing on g is not
        ' rotated.
        g.Restore(stateG)
    End Sub
#End Region
End Module
