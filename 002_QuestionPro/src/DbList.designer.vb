<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DbList
    Inherits UserControl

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
        Me.LabPath = New System.Windows.Forms.Label()
        Me.LsvExDb = New QuestionPro.ListViewEx()
        Me.ButDelete = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'LabPath
        '
        Me.LabPath.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LabPath.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.LabPath.Location = New System.Drawing.Point(0, 0)
        Me.LabPath.Margin = New System.Windows.Forms.Padding(1)
        Me.LabPath.Name = "LabPath"
        Me.LabPath.Size = New System.Drawing.Size(122, 20)
        Me.LabPath.TabIndex = 18
        Me.LabPath.Text = "Path"
        Me.LabPath.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'LsvExDb
        '
        Me.LsvExDb.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LsvExDb.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.LsvExDb.CheckBoxes = True
        Me.LsvExDb.CheckboxFromSelected = True
        Me.LsvExDb.CheckboxStyle = QuestionPro.ListViewEx.EnumCheckboxStyle.None
        Me.LsvExDb.FullRowSelect = True
        Me.LsvExDb.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
        Me.LsvExDb.HideSelection = False
        Me.LsvExDb.Initialized = False
        Me.LsvExDb.LabelWrap = False
        Me.LsvExDb.Location = New System.Drawing.Point(1, 23)
        Me.LsvExDb.Margin = New System.Windows.Forms.Padding(1)
        Me.LsvExDb.MultiSelect = False
        Me.LsvExDb.Name = "LsvExDb"
        Me.LsvExDb.ReportEndOfPage = False
        Me.LsvExDb.ReportFromContent = False
        Me.LsvExDb.Size = New System.Drawing.Size(143, 115)
        Me.LsvExDb.TabIndex = 17
        Me.LsvExDb.Text = "ListViewEx"
        Me.LsvExDb.UseCompatibleStateImageBehavior = False
        Me.LsvExDb.View = System.Windows.Forms.View.Details
        '
        'ButDelete
        '
        Me.ButDelete.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ButDelete.BackColor = System.Drawing.Color.Transparent
        Me.ButDelete.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Pixel, CType(0, Byte))
        Me.ButDelete.ImageKey = "(none)"
        Me.ButDelete.Location = New System.Drawing.Point(123, 1)
        Me.ButDelete.Margin = New System.Windows.Forms.Padding(0)
        Me.ButDelete.Name = "ButDelete"
        Me.ButDelete.Size = New System.Drawing.Size(16, 18)
        Me.ButDelete.TabIndex = 20
        Me.ButDelete.Text = "X"
        Me.ButDelete.UseVisualStyleBackColor = False
        '
        'DbList
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Controls.Add(Me.ButDelete)
        Me.Controls.Add(Me.LabPath)
        Me.Controls.Add(Me.LsvExDb)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel, CType(0, Byte))
        Me.Name = "DbList"
        Me.Size = New System.Drawing.Size(144, 139)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents LabPath As System.Windows.Forms.Label
    Public WithEvents LsvExDb As ListViewEx
    Friend WithEvents ButDelete As System.Windows.Forms.Button

End Class
