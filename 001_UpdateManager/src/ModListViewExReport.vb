Imports System.Drawing.Text
Imports System.Windows.Forms

Imports System.Drawing.Printing
Imports System.Drawing

Module ModListViewExReport

	Public Enum EnumReportHeading
		None
		ThreeLine
		Report
		LeftRight
	End Enum

	Public Enum EnumReportsFooter
		FreeForm
		PageNbr
		Prohibited
		Permitted
		BrideRex
		QuestionWriters
	End Enum

	Private LastY As Single                          'Last LsvEx Y coord
	Private HoldLsvExIndex As Integer                'The lsvEx number being printed  Set to zero before call to Print
	Private HoldItemx As Integer                     'Holds Item index of LsvEx being printed, user may set a starting value defaults to 0
	Private PrintedItems As Integer                  'Number of items printed
	Private PageCount As Integer                     'Number of pages printed w/i printdoc event.  Used to restart after prompt
	Private HoldLsvExs As List(Of ListViewEx)        'Holds the list of lsvEx being rendered
	Private HoldReport As StructReport               'Hold report data from call
	Private PdocLocal As PrintDocument               'Hold variable for printdoc , used to test if number is in range for printing
	Private HoldColumnXY() As ModPrint.StructXY      'For detail gridlines, array is built in Printpagedraw

	''' <summary>
	''' Zero or empty fields fall back to defaults: Scale and GridlinesSize become 1, DividerSize 1,
	''' DividerGap half a row, DividerColor black, DateTime now. MarginLeft 0 keeps the standard
	''' margins, and Roundx 0 draws no badge.
	''' </summary>
	Public Structure StructReport
		Dim Layout As EnumReportHeading                                       'Report titles 3 lines or 1 with two areas
		Dim GroupHeading As Boolean                                           'True=Print group heading above list of items
		Dim DateTime As Date                                                  'Date/time to print, normally datenow
		Dim Titles As List(Of String)                                         'Report titles, program_date, version, lsvEx desc
		Dim Landscape As Boolean                                              'True=landscape, defaults to false
		Dim HorizontalGridlines As Boolean                                    'True=horizaontal gridlines, default to false
		Dim VerticalGridlines As Boolean                                      'Ture=vertical gridlines, default to false
		Dim GridlinesSize As Integer                                          'Defaults to 1 pixel
		Dim GridlinesColor As Color                                           'Defaults to gray, color of text
		Dim DividerSize As Integer                                            '0 means not used, default
		Dim DividerColor As Color                                             'Default=black
		Dim DividerGap As Integer                                             'Default=1/2 the height of the specified font
		Dim Scale As Single                                                   'Scale font size., user may set or will default to 1!
		Dim MarginLeft As Integer                                             'Left margin for report  Total printable pixels is 850
		Dim ColorFlag As Boolean                                              'Print with background
		Dim HideHeaderDetailsFlag As  Boolean                                 'Used to hide header (Date and page number) normally False
		Dim LineGapBefore As Integer                                          'Gap to add between detailed printlines, used for no match words, normally 0
		Dim ReverseClipboard As Integer                                       '0=no reversal, -1 do not move to clipboard
		Dim Ystart As Integer                                                 'Seldom used, normally 0
		Dim Roundx As Integer                                                 'defaults to 0  A red circle with incoming value at bottom right
	End Structure

	Public Const ReportPrintCodeNewpage As String = "/NEWPAGE/"
	Public Const ReportPrintCodeDividerSolid As String = "/DIVIDERSOLID/"
	Public Const ReportPrintCodeDividerDots As String = "/DIVIDERDOTS/"
	Public Const ReportPrintCodeGridline As String = "/GRIDLINE/"
	Public Const ReportPrintCodeBracketLine As String = "/BRACKETLINE/"
	Public Const ReportPrintCodeDividerBlank As String = "/BLANK/"

	Friend Sub ReportPrint(ByVal LsvEx As ListViewEx, ByRef PdocSave As PrintDocument, ByVal PrintAction As PrintAction, ByVal Report As StructReport)

		Dim LsvExs As New List(Of ListViewEx)                                 'Create list of lsvEx
		LsvExs.Add(LsvEx) 'add lsvEx
		ReportPrint(LsvExs, PdocSave, PrintAction, Report)

	End Sub

	Friend Sub ReportPrint(ByVal LsvExs As List(Of ListViewEx), ByRef PdocSave As PrintDocument, ByVal PrintAction As PrintAction, ByVal Report As StructReport)

		Dim ClipboardString As String = String.Empty
		For Each LsvEx In LsvExs
			Dim index1 = 0
			Dim index2 = LsvEx.Items.Count - 1
			Dim step1 = 1
			' Any nonzero value lists the rows from last to first.
			If Not Report.ReverseClipboard = 0 Then
				index1 = index2
				index2 = 0
				step1 = -1
			End If
			For Index = index1 To index2 Step step1
				For Each ch As ColumnHeader In LsvEx.Columns
					With ch
						If Not .Name = "" And .Width > 0 Then
							If Not LsvEx.Items(Index).SubItems(ch.Name).Text = "" Then
								' Cells starting with "/" (print codes) or "<" (centered lines)
								' are left empty in the copied text.
								If Not LsvEx.Items(Index).SubItems(ch.Name).Text.Substring(0, 1) = "/" And Not LsvEx.Items(Index).SubItems(ch.Name).Text.Substring(0, 1) = "<" Then
									ClipboardString &= LsvEx.Items(Index).SubItems(ch.Name).Text
								End If
							End If
						End If
					End With
					' A tab follows every column, hidden or unnamed ones included, so the text
					' columns line up with the list columns.
					ClipboardString &= vbTab
				Next
				ClipboardString &= vbCrLf
			Next

		Next
		If Not Report.ReverseClipboard = -1 Then ClipboardSetText(ClipboardString, TextDataFormat.Text)
		HoldLsvExs = LsvExs
		HoldReport = Report
		' Scale multiplies every font size, and a zero size would make the Font constructor throw.
		If HoldReport.Scale = 0 Then HoldReport.Scale = 1
		PdocLocal = New PrintDocument

		' All state lives in module fields, so these handlers and PrintPageDraw share it for the
		' run.
		AddHandler PdocLocal.BeginPrint, AddressOf BeginPrint 'Start of entire print run
		AddHandler PdocLocal.PrintPage, AddressOf PrintPage 'Print page routine
		AddHandler PdocLocal.EndPrint, AddressOf EndPrint 'End of print run

		PdocStart(PdocLocal, ModPrint.EnumPaperSize.Letter, PrintAction, True)
		PdocLocal.Dispose()

	End Sub

	Private Sub BeginPrint(sender As Object, e As PrintEventArgs)

		'This event does not show the PrintPageSetupDialog 

		HoldLsvExIndex = 0 'Starts value for index into holdlsvexs
		HoldItemx = 0 'Set holditemx to vb user starting value 
		PrintedItems = 0 'No items printed yet
		PageCount = 0 'No pages yet for reports, set before printonepage 
		PdocBeginPrint(sender, e.PrintAction, EnumPaperSize.Letter, HoldReport.Landscape, 0, 0, 0, 0, False) 'Call standard code 
		If HoldReport.MarginLeft > 0 Then
			PdocLocal.DefaultPageSettings.Margins.Left = HoldReport.MarginLeft
			' The right margin is set equal to the left, to keep the page symmetric.
			PdocLocal.DefaultPageSettings.Margins.Right = HoldReport.MarginLeft
		End If
		' Margins are in hundredths of an inch, so this is 0.35 inch.
		PdocLocal.DefaultPageSettings.Margins.Top = 35 '75%
		PdocLocal.DefaultPageSettings.Margins.Bottom = 35
	End Sub

	Private Sub PrintPage(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs)

		Dim NewPage As Boolean
		Dim lastpage As Boolean
		If e Is Nothing Then Exit Sub

		While True
			' This wipes whatever a skipped page drew, so only the page that is kept reaches the
			' printer.
			e.Graphics.Clear(Color.White)
			PageCount += 1
			NewPage = True 'First time through for every page
			Do Until lastpage
				PrintPageDraw(e.Graphics, e.MarginBounds.Left, e.MarginBounds.Top, e.MarginBounds.Width, e.MarginBounds.Height, HoldLsvExs(HoldLsvExIndex), HoldItemx, PageCount, HoldReport, NewPage)
				NewPage = False
				Dim PrintedAll As Boolean = PrintedItems = HoldLsvExs(HoldLsvExIndex).Items.Count
				lastpage = HoldLsvExs(HoldLsvExIndex).ReportEndOfPage 'If ended with a print code, force a new page
				' When every item of this list has printed and more lists remain, the next list
				' continues on the same page 20 units lower, without a new title block.
				If PrintedAll And HoldLsvExIndex < HoldLsvExs.Count - 1 Then 'Done with thisone, leave loop w/ lastpage True
					'Add next LsvEx to print
					HoldLsvExIndex += 1
					HoldItemx = 0 'starting postion
					PrintedItems = 0 ' none printed
					LastY += 20 'move down on extra line
				Else
					Exit Do
				End If

			Loop
			' Only the current list's position is checked here. Earlier lists are fully printed
			' before the index moves on.
			e.HasMorePages = HoldItemx < HoldLsvExs(HoldLsvExIndex).Items.Count 'Has more pages is the last item printed < last item
			' Pages before FromPage are drawn and then wiped by the Clear at the top of the loop,
			' all inside one PrintPage event. With FromPage 3, pages 1 and 2 are rendered and
			' discarded, and page 3 becomes the first sheet out. FromPage 0 prints from the start.
			If lastpage Or PdocLocal.PrinterSettings.FromPage = 0 Or PageCount >= PdocLocal.PrinterSettings.FromPage Then Exit While
			' The data ran out before FromPage was reached, so the job is cancelled rather than
			' sending a blank page.
			If e.HasMorePages = False Then
				e.Cancel = True
				Exit While
			End If
		End While

		If HoldReport.VerticalGridlines Then
			For i = 0 To HoldColumnXY.Length - 1
				e.Graphics.DrawLine(New Pen(Color.Black, 1), HoldColumnXY(i).X, HoldColumnXY(i).Y, HoldColumnXY(i).X, HoldColumnXY(i).Height)
			Next
		End If

		' ToPage 0 means no upper limit.
		If PdocLocal.PrinterSettings.ToPage > 0 And PageCount >= PdocLocal.PrinterSettings.ToPage Then e.HasMorePages = False
	End Sub

	Private Sub EndPrint(sender As Object, e As System.Drawing.Printing.PrintEventArgs)

	End Sub

	Public Sub PrintPageDraw(ByVal g As Graphics, ByVal MarginBoundsLeft As Long, ByVal MarginBoundsTop As Long, ByVal MarginBoundsWidth As Long, ByVal MarginBoundsHeight As Long, ByVal LsvEx As ListViewEx, ByRef Itemx As Integer, ByVal PageCount As Integer, ByVal Report As ModListViewExReport.StructReport, ByVal NewPage As Boolean)

		'Print one page tp printdoc usually if page is full then returns with last itemx to print next page from
		Dim SubPointy As Integer
		Dim SubPointX As Integer
		Dim MarginBoundsTopHeader As Integer
		' ReDim n gives n+1 elements. The extra slot is needed because each column writes its
		' right edge into Index+1.
		ReDim HoldColumnXY(LsvEx.Columns.Count)
		Dim W(LsvEx.Columns.Count - 1) As Integer
		For Each ch As ColumnHeader In LsvEx.Columns
			If ch.Width > 0 Then
				If Not LsvEx.SmallImageList Is Nothing Then
					' A column whose Tag is -1 reserves the small image width before its text.
					' SubPointy lets the row height grow to the image height.
					If Val(ch.Tag) = -1 Then 'Update manager uses col tag to indicate image length,If so increase w(subitemx) and set y
						W(ch.Index) = LsvEx.SmallImageList.ImageSize.Width
						SubPointy = LsvEx.SmallImageList.ImageSize.Height
					End If
				End If
			End If
		Next
		Dim FontItem As New Font(LsvEx.Font.Name,
			LsvEx.Font.Size * Report.Scale)

		Dim FontItemBold As New Font(LsvEx.Font.Name,
			FontItem.Size, FontStyle.Bold)

		' The row height is 110% of the scaled font height. For example, a font height of 20 gives
		' 22, raised to the image height if that is larger.
		Dim PointyRow As Integer = CInt(FontItem.GetHeight(g) * 1.1) 'Y length for all rows (lines) on this page
		If SubPointy > PointyRow Then PointyRow = SubPointy 'Use to increase row height so that the image will fit
		' Offsets are counted from MarginBoundsTop, starting at Ystart.
		Dim MarginBoundsTopCurrent As Integer = Report.Ystart '0 For report title, fixed number

		Dim FontHeadingY As Integer = CInt(FontItemBold.GetHeight(g))

		If NewPage Then
			If Not IsNothing(HoldReport) Then
				Dim Titles As New List(Of String)
				If Not Report.Titles Is Nothing Then Titles.AddRange(Report.Titles)
				If LsvEx.Tag <> "" Then Titles.Add(LsvEx.Tag)
				Select Case Report.Layout
					Case EnumReportHeading.ThreeLine, EnumReportHeading.Report
						For i = 0 To Titles.Count - 1
							Dim R = Titles.Item(i)
							If Report.ColorFlag Then g.FillRectangle(New SolidBrush(LsvEx.BackColor), New Rectangle(MarginBoundsLeft, MarginBoundsTop + MarginBoundsTopCurrent, MarginBoundsWidth, FontHeadingY * 1.25))
							ReportsCell(g, R, MarginBoundsLeft, MarginBoundsTop + MarginBoundsTopCurrent, MarginBoundsWidth, FontHeadingY, FontItemBold, HorizontalAlignment.Center, False, False, Report.ColorFlag, LsvEx.BackColor, LsvEx.ForeColor)
							MarginBoundsTopCurrent += FontHeadingY
						Next
						Select Case Report.Layout
							Case EnumReportHeading.ThreeLine
								MarginBoundsTopCurrent += FontHeadingY * 1.25 - FontHeadingY
							Case EnumReportHeading.Report
								MarginBoundsTopCurrent += FontHeadingY * 0.5

								If Not Report.HideHeaderDetailsFlag Then
									Dim Test As Date = Date.Now()
									' Date.Now is used while DateTime is still the default value.
									If Report.DateTime <> CDate("#1/1/0001 12:00:00 AM#") Then Test = Report.DateTime
									' MarginBoundsTopHeader starts at 0, so the date and page
									' number share the first title line, at its left and right
									' edges. The invariant culture keeps the format fixed whatever
									' the locale.
									ReportsCell(g, Test.ToString("MM/dd/yyyy", System.Globalization.DateTimeFormatInfo.InvariantInfo), MarginBoundsLeft, MarginBoundsTop + MarginBoundsTopHeader, MarginBoundsWidth, FontHeadingY, FontItem, HorizontalAlignment.Left, False, False, Report.ColorFlag, LsvEx.BackColor, LsvEx.ForeColor)
									ReportsCell(g, "Page: " + PageCount.ToString, MarginBoundsLeft + MarginBoundsWidth - 100, MarginBoundsTop + MarginBoundsTopHeader, 100, FontHeadingY, FontItem, HorizontalAlignment.Right, False, False, Report.ColorFlag, LsvEx.BackColor, LsvEx.ForeColor)
									MarginBoundsTopHeader += FontHeadingY
									MarginBoundsTopCurrent += FontHeadingY
									' The time goes under the date only when there is more than
									' one title.
									If Titles.Count > 1 Then 'Also daye time line
										ReportsCell(g, Test.ToString("hh:mmtt", System.Globalization.DateTimeFormatInfo.InvariantInfo), MarginBoundsLeft, MarginBoundsTop + MarginBoundsTopHeader, 100, FontHeadingY, FontItem, HorizontalAlignment.Left, False, False, Report.ColorFlag, LsvEx.BackColor, LsvEx.ForeColor)
										MarginBoundsTopHeader += FontHeadingY
									End If
								End If
						End Select
					Case EnumReportHeading.LeftRight
						If Report.ColorFlag Then g.FillRectangle(New SolidBrush(LsvEx.BackColor), New Rectangle(MarginBoundsLeft, MarginBoundsTop, MarginBoundsWidth, FontHeadingY * 1.25))
						Dim Sx As Integer = MarginBoundsWidth / 2
						' This layout needs at least two titles, including the list Tag. A third
						' title is not drawn; it only adds a second line of space.
						ReportsCell(g, Titles(0), MarginBoundsLeft, MarginBoundsTop, Sx, FontHeadingY, FontItemBold, HorizontalAlignment.Left, False, False, Report.ColorFlag, LsvEx.BackColor, LsvEx.ForeColor)
						ReportsCell(g, Titles(1), MarginBoundsLeft + MarginBoundsWidth - Sx, MarginBoundsTop, Sx, FontHeadingY, FontItemBold, HorizontalAlignment.Right, False, False, Report.ColorFlag, LsvEx.BackColor, LsvEx.ForeColor)
						If Titles.Count > 2 Then
							MarginBoundsTopCurrent += FontHeadingY * 2
						Else
							MarginBoundsTopCurrent += FontHeadingY * 1
						End If
				End Select
			End If

			'Print heading

			'Print group heading -Not used in Update manager
			If LsvEx.Items.Count > 0 AndAlso Report.GroupHeading Then
				MarginBoundsTopCurrent += FontHeadingY * 0.5
				Dim H As String = String.Empty
				Dim Ha As HorizontalAlignment
				' The group heading is taken from the first item on the page. With no group it
				' prints empty and left aligned.
				If Not LsvEx.Items(Itemx).Group Is Nothing Then
					H = LsvEx.Items(Itemx).Group.ToString
					Ha = LsvEx.Items(Itemx).Group.HeaderAlignment
				End If
				ReportsCell(g, H, MarginBoundsLeft, MarginBoundsTop + MarginBoundsTopCurrent, MarginBoundsWidth, FontHeadingY, FontItemBold, Ha, False, False, Report.ColorFlag, LsvEx.BackColor, LsvEx.ForeColor)

				MarginBoundsTopCurrent += FontHeadingY * 1.5
			End If
		Else
			'Continuation of items having already printed a lsvEx

			MarginBoundsTopCurrent = LastY
		End If 'Page heading

		'Draw column heading
		If Not LsvEx.HeaderStyle = ColumnHeaderStyle.None Then


			'Draw line above column heading
			g.DrawLine(New Pen(Color.Black, 1), MarginBoundsLeft, MarginBoundsTop + MarginBoundsTopCurrent, MarginBoundsLeft + MarginBoundsWidth, MarginBoundsTop + MarginBoundsTopCurrent)

			'Draw thick line under column heading
			If Report.ColorFlag Then g.FillRectangle(New SolidBrush(LsvEx.BackColor), New Rectangle(MarginBoundsLeft, MarginBoundsTop + MarginBoundsTopCurrent, MarginBoundsWidth, PointyRow * 1.25))
			For Each ch As System.Windows.Forms.ColumnHeader In LsvEx.Columns
				If ch.Width > 0 Then
					If LsvEx.SmallImageList IsNot Nothing AndAlso ch.ImageKey <> "" And ch.ImageKey <> "-1" Then
						Dim imageRectangle As New Point
						imageRectangle.Y = MarginBoundsTop + MarginBoundsTopCurrent
						imageRectangle.X = MarginBoundsLeft + SubPointX
						Select Case ch.TextAlign
							Case HorizontalAlignment.Right
								' The image is shifted by the space left after the image, to
								' follow the column's alignment.
								imageRectangle.X += (ch.Width - W(ch.Index))
							Case HorizontalAlignment.Center
								imageRectangle.X += (ch.Width - W(ch.Index)) / 2
						End Select
						g.DrawImage(LsvEx.SmallImageList.Images.Item(ch.ImageKey), imageRectangle)
					End If
					With HoldColumnXY(ch.Index)
						.X = MarginBoundsLeft + SubPointX
						.Y = MarginBoundsTop + MarginBoundsTopCurrent
					End With
					' Text starts after the image width. The next step then advances to make the
					' full step Width*Scale. For example, width 100, scale 1.2 and image 16 put
					' the text at +16 in a 120-wide box, and the next column at +120.
					SubPointX += W(ch.Index)
					ReportsCell(g, ch.Text, MarginBoundsLeft + SubPointX, MarginBoundsTop + MarginBoundsTopCurrent, ch.Width * Report.Scale, PointyRow, FontItemBold, ch.TextAlign, False, False, Report.ColorFlag, LsvEx.BackColor, LsvEx.ForeColor, 0)
					SubPointX += ch.Width * Report.Scale - W(ch.Index)
					With HoldColumnXY(ch.Index + 1)
						.X = MarginBoundsLeft + SubPointX
						.Y = MarginBoundsTop + MarginBoundsTopCurrent
					End With
				End If
			Next
			MarginBoundsTopCurrent += PointyRow 'Bump down to print detail lines line

			g.DrawLine(New Pen(LsvEx.ForeColor, 1), MarginBoundsLeft, MarginBoundsTop + MarginBoundsTopCurrent, MarginBoundsLeft + MarginBoundsWidth, MarginBoundsTop + MarginBoundsTopCurrent)

			MarginBoundsTopCurrent += PointyRow * 1.25 - PointyRow

		End If

		'Use itemx to index items on this specific page
		Dim NewLine As Integer
		Dim HoldGroupText As String = String.Empty
		While Itemx < LsvEx.Items.Count
			'Print the current item and move column by column across
			If HoldReport.LineGapBefore > 0 Then MarginBoundsTopCurrent += HoldReport.LineGapBefore
			NewLine += 1

			SubPointX = 0

			Dim LvwItem As ListViewItem = LsvEx.Items(Itemx)
			Dim HoldGridlines As Boolean = Report.HorizontalGridlines 'Gridlines are off

			Dim PointyTotal As Long = PointyRow
			If Not Report.GroupHeading And LsvEx.Groups.Count > 0 Then 'Test if group changing with subitem(0)
				If Not LvwItem.Group.Header = HoldGroupText Then
					' In custom group mode, 2.5 bold lines are reserved on a group change, so a
					' group line is never left at the bottom without an item under it.
					PointyTotal += FontItemBold.GetHeight(g) * 2.5 'Saves one line of printing after a group item
				End If
			End If

			' The offset is measured from the top margin. One bold line at the bottom is kept
			' free.
			If MarginBoundsTopCurrent + PointyTotal > MarginBoundsHeight - FontItemBold.GetHeight(g) Then Exit While 'Cannot print line as no space left

			'Check if group heading is changing , if so print heading and bump down 1 line
			If LsvEx.Groups.Count > 0 Then
				If Not LvwItem.Group.Header = HoldGroupText Then
					If Report.GroupHeading Then
						' With GroupHeading on, a group change after the first group on the page
						' ends the page, so the new group's heading starts the next page.
						' HoldGroupText is empty at each call, so the first group is always
						' accepted.
						If Not HoldGroupText = "" Then Exit While 'Change of heading no lines printed this page, just exit and we will print the heading next run
					Else
						'######################################Print group line in custom way######################################
						If NewLine > 1 Then MarginBoundsTopCurrent += FontItemBold.GetHeight(g)
						g.DrawString(LvwItem.Group.Header, FontItemBold, Brushes.Black, MarginBoundsLeft + W(0), MarginBoundsTop + MarginBoundsTopCurrent, New System.Drawing.StringFormat)
						MarginBoundsTopCurrent += FontItemBold.GetHeight(g)
						g.DrawLine(New Pen(Color.Black, 1), MarginBoundsLeft, MarginBoundsTop + MarginBoundsTopCurrent, MarginBoundsLeft + 200, MarginBoundsTop + MarginBoundsTopCurrent)
						MarginBoundsTopCurrent += FontItemBold.GetHeight(g) * 0.5
					End If
					HoldGroupText = LvwItem.Group.Header
				End If
			End If

			'Print each subitem
			Dim HoldToPrint As Boolean = False 'Set to true if bold
			If Report.ColorFlag Then g.FillRectangle(New SolidBrush(LvwItem.BackColor), New Rectangle(MarginBoundsLeft, MarginBoundsTop + MarginBoundsTopCurrent, MarginBoundsWidth, PointyRow))

			For Each ch As ColumnHeader In LsvEx.Columns
				With ch
					If .Width > 0 Then 'Column printed

						'Get subitem info
						Dim LsvItm As ListViewEx.ListViewExItem = ModListViewEx.LsvSubitemGet(LvwItem, .Index)

						'Print image if present in items
						If LsvItm.Iimage >= 0 Then
							Dim imageRectangle As New Point
							imageRectangle.Y = MarginBoundsTop + MarginBoundsTopCurrent
							imageRectangle.X = MarginBoundsLeft + SubPointX
							g.DrawImage(LsvEx.SmallImageList.Images.Item(LsvItm.Iimage), imageRectangle)
						End If
						SubPointX += W(.Index) 'Move to next column

						' In an image column, numeric text is not printed over the image.
						If LsvItm.Iimage >= 0 And IsNumeric(LvwItem.SubItems(.Index).Text) Then
							'Don't print number into image column 1st number
						Else
							If Not LvwItem.SubItems(.Index).Text = "" Then

								'Print text
								If LvwItem.SubItems(.Index).Text.StartsWith(">") Then HoldToPrint = True 'first line to print add
								Dim LsvItmFont As Font
								If LvwItem.UseItemStyleForSubItems Then
									LsvItmFont = LvwItem.Font
								Else
									LsvItmFont = LvwItem.SubItems(.Index).Font
								End If
								Dim NewFont As Font = FontSet(LsvItmFont.Name, LsvItmFont.Size * Report.Scale, LsvItmFont.Bold, LsvItmFont.Italic, LsvItmFont.Underline)
								ReportsCell(g, LvwItem.SubItems(.Index).Text, MarginBoundsLeft + SubPointX, MarginBoundsTop + MarginBoundsTopCurrent, .Width * Report.Scale, PointyRow, NewFont, .TextAlign, False, False, Report.ColorFlag, LvwItem.SubItems(.Index).BackColor, LvwItem.SubItems(.Index).ForeColor, 0)
								NewFont.Dispose()

							End If

						End If
						SubPointX += .Width * Report.Scale - W(.Index)		' - Report.Scale does not affect the image
					Else
						'Print line or dots hold pointy current to NOT move down one full line
						Dim SizeDivider As Integer = 1
						If Report.DividerSize > 0 Then SizeDivider = Report.DividerSize
						Dim ColorDivider As Color = Color.Black
						' An empty Color compares equal to Nothing, so an unset DividerColor stays
						' black.
						If Report.DividerColor <> Nothing Then ColorDivider = Report.DividerColor
						Dim GapDivider As Integer = PointyRow / 2
						If Report.DividerGap > 0 Then GapDivider = Report.DividerGap
						'Determine if space column has a print code, this will only return a print code of length 1 for the first column with a print code
						Select Case LsvEx.Items(Itemx).SubItems(.Index).Name
							Case "PrintCodes"
								Dim Test As String = LsvEx.Items(Itemx).SubItems(.Index).Text
								If Test.Contains(ReportPrintCodeDividerBlank) Then MarginBoundsTopCurrent += GapDivider
								If Test.Contains(ReportPrintCodeBracketLine) Then
									Dim LineGap As Integer = GapDivider
									MarginBoundsTopCurrent += LineGap
									' The divider sits one row below the current offset, inside a
									' gap added above and below it.
									g.DrawLine(New Pen(ColorDivider, SizeDivider), MarginBoundsLeft, MarginBoundsTop + MarginBoundsTopCurrent + PointyRow, MarginBoundsLeft + MarginBoundsWidth, MarginBoundsTop + MarginBoundsTopCurrent + PointyRow)
									MarginBoundsTopCurrent += LineGap
								End If

								If Test.Contains(ReportPrintCodeGridline) Then HoldGridlines = True
								' Solid wins over dots when both codes are present. Either one
								' turns off the gridline for this row.
								Select Case True
									Case Test.IndexOf(ReportPrintCodeDividerSolid) >= 0
										MarginBoundsTopCurrent += GapDivider
										g.DrawLine(New Pen(ColorDivider, SizeDivider), MarginBoundsLeft, MarginBoundsTop + MarginBoundsTopCurrent + PointyRow, MarginBoundsLeft + MarginBoundsWidth, MarginBoundsTop + MarginBoundsTopCurrent + PointyRow)
										MarginBoundsTopCurrent += GapDivider
										HoldGridlines = False 'Force a linebreak if using dots
									Case Test.IndexOf(ReportPrintCodeDividerDots) >= 0
										MarginBoundsTopCurrent += GapDivider
										Dim Pen As New Pen(ColorDivider, SizeDivider)
										Pen.DashStyle = Drawing2D.DashStyle.Dot
										g.DrawLine(Pen, MarginBoundsLeft, MarginBoundsTop + MarginBoundsTopCurrent + PointyRow, MarginBoundsLeft + MarginBoundsWidth, MarginBoundsTop + MarginBoundsTopCurrent + PointyRow)
										MarginBoundsTopCurrent += GapDivider
										HoldGridlines = False
								End Select
								' The new-page code ends the page at this row. Itemx moves past
								' it, so the next page starts with the following item.
								If Test.Contains(ReportPrintCodeNewpage) Then
									Itemx += 1
									PrintedItems += 1
									Test = Test.Replace(ReportPrintCodeNewpage, "")
									Exit While
								End If
						End Select
					End If
				End With
				' This keeps the bottom of each column at the latest row. The vertical gridlines
				' drawn after the page therefore end at the last row printed.
				HoldColumnXY(ch.Index).Height = MarginBoundsTop + MarginBoundsTopCurrent + PointyRow
				If ch.Width > 0 Then HoldColumnXY(ch.Index + 1).Height = MarginBoundsTop + MarginBoundsTopCurrent + PointyRow
			Next
			'End of one line
			MarginBoundsTopCurrent += PointyRow
			Itemx += 1 'Move to next item for following loop

			PrintedItems += 1 'One more item printed
			If HoldGridlines And HoldToPrint = False Then

				' Report is passed by value, so this default does not change HoldReport.
				If Report.GridlinesSize = 0 Then Report.GridlinesSize = 1
				Dim ColorLine As Color = Color.Gray
				If Not Report.GridlinesColor = Nothing Then
					ColorLine = Report.GridlinesColor
					' The gray default is used unless a color is set. A set color that matches the
					' row background falls back to the row's text color, so the line stays
					' visible.
					If LvwItem.BackColor = ColorLine Then ColorLine = LvwItem.ForeColor 'If they are the same, set color to fore
				End If

				g.DrawLine(New Pen(ColorLine, Report.GridlinesSize), MarginBoundsLeft, MarginBoundsTop + MarginBoundsTopCurrent, MarginBoundsLeft + MarginBoundsWidth, MarginBoundsTop + MarginBoundsTopCurrent) 'Make thicker than the rest

			End If
			' This stores the offset so that a following list on the same page continues from
			' here.
			LastY = MarginBoundsTopCurrent
		End While
		If HoldReport.Roundx > 0 Then
			Dim FontX As New Font("Arial", 75, FontStyle.Bold)
			Dim SizeX = 175
			' The 175-unit badge is centered on MarginLeft plus half the width. Its top is 140
			' units above MarginBoundsHeight, so 35 units reach below it. It is drawn on every
			' call for the page.
			Dim RectX As New Rectangle(HoldReport.MarginLeft + MarginBoundsWidth / 2 - SizeX / 2, MarginBoundsHeight - (SizeX * 0.8), SizeX, SizeX)
			g.FillEllipse(New SolidBrush(Color.DarkGray), RectX)
			Dim format As New StringFormat(StringFormatFlags.NoWrap)
			format.LineAlignment = StringAlignment.Center
			format.Alignment = StringAlignment.Center
			Dim C As Single = 4
			' The text box is moved down 4 units to balance the digits inside the circle.
			g.DrawString(HoldReport.Roundx.ToString, FontX, New SolidBrush(Color.White), New Rectangle(RectX.X, RectX.Y + C, RectX.Width, RectX.Height - C), format)
		End If

	End Sub

	Public Sub ReportsCell(g As Graphics,
	   Arg As String,
	   X As Single,
	   Y As Single,
	   Width As Single,
	   Height As Single,
	   InFont As Font,
	   Align As HorizontalAlignment,
	   CenterVertically As Boolean,
	   ShrinkToFit As Boolean,
	   ColorFlag As Boolean,
	   ByVal Backcolor As Color,
	   ByVal Forecolor As Color,
	   Optional BorderWidth As Integer = 0)


		If ColorFlag Then
			g.FillRectangle(New SolidBrush(Backcolor),
				New Rectangle(X,
				 Y,
				 Width,
				 Height))
		Else
			'Draw the cell border
			If BorderWidth > 0 Then
				Dim myPen As New Pen(New SolidBrush(Backcolor), BorderWidth)
				g.DrawRectangle(myPen,
				   New Rectangle(X,
					Y,
					Width,
					Height * 0.95))
			End If

			'Use black foreground when multiple colors are not wanted
			Forecolor = Color.Black
		End If


		'Write the text
		If Arg <> "" Then
			Dim Sf As New StringFormat
			Select Case True
					'Text after the closing ">" is printed centered across the page in bold italic
				Case Arg.StartsWith("<")
					' With no ">", IndexOf gives -1, so the whole text is kept, including the "<".
					Arg = Arg.Substring(Arg.IndexOf(">") + 1)
					Sf.Alignment = StringAlignment.Center
					Dim PrintFont As New Font("Arial", InFont.Size, FontStyle.Bold Or FontStyle.Italic)
					' This ignores X and Width and centers across a fixed band 850 wide starting
					' at 0.
					g.DrawString(Arg, PrintFont, New SolidBrush(Forecolor), New Rectangle(0, Y, 850, Height), Sf)
					PrintFont.Dispose()
				Case Arg.StartsWith(">")

					'No centering, wrapping or conserve
					Arg = Arg.Substring(1)
					Sf.Alignment = StringAlignment.Near
					' This is drawn at a point with no box, so long text is neither wrapped nor
					' clipped.
					g.DrawString(Arg, InFont, New SolidBrush(Forecolor), X, Y, Sf)

				Case Else
					'Normal printing:includes center
					Select Case Align
						Case HorizontalAlignment.Left

							Sf.Alignment = StringAlignment.Near
						Case HorizontalAlignment.Right

							Sf.Alignment = StringAlignment.Far
						Case HorizontalAlignment.Center

							Sf.Alignment = StringAlignment.Center
							Sf.LineAlignment = StringAlignment.Center
					End Select


					Dim NewFont As New Font(InFont, InFont.Style)
					If ShrinkToFit Then
						'This reduces the size of the font to make ALL the text fit in the current cell (see below also) 
						If g.MeasureString(Arg, NewFont).Width > Width * 0.98 Then
							NewFont = ReportsCellScaleFont(g, Arg, New Rectangle(X, Y, Width, Height), InFont) 'Subrotine
						End If
					End If

					Dim bumpY As Integer = 0
					'Vertical centering
					If CenterVertically Then
						Dim Size As New SizeF(Width, Height)
						Dim TextSize = g.MeasureString(Arg, NewFont, Size)
						' For example, height 30 and text height 20 give floor(15 - 10) - 2 = 3.
						bumpY = CInt(Math.Floor(Height / 2 - TextSize.Height / 2) - 2)
					End If

					g.DrawString(Arg, NewFont, New SolidBrush(Forecolor), New Rectangle(X, Y + bumpY, Width, Height), Sf)
					NewFont.Dispose()

			End Select

		End If

	End Sub


	Function ReportsCellScaleFont(g As Graphics, ByVal Text As String, Rect As RectangleF, ByVal InFont As Font) As Font

		'Find the largest font that will fit in the specified area of the printer's graphic object.
		Dim try_size As Single = 20
		Dim NewFont As Font = InFont
		Dim W As Single = g.MeasureString(Text, InFont).Width
		Dim H As Single = g.MeasureString(Text, InFont).Height


		' The size is scaled by the width ratio only; height does not decide it. For example, text
		' 150 wide in a 100-wide cell at size 12 gives size 8.
		try_size = Rect.Width / W * InFont.Size

		Return New Font(InFont.FontFamily, try_size, InFont.Style)  'new size found   

	End Function

End Module
