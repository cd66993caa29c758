<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmText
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
    Me.ButExCopy = New QuestionPro.ButtonEx()
    Me.TextViewer1 = New QuestionPro.TextViewer()
    Me.SuspendLayout()
    '
    'ButExCopy
    '
    Me.ButExCopy.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.ButExCopy.Location = New System.Drawing.Point(276, 3)
    Me.ButExCopy.Name = "ButExCopy"
    Me.ButExCopy.Size = New System.Drawing.Size(48, 23)
    Me.ButExCopy.TabIndex = 1
    Me.ButExCopy.Text = "Copy"
    Me.ButExCopy.UseVisualStyleBackColor = True
    '
    'TextViewer1
    '
    Me.TextViewer1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.TextViewer1.BackColor = System.Drawing.Color.Transparent
    Me.TextViewer1.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel, CType(0, Byte))
    Me.TextViewer1.Fontsize = 0!
    Me.TextViewer1.HideChapter = False
    Me.TextViewer1.HideSection = False
    Me.TextViewer1.Location = New System.Drawing.Point(0, 3)
    Me.TextViewer1.Mode = QuestionPro.TextViewer.EnumTextViewerMode.Verse
    Me.TextViewer1.Name = "TextViewer1"
    Me.TextViewer1.RefxDisplayed = 0
    Me.TextViewer1.ShowBible = False
    Me.TextViewer1.Size = New System.Drawing.Size(324, 160)
    Me.TextViewer1.TabIndex = 0
    '
    'FrmText
    '
    Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
    Me.ClientSize = New System.Drawing.Size(327, 164)
    Me.Controls.Add(Me.ButExCopy)
    Me.Controls.Add(Me.TextViewer1)
    Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
    Me.KeyPreview = True
    Me.MaximizeBox = False
    Me.MinimizeBox = False
    Me.Name = "FrmText"
    Me.ShowInTaskbar = False
    Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
    Me.ResumeLayout(False)

  End Sub
  Friend WithEvents TextViewer1 As TextViewer
  Friend WithEvents ButExCopy As ButtonEx
End Class
