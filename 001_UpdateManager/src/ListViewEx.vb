''' <summary>
''' A ListView whose check boxes can act as radio buttons, and whose sub-items can show an image
''' from SmallImageList. SendMessage takes the list-view item messages in managed code, so the
''' images are drawn here rather than by the native control.
''' </summary>
Public Class ListViewEx
    Inherits ListView

    Public Enum EnumCheckboxStyle
        None
        Radio
        AllClears
        AllClearsNoneAllowed
        OneOrNone
    End Enum

    Public Enum LvifMask
        LVIF_TEXT = &H1
        LVIF_IMAGE = &H2
    End Enum

    Public Enum LvmMessage
        LVM_GETITEM = &H1005
        LVM_SETITEM = &H1006
    End Enum

    Public Structure ListViewExItem
        Dim mask As Integer
        Dim iItem As Integer
        Dim iSubItem As Integer
        Dim pszText As String
        Dim iImage As Integer
    End Structure

    Public Property CheckboxFromSelected As Boolean
    Public Property CheckboxStyle As EnumCheckboxStyle
    Public Property Initialized As Boolean
    Public Property ReportEndOfPage As Boolean
    Public Property ReportFromContent As Boolean
    Public Property ImageLists As ImageList()

    Private SubItemImages As New Dictionary(Of ListViewItem.ListViewSubItem, Integer)
    Private Checking As Boolean

    ''' <summary>
    ''' LVM_SETITEM sets the text and image of a cell, LVM_GETITEM reads them back (image -1 when
    ''' none). Returns 1 when the list view and cell exist, else 0.
    ''' </summary>
    Public Shared Function SendMessage(ByVal hWnd As IntPtr, ByVal Msg As LvmMessage, ByVal wParam As Integer, ByRef Lvi As ListViewExItem) As Integer
        Dim LsvEx As ListViewEx = TryCast(Control.FromHandle(hWnd), ListViewEx)
        If LsvEx Is Nothing OrElse Lvi.iItem < 0 OrElse Lvi.iItem >= LsvEx.Items.Count Then Return 0
        Dim Item As ListViewItem = LsvEx.Items(Lvi.iItem)
        If Lvi.iSubItem >= Item.SubItems.Count Then Return 0
        Dim SubItem As ListViewItem.ListViewSubItem = Item.SubItems(Lvi.iSubItem)
        If Msg = LvmMessage.LVM_SETITEM Then
            If Lvi.mask And LvifMask.LVIF_TEXT Then SubItem.Text = Lvi.pszText
            If Lvi.mask And LvifMask.LVIF_IMAGE Then
                LsvEx.SubItemImages(SubItem) = Lvi.iImage
                LsvEx.OwnerDraw = True
                LsvEx.Invalidate()
            End If
        Else
            Lvi.pszText = SubItem.Text
            If Not LsvEx.SubItemImages.TryGetValue(SubItem, Lvi.iImage) Then Lvi.iImage = If(Lvi.iSubItem = 0, Item.ImageIndex, -1)
        End If
        Return 1
    End Function

    Protected Overrides Sub OnDrawColumnHeader(e As DrawListViewColumnHeaderEventArgs)
        e.DrawDefault = True
        MyBase.OnDrawColumnHeader(e)
    End Sub

    Protected Overrides Sub OnDrawItem(e As DrawListViewItemEventArgs)
        e.DrawDefault = (View <> View.Details)
        MyBase.OnDrawItem(e)
    End Sub

    Protected Overrides Sub OnDrawSubItem(e As DrawListViewSubItemEventArgs)
        Dim ImageIndex As Integer
        If SubItemImages.TryGetValue(e.SubItem, ImageIndex) AndAlso SmallImageList IsNot Nothing AndAlso ImageIndex >= 0 AndAlso ImageIndex < SmallImageList.Images.Count Then
            e.DrawBackground()
            Dim Img As Image = SmallImageList.Images(ImageIndex)
            e.Graphics.DrawImage(Img, e.Bounds.X + 2, e.Bounds.Y + (e.Bounds.Height - Img.Height) \ 2)
            Dim TextBounds As New Rectangle(e.Bounds.X + Img.Width + 4, e.Bounds.Y, Math.Max(0, e.Bounds.Width - Img.Width - 4), e.Bounds.Height)
            TextRenderer.DrawText(e.Graphics, e.SubItem.Text, e.SubItem.Font, TextBounds, e.SubItem.ForeColor, TextFormatFlags.VerticalCenter Or TextFormatFlags.EndEllipsis)
        Else
            e.DrawDefault = True
            MyBase.OnDrawSubItem(e)
        End If
    End Sub

    Protected Overrides Sub OnItemChecked(e As ItemCheckedEventArgs)
        If Not Checking And e.Item.Checked Then
            Checking = True
            For Each Item As ListViewItem In CheckedItems.Cast(Of ListViewItem).ToList
                Select Case CheckboxStyle
                    Case EnumCheckboxStyle.Radio, EnumCheckboxStyle.OneOrNone
                        ' Only the item just checked stays checked.
                        If Item IsNot e.Item Then Item.Checked = False
                    Case EnumCheckboxStyle.AllClears, EnumCheckboxStyle.AllClearsNoneAllowed
                        ' The first item stands for all: it clears the others, and they clear it.
                        If Item IsNot e.Item And (e.Item.Index = 0 Or Item.Index = 0) Then Item.Checked = False
                End Select
            Next
            Checking = False
        ElseIf Not Checking And CheckedItems.Count = 0 Then
            ' A radio list keeps its one checked item, and an all-clears list falls back to the first.
            Checking = True
            If CheckboxStyle = EnumCheckboxStyle.Radio Then e.Item.Checked = True
            If CheckboxStyle = EnumCheckboxStyle.AllClears Then Items(0).Checked = True
            Checking = False
        End If
        MyBase.OnItemChecked(e)
    End Sub

    Protected Overrides Sub OnItemSelectionChanged(e As ListViewItemSelectionChangedEventArgs)
        If CheckboxFromSelected And CheckBoxes And e.IsSelected Then e.Item.Checked = True
        MyBase.OnItemSelectionChanged(e)
    End Sub

    ''' <summary>
    ''' Prints the list through ModListViewExReport.ReportPrint, on a report heading with the date,
    ''' the page number and the list's Tag as title.
    ''' </summary>
    Public Sub Print(ByRef PdocSave As System.Drawing.Printing.PrintDocument, ByVal PrintAction As System.Drawing.Printing.PrintAction, ByVal HorizontalGridlines As Boolean, ByVal VerticalGridlines As Boolean)
        Dim Report As New ModListViewExReport.StructReport With {
            .Layout = ModListViewExReport.EnumReportHeading.Report,
            .HorizontalGridlines = HorizontalGridlines,
            .VerticalGridlines = VerticalGridlines}
        ModListViewExReport.ReportPrint(Me, PdocSave, PrintAction, Report)
    End Sub

    ''' <summary>
    ''' Reorders Groups by each group's Tag text, or its Header where it has no Tag. The items stay
    ''' in their groups.
    ''' </summary>
    Public Sub SortGroups(ByVal Order As SortOrder)
        If Order = SortOrder.None Then Exit Sub
        Dim Sorted As ListViewGroup() = Groups.Cast(Of ListViewGroup).OrderBy(Function(G) If(G.Tag Is Nothing, G.Header, G.Tag.ToString), StringComparer.Ordinal).ToArray
        If Order = SortOrder.Descending Then Array.Reverse(Sorted)
        BeginUpdate()
        Groups.Clear()
        Groups.AddRange(Sorted)
        EndUpdate()
    End Sub

End Class

''' <summary>
''' Sorts list items by the text of one column.
''' </summary>
Public Class ListViewItemComparer
    Implements IComparer

    Private Col As Integer

    Public Sub New(ByVal Column As Integer)
        Col = Column
    End Sub

    Public Function Compare(x As Object, y As Object) As Integer Implements IComparer.Compare
        Return String.Compare(CType(x, ListViewItem).SubItems(Col).Text, CType(y, ListViewItem).SubItems(Col).Text)
    End Function
End Class
