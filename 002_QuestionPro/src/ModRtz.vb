' Implements a private inline markup, called Rtz here, in which codes of the form "├name…┤" sit
' inside ordinary text, and renders that markup onto a GDI+ Graphics. RtzParse measures marked-up
' text and splits it into width-limited lines. At each break it closes any effects still open and
' reopens them, and RtzParseFill can justify the result. PrintLines and Print then walk each line,
' drawing text runs and passing every code to PrintFormat, which changes shared module state:
' PrintFont, PrintColor, the pen position PrintX/PrintY, and the open effects in PrintEffects.
' PrintStart must run first to set the font, margins, vertical gap and starting Y. The module also
' converts between Rtz and RTF, HTML and plain text, and draws bordered cell grids ("clusters").
Imports System.Drawing.Drawing2D
Module ModRtz
   ''' <summary>
   ''' In cluster cells a tab splits one line into equal-width side-by-side pieces, and a line feed
   ''' stacks lines. ClusterDraw counts the line feeds to size the body height.
   ''' </summary>
   Public Const CellBreakHorz = vbTab
   Public Const CellBreakVert = vbLf
   ''' <summary>
   ''' These templates are never drawn. PrintFormat and RtzParse only measure them in the current
   ''' PrintFont, so a blank's underline is as wide as five or ten underscores in that font.
   ''' </summary>
   Public Const BlankTemplate = "_____"
   Public Const BlankBigTemplate = "__________"
   ''' <summary>
   ''' Opening of an RTF document group with no closing brace, so a caller must append the font and
   ''' colour tables, the content and the final "}".
   ''' </summary>
   Public Const RtfIntroCodes = "{\rtf1\ansi\ansicpg1252\deff0\deflang1033"
   Public Const RtfF = "\f"
   Public Const RtfFs = "\fs"
   Public Const RtfUl = "\ul"
   Public Const RtfB = "\b"
   ''' <summary>
   ''' The trailing space is the RTF delimiter that ends the control word, so the following text is
   ''' not read as part of its parameter.
   ''' </summary>
   Public Const RtfBoldON = "\b1 "
   Public Const RtfBoldOFF = "\b0 "
   Public Const RtfI = "\i"
   Public Const RtfItalicON = "\i1 "
   Public Const RtfItalicOFF = "\i0 "
   Public Const RtfTab = "\tab "
   Public Const RtfNoIndent = "\fi0\li0 "
   Public Const RtfAlignCenter = "\qc "
   Public Const RtfAlignLeft = "\ql "
   Public Const RtfAlignRight = "\qr "
   Public Const RtfPar = "\par "
   '
   Public Const RtzBackcolor = "├Highlight"
   ''' <summary>
   ''' RtzTerminate is stripped before measuring in RtzParse and before drawing in Print, so it
   ''' never takes up width on the page.
   ''' </summary>
   Public Const RtzReplacementChar = "₪"
   Public Const RtzTerminate = "☺"
   ''' <summary>
   ''' Every Rtz code begins with this character and ends with "┤". Print, RtzParse and
   ''' RtzFormatStrip all locate codes by scanning for this pair.
   ''' </summary>
   Public Const RtzBeg = "├"
   ''' <summary>
   ''' RtzParse keeps a run that starts with this marker as one unbreakable token through the
   ''' matching end marker. "╚1" counts as zero width, and "╚0" is measured as a fixed sample string
   ''' in a font 75% of the current size.
   ''' </summary>
   Public Const RtzReplaceSuperscriptStart = "╚"
   Public Const RtzReplaceSuperscriptEnd = "╝"
   Public Const RtzReplaceBeg = "▐→"
   Public Const RtzReplaceEnd = "←▌"
   Public Const RtzReplaceTerminator = "█"
   '
   Public Const RtzReplaceRedUnderlineBeg = RtzReplaceBeg & "?" & RtzReplaceTerminator
   Public Const RtzReplaceRedUnderlineEnd = RtzReplaceEnd & "?" & RtzReplaceTerminator
   Public Const RtzReplaceBlueUnderlineBeg = RtzReplaceBeg & "!" & RtzReplaceTerminator
   Public Const RtzReplaceBlueUnderlineEnd = RtzReplaceEnd & "!" & RtzReplaceTerminator
   '
   Public Const RtzFontHold = "├FHold┤"
   Public Const RtzFontRestore = "├FRestore┤"
   Public Const RtzBoldKeywordsON = "├KeywordsBold1┤"
   Public Const RtzBoldKeywordsOFF = "├KeywordsBold0┤"
   ''' <summary>
   ''' Worked example: RtzBoldON is "├\b1┤". PrintFormat matches the prefix "├\b", takes
   ''' Substring(3) to get "1┤", and Val reads 1, so bold is turned on.
   ''' </summary>
   Public Const RtzBoldON = "├" & RtfB & "1┤"
   Public Const RtzBoldOFF = "├" & RtfB & "0┤"
   Public Const RtzItalicON = "├" & RtfI & "1┤"
   Public Const RtzItalicOFF = "├" & RtfI & "0┤"
   Public Const RtzUnderlineON = "├" & RtfUl & "1┤"
   Public Const RtzUnderlineOFF = "├" & RtfUl & "0┤"
   Public Const RtzWavesOFF = "├WavesOFF┤"
   Public Const RtzBarHugOFF = "├BarHugOFF┤"
   Public Const RtzBarHighOFF = "├BarHighOFF┤"
   Public Const RtzBarLowOFF = "├BarLowOFF┤"
   Public Const RtzBoxOFF = "├BoxOFF┤"
   ''' <summary>
   ''' The return codes jump back to the X saved by the last RtzX/RtzXOffset, or to the Y saved by
   ''' the last RtzYOffset.
   ''' </summary>
   Public Const RtzReturnX = "├XReturn┤"
   Public Const RtzReturnY = "├YReturn┤"
   ''' <summary>
   ''' These fractions of a line advance PrintY by 55%, 33% and 25% of the current font's "X"
   ''' height.
   ''' </summary>
   Public Const RtzHalfline = "├Halfline┤"
   Public Const RtzThirdline = "├Thirdline┤"
   Public Const RtzQuarterline = "├Quarterline┤"
   '
   Public Const RtzListidImage = "├Listid"
   Public Const RtzWaves = "├Waves"
   Public Const RtzBarHugON = "├BarHugON"
   Public Const RtzBarHighON = "├BarHighON"
   Public Const RtzBarLowON = "├BarLowON"
   ''' <summary>
   ''' "├Box" is also the start of "├BoxOFF┤". PrintFormat therefore tests BoxOFF before BoxON.
   ''' </summary>
   Public Const RtzBoxON = "├Box"
   Public Const RtzColor = "├cf"
   Public Const RtzFont = "├Font"
   Public Const RtzTab = "├ZTab"
   Public Const RtzIndent = "├Li"
   ''' <summary>
   ''' "├X" and "├Y" are prefixes of "├XReturn┤" and "├YReturn┤". PrintFormat handles the exact
   ''' return codes before the StartsWith(RtzX/RtzY) branches.
   ''' </summary>
   Public Const RtzX = "├X"
   Public Const RtzY = "├Y"
   ''' <summary>
   ''' Divider prefixes end in "~" so that, after RtzDivider appends "color~from~to┤", splitting on
   ''' "~" puts the colour at index 1 and the X range at indexes 2 and 3.
   ''' </summary>
   Public Const RtzDividerThick = "├ZDividerThick~"
   Public Const RtzDividerThin = "├ZDividerThin~"
   Public Const RtzDividerDot = "├ZDividerDot~"
   Public Const RtzDividerDash = "├ZDividerDash~"
   Public Const RtzColumnline = "├ZColumnline"
   ''' <summary>
   ''' "├RtzBlank" is a prefix of "├RtzBlankBig". Both PrintFormat and RtzParse test the big form
   ''' first.
   ''' </summary>
   Public Const RtzBlank = "├RtzBlank"
   Public Const RtzBlankBig = "├RtzBlankBig"
   Public Const RtzDots = "├RtzDots"
   Public Const RtzXOffset = "├RtzXOffset"
   Public Const RtzYOffset = "├RtzYOffset"
   Public Const RtzXPlus = "├RtzXPlus"
   ''' <summary>
   ''' Htag codes are not drawn. Print turns them into hit rectangles (StructHtag) that PrintLines
   ''' returns to its caller.
   ''' </summary>
   Public Const RtzHtag = "├HtagOn"
   Public Const RtzHtagOff = "├HtagOff"
   Public Const RtzBub = "├Bub"
   Public Const RtzVertGap = "├VertGap"
   Public Const RtzBorder = "├ZBorder"
   ''' <summary>
   ''' Shape codes keep their parameters after "§", and PrintFormat splits that tail on "~".
   ''' </summary>
   Public Const RtzMemoryDot = "├ZMemoryDot§"
   Public Const RtzSquare = "├ZSquare§"
   Public Const RtzCircle = "├ZCircle§"
   Public Const RtzDiamond = "├ZDiamond§"
   Public Const RtzTriangle0 = "├ZTriangle0§"
   Public Const RtzTriangle1 = "├ZTriangle1§"
   Public Const RtzTriangle2 = "├ZTriangle2§"
   Public Const RtzTriangle3 = "├ZTriangle3§"
   Public Const RtzDrawRectangle = "├ZDrawRectangle§"
   Public Const RtzDrawRounded = "├ZDrawRounded§"
   '
   Public PrintFont As Font
   ''' <summary>
   ''' Pen position in units relative to the page origin. Drawing adds PrintMarginLeft +
   ''' PrintGutterLeft to X and PrintMarginTop to Y.
   ''' </summary>
   Public PrintX As Single
   Public PrintY As Single
   ''' <summary>
   ''' Horizontal drawing adds PrintMarginLeft and PrintGutterLeft together. Borders and column
   ''' lines add only the left margin.
   ''' </summary>
   Public PrintMarginLeft As Integer
   Public PrintMarginRight As Integer
   Public PrintMarginTop As Integer
   Public PrintGutterLeft As Integer
   Public PrintFooterGap As Integer
   Public PrintFooterHeight As Integer
   Public PrintPdf As Boolean
   ''' <summary>
   ''' Multiplier applied to the "X" height each time Print finishes a line that drew text.
   ''' PrintStart forces it to at least 1.
   ''' </summary>
   Public PrintVertGap As Integer
   Public PrintHeightAdjust As Integer
   ''' <summary>
   ''' Positions saved by RtzX/RtzXOffset (X) and by RtzYOffset (Y, taken before the offset is
   ''' added), restored by the matching return codes.
   ''' </summary>
   Private PrintReturnXHold As Single
   Private PrintReturnYHold As Single
   ''' <summary>
   ''' Index into SettingsFonts of the current face. Bold, italic and underline toggles rebuild
   ''' PrintFont from this index, so they keep the face while changing only the style.
   ''' </summary>
   Private PrintFontx As Integer
   Private PrintColor As Color
   ''' <summary>
   ''' Effects currently open. Print and PrintFormat change it while drawing, and RtzParse snapshots
   ''' it per token so a line break knows what to close and reopen.
   ''' </summary>
   Private PrintEffects As StructEffects
   ''' <summary>
   ''' Formatting state that travels with text. A non-empty *Code field means that effect is open
   ''' and holds the exact ON code to reissue after a line break. The *Text fields collect the text
   ''' printed since that ON code.
   ''' </summary>
   Private Structure StructEffects
      Dim BoldKeywords As Boolean
      Dim Bold As Boolean
      Dim Italic As Boolean
      Dim Underline As Boolean
      '
      Dim EffectsWavesCode As String
      Dim EffectsWavesText As String
      '
      Dim EffectsBarHugCode As String
      Dim EffectsBarHugText As String
      Dim EffectsBarHighCode As String
      Dim EffectsBarHighText As String
      Dim EffectsBarLowCode As String
      Dim EffectsBarLowText As String
      '
      Dim EffectsBoxCode As String
      Dim EffectsBoxText As String
      '
      Dim Indent As Integer
      Dim Tab As Integer
      ''' <summary>
      ''' Preprint is set by a box ON code and cleared at the end of every Print call. While it is
      ''' set, a Fitb flag survives past the first text run of that Print call.
      ''' </summary>
      Dim Preprint As Boolean
      Dim Fitb As Boolean
   End Structure
   ''' <summary>
   ''' One measured token in RtzParse. Points is its width in the current font. Words is the count
   ''' of spaces it contains. Effects is the state after the token was applied.
   ''' </summary>
   Private Structure StructWords
      Dim Text As String
      Dim Points As Single
      Dim Words As Integer
      Dim Effects As StructEffects
   End Structure
   ''' <summary>
   ''' The numeric value is the first "~" field of an Htag code. List stores the second field as
   ''' Listid, Verse stores it as Refx, and every other code keeps it as Text.
   ''' </summary>
   Public Enum EnumHtagCode
      None
      [List]
      Keyword
      Verse
      Hilite
      Words
   End Enum
   ''' <summary>
   ''' Chooses the tab-stop layout that RtfTabTable emits.
   ''' </summary>
   Public Enum EnumTabTable
      StudyText
      Concordance
      Commentary
      Ref
      RefWithCodes
   End Enum
   '
   Public Sub PrintStart(ByVal PrintOut As Boolean, ByVal PaperSize As ModPrint.EnumPaperSize, ByVal TempFont As Font, ByVal VertGap As Integer, ByVal MarginLeft As Integer, ByVal MarginTop As Integer, ByVal Footer As Boolean)
      ' Assigning Nothing to a structure resets every field to its default, so no effect stays
      ' open from an earlier run.
      PrintEffects = Nothing
      PrintFont = TempFont
      PrintColor = SettingsColors(0, EnumSettingsColors.Used0).Color
      ' A left margin of -1 means "derive from the font". For example, a 12 pt font gives
      ' CInt(2.4) = 2.
      If MarginLeft = -1 Then MarginLeft = CInt(TempFont.Size * 0.2)
      PrintMarginTop = MarginTop
      PrintMarginLeft = MarginLeft
      PrintGutterLeft = 0
      PrintVertGap = VertGap
      ' A zero gap would multiply every line advance by 0 and overprint all lines at one Y, so it
      ' becomes 1.
      If VertGap = 0 Then PrintVertGap = 1
      ' Without a footer both values are 0, so nothing is reserved at the bottom of the page.
      If Footer Then
         Select Case PaperSize
            Case ModPrint.EnumPaperSize.Bantam
               PrintFooterGap = 5
               ' One specific program and organisation combination widens the Bantam footer gap
               ' from 5 to 10.
               If ProgInfo.Id = EnumProgId.Pririlor And ModInfo.Orgcodex = EnumOrgcodex.MILEDEX Then PrintFooterGap = 10
               PrintFooterHeight = 15
            Case Else
               PrintFooterGap = 5
               PrintFooterHeight = 10
         End Select
      Else
         PrintFooterGap = 0
         PrintFooterHeight = 0
      End If
      ' When actually printing, Y starts at the page's top position. Otherwise it starts at 0.
      If PrintOut Then
         PrintY = TopOfPageY
      Else
         PrintY = Nothing
      End If
      PrintX = Nothing
   End Sub
   ''' <summary>
   ''' Prints each string as its own line and collects every Htag hit rectangle met along the way.
   ''' The result is Nothing when no Htag code appears, or when Lines is Nothing.
   ''' </summary>
   Public Function PrintLines(ByRef G As Graphics, ByRef Lines As String(), ByVal VertGap As Single) As StructHtag()
      Dim Htags As StructHtag() = Nothing
      Dim LinesBound As Integer
      Dim LineHeight As Integer
      Dim LineLoc As Integer
      PrintEffects = Nothing
      If Not (Lines Is Nothing) Then
         LinesBound = Lines.GetUpperBound(0)
         For LinesRow As Integer = 0 To LinesBound
            ' Each line starts at the left margin. Any indent must come from codes inside the
            ' line, such as the RtzXOffset prefixes that RtzParse adds.
            PrintX = Nothing
            Call Print(G, Lines(LinesRow), Nothing, False, Htags)
            ' Print has already advanced PrintY by one line. This code then sets an absolute Y a
            ' further LineHeight*VertGap lower. For example, Y 100, height 16 and gap 0.5 give
            ' "├Y108┤". A code-only Print does not advance Y again.
            If VertGap > 0 Then
               LineHeight = CInt(PrintFont.GetHeight(G))
               LineLoc = CInt(PrintY + (LineHeight * VertGap))
               Call Print(G, RtzY & LineLoc.ToString & "┤", Nothing, False, Htags)
            End If
         Next LinesRow
      End If
      Return Htags
   End Function
   ''' <summary>
   ''' Walks Arg one run at a time. A code run goes from "├" through "┤" and is handled as an Htag
   ''' or passed to PrintFormat. A text run goes up to the next "├" and is drawn at the current
   ''' position. After the last run, X returns to 0 and Y drops one line, unless InversePrintingFlag
   ''' keeps the position for a box redraw.
   ''' </summary>
   Private Sub Print(ByRef G As Graphics, ByVal Arg As String, ByVal XOffsetTemp As Single, ByVal InversePrintingFlag As Boolean, ByRef Htags As StructHtag())
      Dim Htagslast As Integer
      ' New Htags are appended after any entries the caller already holds, so one array collects
      ' the hit rectangles of a whole PrintLines call.
      If Not (Htags Is Nothing) Then Htagslast = Htags.Length
      Dim Linex As Integer
      Dim PrintCalcFlag As Boolean
      ' An empty string still counts as a line, so blank lines advance Y.
      If Arg = String.Empty Then
         PrintCalcFlag = True
      Else
         ' Ordinary spaces become non-breaking spaces before measuring and drawing. RtzParse maps
         ' ChrW(160) back to spaces when it measures.
         Arg = Arg.Replace(" ", ChrW(160))
         Do While Not (Arg = String.Empty)
            Dim CurrChar As String = Arg.Substring(0, 1)
            Select Case CurrChar
               Case RtzBeg
                  ' Code extent: up to and including "┤". A code without a closing ┤ runs to the
                  ' end of Arg. Example: for "├\b1┤there", Linex is 4, so the code is "├\b1┤" and
                  ' "there" remains.
                  Linex = Arg.IndexOf("┤")
                  If Linex = -1 Then
                     Linex = Arg.Length
                  Else
                     Linex += 1
                  End If
                  Dim CodeFound As String = Arg.Substring(0, Linex)
                  'Htag
                  Select Case True
                     ' Layout "├HtagOn<code>~<value>~<wpos>~<wlen>┤". Example: "├HtagOn1~7~3~2┤"
                     ' gives a List tag with Listid 7, Wpos 3 and Wlen 2. All four fields must be
                     ' present.
                     Case FixSubstring(CodeFound, 0, RtzHtag.Length) = RtzHtag
                        Dim Wk3 As String = CodeFound.Substring(RtzHtag.Length, CodeFound.Length - RtzHtag.Length - 1)
                        Dim Wk1() As String = Wk3.Split(CChar("~"))
                        ' Grows the array by one slot each time. Htagslast is both the new index
                        ' and the running count.
                        ReDim Preserve Htags(Htagslast)
                        With Htags(Htagslast)
                           Dim Code As Integer = CInt(Val(Wk1(0)))
                           Select Case Code
                              Case EnumHtagCode.List
                                 .Listid = CInt(Val(Wk1(1)))
                              Case EnumHtagCode.Verse
                                 .Location.Refx = CInt(Val(Wk1(1)))
                              Case Else
                                 .Text = Wk1(1)
                           End Select
                           .Code = CType(Code, EnumHtagCode)
                           .Location.Wpos = CInt(Val(Wk1(2)))
                           .Location.Wlen = CInt(Val(Wk1(3)))
                           ' The rectangle starts at the current pen position, and its height is
                           ' one "X" height of the current font. X2 is filled later by the
                           ' matching HtagOff.
                           .X1 = CLng(PrintMarginLeft + PrintGutterLeft + PrintX)
                           .Y1 = CLng(PrintMarginTop + PrintY)
                           .Y2 = CLng(.Y1 + MeasureTextHeight(G, "X", PrintFont))
                        End With
                        Htagslast += 1
                     ' "├HtagOff<code>┤" closes the most recent tag with the same code. Searching
                     ' backward pairs nested or repeated tags last-opened-first.
                     Case FixSubstring(CodeFound, 0, RtzHtagOff.Length) = RtzHtagOff
                        If Htags Is Nothing Then
                        Else
                           Dim CodeOldFound As Integer = CInt(Val(CodeFound.Substring(RtzHtagOff.Length)))
                           For HtagsRow As Integer = Htags.GetUpperBound(0) To 0 Step -1
                              If CInt(Htags(HtagsRow).Code) = CodeOldFound Then
                                 Htags(HtagsRow).X2 = CLng(PrintMarginLeft + PrintGutterLeft + PrintX)
                                 Exit For
                              End If
                           Next HtagsRow
                        End If
                     Case Else
                        ' Every other code changes font, colour, position or effects, or draws a
                        ' mark, in PrintFormat. XOffsetTemp is passed by reference, so an
                        ' RtzXOffset code changes it for the rest of this line.
                        PrintFormat(G, CodeFound, False, XOffsetTemp)
                  End Select
               Case Else
                  ' Text runs stop before the next code, so a formatting change takes effect
                  ' mid-line at exactly that point.
                  Linex = Arg.IndexOf(RtzBeg)
                  If Linex = -1 Then Linex = Arg.Length
                  Dim TextPrintable As String = Arg.Substring(0, Linex)
                  TextPrintable = TextPrintable.Replace(RtzTerminate, "")
                  Dim PrintWidth As Single = MeasureTextWidth(G, TextPrintable, PrintFont)
                  ' A Fitb run is drawn the same way as any other. The flag is simply cleared
                  ' after the first run, unless a box ON in this Print call set Preprint.
                  If PrintEffects.Fitb Then
                     G.DrawString(TextPrintable, PrintFont, New SolidBrush(PrintColor), CSng(PrintMarginLeft + PrintGutterLeft) + PrintX, PrintMarginTop + PrintY, StringFormat.GenericTypographic)
                     If Not PrintEffects.Preprint Then PrintEffects.Fitb = False
                  Else
                     G.DrawString(TextPrintable, PrintFont, New SolidBrush(PrintColor), CSng(PrintMarginLeft + PrintGutterLeft) + PrintX, PrintMarginTop + PrintY, StringFormat.GenericTypographic)
                  End If
                  ' The measured width moves the pen, so the next run, and any effect OFF code,
                  ' starts where this text ended.
                  PrintX += PrintWidth
                  'Updating text (buffer) that shows what the impact of effects is (Waves, Bar, Box)
                  If PrintEffects.EffectsWavesCode <> "" Then PrintEffects.EffectsWavesText += TextPrintable
                  If PrintEffects.EffectsBarHighCode <> "" Then PrintEffects.EffectsBarHighText += TextPrintable
                  If PrintEffects.EffectsBarLowCode <> "" Then PrintEffects.EffectsBarLowText += TextPrintable
                  If PrintEffects.EffectsBoxCode <> "" Then PrintEffects.EffectsBoxText += TextPrintable
                  '
                  PrintCalcFlag = True
            End Select
            ' Stops once the run just handled reached the end of Arg. Otherwise the processed run
            ' is cut off and the loop continues with the rest.
            If Linex + 1 > Arg.Length Then
               Exit Do
            Else
               Arg = Arg.Substring(Linex)
            End If
         Loop
      End If
      ' An inverse (box redraw) call keeps PrintX/PrintY, so the caller can restore them. A normal
      ' call moves to the start of the next line, but only if the line drew text or was empty.
      If Not InversePrintingFlag Then
         PrintX = Nothing
         If PrintCalcFlag Then PrintY += (MeasureTextHeight(G, "X", PrintFont) * PrintVertGap)
      End If
      '
      PrintEffects.Preprint = False
   End Sub
   ''' <summary>
   ''' Interprets one code. Preprint is True when called from RtzParse: the wave, bar, box-redraw
   ''' and list-image branches then only update state, and shape branches switch to a fixed colour
   ''' index. XOffsetTemp is ByRef so an RtzXOffset sets the base that later tab, indent and X codes
   ''' in the same line add to.
   ''' </summary>
   Private Sub PrintFormat(ByVal G As Graphics, ByVal Arg As String, ByVal Preprint As Boolean, ByRef XOffsetTemp As Single)
      With PrintEffects
         Dim i As Integer
         If Arg.StartsWith(RtzFont) Then
            Dim RtzStrCode As String = Arg.Substring(RtzFont.Length, Arg.Length - RtzFont.Length - 1)
            i = Arg.IndexOf(RtfF)
            Dim f As Integer = CInt(Val(Arg.Substring(i + RtfF.Length)))
            i = Arg.IndexOf(RtfFs)
            Dim fs As Single = CSng(Val(Arg.Substring(i + RtfFs.Length)))
            i = Arg.IndexOf(RtfB)
            Dim b As Boolean = CBool(Val(Arg.Substring(i + RtfB.Length)))
            i = Arg.IndexOf(RtfI)
            Dim iBit As Boolean = CBool(Val(Arg.Substring(i + RtfI.Length)))
            i = Arg.IndexOf(RtfUl)
            Dim u As Boolean = CBool(Val(Arg.Substring(i + RtfUl.Length)))
            ' Negative values keep the current face or size. The size is doubled back to
            ' half-points because fs is halved below.
            If f < 0 Then f = PrintFontx
            If fs < 0 Then fs = PrintFont.Size * 2
            PrintFontx = f
            PrintFont = ModCommon.FontSet(ModSettings.SettingsFonts(0, f).Font.Name, fs / 2, b, iBit, u)
            'Updating text (buffer) that shows what the impact of effects is (Waves, Bar, Box)
            If PrintEffects.EffectsBoxCode <> "" Then PrintEffects.EffectsBoxText += Arg
            '
         ElseIf Arg.StartsWith(RtzBoldKeywordsON) Then
            PrintFont = ModCommon.FontSet(ModSettings.SettingsFonts(0, PrintFontx).Font.Name, PrintFont.Size, True, PrintFont.Italic, PrintFont.Underline)
            PrintEffects.BoldKeywords = True
         ElseIf Arg.StartsWith(RtzBoldKeywordsOFF) Then
            ' Keyword bolding must not cancel an explicit bold run: the font is unbolded only when
            ' Bold is off.
            If PrintEffects.Bold Then
            Else
               PrintFont = ModCommon.FontSet(ModSettings.SettingsFonts(0, PrintFontx).Font.Name, PrintFont.Size, False, PrintFont.Italic, PrintFont.Underline)
            End If
            PrintEffects.BoldKeywords = False
         ElseIf Arg.StartsWith(RtzBeg & RtfB) Then
            ' The digit sits after "├\b", that is, after RtfB.Length + 1 characters. The italic
            ' and underline branches use the same offset rule with their own key lengths.
            Dim Valx As Integer = CInt(Val(Arg.Substring(RtfB.Length + 1)))
            PrintFont = ModCommon.FontSet(ModSettings.SettingsFonts(0, PrintFontx).Font.Name, PrintFont.Size, CBool(Valx), PrintFont.Italic, PrintFont.Underline)
            PrintEffects.Bold = CBool(Valx)
         ElseIf Arg.StartsWith(RtzBeg & RtfI) Then
            Dim Valx As Integer = CInt(Val(Arg.Substring(RtfI.Length + 1)))
            PrintFont = ModCommon.FontSet(ModSettings.SettingsFonts(0, PrintFontx).Font.Name, PrintFont.Size, PrintFont.Bold, CBool(Valx), PrintFont.Underline)
            PrintEffects.Italic = CBool(Valx)
         ElseIf Arg.StartsWith(RtzBeg & RtfUl) Then
            Dim Valx As Integer = CInt(Val(Arg.Substring(RtfUl.Length + 1)))
            PrintFont = ModCommon.FontSet(ModSettings.SettingsFonts(0, PrintFontx).Font.Name, PrintFont.Size, PrintFont.Bold, PrintFont.Italic, CBool(Valx))
            PrintEffects.Underline = CBool(Valx)
         ElseIf Arg.StartsWith(RtzColor) Then
            ' "├cf<n>┤" selects SettingsColors entry n for all following text until the next
            ' colour code.
            PrintColor = ModSettings.SettingsColors(0, CInt(Val(Arg.Substring(RtzColor.Length)))).Color
         ElseIf Arg.StartsWith(RtzVertGap) Then
            ' Changes the line-advance multiplier that Print applies at the end of the line.
            PrintVertGap = CInt(Val(Arg.Substring(RtzVertGap.Length)))
            'Waves
         ElseIf Arg = RtzWavesOFF Then
            If Not Preprint And PrintEffects.EffectsWavesCode <> "" Then
               'Draw the waves
               Dim lineHeight As Single = MeasureTextHeight(G, "X", PrintFont)
               Dim subX As Integer = CInt(PrintMarginLeft + PrintGutterLeft + WavesX)
               Dim subY As Integer = CInt(PrintMarginTop + PrintY + lineHeight * 0.9)
               Dim penCol As New Color
               Select Case WavesStyle
                  Case EnumWavesStyle.Red : penCol = Color.Red
                  Case EnumWavesStyle.Purple : penCol = Color.Purple
               End Select
               Dim penx As New Pen(penCol, 1)
               penx.DashStyle = DashStyle.Dot
               G.DrawLine(penx, subX, subY + 1, PrintX + PrintMarginLeft + PrintGutterLeft, subY + 1)
            End If
            PrintEffects.EffectsWavesCode = String.Empty
            PrintEffects.EffectsWavesText = String.Empty
         ElseIf Arg.StartsWith(RtzListidImage) Then
            ' The images and glyphs are drawn at the pen position without moving PrintX, so later
            ' text starts at the same X unless a code moves it.
            If Preprint Then
            Else
               Dim ListidCode As EnumListid = CType(CInt(Val(Arg.Substring(RtzListidImage.Length))), EnumListid)
               Select Case ListidCode
                  Case EnumListid.ProperPeople
                     ' The people image is scaled to a square as tall as "X" and nudged 3 units
                     ' left.
                     Dim SizeX As Integer = CInt(MeasureHeight("X", PrintFont))
                     G.DrawImage(My.Resources.ResourceManager.GetObject("ListidPeople_48"), New Rectangle(CInt(PrintMarginLeft + PrintGutterLeft + PrintX - 3), CInt(PrintMarginTop + PrintY), SizeX, SizeX))
                  Case EnumListid.ProperPlaces
                     Dim FontSizeMod As Single = CSng(PrintFont.Size * 1.25)
                     Dim Fontx As New Font("Wingdings", FontSizeMod, FontStyle.Bold)
                     G.DrawString("X", Fontx, New SolidBrush(PrintColor), CSng(PrintMarginLeft + PrintGutterLeft) + PrintX, PrintMarginTop + PrintY, StringFormat.GenericTypographic)
                  Case EnumListid.Numbers
                     Dim FontSizeMod As Single = CSng(PrintFont.Size * 1.25)
                     Dim Fontx As New Font("Arial", FontSizeMod, FontStyle.Bold)
                     G.DrawString("#", Fontx, New SolidBrush(PrintColor), CSng(PrintMarginLeft + PrintGutterLeft) + PrintX, PrintMarginTop + PrintY, StringFormat.GenericTypographic)
               End Select
            End If
         ElseIf Arg.StartsWith(RtzFontHold) Then
            ' A single save slot: a second hold overwrites the first, and a restore returns
            ' whatever was held last. A hold must come before any restore, because the slot starts
            ' empty.
            FontHoldSaved = PrintFont
         ElseIf Arg.StartsWith(RtzFontRestore) Then
            PrintFont = FontHoldSaved
         ElseIf Arg.StartsWith(RtzWaves) Then
            ' "├Waves<style>┤" records the style and the starting X. The text and the OFF code
            ' that follow decide the length.
            WavesStyle = CType(CInt(Val(Arg.Substring(RtzWaves.Length))), EnumWavesStyle)
            WavesX = PrintX
            PrintEffects.EffectsWavesCode = Arg
            PrintEffects.EffectsWavesText = String.Empty
            '
         ElseIf Arg = RtzBarHugOFF Then
            If Preprint Then
            Else
               If PrintEffects.EffectsBarHugCode = "" Then
               Else
                  Dim lineFullHeight As Single = CSng(MeasureTextHeight(G, "X", BarHugFont) * 0.9)
                  Dim lineTenthHeight As Single = CSng(lineFullHeight * 0.1)
                  Dim lineBarHeight As Single = CSng(lineTenthHeight * 0.5)
                  Dim lineBarHeightTight As Single = CSng(lineTenthHeight * 0.66)
                  Dim lineBarHeightGap As Single = CSng(lineFullHeight * 0.03)
                  Dim subX As Single = CSng(PrintMarginLeft + PrintGutterLeft) + BarHugX
                  Dim subY As Single = PrintMarginTop + PrintY + lineFullHeight + lineBarHeightGap
                  Dim subYTight As Single = CSng(PrintMarginTop + PrintY + lineFullHeight * 0.85)
                  Dim subW As Single = PrintX - BarHugX
                  ' Once and Thick fill one tenth of the height, and Thin and Twice use half of
                  ' that. Twice adds a second strip three bar-heights lower. Dots and Thrice both
                  ' draw a one-unit dotted line.
                  Select Case BarHugStyle
                     Case EnumBarStyle.Dots
                        Dim penColorx As Color = BarHugColor
                        Dim penx As New Pen(penColorx, 1) With {
                           .DashStyle = DashStyle.Dot
                        }
                        G.DrawLine(penx, subX, subY, subX + subW, subY)
                     Case EnumBarStyle.Once
                        G.FillRectangle(New SolidBrush(BarHugColor), subX, subY, subW, lineTenthHeight)
                     Case EnumBarStyle.Twice
                        G.FillRectangle(New SolidBrush(BarHugColor), subX, subY, subW, lineBarHeight)
                        G.FillRectangle(New SolidBrush(BarHugColor), subX, subY + lineBarHeight * 3, subW, lineBarHeight)
                     Case EnumBarStyle.Thrice
                        Dim pencolorx As Color = BarHugColor
                        Dim penx As New Pen(pencolorx, 1) With {
                           .DashStyle = DashStyle.Dot
                        }
                        G.DrawLine(penx, subX, subY, subX + subW, subY)
                     Case EnumBarStyle.Thin
                        G.FillRectangle(New SolidBrush(BarHugColor), subX, subY, subW, lineBarHeight)
                     Case EnumBarStyle.Thick : G.FillRectangle(New SolidBrush(BarHugColor), subX, subY, subW, lineTenthHeight)
                     Case EnumBarStyle.Tight : G.FillRectangle(New SolidBrush(BarHugColor), subX, subYTight, subW, lineBarHeightTight)
                  End Select
               End If
            End If
            ' Cleared unconditionally, so an OFF code without a matching ON is harmless.
            PrintEffects.EffectsBarHugCode = String.Empty
            PrintEffects.EffectsBarHugText = String.Empty
         ElseIf Arg = RtzBarHighOFF Then
            If Preprint Then
            Else
               If PrintEffects.EffectsBarHighCode = "" Then
               Else
                  Dim lineFullHeight As Single = CSng(MeasureTextHeight(G, "X", BarHighFont) * 0.9)
                  Dim lineTenthHeight As Single = CSng(lineFullHeight * 0.1)
                  Dim lineBarHeight As Single = CSng(lineTenthHeight * 0.5)
                  Dim lineBarHeightTight As Single = CSng(lineTenthHeight * 0.66)
                  Dim lineBarHeightGap As Single = CSng(lineFullHeight * 0.03)
                  Dim subX As Single = CSng(PrintMarginLeft + PrintGutterLeft) + BarHighX
                  Dim subY As Single = PrintMarginTop + PrintY + lineFullHeight + lineBarHeightGap
                  ' Same geometry as the hug bar, except the tight bar sits at 95% of the height
                  ' instead of 85%.
                  Dim subYTight As Single = CSng(PrintMarginTop + PrintY + lineFullHeight * 0.95)
                  Dim subW As Single = PrintX - BarHighX
                  Select Case BarHighStyle
                     Case EnumBarStyle.Dots
                        Dim pencolorx As Color = BarHighColor
                        Dim penx As New Pen(pencolorx, 1) With {
                           .DashStyle = DashStyle.Dot
                        }
                        G.DrawLine(penx, subX, subY, subX + subW, subY)
                     Case EnumBarStyle.Once
                        G.FillRectangle(New SolidBrush(BarHighColor), subX, subY, subW, lineTenthHeight)
                     Case EnumBarStyle.Twice
                        G.FillRectangle(New SolidBrush(BarHighColor), subX, subY, subW, lineBarHeight)
                        G.FillRectangle(New SolidBrush(BarHighColor), subX, subY + lineBarHeight * 3, subW, lineBarHeight)
                     Case EnumBarStyle.Thrice
                        Dim pencolorx As Color = BarHighColor
                        Dim penx As New Pen(pencolorx, 1) With {
                           .DashStyle = DashStyle.Dot
                        }
                        G.DrawLine(penx, subX, subY, subX + subW, subY)
                     Case EnumBarStyle.Thin : G.FillRectangle(New SolidBrush(BarHighColor), subX, subY, subW, lineBarHeight)
                     Case EnumBarStyle.Thick : G.FillRectangle(New SolidBrush(BarHighColor), subX, subY, subW, lineTenthHeight)
                     Case EnumBarStyle.Tight : G.FillRectangle(New SolidBrush(BarHighColor), subX, subYTight, subW, lineBarHeightTight)
                  End Select
               End If
            End If
            PrintEffects.EffectsBarHighCode = String.Empty
            PrintEffects.EffectsBarHighText = String.Empty
         ElseIf Arg.StartsWith(RtzBarHugON) Then
            ' Parameters "style∞color∞" as RtzBarHugONx builds them. Removing the "┤" before
            ' splitting keeps it out of the last field.
            Dim s As String() = Arg.Substring(RtzBarHugON.Length).Replace("┤", "").Split(CChar("∞"))
            BarHugStyle = CType(CInt(Val(s(0))), EnumBarStyle)
            BarHugColor = ModSettings.SettingsColors(0, CInt(Val(s(1)))).Color
            BarHugFont = CType(PrintFont.Clone, Font)
            BarHugX = PrintX
            PrintEffects.EffectsBarHugCode = Arg
            PrintEffects.EffectsBarHugText = String.Empty
         ElseIf Arg.StartsWith(RtzBarHighON) Then
            Dim s As String() = Arg.Substring(RtzBarHighON.Length).Replace("┤", "").Split(CChar("∞"))
            BarHighStyle = CType(CInt(Val(s(0))), EnumBarStyle)
            BarHighColor = ModSettings.SettingsColors(0, CInt(Val(s(1)))).Color
            ' The third field is "True"/"False", as produced by concatenating a Boolean, and it
            ' turns on Fitb for the text that follows.
            Dim fitb1 As Boolean = CBool(s(2))
            BarHighFont = CType(PrintFont.Clone, Font)
            BarHighX = PrintX
            PrintEffects.EffectsBarHighCode = Arg
            PrintEffects.EffectsBarHighText = String.Empty
            '
            PrintEffects.Fitb = fitb1
         ElseIf Arg = RtzBarLowOFF Then
            If Preprint Then
            Else
               If PrintEffects.EffectsBarLowCode = "" Then
               Else
                  Dim lineFullHeight As Single = CSng(MeasureTextHeight(G, "X", BarLowFont) * 0.9)
                  Dim lineBarHeight As Single = CSng(lineFullHeight * 0.1)
                  Dim lineBarHeight2 As Single = CSng(lineBarHeight * 0.33)
                  Dim lineBarHeightTight As Single = CSng(lineBarHeight * 0.66)
                  Dim lineBarHeightGap As Single = CSng(lineFullHeight * 0.07)
                  Dim subX As Single = CSng(PrintMarginLeft + PrintGutterLeft) + BarLowX
                  Dim subY As Single = PrintMarginTop + PrintY + lineFullHeight + lineBarHeightGap
                  Dim subW As Single = PrintX - BarLowX
                  Select Case BarLowStyle
                     Case EnumBarStyle.Dots
                        Dim pencolorx As Color = BarLowColor
                        Dim penx As New Pen(pencolorx, 1) With {
                           .DashStyle = DashStyle.Dot
                        }
                        G.DrawLine(penx, subX, subY, PrintX + PrintMarginLeft, subY)
                     Case EnumBarStyle.Thin : G.FillRectangle(New SolidBrush(BarLowColor), subX, subY, subW, lineBarHeight2)
                     Case EnumBarStyle.Thick : G.FillRectangle(New SolidBrush(BarLowColor), subX, subY, subW, lineBarHeight)
                  End Select
               End If
            End If
            PrintEffects.EffectsBarLowCode = String.Empty
            PrintEffects.EffectsBarLowText = String.Empty
         ElseIf Arg.StartsWith(RtzBarLowON) Then
            ' Layout "style∞color┤". The closing ┤ stays on the colour field, but Val stops
            ' reading there.
            Dim s As String() = Arg.Substring(RtzBarLowON.Length).Split(CChar("∞"))
            BarLowStyle = CType(CInt(Val(s(0))), EnumBarStyle)
            BarLowColor = ModSettings.SettingsColors(0, CInt(Val(s(1)))).Color
            BarLowFont = CType(PrintFont.Clone, Font)
            BarLowX = PrintX
            PrintEffects.EffectsBarLowCode = Arg
            PrintEffects.EffectsBarLowText = String.Empty
         ElseIf Arg.StartsWith(RtzBoxOFF) Then
            If Not Preprint And PrintEffects.EffectsBoxCode <> "" Then
               Dim saveColor As Color = PrintColor
               Dim fontHeightDefault As Single = MeasureTextHeight(G, "X", PrintFont)
               ' Padding is 15% of the font size. For example, at 10 pt with BoxX 100 and PrintX
               ' 160, the width is 61.5, and the fill starts 0.75 left of BoxX and 1.5 below the
               ' line top.
               Dim xShift As Single = CSng(PrintFont.Size * 0.15)
               Dim yShift As Single = CSng(PrintFont.Size * 0.15)
               Dim PrintXWidth As Single = PrintX - BoxX + xShift
               Dim boxFontHeight As Single = CSng(fontHeightDefault * 0.9)
               Dim boxTop As Single = CSng((PrintMarginLeft + PrintGutterLeft) + BoxX - xShift * 0.5)
               Dim boxLeft As Single = CType(PrintMarginLeft + PrintGutterLeft, Single) + PrintX + xShift
               Dim boxTopAdjust As Single = PrintMarginTop + PrintY + yShift
               Dim boxbottom As Single = PrintMarginTop + PrintY + boxFontHeight
               Select Case BoxStyleCurrent
                  Case EnumBoxStyle.Square
                     Dim penx As New Pen(BoxBorderColor, CType(PrintFont.Size * 0.1, Single))
                     Dim Filled As Boolean = True
                     G.FillRectangle(New SolidBrush(BoxColor), boxTop, boxTopAdjust, PrintXWidth, boxFontHeight)
                     If BoxBoxed Then G.DrawRectangle(New Pen(BoxBorderColor), boxTop, boxTopAdjust, PrintXWidth, boxFontHeight)
                  Case EnumBoxStyle.Round
                     RectangleRoundedDraw(G, Nothing, "", New Rectangle(CInt(boxTop), CInt(boxTopAdjust), CInt(PrintXWidth), CInt(boxFontHeight)), Nothing, BoxColor, Color.Black, BoxBorderColor, BoxBoxed)
               End Select
               ' The redraw uses InversePrintingFlag so Print does not move to the next line. Its
               ' Htags argument is Nothing, so no hit rectangles are recorded a second time.
               PrintX = BoxX
               PrintY = BoxY
               PrintColor = BoxForeColor
               Dim WaveText As String = PrintEffects.EffectsBoxText
               ' With Fitb, the first part of the text (FitbGetPrefixLength) is drawn in
               ' BoxForeColor and the remainder in BoxColor.
               If PrintEffects.Fitb Then
                  Dim Offset As Integer = FitbGetPrefixLength(WaveText)
                  Print(G, WaveText.Substring(0, Offset), Nothing, True, Nothing)
                  PrintColor = BoxColor
                  Print(G, WaveText.Substring(Offset), Nothing, True, Nothing)
                  PrintEffects.Fitb = False
               Else
                  Print(G, WaveText, Nothing, True, Nothing)
               End If
               PrintColor = saveColor
               PrintY = BoxY
            End If
            ' BoxX -1 marks that no box is open.
            PrintEffects.EffectsBoxCode = String.Empty
            PrintEffects.EffectsBoxText = String.Empty
            BoxBoxed = False
            BoxLines = False
            BoxX = -1
         ElseIf Arg.StartsWith(RtzBoxON) Then
            ' Layout "style∞border∞back∞fore∞fitb" as RtzBoxONx builds it. A border index of -1
            ' means no outline: the border colour becomes white and BoxBoxed is False.
            Dim s As String() = Arg.Substring(RtzBoxON.Length).Replace("┤", "").Split(CChar("∞"))
            Dim boxstylex As EnumBoxStyle = CType(CInt(Val(s(0))), EnumBoxStyle)
            Dim boxBorderColorx As Integer = CInt(Val(s(1)))
            Dim boxColorx As Integer = CInt(Val(s(2)))
            Dim boxForeColorx As Integer = CInt(Val(s(3)))
            Dim Fitb As Boolean = CBool(s(4))
            '
            BoxStyleCurrent = boxstylex
            If boxBorderColorx <> -1 Then
               BoxBorderColor = ModSettings.SettingsColors(0, boxBorderColorx).Color
            Else
               BoxBorderColor = Color.White
            End If
            BoxColor = ModSettings.SettingsColors(0, boxColorx).Color
            BoxForeColor = ModSettings.SettingsColors(0, boxForeColorx).Color
            '
            PrintEffects.EffectsBoxCode = Arg
            PrintEffects.EffectsBoxText = String.Empty
            '
            PrintEffects.Fitb = Fitb
            ' Keeps Fitb alive across all text runs of the current Print call. Print clears this
            ' flag when the call ends.
            PrintEffects.Preprint = True
            '
            BoxX = PrintX
            BoxY = PrintY
            BoxBoxed = (boxBorderColorx <> -1)
         ElseIf Arg = RtzReturnX Then
            PrintX = PrintReturnXHold
         ElseIf Arg = RtzReturnY Then
            PrintY = PrintReturnYHold
         ElseIf Arg.StartsWith(RtzTab) Then
            PrintEffects.Tab = CInt(Val(Arg.Substring(RtzTab.Length)))
            PrintX = XOffsetTemp + PrintEffects.Tab
         ElseIf Arg.StartsWith(RtzIndent) Then
            PrintEffects.Indent = CInt(Val(Arg.Substring(RtzIndent.Length)) + XOffsetTemp)
            PrintX = PrintEffects.Indent
         ElseIf Arg.StartsWith(RtzX) Then
            Dim XStart As Integer = CInt(Val(Arg.Substring(RtzX.Length)))
            PrintX = XStart + XOffsetTemp
            PrintReturnXHold = PrintX
         ElseIf Arg.StartsWith(RtzXOffset) Then
            XOffsetTemp = CSng(Val(Arg.Substring(RtzXOffset.Length)))
            PrintX += XOffsetTemp
            PrintReturnXHold = PrintX
         ElseIf Arg.StartsWith(RtzXPlus) Then
            Dim XPlus As Integer = CInt(Val(Arg.Substring(RtzXPlus.Length)))
            PrintX += XPlus
         ElseIf Arg.StartsWith(RtzY) Then
            PrintY = CSng(Val(Arg.Substring(RtzY.Length)))
         ElseIf Arg.StartsWith(RtzYOffset) Then
            PrintReturnYHold = PrintY
            PrintDoubleBackY = PrintY
            PrintY += Val(Arg.Substring(RtzYOffset.Length))
         ElseIf Arg.StartsWith(RtzHalfline) Then
            PrintY += MeasureTextHeight(G, "X", PrintFont) * 0.55
         ElseIf Arg.StartsWith(RtzThirdline) Then
            PrintY += MeasureTextHeight(G, "X", PrintFont) * 0.33
         ElseIf Arg.StartsWith(RtzQuarterline) Then
            PrintY += MeasureTextHeight(G, "X", PrintFont) * 0.25
         ElseIf Arg.StartsWith(RtzDividerThick) OrElse Arg.StartsWith(RtzDividerThin) OrElse Arg.StartsWith(RtzDividerDot) OrElse Arg.StartsWith(RtzDividerDash) Then
            Dim DividerParts() As String = Arg.Split(CChar("~"))
            Dim DividerColor As Integer = CInt(Val(DividerParts(1)))
            Dim DividerFrom As Integer = CInt(PrintMarginLeft + PrintGutterLeft + Val(DividerParts(2)))
            Dim DividerTo As Integer = CInt(PrintMarginLeft + PrintGutterLeft + Val(DividerParts(3)))
            Dim DividerY As Integer = CInt(PrintMarginTop + PrintY + 5)
            Dim PenSize As Single = Nothing
            Dim DashStylex As Integer = Nothing
            Select Case True
               Case Arg.Contains(RtzDividerThick) : PenSize = 3 : DashStylex = 0
               Case Arg.Contains(RtzDividerThin) : PenSize = 1 : DashStylex = 0
               Case Arg.Contains(RtzDividerDot) : PenSize = 1 : DashStylex = 2
               Case Arg.Contains(RtzDividerDash) : PenSize = 1 : DashStylex = 1
            End Select
            Dim Pen As New Pen(SettingsColors(0, DividerColor).Color, PenSize)
            Pen.DashStyle = CType(DashStylex, DashStyle)
            G.DrawLine(Pen, DividerFrom, DividerY, DividerTo, DividerY)
            PrintY += 10
         ElseIf Arg.StartsWith(RtzColumnline) Then
            Dim ColumnLineParam As String = Arg.Substring(RtzColumnline.Length)
            Dim ColumnLineParts() As String = ColumnLineParam.Split(CChar("~"))
            Dim ColumnlineX As Integer = CInt(Val(ColumnLineParts(1)) + PrintMarginLeft + PrintGutterLeft)
            Dim ColumnlineY As Integer = CInt(Val(ColumnLineParts(2)) + PrintMarginTop)
            Dim ColumnlineLen As Integer = CInt(Val(ColumnLineParts(3)))
            Dim Pen As New Pen(Color.Black, 1)
            Pen.DashStyle = CType(CInt(Val(ColumnLineParts(0))), DashStyle)
            G.DrawLine(Pen, ColumnlineX, ColumnlineY, ColumnlineX, ColumnlineY + ColumnlineLen)
         ElseIf Arg.StartsWith(RtzBlank) OrElse Arg.StartsWith(RtzBlankBig) Then
            Dim BlankStyle As Integer
            Select Case True
               Case Arg.StartsWith(RtzBlankBig) : BlankStyle = CInt(Val(Arg.Substring(RtzBlankBig.Length, 1)))
               Case Arg.StartsWith(RtzBlank) : BlankStyle = CInt(Val(Arg.Substring(RtzBlank.Length, 1)))
            End Select
            Dim BlankFontText As Integer = Arg.IndexOf("~")
            Dim FontHeight As Single = MeasureTextHeight(G, "X", PrintFont)
            Dim LineThickThin As Single = CSng(FontHeight * 0.1)
            Dim LineDotOffset As Single = CSng(LineThickThin * 0.33)
            Dim BlankY As Integer = CInt(PrintMarginTop + PrintY + FontHeight * 0.9)
            Dim BlankX As Integer = CInt(PrintMarginLeft + PrintGutterLeft + PrintX)
            Dim BlankLen As Integer
            If Arg.StartsWith(RtzBlankBig) Then
               BlankLen = CInt(MeasureTextWidth(G, BlankBigTemplate, PrintFont))
            ElseIf Arg.StartsWith(RtzBlank) Then
               BlankLen = CInt(MeasureTextWidth(G, BlankTemplate, PrintFont))
            End If
            If BlankFontText < 0 Then
            Else
               G.DrawString(Arg.Substring(BlankFontText + 1, 1).Trim, PrintFont, New SolidBrush(PrintColor), PrintMarginLeft + PrintGutterLeft + PrintX, PrintMarginTop + PrintY, StringFormat.GenericTypographic)
            End If
            ' Style 0 is a dotted line, 1 is a solid bar one tenth of the height thick, and 2 is
            ' two thin strips a third of that thickness, four strip-heights apart.
            Select Case BlankStyle
               Case 0
                  Dim penx As New Pen(Color.Black, 1)
                  penx.DashStyle = DashStyle.Dot
                  G.DrawLine(penx, BlankX, BlankY, BlankX + BlankLen, BlankY)
               Case 1 : G.FillRectangle(New SolidBrush(Color.Black), CSng(BlankX), CSng(BlankY), CSng(BlankLen), LineThickThin)
               Case 2
                  G.FillRectangle(New SolidBrush(Color.Black), CSng(BlankX), CSng(BlankY), CSng(BlankLen), LineDotOffset)
                  G.FillRectangle(New SolidBrush(Color.Black), CSng(BlankX), CSng(BlankY) + (LineDotOffset * 4), CSng(BlankLen), LineDotOffset)
            End Select
            PrintX += BlankLen
         ElseIf Arg.StartsWith(RtzDots) Then
            Dim DotX As Integer = CInt(PrintMarginLeft + PrintGutterLeft + Val(Arg.Substring(RtzDots.Length)))
            Dim FontHeight As Single = MeasureTextHeight(G, "X", PrintFont)
            Dim DotY As Integer = CInt(PrintMarginTop + PrintY + FontHeight * 0.9)
            Dim DotX2 As Integer = CInt(PrintMarginLeft + PrintGutterLeft + PrintX)
            Dim penx As New Pen(Color.Black, 1)
            penx.DashStyle = DashStyle.Dot
            G.DrawLine(penx, DotX2, DotY, DotX, DotY)
            PrintX = DotX
         ElseIf Arg.StartsWith(RtzBub) Then
            Dim s As String() = Arg.Substring(RtzBub.Length).Split(CChar("~"))
            PrintFormatBubbles(G, CLng(PrintY + PrintMarginTop), CInt(Val(s(0))), CInt(Val(s(1))), s(2), s(3))
         ElseIf Arg.StartsWith(RtzBorder) Then
            Dim BorderParam As String = Arg.Substring(RtzBorder.Length)
            Dim BorderParts() As String = BorderParam.Split(CChar("~"))
            Dim BorderX1 As Integer = CInt(Val(BorderParts(1)) + PrintMarginLeft)
            Dim BorderX2 As Integer = CInt(Val(BorderParts(2)) + PrintMarginLeft)
            Dim BorderY1 As Integer = CInt(Val(BorderParts(3)) + PrintMarginTop)
            Dim BorderY2 As Integer = CInt(Val(BorderParts(4)) + PrintMarginTop)
            Dim Pen As New Pen(Color.Black, 1)
            Pen.DashStyle = CType(CInt(Val(BorderParts(0))), DashStyle)
            G.DrawRectangle(Pen, New Rectangle(BorderX1, BorderY1, BorderX2 - BorderX1, BorderY2 - BorderY1))
         ElseIf Arg.StartsWith(RtzMemoryDot) Then
            Dim s As String = Arg.Substring(Arg.IndexOf("§") + 1)
            Dim fields() As String = s.Split(CChar("~"))
            Dim RangeType As EnumRangeFilter = CType(CInt(Val(fields(0))), EnumRangeFilter)
            Dim Symbol As Integer = CInt(Val(fields(1)))
            Dim Forecolor As Integer = CInt(Val(fields(2)))
            If Preprint Then Forecolor = 12
            Dim Nbr As String = fields(3)
            Dim ColorPrint As Color = ModSettings.SettingsColors(0, Forecolor).Color
            Dim Sformat As New StringFormat
            Sformat.LineAlignment = StringAlignment.Center
            Sformat.Alignment = StringAlignment.Center
            Dim x As Single = (PrintMarginLeft + PrintGutterLeft) + PrintX
            If RangeType = EnumRangeFilter.Proportional Then
               Dim FontSizeMod As Single = CSng(PrintFont.Size * 0.95)
               Dim Fontx As New Font(PrintFont.Name, FontSizeMod, FontStyle.Bold)
               G.DrawString(Nbr, Fontx, New SolidBrush(ColorPrint), x, PrintY + PrintMarginTop + 2)
            Else
               MemoryDotDrawImage(G, New Point(CInt(x), CInt(PrintY + PrintMarginTop + 1)), Symbol, 0, RangeType, Nbr, SettingsColors(0, Forecolor).Color)
            End If
         ElseIf Arg.StartsWith(RtzCircle) OrElse Arg.StartsWith(RtzSquare) OrElse Arg.StartsWith(RtzDiamond) OrElse Arg.StartsWith(RtzTriangle0) OrElse Arg.StartsWith(RtzTriangle1) OrElse Arg.StartsWith(RtzTriangle2) OrElse Arg.StartsWith(RtzTriangle3) Then
            Dim s As String = Arg.Substring(Arg.IndexOf("§") + 1)
            Dim fields() As String = s.Split(CChar("~"))
            Dim sizeWidth As Integer = CInt(Val(fields(0)))
            Dim sizeHeight As Integer = sizeWidth
            ' "12/8" gives width 12 and height 8, but only the circle and square use the height.
            ' The diamond and triangles use the width for both dimensions.
            If fields(0).Contains("/") Then sizeHeight = CInt(Val(fields(0).Substring(fields(0).IndexOf("/") + 1)))
            Dim Forecolor As Integer = CInt(Val(fields(1)))
            If Preprint Then Forecolor = 12
            Dim Nbr As String = fields(2)
            Dim Psize As New Point
            Dim PlaceDistance As Single = CSng(sizeWidth / 2)
            Select Case True
               Case Arg.StartsWith(RtzCircle) : G.FillEllipse(New SolidBrush(SettingsColors(0, Forecolor).Color), New Rectangle(CInt((PrintX + PrintMarginLeft)), CInt(PrintY + PrintMarginTop), (sizeWidth), (sizeHeight)))
               Case Arg.StartsWith(RtzSquare) : G.FillRectangle(New SolidBrush(SettingsColors(0, Forecolor).Color), New Rectangle(CInt(PrintX + PrintMarginLeft), CInt(PrintY + PrintMarginTop), sizeWidth, sizeHeight))
               Case Arg.StartsWith(RtzDiamond)
                  Dim points() As Point = {New Point(CInt(PrintX + PrintMarginLeft), CInt(PrintY + PrintMarginTop + PlaceDistance)), New Point(CInt(PrintX + PrintMarginLeft + PlaceDistance), CInt(PrintY + PrintMarginTop)), New Point(CInt(PrintX + PrintMarginLeft + sizeWidth), CInt(PrintY + PrintMarginTop + PlaceDistance)), New Point(CInt(PrintX + PrintMarginLeft + PlaceDistance), CInt(PrintY + PrintMarginTop + sizeWidth))}
                  G.FillPolygon(New SolidBrush(SettingsColors(0, Forecolor).Color), points)
               ' Psize moves the label towards the wide part of the shape. An apex-up triangle
               ' shifts it down 5, apex-down shifts it up 5, right-pointing shifts it left 7, and
               ' left-pointing shifts it right 7.
               Case Arg.StartsWith(RtzTriangle0)
                  Psize.Y = 5
                  Dim points() As Point = {New Point(CInt(PrintX + PrintMarginLeft), CInt(PrintY + PrintMarginTop + sizeWidth)), New Point(CInt(PrintX + PrintMarginLeft + PlaceDistance), CInt(PrintY + PrintMarginTop)), New Point(CInt(PrintX + PrintMarginLeft + sizeWidth), CInt(PrintY + PrintMarginTop + sizeWidth)), New Point(CInt(PrintX + PrintMarginLeft), CInt(PrintY + PrintMarginTop + sizeWidth))}
                  G.FillPolygon(New SolidBrush(SettingsColors(0, Forecolor).Color), points)
               Case Arg.StartsWith(RtzTriangle1)
                  Psize.Y = -5
                  Dim points() As Point = {New Point(CInt(PrintX + PrintMarginLeft), CInt(PrintY + PrintMarginTop)), New Point(CInt(PrintX + PrintMarginLeft + sizeWidth), CInt(PrintY + PrintMarginTop)), New Point(CInt(PrintX + PrintMarginLeft + PlaceDistance), CInt(PrintY + PrintMarginTop + sizeWidth)), New Point(CInt(PrintX + PrintMarginLeft), CInt(PrintY + PrintMarginTop))}
                  G.FillPolygon(New SolidBrush(SettingsColors(0, Forecolor).Color), points)
               Case Arg.StartsWith(RtzTriangle2)
                  Psize.X = -7
                  Dim points() As Point = {New Point(CInt(PrintX + PrintMarginLeft), CInt(PrintY + PrintMarginTop)), New Point(CInt(PrintX + PrintMarginLeft + sizeWidth), CInt(PrintY + PrintMarginTop + PlaceDistance)), New Point(CInt(PrintX + PrintMarginLeft), CInt(PrintY + PrintMarginTop + sizeWidth)), New Point(CInt(PrintX + PrintMarginLeft), CInt(PrintY + PrintMarginTop))}
                  G.FillPolygon(New SolidBrush(SettingsColors(0, Forecolor).Color), points)
               Case Arg.StartsWith(RtzTriangle3)
                  Psize.X = 7
                  Dim points() As Point = {New Point(CInt(PrintX + PrintMarginLeft), CInt(PrintY + PrintMarginTop + PlaceDistance)), New Point(CInt(PrintX + PrintMarginLeft + sizeWidth), CInt(PrintY + PrintMarginTop)), New Point(CInt(PrintX + PrintMarginLeft + sizeWidth), CInt(PrintY + PrintMarginTop + sizeWidth)), New Point(CInt(PrintX + PrintMarginLeft), CInt(PrintY + PrintMarginTop + PlaceDistance))}
                  G.FillPolygon(New SolidBrush(SettingsColors(0, Forecolor).Color), points)
            End Select
            ' Labels longer than one character shrink to 75% and drop 3 more units to fit inside
            ' the marker.
            If Nbr = "" Then
            Else
               Dim Sformat As New StringFormat
               Sformat.Alignment = StringAlignment.Center
               Dim SizePrint As Single = PrintFont.Size
               If Nbr.Length > 1 Then
                  SizePrint *= 0.75
                  Psize.Y += 3
               End If
               Dim Fontx As New Font(PrintFont.Name, SizePrint, FontStyle.Bold)
               G.DrawString(Nbr, Fontx, New SolidBrush(Color.White), New Rectangle(CInt(PrintX + PrintMarginLeft + Psize.X - 4), CInt(PrintY + PrintMarginTop + 2 + Psize.Y), (sizeWidth) + 8, (sizeWidth) + 4), Sformat)
            End If
         ElseIf Arg.StartsWith(RtzDrawRectangle) OrElse Arg.StartsWith(RtzDrawRounded) Then
            Dim s As String = Arg.Substring(Arg.IndexOf("§") + 1)
            Dim fields() As String = s.Replace("┤", "").Split(CChar("~"))
            Dim InnerWidth As Single = CSng(Val(fields(0)))
            Dim InnerHeight As Single = CSng(Val(fields(1)))
            Dim BorderColor As Integer = CInt(Val(fields(2)))
            Dim FillColor As Integer = CInt(Val(fields(3)))
            Dim InnerPaddingX As Single = CSng(Val(fields(4)))
            Dim InnerPaddingY As Single = CSng(Val(fields(5)))
            Dim OuterPaddingY As Single = CSng(Val(fields(6)))
            Dim TextCenter As String = ""
            ' The centred text is used only when exactly eight fields are present.
            If fields.GetUpperBound(0) = 7 Then TextCenter = fields(7)
            If Preprint Then BorderColor = 12
            Select Case True
               Case Arg.StartsWith(RtzDrawRectangle) : RectangleSquareDraw(G, Nothing, TextCenter, New Rectangle(CInt(PrintX + PrintMarginLeft - InnerPaddingX), CInt(PrintY + PrintMarginTop - InnerPaddingY), CInt(InnerWidth + (InnerPaddingX * 2)), CInt(InnerHeight + OuterPaddingY + InnerPaddingY)), SettingsColors(0, BorderColor).Color, SettingsColors(0, FillColor).Color, True)
               Case Arg.StartsWith(RtzDrawRounded) : RectangleRoundedDraw(G, Nothing, TextCenter, New Rectangle(CInt(PrintX + PrintMarginLeft - InnerPaddingX), CInt(PrintY + PrintMarginTop - InnerPaddingY), CInt(InnerWidth + (InnerPaddingX * 2)), CInt(InnerHeight + OuterPaddingY + InnerPaddingY)), Nothing, SettingsColors(0, BorderColor).Color, Color.Black, SettingsColors(0, FillColor).Color, True)
            End Select
         End If
      End With
   End Sub
   ''' <summary>
   ''' Draws one answer row of a bubble sheet. Columns are 175 units apart and rows 19 apart. The
   ''' number is right-aligned within 25 units, followed by five 23×10 boxes for A to E placed 28
   ''' units apart.
   ''' </summary>
   Private Sub PrintFormatBubbles(ByVal G As Graphics, ByVal YStart As Long, ByVal Col As Integer, ByVal Row As Integer, ByVal Nbr As String, ByVal Answers As String)
      Dim FontBubbleDigit As Font = New Font(ModSettings.SettingsFonts(0, EnumSettingsFonts.Standard).Font.Name, 7)
      Dim FontBubbleLetters As Font = New Font(ModSettings.SettingsFonts(0, EnumSettingsFonts.Standard).Font.Name, 6, FontStyle.Bold)
      YStart += ((Row - 1) * 19)
      Dim XStart As Integer = CType((Col - 1) * 175, Integer) + PrintMarginLeft
      Dim XOffset As Integer = CType(25 - MeasureTextWidth(G, Nbr, FontBubbleDigit), Integer)
      G.DrawString(Nbr, FontBubbleDigit, New SolidBrush(Color.Black), XStart + XOffset, YStart)
      '
      For LetterRow As Integer = 0 To 4
         Dim Letter As String = CStr(Chr(65 + LetterRow))
         Dim LetterX As Integer = XStart + 25 + 3 + (LetterRow * 28)
         Dim LetterY As Integer = CType(YStart, Integer)
         Dim FontColor As Color
         ' A letter that appears anywhere in Answers, in any case, gets a filled black box with a
         ' white letter. Otherwise the box is drawn as an outline with a black letter.
         If Answers.ToUpper.Contains(Letter) Then
            G.FillRectangle(New SolidBrush(Color.Black), LetterX, LetterY, 23, 10)
            FontColor = Color.White
         Else
            G.DrawRectangle(New Pen(Color.Black, 0.5), LetterX, LetterY, 23, 10)
            FontColor = Color.Black
         End If
         ' Centres the letter inside the 23-unit box by subtracting half its measured width from
         ' 11.5.
         Dim CenterX As Integer = CType(11.5 - (MeasureTextWidth(G, Letter, FontBubbleLetters) / 2), Integer)
         G.DrawString(Letter, FontBubbleLetters, New SolidBrush(FontColor), LetterX + CenterX, YStart)
      Next LetterRow
   End Sub
   '
   'Waves
   Private WavesX As Single
   ''' <summary>
   ''' The wave style chosen at ON decides the pen colour at OFF. Red and Purple are the only
   ''' styles.
   ''' </summary>
   Private WavesStyle As EnumWavesStyle
   Private FontHoldSaved As Font
   '
   'BarHug
   Private BarHugX As Single
   ''' <summary>
   ''' Each bar kind keeps its own start X, style, colour and font. Hug, high and low bars can
   ''' therefore be open at the same time.
   ''' </summary>
   Private BarHugStyle As EnumBarStyle
   Private BarHugColor As Color
   ''' <summary>
   ''' The font is cloned at ON so bar thickness follows the font where the bar began, even if font
   ''' codes change later in the run.
   ''' </summary>
   Private BarHugFont As Font
   '
   'BarHigh
   Private BarHighX As Single
   Private BarHighStyle As EnumBarStyle
   Private BarHighColor As Color
   Private BarHighFont As Font
   '
   'BarLow
   Private BarLowX As Single
   Private BarLowStyle As EnumBarStyle
   Private BarLowColor As Color
   Private BarLowFont As Font
   '
   'Box
   Private BoxStyleCurrent As EnumBoxStyle
   Private BoxBorderColor As Color
   Private BoxColor As Color
   Private BoxForeColor As Color
   ''' <summary>
   ''' The box start position and colours are set at BoxON and used at BoxOFF. BoxX is -1 while no
   ''' box is open.
   ''' </summary>
   Private BoxX As Single
   Private BoxY As Single
   ''' <summary>
   ''' Holds the Y from before the last RtzYOffset.
   ''' </summary>
   Private PrintDoubleBackY As Single
   ''' <summary>
   ''' True when the box code had a border index other than -1. It decides whether an outline is
   ''' drawn around the fill.
   ''' </summary>
   Private BoxBoxed As Boolean
   Private BoxLines As Boolean
   '
   Public Enum EnumHiliteMode
      None
      Keywords
      KeywordsFirst
      KeywordsChapter
      KeywordsVerse
      KeywordsOnceUsed
      TargetWord
      KeywordsUsingOccurs
      Uniques
      Factsheet
   End Enum
   Public Enum EnumHiliteStyle
      None
      KeywordsRaw
      KeywordsColors
      KeywordsBar
      KeywordsSquareInverse
      KeywordsRoundInverse
      KeywordsSquareBW
      KeywordsRoundBW
      BoxSquare
      BoxRound
      ShadeGrayWithBlackSquare
      ShadeBlackWithWhiteSquare
      ShadeBlackWithWhiteRound
      ShadeWhiteWithBlackRound
      BoldItalicUnderline
      BoldItalic
      Bold
      Italic
      Underline
      Color1
      Color2
      ConcordanceDot
      ConcordanceDotBlack
      ConcordanceBold
      ConcordanceBoldItalic
      ConcordanceUnderline
   End Enum
   ''' <summary>
   ''' The integer value travels inside bar codes, so the order of these members must stay fixed.
   ''' </summary>
   Public Enum EnumBarStyle
      Dots
      Once
      Twice
      Thrice
      Thin
      Thick
      Tight
   End Enum
   ''' <summary>
   ''' None (0) makes RtzBoxONx return an empty string, so no box code is produced.
   ''' </summary>
   Public Enum EnumBoxStyle
      None
      Square
      Round
   End Enum
   Public Enum EnumWavesStyle
      Red
      [Purple]
   End Enum
   ''' <summary>
   ''' Selects the family of codes that MarkupSchemeCode returns.
   ''' </summary>
   Public Enum EnumMarkupScheme
      Rtz
      Rtf
      Html
   End Enum
   Public Enum EnumHiliteType
      BoldOn
      BoldOff
      ItalicOn
      ItalicOff
      UnderlineOn
      UnderlineOff
   End Enum
   ''' <summary>
   ''' Greedy word wrap for plain text. Each word is measured in Fonttemp and appended to the last
   ''' line until the next word would pass LineWidth. Returns an empty list when there are no words.
   ''' </summary>
   Public Function RtzParseByLine(ByRef g As Graphics, ByVal Fonttemp As Font, ByVal Arg As String, ByVal LineWidth As Integer) As List(Of String)
      '
      Dim Lines As New List(Of String)
      ' Starting far past any real width makes the first word overflow, which creates the first
      ' line before Lines.Item is read.
      Dim PrintX As Single = 9999
      Dim SpaceSize As Single = MeasureWidth(" ", Fonttemp)
      Dim WordsParse() As ModCommon.StructParse = ModSt.ParseText(Arg, False, 0, False, "")
      ' ParseText results are read from index 1 upward. Each word keeps its leading text and
      ' trimmed trailing text.
      For WordRow As Integer = 1 To WordsParse.Length - 1
         Dim Text As String = WordsParse(WordRow).Bef & WordsParse(WordRow).Word & WordsParse(WordRow).Aft.Trim
         Dim PrintWidth As Single = MeasureWidth(Text, Fonttemp)
         If PrintX + PrintWidth > LineWidth Then
            '
            PrintX = Nothing
            Lines.Add("")
            '
         End If
         '
         'Adding Word
         Dim Delim As String = Lines.Item(Lines.Count - 1).ToString
         StringAddDelim(Delim, " ")
         Delim &= Text
         Lines.Item(Lines.Count - 1) = Delim
         ' The running width includes one space after each word, matching the space StringAddDelim
         ' puts between words.
         PrintX += PrintWidth + SpaceSize
      Next WordRow
      Return Lines
   End Function
   ''' <summary>
   ''' Splits marked-up text at line feeds into paragraphs and each paragraph into measured tokens.
   ''' Tokens are grouped into unbreakable words and packed into lines of LineWidth minus the
   ''' indent. Open effects are closed at each break and reopened on the next line. Font codes met
   ''' here replace PrintFont, and PrintEffects is left reflecting the last paragraph.
   ''' </summary>
   Public Function RtzParse(ByRef G As Graphics, ByVal PrintPreview As Boolean, ByVal Arg As String, ByVal LineWidth As Single, ByVal LineIndent1 As Single, ByVal LineIndent2 As Single, ByVal FillFlag As Boolean, ByVal FillLastLineFlag As Boolean) As String()
      Dim RowLast As Integer
      Dim Lines() As String = Nothing
      Dim LinesWords() As Integer = Nothing
      Dim LinesPointsPossible() As Single = Nothing
      Dim LinesPointsActual() As Single = Nothing
      ' -1 means the default width of 1100.
      If LineWidth = -1 Then LineWidth = 1100.0!
      ' The terminator character is dropped before measuring so it takes no width.
      Arg = Arg.Replace(RtzTerminate, "")
      If Not (Arg.Trim = String.Empty) Then
         Dim WordParts() As String = Arg.Split(CChar(vbLf))
         For WordPartsRow As Integer = 0 To WordParts.Length - 1
            Dim WordPart As String = WordParts(WordPartsRow)
            Dim WordPosx As Integer = 0
            '
            PrintEffects = Nothing
            '
            Dim x2 As Integer = 0
            Dim WordLen As Integer = 0
            Dim Words As StructWords() = Nothing
            ' Tokenising example: "The ├\b1┤big dog" yields "The ", "├\b1┤", "big " and "dog". A
            ' text token ends at a space (kept) or just before a "├".
            Do While x2 < WordPart.Length
               WordLen += 1
               ReDim Preserve Words(WordLen)
               Dim x3 As Integer = x2
               If WordPart.Substring(x2, 1) = RtzBeg Then
                  Do
                     x2 += 1
                  Loop Until x2 >= WordPart.Length Or WordPart.Substring(x2, 1) = "┤"
                  Words(WordLen).Text = WordPart.Substring(x3, x2 - x3 + 1)
                  Select Case True
                     ' An X offset adds its amount to the token's width so the following text is
                     ' packed as if pushed right.
                     Case Words(WordLen).Text.StartsWith(RtzXOffset)
                        Dim xOffset As Integer = CInt(Val(Words(WordLen).Text.Substring(RtzXOffset.Length)))
                        Words(WordLen).Points += xOffset
                        '
                     Case Words(WordLen).Text.StartsWith(RtzFontHold)
                     Case Words(WordLen).Text.StartsWith(RtzFontRestore)
                     Case Words(WordLen).Text.StartsWith(RtzDots)
                     Case Words(WordLen).Text.StartsWith(RtzY)
                     Case Words(WordLen).Text.StartsWith(RtzHalfline)
                     Case Words(WordLen).Text.StartsWith(RtzYOffset)
                     Case Words(WordLen).Text.StartsWith(RtzDividerThick), Words(WordLen).Text.StartsWith(RtzDividerThin), Words(WordLen).Text.StartsWith(RtzDividerDot), Words(WordLen).Text.StartsWith(RtzDividerDash)
                     Case Words(WordLen).Text.StartsWith(RtzBub)
                     ' Blanks reserve exactly the template width that PrintFormat advances by when
                     ' drawing.
                     Case Words(WordLen).Text.StartsWith(RtzBlankBig)
                        Words(WordLen).Points = MeasureTextWidth(G, BlankBigTemplate, PrintFont)
                     Case Words(WordLen).Text.StartsWith(RtzBlank)
                        Words(WordLen).Points = MeasureTextWidth(G, BlankTemplate, PrintFont)
                     ' Other codes are replayed with Preprint True so later tokens are measured in
                     ' the right font and the effect snapshot is current.
                     Case Else
                        Dim sx1 As Single = Nothing
                        PrintFormat(G, Words(WordLen).Text.Trim, True, sx1)
                  End Select
               Else
                  ' A superscript run becomes one token reaching the matching end marker, so it is
                  ' never split across lines.
                  If WordPart.Substring(x3).StartsWith(RtzReplaceSuperscriptStart) Then
                     Dim Pos As Integer = WordPart.IndexOf(RtzReplaceSuperscriptEnd, x2)
                     x2 = Pos
                  Else
                     Do
                        If x2 = WordPart.Length - 1 Then Exit Do
                        If WordPart.Substring(x2, 1) = " " Then Exit Do
                        If Not (x2 + 1 > WordPart.Length - 1) Then If WordPart.Substring(x2 + 1, 1) = RtzBeg Then Exit Do
                        x2 += 1
                     Loop
                  End If
                  Words(WordLen).Text = WordPart.Substring(x3, x2 - x3 + 1)
                  Words(WordLen).Words = IndexOfCount(Words(WordLen).Text, " ")
                  ' Tokens containing a tab get no width here. Their position comes from the
                  ' tab/indent logic below.
                  If Words(WordLen).Text.IndexOf(vbTab) = -1 Then
                     'No tab means text
                     Dim Text As String = Words(WordLen).Text.Replace(ChrW(160), " ")
                     Select Case True
                        Case Text.StartsWith(RtzReplaceSuperscriptStart & "1")
                           Words(WordLen).Points = 0
                        Case Text.StartsWith(RtzReplaceSuperscriptStart & "0")
                           Dim FontSmaller As New Font(PrintFont.Name, CSng(PrintFont.Size * 0.75))
                           Words(WordLen).Points = MeasureTextWidth(G, "Xxx99:99>e", FontSmaller)
                        Case Else
                           Words(WordLen).Points = MeasureTextWidth(G, Text, PrintFont)
                     End Select
                  End If
               End If
               ' Snapshot after the token. A line break uses the snapshot of the word before the
               ' break to decide what to close and reopen.
               Words(WordLen).Effects = PrintEffects
               x2 += 1
            Loop
            Dim WordsParsed() As StructWords = Nothing
            Dim WordsParsedLast As Integer = Nothing
            If Not (WordLen = Nothing) Then
               ' Tokens join the current word until the previous token ends with a space. In the
               ' example above, "├\b1┤" and "big " form one word, so a formatting code stays
               ' attached to the word it formats.
               For Wordsparsed1 As Integer = 1 To WordLen
                  Dim AddFlag As Boolean = False
                  If Wordsparsed1 > 1 Then
                     AddFlag = (Words(Wordsparsed1 - 1).Text.Substring(Words(Wordsparsed1 - 1).Text.Length - 1) = " ")
                  End If
                  If Wordsparsed1 = 1 Or AddFlag Then
                     WordsParsedLast += 1
                     ReDim Preserve WordsParsed(WordsParsedLast)
                  End If
                  WordsParsed(WordsParsedLast).Words += Words(Wordsparsed1).Words
                  Dim Text As String = Words(Wordsparsed1).Text.Replace(ChrW(160), " ")
                  WordsParsed(WordsParsedLast).Text += Text
                  ' A word holding an indent or tab code has its width zeroed, because its
                  ' position is set by jumping the running width to the indent or tab value.
                  ' List-image codes also contain "├Li" and are excluded.
                  If Words(Wordsparsed1).Text.Contains(RtzIndent) AndAlso Not Words(Wordsparsed1).Text.StartsWith(RtzListidImage) Then
                     WordsParsed(WordsParsedLast).Points = 0
                  Else
                     If Words(Wordsparsed1).Text.Contains(RtzTab) Then
                        WordsParsed(WordsParsedLast).Points = 0
                     Else
                        WordsParsed(WordsParsedLast).Points += Words(Wordsparsed1).Points
                     End If
                  End If
                  WordsParsed(WordsParsedLast).Effects = Words(Wordsparsed1).Effects
               Next Wordsparsed1
            End If
            ' Slot 0 of Lines and of WordsParsed is never filled. Numbering from 1 lets Wordsx - 1
            ' read an empty effect set for the first word, and the result is shifted down one at
            ' the end.
            Dim Linex As Integer = 1
            RowLast += 1
            ReDim Preserve Lines(RowLast)
            ReDim Preserve LinesWords(RowLast)
            ReDim Preserve LinesPointsPossible(RowLast)
            ReDim Preserve LinesPointsActual(RowLast)
            Dim PointsSum As Single = Nothing
            ' The first line is shortened by LineIndent1. After the first break, LineIndent2
            ' applies, giving hanging or first-line indents.
            Dim LineLength As Integer = CInt(LineIndent1)
            For Wordsx As Integer = 1 To WordsParsedLast
               ' The running width never falls behind an indent or tab stop: it jumps forward to
               ' the larger value.
               If WordsParsed(Wordsx).Effects.Indent > 0 Or WordsParsed(Wordsx).Effects.Tab > 0 Then
                  If WordsParsed(Wordsx).Effects.Indent > PointsSum Then PointsSum = WordsParsed(Wordsx).Effects.Indent
                  If WordsParsed(Wordsx).Effects.Tab > PointsSum Then PointsSum = WordsParsed(Wordsx).Effects.Tab
               End If
               ' Break rule: the word does not fit if running width plus word width exceeds the
               ' space left after the indent. For example, with LineWidth 400 and indent 20, a
               ' total of 350 + 40 = 390 > 380 breaks the line.
               If PointsSum + WordsParsed(Wordsx).Points > LineWidth - LineLength Then
                  If Lines(RowLast) = "" Then
                  Else
                     Lines(RowLast) = Lines(RowLast).Trim
                  End If
                  Dim EffectAddWaveOff As String = String.Empty
                  Dim EffectAddEffectsOn As String = String.Empty
                  Dim EffectIndent As String = String.Empty
                  ' Any wave, bar or box still open at the previous word is closed at the end of
                  ' this line and reopened at the start of the next. An effect is drawn only
                  ' within a line, from its ON to its OFF.
                  If WordsParsed(Wordsx - 1).Effects.EffectsWavesCode = "" Then
                  Else
                     EffectAddWaveOff &= RtzWavesOFF
                     EffectAddEffectsOn = WordsParsed(Wordsx - 1).Effects.EffectsWavesCode
                  End If
                  If WordsParsed(Wordsx - 1).Effects.EffectsBarHighCode = "" Then
                  Else
                     EffectAddWaveOff &= RtzBarHighOFF
                     EffectAddEffectsOn &= WordsParsed(Wordsx - 1).Effects.EffectsBarHighCode
                  End If
                  If WordsParsed(Wordsx - 1).Effects.EffectsBarLowCode = "" Then
                  Else
                     EffectAddWaveOff &= RtzBarLowOFF
                     EffectAddEffectsOn &= WordsParsed(Wordsx - 1).Effects.EffectsBarLowCode
                  End If
                  If WordsParsed(Wordsx - 1).Effects.EffectsBoxCode = "" Then
                  Else
                     EffectAddWaveOff &= RtzBoxOFF
                     EffectAddEffectsOn &= WordsParsed(Wordsx - 1).Effects.EffectsBoxCode
                  End If

                  ' The indent and the bold, italic and underline states are reissued on the new
                  ' line, because Print starts each line with X at 0.
                  If WordsParsed(Wordsx - 1).Effects.Indent > 0 Then EffectIndent = RtzIndent & WordsParsed(Wordsx - 1).Effects.Indent.ToString & "┤"
                  If WordsParsed(Wordsx - 1).Effects.Bold Then EffectAddEffectsOn &= RtzBoldON
                  If WordsParsed(Wordsx - 1).Effects.Italic Then EffectAddEffectsOn &= RtzItalicON
                  If WordsParsed(Wordsx - 1).Effects.Underline Then EffectAddEffectsOn &= RtzUnderlineON
                  ' The available width is recorded before the XOffset prefix is added, so
                  ' RtzParseFill can spread the unused remainder.
                  LinesPointsPossible(RowLast) = LineWidth - LineLength
                  Lines(RowLast) &= EffectAddWaveOff
                  ' The indent becomes an RtzXOffset prefix, which also makes later tab codes on
                  ' this line measure from the indent.
                  If LineLength > 0 Then Lines(RowLast) = RtzXOffset & LineLength.ToString & "┤" & Lines(RowLast)
                  ' Only the first break switches to LineIndent2. Later lines keep it.
                  Select Case Linex
                     Case 1 : LineLength = CInt(LineIndent2)
                     Case 2
                     Case Else
                  End Select
                  Linex += 1
                  RowLast += 1
                  ReDim Preserve Lines(RowLast)
                  ReDim Preserve LinesWords(RowLast)
                  ReDim Preserve LinesPointsPossible(RowLast)
                  ReDim Preserve LinesPointsActual(RowLast)
                  Lines(RowLast) &= EffectIndent & EffectAddEffectsOn
                  ' The new line's running width starts at the indent in force for the word that
                  ' overflowed.
                  PointsSum = WordsParsed(Wordsx).Effects.Indent
                  ' Justification runs on the line just completed. It sees the finished text,
                  ' including the closing effect codes and offset prefix.
                  If FillFlag Then Lines(RowLast - 1) = RtzParseFill(Lines, LinesPointsPossible, LinesPointsActual, RowLast - 1)
               End If
               Lines(RowLast) &= WordsParsed(Wordsx).Text
               LinesWords(RowLast) += WordsParsed(Wordsx).Words
               LinesPointsActual(RowLast) += WordsParsed(Wordsx).Points
               PointsSum += WordsParsed(Wordsx).Points
            Next Wordsx
            ' The last line of a paragraph is filled only when FillLastLineFlag asks, so
            ' paragraphs can end ragged while the other lines are justified.
            LinesPointsPossible(RowLast) = LineWidth - LineLength
            If FillLastLineFlag Then Lines(RowLast) = RtzParseFill(Lines, LinesPointsPossible, LinesPointsActual, RowLast)
            If LineLength > 0 Then Lines(RowLast) = RtzXOffset & LineLength.ToString & "┤" & Lines(RowLast)
            PrintEffects.Tab = 0
         Next WordPartsRow
         ' Effects still open after the final paragraph are closed on the last line so their OFF
         ' branches draw them.
         If PrintEffects.EffectsWavesCode = String.Empty Then
         Else
            Lines(RowLast) &= RtzWavesOFF
         End If
         If PrintEffects.EffectsBarHighCode = String.Empty Then
         Else
            Lines(RowLast) &= RtzBarHighOFF
         End If
         If PrintEffects.EffectsBarLowCode = String.Empty Then
         Else
            Lines(RowLast) &= RtzBarLowOFF
         End If
         If PrintEffects.EffectsBoxCode = String.Empty Then
         Else
            Lines(RowLast) &= RtzBoxOFF
         End If
      End If
      ' Drops the unused slot 0 so the result is zero-based. Blank input returns Nothing.
      Dim Linesx As String() = Nothing
      If Not (Lines Is Nothing) Then
         ReDim Linesx(CInt(Lines.GetUpperBound(0) - 1))
         For LinesRow As Integer = 1 To Lines.GetUpperBound(0)
            Linesx(LinesRow - 1) = Lines(LinesRow)
         Next LinesRow
      End If
      Return Linesx
   End Function
   ''' <summary>
   ''' Justifies one line by inserting "├RtzXPlus&lt;n&gt;┤" after each gap between words, where n
   ''' sums to the unused width. For example, 4 words and 7 spare units give 3 gaps: two rounds hand
   ''' each gap 1, and the last unit goes to one random gap, for 3, 2, 2 in some order.
   ''' </summary>
   Public Function RtzParseFill(ByVal LineText() As String, ByVal LinePointsPossible() As Single, ByVal LinePointsActual() As Single, ByVal Linex As Integer) As String
      Dim Words() As String = LineText(Linex).Split(New String() {" "}, StringSplitOptions.RemoveEmptyEntries)
      ' The shortfall is rounded to whole units. Zero or negative leaves every gap at 0.
      Dim AdjustPoints As Integer = CInt(LinePointsPossible(Linex) - LinePointsActual(Linex))
      Dim WordPointAdjustments(CInt(Words.GetUpperBound(0) - 1)) As Integer
      Dim WordsUsed(CInt(Words.GetUpperBound(0) - 1)) As Boolean
      Dim UsedCounter As Integer
      ' A line of one word has no gaps, so WordsUsed is empty and nothing is distributed.
      Do While AdjustPoints > 0 AndAlso WordsUsed.Length > 0
         'Adding random (non chosen previously) fill area
         Dim Choice As Integer = RandomGetUsed(0, CInt(Words.GetUpperBound(0) - 1), WordsUsed, -1)
         WordPointAdjustments(Choice) += 1
         UsedCounter += 1
         ' After every gap has been picked once the flags are cleared, so no gap gets a second
         ' unit before all have one.
         If UsedCounter = WordsUsed.Length Then
            ReDim WordsUsed(CInt(Words.GetUpperBound(0) - 1))
            UsedCounter = Nothing
         End If
         AdjustPoints -= 1
      Loop
      'Per word adjustments placed into string
      Dim Ret As String = String.Empty
      ' The split removed the original spaces. Each gap is rebuilt as one space plus its XPlus
      ' code, and nothing follows the last word.
      For WordRow As Integer = 0 To Words.GetUpperBound(0)
         Ret &= Words(WordRow)
         If WordRow < Words.GetUpperBound(0) Then Ret &= " " & RtzXPlus & WordPointAdjustments(WordRow).ToString & "┤"
      Next WordRow
      Return Ret
   End Function
   ''' <summary>
   ''' Gives every line the same absolute starting X. Print adds it to the margin and remembers it
   ''' for RtzReturnX.
   ''' </summary>
   Public Sub RtzLinesX(ByRef Lines() As String, ByVal XOffset As Single)
      If Not (Lines Is Nothing) Then
         For LinesRow As Integer = 0 To Lines.GetUpperBound(0)
            Lines(LinesRow) = RtzX & XOffset.ToString & "┤" & Lines(LinesRow)
         Next LinesRow
      End If
   End Sub
   Public Sub RtzLinesPrefix(ByRef Lines() As String, ByVal Prefix As String)
      If Not (Lines Is Nothing) Then
         For LinesRow As Integer = 0 To Lines.GetUpperBound(0)
            Lines(LinesRow) = Prefix & Lines(LinesRow)
         Next LinesRow
      End If
   End Sub
   ''' <summary>
   ''' Removes every code, keeping only printable characters. For example, "A├\b1┤B" gives "AB".
   ''' Every "├" must have a closing "┤".
   ''' </summary>
   Public Function RtzFormatStrip(ByVal Arg As String) As String
      Dim Ret As String = String.Empty
      Do While Not (Arg = "")
         If Arg.Substring(0, 1) = RtzBeg Then
            Do
               Arg = Arg.Substring(1)
            Loop Until Arg.Substring(0, 1) = "┤"
         Else
            Ret &= Arg.Substring(0, 1)
         End If
         Arg = Arg.Substring(1)
      Loop
      Return Ret
   End Function
   ''' <summary>
   ''' Positions a line for alignment inside WidthMax. The stripped text is measured in PrintFont,
   ''' so PrintFont must already be the font the line prints in. Returns an absolute RtzX code, then
   ''' Codes, then the original markup.
   ''' </summary>
   Public Function RtzJustify(ByVal g As Graphics, ByVal Textalign As HorizontalAlignment, ByVal Arg As String, ByVal XStart As Integer, ByVal WidthMax As Integer, ByVal Codes As String) As String
      Dim ArgWithoutEffects As String = RtzFormatStrip(Arg)
      Dim Offset As Integer = CInt(RtzJustifyOffset(g, Textalign, ArgWithoutEffects, WidthMax))
      Return RtzX & (XStart + Offset).ToString & "┤" & Codes & Arg
   End Function
   ''' <summary>
   ''' Centre, for example: WidthMax 500, gutter 0 and a text width of 120 give 250 - 60 = 190.
   ''' Right alignment gives 380. Left and any other alignment give 0.
   ''' </summary>
   Public Function RtzJustifyOffset(ByVal g As Graphics, ByVal Textalign As HorizontalAlignment, ByVal Arg As String, ByVal WidthMax As Integer) As String
      Dim PrintWidth As Integer = CInt(MeasureTextWidth(g, Arg, PrintFont))
      Dim Offset As Integer
      Select Case Textalign
         Case HorizontalAlignment.Center : Offset = CInt(((WidthMax - PrintGutterLeft) / 2) - (PrintWidth / 2))
         Case HorizontalAlignment.Right : Offset = WidthMax - PrintWidth
         Case HorizontalAlignment.Left : Offset = Nothing
      End Select
      Return CStr(Offset)
   End Function
   '
   Public Function RtzDivider(ByVal Divider As String, ByVal Colorx As ModSettings.EnumSettingsColors, ByVal Xfrom As Single, ByVal Xto As Single) As String
      Dim Ret As String = Divider & Colorx & "~" & Xfrom.ToString & "~" & Xto.ToString & "┤"
      Return Ret
   End Function
   ''' <summary>
   ''' When ColorFlag is False, colour index 13 replaces the requested one, so callers can switch
   ''' colour off without changing their code paths.
   ''' </summary>
   Public Function RtzColorx(ByVal Colorx As ModSettings.EnumSettingsColors, ByVal ColorFlag As Boolean) As String
      Dim Ret As String = ModRtz.RtzColor
      If ColorFlag Then
         Ret &= Colorx
      Else
         Ret &= 13
      End If
      Ret &= "┤"
      Return Ret
   End Function
   Public Function RtzBackcolorx(ByVal Colorx As ModSettings.EnumSettingsColors, ByVal ColorFlag As Boolean) As String
      Dim Ret As String = RtzBackcolor
      If ColorFlag Then
         Ret &= Colorx
      Else
         Ret &= 13
      End If
      Ret &= "┤"
      Return Ret
   End Function
   '
   Public Function RtzColorGet(ByVal Colorx As Integer, ByVal ColorFlag As Boolean) As String
      Dim Ret As String = String.Empty
      If ColorFlag Then
         Ret = Colorx.ToString
      Else
         Ret = CStr(13)
      End If
      Return Ret
   End Function
   Public Function RtzFontx(ByVal Fontx As ModSettings.EnumSettingsFonts, ByVal Fontsize As Single, Optional ByVal BoldFlag As Integer = 0, Optional ByVal ItalicFlag As Integer = 0, Optional ByVal UnderlineFlag As Integer = 0) As String
      If Fontsize > 0 Then PrintFont = ModCommon.FontSet(ModSettings.SettingsFonts(0, Fontx).Font.Name, Fontsize, Math.Abs(BoldFlag) <> 0, Math.Abs(ItalicFlag) <> 0, Math.Abs(UnderlineFlag) <> 0)
      Return RtzFont & RtfF & Fontx & RtfFs & CInt(Fontsize * 2).ToString & RtfB & Math.Abs(BoldFlag).ToString & RtfI & Math.Abs(ItalicFlag).ToString & RtfUl & Math.Abs(UnderlineFlag).ToString & "┤"
   End Function
   ''' <summary>
   ''' The single-string form wraps the array form.
   ''' </summary>
   Public Function RtzStrip(ByVal Arg As String) As String
      Dim Ret() As String = RtzStrip(New String() {Arg})
      Return Ret(0)
   End Function
   Public Function RtzStrip(ByVal Args() As String) As String()
      Dim Ret(Args.GetUpperBound(0)) As String
      For Arg As Integer = 0 To Args.Length - 1
         ' Each element's codes are removed by BracketsDelete using "├" and "┤" as the delimiters.
         Ret(Arg) = ModCommon.BracketsDelete("├┤", Args(Arg), "", 0, -1, False)
      Next Arg
      Return Ret
   End Function
   ''' <summary>
   ''' Removes font codes (an unclosed one is cut to the end) and the six bold, italic and underline
   ''' toggles, and turns tabs into spaces. Other codes pass through unchanged.
   ''' </summary>
   Public Function RtzToPlain(ByVal Arg As String) As String
      Arg = Arg.Replace(vbTab, " ")
      Dim Pos As Integer = Arg.IndexOf(RtzFont)
      Do While Pos >= 0
         Dim Pos2 As Integer = Arg.IndexOf("┤", Pos)
         If Pos2 = -1 Then Pos2 = Arg.Length - 1
         Arg = Arg.Substring(0, Pos) & Arg.Substring(Pos2 + 1)
         Pos = Arg.IndexOf(RtzFont)
      Loop
      Arg = Arg.Replace(RtzBoldON, "")
      Arg = Arg.Replace(RtzItalicON, "")
      Arg = Arg.Replace(RtzUnderlineON, "")
      Arg = Arg.Replace(RtzBoldOFF, "")
      Arg = Arg.Replace(RtzItalicOFF, "")
      Arg = Arg.Replace(RtzUnderlineOFF, "")
      Return Arg
   End Function
   ''' <summary>
   ''' Indent and tab codes become tab characters. Every such code must be closed by "┤".
   ''' </summary>
   Public Function RtzToRtf(ByVal Arg As String) As String
      Dim Pos As Integer
      Do
         Pos = Arg.IndexOf(RtzIndent)
         If Pos >= 0 Then
            Dim Pos2 As Integer = Arg.IndexOf("┤", Pos)
            Arg = Arg.Substring(0, Pos) & vbTab & Arg.Substring(Pos2 + 1)
         Else
            Exit Do
         End If
      Loop
      Do
         Pos = Arg.IndexOf(RtzTab)
         If Pos >= 0 Then
            Dim Pos2 As Integer = Arg.IndexOf("┤", Pos)
            Arg = Arg.Substring(0, Pos) & vbTab & Arg.Substring(Pos2 + 1)
         Else
            Exit Do
         End If
      Loop
      Arg = Arg.Replace(RtzFont, "")
      Arg = Arg.Replace("├\", "\")
      Arg = Arg.Replace("├", "\")
      Arg = Arg.Replace("┤", " ")
      Arg = Arg.Replace(RtzTerminate, "")
      ' Each line feed becomes an RTF paragraph mark.
      Arg = Arg.Replace(vbLf, RtfPar)
      Return Arg
   End Function
   ''' <summary>
   ''' Maps only the bold, italic and underline toggles to HTML tags. Tabs become spaces and the
   ''' "├Font" prefix is removed. An empty string is returned unchanged.
   ''' </summary>
   Public Function RtzToHtml(ByVal Arg As String) As String
      If Arg = "" Then
      Else
         Arg = Arg.Replace(vbTab, " ")
         Arg = Arg.Replace(RtzFont, "")
         Arg = Arg.Replace(RtzBoldON, "<b>")
         Arg = Arg.Replace(RtzItalicON, "<i>")
         Arg = Arg.Replace(RtzUnderlineON, "<u>")
         Arg = Arg.Replace(RtzBoldOFF, "</b>")
         Arg = Arg.Replace(RtzItalicOFF, "</i>")
         Arg = Arg.Replace(RtzUnderlineOFF, "</u>")
      End If
      Return Arg
   End Function
   ''' <summary>
   ''' Inverse of RtzToHtml for the six lowercase tags only. Other tags, and uppercase forms, are
   ''' left as they are.
   ''' </summary>
   Public Function RtzFromHtml(ByVal Arg As String) As String
      If Arg = "" Then
      Else
         Arg = Arg.Replace("<b>", RtzBoldON)
         Arg = Arg.Replace("<i>", RtzItalicON)
         Arg = Arg.Replace("<u>", RtzUnderlineON)
         Arg = Arg.Replace("</b>", RtzBoldOFF)
         Arg = Arg.Replace("</i>", RtzItalicOFF)
         Arg = Arg.Replace("</u>", RtzUnderlineOFF)
      End If
      Return Arg
   End Function
   '
   Public Function RtzFormatted(ByVal Rtx As RichTextBox, ByVal SelStart As Integer, ByVal SelLength As Integer, ByVal CommentaryFlag As Boolean) As String
      '*************************************************************
      '***Takes text with visual formatting and adds formatting code
      Dim Bold As Boolean
      Dim Italic As Boolean
      Dim Underline As Boolean
      Dim CellStartx As Boolean
      ' Rebuilds the selected range one character at a time, emitting a toggle code whenever bold,
      ' italic or underline differs from the state last emitted. The control's selection is
      ' changed while scanning and set back to SelStart/SelLength before returning.
      Rtx.SelectionStart = SelStart
      Rtx.SelectionLength = SelLength
      Dim Text As String = Rtx.SelectedText
      Dim Ret As String = String.Empty
      For CharPosx As Integer = SelStart To SelStart + SelLength - 1
         Rtx.SelectionStart = CharPosx
         Rtx.SelectionLength = 1
         'Leading spaces are skipped until the first other character
         If Rtx.SelectedText <> " " Then CellStartx = True
         If CellStartx Then
            '*******************************************************
            '****does selection formatting match current formatting
            If Rtx.SelectionFont Is Nothing Then
            Else
               ' Each helper call updates its local state by reference. A run of same-styled
               ' characters emits codes only at its first character.
               Dim boldanswer As String = RtzFormattedBoolCode(Rtx.SelectionFont.Bold, Bold, RtzBoldON, RtzBoldOFF)
               Ret &= boldanswer
               Dim italicanswer As String = RtzFormattedBoolCode(Rtx.SelectionFont.Italic, Italic, RtzItalicON, RtzItalicOFF)
               Ret &= italicanswer
               Dim underlineanswer As String = RtzFormattedBoolCode(Rtx.SelectionFont.Underline, Underline, RtzUnderlineON, RtzUnderlineOFF)
               Ret &= underlineanswer
            End If
            Ret &= Rtx.SelectedText
         End If
      Next CharPosx
      ' Passing False closes every style still on, so the returned markup never leaves a toggle
      ' open.
      Dim boldanswer1 As String = RtzFormattedBoolCode(False, Bold, RtzBoldON, RtzBoldOFF)
      Ret += boldanswer1
      Dim italicanswer1 As String = RtzFormattedBoolCode(False, Italic, RtzItalicON, RtzItalicOFF)
      Ret += italicanswer1
      Dim underlineanswer1 As String = RtzFormattedBoolCode(False, Underline, RtzUnderlineON, RtzUnderlineOFF)
      Ret += underlineanswer1
      Rtx.SelectionStart = SelStart
      Rtx.SelectionLength = SelLength
      '
      Return Ret
   End Function
   ''' <summary>
   ''' Returns the ON or OFF code only when RtxValue differs from HoldValue, and records the new
   ''' state in HoldValue. Equal values return an empty string.
   ''' </summary>
   Private Function RtzFormattedBoolCode(ByVal RtxValue As Boolean, ByRef HoldValue As Boolean, ByVal RtzOn As String, ByVal RtzOff As String) As String
      Dim BoldCode As String = String.Empty
      If RtxValue = HoldValue Then
         '
      Else
         HoldValue = RtxValue
         If HoldValue Then
            BoldCode = RtzOn
         Else
            BoldCode = RtzOff
         End If
      End If
      Return BoldCode
      '
   End Function
   '
   '******************************************************************
   '******************************************************************
   Public Function RtfToRtz(ByVal RtxTemp As System.Windows.Forms.RichTextBox, ByVal AllFlag As Boolean) As String
      ' Loads either the whole RTF or only the selection into a temporary control, then checks
      ' styles word by word. ON codes go in front of the word that starts a style, and OFF codes
      ' after the word that ended it.
      Dim Temp As New RichTextBox
      If AllFlag Then
         Temp.Rtf = RtxTemp.Rtf
      Else
         Temp.Rtf = RtxTemp.SelectedRtf
      End If
      Temp.SelectionStart = 0
      Temp.SelectionLength = Temp.Text.Length
      Dim Reply As String = String.Empty
      Dim CharBoldLast As Integer
      Dim CharItalicLast As Integer
      Dim CharUnderlineLast As Integer
      If Temp.Text.Trim = "" Then
      Else
         Dim WordsPos() As ModCommon.StructParse = ModSt.ParseText(Temp.Text, False, 0, False, "")
         For WordsPosRow As Integer = 1 To WordsPos.GetUpperBound(0)
            Dim Linex As Integer = WordsPos(WordsPosRow).Posi
            Temp.SelectionStart = Linex
            Temp.SelectionLength = WordsPos(WordsPosRow).Word.Length
            ' A word with mixed styles has no single SelectionFont, so the check falls back to its
            ' first character.
            If Temp.SelectionFont Is Nothing Then Temp.SelectionLength = 1
            '
            If CInt(Temp.SelectionFont.Bold) <> CharBoldLast Then
               If Temp.SelectionFont.Bold Then
                  WordsPos(WordsPosRow).Bef &= RtzBoldON
               Else
                  ' The OFF code is put before the previous word's trailing text, so it closes
                  ' right after the word.
                  WordsPos(WordsPosRow - 1).Aft = RtzBoldOFF & WordsPos(WordsPosRow - 1).Aft
               End If
               CharBoldLast = CInt(Temp.SelectionFont.Bold)
            End If
            If CInt(Temp.SelectionFont.Italic) <> CharItalicLast Then
               If Temp.SelectionFont.Italic Then
                  WordsPos(WordsPosRow).Bef &= RtzItalicON
               Else
                  WordsPos(WordsPosRow - 1).Aft = RtzItalicOFF & WordsPos(WordsPosRow - 1).Aft
               End If
               CharItalicLast = CInt(Temp.SelectionFont.Italic)
            End If
            If CInt(Temp.SelectionFont.Underline) <> CharUnderlineLast Then
               If Temp.SelectionFont.Underline Then
                  WordsPos(WordsPosRow).Bef &= RtzUnderlineON
               Else
                  WordsPos(WordsPosRow - 1).Aft = RtzUnderlineOFF & WordsPos(WordsPosRow - 1).Aft
               End If
               CharUnderlineLast = CInt(Temp.SelectionFont.Underline)
            End If
            '
         Next WordsPosRow
         ' Closes any style still on after the last word.
         If CharBoldLast = 0 Then
         Else
            WordsPos(WordsPos.GetUpperBound(0)).Aft = RtzBoldOFF & WordsPos(WordsPos.GetUpperBound(0)).Aft
         End If
         If CharItalicLast = 0 Then
         Else
            WordsPos(WordsPos.GetUpperBound(0)).Aft = RtzItalicOFF & WordsPos(WordsPos.GetUpperBound(0)).Aft
         End If
         If CharUnderlineLast = 0 Then
         Else
            WordsPos(WordsPos.GetUpperBound(0)).Aft = RtzUnderlineOFF & WordsPos(WordsPos.GetUpperBound(0)).Aft
         End If
         For WordsPosRow As Integer = 1 To WordsPos.GetUpperBound(0)
            Reply = Reply & WordsPos(WordsPosRow).Bef & WordsPos(WordsPosRow).Word & WordsPos(WordsPosRow).Aft
         Next WordsPosRow
      End If
      Temp.Dispose()
      Return Reply
   End Function
   ''' <summary>
   ''' Returns RTF paragraph settings "\fi&lt;hanging&gt;\li&lt;indent&gt;" followed by tab stops.
   ''' The per-layout stops, already scaled by Fontsize, are multiplied by Fontsize again when
   ''' emitted. Concordance and Commentary leave Indent and Hangingindent as the caller passed them.
   ''' </summary>
   Public Function RtfTabTable(ByVal TabTable As EnumTabTable, ByVal Fontsize As Single, Optional ByRef Hangingindent As Long = 0, Optional ByRef Indent As Long = 0) As String
      Dim CondenseFloat = (Fontsize * 0.75)
      Dim CellTabs() As Integer = Nothing
      Select Case TabTable
         Case EnumTabTable.StudyText
            ' For example, StudyText at 10 pt outside breakdown mode gives stops {20, 40}, emitted
            ' as "\fi0\li0\tx200\tx400 ".
            If ModSt.ForceBreakdownMode Then CellTabs = {CInt(Fontsize * 4), CInt(Fontsize * 8)} Else CellTabs = {CInt(Fontsize * 2), CInt(Fontsize * 4)}
            Indent = 0
            Hangingindent = 0
         Case EnumTabTable.Concordance
            Dim TabsConcordance() As Integer = Nothing
            If ModSt.ForceBreakdownMode Then TabsConcordance = {CInt(Fontsize * 25), CInt(Fontsize * 7), CInt(Fontsize * 30)} Else TabsConcordance = {CInt(Fontsize * 25), CInt(Fontsize * 30)}
            CellTabs = TabsConcordance
         Case EnumTabTable.Commentary
            Dim TabCommentary As Integer = CInt(Fontsize * 3)
            CellTabs = {TabCommentary, TabCommentary, TabCommentary, TabCommentary, TabCommentary, TabCommentary, TabCommentary, TabCommentary, TabCommentary}
         Case EnumTabTable.Ref
            Dim TabsSet() As Integer = Nothing
            Select Case ModInfo.Orgcodex
               Case EnumOrgcodex.Thor, EnumOrgcodex.Lordevan : TabsSet = {CInt(Fontsize * 2), CInt(Fontsize * 10)}
               Case Else
                  If ModSt.MemoryVersesFound Then TabsSet = {CInt(Fontsize * 1.75), CInt(Fontsize * 10)} Else TabsSet = {1, CInt(Fontsize * 10)}
            End Select
            ' The hanging indent equals the indent, negated, so the first line starts at the
            ' margin and wrapped lines align under the last tab. For example, at 12 pt with memory
            ' verses present, {21, 120} gives "\fi-1200\li1200\tx252\tx1440 ".
            Indent = CLng(TabsSet(TabsSet.GetUpperBound(0)) * 10)
            Hangingindent = Indent * -1
            CellTabs = TabsSet
         Case EnumTabTable.RefWithCodes
            Dim TabsSet() As Integer = {CInt(Fontsize * 0.1), CInt(Fontsize * 8), CInt(Fontsize * 11)}
            Indent = CLng(TabsSet(TabsSet.GetUpperBound(0)) * 15)
            Hangingindent = Indent * -1
            CellTabs = TabsSet
      End Select
      Dim RtfTabs As String = "\fi" & Hangingindent.ToString & "\li" & Indent.ToString
      For TabsRow As Integer = 0 To CellTabs.GetUpperBound(0)
         RtfTabs &= "\tx" & (CellTabs(TabsRow) * Fontsize).ToString
      Next TabsRow
      Return RtfTabs & " "
   End Function
   ''' <summary>
   ''' Builds the RTF font table with one entry per EnumSettingsFonts value, numbered by that value
   ''' so "\f&lt;n&gt;" in converted font codes points to the matching font. With DefaultFlag every
   ''' entry uses Arial.
   ''' </summary>
   Public Function RtfFontTable(ByVal DefaultFlag As Boolean) As String
      Dim FontTblVal As String = "{\fonttbl"
      For Each Font As ModSettings.EnumSettingsFonts In [Enum].GetValues(GetType(ModSettings.EnumSettingsFonts))
         FontTblVal &= "{\f" & CStr(Font)
         Select Case Font
            ' The three script and translation fonts are declared with the symbol character set
            ' (fcharset2). All others use ANSI (fcharset0).
            Case ModSettings.EnumSettingsFonts.Fontx10ScriptText, ModSettings.EnumSettingsFonts.Fontx11TranslationHebrew, ModSettings.EnumSettingsFonts.Fontx12TranslationGreek
               FontTblVal &= "\fnil\fcharset2 "
            Case Else
               FontTblVal &= "\fnil\fcharset0 "
         End Select
         If DefaultFlag Then
            FontTblVal &= "Arial;}"
         Else
            FontTblVal &= ModSettings.SettingsFonts(0, Font).Font.Name & ";}"
         End If
      Next Font
      Return FontTblVal & "}"
   End Function
   ''' <summary>
   ''' Builds the RTF colour table in enum order. The first entry is a real colour, so
   ''' "\cf&lt;n&gt;" from RtzToRtf matches SettingsColors index n when the enum values run 0, 1, 2…
   ''' without gaps.
   ''' </summary>
   Public Function RtfColorTable() As String
      Dim ColorTblVal As String = "{\colortbl"
      For Each Color As ModSettings.EnumSettingsColors In [Enum].GetValues(GetType(ModSettings.EnumSettingsColors))
         ColorTblVal &= "\red" & ModSettings.SettingsColors(0, Color).Color.R.ToString
         ColorTblVal &= "\green" & ModSettings.SettingsColors(0, Color).Color.G.ToString
         ColorTblVal &= "\blue" & ModSettings.SettingsColors(0, Color).Color.B.ToString & ";"
      Next Color
      Return ColorTblVal & "}"
   End Function
   '
   Public Function MarkupSchemeCode(ByVal MarkupScheme As EnumMarkupScheme, ByVal HiliteType As EnumHiliteType) As String
      '
      Dim Ret As String = String.Empty
      ' In the RTF scheme only the ON types return anything, and only the bare control word with
      ' no value or delimiter. The OFF types return an empty string there.
      Select Case MarkupScheme
         Case EnumMarkupScheme.Rtf
            Select Case HiliteType
               Case ModRtz.EnumHiliteType.BoldOn : Ret = ModRtz.RtfB
               Case ModRtz.EnumHiliteType.ItalicOn : Ret = ModRtz.RtfI
               Case ModRtz.EnumHiliteType.UnderlineOn : Ret = ModRtz.RtfUl
            End Select
         Case EnumMarkupScheme.Rtz
            Select Case HiliteType
               Case ModRtz.EnumHiliteType.BoldOn : Ret = ModRtz.RtzBoldON
               Case ModRtz.EnumHiliteType.BoldOff : Ret = ModRtz.RtzBoldOFF
               Case ModRtz.EnumHiliteType.ItalicOn : Ret = ModRtz.RtzItalicON
               Case ModRtz.EnumHiliteType.ItalicOff : Ret = ModRtz.RtzItalicOFF
               Case ModRtz.EnumHiliteType.UnderlineOn : Ret = ModRtz.RtzUnderlineON
               Case ModRtz.EnumHiliteType.UnderlineOff : Ret = ModRtz.RtzUnderlineOFF
            End Select
         Case EnumMarkupScheme.Html
            Select Case HiliteType
               Case ModRtz.EnumHiliteType.BoldOn : Ret = "<b>"
               Case ModRtz.EnumHiliteType.BoldOff : Ret = "</b>"
               Case ModRtz.EnumHiliteType.ItalicOn : Ret = "<i>"
               Case ModRtz.EnumHiliteType.ItalicOff : Ret = "</i>"
               Case ModRtz.EnumHiliteType.UnderlineOn : Ret = "<u>"
               Case ModRtz.EnumHiliteType.UnderlineOff : Ret = "</u>"
            End Select
      End Select
      Return Ret
   End Function
   ''' <summary>
   ''' Builders whose field order must match the parsing in PrintFormat. For example,
   ''' RtzBarHighONx(style 4, colour 3, True) gives "├BarHighON4∞3∞True┤".
   ''' </summary>
   Public Function RtzBarHugONx(ByVal BarStyle As EnumBarStyle, ByVal Colorx As ModSettings.EnumSettingsColors) As String
      Dim Ret As String = ModRtz.RtzBarHugON & BarStyle & "∞" & Colorx & "∞" & "┤"
      Return Ret
   End Function
   Public Function RtzBarHighONx(ByVal BarStyle As EnumBarStyle, ByVal Colorx As ModSettings.EnumSettingsColors, ByVal Fitb As Boolean) As String
      Dim Ret As String = ModRtz.RtzBarHighON & BarStyle & "∞" & Colorx & "∞" & Fitb & "┤"
      Return Ret
   End Function
   Public Function RtzBarLowONx(ByVal BarStyle As EnumBarStyle, ByVal Colorx As ModSettings.EnumSettingsColors) As String
      Dim Ret As String = ModRtz.RtzBarLowON & BarStyle & "∞" & Colorx & "┤"
      Return Ret
   End Function
   Public Function RtzBoxONx(ByVal BoxStyle As EnumBoxStyle, ByVal BorderColorx As ModSettings.EnumSettingsColors, ByVal BackColorx As ModSettings.EnumSettingsColors, ByVal ForeColorx As ModSettings.EnumSettingsColors, ByVal Fitb As Boolean) As String
      '***render boxed
      Dim Ret As String = String.Empty
      ' A None style returns an empty string, so no box is opened and no BoxOFF drawing happens.
      If BoxStyle = EnumBoxStyle.None Then Return Ret
      Ret = ModRtz.RtzBoxON & BoxStyle & "∞" & BorderColorx & "∞" & BackColorx & "∞" & ForeColorx & "∞" & Fitb & "┤"
      Return Ret
   End Function
   ''' <summary>
   ''' Keywords 0 to 4 map to Used0 to Used4. Any other number returns the enum's default value.
   ''' Without ColorFlag the result is always Black.
   ''' </summary>
   Public Function RtzKeywordColorx(ByVal Keyword As Integer, ByVal ColorFlag As Boolean) As ModSettings.EnumSettingsColors
      Dim Colorx As ModSettings.EnumSettingsColors
      If ColorFlag Then
         Select Case Keyword
            Case 0 : Colorx = ModSettings.EnumSettingsColors.Used0
            Case 1 : Colorx = ModSettings.EnumSettingsColors.Used1
            Case 2 : Colorx = ModSettings.EnumSettingsColors.Used2
            Case 3 : Colorx = ModSettings.EnumSettingsColors.Used3
            Case 4 : Colorx = ModSettings.EnumSettingsColors.Used4
         End Select
      Else
         Colorx = ModSettings.EnumSettingsColors.Black
      End If
      Return Colorx
   End Function
   '
   '******************************************************************
   Public Structure StructCluster
      ''' <summary>
      ''' One horizontal row of cells drawn at Y. A zero TotalHeightHeading or TotalHeightBody is
      ''' computed by ClusterDraw and kept in the ByRef cluster, so a later draw reuses it.
      ''' </summary>
      Dim Y As Single
      Dim TotalHeightHeading As Integer
      Dim TotalHeightBody As Integer
      Dim HeightFactor As Single
      Dim FontHeading As Font
      Dim FontBody As Font
      Dim Padding As Single
      Dim Cells As List(Of StructCell)
      Dim VertMaxLines As Integer
      Dim TotalHeight As Single
   End Structure
   ''' <summary>
   ''' One column of a cluster. A non-null Font overrides the cluster's body font. SplitLineHorz
   ''' draws dotted dividers between the tab pieces, and SplitLineVert draws them between stacked
   ''' lines.
   ''' </summary>
   Public Structure StructCell
      Dim Font As Font
      Dim X As Single
      Dim Width As Single
      Dim BorderWidth As Single
      Dim Align As ModCommon.EnumAlign
      Dim SplitLineHorz As Boolean
      Dim SplitLineVert As Boolean
      Dim Heading As StructCellSection
      Dim Body As StructCellSection
   End Structure
   ''' <summary>
   ''' Colours and modes for the heading or body. Inverse swaps fore and back colours, LightGray
   ''' overrides the text colour, and RotateCounter draws the text turned 270 degrees.
   ''' </summary>
   Public Structure StructCellSection
      Dim Text As String
      Dim Inverse As Boolean
      Dim LightGray As Boolean
      Dim RotateCounter As Boolean
      Dim Backcolor As Color
      Dim Forecolor As Color
   End Structure
   ''' <summary>
   ''' Creates the cell list so cells can be added right away.
   ''' </summary>
   Public Function ClusterInit() As StructCluster
      Dim ClusterTemp As New StructCluster
      ClusterTemp.Cells = New List(Of StructCell)
      Return ClusterTemp
   End Function
   ''' <summary>
   ''' Defaults to black text on white, centred. White backgrounds are not filled when drawn.
   ''' </summary>
   Public Function CellInit() As StructCell
      Dim CellTemp As New StructCell
      CellTemp.Heading.Backcolor = Color.White
      CellTemp.Heading.Forecolor = Color.Black
      CellTemp.Body.Backcolor = Color.White
      CellTemp.Body.Forecolor = Color.Black
      CellTemp.Align = ModCommon.EnumAlign.Center
      Return CellTemp
   End Function
   '
   Public Function ClusterDraw(ByVal g As Graphics, ByRef Cluster As StructCluster) As Single
      '
      Cluster.VertMaxLines = 0
      ' The body height is set by the cell with the most stacked lines. For example, "a\nb\nc"
      ' counts as 3 lines.
      For Each CellRow As StructCell In Cluster.Cells
         Dim Lines As Integer = ModCommon.IndexOfCount(CellRow.Body.Text, CellBreakVert) + 1
         If Lines > Cluster.VertMaxLines Then Cluster.VertMaxLines = Lines
      Next CellRow
      Dim PresentHeading As Boolean
      Dim PresentBody As Boolean
      For Each CellPresence As StructCell In Cluster.Cells
         If CellPresence.Heading.Text <> "" Then PresentHeading = True
         If CellPresence.Body.Text <> "" Then PresentBody = True
      Next CellPresence
      ' HeightFactor scales the line height and is used only when positive. Otherwise each line is
      ' one "X" height.
      Dim Uplift As Single = 1
      If Cluster.HeightFactor > 0 Then Uplift = Cluster.HeightFactor
      ' Heading and body heights are computed only when still zero and only if some cell has that
      ' section. A missing section adds no height.
      If Cluster.TotalHeightHeading = Nothing And PresentHeading Then Cluster.TotalHeightHeading = CInt(ModCommon.MeasureTextHeight(g, "X", Cluster.FontHeading) * Uplift)
      If Cluster.TotalHeightBody = Nothing And PresentBody Then Cluster.TotalHeightBody = CInt(ModCommon.MeasureTextHeight(g, "X", Cluster.FontBody) * Uplift * Cluster.VertMaxLines)
      Cluster.TotalHeight = Cluster.TotalHeightHeading + Cluster.TotalHeightBody
      '
      Dim Pen As New Pen(Color.Black, Cluster.Cells(0).BorderWidth)
      ' Pen widths come from the first cell, so Cells must hold at least one entry.
      Dim PenDot As New Pen(Color.Black, Cluster.Cells(0).BorderWidth)
      PenDot.DashStyle = DashStyle.Dot
      For Each Cellx As StructCell In Cluster.Cells
         If Cellx.BorderWidth > 0 Then
            Dim RectOuter As New Rectangle(CInt(Cellx.X), CInt(Cluster.Y), CInt(Cellx.Width), CInt(Cluster.TotalHeight))
            g.DrawRectangle(Pen, RectOuter)
         End If
         '
         If Cellx.SplitLineHorz Then
            ' Tabs split the body into equal fragments. For example, 2 tabs in a 90-wide cell draw
            ' dotted lines at X+30 and X+60 across the full cluster height.
            Dim Pieces As Integer = IndexOfCount(Cellx.Body.Text, vbTab)
            If Pieces > 0 Then
               Dim FragWid As Single = Cellx.Width / (Pieces + 1)
               Dim PosLast As Single = Cellx.X
               For Pieces1 As Integer = 1 To Pieces
                  Dim FragLine As Integer = CInt(PosLast + FragWid)
                  g.DrawLine(PenDot, CSng(FragLine), Cluster.Y, CSng(FragLine), CSng(Cluster.Y + Cluster.TotalHeight - PenDot.Width))
                  PosLast += FragWid
               Next
            End If
         End If
         ' Contents are drawn after the outer border and dividers. ClusterDrawCell then draws the
         ' border again so fills do not cover it.
         ClusterDrawCell(g, Cluster, Cellx)
      Next Cellx
      '
      Return Cluster.TotalHeight
      '
   End Function
   ''' <summary>
   ''' Stacks the heading above the body inside one cell. The body's per-line height is
   ''' TotalHeightBody divided by the cluster's maximum line count, so cells with fewer lines keep
   ''' the same row spacing.
   ''' </summary>
   Private Sub ClusterDrawCell(ByVal g As Graphics, ByVal Cluster As StructCluster, ByVal Cell As StructCell)
      Dim Ycellx As Single = Cluster.Y
      If Cell.Heading.Text = "" Then
      Else
         ClusterDrawCellSection(g, Cluster.FontHeading, Ycellx, Cluster.TotalHeightHeading, Cluster.Padding, Cell, Cell.Heading)
         Ycellx += Cluster.TotalHeightHeading
      End If
      If Cell.Body.Text = "" Then
      Else
         Dim Fontx As Font = Cluster.FontBody
         If Not (Cell.Font Is Nothing) Then Fontx = Cell.Font
         ClusterDrawCellSection(g, Fontx, Ycellx, CSng(Cluster.TotalHeightBody / Cluster.VertMaxLines), Cluster.Padding, Cell, Cell.Body)
         Ycellx += Cluster.TotalHeightBody
      End If
      If Cell.BorderWidth > 0 Then
         Dim RectOuter As New Rectangle(CInt(Cell.X), CInt(Cluster.Y), CInt(Cell.Width), CInt(Cluster.TotalHeight))
         g.DrawRectangle(New Pen(Color.Black, Cell.BorderWidth), RectOuter)
      End If
   End Sub
   Private Sub ClusterDrawCellSection(ByVal g As Graphics, ByVal SectionFont As Font, ByVal Y As Single, ByVal Height As Single, ByVal CellPadding As Single, ByVal Cell As StructCell, ByVal Section As StructCellSection)
      '
      Dim Format As New StringFormat
      ' Rotated text is anchored at the near corner. Otherwise Near alignment is used only when
      ' asked, and every other choice centres the text both ways.
      If Section.RotateCounter Then
         Format.Alignment = StringAlignment.Near
         Format.LineAlignment = StringAlignment.Near
      Else
         Select Case Cell.Align
            Case ModCommon.EnumAlign.Near
               Format.LineAlignment = StringAlignment.Near
               Format.Alignment = StringAlignment.Near
            Case Else : Format.LineAlignment = StringAlignment.Center
               Format.Alignment = StringAlignment.Center
         End Select
      End If
      Dim PenDot As New Pen(Color.Black, 1)
      PenDot.DashStyle = DashStyle.Dot
      ' Each line of the section is split again on tabs into equal-width pieces, so a cell can
      ' show a small grid.
      Dim Lines() As String = Section.Text.Split(CChar(CellBreakVert))
      For LineRow As Integer = 0 To Lines.Length - 1
         Dim Pieces() As String = Lines(LineRow).Split(CChar(CellBreakHorz))
         Dim Xx As Single = Cell.X
         Dim Width As Single = Cell.Width / Pieces.Length
         For Each Part As String In Pieces
            Dim Rectx As New Rectangle(CInt(Xx), CInt(Y), CInt(Width), CInt(Height))
            Dim Foreback As Color = Section.Forecolor
            Dim Backcolor As Color = Section.Backcolor
            If Section.Inverse Then
               Dim BackcolorSave As Color = Foreback
               Foreback = Backcolor
               Backcolor = BackcolorSave
            End If
            If Section.LightGray Then Foreback = Color.LightGray
            ' White is treated as "no fill", so the background behind white cells shows through.
            If Backcolor <> Color.White Then g.FillRectangle(New SolidBrush(Backcolor), Rectx)
            ' For rotated text the fitted font uses height and width swapped. The origin moves to
            ' the piece's left edge and the drawing turns 270 degrees, so the text reads from
            ' bottom to top. The graphics state is saved and restored so the rotation does not
            ' affect later drawing.
            If Section.RotateCounter Then
               Dim FontsizeAdjusted As Single = ModCommon.FontsizeGetAdjusted(g, SectionFont, Height, Width, CellPadding, Part)
               Dim Fontx As New Font(SectionFont.Name, FontsizeAdjusted, SectionFont.Style)
               Dim SizePart As SizeF = g.MeasureString(CStr(Height), Fontx)
               '
               Dim Bottom As Single = CSng(Xx + SizePart.Height * 0.2)
               Dim Right As Single = Y
               Dim StatePoint As Drawing2D.GraphicsState = g.Save()
               g.TranslateTransform(Bottom, Right)
               g.RotateTransform(270)
               Dim LocX As New Point(CInt(-Height), CInt(Width / 2 - SizePart.Width / 2))
               g.DrawString(Part, Fontx, New SolidBrush(Foreback), LocX, Format)
               g.Restore(StatePoint)
               '
            Else
               ' The font size is fitted to the piece's width and height with padding before
               ' drawing inside the piece rectangle.
               Dim FontsizeAdjusted As Single = ModCommon.FontsizeGetAdjusted(g, SectionFont, Width, Height, CellPadding, Part)
               Dim Fontx As New Font(SectionFont.FontFamily, FontsizeAdjusted, SectionFont.Style)
               Dim SizePart As SizeF = g.MeasureString(Part, Fontx)
               Dim Rectc As New RectangleF(Xx, Y, Width, Height)
               '
               g.DrawString(Part, Fontx, New SolidBrush(Foreback), Rectc, Format)
            End If
            Xx += Width
         Next Part
         Y += Height
         ' Dotted separators go only between lines and only when the cell has a border.
         If Cell.SplitLineVert And Cell.BorderWidth > 0 And LineRow < Lines.Length - 1 Then
            g.DrawLine(PenDot, Cell.X, Y, Cell.X + Cell.Width, Y)
         End If
      Next LineRow
   End Sub
End Module
