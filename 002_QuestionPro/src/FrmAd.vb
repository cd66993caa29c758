''' <summary>
''' Shows an ad form that closes on Escape and opens PublicUrl when its link is clicked; on closing
''' it marks the first-run ad as shown in the global settings.
''' </summary>
Public Class FrmAd

    ''' <summary>
    ''' The caller sets this before showing the form, and the link opens it.
    ''' </summary>
    Public PublicUrl As String = String.Empty

    Private Sub FrmAd_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        'close form
        'save that ad was viewed
        SettingsGlobal(0, EnumSettingsGlobal.FirstRunAdShown).Bool = True
        ' Write the settings file so the flag is kept after a restart.
        SettingsSave(0, SettingsGlobalFile, SettingsGlobal)
    End Sub

    Private Sub FrmAd_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Select Case e.KeyCode
            Case Keys.Escape
                Me.Close()
        End Select
    End Sub

    Private Sub FrmAd_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Select Case ModInfo.Orgcodex
            Case EnumOrgcodex.BC, EnumOrgcodex.BQ
                'do nothing
            Case Else
                ' Every other code shows "Quiz" in place of "Bowl" in the label.
                LabStudyPro.Text = LabStudyPro.Text.Replace("Bowl", "Quiz").Replace("Bowl", "Quiz")
        End Select

        'round corners
        RoundCorners(Me)

    End Sub

    Private Sub LnkInfo_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles LnkInfo.LinkClicked
        'open link in browsert
        Process.Start(PublicUrl)
    End Sub
End Class
