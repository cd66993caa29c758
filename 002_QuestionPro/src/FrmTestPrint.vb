''' <summary>
''' A dialog that lists four printable test parts, collects the checked ones into
''' PublicTestElements, and records the chosen print action. Callers set the Public flags and
''' PublicFile before showing it. When PublicShowPrintActionFlag is set, OK also hides the form,
''' loads the test from PublicFile and prints it through ModTestPrint.TestPrint. A DialogResult of
''' Abort is used as an internal signal that keeps the form open when nothing is checked.
''' </summary>
Friend Class FrmTestPrint
    Public PublicCheckAllFlag As Boolean
    Public PublicShowPrintActionFlag As Boolean
    Public PublicSeparateFilesFlag As Boolean
    Public PublicFile As String
    Public PublicSets() As Integer
    Public PublicPrintAction As Printing.PrintAction
    Public PublicFormatSettings As ModQues.StructQuesFormatSettings = Nothing
    Public PublicTestElements() As ModTest.EnumTestElement
    ''' <summary>
    ''' Remembers the check state applied by the last check-all toggle, so the next header click
    ''' flips it; Load seeds it from PublicCheckAllFlag.
    ''' </summary>
    Private Checked As Boolean
    Private Sub FrmTestPrint_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Setting DialogResult on a modal form starts closing it, so ButExOk_Click's Abort for an
        ' empty selection ends up here and the dialog stays open.
        If DialogResult = System.Windows.Forms.DialogResult.Abort Then e.Cancel = True
    End Sub
    Private Sub FrmTestPrint_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        RadPrintPreview.Image = FrmBitmaps.Iml16x16.Images("Print1" & ExtWithDot(EnumExt.png))
        RadPrint.Image = FrmBitmaps.Iml16x16.Images("Print2" & ExtWithDot(EnumExt.png))
        RadPrintPreview.Visible = PublicShowPrintActionFlag
        RadPrint.Visible = PublicShowPrintActionFlag
        ' The radio buttons sit above the list only when a print action is offered, so the list
        ' moves up to fill their space when they are hidden.
        If PublicShowPrintActionFlag Then
            LsvExSet.Top = 40
        Else
            LsvExSet.Top = 3
        End If
        LsvExSet.Height = Me.ClientSize.Height - PanBottom.Height - LsvExSet.Top - 3

        Me.Text = "Open Test"

        LsvExSet.Columns.Add("")
        LsvColWidth(LsvExSet, 0, False)
        LsvItemAdd(LsvExSet, False, 0).LsvSubitem(0, "Cover", -1)
        LsvItemAdd(LsvExSet, False, 1).LsvSubitem(0, "Test", -1)
        LsvItemAdd(LsvExSet, False, 2).LsvSubitem(0, "Key", -1)
        LsvItemAdd(LsvExSet, False, 3).LsvSubitem(0, "Answer Sheet", -1)
        With LsvExSet
            .CheckboxStyle = ListViewEx.EnumCheckboxStyle.None
            .Font = New System.Drawing.Font(LsvExSet.Font, System.Drawing.FontStyle.Regular)
            If PublicCheckAllFlag Then
                For Each Item0 As ListViewItem In .Items
                    Item0.Checked = True
                Next
            End If
            .Initialized = True
        End With
        ButExOk.Enabled = LsvExSet.Items.Count > 0
        ' Resizes the window so the client area is exactly the list's width plus an equal margin
        ' on each side.
        Me.Width = Me.Width - Me.ClientSize.Width + (LsvExSet.Width + LsvExSet.Left * 2)
        Me.CenterToScreen()
        FrmInit(Me, My.Resources.QuesSets_16, "", PanBar, New System.Windows.Forms.Button() {ButExOk, ButExCancel})
        Checked = PublicCheckAllFlag
    End Sub
    Private Sub LsvExSet_ColumnClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ColumnClickEventArgs) Handles LsvExSet.ColumnClick
        ' The toggle only acts when the clicked column's Name is "Checkbox"; clicks on other
        ' columns are ignored.
        Select Case LsvExSet.Columns(e.Column).Name
            Case "Checkbox"
                If LsvExSet.Items.Count > 0 Then
                    Checked = Not Checked
                    For Each Item0 As ListViewItem In LsvExSet.Items
                        Item0.Checked = Checked
                    Next
                End If
        End Select
    End Sub
    Private Sub LsvExSet_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles LsvExSet.DoubleClick
        If LsvExSet.SelectedItems.Count > 0 Then
            ' Runs the OK logic first, which may already print, and closes with OK only if
            ' something was checked.
            ButExOk_Click(Nothing, Nothing)
            If LsvExSet.CheckedItems.Count > 0 Then
                DialogResult = Windows.Forms.DialogResult.OK
                Me.Close()
            End If
        End If
    End Sub
    Private Sub ButExOk_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ButExOk.Click
        If LsvExSet.CheckedItems.Count = 0 Then
            DialogResult = System.Windows.Forms.DialogResult.Abort
        Else
            Dim N As Integer
            For Each Item0 As ListViewItem In Me.LsvExSet.Items
                If Item0.Checked Then
                    ' ReDim Preserve at index N both grows and trims the array, so it ends with
                    ' exactly one entry per checked item; for example, checking two rows gives a
                    ' length of 2.
                    ReDim Preserve PublicTestElements(N)
                    PublicTestElements(N) = CType(Val(Item0.Tag), ModTest.EnumTestElement)
                    N += 1
                End If
            Next

            ' The first checked radio wins; if neither is checked, PublicPrintAction keeps its
            ' previous value.
            Select Case True
                Case Is = RadPrintPreview.Checked : PublicPrintAction = Printing.PrintAction.PrintToPreview
                Case Is = RadPrint.Checked : PublicPrintAction = Printing.PrintAction.PrintToPrinter
            End Select
            If PublicShowPrintActionFlag Then
                Me.Hide()
                ModTest.TestFile = PublicFile
                ModTest.TestTi = ModTest.TestPopTi(ModTest.TestFile)
                Dim Sts() As Integer = Nothing
                Dim Elms() As ModTest.EnumTestElement = Nothing
                Dim TotQ As Integer = 0
                ' Builds two parallel arrays for TestPrint. A Section element expands to one entry
                ' per section, with Sts holding that section's index, and any other element adds
                ' one entry with Sts left at 0. For example, with three sections and elements
                ' Cover, Section, Key, this gives Elms = Cover, Section, Section, Section, Key and
                ' Sts = 0, 0, 1, 2, 0.
                For Each TestElement As ModTest.EnumTestElement In PublicTestElements
                    Select Case TestElement
                        Case ModTest.EnumTestElement.Section
                            For Q As Integer = 0 To ModTest.TestTi.Secs.Length - 1
                                ReDim Preserve Sts(TotQ)
                                Sts(TotQ) = Q
                                ReDim Preserve Elms(TotQ)
                                Elms(TotQ) = ModTest.EnumTestElement.Section
                                TotQ += 1
                            Next
                        Case Else
                            ReDim Preserve Sts(TotQ)
                            ReDim Preserve Elms(TotQ)
                            Elms(TotQ) = TestElement
                            TotQ +=
                            1
                    End Select
                Next
                ModTestPrint.TestPrint(PdocGlobal, PublicPrintAction, ModTest.TestTi, Sts, Elms)
            End If
        End If
    End Sub
End Class
