<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class FrmException
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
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
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.PicError = New System.Windows.Forms.PictureBox()
        Me.LabMessage = New System.Windows.Forms.Label()
        Me.PanBottom = New System.Windows.Forms.Panel()
        Me.ButExClipboard = New ButtonEx()
        Me.TableLayoutPanelMain = New System.Windows.Forms.TableLayoutPanel()
        Me.ButExCancel = New ButtonEx()
        Me.ButExOk = New ButtonEx()
        Me.ButExReport = New ButtonEx()
        Me.PanBar = New System.Windows.Forms.Panel()
        Me.GbxInfo = New System.Windows.Forms.GroupBox()
        Me.LabExInfoUser = New LabelEx()
        Me.LabExInfoOp = New LabelEx()
        Me.LabExInfoVersion = New LabelEx()
        Me.LabExInfoProgram = New LabelEx()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.TxtExInfoName = New TextBoxEx()
        Me.TxtExInfoEmail = New TextBoxEx()
        Me.GbxDetails = New System.Windows.Forms.GroupBox()
        Me.TxtDetails = New System.Windows.Forms.TextBox()
        Me.LabNotice = New System.Windows.Forms.Label()
        CType(Me.PicError, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PanBottom.SuspendLayout()
        Me.TableLayoutPanelMain.SuspendLayout()
        Me.GbxInfo.SuspendLayout()
        Me.GbxDetails.SuspendLayout()
        Me.SuspendLayout()
        '
        'PicError
        '
        Me.PicError.Location = New System.Drawing.Point(5, 5)
        Me.PicError.Name = "PicError"
        Me.PicError.Size = New System.Drawing.Size(47, 53)
        Me.PicError.TabIndex = 0
        Me.PicError.TabStop = False
        '
        'LabMessage
        '
        Me.LabMessage.Font = New System.Drawing.Font("Microsoft Sans Serif", 13.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel, CType(0, Byte))
        Me.LabMessage.Location = New System.Drawing.Point(56, 3)
        Me.LabMessage.Name = "LabMessage"
        Me.LabMessage.Size = New System.Drawing.Size(438, 53)
        Me.LabMessage.TabIndex = 1
        Me.LabMessage.Text = "Message"
        '
        'PanBottom
        '
        Me.PanBottom.Controls.Add(Me.ButExClipboard)
        Me.PanBottom.Controls.Add(Me.TableLayoutPanelMain)
        Me.PanBottom.Controls.Add(Me.ButExReport)
        Me.PanBottom.Controls.Add(Me.PanBar)
        Me.PanBottom.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.PanBottom.Location = New System.Drawing.Point(0, 362)
        Me.PanBottom.Name = "PanBottom"
        Me.PanBottom.Size = New System.Drawing.Size(528, 40)
        Me.PanBottom.TabIndex = 2
        '
        'ButExClipboard
        '
        Me.ButExClipboard.Location = New System.Drawing.Point(106, 7)
        Me.ButExClipboard.Name = "ButExClipboard"
        Me.ButExClipboard.Size = New System.Drawing.Size(95, 27)
        Me.ButExClipboard.TabIndex = 12
        Me.ButExClipboard.Text = "Clipboard"
        '
        'TableLayoutPanelMain
        '
        Me.TableLayoutPanelMain.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanelMain.AutoSize = True
        Me.TableLayoutPanelMain.ColumnCount = 2
        Me.TableLayoutPanelMain.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.TableLayoutPanelMain.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.TableLayoutPanelMain.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.TableLayoutPanelMain.Controls.Add(Me.ButExCancel, 1, 0)
        Me.TableLayoutPanelMain.Controls.Add(Me.ButExOk, 0, 0)
        Me.TableLayoutPanelMain.Location = New System.Drawing.Point(361, 4)
        Me.TableLayoutPanelMain.Name = "TableLayoutPanelMain"
        Me.TableLayoutPanelMain.RowCount = 1
        Me.TableLayoutPanelMain.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanelMain.Size = New System.Drawing.Size(162, 33)
        Me.TableLayoutPanelMain.TabIndex = 11
        '
        'ButExCancel
        '
        Me.ButExCancel.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.ButExCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.ButExCancel.Location = New System.Drawing.Point(84, 3)
        Me.ButExCancel.Name = "ButExCancel"
        Me.ButExCancel.Size = New System.Drawing.Size(75, 27)
        Me.ButExCancel.TabIndex = 1
        Me.ButExCancel.Text = "Cancel"
        '
        'ButExOk
        '
        Me.ButExOk.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.ButExOk.Location = New System.Drawing.Point(3, 3)
        Me.ButExOk.Name = "ButExOk"
        Me.ButExOk.Size = New System.Drawing.Size(75, 27)
        Me.ButExOk.TabIndex = 0
        Me.ButExOk.Text = "OK"
        '
        'ButExReport
        '
        Me.ButExReport.Location = New System.Drawing.Point(5, 7)
        Me.ButExReport.Name = "ButExReport"
        Me.ButExReport.Size = New System.Drawing.Size(95, 27)
        Me.ButExReport.TabIndex = 0
        Me.ButExReport.Text = "View Report"
        '
        'PanBar
        '
        Me.PanBar.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.PanBar.Location = New System.Drawing.Point(0, 0)
        Me.PanBar.Name = "PanBar"
        Me.PanBar.Size = New System.Drawing.Size(100, 4)
        Me.PanBar.TabIndex = 9
        '
        'GbxInfo
        '
        Me.GbxInfo.Controls.Add(Me.LabExInfoUser)
        Me.GbxInfo.Controls.Add(Me.LabExInfoOp)
        Me.GbxInfo.Controls.Add(Me.LabExInfoVersion)
        Me.GbxInfo.Controls.Add(Me.LabExInfoProgram)
        Me.GbxInfo.Controls.Add(Me.Label1)
        Me.GbxInfo.Controls.Add(Me.TxtExInfoName)
        Me.GbxInfo.Controls.Add(Me.TxtExInfoEmail)
        Me.GbxInfo.Location = New System.Drawing.Point(5, 64)
        Me.GbxInfo.Name = "GbxInfo"
        Me.GbxInfo.Size = New System.Drawing.Size(518, 164)
        Me.GbxInfo.TabIndex = 0
        Me.GbxInfo.TabStop = False
        Me.GbxInfo.Text = "Please enter the following information:"
        '
        'LabExInfoUser
        '
        Me.LabExInfoUser.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel, CType(0, Byte))
        Me.LabExInfoUser.LabBorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.LabExInfoUser.LabHeight = 20
        Me.LabExInfoUser.LabText = "Lab"
        Me.LabExInfoUser.LabTitleText = "User:"
        Me.LabExInfoUser.LabTitleWidth = 100
        Me.LabExInfoUser.LabWidth = 219
        Me.LabExInfoUser.Location = New System.Drawing.Point(5, 134)
        Me.LabExInfoUser.Margin = New System.Windows.Forms.Padding(1)
        Me.LabExInfoUser.Name = "LabExInfoUser"
        Me.LabExInfoUser.Size = New System.Drawing.Size(311, 21)
        Me.LabExInfoUser.TabIndex = 114
        Me.LabExInfoUser.TabStop = False
        '
        'LabExInfoOp
        '
        Me.LabExInfoOp.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel, CType(0, Byte))
        Me.LabExInfoOp.LabBorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.LabExInfoOp.LabHeight = 20
        Me.LabExInfoOp.LabText = "Lab"
        Me.LabExInfoOp.LabTitleText = "Op system:"
        Me.LabExInfoOp.LabTitleWidth = 100
        Me.LabExInfoOp.LabWidth = 219
        Me.LabExInfoOp.Location = New System.Drawing.Point(5, 111)
        Me.LabExInfoOp.Margin = New System.Windows.Forms.Padding(1)
        Me.LabExInfoOp.Name = "LabExInfoOp"
        Me.LabExInfoOp.Size = New System.Drawing.Size(311, 21)
        Me.LabExInfoOp.TabIndex = 113
        Me.LabExInfoOp.TabStop = False
        '
        'LabExInfoVersion
        '
        Me.LabExInfoVersion.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel, CType(0, Byte))
        Me.LabExInfoVersion.LabBorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.LabExInfoVersion.LabHeight = 20
        Me.LabExInfoVersion.LabText = "Lab"
        Me.LabExInfoVersion.LabTitleText = "Version:"
        Me.LabExInfoVersion.LabTitleWidth = 100
        Me.LabExInfoVersion.LabWidth = 219
        Me.LabExInfoVersion.Location = New System.Drawing.Point(5, 88)
        Me.LabExInfoVersion.Margin = New System.Windows.Forms.Padding(1)
        Me.LabExInfoVersion.Name = "LabExInfoVersion"
        Me.LabExInfoVersion.Size = New System.Drawing.Size(311, 21)
        Me.LabExInfoVersion.TabIndex = 112
        Me.LabExInfoVersion.TabStop = False
        '
        'LabExInfoProgram
        '
        Me.LabExInfoProgram.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel, CType(0, Byte))
        Me.LabExInfoProgram.LabBorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.LabExInfoProgram.LabHeight = 20
        Me.LabExInfoProgram.LabText = "Lab"
        Me.LabExInfoProgram.LabTitleText = "Program:"
        Me.LabExInfoProgram.LabTitleWidth = 100
        Me.LabExInfoProgram.LabWidth = 219
        Me.LabExInfoProgram.Location = New System.Drawing.Point(5, 65)
        Me.LabExInfoProgram.Margin = New System.Windows.Forms.Padding(1)
        Me.LabExInfoProgram.Name = "LabExInfoProgram"
        Me.LabExInfoProgram.Size = New System.Drawing.Size(311, 21)
        Me.LabExInfoProgram.TabIndex = 111
        Me.LabExInfoProgram.TabStop = False
        '
        'Label1
        '
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.Color.Red
        Me.Label1.Location = New System.Drawing.Point(359, 37)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(152, 30)
        Me.Label1.TabIndex = 110
        Me.Label1.Text = "Reports from false email addresses will be ignored."
        '
        'TxtExInfoName
        '
        Me.TxtExInfoName.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel, CType(0, Byte))
        Me.TxtExInfoName.LabBorderStyle = System.Windows.Forms.BorderStyle.None
        Me.TxtExInfoName.LabHeight = 20
        Me.TxtExInfoName.LabText = "Your Name:"
        Me.TxtExInfoName.LabTextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.TxtExInfoName.LabWidth = 100
        Me.TxtExInfoName.Location = New System.Drawing.Point(5, 19)
        Me.TxtExInfoName.Margin = New System.Windows.Forms.Padding(1)
        Me.TxtExInfoName.Name = "TxtExInfoName"
        Me.TxtExInfoName.Size = New System.Drawing.Size(311, 21)
        Me.TxtExInfoName.TabIndex = 0
        Me.TxtExInfoName.TxtFilter = TextBoxEx.EnumTextBoxExFilter.None
        Me.TxtExInfoName.TxtFilterCase = TextBoxEx.EnumTextBoxExCase.None
        Me.TxtExInfoName.TxtForecolor = System.Drawing.SystemColors.WindowText
        Me.TxtExInfoName.TxtHeight = 20
        Me.TxtExInfoName.TxtMaxLength = 32767
        Me.TxtExInfoName.TxtMultiline = False
        Me.TxtExInfoName.TxtScrollbars = System.Windows.Forms.ScrollBars.None
        Me.TxtExInfoName.TxtText = ""
        Me.TxtExInfoName.TxtWidth = 210
        '
        'TxtExInfoEmail
        '
        Me.TxtExInfoEmail.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel, CType(0, Byte))
        Me.TxtExInfoEmail.LabBorderStyle = System.Windows.Forms.BorderStyle.None
        Me.TxtExInfoEmail.LabHeight = 20
        Me.TxtExInfoEmail.LabText = "Your Email:"
        Me.TxtExInfoEmail.LabTextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.TxtExInfoEmail.LabWidth = 100
        Me.TxtExInfoEmail.Location = New System.Drawing.Point(5, 42)
        Me.TxtExInfoEmail.Margin = New System.Windows.Forms.Padding(1)
        Me.TxtExInfoEmail.Name = "TxtExInfoEmail"
        Me.TxtExInfoEmail.Size = New System.Drawing.Size(311, 21)
        Me.TxtExInfoEmail.TabIndex = 1
        Me.TxtExInfoEmail.TxtFilter = TextBoxEx.EnumTextBoxExFilter.Email
        Me.TxtExInfoEmail.TxtFilterCase = TextBoxEx.EnumTextBoxExCase.None
        Me.TxtExInfoEmail.TxtForecolor = System.Drawing.SystemColors.WindowText
        Me.TxtExInfoEmail.TxtHeight = 20
        Me.TxtExInfoEmail.TxtMaxLength = 32767
        Me.TxtExInfoEmail.TxtMultiline = False
        Me.TxtExInfoEmail.TxtScrollbars = System.Windows.Forms.ScrollBars.None
        Me.TxtExInfoEmail.TxtText = ""
        Me.TxtExInfoEmail.TxtWidth = 210
        '
        'GbxDetails
        '
        Me.GbxDetails.Controls.Add(Me.LabNotice)
        Me.GbxDetails.Controls.Add(Me.TxtDetails)
        Me.GbxDetails.Location = New System.Drawing.Point(5, 234)
        Me.GbxDetails.Name = "GbxDetails"
        Me.GbxDetails.Size = New System.Drawing.Size(518, 119)
        Me.GbxDetails.TabIndex = 1
        Me.GbxDetails.TabStop = False
        Me.GbxDetails.Text = "What were you doing at the time of the crash (give details):"
        '
        'TxtDetails
        '
        Me.TxtDetails.AcceptsReturn = True
        Me.TxtDetails.Location = New System.Drawing.Point(7, 51)
        Me.TxtDetails.Multiline = True
        Me.TxtDetails.Name = "TxtDetails"
        Me.TxtDetails.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.TxtDetails.Size = New System.Drawing.Size(504, 62)
        Me.TxtDetails.TabIndex = 0
        '
        'LabNotice
        '
        Me.LabNotice.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Pixel, CType(0, Byte))
        Me.LabNotice.ForeColor = System.Drawing.Color.Red
        Me.LabNotice.Location = New System.Drawing.Point(8, 16)
        Me.LabNotice.Name = "LabNotice"
        Me.LabNotice.Size = New System.Drawing.Size(503, 32)
        Me.LabNotice.TabIndex = 1
        Me.LabNotice.Text = "NOTICE: We're happy to help if you really want help. Reports with nonsense or sna" &
    "rky comments will be ignored."
        '
        'FrmException
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.ClientSize = New System.Drawing.Size(528, 402)
        Me.Controls.Add(Me.GbxDetails)
        Me.Controls.Add(Me.GbxInfo)
        Me.Controls.Add(Me.PanBottom)
        Me.Controls.Add(Me.LabMessage)
        Me.Controls.Add(Me.PicError)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FrmException"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Unrecoverable Error"
        CType(Me.PicError, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PanBottom.ResumeLayout(False)
        Me.PanBottom.PerformLayout()
        Me.TableLayoutPanelMain.ResumeLayout(False)
        Me.GbxInfo.ResumeLayout(False)
        Me.GbxDetails.ResumeLayout(False)
        Me.GbxDetails.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents PicError As PictureBox
    Friend WithEvents LabMessage As Label
    Friend WithEvents PanBottom As Panel
    Friend WithEvents PanBar As Panel
    Friend WithEvents TxtExInfoName As TextBoxEx
    Friend WithEvents TxtExInfoEmail As TextBoxEx
    Friend WithEvents GbxInfo As GroupBox
    Friend WithEvents Label1 As Label
    Friend WithEvents ButExReport As ButtonEx
    Friend WithEvents GbxDetails As GroupBox
    Friend WithEvents TxtDetails As TextBox
    Friend WithEvents LabExInfoUser As LabelEx
    Friend WithEvents LabExInfoOp As LabelEx
    Friend WithEvents LabExInfoVersion As LabelEx
    Friend WithEvents LabExInfoProgram As LabelEx
    Friend WithEvents TableLayoutPanelMain As TableLayoutPanel
    Friend WithEvents ButExCancel As ButtonEx
    Friend WithEvents ButExOk As ButtonEx
    Friend WithEvents ButExClipboard As ButtonEx
    Friend WithEvents LabNotice As Label
End Class
