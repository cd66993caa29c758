Option Explicit On
Option Infer On

Imports System.IO

''' <summary>
''' Set the Public flags before showing the form. Load removes each tab whose flag is False, and a
''' removed tab is never loaded or saved.
''' </summary>
Public Class FrmSettings

  '****
  'Vars - Public
  '****
  Public PublicDriver As Boolean
  Public PublicColors As Boolean
  Public PublicFonts As Boolean
  Public PublicSound As Boolean
  Public PublicSpeech As Boolean
  Public PublicMyStuff As Boolean
  ''' <summary>
  ''' Only passed on to FrmMyStuff when the My Stuff link is clicked.
  ''' </summary>
  Public PublicPathStudyPro As String

  '****
  'Event - ? - ?
  '
  '2011-09-26
  '****
  Private Sub FrmSettings_Activated(sender As Object, e As EventArgs) Handles Me.Activated

    'Update Tab Selected
    '-------------------
    UpdateTabSelected()

  End Sub

  '****
  'Event - ? - ?
  '
  '2011-09-26
  '****
  Private Sub FrmSettings_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing

    'Deal With Cancel
    '----------------
    If DialogResult = DialogResult.Cancel Then

      'Restore Settings
      '----------------
      SettingsRead(0, SettingsFontsFile, SettingsFonts)
      ' Both files are re-read because the color and font pickers write into SettingsColors and
      ' SettingsFonts as soon as their dialogs return OK. The saved files are the only copy of the
      ' values from before the edit.
      SettingsRead(0, SettingsColorsFile, SettingsColors)

    End If 'Deal With Cancel

  End Sub

  '****
  'Event - ? - ?
  '
  '
  '****
  Private Sub FrmSettings_Load(sender As Object, e As EventArgs) Handles Me.Load

    'Initialize Form
    '---------------
    FrmInit(Me, My.Resources.FileOptions_64, "Options", PanBar, {ButExOk, ButExCancel})
    ' The ImageList must be attached before the ImageListGetIndex calls below, which read it back
    ' from TabMain.
    TabMain.ImageList = Iml16x16
    LnkLabMyStuff.Visible = PublicMyStuff

    'Do Colors Hilite Box option
    '---------------------------
    GbxColorsOptions.Visible = OrgcodexIn(EnumOrgcodex.AG)
    GbxColorsHilites.Visible = False

    'Update Height of Lsv
    '--------------------
    LsvExDriver.Height = LsvExDriver.Parent.Height - LsvExDriver.Top - 5

    'Driver
    '------
    Select Case True

      ' Select Case True takes the first true case. With PublicDriver False the driver tab is
      ' removed.
      Case PublicDriver

        ' Codes not listed here keep the designer text "[driver]" and no icon.
        Select Case ModInfo.Orgcodex
          Case EnumOrgcodex.UPCJR, EnumOrgcodex.UPCSR, EnumOrgcodex.FM
            TabMain.TabPages(TabDriver.Name).ImageIndex = ImageListGetIndex(TabMain.ImageList, "OptionsDivision" & ModInfo.Orgcodex.ToString)
            TabMain.TabPages(TabDriver.Name).Text = "My Division"
            LabDriverInstructions.Text = "Choose your division. You can select a different division whenever you want."

          Case EnumOrgcodex.CMA
            ' The key is built from the enum name. For CMA it gives "OptionsDivisionCMA", one of
            ' the keys in Iml16x16.
            TabMain.TabPages(TabDriver.Name).ImageIndex = ImageListGetIndex(TabMain.ImageList, "OptionsDivision" & ModInfo.Orgcodex.ToString)
            TabMain.TabPages(TabDriver.Name).Text = "My Key Verses"
            LabDriverInstructions.Text = "Choose which Key Verse list is used."

          Case EnumOrgcodex.NAZ
            TabMain.TabPages(TabDriver.Name).Text = "My Quiz"
            TabMain.TabPages(TabDriver.Name).ImageIndex = ImageListGetIndex(TabMain.ImageList, "OptionsOrg")
            LabDriverInstructions.Text = "Choose your quiz program.  This determines which memory verse scheme is used."

        End Select

      Case Else 'Do No Driver
        ' Tabs are removed before TabMain_Click, so the first tab that remains is the one loaded.
        TabMain.TabPages.Remove(TabMain.TabPages(TabDriver.Name))

    End Select

    'Add Colors Tab
    '--------------
    If PublicColors Then
      TabMain.TabPages(TabColors.Name).ImageIndex = ImageListGetIndex(TabMain.ImageList, "OptionsColors")
      ' This overrides the OrgcodexIn choice above, so the options group shows whenever the Colors
      ' tab is kept.
      GbxColorsOptions.Visible = True
      GbxColorsHilites.Visible = False
    Else 'Remove Colors Tab
      TabMain.TabPages.Remove(TabMain.TabPages(TabColors.Name))
    End If 'Add Colors Tab

    'Add Fonts Tab
    '-------------
    If PublicFonts Then
      TabMain.TabPages(TabFonts.Name).ImageIndex = ImageListGetIndex(TabMain.ImageList, "OptionsFonts")
    Else 'Remove Fonts Tab
      TabMain.TabPages.Remove(TabMain.TabPages(TabFonts.Name))
    End If 'Add Fonts Tab

    'Add Sound Tab
    '-------------
    If PublicSound Then
      TabMain.TabPages(TabSound.Name).ImageIndex = ImageListGetIndex(TabMain.ImageList, "OptionsSound")
    Else 'Remove Sound Tab
      TabMain.TabPages.Remove(TabMain.TabPages(TabSound.Name))
    End If 'Add Sound Tab

    'Add Speech Tab
    '--------------
    If PublicSpeech Then
      TabMain.TabPages(TabSpeech.Name).ImageIndex = ImageListGetIndex(TabMain.ImageList, "OptionsSpeech")
    Else 'Remove Speech Tab
      TabMain.TabPages.Remove(TabMain.TabPages(TabSpeech.Name))
    End If 'Add Speech Tab

    ' Mono leaves the tab that a removal selects hidden until it is shown.
    TabMain.SelectedTab?.Show()

    'Click Main Tab To Force Load First Tab
    '--------------------------------------
    TabMain_Click(Nothing, Nothing)

  End Sub

  '****
  'Event - ? - ?
  '
  '
  '****
  Private Sub TabMain_Click(sender As Object, e As EventArgs) Handles TabMain.Click

    'If Not Loaded Do It
    '-------------------
    If Not Val(TabMain.SelectedTab.Tag) = True Then 'Load

      'Change Cursor
      '-------------
      UpdateCursor(True, Cursors.WaitCursor)

      'Mark As Loaded
      '--------------
      TabMain.SelectedTab.Tag = True

      'Load Tab Data
      '-------------
      Select Case TabMain.SelectedTab.Name

        ' Each tab fills its lists only on its first selection. The Tag is set first so a repeat
        ' click skips the load.
        Case TabDriver.Name
          LoadDriver()

        Case TabColors.Name
          LoadColors()

        Case TabFonts.Name
          LoadFonts()

        Case TabSound.Name
          LoadSound()

        Case TabSpeech.Name
          LoadSpeech()

      End Select 'Load Tab Data

      'Change Cursor
      '-------------
      UpdateCursor(True, Cursors.Default)

    End If 'Load

    'Update Tab Selected
    '-------------------
    UpdateTabSelected()

  End Sub

  '****
  'Event - ? - ?
  '
  '
  '****
  Private Sub LsvExDriver_ItemChecked(sender As Object, e As ItemCheckedEventArgs) Handles LsvExDriver.ItemChecked

    'Only Do If Tab Initialized
    '--------------------------
    If LsvExDriver.Initialized Then

      'If Item Checkes
      '---------------
      If e.Item.Checked Then

        Select Case ModInfo.Orgcodex

          Case EnumOrgcodex.UPCJR, EnumOrgcodex.UPCSR
          Case EnumOrgcodex.FM, EnumOrgcodex.CMA
          Case Else

        End Select

      End If 'If Item Checkes

    End If 'Only Do If Tab Initialized

  End Sub

  '****
  'Event - LsvColors - ItemChecked
  '
  '2011-09-29
  '
  '****
  Private Sub LsvExColors_ItemChecked(sender As Object, e As ItemCheckedEventArgs) Handles LsvExColors.ItemChecked

    'Initialized
    '-----------
    If LsvExColors.Initialized = True And e.Item.Checked Then

      'Get Positions
      '-------------
      LnkLabColors.Top = LsvExColors.Top + e.Item.Position.Y + 3

      'Show And Set Color
      '------------------
      LnkLabColors.BackColor = e.Item.BackColor
      ' The link floats over the checked row. With the list at 13 and the row at Y 40, Top is 56.
      ' It only moves once Initialized is set, so filling the list does not show it.
      LnkLabColors.Visible = True

    End If 'Initialized

  End Sub

  '****
  'Event - LsvColors - MouseDoubleClick
  '
  '2011-10-03
  '
  '****
  Private Sub LsvExColors_MouseDoubleClick(sender As Object, e As MouseEventArgs) Handles LsvExColors.MouseDoubleClick

    'Call LnkLab
    '-----------
    LnkLabColors_LinkClicked(Nothing, Nothing)

  End Sub

  '****
  'Event - LnkLabColors - LinkClicked
  '
  '2011-09-21
  '
  '****
  Private Sub LnkLabColors_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles LnkLabColors.LinkClicked

    'Must Be Selected
    '----------------
    If LsvExColors.CheckedItems.Count > 0 Then

      'Display Color Dialog
      '--------------------
      With ColorDialog1

        'Set Solid Only
        '--------------
        .SolidColorOnly = True

        'Set Color
        '---------
        .Color = SettingsColors(0, CInt(Val(LsvExColors.CheckedItems(0).Tag))).Color

        'Show Dialog
        '-----------
        If .ShowDialog(Me) = Windows.Forms.DialogResult.OK Then

          'Update
          '------
          SettingsColors(0, CInt(Val(LsvExColors.CheckedItems(0).Tag))).Color = ColorDialog1.Color
          ' This takes effect in memory at once, before OK. Cancel undoes it only by reloading
          ' SettingsColorsFile in FormClosing.
          LsvExColors.CheckedItems(0).SubItems("Color").BackColor = ColorDialog1.Color

        End If 'Show Dialog

      End With 'Display Color Dialog

    End If 'Must Be Selected

  End Sub

  '****
  'Event - LsvFonts - ItemChecked
  '
  '2011-09-28
  '
  '****
  Private Sub LsvExFonts_ItemChecked(sender As Object, e As ItemCheckedEventArgs) Handles LsvExFonts.ItemChecked

    'Initialized
    '-----------
    If LsvExFonts.Initialized = True And e.Item.Checked = True Then

      'Get Positions
      '-------------
      LnkLabFonts.Top = LsvExFonts.Top + e.Item.Position.Y + 3

      'Show And Set Color
      '------------------
      LnkLabFonts.BackColor = e.Item.BackColor
      LnkLabFonts.Visible = True

    End If 'Initialized

  End Sub

  '****
  'Event - LsvFonts - MouseDoubleClick
  '
  '2011-10-03
  '
  '****
  Private Sub LsvFonts_MouseDoubleClick(sender As Object, e As MouseEventArgs) Handles LsvExFonts.MouseDoubleClick

    'Call LnkLab
    '-----------
    LnkLabFonts_LinkClicked(Nothing, Nothing)

  End Sub

  '****
  'Event - LnkLabFonts - LinkClicked
  '
  '2011-09-21
  '
  '****
  Private Sub LnkLabFonts_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles LnkLabFonts.LinkClicked

    'LsvFonts Focused
    '----------------
    If LsvExFonts.CheckedItems.Count > 0 Then

' After a font error the dialog reopens with the same settings. The loop ends only when the user
' picks a usable font or cancels.
RedoProc:

      'Display Font Dialog
      '-------------------
      With FontDialog1

        'Set Values
        '----------
        .AllowVectorFonts = False
        .AllowVerticalFonts = False
        .AllowSimulations = False
        .AllowScriptChange = False
        .FontMustExist = True
        ' The checked row's Tag is the EnumSettingsFonts value, used as the second index into
        ' SettingsFonts.
        .Font = SettingsFonts(0, CInt(Val(LsvExFonts.CheckedItems(0).Tag))).Font
        .ScriptsOnly = True
        ' Picks are limited to 10 through 40 points.
        .MinSize = 10
        .MaxSize = 40
        .ShowEffects = False

        'Display Dialog
        '--------------
        Select Case .ShowDialog()

          Case Windows.Forms.DialogResult.OK

            Try 'Get Font

              'Temp Change Font
              '----------------
              Dim intSize As Integer = CInt(Math.Round(.Font.Size, 0, MidpointRounding.AwayFromZero))
              ' The size is rounded away from zero, so 10.5 becomes 11. Style is dropped and only
              ' name and size are kept.
              Dim ftmNew As New Font(.Font.Name, intSize)

              'Set Label
              '---------
              LsvExFonts.CheckedItems(0).Font = New Font(.Font.Name, 10)
              LsvExFonts.CheckedItems(0).SubItems("ColSize").Text = CStr(intSize)
              ' The row preview always uses size 10, while ColSize shows the rounded size. The new
              ' font goes into SettingsFonts immediately, just like colors.
              LsvExFonts.CheckedItems(0).SubItems("ColName").Text = ftmNew.Name

              'Store Font
              '----------
              SettingsFonts(0, CInt(Val(LsvExFonts.CheckedItems(0).Tag))).Font = ftmNew

            Catch ex As Exception

              MessageBox.Show("There was an error processing that font. Please choose another one.", _
                            ProgTitle(), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
              GoTo RedoProc

            End Try 'Get Font

        End Select 'Display Dialog

      End With 'Display Font Dialog

    End If 'LsvFonts Focused

  End Sub

  '****
  'Event - Rad - CheckedChanged
  '
  '2011-09-30
  '
  '****
  Private Sub RadSoundGameOn_CheckedChanged(sender As Object, e As EventArgs) Handles RadSoundGameOn.CheckedChanged

    'Update
    '------
    SoundUpdate()

  End Sub

  '****
  'Event - LsvSoundGameWavs - Double Click
  '
  '2012-06-30
  '
  '****
  Private Sub LsvSoundGame_DoubleClick(sender As Object, e As EventArgs) Handles LsvExSoundGameWavs.DoubleClick

    'Play
    '----
    ButSoundGamePlay_Click(Nothing, Nothing)

  End Sub

  '****
  'Event - ButPlay - Click
  '2011-08-28
  '****
  Private Sub ButSoundGamePlay_Click(sender As Object, e As EventArgs) Handles ButSoundGamePlay.Click

    'Must Be Selected
    '----------------
    If LsvExSoundGameTheme.CheckedItems.Count = 1 Then
      ' The name is the theme plus "_" plus the action Tag, both lowercased, plus the ExtWithDot
      ' extension. For example, theme "Bells" with Tag "Start" gives "bells_start".
      SoundPlay(LsvExSoundGameTheme.CheckedItems(0).Text.ToLower & "_" & _
        LsvExSoundGameWavs.CheckedItems(0).Tag.ToLower & ExtWithDot(EnumExt.wav), _
        Microsoft.VisualBasic.AudioPlayMode.Background, False)
    End If 'Must Be Selected

  End Sub

  '****
  'Event - radSpeech - Click
  '2011-08-31
  '****
  Private Sub RadSpeechOn_CheckedChanged(sender As Object, e As EventArgs) Handles RadSpeechOn.CheckedChanged

    'Update Controls
    '---------------
    SpeechUpdate()

  End Sub

  '****
  'Event - ButVoice - Click
  '2011-09-01
  '****
  Private Sub ButSpeechPlay_Click(sender As Object, e As EventArgs) Handles ButSpeechPlay.Click

    'Set Cursor And Disable Form
    '---------------------------
    UpdateCursor(True, Cursors.WaitCursor)
    ' Disabling the form keeps the other controls from being used until SpeechDemo returns.
    Me.Enabled = False

    'Play Demo
    '---------
    SpeechDemo(CInt(Val(LsvExSpeech.CheckedItems(0).Tag)), CInt(UpdSpeech.Value))

    'Enable Form And Restore Cursor
    '------------------------------
    Me.Enabled = True
    UpdateCursor(True, Cursors.Default)

  End Sub

  '****
  'Event - LnkLab - LinkClicked
  '
  '2012-06-08
  '
  '****
  Private Sub LnkLabMyStuff_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles LnkLabMyStuff.LinkClicked

    'Show Dialog
    '-----------
    With FrmMyStuff
      .PublicMyVerses = True
      .PublicPathStudyPro = PublicPathStudyPro
      .ShowDialog()
      ' Disposing the default instance means the next use of FrmMyStuff gets a fresh form.
      .Dispose()
    End With 'Show Dialog

  End Sub

  '****
  'Event - ButExOk - Click
  '2012-08-01
  '****
  Private Sub ButExOk_Click(sender As Object, e As EventArgs) Handles ButExOk.Click

    'Go Through Tabs And Update
    '--------------------------
    For Each Page As TabPage In TabMain.TabPages

      If Not Val(Page.Tag) = True Then Continue For

      'Select By Name
      '--------------
      Select Case Page.Name

        ' This walks every page still in TabMain whose tab has been opened and loaded.
        Case TabDriver.Name 'Driver

          'Select Division Type
          '--------------------
          Select Case ModInfo.Orgcodex
            ' The division lists and NAZ's driver list store the checked row's Tag in the Division
            ' slot. Other codes still save and restart below.
            Case EnumOrgcodex.UPCJR, EnumOrgcodex.UPCSR, EnumOrgcodex.FM, EnumOrgcodex.CMA, EnumOrgcodex.NAZ

              'Store Selected Division
              '-----------------------
              SettingsGlobal(0, EnumSettingsGlobal.Division).Str = CStr(LsvExDriver.CheckedItems(0).Tag)

            Case Else

          End Select 'Select Division Type

          'Save To My Directory
          '--------------------
          SettingsSave(0, SettingsGlobalFile, SettingsGlobal)
          ' These run only after the file has been saved with the new slot 0 value.
          SettingsGlobalSetMy()
          TextStart()

        Case TabColors.Name 'Colors

          SettingsGlobal(0, EnumSettingsGlobal.BypassKeywordHilitingFlag).Bool = ChkColorsBypassKeywordHiliting.Checked
          SettingsGlobal(0, EnumSettingsGlobal.PeoplePlacesFlag).Bool = ChkColorsPeoplePlaces.Checked
          SettingsGlobal(0, EnumSettingsGlobal.UnderlineTipsFlag).Bool = ChkColorsUnderlineTips.Checked

          'Set Hilite Box
          '--------------
          Select Case True

            ' Box stores 8 and Inverse stores 4. If neither radio is checked, slot 4 keeps its
            ' previous value.
            Case RadColorsHiliteBox.Checked
              SettingsGlobal(0, EnumSettingsGlobal.HiliteStyle).Int = 8
            Case RadColorsHiliteInv.Checked
              SettingsGlobal(0, EnumSettingsGlobal.HiliteStyle).Int = 4

          End Select

          'Save
          '-----
          SettingsSave(0, SettingsColorsFile, SettingsColors)
          SettingsSave(0, SettingsGlobalFile, SettingsGlobal)
          ' Called only after both colors and globals have been saved.
          MemoryDotsLoad()

        Case TabFonts.Name 'Fonts

          'Save Fonts
          '----------
          SettingsSave(0, SettingsFontsFile, SettingsFonts)

        ' With no theme checked, nothing is saved, and that includes the On/Off choice.
        Case TabSound.Name 'Sound

          'Changed Selected
          '----------------
          If LsvExSoundGameTheme.CheckedItems.Count > 0 Then

            'Store Pop
            '---------
            SettingsWavsPop(LsvExSoundGameTheme.CheckedItems(0).Text)
            ' LoadSound rechecks the theme by matching slot 13's text against the list.
            SettingsGlobal(0, EnumSettingsGlobal.WavsFlag).Bool = RadSoundGameOn.Checked

            'Save Global Settings
            '--------------------
            SettingsSave(0, SettingsGlobalFile, SettingsGlobal)

          End If

        Case TabSpeech.Name 'Speech

          'Get Settings
          '------------
          If LsvExSpeech.CheckedItems.Count > 0 Then
            SettingsGlobal(0, EnumSettingsGlobal.SpeechFlag).Bool = RadSpeechOn.Checked
            SettingsGlobal(0, EnumSettingsGlobal.SpeechVoice).Int = CInt(LsvExSpeech.CheckedItems(0).Tag)
            ' Slot 24 is the rate, kept within -10 to 10 by UpdSpeech's range.
            SettingsGlobal(0, EnumSettingsGlobal.SpeechRate).Int = Convert.ToInt32(UpdSpeech.Value)
            SettingsSave(0, SettingsGlobalFile, SettingsGlobal)
          End If

      End Select 'Select By Name

    Next

  End Sub

  '****
  '****
  'Private Methods - ?
  '****
  '****

  '****
  'Sub - UpdateTabSelected
  '
  '1011-09-25
  '
  'Set focus to listview indicated in Selected tab name.
  '****
  Private Sub UpdateTabSelected()

    'Set Focus To ListView based upon Tab Name
    '-----------------------------------------
    Select Case TabMain.SelectedTab.Name

      Case TabDriver.Name
        LsvExDriver.Focus()

      Case TabColors.Name
        LsvExColors.Focus()

      Case TabFonts.Name
        LsvExFonts.Focus()

      Case TabSound.Name
        LsvExSoundGameTheme.Focus()

      Case TabSpeech.Name
        LsvExSpeech.Focus()

    End Select

  End Sub


  '****
  'Sub - DriverLoad
  '
  '2012-02-09
  '
  'Populate driver tab
  '****
  Private Sub LoadDriver()

    'Desired Division Lsv
    '--------------------
    Dim intSelectedIndex As Integer
    Dim lvi As ListViewItem
    Dim strDivision As String
    Dim strDivisionPart As String
    Dim strDriverCurrent As String

    Select Case ModInfo.Orgcodex

      ' These codes fill the list through DivisionLsv and skip the setup below.
      Case EnumOrgcodex.UPCJR, EnumOrgcodex.UPCSR, EnumOrgcodex.FM, EnumOrgcodex.CMA
        DivisionLsv(LsvExDriver, False)
        Exit Sub

    End Select

    'Setup Lsv
    '---------
    LsvExDriver.SmallImageList = FrmBitmaps.Iml16x16
    LsvColAdd(LsvExDriver, "Checkbox", "", 20, HorizontalAlignment.Left, -1, False)
    LsvColAdd(LsvExDriver, "Driver", "", 0, HorizontalAlignment.Left, -1, False)
    LsvColWidth(LsvExDriver, "Driver", True)
    strDriverCurrent = DriverGet(False)

    'Add Items
    '---------
    For Each strDriver As String In DriversGet()

      strDivision = String.Empty
      strDivisionPart = String.Empty

      Select Case ModInfo.Orgcodex

        Case EnumOrgcodex.NAZ

          'Get Division
          '------------
          Dim Orgcodex As EnumOrgcodex = OrgcodeOrgcodex(strDriver)
          ' For NAZ the row shows the organization name derived from the driver code rather than
          ' the code itself.
          strDivision = OrgcodexName(Orgcodex, False)

        Case Else
          strDivision = strDriver

      End Select


      'Add Item
      '--------
      lvi = LsvItemAdd(LsvExDriver, False, "")
      With lvi

        'Add SubItems
        '------------
        LsvSubitem(lvi, "Driver", strDivision, strDivisionPart)

        'Handle Tag
        '----------
        .Tag = strDriver

        'Remember Selected
        '-----------------
        If strDriver = strDriverCurrent Then intSelectedIndex = lvi.Index

      End With

    Next

    With LsvExDriver

      'Set Header
      '----------
      .HeaderStyle = ColumnHeaderStyle.None

      'Set Checkboxes
      '--------------
      .CheckBoxes = True
      .CheckboxStyle = ListViewEx.EnumCheckboxStyle.Radio
      .CheckboxFromSelected = True

      'Set Initialized
      '---------------
      .Initialized = True

      'Set Selected
      '------------
      With .Items(intSelectedIndex)
        ' If no driver matches the current one, intSelectedIndex stays 0 and the first row is
        ' checked.
        .Checked = True
        .EnsureVisible()
        .Focused = True
      End With

    End With 'LsvExDriver

  End Sub

  '****
  'Sub - FontsLoad
  '
  '2012-03-16
  '
  'Populate fonts tab
  '****
  Private Sub LoadColors()
    LsvExColors.Initialized = False
    LsvColAdd(LsvExColors, "Checkbox", "", 20, HorizontalAlignment.Left, "", False)
    LsvColAdd(LsvExColors, "Color", "", 40, HorizontalAlignment.Left, "", False)
    LsvColAdd(LsvExColors, "ColDescrip", "", 0, HorizontalAlignment.Left, "", False)
    LsvColWidth(LsvExColors, "ColDescrip", True)
    LsvExColors.Items.Clear()
    ' One row per colour slot; older names of a slot share its row.
    For Each Color As EnumSettingsColors In System.Enum.GetValues(GetType(EnumSettingsColors)).Cast(Of EnumSettingsColors).Distinct
      Dim lvi As ListViewItem = LsvItemAdd(LsvExColors, False, "")
      lvi.UseItemStyleForSubItems = False
      LsvSubitem(lvi, "Color", "", -1)
      lvi.SubItems("Color").BackColor = SettingsColors(0, Color).Color
      LsvSubitem(lvi, "ColDescrip", Color.ToString.Replace("_", " "), -1)
      lvi.Tag = CInt(Color).ToString
    Next
    ChkColorsBypassKeywordHiliting.Checked = SettingsGlobal(0, EnumSettingsGlobal.BypassKeywordHilitingFlag).Bool
    ChkColorsPeoplePlaces.Checked = SettingsGlobal(0, EnumSettingsGlobal.PeoplePlacesFlag).Bool
    ChkColorsUnderlineTips.Checked = SettingsGlobal(0, EnumSettingsGlobal.UnderlineTipsFlag).Bool
    RadColorsHiliteBox.Checked = SettingsGlobal(0, EnumSettingsGlobal.HiliteStyle).Int = 8
    RadColorsHiliteInv.Checked = SettingsGlobal(0, EnumSettingsGlobal.HiliteStyle).Int = 4
    LsvExColors.Initialized = True
    LsvExColors.Items(0).Checked = True
  End Sub

  Private Sub LoadFonts()

    'Initialize
    '----------
    LsvExFonts.Initialized = False

    'Setup Lsv
    '---------
    LsvColAdd(LsvExFonts, "Checkbox", "", 20, HorizontalAlignment.Left, "", False)
    LsvColAdd(LsvExFonts, "ColDescrip", "", 120, HorizontalAlignment.Left, "", False)
    LsvColAdd(LsvExFonts, "ColSize", "", 40, HorizontalAlignment.Right, "", False)
    LsvColAdd(LsvExFonts, "ColName", "", 0, HorizontalAlignment.Left, "", False)
    LsvColWidth(LsvExFonts, "ColName", True)

    'Add Items
    '---------
    LsvExFonts.Items.Clear()
    ' A row is added only when the program id gives that font a description, so which rows appear
    ' and their count vary by program.
    For Each Font As EnumSettingsFonts In System.Enum.GetValues(GetType(EnumSettingsFonts))

      ' A failure on one font skips only that row.
      Try 'Add Font

        'Get Description
        '---------------
        Dim strDescrip As String = String.Empty

        Select Case Font

          Case EnumSettingsFonts.Text
            Select Case ProgInfo.Id
              Case EnumProgId.CoachPro
              Case Else
                strDescrip = "Text"
            End Select

          Case EnumSettingsFonts.Scripture

            Select Case ProgInfo.Id

              Case EnumProgId.QuestionWriter, EnumProgId.StudyPro
                strDescrip = "Scripture Window"

            End Select

          Case EnumSettingsFonts.Search

            Select Case ProgInfo.Id

              Case EnumProgId.QuestionWriter, EnumProgId.StudyPro
                strDescrip = "Search Window"

            End Select

          Case EnumSettingsFonts.Questions

            'Is Questions?
            '-------------
            Dim blnQuestions As Boolean = False
            Select Case ProgInfo.Id

              Case EnumProgId.PowerPlay, EnumProgId.QuestionPro, EnumProgId.QuestionWriter
                blnQuestions = True

              Case EnumProgId.QuizPro

                Select Case ModInfo.Orgcodex
                  Case EnumOrgcodex.PH, EnumOrgcodex.BQF
                    blnQuestions = True
                End Select

            End Select
            If blnQuestions Then
              strDescrip = "Questions"
            End If

          Case EnumSettingsFonts.Printed
            Select Case ProgInfo.Id
              Case EnumProgId.CoachPro, EnumProgId.QuizPro, EnumProgId.QuestionWriter
                strDescrip = "Printed"
            End Select

        End Select

        'Add Font
        '--------
        If strDescrip <> "" Then
          Dim lvi As ListViewItem = LsvItemAdd(LsvExFonts, False, "")
          lvi.Font = New Font(SettingsFonts(0, Font).Font.Name, 10)
          LsvSubitem(lvi, "ColDescrip", strDescrip, -1)
          ' The stored size is shown rounded away from zero, so 11.5 shows as "12".
          LsvSubitem(lvi, "ColSize", CStr(Math.Round(SettingsFonts(0, Font).Font.Size, 0, MidpointRounding.AwayFromZero)), -1)
          LsvSubitem(lvi, "ColName", SettingsFonts(0, Font).Font.Name, -1)
          lvi.Tag = Font
        End If

      Catch ex As Exception
        'Ignore errors
        '-------------
      End Try 'Add Font

    Next

    'Set Initialized
    '---------------
    LsvExFonts.Initialized = True
    ' Initialized is set before checking, so ItemChecked places and shows LnkLabFonts over this
    ' first row.
    LsvExFonts.Items(0).Checked = True

  End Sub

  '****
  'Sub - SoundLoad
  '
  '2012-06-30
  '
  'Populate sound tab
  '****
  Private Sub LoadSound()

    'Init Play
    '---------
    ButSoundGamePlay.Image = ImageListGetImage(FrmBitmaps.Iml16x16, "SspStart")

    'Set General Options
    '-------------------
    If SettingsGlobal(0, EnumSettingsGlobal.WavsFlag).Bool = True Then
      RadSoundGameOn.Checked = True
    Else
      RadSoundGameOff.Checked = True
    End If

    'Game Sounds
    '-----------
    'Get Wav Files
    '-------------
    LsvColAdd(LsvExSoundGameTheme, "Theme", "Theme", 0, HorizontalAlignment.Left, "", False)
    LsvColWidth(LsvExSoundGameTheme, 0, True)

    Dim strWav As String
    Dim intStart As Integer
    Dim intEnd As Integer
    Dim strTheme As String
    Dim lviExists As ListViewItem

    For Each strWav In My.Computer.FileSystem.GetFiles(PathProgFilesCommonInstallFilesSound, FileIO.SearchOption.SearchTopLevelOnly, "Sound_*_*.wav")

      ' IndexOf runs on the file name only, so underscores in the folder path do not matter. For
      ' "...\Sound_bells_start.wav" the text between the first two underscores is "bells", which
      ' becomes "Bells".
      strWav = Path.GetFileName(strWav)
      intStart = strWav.IndexOf("_")
      intEnd = strWav.IndexOf("_", intStart + 1)
      strTheme = StringCase(strWav.Substring(intStart + 1, intEnd - intStart - 1), EnumCase.Proper)
      ' FindItemWithText matches rows that begin with the text, ignoring case. A theme that is a
      ' prefix of one already listed is therefore dropped.
      lviExists = LsvExSoundGameTheme.FindItemWithText(strTheme)
      If lviExists Is Nothing Then
        LsvExSoundGameTheme.Items.Add(strTheme)
      End If

    Next

    'Set Selected Which Was Last Pop
    '-------------------------------
    LsvExSoundGameTheme.HideSelection = True
    LsvExSoundGameTheme.Initialized = True
    ' The same prefix matching applies when checking the last saved theme.
    Dim lvi As ListViewItem = LsvExSoundGameTheme.FindItemWithText(SettingsGlobal(0, EnumSettingsGlobal.WavsTheme).Str)
    If lvi IsNot Nothing Then
      lvi.Checked = True
    End If

    'Action Wavs
    '-----------
    LsvColAdd(LsvExSoundGameWavs, "Action", "Action", 180, HorizontalAlignment.Left, "", False)
    LsvColAdd(LsvExSoundGameWavs, "Wavfile", "", 0, HorizontalAlignment.Left, "", False)
    LsvColWidth(LsvExSoundGameWavs, 0, False)

    Dim strActions() As String = {"Start", "End", "Right/Bonus", "Wrong", "Invalid"}

    For Each strAction As String In strActions

      'Add To Lsv
      '----------
      With LsvExSoundGameWavs.Items.Add(New ListViewItem(New String() {strAction}, -1, Color.Empty, Color.Empty, Nothing))
        ' The Tag, not the label, is what goes into the wav file name at play time.
        .Tag = Truncate(strAction, "/", "")
      End With

    Next

    'Set Initialized
    '---------------
    LsvExSoundGameWavs.HideSelection = True
    LsvExSoundGameWavs.Initialized = True
    LsvExSoundGameWavs.Items(0).Checked = True
    ' The list always has five rows here, so this is True. SoundUpdate below then ties enabling to
    ' RadSoundGameOn.
    LsvExSoundGameWavs.Enabled = LsvExSoundGameWavs.Items.Count > 0
    ButSoundGamePlay.Enabled = LsvExSoundGameWavs.Enabled

    'Update Form
    '-----------
    SoundUpdate()

  End Sub


  '****
  'Sub - SpeechLoad
  '
  '2012-06-18
  '
  'Populate speech tab
  '****
  Private Sub LoadSpeech()

    'Init Play
    '---------
    ButSpeechPlay.Image = ImageListGetImage(FrmBitmaps.Iml16x16, "SspStart")

    'Configure Lsv and UpDown
    '------------------------
    LsvColAdd(LsvExSpeech, "Voices", "Voices", 0, HorizontalAlignment.Left, "", False)
    LsvColWidth(LsvExSpeech, 0, True)

    'Check Supported
    '---------------
    Dim blnSupported As Boolean = True
    If blnSupported Then

      'Fill Lsv And Set Settings
      '-------------------------
      SpeechLoad(LsvExSpeech)
      If SettingsGlobal(0, EnumSettingsGlobal.SpeechFlag).Bool Then
        RadSpeechOn.Checked = True
      Else
        RadSpeechOff.Checked = True
      End If
      With UpdSpeech
        ' Minimum and Maximum must be set before Value. NumericUpDown throws if Value falls
        ' outside its range, so slot 24 must hold -10 to 10.
        .Maximum = 10
        .Minimum = -10
        .Value = SettingsGlobal(0, EnumSettingsGlobal.SpeechRate).Int
      End With 'UpdSpeech

    Else 'Hide This Section
      GbxSpeech.Visible = False
      Me.Width = 278
    End If 'Check Supported

    'Update Checkable Settings
    '-------------------------
    SpeechUpdate()

  End Sub

  '****
  'Sub - SoundUpdate
  '
  '2011-08-31
  '
  'Update controls in Sound Group
  '****
  Private Sub SoundUpdate()

    'Game
    '----
    LsvExSoundGameTheme.Enabled = RadSoundGameOn.Checked
    ' Only RadSoundGameOn has a handler. Checking Off unchecks On, which also lands here.
    LsvExSoundGameWavs.Enabled = RadSoundGameOn.Checked
    ButSoundGamePlay.Enabled = RadSoundGameOn.Checked

  End Sub

  '****
  'Sub - SpeechUpdate
  '
  '2011-08-31
  '
  'Update controls in Speech Group
  '****
  Private Sub SpeechUpdate()

    'Enable Controls
    '---------------
    LsvExSpeech.Enabled = RadSpeechOn.Checked
    ' Like sound, only RadSpeechOn's CheckedChanged calls this, which covers both On and Off.
    UpdSpeech.Enabled = RadSpeechOn.Checked
    ButSpeechPlay.Enabled = RadSpeechOn.Checked

  End Sub

End Class
