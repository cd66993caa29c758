Imports System.ComponentModel

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class PictureBoxHilite
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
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
    Private components As IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.PanText = New System.Windows.Forms.Panel()
        Me.VscManual = New System.Windows.Forms.VScrollBar()
        Me.PicText = New System.Windows.Forms.PictureBox()
        Me.TtpHtag = New System.Windows.Forms.ToolTip(Me.components)
        Me.PanText.SuspendLayout()
        CType(Me.PicText, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'PanText
        '
        Me.PanText.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PanText.AutoScroll = True
        Me.PanText.BackColor = System.Drawing.Color.White
        Me.PanText.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.PanText.Controls.Add(Me.VscManual)
        Me.PanText.Controls.Add(Me.PicText)
        Me.PanText.Location = New System.Drawing.Point(0, 0)
        Me.PanText.Margin = New System.Windows.Forms.Padding(2)
        Me.PanText.Name = "PanText"
        Me.PanText.Size = New System.Drawing.Size(150, 75)
        Me.PanText.TabIndex = 1
        '
        'VscManual
        '
        Me.VscManual.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.VscManual.Location = New System.Drawing.Point(129, -2)
        Me.VscManual.Name = "VscManual"
        Me.VscManual.Size = New System.Drawing.Size(17, 73)
        Me.VscManual.TabIndex = 56
        Me.VscManual.Visible = False
        '
        'PicText
        '
        Me.PicText.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PicText.BackColor = System.Drawing.Color.White
        Me.PicText.Location = New System.Drawing.Point(3, 3)
        Me.PicText.Name = "PicText"
        Me.PicText.Size = New System.Drawing.Size(140, 33)
        Me.PicText.TabIndex = 0
        Me.PicText.TabStop = False
        '
        'PictureBoxHilite
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.Controls.Add(Me.PanText)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel, CType(0, Byte))
        Me.Name = "PictureBoxHilite"
        Me.Size = New System.Drawing.Size(150, 75)
        Me.PanText.ResumeLayout(False)
        CType(Me.PicText, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents PanText As Panel
    Friend WithEvents PicText As PictureBox
    Friend WithEvents TtpHtag As ToolTip
    Friend WithEvents VscManual As VScrollBar
End Class
