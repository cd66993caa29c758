' Builds the printable markup for one quiz question in several competition layouts, with one
' private function per layout, plus a helper that tags a question with its verse's memory club.
' Each function receives the question record (Qd), a display number string and the format
' settings. It appends a header, the question and an answer block to one string, as either RTF
' codes or ├…┤ tokens for the Rtz scheme. Indent positions come from FormatSettings.Tabs(1) to
' Tabs(4). Several layouts build the answer block by passing the record through ModQues.QuesMap
' and then ModQues.QuesAnsverses.
Partial Module ModQues

  Private Function QuesFormat_JBQ(ByVal MarkupScheme As ModRtz.EnumMarkupScheme, ByVal Qd As StructQuesQd, ByVal QuesNbr As String, ByVal FormatSettings As StructQuesFormatSettings) As String
    Dim Question As String = Qd.Question
    Dim Ques As String
    If FormatSettings.PreJumpUnderline Then
      ' Only a slash after the first character triggers the split, because x > 0 excludes a slash
      ' at index 0.
      Dim x = Qd.Question.IndexOf("/")
      If x > 0 Then
        ' The text before the first slash gets a thick highlight bar and bold. For "Who built/ the
        ' ark", "Who built" is highlighted and "/ the ark" follows unhighlighted.
        Question = ModRtz.RtzBarHighONx(ModRtz.EnumBarStyle.Thick, CType(ModRtz.RtzColorGet(ModSettings.EnumSettingsColors.Highlight5_Green_Orange, FormatSettings.ColorFlag), ModSettings.EnumSettingsColors), False) & "├\b1┤" & Qd.Question.Substring(0, x) & "├BarHighOFF┤├\b0┤" & Qd.Question.Substring(x)
        ' Every slash in the rebuilt string becomes a bold red slash, and the colour then returns
        ' to black.
        Question = Question.Replace("/", ModRtz.RtzColorx(ModSettings.EnumSettingsColors.Red, FormatSettings.ColorFlag) & "├\b1┤/├\b0┤" & ModRtz.RtzColorx(ModSettings.EnumSettingsColors.Black, FormatSettings.ColorFlag))
      End If
    Else
      ' Without the pre-jump setting, the slashes are markers only and are removed entirely.
      Question = Question.Replace("/", "")
    End If

    Ques = "├\b1┤" & QuesNbr
    If MarkupScheme = ModRtz.EnumMarkupScheme.Rtf Then
      ' RTF hanging indent: the negative first-line indent equals the left indent, so the number
      ' sits at the margin and the text wraps at the tab. Tabs are scaled by 15 into the twip
      ' values that \fi and \li expect, so Tabs(2)=40 gives \fi-600\li600.
      Ques &= "\fi" & (-1 * FormatSettings.Tabs(2) * 15).ToString & "\li" & (FormatSettings.Tabs(2) * 15).ToString & "\tab "
    Else
      Ques &= "├Li" & FormatSettings.Tabs(2).ToString & "┤"
    End If
    ' The point value is (Points + 1) * QuesJeopardyBonusMax. For example, Points=1 with a maximum
    ' of 10 would print "20 points."
    Ques &= ModRtz.RtzColorx(ModSettings.EnumSettingsColors.QuesHeader, FormatSettings.ColorFlag) & ((Qd.Points + 1) * QuesJeopardyBonusMax).ToString & " points. ├\b0┤"
    Ques &= ModRtz.RtzColorx(ModSettings.EnumSettingsColors.Used0, FormatSettings.ColorFlag) & Question & vbLf & "├Halfline┤"

    'Answer
    If Qd.Answer <> "" Then
      ' AnswerEdited separates answer lines with ¶, and both markup branches below split on that
      ' character.
      Dim QuesMapAnswer As StructQuesMapAnswerJBQ = QuesMapAnswerJb(Qd, FormatSettings.ShowAlternate, FormatSettings.ShowId)
      Dim Section As String = QuesMapAnswer.AnswerEdited

      Select Case MarkupScheme
        Case ModRtz.EnumMarkupScheme.Rtf

          For i As Integer = 0 To Section.Split("¶").Length - 1
            ' Ques already holds the number and question here, so this test always passes and only
            ' SameLineAns decides whether each segment starts a new line.
            If Ques <> "" Then
              If FormatSettings.SameLineAns = False Then
                Ques &= vbLf
              End If
            End If
            Dim TabX As String = String.Empty
            ' Only the first segment is labelled "A:". Later segments get an extra tab so that
            ' they line up under the first answer's text.
            If i = 0 Then
              Ques &= "\tab A:"
            Else
              TabX = "\tab "
            End If
            Ques &= "\fi" & (-1 * FormatSettings.Tabs(3) * 15).ToString & "\li" & (FormatSettings.Tabs(3) * 15).ToString & "\tab " & TabX & Section.Split("¶")(i)
          Next

        Case ModRtz.EnumMarkupScheme.Rtz
          Dim AnsverseColumns As String = String.Empty    'Columns Test
          ' Columns are attempted only for multi-line answers with IDs hidden and the UseColumns
          ' setting on.
          If FormatSettings.UseColumns AndAlso Section.Contains("¶") And FormatSettings.ShowId = False And MarkupScheme <> ModRtz.EnumMarkupScheme.Rtf Then
            Dim ColumnOK As Boolean = True
            Dim MaxWidth As Integer = FormatSettings.Tabs(4) - FormatSettings.Tabs(3)
            Dim List As String() = Section.Split("¶")
            For Each ItemXc As String In List
              Dim WidthX As Integer = CInt(ModCommon.MeasureWidth(ItemXc, ModRtz.PrintFont))
              ' Each item may overrun the column width Tabs(4)-Tabs(3) by up to 10%. A width of
              ' 100 accepts items up to 110, and one wider item cancels the column layout for the
              ' whole answer.
              If WidthX > (MaxWidth * 1.1) Then
                ColumnOK = False
              End If
            Next

            If ColumnOK Then
              ' Int(n/2 + 0.9) rounds half the count up, so the left column takes any odd item.
              ' For 5 items StartX=3 and the rows are (0,3), (1,4), (2). For 4 items StartX=2.
              Dim StartX As Integer = CInt(Int((List.Length / 2) + 0.9))
              For i As Integer = 0 To StartX - 1 Step 1
                ModCommon.StringAddDelim(AnsverseColumns, vbLf)
                ' Each row places the left item at Tabs(3) and, when one exists, the item StartX
                ' further down the list at Tabs(4). Rows are separated by vbLf.
                AnsverseColumns &= "├X" & FormatSettings.Tabs(3).ToString & "┤" & List(i)
                If (i + StartX) < List.Length Then
                  AnsverseColumns &= "├X" & FormatSettings.Tabs(4).ToString & "┤" & List(i + StartX)
                End If
              Next
            End If
          End If
          If AnsverseColumns <> "" Then
            ' The column text holds no ¶, so the replacement below leaves it unchanged.
            Section = AnsverseColumns
          End If

          Dim Prefix As String = "├ZTab" & FormatSettings.Tabs(2).ToString & "┤"
          Dim Tab3 As String = "├Li" & FormatSettings.Tabs(3).ToString & "┤"
          ' Each ¶ becomes a line break re-indented to Tabs(3), so continuation lines align under
          ' the first answer line.
          Section = ModCommon.StringReplaceAll(Section, "¶", vbLf & Tab3)
          Ques &= Prefix & "├\b1┤A.├\b0┤" & Tab3 & Section
      End Select
    End If

    Return Ques
  End Function

  Private Function QuesFormat_PH(ByVal MarkupScheme As ModRtz.EnumMarkupScheme, ByVal Qd As StructQuesQd, ByVal QuesNbr As String, ByVal FormatSettings As StructQuesFormatSettings) As String
    Dim ForString As String = "For "
    ' With no number, "For " is dropped so the title does not start with a dangling preposition.
    If QuesNbr = String.Empty Then ForString = String.Empty
    Dim Category As String = String.Empty
    If FormatSettings.ShowCategory Then
      ' A positive category id is looked up and upper-cased; zero or negative falls back to the
      ' free-text CategoryName.
      If Qd.Category > 0 Then
        Category = QuesCategoryTitle(ModCommon.ModInfo.Orgcodex, 0, Qd.Category, False, False).ToUpper
      Else
        Category = Qd.CategoryName
      End If
      Category &= " category. "
    End If
    ' Tildes are stripped from the header before it goes into the title.
    Qd.Header = Qd.Header.Replace("~", "")
    Dim Title As String = QuesNbr & Category & ForString & Qd.Header
    ' Trim removes the leading or trailing space left when the number or category is empty.
    Dim Ques As String = ModRtz.RtzColorx(ModSettings.EnumSettingsColors.QuesHeader, FormatSettings.ColorFlag) & "├\b1┤" & Title.Trim & "├\b0┤" & vbLf

    Select Case MarkupScheme
      Case ModRtz.EnumMarkupScheme.Rtf
        ' Hanging indent at Tabs(1), scaled by 15 for RTF, so "Question:" sits at the margin and
        ' wraps align at the tab.
        Dim TabSpace1 As Object = FormatSettings.Tabs(1) * -15
        Dim TabSpace2 As Object = FormatSettings.Tabs(1) * 15
        Ques &= "\fi" & CStr(TabSpace1) & "\li" & CStr(TabSpace2)
        Ques &= ModRtz.RtzColorx(ModSettings.EnumSettingsColors.Used0, FormatSettings.ColorFlag) & "├\b1┤Question:├\b0┤\tab " & Qd.Question & vbLf
      Case ModRtz.EnumMarkupScheme.Rtz
        Ques &= ModRtz.RtzColorx(ModSettings.EnumSettingsColors.Used0, FormatSettings.ColorFlag) & "├\b1┤Question:├\b0┤" & "├Li" & FormatSettings.Tabs(1).ToString & "┤" & Qd.Question & vbLf
    End Select

    Dim QuesMap As StructQuesMap = ModQues.QuesMap(Qd)
    ' The answer block is rendered from the question map with no Graphics object.
    Ques &= ModQues.QuesAnsverses(Nothing, MarkupScheme, FormatSettings, Qd, QuesMap, True, False, False, "", "")
    Return Ques
  End Function

  Private Function QuesFormat_UPCI(ByVal MarkupScheme As ModRtz.EnumMarkupScheme, ByVal g As Graphics, ByVal Qd As StructQuesQd, ByVal Qi As StructQuesQi, ByVal QuesNbr As String, ByVal FormatSettings As StructQuesFormatSettings) As String
    Dim BoldMark As String = String.Empty
    Dim BoldMarkX As String = String.Empty
    If FormatSettings.BoldAll Then
      BoldMark = "├\b1┤"
      BoldMarkX = "├\b0┤"
    End If

    'PRE
    Dim QuesPer As String = String.Empty
    ' Only the first question of a set gets the set prefix and the point value. For example,
    ' Setx=3 gives "3/" before the number, and the header gains "<points>P ".
    If Qi.SetQuesPer = 0 Then  'only do the first Ques in a SetQues
      If Qd.Setx > 0 Then
        QuesPer = Qd.Setx.ToString & "/"
      End If
      Qd.Header = ((Qd.Points + 1) * QuesJeopardyBonusMax).ToString & "P " & Qd.Header
    End If

    'Answerse
    Dim AnsverseX As String = String.Empty
    ' Multiple-choice, Feud and Puzzle questions get no answer list; every other kind is mapped
    ' and rendered with the supplied Graphics.
    Select Case Qd.Kind
      Case ModQuestionxs.EnumQuesKinds.MultipleChoice, ModQuestionxs.EnumQuesKinds.Feud, ModQuestionxs.EnumQuesKinds.Puzzle
      Case Else
        Dim QuesMap As StructQuesMap = ModQues.QuesMap(Qd)
        AnsverseX = ModQues.QuesAnsverses(g, MarkupScheme, FormatSettings, Qd, QuesMap, True, False, False, "", "")
        ' A non-empty answer list starts on its own line, and references in it are passed through
        ' RefNonBreak.
        If AnsverseX <> "" Then
          AnsverseX = vbLf + AnsverseX
          AnsverseX = ModSt.RefNonBreak(AnsverseX)
        End If
    End Select

    Dim Ques As String = ModRtz.RtzFontx(ModSettings.EnumSettingsFonts.Printed, CSng(FormatSettings.FontSize.ToString), -1, 0, 0)
    Select Case MarkupScheme
      Case ModRtz.EnumMarkupScheme.Rtf
        ' In this RTF branch the indents scale by FontSize instead of 15. Tabs(2)=3 at size 12
        ' gives \fi-36\li36\tx36.
        Dim ScPitchx As Integer = CInt(FormatSettings.Tabs(2) * FormatSettings.FontSize)
        Ques &= "\pard\fi-" & ScPitchx.ToString & "\li" & ScPitchx.ToString & "\tx" & ScPitchx.ToString & " " & ModRtz.RtzFontx(ModSettings.EnumSettingsFonts.Printed, CSng(FormatSettings.FontSize.ToString), -1, 0, 0) & QuesPer & QuesNbr & "\tab " & ModRtz.RtzFontx(ModSettings.EnumSettingsFonts.Printed, CSng(FormatSettings.FontSize.ToString), -1, 0, 0)
        Ques &= (Qd.Header & " " & Qd.Question).TrimStart & vbCrLf
        If FormatSettings.SkipLineBetweenQuesAns Then Ques &= "├Halfline┤"

        Dim ScPitchA As Integer = CInt(FormatSettings.Tabs(3) * FormatSettings.FontSize)
        ' The answer paragraph keeps its left indent at Tabs(3) but starts its first line back at
        ' the Tabs(2) position. With Tabs(2)=3, Tabs(3)=6 and size 12, li=72 and fi=-36, so "ANS."
        ' starts at 36.
        Dim IndentA As Integer = CInt(ScPitchA - (FormatSettings.Tabs(2) * FormatSettings.FontSize))
        Ques &= "\pard\fi-" & IndentA.ToString & "\li" & ScPitchA.ToString & "\tx" & ScPitchA.ToString & " " & BoldMark & "ANS.\tab " & Qd.Answer & BoldMarkX & AnsverseX
      Case ModRtz.EnumMarkupScheme.Rtz
        ' A clone is used so the shifts below do not alter the Tabs array held by FormatSettings.
        Dim Tabs() As Integer = CType(FormatSettings.Tabs.Clone, Integer())
        ' With no number there is no number column, so the question and answer indents move left
        ' by Tabs(1).
        If QuesNbr = "" Then
          Tabs(2) -= FormatSettings.Tabs(1)
          Tabs(3) -= FormatSettings.Tabs(1)
        Else
          Dim Pictx As New PictureBox
          Dim Bitx As Bitmap = Nothing
          Dim g2 As Graphics = ModCommon.GraphicsInit(20, 20, Color.White, Bitx)
          ' The number is right-justified within the first Tabs(1) of width using a temporary
          ' 20x20 drawing surface, and that surface and its bitmap are disposed straight after.
          Ques &= ModRtz.RtzJustify(g2, HorizontalAlignment.Right, QuesNbr, 0, FormatSettings.Tabs(1), "")
          g2.Dispose()
          If Bitx IsNot Nothing Then Bitx.Dispose()
          Pictx.Dispose()
        End If
        Ques &= "├Li" & Tabs(2).ToString & "┤"
        If Qd.Header <> "" Then Ques &= ModRtz.RtzColorx(ModSettings.EnumSettingsColors.QuesHeader, FormatSettings.ColorFlag) & Qd.Header & " "
        Ques &= ModRtz.RtzColorx(ModSettings.EnumSettingsColors.Used0, FormatSettings.ColorFlag)
        Ques &= "├\b0┤"
        Ques &= BoldMark & Qd.Question & BoldMarkX & vbCrLf
        If FormatSettings.SkipLineBetweenQuesAns Then Ques &= "├Halfline┤"

        Dim AnswerAlternate As String = Qd.Answer
        ' In breakdown mode, each reference found in the answer is followed by "(locator-section)"
        ' of its high verse.
        If ModSt.ForceBreakdownMode Then
          Dim RefxRx As ModSt.StructRef() = ModSt.RefGet(Qd.Answer, False, False, False)      'Breakdown reference
          If RefxRx IsNot Nothing Then
            ' Replacements run from the last reference to the first, because each one lengthens
            ' the text and would shift the stored Posi of any reference after it.
            For i As Integer = RefxRx.Length - 1 To 0 Step -1
              Dim RefxString As String = RefxRx(i).Ref & " " & "(" & ModSt.TextData.Verses(RefxRx(i).RefxHigh)._Locator.ToString & "-" & ModSt.TextData.Verses(RefxRx(i).RefxHigh)._SectionId & ")"
              AnswerAlternate = ModCommon.MidEquals(AnswerAlternate, RefxRx(i).Posi, RefxRx(i).Ref.Length, RefxString)
            Next
          Else
            ' If the answer contains no reference, the locator and section of the question's own
            ' low verse are appended instead.
            AnswerAlternate = AnswerAlternate & " " & "(" & ModSt.TextData.Verses(Qd.RefxLow)._Locator.ToString & "-" & ModSt.TextData.Verses(Qd.RefxLow)._SectionId & ")"
          End If
        End If

        ' "ANS." sits at Tabs(2) and the answer text wraps at Tabs(3).
        Ques &= "├ZTab" & Tabs(2).ToString & "┤" & BoldMark & "ANS." & "├Li" & Tabs(3).ToString & "┤" & AnswerAlternate & BoldMarkX
        Ques &= AnsverseX
    End Select

    If FormatSettings.ShowAuthor Then
      Dim Filenamex As String = "Unknown Author"
      ' The author name is indexed by XDbx. When the list is missing or XDbx is past its end, the
      ' name stays "Unknown Author".
      If FormatSettings.Filenames IsNot Nothing Then
        If Qd.XDbx < FormatSettings.Filenames.Count Then
          Filenamex = FormatSettings.Filenames(Qd.XDbx)
        End If
      End If
      ' The byline is set at 80% of the font size, and the full size is restored afterwards.
      Ques &= vbLf & ModRtz.RtzFontx(ModSettings.EnumSettingsFonts.Printed, CSng(FormatSettings.FontSize * 0.8), 0, -1, 0) & "{by " & Filenamex & "}" & ModRtz.RtzFontx(ModSettings.EnumSettingsFonts.Printed, FormatSettings.FontSize, 0, 0, 0)
    End If
    Return Ques
  End Function

  Private Function QuesFormat_AACS(ByVal MarkupScheme As ModRtz.EnumMarkupScheme, ByVal Qd As StructQuesQd, ByVal QuesNbr As String, ByVal FormatSettings As StructQuesFormatSettings) As String
    Dim TabsX() As Integer = FormatSettings.Tabs

    ' The header shows the code for the question's kind in bold rather than a header text.
    Dim Ques As String = ModRtz.RtzColorx(ModSettings.EnumSettingsColors.QuesHeader, FormatSettings.ColorFlag) & "├\b1┤" & QuesKindToCode(Qd.Kind) & "├\b0┤"
    Select Case MarkupScheme
      Case ModRtz.EnumMarkupScheme.Rtf
        Dim TabSpace1 As Object = FormatSettings.Tabs(2) * -15
        Dim TabSpace2 As Object = FormatSettings.Tabs(2) * 15
        Ques &= "\fi" & CStr(TabSpace1) & "\li" & CStr(TabSpace2) & "\tab "
        If QuesNbr <> "" Then Ques &= QuesNbr.Trim
        Ques &= "\tab " & ModRtz.RtzColorx(ModSettings.EnumSettingsColors.Used0, FormatSettings.ColorFlag) & Qd.Question & vbLf
      Case ModRtz.EnumMarkupScheme.Rtz
        ' The number goes at the Tabs(1) tab stop and the question wraps at Tabs(2).
        Ques &= "├ZTab" & FormatSettings.Tabs(1).ToString & "┤" & QuesNbr.ToString
        Ques &= "├Li" & FormatSettings.Tabs(2).ToString & "┤" & ModRtz.RtzColorx(ModSettings.EnumSettingsColors.Used0, FormatSettings.ColorFlag) & Qd.Question & vbLf
    End Select

    Dim QuesMap As StructQuesMap = ModQues.QuesMap(Qd)
    Ques &= ModQues.QuesAnsverses(Nothing, MarkupScheme, FormatSettings, Qd, QuesMap, True, False, False, "", "")

    FormatSettings.Tabs = TabsX
    Return Ques
  End Function

  Private Function QuesFormat_FM(ByVal MarkupScheme As ModRtz.EnumMarkupScheme, ByVal Qd As StructQuesQd, ByVal QuesNbr As String, ByVal FormatSettings As StructQuesFormatSettings) As String
    Dim Ques As String = ModRtz.RtzColorx(ModSettings.EnumSettingsColors.QuesHeader, FormatSettings.ColorFlag)
    If QuesNbr <> "" Then Ques &= QuesNbr
    Dim Header As String = String.Empty
    ' A non-empty header is shown in bold inside parentheses, just before the question.
    If Qd.Header <> "" Then Header = "├\b1┤(" & Qd.Header & ") " & "├\b0┤"

    Ques &= "├Li" & FormatSettings.Tabs(1).ToString & "┤" & Header & Qd.Question
    If Qd.Answer <> "" Then
      Dim QuesMap As StructQuesMap = ModQues.QuesMap(Qd)
      Ques &= ModQues.QuesAnsverses(Nothing, MarkupScheme, FormatSettings, Qd, QuesMap, True, False, False, "", "")
    End If
    Return Ques
  End Function

  Private Function QuesFormat_BQF(ByVal MarkupScheme As ModRtz.EnumMarkupScheme, ByVal Qd As StructQuesQd, ByVal QuesNbr As String, ByVal FormatSettings As StructQuesFormatSettings) As String
    ' Bracketed parts of the answer are removed and the result is trimmed.
    Qd.Answer = ModCommon.BracketsDelete("[]", Qd.Answer, "", 0, -1, False).Trim
    ' With the same-line setting, the answer joins the question line and is cleared, which skips
    ' the answer block below.
    If FormatSettings.SameLineHQA Then
      Qd.Question &= "  " & Qd.Answer
      Qd.Answer = ""
    End If

    Dim Pitch1 As Integer
    ' Pitch1 is Tabs(1) only when there is no number, which shifts every indent left by the number
    ' column. With Tabs(1)=30, Tabs(2)=60 and no number, the question starts at 0 and the answer
    ' text at 30.
    If QuesNbr = String.Empty Then
      Pitch1 = FormatSettings.Tabs(1)
    End If
    Dim Ques As String = ModRtz.RtzColorx(ModSettings.EnumSettingsColors.QuesHeader, FormatSettings.ColorFlag)
    If QuesNbr <> "" Then Ques &= QuesNbr
    Ques = Ques & "├Li" & (FormatSettings.Tabs(1) - Pitch1).ToString & "┤"
    ' The full verse reference comes first, then a comma, then the question.
    Ques &= ModSt.RefxFormat(Qd.RefxLow, 0, ModSt.EnumRefStyle.Full) & ", " & ModRtz.RtzColorx(ModSettings.EnumSettingsColors.Used0, FormatSettings.ColorFlag) & Qd.Question
    If Qd.Answer <> "" Then
      Ques &= vbLf
      If FormatSettings.SkipLineBetweenQuesAns Then Ques &= "├Halfline┤"
      ' Line feeds are removed so the answer stays in a single paragraph after the "A." label.
      Ques &= "├ZTab" & (FormatSettings.Tabs(1) - Pitch1).ToString & "┤" & "A." & "├Li" & (FormatSettings.Tabs(2) - Pitch1).ToString & "┤" & Qd.Answer.Replace(vbLf, "")
    End If
    If FormatSettings.ShowVerse Then
      ' The verse text follows on its own line at 80% of the font size, marked with a bullet.
      Ques &= vbLf & "├Li" & (FormatSettings.Tabs(1) - Pitch1).ToString & "┤" & ModRtz.RtzFontx(FormatSettings.Fontx, CSng(FormatSettings.FontSize * 0.8), 0, 0, 0)
      Ques &= "• " & ModSt.TextData.Verses(Qd.RefxLow).Text
    End If
    If FormatSettings.DividerBetweenQues Then Ques &= "├Halfline┤"
    Return Ques
  End Function

  ''' <summary>
  ''' Produces exactly the same layout as QuesFormat_BQF, step for step: bracket removal, optional
  ''' same-line merge, Pitch1 shift, reference-led question, answer, optional verse and divider.
  ''' </summary>
  Private Function QuesFormat_MLQ(ByVal MarkupScheme As ModRtz.EnumMarkupScheme, ByVal Qd As StructQuesQd, ByVal QuesNbr As String, ByVal FormatSettings As StructQuesFormatSettings) As String
    Qd.Answer = ModCommon.BracketsDelete("[]", Qd.Answer, "", 0, -1, False).Trim
    If FormatSettings.SameLineHQA Then
      Qd.Question &= "  " & Qd.Answer
      Qd.Answer = ""
    End If

    Dim Pitch1 As Integer
    If QuesNbr = String.Empty Then
      Pitch1 = FormatSettings.Tabs(1)
    End If
    Dim Ques As String = ModRtz.RtzColorx(ModSettings.EnumSettingsColors.QuesHeader, FormatSettings.ColorFlag)
    If QuesNbr <> "" Then Ques &= QuesNbr
    Ques = Ques & "├Li" & (FormatSettings.Tabs(1) - Pitch1).ToString & "┤"
    Ques &= ModSt.RefxFormat(Qd.RefxLow, 0, ModSt.EnumRefStyle.Full) & ", " & ModRtz.RtzColorx(ModSettings.EnumSettingsColors.Used0, FormatSettings.ColorFlag) & Qd.Question
    If Qd.Answer <> "" Then
      Ques &= vbLf
      If FormatSettings.SkipLineBetweenQuesAns Then Ques &= "├Halfline┤"
      Ques &= "├ZTab" & (FormatSettings.Tabs(1) - Pitch1).ToString & "┤" & "A." & "├Li" & (FormatSettings.Tabs(2) - Pitch1).ToString & "┤" & Qd.Answer.Replace(vbLf, "")
    End If
    If FormatSettings.ShowVerse Then
      Ques &= vbLf & "├Li" & (FormatSettings.Tabs(1) - Pitch1).ToString & "┤" & ModRtz.RtzFontx(FormatSettings.Fontx, CSng(FormatSettings.FontSize * 0.8), 0, 0, 0)
      Ques &= "• " & ModSt.TextData.Verses(Qd.RefxLow).Text
    End If
    If FormatSettings.DividerBetweenQues Then Ques &= "├Halfline┤"
    Return Ques
  End Function

  Private Function QuesFormat_CMA(ByVal MarkupScheme As ModRtz.EnumMarkupScheme, ByVal Qd As StructQuesQd, ByVal QuesNbr As String, ByVal FormatSettings As StructQuesFormatSettings) As String
    Dim TabsX() As Integer = FormatSettings.Tabs    'Backup Tabs

    Dim QdX As New StructQuesQd
    QdX = Qd

    ' Highlighting bolds the keywords of the question's own low verse, and the same mode is reused
    ' for the answer.
    Dim RefxListx As Integer() = {Qd.RefxLow}
    Dim HiliteModex As ModSt.StructHiliteMode = Nothing
    HiliteModex.Scheme = MarkupScheme
    HiliteModex.Mode = ModRtz.EnumHiliteMode.KeywordsVerse
    HiliteModex.Style = ModRtz.EnumHiliteStyle.Bold
    HiliteModex.Refxs = RefxListx

    'Extract Prediscussion and Other
    Dim PreDiscussion As String = String.Empty
    ' A leading "According to …," clause is split off at the first comma so it is kept out of the
    ' keyword highlighting. Without a comma the question stays whole.
    If QdX.Question.ToUpper.StartsWith("ACCORDING TO") Then    'Extract:  According to earth's more famous poet, the poet Horace--
      Dim PosiComma As Integer = QdX.Question.IndexOf(",")
      If PosiComma >= 0 Then
        PreDiscussion = QdX.Question.Substring(0, PosiComma + 1).Trim
        QdX.Question = QdX.Question.Substring(PosiComma + 1).Trim
      End If
    End If

    'Ques
    QdX.Question = (PreDiscussion & " ").TrimStart & ModSt.HiliteFormat(QdX.Question, HiliteModex, Nothing, False, Nothing, 0, -1, -1, "")
    QdX.Question = QuesFormat_CMA_Club(QdX)

    Dim Ques As String = ModRtz.RtzColorx(ModSettings.EnumSettingsColors.QuesHeader, FormatSettings.ColorFlag) & "├\b1┤" & QdX.Header & "├\b0┤"
    Select Case MarkupScheme
      Case ModRtz.EnumMarkupScheme.Rtf
        Dim TabSpace1 As Object = FormatSettings.Tabs(2) * -15
        Dim TabSpace2 As Object = FormatSettings.Tabs(2) * 15
        Ques &= "\fi" & CStr(TabSpace1) & "\li" & CStr(TabSpace2) & "\tab "
        Ques &= QuesNbr.Trim
        Ques &= "\tab " & ModRtz.RtzColorx(ModSettings.EnumSettingsColors.Used0, FormatSettings.ColorFlag) & QdX.Question & vbLf
      Case ModRtz.EnumMarkupScheme.Rtz
        ' The number is right-justified in the gap between Tabs(1) and Tabs(2), less 8.
        Dim Width As Integer = FormatSettings.Tabs(2) - FormatSettings.Tabs(1) - 8
        Dim Bmp As Bitmap = Nothing
        Dim g2 As Graphics = ModCommon.GraphicsInit(Width, Width, Color.White, Bmp)
        Ques &= ModRtz.RtzJustify(g2, HorizontalAlignment.Right, QuesNbr.ToString, CInt(FormatSettings.Tabs(1)), Width, "")
        If g2 IsNot Nothing Then g2.Dispose()
        If Bmp IsNot Nothing Then Bmp.Dispose()
        Ques &= "├Li" & FormatSettings.Tabs(2).ToString & "┤" & ModRtz.RtzColorx(ModSettings.EnumSettingsColors.Used0, FormatSettings.ColorFlag) & QdX.Question & vbLf
    End Select

    'Answer
    If Qd.Answer <> "" Then
      ' The highlighted answer is stored in QdX, so the map and QuesAnsverses render it. The mini
      ' reference range then follows in brackets.
      QdX.Answer = ModSt.HiliteFormat(Qd.Answer, HiliteModex, Nothing, False, Nothing, 0, -1, -1, "")
      Dim QuesMap As StructQuesMap = ModQues.QuesMap(QdX)
      Ques &= ModQues.QuesAnsverses(Nothing, MarkupScheme, FormatSettings, QdX, QuesMap, True, True, False, "", "") & " " & ModCommon.Brackets(ModSt.RefxFormat(Qd.RefxLow, Qd.RefxHigh, ModSt.EnumRefStyle.Mini))
    End If

    FormatSettings.Tabs = TabsX      'Restore Tabs

    Return Ques
  End Function

  Public Function QuesFormat_CMA_Club(ByVal Qd As StructQuesQd) As String
    Dim Question As String = Qd.Question.Trim
    Dim ClubX As String = String.Empty
    ' Only verses with a positive _Memory value are tagged. Memory gives "Club 150" and Club300
    ' gives "Club 300". Any other positive value appends empty parentheses.
    If ModSt.TextData.Verses(Qd.RefxLow)._Memory > 0 Then
      Select Case ModSt.TextData.Verses(Qd.RefxLow)._Memory
        Case ModSt.EnumRangeFilter.Memory
          ClubX = "Club 150"
        Case ModSt.EnumRangeFilter.Club300
          ClubX = "Club 300"
      End Select
      Question &= " (" & ClubX & ")"
    End If
    Return Question
  End Function

  Private Function QuesFormat_MC(ByVal MarkupScheme As ModRtz.EnumMarkupScheme, ByVal Qd As StructQuesQd, ByVal QuesNbr As String, ByVal FormatSettings As StructQuesFormatSettings) As String
    If FormatSettings.SameLineHQA Then
      Qd.Question &= "  " & Qd.Answer
      Qd.Answer = ""
    End If

    Dim Pitch1 As Integer
    If QuesNbr = String.Empty Then
      Pitch1 = FormatSettings.Tabs(1)
    End If

    ' The line starts in black, and the header colour is applied only when a header exists.
    Dim Ques As String = ModRtz.RtzColorx(ModSettings.EnumSettingsColors.Black, FormatSettings.ColorFlag)
    If QuesNbr <> "" Then Ques &= QuesNbr

    Ques = Ques & "├Li" & (FormatSettings.Tabs(1) - Pitch1).ToString & "┤"
    Dim Header As String = String.Empty
    If Qd.Header <> "" Then Header = ModRtz.RtzColorx(ModSettings.EnumSettingsColors.QuesHeader, FormatSettings.ColorFlag) & Qd.Header & " "
    Ques &= Header & ModRtz.RtzColorx(ModSettings.EnumSettingsColors.Used0, FormatSettings.ColorFlag) & Qd.Question
    If Qd.Answer <> "" Then
      ' Brackets are removed only when the answer survives the same-line merge; in same-line mode
      ' they stay in the question text.
      Qd.Answer = ModCommon.BracketsDelete("[]", Qd.Answer, "", 0, -1, False).Trim
      ' The answer line ends with the mini reference range of the question's verses.
      Ques &= vbLf & If(FormatSettings.SkipLineBetweenQuesAns, "├Halfline┤", "") & "├ZTab" & (FormatSettings.Tabs(1) - Pitch1).ToString & "┤" & "A." & "├Li" & (FormatSettings.Tabs(2) - Pitch1).ToString & "┤" & Qd.Answer.Replace(vbLf, "") & " " & ModSt.RefxFormat(Qd.RefxLow, Qd.RefxHigh, ModSt.EnumRefStyle.Mini)
    End If
    Return Ques
  End Function

End Module
