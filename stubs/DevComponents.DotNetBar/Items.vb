' Stand-in for DevComponents DotNetBar, written for this project from the way FrmMain uses it.
' This file: the items (BaseItem, ButtonItem, LabelItem) and their SubItems collection.
' An item is not a control. The MetroShell shows each item as a ToolStripItem (its View); the item
' copies every property change to its View, and raises Click when the View is clicked.
Imports System.ComponentModel
Imports System.Collections.ObjectModel

Namespace DevComponents.DotNetBar

    <ToolboxItem(False), DesignTimeVisible(False)>
    Public MustInherit Class BaseItem
        Inherits Component

        Private mName As String = ""
        Private mText As String = ""
        Private mTooltip As String = ""
        Private mVisible As Boolean = True
        Private mEnabled As Boolean = True
        Private ReadOnly mSubItems As SubItemsCollection

        ''' <summary>The ToolStripItem that shows this item now, Nothing while it is not shown.</summary>
        Friend View As ToolStripItem
        Friend ParentItem As BaseItem
        Friend Shell As Metro.MetroShell

        Public Event Click As EventHandler

        Public Sub New()
            mSubItems = New SubItemsCollection(Me, Nothing)
        End Sub

        Public Property Name As String
            Get
                Return mName
            End Get
            Set(value As String)
                mName = value
                If View IsNot Nothing Then View.Name = value
            End Set
        End Property

        Public Property Text As String
            Get
                Return mText
            End Get
            Set(value As String)
                mText = value
                If View IsNot Nothing Then View.Text = value
            End Set
        End Property

        Public Property Tooltip As String
            Get
                Return mTooltip
            End Get
            Set(value As String)
                mTooltip = value
                If View IsNot Nothing Then View.ToolTipText = value
            End Set
        End Property

        ''' <summary>The item's own setting; it stays True while the parent drop-down is closed.</summary>
        Public Property Visible As Boolean
            Get
                Return mVisible
            End Get
            Set(value As Boolean)
                mVisible = value
                If View IsNot Nothing Then View.Available = value
            End Set
        End Property

        Public Property Enabled As Boolean
            Get
                Return mEnabled
            End Get
            Set(value As Boolean)
                mEnabled = value
                If View IsNot Nothing Then View.Enabled = value
            End Set
        End Property

        Public ReadOnly Property SubItems As SubItemsCollection
            Get
                Return mSubItems
            End Get
        End Property

        ''' <summary>True while the drop-down with the SubItems is open; setting it opens or closes it.</summary>
        Public Property Expanded As Boolean
            Get
                Dim Dd = TryCast(View, ToolStripDropDownItem)
                Return Dd IsNot Nothing AndAlso Dd.HasDropDownItems AndAlso Dd.DropDown.Visible
            End Get
            Set(value As Boolean)
                Dim Dd = TryCast(View, ToolStripDropDownItem)
                If Dd Is Nothing OrElse Not Dd.HasDropDownItems Then Exit Property
                If value Then
                    Dd.ShowDropDown()
                Else
                    Dd.HideDropDown()
                End If
            End Set
        End Property

        Protected Overridable Sub OnClick(e As EventArgs)
            RaiseEvent Click(Me, e)
        End Sub

        ''' <summary>Makes the kind of ToolStripItem that shows this item. InDropDown is True when it
        ''' goes into a drop-down menu, False when it goes on the shell's strip.</summary>
        Protected MustOverride Function NewView(InDropDown As Boolean) As ToolStripItem

        ''' <summary>Copies the look (image, layout) to the View; the base item has none.</summary>
        Protected Friend Overridable Sub ApplyLook(InDropDown As Boolean)
        End Sub

        ''' <summary>Throws away the old View and makes a new one, with Views for all SubItems.</summary>
        Friend Function CreateView(InDropDown As Boolean) As ToolStripItem
            DropView()
            View = NewView(InDropDown)
            View.Name = mName
            View.Text = mText
            View.AutoToolTip = False
            View.ToolTipText = mTooltip
            View.Enabled = mEnabled
            View.Available = mVisible
            ApplyLook(InDropDown)
            AddHandler View.Click, AddressOf View_Click
            Dim Dd = TryCast(View, ToolStripDropDownItem)
            If Dd IsNot Nothing Then
                Dd.DropDown.Renderer = Metro.MetroRenderer.Instance
                For Each Item As BaseItem In mSubItems
                    Dd.DropDownItems.Add(Item.CreateView(True))
                Next
            End If
            Return View
        End Function

        Friend Sub DropView()
            If View Is Nothing Then Exit Sub
            RemoveHandler View.Click, AddressOf View_Click
            View.Dispose()
            View = Nothing
        End Sub

        ''' <summary>SubItems were added or removed: the shell that shows the top item builds its
        ''' Views again.</summary>
        Friend Sub SubItemsChanged()
            Dim Shell = TopShell()
            If Shell IsNot Nothing Then Shell.RefreshItems()
        End Sub

        ''' <summary>The shell that shows this item or its top parent item, or Nothing.</summary>
        Friend Function TopShell() As Metro.MetroShell
            Dim Top As BaseItem = Me
            Do While Top.ParentItem IsNot Nothing
                Top = Top.ParentItem
            Loop
            Return Top.Shell
        End Function

        Private Sub View_Click(sender As Object, e As EventArgs)
            OnClick(e)
        End Sub

        Protected Overrides Sub Dispose(disposing As Boolean)
            If disposing Then DropView()
            MyBase.Dispose(disposing)
        End Sub
    End Class

    ''' <summary>A button. On the shell's strip it is a ToolStripButton, or a ToolStripDropDownButton
    ''' when it has SubItems; inside a drop-down it is a ToolStripMenuItem.</summary>
    Public Class ButtonItem
        Inherits BaseItem

        Private mImage As Image
        Private mImagePosition As eImagePosition = eImagePosition.Top
        Private mButtonStyle As eButtonStyle = eButtonStyle.Default
        Private mPadH As Integer
        Private mPadV As Integer
        Private mFixedSize As Size = Size.Empty
        Private mScaled As Image

        Public Property ColorTable As eButtonColor = eButtonColor.Default
        Public Property KeyTips As String = ""
        Public Property Stretch As Boolean

        Public Property Image As Image
            Get
                Return mImage
            End Get
            Set(value As Image)
                mImage = value
                Relook()
            End Set
        End Property

        ''' <summary>Where the image sits on the shell's strip; Top (image above text) by default.</summary>
        Public Property ImagePosition As eImagePosition
            Get
                Return mImagePosition
            End Get
            Set(value As eImagePosition)
                mImagePosition = value
                Relook()
            End Set
        End Property

        Public Property ButtonStyle As eButtonStyle
            Get
                Return mButtonStyle
            End Get
            Set(value As eButtonStyle)
                mButtonStyle = value
                Relook()
            End Set
        End Property

        ''' <summary>Extra room around the item, split evenly on both sides.</summary>
        Public Property ImagePaddingHorizontal As Integer
            Get
                Return mPadH
            End Get
            Set(value As Integer)
                mPadH = value
                Relook()
            End Set
        End Property

        Public Property ImagePaddingVertical As Integer
            Get
                Return mPadV
            End Get
            Set(value As Integer)
                mPadV = value
                Relook()
            End Set
        End Property

        ''' <summary>When set, the image is shown scaled to this size.</summary>
        Public Property ImageFixedSize As Size
            Get
                Return mFixedSize
            End Get
            Set(value As Size)
                mFixedSize = value
                Relook()
            End Set
        End Property

        ''' <summary>True when the item is shown with a drop-down arrow on the shell's strip.</summary>
        Protected Overridable ReadOnly Property HasDropDown As Boolean
            Get
                Return SubItems.Count > 0
            End Get
        End Property

        Protected Overrides Function NewView(InDropDown As Boolean) As ToolStripItem
            If InDropDown Then Return New ToolStripMenuItem()
            If HasDropDown Then Return New ToolStripDropDownButton()
            Return New ToolStripButton()
        End Function

        Private Sub Relook()
            If View Is Nothing Then Exit Sub
            ApplyLook(TypeOf View Is ToolStripMenuItem)
            If Shell IsNot Nothing Then Shell.FitStrip()
        End Sub

        Protected Friend Overrides Sub ApplyLook(InDropDown As Boolean)
            Dim Img = mImage
            If Img IsNot Nothing AndAlso Not mFixedSize.IsEmpty Then
                If mScaled IsNot Nothing Then mScaled.Dispose()
                mScaled = New Bitmap(Img, mFixedSize)
                Img = mScaled
            End If
            View.Image = Img
            If mButtonStyle = eButtonStyle.TextOnlyAlways Then
                View.DisplayStyle = ToolStripItemDisplayStyle.Text
            Else
                View.DisplayStyle = ToolStripItemDisplayStyle.ImageAndText
            End If
            If mPadH > 0 OrElse mPadV > 0 Then
                View.Padding = New Padding(mPadH \ 2, mPadV \ 2, mPadH - mPadH \ 2, mPadV - mPadV \ 2)
            End If

            ' In a menu the image goes in the image margin at menu size; on the strip it keeps its
            ' own size and sits where ImagePosition says.
            If InDropDown Then
                View.ImageScaling = ToolStripItemImageScaling.SizeToFit
                Exit Sub
            End If
            View.ImageScaling = ToolStripItemImageScaling.None
            Select Case mImagePosition
                Case eImagePosition.Left
                    View.TextImageRelation = TextImageRelation.ImageBeforeText
                Case eImagePosition.Right
                    View.TextImageRelation = TextImageRelation.TextBeforeImage
                Case eImagePosition.Top
                    View.TextImageRelation = TextImageRelation.ImageAboveText
                Case eImagePosition.Bottom
                    View.TextImageRelation = TextImageRelation.TextAboveImage
            End Select
        End Sub
    End Class

    ''' <summary>Plain text; a ToolStripLabel on the strip or in a drop-down.</summary>
    Public Class LabelItem
        Inherits BaseItem

        Protected Overrides Function NewView(InDropDown As Boolean) As ToolStripItem
            Return New ToolStripLabel()
        End Function
    End Class

    ''' <summary>The items of a MetroShell or the SubItems of an item. Any change makes the shell
    ''' build its Views again, so items added late still show.</summary>
    Public Class SubItemsCollection
        Inherits Collection(Of BaseItem)

        Private ReadOnly mOwnerItem As BaseItem
        Private ReadOnly mOwnerShell As Metro.MetroShell
        Private mAdding As Boolean

        Friend Sub New(OwnerItem As BaseItem, OwnerShell As Metro.MetroShell)
            mOwnerItem = OwnerItem
            mOwnerShell = OwnerShell
        End Sub

        Public Sub AddRange(Items() As BaseItem)
            mAdding = True
            Try
                For Each One As BaseItem In Items
                    Add(One)
                Next
            Finally
                mAdding = False
            End Try
            Changed()
        End Sub

        Protected Overrides Sub InsertItem(index As Integer, item As BaseItem)
            MyBase.InsertItem(index, item)
            Attach(item)
            Changed()
        End Sub

        Protected Overrides Sub SetItem(index As Integer, item As BaseItem)
            Detach(Me(index))
            MyBase.SetItem(index, item)
            Attach(item)
            Changed()
        End Sub

        Protected Overrides Sub RemoveItem(index As Integer)
            Detach(Me(index))
            MyBase.RemoveItem(index)
            Changed()
        End Sub

        Protected Overrides Sub ClearItems()
            For Each One As BaseItem In Me
                Detach(One)
            Next
            MyBase.ClearItems()
            Changed()
        End Sub

        Private Sub Attach(Item As BaseItem)
            Item.ParentItem = mOwnerItem
            Item.Shell = mOwnerShell
        End Sub

        Private Sub Detach(Item As BaseItem)
            Item.ParentItem = Nothing
            Item.Shell = Nothing
            Item.DropView()
        End Sub

        Private Sub Changed()
            If mAdding Then Exit Sub
            If mOwnerShell IsNot Nothing Then
                mOwnerShell.RefreshItems()
            Else
                mOwnerItem.SubItemsChanged()
            End If
        End Sub
    End Class

End Namespace
