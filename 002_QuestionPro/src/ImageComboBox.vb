''' <summary>
''' A drop-down list that draws each ImageComboBoxItem with its image from ImageList, left of the
''' text. Other items are drawn as text only.
''' </summary>
Public Class ImageComboBox
    Inherits ComboBox

    Public Property ImageList As ImageList

    Public Sub New()
        DrawMode = DrawMode.OwnerDrawFixed
    End Sub

    Protected Overrides Sub OnDrawItem(e As DrawItemEventArgs)
        e.DrawBackground()
        If e.Index >= 0 Then
            Dim Item As Object = Items(e.Index)
            Dim TextLeft As Integer = e.Bounds.Left
            If ImageList IsNot Nothing Then
                Dim Cbi As ImageComboBoxItem = TryCast(Item, ImageComboBoxItem)
                If Cbi IsNot Nothing AndAlso Cbi.ImageIndex >= 0 AndAlso Cbi.ImageIndex < ImageList.Images.Count Then
                    ImageList.Draw(e.Graphics, e.Bounds.Left + 1, e.Bounds.Top + (e.Bounds.Height - ImageList.ImageSize.Height) \ 2, Cbi.ImageIndex)
                End If
                ' Text lines up after the image slot, whether or not the item has an image.
                TextLeft += ImageList.ImageSize.Width + 3
            End If
            Dim TextBounds As New Rectangle(TextLeft, e.Bounds.Top, Math.Max(0, e.Bounds.Right - TextLeft), e.Bounds.Height)
            TextRenderer.DrawText(e.Graphics, Item.ToString, e.Font, TextBounds, e.ForeColor, TextFormatFlags.VerticalCenter Or TextFormatFlags.EndEllipsis Or TextFormatFlags.NoPrefix)
        End If
        e.DrawFocusRectangle()
        MyBase.OnDrawItem(e)
    End Sub

End Class

''' <summary>
''' An ImageComboBox entry: Text is shown, ImageIndex points into the combo's ImageList (-1 for
''' none), and ItemData and Tag carry the caller's values.
''' </summary>
Public Class ImageComboBoxItem

    Public Property Text As String
    Public Property ImageIndex As Integer
    Public Property ItemData As Integer
    Public Property Tag As String

    Public Sub New(ByVal Text As String, ByVal ImageIndex As Integer, ByVal ItemData As Integer, ByVal Tag As String)
        Me.Text = Text
        Me.ImageIndex = ImageIndex
        Me.ItemData = ItemData
        Me.Tag = Tag
    End Sub

    Public Overrides Function ToString() As String
        Return Text
    End Function

End Class
