<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmMyStuff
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
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmMyStuff))
        Me.TabMain = New System.Windows.Forms.TabControl()
        Me.TabMyPhrases = New System.Windows.Forms.TabPage()
        Me.LnkLabMyPhrasesDelete = New System.Windows.Forms.LinkLabel()
        Me.LnkLabMyPhrasesAdd = New System.Windows.Forms.LinkLabel()
        Me.LsvExMyPhrases = New QuestionPro.ListViewEx()
        Me.TabMyKeywords = New System.Windows.Forms.TabPage()
        Me.LsvExMyKeywordsEntry = New QuestionPro.ListViewEx()
        Me.LsvExMyKeywordsListid = New QuestionPro.ListViewEx()
        Me.TabMyVerses = New System.Windows.Forms.TabPage()
        Me.GrdMyVerses = New System.Windows.Forms.DataGridView()
        Me.ColumnMemory = New System.Windows.Forms.DataGridViewImageColumn()
        Me.ColumnVerse = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ColumnMy0 = New System.Windows.Forms.DataGridViewImageColumn()
        Me.ColumnMy1 = New System.Windows.Forms.DataGridViewImageColumn()
        Me.ColumnMy2 = New System.Windows.Forms.DataGridViewImageColumn()
        Me.ColumnMy3 = New System.Windows.Forms.DataGridViewImageColumn()
        Me.LabMyVerses = New System.Windows.Forms.Label()
        Me.DataGridViewTextBoxColumn1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Iml16x16 = New System.Windows.Forms.ImageList(Me.components)
        Me.PanBottom = New System.Windows.Forms.Panel()
        Me.TableLayoutPanelMain = New System.Windows.Forms.TableLayoutPanel()
        Me.ButExCancel = New QuestionPro.ButtonEx()
        Me.ButExOk = New QuestionPro.ButtonEx()
        Me.PanBar = New System.Windows.Forms.Panel()
        Me.TabMain.SuspendLayout()
        Me.TabMyPhrases.SuspendLayout()
        Me.TabMyKeywords.SuspendLayout()
        Me.TabMyVerses.SuspendLayout()
        CType(Me.GrdMyVerses, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PanBottom.SuspendLayout()
        Me.TableLayoutPanelMain.SuspendLayout()
        Me.SuspendLayout()
        '
        'TabMain
        '
        Me.TabMain.Controls.Add(Me.TabMyPhrases)
        Me.TabMain.Controls.Add(Me.TabMyKeywords)
        Me.TabMain.Controls.Add(Me.TabMyVerses)
        Me.TabMain.ForeColor = System.Drawing.Color.Black
        Me.TabMain.Location = New System.Drawing.Point(5, 6)
        Me.TabMain.Name = "TabMain"
        Me.TabMain.SelectedIndex = 0
        Me.TabMain.Size = New System.Drawing.Size(401, 353)
        Me.TabMain.TabIndex = 28
        '
        'TabMyPhrases
        '
        Me.TabMyPhrases.Controls.Add(Me.LnkLabMyPhrasesDelete)
        Me.TabMyPhrases.Controls.Add(Me.LnkLabMyPhrasesAdd)
        Me.TabMyPhrases.Controls.Add(Me.LsvExMyPhrases)
        Me.TabMyPhrases.ForeColor = System.Drawing.Color.Black
        Me.TabMyPhrases.Location = New System.Drawing.Point(4, 22)
        Me.TabMyPhrases.Name = "TabMyPhrases"
        Me.TabMyPhrases.Padding = New System.Windows.Forms.Padding(3)
        Me.TabMyPhrases.Size = New System.Drawing.Size(393, 327)
        Me.TabMyPhrases.TabIndex = 9
        Me.TabMyPhrases.Text = "My Phrases"
        Me.TabMyPhrases.UseVisualStyleBackColor = True
        '
        'LnkLabMyPhrasesDelete
        '
        Me.LnkLabMyPhrasesDelete.AutoSize = True
        Me.LnkLabMyPhrasesDelete.Location = New System.Drawing.Point(340, 17)
        Me.LnkLabMyPhrasesDelete.Name = "LnkLabMyPhrasesDelete"
        Me.LnkLabMyPhrasesDelete.Size = New System.Drawing.Size(47, 13)
        Me.LnkLabMyPhrasesDelete.TabIndex = 13
        Me.LnkLabMyPhrasesDelete.TabStop = True
        Me.LnkLabMyPhrasesDelete.Text = "Remove"
        '
        'LnkLabMyPhrasesAdd
        '
        Me.LnkLabMyPhrasesAdd.AutoSize = True
        Me.LnkLabMyPhrasesAdd.Location = New System.Drawing.Point(6, 17)
        Me.LnkLabMyPhrasesAdd.Name = "LnkLabMyPhrasesAdd"
        Me.LnkLabMyPhrasesAdd.Size = New System.Drawing.Size(93, 13)
        Me.LnkLabMyPhrasesAdd.TabIndex = 12
        Me.LnkLabMyPhrasesAdd.TabStop = True
        Me.LnkLabMyPhrasesAdd.Text = "Add Word/Phrase"
        '
        'LsvExMyPhrases
        '
        Me.LsvExMyPhrases.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LsvExMyPhrases.CheckboxFromSelected = False
        Me.LsvExMyPhrases.CheckboxStyle = QuestionPro.ListViewEx.EnumCheckboxStyle.None
        Me.LsvExMyPhrases.FullRowSelect = True
        Me.LsvExMyPhrases.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
        Me.LsvExMyPhrases.HideSelection = False
        Me.LsvExMyPhrases.Initialized = False
        Me.LsvExMyPhrases.LabelWrap = False
        Me.LsvExMyPhrases.Location = New System.Drawing.Point(6, 33)
        Me.LsvExMyPhrases.MultiSelect = False
        Me.LsvExMyPhrases.Name = "LsvExMyPhrases"
        Me.LsvExMyPhrases.ReportFromContent = False
        Me.LsvExMyPhrases.Size = New System.Drawing.Size(381, 288)
        Me.LsvExMyPhrases.TabIndex = 1
        Me.LsvExMyPhrases.Text = "ListViewEx"
        Me.LsvExMyPhrases.UseCompatibleStateImageBehavior = False
        Me.LsvExMyPhrases.View = System.Windows.Forms.View.Details
        '
        'TabMyKeywords
        '
        Me.TabMyKeywords.Controls.Add(Me.LsvExMyKeywordsEntry)
        Me.TabMyKeywords.Controls.Add(Me.LsvExMyKeywordsListid)
        Me.TabMyKeywords.Location = New System.Drawing.Point(4, 22)
        Me.TabMyKeywords.Name = "TabMyKeywords"
        Me.TabMyKeywords.Padding = New System.Windows.Forms.Padding(3)
        Me.TabMyKeywords.Size = New System.Drawing.Size(393, 327)
        Me.TabMyKeywords.TabIndex = 11
        Me.TabMyKeywords.Text = "My Once & Twice Used Words"
        Me.TabMyKeywords.UseVisualStyleBackColor = True
        '
        'LsvExMyKeywordsEntry
        '
        Me.LsvExMyKeywordsEntry.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.LsvExMyKeywordsEntry.CheckBoxes = True
        Me.LsvExMyKeywordsEntry.CheckboxFromSelected = True
        Me.LsvExMyKeywordsEntry.CheckboxStyle = QuestionPro.ListViewEx.EnumCheckboxStyle.None
        Me.LsvExMyKeywordsEntry.FullRowSelect = True
        Me.LsvExMyKeywordsEntry.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.None
        Me.LsvExMyKeywordsEntry.HideSelection = False
        Me.LsvExMyKeywordsEntry.Initialized = False
        Me.LsvExMyKeywordsEntry.LabelWrap = False
        Me.LsvExMyKeywordsEntry.Location = New System.Drawing.Point(5, 59)
        Me.LsvExMyKeywordsEntry.Margin = New System.Windows.Forms.Padding(2)
        Me.LsvExMyKeywordsEntry.MultiSelect = False
        Me.LsvExMyKeywordsEntry.Name = "LsvExMyKeywordsEntry"
        Me.LsvExMyKeywordsEntry.ReportFromContent = False
        Me.LsvExMyKeywordsEntry.ShowItemToolTips = True
        Me.LsvExMyKeywordsEntry.Size = New System.Drawing.Size(383, 263)
        Me.LsvExMyKeywordsEntry.TabIndex = 10
        Me.LsvExMyKeywordsEntry.Text = "ListViewEx"
        Me.LsvExMyKeywordsEntry.UseCompatibleStateImageBehavior = False
        Me.LsvExMyKeywordsEntry.View = System.Windows.Forms.View.Details
        '
        'LsvExMyKeywordsListid
        '
        Me.LsvExMyKeywordsListid.CheckBoxes = True
        Me.LsvExMyKeywordsListid.CheckboxFromSelected = True
        Me.LsvExMyKeywordsListid.CheckboxStyle = QuestionPro.ListViewEx.EnumCheckboxStyle.Radio
        Me.LsvExMyKeywordsListid.FullRowSelect = True
        Me.LsvExMyKeywordsListid.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.None
        Me.LsvExMyKeywordsListid.HideSelection = False
        Me.LsvExMyKeywordsListid.Initialized = False
        Me.LsvExMyKeywordsListid.LabelWrap = False
        Me.LsvExMyKeywordsListid.Location = New System.Drawing.Point(5, 8)
        Me.LsvExMyKeywordsListid.Margin = New System.Windows.Forms.Padding(2)
        Me.LsvExMyKeywordsListid.MultiSelect = False
        Me.LsvExMyKeywordsListid.Name = "LsvExMyKeywordsListid"
        Me.LsvExMyKeywordsListid.ReportFromContent = False
        Me.LsvExMyKeywordsListid.Scrollable = False
        Me.LsvExMyKeywordsListid.Size = New System.Drawing.Size(194, 47)
        Me.LsvExMyKeywordsListid.TabIndex = 9
        Me.LsvExMyKeywordsListid.Text = "ListViewEx"
        Me.LsvExMyKeywordsListid.UseCompatibleStateImageBehavior = False
        Me.LsvExMyKeywordsListid.View = System.Windows.Forms.View.Details
        '
        'TabMyVerses
        '
        Me.TabMyVerses.Controls.Add(Me.GrdMyVerses)
        Me.TabMyVerses.Controls.Add(Me.LabMyVerses)
        Me.TabMyVerses.ForeColor = System.Drawing.Color.Black
        Me.TabMyVerses.Location = New System.Drawing.Point(4, 22)
        Me.TabMyVerses.Name = "TabMyVerses"
        Me.TabMyVerses.Padding = New System.Windows.Forms.Padding(3)
        Me.TabMyVerses.Size = New System.Drawing.Size(393, 327)
        Me.TabMyVerses.TabIndex = 5
        Me.TabMyVerses.Text = "My Verses"
        Me.TabMyVerses.UseVisualStyleBackColor = True
        '
        'GrdMyVerses
        '
        Me.GrdMyVerses.AllowUserToAddRows = False
        Me.GrdMyVerses.AllowUserToDeleteRows = False
        Me.GrdMyVerses.AllowUserToResizeColumns = False
        Me.GrdMyVerses.AllowUserToResizeRows = False
        Me.GrdMyVerses.BackgroundColor = System.Drawing.Color.White
        Me.GrdMyVerses.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.GrdMyVerses.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.ColumnMemory, Me.ColumnVerse, Me.ColumnMy0, Me.ColumnMy1, Me.ColumnMy2, Me.ColumnMy3})
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle1.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle1.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel, CType(0, Byte))
        DataGridViewCellStyle1.ForeColor = System.Drawing.Color.Black
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.Color.White
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.Color.Black
        DataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.GrdMyVerses.DefaultCellStyle = DataGridViewCellStyle1
        Me.GrdMyVerses.GridColor = System.Drawing.Color.White
        Me.GrdMyVerses.Location = New System.Drawing.Point(223, 10)
        Me.GrdMyVerses.Name = "GrdMyVerses"
        Me.GrdMyVerses.ReadOnly = True
        Me.GrdMyVerses.RowHeadersVisible = False
        Me.GrdMyVerses.RowTemplate.Height = 18
        Me.GrdMyVerses.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.GrdMyVerses.Size = New System.Drawing.Size(164, 311)
        Me.GrdMyVerses.TabIndex = 0
        '
        'ColumnMemory
        '
        Me.ColumnMemory.HeaderText = ""
        Me.ColumnMemory.Name = "ColumnMemory"
        Me.ColumnMemory.ReadOnly = True
        Me.ColumnMemory.Width = 16
        '
        'ColumnVerse
        '
        Me.ColumnVerse.HeaderText = ""
        Me.ColumnVerse.Name = "ColumnVerse"
        Me.ColumnVerse.ReadOnly = True
        Me.ColumnVerse.Width = 60
        '
        'ColumnMy0
        '
        Me.ColumnMy0.HeaderText = "1"
        Me.ColumnMy0.Name = "ColumnMy0"
        Me.ColumnMy0.ReadOnly = True
        Me.ColumnMy0.Width = 16
        '
        'ColumnMy1
        '
        Me.ColumnMy1.HeaderText = "2"
        Me.ColumnMy1.Name = "ColumnMy1"
        Me.ColumnMy1.ReadOnly = True
        Me.ColumnMy1.Width = 16
        '
        'ColumnMy2
        '
        Me.ColumnMy2.HeaderText = "3"
        Me.ColumnMy2.Name = "ColumnMy2"
        Me.ColumnMy2.ReadOnly = True
        Me.ColumnMy2.Width = 16
        '
        'ColumnMy3
        '
        Me.ColumnMy3.HeaderText = "4"
        Me.ColumnMy3.Name = "ColumnMy3"
        Me.ColumnMy3.ReadOnly = True
        Me.ColumnMy3.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.ColumnMy3.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic
        Me.ColumnMy3.Width = 16
        '
        'LabMyVerses
        '
        Me.LabMyVerses.ForeColor = System.Drawing.Color.Black
        Me.LabMyVerses.Location = New System.Drawing.Point(6, 10)
        Me.LabMyVerses.Name = "LabMyVerses"
        Me.LabMyVerses.Size = New System.Drawing.Size(199, 42)
        Me.LabMyVerses.TabIndex = 7
        Me.LabMyVerses.Text = "Click on a gray star to select the verse for that filter."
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
        Me.Iml16x16.Images.SetKeyName(0, "MyStuffKeywords.png")
        Me.Iml16x16.Images.SetKeyName(1, "MyStuffKeywords1.png")
        Me.Iml16x16.Images.SetKeyName(2, "MyStuffKeywords2.png")
        Me.Iml16x16.Images.SetKeyName(3, "MyStuffPhrases.png")
        Me.Iml16x16.Images.SetKeyName(4, "MyStuffVerses.png")
        '
        'PanBottom
        '
        Me.PanBottom.Controls.Add(Me.TableLayoutPanelMain)
        Me.PanBottom.Controls.Add(Me.PanBar)
        Me.PanBottom.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.PanBottom.Location = New System.Drawing.Point(0, 366)
        Me.PanBottom.Name = "PanBottom"
        Me.PanBottom.Size = New System.Drawing.Size(408, 40)
        Me.PanBottom.TabIndex = 100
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
        'FrmMyStuff
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.ClientSize = New System.Drawing.Size(408, 406)
        Me.Controls.Add(Me.PanBottom)
        Me.Controls.Add(Me.TabMain)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FrmMyStuff"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "My Stuff"
        Me.TabMain.ResumeLayout(False)
        Me.TabMyPhrases.ResumeLayout(False)
        Me.TabMyPhrases.PerformLayout()
        Me.TabMyKeywords.ResumeLayout(False)
        Me.TabMyVerses.ResumeLayout(False)
        CType(Me.GrdMyVerses, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PanBottom.ResumeLayout(False)
        Me.PanBottom.PerformLayout()
        Me.TableLayoutPanelMain.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents TabMain As TabControl
    Friend WithEvents TabMyVerses As TabPage
    Friend WithEvents GrdMyVerses As DataGridView
    Friend WithEvents ColumnMemory As DataGridViewImageColumn
    Friend WithEvents ColumnVerse As DataGridViewTextBoxColumn
    Friend WithEvents ColumnMy0 As DataGridViewImageColumn
    Friend WithEvents ColumnMy1 As DataGridViewImageColumn
    Friend WithEvents ColumnMy2 As DataGridViewImageColumn
    Friend WithEvents ColumnMy3 As DataGridViewImageColumn
    Friend WithEvents LabMyVerses As Label
    Friend WithEvents TabMyPhrases As TabPage
    Friend WithEvents DataGridViewTextBoxColumn1 As DataGridViewTextBoxColumn
    Friend WithEvents Iml16x16 As ImageList
    Friend WithEvents TabMyKeywords As TabPage
    Friend WithEvents LsvExMyKeywordsListid As ListViewEx
    Friend WithEvents LsvExMyKeywordsEntry As ListViewEx
    Friend WithEvents PanBottom As Panel
    Friend WithEvents PanBar As Panel
    Friend WithEvents TableLayoutPanelMain As TableLayoutPanel
    Friend WithEvents ButExCancel As ButtonEx
    Friend WithEvents ButExOk As ButtonEx
    Friend WithEvents LsvExMyPhrases As ListViewEx
    Friend WithEvents LnkLabMyPhrasesDelete As LinkLabel
    Friend WithEvents LnkLabMyPhrasesAdd As LinkLabel
End Class
