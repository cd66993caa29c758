<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class Announcements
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
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.GbxAnnouncements = New System.Windows.Forms.GroupBox()
        Me.WebBroAnnouncement = New System.Windows.Forms.WebBrowser()
        Me.GbxAnnouncements.SuspendLayout()
        Me.SuspendLayout()
        '
        'GbxAnnouncements
        '
        Me.GbxAnnouncements.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GbxAnnouncements.Controls.Add(Me.WebBroAnnouncement)
        Me.GbxAnnouncements.Location = New System.Drawing.Point(3, 3)
        Me.GbxAnnouncements.Name = "GbxAnnouncements"
        Me.GbxAnnouncements.Size = New System.Drawing.Size(455, 161)
        Me.GbxAnnouncements.TabIndex = 22
        Me.GbxAnnouncements.TabStop = False
        '
        'WebBroAnnouncement
        '
        Me.WebBroAnnouncement.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.WebBroAnnouncement.IsWebBrowserContextMenuEnabled = False
        Me.WebBroAnnouncement.Location = New System.Drawing.Point(6, 11)
        Me.WebBroAnnouncement.MinimumSize = New System.Drawing.Size(20, 20)
        Me.WebBroAnnouncement.Name = "WebBroAnnouncement"
        Me.WebBroAnnouncement.Size = New System.Drawing.Size(443, 144)
        Me.WebBroAnnouncement.TabIndex = 21
        Me.WebBroAnnouncement.WebBrowserShortcutsEnabled = False
        '
        'Announcements
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoSize = True
        Me.Controls.Add(Me.GbxAnnouncements)
        Me.Name = "Announcements"
        Me.Size = New System.Drawing.Size(460, 167)
        Me.GbxAnnouncements.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents GbxAnnouncements As GroupBox
    Friend WithEvents WebBroAnnouncement As WebBrowser
End Class
