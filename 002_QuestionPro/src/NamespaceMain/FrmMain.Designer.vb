Namespace NamespaceMain
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmMain
    Inherits DevComponents.DotNetBar.Metro.MetroAppForm

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer = Nothing

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmMain))
        Me.styleManager1 = New DevComponents.DotNetBar.StyleManager(Me.components)
        Me.metroShell1 = New DevComponents.DotNetBar.Metro.MetroShell()
        Me.metroAppButton1 = New DevComponents.DotNetBar.Metro.MetroAppButton()
        Me.ButtonItemFileValidation = New DevComponents.DotNetBar.ButtonItem()
        Me.ButtonItemFileImport = New DevComponents.DotNetBar.ButtonItem()
        Me.ButtonItemFileOptions = New DevComponents.DotNetBar.ButtonItem()
        Me.ButtonItemFileExit = New DevComponents.DotNetBar.ButtonItem()
        Me.ButtonItemDownload = New DevComponents.DotNetBar.ButtonItem()
        Me.ButtonItemQuesSelect = New DevComponents.DotNetBar.ButtonItem()
        Me.ButtonItemQuesSets = New DevComponents.DotNetBar.ButtonItem()
        Me.ButtonItemQuesList = New DevComponents.DotNetBar.ButtonItem()
        Me.ButtonItemQuesTotals = New DevComponents.DotNetBar.ButtonItem()
        Me.ButtonItemQuesSearch = New DevComponents.DotNetBar.ButtonItem()
        Me.ButtonItemQuesReset = New DevComponents.DotNetBar.ButtonItem()
        Me.ButtonItemSyncFiles = New DevComponents.DotNetBar.ButtonItem()
        Me.ButtonItemHelp = New DevComponents.DotNetBar.ButtonItem()
        Me.ButtonItemHelpContents = New DevComponents.DotNetBar.ButtonItem()
        Me.ButtonItemHelpSupport = New DevComponents.DotNetBar.ButtonItem()
        Me.ButtonItemInfoAbout = New DevComponents.DotNetBar.ButtonItem()
        Me.ButtonItemInfoResources = New DevComponents.DotNetBar.ButtonItem()
        Me.labelItem1 = New DevComponents.DotNetBar.LabelItem()
        Me.PanMain = New System.Windows.Forms.Panel()
        Me.LnkSegsReset = New System.Windows.Forms.LinkLabel()
        Me.LnkSegsList = New System.Windows.Forms.LinkLabel()
        Me.LnkAutoboReset = New System.Windows.Forms.LinkLabel()
        Me.LnkAutoboList = New System.Windows.Forms.LinkLabel()
        Me.LnkBasic5 = New System.Windows.Forms.LinkLabel()
        Me.ButDriver = New System.Windows.Forms.Button()
        Me.LnkApp = New System.Windows.Forms.LinkLabel()
        Me.PanelNotice = New System.Windows.Forms.Panel()
        Me.LabNotice = New System.Windows.Forms.Label()
        Me.itemPanel1 = New DevComponents.DotNetBar.ItemPanel()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.DbList1 = New QuestionPro.DbList()
        Me.PanAnnouncements = New System.Windows.Forms.Panel()
        Me.Announcements1 = New QuestionPro.Announcements()
        Me.FlowPanAbout = New System.Windows.Forms.FlowLayoutPanel()
        Me.PicAbout = New System.Windows.Forms.PictureBox()
        Me.PanAbout = New System.Windows.Forms.Panel()
        Me.LabAbout = New System.Windows.Forms.Label()
        Me.LnkWeb = New System.Windows.Forms.LinkLabel()
        Me.LnkAbout = New System.Windows.Forms.LinkLabel()
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip()
        Me.ToolStripSplitButton1 = New System.Windows.Forms.ToolStripSplitButton()
        Me.ToolStripStatusLabelMessage = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ToolStripProgressBar1 = New System.Windows.Forms.ToolStripProgressBar()
        Me.ToolStripStatusLabelProgress = New System.Windows.Forms.ToolStripStatusLabel()
        Me.PanMain.SuspendLayout()
        Me.PanelNotice.SuspendLayout()
        Me.itemPanel1.SuspendLayout()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.PanAnnouncements.SuspendLayout()
        Me.FlowPanAbout.SuspendLayout()
        CType(Me.PicAbout, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PanAbout.SuspendLayout()
        Me.StatusStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'styleManager1
        '
        Me.styleManager1.ManagerColorTint = System.Drawing.Color.White
        Me.styleManager1.ManagerStyle = DevComponents.DotNetBar.eStyle.Metro
        Me.styleManager1.MetroColorParameters = New DevComponents.DotNetBar.Metro.ColorTables.MetroColorGeneratorParameters(System.Drawing.Color.White, System.Drawing.Color.SteelBlue)
        '
        'metroShell1
        '
        Me.metroShell1.BackColor = System.Drawing.Color.White
        '
        '
        '
        Me.metroShell1.BackgroundStyle.Class = ""
        Me.metroShell1.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.metroShell1.CaptionVisible = True
        Me.metroShell1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.metroShell1.ForeColor = System.Drawing.Color.Black
        Me.metroShell1.HelpButtonText = Nothing
        Me.metroShell1.HelpButtonVisible = False
        Me.metroShell1.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.metroAppButton1, Me.ButtonItemDownload, Me.ButtonItemQuesSelect, Me.ButtonItemQuesSets, Me.ButtonItemQuesList, Me.ButtonItemQuesTotals, Me.ButtonItemQuesSearch, Me.ButtonItemQuesReset, Me.ButtonItemSyncFiles, Me.ButtonItemHelp})
        Me.metroShell1.KeyTipsFont = New System.Drawing.Font("Tahoma", 7.0!)
        Me.metroShell1.Location = New System.Drawing.Point(0, 1)
        Me.metroShell1.Name = "metroShell1"
        Me.metroShell1.SettingsButtonVisible = False
        Me.metroShell1.Size = New System.Drawing.Size(737, 398)
        '
        '
        '
        Me.metroShell1.SystemText.MaximizeRibbonText = "&Maximize the Ribbon"
        Me.metroShell1.SystemText.MinimizeRibbonText = "Mi&nimize the Ribbon"
        Me.metroShell1.SystemText.QatAddItemText = "&Add to Quick Access Toolbar"
        Me.metroShell1.SystemText.QatCustomizeMenuLabel = "<b>Customize Quick Access Toolbar</b>"
        Me.metroShell1.SystemText.QatCustomizeText = "&Customize Quick Access Toolbar..."
        Me.metroShell1.SystemText.QatDialogAddButton = "&Add >>"
        Me.metroShell1.SystemText.QatDialogCancelButton = "Cancel"
        Me.metroShell1.SystemText.QatDialogCaption = "Customize Quick Access Toolbar"
        Me.metroShell1.SystemText.QatDialogCategoriesLabel = "&Choose commands from:"
        Me.metroShell1.SystemText.QatDialogOkButton = "OK"
        Me.metroShell1.SystemText.QatDialogPlacementCheckbox = "&Place Quick Access Toolbar below the Ribbon"
        Me.metroShell1.SystemText.QatDialogRemoveButton = "&Remove"
        Me.metroShell1.SystemText.QatPlaceAboveRibbonText = "&Place Quick Access Toolbar above the Ribbon"
        Me.metroShell1.SystemText.QatPlaceBelowRibbonText = "&Place Quick Access Toolbar below the Ribbon"
        Me.metroShell1.SystemText.QatRemoveItemText = "&Remove from Quick Access Toolbar"
        Me.metroShell1.TabIndex = 2
        Me.metroShell1.TabStripFont = New System.Drawing.Font("Segoe UI", 13.5!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Pixel, CType(0, Byte))
        Me.metroShell1.Text = "metroShell1"
        '
        'metroAppButton1
        '
        Me.metroAppButton1.AutoExpandOnClick = True
        Me.metroAppButton1.CanCustomize = False
        Me.metroAppButton1.ImageFixedSize = New System.Drawing.Size(16, 16)
        Me.metroAppButton1.ImagePaddingHorizontal = 0
        Me.metroAppButton1.ImagePaddingVertical = 0
        Me.metroAppButton1.Name = "metroAppButton1"
        Me.metroAppButton1.ShowSubItems = False
        Me.metroAppButton1.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.ButtonItemFileValidation, Me.ButtonItemFileImport, Me.ButtonItemFileOptions, Me.ButtonItemFileExit})
        Me.metroAppButton1.Text = "&File"
        '
        'ButtonItemFileValidation
        '
        Me.ButtonItemFileValidation.Image = My.Resources.User_16
        Me.ButtonItemFileValidation.Name = "ButtonItemFileValidation"
        Me.ButtonItemFileValidation.Text = "Validation..."
        '
        'ButtonItemFileImport
        '
        Me.ButtonItemFileImport.Image = CType(resources.GetObject("ButtonItemFileImport.Image"), System.Drawing.Image)
        Me.ButtonItemFileImport.Name = "ButtonItemFileImport"
        Me.ButtonItemFileImport.Text = "Import Questions..."
        '
        'ButtonItemFileOptions
        '
        Me.ButtonItemFileOptions.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.ButtonItemFileOptions.ColorTable = DevComponents.DotNetBar.eButtonColor.Flat
        Me.ButtonItemFileOptions.Image = CType(resources.GetObject("ButtonItemFileOptions.Image"), System.Drawing.Image)
        Me.ButtonItemFileOptions.ImagePaddingHorizontal = 18
        Me.ButtonItemFileOptions.ImagePaddingVertical = 10
        Me.ButtonItemFileOptions.KeyTips = "T"
        Me.ButtonItemFileOptions.Name = "ButtonItemFileOptions"
        Me.ButtonItemFileOptions.Stretch = True
        Me.ButtonItemFileOptions.Text = "&Options"
        '
        'ButtonItemFileExit
        '
        Me.ButtonItemFileExit.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.ButtonItemFileExit.ColorTable = DevComponents.DotNetBar.eButtonColor.Flat
        Me.ButtonItemFileExit.Image = CType(resources.GetObject("ButtonItemFileExit.Image"), System.Drawing.Image)
        Me.ButtonItemFileExit.ImagePaddingHorizontal = 18
        Me.ButtonItemFileExit.ImagePaddingVertical = 10
        Me.ButtonItemFileExit.KeyTips = "X"
        Me.ButtonItemFileExit.Name = "ButtonItemFileExit"
        Me.ButtonItemFileExit.Stretch = True
        Me.ButtonItemFileExit.Text = "E&xit"
        '
        'ButtonItemDownload
        '
        Me.ButtonItemDownload.Image = CType(resources.GetObject("ButtonItemDownload.Image"), System.Drawing.Image)
        Me.ButtonItemDownload.Name = "ButtonItemDownload"
        Me.ButtonItemDownload.Tooltip = "Download Questions"
        '
        'ButtonItemQuesSelect
        '
        Me.ButtonItemQuesSelect.Image = CType(resources.GetObject("ButtonItemQuesSelect.Image"), System.Drawing.Image)
        Me.ButtonItemQuesSelect.Name = "ButtonItemQuesSelect"
        Me.ButtonItemQuesSelect.Text = "Select..."
        Me.ButtonItemQuesSelect.Tooltip = "Select Questions"
        '
        'ButtonItemQuesSets
        '
        Me.ButtonItemQuesSets.Image = CType(resources.GetObject("ButtonItemQuesSets.Image"), System.Drawing.Image)
        Me.ButtonItemQuesSets.Name = "ButtonItemQuesSets"
        Me.ButtonItemQuesSets.Text = "Sets..."
        Me.ButtonItemQuesSets.Tooltip = "Open a set"
        '
        'ButtonItemQuesList
        '
        Me.ButtonItemQuesList.Image = CType(resources.GetObject("ButtonItemQuesList.Image"), System.Drawing.Image)
        Me.ButtonItemQuesList.Name = "ButtonItemQuesList"
        Me.ButtonItemQuesList.Text = "List..."
        Me.ButtonItemQuesList.Tooltip = "List Questions"
        '
        'ButtonItemQuesTotals
        '
        Me.ButtonItemQuesTotals.Image = CType(resources.GetObject("ButtonItemQuesTotals.Image"), System.Drawing.Image)
        Me.ButtonItemQuesTotals.Name = "ButtonItemQuesTotals"
        Me.ButtonItemQuesTotals.Text = "Totals..."
        Me.ButtonItemQuesTotals.Tooltip = "Question Totals"
        '
        'ButtonItemQuesSearch
        '
        Me.ButtonItemQuesSearch.Image = CType(resources.GetObject("ButtonItemQuesSearch.Image"), System.Drawing.Image)
        Me.ButtonItemQuesSearch.Name = "ButtonItemQuesSearch"
        Me.ButtonItemQuesSearch.Text = "Search"
        Me.ButtonItemQuesSearch.Tooltip = "Search for Questions"
        '
        'ButtonItemQuesReset
        '
        Me.ButtonItemQuesReset.Image = CType(resources.GetObject("ButtonItemQuesReset.Image"), System.Drawing.Image)
        Me.ButtonItemQuesReset.Name = "ButtonItemQuesReset"
        Me.ButtonItemQuesReset.Text = "Reset"
        Me.ButtonItemQuesReset.Tooltip = "Reset"
        '
        'ButtonItemSyncFiles
        '
        Me.ButtonItemSyncFiles.Image = My.Resources.Device_32
        Me.ButtonItemSyncFiles.Name = "ButtonItemSyncFiles"
        Me.ButtonItemSyncFiles.Text = "Synced Files"
        Me.ButtonItemSyncFiles.Tooltip = "Synced Files"
        '
        'ButtonItemHelp
        '
        Me.ButtonItemHelp.Image = CType(resources.GetObject("ButtonItemHelp.Image"), System.Drawing.Image)
        Me.ButtonItemHelp.ImagePaddingHorizontal = 4
        Me.ButtonItemHelp.ImagePosition = DevComponents.DotNetBar.eImagePosition.Right
        Me.ButtonItemHelp.Name = "ButtonItemHelp"
        Me.ButtonItemHelp.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.ButtonItemHelpContents, Me.ButtonItemHelpSupport, Me.ButtonItemInfoAbout, Me.ButtonItemInfoResources})
        Me.ButtonItemHelp.Text = "&Help"
        '
        'ButtonItemHelpContents
        '
        Me.ButtonItemHelpContents.Image = CType(resources.GetObject("ButtonItemHelpContents.Image"), System.Drawing.Image)
        Me.ButtonItemHelpContents.Name = "ButtonItemHelpContents"
        Me.ButtonItemHelpContents.Text = "&Help Contents"
        Me.ButtonItemHelpContents.Visible = False
        '
        'ButtonItemHelpSupport
        '
        Me.ButtonItemHelpSupport.Image = CType(resources.GetObject("ButtonItemHelpSupport.Image"), System.Drawing.Image)
        Me.ButtonItemHelpSupport.Name = "ButtonItemHelpSupport"
        Me.ButtonItemHelpSupport.Text = "&Support Center"
        '
        'ButtonItemInfoAbout
        '
        Me.ButtonItemInfoAbout.Image = CType(resources.GetObject("ButtonItemInfoAbout.Image"), System.Drawing.Image)
        Me.ButtonItemInfoAbout.Name = "ButtonItemInfoAbout"
        Me.ButtonItemInfoAbout.Text = "&About..."
        '
        'ButtonItemInfoResources
        '
        Me.ButtonItemInfoResources.Image = CType(resources.GetObject("ButtonItemInfoResources.Image"), System.Drawing.Image)
        Me.ButtonItemInfoResources.Name = "ButtonItemInfoResources"
        Me.ButtonItemInfoResources.Text = "More &Resources"
        '
        'labelItem1
        '
        Me.labelItem1.Name = "labelItem1"
        Me.labelItem1.Text = "READY"
        '
        'PanMain
        '
        Me.PanMain.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PanMain.BackColor = System.Drawing.Color.Transparent
        Me.PanMain.Controls.Add(Me.LnkSegsReset)
        Me.PanMain.Controls.Add(Me.LnkSegsList)
        Me.PanMain.Controls.Add(Me.LnkAutoboReset)
        Me.PanMain.Controls.Add(Me.LnkAutoboList)
        Me.PanMain.Controls.Add(Me.LnkBasic5)
        Me.PanMain.Controls.Add(Me.ButDriver)
        Me.PanMain.Controls.Add(Me.LnkApp)
        Me.PanMain.Controls.Add(Me.PanelNotice)
        Me.PanMain.Controls.Add(Me.itemPanel1)
        Me.PanMain.Controls.Add(Me.FlowPanAbout)
        Me.PanMain.ForeColor = System.Drawing.Color.Black
        Me.PanMain.Location = New System.Drawing.Point(0, 65)
        Me.PanMain.Name = "PanMain"
        Me.PanMain.Size = New System.Drawing.Size(737, 309)
        Me.PanMain.TabIndex = 1
        '
        'LnkSegsReset
        '
        Me.LnkSegsReset.AutoSize = True
        Me.LnkSegsReset.ForeColor = System.Drawing.Color.Black
        Me.LnkSegsReset.Location = New System.Drawing.Point(76, 81)
        Me.LnkSegsReset.Margin = New System.Windows.Forms.Padding(3, 3, 0, 0)
        Me.LnkSegsReset.Name = "LnkSegsReset"
        Me.LnkSegsReset.Size = New System.Drawing.Size(62, 13)
        Me.LnkSegsReset.TabIndex = 42
        Me.LnkSegsReset.TabStop = True
        Me.LnkSegsReset.Text = "Reset Segs"
        Me.LnkSegsReset.Visible = False
        '
        'LnkSegsList
        '
        Me.LnkSegsList.AutoSize = True
        Me.LnkSegsList.ForeColor = System.Drawing.Color.Black
        Me.LnkSegsList.Location = New System.Drawing.Point(7, 81)
        Me.LnkSegsList.Margin = New System.Windows.Forms.Padding(3, 3, 0, 0)
        Me.LnkSegsList.Name = "LnkSegsList"
        Me.LnkSegsList.Size = New System.Drawing.Size(51, 13)
        Me.LnkSegsList.TabIndex = 41
        Me.LnkSegsList.TabStop = True
        Me.LnkSegsList.Text = "List Segs"
        Me.LnkSegsList.Visible = False
        '
        'LnkAutoboReset
        '
        Me.LnkAutoboReset.AutoSize = True
        Me.LnkAutoboReset.ForeColor = System.Drawing.Color.Black
        Me.LnkAutoboReset.Location = New System.Drawing.Point(76, 65)
        Me.LnkAutoboReset.Margin = New System.Windows.Forms.Padding(3, 3, 0, 0)
        Me.LnkAutoboReset.Name = "LnkAutoboReset"
        Me.LnkAutoboReset.Size = New System.Drawing.Size(77, 13)
        Me.LnkAutoboReset.TabIndex = 40
        Me.LnkAutoboReset.TabStop = True
        Me.LnkAutoboReset.Text = "Reset Autobo"
        Me.LnkAutoboReset.Visible = False
        '
        'LnkAutoboList
        '
        Me.LnkAutoboList.AutoSize = True
        Me.LnkAutoboList.ForeColor = System.Drawing.Color.Black
        Me.LnkAutoboList.Location = New System.Drawing.Point(7, 65)
        Me.LnkAutoboList.Margin = New System.Windows.Forms.Padding(3, 3, 0, 0)
        Me.LnkAutoboList.Name = "LnkAutoboList"
        Me.LnkAutoboList.Size = New System.Drawing.Size(66, 13)
        Me.LnkAutoboList.TabIndex = 39
        Me.LnkAutoboList.TabStop = True
        Me.LnkAutoboList.Text = "List Autobo"
        Me.LnkAutoboList.Visible = False
        '
        'LnkBasic5
        '
        Me.LnkBasic5.AutoSize = True
        Me.LnkBasic5.ForeColor = System.Drawing.Color.Black
        Me.LnkBasic5.Location = New System.Drawing.Point(87, 46)
        Me.LnkBasic5.Margin = New System.Windows.Forms.Padding(3, 3, 0, 0)
        Me.LnkBasic5.Name = "LnkBasic5"
        Me.LnkBasic5.Size = New System.Drawing.Size(65, 13)
        Me.LnkBasic5.TabIndex = 38
        Me.LnkBasic5.TabStop = True
        Me.LnkBasic5.Text = "Basic5 Files"
        Me.LnkBasic5.Visible = False
        '
        'ButDriver
        '
        Me.ButDriver.AutoSize = True
        Me.ButDriver.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.ButDriver.BackColor = System.Drawing.Color.White
        Me.ButDriver.FlatAppearance.BorderSize = 0
        Me.ButDriver.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ButDriver.Font = New System.Drawing.Font("Segoe UI", 21.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel, CType(0, Byte))
        Me.ButDriver.ForeColor = System.Drawing.Color.Black
        Me.ButDriver.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.ButDriver.Location = New System.Drawing.Point(3, 3)
        Me.ButDriver.Name = "ButDriver"
        Me.ButDriver.Size = New System.Drawing.Size(78, 40)
        Me.ButDriver.TabIndex = 37
        Me.ButDriver.Text = "Driver"
        Me.ButDriver.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.ButDriver.TextImageRelation = System.Windows.Forms.TextImageRelation.TextBeforeImage
        Me.ButDriver.UseVisualStyleBackColor = False
        '
        'LnkApp
        '
        Me.LnkApp.AutoSize = True
        Me.LnkApp.ForeColor = System.Drawing.Color.Black
        Me.LnkApp.Location = New System.Drawing.Point(87, 30)
        Me.LnkApp.Margin = New System.Windows.Forms.Padding(3, 3, 0, 0)
        Me.LnkApp.Name = "LnkApp"
        Me.LnkApp.Size = New System.Drawing.Size(71, 13)
        Me.LnkApp.TabIndex = 18
        Me.LnkApp.TabStop = True
        Me.LnkApp.Text = "Get the app!"
        Me.LnkApp.Visible = False
        '
        'PanelNotice
        '
        Me.PanelNotice.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PanelNotice.Controls.Add(Me.LabNotice)
        Me.PanelNotice.ForeColor = System.Drawing.Color.Black
        Me.PanelNotice.Location = New System.Drawing.Point(3, -93)
        Me.PanelNotice.Name = "PanelNotice"
        Me.PanelNotice.Size = New System.Drawing.Size(444, 77)
        Me.PanelNotice.TabIndex = 17
        Me.PanelNotice.Visible = False
        '
        'LabNotice
        '
        Me.LabNotice.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LabNotice.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel, CType(0, Byte))
        Me.LabNotice.ForeColor = System.Drawing.Color.Black
        Me.LabNotice.Location = New System.Drawing.Point(3, 0)
        Me.LabNotice.Name = "LabNotice"
        Me.LabNotice.Size = New System.Drawing.Size(436, 77)
        Me.LabNotice.TabIndex = 11
        Me.LabNotice.Text = "NOTICE"
        '
        'itemPanel1
        '
        Me.itemPanel1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.itemPanel1.AutoScroll = True
        Me.itemPanel1.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        '
        '
        '
        Me.itemPanel1.BackgroundStyle.Class = ""
        Me.itemPanel1.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.itemPanel1.ContainerControlProcessDialogKey = True
        Me.itemPanel1.Controls.Add(Me.TableLayoutPanel1)
        Me.itemPanel1.ForeColor = System.Drawing.Color.Black
        Me.itemPanel1.LicenseKey = "F962CEC7-CD8F-4911-A9E9-CAB39962FC1F"
        Me.itemPanel1.Location = New System.Drawing.Point(0, 93)
        Me.itemPanel1.MultiLine = True
        Me.itemPanel1.Name = "itemPanel1"
        Me.itemPanel1.Size = New System.Drawing.Size(737, 213)
        Me.itemPanel1.TabIndex = 14
        Me.itemPanel1.Text = "itemPanel1"
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanel1.ColumnCount = 1
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.DbList1, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.PanAnnouncements, 0, 1)
        Me.TableLayoutPanel1.ForeColor = System.Drawing.Color.Black
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(2, 11)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 2
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(735, 202)
        Me.TableLayoutPanel1.TabIndex = 18
        '
        'DbList1
        '
        Me.DbList1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DbList1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.DbList1.Dirs = Nothing
        Me.DbList1.Exts = Nothing
        Me.DbList1.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel, CType(0, Byte))
        Me.DbList1.ForeColor = System.Drawing.Color.Black
        Me.DbList1.Location = New System.Drawing.Point(3, 3)
        Me.DbList1.Name = "DbList1"
        Me.DbList1.Size = New System.Drawing.Size(729, 95)
        Me.DbList1.TabIndex = 16
        '
        'PanAnnouncements
        '
        Me.PanAnnouncements.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PanAnnouncements.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PanAnnouncements.Controls.Add(Me.Announcements1)
        Me.PanAnnouncements.ForeColor = System.Drawing.Color.Black
        Me.PanAnnouncements.Location = New System.Drawing.Point(3, 104)
        Me.PanAnnouncements.Name = "PanAnnouncements"
        Me.PanAnnouncements.Size = New System.Drawing.Size(729, 95)
        Me.PanAnnouncements.TabIndex = 17
        '
        'Announcements1
        '
        Me.Announcements1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Announcements1.AutoSize = True
        Me.Announcements1.ForeColor = System.Drawing.Color.Black
        Me.Announcements1.Location = New System.Drawing.Point(3, 3)
        Me.Announcements1.Name = "Announcements1"
        Me.Announcements1.Size = New System.Drawing.Size(721, 87)
        Me.Announcements1.TabIndex = 2
        Me.Announcements1.Url = ""
        '
        'FlowPanAbout
        '
        Me.FlowPanAbout.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.FlowPanAbout.BackColor = System.Drawing.Color.Transparent
        Me.FlowPanAbout.Controls.Add(Me.PicAbout)
        Me.FlowPanAbout.Controls.Add(Me.PanAbout)
        Me.FlowPanAbout.FlowDirection = System.Windows.Forms.FlowDirection.RightToLeft
        Me.FlowPanAbout.ForeColor = System.Drawing.Color.Black
        Me.FlowPanAbout.Location = New System.Drawing.Point(453, 11)
        Me.FlowPanAbout.Name = "FlowPanAbout"
        Me.FlowPanAbout.Size = New System.Drawing.Size(281, 76)
        Me.FlowPanAbout.TabIndex = 16
        '
        'PicAbout
        '
        Me.PicAbout.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PicAbout.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.PicAbout.ForeColor = System.Drawing.Color.Black
        Me.PicAbout.Location = New System.Drawing.Point(214, 3)
        Me.PicAbout.Name = "PicAbout"
        Me.PicAbout.Size = New System.Drawing.Size(64, 64)
        Me.PicAbout.TabIndex = 5
        Me.PicAbout.TabStop = False
        '
        'PanAbout
        '
        Me.PanAbout.Controls.Add(Me.LabAbout)
        Me.PanAbout.Controls.Add(Me.LnkWeb)
        Me.PanAbout.Controls.Add(Me.LnkAbout)
        Me.PanAbout.ForeColor = System.Drawing.Color.Black
        Me.PanAbout.Location = New System.Drawing.Point(5, 3)
        Me.PanAbout.Name = "PanAbout"
        Me.PanAbout.Size = New System.Drawing.Size(203, 64)
        Me.PanAbout.TabIndex = 8
        '
        'LabAbout
        '
        Me.LabAbout.Font = New System.Drawing.Font("Segoe UI", 16.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Pixel, CType(0, Byte))
        Me.LabAbout.ForeColor = System.Drawing.Color.Black
        Me.LabAbout.Location = New System.Drawing.Point(8, 7)
        Me.LabAbout.Margin = New System.Windows.Forms.Padding(0)
        Me.LabAbout.Name = "LabAbout"
        Me.LabAbout.Size = New System.Drawing.Size(196, 22)
        Me.LabAbout.TabIndex = 8
        Me.LabAbout.Text = "BrideRex"
        Me.LabAbout.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'LnkWeb
        '
        Me.LnkWeb.ForeColor = System.Drawing.Color.Black
        Me.LnkWeb.Location = New System.Drawing.Point(7, 32)
        Me.LnkWeb.Margin = New System.Windows.Forms.Padding(3, 3, 0, 0)
        Me.LnkWeb.Name = "LnkWeb"
        Me.LnkWeb.Size = New System.Drawing.Size(196, 13)
        Me.LnkWeb.TabIndex = 7
        Me.LnkWeb.TabStop = True
        Me.LnkWeb.Text = "www.BrideRex.com"
        Me.LnkWeb.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'LnkAbout
        '
        Me.LnkAbout.AutoSize = True
        Me.LnkAbout.ForeColor = System.Drawing.Color.Black
        Me.LnkAbout.Location = New System.Drawing.Point(95, 48)
        Me.LnkAbout.Margin = New System.Windows.Forms.Padding(3, 3, 0, 0)
        Me.LnkAbout.Name = "LnkAbout"
        Me.LnkAbout.Size = New System.Drawing.Size(109, 13)
        Me.LnkAbout.TabIndex = 6
        Me.LnkAbout.TabStop = True
        Me.LnkAbout.Text = "About this software"
        Me.LnkAbout.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'StatusStrip1
        '
        Me.StatusStrip1.AutoSize = False
        Me.StatusStrip1.BackColor = System.Drawing.Color.White
        Me.StatusStrip1.ForeColor = System.Drawing.Color.Black
        Me.StatusStrip1.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripSplitButton1, Me.ToolStripStatusLabelMessage, Me.ToolStripProgressBar1, Me.ToolStripStatusLabelProgress})
        Me.StatusStrip1.Location = New System.Drawing.Point(0, 374)
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.StatusStrip1.Size = New System.Drawing.Size(737, 25)
        Me.StatusStrip1.SizingGrip = False
        Me.StatusStrip1.TabIndex = 33
        Me.StatusStrip1.Text = "StatusStrip1"
        '
        'ToolStripSplitButton1
        '
        Me.ToolStripSplitButton1.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripSplitButton1.DropDownButtonWidth = 0
        Me.ToolStripSplitButton1.Image = CType(resources.GetObject("ToolStripSplitButton1.Image"), System.Drawing.Image)
        Me.ToolStripSplitButton1.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripSplitButton1.Name = "ToolStripSplitButton1"
        Me.ToolStripSplitButton1.Size = New System.Drawing.Size(25, 23)
        Me.ToolStripSplitButton1.Text = "ToolStripSplitButton1"
        '
        'ToolStripStatusLabelMessage
        '
        Me.ToolStripStatusLabelMessage.ForeColor = System.Drawing.Color.White
        Me.ToolStripStatusLabelMessage.Name = "ToolStripStatusLabelMessage"
        Me.ToolStripStatusLabelMessage.Size = New System.Drawing.Size(53, 20)
        Me.ToolStripStatusLabelMessage.Text = "Message"
        '
        'ToolStripProgressBar1
        '
        Me.ToolStripProgressBar1.BackColor = System.Drawing.Color.White
        Me.ToolStripProgressBar1.ForeColor = System.Drawing.Color.Black
        Me.ToolStripProgressBar1.Name = "ToolStripProgressBar1"
        Me.ToolStripProgressBar1.Size = New System.Drawing.Size(100, 19)
        Me.ToolStripProgressBar1.Style = System.Windows.Forms.ProgressBarStyle.Continuous
        '
        'ToolStripStatusLabelProgress
        '
        Me.ToolStripStatusLabelProgress.ForeColor = System.Drawing.Color.White
        Me.ToolStripStatusLabelProgress.Name = "ToolStripStatusLabelProgress"
        Me.ToolStripStatusLabelProgress.Size = New System.Drawing.Size(52, 20)
        Me.ToolStripStatusLabelProgress.Text = "Progress"
        '
        'FrmMain
        '
        Me.BorderThickness = New DevComponents.DotNetBar.Metro.Thickness(1.0R, 1.0R, 1.0R, 1.0R)
        Me.ClientSize = New System.Drawing.Size(738, 400)
        Me.Controls.Add(Me.StatusStrip1)
        Me.Controls.Add(Me.PanMain)
        Me.Controls.Add(Me.metroShell1)
        Me.Font = New System.Drawing.Font("Segoe UI", 11.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel, CType(0, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MinimumSize = New System.Drawing.Size(600, 400)
        Me.Name = "FrmMain"
        Me.Sizable = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Question-Pro"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Me.PanMain.ResumeLayout(False)
        Me.PanMain.PerformLayout()
        Me.PanelNotice.ResumeLayout(False)
        Me.itemPanel1.ResumeLayout(False)
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.PanAnnouncements.ResumeLayout(False)
        Me.PanAnnouncements.PerformLayout()
        Me.FlowPanAbout.ResumeLayout(False)
        CType(Me.PicAbout, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PanAbout.ResumeLayout(False)
        Me.PanAbout.PerformLayout()
        Me.StatusStrip1.ResumeLayout(False)
        Me.StatusStrip1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

    Private styleManager1 As DevComponents.DotNetBar.StyleManager
    Private WithEvents metroShell1 As DevComponents.DotNetBar.Metro.MetroShell
    Private WithEvents metroAppButton1 As DevComponents.DotNetBar.Metro.MetroAppButton
    Private WithEvents labelItem1 As DevComponents.DotNetBar.LabelItem
    Friend WithEvents PanMain As System.Windows.Forms.Panel
    Private WithEvents itemPanel1 As DevComponents.DotNetBar.ItemPanel
    Friend WithEvents FlowPanAbout As System.Windows.Forms.FlowLayoutPanel
    Private WithEvents PicAbout As System.Windows.Forms.PictureBox
    Friend WithEvents ButtonItemHelp As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents ButtonItemHelpContents As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents ButtonItemHelpSupport As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents ButtonItemInfoAbout As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents ButtonItemInfoResources As DevComponents.DotNetBar.ButtonItem
    Private WithEvents ButtonItemFileOptions As DevComponents.DotNetBar.ButtonItem
    Private WithEvents ButtonItemFileExit As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents PanelNotice As System.Windows.Forms.Panel
    Friend WithEvents LabNotice As System.Windows.Forms.Label
    Friend WithEvents ButtonItemQuesSelect As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents ButtonItemQuesSets As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents ButtonItemQuesList As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents ButtonItemQuesTotals As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents ButtonItemQuesReset As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents ButtonItemQuesSearch As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents LnkApp As System.Windows.Forms.LinkLabel
    Friend WithEvents ButtonItemSyncFiles As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents ButtonItemFileImport As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents StatusStrip1 As StatusStrip
    Friend WithEvents ToolStripSplitButton1 As ToolStripSplitButton
    Friend WithEvents ToolStripStatusLabelMessage As ToolStripStatusLabel
    Friend WithEvents ToolStripProgressBar1 As ToolStripProgressBar
    Friend WithEvents ToolStripStatusLabelProgress As ToolStripStatusLabel
    Friend WithEvents ButDriver As Button
    Friend WithEvents PanAbout As Panel
    Friend WithEvents LabAbout As Label
    Friend WithEvents LnkWeb As LinkLabel
    Friend WithEvents LnkAbout As LinkLabel
    Friend WithEvents LnkBasic5 As LinkLabel
    Friend WithEvents ButtonItemDownload As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents LnkAutoboList As LinkLabel
    Friend WithEvents LnkAutoboReset As LinkLabel
    Friend WithEvents LnkSegsList As LinkLabel
    Friend WithEvents LnkSegsReset As LinkLabel
    Friend WithEvents TableLayoutPanel1 As TableLayoutPanel
    Friend WithEvents DbList1 As DbList
    Friend WithEvents PanAnnouncements As Panel
    Friend WithEvents Announcements1 As Announcements
    Friend WithEvents ButtonItemFileValidation As DevComponents.DotNetBar.ButtonItem
End Class
End Namespace
