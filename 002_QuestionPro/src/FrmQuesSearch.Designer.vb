<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmQuesSearch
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
        Me.ButSearch = New System.Windows.Forms.Button()
        Me.PicBoxHiliteQ = New QuestionPro.PictureBoxHilite()
        Me.LsvExQ = New QuestionPro.ListViewEx()
        Me.TxtExSearch = New QuestionPro.TextBoxEx()
        Me.LsvExFiles = New QuestionPro.ListViewEx()
        Me.SuspendLayout()
        '
        'ButSearch
        '
        Me.ButSearch.Location = New System.Drawing.Point(225, 4)
        Me.ButSearch.Name = "ButSearch"
        Me.ButSearch.Size = New System.Drawing.Size(75, 21)
        Me.ButSearch.TabIndex = 1
        Me.ButSearch.Text = "Search"
        Me.ButSearch.UseVisualStyleBackColor = True
        '
        'PicBoxHiliteQ
        '
        Me.PicBoxHiliteQ.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PicBoxHiliteQ.BackColor = System.Drawing.SystemColors.Control
        Me.PicBoxHiliteQ.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel, CType(0, Byte))
        Me.PicBoxHiliteQ.Location = New System.Drawing.Point(5, 190)
        Me.PicBoxHiliteQ.Name = "PicBoxHiliteQ"
        Me.PicBoxHiliteQ.Size = New System.Drawing.Size(855, 260)
        Me.PicBoxHiliteQ.TabIndex = 4
        '
        'LsvExQ
        '
        Me.LsvExQ.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LsvExQ.CheckboxFromSelected = False
        Me.LsvExQ.CheckboxStyle = QuestionPro.ListViewEx.EnumCheckboxStyle.None
        Me.LsvExQ.FullRowSelect = True
        Me.LsvExQ.HideSelection = False
        Me.LsvExQ.Initialized = False
        Me.LsvExQ.LabelWrap = False
        Me.LsvExQ.Location = New System.Drawing.Point(306, 31)
        Me.LsvExQ.MultiSelect = False
        Me.LsvExQ.Name = "LsvExQ"
        Me.LsvExQ.ReportEndOfPage = False
        Me.LsvExQ.ReportFromContent = False
        Me.LsvExQ.Size = New System.Drawing.Size(554, 153)
        Me.LsvExQ.TabIndex = 3
        Me.LsvExQ.Text = "ListViewEx"
        Me.LsvExQ.UseCompatibleStateImageBehavior = False
        Me.LsvExQ.View = System.Windows.Forms.View.Details
        '
        'TxtExSearch
        '
        Me.TxtExSearch.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel, CType(0, Byte))
        Me.TxtExSearch.LabBorderStyle = System.Windows.Forms.BorderStyle.None
        Me.TxtExSearch.LabHeight = 20
        Me.TxtExSearch.LabText = "Search for:"
        Me.TxtExSearch.LabTextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.TxtExSearch.LabWidth = 60
        Me.TxtExSearch.Location = New System.Drawing.Point(5, 4)
        Me.TxtExSearch.Name = "TxtExSearch"
        Me.TxtExSearch.Size = New System.Drawing.Size(214, 21)
        Me.TxtExSearch.TabIndex = 0
        Me.TxtExSearch.TxtFilter = QuestionPro.TextBoxEx.EnumTextBoxExFilter.None
        Me.TxtExSearch.TxtFilterCase = QuestionPro.TextBoxEx.EnumTextBoxExCase.Upper
        Me.TxtExSearch.TxtForecolor = System.Drawing.SystemColors.WindowText
        Me.TxtExSearch.TxtHeight = 20
        Me.TxtExSearch.TxtMaxLength = 32767
        Me.TxtExSearch.TxtMultiline = False
        Me.TxtExSearch.TxtScrollbars = System.Windows.Forms.ScrollBars.None
        Me.TxtExSearch.TxtText = ""
        Me.TxtExSearch.TxtWidth = 153
        '
        'LsvExFiles
        '
        Me.LsvExFiles.CheckboxFromSelected = False
        Me.LsvExFiles.CheckboxStyle = QuestionPro.ListViewEx.EnumCheckboxStyle.None
        Me.LsvExFiles.FullRowSelect = True
        Me.LsvExFiles.HideSelection = False
        Me.LsvExFiles.Initialized = False
        Me.LsvExFiles.LabelWrap = False
        Me.LsvExFiles.Location = New System.Drawing.Point(5, 31)
        Me.LsvExFiles.MultiSelect = False
        Me.LsvExFiles.Name = "LsvExFiles"
        Me.LsvExFiles.ReportEndOfPage = False
        Me.LsvExFiles.ReportFromContent = False
        Me.LsvExFiles.Size = New System.Drawing.Size(295, 153)
        Me.LsvExFiles.TabIndex = 2
        Me.LsvExFiles.Text = "ListViewEx"
        Me.LsvExFiles.UseCompatibleStateImageBehavior = False
        Me.LsvExFiles.View = System.Windows.Forms.View.Details
        '
        'FrmQuesSearch
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(866, 455)
        Me.Controls.Add(Me.PicBoxHiliteQ)
        Me.Controls.Add(Me.LsvExQ)
        Me.Controls.Add(Me.TxtExSearch)
        Me.Controls.Add(Me.LsvExFiles)
        Me.Controls.Add(Me.ButSearch)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FrmQuesSearch"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "FrmQuesSearch"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents ButSearch As System.Windows.Forms.Button
    Friend WithEvents LsvExFiles As QuestionPro.ListViewEx
    Friend WithEvents TxtExSearch As QuestionPro.TextBoxEx
    Friend WithEvents LsvExQ As QuestionPro.ListViewEx
    Friend WithEvents PicBoxHiliteQ As QuestionPro.PictureBoxHilite
End Class
