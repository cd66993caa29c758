''' <summary>
''' Extension and helper routines for ListViewEx and its rows. They set and read subitem text and
''' images through window messages, restyle and search rows, and install owner drawing.
''' LsvExSetOwnerDraw must run first so that both draw events reach the shared OwnerDraw routine.
''' OwnerDraw reads the image lists stored on the control and splits each cell's text around a
''' marker character into visible text and an image key.
''' </summary>
Public Module ModListViewEx

    <System.Runtime.CompilerServices.Extension>
    Public Sub LsvSubitem(ByRef Item As ListViewItem, ByVal IndexKey As String, _
                          ByVal Text As String, Optional ByVal ImageIndexKey As String = "")
        ' IndexKey is either a numeric column position or a column name, so "2" and a column named
        ' "Price" both resolve to a column index.
        Dim Index As Integer
        If IsNumeric(IndexKey) Then
            Index = CInt(IndexKey)
        Else
            Index = Item.ListView.Columns.Item(IndexKey).Index
        End If
        ' The column's Tag acts as a Boolean flag marking columns that also show an image, which
        ' the native LVM_SETITEM call sets together with the text.
        If CBool(Item.ListView.Columns.Item(Index).Tag) Then
            Dim ImageIndex As Integer = LsvImageindex(Item.ListView, ImageIndexKey, True)
            Dim Lvi As ListViewEx.ListViewExItem
            Lvi = New ListViewEx.ListViewExItem()
            Lvi.iItem = Item.Index
            Lvi.iSubItem = Index
            Lvi.pszText = Text
            Lvi.mask = ListViewEx.LvifMask.LVIF_TEXT Or ListViewEx.LvifMask.LVIF_IMAGE
            Lvi.iImage = ImageIndex
            ListViewEx.SendMessage(Item.ListView.Handle, ListViewEx.LvmMessage.LVM_SETITEM, 0, Lvi)
        End If

        ' The managed subitem text is set in every case, so managed reads of the text return it
        ' whether or not the native call was made.
        Item.SubItems.Item(Index).Text = Text

    End Sub

    Public Function LsvSubitemGet(ByVal Item As ListViewItem, _
                                  ByVal IndexKey As String) _
                                  As ListViewEx.ListViewExItem
        Dim Index As Integer
        If IsNumeric(IndexKey) Then
            Index = CInt(IndexKey)
        Else
            Index = Item.ListView.Columns.Item(IndexKey).Index
        End If
        Dim Lvi As ListViewEx.ListViewExItem
        Lvi = New ListViewEx.ListViewExItem()
        Lvi.iItem = Item.Index
        Lvi.iSubItem = Index
        Lvi.mask = ListViewEx.LvifMask.LVIF_TEXT Or ListViewEx.LvifMask.LVIF_IMAGE
        ' LVM_GETITEM fills the same structure in place, so the returned value carries whatever
        ' the control reports for that row and column.
        ListViewEx.SendMessage(Item.ListView.Handle, ListViewEx.LvmMessage.LVM_GETITEM, 0, Lvi)
        Return Lvi

    End Function

    Public Sub LsvSubitemStyle(ByVal Item As ListViewItem)

        ' Without this, the row's own style overrides each subitem's Font and colors.
        Item.UseItemStyleForSubItems = False

        Dim SubIndex As Integer
        ' Copies the first subitem's font and colors to subitems 1 through Columns.Count - 1,
        ' which requires at least that many subitems.
        For SubIndex = 1 To Item.ListView.Columns.Count - 1
            Item.SubItems.Item(SubIndex).Font = Item.SubItems(0).Font
            Item.SubItems.Item(SubIndex).BackColor = Item.SubItems(0).BackColor
            Item.SubItems.Item(SubIndex).ForeColor = Item.SubItems(0).ForeColor
        Next

    End Sub

    Public Sub LsvSubitemsSetBackground(ByVal Item As ListViewItem, _
                                        ByVal Color As Color)
        Dim Cl As ColumnHeader
        For Each Cl In Item.ListView.Columns
            ' Subitems are looked up by column Name, so each subitem needs the same Name as its
            ' column.
            Item.SubItems(Cl.Name).BackColor = Color
        Next
    End Sub

    Public Function LsvExFind(ByVal LsvEx As ListViewEx, ByVal Target As String) As List(Of Integer)
        Dim Indexs As New List(Of Integer)
        Dim Lsvi As ListViewItem
        Dim Sub1 As ListViewItem.ListViewSubItem
        For Each Lsvi In LsvEx.Items
            For Each Sub1 In Lsvi.SubItems
                If Sub1.Text = Target Then
                    Indexs.Add(Lsvi.Index)
                    ' Leaving the inner loop after the first match adds each row index at most
                    ' once, even when several cells equal Target exactly.
                    Exit For
                End If
            Next
        Next
        Return Indexs
    End Function

    Public Function LsvExFindTag(ByVal LsvEx As ListViewEx, ByVal Target As String, ByVal MatchCase As Boolean) As List(Of Integer)
        Dim Indexs As New List(Of Integer)
        Dim Lsvi As ListViewItem
        For Each Lsvi In LsvEx.Items
            ' With MatchCase False, a non-null Tag also matches after both sides are upper-cased,
            ' so "abc" matches "ABC".
            If Lsvi.Tag = Target OrElse (Not MatchCase AndAlso Lsvi.Tag IsNot Nothing AndAlso Lsvi.Tag.toupper = Target.ToUpper) Then Indexs.Add(Lsvi.Index)
        Next
        Return Indexs
    End Function

    Public Sub LsvExSetOwnerDraw(ByVal LsvEx As ListViewEx, _
                                 ByVal RowHeight As Integer, _
                                 ByVal ImageLists() As ImageList)

        Dim Il As New ImageList
        ' The dummy small image list sets the row height, since rows grow to fit its image height.
        Il.ImageSize = New Size(16, RowHeight)
        LsvEx.SmallImageList = Il
        LsvEx.OwnerDraw = True
        LsvEx.ImageLists = ImageLists
        AddHandler LsvEx.DrawColumnHeader, AddressOf LsvEx_OwnerDrawColumnHeader
        AddHandler LsvEx.DrawSubItem, AddressOf LsvEx_OwnerDrawSubItem

    End Sub

    Private Sub LsvEx_OwnerDrawColumnHeader(ByVal sender As Object, _
                                            ByVal e As DrawListViewColumnHeaderEventArgs)
        Dim LsvEx As ListViewEx = sender
        OwnerDraw(LsvEx, LsvEx.Columns.Item(e.ColumnIndex).Text, e.Bounds, e)
    End Sub

    Private Sub LsvEx_OwnerDrawSubItem(ByVal sender As Object, _
                                       ByVal e As DrawListViewSubItemEventArgs)
        Dim LsvEx As ListViewEx = sender
        OwnerDraw(LsvEx, e.SubItem.Text, e.Bounds, e)
    End Sub

    '文字+符号可用obj.Text("文字" & ChrW(1422) & "符号")表示，显示为文字+符号。第一个代表左边的文字，第二个代表右边阔文字可选
    Private Sub OwnerDraw(ByVal LsvEx As ListViewEx, _
                         ByVal ItemText As String, _
                         ByVal Bounds As Rectangle, _
                         ByVal e As Object)

        ' e is late-bound so both header and subitem event args work here, as both expose
        ' Graphics, DrawBackground and DrawDefault.
        If ItemText.Contains(CharListviewOwnerDraw) AndAlso LsvEx.ImageLists IsNot Nothing Then
            Dim Ary() As String = ItemText.Split(CharListviewOwnerDraw(0))
            Dim ItemSide As String = Ary(0)
            Dim ItemKey As String = Ary(1)
            Dim Il As ImageList
            For Each Il In LsvEx.ImageLists
                ' The image lists are searched in order, and the first one holding the key draws
                ' the image.
                Dim Index As Integer = Il.Images.IndexOfKey(ItemKey)
                If Not Index < 0 Then
                    Dim PntX As Integer
                    If ItemSide = "" Then
                        ' With no text before the marker, the image is centred: X 10, width 100
                        ' and image width 16 give 10 + 42 = 52.
                        PntX = (Bounds.Location.X + (Bounds.Width - Il.ImageSize.Width) / 2)
                    Else
                        PntX = Bounds.Location.X + 2
                    End If
                    ' Vertical centring minus one pixel: Y 0, height 20 and image height 16 give
                    ' 1.
                    Dim PntY As Integer = CInt(Bounds.Location.Y + (Bounds.Height - Il.ImageSize.Height) / 2 - 1)
                    Dim Pnt As New PointF(PntX, PntY)
                    e.DrawBackground()
                    e.Graphics.DrawImage(Il.Images.Item(ItemKey), Pnt)

                    If Not ItemSide = "" Then
                        Dim Brush As System.Drawing.Brush = New System.Drawing.SolidBrush(LsvEx.ForeColor)
                        '将文本相对于Bounds居中显示
                        Dim Sf As New StringFormat()
                        Sf.LineAlignment = StringAlignment.Center
                        Sf.Alignment = StringAlignment.Near
                        Sf.Trimming = StringTrimming.EllipsisCharacter
                        Dim Size As SizeF = e.Graphics.MeasureString(ItemText, LsvEx.Font)
                        Dim ItemX As Integer = Bounds.Location.X
                        Dim ItemY As Integer = Bounds.Location.Y + (Bounds.Height - Size.Height) / 2
                        Dim SepX As Integer = 4
                        ' The text starts after the image plus a 4-pixel gap, and its width leaves
                        ' room for the gap on both sides: width 100 and image 16 give 76.
                        Dim ItemLeft As Integer = ItemX + Il.ImageSize.Width + SepX
                        Dim ItemWidth As Integer = Bounds.Width - Il.ImageSize.Width - SepX * 2
                        Dim ItemTop As Integer = ItemY
                        Dim Rect As New Rectangle(ItemLeft, ItemY, ItemWidth, Size.Height)
                        e.Graphics.DrawString(ItemSide, LsvEx.Font, Brush, Rect, Sf)
                        Brush.Dispose()
                    End If
                    Exit For
                End If

            Next

        Else
            e.DrawDefault = True
        End If

    End Sub

End Module
