<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class TextViewer
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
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
        Me.ButMove1 = New System.Windows.Forms.Button()
        Me.ButMove0 = New System.Windows.Forms.Button()
        Me.HscText = New System.Windows.Forms.HScrollBar()
        Me.TtpHtag = New System.Windows.Forms.ToolTip(Me.components)
        Me.LabRef = New System.Windows.Forms.Label()
        Me.LabSection = New System.Windows.Forms.Label()
        Me.CboSection = New System.Windows.Forms.ComboBox()
        Me.LabListidNone = New System.Windows.Forms.Label()
        Me.TableLayoutPanelText = New System.Windows.Forms.TableLayoutPanel()
        Me.FlowLayoutPanelControls = New System.Windows.Forms.FlowLayoutPanel()
        Me.RtxExText = New QuestionPro.RichTextBoxEx()
        Me.CboChapter = New System.Windows.Forms.ComboBox()
        Me.LsvExIndex = New QuestionPro.ListViewEx()
        Me.LabRefx = New System.Windows.Forms.Label()
        Me.TableLayoutPanelText.SuspendLayout()
        Me.FlowLayoutPanelControls.SuspendLayout()
        Me.SuspendLayout()
        '
        'ButMove1
        '
        Me.ButMove1.Location = New System.Drawing.Point(62, 2)
        Me.ButMove1.Margin = New System.Windows.Forms.Padding(0, 2, 0, 0)
        Me.ButMove1.Name = "ButMove1"
        Me.ButMove1.Size = New System.Drawing.Size(20, 23)
        Me.ButMove1.TabIndex = 3
        Me.ButMove1.UseVisualStyleBackColor = True
        '
        'ButMove0
        '
        Me.ButMove0.Location = New System.Drawing.Point(0, 2)
        Me.ButMove0.Margin = New System.Windows.Forms.Padding(0, 2, 0, 0)
        Me.ButMove0.Name = "ButMove0"
        Me.ButMove0.Size = New System.Drawing.Size(20, 23)
        Me.ButMove0.TabIndex = 2
        Me.ButMove0.UseVisualStyleBackColor = True
        '
        'HscText
        '
        Me.HscText.Location = New System.Drawing.Point(-5, 109)
        Me.HscText.Name = "HscText"
        Me.HscText.Size = New System.Drawing.Size(78, 17)
        Me.HscText.TabIndex = 38
        Me.HscText.Visible = False
        '
        'LabRef
        '
        Me.LabRef.AutoSize = True
        Me.LabRef.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Pixel, CType(0, Byte))
        Me.LabRef.Location = New System.Drawing.Point(23, 4)
        Me.LabRef.Margin = New System.Windows.Forms.Padding(3, 4, 3, 0)
        Me.LabRef.Name = "LabRef"
        Me.LabRef.Padding = New System.Windows.Forms.Padding(0, 4, 0, 4)
        Me.LabRef.Size = New System.Drawing.Size(15, 21)
        Me.LabRef.TabIndex = 40
        Me.LabRef.Text = "X"
        Me.LabRef.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'LabSection
        '
        Me.LabSection.AutoSize = True
        Me.LabSection.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel, CType(0, Byte))
        Me.LabSection.Location = New System.Drawing.Point(312, 4)
        Me.LabSection.Margin = New System.Windows.Forms.Padding(3, 4, 3, 0)
        Me.LabSection.Name = "LabSection"
        Me.LabSection.Padding = New System.Windows.Forms.Padding(0, 4, 0, 4)
        Me.LabSection.Size = New System.Drawing.Size(26, 21)
        Me.LabSection.TabIndex = 41
        Me.LabSection.Text = "Sec"
        Me.LabSection.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.LabSection.Visible = False
        '
        'CboSection
        '
        Me.CboSection.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CboSection.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel, CType(0, Byte))
        Me.CboSection.FormattingEnabled = True
        Me.CboSection.Location = New System.Drawing.Point(87, 3)
        Me.CboSection.Margin = New System.Windows.Forms.Padding(5, 3, 3, 3)
        Me.CboSection.Name = "CboSection"
        Me.CboSection.Size = New System.Drawing.Size(219, 21)
        Me.CboSection.TabIndex = 4
        '
        'LabListidNone
        '
        Me.LabListidNone.BackColor = System.Drawing.Color.White
        Me.LabListidNone.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Pixel, CType(0, Byte))
        Me.LabListidNone.Location = New System.Drawing.Point(3, 63)
        Me.LabListidNone.Name = "LabListidNone"
        Me.LabListidNone.Size = New System.Drawing.Size(70, 23)
        Me.LabListidNone.TabIndex = 42
        Me.LabListidNone.Text = "NONE FOUND"
        Me.LabListidNone.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.LabListidNone.Visible = False
        '
        'TableLayoutPanelText
        '
        Me.TableLayoutPanelText.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanelText.ColumnCount = 1
        Me.TableLayoutPanelText.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanelText.Controls.Add(Me.FlowLayoutPanelControls, 0, 0)
        Me.TableLayoutPanelText.Controls.Add(Me.RtxExText, 0, 1)
        Me.TableLayoutPanelText.Location = New System.Drawing.Point(76, 0)
        Me.TableLayoutPanelText.Margin = New System.Windows.Forms.Padding(0)
        Me.TableLayoutPanelText.Name = "TableLayoutPanelText"
        Me.TableLayoutPanelText.RowCount = 2
        Me.TableLayoutPanelText.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 26.0!))
        Me.TableLayoutPanelText.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 16.0!))
        Me.TableLayoutPanelText.Size = New System.Drawing.Size(402, 138)
        Me.TableLayoutPanelText.TabIndex = 43
        '
        'FlowLayoutPanelControls
        '
        Me.FlowLayoutPanelControls.Controls.Add(Me.ButMove0)
        Me.FlowLayoutPanelControls.Controls.Add(Me.LabRef)
        Me.FlowLayoutPanelControls.Controls.Add(Me.LabRefx)
        Me.FlowLayoutPanelControls.Controls.Add(Me.ButMove1)
        Me.FlowLayoutPanelControls.Controls.Add(Me.CboSection)
        Me.FlowLayoutPanelControls.Controls.Add(Me.LabSection)
        Me.FlowLayoutPanelControls.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FlowLayoutPanelControls.Location = New System.Drawing.Point(0, 0)
        Me.FlowLayoutPanelControls.Margin = New System.Windows.Forms.Padding(0)
        Me.FlowLayoutPanelControls.Name = "FlowLayoutPanelControls"
        Me.FlowLayoutPanelControls.Size = New System.Drawing.Size(402, 26)
        Me.FlowLayoutPanelControls.TabIndex = 44
        '
        'RtxExText
        '
        Me.RtxExText.AcceptsTab = True
        Me.RtxExText.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.RtxExText.BackColor = System.Drawing.Color.White
        Me.RtxExText.HideSelection = False
        Me.RtxExText.Location = New System.Drawing.Point(0, 26)
        Me.RtxExText.Margin = New System.Windows.Forms.Padding(0)
        Me.RtxExText.Name = "RtxExText"
        Me.RtxExText.ReadOnly = True
        Me.RtxExText.ScrollBars = System.Windows.Forms.RichTextBoxScrollBars.ForcedVertical
        Me.RtxExText.Size = New System.Drawing.Size(402, 112)
        Me.RtxExText.TabIndex = 5
        Me.RtxExText.Text = ""
        '
        'CboChapter
        '
        Me.CboChapter.DropDownHeight = 400
        Me.CboChapter.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CboChapter.FormattingEnabled = True
        Me.CboChapter.IntegralHeight = False
        Me.CboChapter.Location = New System.Drawing.Point(3, 2)
        Me.CboChapter.Margin = New System.Windows.Forms.Padding(3, 3, 0, 0)
        Me.CboChapter.Name = "CboChapter"
        Me.CboChapter.Size = New System.Drawing.Size(70, 21)
        Me.CboChapter.TabIndex = 44
        '
        'LsvExIndex
        '
        Me.LsvExIndex.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.LsvExIndex.CheckboxFromSelected = False
        Me.LsvExIndex.CheckboxStyle = QuestionPro.ListViewEx.EnumCheckboxStyle.None
        Me.LsvExIndex.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel, CType(0, Byte))
        Me.LsvExIndex.FullRowSelect = True
        Me.LsvExIndex.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.None
        Me.LsvExIndex.HideSelection = False
        Me.LsvExIndex.Initialized = False
        Me.LsvExIndex.LabelWrap = False
        Me.LsvExIndex.Location = New System.Drawing.Point(3, 27)
        Me.LsvExIndex.Margin = New System.Windows.Forms.Padding(3, 0, 0, 0)
        Me.LsvExIndex.MultiSelect = False
        Me.LsvExIndex.Name = "LsvExIndex"
        Me.LsvExIndex.ReportEndOfPage = False
        Me.LsvExIndex.ReportFromContent = False
        Me.LsvExIndex.Size = New System.Drawing.Size(70, 111)
        Me.LsvExIndex.TabIndex = 1
        Me.LsvExIndex.Text = "ListViewEx"
        Me.LsvExIndex.UseCompatibleStateImageBehavior = False
        Me.LsvExIndex.View = System.Windows.Forms.View.Details
        '
        'LabRefx
        '
        Me.LabRefx.AutoSize = True
        Me.LabRefx.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Pixel, CType(0, Byte))
        Me.LabRefx.Location = New System.Drawing.Point(44, 4)
        Me.LabRefx.Margin = New System.Windows.Forms.Padding(3, 4, 3, 0)
        Me.LabRefx.Name = "LabRefx"
        Me.LabRefx.Padding = New System.Windows.Forms.Padding(0, 4, 0, 4)
        Me.LabRefx.Size = New System.Drawing.Size(15, 21)
        Me.LabRefx.TabIndex = 42
        Me.LabRefx.Text = "X"
        Me.LabRefx.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'TextViewer
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.Controls.Add(Me.CboChapter)
        Me.Controls.Add(Me.HscText)
        Me.Controls.Add(Me.TableLayoutPanelText)
        Me.Controls.Add(Me.LabListidNone)
        Me.Controls.Add(Me.LsvExIndex)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel, CType(0, Byte))
        Me.Name = "TextViewer"
        Me.Size = New System.Drawing.Size(478, 138)
        Me.TableLayoutPanelText.ResumeLayout(False)
        Me.FlowLayoutPanelControls.ResumeLayout(False)
        Me.FlowLayoutPanelControls.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents ButMove1 As Button
    Friend WithEvents ButMove0 As Button
    Friend WithEvents RtxExText As RichTextBoxEx
    Friend WithEvents HscText As HScrollBar
    Friend WithEvents TtpHtag As ToolTip
    Friend WithEvents CboSection As ComboBox
    Friend WithEvents LsvExIndex As ListViewEx
    Friend WithEvents LabRef As Label
    Friend WithEvents LabSection As Label
    Friend WithEvents LabListidNone As Label
    Friend WithEvents TableLayoutPanelText As TableLayoutPanel
    Friend WithEvents FlowLayoutPanelControls As FlowLayoutPanel
    Friend WithEvents CboChapter As ComboBox
    Friend WithEvents LabRefx As Label
End Class
