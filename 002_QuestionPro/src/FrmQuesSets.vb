' Lets the user check one or more question sets in a list and, when printing is enabled, prints
' their questions. The caller sets the Public fields before showing the form, and the OK handler
' writes the chosen set numbers back to PublicSetxs. When PublicShowPrintActionFlag is set, OK
' also hides the form, loads every question for the checked sets once, and filters them. It then
' prints the questions either as one job or as one job per set.
Option Explicit On

Imports System.Windows.Forms.ListView
Imports System.Linq
Imports System.Drawing.Printing
Imports System.Math

Friend Class FrmQuesSets

    ''' <summary>
    ''' Caller-set options: whether every row starts checked, whether the print/preview choice and
    ''' printing run, and whether each set prints separately.
    ''' </summary>
    Public PublicCheckAllFlag As Boolean, PublicShowPrintActionFlag As Boolean, PublicSeparateFilesFlag As Boolean
    Public PublicFile As String, PublicQi As ModQues.StructQuesQi, PublicSetxs() As Integer
    Public PublicPrintAction As PrintAction

    Public PublicFormatSettings As New ModQues.StructQuesFormatSettings

    Dim Checked As Boolean

    Private Sub FrmQuesSets_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        ' ButExOk_Click sets Abort when no row is checked, so cancelling the close keeps the
        ' dialog open instead of returning with nothing chosen.
        If DialogResult = DialogResult.Abort Then e.Cancel = True
    End Sub

    Private Sub FrmQuesSets_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        RadPrintPreview.Image = FrmBitmaps.Iml16x16.Images("Print1" & ExtWithDot(EnumExt.png))
        RadPrint.Image = FrmBitmaps.Iml16x16.Images("Print2" & ExtWithDot(EnumExt.png))

        RadPrintPreview.Visible = PublicShowPrintActionFlag
        RadPrint.Visible = PublicShowPrintActionFlag
        If PublicShowPrintActionFlag Then
            ' The list starts below the print radio buttons when they are shown, or near the top
            ' when they are hidden.
            LsvExSet.Top = 40
        Else
            LsvExSet.Top = 3
        End If

        ' The list fills the space above the bottom panel with a 3-pixel gap, e.g. client height
        ' 400, panel 50, top 40 gives 307.
        LsvExSet.Height = ClientSize.Height - PanBottom.Height - LsvExSet.Top - 3

        Text = "Choose Sets..."

        QuesSetsLsv(PublicFile, PublicQi, LsvExSet, 0, False, False, False, True, True, PublicCheckAllFlag, True, True, False)

        ButExOk.Enabled = LsvExSet.Items.Count > 0

        CenterToScreen()
        FrmInit(Me, My.Resources.QuesSets_16, "", PanBar, New Button() {ButExOk, ButExCancel})
        Checked = PublicCheckAllFlag
    End Sub

    Private Sub LsvExSet_DoubleClick(sender As Object, e As EventArgs) Handles LsvExSet.DoubleClick
        If LsvExSet.SelectedItems.Count > 0 Then
            ' Runs the OK logic first, then stays open if nothing is checked; otherwise it returns
            ' OK.
            ButExOk_Click(Nothing, Nothing)
            If LsvExSet.CheckedItems.Count = 0 Then Exit Sub
            DialogResult = DialogResult.OK
            Me.Close()
        End If
    End Sub

    Private Sub ButExOk_Click(sender As Object, e As EventArgs) Handles ButExOk.Click
        If LsvExSet.CheckedItems.Count = 0 Then
            DialogResult = DialogResult.Abort
            Exit Sub
        End If

        ' Sized to the checked count, e.g. 3 checked rows give indices 0 to 2.
        ReDim PublicSetxs(LsvExSet.CheckedItems.Count - 1)
        Dim i As Integer
        For Each lvi As ListViewItem In LsvExSet.CheckedItems
            ' Val turns non-numeric text into 0.
            PublicSetxs(i) = Val(lvi.SubItems("SetSortX").Text)
            i += 1
        Next

        ' Picks the first checked radio button; if neither is checked, PublicPrintAction keeps
        ' whatever value it already had.
        Select Case True
            Case RadPrintPreview.Checked
                PublicPrintAction = PrintAction.PrintToPreview
            Case RadPrint.Checked
                PublicPrintAction = PrintAction.PrintToPrinter
        End Select

        ' Without the print options, the caller only reads PublicSetxs and nothing is printed
        ' here.
        If PublicShowPrintActionFlag Then
            Hide()

            With PublicFormatSettings
                .File = PublicFile
                .Parameters = RangeDescrip(PublicQi.Range, ModSt.EnumRefStyle.Mini, True, True)
                .Heading = PublicQi.Descrip
                .Copyright = PublicQi.Copyright
                .DividerBetweenQues = True
                .CompetitionFormat = True
                .LeftMargin = 60
                .TopMargin = 40
                If ModInfo.Orgcodex = EnumOrgcodex.PH Then .BBowlFlag = True
            End With

            ' All questions for every chosen set are loaded once, ordered by set number, and then
            ' split per pass below.
            Dim QdsAll() As ModQues.StructQuesQd = ModQues.QuesFileToQd(PublicFile, ModQues.QuesSqlSets(PublicSetxs), EnumSortOrder.SetNbr, False)

            Dim ArySetxs As New List(Of Integer)
            If PublicSeparateFilesFlag Then
                ArySetxs.AddRange(PublicSetxs)
            Else
                ' -1 marks a single pass that takes every loaded question.
                ArySetxs.Add(-1)
            End If

            For Each Setx As Integer In ArySetxs
                Dim Qds As New List(Of ModQues.StructQuesQd)
                For Each Qd As ModQues.StructQuesQd In QdsAll
                    If Setx = -1 Or Qd.Setx = Setx Then
                        Dim BlInclude As Boolean = True
                        If PublicFormatSettings.SkipExtraBonus Then
                            ' With SkipExtraBonus on, bonus questions numbered above SetQuesPer
                            ' are left out.
                            If QuesKindTubo(Qd.Kind) = EnumQuesTubo.Bonus And Qd.Nbr > PublicQi.SetQuesPer Then BlInclude = False
                        End If
                        If BlInclude Then Qds.Add(Qd)
                    End If
                Next
                ' A set left with no questions produces no print job.
                If Qds.Count = 0 Then Continue For

                Dim AryQds() As ModQues.StructQuesQd = Qds.ToArray

                Dim StrFilename As String
                Select Case ModInfo.Orgcodex
                    ' For these organisations, QuesRegulationMix is applied with the current set,
                    ' or once for each chosen set when printing as one job.
                    Case EnumOrgcodex.PJST, EnumOrgcodex.MOEP, EnumOrgcodex.AACS
                        If PublicSeparateFilesFlag Then
                            QuesRegulationMix(New ModQuesRegulation.StructQuesRegulation, AryQds, Setx, False)
                        Else
                            For i = 0 To PublicSetxs.GetUpperBound(0)
                                QuesRegulationMix(New ModQuesRegulation.StructQuesRegulation, AryQds, PublicSetxs(i), False)
                            Next
                        End If
                    Case Else
                End Select
                QuesPrint(PublicPrintAction, False, New ModQuesRegulation.StructQuesRegulation, PublicQi, AryQds, True, PublicFormatSettings)

                If PublicSeparateFilesFlag Then
                    StrFilename = FilenameEdit(PublicFormatSettings.File, True)
                    ' For example, set 7 gives the edited file name plus "-07.pdf", and the full
                    ' path under PathDocs goes to the clipboard.
                    StrFilename &= "-" & Setx.ToString("00") & ".pdf"
                    ClipboardSetText(PathDocs & "\" & StrFilename, TextDataFormat.Text)
                End If
            Next

        End If
    End Sub

End Class
