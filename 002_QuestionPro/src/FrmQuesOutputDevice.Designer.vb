<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmQuesOutputDevice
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmQuesOutputDevice))
        Me.PanBottom = New System.Windows.Forms.Panel()
        Me.LabError = New System.Windows.Forms.Label()
        Me.TableLayoutPanelMain = New System.Windows.Forms.TableLayoutPanel()
        Me.ButExOk = New QuestionPro.ButtonEx()
        Me.ButExCancel = New QuestionPro.ButtonEx()
        Me.PanBar = New System.Windows.Forms.Panel()
        Me.GbxFile = New System.Windows.Forms.GroupBox()
        Me.LabCategory = New System.Windows.Forms.Label()
        Me.TxtExCategory = New QuestionPro.TextBoxEx()
        Me.LabFile = New System.Windows.Forms.Label()
        Me.TxtExFile = New QuestionPro.TextBoxEx()
        Me.GbxLicense = New System.Windows.Forms.GroupBox()
        Me.LabLicense = New System.Windows.Forms.Label()
        Me.GbxAvailability = New System.Windows.Forms.GroupBox()
        Me.LabAvailability = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.GbxCode = New System.Windows.Forms.GroupBox()
        Me.LsvExCodes = New QuestionPro.ListViewEx()
        Me.ButExNewCode = New QuestionPro.ButtonEx()
        Me.LabExpiration = New System.Windows.Forms.Label()
        Me.PanBottom.SuspendLayout()
        Me.TableLayoutPanelMain.SuspendLayout()
        Me.GbxFile.SuspendLayout()
        Me.GbxLicense.SuspendLayout()
        Me.GbxAvailability.SuspendLayout()
        Me.GbxCode.SuspendLayout()
        Me.SuspendLayout()
        '
        'PanBottom
        '
        Me.PanBottom.Controls.Add(Me.LabError)
        Me.PanBottom.Controls.Add(Me.TableLayoutPanelMain)
        Me.PanBottom.Controls.Add(Me.PanBar)
        Me.PanBottom.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.PanBottom.Location = New System.Drawing.Point(0, 470)
        Me.PanBottom.Name = "PanBottom"
        Me.PanBottom.Size = New System.Drawing.Size(533, 40)
        Me.PanBottom.TabIndex = 100
        '
        'LabError
        '
        Me.LabError.BackColor = System.Drawing.Color.Red
        Me.LabError.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabError.ForeColor = System.Drawing.Color.White
        Me.LabError.Location = New System.Drawing.Point(4, 7)
        Me.LabError.Name = "LabError"
        Me.LabError.Size = New System.Drawing.Size(361, 30)
        Me.LabError.TabIndex = 12
        Me.LabError.Text = "Cannot connect to server to retrieve a sync code."
        Me.LabError.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'TableLayoutPanelMain
        '
        Me.TableLayoutPanelMain.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanelMain.AutoSize = True
        Me.TableLayoutPanelMain.ColumnCount = 2
        Me.TableLayoutPanelMain.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanelMain.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanelMain.Controls.Add(Me.ButExOk, 0, 0)
        Me.TableLayoutPanelMain.Controls.Add(Me.ButExCancel, 1, 0)
        Me.TableLayoutPanelMain.Location = New System.Drawing.Point(368, 4)
        Me.TableLayoutPanelMain.Name = "TableLayoutPanelMain"
        Me.TableLayoutPanelMain.RowCount = 1
        Me.TableLayoutPanelMain.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanelMain.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 29.0!))
        Me.TableLayoutPanelMain.Size = New System.Drawing.Size(162, 33)
        Me.TableLayoutPanelMain.TabIndex = 11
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
        'PanBar
        '
        Me.PanBar.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.PanBar.Location = New System.Drawing.Point(0, 0)
        Me.PanBar.Name = "PanBar"
        Me.PanBar.Size = New System.Drawing.Size(100, 4)
        Me.PanBar.TabIndex = 9
        '
        'GbxFile
        '
        Me.GbxFile.Controls.Add(Me.LabCategory)
        Me.GbxFile.Controls.Add(Me.TxtExCategory)
        Me.GbxFile.Controls.Add(Me.LabFile)
        Me.GbxFile.Controls.Add(Me.TxtExFile)
        Me.GbxFile.Location = New System.Drawing.Point(198, 35)
        Me.GbxFile.Name = "GbxFile"
        Me.GbxFile.Size = New System.Drawing.Size(327, 187)
        Me.GbxFile.TabIndex = 1
        Me.GbxFile.TabStop = False
        Me.GbxFile.Text = "Enter a File Name"
        '
        'LabCategory
        '
        Me.LabCategory.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabCategory.Location = New System.Drawing.Point(8, 86)
        Me.LabCategory.Name = "LabCategory"
        Me.LabCategory.Size = New System.Drawing.Size(315, 35)
        Me.LabCategory.TabIndex = 103
        Me.LabCategory.Text = "Optional: Enter a category tag for this file, which helps keep things organized o" &
    "n your device:"
        '
        'TxtExCategory
        '
        Me.TxtExCategory.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel, CType(0, Byte))
        Me.TxtExCategory.LabBorderStyle = System.Windows.Forms.BorderStyle.None
        Me.TxtExCategory.LabHeight = 20
        Me.TxtExCategory.LabText = "Category:"
        Me.TxtExCategory.LabTextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.TxtExCategory.LabWidth = 100
        Me.TxtExCategory.Location = New System.Drawing.Point(12, 124)
        Me.TxtExCategory.Name = "TxtExCategory"
        Me.TxtExCategory.Size = New System.Drawing.Size(312, 21)
        Me.TxtExCategory.TabIndex = 0
        Me.TxtExCategory.TxtFilter = QuestionPro.TextBoxEx.EnumTextBoxExFilter.File
        Me.TxtExCategory.TxtFilterCase = QuestionPro.TextBoxEx.EnumTextBoxExCase.None
        Me.TxtExCategory.TxtForecolor = System.Drawing.SystemColors.WindowText
        Me.TxtExCategory.TxtHeight = 20
        Me.TxtExCategory.TxtMaxLength = 50
        Me.TxtExCategory.TxtMultiline = False
        Me.TxtExCategory.TxtScrollbars = System.Windows.Forms.ScrollBars.None
        Me.TxtExCategory.TxtText = ""
        Me.TxtExCategory.TxtWidth = 211
        '
        'LabFile
        '
        Me.LabFile.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabFile.Location = New System.Drawing.Point(6, 16)
        Me.LabFile.Name = "LabFile"
        Me.LabFile.Size = New System.Drawing.Size(315, 33)
        Me.LabFile.TabIndex = 0
        Me.LabFile.Text = "Enter a short file name to be displayed on your device, or use the default name p" &
    "rovided."
        '
        'TxtExFile
        '
        Me.TxtExFile.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel, CType(0, Byte))
        Me.TxtExFile.LabBorderStyle = System.Windows.Forms.BorderStyle.None
        Me.TxtExFile.LabHeight = 20
        Me.TxtExFile.LabText = "File name:"
        Me.TxtExFile.LabTextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.TxtExFile.LabWidth = 100
        Me.TxtExFile.Location = New System.Drawing.Point(9, 52)
        Me.TxtExFile.Name = "TxtExFile"
        Me.TxtExFile.Size = New System.Drawing.Size(315, 21)
        Me.TxtExFile.TabIndex = 0
        Me.TxtExFile.TxtFilter = QuestionPro.TextBoxEx.EnumTextBoxExFilter.File
        Me.TxtExFile.TxtFilterCase = QuestionPro.TextBoxEx.EnumTextBoxExCase.None
        Me.TxtExFile.TxtForecolor = System.Drawing.SystemColors.WindowText
        Me.TxtExFile.TxtHeight = 20
        Me.TxtExFile.TxtMaxLength = 50
        Me.TxtExFile.TxtMultiline = False
        Me.TxtExFile.TxtScrollbars = System.Windows.Forms.ScrollBars.None
        Me.TxtExFile.TxtText = ""
        Me.TxtExFile.TxtWidth = 214
        '
        'GbxLicense
        '
        Me.GbxLicense.Controls.Add(Me.LabLicense)
        Me.GbxLicense.Location = New System.Drawing.Point(7, 391)
        Me.GbxLicense.Name = "GbxLicense"
        Me.GbxLicense.Size = New System.Drawing.Size(520, 73)
        Me.GbxLicense.TabIndex = 104
        Me.GbxLicense.TabStop = False
        Me.GbxLicense.Text = "License Notice"
        '
        'LabLicense
        '
        Me.LabLicense.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabLicense.ForeColor = System.Drawing.Color.Red
        Me.LabLicense.Location = New System.Drawing.Point(6, 16)
        Me.LabLicense.Name = "LabLicense"
        Me.LabLicense.Size = New System.Drawing.Size(513, 54)
        Me.LabLicense.TabIndex = 3
        Me.LabLicense.Text = "Please note that your license for this software is only for a single group. You m" &
    "ay only send output to the devices of people from that single group. Thank you " &
    "for your cooperation and integrity. "
        '
        'GbxAvailability
        '
        Me.GbxAvailability.Controls.Add(Me.LabAvailability)
        Me.GbxAvailability.Location = New System.Drawing.Point(6, 328)
        Me.GbxAvailability.Name = "GbxAvailability"
        Me.GbxAvailability.Size = New System.Drawing.Size(519, 57)
        Me.GbxAvailability.TabIndex = 105
        Me.GbxAvailability.TabStop = False
        Me.GbxAvailability.Text = "Availability"
        '
        'LabAvailability
        '
        Me.LabAvailability.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabAvailability.ForeColor = System.Drawing.Color.Red
        Me.LabAvailability.Location = New System.Drawing.Point(6, 16)
        Me.LabAvailability.Name = "LabAvailability"
        Me.LabAvailability.Size = New System.Drawing.Size(483, 37)
        Me.LabAvailability.TabIndex = 3
        Me.LabAvailability.Text = "This file will be availabe for syncing for 1 month. If you do not sync it within " &
    "this time, it will no longer be available."
        '
        'Label1
        '
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.Color.Red
        Me.Label1.Location = New System.Drawing.Point(9, 237)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(516, 88)
        Me.Label1.TabIndex = 106
        Me.Label1.Text = resources.GetString("Label1.Text")
        '
        'GbxCode
        '
        Me.GbxCode.Controls.Add(Me.LsvExCodes)
        Me.GbxCode.Controls.Add(Me.ButExNewCode)
        Me.GbxCode.Location = New System.Drawing.Point(6, 35)
        Me.GbxCode.Name = "GbxCode"
        Me.GbxCode.Size = New System.Drawing.Size(186, 187)
        Me.GbxCode.TabIndex = 0
        Me.GbxCode.TabStop = False
        Me.GbxCode.Text = "Choose a Sync Code"
        '
        'LsvExCodes
        '
        Me.LsvExCodes.CheckBoxes = True
        Me.LsvExCodes.CheckboxFromSelected = True
        Me.LsvExCodes.CheckboxStyle = QuestionPro.ListViewEx.EnumCheckboxStyle.OneOrNone
        Me.LsvExCodes.FullRowSelect = True
        Me.LsvExCodes.HideSelection = False
        Me.LsvExCodes.ImageLists = Nothing
        Me.LsvExCodes.Initialized = False
        Me.LsvExCodes.LabelWrap = False
        Me.LsvExCodes.Location = New System.Drawing.Point(9, 16)
        Me.LsvExCodes.MultiSelect = False
        Me.LsvExCodes.Name = "LsvExCodes"
        Me.LsvExCodes.ReportEndOfPage = False
        Me.LsvExCodes.ReportFromContent = False
        Me.LsvExCodes.Size = New System.Drawing.Size(166, 136)
        Me.LsvExCodes.TabIndex = 0
        Me.LsvExCodes.Text = "ListViewEx"
        Me.LsvExCodes.UseCompatibleStateImageBehavior = False
        Me.LsvExCodes.View = System.Windows.Forms.View.Details
        '
        'ButExNewCode
        '
        Me.ButExNewCode.Location = New System.Drawing.Point(54, 158)
        Me.ButExNewCode.Name = "ButExNewCode"
        Me.ButExNewCode.Size = New System.Drawing.Size(75, 23)
        Me.ButExNewCode.TabIndex = 1
        Me.ButExNewCode.Text = "New Code"
        Me.ButExNewCode.UseVisualStyleBackColor = True
        '
        'LabExpiration
        '
        Me.LabExpiration.BackColor = System.Drawing.Color.Black
        Me.LabExpiration.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabExpiration.ForeColor = System.Drawing.Color.White
        Me.LabExpiration.Location = New System.Drawing.Point(3, 2)
        Me.LabExpiration.Name = "LabExpiration"
        Me.LabExpiration.Size = New System.Drawing.Size(527, 30)
        Me.LabExpiration.TabIndex = 107
        Me.LabExpiration.Text = "This software can post files through:  "
        Me.LabExpiration.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'FrmQuesOutputDevice
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.ClientSize = New System.Drawing.Size(533, 510)
        Me.Controls.Add(Me.LabExpiration)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.GbxAvailability)
        Me.Controls.Add(Me.GbxLicense)
        Me.Controls.Add(Me.GbxFile)
        Me.Controls.Add(Me.GbxCode)
        Me.Controls.Add(Me.PanBottom)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FrmQuesOutputDevice"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Export to Device"
        Me.PanBottom.ResumeLayout(False)
        Me.PanBottom.PerformLayout()
        Me.TableLayoutPanelMain.ResumeLayout(False)
        Me.GbxFile.ResumeLayout(False)
        Me.GbxLicense.ResumeLayout(False)
        Me.GbxAvailability.ResumeLayout(False)
        Me.GbxCode.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents PanBottom As Panel
    Friend WithEvents TableLayoutPanelMain As TableLayoutPanel
    Friend WithEvents ButExOk As ButtonEx
    Friend WithEvents ButExCancel As ButtonEx
    Friend WithEvents PanBar As Panel
    Friend WithEvents TxtExFile As TextBoxEx
    Friend WithEvents GbxFile As GroupBox
    Friend WithEvents LabFile As Label
    Friend WithEvents GbxLicense As GroupBox
    Friend WithEvents LabLicense As Label
    Friend WithEvents GbxAvailability As GroupBox
    Friend WithEvents LabAvailability As Label
    Friend WithEvents Label1 As Label
    Friend WithEvents LabCategory As Label
    Friend WithEvents TxtExCategory As TextBoxEx
    Friend WithEvents GbxCode As GroupBox
    Friend WithEvents ButExNewCode As ButtonEx
    Friend WithEvents LsvExCodes As ListViewEx
    Friend WithEvents LabError As Label
    Friend WithEvents LabExpiration As Label
End Class
