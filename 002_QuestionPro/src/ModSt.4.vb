' Converts between reference text and verse indexes, and draws the dot images used to mark memory
' verses. RefGet finds each bracketed group in a string and hands its inner text to RefGetParse,
' which resolves whole chapters, single verses, comma lists and hyphen ranges through
' ChapterChapterx and RefRefx. RefRefx in turn relies on RefParse to read a book, chapter and
' verse. RefxFormat and RefxFormatProcess go the other way, turning indexes back into text. Every
' lookup reads the shared TextData arrays (Books, Chapters, Verses, Sections, Memorys), which must
' already be loaded, and a Refx of 0 stands for "no verse" throughout.
Partial Module ModSt

   ''' <summary>
   ''' Draws one marker: a dot, ring, square or bracket piece chosen by MemoryType, with Nbr centred
   ''' inside it. When g is Nothing, drawing goes into a new bitmap, which is returned and owned by
   ''' the caller. When the caller passes a Graphics, everything is drawn on that surface at Pt, and
   ''' the returned bitmap stays blank.
   ''' </summary>
   Public Function MemoryDotDrawImage(g As Graphics, Pt As Point, Size As Integer, Padding As Integer,
   MemoryType As EnumRangeFilter, Nbr As String, InColor As Color) As Image

      ' Starting font size is 40% of the dot size, for example 12 for a Size of 30. It is lowered
      ' in 0.5 steps later until the number fits.
      Dim FontPercent As Single = Size * 0.4
      Dim DotColor As Color = Color.Black '--- FYI: This color is widely changed below!
      Dim w As Integer = Size '-- width and height of the ellipse to be drawn
      Dim h As Integer = Size

      ' A Consec dot is an ellipse twice as wide as it is high; a Size of 20 gives a 40 by 20
      ' shape.
      If MemoryType = EnumRangeFilter.Consec Then w = Size * 2
      Dim NbrForm As New StringFormat(StringFormatFlags.NoWrap)
      NbrForm.LineAlignment = StringAlignment.Center
      NbrForm.Alignment = StringAlignment.Center

      ' Padding is added on both sides, so a Size of 20 with a Padding of 3 gives a 26 by 20
      ' bitmap.
      Dim memoryCellImage As New Bitmap(Padding + w + Padding, h) '-- total width of start-cell-continue-end
      ' Only a Graphics created here is disposed at the end; one passed in by the caller stays
      ' open for the caller.
      Dim dispose As Boolean = False
      If g Is Nothing Then
         g = Graphics.FromImage(memoryCellImage)
         g.SmoothingMode = Drawing2D.SmoothingMode.HighQuality
         g.TextRenderingHint = System.Drawing.Text.TextRenderingHint.ClearTypeGridFit
         g.CompositingQuality = Drawing2D.CompositingQuality.HighQuality
         g.Clear(Color.White)
         dispose = True
      End If

      Select Case MemoryType

         Case EnumRangeFilter.Memory

            ' For seasons up to this threshold, the dot is a solid ellipse in InColor and the
            ' number is written in white on top of it.
            If ModInfo.Season <= 2026 Then '-- after this format we need to adjust colors to avoid transparency
               DotColor = Color.White

               '-- Fill dot:
               g.fillEllipse(New SolidBrush(InColor),
                  New RectangleF(Pt.X + Padding, Pt.Y, w - 1, h - 1))

            Else '-- SEASON 2027+
               ' For later seasons, CMA draws an outlined square while every other code keeps the
               ' solid ellipse.
               Select Case ModInfo.Orgcodex '----------------------------------------------------------------
                  Case EnumOrgcodex.CMA '---------------------------------------------------------------------
                     DotColor = InColor

                     '-- Fill dot:
                     g.FillRectangle(New SolidBrush(InColor),
                        New RectangleF(Pt.X + Padding, Pt.Y, w - 1, h - 1))

                     ' Border thickness is 8% of Size; a Size of 25 gives 2.
                     Dim outerWidth As Single = Size * 0.08

                     ' The white inner square leaves a border of outerWidth on each side. Its
                     ' width is taken from h, which equals Size here because only Consec doubles
                     ' w.
                     g.FillRectangle(New SolidBrush(Color.White),
                        New RectangleF((Pt.X + Padding) + outerWidth, Pt.Y + outerWidth, h - (outerWidth * 2) - 1,
                        Size - (outerWidth * 2) - 1))

                  Case Else
                     DotColor = Color.White

                     '-- Fill dot:
                     g.fillEllipse(New SolidBrush(InColor),
                        New RectangleF(Pt.X + Padding, Pt.Y, w - 1, h - 1))
               End Select

            End If

         '-- Obsolete:
         Case EnumRangeFilter.Club300 '--- This will never implement ConsecContinue/End nor None.
            ' Draws a ring: an InColor ellipse with a smaller white ellipse inset by outerWidth.
            ' Because the dot is hollow, the number is drawn in InColor.
            DotColor = InColor

            '-- Fill dot:
            g.FillEllipse(New SolidBrush(InColor),
               New RectangleF(Pt.X + Padding, Pt.Y, w - 1, h - 1))

            Dim outerWidth As Single = Size * 0.08

            g.FillEllipse(New SolidBrush(Color.White),
               New RectangleF(Pt.X + Padding + outerWidth,
                           Pt.Y + outerWidth,
                           h - outerWidth * 2 - 1,
                           Size - outerWidth * 2 - 1))

         ' Same ring as above, but the inner ellipse uses w, so the ring follows the doubled
         ' width.
         Case EnumRangeFilter.Consec '--- This will never implement ConsecContinue/End.
            DotColor = InColor

            '-- Fill dot:
            g.fillEllipse(New SolidBrush(InColor),
               New RectangleF(Pt.X + Padding, Pt.Y, w - 1, h - 1))

            Dim outerWidth As Single = Size * 0.08

            g.fillEllipse(New SolidBrush(Color.White),
                          New RectangleF(Pt.X + Padding + outerWidth,
                                         Pt.Y + outerWidth,
                                         w - outerWidth * 2 - 1,
                                         h - outerWidth * 2 - 1))

         ' Opening piece of a bracket: a vertical line with an arrow cap runs from just above the
         ' dot down past its bottom, a top bar runs to the right, and then a ring is drawn.
         Case EnumRangeFilter.ConsecStart '================================================================================================

            DotColor = InColor

            Dim OuterWidth As Single = Size * 0.08

            ' The lines sit 1.5 pixels left of Pt.X, in front of the padding, rather than inside
            ' the dot's rectangle.
            Dim x1 As Single = Pt.X - 1.5
            Dim y1 As Single = Pt.Y - OuterWidth
            Dim y2 As Single = Pt.Y + h
            Dim Pen As New Pen(InColor, OuterWidth * 1.5)
            Pen.DashStyle = Drawing2D.DashStyle.Solid
            ' The end cap sits at y2, the lower point, so this arrow points down.
            Pen.CustomEndCap = New Drawing2D.AdjustableArrowCap(width:=2, height:=3)
            g.DrawLine(Pen, x1, y1, x1, y2)

            ' Starting the top bar half a pen width further left lets it cover the corner of the
            ' vertical line. With a Size of 25 the pen is 3 wide, so the bar starts 1.5 pixels
            ' left of x1.
            Dim x2 As Single = x1 - Pen.Width / 2.0F
            Dim y3 As Single = Pt.Y - OuterWidth
            Dim xLen As Single = x2 + w
            Pen = New Pen(InColor, OuterWidth * 1.5)
            Pen.DashStyle = Drawing2D.DashStyle.Solid
            g.DrawLine(Pen, x2, y3, xLen, y3)

            g.fillEllipse(New SolidBrush(InColor),
               New RectangleF(Pt.X + Padding, Pt.Y, w - 1, h - 1))
            g.fillEllipse(New SolidBrush(Color.White),
                          New RectangleF(Pt.X + Padding + OuterWidth,
                                         Pt.Y + OuterWidth,
                                         w - OuterWidth * 2 - 1,
                                         h - OuterWidth * 2 - 1))

         ' Middle piece: a plain vertical line with no cap or bar joins the pieces above and
         ' below, and a ring is drawn over it.
         Case EnumRangeFilter.ConsecContinue '================================================================================================
            DotColor = InColor

            Dim OuterWidth As Single = Size * 0.08

            Dim x1 As Single = Pt.X - 1.5
            Dim y1 As Single = Pt.Y - OuterWidth
            Dim y2 As Single = Pt.Y + h
            Dim Pen As New Pen(InColor, OuterWidth * 1.5)
            Pen.DashStyle = Drawing2D.DashStyle.Solid
            g.DrawLine(Pen, x1, y1, x1, y2)

            g.fillEllipse(New SolidBrush(InColor),
               New RectangleF(Pt.X + Padding, Pt.Y, w - 1, h - 1))
            g.fillEllipse(New SolidBrush(Color.White),
                          New RectangleF(Pt.X + Padding + OuterWidth,
                                         Pt.Y + OuterWidth,
                                         w - OuterWidth * 2 - 1,
                                         h - OuterWidth * 2 - 1))

         ' Closing piece: the ring is drawn first, then a line with an arrow cap runs from below
         ' the dot up to y2, so this arrow points up.
         Case EnumRangeFilter.ConsecEnd '================================================================================================

            DotColor = InColor

            Dim OuterWidth As Single = Size * 0.08

            g.fillEllipse(New SolidBrush(InColor),
               New RectangleF(Pt.X + Padding, Pt.Y, w - 1, h - 1))

            g.fillEllipse(New SolidBrush(Color.White),
                          New RectangleF(Pt.X + Padding + OuterWidth,
                                         Pt.Y + OuterWidth,
                                         w - OuterWidth * 2 - 1,
                                         h - OuterWidth * 2 - 1))

            Dim x1 As Single = Pt.X - 1.5
            Dim y1 As Single = Pt.Y + h + OuterWidth - 2
            Dim y2 As Single = Pt.Y + OuterWidth - 2
            Dim Pen As New Pen(InColor, OuterWidth * 1.5)
            Pen.DashStyle = Drawing2D.DashStyle.Solid
            Pen.CustomEndCap = New Drawing2D.AdjustableArrowCap(Width:=2, Height:=3)
            g.DrawLine(Pen, x1, y1, x1, y2)

            Dim x2 As Single = x1 - Pen.Width / 2.0F
            ' Simplifies to Pt.Y + h - OuterWidth + 1, which places the bottom bar that closes the
            ' bracket.
            Dim y3 As Single = Pt.Y + OuterWidth + h - OuterWidth * 2 + 1
            Dim x3 As Single = x2 + w
            Pen = New Pen(InColor, OuterWidth * 1.5)
            Pen.DashStyle = Drawing2D.DashStyle.Solid
            g.DrawLine(Pen, x2, y3, x3, y3)

         ' Blank marker: both ellipses are white, so only the number shows, drawn in InColor.
         Case EnumRangeFilter.None
            DotColor = InColor

            g.fillEllipse(New SolidBrush(Color.White),
                          New RectangleF(Pt.X + Padding, Pt.Y, w - 1, h - 1))
            g.fillEllipse(New SolidBrush(Color.White),
                          New RectangleF(Pt.X + Padding + 1, Pt.Y + 1, w - 2 - 1, h - 2 - 1))

      End Select

      ' Val returns 0 for an empty string, for text and for "0", so no number is drawn in those
      ' cases.
      If Val(Nbr) > 0 Then

         ' Text area is inset from the dot; with a Size and w of 40, Outer is 1 and the text box
         ' is 36 wide.
         Dim Outer As Single = Size * 0.025 'Padding 2.5% on all sides of Dot.
         Dim NbrRect As New RectangleF(Pt.X + Padding + Outer, Pt.Y,
                  w - (Outer * 4), h)
         Dim NbrFont As Font = Nothing
         ' Each pass disposes the font that was too wide, then measures a font 0.5 smaller. For
         ' example, 12 gives way to 11.5, then 11, until the measured width is no wider than
         ' NbrRect.
         Do
            If NbrFont IsNot Nothing Then NbrFont.Dispose()
            NbrFont = New Font("Tahoma", FontPercent, FontStyle.Bold)
            If g.MeasureString(Nbr, NbrFont, New Point(0, 0), NbrForm).Width <= NbrRect.Width Then Exit Do
            FontPercent = FontPercent - 0.5
         Loop
         Using NbrBrush As New SolidBrush(DotColor)
            g.DrawString(Nbr.ToString, NbrFont, NbrBrush, NbrRect, NbrForm)
         End Using
         NbrFont.Dispose()
      End If

      If dispose Then g.Dispose()

      Return memoryCellImage

   End Function

   ''' <summary>
   ''' Returns True only when Refx, Wpos and Wlen all match; any other field of the two locations is
   ''' ignored.
   ''' </summary>
   Public Function LocationIsSame(Arg As ModSt.StructLocation, Targ As ModSt.StructLocation) As Boolean
      Dim Return1 As Boolean
      With Targ
         If .Refx = Arg.Refx And
            .Wpos = Arg.Wpos And
            .Wlen = Arg.Wlen Then
            Return1 = True
         End If
      End With
      Return Return1
   End Function

   ''' <summary>
   ''' Splits the verse's text into words with ParseGeneric and returns entry Wpos of that array.
   ''' The parse must return at least Wpos + 1 entries or the indexing throws.
   ''' </summary>
   Public Function RefxGetWord(Location As ModSt.StructLocation) As String
      Dim Return1 As String = String.Empty
      Dim Pa() As ModCommon.StructParse = ModCommon.ParseGeneric(TextData.Verses(Location.Refx).Text, Location.Wpos, False, "")
      Return1 = Pa(Location.Wpos).Word
      Return Return1
   End Function

   ''' <summary>
   ''' Returns the verse's Ref passed through Brackets, or an empty string for 0, negatives or an
   ''' index past the last verse.
   ''' </summary>
   Public Function RefxRefBracket(Refx As Integer) As String
      Dim Return1 As String = String.Empty
      If Refx > 0 And Refx <= TextData.Verses.GetUpperBound(0) Then
         Return1 = ModCommon.Brackets(TextData.Verses(Refx).Ref)
      End If
      Return Return1
   End Function

   ''' <summary>
   ''' For NIV and NIVUK, when only one book is loaded at index 1, the text up to the first space is
   ''' dropped. For example "John 3:16" becomes "3:16".
   ''' </summary>
   Public Function RefEdit(Ref As String) As String
      Dim Return1 As String = Ref
      Select Case ModInfo.Orgcodex
         Case EnumOrgcodex.NIV, EnumOrgcodex.NIVUK
            If TextData.Books.GetUpperBound(0) = 1 Then
               Return1 = Return1.Substring(Return1.IndexOf(" ")).Trim
            End If
      End Select
      Return Return1
   End Function
   ''' <summary>
   ''' Only the last bracket pair is tested, with no fallback to earlier ones. "see [John 3:16] and
   ''' [x]" returns an empty string because "[x]" is not a verse. On success the brackets are kept
   ''' in the result.
   ''' </summary>
   Public Function RefLast(Arg As String) As String
      Dim Return1 As String = String.Empty
      If Arg = "" Then GoTo Alldone
      Dim LPos As Integer = Arg.LastIndexOf("[")
      If LPos < 0 Then GoTo Alldone
      Dim RPos As Integer = Arg.IndexOf("]", LPos)
      If RPos < 0 Then GoTo Alldone
      Dim TestRef As String = Arg.Substring(LPos, RPos - LPos + 1)
      If RefRefx(TestRef.Substring(1, TestRef.Length - 2)) = 0 Then GoTo Alldone
      Return1 = TestRef
Alldone:
      Return Return1
   End Function

   ''' <summary>
   ''' Exchange sort by RefxHigh, ascending. Each position is compared with every later one and the
   ''' two are swapped when out of order; equal keys are never swapped.
   ''' </summary>
   Public Sub RefSort(ByRef Refs() As StructRef)
      If Not Refs Is Nothing Then
         Dim uRefs As Integer = Refs.GetUpperBound(0)
         For a = 0 To uRefs - 1
            For b = a + 1 To uRefs
               If Refs(a).RefxHigh > Refs(b).RefxHigh Then
                  Dim SwapRef As StructRef = Refs(a)
                  Refs(a) = Refs(b)
                  Refs(b) = SwapRef
               End If
            Next
         Next
      End If
   End Sub

   ''' <summary>
   ''' Scans Arg for [..] groups from left to right and returns one StructRef for each verse found.
   ''' Each entry keeps the whole bracket text and the position of its "[". UniqueFlag keeps only
   ''' the first occurrence of each verse, and IncludeErrorsFlag adds zero-Refx entries for groups
   ''' that are not references. Scanning stops at the first missing bracket, so the loop ends
   ''' through Exit Do rather than through its While test.
   ''' </summary>
   Public Function RefGet(Arg As String, UniqueFlag As Boolean,
   Sort As Boolean, IncludeErrorsFlag As Boolean) As StructRef()

      Dim Return1() As StructRef = Nothing
      Dim Lpos As Integer = -1
      Dim Rpos As Integer = -1
      Dim iu As Integer = 0
      ' Occurrence counter indexed by RefxHigh, sized to the verse table so every valid Refx has a
      ' slot.
      Dim Uniques(TextData.Verses.GetUpperBound(0)) As Integer

      Do While Arg <> ""
         ' Each search starts after the previous "]"; because Rpos begins at -1, the first search
         ' starts at 0.
         Lpos = Arg.IndexOf("[", Rpos + 1)
         Rpos = Arg.IndexOf("]", Lpos + 1)
         Select Case True
            Case Lpos = -1 And Rpos = -1
               '-- No brackets found at all.
               Select Case ModInfo.Orgcodex
                  Case EnumOrgcodex.AG
                     '-- This is for Amplified Version Gospel of John copy and paste from their web
                     '   interface.  Arg will start with, "1:35-38" instead of "[1:35-38]".
                     Dim SpacePos As Integer = Arg.IndexOf(" ")
                     If SpacePos >= 0 Then '-- found a reference
                        Dim StartSub As String = Arg.Substring(0, SpacePos)
                        If RefRefx(StartSub) > 0 Then
                           ' Arg is rebuilt so that its leading reference gets brackets, and the
                           ' search below runs again on the new text. Rpos is still -1 here, so
                           ' that search starts from 0.
                           Arg = "[" & MidEquals(Arg, SpacePos, 1, "] ")
                           '-- Now we can continue with the process as if it had brackets:
                           Lpos = Arg.IndexOf("[", Rpos + 1)
                           Rpos = Arg.IndexOf("]", Lpos + 1)
                        Else
                           Exit Do '-- Error
                        End If
                     Else
                        Exit Do '-- Error
                     End If

                  Case Else
                     Exit Do '-- Error
               End Select

            ' A lone "[" or "]" ends the scan, so any text after an unmatched bracket is ignored.
            Case Lpos = -1 Or Rpos = -1 '-- Not both -1 so one must be -1
               Exit Do '-- Error

            Case Else
               'Proceed to parse within brackets.
         End Select
         Dim PartOfRef As String = Arg.Substring(Lpos + 1, Rpos - Lpos - 1)
         Dim RefxHigh As Integer = 0, RefxLow As Integer = 0
         Dim RefxSingles() As StructRef = RefGetParse(PartOfRef, RefxLow, RefxHigh)
         If RefxSingles Is Nothing Then
            '-- Isn't a reference
            If IncludeErrorsFlag Then
               ReDim Preserve Return1(iu)
               With Return1(iu)
                  .RefxHigh = 0
                  .RefxLow = 0
                  .Ref = Arg.Substring(Lpos, Rpos - Lpos + 1)
                  .Posi = Lpos
               End With
               iu += 1
            End If

         Else '-- are 1 or more references
            For Each ThisRef As StructRef In RefxSingles
               ' The counter is raised even when an entry is skipped or UniqueFlag is off. "[John
               ' 3:16] [John 3:16]" with UniqueFlag gives one entry.
               If Not UniqueFlag Or Uniques(ThisRef.RefxHigh) = 0 Then
                  '-- Wants everything or item is unique
                  ReDim Preserve Return1(iu)
                  With Return1(iu)
                     .RefxHigh = ThisRef.RefxHigh
                     .RefxLow = ThisRef.RefxLow
                     ' Every verse of a range shares the same Ref and Posi; "[John 3:16-18]" gives
                     ' three entries, each with Ref "[John 3:16-18]".
                     .Ref = Arg.Substring(Lpos, Rpos - Lpos + 1)
                     .Posi = Lpos
                  End With
                  iu += 1
               End If
               Uniques(ThisRef.RefxHigh) += 1
            Next
         End If
      Loop
      If Sort Then
         RefSort(Return1)
      End If
      Return Return1

   End Function

   ''' <summary>
   ''' Splits on ";" and then walks each piece part by part at each "," or "-". A whole chapter adds
   ''' all of its verses, and a full reference adds one verse. A bare verse number, or a "cn:vn"
   ''' part, is read in the book of the last full reference, and a bare verse number also uses that
   ''' reference's chapter. Every result entry is a single verse (RefxLow = RefxHigh), and RefxLow
   ''' and RefxHigh return the smallest and largest indexes found.
   ''' </summary>
   Public Function RefGetParse(Arg As String, ByRef RefxLow As Integer,
   ByRef RefxHigh As Integer) As StructRef()
      Dim Return1() As StructRef = Nothing
      '-- Capture all verses and chapters in reference
      Dim iu As Integer
      ' Bookx, ChapterNbr and VerseNbr are not reset between semicolon pieces, so a later piece
      ' can still use the book found earlier.
      Dim Bookx As Integer
      Dim ChapterNbr As Integer
      Dim VerseNbr As Integer
      Dim Splits() As String = Arg.Split({";"}, StringSplitOptions.RemoveEmptyEntries)
      For Each Split As String In Splits
         Dim StoredBetweenPunctuation As String = Nothing
         Do While Split <> ""
            Dim Bpos As Integer = Split.IndexOfAny({","c, "-"c})
            ' PriorPunctuation is the mark before CPart. StoredBetweenPunctuation is updated to
            ' the mark after CPart; for the last part, which has no mark after it, it keeps the
            ' last one seen.
            Dim PriorPunctuation As String = StoredBetweenPunctuation
            Dim CPart As String = String.Empty
            If Bpos = -1 Then
               CPart = Split.Trim
               Split = ""
            Else
               StoredBetweenPunctuation = Split.Substring(Bpos, 1)
               CPart = Split.Substring(0, Bpos).Trim
               Split = Split.Substring(Bpos + 1)
            End If
            '-- At this point we should have CPart with no commas or hyphens
            Dim ChapterX As Integer = ChapterChapterx(CPart)
            ' A part that names a chapter adds every verse from that chapter's RefxLow to its
            ' RefxHigh.
            If ChapterX > 0 Then
               For Refx As Integer = TextData.Chapters(ChapterX).RefxLow To TextData.Chapters(ChapterX).RefxHigh
                  ReDim Preserve Return1(iu)
                  Return1(iu).RefxLow = Refx
                  Return1(iu).RefxHigh = Refx
                  iu += 1
               Next
            Else '-- CPart isn't a <chapter> so maybe it's a <ref>.
               Dim LoopRefx As Integer = RefRefx(CPart)
               ' A first part that is neither a chapter nor a verse ends this semicolon piece,
               ' because nothing later can be resolved without a book.
               If Bookx = 0 And LoopRefx = 0 Then Exit Do
               If LoopRefx > 0 Then '-- Yes, it's a <ref>
                  ' A full reference starts a new entry unless a book is already known and a
                  ' hyphen came before it, in which case it ends a range.
                  If Bookx = 0 Or PriorPunctuation <> "-" Then
                     ReDim Preserve Return1(iu)
                     Return1(iu).RefxLow = LoopRefx
                     Return1(iu).RefxHigh = LoopRefx
                     iu += 1
                  Else
                     ' A full reference that follows a hyphen fills in every verse after the
                     ' previous entry up to it. For example, a previous
                     ' entry of 4 and a LoopRefx of 7 add 5, 6 and 7. Nothing is added when
                     ' LoopRefx is not above the previous entry.
                     For LRef As Integer = Return1(iu - 1).RefxLow + 1 To LoopRefx
                        ReDim Preserve Return1(iu)
                        Return1(iu).RefxLow = LRef
                        Return1(iu).RefxHigh = LRef
                        iu += 1
                     Next
                  End If
                  '-- Keep <bknx> <cn> <vn> of this <ref> for the parts that follow.
                  RefParse(CPart, Bookx, ChapterNbr, VerseNbr)

               Else
                  ' This Select tests the mark after CPart, not PriorPunctuation. For "John
                  ' 3:16-18", the part "18" is last, the mark kept is "-", and verses 17 and 18
                  ' are filled in after 16.
                  Select Case StoredBetweenPunctuation
                     Case ","
                        '-- A Comma
                        LoopRefx = RefRefx(TextData.Books(Bookx).Mini & " " & ChapterNbr & ":" & CPart)
                        If LoopRefx > 0 Then
                           ReDim Preserve Return1(iu)
                           Return1(iu).RefxLow = LoopRefx
                           Return1(iu).RefxHigh = LoopRefx
                           iu += 1
                        End If
                     Case "-"
                        '-- Must be a <vn> or <cn:vn>
                        If IsNumeric(CPart) Then '-- CPart is a verse number only.
                           ' With book John, chapter 3, the part "18" is looked up as John's short
                           ' name followed by " 3:18".
                           LoopRefx = RefRefx(TextData.Books(Bookx).Mini & " " & ChapterNbr & ":" & CPart)
                        Else '-- It just has a chapter number.
                           ' A non-numeric part such as "4:2" is looked up as chapter 4, verse 2
                           ' of the current book.
                           LoopRefx = RefRefx(TextData.Books(Bookx).Mini & " " & CPart)
                        End If
                        If LoopRefx > 0 Then
                           ' Fills every verse after the last added entry up to LoopRefx, so an
                           ' end below that entry adds nothing.
                           For LRef As Integer = Return1(iu - 1).RefxLow + 1 To LoopRefx
                              ReDim Preserve Return1(iu)
                              Return1(iu).RefxLow = LRef
                              Return1(iu).RefxHigh = LRef
                              iu += 1
                           Next
                        End If
                  End Select
               End If
            End If
         Loop
      Next
      ' Both stay 0 when nothing was recognised.
      RefxLow = 0
      RefxHigh = 0
      If Not Return1 Is Nothing Then
         For Each singleRef In Return1
            If RefxLow = 0 Or singleRef.RefxLow < RefxLow Then RefxLow = singleRef.RefxLow
            If RefxHigh = 0 Or singleRef.RefxHigh > RefxHigh Then RefxHigh = singleRef.RefxHigh
         Next
      End If
      Return Return1
   End Function
   ''' <summary>
   ''' Finds the lowest and highest indexes in Refs, parsing Arg only when Refs is Nothing. Both
   ''' bounds are read from each entry's RefxHigh. Refs is passed ByVal, so an array built here is
   ''' not handed back to the caller.
   ''' </summary>
   Public Sub RefHighLow(Refs() As StructRef, Arg As String,
   ByRef RefxLow As Integer, ByRef RefxHigh As Integer)

      RefxLow = 0
      RefxHigh = 0
      If Refs Is Nothing Then Refs = RefGet(Arg, True, True, False)
      If Not Refs Is Nothing Then
         For Each OneRef As StructRef In Refs
            If RefxLow = 0 Or OneRef.RefxHigh < RefxLow Then RefxLow = OneRef.RefxHigh
            If OneRef.RefxHigh > RefxHigh Then RefxHigh = OneRef.RefxHigh
         Next
      End If

   End Sub

   ''' <summary>
   ''' Pads chapter and verse to at least two digits: "1 John 1:9" becomes "1 John 01:09". Numbers
   ''' of 100 or more keep all their digits.
   ''' </summary>
   Public Function RefPad(Arg As String) As String
      Dim NewBnc As String = String.Empty, newChapterNbr As Integer, newVerseNbr As Integer
      RefParseString(Arg, NewBnc, newChapterNbr, newVerseNbr)
      Return NewBnc & " " & newChapterNbr.ToString("00") & ":" & newVerseNbr.ToString("00")
   End Function

   ''' <summary>
   ''' Each space-separated token that IsNumeric accepts is rewritten through Val, which drops
   ''' leading zeros ("01" becomes "1"). Other tokens are copied as they are.
   ''' </summary>
   Public Function RefUnpad(Arg As String) As String
      Dim Return1 As String = String.Empty
      Dim splits() As String = Arg.Split(" "c)
      For Each Split As String In splits
         If IsNumeric(Split) Then
            Return1 &= Val(Split).ToString
         Else
            Return1 &= Split
         End If
         Return1 &= " "
      Next
      Return Return1.Trim
   End Function

   ''' <summary>
   ''' Arg must end in " chapter:verse"; "1 John 3:16" gives "1 John", 3 and 16. The book part may
   ''' contain spaces because only the last space is used.
   ''' </summary>
   Public Sub RefParseString(Arg As String, ByRef BookPart As String,
   ByRef ChapterNbr As Integer, ByRef VerseNbr As Integer)

      Dim BPos As Integer = Arg.LastIndexOf(" ") '-- Space before last number, if BookPart is multiword
      BookPart = Arg.Substring(0, BPos)
      Dim splits() As String = Arg.Substring(BPos + 1).Split(":"c)
      ChapterNbr = CInt(Val(splits(0)))
      VerseNbr = CInt(Val(splits(1)))

   End Sub

   ''' <summary>
   ''' Outputs are written only when matches are found; otherwise they keep whatever the caller
   ''' passed in. RefGetParse depends on this to carry the last book forward.
   ''' </summary>
   Public Sub RefParse( '-- This procedure quickly parses <ref> into <bknx> <cn> <vn>
   Arg As String, ByRef Bookx As Integer, ByRef ChapterNbr As Integer, ByRef VerseNbr As Integer)
      If Arg <> "" AndAlso Arg.Length >= 5 AndAlso (Arg.Contains(" ") And Arg.IndexOf(":") > 0) Then

         Dim ColonPos As Integer, SpacePos As Integer
         Dim uBooks As Integer = TextData.Books.GetUpperBound(0)
         For bx = 1 To uBooks
            ' Case-insensitive prefix test against the full, long and short book names, each
            ' followed by a space. The first book in table order that matches wins.
            If Arg.ToUpper.StartsWith(TextData.Books(bx).Full.ToUpper & " ") Or
            Arg.ToUpper.StartsWith(TextData.Books(bx).Maxi.ToUpper & " ") Or
            Arg.ToUpper.StartsWith(TextData.Books(bx).Mini.ToUpper & " ") Then
               Bookx = bx
               Exit For
            End If
         Next
         ColonPos = Arg.IndexOf(":")
         ' Searches backwards from the colon for the space just before the chapter number.
         SpacePos = Arg.LastIndexOf(" ", ColonPos)
         If ColonPos >= 0 And SpacePos >= 0 And SpacePos < ColonPos Then
            '-- Arg contains chapter & verse numbers clearly separated with a colon
            ChapterNbr = CInt(Val(Arg.Substring(SpacePos + 1)))
            VerseNbr = CInt(Val(Arg.Substring(ColonPos + 1)))
         End If
      End If
   End Sub

   ''' <summary>
   ''' Each distinct bracket text is replaced everywhere it occurs in Arg, so repeated references
   ''' are all converted in one pass.
   ''' </summary>
   Public Function RefNonBreak(Arg As String) As String
      '-- Replace the spaces within all references in Arg with the non breaking space character.
      Dim Return1 As String = Arg
      Dim Refs() As StructRef = RefGet(Arg, True, True, False)
      If Not Refs Is Nothing Then
         For Each RefItem In Refs
            Dim NoSpace As String = RefItem.Ref.Replace(" ", CStr(ChrW(&HA0)))
            Return1 = Return1.Replace(RefItem.Ref, NoSpace)
         Next
      End If
      Return Return1
   End Function
   ''' <summary>
   ''' Entries with Refx 0 are skipped; duplicate verses stay in order and are listed again.
   ''' </summary>
   Public Function RefsFromLocations(Locations() As StructLocation) As String
      Dim Return1 As String = String.Empty
      For Each Location In Locations
         If Location.Refx > 0 Then
            StringAddDelim(Return1, ", ")
            Return1 &= TextData.Verses(Location.Refx).Ref
         End If
      Next
      Return Return1
   End Function
   ''' <summary>
   ''' Adds one Refx for each concordance record returned for the word key, in the order returned
   ''' and without removing duplicates.
   ''' </summary>
   Public Function RefxsFromWordxKey(WordxKey As Integer) As List(Of Integer)
      Dim Return1 As New List(Of Integer)
      Dim Locations() As StructConcord = ConcordDbread(Nothing, EnumSearchBy.WordxKey, WordxKey, "", False)
      If Not Locations Is Nothing Then
         '-- Get refxs list
         For Each Location As StructConcord In Locations
            Return1.Add(Location.Location.Refx)
         Next
      End If
      Return Return1
   End Function
   Public Function RefxsGet(Arg As String) As List(Of Integer)
      '-- Returns list of the LOW refxs.
      Dim Return1 As New List(Of Integer)
      Dim Refs() As StructRef = RefGet(Arg, True, True, False)
      If Not Refs Is Nothing Then
         ' Entries come from RefGet with UniqueFlag and Sort set, so the list is sorted and holds
         ' no repeats. Zero-Refx error entries are never included.
         For Each Item As StructRef In Refs
            Return1.Add(Item.RefxLow)
         Next
      End If
      Return Return1
   End Function
   ''' <summary>
   ''' The function name is used as the result array. A RefxHigh of 0 means a single verse, and (5,
   ''' 8) gives {5, 6, 7, 8}.
   ''' </summary>
   Public Function RefxsInit(RefxLow As Integer, RefxHigh As Integer) As Integer()
      If RefxHigh = 0 Then RefxHigh = RefxLow
      ReDim RefxsInit(RefxHigh - RefxLow)
      Dim uRef As Integer = RefxsInit.GetUpperBound(0)
      For ix = 0 To uRef
         RefxsInit.SetValue(RefxLow + ix, ix)
      Next
   End Function

   ''' <summary>
   ''' Both ends are included; when High is below Low the list is empty.
   ''' </summary>
   Public Function RefxsFromLowHigh(Low As Integer, High As Integer) As List(Of Integer)
      Dim Return1 As New List(Of Integer)
      For ix = Low To High
         Return1.Add(ix)
      Next
      Return Return1
   End Function

   ''' <summary>
   ''' Adds each verse's Words count; a Refx repeated in the list is counted each time it appears.
   ''' </summary>
   Public Function RefxsWordCount(Refxs As List(Of Integer)) As Integer
      Dim Return1 As Integer
      For Each L In Refxs
         Return1 += TextData.Verses(L).Words
      Next
      Return Return1
   End Function
   ''' <summary>
   ''' With Start set, this matches only the first verse of a book; otherwise it matches the book
   ''' whose range contains Refx. It returns 0 when no book matches.
   ''' </summary>
   Public Function RefxBookx(Refx As Integer, Start As Boolean) As Integer
      Dim Return1 As Integer
      For Bookx = 1 To TextData.Books.GetUpperBound(0)
         If (Start And Refx = TextData.Books(Bookx).RefxLow) Or
            (Not Start And Refx >= TextData.Books(Bookx).RefxLow And Refx <= TextData.Books(Bookx).RefxHigh) Then
            Return1 = Bookx
            Exit For
         End If
      Next
      Return Return1
   End Function
   Public Function RefxChapterStart(Refx As Integer) As Boolean
      ' True when Refx is the first verse of its chapter, found through the verse's ChapterKey.
      Return Refx = TextData.Chapters(TextData.Verses(Refx).ChapterKey).RefxLow
   End Function
   ''' <summary>
   ''' Returns the 1-based position of the last Memorys entry that starts at Refx, since the loop
   ''' never exits early. It returns 0 when no entry starts there.
   ''' </summary>
   Public Function RefxPrimaryx(Refx As Integer) As Integer
      Dim Return1 As Integer
      If Not TextData.Memorys Is Nothing Then
         For xm = 0 To TextData.Memorys.Length - 1
            If TextData.Memorys(xm).RefxLow = Refx Then
               Return1 = xm + 1
            End If
         Next
      End If
      Return Return1
   End Function
   ''' <summary>
   ''' True when the verse is the first verse of its section and Wpos is 0 or Offset + 1 of that
   ''' section. A heading starting with "&lt;" counts only when IncludeFakeSections is set.
   ''' </summary>
   Public Function RefxStartsSection(Refx As Integer, Wpos As Integer, IncludeFakeSections As Boolean) As Boolean
      Dim Return1 As Boolean
      If Not TextData.Sections Is Nothing Then
         If Refx = TextData.Sections(TextData.Verses(Refx)._Sectionx).RefxLow And
         (Wpos = 0 Or Wpos = TextData.Sections(TextData.Verses(Refx)._Sectionx).Offset + 1) And
         (IncludeFakeSections Or Not TextData.Sections(TextData.Verses(Refx)._Sectionx).Heading.StartsWith("<")) Then
            Return1 = True
         End If
      End If
      Return Return1
   End Function
   Public Function RefRefx(Arg As String) As Integer '-- Supposed to return ZERO if not valid
      Dim Return1 As Integer
      If Arg <> "" Then
         Arg = Arg.Trim({"["c, "]"c}) '-- Removes any brackets if present
         Dim bk As Integer, cn As Integer, vn As Integer
         ' Book, chapter and verse are rebuilt into the short-name form, which can then match the
         ' stored Ref.
         RefParse(Arg, bk, cn, vn)
         Dim Ref As String = TextData.Books(bk).Mini & " " & cn.ToString & ":" & vn.ToString
         Dim uRefx As Integer = TextData.Verses.GetUpperBound(0)
         ' Linear scan from 1 that returns the first verse whose Ref equals the rebuilt form, or
         ' whose Ref in upper case with spaces removed equals Arg in upper case. For example,
         ' "JOHN3:16" matches a stored "John 3:16".
         For Refx = 1 To uRefx
            If TextData.Verses(Refx).Ref = Ref Or
            TextData.Verses(Refx).Ref.ToUpper.Replace(" ", "") = Arg.ToUpper Then
               Return1 = Refx
               Exit For
            End If
         Next
      End If
      Return Return1
   End Function
   ''' <summary>
   ''' Formats a range so that the second half repeats only what changes. A range in another book
   ''' repeats the whole reference, one in the same book gives "chapter:verse", and one in the same
   ''' chapter gives just the verse: 3:16 to 3:18 gives "John 3:16-18". A RefxHigh of 0 or equal to
   ''' RefxLow gives a single reference.
   ''' </summary>
   Public Function RefxFormat(RefxLow As Integer, RefxHigh As Integer, RefStyle As EnumRefStyle) As String
      Dim Return1 As String = RefxFormatProcess(RefxLow, RefStyle)
      If RefxHigh > 0 And RefxHigh <> RefxLow Then
         Return1 &= "-"
         Select Case True
            Case RefxBookx(RefxLow, False) <> RefxBookx(RefxHigh, False)
               Return1 &= RefxFormatProcess(RefxHigh, RefStyle)
            Case TextData.Verses(RefxLow).ChapterKey <> TextData.Verses(RefxHigh).ChapterKey
               Return1 &= RefxFormatProcess(RefxHigh, EnumRefStyle.ChapterNbrVerseNbr)
            Case Else
               Return1 &= RefxFormatProcess(RefxHigh, EnumRefStyle.VerseNbr)
         End Select
      End If
      Return Return1
   End Function

   Private Function RefxFormatProcess(Refx As Integer, RefStyle As EnumRefStyle) As String
      Dim Return1 As String = String.Empty
      Dim bk As Integer, cn As Integer, vn As Integer
      ' Returns an empty string for 0 and for any index past the verse table.
      If Refx > 0 And Refx < TextData.Verses.Length Then
         RefParse(TextData.Verses(Refx).Ref, bk, cn, vn)
         Select Case RefStyle
            Case EnumRefStyle.Mini
               Return1 = TextData.Verses(Refx).Ref
            Case EnumRefStyle.Maxi
               Return1 = TextData.Books(bk).Maxi & " " & cn.ToString & ":" & vn.ToString
            Case EnumRefStyle.Full
               Return1 = TextData.Books(bk).Full & " " & cn.ToString & ":" & vn.ToString
            Case EnumRefStyle.ChapterNbrVerseNbr
               Return1 = cn.ToString & ":" & vn.ToString
            Case EnumRefStyle.VerseNbr
               Return1 = vn.ToString
            Case EnumRefStyle.ChapterNbr
               Return1 = cn.ToString
         End Select
      End If
      Return Return1
   End Function

   ''' <summary>
   ''' Builds one line per verse with CrLf between lines, each line ending in a space. When RefFlag
   ''' is set, each line is prefixed by its bracketed short reference.
   ''' </summary>
   Public Function RefxVerses(RefxLow As Integer, RefxHigh As Integer, RefFlag As Boolean) As String
      Dim Return1 As String = String.Empty
      For Refx = RefxLow To RefxHigh
         StringAddDelim(Return1, vbCrLf)
         If RefFlag Then Return1 &= "[" & RefxFormat(Refx, 0, EnumRefStyle.Mini) & "] "
         Return1 &= TextData.Verses(Refx).Text & " "
      Next
      Return Return1
   End Function

End Module
