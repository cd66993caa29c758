<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmQuiz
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
        Me.components = New System.ComponentModel.Container()
        Me.PicBulb = New System.Windows.Forms.PictureBox()
        Me.ProPercent = New System.Windows.Forms.ProgressBar()
        Me.ChkAnswer = New System.Windows.Forms.CheckBox()
        Me.ButWrong = New System.Windows.Forms.Button()
        Me.ButRight = New System.Windows.Forms.Button()
        Me.ButShow = New System.Windows.Forms.Button()
        Me.LsvRef = New System.Windows.Forms.ListView()
        Me.LsvStats = New System.Windows.Forms.ListView()
        Me.TmrTimer = New System.Windows.Forms.Timer(Me.components)
        Me.LabBar = New System.Windows.Forms.Label()
        Me.ChkKeyword = New System.Windows.Forms.CheckBox()
        Me.PicBoxHiliteQ = New QuestionPro.PictureBoxHilite()
        Me.LsvExQ = New QuestionPro.ListViewEx()
        CType(Me.PicBulb, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'PicBulb
        '
        Me.PicBulb.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PicBulb.Location = New System.Drawing.Point(781, 33)
        Me.PicBulb.Name = "PicBulb"
        Me.PicBulb.Size = New System.Drawing.Size(38, 36)
        Me.PicBulb.TabIndex = 24
        Me.PicBulb.TabStop = False
        '
        'ProPercent
        '
        Me.ProPercent.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ProPercent.Location = New System.Drawing.Point(119, 46)
        Me.ProPercent.Name = "ProPercent"
        Me.ProPercent.Size = New System.Drawing.Size(485, 23)
        Me.ProPercent.TabIndex = 23
        '
        'ChkAnswer
        '
        Me.ChkAnswer.AutoSize = True
        Me.ChkAnswer.Checked = True
        Me.ChkAnswer.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ChkAnswer.Location = New System.Drawing.Point(124, 12)
        Me.ChkAnswer.Name = "ChkAnswer"
        Me.ChkAnswer.Size = New System.Drawing.Size(91, 17)
        Me.ChkAnswer.TabIndex = 4
        Me.ChkAnswer.Text = "Show Answer"
        Me.ChkAnswer.UseVisualStyleBackColor = True
        '
        'ButWrong
        '
        Me.ButWrong.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ButWrong.Location = New System.Drawing.Point(722, 19)
        Me.ButWrong.Name = "ButWrong"
        Me.ButWrong.Size = New System.Drawing.Size(50, 50)
        Me.ButWrong.TabIndex = 3
        Me.ButWrong.UseVisualStyleBackColor = True
        '
        'ButRight
        '
        Me.ButRight.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ButRight.Location = New System.Drawing.Point(666, 19)
        Me.ButRight.Name = "ButRight"
        Me.ButRight.Size = New System.Drawing.Size(50, 50)
        Me.ButRight.TabIndex = 2
        Me.ButRight.UseVisualStyleBackColor = True
        '
        'ButShow
        '
        Me.ButShow.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ButShow.Location = New System.Drawing.Point(610, 19)
        Me.ButShow.Name = "ButShow"
        Me.ButShow.Size = New System.Drawing.Size(50, 50)
        Me.ButShow.TabIndex = 1
        Me.ButShow.UseVisualStyleBackColor = True
        '
        'LsvRef
        '
        Me.LsvRef.FullRowSelect = True
        Me.LsvRef.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
        Me.LsvRef.HideSelection = False
        Me.LsvRef.LabelWrap = False
        Me.LsvRef.Location = New System.Drawing.Point(427, 3)
        Me.LsvRef.MultiSelect = False
        Me.LsvRef.Name = "LsvRef"
        Me.LsvRef.Size = New System.Drawing.Size(116, 116)
        Me.LsvRef.TabIndex = 16
        Me.LsvRef.UseCompatibleStateImageBehavior = False
        Me.LsvRef.View = System.Windows.Forms.View.Details
        Me.LsvRef.Visible = False
        '
        'LsvStats
        '
        Me.LsvStats.FullRowSelect = True
        Me.LsvStats.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.None
        Me.LsvStats.HideSelection = False
        Me.LsvStats.Location = New System.Drawing.Point(3, 3)
        Me.LsvStats.MultiSelect = False
        Me.LsvStats.Name = "LsvStats"
        Me.LsvStats.Scrollable = False
        Me.LsvStats.Size = New System.Drawing.Size(110, 66)
        Me.LsvStats.TabIndex = 0
        Me.LsvStats.TabStop = False
        Me.LsvStats.UseCompatibleStateImageBehavior = False
        Me.LsvStats.View = System.Windows.Forms.View.Details
        '
        'TmrTimer
        '
        Me.TmrTimer.Interval = 30000
        '
        'LabBar
        '
        Me.LabBar.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LabBar.BackColor = System.Drawing.Color.Black
        Me.LabBar.Location = New System.Drawing.Point(3, 72)
        Me.LabBar.Name = "LabBar"
        Me.LabBar.Size = New System.Drawing.Size(816, 13)
        Me.LabBar.TabIndex = 26
        '
        'ChkKeyword
        '
        Me.ChkKeyword.AutoSize = True
        Me.ChkKeyword.Checked = True
        Me.ChkKeyword.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ChkKeyword.Location = New System.Drawing.Point(236, 12)
        Me.ChkKeyword.Name = "ChkKeyword"
        Me.ChkKeyword.Size = New System.Drawing.Size(94, 17)
        Me.ChkKeyword.TabIndex = 5
        Me.ChkKeyword.Text = "Mark Keyword"
        Me.ChkKeyword.UseVisualStyleBackColor = True
        '
        'PicBoxHiliteQ
        '
        Me.PicBoxHiliteQ.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.PicBoxHiliteQ.BackColor = System.Drawing.SystemColors.Control
        Me.PicBoxHiliteQ.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel, CType(0, Byte))
        Me.PicBoxHiliteQ.Location = New System.Drawing.Point(184, 88)
        Me.PicBoxHiliteQ.Name = "PicBoxHiliteQ"
        Me.PicBoxHiliteQ.Size = New System.Drawing.Size(635, 423)
        Me.PicBoxHiliteQ.TabIndex = 1
        '
        'LsvExQ
        '
        Me.LsvExQ.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.LsvExQ.CheckboxFromSelected = False
        Me.LsvExQ.CheckboxStyle = QuestionPro.ListViewEx.EnumCheckboxStyle.None
        Me.LsvExQ.FullRowSelect = True
        Me.LsvExQ.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.None
        Me.LsvExQ.HideSelection = False
        Me.LsvExQ.Initialized = False
        Me.LsvExQ.LabelWrap = False
        Me.LsvExQ.Location = New System.Drawing.Point(3, 88)
        Me.LsvExQ.MultiSelect = False
        Me.LsvExQ.Name = "LsvExQ"
        Me.LsvExQ.ReportEndOfPage = False
        Me.LsvExQ.ReportFromContent = False
        Me.LsvExQ.Size = New System.Drawing.Size(175, 423)
        Me.LsvExQ.TabIndex = 0
        Me.LsvExQ.Text = "ListViewEx"
        Me.LsvExQ.UseCompatibleStateImageBehavior = False
        Me.LsvExQ.View = System.Windows.Forms.View.Details
        '
        'FrmQuiz
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.ClientSize = New System.Drawing.Size(822, 516)
        Me.Controls.Add(Me.PicBoxHiliteQ)
        Me.Controls.Add(Me.LsvRef)
        Me.Controls.Add(Me.ChkKeyword)
        Me.Controls.Add(Me.LabBar)
        Me.Controls.Add(Me.LsvExQ)
        Me.Controls.Add(Me.PicBulb)
        Me.Controls.Add(Me.ProPercent)
        Me.Controls.Add(Me.ChkAnswer)
        Me.Controls.Add(Me.ButWrong)
        Me.Controls.Add(Me.ButRight)
        Me.Controls.Add(Me.ButShow)
        Me.Controls.Add(Me.LsvStats)
        Me.KeyPreview = True
        Me.MinimizeBox = False
        Me.Name = "FrmQuiz"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Quiz"
        CType(Me.PicBulb, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents PicBulb As PictureBox
    Friend WithEvents ProPercent As ProgressBar
    Friend WithEvents ChkAnswer As CheckBox
    Friend WithEvents ButWrong As Button
    Friend WithEvents ButRight As Button
    Friend WithEvents ButShow As Button
    Friend WithEvents LsvRef As ListView
    Friend WithEvents LsvStats As ListView
    Friend WithEvents TmrTimer As Timer
    Friend WithEvents LsvExQ As ListViewEx
    Friend WithEvents LabBar As Label
    Friend WithEvents ChkKeyword As CheckBox
    Friend WithEvents PicBoxHiliteQ As PictureBoxHilite
End Class
