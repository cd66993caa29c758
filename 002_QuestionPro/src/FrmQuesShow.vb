''' <summary>
''' Shows one question in a resizable window: the caller fills the public size, format settings and
''' question fields, and on load the form sizes and centers itself, then draws the question into
''' PanQues; Escape closes it.
''' </summary>
Friend Class FrmQuesShow
    ''' <summary>
    ''' These fields are read only in Load, so they must be set before the form is shown.
    ''' </summary>
    Public PublicWidth As Integer
    Public PublicHeight As Integer
    Public PublicQuesFormatSettings As ModQues.StructQuesFormatSettings
    Public PublicQi As ModQues.StructQuesQi
    Public PublicQds As List(Of ModQues.StructQuesQd)

    Private Sub FrmQuesShow_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.Escape Then Me.Close()
    End Sub

    Private Sub FrmQuesShow_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Size is set before centering so the final size is what gets centered.
        Me.Width = PublicWidth
        Me.Height = PublicHeight
        CenterToScreen()
        ModQues.QuesListToPic(PanQues, PublicQi, PublicQds, PublicQuesFormatSettings)
    End Sub
End Class
