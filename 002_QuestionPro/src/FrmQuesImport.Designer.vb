<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmQuesImport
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
        Me.PanBottom = New System.Windows.Forms.Panel()
        Me.LabBasic5 = New System.Windows.Forms.Label()
        Me.TableLayoutPanel2 = New System.Windows.Forms.TableLayoutPanel()
        Me.TableLayoutPanelMain = New System.Windows.Forms.TableLayoutPanel()
        Me.PanBar = New System.Windows.Forms.Panel()
        Me.LayOptions = New System.Windows.Forms.TableLayoutPanel()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.FlwOptionsSets = New System.Windows.Forms.FlowLayoutPanel()
        Me.RadOptionsSetsNo = New System.Windows.Forms.RadioButton()
        Me.RadOptionsSetsYes = New System.Windows.Forms.RadioButton()
        Me.FlwOptionsFileExt = New System.Windows.Forms.FlowLayoutPanel()
        Me.RadOptionsFileExtQwriter = New System.Windows.Forms.RadioButton()
        Me.RadOptionsFileExtQues = New System.Windows.Forms.RadioButton()
        Me.RadOptionsFileExtQpro = New System.Windows.Forms.RadioButton()
        Me.RadOptionsFileExtQdata = New System.Windows.Forms.RadioButton()
        Me.LabErrors = New System.Windows.Forms.Label()
        Me.FlowLayoutPanel1 = New System.Windows.Forms.FlowLayoutPanel()
        Me.LabExFilename = New QuestionPro.LabelEx()
        Me.LabExErrors = New QuestionPro.LabelEx()
        Me.PicBoxHiliteQ = New QuestionPro.PictureBoxHilite()
        Me.LsvExQ = New QuestionPro.ListViewEx()
        Me.ButExImport = New QuestionPro.ButtonEx()
        Me.ButExBrowse = New QuestionPro.ButtonEx()
        Me.ButExDirections = New QuestionPro.ButtonEx()
        Me.ButExCancel = New QuestionPro.ButtonEx()
        Me.ButExOk = New QuestionPro.ButtonEx()
        Me.PanBottom.SuspendLayout()
        Me.TableLayoutPanel2.SuspendLayout()
        Me.TableLayoutPanelMain.SuspendLayout()
        Me.LayOptions.SuspendLayout()
        Me.FlwOptionsSets.SuspendLayout()
        Me.FlwOptionsFileExt.SuspendLayout()
        Me.FlowLayoutPanel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'PanBottom
        '
        Me.PanBottom.Controls.Add(Me.LabBasic5)
        Me.PanBottom.Controls.Add(Me.TableLayoutPanel2)
        Me.PanBottom.Controls.Add(Me.TableLayoutPanelMain)
        Me.PanBottom.Controls.Add(Me.PanBar)
        Me.PanBottom.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.PanBottom.Location = New System.Drawing.Point(0, 421)
        Me.PanBottom.Name = "PanBottom"
        Me.PanBottom.Size = New System.Drawing.Size(836, 40)
        Me.PanBottom.TabIndex = 23
        '
        'LabBasic5
        '
        Me.LabBasic5.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabBasic5.ForeColor = System.Drawing.Color.Red
        Me.LabBasic5.Location = New System.Drawing.Point(255, 7)
        Me.LabBasic5.Name = "LabBasic5"
        Me.LabBasic5.Size = New System.Drawing.Size(411, 30)
        Me.LabBasic5.TabIndex = 10
        Me.LabBasic5.Text = "Please do not try to import the Basic5 files. These have already been imported fo" &
    "r you and can be found in your Basic5 download. Please read the README file."
        '
        'TableLayoutPanel2
        '
        Me.TableLayoutPanel2.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanel2.AutoSize = True
        Me.TableLayoutPanel2.ColumnCount = 3
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.TableLayoutPanel2.Controls.Add(Me.ButExImport, 2, 0)
        Me.TableLayoutPanel2.Controls.Add(Me.ButExBrowse, 0, 0)
        Me.TableLayoutPanel2.Controls.Add(Me.ButExDirections, 0, 0)
        Me.TableLayoutPanel2.Location = New System.Drawing.Point(6, 4)
        Me.TableLayoutPanel2.Name = "TableLayoutPanel2"
        Me.TableLayoutPanel2.RowCount = 1
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel2.Size = New System.Drawing.Size(243, 33)
        Me.TableLayoutPanel2.TabIndex = 0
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
        Me.TableLayoutPanelMain.Location = New System.Drawing.Point(669, 4)
        Me.TableLayoutPanelMain.Name = "TableLayoutPanelMain"
        Me.TableLayoutPanelMain.RowCount = 1
        Me.TableLayoutPanelMain.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanelMain.Size = New System.Drawing.Size(162, 33)
        Me.TableLayoutPanelMain.TabIndex = 4
        '
        'PanBar
        '
        Me.PanBar.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.PanBar.Location = New System.Drawing.Point(0, 0)
        Me.PanBar.Name = "PanBar"
        Me.PanBar.Size = New System.Drawing.Size(100, 4)
        Me.PanBar.TabIndex = 9
        '
        'LayOptions
        '
        Me.LayOptions.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LayOptions.ColumnCount = 3
        Me.LayOptions.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.LayOptions.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.LayOptions.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.LayOptions.Controls.Add(Me.Label1, 0, 0)
        Me.LayOptions.Controls.Add(Me.FlwOptionsSets, 1, 0)
        Me.LayOptions.Controls.Add(Me.FlwOptionsFileExt, 2, 0)
        Me.LayOptions.Location = New System.Drawing.Point(452, 5)
        Me.LayOptions.Name = "LayOptions"
        Me.LayOptions.RowCount = 1
        Me.LayOptions.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.LayOptions.Size = New System.Drawing.Size(384, 54)
        Me.LayOptions.TabIndex = 3
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(3, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(46, 13)
        Me.Label1.TabIndex = 3
        Me.Label1.Text = "Options:"
        '
        'FlwOptionsSets
        '
        Me.FlwOptionsSets.AutoSize = True
        Me.FlwOptionsSets.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.FlwOptionsSets.Controls.Add(Me.RadOptionsSetsNo)
        Me.FlwOptionsSets.Controls.Add(Me.RadOptionsSetsYes)
        Me.FlwOptionsSets.FlowDirection = System.Windows.Forms.FlowDirection.TopDown
        Me.FlwOptionsSets.Location = New System.Drawing.Point(55, 3)
        Me.FlwOptionsSets.Name = "FlwOptionsSets"
        Me.FlwOptionsSets.Size = New System.Drawing.Size(172, 48)
        Me.FlwOptionsSets.TabIndex = 7
        '
        'RadOptionsSetsNo
        '
        Me.RadOptionsSetsNo.AutoSize = True
        Me.RadOptionsSetsNo.Checked = True
        Me.RadOptionsSetsNo.Location = New System.Drawing.Point(3, 3)
        Me.RadOptionsSetsNo.Name = "RadOptionsSetsNo"
        Me.RadOptionsSetsNo.Size = New System.Drawing.Size(164, 17)
        Me.RadOptionsSetsNo.TabIndex = 1
        Me.RadOptionsSetsNo.TabStop = True
        Me.RadOptionsSetsNo.Text = "Mark all questions as 'No Set'"
        Me.RadOptionsSetsNo.UseVisualStyleBackColor = True
        '
        'RadOptionsSetsYes
        '
        Me.RadOptionsSetsYes.AutoSize = True
        Me.RadOptionsSetsYes.Location = New System.Drawing.Point(3, 26)
        Me.RadOptionsSetsYes.Name = "RadOptionsSetsYes"
        Me.RadOptionsSetsYes.Size = New System.Drawing.Size(146, 17)
        Me.RadOptionsSetsYes.TabIndex = 2
        Me.RadOptionsSetsYes.Text = "Scan for question number"
        Me.RadOptionsSetsYes.UseVisualStyleBackColor = True
        '
        'FlwOptionsFileExt
        '
        Me.FlwOptionsFileExt.AutoSize = True
        Me.FlwOptionsFileExt.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.FlwOptionsFileExt.Controls.Add(Me.RadOptionsFileExtQwriter)
        Me.FlwOptionsFileExt.Controls.Add(Me.RadOptionsFileExtQues)
        Me.FlwOptionsFileExt.Controls.Add(Me.RadOptionsFileExtQpro)
        Me.FlwOptionsFileExt.Controls.Add(Me.RadOptionsFileExtQdata)
        Me.FlwOptionsFileExt.Location = New System.Drawing.Point(233, 3)
        Me.FlwOptionsFileExt.Name = "FlwOptionsFileExt"
        Me.FlwOptionsFileExt.Size = New System.Drawing.Size(138, 48)
        Me.FlwOptionsFileExt.TabIndex = 6
        '
        'RadOptionsFileExtQwriter
        '
        Me.RadOptionsFileExtQwriter.Checked = True
        Me.RadOptionsFileExtQwriter.Location = New System.Drawing.Point(3, 3)
        Me.RadOptionsFileExtQwriter.Name = "RadOptionsFileExtQwriter"
        Me.RadOptionsFileExtQwriter.Size = New System.Drawing.Size(62, 17)
        Me.RadOptionsFileExtQwriter.TabIndex = 4
        Me.RadOptionsFileExtQwriter.TabStop = True
        Me.RadOptionsFileExtQwriter.Text = ".qwriter"
        Me.RadOptionsFileExtQwriter.UseVisualStyleBackColor = True
        '
        'RadOptionsFileExtQues
        '
        Me.RadOptionsFileExtQues.Enabled = False
        Me.RadOptionsFileExtQues.Location = New System.Drawing.Point(71, 3)
        Me.RadOptionsFileExtQues.Name = "RadOptionsFileExtQues"
        Me.RadOptionsFileExtQues.Size = New System.Drawing.Size(62, 17)
        Me.RadOptionsFileExtQues.TabIndex = 6
        Me.RadOptionsFileExtQues.Text = ".ques"
        Me.RadOptionsFileExtQues.UseVisualStyleBackColor = True
        '
        'RadOptionsFileExtQpro
        '
        Me.RadOptionsFileExtQpro.Location = New System.Drawing.Point(3, 26)
        Me.RadOptionsFileExtQpro.Name = "RadOptionsFileExtQpro"
        Me.RadOptionsFileExtQpro.Size = New System.Drawing.Size(62, 17)
        Me.RadOptionsFileExtQpro.TabIndex = 3
        Me.RadOptionsFileExtQpro.Text = ".qpro"
        Me.RadOptionsFileExtQpro.UseVisualStyleBackColor = True
        '
        'RadOptionsFileExtQdata
        '
        Me.RadOptionsFileExtQdata.Enabled = False
        Me.RadOptionsFileExtQdata.Location = New System.Drawing.Point(71, 26)
        Me.RadOptionsFileExtQdata.Name = "RadOptionsFileExtQdata"
        Me.RadOptionsFileExtQdata.Size = New System.Drawing.Size(62, 17)
        Me.RadOptionsFileExtQdata.TabIndex = 5
        Me.RadOptionsFileExtQdata.Text = ".qdata"
        Me.RadOptionsFileExtQdata.UseVisualStyleBackColor = True
        '
        'LabErrors
        '
        Me.LabErrors.BackColor = System.Drawing.Color.Red
        Me.LabErrors.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.LabErrors.ForeColor = System.Drawing.Color.White
        Me.LabErrors.Location = New System.Drawing.Point(672, 272)
        Me.LabErrors.Name = "LabErrors"
        Me.LabErrors.Size = New System.Drawing.Size(159, 143)
        Me.LabErrors.TabIndex = 26
        Me.LabErrors.Text = "Errrors"
        Me.LabErrors.Visible = False
        '
        'FlowLayoutPanel1
        '
        Me.FlowLayoutPanel1.Controls.Add(Me.LabExFilename)
        Me.FlowLayoutPanel1.Controls.Add(Me.LabExErrors)
        Me.FlowLayoutPanel1.FlowDirection = System.Windows.Forms.FlowDirection.TopDown
        Me.FlowLayoutPanel1.Location = New System.Drawing.Point(6, 5)
        Me.FlowLayoutPanel1.Name = "FlowLayoutPanel1"
        Me.FlowLayoutPanel1.Size = New System.Drawing.Size(440, 54)
        Me.FlowLayoutPanel1.TabIndex = 27
        '
        'LabExFilename
        '
        Me.LabExFilename.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel, CType(0, Byte))
        Me.LabExFilename.LabBorderStyle = System.Windows.Forms.BorderStyle.None
        Me.LabExFilename.LabHeight = 20
        Me.LabExFilename.LabText = ""
        Me.LabExFilename.LabTitleText = "File:"
        Me.LabExFilename.LabTitleWidth = 40
        Me.LabExFilename.LabWidth = 463
        Me.LabExFilename.Location = New System.Drawing.Point(0, 0)
        Me.LabExFilename.Margin = New System.Windows.Forms.Padding(0)
        Me.LabExFilename.Name = "LabExFilename"
        Me.LabExFilename.Size = New System.Drawing.Size(440, 21)
        Me.LabExFilename.TabIndex = 1
        '
        'LabExErrors
        '
        Me.LabExErrors.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel, CType(0, Byte))
        Me.LabExErrors.ForeColor = System.Drawing.Color.Red
        Me.LabExErrors.LabBorderStyle = System.Windows.Forms.BorderStyle.None
        Me.LabExErrors.LabHeight = 20
        Me.LabExErrors.LabText = ""
        Me.LabExErrors.LabTitleText = "Errors:"
        Me.LabExErrors.LabTitleWidth = 40
        Me.LabExErrors.LabWidth = 463
        Me.LabExErrors.Location = New System.Drawing.Point(0, 21)
        Me.LabExErrors.Margin = New System.Windows.Forms.Padding(0)
        Me.LabExErrors.Name = "LabExErrors"
        Me.LabExErrors.Size = New System.Drawing.Size(440, 21)
        Me.LabExErrors.TabIndex = 2
        '
        'PicBoxHiliteQ
        '
        Me.PicBoxHiliteQ.BackColor = System.Drawing.SystemColors.Control
        Me.PicBoxHiliteQ.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel, CType(0, Byte))
        Me.PicBoxHiliteQ.Location = New System.Drawing.Point(6, 272)
        Me.PicBoxHiliteQ.Name = "PicBoxHiliteQ"
        Me.PicBoxHiliteQ.Size = New System.Drawing.Size(660, 143)
        Me.PicBoxHiliteQ.TabIndex = 25
        '
        'LsvExQ
        '
        Me.LsvExQ.CheckboxFromSelected = False
        Me.LsvExQ.CheckboxStyle = QuestionPro.ListViewEx.EnumCheckboxStyle.None
        Me.LsvExQ.FullRowSelect = True
        Me.LsvExQ.HideSelection = False
        Me.LsvExQ.Initialized = False
        Me.LsvExQ.LabelWrap = False
        Me.LsvExQ.Location = New System.Drawing.Point(6, 65)
        Me.LsvExQ.MultiSelect = False
        Me.LsvExQ.Name = "LsvExQ"
        Me.LsvExQ.ReportEndOfPage = False
        Me.LsvExQ.ReportFromContent = False
        Me.LsvExQ.Size = New System.Drawing.Size(825, 201)
        Me.LsvExQ.TabIndex = 24
        Me.LsvExQ.Text = "ListViewEx"
        Me.LsvExQ.UseCompatibleStateImageBehavior = False
        Me.LsvExQ.View = System.Windows.Forms.View.Details
        '
        'ButExImport
        '
        Me.ButExImport.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.ButExImport.Location = New System.Drawing.Point(165, 3)
        Me.ButExImport.Name = "ButExImport"
        Me.ButExImport.Size = New System.Drawing.Size(75, 27)
        Me.ButExImport.TabIndex = 1
        Me.ButExImport.Text = "Import"
        '
        'ButExBrowse
        '
        Me.ButExBrowse.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.ButExBrowse.Location = New System.Drawing.Point(84, 3)
        Me.ButExBrowse.Name = "ButExBrowse"
        Me.ButExBrowse.Size = New System.Drawing.Size(75, 27)
        Me.ButExBrowse.TabIndex = 3
        Me.ButExBrowse.Text = "Browse..."
        '
        'ButExDirections
        '
        Me.ButExDirections.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.ButExDirections.Location = New System.Drawing.Point(3, 3)
        Me.ButExDirections.Name = "ButExDirections"
        Me.ButExDirections.Size = New System.Drawing.Size(75, 27)
        Me.ButExDirections.TabIndex = 2
        Me.ButExDirections.Text = "How to..."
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
        'FrmQuesImport
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.ClientSize = New System.Drawing.Size(836, 461)
        Me.Controls.Add(Me.FlowLayoutPanel1)
        Me.Controls.Add(Me.LayOptions)
        Me.Controls.Add(Me.LabErrors)
        Me.Controls.Add(Me.PicBoxHiliteQ)
        Me.Controls.Add(Me.LsvExQ)
        Me.Controls.Add(Me.PanBottom)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FrmQuesImport"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Import"
        Me.PanBottom.ResumeLayout(False)
        Me.PanBottom.PerformLayout()
        Me.TableLayoutPanel2.ResumeLayout(False)
        Me.TableLayoutPanelMain.ResumeLayout(False)
        Me.LayOptions.ResumeLayout(False)
        Me.LayOptions.PerformLayout()
        Me.FlwOptionsSets.ResumeLayout(False)
        Me.FlwOptionsSets.PerformLayout()
        Me.FlwOptionsFileExt.ResumeLayout(False)
        Me.FlowLayoutPanel1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents PanBottom As Panel
    Friend WithEvents TableLayoutPanel2 As TableLayoutPanel
    Friend WithEvents ButExImport As ButtonEx
    Friend WithEvents TableLayoutPanelMain As TableLayoutPanel
    Friend WithEvents ButExOk As ButtonEx
    Friend WithEvents ButExCancel As ButtonEx
    Friend WithEvents PanBar As Panel
    Friend WithEvents ButExDirections As ButtonEx
    Friend WithEvents LsvExQ As ListViewEx
    Friend WithEvents PicBoxHiliteQ As PictureBoxHilite
    Friend WithEvents LabErrors As Label
    Friend WithEvents RadOptionsSetsYes As RadioButton
    Friend WithEvents RadOptionsSetsNo As RadioButton
    Friend WithEvents LayOptions As TableLayoutPanel
    Friend WithEvents ButExBrowse As ButtonEx
    Friend WithEvents Label1 As Label
    Friend WithEvents FlwOptionsFileExt As FlowLayoutPanel
    Friend WithEvents RadOptionsFileExtQwriter As RadioButton
    Friend WithEvents RadOptionsFileExtQpro As RadioButton
    Friend WithEvents FlwOptionsSets As FlowLayoutPanel
    Friend WithEvents FlowLayoutPanel1 As FlowLayoutPanel
    Friend WithEvents LabExFilename As LabelEx
    Friend WithEvents RadOptionsFileExtQdata As RadioButton
    Friend WithEvents LabBasic5 As Label
    Friend WithEvents RadOptionsFileExtQues As RadioButton
    Friend WithEvents LabExErrors As LabelEx
End Class
