<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmSelect
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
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
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle4 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle5 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle8 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle6 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.GbxQues = New System.Windows.Forms.GroupBox()
        Me.LabQuesNotice = New System.Windows.Forms.Label()
        Me.LsvExQues2 = New QuestionPro.ListViewEx()
        Me.LsvExQues1 = New QuestionPro.ListViewEx()
        Me.LsvExQues0 = New QuestionPro.ListViewEx()
        Me.GbxRange = New System.Windows.Forms.GroupBox()
        Me.RangeMain = New QuestionPro.Range()
        Me.RadSelectQues = New System.Windows.Forms.RadioButton()
        Me.RadSelectSetOfficial = New System.Windows.Forms.RadioButton()
        Me.FlwSet = New System.Windows.Forms.FlowLayoutPanel()
        Me.CboExSetMax = New QuestionPro.ComboBoxEx()
        Me.CboExSetQuesPer = New QuestionPro.ComboBoxEx()
        Me.CboExSetBlankMax = New QuestionPro.ComboBoxEx()
        Me.FlwReview = New System.Windows.Forms.FlowLayoutPanel()
        Me.CboExSetReviewMax = New QuestionPro.ComboBoxEx()
        Me.RangeReview = New QuestionPro.Range()
        Me.RangeReviewXP5 = New QuestionPro.Range()
        Me.GbxSetDividerCheckboxes = New System.Windows.Forms.GroupBox()
        Me.ChkSetAppQues = New System.Windows.Forms.CheckBox()
        Me.ChkSetBBowlFlag = New System.Windows.Forms.CheckBox()
        Me.ChkSetAddSubsFlag = New System.Windows.Forms.CheckBox()
        Me.LabSetHeading = New System.Windows.Forms.Label()
        Me.TxtSetHeading = New System.Windows.Forms.TextBox()
        Me.GbxOptions = New System.Windows.Forms.GroupBox()
        Me.FlwOptions = New System.Windows.Forms.FlowLayoutPanel()
        Me.ChkOptionsNewOnly = New System.Windows.Forms.CheckBox()
        Me.ChkOptionsUniqueRefs = New System.Windows.Forms.CheckBox()
        Me.ChkOptionsAdjustPoints = New System.Windows.Forms.CheckBox()
        Me.ChkOptionsBruteForce = New System.Windows.Forms.CheckBox()
        Me.ChkOptionsClub150forQFTVs = New System.Windows.Forms.CheckBox()
        Me.ChkOptionsClub300forQFTVs = New System.Windows.Forms.CheckBox()
        Me.PanOptionsDifficulty = New System.Windows.Forms.Panel()
        Me.LabOptionsDifficulty = New System.Windows.Forms.Label()
        Me.LsvExOptionsDifficulty = New QuestionPro.ListViewEx()
        Me.PanBottom = New System.Windows.Forms.Panel()
        Me.LabAgXP5 = New System.Windows.Forms.Label()
        Me.LabAvailableTitle = New System.Windows.Forms.Label()
        Me.LnkAvailable = New System.Windows.Forms.LinkLabel()
        Me.TableLayoutPanelButtons = New System.Windows.Forms.TableLayoutPanel()
        Me.ButExGenerate = New QuestionPro.ButtonEx()
        Me.ButExClose = New QuestionPro.ButtonEx()
        Me.PanBar = New System.Windows.Forms.Panel()
        Me.GbxWhatToDo = New System.Windows.Forms.GroupBox()
        Me.RadSelectSetPractice = New System.Windows.Forms.RadioButton()
        Me.FlwQues = New System.Windows.Forms.FlowLayoutPanel()
        Me.PanQuesToSelect = New System.Windows.Forms.Panel()
        Me.ChkQuesRandom = New System.Windows.Forms.CheckBox()
        Me.TxtExQuesMax = New QuestionPro.TextBoxEx()
        Me.PanTextFilter = New System.Windows.Forms.Panel()
        Me.ButQuesTextFilterUpdate = New System.Windows.Forms.Button()
        Me.TxtExTextFilter = New QuestionPro.TextBoxEx()
        Me.PanDetails = New System.Windows.Forms.Panel()
        Me.TabControlDetails = New System.Windows.Forms.TabControl()
        Me.TabSet = New System.Windows.Forms.TabPage()
        Me.GbxSetTags = New System.Windows.Forms.GroupBox()
        Me.GrdSetsTags = New System.Windows.Forms.DataGridView()
        Me.GrdColTag = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.GrdColCount = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.GrdColMin = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.GrdColMax = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.GbxSetDistribution = New System.Windows.Forms.GroupBox()
        Me.CboExSetDistribution = New QuestionPro.ComboBoxEx()
        Me.GrdSetDistribution = New System.Windows.Forms.DataGridView()
        Me.GrdColChapter = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.GrdColQues = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.GrdColPick = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.TabQues = New System.Windows.Forms.TabPage()
        Me.GbxQues.SuspendLayout()
        Me.GbxRange.SuspendLayout()
        Me.FlwSet.SuspendLayout()
        Me.FlwReview.SuspendLayout()
        Me.GbxOptions.SuspendLayout()
        Me.FlwOptions.SuspendLayout()
        Me.PanOptionsDifficulty.SuspendLayout()
        Me.PanBottom.SuspendLayout()
        Me.TableLayoutPanelButtons.SuspendLayout()
        Me.GbxWhatToDo.SuspendLayout()
        Me.FlwQues.SuspendLayout()
        Me.PanQuesToSelect.SuspendLayout()
        Me.PanTextFilter.SuspendLayout()
        Me.PanDetails.SuspendLayout()
        Me.TabControlDetails.SuspendLayout()
        Me.TabSet.SuspendLayout()
        Me.GbxSetTags.SuspendLayout()
        CType(Me.GrdSetsTags, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GbxSetDistribution.SuspendLayout()
        CType(Me.GrdSetDistribution, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabQues.SuspendLayout()
        Me.SuspendLayout()
        '
        'GbxQues
        '
        Me.GbxQues.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GbxQues.Controls.Add(Me.LabQuesNotice)
        Me.GbxQues.Controls.Add(Me.LsvExQues2)
        Me.GbxQues.Controls.Add(Me.LsvExQues1)
        Me.GbxQues.Controls.Add(Me.LsvExQues0)
        Me.GbxQues.Location = New System.Drawing.Point(4, 78)
        Me.GbxQues.Name = "GbxQues"
        Me.GbxQues.Size = New System.Drawing.Size(485, 284)
        Me.GbxQues.TabIndex = 4
        Me.GbxQues.TabStop = False
        Me.GbxQues.Text = "Choose specific question types"
        '
        'LabQuesNotice
        '
        Me.LabQuesNotice.BackColor = System.Drawing.Color.Red
        Me.LabQuesNotice.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabQuesNotice.ForeColor = System.Drawing.Color.White
        Me.LabQuesNotice.Location = New System.Drawing.Point(7, 185)
        Me.LabQuesNotice.Name = "LabQuesNotice"
        Me.LabQuesNotice.Padding = New System.Windows.Forms.Padding(15)
        Me.LabQuesNotice.Size = New System.Drawing.Size(469, 92)
        Me.LabQuesNotice.TabIndex = 7
        Me.LabQuesNotice.Text = "Note: There are no bonus questions on the practice database. Bonuses are automati" & _
    "cally generated and inserted into official sets as they are needed."
        Me.LabQuesNotice.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.LabQuesNotice.Visible = False
        '
        'LsvExQues2
        '
        Me.LsvExQues2.CheckBoxes = True
        Me.LsvExQues2.CheckboxFromSelected = True
        Me.LsvExQues2.CheckboxStyle = QuestionPro.ListViewEx.EnumCheckboxStyle.AllClearsNoneAllowed
        Me.LsvExQues2.FullRowSelect = True
        Me.LsvExQues2.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.None
        Me.LsvExQues2.HideSelection = False
        Me.LsvExQues2.ImageLists = Nothing
        Me.LsvExQues2.Initialized = False
        Me.LsvExQues2.LabelWrap = False
        Me.LsvExQues2.Location = New System.Drawing.Point(322, 18)
        Me.LsvExQues2.MultiSelect = False
        Me.LsvExQues2.Name = "LsvExQues2"
        Me.LsvExQues2.ReportEndOfPage = False
        Me.LsvExQues2.ReportFromContent = False
        Me.LsvExQues2.ShowItemToolTips = True
        Me.LsvExQues2.Size = New System.Drawing.Size(154, 39)
        Me.LsvExQues2.TabIndex = 2
        Me.LsvExQues2.Text = "ListViewEx"
        Me.LsvExQues2.UseCompatibleStateImageBehavior = False
        Me.LsvExQues2.View = System.Windows.Forms.View.Details
        Me.LsvExQues2.Visible = False
        '
        'LsvExQues1
        '
        Me.LsvExQues1.CheckBoxes = True
        Me.LsvExQues1.CheckboxFromSelected = True
        Me.LsvExQues1.CheckboxStyle = QuestionPro.ListViewEx.EnumCheckboxStyle.AllClearsNoneAllowed
        Me.LsvExQues1.FullRowSelect = True
        Me.LsvExQues1.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.None
        Me.LsvExQues1.HideSelection = False
        Me.LsvExQues1.ImageLists = Nothing
        Me.LsvExQues1.Initialized = False
        Me.LsvExQues1.LabelWrap = False
        Me.LsvExQues1.Location = New System.Drawing.Point(182, 18)
        Me.LsvExQues1.MultiSelect = False
        Me.LsvExQues1.Name = "LsvExQues1"
        Me.LsvExQues1.ReportEndOfPage = False
        Me.LsvExQues1.ReportFromContent = False
        Me.LsvExQues1.ShowItemToolTips = True
        Me.LsvExQues1.Size = New System.Drawing.Size(134, 39)
        Me.LsvExQues1.TabIndex = 1
        Me.LsvExQues1.Text = "ListViewEx"
        Me.LsvExQues1.UseCompatibleStateImageBehavior = False
        Me.LsvExQues1.View = System.Windows.Forms.View.Details
        Me.LsvExQues1.Visible = False
        '
        'LsvExQues0
        '
        Me.LsvExQues0.CheckBoxes = True
        Me.LsvExQues0.CheckboxFromSelected = True
        Me.LsvExQues0.CheckboxStyle = QuestionPro.ListViewEx.EnumCheckboxStyle.AllClearsNoneAllowed
        Me.LsvExQues0.FullRowSelect = True
        Me.LsvExQues0.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.None
        Me.LsvExQues0.HideSelection = False
        Me.LsvExQues0.ImageLists = Nothing
        Me.LsvExQues0.Initialized = False
        Me.LsvExQues0.LabelWrap = False
        Me.LsvExQues0.Location = New System.Drawing.Point(6, 18)
        Me.LsvExQues0.MultiSelect = False
        Me.LsvExQues0.Name = "LsvExQues0"
        Me.LsvExQues0.ReportEndOfPage = False
        Me.LsvExQues0.ReportFromContent = False
        Me.LsvExQues0.ShowItemToolTips = True
        Me.LsvExQues0.Size = New System.Drawing.Size(170, 39)
        Me.LsvExQues0.TabIndex = 0
        Me.LsvExQues0.Text = "ListViewEx"
        Me.LsvExQues0.UseCompatibleStateImageBehavior = False
        Me.LsvExQues0.View = System.Windows.Forms.View.Details
        Me.LsvExQues0.Visible = False
        '
        'GbxRange
        '
        Me.GbxRange.Controls.Add(Me.RangeMain)
        Me.GbxRange.Location = New System.Drawing.Point(6, 86)
        Me.GbxRange.Name = "GbxRange"
        Me.GbxRange.Size = New System.Drawing.Size(211, 164)
        Me.GbxRange.TabIndex = 1
        Me.GbxRange.TabStop = False
        Me.GbxRange.Text = "Range"
        '
        'RangeMain
        '
        Me.RangeMain.EnableBreakdown = True
        Me.RangeMain.EnableChapters = True
        Me.RangeMain.EnableCustom = True
        Me.RangeMain.EnableRangeFilter = True
        Me.RangeMain.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel, CType(0, Byte))
        Me.RangeMain.Location = New System.Drawing.Point(3, 13)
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
        Me.RangeMain.ShowLocator = False
        Me.RangeMain.ShowRangeFilter = True
        Me.RangeMain.ShowXP5 = False
        Me.RangeMain.Size = New System.Drawing.Size(203, 147)
        Me.RangeMain.TabIndex = 0
        '
        'RadSelectQues
        '
        Me.RadSelectQues.AutoSize = True
        Me.RadSelectQues.Checked = True
        Me.RadSelectQues.Location = New System.Drawing.Point(6, 39)
        Me.RadSelectQues.Name = "RadSelectQues"
        Me.RadSelectQues.Size = New System.Drawing.Size(146, 17)
        Me.RadSelectQues.TabIndex = 1
        Me.RadSelectQues.TabStop = True
        Me.RadSelectQues.Tag = ""
        Me.RadSelectQues.Text = "Just a bunch of questions"
        Me.RadSelectQues.UseVisualStyleBackColor = True
        '
        'RadSelectSetOfficial
        '
        Me.RadSelectSetOfficial.AutoSize = True
        Me.RadSelectSetOfficial.Location = New System.Drawing.Point(6, 16)
        Me.RadSelectSetOfficial.Name = "RadSelectSetOfficial"
        Me.RadSelectSetOfficial.Size = New System.Drawing.Size(57, 17)
        Me.RadSelectSetOfficial.TabIndex = 0
        Me.RadSelectSetOfficial.Tag = ""
        Me.RadSelectSetOfficial.Text = "Official"
        Me.RadSelectSetOfficial.UseVisualStyleBackColor = True
        '
        'FlwSet
        '
        Me.FlwSet.Controls.Add(Me.CboExSetMax)
        Me.FlwSet.Controls.Add(Me.CboExSetQuesPer)
        Me.FlwSet.Controls.Add(Me.CboExSetBlankMax)
        Me.FlwSet.Controls.Add(Me.FlwReview)
        Me.FlwSet.Controls.Add(Me.RangeReview)
        Me.FlwSet.Controls.Add(Me.RangeReviewXP5)
        Me.FlwSet.Controls.Add(Me.GbxSetDividerCheckboxes)
        Me.FlwSet.Controls.Add(Me.ChkSetAppQues)
        Me.FlwSet.Controls.Add(Me.ChkSetBBowlFlag)
        Me.FlwSet.Controls.Add(Me.ChkSetAddSubsFlag)
        Me.FlwSet.Controls.Add(Me.LabSetHeading)
        Me.FlwSet.Controls.Add(Me.TxtSetHeading)
        Me.FlwSet.FlowDirection = System.Windows.Forms.FlowDirection.TopDown
        Me.FlwSet.Location = New System.Drawing.Point(0, 5)
        Me.FlwSet.Margin = New System.Windows.Forms.Padding(20, 0, 0, 0)
        Me.FlwSet.Name = "FlwSet"
        Me.FlwSet.Size = New System.Drawing.Size(211, 358)
        Me.FlwSet.TabIndex = 0
        '
        'CboExSetMax
        '
        Me.CboExSetMax.CboText = ""
        Me.CboExSetMax.CboWidth = 106
        Me.CboExSetMax.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel, CType(0, Byte))
        Me.CboExSetMax.LabBorderStyle = System.Windows.Forms.BorderStyle.None
        Me.CboExSetMax.LabText = "Total:"
        Me.CboExSetMax.LabWidth = 100
        Me.CboExSetMax.Location = New System.Drawing.Point(1, 1)
        Me.CboExSetMax.Margin = New System.Windows.Forms.Padding(1)
        Me.CboExSetMax.Name = "CboExSetMax"
        Me.CboExSetMax.Size = New System.Drawing.Size(207, 21)
        Me.CboExSetMax.TabIndex = 0
        '
        'CboExSetQuesPer
        '
        Me.CboExSetQuesPer.CboText = ""
        Me.CboExSetQuesPer.CboWidth = 106
        Me.CboExSetQuesPer.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel, CType(0, Byte))
        Me.CboExSetQuesPer.LabBorderStyle = System.Windows.Forms.BorderStyle.None
        Me.CboExSetQuesPer.LabText = "Questions per:"
        Me.CboExSetQuesPer.LabWidth = 100
        Me.CboExSetQuesPer.Location = New System.Drawing.Point(1, 24)
        Me.CboExSetQuesPer.Margin = New System.Windows.Forms.Padding(1)
        Me.CboExSetQuesPer.Name = "CboExSetQuesPer"
        Me.CboExSetQuesPer.Size = New System.Drawing.Size(207, 21)
        Me.CboExSetQuesPer.TabIndex = 1
        '
        'CboExSetBlankMax
        '
        Me.CboExSetBlankMax.CboText = ""
        Me.CboExSetBlankMax.CboWidth = 106
        Me.CboExSetBlankMax.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel, CType(0, Byte))
        Me.CboExSetBlankMax.LabBorderStyle = System.Windows.Forms.BorderStyle.None
        Me.CboExSetBlankMax.LabText = "Insert blanks:"
        Me.CboExSetBlankMax.LabWidth = 100
        Me.CboExSetBlankMax.Location = New System.Drawing.Point(1, 47)
        Me.CboExSetBlankMax.Margin = New System.Windows.Forms.Padding(1)
        Me.CboExSetBlankMax.Name = "CboExSetBlankMax"
        Me.CboExSetBlankMax.Size = New System.Drawing.Size(207, 21)
        Me.CboExSetBlankMax.TabIndex = 7
        Me.CboExSetBlankMax.Visible = False
        '
        'FlwReview
        '
        Me.FlwReview.AutoSize = True
        Me.FlwReview.Controls.Add(Me.CboExSetReviewMax)
        Me.FlwReview.FlowDirection = System.Windows.Forms.FlowDirection.TopDown
        Me.FlwReview.Location = New System.Drawing.Point(1, 70)
        Me.FlwReview.Margin = New System.Windows.Forms.Padding(1)
        Me.FlwReview.Name = "FlwReview"
        Me.FlwReview.Size = New System.Drawing.Size(207, 21)
        Me.FlwReview.TabIndex = 11
        '
        'CboExSetReviewMax
        '
        Me.CboExSetReviewMax.CboText = ""
        Me.CboExSetReviewMax.CboWidth = 106
        Me.CboExSetReviewMax.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel, CType(0, Byte))
        Me.CboExSetReviewMax.LabBorderStyle = System.Windows.Forms.BorderStyle.None
        Me.CboExSetReviewMax.LabText = "Review questions:"
        Me.CboExSetReviewMax.LabWidth = 100
        Me.CboExSetReviewMax.Location = New System.Drawing.Point(0, 0)
        Me.CboExSetReviewMax.Margin = New System.Windows.Forms.Padding(0)
        Me.CboExSetReviewMax.Name = "CboExSetReviewMax"
        Me.CboExSetReviewMax.Size = New System.Drawing.Size(207, 21)
        Me.CboExSetReviewMax.TabIndex = 2
        '
        'RangeReview
        '
        Me.RangeReview.BackColor = System.Drawing.Color.Transparent
        Me.RangeReview.EnableBreakdown = True
        Me.RangeReview.EnableChapters = True
        Me.RangeReview.EnableCustom = True
        Me.RangeReview.EnableRangeFilter = True
        Me.RangeReview.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel, CType(0, Byte))
        Me.RangeReview.Location = New System.Drawing.Point(3, 95)
        Me.RangeReview.Name = "RangeReview"
        Me.RangeReview.RangeFilter = QuestionPro.ModSt.EnumRangeFilter.None
        Me.RangeReview.ShowBreakdown = False
        Me.RangeReview.ShowBreakdownChapters = False
        Me.RangeReview.ShowBreakdownFromTo = False
        Me.RangeReview.ShowBreakdownUnits = False
        Me.RangeReview.ShowChapters = True
        Me.RangeReview.ShowChaptersMulti = True
        Me.RangeReview.ShowCustom = False
        Me.RangeReview.ShowCustomVerses = False
        Me.RangeReview.ShowLocator = False
        Me.RangeReview.ShowRangeFilter = False
        Me.RangeReview.ShowXP5 = False
        Me.RangeReview.Size = New System.Drawing.Size(205, 25)
        Me.RangeReview.TabIndex = 11
        Me.RangeReview.Visible = False
        '
        'RangeReviewXP5
        '
        Me.RangeReviewXP5.BackColor = System.Drawing.Color.Transparent
        Me.RangeReviewXP5.EnableBreakdown = True
        Me.RangeReviewXP5.EnableChapters = True
        Me.RangeReviewXP5.EnableCustom = True
        Me.RangeReviewXP5.EnableRangeFilter = True
        Me.RangeReviewXP5.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel, CType(0, Byte))
        Me.RangeReviewXP5.Location = New System.Drawing.Point(3, 126)
        Me.RangeReviewXP5.Name = "RangeReviewXP5"
        Me.RangeReviewXP5.RangeFilter = QuestionPro.ModSt.EnumRangeFilter.None
        Me.RangeReviewXP5.ShowBreakdown = False
        Me.RangeReviewXP5.ShowBreakdownChapters = False
        Me.RangeReviewXP5.ShowBreakdownFromTo = False
        Me.RangeReviewXP5.ShowBreakdownUnits = False
        Me.RangeReviewXP5.ShowChapters = True
        Me.RangeReviewXP5.ShowChaptersMulti = True
        Me.RangeReviewXP5.ShowCustom = False
        Me.RangeReviewXP5.ShowCustomVerses = False
        Me.RangeReviewXP5.ShowLocator = False
        Me.RangeReviewXP5.ShowRangeFilter = False
        Me.RangeReviewXP5.ShowXP5 = False
        Me.RangeReviewXP5.Size = New System.Drawing.Size(205, 25)
        Me.RangeReviewXP5.TabIndex = 13
        Me.RangeReviewXP5.Visible = False
        '
        'GbxSetDividerCheckboxes
        '
        Me.GbxSetDividerCheckboxes.Location = New System.Drawing.Point(3, 157)
        Me.GbxSetDividerCheckboxes.Name = "GbxSetDividerCheckboxes"
        Me.GbxSetDividerCheckboxes.Size = New System.Drawing.Size(200, 5)
        Me.GbxSetDividerCheckboxes.TabIndex = 5
        Me.GbxSetDividerCheckboxes.TabStop = False
        '
        'ChkSetAppQues
        '
        Me.ChkSetAppQues.AutoSize = True
        Me.ChkSetAppQues.Location = New System.Drawing.Point(5, 166)
        Me.ChkSetAppQues.Margin = New System.Windows.Forms.Padding(5, 1, 1, 1)
        Me.ChkSetAppQues.Name = "ChkSetAppQues"
        Me.ChkSetAppQues.Size = New System.Drawing.Size(141, 17)
        Me.ChkSetAppQues.TabIndex = 12
        Me.ChkSetAppQues.Text = "Include application ques"
        Me.ChkSetAppQues.UseVisualStyleBackColor = True
        Me.ChkSetAppQues.Visible = False
        '
        'ChkSetBBowlFlag
        '
        Me.ChkSetBBowlFlag.AutoSize = True
        Me.ChkSetBBowlFlag.Location = New System.Drawing.Point(5, 185)
        Me.ChkSetBBowlFlag.Margin = New System.Windows.Forms.Padding(5, 1, 1, 1)
        Me.ChkSetBBowlFlag.Name = "ChkSetBBowlFlag"
        Me.ChkSetBBowlFlag.Size = New System.Drawing.Size(75, 17)
        Me.ChkSetBBowlFlag.TabIndex = 2
        Me.ChkSetBBowlFlag.Text = "Bible Bowl"
        Me.ChkSetBBowlFlag.UseVisualStyleBackColor = True
        '
        'ChkSetAddSubsFlag
        '
        Me.ChkSetAddSubsFlag.AutoSize = True
        Me.ChkSetAddSubsFlag.Location = New System.Drawing.Point(5, 204)
        Me.ChkSetAddSubsFlag.Margin = New System.Windows.Forms.Padding(5, 1, 1, 1)
        Me.ChkSetAddSubsFlag.Name = "ChkSetAddSubsFlag"
        Me.ChkSetAddSubsFlag.Size = New System.Drawing.Size(141, 17)
        Me.ChkSetAddSubsFlag.TabIndex = 10
        Me.ChkSetAddSubsFlag.Text = "Add substitute questions"
        Me.ChkSetAddSubsFlag.UseVisualStyleBackColor = True
        '
        'LabSetHeading
        '
        Me.LabSetHeading.AutoSize = True
        Me.LabSetHeading.Location = New System.Drawing.Point(3, 222)
        Me.LabSetHeading.Name = "LabSetHeading"
        Me.LabSetHeading.Size = New System.Drawing.Size(50, 13)
        Me.LabSetHeading.TabIndex = 9
        Me.LabSetHeading.Text = "Heading:"
        Me.LabSetHeading.Visible = False
        '
        'TxtSetHeading
        '
        Me.TxtSetHeading.Location = New System.Drawing.Point(3, 238)
        Me.TxtSetHeading.Name = "TxtSetHeading"
        Me.TxtSetHeading.Size = New System.Drawing.Size(205, 20)
        Me.TxtSetHeading.TabIndex = 8
        Me.TxtSetHeading.Visible = False
        '
        'GbxOptions
        '
        Me.GbxOptions.Controls.Add(Me.FlwOptions)
        Me.GbxOptions.Location = New System.Drawing.Point(6, 256)
        Me.GbxOptions.Name = "GbxOptions"
        Me.GbxOptions.Size = New System.Drawing.Size(211, 154)
        Me.GbxOptions.TabIndex = 2
        Me.GbxOptions.TabStop = False
        Me.GbxOptions.Text = "Options"
        '
        'FlwOptions
        '
        Me.FlwOptions.Controls.Add(Me.ChkOptionsNewOnly)
        Me.FlwOptions.Controls.Add(Me.ChkOptionsUniqueRefs)
        Me.FlwOptions.Controls.Add(Me.ChkOptionsAdjustPoints)
        Me.FlwOptions.Controls.Add(Me.ChkOptionsBruteForce)
        Me.FlwOptions.Controls.Add(Me.ChkOptionsClub150forQFTVs)
        Me.FlwOptions.Controls.Add(Me.ChkOptionsClub300forQFTVs)
        Me.FlwOptions.Controls.Add(Me.PanOptionsDifficulty)
        Me.FlwOptions.FlowDirection = System.Windows.Forms.FlowDirection.TopDown
        Me.FlwOptions.Location = New System.Drawing.Point(6, 17)
        Me.FlwOptions.Name = "FlwOptions"
        Me.FlwOptions.Size = New System.Drawing.Size(199, 131)
        Me.FlwOptions.TabIndex = 0
        Me.FlwOptions.WrapContents = False
        '
        'ChkOptionsNewOnly
        '
        Me.ChkOptionsNewOnly.AutoSize = True
        Me.ChkOptionsNewOnly.Location = New System.Drawing.Point(1, 1)
        Me.ChkOptionsNewOnly.Margin = New System.Windows.Forms.Padding(1)
        Me.ChkOptionsNewOnly.Name = "ChkOptionsNewOnly"
        Me.ChkOptionsNewOnly.Size = New System.Drawing.Size(70, 17)
        Me.ChkOptionsNewOnly.TabIndex = 0
        Me.ChkOptionsNewOnly.Text = "New only"
        Me.ChkOptionsNewOnly.UseVisualStyleBackColor = True
        '
        'ChkOptionsUniqueRefs
        '
        Me.ChkOptionsUniqueRefs.AutoSize = True
        Me.ChkOptionsUniqueRefs.Location = New System.Drawing.Point(1, 20)
        Me.ChkOptionsUniqueRefs.Margin = New System.Windows.Forms.Padding(1)
        Me.ChkOptionsUniqueRefs.Name = "ChkOptionsUniqueRefs"
        Me.ChkOptionsUniqueRefs.Size = New System.Drawing.Size(113, 17)
        Me.ChkOptionsUniqueRefs.TabIndex = 1
        Me.ChkOptionsUniqueRefs.Text = "Unique references"
        Me.ChkOptionsUniqueRefs.UseVisualStyleBackColor = True
        '
        'ChkOptionsAdjustPoints
        '
        Me.ChkOptionsAdjustPoints.AutoSize = True
        Me.ChkOptionsAdjustPoints.Location = New System.Drawing.Point(1, 39)
        Me.ChkOptionsAdjustPoints.Margin = New System.Windows.Forms.Padding(1)
        Me.ChkOptionsAdjustPoints.Name = "ChkOptionsAdjustPoints"
        Me.ChkOptionsAdjustPoints.Size = New System.Drawing.Size(145, 17)
        Me.ChkOptionsAdjustPoints.TabIndex = 3
        Me.ChkOptionsAdjustPoints.Text = "Adjust points if necessary"
        Me.ChkOptionsAdjustPoints.UseVisualStyleBackColor = True
        '
        'ChkOptionsBruteForce
        '
        Me.ChkOptionsBruteForce.AutoSize = True
        Me.ChkOptionsBruteForce.Location = New System.Drawing.Point(1, 58)
        Me.ChkOptionsBruteForce.Margin = New System.Windows.Forms.Padding(1)
        Me.ChkOptionsBruteForce.Name = "ChkOptionsBruteForce"
        Me.ChkOptionsBruteForce.Size = New System.Drawing.Size(81, 17)
        Me.ChkOptionsBruteForce.TabIndex = 4
        Me.ChkOptionsBruteForce.Text = "Brute Force"
        Me.ChkOptionsBruteForce.UseVisualStyleBackColor = True
        '
        'ChkOptionsClub150forQFTVs
        '
        Me.ChkOptionsClub150forQFTVs.AutoSize = True
        Me.ChkOptionsClub150forQFTVs.Location = New System.Drawing.Point(1, 77)
        Me.ChkOptionsClub150forQFTVs.Margin = New System.Windows.Forms.Padding(1)
        Me.ChkOptionsClub150forQFTVs.Name = "ChkOptionsClub150forQFTVs"
        Me.ChkOptionsClub150forQFTVs.Size = New System.Drawing.Size(124, 17)
        Me.ChkOptionsClub150forQFTVs.TabIndex = 7
        Me.ChkOptionsClub150forQFTVs.Text = "Club 150 for Q/FTVs"
        Me.ChkOptionsClub150forQFTVs.UseVisualStyleBackColor = True
        '
        'ChkOptionsClub300forQFTVs
        '
        Me.ChkOptionsClub300forQFTVs.AutoSize = True
        Me.ChkOptionsClub300forQFTVs.Location = New System.Drawing.Point(1, 96)
        Me.ChkOptionsClub300forQFTVs.Margin = New System.Windows.Forms.Padding(1)
        Me.ChkOptionsClub300forQFTVs.Name = "ChkOptionsClub300forQFTVs"
        Me.ChkOptionsClub300forQFTVs.Size = New System.Drawing.Size(124, 17)
        Me.ChkOptionsClub300forQFTVs.TabIndex = 8
        Me.ChkOptionsClub300forQFTVs.Text = "Club 300 for Q/FTVs"
        Me.ChkOptionsClub300forQFTVs.UseVisualStyleBackColor = True
        '
        'PanOptionsDifficulty
        '
        Me.PanOptionsDifficulty.Controls.Add(Me.LabOptionsDifficulty)
        Me.PanOptionsDifficulty.Controls.Add(Me.LsvExOptionsDifficulty)
        Me.PanOptionsDifficulty.Location = New System.Drawing.Point(3, 117)
        Me.PanOptionsDifficulty.Name = "PanOptionsDifficulty"
        Me.PanOptionsDifficulty.Size = New System.Drawing.Size(113, 96)
        Me.PanOptionsDifficulty.TabIndex = 1
        Me.PanOptionsDifficulty.Visible = False
        '
        'LabOptionsDifficulty
        '
        Me.LabOptionsDifficulty.AutoSize = True
        Me.LabOptionsDifficulty.Location = New System.Drawing.Point(1, -2)
        Me.LabOptionsDifficulty.Name = "LabOptionsDifficulty"
        Me.LabOptionsDifficulty.Size = New System.Drawing.Size(50, 13)
        Me.LabOptionsDifficulty.TabIndex = 23
        Me.LabOptionsDifficulty.Text = "Difficulty:"
        '
        'LsvExOptionsDifficulty
        '
        Me.LsvExOptionsDifficulty.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LsvExOptionsDifficulty.CheckBoxes = True
        Me.LsvExOptionsDifficulty.CheckboxFromSelected = True
        Me.LsvExOptionsDifficulty.CheckboxStyle = QuestionPro.ListViewEx.EnumCheckboxStyle.AllClears
        Me.LsvExOptionsDifficulty.FullRowSelect = True
        Me.LsvExOptionsDifficulty.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.None
        Me.LsvExOptionsDifficulty.HideSelection = False
        Me.LsvExOptionsDifficulty.ImageLists = Nothing
        Me.LsvExOptionsDifficulty.Initialized = False
        Me.LsvExOptionsDifficulty.LabelWrap = False
        Me.LsvExOptionsDifficulty.Location = New System.Drawing.Point(3, 12)
        Me.LsvExOptionsDifficulty.MultiSelect = False
        Me.LsvExOptionsDifficulty.Name = "LsvExOptionsDifficulty"
        Me.LsvExOptionsDifficulty.ReportEndOfPage = False
        Me.LsvExOptionsDifficulty.ReportFromContent = False
        Me.LsvExOptionsDifficulty.Size = New System.Drawing.Size(107, 84)
        Me.LsvExOptionsDifficulty.TabIndex = 22
        Me.LsvExOptionsDifficulty.Text = "ListViewEx"
        Me.LsvExOptionsDifficulty.UseCompatibleStateImageBehavior = False
        Me.LsvExOptionsDifficulty.View = System.Windows.Forms.View.Details
        '
        'PanBottom
        '
        Me.PanBottom.Controls.Add(Me.LabAgXP5)
        Me.PanBottom.Controls.Add(Me.LabAvailableTitle)
        Me.PanBottom.Controls.Add(Me.LnkAvailable)
        Me.PanBottom.Controls.Add(Me.TableLayoutPanelButtons)
        Me.PanBottom.Controls.Add(Me.PanBar)
        Me.PanBottom.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.PanBottom.Location = New System.Drawing.Point(0, 417)
        Me.PanBottom.Name = "PanBottom"
        Me.PanBottom.Size = New System.Drawing.Size(729, 40)
        Me.PanBottom.TabIndex = 99
        '
        'LabAgXP5
        '
        Me.LabAgXP5.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.LabAgXP5.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.LabAgXP5.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabAgXP5.ForeColor = System.Drawing.Color.White
        Me.LabAgXP5.Location = New System.Drawing.Point(381, 6)
        Me.LabAgXP5.Name = "LabAgXP5"
        Me.LabAgXP5.Size = New System.Drawing.Size(177, 29)
        Me.LabAgXP5.TabIndex = 14
        Me.LabAgXP5.Text = "XP5 file"
        Me.LabAgXP5.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.LabAgXP5.Visible = False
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
        Me.TableLayoutPanelButtons.Location = New System.Drawing.Point(564, 4)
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
        Me.GbxWhatToDo.Controls.Add(Me.RadSelectSetPractice)
        Me.GbxWhatToDo.Controls.Add(Me.RadSelectQues)
        Me.GbxWhatToDo.Controls.Add(Me.RadSelectSetOfficial)
        Me.GbxWhatToDo.Location = New System.Drawing.Point(6, 12)
        Me.GbxWhatToDo.Name = "GbxWhatToDo"
        Me.GbxWhatToDo.Size = New System.Drawing.Size(211, 68)
        Me.GbxWhatToDo.TabIndex = 0
        Me.GbxWhatToDo.TabStop = False
        Me.GbxWhatToDo.Text = "What do you want to do?"
        '
        'RadSelectSetPractice
        '
        Me.RadSelectSetPractice.AutoSize = True
        Me.RadSelectSetPractice.Location = New System.Drawing.Point(102, 16)
        Me.RadSelectSetPractice.Name = "RadSelectSetPractice"
        Me.RadSelectSetPractice.Size = New System.Drawing.Size(64, 17)
        Me.RadSelectSetPractice.TabIndex = 2
        Me.RadSelectSetPractice.Tag = ""
        Me.RadSelectSetPractice.Text = "Practice"
        Me.RadSelectSetPractice.UseVisualStyleBackColor = True
        '
        'FlwQues
        '
        Me.FlwQues.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.FlwQues.Controls.Add(Me.PanQuesToSelect)
        Me.FlwQues.Controls.Add(Me.PanTextFilter)
        Me.FlwQues.FlowDirection = System.Windows.Forms.FlowDirection.TopDown
        Me.FlwQues.Location = New System.Drawing.Point(0, 0)
        Me.FlwQues.Margin = New System.Windows.Forms.Padding(20, 0, 0, 0)
        Me.FlwQues.Name = "FlwQues"
        Me.FlwQues.Size = New System.Drawing.Size(1114, 75)
        Me.FlwQues.TabIndex = 25
        '
        'PanQuesToSelect
        '
        Me.PanQuesToSelect.Controls.Add(Me.ChkQuesRandom)
        Me.PanQuesToSelect.Controls.Add(Me.TxtExQuesMax)
        Me.PanQuesToSelect.Location = New System.Drawing.Point(3, 3)
        Me.PanQuesToSelect.Name = "PanQuesToSelect"
        Me.PanQuesToSelect.Size = New System.Drawing.Size(483, 30)
        Me.PanQuesToSelect.TabIndex = 2
        '
        'ChkQuesRandom
        '
        Me.ChkQuesRandom.AutoSize = True
        Me.ChkQuesRandom.Location = New System.Drawing.Point(238, 2)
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
        Me.TxtExQuesMax.LabText = "Number of questions to select:"
        Me.TxtExQuesMax.LabTextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.TxtExQuesMax.LabWidth = 155
        Me.TxtExQuesMax.Location = New System.Drawing.Point(0, 3)
        Me.TxtExQuesMax.Name = "TxtExQuesMax"
        Me.TxtExQuesMax.Size = New System.Drawing.Size(225, 21)
        Me.TxtExQuesMax.TabIndex = 0
        Me.TxtExQuesMax.TxtFilter = QuestionPro.TextBoxEx.EnumTextBoxExFilter.Numeric
        Me.TxtExQuesMax.TxtFilterCase = QuestionPro.TextBoxEx.EnumTextBoxExCase.None
        Me.TxtExQuesMax.TxtForecolor = System.Drawing.SystemColors.WindowText
        Me.TxtExQuesMax.TxtHeight = 20
        Me.TxtExQuesMax.TxtMaxLength = 4
        Me.TxtExQuesMax.TxtMultiline = False
        Me.TxtExQuesMax.TxtScrollbars = System.Windows.Forms.ScrollBars.None
        Me.TxtExQuesMax.TxtText = ""
        Me.TxtExQuesMax.TxtWidth = 69
        '
        'PanTextFilter
        '
        Me.PanTextFilter.Controls.Add(Me.ButQuesTextFilterUpdate)
        Me.PanTextFilter.Controls.Add(Me.TxtExTextFilter)
        Me.PanTextFilter.Location = New System.Drawing.Point(3, 39)
        Me.PanTextFilter.Name = "PanTextFilter"
        Me.PanTextFilter.Size = New System.Drawing.Size(483, 30)
        Me.PanTextFilter.TabIndex = 3
        '
        'ButQuesTextFilterUpdate
        '
        Me.ButQuesTextFilterUpdate.Location = New System.Drawing.Point(354, 1)
        Me.ButQuesTextFilterUpdate.Name = "ButQuesTextFilterUpdate"
        Me.ButQuesTextFilterUpdate.Size = New System.Drawing.Size(75, 23)
        Me.ButQuesTextFilterUpdate.TabIndex = 5
        Me.ButQuesTextFilterUpdate.Text = "Update"
        Me.ButQuesTextFilterUpdate.UseVisualStyleBackColor = True
        '
        'TxtExTextFilter
        '
        Me.TxtExTextFilter.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel, CType(0, Byte))
        Me.TxtExTextFilter.LabBorderStyle = System.Windows.Forms.BorderStyle.None
        Me.TxtExTextFilter.LabHeight = 20
        Me.TxtExTextFilter.LabText = "Only select questions containing this text:"
        Me.TxtExTextFilter.LabTextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.TxtExTextFilter.LabWidth = 205
        Me.TxtExTextFilter.Location = New System.Drawing.Point(0, 3)
        Me.TxtExTextFilter.Name = "TxtExTextFilter"
        Me.TxtExTextFilter.Size = New System.Drawing.Size(348, 21)
        Me.TxtExTextFilter.TabIndex = 4
        Me.TxtExTextFilter.TxtFilter = QuestionPro.TextBoxEx.EnumTextBoxExFilter.None
        Me.TxtExTextFilter.TxtFilterCase = QuestionPro.TextBoxEx.EnumTextBoxExCase.Upper
        Me.TxtExTextFilter.TxtForecolor = System.Drawing.SystemColors.WindowText
        Me.TxtExTextFilter.TxtHeight = 20
        Me.TxtExTextFilter.TxtMaxLength = 32767
        Me.TxtExTextFilter.TxtMultiline = False
        Me.TxtExTextFilter.TxtScrollbars = System.Windows.Forms.ScrollBars.None
        Me.TxtExTextFilter.TxtText = ""
        Me.TxtExTextFilter.TxtWidth = 142
        '
        'PanDetails
        '
        Me.PanDetails.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PanDetails.Controls.Add(Me.TabControlDetails)
        Me.PanDetails.Location = New System.Drawing.Point(223, 19)
        Me.PanDetails.Name = "PanDetails"
        Me.PanDetails.Size = New System.Drawing.Size(500, 391)
        Me.PanDetails.TabIndex = 104
        '
        'TabControlDetails
        '
        Me.TabControlDetails.Alignment = System.Windows.Forms.TabAlignment.Bottom
        Me.TabControlDetails.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TabControlDetails.Controls.Add(Me.TabSet)
        Me.TabControlDetails.Controls.Add(Me.TabQues)
        Me.TabControlDetails.Location = New System.Drawing.Point(0, 0)
        Me.TabControlDetails.Name = "TabControlDetails"
        Me.TabControlDetails.SelectedIndex = 0
        Me.TabControlDetails.Size = New System.Drawing.Size(500, 391)
        Me.TabControlDetails.TabIndex = 3
        '
        'TabSet
        '
        Me.TabSet.BackColor = System.Drawing.Color.Transparent
        Me.TabSet.Controls.Add(Me.GbxSetTags)
        Me.TabSet.Controls.Add(Me.GbxSetDistribution)
        Me.TabSet.Controls.Add(Me.FlwSet)
        Me.TabSet.Location = New System.Drawing.Point(4, 4)
        Me.TabSet.Name = "TabSet"
        Me.TabSet.Padding = New System.Windows.Forms.Padding(3)
        Me.TabSet.Size = New System.Drawing.Size(492, 365)
        Me.TabSet.TabIndex = 1
        Me.TabSet.Text = "Set"
        Me.TabSet.UseVisualStyleBackColor = True
        '
        'GbxSetTags
        '
        Me.GbxSetTags.Controls.Add(Me.GrdSetsTags)
        Me.GbxSetTags.Location = New System.Drawing.Point(214, 46)
        Me.GbxSetTags.Name = "GbxSetTags"
        Me.GbxSetTags.Size = New System.Drawing.Size(272, 316)
        Me.GbxSetTags.TabIndex = 6
        Me.GbxSetTags.TabStop = False
        Me.GbxSetTags.Text = "Tags"
        Me.GbxSetTags.Visible = False
        '
        'GrdSetsTags
        '
        Me.GrdSetsTags.AllowUserToAddRows = False
        Me.GrdSetsTags.AllowUserToDeleteRows = False
        Me.GrdSetsTags.AllowUserToResizeColumns = False
        Me.GrdSetsTags.AllowUserToResizeRows = False
        Me.GrdSetsTags.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.GrdSetsTags.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.GrdColTag, Me.GrdColCount, Me.GrdColMin, Me.GrdColMax})
        Me.GrdSetsTags.EditMode = System.Windows.Forms.DataGridViewEditMode.EditOnEnter
        Me.GrdSetsTags.Location = New System.Drawing.Point(4, 19)
        Me.GrdSetsTags.Name = "GrdSetsTags"
        Me.GrdSetsTags.RowHeadersVisible = False
        Me.GrdSetsTags.Size = New System.Drawing.Size(262, 291)
        Me.GrdSetsTags.TabIndex = 4
        '
        'GrdColTag
        '
        DataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle3.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.GrdColTag.DefaultCellStyle = DataGridViewCellStyle3
        Me.GrdColTag.HeaderText = "Tag"
        Me.GrdColTag.Name = "GrdColTag"
        Me.GrdColTag.ReadOnly = True
        Me.GrdColTag.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.GrdColTag.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.GrdColTag.Width = 110
        '
        'GrdColCount
        '
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle1.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.GrdColCount.DefaultCellStyle = DataGridViewCellStyle1
        Me.GrdColCount.HeaderText = "#"
        Me.GrdColCount.Name = "GrdColCount"
        Me.GrdColCount.ReadOnly = True
        Me.GrdColCount.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.GrdColCount.Width = 40
        '
        'GrdColMin
        '
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.GrdColMin.DefaultCellStyle = DataGridViewCellStyle2
        Me.GrdColMin.HeaderText = "Min"
        Me.GrdColMin.Name = "GrdColMin"
        Me.GrdColMin.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.GrdColMin.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.GrdColMin.Width = 40
        '
        'GrdColMax
        '
        DataGridViewCellStyle4.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.GrdColMax.DefaultCellStyle = DataGridViewCellStyle4
        Me.GrdColMax.HeaderText = "Max"
        Me.GrdColMax.Name = "GrdColMax"
        Me.GrdColMax.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.GrdColMax.Width = 40
        '
        'GbxSetDistribution
        '
        Me.GbxSetDistribution.Controls.Add(Me.CboExSetDistribution)
        Me.GbxSetDistribution.Controls.Add(Me.GrdSetDistribution)
        Me.GbxSetDistribution.Location = New System.Drawing.Point(214, 1)
        Me.GbxSetDistribution.Name = "GbxSetDistribution"
        Me.GbxSetDistribution.Size = New System.Drawing.Size(174, 359)
        Me.GbxSetDistribution.TabIndex = 5
        Me.GbxSetDistribution.TabStop = False
        Me.GbxSetDistribution.Text = "Distribution"
        '
        'CboExSetDistribution
        '
        Me.CboExSetDistribution.CboText = ""
        Me.CboExSetDistribution.CboWidth = 164
        Me.CboExSetDistribution.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel, CType(0, Byte))
        Me.CboExSetDistribution.LabBorderStyle = System.Windows.Forms.BorderStyle.None
        Me.CboExSetDistribution.LabText = ""
        Me.CboExSetDistribution.LabWidth = 0
        Me.CboExSetDistribution.Location = New System.Drawing.Point(3, 16)
        Me.CboExSetDistribution.Name = "CboExSetDistribution"
        Me.CboExSetDistribution.Size = New System.Drawing.Size(165, 21)
        Me.CboExSetDistribution.TabIndex = 5
        '
        'GrdSetDistribution
        '
        Me.GrdSetDistribution.AllowUserToAddRows = False
        Me.GrdSetDistribution.AllowUserToDeleteRows = False
        Me.GrdSetDistribution.AllowUserToResizeColumns = False
        Me.GrdSetDistribution.AllowUserToResizeRows = False
        Me.GrdSetDistribution.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.GrdSetDistribution.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.GrdColChapter, Me.GrdColQues, Me.GrdColPick})
        Me.GrdSetDistribution.EditMode = System.Windows.Forms.DataGridViewEditMode.EditOnEnter
        Me.GrdSetDistribution.Location = New System.Drawing.Point(4, 40)
        Me.GrdSetDistribution.Name = "GrdSetDistribution"
        Me.GrdSetDistribution.RowHeadersVisible = False
        Me.GrdSetDistribution.Size = New System.Drawing.Size(164, 313)
        Me.GrdSetDistribution.TabIndex = 4
        Me.GrdSetDistribution.Visible = False
        '
        'GrdColChapter
        '
        DataGridViewCellStyle5.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle5.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.GrdColChapter.DefaultCellStyle = DataGridViewCellStyle5
        Me.GrdColChapter.HeaderText = "Chapter"
        Me.GrdColChapter.Name = "GrdColChapter"
        Me.GrdColChapter.ReadOnly = True
        Me.GrdColChapter.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.GrdColChapter.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.GrdColChapter.Width = 55
        '
        'GrdColQues
        '
        DataGridViewCellStyle8.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle8.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.GrdColQues.DefaultCellStyle = DataGridViewCellStyle8
        Me.GrdColQues.HeaderText = "Ques"
        Me.GrdColQues.Name = "GrdColQues"
        Me.GrdColQues.ReadOnly = True
        Me.GrdColQues.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.GrdColQues.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.GrdColQues.Width = 45
        '
        'GrdColPick
        '
        DataGridViewCellStyle6.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.GrdColPick.DefaultCellStyle = DataGridViewCellStyle6
        Me.GrdColPick.HeaderText = "Pick"
        Me.GrdColPick.Name = "GrdColPick"
        Me.GrdColPick.Width = 40
        '
        'TabQues
        '
        Me.TabQues.BackColor = System.Drawing.Color.Transparent
        Me.TabQues.Controls.Add(Me.FlwQues)
        Me.TabQues.Controls.Add(Me.GbxQues)
        Me.TabQues.Location = New System.Drawing.Point(4, 4)
        Me.TabQues.Name = "TabQues"
        Me.TabQues.Padding = New System.Windows.Forms.Padding(3)
        Me.TabQues.Size = New System.Drawing.Size(492, 365)
        Me.TabQues.TabIndex = 0
        Me.TabQues.Text = "Ques"
        Me.TabQues.UseVisualStyleBackColor = True
        '
        'FrmSelect
        '
        Me.AcceptButton = Me.ButExGenerate
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.ClientSize = New System.Drawing.Size(729, 457)
        Me.Controls.Add(Me.PanDetails)
        Me.Controls.Add(Me.GbxWhatToDo)
        Me.Controls.Add(Me.PanBottom)
        Me.Controls.Add(Me.GbxOptions)
        Me.Controls.Add(Me.GbxRange)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FrmSelect"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Start"
        Me.GbxQues.ResumeLayout(False)
        Me.GbxRange.ResumeLayout(False)
        Me.FlwSet.ResumeLayout(False)
        Me.FlwSet.PerformLayout()
        Me.FlwReview.ResumeLayout(False)
        Me.GbxOptions.ResumeLayout(False)
        Me.FlwOptions.ResumeLayout(False)
        Me.FlwOptions.PerformLayout()
        Me.PanOptionsDifficulty.ResumeLayout(False)
        Me.PanOptionsDifficulty.PerformLayout()
        Me.PanBottom.ResumeLayout(False)
        Me.PanBottom.PerformLayout()
        Me.TableLayoutPanelButtons.ResumeLayout(False)
        Me.GbxWhatToDo.ResumeLayout(False)
        Me.GbxWhatToDo.PerformLayout()
        Me.FlwQues.ResumeLayout(False)
        Me.PanQuesToSelect.ResumeLayout(False)
        Me.PanQuesToSelect.PerformLayout()
        Me.PanTextFilter.ResumeLayout(False)
        Me.PanDetails.ResumeLayout(False)
        Me.TabControlDetails.ResumeLayout(False)
        Me.TabSet.ResumeLayout(False)
        Me.GbxSetTags.ResumeLayout(False)
        CType(Me.GrdSetsTags, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GbxSetDistribution.ResumeLayout(False)
        CType(Me.GrdSetDistribution, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabQues.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents LsvExQues2 As ListViewEx
    Friend WithEvents LsvExQues0 As ListViewEx
    Friend WithEvents GbxRange As GroupBox
    Friend WithEvents GbxOptions As GroupBox
    Friend WithEvents ChkOptionsUniqueRefs As CheckBox
    Friend WithEvents ChkOptionsNewOnly As CheckBox
    Friend WithEvents RadSelectSetOfficial As RadioButton
    Friend WithEvents RadSelectQues As RadioButton
    Friend WithEvents ChkSetBBowlFlag As CheckBox
    Friend WithEvents LsvExQues1 As ListViewEx
    Friend WithEvents GbxQues As GroupBox
    Friend WithEvents PanBottom As Panel
    Friend WithEvents TableLayoutPanelButtons As TableLayoutPanel
    Friend WithEvents ButExGenerate As ButtonEx
    Friend WithEvents ButExClose As ButtonEx
    Friend WithEvents PanBar As Panel
    Friend WithEvents FlwOptions As FlowLayoutPanel
    Friend WithEvents LsvExOptionsDifficulty As ListViewEx
    Friend WithEvents PanOptionsDifficulty As Panel
    Friend WithEvents LabOptionsDifficulty As Label
    Friend WithEvents CboExSetMax As ComboBoxEx
    Friend WithEvents CboExSetReviewMax As ComboBoxEx
    Friend WithEvents CboExSetQuesPer As ComboBoxEx
    Friend WithEvents FlwSet As FlowLayoutPanel
    Friend WithEvents GbxWhatToDo As GroupBox
    Friend WithEvents FlwQues As FlowLayoutPanel
    Friend WithEvents TxtExQuesMax As TextBoxEx
    Friend WithEvents ChkQuesRandom As CheckBox
    Friend WithEvents PanDetails As Panel
    Friend WithEvents TabControlDetails As TabControl
    Friend WithEvents TabQues As TabPage
    Friend WithEvents TabSet As TabPage
    Friend WithEvents GbxSetDistribution As GroupBox
    Friend WithEvents CboExSetDistribution As ComboBoxEx
    Friend WithEvents GrdSetDistribution As DataGridView
    Friend WithEvents LabSetHeading As Label
    Friend WithEvents TxtSetHeading As TextBox
    Friend WithEvents GbxSetDividerCheckboxes As GroupBox
    Friend WithEvents ChkSetAddSubsFlag As CheckBox
    Friend WithEvents LabAvailableTitle As Label
    Friend WithEvents LnkAvailable As LinkLabel
    Friend WithEvents RangeReview As Range
    Friend WithEvents FlwReview As FlowLayoutPanel
    Friend WithEvents ChkSetAppQues As CheckBox
    Friend WithEvents CboExSetBlankMax As ComboBoxEx
    Friend WithEvents LabQuesNotice As Label
    Friend WithEvents GrdColChapter As DataGridViewTextBoxColumn
    Friend WithEvents GrdColQues As DataGridViewTextBoxColumn
    Friend WithEvents GrdColPick As DataGridViewTextBoxColumn
    Friend WithEvents PanQuesToSelect As Panel
    Friend WithEvents PanTextFilter As Panel
    Friend WithEvents ButQuesTextFilterUpdate As Button
    Friend WithEvents TxtExTextFilter As TextBoxEx
    Friend WithEvents LabAgXP5 As Label
    Friend WithEvents ChkOptionsAdjustPoints As CheckBox
    Friend WithEvents ChkOptionsBruteForce As CheckBox
    Friend WithEvents RangeMain As Range
    Friend WithEvents RangeReviewXP5 As Range
    Friend WithEvents GbxSetTags As GroupBox
    Friend WithEvents GrdSetsTags As DataGridView
    Friend WithEvents GrdColTag As DataGridViewTextBoxColumn
    Friend WithEvents GrdColCount As DataGridViewTextBoxColumn
    Friend WithEvents GrdColMin As DataGridViewTextBoxColumn
    Friend WithEvents GrdColMax As DataGridViewTextBoxColumn
    Friend WithEvents ChkOptionsClub150forQFTVs As CheckBox
    Friend WithEvents ChkOptionsClub300forQFTVs As CheckBox
    Friend WithEvents RadSelectSetPractice As RadioButton
End Class
