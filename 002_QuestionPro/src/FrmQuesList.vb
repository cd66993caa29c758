' Shows a list of questions in a list view, previews the selected question's text in a highlight
' picture box, and works in View, Pick or Edit mode. The caller fills the public fields before
' showing the form. Load sets up the buttons and columns, then LsvPop adds one row per question,
' with each row's Tag holding its index into PublicQds. Selecting a row draws the preview from
' that index. In Edit mode the status buttons save a new status to PublicFileToEdit and refresh
' the rows. In Pick mode, OK sets Abort when nothing is checked, and FormClosing then keeps the
' form open.
Option Explicit On
Option Infer Off

Imports System.Drawing.Printing

Friend Class FrmQuesList
    '--------------------------------------------------------
    'Public vars

    Public PublicTitle As String
    Public PublicImage As Image
    ''' <summary>
    ''' Chooses the mode: View shows only a close button, Edit shows the status buttons, and Pick
    ''' makes OK require at least one checked row.
    ''' </summary>
    Public PublicAction As ModQuesList.EnumQuesListAction
    Public PublicShowAuthor As Boolean
    ''' <summary>
    ''' Any nonzero value moves the form to the top of the screen and uses this as its height.
    ''' </summary>
    Public PublicOverrideHeight As Integer
    ''' <summary>
    ''' Zero means the question font size from settings is taken on the first selection.
    ''' </summary>
    Public PublicFontSize As Integer

    ''' <summary>
    ''' When set, LsvPop puts a blank separator row between questions of different sets.
    ''' </summary>
    Public PublicSetFlag As Boolean
    Public PublicShowSetInfo As Boolean
    Public PublicCheckAll As Boolean
    Public PublicMultiSelect As Boolean

    Public PublicFormatSettings As ModQues.StructQuesFormatSettings
    
    ''' <summary>
    ''' Status buttons load questions from this file by key and save them back to it.
    ''' </summary>
    Public PublicFileToEdit As String

    Public PublicQi As ModQues.StructQuesQi 'Read Only
    Public PublicQds() As ModQues.StructQuesQd
    ''' <summary>
    ''' The row whose question Key equals this value becomes the initial selection, unless an
    ''' earlier case in LsvPop's Select Case matches first.
    ''' </summary>
    Public PublicKey As Integer

    ''' <summary>
    ''' Questions whose Key is found in this list start out checked.
    ''' </summary>
    Public PublicPreSelect As New List(Of String)

    '--------------------------------------------------------

    Private Sub FrmQuesList_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

        ' Only ButExOk_Click sets Abort, so cancelling here keeps a Pick form open after its
        ' warning.
        If DialogResult = Windows.Forms.DialogResult.Abort Then e.Cancel = True
    End Sub

    Private Sub FrmQuesList_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        '<<Initialize Form>>
        ButPrint.Image = ModCommon.ImageListGetImage(FrmBitmaps.Iml16x16, "Print2")

        ' An Integer used as a condition, so any nonzero height counts as an override.
        If PublicOverrideHeight Then
            Top = 0
            Height = PublicOverrideHeight
        End If

        Dim ButsTemp() As Button = Nothing
        If PublicAction = ModQuesList.EnumQuesListAction.View Then
            ButsTemp = New Button() {ButExClose}
            TableLayoutPanelMain.Visible = False
            TableLayoutPanelClose.Visible = True
            TableLayoutPanelClose.Left = TableLayoutPanelMain.Left
        Else
            ButsTemp = New Button() {ButExOk, ButExCancel}
        End If
        If PublicImage Is Nothing Then PublicImage = My.Resources.QuesList_16

        ModCommon.FrmInit(Me, PublicImage, PublicTitle, PanBar, ButsTemp)

        ' The wait cursor and message stay up while the list fills and are reset once it is done.
        ModCommon.UpdateCursor(True, Cursors.WaitCursor)
        ModCommon.UpdateMessage(True, 13, False)

        '<<Update List>>

        PublicFormatSettings.ShowJeopardyPoints = True
        If PublicShowAuthor Then PublicFormatSettings.ShowAuthor = True

        ' Set columns are requested when either the set flag or the set info flag is on.
        ModQuesList.QuesListLsvExInit(LsvExQ, PublicAction, PublicQi, PublicMultiSelect, PublicSetFlag Or PublicShowSetInfo,
                                      PublicShowAuthor)

        ' With no question array, the list stays empty and the print button keeps its designer
        ' state.
        If Not PublicQds Is Nothing Then
            ButPrint.Enabled = True
            LsvPop(LsvExQ)
        End If

        ModCommon.UpdateMessage(True, 0, False)
        ModCommon.UpdateCursor(True, Cursors.Default)

        If PublicAction = ModQuesList.EnumQuesListAction.Edit Then
            FlwStatus.Visible = True

            ButStatus0.Image = ModCommon.ImageListGetImage(FrmBitmaps.Iml16x16, "StatusAvail")
            ButStatus1.Image = ModCommon.ImageListGetImage(FrmBitmaps.Iml16x16, "StatusUsed")
            ButStatus2.Image = ModCommon.ImageListGetImage(FrmBitmaps.Iml16x16, "StatusHold")

            ' For the two program ids listed, Used is hidden and Hold is shown. For all others,
            ' Used depends on the org code check and Hold keeps its designer state.
            Select Case ModCommon.ProgInfo.Id
                Case ModCommon.EnumProgId.QuizPro,
                    ModCommon.EnumProgId.PowerPlay

                    ButStatus1.Visible = False
                    ButStatus2.Visible = True

                Case Else

                    ButStatus1.Visible = ModCommon.OrgcodexNotIn(ModCommon.EnumOrgcodex.JBQ)
            End Select

        Else
            FlwStatus.Visible = False
        End If

        Text &= ": " & ModCommon.ArrayMax(PublicQds).ToString & " questions"
    End Sub

    Private Sub FrmQuesList_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize

        ' Redraws the preview for the new size by calling the handler directly, since it ignores
        ' its arguments.
        If LsvExQ.SelectedItems.Count > 0 Then LsvExQ_SelectedIndexChanged(Nothing, Nothing)
    End Sub

    '############################################################
    '<<List View>>
    '############################################################

    Private Sub LsvExQ_ColumnClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ColumnClickEventArgs) _
                                   Handles LsvExQ.ColumnClick

    End Sub

    Private Sub LsvExQ_ItemChecked(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemCheckedEventArgs) _
        Handles LsvExQ.ItemChecked

        ' Keeps checked and selected in step, and clears the preview when a row is unchecked.
        If e.Item.Checked Then
            e.Item.Selected = True
        Else
            Call ModCommon.PicClear(PicBoxHiliteQ.PicText)
            e.Item.Selected = False
        End If
    End Sub

    Private Sub LsvExQ_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles LsvExQ.SelectedIndexChanged
        Dim LsvItem As ListViewItem

        ' Initialized is set only at the end of LsvPop, so selection events raised while rows are
        ' added are ignored.
        If LsvExQ.Initialized = False OrElse LsvExQ.SelectedItems.Count < 1 Then Exit Sub

        If PublicFontSize = 0 Then PublicFontSize = ModSettings.SettingsFonts(0, EnumSettingsFonts.Questions).Font.Size

        ' The first selected row's Tag gives the index into PublicQds, and Val turns it into a
        ' number.
        ModQuesList.QuesListDisplay(LsvExQ, PicBoxHiliteQ, PublicFontSize, PublicQi, PublicQds, Val(LsvExQ.SelectedItems(0).Tag),
                        PublicFormatSettings, PublicSetFlag)

        ' With checkboxes, a multi-row selection becomes checks. For example, selecting three rows
        ' checks all three, then clears the selection and the preview.
        If LsvExQ.CheckBoxes And LsvExQ.SelectedItems.Count > 1 Then
            For Each LsvItem In LsvExQ.SelectedItems
                LsvItem.Checked = True
            Next
            LsvExQ.SelectedItems.Clear()
            Call ModCommon.PicClear(PicBoxHiliteQ.PicText)
        End If
    End Sub

    Private Sub ButStatus_Click(sender As Object, e As EventArgs) Handles ButStatus1.Click, ButStatus0.Click, ButStatus2.Click
        ' The status comes from the last character of the button name, so ButStatus2 gives status
        ' 2.
        Dim QdStatus As Integer = CInt(Val(sender.name.Substring(sender.name.length - 1)))

        For Each LsvItem As ListViewItem In LsvExQ.SelectedItems
            Dim intTemp As Integer = CInt(Val(LsvItem.SubItems("Key").Text))
            ' Rows whose key is not positive are skipped.
            If intTemp > 0 Then
                ' Each row is reloaded from the file, given the new status, saved and then
                ' redrawn, one question at a time.
                Dim QdTemp() As ModQues.StructQuesQd = ModQues.QuesKeysToQds(PublicFileToEdit, New Integer() {intTemp}, False)
                QdTemp(0).Status = QdStatus
                ModQues.QuesQdSave(PublicFileToEdit, QdTemp, False, True)
                Call ModQues.QuesIndexData(LsvItem, QdTemp(0), PublicQi, PublicQi.SetQuesPer > 0)
            End If
        Next

        ModCommon.LsvCheckboxClear(LsvExQ, -1)
    End Sub

    Private Sub ButPrint_Click(sender As Object, e As EventArgs) Handles ButPrint.Click

        ' Admin mode writes the whole question set as RTF at font size 12. Other users get the
        ' list printed to the printer.
        If ModCommon.AdminMode Then
            Dim Settings As ModQues.StructQuesFormatSettings = PublicFormatSettings
            Settings.FontSize = 12
            ModQues.QuesOutputToText(ModQues.EnumQuesOutput.Rtf, PublicQi, PublicQds, PublicSetFlag, True, Settings,
                                     "", True)
        Else
            ' A temporary list view is filled the same way, without the author column. The Key
            ' column is dropped, the question column is widened, and the form caption goes in Tag.
            ' The list is then printed and disposed.
            Dim LsvTemp As New ListViewEx
            ModQuesList.QuesListLsvExInit(LsvTemp, PublicAction, PublicQi, PublicMultiSelect, PublicSetFlag, False)
            LsvPop(LsvTemp)
            LsvTemp.Columns.Remove(LsvTemp.Columns("Key"))
            LsvTemp.Columns("Ques").Width = 9999
            LsvTemp.Tag = Text
            LsvTemp.Print(ModCommon.PdocGlobal, PrintAction.PrintToPrinter, True, True)
            LsvTemp.Dispose()
        End If
    End Sub

    '############################################################
    '<<Buttons>>
    '############################################################

    Private Sub ButExOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButExOk.Click
        Dim msg As String

        Select Case PublicAction
            Case ModQuesList.EnumQuesListAction.View
                Exit Sub
            Case ModQuesList.EnumQuesListAction.Pick
                If LsvExQ.CheckedItems.Count = 0 Then
                    msg = "No questions checked."
                    Call MessageBox.Show(msg, ModCommon.ProgTitle(), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    ' Abort makes FormClosing cancel the close, so the user can check questions
                    ' and try again.
                    DialogResult = Windows.Forms.DialogResult.Abort
                    Exit Sub
                End If
        End Select
    End Sub

    '############################################################
    '<<Subs>>
    '############################################################

    Private Sub LsvPop(ByVal LsvEx As ListViewEx)
        Dim i As Integer
        ' Starts at 0, so no separator is placed before the first set.
        Dim intPriorSetx As Integer
        Dim intSelected As Integer
        Dim LsvNew As ListViewItem
        Dim LsvItem As ListViewItem

        For i = 0 To PublicQds.Length - 1
            ModCommon.UpdateProgress(True, i, PublicQds.Length, "")

            ' Example: Setx values 1, 1, 2 put one separator before the first set-2 question, with
            ' SetSortX "001-9999-00".
            If PublicSetFlag And
               PublicQds(i).Setx <> intPriorSetx And intPriorSetx <> 0 Then
                'Separate Sets by blank lines.
                'Old method put in SetSort of 9999.00 but that causes problems when
                'the listview is sorted.  8-2-2015
                'New Method puts in SetSortX of 00xxx-9999-00
                'so that it sorts above the set (works for one thousand sets).
                'Split it back up in QuesListLsvExInit sorting when SetX = 9999.
                LsvNew = ModCommon.LsvItemAdd(LsvEx, False, "")
                LsvNew.SubItems("SetSortX").Text = intPriorSetx.ToString("000") & "-9999-00"
                ' A Tag of -1 marks a separator row that stands for no question.
                LsvNew.Tag = "-1"
            End If

            intPriorSetx = PublicQds(i).Setx

            LsvItem = ModCommon.LsvItemAdd(LsvEx, False, "")
            ModQues.QuesIndexData(LsvItem, PublicQds(i), PublicQi, PublicSetFlag)

            ' The index is stored as text. The Key column, not this Tag, is what the status
            ' buttons use.
            LsvItem.Tag = i.ToString

            ' Select Case True runs only the first true case, so with CheckAll on, PublicKey and
            ' the preselect list are never consulted.
            Select Case True
                Case PublicCheckAll
                    LsvItem.Checked = True
                Case PublicKey = PublicQds(i).Key
                    ' This is the list index, which counts separator rows, not the array index.
                    intSelected = LsvItem.Index
                Case PublicPreSelect IsNot Nothing AndAlso PublicPreSelect.IndexOf(PublicQds(i).Key) >= 0
                    LsvItem.Checked = True
            End Select

        Next

        ModCommon.UpdateProgress(True, 0, 0, "")

        With LsvEx
            ' From here on, selection changes update the preview.
            .Initialized = True

            ' Without checkboxes, the row chosen by PublicKey is selected, or row 0 if no key
            ' matched. Selecting it raises the handler that draws the preview.
            If Not .CheckBoxes And .Items.Count > 0 Then
                .Items(intSelected).Selected = True
                .Items(intSelected).Focused = True
                .EnsureVisible(intSelected)
            End If

            ' An empty list is disabled.
            .Enabled = (LsvEx.Items.Count > 0)
        End With
    End Sub

End Class
