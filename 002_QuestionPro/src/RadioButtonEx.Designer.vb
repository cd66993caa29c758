<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class RadioButtonEx
    Inherits System.Windows.Forms.UserControl

    'UserControl esegue l'override del metodo Dispose per pulire l'elenco dei componenti.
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

    'Richiesto da Progettazione Windows Form
    Private components As System.ComponentModel.IContainer

    'NOTA: la procedura che segue è richiesta da Progettazione Windows Form
    'Può essere modificata in Progettazione Windows Form.  
    'Non modificarla nell'editor del codice.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.Lab = New System.Windows.Forms.Label()
        Me.But = New System.Windows.Forms.Button()
        Me.Rad = New System.Windows.Forms.RadioButton()
        Me.SuspendLayout()
        '
        'Lab
        '
        Me.Lab.AutoEllipsis = True
        Me.Lab.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Lab.Enabled = False
        Me.Lab.Location = New System.Drawing.Point(83, 1)
        Me.Lab.Name = "Lab"
        Me.Lab.Size = New System.Drawing.Size(100, 21)
        Me.Lab.TabIndex = 1
        Me.Lab.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'But
        '
        Me.But.Enabled = False
        Me.But.Location = New System.Drawing.Point(180, 0)
        Me.But.Name = "But"
        Me.But.Size = New System.Drawing.Size(21, 23)
        Me.But.TabIndex = 2
        Me.But.UseVisualStyleBackColor = True
        '
        'Rad
        '
        Me.Rad.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Rad.Location = New System.Drawing.Point(0, 3)
        Me.Rad.Name = "Rad"
        Me.Rad.Size = New System.Drawing.Size(80, 17)
        Me.Rad.TabIndex = 0
        Me.Rad.TabStop = True
        Me.Rad.Tag = ""
        Me.Rad.UseVisualStyleBackColor = True
        '
        'RadioButtonEx
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.Controls.Add(Me.Lab)
        Me.Controls.Add(Me.But)
        Me.Controls.Add(Me.Rad)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel, CType(0, Byte))
        Me.Name = "RadioButtonEx"
        Me.Size = New System.Drawing.Size(202, 23)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Lab As System.Windows.Forms.Label
    Friend WithEvents But As System.Windows.Forms.Button
    Friend WithEvents Rad As System.Windows.Forms.RadioButton

End Class
