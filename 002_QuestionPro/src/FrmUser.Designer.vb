<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmUser
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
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

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.LabWelcome = New System.Windows.Forms.Label()
        Me.FlowMain = New System.Windows.Forms.FlowLayoutPanel()
        Me.LabCodeTitle = New System.Windows.Forms.Label()
        Me.SplitContainerCode = New System.Windows.Forms.SplitContainer()
        Me.PicCodeComplete = New System.Windows.Forms.PictureBox()
        Me.PicCodeStep = New System.Windows.Forms.PictureBox()
        Me.ButExCode = New QuestionPro.ButtonEx()
        Me.LabCodeInstructions = New System.Windows.Forms.Label()
        Me.LabExCodeComputerId = New QuestionPro.LabelEx()
        Me.LabExCodeLicensee = New QuestionPro.LabelEx()
        Me.TxtExCode = New QuestionPro.TextBoxEx()
        Me.LabInfoTitle = New System.Windows.Forms.Label()
        Me.SplitContainerInfo = New System.Windows.Forms.SplitContainer()
        Me.PicInfoComplete = New System.Windows.Forms.PictureBox()
        Me.PicInfoStep = New System.Windows.Forms.PictureBox()
        Me.ButExInfo = New QuestionPro.ButtonEx()
        Me.LabInfoInstructions = New System.Windows.Forms.Label()
        Me.TxtExInfoGroup = New QuestionPro.TextBoxEx()
        Me.TxtExInfoEmail = New QuestionPro.TextBoxEx()
        Me.TxtExInfoName = New QuestionPro.TextBoxEx()
        Me.FlowMain.SuspendLayout()
        CType(Me.SplitContainerCode, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainerCode.Panel1.SuspendLayout()
        Me.SplitContainerCode.Panel2.SuspendLayout()
        Me.SplitContainerCode.SuspendLayout()
        CType(Me.PicCodeComplete, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PicCodeStep, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SplitContainerInfo, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainerInfo.Panel1.SuspendLayout()
        Me.SplitContainerInfo.Panel2.SuspendLayout()
        Me.SplitContainerInfo.SuspendLayout()
        CType(Me.PicInfoComplete, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PicInfoStep, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'LabWelcome
        '
        Me.LabWelcome.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabWelcome.Location = New System.Drawing.Point(12, 9)
        Me.LabWelcome.Name = "LabWelcome"
        Me.LabWelcome.Size = New System.Drawing.Size(581, 46)
        Me.LabWelcome.TabIndex = 0
        Me.LabWelcome.Text = "Welcome!  Since this is the first use of the Bible Bowl software on this compute" & _
    "r, you will need to validate it."
        '
        'FlowMain
        '
        Me.FlowMain.AutoSize = True
        Me.FlowMain.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.FlowMain.Controls.Add(Me.LabCodeTitle)
        Me.FlowMain.Controls.Add(Me.SplitContainerCode)
        Me.FlowMain.Controls.Add(Me.LabInfoTitle)
        Me.FlowMain.Controls.Add(Me.SplitContainerInfo)
        Me.FlowMain.FlowDirection = System.Windows.Forms.FlowDirection.TopDown
        Me.FlowMain.Location = New System.Drawing.Point(10, 58)
        Me.FlowMain.Name = "FlowMain"
        Me.FlowMain.Size = New System.Drawing.Size(577, 263)
        Me.FlowMain.TabIndex = 0
        '
        'LabCodeTitle
        '
        Me.LabCodeTitle.BackColor = System.Drawing.Color.Black
        Me.LabCodeTitle.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabCodeTitle.ForeColor = System.Drawing.Color.White
        Me.LabCodeTitle.Location = New System.Drawing.Point(3, 0)
        Me.LabCodeTitle.Name = "LabCodeTitle"
        Me.LabCodeTitle.Size = New System.Drawing.Size(571, 19)
        Me.LabCodeTitle.TabIndex = 18
        Me.LabCodeTitle.Text = "Validation"
        '
        'SplitContainerCode
        '
        Me.SplitContainerCode.IsSplitterFixed = True
        Me.SplitContainerCode.Location = New System.Drawing.Point(3, 22)
        Me.SplitContainerCode.Name = "SplitContainerCode"
        '
        'SplitContainerCode.Panel1
        '
        Me.SplitContainerCode.Panel1.Controls.Add(Me.PicCodeComplete)
        Me.SplitContainerCode.Panel1.Controls.Add(Me.PicCodeStep)
        '
        'SplitContainerCode.Panel2
        '
        Me.SplitContainerCode.Panel2.Controls.Add(Me.ButExCode)
        Me.SplitContainerCode.Panel2.Controls.Add(Me.LabCodeInstructions)
        Me.SplitContainerCode.Panel2.Controls.Add(Me.LabExCodeComputerId)
        Me.SplitContainerCode.Panel2.Controls.Add(Me.LabExCodeLicensee)
        Me.SplitContainerCode.Panel2.Controls.Add(Me.TxtExCode)
        Me.SplitContainerCode.Size = New System.Drawing.Size(571, 100)
        Me.SplitContainerCode.SplitterDistance = 76
        Me.SplitContainerCode.TabIndex = 0
        Me.SplitContainerCode.TabStop = False
        '
        'PicCodeComplete
        '
        Me.PicCodeComplete.Location = New System.Drawing.Point(3, 5)
        Me.PicCodeComplete.Name = "PicCodeComplete"
        Me.PicCodeComplete.Size = New System.Drawing.Size(32, 32)
        Me.PicCodeComplete.TabIndex = 1
        Me.PicCodeComplete.TabStop = False
        '
        'PicCodeStep
        '
        Me.PicCodeStep.Location = New System.Drawing.Point(41, 5)
        Me.PicCodeStep.Name = "PicCodeStep"
        Me.PicCodeStep.Size = New System.Drawing.Size(32, 32)
        Me.PicCodeStep.TabIndex = 0
        Me.PicCodeStep.TabStop = False
        '
        'ButExCode
        '
        Me.ButExCode.Location = New System.Drawing.Point(411, 44)
        Me.ButExCode.Name = "ButExCode"
        Me.ButExCode.Size = New System.Drawing.Size(77, 23)
        Me.ButExCode.TabIndex = 2
        Me.ButExCode.Text = "Continue"
        Me.ButExCode.UseVisualStyleBackColor = True
        '
        'LabCodeInstructions
        '
        Me.LabCodeInstructions.AutoSize = True
        Me.LabCodeInstructions.Location = New System.Drawing.Point(4, 5)
        Me.LabCodeInstructions.Name = "LabCodeInstructions"
        Me.LabCodeInstructions.Size = New System.Drawing.Size(371, 13)
        Me.LabCodeInstructions.TabIndex = 3
        Me.LabCodeInstructions.Text = "First, enter validation code you were emailed when you licensed the software."
        '
        'LabExCodeComputerId
        '
        Me.LabExCodeComputerId.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel, CType(0, Byte))
        Me.LabExCodeComputerId.LabBorderStyle = System.Windows.Forms.BorderStyle.None
        Me.LabExCodeComputerId.LabHeight = 20
        Me.LabExCodeComputerId.LabText = "Lab"
        Me.LabExCodeComputerId.LabTitleText = "PC ID:"
        Me.LabExCodeComputerId.LabTitleWidth = 55
        Me.LabExCodeComputerId.LabWidth = 428
        Me.LabExCodeComputerId.Location = New System.Drawing.Point(4, 19)
        Me.LabExCodeComputerId.Margin = New System.Windows.Forms.Padding(30, 1, 3, 1)
        Me.LabExCodeComputerId.Name = "LabExCodeComputerId"
        Me.LabExCodeComputerId.Size = New System.Drawing.Size(484, 21)
        Me.LabExCodeComputerId.TabIndex = 15
        '
        'LabExCodeLicensee
        '
        Me.LabExCodeLicensee.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel, CType(0, Byte))
        Me.LabExCodeLicensee.LabBorderStyle = System.Windows.Forms.BorderStyle.None
        Me.LabExCodeLicensee.LabHeight = 20
        Me.LabExCodeLicensee.LabText = ""
        Me.LabExCodeLicensee.LabTitleText = "Licensee:"
        Me.LabExCodeLicensee.LabTitleWidth = 55
        Me.LabExCodeLicensee.LabWidth = 195
        Me.LabExCodeLicensee.Location = New System.Drawing.Point(200, 46)
        Me.LabExCodeLicensee.Name = "LabExCodeLicensee"
        Me.LabExCodeLicensee.Size = New System.Drawing.Size(205, 21)
        Me.LabExCodeLicensee.TabIndex = 1
        '
        'TxtExCode
        '
        Me.TxtExCode.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel, CType(0, Byte))
        Me.TxtExCode.LabBorderStyle = System.Windows.Forms.BorderStyle.None
        Me.TxtExCode.LabHeight = 20
        Me.TxtExCode.LabText = "Code:"
        Me.TxtExCode.LabTextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.TxtExCode.LabWidth = 35
        Me.TxtExCode.Location = New System.Drawing.Point(4, 46)
        Me.TxtExCode.Margin = New System.Windows.Forms.Padding(30, 3, 3, 3)
        Me.TxtExCode.Name = "TxtExCode"
        Me.TxtExCode.Size = New System.Drawing.Size(190, 21)
        Me.TxtExCode.TabIndex = 1
        Me.TxtExCode.TxtFilter = QuestionPro.TextBoxEx.EnumTextBoxExFilter.Alpha
        Me.TxtExCode.TxtFilterCase = QuestionPro.TextBoxEx.EnumTextBoxExCase.Upper
        Me.TxtExCode.TxtForecolor = System.Drawing.SystemColors.WindowText
        Me.TxtExCode.TxtHeight = 20
        Me.TxtExCode.TxtMaxLength = 32767
        Me.TxtExCode.TxtMultiline = False
        Me.TxtExCode.TxtScrollbars = System.Windows.Forms.ScrollBars.None
        Me.TxtExCode.TxtText = ""
        Me.TxtExCode.TxtWidth = 154
        '
        'LabInfoTitle
        '
        Me.LabInfoTitle.BackColor = System.Drawing.Color.Black
        Me.LabInfoTitle.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabInfoTitle.ForeColor = System.Drawing.Color.White
        Me.LabInfoTitle.Location = New System.Drawing.Point(3, 125)
        Me.LabInfoTitle.Name = "LabInfoTitle"
        Me.LabInfoTitle.Size = New System.Drawing.Size(571, 19)
        Me.LabInfoTitle.TabIndex = 19
        Me.LabInfoTitle.Text = "Contact Information"
        Me.LabInfoTitle.Visible = False
        '
        'SplitContainerInfo
        '
        Me.SplitContainerInfo.IsSplitterFixed = True
        Me.SplitContainerInfo.Location = New System.Drawing.Point(3, 147)
        Me.SplitContainerInfo.Name = "SplitContainerInfo"
        '
        'SplitContainerInfo.Panel1
        '
        Me.SplitContainerInfo.Panel1.Controls.Add(Me.PicInfoComplete)
        Me.SplitContainerInfo.Panel1.Controls.Add(Me.PicInfoStep)
        '
        'SplitContainerInfo.Panel2
        '
        Me.SplitContainerInfo.Panel2.Controls.Add(Me.ButExInfo)
        Me.SplitContainerInfo.Panel2.Controls.Add(Me.LabInfoInstructions)
        Me.SplitContainerInfo.Panel2.Controls.Add(Me.TxtExInfoGroup)
        Me.SplitContainerInfo.Panel2.Controls.Add(Me.TxtExInfoEmail)
        Me.SplitContainerInfo.Panel2.Controls.Add(Me.TxtExInfoName)
        Me.SplitContainerInfo.Size = New System.Drawing.Size(571, 113)
        Me.SplitContainerInfo.SplitterDistance = 76
        Me.SplitContainerInfo.TabIndex = 1
        Me.SplitContainerInfo.TabStop = False
        Me.SplitContainerInfo.Visible = False
        '
        'PicInfoComplete
        '
        Me.PicInfoComplete.Location = New System.Drawing.Point(3, 5)
        Me.PicInfoComplete.Name = "PicInfoComplete"
        Me.PicInfoComplete.Size = New System.Drawing.Size(32, 32)
        Me.PicInfoComplete.TabIndex = 1
        Me.PicInfoComplete.TabStop = False
        '
        'PicInfoStep
        '
        Me.PicInfoStep.Location = New System.Drawing.Point(41, 5)
        Me.PicInfoStep.Name = "PicInfoStep"
        Me.PicInfoStep.Size = New System.Drawing.Size(32, 32)
        Me.PicInfoStep.TabIndex = 0
        Me.PicInfoStep.TabStop = False
        '
        'ButExInfo
        '
        Me.ButExInfo.Location = New System.Drawing.Point(411, 85)
        Me.ButExInfo.Name = "ButExInfo"
        Me.ButExInfo.Size = New System.Drawing.Size(77, 23)
        Me.ButExInfo.TabIndex = 6
        Me.ButExInfo.Text = "Continue"
        Me.ButExInfo.UseVisualStyleBackColor = True
        '
        'LabInfoInstructions
        '
        Me.LabInfoInstructions.Location = New System.Drawing.Point(4, 5)
        Me.LabInfoInstructions.Name = "LabInfoInstructions"
        Me.LabInfoInstructions.Size = New System.Drawing.Size(484, 32)
        Me.LabInfoInstructions.TabIndex = 3
        Me.LabInfoInstructions.Text = "Next, please enter your contact information. You will not be able to get technica" & _
    "l support unless you enter accurate information."
        '
        'TxtExInfoGroup
        '
        Me.TxtExInfoGroup.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel, CType(0, Byte))
        Me.TxtExInfoGroup.LabBorderStyle = System.Windows.Forms.BorderStyle.None
        Me.TxtExInfoGroup.LabHeight = 20
        Me.TxtExInfoGroup.LabText = "Your group:"
        Me.TxtExInfoGroup.LabTextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.TxtExInfoGroup.LabWidth = 160
        Me.TxtExInfoGroup.Location = New System.Drawing.Point(7, 85)
        Me.TxtExInfoGroup.Margin = New System.Windows.Forms.Padding(30, 1, 3, 1)
        Me.TxtExInfoGroup.Name = "TxtExInfoGroup"
        Me.TxtExInfoGroup.Size = New System.Drawing.Size(379, 21)
        Me.TxtExInfoGroup.TabIndex = 5
        Me.TxtExInfoGroup.TxtFilter = QuestionPro.TextBoxEx.EnumTextBoxExFilter.None
        Me.TxtExInfoGroup.TxtFilterCase = QuestionPro.TextBoxEx.EnumTextBoxExCase.None
        Me.TxtExInfoGroup.TxtForecolor = System.Drawing.SystemColors.WindowText
        Me.TxtExInfoGroup.TxtHeight = 20
        Me.TxtExInfoGroup.TxtMaxLength = 32767
        Me.TxtExInfoGroup.TxtMultiline = False
        Me.TxtExInfoGroup.TxtScrollbars = System.Windows.Forms.ScrollBars.None
        Me.TxtExInfoGroup.TxtText = ""
        Me.TxtExInfoGroup.TxtWidth = 218
        '
        'TxtExInfoEmail
        '
        Me.TxtExInfoEmail.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel, CType(0, Byte))
        Me.TxtExInfoEmail.LabBorderStyle = System.Windows.Forms.BorderStyle.None
        Me.TxtExInfoEmail.LabHeight = 20
        Me.TxtExInfoEmail.LabText = "Your email address:"
        Me.TxtExInfoEmail.LabTextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.TxtExInfoEmail.LabWidth = 160
        Me.TxtExInfoEmail.Location = New System.Drawing.Point(7, 39)
        Me.TxtExInfoEmail.Margin = New System.Windows.Forms.Padding(30, 1, 3, 1)
        Me.TxtExInfoEmail.Name = "TxtExInfoEmail"
        Me.TxtExInfoEmail.Size = New System.Drawing.Size(379, 21)
        Me.TxtExInfoEmail.TabIndex = 3
        Me.TxtExInfoEmail.TxtFilter = QuestionPro.TextBoxEx.EnumTextBoxExFilter.None
        Me.TxtExInfoEmail.TxtFilterCase = QuestionPro.TextBoxEx.EnumTextBoxExCase.None
        Me.TxtExInfoEmail.TxtForecolor = System.Drawing.SystemColors.WindowText
        Me.TxtExInfoEmail.TxtHeight = 20
        Me.TxtExInfoEmail.TxtMaxLength = 32767
        Me.TxtExInfoEmail.TxtMultiline = False
        Me.TxtExInfoEmail.TxtScrollbars = System.Windows.Forms.ScrollBars.None
        Me.TxtExInfoEmail.TxtText = ""
        Me.TxtExInfoEmail.TxtWidth = 218
        '
        'TxtExInfoName
        '
        Me.TxtExInfoName.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel, CType(0, Byte))
        Me.TxtExInfoName.LabBorderStyle = System.Windows.Forms.BorderStyle.None
        Me.TxtExInfoName.LabHeight = 20
        Me.TxtExInfoName.LabText = "Your name:"
        Me.TxtExInfoName.LabTextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.TxtExInfoName.LabWidth = 160
        Me.TxtExInfoName.Location = New System.Drawing.Point(7, 62)
        Me.TxtExInfoName.Margin = New System.Windows.Forms.Padding(30, 1, 3, 1)
        Me.TxtExInfoName.Name = "TxtExInfoName"
        Me.TxtExInfoName.Size = New System.Drawing.Size(379, 21)
        Me.TxtExInfoName.TabIndex = 4
        Me.TxtExInfoName.TxtFilter = QuestionPro.TextBoxEx.EnumTextBoxExFilter.None
        Me.TxtExInfoName.TxtFilterCase = QuestionPro.TextBoxEx.EnumTextBoxExCase.None
        Me.TxtExInfoName.TxtForecolor = System.Drawing.SystemColors.WindowText
        Me.TxtExInfoName.TxtHeight = 20
        Me.TxtExInfoName.TxtMaxLength = 32767
        Me.TxtExInfoName.TxtMultiline = False
        Me.TxtExInfoName.TxtScrollbars = System.Windows.Forms.ScrollBars.None
        Me.TxtExInfoName.TxtText = ""
        Me.TxtExInfoName.TxtWidth = 218
        '
        'FrmUser
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(591, 328)
        Me.Controls.Add(Me.FlowMain)
        Me.Controls.Add(Me.LabWelcome)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FrmUser"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "User Validation"
        Me.FlowMain.ResumeLayout(False)
        Me.SplitContainerCode.Panel1.ResumeLayout(False)
        Me.SplitContainerCode.Panel2.ResumeLayout(False)
        Me.SplitContainerCode.Panel2.PerformLayout()
        CType(Me.SplitContainerCode, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainerCode.ResumeLayout(False)
        CType(Me.PicCodeComplete, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PicCodeStep, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainerInfo.Panel1.ResumeLayout(False)
        Me.SplitContainerInfo.Panel2.ResumeLayout(False)
        CType(Me.SplitContainerInfo, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainerInfo.ResumeLayout(False)
        CType(Me.PicInfoComplete, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PicInfoStep, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents LabWelcome As System.Windows.Forms.Label
    Friend WithEvents TxtExInfoEmail As QuestionPro.TextBoxEx
    Friend WithEvents TxtExInfoName As QuestionPro.TextBoxEx
    Friend WithEvents TxtExInfoGroup As QuestionPro.TextBoxEx
    Friend WithEvents FlowMain As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents LabCodeTitle As System.Windows.Forms.Label
    Friend WithEvents LabInfoTitle As System.Windows.Forms.Label
    Friend WithEvents SplitContainerCode As System.Windows.Forms.SplitContainer
    Friend WithEvents PicCodeStep As System.Windows.Forms.PictureBox
    Friend WithEvents TxtExCode As QuestionPro.TextBoxEx
    Friend WithEvents PicCodeComplete As System.Windows.Forms.PictureBox
    Friend WithEvents LabExCodeLicensee As LabelEx
    Friend WithEvents LabCodeInstructions As System.Windows.Forms.Label
    Friend WithEvents SplitContainerInfo As System.Windows.Forms.SplitContainer
    Friend WithEvents PicInfoComplete As System.Windows.Forms.PictureBox
    Friend WithEvents PicInfoStep As System.Windows.Forms.PictureBox
    Friend WithEvents LabInfoInstructions As System.Windows.Forms.Label
    Friend WithEvents LabExCodeComputerId As LabelEx
    Friend WithEvents ButExCode As ButtonEx
    Friend WithEvents ButExInfo As ButtonEx
End Class
