<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmSyncFiles
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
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
      Me.PanBottom = New System.Windows.Forms.Panel()
      Me.TableLayoutPanelMain = New System.Windows.Forms.TableLayoutPanel()
      Me.ButExClose = New QuestionPro.ButtonEx()
      Me.PanBar = New System.Windows.Forms.Panel()
      Me.LabInstructions = New System.Windows.Forms.Label()
      Me.ButExDelete = New QuestionPro.ButtonEx()
      Me.LsvExFiles = New QuestionPro.ListViewEx()
      Me.LabEndOfSeason = New System.Windows.Forms.Label()
      Me.PanBottom.SuspendLayout()
      Me.TableLayoutPanelMain.SuspendLayout()
      Me.SuspendLayout()
      '
      'PanBottom
      '
      Me.PanBottom.Controls.Add(Me.TableLayoutPanelMain)
      Me.PanBottom.Controls.Add(Me.PanBar)
      Me.PanBottom.Dock = System.Windows.Forms.DockStyle.Bottom
      Me.PanBottom.Location = New System.Drawing.Point(0, 410)
      Me.PanBottom.Name = "PanBottom"
      Me.PanBottom.Size = New System.Drawing.Size(800, 40)
      Me.PanBottom.TabIndex = 101
      '
      'TableLayoutPanelMain
      '
      Me.TableLayoutPanelMain.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
      Me.TableLayoutPanelMain.AutoSize = True
      Me.TableLayoutPanelMain.ColumnCount = 2
      Me.TableLayoutPanelMain.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
      Me.TableLayoutPanelMain.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
      Me.TableLayoutPanelMain.Controls.Add(Me.ButExClose, 1, 0)
      Me.TableLayoutPanelMain.Location = New System.Drawing.Point(635, 4)
      Me.TableLayoutPanelMain.Name = "TableLayoutPanelMain"
      Me.TableLayoutPanelMain.RowCount = 1
      Me.TableLayoutPanelMain.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
      Me.TableLayoutPanelMain.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 33.0!))
      Me.TableLayoutPanelMain.Size = New System.Drawing.Size(162, 33)
      Me.TableLayoutPanelMain.TabIndex = 0
      '
      'ButExClose
      '
      Me.ButExClose.Anchor = System.Windows.Forms.AnchorStyles.None
      Me.ButExClose.DialogResult = System.Windows.Forms.DialogResult.Cancel
      Me.ButExClose.Location = New System.Drawing.Point(84, 3)
      Me.ButExClose.Name = "ButExClose"
      Me.ButExClose.Size = New System.Drawing.Size(75, 27)
      Me.ButExClose.TabIndex = 2
      Me.ButExClose.Text = "Close"
      '
      'PanBar
      '
      Me.PanBar.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
      Me.PanBar.Location = New System.Drawing.Point(0, 0)
      Me.PanBar.Name = "PanBar"
      Me.PanBar.Size = New System.Drawing.Size(100, 4)
      Me.PanBar.TabIndex = 9
      '
      'LabInstructions
      '
      Me.LabInstructions.Location = New System.Drawing.Point(12, 9)
      Me.LabInstructions.Name = "LabInstructions"
      Me.LabInstructions.Size = New System.Drawing.Size(614, 19)
      Me.LabInstructions.TabIndex = 102
      Me.LabInstructions.Text = "Here are the files you have synced. To add a file, generate questions and select " & Global.Microsoft.VisualBasic.ChrW(34) & "Export to Device" & Global.Microsoft.VisualBasic.ChrW(34) & " as the output option."
      '
      'ButExDelete
      '
      Me.ButExDelete.Anchor = System.Windows.Forms.AnchorStyles.None
      Me.ButExDelete.Location = New System.Drawing.Point(713, 17)
      Me.ButExDelete.Name = "ButExDelete"
      Me.ButExDelete.Size = New System.Drawing.Size(75, 27)
      Me.ButExDelete.TabIndex = 2
      Me.ButExDelete.Text = "Delete"
      '
      'LsvExFiles
      '
      Me.LsvExFiles.CheckBoxes = True
      Me.LsvExFiles.CheckboxFromSelected = True
      Me.LsvExFiles.CheckboxStyle = QuestionPro.ListViewEx.EnumCheckboxStyle.None
      Me.LsvExFiles.FullRowSelect = True
      Me.LsvExFiles.HideSelection = False
      Me.LsvExFiles.ImageLists = Nothing
      Me.LsvExFiles.Initialized = False
      Me.LsvExFiles.LabelWrap = False
      Me.LsvExFiles.Location = New System.Drawing.Point(12, 50)
      Me.LsvExFiles.MultiSelect = False
      Me.LsvExFiles.Name = "LsvExFiles"
      Me.LsvExFiles.ReportEndOfPage = False
      Me.LsvExFiles.ReportFromContent = False
      Me.LsvExFiles.Size = New System.Drawing.Size(776, 354)
      Me.LsvExFiles.TabIndex = 3
      Me.LsvExFiles.Text = "ListViewEx"
      Me.LsvExFiles.UseCompatibleStateImageBehavior = False
      Me.LsvExFiles.View = System.Windows.Forms.View.Details
      '
      'LabEndOfSeason
      '
      Me.LabEndOfSeason.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
      Me.LabEndOfSeason.ForeColor = System.Drawing.Color.Red
      Me.LabEndOfSeason.Location = New System.Drawing.Point(12, 28)
      Me.LabEndOfSeason.Name = "LabEndOfSeason"
      Me.LabEndOfSeason.Size = New System.Drawing.Size(614, 19)
      Me.LabEndOfSeason.TabIndex = 103
      Me.LabEndOfSeason.Text = "All files are deleted from the server at the end of the season!"
      '
      'FrmSyncFiles
      '
      Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
      Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
      Me.ClientSize = New System.Drawing.Size(800, 450)
      Me.Controls.Add(Me.LabEndOfSeason)
      Me.Controls.Add(Me.LabInstructions)
      Me.Controls.Add(Me.ButExDelete)
      Me.Controls.Add(Me.PanBottom)
      Me.Controls.Add(Me.LsvExFiles)
      Me.Name = "FrmSyncFiles"
      Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
      Me.Text = "FrmSyncedFiles"
      Me.PanBottom.ResumeLayout(False)
      Me.PanBottom.PerformLayout()
      Me.TableLayoutPanelMain.ResumeLayout(False)
      Me.ResumeLayout(False)

   End Sub
   Friend WithEvents LsvExFiles As QuestionPro.ListViewEx
   Friend WithEvents PanBottom As Panel
   Friend WithEvents TableLayoutPanelMain As TableLayoutPanel
   Friend WithEvents ButExClose As ButtonEx
   Friend WithEvents PanBar As Panel
   Friend WithEvents ButExDelete As ButtonEx
   Friend WithEvents LabInstructions As Label
   Friend WithEvents LabEndOfSeason As Label
End Class
