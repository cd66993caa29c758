' Shared Windows Forms helpers for owner-drawn combo items, single-check list boxes, ButtonEx
' styling, form setup and titles, rounded form regions, and DataGridView and ListView sizing,
' searching and selection. The button helpers share the image list FrmBitmaps.Iml16x16 and swap
' image keys between their "_White" and "_Black" variants. FrmInit wires the dialog buttons first
' and then calls ButtonExInit, so every ButtonEx on the form, including the ones just given image
' keys, ends up styled. The title and about helpers read the organisation code and theme from
' ModInfo.
Imports System.Net.Http
Imports System.Drawing.Drawing2D

Partial Public Module ModCommon
    '----------------------
    Public Sub CboDrawitem(ByVal Cbo As ComboBox,
                           ByVal FontTemp As Font,
                           ByVal Backcolor As Color,
                           ByVal Forecolor As Color,
                           ByVal e As System.Windows.Forms.DrawItemEventArgs)
        ' Meant for a DrawItem handler. It fills the item bounds with Backcolor, outlines them in
        ' blue, draws the item text in FontTemp and then the focus rectangle. Both brushes are
        ' created on each call and disposed at the end.
        Dim SBrushBack As New SolidBrush(Backcolor)
        Dim SBrushFore As SolidBrush
        Dim Rfx As RectangleF
        If e.State And DrawItemState.Selected Then
            SBrushFore = New SolidBrush(Forecolor)
        Else
            SBrushFore = New SolidBrush(Forecolor)
        End If
        ' Draw the background and focus rectangles.
        e.Graphics.FillRectangle(SBrushBack, e.Bounds)
        e.Graphics.DrawRectangle(Pens.Blue, e.Bounds)
        ' A RectangleF of the item bounds makes DrawString wrap and clip the text inside the item.
        Rfx = New RectangleF(e.Bounds.X, e.Bounds.Y, e.Bounds.Width, e.Bounds.Height)
        ' Draw the string.
        If e.Index >= 0 Then
            e.Graphics.DrawString(Cbo.Items(e.Index).ToString(),
                FontTemp, SBrushFore, Rfx)
        End If
        e.DrawFocusRectangle()
        ' Pens.Blue is a shared system pen and is left alone; only the two brushes made here are
        ' disposed.
        SBrushBack.Dispose()
        SBrushFore.Dispose()
    End Sub
    ''' <summary>
    ''' Makes a CheckedListBox act like a radio list by unchecking every item except Selx, usually
    ''' the index being checked. For example, with four items and Selx = 2, items 0, 1 and 3 are
    ''' unchecked. The e argument is not read.
    ''' </summary>
    Public Sub ClbCheckbox(ByRef e As ItemCheckEventArgs,
                           ByVal Clb As CheckedListBox,
                           ByVal Selx As Integer)
        Dim X As Integer
        'Turn off all but current
        For X = 0 To Clb.Items.Count - 1
            If X = Selx Then Continue For
            Clb.SetItemChecked(X, False)
        Next
    End Sub
    ''' <summary>
    ''' Finds every control on the form whose exact type is ButtonEx. It gives each one the shared
    ''' image list and a flat 1 px black border, then applies the colours for its current Enabled
    ''' state.
    ''' </summary>
    Public Sub ButtonExInit(Frm As Form)
        Dim Buts As New List(Of Control)
        For Each But As Button In FindControlRecursive(Buts, Frm, GetType(ButtonEx))
            With But
                .ImageList = FrmBitmaps.Iml16x16
                .FlatStyle = FlatStyle.Flat
                .FlatAppearance.BorderSize = 1
                .FlatAppearance.BorderColor = Color.Black
                ButtonExColors(But)
            End With
        Next
    End Sub
    ''' <summary>
    ''' Colours follow Enabled at the moment of the call, so this must run again after Enabled
    ''' changes. Enabled buttons get a dark background and the "_White" icon variant, for example
    ''' "Save_Black" becomes "Save_White". Disabled buttons go grey and use the "_Black" variant.
    ''' </summary>
    Public Sub ButtonExColors(ByRef ButEx As ButtonEx)
        With ButEx
            If .Enabled Then
                .BackColor = Color.SteelBlue
                .ForeColor = Color.White
                .FlatAppearance.MouseOverBackColor = Color.CornflowerBlue
                'Images
                If .ImageKey.Contains("_Black") Then
                    Dim ImageKey As String
                    ImageKey = .ImageKey.Replace("_Black", "_White")
                    .ImageKey = ImageListGetKey(FrmBitmaps.Iml16x16, ImageKey)
                End If
            Else
                .BackColor = Color.LightGray
                .ForeColor = Color.DarkGray
                If .ImageKey.Contains("_White") Then
                    Dim ImageKey As String
                    ImageKey = .ImageKey.Replace("_White", "_Black")
                    .ImageKey = ImageListGetKey(FrmBitmaps.Iml16x16, ImageKey)
                End If
            End If
        End With
    End Sub

    ''' <summary>
    ''' Depth-first, pre-order walk: the parent is tested before its children. The match uses
    ''' GetType Is, so subclasses of ctrlType are not collected. Matches are appended to the
    ''' caller's list, and the same list is returned.
    ''' </summary>
    Public Function FindControlRecursive(list As List(Of Control), parent As Control, ctrlType As Type) As List(Of Control)
        If parent Is Nothing Then Return list
        If parent.GetType() Is ctrlType Then
            list.Add(parent)
        End If
        For Each child As Control In parent.Controls
            FindControlRecursive(list, child, ctrlType)
        Next
        Return list
    End Function

    ''' <summary>
    ''' Two pairs of organisation codes each share a label and link text, and every other code falls
    ''' through to Case Else.
    ''' </summary>
    Public Sub UpdateAboutInfo(LabAbout As Label, LnkWeb As LinkLabel)
        Select Case ModInfo.Orgcodex
            Case EnumOrgcodex.NFBBI, EnumOrgcodex.AHBBO
                LabAbout.Text = "Verse League"
                LnkWeb.Text = "www.verseleague.example"
            Case EnumOrgcodex.NABI, EnumOrgcodex.ABC
                LabAbout.Text = "Contest Works"
                LnkWeb.Text = "www.contestworks.example"
            Case Else
                LabAbout.Text = "Study Point Store"
                LnkWeb.Text = "www.studypointstore.example"
        End Select
    End Sub
    ''' <summary>
    ''' Packs the first button and any further ones into a single array and forwards it to the array
    ''' overload. For example, FrmInit(f, img, "Edit...", pan, b1, b2) passes {b1, b2}. At least one
    ''' button is required.
    ''' </summary>
    Public Sub FrmInit(ByRef Frm As Form, ImgTemp As Image, TextTemp As String, ByRef PanBar As Panel, But As Object, ParamArray MoreButs() As Object)
        FrmInit(Frm, ImgTemp, TextTemp, PanBar, {But}.Concat(MoreButs).ToArray)
    End Sub
    Public Sub FrmInit(ByRef Frm As Form,
                            ImgTemp As Image,
                            Optional TextTemp As String = "",
                            Optional ByRef PanBar As Panel = Nothing,
                            Optional Buttons As Object() = Nothing)
        Dim Buts As Object() = Buttons
        If ImgTemp IsNot Nothing Then Frm.Icon = BmpIcon(ImgTemp)
        ' Removes menu-style markers, so "&Settings..." becomes "Settings". Both "..." and "&" are
        ' removed wherever they occur, not only at the ends.
        If TextTemp <> "" Then
            TextTemp = TextTemp.Replace("...", "")
            TextTemp = TextTemp.Replace("&", "")
            Frm.Text = TextTemp
        End If
        ' Stretches the bar to the form's full width and anchors it to both sides, so it follows
        ' horizontal resizing.
        If PanBar IsNot Nothing Then
            PanBar.Left = 0
            PanBar.Width = Frm.Width
            PanBar.Anchor = AnchorStyles.Left Or AnchorStyles.Right
        End If
        ' Tab order follows argument order: the first button gets 0, the next 1, and so on.
        Dim TabIndex As Integer
        If Buts IsNot Nothing Then
            ' The buttons are typed Object, so TabIndex, Name, DialogResult and the image
            ' properties are resolved late, at run time.
            For Each But In Buts
                'First set taborder
                But.TabIndex = TabIndex
                TabIndex += 1
                ' Roles are chosen by control name, with both the ButEx and ButX prefixes
                ' accepted.
                Select Case But.Name
                    Case "ButExOk", "ButXOk"
                        Frm.AcceptButton = But
                        With But
                            Frm.AcceptButton = But
                            .DialogResult = DialogResult.OK
                            .ImageAlign = ContentAlignment.MiddleCenter
                            .TextImageRelation = TextImageRelation.ImageBeforeText
                            .ImageKey = ImageListGetKey(FrmBitmaps.Iml16x16, "DialogOk_White")
                            .Text = "&OK"
                        End With
                    Case "ButExCancel", "ButXCancel"
                        Frm.CancelButton = But
                        With But
                            Frm.CancelButton = But
                            .DialogResult = DialogResult.Cancel
                            .ImageAlign = ContentAlignment.MiddleCenter
                            .TextImageRelation = TextImageRelation.ImageBeforeText
                            .ImageKey = ImageListGetKey(FrmBitmaps.Iml16x16, "DialogCancel_White")
                            .Text = "&Cancel"
                        End With
                    ' A Close button is both the accept and the cancel button, so Enter and Esc
                    ' both close the form with OK.
                    Case "ButExClose", "ButXClose"
                        But.DialogResult = DialogResult.OK
                        Frm.AcceptButton = But
                        Frm.CancelButton = But
                End Select
            Next
        End If
        ' Runs last so the "_White" keys set above are swapped to "_Black" for any disabled OK or
        ' Cancel button.
        ButtonExInit(Frm)
    End Sub
    ''' <summary>
    ''' Removes every "&amp;" and trims dots only at the two ends. For example, "&amp;Open..."
    ''' becomes "Open".
    ''' </summary>
    Public Function FormTitleEdit(Arg As String) As String
        Dim Ret As String = Arg
        Ret = Ret.Replace("&", "")
        Ret = Ret.Trim(New Char() {"."c})
        Return Ret
    End Function
    ''' <summary>
    ''' Joins the segments with " | " in this order: program title, organisation name, then the
    ''' Bible if it is non-empty, the version, and the theme if it is non-empty. The last segment is
    ''' "NOT VALIDATED" when Validated is false, and Valcode is then ignored. When Validated is
    ''' true, Valcode is added if it is non-empty.
    ''' </summary>
    Public Function FormGetTitle(Bible As String,
                                 Valcode As String,
                                 Validated As Boolean) As String
        Dim Retstr As String = String.Empty
        Retstr = ProgTitle() & " | " & OrgcodexName(ModInfo.Orgcodex, False)
        If Bible <> "" Then Retstr &= " | " & Bible
        Retstr &= " | " & ProgInfo.Version
        If ModInfo.Theme <> "" Then Retstr &= " | " & ModInfo.Theme
        If Not Validated Then
            Retstr &= " | NOT VALIDATED"
        Else
            If Valcode <> "" Then Retstr &= " | " & Valcode
        End If
        Return Retstr
    End Function
    ''' <summary>
    ''' Walks up the Parent chain to the first control whose name starts with "FRM", ignoring case.
    ''' The control passed in is tested first.
    ''' </summary>
    Public Function FormFromControl(Cnt As Control) As Control
        Dim Ret As New Control
        Ret = Cnt
        Do
            If Ret.Name.ToUpper.StartsWith("FRM") Then Exit Do
            Ret = Ret.Parent
        Loop
        Return Ret
    End Function
    ''' <summary>
    ''' Each corner is a 40 px arc (radius 20),
    ''' traced clockwise from the top-left. The region is built from the current size and is not
    ''' updated if the form is resized later.
    ''' </summary>
    Public Sub FormRounded(Frm As Object)
        ' Frm is late-bound; any object with these form members works.
        Frm.FormBorderStyle = FormBorderStyle.None
        ' Here you create your rounded corners 
        Dim myGraphicsPath As New GraphicsPath()
        Const Diameter As Integer = 40
        With myGraphicsPath
            .StartFigure()
            ' Angles are in degrees, measured clockwise from the x-axis. The four corners cover
            ' 180→270, 270→360, 0→90 and 90→180. For a 300 px wide form, the top edge line runs
            ' from x = 40 to x = 260, and the figure joins each arc to the next line.
            .AddArc(New Rectangle(0, 0, Diameter, Diameter), 180, 90)
            .AddLine(Diameter, 0, Frm.Width - Diameter, 0)
            .AddArc(New Rectangle(Frm.Width - Diameter, 0, Diameter, Diameter), -90, 90)
            .AddLine(Frm.Width, Diameter, Frm.Width, Frm.Height - Diameter)
            .AddArc(New Rectangle(Frm.Width - Diameter, Frm.Height - Diameter, Diameter, Diameter), 0, 90)
            .AddLine(Frm.Width - Diameter, Frm.Height, Diameter, Frm.Height)
            .AddArc(New Rectangle(0, Frm.Height - Diameter, Diameter, Diameter), 90, 90)
            .CloseFigure()
        End With
        ' The region is built from the path's geometry, so the path can be disposed right after.
        Frm.Region = New Region(myGraphicsPath)
        Frm.BackColor = Color.Red
        myGraphicsPath.Dispose()
    End Sub
    ''' <summary>
    ''' Width is the sum of the visible columns, plus the scroll bar width and 3 when ScrollBarsFlag
    ''' is set. For example, visible columns of 100 and 150 with a 17 px scroll bar give 270. Hidden
    ''' columns are ignored.
    ''' </summary>
    Public Sub GrdWidthCalc(ByRef Grd As DataGridView, ScrollBarsFlag As Boolean)
        Dim ColWidth As Integer
        For Each Col As DataGridViewColumn In Grd.Columns
            If Col.Visible Then ColWidth += Col.Width
        Next
        If ScrollBarsFlag Then ColWidth += (SystemInformation.VerticalScrollBarWidth + 3)
        Grd.Width = ColWidth
    End Sub
    ''' <summary>
    ''' Returns the x of the column's left edge in the grid's parent coordinates: Grd.Left, plus 2,
    ''' plus the widths of the visible columns that come before it in collection order. For example,
    ''' with Left = 10 and earlier visible widths of 80 and 60, the result is 152. The first column
    ''' returns Left + 2.
    ''' </summary>
    Public Function GrdColStartCalc(ByRef Grd As DataGridView, ColName As String) As Integer
        Dim Ret As Integer
        If Grd.Columns(ColName).Index > 0 Then
            For Each Col As DataGridViewColumn In Grd.Columns
                If Col.Name = ColName Then Exit For
                If Col.Visible Then Ret += Col.Width
            Next
        End If
        Return Grd.Left + 2 + Ret
    End Function
    ''' <summary>
    ''' Case-sensitive match on each item's text; the first match wins and -1 means not found.
    ''' </summary>
    Public Function GrdCellCboFind(Cell As DataGridViewComboBoxCell,
                                   Arg As String) As Integer
        Dim Ret As Integer = -1
        For X As Integer = 0 To Cell.Items.Count - 1
            If Cell.Items(X).ToString() = Arg Then
                Ret = X
                Exit For
            End If
        Next
        Return Ret
    End Function
    ''' <summary>
    ''' Returns the row index of the first row whose cell in column Col has text equal to Arg, or
    ''' -1. Each scanned cell is expected to hold a value, because ToString is called on it.
    ''' </summary>
    Public Function GrdCellValueFind(Grd As DataGridView,
                                     Col As String,
                                     Arg As String) As Integer
        Dim Ret As Integer = -1
        For Each Row As DataGridViewRow In Grd.Rows
            If Row.Cells(Col).Value.ToString = Arg Then
                Ret = Row.Index
                Exit For
            End If
        Next
        Return Ret
    End Function
    ''' <summary>
    ''' Same search as GrdCellValueFind but on row Tags, which each row is expected to have.
    ''' </summary>
    Public Function GrdRowTagFind(Grd As DataGridView,
                                  Arg As String) As Integer
        Dim Ret As Integer = -1
        For Each Row As DataGridViewRow In Grd.Rows
            If Row.Tag.ToString = Arg Then
                Ret = Row.Index
                Exit For
            End If
        Next
        Return Ret
    End Function
    ''' <summary>
    ''' Cells are copied by column name, so RowTo must have every column of Grd. The Tag object
    ''' itself is shared, not duplicated.
    ''' </summary>
    Public Sub GrdRowCopy(Grd As DataGridView,
                          RowFrom As DataGridViewRow,
                          RowTo As DataGridViewRow)
        For Each Col As DataGridViewColumn In Grd.Columns
            RowTo.Cells(Col.Name).Value = RowFrom.Cells(Col.Name).Value
        Next
        RowTo.Tag = RowFrom.Tag
    End Sub
    ''' <summary>
    ''' Needs exactly one selected cell. The search runs row by row: the rest of the current row
    ''' from the current column, then each later row from column 0. The first visible, editable cell
    ''' is selected and the grid gets focus. If IgnoreCurrent is true, the starting cell is skipped.
    ''' For example, from (row 2, col 3) in a 5-column grid, the order is (2,4), then (3,0), and so
    ''' on. If nothing qualifies, the selection is unchanged.
    ''' </summary>
    Public Sub GrdSelectNextValid(Grd As DataGridView, IgnoreCurrent As Boolean)
        If Grd.SelectedCells.Count <> 1 Then Exit Sub
        Dim Selcol As Integer = Grd.SelectedCells(0).ColumnIndex
        For Row As Integer = Grd.SelectedCells(0).RowIndex To Grd.Rows.Count - 1
            For Col As Integer = Selcol To Grd.Columns.Count - 1
                If Grd.Rows(Row).Cells(Col).Visible And
                        Not Grd.Rows(Row).Cells(Col).ReadOnly Then
                    If IgnoreCurrent = False Or
                            Not (Col = Grd.SelectedCells(0).ColumnIndex And
                            Row = Grd.SelectedCells(0).RowIndex) Then
                        Grd.Rows(Row).Cells(Col).Selected = True
                        Grd.Focus()
                        Exit Sub
                    End If
                End If
            Next
            ' Later rows start their scan at the first column.
            Selcol = 0
        Next
    End Sub
    ''' <summary>
    ''' Copies every image into ImlTo under Prefix plus its original key. For example, with prefix
    ''' "Lsv_", the key "Open" becomes "Lsv_Open".
    ''' </summary>
    Public Sub ImageListMerge(ImlFrom As ImageList, ByRef ImlTo As ImageList, Prefix As String)
        For X As Integer = 0 To ImlFrom.Images.Count - 1
            ImlTo.Images.Add(Prefix & ImlFrom.Images.Keys(X), ImlFrom.Images(X))
        Next X
    End Sub
    ''' <summary>
    ''' Sums the widths of the columns before Colname in collection order. If no column has that
    ''' name, it returns the total width of all columns.
    ''' </summary>
    Public Function LsvColumnGetX(Lsv As ListView, Colname As String) As Integer
        Dim retval As Integer
        For Each Col As ColumnHeader In Lsv.Columns
            If Col.Name = Colname Then Exit For
            retval += Col.Width
        Next
        Return retval
    End Function
    ''' <summary>
    ''' Adds an item with one subitem per column, each named after its column, so SubItems(name)
    ''' lookups work. Tracing the swapped temporaries: by default each subitem keeps the ListView's
    ''' own fore and back colours, and Reversecolor exchanges them.
    ''' </summary>
    Public Function LsvItemAdd(ByRef Lsv As ListView,
                               Optional Reversecolor As Boolean = False,
                               Optional TagTemp As String = "") As ListViewItem
        Dim LsvItem As New ListViewItem
        LsvItem.Tag = TagTemp
        LsvItem.Name = Lsv.Columns(0).Name
        Dim BackColorTemp As Color = Lsv.ForeColor
        Dim ForeColorTemp As Color = Lsv.BackColor
        For Each Col As ColumnHeader In Lsv.Columns
            ' Column 0 uses the subitem the item already owns. For later columns a subitem is
            ' appended first, so the With block below always targets the newest one.
            If Col.Index > 0 Then LsvItem.SubItems.Add("")
            With LsvItem.SubItems(LsvItem.SubItems.Count - 1)
                .Name = Col.Name
                If Reversecolor Then
                    .ForeColor = ForeColorTemp
                    .BackColor = BackColorTemp
                Else
                    .ForeColor = BackColorTemp
                    .BackColor = ForeColorTemp
                End If
            End With
        Next
        Lsv.Items.Add(LsvItem)
        Return LsvItem
    End Function
    ''' <summary>
    ''' An empty key gives -1, a numeric key is taken as the index itself, and any other key is
    ''' looked up in SmallImageList. For example, "3" gives 3. If ImageFlag is set and nothing was
    ''' found, the "Blank" image is used instead.
    ''' </summary>
    Public Function LsvImageindex(Lsv As ListView,
                                  ImageIndexKey As String,
                                  ImageFlag As Boolean) As Integer
        Dim Ret As Integer = -1
        Select Case True
            Case ImageIndexKey = String.Empty
            Case IsNumeric(ImageIndexKey) : Ret = CInt(ImageIndexKey)
            Case Else : Ret = ImageListGetIndex(Lsv.SmallImageList, ImageIndexKey)
        End Select
        If ImageFlag And Ret = -1 Then Ret = ImageListGetIndex(Lsv.SmallImageList, "Blank")
        Return Ret
    End Function
    Public Sub LsvColAdd(ByRef Lsv As ListView,
                         Optional NameTemp As String = "",
                         Optional TextTemp As String = "",
                         Optional WidthTemp As Integer = 60,
                         Optional TextalignTemp As HorizontalAlignment = HorizontalAlignment.Left,
                         Optional Imagekey As String = "",
                         Optional ImageFlag As Boolean = False)
        Dim LsvCol As ColumnHeader = Lsv.Columns.Add(NameTemp, TextTemp, WidthTemp, TextalignTemp, Imagekey)
        LsvCol.Tag = Val(ImageFlag)
    End Sub
    ''' <summary>
    ''' IndexKey is either a column index or a column name. The widths of all other columns are
    ''' summed, plus 4 and the scroll bar width when ScrollBarsFlag is set. With "-1", no column is
    ''' excluded and the total becomes the ListView width. Otherwise the chosen column takes the
    ''' leftover space: for a 400 px list with other columns of 100 and 120, the sum is 224 and the
    ''' column gets 176. If the other columns already exceed the width, nothing changes.
    ''' </summary>
    Public Sub LsvColWidth(ByRef Lsv As ListView, IndexKey As String, Optional ScrollBarsFlag As Boolean = False)
        Dim ColX As Integer
        Dim Width As Integer
        If Lsv.Columns.Count > 0 Then
            If IsNumeric(IndexKey) Then
                ColX = CInt(IndexKey)
            Else
                ColX = Lsv.Columns(IndexKey).Index
            End If
            'CalcWidth
            For X As Integer = 0 To Lsv.Columns.Count - 1
                If X = ColX Then Continue For
                Width += Lsv.Columns(X).Width
            Next
            Width += 4
            If ScrollBarsFlag Then Width += SystemInformation.VerticalScrollBarWidth
            If IndexKey = "-1" Then            'Return totalwidth
                Lsv.Width = Width
            Else
                If Lsv.Columns.Count > 0 And Width <= Lsv.Width Then Lsv.Columns(ColX).Width = Lsv.Width - Width
            End If
        End If
    End Sub
    ''' <summary>
    ''' Width is 4, plus the scroll bar width when Scrollable, plus every column width.
    ''' </summary>
    Public Sub LsvAutoSizeWidth(Lsv As ListView)
        If Lsv.Columns.Count > 0 Then
            Dim ColWidth As Integer = 4
            If Lsv.Scrollable Then ColWidth += SystemInformation.VerticalScrollBarWidth
            For X As Integer = 0 To Lsv.Columns.Count - 1
                ColWidth += Lsv.Columns(X).Width
            Next
            Lsv.Width = ColWidth
        End If
    End Sub
    ''' <summary>
    ''' Each row is counted as 18 px, plus 20 px when a header is shown. Any HeaderStyle other than
    ''' None counts as a header, because None is zero. For example, five items with a header give
    ''' 110. An empty list keeps its current height.
    ''' </summary>
    Public Sub LsvAutoSizeHeight(Lsv As ListView)
        Dim LsvHeight As Integer
        If Lsv.Items.Count > 0 Then
            If Lsv.HeaderStyle Then LsvHeight = 20
            LsvHeight += (Lsv.Items.Count * 18)
            Lsv.Height = LsvHeight
        End If
    End Sub
    ''' <summary>
    ''' Indexes past the end are ignored. Clearing first leaves only the target item selected, and
    ''' the list then scrolls to it.
    ''' </summary>
    Public Sub LsvSelect(ByRef Lsv As ListView, Index As Integer)
        If Lsv.Items.Count > 0 Then
            If Index <= Lsv.Items.Count - 1 Then
                Lsv.SelectedItems.Clear()
                Lsv.Items(Index).Selected = True
                Lsv.EnsureVisible(Index)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Selects and scrolls to the first item whose Tag text equals Tag. Every item needs a Tag;
    ''' LsvItemAdd sets an empty one by default.
    ''' </summary>
    Public Sub LsvSelectByTag(ByRef Lsv As ListView, Tag As String)
        If Lsv.Items.Count > 0 Then
            For Each Itm As ListViewItem In Lsv.Items
                If Itm.Tag.ToString = Tag Then
                    Lsv.SelectedItems.Clear()
                    Itm.Selected = True
                    Itm.EnsureVisible()
                    Exit For
                End If
            Next
        End If
    End Sub

End Module
