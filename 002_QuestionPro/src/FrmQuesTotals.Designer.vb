<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmQuesTotals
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
        Me.PanBottom = New System.Windows.Forms.Panel()
        Me.ButExClose = New QuestionPro.ButtonEx()
        Me.PanBar = New System.Windows.Forms.Panel()
        Me.LsvExTotals = New QuestionPro.ListViewEx()
        Me.PanBottom.SuspendLayout()
        Me.SuspendLayout()
        '
        'PanBottom
        '
        Me.PanBottom.Controls.Add(Me.ButExClose)
        Me.PanBottom.Controls.Add(Me.PanBar)
        Me.PanBottom.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.PanBottom.Location = New System.Drawing.Point(0, 301)
        Me.PanBottom.Name = "PanBottom"
        Me.PanBottom.Size = New System.Drawing.Size(360, 40)
        Me.PanBottom.TabIndex = 99
        '
        'ButExClose
        '
        Me.ButExClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ButExClose.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.ButExClose.Location = New System.Drawing.Point(279, 8)
        Me.ButExClose.Name = "ButExClose"
        Me.ButExClose.Size = New System.Drawing.Size(75, 27)
        Me.ButExClose.TabIndex = 0
        Me.ButExClose.Text = "&Close"
        '
        'PanBar
        '
        Me.PanBar.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.PanBar.Location = New System.Drawing.Point(0, 0)
        Me.PanBar.Name = "PanBar"
        Me.PanBar.Size = New System.Drawing.Size(100, 4)
        Me.PanBar.TabIndex = 9
        '
        'LsvExTotals
        '
        Me.LsvExTotals.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LsvExTotals.CheckboxFromSelected = False
        Me.LsvExTotals.CheckboxStyle = QuestionPro.ListViewEx.EnumCheckboxStyle.None
        Me.LsvExTotals.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel, CType(0, Byte))
        Me.LsvExTotals.FullRowSelect = True
        Me.LsvExTotals.GridLines = True
        Me.LsvExTotals.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
        Me.LsvExTotals.HideSelection = False
        Me.LsvExTotals.Initialized = False
        Me.LsvExTotals.LabelWrap = False
        Me.LsvExTotals.Location = New System.Drawing.Point(3, 3)
        Me.LsvExTotals.MultiSelect = False
        Me.LsvExTotals.Name = "LsvExTotals"
        Me.LsvExTotals.ReportEndOfPage = False
        Me.LsvExTotals.ReportFromContent = False
        Me.LsvExTotals.Size = New System.Drawing.Size(354, 295)
        Me.LsvExTotals.TabIndex = 1
        Me.LsvExTotals.UseCompatibleStateImageBehavior = False
        Me.LsvExTotals.View = System.Windows.Forms.View.Details
        '
        'FrmQuesTotals
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.ClientSize = New System.Drawing.Size(360, 341)
        Me.Controls.Add(Me.PanBottom)
        Me.Controls.Add(Me.LsvExTotals)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FrmQuesTotals"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Question Totals"
        Me.PanBottom.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents LsvExTotals As ListViewEx
    Friend WithEvents PanBottom As Panel
    Friend WithEvents ButExClose As ButtonEx
    Friend WithEvents PanBar As Panel
End Class
