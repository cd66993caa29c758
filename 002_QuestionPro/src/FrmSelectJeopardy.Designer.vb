<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class FrmSelectJeopardy
	Inherits System.Windows.Forms.Form

	'Form overrides dispose to clean up the component list.
	<System.Diagnostics.DebuggerNonUserCode()>
	Protected Overrides Sub Dispose(ByVal disposing As Boolean)
		If disposing AndAlso components IsNot Nothing Then
			components.Dispose()
		End If
		MyBase.Dispose(disposing)
	End Sub

	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer

	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.  
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()>
	Private Sub InitializeComponent()
		Me.LsvExQues0 = New ListViewEx()
		Me.GbxRange = New System.Windows.Forms.GroupBox()
		Me.RangeMain = New Range()
		Me.RadSelectQues = New System.Windows.Forms.RadioButton()
		Me.RadSelectSet = New System.Windows.Forms.RadioButton()
		Me.CboExSetMax = New ComboBoxEx()
		Me.CboExSetQuesPer = New ComboBoxEx()
		Me.LabSetNotice = New System.Windows.Forms.Label()
		Me.PanBottom = New System.Windows.Forms.Panel()
		Me.ButExChapterSets = New ButtonEx()
		Me.LabAvailableTitle = New System.Windows.Forms.Label()
		Me.LnkAvailable = New System.Windows.Forms.LinkLabel()
		Me.TableLayoutPanelButtons = New System.Windows.Forms.TableLayoutPanel()
		Me.ButExGenerate = New ButtonEx()
		Me.ButExClose = New ButtonEx()
		Me.PanBar = New System.Windows.Forms.Panel()
		Me.GbxWhatToDo = New System.Windows.Forms.GroupBox()
		Me.ChkQuesRandom = New System.Windows.Forms.CheckBox()
		Me.TxtExQuesMax = New TextBoxEx()
		Me.GbxRange.SuspendLayout()
		Me.PanBottom.SuspendLayout()
		Me.TableLayoutPanelButtons.SuspendLayout()
		Me.GbxWhatToDo.SuspendLayout()
		Me.SuspendLayout()
		'
		'LsvExQues0
		'
		Me.LsvExQues0.CheckBoxes = True
		Me.LsvExQues0.CheckboxFromSelected = True
		Me.LsvExQues0.CheckboxStyle = ListViewEx.EnumCheckboxStyle.AllClearsNoneAllowed
		Me.LsvExQues0.FullRowSelect = True
		Me.LsvExQues0.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.None
		Me.LsvExQues0.HideSelection = False
		Me.LsvExQues0.Initialized = False
		Me.LsvExQues0.LabelWrap = False
		Me.LsvExQues0.Location = New System.Drawing.Point(6, 170)
		Me.LsvExQues0.MultiSelect = False
		Me.LsvExQues0.Name = "LsvExQues0"
		Me.LsvExQues0.ReportEndOfPage = False
		Me.LsvExQues0.ReportFromContent = False
		Me.LsvExQues0.ShowItemToolTips = True
		Me.LsvExQues0.Size = New System.Drawing.Size(170, 232)
		Me.LsvExQues0.TabIndex = 0
		Me.LsvExQues0.Text = "ListViewEx"
		Me.LsvExQues0.UseCompatibleStateImageBehavior = False
		Me.LsvExQues0.View = System.Windows.Forms.View.Details
		Me.LsvExQues0.Visible = False
		'
		'GbxRange
		'
		Me.GbxRange.Controls.Add(Me.RangeMain)
		Me.GbxRange.Location = New System.Drawing.Point(231, 13)
		Me.GbxRange.Name = "GbxRange"
		Me.GbxRange.Size = New System.Drawing.Size(211, 151)
		Me.GbxRange.TabIndex = 1
		Me.GbxRange.TabStop = False
		Me.GbxRange.Text = "Use these chapters:"
		'
		'RangeMain
		'
		Me.RangeMain.EnableBreakdown = True
		Me.RangeMain.EnableChapters = True
		Me.RangeMain.EnableCustom = True
		Me.RangeMain.EnableRangeFilter = True
		Me.RangeMain.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel, CType(0, Byte))
		Me.RangeMain.Location = New System.Drawing.Point(3, 16)
		Me.RangeMain.Name = "RangeMain"
		Me.RangeMain.RangeFilter = QuestionPro.ModSt.EnumRangeFilter.None
		Me.RangeMain.ShowBreakdown = True
		Me.RangeMain.ShowBreakdownChapters = False
		Me.RangeMain.ShowBreakdownFromTo = True
		Me.RangeMain.ShowBreakdownUnits = False
		Me.RangeMain.ShowChapters = True
		Me.RangeMain.ShowChaptersMulti = False
		Me.RangeMain.ShowCustom = True
		Me.RangeMain.ShowCustomVerses = False
		Me.RangeMain.ShowRangeFilter = True
		Me.RangeMain.ShowXP5 = False
		Me.RangeMain.Size = New System.Drawing.Size(203, 129)
		Me.RangeMain.TabIndex = 0
		'
		'RadSelectQues
		'
		Me.RadSelectQues.AutoSize = True
		Me.RadSelectQues.Location = New System.Drawing.Point(6, 85)
		Me.RadSelectQues.Name = "RadSelectQues"
		Me.RadSelectQues.Size = New System.Drawing.Size(173, 17)
		Me.RadSelectQues.TabIndex = 1
		Me.RadSelectQues.Tag = ""
		Me.RadSelectQues.Text = "Select uncategorized questions"
		Me.RadSelectQues.UseVisualStyleBackColor = True
		'
		'RadSelectSet
		'
		Me.RadSelectSet.AutoSize = True
		Me.RadSelectSet.Checked = True
		Me.RadSelectSet.Location = New System.Drawing.Point(6, 16)
		Me.RadSelectSet.Name = "RadSelectSet"
		Me.RadSelectSet.Size = New System.Drawing.Size(173, 17)
		Me.RadSelectSet.TabIndex = 0
		Me.RadSelectSet.TabStop = True
		Me.RadSelectSet.Tag = ""
		Me.RadSelectSet.Text = "Generate Jeopardy-style games"
		Me.RadSelectSet.UseVisualStyleBackColor = True
		'
		'CboExSetMax
		'
		Me.CboExSetMax.CboText = ""
		Me.CboExSetMax.CboWidth = 84
		Me.CboExSetMax.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel, CType(0, Byte))
		Me.CboExSetMax.LabBorderStyle = System.Windows.Forms.BorderStyle.None
		Me.CboExSetMax.LabText = "Number of games:"
		Me.CboExSetMax.LabWidth = 100
		Me.CboExSetMax.Location = New System.Drawing.Point(24, 37)
		Me.CboExSetMax.Margin = New System.Windows.Forms.Padding(1)
		Me.CboExSetMax.Name = "CboExSetMax"
		Me.CboExSetMax.Size = New System.Drawing.Size(185, 21)
		Me.CboExSetMax.TabIndex = 0
		'
		'CboExSetQuesPer
		'
		Me.CboExSetQuesPer.CboText = ""
		Me.CboExSetQuesPer.CboWidth = 84
		Me.CboExSetQuesPer.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel, CType(0, Byte))
		Me.CboExSetQuesPer.LabBorderStyle = System.Windows.Forms.BorderStyle.None
		Me.CboExSetQuesPer.LabText = "Type:"
		Me.CboExSetQuesPer.LabWidth = 100
		Me.CboExSetQuesPer.Location = New System.Drawing.Point(24, 60)
		Me.CboExSetQuesPer.Margin = New System.Windows.Forms.Padding(1)
		Me.CboExSetQuesPer.Name = "CboExSetQuesPer"
		Me.CboExSetQuesPer.Size = New System.Drawing.Size(185, 21)
		Me.CboExSetQuesPer.TabIndex = 1
		'
		'LabSetNotice
		'
		Me.LabSetNotice.Font = New System.Drawing.Font("Microsoft Sans Serif", 15.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Pixel, CType(0, Byte))
		Me.LabSetNotice.ForeColor = System.Drawing.Color.Red
		Me.LabSetNotice.Location = New System.Drawing.Point(6, 170)
		Me.LabSetNotice.Name = "LabSetNotice"
		Me.LabSetNotice.Size = New System.Drawing.Size(436, 232)
		Me.LabSetNotice.TabIndex = 6
		Me.LabSetNotice.Text = "Your request will be completed if possible, but it may be necessary to repeat ver" &
	"ses."
		Me.LabSetNotice.Visible = False
		'
		'PanBottom
		'
		Me.PanBottom.Controls.Add(Me.ButExChapterSets)
		Me.PanBottom.Controls.Add(Me.LabAvailableTitle)
		Me.PanBottom.Controls.Add(Me.LnkAvailable)
		Me.PanBottom.Controls.Add(Me.TableLayoutPanelButtons)
		Me.PanBottom.Controls.Add(Me.PanBar)
		Me.PanBottom.Dock = System.Windows.Forms.DockStyle.Bottom
		Me.PanBottom.Location = New System.Drawing.Point(0, 408)
		Me.PanBottom.Name = "PanBottom"
		Me.PanBottom.Size = New System.Drawing.Size(447, 40)
		Me.PanBottom.TabIndex = 99
		'
		'ButExChapterSets
		'
		Me.ButExChapterSets.Anchor = System.Windows.Forms.AnchorStyles.None
		Me.ButExChapterSets.Location = New System.Drawing.Point(201, 7)
		Me.ButExChapterSets.Name = "ButExChapterSets"
		Me.ButExChapterSets.Size = New System.Drawing.Size(75, 27)
		Me.ButExChapterSets.TabIndex = 14
		Me.ButExChapterSets.Text = "Chap Sets"
		Me.ButExChapterSets.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
		'
		'LabAvailableTitle
		'
		Me.LabAvailableTitle.AutoSize = True
		Me.LabAvailableTitle.Font = New System.Drawing.Font("Microsoft Sans Serif", 20.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Pixel, CType(0, Byte))
		Me.LabAvailableTitle.ForeColor = System.Drawing.Color.Red
		Me.LabAvailableTitle.Location = New System.Drawing.Point(4, 9)
		Me.LabAvailableTitle.Name = "LabAvailableTitle"
		Me.LabAvailableTitle.Size = New System.Drawing.Size(108, 25)
		Me.LabAvailableTitle.TabIndex = 13
		Me.LabAvailableTitle.Text = "Available:"
		'
		'LnkAvailable
		'
		Me.LnkAvailable.AutoSize = True
		Me.LnkAvailable.Font = New System.Drawing.Font("Microsoft Sans Serif", 20.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Pixel, CType(0, Byte))
		Me.LnkAvailable.Location = New System.Drawing.Point(114, 9)
		Me.LnkAvailable.Name = "LnkAvailable"
		Me.LnkAvailable.Size = New System.Drawing.Size(24, 25)
		Me.LnkAvailable.TabIndex = 12
		Me.LnkAvailable.TabStop = True
		Me.LnkAvailable.Text = "0"
		'
		'TableLayoutPanelButtons
		'
		Me.TableLayoutPanelButtons.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.TableLayoutPanelButtons.AutoSize = True
		Me.TableLayoutPanelButtons.ColumnCount = 2
		Me.TableLayoutPanelButtons.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
		Me.TableLayoutPanelButtons.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
		Me.TableLayoutPanelButtons.Controls.Add(Me.ButExGenerate, 0, 0)
		Me.TableLayoutPanelButtons.Controls.Add(Me.ButExClose, 1, 0)
		Me.TableLayoutPanelButtons.Location = New System.Drawing.Point(282, 4)
		Me.TableLayoutPanelButtons.Name = "TableLayoutPanelButtons"
		Me.TableLayoutPanelButtons.RowCount = 1
		Me.TableLayoutPanelButtons.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
		Me.TableLayoutPanelButtons.Size = New System.Drawing.Size(162, 33)
		Me.TableLayoutPanelButtons.TabIndex = 10
		'
		'ButExGenerate
		'
		Me.ButExGenerate.Anchor = System.Windows.Forms.AnchorStyles.None
		Me.ButExGenerate.Location = New System.Drawing.Point(3, 3)
		Me.ButExGenerate.Name = "ButExGenerate"
		Me.ButExGenerate.Size = New System.Drawing.Size(75, 27)
		Me.ButExGenerate.TabIndex = 0
		Me.ButExGenerate.Text = "Generate"
		Me.ButExGenerate.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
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
		'GbxWhatToDo
		'
		Me.GbxWhatToDo.Controls.Add(Me.CboExSetMax)
		Me.GbxWhatToDo.Controls.Add(Me.ChkQuesRandom)
		Me.GbxWhatToDo.Controls.Add(Me.CboExSetQuesPer)
		Me.GbxWhatToDo.Controls.Add(Me.RadSelectQues)
		Me.GbxWhatToDo.Controls.Add(Me.RadSelectSet)
		Me.GbxWhatToDo.Controls.Add(Me.TxtExQuesMax)
		Me.GbxWhatToDo.Location = New System.Drawing.Point(6, 12)
		Me.GbxWhatToDo.Name = "GbxWhatToDo"
		Me.GbxWhatToDo.Size = New System.Drawing.Size(219, 152)
		Me.GbxWhatToDo.TabIndex = 0
		Me.GbxWhatToDo.TabStop = False
		Me.GbxWhatToDo.Text = "What do you want to do?"
		'
		'ChkQuesRandom
		'
		Me.ChkQuesRandom.AutoSize = True
		Me.ChkQuesRandom.Location = New System.Drawing.Point(24, 124)
		Me.ChkQuesRandom.Margin = New System.Windows.Forms.Padding(10, 5, 1, 1)
		Me.ChkQuesRandom.Name = "ChkQuesRandom"
		Me.ChkQuesRandom.Size = New System.Drawing.Size(66, 17)
		Me.ChkQuesRandom.TabIndex = 1
		Me.ChkQuesRandom.Text = "Random"
		Me.ChkQuesRandom.UseVisualStyleBackColor = True
		'
		'TxtExQuesMax
		'
		Me.TxtExQuesMax.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel, CType(0, Byte))
		Me.TxtExQuesMax.LabBorderStyle = System.Windows.Forms.BorderStyle.None
		Me.TxtExQuesMax.LabHeight = 20
		Me.TxtExQuesMax.LabText = "Number of questions:"
		Me.TxtExQuesMax.LabTextAlign = System.Drawing.ContentAlignment.MiddleLeft
		Me.TxtExQuesMax.LabWidth = 115
		Me.TxtExQuesMax.Location = New System.Drawing.Point(24, 105)
		Me.TxtExQuesMax.Name = "TxtExQuesMax"
		Me.TxtExQuesMax.Size = New System.Drawing.Size(185, 21)
		Me.TxtExQuesMax.TabIndex = 0
		Me.TxtExQuesMax.TxtFilter = TextBoxEx.EnumTextBoxExFilter.Numeric
		Me.TxtExQuesMax.TxtFilterCase = TextBoxEx.EnumTextBoxExCase.None
		Me.TxtExQuesMax.TxtForecolor = System.Drawing.SystemColors.WindowText
		Me.TxtExQuesMax.TxtHeight = 20
		Me.TxtExQuesMax.TxtMaxLength = 2
		Me.TxtExQuesMax.TxtMultiline = False
		Me.TxtExQuesMax.TxtScrollbars = System.Windows.Forms.ScrollBars.None
		Me.TxtExQuesMax.TxtText = ""
		Me.TxtExQuesMax.TxtWidth = 69
		'
		'FrmSelectJeopardy
		'
		Me.AcceptButton = Me.ButExGenerate
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
		Me.ClientSize = New System.Drawing.Size(447, 448)
		Me.Controls.Add(Me.LabSetNotice)
		Me.Controls.Add(Me.LsvExQues0)
		Me.Controls.Add(Me.GbxWhatToDo)
		Me.Controls.Add(Me.PanBottom)
		Me.Controls.Add(Me.GbxRange)
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.Name = "FrmSelectJeopardy"
		Me.ShowInTaskbar = False
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
		Me.Text = "Start"
		Me.GbxRange.ResumeLayout(False)
		Me.PanBottom.ResumeLayout(False)
		Me.PanBottom.PerformLayout()
		Me.TableLayoutPanelButtons.ResumeLayout(False)
		Me.GbxWhatToDo.ResumeLayout(False)
		Me.GbxWhatToDo.PerformLayout()
		Me.ResumeLayout(False)

	End Sub

	Friend WithEvents LsvExQues0 As ListViewEx
	Friend WithEvents GbxRange As GroupBox
	Friend WithEvents RadSelectSet As RadioButton
	Friend WithEvents RadSelectQues As RadioButton
    Friend WithEvents RangeMain As QuestionPro.Range
    Friend WithEvents PanBottom As Panel
    Friend WithEvents TableLayoutPanelButtons As TableLayoutPanel
    Friend WithEvents ButExGenerate As ButtonEx
    Friend WithEvents ButExClose As ButtonEx
    Friend WithEvents PanBar As Panel
    Friend WithEvents CboExSetMax As ComboBoxEx
    Friend WithEvents CboExSetQuesPer As ComboBoxEx
    Friend WithEvents GbxWhatToDo As GroupBox
    Friend WithEvents TxtExQuesMax As TextBoxEx
    Friend WithEvents ChkQuesRandom As CheckBox
    Friend WithEvents LabAvailableTitle As Label
    Friend WithEvents LnkAvailable As LinkLabel
    Friend WithEvents LabSetNotice As Label
    Friend WithEvents ButExChapterSets As ButtonEx
End Class
