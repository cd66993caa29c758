<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmQuizJeopardy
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmQuizJeopardy))
        Me.PanCatboard = New System.Windows.Forms.Panel()
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip()
        Me.HowToToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CboExSet = New QuestionPro.ComboBoxEx()
        Me.MenuStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'PanCatboard
        '
        Me.PanCatboard.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.PanCatboard.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.PanCatboard.Location = New System.Drawing.Point(0, 54)
        Me.PanCatboard.Name = "PanCatboard"
        Me.PanCatboard.Size = New System.Drawing.Size(1165, 494)
        Me.PanCatboard.TabIndex = 0
        '
        'MenuStrip1
        '
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.HowToToolStripMenuItem})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Size = New System.Drawing.Size(1165, 24)
        Me.MenuStrip1.TabIndex = 3
        Me.MenuStrip1.Text = "MenuStrip1"
        '
        'HowToToolStripMenuItem
        '
        Me.HowToToolStripMenuItem.Name = "HowToToolStripMenuItem"
        Me.HowToToolStripMenuItem.Size = New System.Drawing.Size(58, 20)
        Me.HowToToolStripMenuItem.Text = "How to"
        '
        'CboExSet
        '
        Me.CboExSet.CboText = ""
        Me.CboExSet.CboWidth = 56
        Me.CboExSet.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel, CType(0, Byte))
        Me.CboExSet.LabBorderStyle = System.Windows.Forms.BorderStyle.None
        Me.CboExSet.LabText = "Round:"
        Me.CboExSet.LabWidth = 50
        Me.CboExSet.Location = New System.Drawing.Point(11, 27)
        Me.CboExSet.Name = "CboExSet"
        Me.CboExSet.Size = New System.Drawing.Size(107, 21)
        Me.CboExSet.TabIndex = 22
        '
        'FrmQuizJeopardy
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.ClientSize = New System.Drawing.Size(1165, 515)
        Me.Controls.Add(Me.CboExSet)
        Me.Controls.Add(Me.PanCatboard)
        Me.Controls.Add(Me.MenuStrip1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MainMenuStrip = Me.MenuStrip1
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FrmQuizJeopardy"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Quiz"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents PanCatboard As Panel
    Friend WithEvents MenuStrip1 As MenuStrip
    Friend WithEvents HowToToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents CboExSet As QuestionPro.ComboBoxEx
End Class
