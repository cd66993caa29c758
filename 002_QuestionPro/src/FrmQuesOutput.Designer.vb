<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmQuesOutput
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal Disposing As Boolean)
        If Disposing AndAlso components IsNot Nothing Then
            components.Dispose()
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
        Me.LabSelectedTitle = New System.Windows.Forms.Label()
        Me.LabSelected = New System.Windows.Forms.Label()
        Me.PanBottom = New System.Windows.Forms.Panel()
        Me.TableLayoutPanelMain = New System.Windows.Forms.TableLayoutPanel()
        Me.ButExProcess = New QuestionPro.ButtonEx()
        Me.ButExClose = New QuestionPro.ButtonEx()
        Me.PanBar = New System.Windows.Forms.Panel()
        Me.GbxFormat = New System.Windows.Forms.GroupBox()
        Me.UpdFormatIndent = New System.Windows.Forms.NumericUpDown()
        Me.LabFormatIndent = New System.Windows.Forms.Label()
        Me.LsvExFormat = New QuestionPro.ListViewEx()
        Me.GbxOutput = New System.Windows.Forms.GroupBox()
        Me.LsvExOutput = New QuestionPro.ListViewEx()
        Me.LnkLabReportChapter = New System.Windows.Forms.LinkLabel()
        Me.LnkLabReportKey = New System.Windows.Forms.LinkLabel()
        Me.LabExSelectedReview = New QuestionPro.LabelEx()
        Me.LabExSelectedInRange = New QuestionPro.LabelEx()
        Me.PanBottom.SuspendLayout()
        Me.TableLayoutPanelMain.SuspendLayout()
        Me.GbxFormat.SuspendLayout()
        CType(Me.UpdFormatIndent, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GbxOutput.SuspendLayout()
        Me.SuspendLayout()
        '
        'LabSelectedTitle
        '
        Me.LabSelectedTitle.AutoSize = True
        Me.LabSelectedTitle.Location = New System.Drawing.Point(3, 9)
        Me.LabSelectedTitle.Name = "LabSelectedTitle"
        Me.LabSelectedTitle.Size = New System.Drawing.Size(100, 13)
        Me.LabSelectedTitle.TabIndex = 0
        Me.LabSelectedTitle.Text = "Questions selected:"
        '
        'LabSelected
        '
        Me.LabSelected.AutoSize = True
        Me.LabSelected.Font = New System.Drawing.Font("Microsoft Sans Serif", 27.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Pixel, CType(0, Byte))
        Me.LabSelected.Location = New System.Drawing.Point(0, 22)
        Me.LabSelected.Name = "LabSelected"
        Me.LabSelected.Size = New System.Drawing.Size(32, 32)
        Me.LabSelected.TabIndex = 1
        Me.LabSelected.Text = "0"
        '
        'PanBottom
        '
        Me.PanBottom.Controls.Add(Me.TableLayoutPanelMain)
        Me.PanBottom.Controls.Add(Me.PanBar)
        Me.PanBottom.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.PanBottom.Location = New System.Drawing.Point(0, 270)
        Me.PanBottom.Name = "PanBottom"
        Me.PanBottom.Size = New System.Drawing.Size(371, 40)
        Me.PanBottom.TabIndex = 99
        '
        'TableLayoutPanelMain
        '
        Me.TableLayoutPanelMain.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanelMain.AutoSize = True
        Me.TableLayoutPanelMain.ColumnCount = 2
        Me.TableLayoutPanelMain.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanelMain.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanelMain.Controls.Add(Me.ButExProcess, 0, 0)
        Me.TableLayoutPanelMain.Controls.Add(Me.ButExClose, 1, 0)
        Me.TableLayoutPanelMain.Location = New System.Drawing.Point(203, 4)
        Me.TableLayoutPanelMain.Name = "TableLayoutPanelMain"
        Me.TableLayoutPanelMain.RowCount = 1
        Me.TableLayoutPanelMain.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanelMain.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 29.0!))
        Me.TableLayoutPanelMain.Size = New System.Drawing.Size(162, 33)
        Me.TableLayoutPanelMain.TabIndex = 11
        '
        'ButExProcess
        '
        Me.ButExProcess.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.ButExProcess.Location = New System.Drawing.Point(3, 3)
        Me.ButExProcess.Name = "ButExProcess"
        Me.ButExProcess.Size = New System.Drawing.Size(75, 27)
        Me.ButExProcess.TabIndex = 0
        Me.ButExProcess.Text = "Process"
        '
        'ButExClose
        '
        Me.ButExClose.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.ButExClose.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.ButExClose.Location = New System.Drawing.Point(84, 3)
        Me.ButExClose.Name = "ButExClose"
        Me.ButExClose.Size = New System.Drawing.Size(75, 27)
        Me.ButExClose.TabIndex = 1
        Me.ButExClose.Text = "Close"
        '
        'PanBar
        '
        Me.PanBar.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.PanBar.Location = New System.Drawing.Point(0, 0)
        Me.PanBar.Name = "PanBar"
        Me.PanBar.Size = New System.Drawing.Size(100, 4)
        Me.PanBar.TabIndex = 9
        '
        'GbxFormat
        '
        Me.GbxFormat.Controls.Add(Me.UpdFormatIndent)
        Me.GbxFormat.Controls.Add(Me.LabFormatIndent)
        Me.GbxFormat.Controls.Add(Me.LsvExFormat)
        Me.GbxFormat.Location = New System.Drawing.Point(189, 66)
        Me.GbxFormat.Name = "GbxFormat"
        Me.GbxFormat.Size = New System.Drawing.Size(176, 188)
        Me.GbxFormat.TabIndex = 0
        Me.GbxFormat.TabStop = False
        Me.GbxFormat.Text = "Format Options"
        '
        'UpdFormatIndent
        '
        Me.UpdFormatIndent.BackColor = System.Drawing.SystemColors.Window
        Me.UpdFormatIndent.Increment = New Decimal(New Integer() {5, 0, 0, 0})
        Me.UpdFormatIndent.Location = New System.Drawing.Point(127, 159)
        Me.UpdFormatIndent.Name = "UpdFormatIndent"
        Me.UpdFormatIndent.ReadOnly = True
        Me.UpdFormatIndent.Size = New System.Drawing.Size(43, 20)
        Me.UpdFormatIndent.TabIndex = 1
        Me.UpdFormatIndent.Visible = False
        '
        'LabFormatIndent
        '
        Me.LabFormatIndent.AutoSize = True
        Me.LabFormatIndent.Location = New System.Drawing.Point(8, 161)
        Me.LabFormatIndent.Name = "LabFormatIndent"
        Me.LabFormatIndent.Size = New System.Drawing.Size(113, 13)
        Me.LabFormatIndent.TabIndex = 1
        Me.LabFormatIndent.Text = "Answer Indent (pixels):"
        Me.LabFormatIndent.Visible = False
        '
        'LsvExFormat
        '
        Me.LsvExFormat.CheckBoxes = True
        Me.LsvExFormat.CheckboxFromSelected = True
        Me.LsvExFormat.CheckboxStyle = QuestionPro.ListViewEx.EnumCheckboxStyle.None
        Me.LsvExFormat.FullRowSelect = True
        Me.LsvExFormat.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.None
        Me.LsvExFormat.HideSelection = False
        Me.LsvExFormat.Initialized = False
        Me.LsvExFormat.LabelWrap = False
        Me.LsvExFormat.Location = New System.Drawing.Point(6, 19)
        Me.LsvExFormat.MultiSelect = False
        Me.LsvExFormat.Name = "LsvExFormat"
        Me.LsvExFormat.ReportEndOfPage = False
        Me.LsvExFormat.ReportFromContent = False
        Me.LsvExFormat.Size = New System.Drawing.Size(164, 132)
        Me.LsvExFormat.TabIndex = 0
        Me.LsvExFormat.Text = "ListViewEx"
        Me.LsvExFormat.UseCompatibleStateImageBehavior = False
        Me.LsvExFormat.View = System.Windows.Forms.View.Details
        '
        'GbxOutput
        '
        Me.GbxOutput.Controls.Add(Me.LsvExOutput)
        Me.GbxOutput.Location = New System.Drawing.Point(6, 66)
        Me.GbxOutput.Name = "GbxOutput"
        Me.GbxOutput.Size = New System.Drawing.Size(176, 188)
        Me.GbxOutput.TabIndex = 1
        Me.GbxOutput.TabStop = False
        Me.GbxOutput.Text = "Output Options"
        '
        'LsvExOutput
        '
        Me.LsvExOutput.CheckBoxes = True
        Me.LsvExOutput.CheckboxFromSelected = True
        Me.LsvExOutput.CheckboxStyle = QuestionPro.ListViewEx.EnumCheckboxStyle.Radio
        Me.LsvExOutput.FullRowSelect = True
        Me.LsvExOutput.GridLines = True
        Me.LsvExOutput.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.None
        Me.LsvExOutput.HideSelection = False
        Me.LsvExOutput.Initialized = False
        Me.LsvExOutput.LabelWrap = False
        Me.LsvExOutput.Location = New System.Drawing.Point(6, 19)
        Me.LsvExOutput.MultiSelect = False
        Me.LsvExOutput.Name = "LsvExOutput"
        Me.LsvExOutput.ReportEndOfPage = False
        Me.LsvExOutput.ReportFromContent = False
        Me.LsvExOutput.Size = New System.Drawing.Size(164, 160)
        Me.LsvExOutput.TabIndex = 1
        Me.LsvExOutput.Text = "ListViewEx"
        Me.LsvExOutput.UseCompatibleStateImageBehavior = False
        Me.LsvExOutput.View = System.Windows.Forms.View.Details
        '
        'LnkLabReportChapter
        '
        Me.LnkLabReportChapter.AutoSize = True
        Me.LnkLabReportChapter.Location = New System.Drawing.Point(235, 9)
        Me.LnkLabReportChapter.Name = "LnkLabReportChapter"
        Me.LnkLabReportChapter.Size = New System.Drawing.Size(124, 13)
        Me.LnkLabReportChapter.TabIndex = 102
        Me.LnkLabReportChapter.TabStop = True
        Me.LnkLabReportChapter.Text = "Batch Report by Chapter"
        '
        'LnkLabReportKey
        '
        Me.LnkLabReportKey.AutoSize = True
        Me.LnkLabReportKey.Location = New System.Drawing.Point(235, 28)
        Me.LnkLabReportKey.Name = "LnkLabReportKey"
        Me.LnkLabReportKey.Size = New System.Drawing.Size(105, 13)
        Me.LnkLabReportKey.TabIndex = 103
        Me.LnkLabReportKey.TabStop = True
        Me.LnkLabReportKey.Text = "Batch Report by Key"
        '
        'LabExSelectedReview
        '
        Me.LabExSelectedReview.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel, CType(0, Byte))
        Me.LabExSelectedReview.LabBorderStyle = System.Windows.Forms.BorderStyle.None
        Me.LabExSelectedReview.LabHeight = 20
        Me.LabExSelectedReview.LabText = "0"
        Me.LabExSelectedReview.LabTitleText = "Review:"
        Me.LabExSelectedReview.LabTitleWidth = 60
        Me.LabExSelectedReview.LabWidth = 92
        Me.LabExSelectedReview.Location = New System.Drawing.Point(109, 26)
        Me.LabExSelectedReview.Name = "LabExSelectedReview"
        Me.LabExSelectedReview.Size = New System.Drawing.Size(90, 21)
        Me.LabExSelectedReview.TabIndex = 107
        Me.LabExSelectedReview.Visible = False
        '
        'LabExSelectedInRange
        '
        Me.LabExSelectedInRange.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel, CType(0, Byte))
        Me.LabExSelectedInRange.LabBorderStyle = System.Windows.Forms.BorderStyle.None
        Me.LabExSelectedInRange.LabHeight = 20
        Me.LabExSelectedInRange.LabText = "0"
        Me.LabExSelectedInRange.LabTitleText = "In Range:"
        Me.LabExSelectedInRange.LabTitleWidth = 60
        Me.LabExSelectedInRange.LabWidth = 92
        Me.LabExSelectedInRange.Location = New System.Drawing.Point(109, 6)
        Me.LabExSelectedInRange.Name = "LabExSelectedInRange"
        Me.LabExSelectedInRange.Size = New System.Drawing.Size(90, 21)
        Me.LabExSelectedInRange.TabIndex = 106
        Me.LabExSelectedInRange.Visible = False
        '
        'FrmQuesOutput
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.ClientSize = New System.Drawing.Size(371, 310)
        Me.Controls.Add(Me.LabExSelectedReview)
        Me.Controls.Add(Me.LabExSelectedInRange)
        Me.Controls.Add(Me.LnkLabReportKey)
        Me.Controls.Add(Me.LnkLabReportChapter)
        Me.Controls.Add(Me.GbxOutput)
        Me.Controls.Add(Me.GbxFormat)
        Me.Controls.Add(Me.PanBottom)
        Me.Controls.Add(Me.LabSelected)
        Me.Controls.Add(Me.LabSelectedTitle)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FrmQuesOutput"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Output"
        Me.PanBottom.ResumeLayout(False)
        Me.PanBottom.PerformLayout()
        Me.TableLayoutPanelMain.ResumeLayout(False)
        Me.GbxFormat.ResumeLayout(False)
        Me.GbxFormat.PerformLayout()
        CType(Me.UpdFormatIndent, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GbxOutput.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents LabSelectedTitle As Label
    Friend WithEvents LabSelected As Label
    Friend WithEvents PanBottom As Panel
    Friend WithEvents PanBar As Panel
    Friend WithEvents TableLayoutPanelMain As TableLayoutPanel
    Friend WithEvents ButExProcess As ButtonEx
    Friend WithEvents ButExClose As ButtonEx
    Friend WithEvents GbxFormat As GroupBox
    Friend WithEvents GbxOutput As GroupBox
    Friend WithEvents LsvExFormat As ListViewEx
    Friend WithEvents LabFormatIndent As Label
    Friend WithEvents UpdFormatIndent As NumericUpDown
    Friend WithEvents LsvExOutput As ListViewEx
    Friend WithEvents LnkLabReportChapter As LinkLabel
    Friend WithEvents LnkLabReportKey As LinkLabel
    Friend WithEvents LabExSelectedReview As LabelEx
    Friend WithEvents LabExSelectedInRange As LabelEx
End Class
