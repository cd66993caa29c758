<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmSettings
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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmSettings))
        Me.TabMain = New System.Windows.Forms.TabControl()
        Me.TabDriver = New System.Windows.Forms.TabPage()
        Me.LsvExDriver = New QuestionPro.ListViewEx()
        Me.GbxDriverCopyright = New System.Windows.Forms.GroupBox()
        Me.LabDriverCopyright = New System.Windows.Forms.Label()
        Me.LabDriverInstructions = New System.Windows.Forms.Label()
        Me.TabColors = New System.Windows.Forms.TabPage()
        Me.GbxColorsOptions = New System.Windows.Forms.GroupBox()
        Me.ChkColorsBypassKeywordHiliting = New System.Windows.Forms.CheckBox()
        Me.ChkColorsUnderlineTips = New System.Windows.Forms.CheckBox()
        Me.ChkColorsPeoplePlaces = New System.Windows.Forms.CheckBox()
        Me.GbxColorsHilites = New System.Windows.Forms.GroupBox()
        Me.RadColorsHiliteInv = New System.Windows.Forms.RadioButton()
        Me.RadColorsHiliteBox = New System.Windows.Forms.RadioButton()
        Me.GbxColors = New System.Windows.Forms.GroupBox()
        Me.LnkLabColors = New System.Windows.Forms.LinkLabel()
        Me.LsvExColors = New QuestionPro.ListViewEx()
        Me.TabFonts = New System.Windows.Forms.TabPage()
        Me.GbxFonts = New System.Windows.Forms.GroupBox()
        Me.LnkLabFonts = New System.Windows.Forms.LinkLabel()
        Me.LsvExFonts = New QuestionPro.ListViewEx()
        Me.TabSound = New System.Windows.Forms.TabPage()
        Me.GbxSoundGame = New System.Windows.Forms.GroupBox()
        Me.LsvExSoundGameWavs = New QuestionPro.ListViewEx()
        Me.LsvExSoundGameTheme = New QuestionPro.ListViewEx()
        Me.ButSoundGamePlay = New System.Windows.Forms.Button()
        Me.RadSoundGameOn = New System.Windows.Forms.RadioButton()
        Me.RadSoundGameOff = New System.Windows.Forms.RadioButton()
        Me.TabSpeech = New System.Windows.Forms.TabPage()
        Me.GbxSpeech = New System.Windows.Forms.GroupBox()
        Me.LsvExSpeech = New QuestionPro.ListViewEx()
        Me.UpdSpeech = New System.Windows.Forms.NumericUpDown()
        Me.ButSpeechPlay = New System.Windows.Forms.Button()
        Me.RadSpeechOn = New System.Windows.Forms.RadioButton()
        Me.RadSpeechOff = New System.Windows.Forms.RadioButton()
        Me.FontDialog1 = New System.Windows.Forms.FontDialog()
        Me.ColorDialog1 = New System.Windows.Forms.ColorDialog()
        Me.DataGridViewTextBoxColumn1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Iml16x16 = New System.Windows.Forms.ImageList(Me.components)
        Me.PanBottom = New System.Windows.Forms.Panel()
        Me.LnkLabMyStuff = New System.Windows.Forms.LinkLabel()
        Me.TableLayoutPanelMain = New System.Windows.Forms.TableLayoutPanel()
        Me.ButExCancel = New QuestionPro.ButtonEx()
        Me.ButExOk = New QuestionPro.ButtonEx()
        Me.PanBar = New System.Windows.Forms.Panel()
        Me.TabMain.SuspendLayout()
        Me.TabDriver.SuspendLayout()
        Me.GbxDriverCopyright.SuspendLayout()
        Me.TabColors.SuspendLayout()
        Me.GbxColorsOptions.SuspendLayout()
        Me.GbxColorsHilites.SuspendLayout()
        Me.GbxColors.SuspendLayout()
        Me.TabFonts.SuspendLayout()
        Me.GbxFonts.SuspendLayout()
        Me.TabSound.SuspendLayout()
        Me.GbxSoundGame.SuspendLayout()
        Me.TabSpeech.SuspendLayout()
        Me.GbxSpeech.SuspendLayout()
        CType(Me.UpdSpeech, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PanBottom.SuspendLayout()
        Me.TableLayoutPanelMain.SuspendLayout()
        Me.SuspendLayout()
        '
        'TabMain
        '
        Me.TabMain.Controls.Add(Me.TabDriver)
        Me.TabMain.Controls.Add(Me.TabColors)
        Me.TabMain.Controls.Add(Me.TabFonts)
        Me.TabMain.Controls.Add(Me.TabSound)
        Me.TabMain.Controls.Add(Me.TabSpeech)
        Me.TabMain.ForeColor = System.Drawing.Color.Black
        Me.TabMain.Location = New System.Drawing.Point(5, 6)
        Me.TabMain.Name = "TabMain"
        Me.TabMain.SelectedIndex = 0
        Me.TabMain.Size = New System.Drawing.Size(401, 353)
        Me.TabMain.TabIndex = 28
        '
        'TabDriver
        '
        Me.TabDriver.Controls.Add(Me.LsvExDriver)
        Me.TabDriver.Controls.Add(Me.GbxDriverCopyright)
        Me.TabDriver.Controls.Add(Me.LabDriverInstructions)
        Me.TabDriver.ForeColor = System.Drawing.Color.Black
        Me.TabDriver.Location = New System.Drawing.Point(4, 22)
        Me.TabDriver.Name = "TabDriver"
        Me.TabDriver.Padding = New System.Windows.Forms.Padding(3)
        Me.TabDriver.Size = New System.Drawing.Size(393, 327)
        Me.TabDriver.TabIndex = 6
        Me.TabDriver.Text = "[driver]"
        Me.TabDriver.UseVisualStyleBackColor = True
        '
        'LsvExDriver
        '
        Me.LsvExDriver.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.LsvExDriver.BackColor = System.Drawing.Color.White
        Me.LsvExDriver.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.LsvExDriver.CheckBoxes = True
        Me.LsvExDriver.CheckboxFromSelected = True
        Me.LsvExDriver.CheckboxStyle = QuestionPro.ListViewEx.EnumCheckboxStyle.Radio
        Me.LsvExDriver.ForeColor = System.Drawing.Color.Black
        Me.LsvExDriver.FullRowSelect = True
        Me.LsvExDriver.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.None
        Me.LsvExDriver.HideSelection = False
        Me.LsvExDriver.Initialized = False
        Me.LsvExDriver.LabelWrap = False
        Me.LsvExDriver.Location = New System.Drawing.Point(156, 10)
        Me.LsvExDriver.MultiSelect = False
        Me.LsvExDriver.Name = "LsvExDriver"
        Me.LsvExDriver.ReportEndOfPage = False
        Me.LsvExDriver.ReportFromContent = False
        Me.LsvExDriver.Size = New System.Drawing.Size(231, 127)
        Me.LsvExDriver.TabIndex = 8
        Me.LsvExDriver.Text = "ListViewEx"
        Me.LsvExDriver.UseCompatibleStateImageBehavior = False
        Me.LsvExDriver.View = System.Windows.Forms.View.Details
        '
        'GbxDriverCopyright
        '
        Me.GbxDriverCopyright.Controls.Add(Me.LabDriverCopyright)
        Me.GbxDriverCopyright.ForeColor = System.Drawing.Color.Black
        Me.GbxDriverCopyright.Location = New System.Drawing.Point(6, 143)
        Me.GbxDriverCopyright.Name = "GbxDriverCopyright"
        Me.GbxDriverCopyright.Size = New System.Drawing.Size(381, 178)
        Me.GbxDriverCopyright.TabIndex = 7
        Me.GbxDriverCopyright.TabStop = False
        Me.GbxDriverCopyright.Text = "Copyright Notice"
        Me.GbxDriverCopyright.Visible = False
        '
        'LabDriverCopyright
        '
        Me.LabDriverCopyright.ForeColor = System.Drawing.Color.Black
        Me.LabDriverCopyright.Location = New System.Drawing.Point(6, 16)
        Me.LabDriverCopyright.Name = "LabDriverCopyright"
        Me.LabDriverCopyright.Size = New System.Drawing.Size(369, 113)
        Me.LabDriverCopyright.TabIndex = 0
        Me.LabDriverCopyright.Text = "[copyright]"
        '
        'LabDriverInstructions
        '
        Me.LabDriverInstructions.ForeColor = System.Drawing.Color.Black
        Me.LabDriverInstructions.Location = New System.Drawing.Point(8, 12)
        Me.LabDriverInstructions.Name = "LabDriverInstructions"
        Me.LabDriverInstructions.Size = New System.Drawing.Size(142, 143)
        Me.LabDriverInstructions.TabIndex = 6
        Me.LabDriverInstructions.Text = "[instructions]"
        '
        'TabColors
        '
        Me.TabColors.Controls.Add(Me.GbxColorsOptions)
        Me.TabColors.Controls.Add(Me.GbxColorsHilites)
        Me.TabColors.Controls.Add(Me.GbxColors)
        Me.TabColors.ForeColor = System.Drawing.Color.Black
        Me.TabColors.Location = New System.Drawing.Point(4, 22)
        Me.TabColors.Name = "TabColors"
        Me.TabColors.Padding = New System.Windows.Forms.Padding(3)
        Me.TabColors.Size = New System.Drawing.Size(393, 327)
        Me.TabColors.TabIndex = 1
        Me.TabColors.Text = "Colors"
        Me.TabColors.UseVisualStyleBackColor = True
        '
        'GbxColorsOptions
        '
        Me.GbxColorsOptions.Controls.Add(Me.ChkColorsBypassKeywordHiliting)
        Me.GbxColorsOptions.Controls.Add(Me.ChkColorsUnderlineTips)
        Me.GbxColorsOptions.Controls.Add(Me.ChkColorsPeoplePlaces)
        Me.GbxColorsOptions.ForeColor = System.Drawing.Color.Black
        Me.GbxColorsOptions.Location = New System.Drawing.Point(6, 244)
        Me.GbxColorsOptions.Name = "GbxColorsOptions"
        Me.GbxColorsOptions.Size = New System.Drawing.Size(209, 77)
        Me.GbxColorsOptions.TabIndex = 1
        Me.GbxColorsOptions.TabStop = False
        Me.GbxColorsOptions.Text = "Options"
        '
        'ChkColorsBypassKeywordHiliting
        '
        Me.ChkColorsBypassKeywordHiliting.AutoSize = True
        Me.ChkColorsBypassKeywordHiliting.ForeColor = System.Drawing.Color.Black
        Me.ChkColorsBypassKeywordHiliting.Location = New System.Drawing.Point(6, 18)
        Me.ChkColorsBypassKeywordHiliting.Margin = New System.Windows.Forms.Padding(1)
        Me.ChkColorsBypassKeywordHiliting.Name = "ChkColorsBypassKeywordHiliting"
        Me.ChkColorsBypassKeywordHiliting.Size = New System.Drawing.Size(138, 17)
        Me.ChkColorsBypassKeywordHiliting.TabIndex = 2
        Me.ChkColorsBypassKeywordHiliting.Text = "Bypass Keyword Hiliting"
        Me.ChkColorsBypassKeywordHiliting.UseVisualStyleBackColor = True
        '
        'ChkColorsUnderlineTips
        '
        Me.ChkColorsUnderlineTips.AutoSize = True
        Me.ChkColorsUnderlineTips.ForeColor = System.Drawing.Color.Black
        Me.ChkColorsUnderlineTips.Location = New System.Drawing.Point(6, 37)
        Me.ChkColorsUnderlineTips.Margin = New System.Windows.Forms.Padding(1)
        Me.ChkColorsUnderlineTips.Name = "ChkColorsUnderlineTips"
        Me.ChkColorsUnderlineTips.Size = New System.Drawing.Size(143, 17)
        Me.ChkColorsUnderlineTips.TabIndex = 0
        Me.ChkColorsUnderlineTips.Text = "Underline words with tips"
        Me.ChkColorsUnderlineTips.UseVisualStyleBackColor = True
        '
        'ChkColorsPeoplePlaces
        '
        Me.ChkColorsPeoplePlaces.AutoSize = True
        Me.ChkColorsPeoplePlaces.ForeColor = System.Drawing.Color.Black
        Me.ChkColorsPeoplePlaces.Location = New System.Drawing.Point(6, 56)
        Me.ChkColorsPeoplePlaces.Margin = New System.Windows.Forms.Padding(1)
        Me.ChkColorsPeoplePlaces.Name = "ChkColorsPeoplePlaces"
        Me.ChkColorsPeoplePlaces.Size = New System.Drawing.Size(128, 17)
        Me.ChkColorsPeoplePlaces.TabIndex = 1
        Me.ChkColorsPeoplePlaces.Text = "Mark people && places"
        Me.ChkColorsPeoplePlaces.UseVisualStyleBackColor = True
        '
        'GbxColorsHilites
        '
        Me.GbxColorsHilites.Controls.Add(Me.RadColorsHiliteInv)
        Me.GbxColorsHilites.Controls.Add(Me.RadColorsHiliteBox)
        Me.GbxColorsHilites.ForeColor = System.Drawing.Color.Black
        Me.GbxColorsHilites.Location = New System.Drawing.Point(220, 244)
        Me.GbxColorsHilites.Name = "GbxColorsHilites"
        Me.GbxColorsHilites.Size = New System.Drawing.Size(166, 77)
        Me.GbxColorsHilites.TabIndex = 2
        Me.GbxColorsHilites.TabStop = False
        Me.GbxColorsHilites.Text = "Mark target words with"
        Me.GbxColorsHilites.Visible = False
        '
        'RadColorsHiliteInv
        '
        Me.RadColorsHiliteInv.AutoSize = True
        Me.RadColorsHiliteInv.ForeColor = System.Drawing.Color.Black
        Me.RadColorsHiliteInv.Location = New System.Drawing.Point(6, 36)
        Me.RadColorsHiliteInv.Margin = New System.Windows.Forms.Padding(1)
        Me.RadColorsHiliteInv.Name = "RadColorsHiliteInv"
        Me.RadColorsHiliteInv.Size = New System.Drawing.Size(60, 17)
        Me.RadColorsHiliteInv.TabIndex = 1
        Me.RadColorsHiliteInv.TabStop = True
        Me.RadColorsHiliteInv.Text = "Inverse"
        Me.RadColorsHiliteInv.UseVisualStyleBackColor = True
        '
        'RadColorsHiliteBox
        '
        Me.RadColorsHiliteBox.AutoSize = True
        Me.RadColorsHiliteBox.ForeColor = System.Drawing.Color.Black
        Me.RadColorsHiliteBox.Location = New System.Drawing.Point(6, 17)
        Me.RadColorsHiliteBox.Margin = New System.Windows.Forms.Padding(1)
        Me.RadColorsHiliteBox.Name = "RadColorsHiliteBox"
        Me.RadColorsHiliteBox.Size = New System.Drawing.Size(43, 17)
        Me.RadColorsHiliteBox.TabIndex = 0
        Me.RadColorsHiliteBox.TabStop = True
        Me.RadColorsHiliteBox.Text = "Box"
        Me.RadColorsHiliteBox.UseVisualStyleBackColor = True
        '
        'GbxColors
        '
        Me.GbxColors.Controls.Add(Me.LnkLabColors)
        Me.GbxColors.Controls.Add(Me.LsvExColors)
        Me.GbxColors.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.GbxColors.ForeColor = System.Drawing.Color.Black
        Me.GbxColors.Location = New System.Drawing.Point(5, 10)
        Me.GbxColors.Name = "GbxColors"
        Me.GbxColors.Size = New System.Drawing.Size(381, 228)
        Me.GbxColors.TabIndex = 0
        Me.GbxColors.TabStop = False
        '
        'LnkLabColors
        '
        Me.LnkLabColors.AutoSize = True
        Me.LnkLabColors.BackColor = System.Drawing.Color.Transparent
        Me.LnkLabColors.ForeColor = System.Drawing.Color.Black
        Me.LnkLabColors.Location = New System.Drawing.Point(307, 19)
        Me.LnkLabColors.Name = "LnkLabColors"
        Me.LnkLabColors.Size = New System.Drawing.Size(44, 13)
        Me.LnkLabColors.TabIndex = 3
        Me.LnkLabColors.TabStop = True
        Me.LnkLabColors.Text = "Change"
        Me.LnkLabColors.Visible = False
        '
        'LsvExColors
        '
        Me.LsvExColors.BackColor = System.Drawing.Color.White
        Me.LsvExColors.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.LsvExColors.CheckBoxes = True
        Me.LsvExColors.CheckboxFromSelected = True
        Me.LsvExColors.CheckboxStyle = QuestionPro.ListViewEx.EnumCheckboxStyle.Radio
        Me.LsvExColors.ForeColor = System.Drawing.Color.Black
        Me.LsvExColors.FullRowSelect = True
        Me.LsvExColors.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.None
        Me.LsvExColors.HideSelection = False
        Me.LsvExColors.Initialized = False
        Me.LsvExColors.LabelWrap = False
        Me.LsvExColors.Location = New System.Drawing.Point(6, 13)
        Me.LsvExColors.MultiSelect = False
        Me.LsvExColors.Name = "LsvExColors"
        Me.LsvExColors.ReportEndOfPage = False
        Me.LsvExColors.ReportFromContent = False
        Me.LsvExColors.Size = New System.Drawing.Size(368, 203)
        Me.LsvExColors.TabIndex = 4
        Me.LsvExColors.Text = "ListViewEx"
        Me.LsvExColors.UseCompatibleStateImageBehavior = False
        Me.LsvExColors.View = System.Windows.Forms.View.Details
        '
        'TabFonts
        '
        Me.TabFonts.Controls.Add(Me.GbxFonts)
        Me.TabFonts.ForeColor = System.Drawing.Color.Black
        Me.TabFonts.Location = New System.Drawing.Point(4, 22)
        Me.TabFonts.Name = "TabFonts"
        Me.TabFonts.Size = New System.Drawing.Size(393, 327)
        Me.TabFonts.TabIndex = 2
        Me.TabFonts.Text = "Fonts"
        Me.TabFonts.UseVisualStyleBackColor = True
        '
        'GbxFonts
        '
        Me.GbxFonts.Controls.Add(Me.LnkLabFonts)
        Me.GbxFonts.Controls.Add(Me.LsvExFonts)
        Me.GbxFonts.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.GbxFonts.ForeColor = System.Drawing.Color.Black
        Me.GbxFonts.Location = New System.Drawing.Point(5, 10)
        Me.GbxFonts.Name = "GbxFonts"
        Me.GbxFonts.Size = New System.Drawing.Size(381, 228)
        Me.GbxFonts.TabIndex = 2
        Me.GbxFonts.TabStop = False
        '
        'LnkLabFonts
        '
        Me.LnkLabFonts.AutoSize = True
        Me.LnkLabFonts.BackColor = System.Drawing.Color.Transparent
        Me.LnkLabFonts.ForeColor = System.Drawing.Color.Black
        Me.LnkLabFonts.Location = New System.Drawing.Point(307, 19)
        Me.LnkLabFonts.Name = "LnkLabFonts"
        Me.LnkLabFonts.Size = New System.Drawing.Size(44, 13)
        Me.LnkLabFonts.TabIndex = 4
        Me.LnkLabFonts.TabStop = True
        Me.LnkLabFonts.Text = "Change"
        Me.LnkLabFonts.Visible = False
        '
        'LsvExFonts
        '
        Me.LsvExFonts.BackColor = System.Drawing.Color.White
        Me.LsvExFonts.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.LsvExFonts.CheckBoxes = True
        Me.LsvExFonts.CheckboxFromSelected = True
        Me.LsvExFonts.CheckboxStyle = QuestionPro.ListViewEx.EnumCheckboxStyle.Radio
        Me.LsvExFonts.ForeColor = System.Drawing.Color.Black
        Me.LsvExFonts.FullRowSelect = True
        Me.LsvExFonts.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.None
        Me.LsvExFonts.HideSelection = False
        Me.LsvExFonts.Initialized = False
        Me.LsvExFonts.LabelWrap = False
        Me.LsvExFonts.Location = New System.Drawing.Point(6, 13)
        Me.LsvExFonts.MultiSelect = False
        Me.LsvExFonts.Name = "LsvExFonts"
        Me.LsvExFonts.ReportEndOfPage = False
        Me.LsvExFonts.ReportFromContent = False
        Me.LsvExFonts.Size = New System.Drawing.Size(368, 203)
        Me.LsvExFonts.TabIndex = 5
        Me.LsvExFonts.Text = "ListViewEx"
        Me.LsvExFonts.UseCompatibleStateImageBehavior = False
        Me.LsvExFonts.View = System.Windows.Forms.View.Details
        '
        'TabSound
        '
        Me.TabSound.Controls.Add(Me.GbxSoundGame)
        Me.TabSound.ForeColor = System.Drawing.Color.Black
        Me.TabSound.Location = New System.Drawing.Point(4, 22)
        Me.TabSound.Name = "TabSound"
        Me.TabSound.Padding = New System.Windows.Forms.Padding(3)
        Me.TabSound.Size = New System.Drawing.Size(393, 327)
        Me.TabSound.TabIndex = 9
        Me.TabSound.Text = "Sound"
        Me.TabSound.UseVisualStyleBackColor = True
        '
        'GbxSoundGame
        '
        Me.GbxSoundGame.Controls.Add(Me.LsvExSoundGameWavs)
        Me.GbxSoundGame.Controls.Add(Me.LsvExSoundGameTheme)
        Me.GbxSoundGame.Controls.Add(Me.ButSoundGamePlay)
        Me.GbxSoundGame.Controls.Add(Me.RadSoundGameOn)
        Me.GbxSoundGame.Controls.Add(Me.RadSoundGameOff)
        Me.GbxSoundGame.ForeColor = System.Drawing.Color.Black
        Me.GbxSoundGame.Location = New System.Drawing.Point(69, 65)
        Me.GbxSoundGame.Name = "GbxSoundGame"
        Me.GbxSoundGame.Size = New System.Drawing.Size(261, 189)
        Me.GbxSoundGame.TabIndex = 1
        Me.GbxSoundGame.TabStop = False
        Me.GbxSoundGame.Text = "Game Sounds"
        '
        'LsvExSoundGameWavs
        '
        Me.LsvExSoundGameWavs.BackColor = System.Drawing.Color.White
        Me.LsvExSoundGameWavs.CheckBoxes = True
        Me.LsvExSoundGameWavs.CheckboxFromSelected = True
        Me.LsvExSoundGameWavs.CheckboxStyle = QuestionPro.ListViewEx.EnumCheckboxStyle.Radio
        Me.LsvExSoundGameWavs.ForeColor = System.Drawing.Color.Black
        Me.LsvExSoundGameWavs.FullRowSelect = True
        Me.LsvExSoundGameWavs.HideSelection = False
        Me.LsvExSoundGameWavs.Initialized = False
        Me.LsvExSoundGameWavs.LabelWrap = False
        Me.LsvExSoundGameWavs.Location = New System.Drawing.Point(133, 42)
        Me.LsvExSoundGameWavs.MultiSelect = False
        Me.LsvExSoundGameWavs.Name = "LsvExSoundGameWavs"
        Me.LsvExSoundGameWavs.ReportEndOfPage = False
        Me.LsvExSoundGameWavs.ReportFromContent = False
        Me.LsvExSoundGameWavs.Size = New System.Drawing.Size(121, 141)
        Me.LsvExSoundGameWavs.TabIndex = 4
        Me.LsvExSoundGameWavs.Text = "ListViewEx"
        Me.LsvExSoundGameWavs.UseCompatibleStateImageBehavior = False
        Me.LsvExSoundGameWavs.View = System.Windows.Forms.View.Details
        '
        'LsvExSoundGameTheme
        '
        Me.LsvExSoundGameTheme.BackColor = System.Drawing.Color.White
        Me.LsvExSoundGameTheme.CheckBoxes = True
        Me.LsvExSoundGameTheme.CheckboxFromSelected = True
        Me.LsvExSoundGameTheme.CheckboxStyle = QuestionPro.ListViewEx.EnumCheckboxStyle.Radio
        Me.LsvExSoundGameTheme.ForeColor = System.Drawing.Color.Black
        Me.LsvExSoundGameTheme.FullRowSelect = True
        Me.LsvExSoundGameTheme.HideSelection = False
        Me.LsvExSoundGameTheme.Initialized = False
        Me.LsvExSoundGameTheme.LabelWrap = False
        Me.LsvExSoundGameTheme.Location = New System.Drawing.Point(6, 42)
        Me.LsvExSoundGameTheme.MultiSelect = False
        Me.LsvExSoundGameTheme.Name = "LsvExSoundGameTheme"
        Me.LsvExSoundGameTheme.ReportEndOfPage = False
        Me.LsvExSoundGameTheme.ReportFromContent = False
        Me.LsvExSoundGameTheme.Size = New System.Drawing.Size(121, 141)
        Me.LsvExSoundGameTheme.TabIndex = 2
        Me.LsvExSoundGameTheme.Text = "ListViewEx"
        Me.LsvExSoundGameTheme.UseCompatibleStateImageBehavior = False
        Me.LsvExSoundGameTheme.View = System.Windows.Forms.View.Details
        '
        'ButSoundGamePlay
        '
        Me.ButSoundGamePlay.ForeColor = System.Drawing.Color.Black
        Me.ButSoundGamePlay.Location = New System.Drawing.Point(134, 15)
        Me.ButSoundGamePlay.Name = "ButSoundGamePlay"
        Me.ButSoundGamePlay.Size = New System.Drawing.Size(25, 25)
        Me.ButSoundGamePlay.TabIndex = 0
        Me.ButSoundGamePlay.UseVisualStyleBackColor = True
        '
        'RadSoundGameOn
        '
        Me.RadSoundGameOn.AutoSize = True
        Me.RadSoundGameOn.ForeColor = System.Drawing.Color.Black
        Me.RadSoundGameOn.Location = New System.Drawing.Point(75, 19)
        Me.RadSoundGameOn.Name = "RadSoundGameOn"
        Me.RadSoundGameOn.Size = New System.Drawing.Size(39, 17)
        Me.RadSoundGameOn.TabIndex = 2
        Me.RadSoundGameOn.TabStop = True
        Me.RadSoundGameOn.Text = "On"
        Me.RadSoundGameOn.UseVisualStyleBackColor = True
        '
        'RadSoundGameOff
        '
        Me.RadSoundGameOff.AutoSize = True
        Me.RadSoundGameOff.ForeColor = System.Drawing.Color.Black
        Me.RadSoundGameOff.Location = New System.Drawing.Point(6, 19)
        Me.RadSoundGameOff.Name = "RadSoundGameOff"
        Me.RadSoundGameOff.Size = New System.Drawing.Size(39, 17)
        Me.RadSoundGameOff.TabIndex = 1
        Me.RadSoundGameOff.TabStop = True
        Me.RadSoundGameOff.Text = "Off"
        Me.RadSoundGameOff.UseVisualStyleBackColor = True
        '
        'TabSpeech
        '
        Me.TabSpeech.Controls.Add(Me.GbxSpeech)
        Me.TabSpeech.ForeColor = System.Drawing.Color.Black
        Me.TabSpeech.Location = New System.Drawing.Point(4, 22)
        Me.TabSpeech.Name = "TabSpeech"
        Me.TabSpeech.Size = New System.Drawing.Size(393, 327)
        Me.TabSpeech.TabIndex = 10
        Me.TabSpeech.Text = "Speech"
        Me.TabSpeech.UseVisualStyleBackColor = True
        '
        'GbxSpeech
        '
        Me.GbxSpeech.Controls.Add(Me.LsvExSpeech)
        Me.GbxSpeech.Controls.Add(Me.UpdSpeech)
        Me.GbxSpeech.Controls.Add(Me.ButSpeechPlay)
        Me.GbxSpeech.Controls.Add(Me.RadSpeechOn)
        Me.GbxSpeech.Controls.Add(Me.RadSpeechOff)
        Me.GbxSpeech.ForeColor = System.Drawing.Color.Black
        Me.GbxSpeech.Location = New System.Drawing.Point(105, 69)
        Me.GbxSpeech.Name = "GbxSpeech"
        Me.GbxSpeech.Size = New System.Drawing.Size(183, 189)
        Me.GbxSpeech.TabIndex = 2
        Me.GbxSpeech.TabStop = False
        '
        'LsvExSpeech
        '
        Me.LsvExSpeech.Activation = System.Windows.Forms.ItemActivation.OneClick
        Me.LsvExSpeech.BackColor = System.Drawing.Color.White
        Me.LsvExSpeech.CheckBoxes = True
        Me.LsvExSpeech.CheckboxFromSelected = True
        Me.LsvExSpeech.CheckboxStyle = QuestionPro.ListViewEx.EnumCheckboxStyle.Radio
        Me.LsvExSpeech.ForeColor = System.Drawing.Color.Black
        Me.LsvExSpeech.FullRowSelect = True
        Me.LsvExSpeech.HideSelection = False
        Me.LsvExSpeech.Initialized = False
        Me.LsvExSpeech.LabelWrap = False
        Me.LsvExSpeech.Location = New System.Drawing.Point(6, 47)
        Me.LsvExSpeech.MultiSelect = False
        Me.LsvExSpeech.Name = "LsvExSpeech"
        Me.LsvExSpeech.ReportEndOfPage = False
        Me.LsvExSpeech.ReportFromContent = False
        Me.LsvExSpeech.Size = New System.Drawing.Size(121, 136)
        Me.LsvExSpeech.TabIndex = 2
        Me.LsvExSpeech.Text = "ListViewEx"
        Me.LsvExSpeech.UseCompatibleStateImageBehavior = False
        Me.LsvExSpeech.View = System.Windows.Forms.View.Details
        '
        'UpdSpeech
        '
        Me.UpdSpeech.BackColor = System.Drawing.Color.White
        Me.UpdSpeech.ForeColor = System.Drawing.Color.Black
        Me.UpdSpeech.Location = New System.Drawing.Point(134, 47)
        Me.UpdSpeech.Name = "UpdSpeech"
        Me.UpdSpeech.ReadOnly = True
        Me.UpdSpeech.Size = New System.Drawing.Size(43, 20)
        Me.UpdSpeech.TabIndex = 4
        '
        'ButSpeechPlay
        '
        Me.ButSpeechPlay.ForeColor = System.Drawing.Color.Black
        Me.ButSpeechPlay.Location = New System.Drawing.Point(134, 20)
        Me.ButSpeechPlay.Name = "ButSpeechPlay"
        Me.ButSpeechPlay.Size = New System.Drawing.Size(25, 25)
        Me.ButSpeechPlay.TabIndex = 3
        Me.ButSpeechPlay.UseVisualStyleBackColor = True
        '
        'RadSpeechOn
        '
        Me.RadSpeechOn.AutoSize = True
        Me.RadSpeechOn.ForeColor = System.Drawing.Color.Black
        Me.RadSpeechOn.Location = New System.Drawing.Point(75, 24)
        Me.RadSpeechOn.Name = "RadSpeechOn"
        Me.RadSpeechOn.Size = New System.Drawing.Size(39, 17)
        Me.RadSpeechOn.TabIndex = 1
        Me.RadSpeechOn.TabStop = True
        Me.RadSpeechOn.Text = "On"
        Me.RadSpeechOn.UseVisualStyleBackColor = True
        '
        'RadSpeechOff
        '
        Me.RadSpeechOff.AutoSize = True
        Me.RadSpeechOff.ForeColor = System.Drawing.Color.Black
        Me.RadSpeechOff.Location = New System.Drawing.Point(6, 24)
        Me.RadSpeechOff.Name = "RadSpeechOff"
        Me.RadSpeechOff.Size = New System.Drawing.Size(39, 17)
        Me.RadSpeechOff.TabIndex = 0
        Me.RadSpeechOff.TabStop = True
        Me.RadSpeechOff.Text = "Off"
        Me.RadSpeechOff.UseVisualStyleBackColor = True
        '
        'DataGridViewTextBoxColumn1
        '
        Me.DataGridViewTextBoxColumn1.HeaderText = ""
        Me.DataGridViewTextBoxColumn1.Name = "DataGridViewTextBoxColumn1"
        Me.DataGridViewTextBoxColumn1.ReadOnly = True
        Me.DataGridViewTextBoxColumn1.Width = 60
        '
        'Iml16x16
        '
        Me.Iml16x16.ImageStream = CType(resources.GetObject("Iml16x16.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.Iml16x16.TransparentColor = System.Drawing.Color.Transparent
        Me.Iml16x16.Images.SetKeyName(0, "OptionsBible.png")
        Me.Iml16x16.Images.SetKeyName(1, "OptionsColors.png")
        Me.Iml16x16.Images.SetKeyName(2, "OptionsDivisionCMA.png")
        Me.Iml16x16.Images.SetKeyName(3, "OptionsDivisionUPCI.png")
        Me.Iml16x16.Images.SetKeyName(4, "OptionsFonts.png")
        Me.Iml16x16.Images.SetKeyName(5, "OptionsOrg.png")
        Me.Iml16x16.Images.SetKeyName(6, "OptionsSound.png")
        Me.Iml16x16.Images.SetKeyName(7, "OptionsSpeech.png")
        '
        'PanBottom
        '
        Me.PanBottom.Controls.Add(Me.LnkLabMyStuff)
        Me.PanBottom.Controls.Add(Me.TableLayoutPanelMain)
        Me.PanBottom.Controls.Add(Me.PanBar)
        Me.PanBottom.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.PanBottom.Location = New System.Drawing.Point(0, 366)
        Me.PanBottom.Name = "PanBottom"
        Me.PanBottom.Size = New System.Drawing.Size(408, 40)
        Me.PanBottom.TabIndex = 100
        '
        'LnkLabMyStuff
        '
        Me.LnkLabMyStuff.AutoSize = True
        Me.LnkLabMyStuff.Location = New System.Drawing.Point(6, 18)
        Me.LnkLabMyStuff.Name = "LnkLabMyStuff"
        Me.LnkLabMyStuff.Size = New System.Drawing.Size(67, 13)
        Me.LnkLabMyStuff.TabIndex = 11
        Me.LnkLabMyStuff.TabStop = True
        Me.LnkLabMyStuff.Text = "Edit My Stuff"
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
        Me.TableLayoutPanelMain.Location = New System.Drawing.Point(240, 4)
        Me.TableLayoutPanelMain.Name = "TableLayoutPanelMain"
        Me.TableLayoutPanelMain.RowCount = 1
        Me.TableLayoutPanelMain.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanelMain.Size = New System.Drawing.Size(162, 33)
        Me.TableLayoutPanelMain.TabIndex = 10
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
        'PanBar
        '
        Me.PanBar.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.PanBar.Location = New System.Drawing.Point(0, 0)
        Me.PanBar.Name = "PanBar"
        Me.PanBar.Size = New System.Drawing.Size(100, 4)
        Me.PanBar.TabIndex = 9
        '
        'FrmSettings
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.ClientSize = New System.Drawing.Size(408, 406)
        Me.Controls.Add(Me.PanBottom)
        Me.Controls.Add(Me.TabMain)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FrmSettings"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Settings"
        Me.TabMain.ResumeLayout(False)
        Me.TabDriver.ResumeLayout(False)
        Me.GbxDriverCopyright.ResumeLayout(False)
        Me.TabColors.ResumeLayout(False)
        Me.GbxColorsOptions.ResumeLayout(False)
        Me.GbxColorsOptions.PerformLayout()
        Me.GbxColorsHilites.ResumeLayout(False)
        Me.GbxColorsHilites.PerformLayout()
        Me.GbxColors.ResumeLayout(False)
        Me.GbxColors.PerformLayout()
        Me.TabFonts.ResumeLayout(False)
        Me.GbxFonts.ResumeLayout(False)
        Me.GbxFonts.PerformLayout()
        Me.TabSound.ResumeLayout(False)
        Me.GbxSoundGame.ResumeLayout(False)
        Me.GbxSoundGame.PerformLayout()
        Me.TabSpeech.ResumeLayout(False)
        Me.GbxSpeech.ResumeLayout(False)
        Me.GbxSpeech.PerformLayout()
        CType(Me.UpdSpeech, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PanBottom.ResumeLayout(False)
        Me.PanBottom.PerformLayout()
        Me.TableLayoutPanelMain.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents TabMain As System.Windows.Forms.TabControl
    Friend WithEvents TabDriver As System.Windows.Forms.TabPage
    Friend WithEvents LsvExDriver As QuestionPro.ListViewEx
    Friend WithEvents GbxDriverCopyright As System.Windows.Forms.GroupBox
    Friend WithEvents LabDriverCopyright As System.Windows.Forms.Label
    Friend WithEvents LabDriverInstructions As System.Windows.Forms.Label
    Friend WithEvents TabColors As System.Windows.Forms.TabPage
    Friend WithEvents GbxColorsOptions As System.Windows.Forms.GroupBox
    Friend WithEvents ChkColorsUnderlineTips As System.Windows.Forms.CheckBox
    Friend WithEvents ChkColorsPeoplePlaces As System.Windows.Forms.CheckBox
    Friend WithEvents GbxColorsHilites As System.Windows.Forms.GroupBox
    Friend WithEvents RadColorsHiliteInv As System.Windows.Forms.RadioButton
    Friend WithEvents RadColorsHiliteBox As System.Windows.Forms.RadioButton
    Friend WithEvents GbxColors As System.Windows.Forms.GroupBox
    Friend WithEvents LnkLabColors As System.Windows.Forms.LinkLabel
    Friend WithEvents LsvExColors As QuestionPro.ListViewEx
    Friend WithEvents TabFonts As System.Windows.Forms.TabPage
    Friend WithEvents GbxFonts As System.Windows.Forms.GroupBox
    Friend WithEvents LnkLabFonts As System.Windows.Forms.LinkLabel
    Friend WithEvents TabSound As System.Windows.Forms.TabPage
    Friend WithEvents GbxSoundGame As System.Windows.Forms.GroupBox
    Friend WithEvents LsvExSoundGameWavs As QuestionPro.ListViewEx
    Friend WithEvents LsvExSoundGameTheme As QuestionPro.ListViewEx
    Friend WithEvents ButSoundGamePlay As System.Windows.Forms.Button
    Friend WithEvents RadSoundGameOn As System.Windows.Forms.RadioButton
    Friend WithEvents RadSoundGameOff As System.Windows.Forms.RadioButton
    Friend WithEvents TabSpeech As System.Windows.Forms.TabPage
    Friend WithEvents GbxSpeech As System.Windows.Forms.GroupBox
    Friend WithEvents LsvExSpeech As QuestionPro.ListViewEx
    Friend WithEvents UpdSpeech As System.Windows.Forms.NumericUpDown
    Friend WithEvents ButSpeechPlay As System.Windows.Forms.Button
    Friend WithEvents RadSpeechOn As System.Windows.Forms.RadioButton
    Friend WithEvents RadSpeechOff As System.Windows.Forms.RadioButton
    Friend WithEvents FontDialog1 As System.Windows.Forms.FontDialog
    Friend WithEvents ColorDialog1 As System.Windows.Forms.ColorDialog
    Friend WithEvents DataGridViewTextBoxColumn1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Iml16x16 As System.Windows.Forms.ImageList
    Friend WithEvents LsvExFonts As QuestionPro.ListViewEx
    Friend WithEvents PanBottom As System.Windows.Forms.Panel
    Friend WithEvents PanBar As System.Windows.Forms.Panel
    Friend WithEvents TableLayoutPanelMain As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents ButExCancel As QuestionPro.ButtonEx
    Friend WithEvents ButExOk As QuestionPro.ButtonEx
    Friend WithEvents LnkLabMyStuff As System.Windows.Forms.LinkLabel
    Friend WithEvents ChkColorsBypassKeywordHiliting As System.Windows.Forms.CheckBox

End Class
