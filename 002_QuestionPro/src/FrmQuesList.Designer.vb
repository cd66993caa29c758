<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmQuesList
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
        Me.components = New System.ComponentModel.Container()
        Me.PanBottom = New System.Windows.Forms.Panel()
        Me.TableLayoutPanelClose = New System.Windows.Forms.TableLayoutPanel()
        Me.ButExClose = New QuestionPro.ButtonEx()
        Me.TableLayoutPanelMain = New System.Windows.Forms.TableLayoutPanel()
        Me.ButExOk = New QuestionPro.ButtonEx()
        Me.ButExCancel = New QuestionPro.ButtonEx()
        Me.PanBar = New System.Windows.Forms.Panel()
        Me.ButPrint = New System.Windows.Forms.Button()
        Me.FlwStatus = New System.Windows.Forms.FlowLayoutPanel()
        Me.ButStatus0 = New System.Windows.Forms.Button()
        Me.ButStatus1 = New System.Windows.Forms.Button()
        Me.ButStatus2 = New System.Windows.Forms.Button()
        Me.PicBoxHiliteQ = New QuestionPro.PictureBoxHilite()
        Me.LsvExQ = New QuestionPro.ListViewEx()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.PanBottom.SuspendLayout()
        Me.TableLayoutPanelClose.SuspendLayout()
        Me.TableLayoutPanelMain.SuspendLayout()
        Me.FlwStatus.SuspendLayout()
        Me.SuspendLayout()
        '
        'PanBottom
        '
        Me.PanBottom.Controls.Add(Me.TableLayoutPanelClose)
        Me.PanBottom.Controls.Add(Me.TableLayoutPanelMain)
        Me.PanBottom.Controls.Add(Me.PanBar)
        Me.PanBottom.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.PanBottom.Location = New System.Drawing.Point(0, 476)
        Me.PanBottom.Name = "PanBottom"
        Me.PanBottom.Size = New System.Drawing.Size(692, 40)
        Me.PanBottom.TabIndex = 22
        '
        'TableLayoutPanelClose
        '
        Me.TableLayoutPanelClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanelClose.AutoSize = True
        Me.TableLayoutPanelClose.ColumnCount = 2
        Me.TableLayoutPanelClose.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanelClose.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanelClose.Controls.Add(Me.ButExClose, 1, 0)
        Me.TableLayoutPanelClose.Location = New System.Drawing.Point(360, 4)
        Me.TableLayoutPanelClose.Name = "TableLayoutPanelClose"
        Me.TableLayoutPanelClose.RowCount = 1
        Me.TableLayoutPanelClose.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanelClose.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 29.0!))
        Me.TableLayoutPanelClose.Size = New System.Drawing.Size(162, 33)
        Me.TableLayoutPanelClose.TabIndex = 23
        Me.TableLayoutPanelClose.Visible = False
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
        'TableLayoutPanelMain
        '
        Me.TableLayoutPanelMain.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanelMain.AutoSize = True
        Me.TableLayoutPanelMain.ColumnCount = 2
        Me.TableLayoutPanelMain.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanelMain.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanelMain.Controls.Add(Me.ButExOk, 0, 0)
        Me.TableLayoutPanelMain.Controls.Add(Me.ButExCancel, 1, 0)
        Me.TableLayoutPanelMain.Location = New System.Drawing.Point(525, 4)
        Me.TableLayoutPanelMain.Name = "TableLayoutPanelMain"
        Me.TableLayoutPanelMain.RowCount = 1
        Me.TableLayoutPanelMain.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanelMain.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 29.0!))
        Me.TableLayoutPanelMain.Size = New System.Drawing.Size(162, 33)
        Me.TableLayoutPanelMain.TabIndex = 10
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
        'PanBar
        '
        Me.PanBar.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.PanBar.Location = New System.Drawing.Point(0, 0)
        Me.PanBar.Name = "PanBar"
        Me.PanBar.Size = New System.Drawing.Size(100, 4)
        Me.PanBar.TabIndex = 9
        '
        'ButPrint
        '
        Me.ButPrint.Enabled = False
        Me.ButPrint.Location = New System.Drawing.Point(662, 3)
        Me.ButPrint.Margin = New System.Windows.Forms.Padding(1)
        Me.ButPrint.Name = "ButPrint"
        Me.ButPrint.Size = New System.Drawing.Size(25, 25)
        Me.ButPrint.TabIndex = 23
        Me.ButPrint.Tag = ""
        Me.ButPrint.UseVisualStyleBackColor = True
        '
        'FlwStatus
        '
        Me.FlwStatus.Controls.Add(Me.ButStatus0)
        Me.FlwStatus.Controls.Add(Me.ButStatus1)
        Me.FlwStatus.Controls.Add(Me.ButStatus2)
        Me.FlwStatus.Location = New System.Drawing.Point(570, 1)
        Me.FlwStatus.Name = "FlwStatus"
        Me.FlwStatus.Size = New System.Drawing.Size(88, 27)
        Me.FlwStatus.TabIndex = 25
        '
        'ButStatus0
        '
        Me.ButStatus0.Location = New System.Drawing.Point(1, 1)
        Me.ButStatus0.Margin = New System.Windows.Forms.Padding(1)
        Me.ButStatus0.Name = "ButStatus0"
        Me.ButStatus0.Size = New System.Drawing.Size(25, 25)
        Me.ButStatus0.TabIndex = 0
        Me.ButStatus0.Tag = ""
        Me.ToolTip1.SetToolTip(Me.ButStatus0, "Available")
        Me.ButStatus0.UseVisualStyleBackColor = True
        '
        'ButStatus1
        '
        Me.ButStatus1.Location = New System.Drawing.Point(28, 1)
        Me.ButStatus1.Margin = New System.Windows.Forms.Padding(1)
        Me.ButStatus1.Name = "ButStatus1"
        Me.ButStatus1.Size = New System.Drawing.Size(25, 25)
        Me.ButStatus1.TabIndex = 1
        Me.ToolTip1.SetToolTip(Me.ButStatus1, "Used")
        Me.ButStatus1.UseVisualStyleBackColor = True
        '
        'ButStatus2
        '
        Me.ButStatus2.Location = New System.Drawing.Point(55, 1)
        Me.ButStatus2.Margin = New System.Windows.Forms.Padding(1)
        Me.ButStatus2.Name = "ButStatus2"
        Me.ButStatus2.Size = New System.Drawing.Size(25, 25)
        Me.ButStatus2.TabIndex = 1
        Me.ButStatus2.Tag = ""
        Me.ToolTip1.SetToolTip(Me.ButStatus2, "Hold")
        Me.ButStatus2.UseVisualStyleBackColor = True
        '
        'PicBoxHiliteQ
        '
        Me.PicBoxHiliteQ.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PicBoxHiliteQ.BackColor = System.Drawing.SystemColors.Control
        Me.PicBoxHiliteQ.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel, CType(0, Byte))
        Me.PicBoxHiliteQ.Location = New System.Drawing.Point(3, 242)
        Me.PicBoxHiliteQ.Name = "PicBoxHiliteQ"
        Me.PicBoxHiliteQ.Size = New System.Drawing.Size(684, 228)
        Me.PicBoxHiliteQ.TabIndex = 1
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
        Me.LsvExQ.Location = New System.Drawing.Point(3, 30)
        Me.LsvExQ.MultiSelect = False
        Me.LsvExQ.Name = "LsvExQ"
        Me.LsvExQ.ReportEndOfPage = False
        Me.LsvExQ.ReportFromContent = False
        Me.LsvExQ.Size = New System.Drawing.Size(684, 206)
        Me.LsvExQ.TabIndex = 0
        Me.LsvExQ.Text = "ListViewEx"
        Me.LsvExQ.UseCompatibleStateImageBehavior = False
        Me.LsvExQ.View = System.Windows.Forms.View.Details
        '
        'FrmQuesList
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.ClientSize = New System.Drawing.Size(692, 516)
        Me.Controls.Add(Me.FlwStatus)
        Me.Controls.Add(Me.ButPrint)
        Me.Controls.Add(Me.PanBottom)
        Me.Controls.Add(Me.PicBoxHiliteQ)
        Me.Controls.Add(Me.LsvExQ)
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(700, 550)
        Me.Name = "FrmQuesList"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Question List"
        Me.PanBottom.ResumeLayout(False)
        Me.PanBottom.PerformLayout()
        Me.TableLayoutPanelClose.ResumeLayout(False)
        Me.TableLayoutPanelMain.ResumeLayout(False)
        Me.FlwStatus.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents LsvExQ As ListViewEx
    Friend WithEvents PicBoxHiliteQ As PictureBoxHilite
    Friend WithEvents PanBottom As Panel
    Friend WithEvents TableLayoutPanelMain As TableLayoutPanel
    Friend WithEvents ButExOk As ButtonEx
    Friend WithEvents ButExCancel As ButtonEx
    Friend WithEvents PanBar As System.Windows.Forms.Panel
    Friend WithEvents TableLayoutPanelClose As TableLayoutPanel
    Friend WithEvents ButExClose As ButtonEx
    Friend WithEvents ButPrint As System.Windows.Forms.Button
    Friend WithEvents FlwStatus As FlowLayoutPanel
    Friend WithEvents ButStatus1 As Button
    Friend WithEvents ButStatus0 As Button
    Friend WithEvents ButStatus2 As Button
    Friend WithEvents ToolTip1 As ToolTip
End Class
