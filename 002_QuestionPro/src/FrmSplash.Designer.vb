<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmSplash
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal Disposing As Boolean)
        If Disposing Then
            If components IsNot Nothing Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(Disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.PanMain = New System.Windows.Forms.Panel()
        Me.ButExClose = New QuestionPro.ButtonEx()
        Me.LabExValCode = New QuestionPro.LabelEx()
        Me.LabExRegisteredBy = New QuestionPro.LabelEx()
        Me.LabExLicensedBy = New QuestionPro.LabelEx()
        Me.LabModes = New System.Windows.Forms.Label()
        Me.RtxLicense = New System.Windows.Forms.RichTextBox()
        Me.LabOrg = New System.Windows.Forms.Label()
        Me.LabVersion = New System.Windows.Forms.Label()
        Me.PicLogo = New System.Windows.Forms.PictureBox()
        Me.LabTitle = New System.Windows.Forms.Label()
        Me.PanMain.SuspendLayout()
        CType(Me.PicLogo, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'PanMain
        '
        Me.PanMain.BackColor = System.Drawing.Color.Transparent
        Me.PanMain.Controls.Add(Me.ButExClose)
        Me.PanMain.Controls.Add(Me.LabExValCode)
        Me.PanMain.Controls.Add(Me.LabExRegisteredBy)
        Me.PanMain.Controls.Add(Me.LabExLicensedBy)
        Me.PanMain.Controls.Add(Me.LabModes)
        Me.PanMain.Controls.Add(Me.RtxLicense)
        Me.PanMain.Controls.Add(Me.LabOrg)
        Me.PanMain.Controls.Add(Me.LabVersion)
        Me.PanMain.Controls.Add(Me.PicLogo)
        Me.PanMain.Controls.Add(Me.LabTitle)
        Me.PanMain.Location = New System.Drawing.Point(12, 12)
        Me.PanMain.Name = "PanMain"
        Me.PanMain.Size = New System.Drawing.Size(695, 442)
        Me.PanMain.TabIndex = 25
        '
        'ButExClose
        '
        Me.ButExClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ButExClose.Location = New System.Drawing.Point(625, 234)
        Me.ButExClose.Name = "ButExClose"
        Me.ButExClose.Size = New System.Drawing.Size(65, 22)
        Me.ButExClose.TabIndex = 31
        Me.ButExClose.Text = "Close"
        Me.ButExClose.Visible = False
        '
        'LabExValCode
        '
        Me.LabExValCode.BackColor = System.Drawing.Color.Transparent
        Me.LabExValCode.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel, CType(0, Byte))
        Me.LabExValCode.ForeColor = System.Drawing.Color.White
        Me.LabExValCode.LabBorderStyle = System.Windows.Forms.BorderStyle.None
        Me.LabExValCode.LabHeight = 20
        Me.LabExValCode.LabText = "Lab"
        Me.LabExValCode.LabTitleText = "Validation Code:"
        Me.LabExValCode.LabTitleWidth = 115
        Me.LabExValCode.LabWidth = 298
        Me.LabExValCode.Location = New System.Drawing.Point(208, 234)
        Me.LabExValCode.Margin = New System.Windows.Forms.Padding(0)
        Me.LabExValCode.Name = "LabExValCode"
        Me.LabExValCode.Size = New System.Drawing.Size(276, 21)
        Me.LabExValCode.TabIndex = 34
        Me.LabExValCode.Visible = False
        '
        'LabExRegisteredBy
        '
        Me.LabExRegisteredBy.BackColor = System.Drawing.Color.Transparent
        Me.LabExRegisteredBy.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel, CType(0, Byte))
        Me.LabExRegisteredBy.ForeColor = System.Drawing.Color.White
        Me.LabExRegisteredBy.LabBorderStyle = System.Windows.Forms.BorderStyle.None
        Me.LabExRegisteredBy.LabHeight = 20
        Me.LabExRegisteredBy.LabText = "Lab"
        Me.LabExRegisteredBy.LabTitleText = "Registered by:"
        Me.LabExRegisteredBy.LabTitleWidth = 115
        Me.LabExRegisteredBy.LabWidth = 298
        Me.LabExRegisteredBy.Location = New System.Drawing.Point(208, 210)
        Me.LabExRegisteredBy.Margin = New System.Windows.Forms.Padding(0)
        Me.LabExRegisteredBy.Name = "LabExRegisteredBy"
        Me.LabExRegisteredBy.Size = New System.Drawing.Size(482, 21)
        Me.LabExRegisteredBy.TabIndex = 33
        Me.LabExRegisteredBy.Visible = False
        '
        'LabExLicensedBy
        '
        Me.LabExLicensedBy.BackColor = System.Drawing.Color.Transparent
        Me.LabExLicensedBy.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel, CType(0, Byte))
        Me.LabExLicensedBy.ForeColor = System.Drawing.Color.White
        Me.LabExLicensedBy.LabBorderStyle = System.Windows.Forms.BorderStyle.None
        Me.LabExLicensedBy.LabHeight = 20
        Me.LabExLicensedBy.LabText = "Lab"
        Me.LabExLicensedBy.LabTitleText = "Licensed by:"
        Me.LabExLicensedBy.LabTitleWidth = 115
        Me.LabExLicensedBy.LabWidth = 298
        Me.LabExLicensedBy.Location = New System.Drawing.Point(208, 189)
        Me.LabExLicensedBy.Margin = New System.Windows.Forms.Padding(0)
        Me.LabExLicensedBy.Name = "LabExLicensedBy"
        Me.LabExLicensedBy.Size = New System.Drawing.Size(482, 21)
        Me.LabExLicensedBy.TabIndex = 32
        Me.LabExLicensedBy.Visible = False
        '
        'LabModes
        '
        Me.LabModes.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LabModes.BackColor = System.Drawing.Color.Red
        Me.LabModes.Font = New System.Drawing.Font("Microsoft Sans Serif", 20.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Pixel, CType(0, Byte))
        Me.LabModes.ForeColor = System.Drawing.Color.White
        Me.LabModes.Location = New System.Drawing.Point(211, 153)
        Me.LabModes.Name = "LabModes"
        Me.LabModes.Size = New System.Drawing.Size(479, 25)
        Me.LabModes.TabIndex = 30
        Me.LabModes.Text = "MODE"
        Me.LabModes.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.LabModes.Visible = False
        '
        'RtxLicense
        '
        Me.RtxLicense.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.RtxLicense.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.RtxLicense.DetectUrls = False
        Me.RtxLicense.Location = New System.Drawing.Point(5, 261)
        Me.RtxLicense.Name = "RtxLicense"
        Me.RtxLicense.ScrollBars = System.Windows.Forms.RichTextBoxScrollBars.ForcedVertical
        Me.RtxLicense.Size = New System.Drawing.Size(685, 175)
        Me.RtxLicense.TabIndex = 29
        Me.RtxLicense.Text = ""
        Me.RtxLicense.Visible = False
        '
        'LabOrg
        '
        Me.LabOrg.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LabOrg.BackColor = System.Drawing.Color.Transparent
        Me.LabOrg.Font = New System.Drawing.Font("Microsoft Sans Serif", 26.5!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Pixel, CType(0, Byte))
        Me.LabOrg.ForeColor = System.Drawing.Color.White
        Me.LabOrg.Location = New System.Drawing.Point(211, 5)
        Me.LabOrg.Name = "LabOrg"
        Me.LabOrg.Size = New System.Drawing.Size(479, 31)
        Me.LabOrg.TabIndex = 28
        Me.LabOrg.Text = "Org"
        Me.LabOrg.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.LabOrg.Visible = False
        '
        'LabVersion
        '
        Me.LabVersion.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LabVersion.BackColor = System.Drawing.Color.Transparent
        Me.LabVersion.Font = New System.Drawing.Font("Microsoft Sans Serif", 33.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel, CType(0, Byte))
        Me.LabVersion.ForeColor = System.Drawing.Color.White
        Me.LabVersion.Location = New System.Drawing.Point(211, 115)
        Me.LabVersion.Name = "LabVersion"
        Me.LabVersion.Size = New System.Drawing.Size(479, 38)
        Me.LabVersion.TabIndex = 27
        Me.LabVersion.Text = "version"
        Me.LabVersion.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'PicLogo
        '
        Me.PicLogo.BackColor = System.Drawing.Color.Transparent
        Me.PicLogo.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.PicLogo.Location = New System.Drawing.Point(5, 5)
        Me.PicLogo.Name = "PicLogo"
        Me.PicLogo.Size = New System.Drawing.Size(200, 250)
        Me.PicLogo.TabIndex = 25
        Me.PicLogo.TabStop = False
        '
        'LabTitle
        '
        Me.LabTitle.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LabTitle.AutoSize = True
        Me.LabTitle.BackColor = System.Drawing.Color.Transparent
        Me.LabTitle.Font = New System.Drawing.Font("Microsoft Sans Serif", 64.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel, CType(0, Byte))
        Me.LabTitle.ForeColor = System.Drawing.Color.White
        Me.LabTitle.Location = New System.Drawing.Point(211, 36)
        Me.LabTitle.Name = "LabTitle"
        Me.LabTitle.Size = New System.Drawing.Size(406, 73)
        Me.LabTitle.TabIndex = 26
        Me.LabTitle.Text = "Name of App"
        Me.LabTitle.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'FrmSplash
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.BackColor = System.Drawing.Color.SteelBlue
        Me.ClientSize = New System.Drawing.Size(719, 466)
        Me.ControlBox = False
        Me.Controls.Add(Me.PanMain)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FrmSplash"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.PanMain.ResumeLayout(false)
        Me.PanMain.PerformLayout
        CType(Me.PicLogo,System.ComponentModel.ISupportInitialize).EndInit
        Me.ResumeLayout(false)

End Sub
    Friend WithEvents PanMain As Panel
    Friend WithEvents ButExClose As ButtonEx
    Friend WithEvents LabModes As Label
    Friend WithEvents RtxLicense As RichTextBox
    Friend WithEvents LabOrg As Label
    Friend WithEvents LabVersion As Label
    Friend WithEvents PicLogo As PictureBox
    Friend WithEvents LabTitle As Label
    Friend WithEvents LabExRegisteredBy As LabelEx
    Friend WithEvents LabExLicensedBy As LabelEx
    Friend WithEvents LabExValCode As LabelEx
End Class
