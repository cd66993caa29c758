''' <summary>
''' Shows a progress dialog whose label text is looked up by the PublicMessage value; the Cancel
''' button is hidden only for uploads, and clicking it sets the shared ProgressCanceled flag before
''' closing the form.
''' </summary>
Friend Class FrmProgress

    ''' <summary>
    ''' Must be set before the form loads, since Load picks the label text and Cancel visibility
    ''' from it.
    ''' </summary>
    Public PublicMessage As EnumMessage

    Private Sub FrmProgress_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        ButtonExInit(Me)   ' đặt giao diện ButtonEx

        ButExCancel.Image = ImageListGetImage(FrmBitmaps.Iml16x16, "DialogCancel_White")

        ' Cleared on every load so an earlier cancel does not carry into this run.
        ProgressCanceled = False

        Select Case PublicMessage

            Case EnumMessage.Printing

            Case EnumMessage.Proofing

            Case EnumMessage.Downloading

            Case EnumMessage.Uploading
                ButExCancel.Visible = False

        End Select

        LabMessage.Text = MessageText(CStr(PublicMessage))

        Show()
        Refresh()

    End Sub

    Private Sub ButExCancel_Click(sender As Object, e As EventArgs) Handles ButExCancel.Click
        UpdateMessage(True, "Canceling...", False)
        ' Set before Dispose so the flag is already true once the form closes.
        ProgressCanceled = True
        Dispose()
    End Sub

End Class
