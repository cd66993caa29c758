<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmQuesSets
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
        Me.RadPrintPreview = New System.Windows.Forms.RadioButton()
        Me.RadPrint = New System.Windows.Forms.RadioButton()
        Me.PanBottom = New System.Windows.Forms.Panel()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.ButExOk = New QuestionPro.ButtonEx()
        Me.ButExCancel = New QuestionPro.ButtonEx()
        Me.PanBar = New System.Windows.Forms.Panel()
        Me.LsvExSet = New QuestionPro.ListViewEx()
        Me.PanBottom.SuspendLayout()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'RadPrintPreview
        '
        Me.RadPrintPreview.Checked = True
        Me.RadPrintPreview.Location = New System.Drawing.Point(12, 12)
        Me.RadPrintPreview.Name = "RadPrintPreview"
        Me.RadPrintPreview.Size = New System.Drawing.Size(40, 25)
        Me.RadPrintPreview.TabIndex = 1
        Me.RadPrintPreview.TabStop = True
        Me.RadPrintPreview.UseVisualStyleBackColor = True
        '
        'RadPrint
        '
        Me.RadPrint.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.RadPrint.Location = New System.Drawing.Point(84, 12)
        Me.RadPrint.Name = "RadPrint"
        Me.RadPrint.Size = New System.Drawing.Size(40, 25)
        Me.RadPrint.TabIndex = 2
        Me.RadPrint.UseVisualStyleBackColor = True
        '
        'PanBottom
        '
        Me.PanBottom.Controls.Add(Me.TableLayoutPanel1)
        Me.PanBottom.Controls.Add(Me.PanBar)
        Me.PanBottom.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.PanBottom.Location = New System.Drawing.Point(0, 371)
        Me.PanBottom.Name = "PanBottom"
        Me.PanBottom.Size = New System.Drawing.Size(326, 40)
        Me.PanBottom.TabIndex = 99
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanel1.AutoSize = True
        Me.TableLayoutPanel1.ColumnCount = 2
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.ButExOk, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.ButExCancel, 1, 0)
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(164, 4)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 1
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(162, 33)
        Me.TableLayoutPanel1.TabIndex = 10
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
        'LsvExSet
        '
        Me.LsvExSet.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LsvExSet.CheckBoxes = True
        Me.LsvExSet.CheckboxFromSelected = True
        Me.LsvExSet.CheckboxStyle = QuestionPro.ListViewEx.EnumCheckboxStyle.None
        Me.LsvExSet.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel, CType(0, Byte))
        Me.LsvExSet.FullRowSelect = True
        Me.LsvExSet.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.None
        Me.LsvExSet.HideSelection = False
        Me.LsvExSet.Initialized = False
        Me.LsvExSet.LabelWrap = False
        Me.LsvExSet.Location = New System.Drawing.Point(3, 40)
        Me.LsvExSet.MultiSelect = False
        Me.LsvExSet.Name = "LsvExSet"
        Me.LsvExSet.ReportEndOfPage = False
        Me.LsvExSet.ReportFromContent = False
        Me.LsvExSet.Size = New System.Drawing.Size(319, 325)
        Me.LsvExSet.TabIndex = 0
        Me.LsvExSet.Text = "ListViewEx"
        Me.LsvExSet.UseCompatibleStateImageBehavior = False
        Me.LsvExSet.View = System.Windows.Forms.View.Details
        '
        'FrmQuesSets
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.ClientSize = New System.Drawing.Size(326, 411)
        Me.Controls.Add(Me.PanBottom)
        Me.Controls.Add(Me.RadPrint)
        Me.Controls.Add(Me.RadPrintPreview)
        Me.Controls.Add(Me.LsvExSet)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FrmQuesSets"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Choose Sets..."
        Me.PanBottom.ResumeLayout(False)
        Me.PanBottom.PerformLayout()
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents LsvExSet As ListViewEx
    Friend WithEvents RadPrintPreview As RadioButton
    Friend WithEvents RadPrint As RadioButton
    Friend WithEvents PanBottom As Panel
    Friend WithEvents TableLayoutPanel1 As TableLayoutPanel
    Friend WithEvents ButExOk As ButtonEx
    Friend WithEvents ButExCancel As ButtonEx
    Friend WithEvents PanBar As Panel
End Class
