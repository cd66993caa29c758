<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmRangePopup
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal Disposing As Boolean)
        Try
            If Disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(Disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.PanMain = New System.Windows.Forms.Panel()
        Me.ClbGroup = New System.Windows.Forms.CheckedListBox()
        Me.ButClear = New System.Windows.Forms.Button()
        Me.PanCustom = New System.Windows.Forms.Panel()
        Me.LabCustomFrom = New System.Windows.Forms.Label()
        Me.LabCustomTo = New System.Windows.Forms.Label()
        Me.CboCustomVersexHigh = New System.Windows.Forms.ComboBox()
        Me.CboCustomChapterxHigh = New System.Windows.Forms.ComboBox()
        Me.CboCustomVersexLow = New System.Windows.Forms.ComboBox()
        Me.CboCustomChapterxLow = New System.Windows.Forms.ComboBox()
        Me.ClbDetail = New System.Windows.Forms.CheckedListBox()
        Me.LsvExDetails = New QuestionPro.ListViewEx()
        Me.PanMain.SuspendLayout()
        Me.PanCustom.SuspendLayout()
        Me.SuspendLayout()
        '
        'PanMain
        '
        Me.PanMain.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or (System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right)), System.Windows.Forms.AnchorStyles)
        Me.PanMain.BackColor = System.Drawing.Color.Black
        Me.PanMain.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PanMain.Controls.Add(Me.LsvExDetails)
        Me.PanMain.Controls.Add(Me.PanCustom)
        Me.PanMain.Controls.Add(Me.ClbGroup)
        Me.PanMain.Controls.Add(Me.ButClear)
        Me.PanMain.Controls.Add(Me.ClbDetail)
        Me.PanMain.Location = New System.Drawing.Point(0, 0)
        Me.PanMain.Name = "PanMain"
        Me.PanMain.Size = New System.Drawing.Size(194, 116)
        Me.PanMain.TabIndex = 0
        '
        'ClbGroup
        '
        Me.ClbGroup.CheckOnClick = True
        Me.ClbGroup.FormattingEnabled = True
        Me.ClbGroup.Location = New System.Drawing.Point(32, 0)
        Me.ClbGroup.Name = "ClbGroup"
        Me.ClbGroup.Size = New System.Drawing.Size(130, 79)
        Me.ClbGroup.TabIndex = 3
        Me.ClbGroup.Visible = False
        '
        'ButClear
        '
        Me.ButClear.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ButClear.BackColor = System.Drawing.Color.Transparent
        Me.ButClear.ImageKey = "(none)"
        Me.ButClear.Location = New System.Drawing.Point(176, 0)
        Me.ButClear.Margin = New System.Windows.Forms.Padding(0)
        Me.ButClear.Name = "ButClear"
        Me.ButClear.Size = New System.Drawing.Size(16, 18)
        Me.ButClear.TabIndex = 2
        Me.ButClear.UseVisualStyleBackColor = False
        Me.ButClear.Visible = False
        '
        'PanCustom
        '
        Me.PanCustom.BackColor = System.Drawing.Color.White
        Me.PanCustom.Controls.Add(Me.LabCustomFrom)
        Me.PanCustom.Controls.Add(Me.LabCustomTo)
        Me.PanCustom.Controls.Add(Me.CboCustomVersexHigh)
        Me.PanCustom.Controls.Add(Me.CboCustomChapterxHigh)
        Me.PanCustom.Controls.Add(Me.CboCustomVersexLow)
        Me.PanCustom.Controls.Add(Me.CboCustomChapterxLow)
        Me.PanCustom.Location = New System.Drawing.Point(-1, 61)
        Me.PanCustom.Name = "PanCustom"
        Me.PanCustom.Size = New System.Drawing.Size(177, 54)
        Me.PanCustom.TabIndex = 1
        Me.PanCustom.Visible = False
        '
        'LabCustomFrom
        '
        Me.LabCustomFrom.AutoSize = True
        Me.LabCustomFrom.Location = New System.Drawing.Point(1, 6)
        Me.LabCustomFrom.Name = "LabCustomFrom"
        Me.LabCustomFrom.Size = New System.Drawing.Size(33, 13)
        Me.LabCustomFrom.TabIndex = 17
        Me.LabCustomFrom.Text = "From:"
        '
        'LabCustomTo
        '
        Me.LabCustomTo.AutoSize = True
        Me.LabCustomTo.Location = New System.Drawing.Point(1, 28)
        Me.LabCustomTo.Name = "LabCustomTo"
        Me.LabCustomTo.Size = New System.Drawing.Size(23, 13)
        Me.LabCustomTo.TabIndex = 16
        Me.LabCustomTo.Text = "To:"
        '
        'CboCustomVersexHigh
        '
        Me.CboCustomVersexHigh.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CboCustomVersexHigh.FormattingEnabled = True
        Me.CboCustomVersexHigh.Location = New System.Drawing.Point(127, 28)
        Me.CboCustomVersexHigh.Name = "CboCustomVersexHigh"
        Me.CboCustomVersexHigh.Size = New System.Drawing.Size(40, 21)
        Me.CboCustomVersexHigh.TabIndex = 3
        Me.CboCustomVersexHigh.Tag = ""
        '
        'CboCustomChapterxHigh
        '
        Me.CboCustomChapterxHigh.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CboCustomChapterxHigh.FormattingEnabled = True
        Me.CboCustomChapterxHigh.Location = New System.Drawing.Point(40, 28)
        Me.CboCustomChapterxHigh.Name = "CboCustomChapterxHigh"
        Me.CboCustomChapterxHigh.Size = New System.Drawing.Size(81, 21)
        Me.CboCustomChapterxHigh.TabIndex = 2
        Me.CboCustomChapterxHigh.Tag = ""
        '
        'CboCustomVersexLow
        '
        Me.CboCustomVersexLow.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CboCustomVersexLow.FormattingEnabled = True
        Me.CboCustomVersexLow.Location = New System.Drawing.Point(127, 3)
        Me.CboCustomVersexLow.Name = "CboCustomVersexLow"
        Me.CboCustomVersexLow.Size = New System.Drawing.Size(40, 21)
        Me.CboCustomVersexLow.TabIndex = 1
        Me.CboCustomVersexLow.Tag = ""
        '
        'CboCustomChapterxLow
        '
        Me.CboCustomChapterxLow.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CboCustomChapterxLow.FormattingEnabled = True
        Me.CboCustomChapterxLow.Location = New System.Drawing.Point(40, 3)
        Me.CboCustomChapterxLow.Name = "CboCustomChapterxLow"
        Me.CboCustomChapterxLow.Size = New System.Drawing.Size(81, 21)
        Me.CboCustomChapterxLow.TabIndex = 0
        Me.CboCustomChapterxLow.Tag = ""
        '
        'ClbDetail
        '
        Me.ClbDetail.CheckOnClick = True
        Me.ClbDetail.FormattingEnabled = True
        Me.ClbDetail.Location = New System.Drawing.Point(0, 0)
        Me.ClbDetail.Name = "ClbDetail"
        Me.ClbDetail.Size = New System.Drawing.Size(176, 79)
        Me.ClbDetail.TabIndex = 0
        Me.ClbDetail.Visible = False
        '
        'LsvExDetails
        '
        Me.LsvExDetails.CheckBoxes = True
        Me.LsvExDetails.CheckboxFromSelected = True
        Me.LsvExDetails.CheckboxStyle = QuestionPro.ListViewEx.EnumCheckboxStyle.Radio
        Me.LsvExDetails.FullRowSelect = True
        Me.LsvExDetails.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.None
        Me.LsvExDetails.HideSelection = False
        Me.LsvExDetails.Initialized = False
        Me.LsvExDetails.LabelWrap = False
        Me.LsvExDetails.Location = New System.Drawing.Point(-1, -1)
        Me.LsvExDetails.MultiSelect = False
        Me.LsvExDetails.Name = "LsvExDetails"
        Me.LsvExDetails.ReportEndOfPage = False
        Me.LsvExDetails.ReportFromContent = False
        Me.LsvExDetails.Size = New System.Drawing.Size(121, 97)
        Me.LsvExDetails.TabIndex = 1
        Me.LsvExDetails.Text = "ListViewEx"
        Me.LsvExDetails.UseCompatibleStateImageBehavior = False
        Me.LsvExDetails.View = System.Windows.Forms.View.Details
        Me.LsvExDetails.Visible = False
        '
        'FrmRangePopup
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.BackColor = System.Drawing.Color.Silver
        Me.ClientSize = New System.Drawing.Size(195, 116)
        Me.ControlBox = False
        Me.Controls.Add(Me.PanMain)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FrmRangePopup"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "RangeControlChapters"
        Me.PanMain.ResumeLayout(False)
        Me.PanCustom.ResumeLayout(False)
        Me.PanCustom.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents PanMain As System.Windows.Forms.Panel
    Friend WithEvents ClbDetail As System.Windows.Forms.CheckedListBox
    Friend WithEvents PanCustom As System.Windows.Forms.Panel
    Friend WithEvents LabCustomTo As System.Windows.Forms.Label
    Friend WithEvents CboCustomVersexHigh As System.Windows.Forms.ComboBox
    Friend WithEvents CboCustomChapterxHigh As System.Windows.Forms.ComboBox
    Friend WithEvents CboCustomVersexLow As System.Windows.Forms.ComboBox
    Friend WithEvents CboCustomChapterxLow As System.Windows.Forms.ComboBox
    Friend WithEvents LabCustomFrom As System.Windows.Forms.Label
    Friend WithEvents ButClear As System.Windows.Forms.Button
    Friend WithEvents ClbGroup As CheckedListBox
    Friend WithEvents LsvExDetails As ListViewEx
End Class
