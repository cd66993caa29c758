' Shows a dialog where the user picks format options and one output target for a set of quiz
' questions, then produces that output. Load reads the Public fields, so they must be set before
' the form is shown. Load counts the selection, builds the format checklist from per-organization
' defaults held in SettingsQues, and lists the output targets that the organization and the No*
' flags allow. Process saves the checked options, copies them into PublicFormatSettings and acts
' on the first checked target. Two link labels preview per-set chapter and key usage reports.
Option Explicit On


Imports System.Drawing.Printing
Imports System.Globalization
Imports System.IO
Imports QuestionPro.ModListViewExReport
Imports QuestionPro.ModQues
Imports QuestionPro.ModQuesRegulation
Imports QuestionPro.ModSt

Friend Class FrmQuesOutput


  ''' <summary>
  ''' Used only when printing or previewing; it is handed unchanged to QuesPrint.
  ''' </summary>
  Public PublicQuesRegulation As StructQuesRegulation

  ''' <summary>
  ''' Filled in by the Process handler from the saved question settings. OnePage and TwoPages are
  ''' ORed with their current values, so a caller that sets either one to True keeps it True.
  ''' </summary>
  Public PublicFormatSettings As StructQuesFormatSettings

  ''' <summary>
  ''' Tells the caller whether the selection counts as output. Process sets it for every action
  ''' except List, and clears it again if the filename prompt comes back empty.
  ''' </summary>
  Public PublicOutputted As Boolean = False
  ''' <summary>
  ''' The No* flags hide output targets in Load. Load only ever sets them to True for some
  ''' organizations and never clears them, so any flag the caller set to True stays in effect.
  ''' </summary>
  Public PublicNoDb As Boolean
  Public PublicNoTxt As Boolean
  Public PublicNoRtf As Boolean
  Public PublicNoClipboard As Boolean
  Public PublicNoQuiz As Boolean
  Public PublicFiles As New List(Of String)
  ''' <summary>
  ''' Remains None unless Process runs, so the caller can tell a closed form from one where an
  ''' action was chosen.
  ''' </summary>
  Public PublicOutputAction As EnumQuesOutput = EnumQuesOutput.None
  ''' <summary>
  ''' Any nonzero value is turned into the Boolean set flag that is passed to the list view,
  ''' QuesPrint and QuesOutputToText.
  ''' </summary>
  Public PublicOutputMode As EnumQuesOutputMode
  ''' <summary>
  ''' For BQF, Load uses this to split the selection into in-range and review counts. The chapter
  ''' report also checks its type and breakdown index.
  ''' </summary>
  Public PublicRange As StructRange
  ''' <summary>
  ''' Compared only in the chapter report, where SpecificChapter turns off the back-to-back chapter
  ''' line.
  ''' </summary>
  Public PublicDistributionType As EnumQuesRegulationDistributionType
  Public PublicQi As StructQuesQi

  ''' <summary>
  ''' Load reads PublicQds.Length straight away, so the array must be assigned before the form is
  ''' shown, even when it is empty.
  ''' </summary>
  Public PublicQds() As StructQuesQd

  Private Sub FrmQuesOutput_Load(sender As Object, e As EventArgs) _
    Handles MyBase.Load

    FrmInit(Me, My.Resources.PrintOutput_16, "", PanBar, ButExProcess, ButExClose)

    ' Starts as the raw number of entries. BBT and BBB replace it below with a weighted count.
    LabSelected.Text = PublicQds.Length.ToString

    Dim QdsSelectedInRange, QdsSelectedReview As Integer

    ' For BBT and BBB Jeopardy segments, each entry of kind T counts as four and every other entry
    ' counts as one. For example, three T entries and two others give 3*4 + 2 = 14. BQF instead
    ' shows two separate counts, in-range and review.
    Select Case ModInfo.Orgcodex
        Case EnumOrgcodex.BBT, EnumOrgcodex.BBB
          If PublicQi.Segs = EnumQuesSegs.Jeopardy Then
            For Each Qd In PublicQds
              If Qd.Kind = EnumQuesKind.T Then
                QdsSelectedInRange += 4
              Else
                QdsSelectedInRange += 1
              End If
            Next
          Else
            QdsSelectedInRange = PublicQds.Length
            ' For non-Jeopardy BBT and BBB, the form is narrowed to twice the output box's left
            ' offset, plus its width, plus 16 pixels, and then re-centered.
            Width = (GbxOutput.Left * 2) + GbxOutput.Width + 16
            CenterToScreen()
          End If
          LabSelected.Text = QdsSelectedInRange.ToString
        Case EnumOrgcodex.BQF
          For Each Qd In PublicQds
            ' An entry counts as in range when its RefxLow falls inside PublicRange. Every other
            ' entry is counted as review.
            If RangeRefxIn(PublicRange, Qd.RefxLow, False, False) Then
              QdsSelectedInRange += 1
            Else
              QdsSelectedReview += 1
            End If
          Next
          With LabExSelectedInRange
            .LabText = QdsSelectedInRange.ToString
            .Visible = True
          End With
          With LabExSelectedReview
            .LabText = QdsSelectedReview.ToString
            .Visible = True
          End With
      End Select

    ' The format list has a single column. Each row's check box carries one setting and its Tag
    ' holds that setting's enum value.
    LsvColAdd(LsvExFormat, , , , , , True)
    LsvColWidth(LsvExFormat, 0)

    ' Visibility is first set from the organization code alone. For BQF it is narrowed again below
    ' to cases where sets have a fixed question count.
    LnkLabReportChapter.Visible = OrgcodexIn(EnumOrgcodex.BQF)
    LnkLabReportKey.Visible = OrgcodexIn(EnumOrgcodex.BQF)

    ' Each organization gets its own list of format settings to offer. A code not listed here
    ' leaves the array as Nothing, so the format list stays empty.
    Dim DefaultQuesSettings() As EnumSettingsQues = Nothing

    Select Case ModInfo.Orgcodex
      Case EnumOrgcodex.BBT
        If PublicQi.Segs = EnumQuesSegs.None Then
          DefaultQuesSettings = New EnumSettingsQues() _
          { _
            EnumSettingsQues.FormatShowAddInfo, _
            EnumSettingsQues.FormatSkipLineBetweenQuesAns}
        Else
          ' ReDim gives a one-element array holding the enum's default value. The loop below then
          ' adds a single row for it.
          ReDim DefaultQuesSettings(0)
        End If
      Case EnumOrgcodex.BBB
        If PublicQi.Segs = EnumQuesSegs.None Then
          DefaultQuesSettings = New EnumSettingsQues() _
          { _
            EnumSettingsQues.FormatSkipLineBetweenQuesAns}
        Else
          ReDim DefaultQuesSettings(0)
        End If
      Case EnumOrgcodex.AG
        DefaultQuesSettings = New EnumSettingsQues() _
        { _
            EnumSettingsQues.FormatShowAuthor, _
            EnumSettingsQues.FormatShowIcon, _
            EnumSettingsQues.FormatSkipLineBetweenQuesAns, _
            EnumSettingsQues.FormatDividerBetweenQues}
      Case EnumOrgcodex.JBQ
        DefaultQuesSettings = New EnumSettingsQues() _
        {EnumSettingsQues.FormatPreJumpUnderline, EnumSettingsQues.FormatShowId}
      Case EnumOrgcodex.PH
        DefaultQuesSettings = New EnumSettingsQues() _
        { _
            EnumSettingsQues.FormatShowCategory, _
            EnumSettingsQues.FormatShowIcon, _
            EnumSettingsQues.FormatSkipLineBetweenQuesAns, _
            EnumSettingsQues.FormatDividerBetweenQues}
      Case EnumOrgcodex.UPCJR, EnumOrgcodex.UPCSR
        DefaultQuesSettings = New EnumSettingsQues() _
        { _
            EnumSettingsQues.FormatShowVerse, _
            EnumSettingsQues.FormatSkipLineBetweenQuesAns, _
            EnumSettingsQues.FormatDividerBetweenQues, _
            EnumSettingsQues.FormatShowRangeOfSet, _
            EnumSettingsQues.FormatBoldAll, _
            EnumSettingsQues.FormatOnePage, _
            EnumSettingsQues.FormatTwoPages, _
            EnumSettingsQues.FormatShowAuthor}
      Case EnumOrgcodex.AACS
        DefaultQuesSettings = New EnumSettingsQues() _
        {EnumSettingsQues.FormatSkipLineBetweenQuesAns, EnumSettingsQues.FormatDividerBetweenQues}
      Case EnumOrgcodex.FM
        DefaultQuesSettings = New EnumSettingsQues() _
        { _
            EnumSettingsQues.FormatSameLineAns, _
            EnumSettingsQues.FormatSkipLineBetweenQuesAns, _
            EnumSettingsQues.FormatDividerBetweenQues}
      Case EnumOrgcodex.BQF
        DefaultQuesSettings = New EnumSettingsQues() _
        {EnumSettingsQues.FormatSameLineHQA, EnumSettingsQues.FormatDividerBetweenQues, _
         EnumSettingsQues.FormatShowVerse}
      Case EnumOrgcodex.CMA
        DefaultQuesSettings = New EnumSettingsQues() _
        {EnumSettingsQues.FormatSkipLineBetweenQuesAns, EnumSettingsQues.FormatDividerBetweenQues}
      Case EnumOrgcodex.NAZ
        DefaultQuesSettings = New EnumSettingsQues() _
        { _
         EnumSettingsQues.FormatSkipLineBetweenQuesAns, _
         EnumSettingsQues.FormatDividerBetweenQues}
    End Select

    LsvExFormat.Initialized = True

    ' Each row is checked from the saved setting, so choices made last time come back. The Tag
    ' stores the enum, and Process uses it to write the value back.
    If Not DefaultQuesSettings Is Nothing Then
      For Each SettingOn In DefaultQuesSettings
        Dim Desc As String = String.Empty
        Dim FormatItem As ListViewItem = LsvItemAdd(LsvExFormat, False)
        With FormatItem
          Select Case SettingOn
            Case EnumSettingsQues.FormatCoverSheet
              Desc = "Print Cover Sheet"
              .Checked = SettingsQues(0, EnumSettingsQues.FormatCoverSheet).Bool
            Case EnumSettingsQues.FormatShowAuthor
              Desc = "Show Author"
              .Checked = SettingsQues(0, EnumSettingsQues.FormatShowAuthor).Bool
            Case EnumSettingsQues.FormatShowId
              Desc = "Show Id"
              .Checked = SettingsQues(0, EnumSettingsQues.FormatShowId).Bool
            Case EnumSettingsQues.FormatShowAlternate
              Desc = "Show Alternate Answers"
              .Checked = SettingsQues(0, EnumSettingsQues.FormatShowAlternate).Bool
            Case EnumSettingsQues.FormatShowAddInfo
              Desc = "Print additional info"
              .Checked = SettingsQues(0, EnumSettingsQues.FormatShowAddInfo).Bool
            Case EnumSettingsQues.FormatShowVerse
              Desc = "Print answer verses"
              .Checked = SettingsQues(0, EnumSettingsQues.FormatShowVerse).Bool
            Case EnumSettingsQues.FormatShowKeyword
              Desc = "Print keywords"
              .Checked = SettingsQues(0, EnumSettingsQues.FormatShowKeyword).Bool
            Case EnumSettingsQues.FormatShowCategory
              Desc = "Print category"
              .Checked = SettingsQues(0, EnumSettingsQues.FormatShowCategory).Bool
            Case EnumSettingsQues.FormatShowIcon
              Desc = "Print icons"
              .Checked = SettingsQues(0, EnumSettingsQues.FormatShowIcon).Bool
            ' This text depends on the organization. Only AG and BQF get a label, so for any other
            ' code the row's text stays empty.
            Case EnumSettingsQues.FormatSameLineHQA
              Select Case ModInfo.Orgcodex
                Case EnumOrgcodex.AG
                  Desc = "Header/Ques same line"
                Case EnumOrgcodex.BQF
                  Desc = "Q/A on same line"
              End Select
              .Checked = SettingsQues(0, EnumSettingsQues.FormatSameLineHQA).Bool
            Case EnumSettingsQues.FormatSameLineAns
              Desc = "Answers on same line"
              .Checked = SettingsQues(0, EnumSettingsQues.FormatSameLineAns).Bool
            Case EnumSettingsQues.FormatSkipLineBetweenQuesAns
              Desc = "Skip line between Q/A"
              .Checked = SettingsQues(0, EnumSettingsQues.FormatSkipLineBetweenQuesAns).Bool
            Case EnumSettingsQues.FormatDividerBetweenQues
              Desc = "Skip line between Ques"
              .Checked = SettingsQues(0, EnumSettingsQues.FormatDividerBetweenQues).Bool
            Case EnumSettingsQues.FormatPreJumpUnderline
              Desc = "Mark unique beginning"
              .Checked = SettingsQues(0, EnumSettingsQues.FormatPreJumpUnderline).Bool
            Case EnumSettingsQues.FormatOnePage
              Desc = "Shrink sets to 1 page"
              .Checked = SettingsQues(0, EnumSettingsQues.FormatOnePage).Bool
            Case EnumSettingsQues.FormatTwoPages
              Desc = "Shrink sets to 2 pages"
              .Checked = SettingsQues(0, EnumSettingsQues.FormatTwoPages).Bool
            Case EnumSettingsQues.FormatShowRangeOfSet
              Desc = "Show Range of Set"
              .Checked = SettingsQues(0, EnumSettingsQues.FormatShowRangeOfSet).Bool
            Case EnumSettingsQues.FormatBoldAll
              Desc = "Bold All Print"
              .Checked = SettingsQues(0, EnumSettingsQues.FormatBoldAll).Bool
          End Select
          .Text = Desc
          .Tag = SettingOn
        End With
      Next
    End If

    ' Only AG shows the indent control, loaded from the saved indent setting. Organizations other
    ' than AG and BQF make the format list match the output list's height.
    Select Case ModInfo.Orgcodex
      Case EnumOrgcodex.AG
        LabFormatIndent.Visible = True
        UpdFormatIndent.Visible = True
        UpdFormatIndent.Value = SettingsQues(0, EnumSettingsQues.FormatIndent).Int
      Case EnumOrgcodex.BQF
        ' Both reports split the selection into sets at the entry whose Nbr equals SetQuesPer, so
        ' they are hidden unless that count is positive.
        LnkLabReportChapter.Visible = (PublicQi.SetQuesPer > 0)
        LnkLabReportKey.Visible = (PublicQi.SetQuesPer > 0)
      Case Else
        LsvExFormat.Height = LsvExOutput.Height
    End Select

    LsvExOutput.SmallImageList = FrmBitmaps.Iml16x16

    LsvColAdd(LsvExOutput, , , , , , True)
    LsvColWidth(LsvExOutput, 0, True)

    ' Each output row gets its label and icon key from LsvSubitem. Its Tag holds the
    ' EnumQuesOutput value that Process later acts on.
    Dim LsvItem As New ListViewItem

    LsvItem = LsvItemAdd(LsvExOutput, False)
    LsvSubitem(LsvItem, 0, "Print Preview", "Print1")
    LsvItem.Tag = EnumQuesOutput.Preview

    LsvItem = LsvItemAdd(LsvExOutput, False)
    LsvSubitem(LsvItem, 0, "Print", "Print2")
    LsvItem.Tag = EnumQuesOutput.Print

    LsvItem = LsvItemAdd(LsvExOutput, False)
    LsvSubitem(LsvItem, 0, "List Questions", "QuesList")
    LsvItem.Tag = EnumQuesOutput.List

    ' These organization rules are applied after the three fixed rows (preview, print, list) are
    ' added. They only affect the optional targets below.
    Select Case ModInfo.Orgcodex
      Case EnumOrgcodex.JBQ
          PublicNoDb = True
      Case EnumOrgcodex.UPCJR, EnumOrgcodex.UPCSR
          PublicNoTxt = True : PublicNoClipboard = True
      Case EnumOrgcodex.FM
          PublicNoTxt = True : PublicNoRtf = True : PublicNoClipboard = True : PublicNoDb = True
      Case EnumOrgcodex.BQF
          PublicNoDb = True
      End Select

    ' Quiz appears only in the QuestionPro program, and only if the caller has not set
    ' PublicNoQuiz.
    If ProgInfo.Id = EnumProgId.QuestionPro And Not PublicNoQuiz Then
      LsvItem = LsvItemAdd(LsvExOutput, False)
      LsvSubitem(LsvItem, 0, "Quiz", "Quiz")
      LsvItem.Tag = EnumQuesOutput.Quiz
    End If

    ' Export to Device is offered to every listed organization except JBQ.
    Select Case ModInfo.Orgcodex
      Case EnumOrgcodex.BBT, EnumOrgcodex.BBB, EnumOrgcodex.AG, EnumOrgcodex.PH, _
         EnumOrgcodex.UPCJR, EnumOrgcodex.UPCSR, EnumOrgcodex.AACS, EnumOrgcodex.BQF, EnumOrgcodex.FM, EnumOrgcodex.CMA, EnumOrgcodex.NAZ
        LsvItem = LsvItemAdd(LsvExOutput, False)
        LsvSubitem(LsvItem, 0, "Export to Device", "QuesOutputApp")
        LsvItem.Tag = EnumQuesOutput.Device
    End Select

    If OrgcodexIn(EnumOrgcodex.BQF) Then
      LsvItem = LsvItemAdd(LsvExOutput, False)
      LsvSubitem(LsvItem, 0, "QM by Kim Larsen", "QuesOutputQm")
      LsvItem.Tag = EnumQuesOutput.QmByJasonRoe
    End If

    If Not PublicNoRtf Then
      LsvItem = LsvItemAdd(LsvExOutput, False)
      LsvSubitem(LsvItem, 0, ".rtf File", ExtImage(EnumExt.rtf))
      LsvItem.Tag = EnumQuesOutput.Rtf
    End If

    If Not PublicNoTxt Then
      LsvItem = LsvItemAdd(LsvExOutput, False)
      LsvSubitem(LsvItem, 0, ".txt File", ExtImage(EnumExt.txt))
      LsvItem.Tag = EnumQuesOutput.Txt
    End If

    If Not PublicNoClipboard Then
      LsvItem = LsvItemAdd(LsvExOutput, False)
      LsvSubitem(LsvItem, 0, "Clipboard", "EditCopy")
      LsvItem.Tag = EnumQuesOutput.Clipboard
    End If

    ' Outside admin mode the Qwriter row is added only by the next block. That block requires the
    ' writer executable in the program folder and one of three organization codes, so the row is
    ' never added twice.
    If ProgInfo.Id = EnumProgId.QuestionPro And Not PublicNoDb Then
      LsvItem = LsvItemAdd(LsvExOutput, False)
      LsvSubitem(LsvItem, 0, "Qpro Database", ExtImage(EnumExt.qpro))
      LsvItem.Tag = EnumQuesOutput.Qpro
      If ModCommon.AdminMode Then
        LsvItem = LsvItemAdd(LsvExOutput, False)
        LsvSubitem(LsvItem, 0, "Qwriter Database", ExtImage(EnumExt.qwriter))
        LsvItem.Tag = EnumQuesOutput.Qwriter
      End If
    End If

    If ProgInfo.Id = EnumProgId.QuestionPro And Not PublicNoDb And _
      OrgcodexIn(EnumOrgcodex.AACS, EnumOrgcodex.UPCSR, EnumOrgcodex.UPCJR) _
    Then
      Dim Fi As New FileInfo(PathProgFiles + "\Question-Writer.exe")
      If Not AdminMode And Fi.Exists Then
        LsvItem = LsvItemAdd(LsvExOutput, False)
        LsvSubitem(LsvItem, 0, "Qwriter Database", ExtImage(EnumExt.qwriter))
        LsvItem.Tag = EnumQuesOutput.Qwriter
      End If
    End If
    LsvExOutput.Initialized = True
    ' Checking the first row (Print Preview) by default means Process always finds at least one
    ' checked item.
    LsvExOutput.Items(0).Checked = True
  End Sub

  Private Sub LsvExOutput_MouseDoubleClick( _
        sender As Object, _
        e As System.Windows.Forms.MouseEventArgs _
        ) Handles LsvExOutput.MouseDoubleClick
    ' A double-click runs the same path as the Process button, using whatever row is currently
    ' checked.
    ButExProcess_Click(ButExProcess, Nothing)
  End Sub

  ''' <summary>
  ''' Copies every format row's check state into SettingsQues by the enum in its Tag, and saves the
  ''' settings file. It then builds PublicFormatSettings from the saved values and carries out the
  ''' output chosen in the output list.
  ''' </summary>
  Private Sub ButExProcess_Click(sender As Object, e As EventArgs) Handles ButExProcess.Click

    For Each LsvItem As ListViewItem In LsvExFormat.Items
      ' The Tag was set from an EnumSettingsQues value in Load. Val turns it back into a number
      ' for the cast.
      Select Case CType(Val(LsvItem.Tag), EnumSettingsQues)
        Case EnumSettingsQues.FormatCoverSheet
          SettingsQues(0, EnumSettingsQues.FormatCoverSheet).Bool = LsvItem.Checked
        Case EnumSettingsQues.FormatShowAuthor
          SettingsQues(0, EnumSettingsQues.FormatShowAuthor).Bool = LsvItem.Checked
        Case EnumSettingsQues.FormatShowId
          SettingsQues(0, EnumSettingsQues.FormatShowId).Bool = LsvItem.Checked
        Case EnumSettingsQues.FormatShowAlternate
          SettingsQues(0, EnumSettingsQues.FormatShowAlternate).Bool = LsvItem.Checked
        Case EnumSettingsQues.FormatShowAddInfo
          SettingsQues(0, EnumSettingsQues.FormatShowAddInfo).Bool = LsvItem.Checked
        Case EnumSettingsQues.FormatShowVerse
          SettingsQues(0, EnumSettingsQues.FormatShowVerse).Bool = LsvItem.Checked
        Case EnumSettingsQues.FormatShowKeyword
          SettingsQues(0, EnumSettingsQues.FormatShowKeyword).Bool = LsvItem.Checked
        Case EnumSettingsQues.FormatShowCategory
          SettingsQues(0, EnumSettingsQues.FormatShowCategory).Bool = LsvItem.Checked
        Case EnumSettingsQues.FormatShowIcon
          SettingsQues(0, EnumSettingsQues.FormatShowIcon).Bool = LsvItem.Checked
        Case EnumSettingsQues.FormatSameLineHQA
          SettingsQues(0, EnumSettingsQues.FormatSameLineHQA).Bool = LsvItem.Checked
        Case EnumSettingsQues.FormatSameLineAns
          SettingsQues(0, EnumSettingsQues.FormatSameLineAns).Bool = LsvItem.Checked
        Case EnumSettingsQues.FormatSkipLineBetweenQuesAns
          SettingsQues(0, EnumSettingsQues.FormatSkipLineBetweenQuesAns).Bool = LsvItem.Checked
        Case EnumSettingsQues.FormatDividerBetweenQues
          SettingsQues(0, EnumSettingsQues.FormatDividerBetweenQues).Bool = LsvItem.Checked
        Case EnumSettingsQues.FormatPreJumpUnderline
          SettingsQues(0, EnumSettingsQues.FormatPreJumpUnderline).Bool = LsvItem.Checked
        Case EnumSettingsQues.FormatOnePage
          SettingsQues(0, EnumSettingsQues.FormatOnePage).Bool = LsvItem.Checked
        Case EnumSettingsQues.FormatTwoPages
          SettingsQues(0, EnumSettingsQues.FormatTwoPages).Bool = LsvItem.Checked
        Case EnumSettingsQues.FormatShowRangeOfSet
          SettingsQues(0, EnumSettingsQues.FormatShowRangeOfSet).Bool = LsvItem.Checked
        Case EnumSettingsQues.FormatBoldAll
          SettingsQues(0, EnumSettingsQues.FormatBoldAll).Bool = LsvItem.Checked
      End Select
    Next

    ' The indent is saved from the control even for organizations where the control is hidden.
    SettingsQues(0, EnumSettingsQues.FormatIndent).Int = Convert.ToInt32(UpdFormatIndent.Value)

    ' Saving happens before any output runs, so the chosen options persist even if a later prompt
    ' is cancelled.
    SettingsSave(0, SettingsQuesFile, SettingsQues)

    With PublicFormatSettings

      ' Printed output uses the size of the printed font setting and fixed left and top margins of
      ' 50 and 40.
      .Fontx = EnumSettingsFonts.Printed
      .FontSize = SettingsFonts(0, EnumSettingsFonts.Printed).Font.Size
      .LeftMargin = 50
      .TopMargin = 40

      .ShowAuthor = SettingsQues(0, EnumSettingsQues.FormatShowAuthor).Bool
      .ShowId = SettingsQues(0, EnumSettingsQues.FormatShowId).Bool
      .ShowAlternate = SettingsQues(0, EnumSettingsQues.FormatShowAlternate).Bool
      .ShowVerse = SettingsQues(0, EnumSettingsQues.FormatShowVerse).Bool
      .ShowKeyword = SettingsQues(0, EnumSettingsQues.FormatShowKeyword).Bool
      .ShowCategory = SettingsQues(0, EnumSettingsQues.FormatShowCategory).Bool
      .ShowIcon = SettingsQues(0, EnumSettingsQues.FormatShowIcon).Bool
      .SameLineHQA = SettingsQues(0, EnumSettingsQues.FormatSameLineHQA).Bool
      .SameLineAns = SettingsQues(0, EnumSettingsQues.FormatSameLineAns).Bool
      .SkipLineBetweenQuesAns = SettingsQues(0, EnumSettingsQues.FormatSkipLineBetweenQuesAns).Bool
      .DividerBetweenQues = SettingsQues(0, EnumSettingsQues.FormatDividerBetweenQues).Bool
      .PreJumpUnderline = SettingsQues(0, EnumSettingsQues.FormatPreJumpUnderline).Bool
      .OnePage = .OnePage Or SettingsQues(0, EnumSettingsQues.FormatOnePage).Bool
      .TwoPages = .TwoPages Or SettingsQues(0, EnumSettingsQues.FormatTwoPages).Bool
      .ShowRangeOfSet = SettingsQues(0, EnumSettingsQues.FormatShowRangeOfSet).Bool
      .BoldAll = SettingsQues(0, EnumSettingsQues.FormatBoldAll).Bool

      .Qi = PublicQi

      ' The cover sheet is used only when the segment is Jeopardy and the cover-sheet setting is
      ' on. Otherwise it stays off.
      .CompetitionFormat = True
      .CoverSheet = False
      If PublicQi.Segs = EnumQuesSegs.Jeopardy And SettingsQues(0, EnumSettingsQues.FormatCoverSheet).Bool Then
        .CoverSheet = True
      End If
    End With

    Dim ErrText As String = String.Empty

    If ErrText <> "" Then
      MessageBox.Show(ErrText, ProgTitle, MessageBoxButtons.OK, _
                      MessageBoxIcon.Exclamation)
    Else
      ' The action is taken from the first checked output row. Its Tag holds the EnumQuesOutput
      ' value set in Load.
      PublicOutputAction = CType(Val(LsvExOutput.CheckedItems(0).Tag), EnumQuesOutput)

      ' Every action except List marks the selection as outputted, including Quiz; a cancelled
      ' filename prompt clears the mark below.
      PublicOutputted = Not PublicOutputAction = EnumQuesOutput.List

      Select Case PublicOutputAction
        Case EnumQuesOutput.List
          UpdateCursor(True, Cursors.WaitCursor)
          ' The shared list form is shown modally in view mode with key -1, and then disposed. The
          ' wait cursor is restored only after the list form closes.
          With FrmQuesList
            .PublicAction = ModQuesList.EnumQuesListAction.View
            .PublicTitle = "Selected Questions"
            .PublicQi = PublicQi
            .PublicQds = PublicQds
            .PublicKey = -1
            .PublicFormatSettings = PublicFormatSettings
            .PublicSetFlag = (PublicOutputMode <> 0)
            .ShowDialog()
            .Dispose()
          End With
          UpdateCursor(True, Cursors.Default)
        Case EnumQuesOutput.Preview, EnumQuesOutput.Print
          Dim PdAction As PrintAction
          Select Case PublicOutputAction
            Case EnumQuesOutput.Preview : PdAction = PrintAction.PrintToPreview
            Case EnumQuesOutput.Print : PdAction = PrintAction.PrintToPrinter
          End Select
          ' Setting FromPage and ToPage to 0 on the shared print document clears any page range
          ' left by an earlier print job before QuesPrint runs.
          PdocGlobal.PrinterSettings.FromPage = 0
          PdocGlobal.PrinterSettings.ToPage = 0
          QuesPrint(PdAction, False, PublicQuesRegulation, PublicQi, PublicQds, PublicOutputMode <> 0, _
                    PublicFormatSettings)
        Case EnumQuesOutput.Device
          ' The upload happens only when the device dialog returns OK. The dialog is disposed
          ' whichever way it closes.
          With FrmQuesOutputDevice
            If .ShowDialog() = Windows.Forms.DialogResult.OK Then
              Dim Season As String = SettingsGlobal(0, EnumSettingsGlobal.AppLastCode).Str
              ' The name is built from several parts in order: the season-and-organization prefix,
              ' the season code, a tilde, the optional last category followed by "=", the trimmed
              ' and cleaned name, another tilde, the user's email, and ".txt". For example,
              ' category A and name Set1 give A=Set1 in the middle part.
              Dim File = .TxtExFile.Txt.Text.Trim
              File = FilenameRemoveInvalid(File)
              If SettingsGlobal(0, EnumSettingsGlobal.AppLastCategory).Str <> "" Then
                File = SettingsGlobal(0, EnumSettingsGlobal.AppLastCategory).Str + "=" + File
              End If
              Dim SeasonAndOrgcode As String = FtpStartsWithSeasonAndOrgcode()
              Dim FileSeasonOnly = SeasonAndOrgcode + Season + "~"
              Dim Fi As New FileInfo(PathAppDataQuestionProSyncFiles + "\" _
                    + FileSeasonOnly + File + "~" + UserCurrent.Email _
                    + ExtWithDot(EnumExt.txt))
              ' The local file is written first and then uploaded. On success the message shows
              ' the season code; on failure it shows an error.
              QuesOutputToDevice(PublicFormatSettings, Fi.FullName, PublicQds)
              Dim Msg = String.Empty
              UpdateCursor(True, Cursors.WaitCursor)
              Dim MsgIcon As MessageBoxIcon
              If FtpUpload(ModFtp.EnumFtpConnectTo.BrideRexCom, Fi, "/app/question-pro_sync", Fi.Name, False, "Question file", "") Then
                Msg = "File posted successfully. You can now access it in this season's module in the Bible Quizer app" & _
                      " using this code:" + vbLf + vbLf + Season
                MsgIcon = MessageBoxIcon.Information
              Else
                Msg = "ERROR: File NOT posted."
                MsgIcon = MessageBoxIcon.Exclamation
              End If
              UpdateCursor(True, Cursors.Default)
              MessageBox.Show(Msg, ProgTitle, MessageBoxButtons.OK, _
                              MsgIcon)
            End If
            .Dispose()
          End With
        Case EnumQuesOutput.Rtf, EnumQuesOutput.Txt
          ' The default name uses only hyphens between the date and time parts, so it already
          ' avoids the colon that the time would otherwise contain.
          Dim DefaultFilename As String = _
              "Output on " & Date.Now.ToString("MM-dd-yyyy") & " at " & _
              Date.Now.ToString("HH-mm-ss")
          Dim Filename = InputBox("Enter a filename, or press enter to use default name:" & _
                                  vbCrLf + DefaultFilename, "Enter Filename", DefaultFilename)
          ' InputBox returns an empty string when cancelled or cleared, and that case undoes the
          ' outputted mark. Any other name has colons replaced by hyphens and invalid characters
          ' stripped, and the file is written under the documents folder.
          If Filename <> "" Then
            Filename = Filename.Replace(":", "-")
            Filename = FilenameRemoveInvalid(Filename)
            QuesOutputToText(PublicOutputAction, PublicQi, PublicQds, PublicOutputMode <> 0, _
                             True, PublicFormatSettings, PathDocs + "\" + Filename, True)
          Else
            PublicOutputted = False
          End If
        Case EnumQuesOutput.Clipboard
          ' An empty path is what routes QuesOutputToText to the clipboard here instead of to a
          ' file.
          QuesOutputToText(PublicOutputAction, PublicQi, PublicQds, PublicOutputMode <> 0, _
                           True, PublicFormatSettings, "", True)
        Case EnumQuesOutput.Qpro, EnumQuesOutput.Qwriter
          Dim Ext As EnumExt
          Select Case PublicOutputAction
            Case EnumQuesOutput.Qpro : Ext = EnumExt.qpro
            Case EnumQuesOutput.Qwriter : Ext = EnumExt.qwriter
          End Select
          ' Both database targets share one call. Only the file extension passed in differs.
          QuesOutputToDb(PublicQi, PublicQds, "", Ext)
        Case EnumQuesOutput.Quiz
          ' Setting DialogResult on a form shown modally closes it with OK. Nothing is written
          ' here; the caller gets the Quiz action through PublicOutputAction.
          DialogResult = DialogResult.OK
        Case EnumQuesOutput.QmByJasonRoe
          OutputToQm(PublicQi, PublicQds)
      End Select
    End If

  End Sub

  ''' <summary>
  ''' Builds a preview report with one row per set: the set number, the number of kind J entries,
  ''' and how many entries fall in each chapter. A total row and an optional line follow, and the
  ''' optional line lists sets where two consecutive entries share a chapter.
  ''' </summary>
  Private Sub LnkLabReportChapter_LinkClicked( _
        sender As Object, _
        e As LinkLabelLinkClickedEventArgs) _
        Handles LnkLabReportChapter.LinkClicked

    UpdateCursor(True, Cursors.WaitCursor)
    Dim ReportLsv As New ListViewEx
    ReportLsv.Font = New Font(ReportLsv.Font.Name, 8)
    LsvColAdd(ReportLsv, "Set", , 35)
    LsvColAdd(ReportLsv, "Quotes", "Q", 23, HorizontalAlignment.Right)
    ' There is one column per chapter, keyed "Chapter" plus its index and headed by the chapter's
    ' short name with spaces removed. Chapter indices start at 1.
    For Chapterx As Integer = 1 To TextData.Chapters.GetUpperBound(0)
      LsvColAdd(ReportLsv, "Chapter" & Chapterx.ToString, TextData.Chapters(Chapterx).Mini.Replace(" ", ""), 28, HorizontalAlignment.Right)
    Next
    LsvColAdd(ReportLsv, "PrintCodes")
    Dim ChapterxLast, NbrTotal As Integer
    Dim ChapterQuesCounts(TextData.Chapters.GetUpperBound(0)) As Integer
    Dim ChapterQuesTotals(TextData.Chapters.GetUpperBound(0)) As Integer
    Dim SetsBackToBack As String = String.Empty
    For Each Qd In PublicQds
      ' Each entry is assigned to a chapter through the chapter key of its RefxLow verse. The
      ' per-set count and the running total are both increased.
      Dim Chapterx = TextData.Verses(Qd.RefxLow).ChapterKey
      ChapterQuesCounts(Chapterx) += 1
      ChapterQuesTotals(Chapterx) += 1
      ' If an entry's chapter matches the previous entry's, its set is recorded. For example, two
      ' chapter-2 entries in a row in set 3 append "Set3 ". Since ChapterxLast is reset when a set
      ' ends, the comparison never crosses into the next set.
      If Chapterx = ChapterxLast Then
        SetsBackToBack = SetsBackToBack + "Set" + Qd.Setx.ToString + " "
      End If
      ChapterxLast = Chapterx
      If Qd.Kind = EnumQuesKind.J Then
        NbrTotal += 1
      End If
      ' A set's row is written when the entry numbered SetQuesPer is reached. The per-set chapter
      ' counts and the J count then restart from zero, while the totals keep growing.
      If Qd.Nbr = PublicQi.SetQuesPer Then
        Dim LsvItem = LsvItemAdd(ReportLsv, False)
        With LsvItem
          .SubItems("Set").Text = "Qz" + Qd.Setx.ToString
          .SubItems("Quotes").Text = NbrTotal.ToString
          For I = 1 To TextData.Chapters.GetUpperBound(0)
            .SubItems("Chapter" + I.ToString).Text = ChapterQuesCounts(I).ToString
          Next
        End With
        ChapterxLast = 0 : NbrTotal = 0
        ChapterQuesCounts = New Integer(TextData.Chapters.GetUpperBound(0)) {}
      End If
    Next
    ' The last set row gets a solid divider so that it is visually separated from the Total row
    ' added next.
    ReportLsv.Items(ReportLsv.Items.Count - 1).SubItems("PrintCodes").Text = "/DIVIDERSOLID/"
    Dim LsvItemA = LsvItemAdd(ReportLsv, False)
    With LsvItemA
      .SubItems("Set").Text = "Total"
      For I = 1 To TextData.Chapters.GetUpperBound(0)
        .SubItems("Chapter" + I.ToString).Text = ChapterQuesTotals(I).ToString
      Next
    End With
    LsvItemAdd(ReportLsv, False)
    ' The back-to-back line appears only for a breakdown range with index 0 whose distribution is
    ' not SpecificChapter. It reads NONE when no repeats were found.
    If PublicRange.Type = EnumRangeType.Breakdown And PublicRange.Breakdownx = 0 _
      And PublicDistributionType <> EnumQuesRegulationDistributionType.SpecificChapter Then
      If SetsBackToBack = "" Then
        SetsBackToBack = "NONE"
      End If
      Dim LsvItemSetsBackToBack = LsvItemAdd(ReportLsv, False)
      With LsvItemSetsBackToBack
        .SubItems("Set").Text = ">Sets with same chapter back2back: " + SetsBackToBack
      End With
    End If
    ' The clicked link's own text becomes the report title. The report is landscape and is sent
    ' straight to print preview.
    Dim Report As New StructReport With { _
          .Layout = EnumReportHeading.Report, _
          .GroupHeading = False, _
          .Landscape = True, _
          .Titles = New List(Of String) From { _
          CStr(sender.text) _
      }}
    Dim Pd As New PrintDocument()
    ReportPrint(ReportLsv, Pd, PrintAction.PrintToPreview, Report)
    UpdateCursor(True, Cursors.Default)
  End Sub

  ''' <summary>
  ''' Builds a preview grid of every key up to the official file's maximum. It shows how many
  ''' selected entries use each key and in which sets, then lists the total keys used and any key
  ''' used more than once.
  ''' </summary>
  Private Sub LnkLabReportKey_LinkClicked( _
        sender As Object, _
        e As LinkLabelLinkClickedEventArgs) _
        Handles LnkLabReportKey.LinkClicked

    UpdateCursor(True, Cursors.WaitCursor)
    Dim ReportLsv As New ListViewEx
    ' There are eight groups of Key, Count and Sets columns, with a gap column between groups, so
    ' each page row holds eight keys side by side.
    For I = 0 To 7
      LsvColAdd(ReportLsv, "Key" + I.ToString, "Key", 30)
      LsvColAdd(ReportLsv, "Count" + I.ToString, "#", 25, HorizontalAlignment.Center)
      LsvColAdd(ReportLsv, "Sets" + I.ToString, "Sets", 35)
      If I <> 7 Then LsvColAdd(ReportLsv, "Gap" + I.ToString, "", 30, HorizontalAlignment.Center)
    Next
    LsvColAdd(ReportLsv, "PrintCodes")
    Dim RowIndex, KeyNbrMax, KeyNbr, NbrTotal As Integer
    UpdateCursor(True, Cursors.WaitCursor)
    KeyNbrMax = QuesFileToMax(QuesFileOfficial, "")
    ' Both arrays are sized from the official file's maximum key, so each entry's Key indexes them
    ' directly. Set numbers are appended to a key's string with no separator.
    Dim PerKey(KeyNbrMax) As Integer
    Dim KeySets(KeyNbrMax) As String
    For Each Qd In PublicQds
      PerKey(Qd.Key) += 1
      KeySets(Qd.Key) += Qd.Setx.ToString
    Next
    Dim Repeats = String.Empty
    ' Each pass fills 48 rows of 8 columns, which covers 384 keys, and ends the page. Keys run
    ' down each column: the key shown is KeyNbr + column*48 + row + 1. For example, on the second
    ' page (KeyNbr 384), column 1, row 0 shows key 384 + 48 + 0 + 1 = 433.
    Do Until KeyNbr >= KeyNbrMax
      For RowIndex = 0 To 47
        Dim LsvItem = LsvItemAdd(ReportLsv, False)
        With LsvItem
          For ColumnIndex = 0 To 7
            Dim KeyNbrTo As Integer = KeyNbr + (ColumnIndex * 48) + RowIndex + 1
            ' Cells beyond the maximum key are left blank, so the last page may be partly filled.
            If KeyNbrTo <= KeyNbrMax Then
              .SubItems("Key" + ColumnIndex.ToString).Text = KeyNbrTo.ToString
              .SubItems("Count" + ColumnIndex.ToString).Text = PerKey(KeyNbrTo).ToString
              .SubItems("Sets" + ColumnIndex.ToString).Text = KeySets(KeyNbrTo)
              If ColumnIndex <> 7 Then .SubItems("Gap" + ColumnIndex.ToString).Text = "|"
              If PerKey(KeyNbrTo) > 1 Then
                If Repeats <> "" Then Repeats += ", "
                Repeats += KeyNbrTo.ToString
              End If
              NbrTotal += PerKey(KeyNbrTo)
            End If
          Next
        End With
      Next
      ReportLsv.Items(ReportLsv.Items.Count - 1).SubItems("PrintCodes").Text += "/NEWPAGE/"
      KeyNbr += 384
    Loop
    ' This replaces the new-page code left on the final row with a solid divider, so the summary
    ' line follows on the same page.
    ReportLsv.Items(ReportLsv.Items.Count - 1).SubItems("PrintCodes").Text = "/DIVIDERSOLID/"
    If Repeats = "" Then
      Repeats = "NONE"
    End If
    Dim LsvItemRepeatedKeys = LsvItemAdd(ReportLsv, False)
    With LsvItemRepeatedKeys
      .SubItems("Key0").Text = ">Keys used:" + NbrTotal.ToString + "  Repeated: " + Repeats
    End With
    Dim Report As New StructReport With { _
          .Layout = EnumReportHeading.Report, _
          .GroupHeading = False, _
          .Landscape = True, _
          .Titles = New List(Of String) From { _
          CStr(sender.text) _
      }}
    Dim Pd As New PrintDocument()
    ReportPrint(ReportLsv, Pd, PrintAction.PrintToPreview, Report)
    UpdateCursor(True, Cursors.Default)
  End Sub

  ''' <summary>
  ''' Writes one .qm file per distinct set found in the entries, all sharing a timestamped base path
  ''' in the documents folder. Nothing is written or shown when no sets are found.
  ''' </summary>
  Private Sub OutputToQm(Qi As StructQuesQi, Qds() As StructQuesQd)
    Dim Setxs = QuesSetxsFromQds(Qds)
    If Setxs.Count > 0 Then
      Dim DateTimeNow As DateTime = Date.Now
      ' InvariantInfo keeps the timestamp and its AM/PM designator the same whatever the user's
      ' culture settings are.
      Dim FilePath As String = PathDocs + "\QM " + DateTimeNow.ToString("yyyy-MM-dd 'at' hh-mm-ss tt", DateTimeFormatInfo.InvariantInfo)
      For Each Setx In Setxs
        Dim QmLines As New List(Of String)

        ' Set numbers are padded to two digits, so set 3 is written as " Set 03.qm".
        FileWriteAllText(FilePath + " Set " + Setx.ToString("00") + ".qm", Join(QmLines.ToArray, vbCrLf), False)
      Next
      MessageBox.Show("Input file(s) for QM by Kim Larsen saved to:" & vbCrLf & vbCrLf & FilePath, ProgTitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
    End If
  End Sub

  ''' <summary>
  ''' Writes the given entries to a tilde-separated text file for the device export. The entry's
  ''' question text is split on a separator character, and each non-empty piece becomes one line, so
  ''' an entry with an empty question writes nothing. Header, question, answer and verse text are
  ''' formatted differently for each organization.
  ''' </summary>
  Private Sub QuesOutputToDevice(
  FormatSettings As StructQuesFormatSettings,
  File As String, Qds() As StructQuesQd)
    Dim CsvLines As New List(Of String)
    For Each Qd In Qds
      Dim QuesTexts = Qd.Question.Split(
            New String() {"▓"}, StringSplitOptions.RemoveEmptyEntries)
      For Each QuesText In QuesTexts
        Dim Header = String.Empty
        Dim Ques = String.Empty
        Dim Ans = String.Empty
        Dim Verses = String.Empty
        Select Case ModInfo.Orgcodex
          Case EnumOrgcodex.BBT, EnumOrgcodex.BBB
            Header = Qd.Header
            Select Case Qd.Kind
              ' For kind 0 the whole question is used. The answer is wrapped in an indented span,
              ' preceded by a line break and two dashes and followed by the bracketed reference of
              ' RefxLow.
              Case 0
                Ques = Qd.Question
                Ans = "<span style='padding-left:20px; display:block'><br>--" + _
                    Qd.Answer + " " + Brackets(TextData.Verses(Qd.RefxLow).Ref) + _
                    "</span>"
              Case EnumQuesKind.T
                ' For kind T, the text before the first line feed is the question and each later
                ' non-empty line is one answer. For example, "Q\nA1\nA2" gives the question "Q"
                ' and the answers A1 and A2 joined by "<br>" inside an indented span. If there is
                ' no line feed, the whole question is used and no answer is set.
                Dim Pos As String = QuesText.IndexOf(ControlChars.Lf).ToString
                If CDbl(Pos) >= 0 Then
                  Ques += QuesText.Substring(0, CInt(Pos))
                  Dim Answers As String() = QuesText.Substring(CDbl(Pos) + 1). _
                    Split(New String() {vbLf}, StringSplitOptions.RemoveEmptyEntries)
                  For Each Answer In Answers
                    StringAddDelim(Ans, "<br>")
                    Ans += Answer
                  Next
                  Ans = "<br><span style='padding-left:20px; display:block'>" + Ans + _
                    "</span>"
                Else
                  Ques += Qd.Question
                End If
                Ques = Ques.Replace("·", "*")
              Case Else
                ' For other kinds, the piece is split again on a second separator character. Each
                ' part is mapped with QuesMap, and its paragraph texts are appended with "<br>"
                ' between them.
                Dim Parts = QuesText.Split(New String() {"₿"}, StringSplitOptions.RemoveEmptyEntries)
                For Each Part In Parts
                  Dim Map = QuesMap(New StructQuesQd With {.Kind = Qd.Kind, .Question = Part})
                  For Each Par In Map.Pars
                    StringAddDelim(Ques, "<br>")
                    Ques += Par.Text
                  Next
                Next
            End Select
          Case EnumOrgcodex.AG, EnumOrgcodex.PH
            ' Tildes are removed from the header here because the tilde is the field separator in
            ' the output line.
            Header = Qd.Header.Replace("~", "")
            Ques = RtzToHtml(Qd.Question.Trim)
            Ans = RtzToHtml(Qd.Answer)
          Case EnumOrgcodex.UPCJR, EnumOrgcodex.UPCSR
            ' Points are stored zero-based in steps of ten. For example, Points 2 gives (2+1)*10 =
            ' 30, and the header becomes "30 POINTS. " followed by the header.
            Dim Points = ((Qd.Points + 1) * 10).ToString
            Header = Points & " POINTS. " & Qd.Header
            Ques = Qd.Question
            Ans = Qd.Answer
          Case EnumOrgcodex.AACS
            Header = ModQues.QuesKindToCode(Qd.Kind)
            Ques = Qd.Question
            Ans = RtzToHtml(Qd.Answer)
          Case EnumOrgcodex.FM
            Header = Qd.Header
            Ques = RtzToHtml(Qd.Question.Trim)
            Ans = RtzToHtml(Qd.Answer)
          Case EnumOrgcodex.BQF
            Ques = RefxFormat(Qd.RefxLow, 0, EnumRefStyle.Full) + ", " + Qd.Question
            Ans = BracketsDelete("[]", Qd.Answer, "", 0, -1, False)
            Ans = RtzToHtml(Ans)
          Case EnumOrgcodex.CMA
            Qd.Question = QuesFormat_CMA_Club(Qd)
            Header = Qd.Header
            Ques = Qd.Question
            Ans = Qd.Answer
          Case EnumOrgcodex.NAZ
            Header = QuesKindToCode(Qd.Kind)
            Ques = Qd.Question
            Ans = Qd.Answer
        End Select
        Select Case ModInfo.Orgcodex
          Case EnumOrgcodex.AG, EnumOrgcodex.PH, EnumOrgcodex.UPCJR, EnumOrgcodex.UPCSR, _
            EnumOrgcodex.AACS, EnumOrgcodex.BQF, EnumOrgcodex.FM, EnumOrgcodex.CMA, EnumOrgcodex.NAZ
            ' For these organizations, references found in the answer are expanded into "reference
            ' text" lines separated by line feeds. For FM, each reference's square brackets are
            ' also removed where it appears in the answer.
            Dim Refs = RefGet(Qd.Answer, True, False, False)
            If Not Refs Is Nothing Then
              For Each Ref In Refs
                StringAddDelim(Verses, vbLf)
                Verses += TextData.Verses(Ref.RefxLow).Ref + " " + TextData.Verses(Ref.RefxLow).Text
                Select Case ModInfo.Orgcodex
                  Case EnumOrgcodex.FM
                    Dim ShortenedRef = Ref.Ref.Replace("[", "").Replace("]", "")
                    Ans = StringReplaceAll(Ans, Ref.Ref, ShortenedRef)
                End Select
              Next
            End If
        End Select
        Ques = QuesPurgeParagraph(Ques)
        Ans = QuesPurgeParagraph(Ans)
        Verses = QuesPurgeParagraph(Verses)
        ' The Book field holds Points for JBQ and the entry kind for every other organization.
        Dim Book As Integer
        Select Case ModInfo.Orgcodex
          Case EnumOrgcodex.JBQ
            Book = Qd.Points
          Case Else
            Book = Qd.Kind
        End Select
        Select Case ModInfo.Orgcodex
          Case EnumOrgcodex.FM
            Ans = "( " + Ans + " )"
        End Select
        ' Outside JBQ, entries with set 0 get a running number, the count of lines written so far
        ' plus one, instead of their key. For example, the third line gets 0003.
        Dim Keyx = Qd.Key
        Select Case ModInfo.Orgcodex
          Case EnumOrgcodex.JBQ
          Case Else
            If Qd.Setx = 0 Then
              Keyx = CsvLines.Count + 1
            End If
        End Select

        ' Each line has thirteen tilde-separated fields in fixed order. Numeric fields are
        ' zero-padded to a fixed width, for example a key of 7 becomes "0007", while the rating is
        ' written unpadded.
        CsvLines.Add(Keyx.ToString("0000") + "~" +
                     Qd.Setx.ToString("00") + "~" +
                     Qd.Nbr.ToString("00") + "~" +
                     Qd.RefxLow.ToString("0000") + "~" +
                     Qd.RefxHigh.ToString("0000") + "~" +
                     Qd.Rating.ToString + "~" +
                     Book.ToString("00") + "~" +
                     Qd.Category.ToString("00") + "~" +
                     Qd.Keywordx.ToString("0000") + "~" +
                     Header + "~" +
                     Ques + "~" +
                     Ans + "~" +
                     Verses)
      Next
    Next
    ' All lines are joined with CR LF and written in one call once every entry has been processed.
    FileWriteAllText(File, Join(CsvLines.ToArray, vbCrLf), False)
  End Sub

End Class
