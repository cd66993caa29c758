<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Range
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Range))
        Me.Iml10x10 = New System.Windows.Forms.ImageList(Me.components)
        Me.FlwRange = New System.Windows.Forms.FlowLayoutPanel()
        Me.PanHeading = New System.Windows.Forms.Panel()
        Me.ChkXP5 = New System.Windows.Forms.CheckBox()
        Me.LabDemoMode = New System.Windows.Forms.Label()
        Me.RadExBreakdown = New QuestionPro.RadioButtonEx()
        Me.RadExBreakdownFromTo = New QuestionPro.RadioButtonEx()
        Me.RadExChapters = New QuestionPro.RadioButtonEx()
        Me.RadExCustom = New QuestionPro.RadioButtonEx()
        Me.RadExLocator = New QuestionPro.RadioButtonEx()
        Me.PanFilterBar = New System.Windows.Forms.Panel()
        Me.PanFilter = New System.Windows.Forms.Panel()
        Me.LnkLabFilter = New System.Windows.Forms.LinkLabel()
        Me.CbiFilter = New QuestionPro.ImageComboBox()
        Me.PanMyKeywordsBar = New System.Windows.Forms.Panel()
        Me.FlwRange.SuspendLayout()
        Me.PanHeading.SuspendLayout()
        Me.PanFilter.SuspendLayout()
        Me.SuspendLayout()
        '
        'Iml10x10
        '
        Me.Iml10x10.ImageStream = CType(resources.GetObject("Iml10x10.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.Iml10x10.TransparentColor = System.Drawing.Color.Fuchsia
        Me.Iml10x10.Images.SetKeyName(0, "Cancel.bmp")
        Me.Iml10x10.Images.SetKeyName(1, "Checkbox.bmp")
        Me.Iml10x10.Images.SetKeyName(2, "Clear.bmp")
        Me.Iml10x10.Images.SetKeyName(3, "DropDown.bmp")
        Me.Iml10x10.Images.SetKeyName(4, "DropUp.bmp")
        Me.Iml10x10.Images.SetKeyName(5, "Ok.bmp")
        '
        'FlwRange
        '
        Me.FlwRange.Controls.Add(Me.PanHeading)
        Me.FlwRange.Controls.Add(Me.RadExBreakdown)
        Me.FlwRange.Controls.Add(Me.RadExBreakdownFromTo)
        Me.FlwRange.Controls.Add(Me.RadExChapters)
        Me.FlwRange.Controls.Add(Me.RadExCustom)
        Me.FlwRange.Controls.Add(Me.RadExLocator)
        Me.FlwRange.Controls.Add(Me.PanFilterBar)
        Me.FlwRange.Controls.Add(Me.PanFilter)
        Me.FlwRange.Controls.Add(Me.PanMyKeywordsBar)
        Me.FlwRange.FlowDirection = System.Windows.Forms.FlowDirection.TopDown
        Me.FlwRange.Location = New System.Drawing.Point(3, 0)
        Me.FlwRange.Name = "FlwRange"
        Me.FlwRange.Size = New System.Drawing.Size(201, 160)
        Me.FlwRange.TabIndex = 3
        '
        'PanHeading
        '
        Me.PanHeading.Controls.Add(Me.ChkXP5)
        Me.PanHeading.Controls.Add(Me.LabDemoMode)
        Me.PanHeading.Location = New System.Drawing.Point(3, 0)
        Me.PanHeading.Margin = New System.Windows.Forms.Padding(3, 0, 3, 3)
        Me.PanHeading.Name = "PanHeading"
        Me.PanHeading.Size = New System.Drawing.Size(195, 19)
        Me.PanHeading.TabIndex = 8
        Me.PanHeading.Visible = False
        '
        'ChkXP5
        '
        Me.ChkXP5.AutoSize = True
        Me.ChkXP5.Location = New System.Drawing.Point(0, 3)
        Me.ChkXP5.Margin = New System.Windows.Forms.Padding(80, 3, 3, 3)
        Me.ChkXP5.Name = "ChkXP5"
        Me.ChkXP5.Size = New System.Drawing.Size(46, 17)
        Me.ChkXP5.TabIndex = 4
        Me.ChkXP5.Text = "XP5"
        Me.ChkXP5.UseVisualStyleBackColor = True
        '
        'LabDemoMode
        '
        Me.LabDemoMode.BackColor = System.Drawing.Color.Red
        Me.LabDemoMode.Dock = System.Windows.Forms.DockStyle.Fill
        Me.LabDemoMode.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel, CType(0, Byte))
        Me.LabDemoMode.ForeColor = System.Drawing.Color.White
        Me.LabDemoMode.Location = New System.Drawing.Point(0, 0)
        Me.LabDemoMode.Name = "LabDemoMode"
        Me.LabDemoMode.Size = New System.Drawing.Size(195, 19)
        Me.LabDemoMode.TabIndex = 5
        Me.LabDemoMode.Text = "NOT VALIDATED click for details"
        Me.LabDemoMode.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'RadExBreakdown
        '
        Me.RadExBreakdown.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel, CType(0, Byte))
        Me.RadExBreakdown.Location = New System.Drawing.Point(0, 22)
        Me.RadExBreakdown.Margin = New System.Windows.Forms.Padding(0)
        Me.RadExBreakdown.Name = "RadExBreakdown"
        Me.RadExBreakdown.Size = New System.Drawing.Size(208, 23)
        Me.RadExBreakdown.TabIndex = 0
        '
        'RadExBreakdownFromTo
        '
        Me.RadExBreakdownFromTo.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel, CType(0, Byte))
        Me.RadExBreakdownFromTo.Location = New System.Drawing.Point(0, 45)
        Me.RadExBreakdownFromTo.Margin = New System.Windows.Forms.Padding(0)
        Me.RadExBreakdownFromTo.Name = "RadExBreakdownFromTo"
        Me.RadExBreakdownFromTo.Size = New System.Drawing.Size(208, 23)
        Me.RadExBreakdownFromTo.TabIndex = 7
        '
        'RadExChapters
        '
        Me.RadExChapters.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel, CType(0, Byte))
        Me.RadExChapters.Location = New System.Drawing.Point(0, 68)
        Me.RadExChapters.Margin = New System.Windows.Forms.Padding(0)
        Me.RadExChapters.Name = "RadExChapters"
        Me.RadExChapters.Size = New System.Drawing.Size(208, 23)
        Me.RadExChapters.TabIndex = 1
        '
        'RadExCustom
        '
        Me.RadExCustom.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel, CType(0, Byte))
        Me.RadExCustom.Location = New System.Drawing.Point(0, 91)
        Me.RadExCustom.Margin = New System.Windows.Forms.Padding(0)
        Me.RadExCustom.Name = "RadExCustom"
        Me.RadExCustom.Size = New System.Drawing.Size(208, 23)
        Me.RadExCustom.TabIndex = 2
        '
        'RadExLocator
        '
        Me.RadExLocator.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel, CType(0, Byte))
        Me.RadExLocator.Location = New System.Drawing.Point(0, 114)
        Me.RadExLocator.Margin = New System.Windows.Forms.Padding(0)
        Me.RadExLocator.Name = "RadExLocator"
        Me.RadExLocator.Size = New System.Drawing.Size(208, 23)
        Me.RadExLocator.TabIndex = 9
        Me.RadExLocator.Visible = False
        '
        'PanFilterBar
        '
        Me.PanFilterBar.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.PanFilterBar.Location = New System.Drawing.Point(0, 140)
        Me.PanFilterBar.Margin = New System.Windows.Forms.Padding(0, 3, 0, 3)
        Me.PanFilterBar.Name = "PanFilterBar"
        Me.PanFilterBar.Size = New System.Drawing.Size(203, 4)
        Me.PanFilterBar.TabIndex = 0
        '
        'PanFilter
        '
        Me.PanFilter.Controls.Add(Me.LnkLabFilter)
        Me.PanFilter.Controls.Add(Me.CbiFilter)
        Me.PanFilter.Location = New System.Drawing.Point(208, 0)
        Me.PanFilter.Margin = New System.Windows.Forms.Padding(0)
        Me.PanFilter.Name = "PanFilter"
        Me.PanFilter.Size = New System.Drawing.Size(200, 25)
        Me.PanFilter.TabIndex = 3
        '
        'LnkLabFilter
        '
        Me.LnkLabFilter.AutoSize = True
        Me.LnkLabFilter.Location = New System.Drawing.Point(3, 4)
        Me.LnkLabFilter.Name = "LnkLabFilter"
        Me.LnkLabFilter.Size = New System.Drawing.Size(62, 13)
        Me.LnkLabFilter.TabIndex = 4
        Me.LnkLabFilter.TabStop = True
        Me.LnkLabFilter.Text = "Verse Filter:"
        '
        'CbiFilter
        '
        Me.CbiFilter.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.CbiFilter.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CbiFilter.FormattingEnabled = True
        Me.CbiFilter.ItemHeight = 15
        Me.CbiFilter.Location = New System.Drawing.Point(82, 1)
        Me.CbiFilter.Name = "CbiFilter"
        Me.CbiFilter.Size = New System.Drawing.Size(118, 21)
        Me.CbiFilter.TabIndex = 3
        '
        'PanMyKeywordsBar
        '
        Me.PanMyKeywordsBar.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.PanMyKeywordsBar.Location = New System.Drawing.Point(208, 25)
        Me.PanMyKeywordsBar.Margin = New System.Windows.Forms.Padding(0)
        Me.PanMyKeywordsBar.Name = "PanMyKeywordsBar"
        Me.PanMyKeywordsBar.Size = New System.Drawing.Size(203, 4)
        Me.PanMyKeywordsBar.TabIndex = 5
        Me.PanMyKeywordsBar.Visible = False
        '
        'Range
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.Controls.Add(Me.FlwRange)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel, CType(0, Byte))
        Me.Name = "Range"
        Me.Size = New System.Drawing.Size(204, 160)
        Me.FlwRange.ResumeLayout(False)
        Me.PanHeading.ResumeLayout(False)
        Me.PanHeading.PerformLayout()
        Me.PanFilter.ResumeLayout(False)
        Me.PanFilter.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents CbiFilter As ImageComboBox
    Friend WithEvents Iml10x10 As System.Windows.Forms.ImageList
    Friend WithEvents FlwRange As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents PanFilter As System.Windows.Forms.Panel
    Friend WithEvents RadExBreakdown As RadioButtonEx
    Friend WithEvents RadExChapters As RadioButtonEx
    Friend WithEvents RadExCustom As RadioButtonEx
    Friend WithEvents LnkLabFilter As System.Windows.Forms.LinkLabel
    Friend WithEvents PanFilterBar As System.Windows.Forms.Panel
    Friend WithEvents ChkXP5 As System.Windows.Forms.CheckBox
    Friend WithEvents PanMyKeywordsBar As System.Windows.Forms.Panel
    Friend WithEvents RadExBreakdownFromTo As RadioButtonEx
    Friend WithEvents PanHeading As System.Windows.Forms.Panel
    Friend WithEvents LabDemoMode As System.Windows.Forms.Label
    Friend WithEvents RadExLocator As RadioButtonEx

End Class
