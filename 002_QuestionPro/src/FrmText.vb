' Shows one verse's text in a TextViewer control. It is configured through two public fields that
' must be set before the form loads. PublicDisplayListid picks Listid mode, which uses the
' settings font and Up/Down navigation, or Slim mode at size 12. PublicRefx picks the starting
' verse. Load initializes the control before assigning RefxDisplayed, and the RefxChanged handler
' rebuilds the caption.
Option Explicit On
Option Strict On
Option Infer Off

Public Class FrmText

  Public PublicDisplayListid As Boolean
  Public PublicRefx As Integer

  Private Sub FrmText_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
    If e.KeyCode = Keys.Escape Then
      Close()
    Else
      If PublicDisplayListid Then
        Select Case e.KeyCode
          ' Up/Down are marked handled so the key is not processed further. This navigation exists
          ' only in Listid mode.
          Case Keys.Up : TextViewer1.ListidPrevious() : e.Handled = True
          Case Keys.Down : TextViewer1.ListidNext() : e.Handled = True
        End Select
      End If
    End If
  End Sub

  Private Sub FrmText_Load(sender As Object, e As EventArgs) Handles MyBase.Load


    'Initialize Control
    With TextViewer1
      If PublicDisplayListid Then
        .Mode = TextViewer.EnumTextViewerMode.Listid
        .Fontsize = SettingsFonts(0, EnumSettingsFonts.Text).Font.Size
        If ForceBreakdownMode Then TextViewer1.CboChapter.Width = 200
      Else
        .Mode = TextViewer.EnumTextViewerMode.Slim
        .Fontsize = 12
      End If
      .Initialize()
    End With

    ' The copy button is shown only in Pririlor.
    ButExCopy.Visible = ProgInfo.Id = EnumProgId.Pririlor

    Dim Key4 As String = String.Empty
    If PublicDisplayListid Then
      Key4 = "AnalysisVerse"
    Else
      Key4 = "Scripture"
    End If

    ' A value of 0 falls back to index 1 before it indexes TextData.Verses for the caption.
    If PublicRefx = 0 Then PublicRefx = 1
    FrmInit(Me, ImageListGetImage(FrmBitmaps.Iml16x16, Key4), TextData.Verses(PublicRefx).Ref, Nothing, Nothing)

    'Initialize Control data

    TextViewer1.RefxDisplayed = PublicRefx

  End Sub

  Private Sub TextViewer1_RefxChanged() Handles TextViewer1.RefxChanged

    Text = RefxFormat(TextViewer1.RefxDisplayed, Nothing, EnumRefStyle.Full)
    Select Case ModInfo.Orgcodex
      Case EnumOrgcodex.Jos21, EnumOrgcodex.Wescott21
        ' Only these two Orgcodex values get the locator appended after the full reference.
        Text &= UpciLocatorGet(TextViewer1.RefxDisplayed, True)
      Case Else
    End Select

  End Sub

  Private Sub ButExCopy_Click(sender As Object, e As EventArgs) Handles ButExCopy.Click

    Dim Txt As String = TextViewer1.RtxExText.SelectedText.Trim.ToUpper
    Dim Wpos As Integer = PosiToWposFromRefx(TextViewer1.RefxDisplayed, TextViewer1.RtxExText.SelectionStart)
    ' Builds "reference~position~TEXT" from the Maxi reference, the word position zero-padded to
    ' three digits (7 becomes "007"), and the trimmed, upper-cased selection.
    ClipboardSetText(RefxFormat(TextViewer1.RefxDisplayed, Nothing, EnumRefStyle.Maxi) & "~" & Wpos.ToString("000") & "~" & Txt, TextDataFormat.Text)
    Beep()

  End Sub

End Class
