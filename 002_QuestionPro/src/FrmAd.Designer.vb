<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmAd
    Inherits System.Windows.Forms.Form

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.LabStudyPro = New System.Windows.Forms.Label()
        Me.LnkInfo = New System.Windows.Forms.LinkLabel()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.ButExClose = New QuestionPro.ButtonEx()
        Me.Label1 = New System.Windows.Forms.Label()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'LabStudyPro
        '
        Me.LabStudyPro.Font = New System.Drawing.Font("Microsoft Sans Serif", 25.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Pixel, CType(0, Byte))
        Me.LabStudyPro.ForeColor = System.Drawing.Color.White
        Me.LabStudyPro.Location = New System.Drawing.Point(186, 9)
        Me.LabStudyPro.Name = "LabStudyPro"
        Me.LabStudyPro.Size = New System.Drawing.Size(277, 83)
        Me.LabStudyPro.TabIndex = 0
        Me.LabStudyPro.Text = "BIBLE QUIZZER app for Bible Bowl!"
        Me.LabStudyPro.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'LnkInfo
        '
        Me.LnkInfo.Font = New System.Drawing.Font("Microsoft Sans Serif", 20.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel, CType(0, Byte))
        Me.LnkInfo.Location = New System.Drawing.Point(186, 165)
        Me.LnkInfo.Name = "LnkInfo"
        Me.LnkInfo.Size = New System.Drawing.Size(277, 25)
        Me.LnkInfo.TabIndex = 2
        Me.LnkInfo.TabStop = True
        Me.LnkInfo.Text = "Click for Information"
        Me.LnkInfo.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'PictureBox1
        '
        Me.PictureBox1.Image = My.Resources.Resources.Device
        Me.PictureBox1.Location = New System.Drawing.Point(12, 12)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(122, 230)
        Me.PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PictureBox1.TabIndex = 1
        Me.PictureBox1.TabStop = False
        '
        'ButExClose
        '
        Me.ButExClose.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.ButExClose.Location = New System.Drawing.Point(285, 205)
        Me.ButExClose.Name = "ButExClose"
        Me.ButExClose.Size = New System.Drawing.Size(75, 23)
        Me.ButExClose.TabIndex = 3
        Me.ButExClose.Text = "Close"
        Me.ButExClose.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 15.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Pixel, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.Color.White
        Me.Label1.Location = New System.Drawing.Point(183, 82)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(280, 83)
        Me.Label1.TabIndex = 4
        Me.Label1.Text = "Now you can synch your Quiz-Pro scores with your devices!"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'FrmAd
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.BackColor = System.Drawing.Color.LightCoral
        Me.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.ClientSize = New System.Drawing.Size(483, 255)
        Me.ControlBox = False
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.ButExClose)
        Me.Controls.Add(Me.LnkInfo)
        Me.Controls.Add(Me.PictureBox1)
        Me.Controls.Add(Me.LabStudyPro)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FrmAd"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents LabStudyPro As Label
    Friend WithEvents PictureBox1 As PictureBox
    Friend WithEvents LnkInfo As LinkLabel
    Friend WithEvents ButExClose As ButtonEx
    Friend WithEvents Label1 As Label
End Class
