' Stand-in for DevComponents DotNetBar, written for this project from the way FrmMain uses it.
' This file: the Metro form, the MetroShell (a ToolStrip that shows the items), the app button, the
' renderer that draws them in the StyleManager colours, and the ItemPanel.
Imports System.ComponentModel

Namespace DevComponents.DotNetBar.Metro

    Public Structure Thickness
        Public Property Left As Double
        Public Property Top As Double
        Public Property Right As Double
        Public Property Bottom As Double

        Public Sub New(Left As Double, Top As Double, Right As Double, Bottom As Double)
            Me.Left = Left
            Me.Top = Top
            Me.Right = Right
            Me.Bottom = Bottom
        End Sub
    End Structure

    ''' <summary>The main form. A plain Form: Sizable = False gives it a fixed border.</summary>
    Public Class MetroAppForm
        Inherits Form

        Private mSizable As Boolean = True

        ''' <summary>Kept only; the form keeps the system border.</summary>
        Public Property BorderThickness As Thickness

        Public Property Sizable As Boolean
            Get
                Return mSizable
            End Get
            Set(value As Boolean)
                mSizable = value
                If value Then
                    FormBorderStyle = FormBorderStyle.Sizable
                Else
                    FormBorderStyle = FormBorderStyle.FixedSingle
                End If
            End Set
        End Property

        ''' <summary>Mono gives a fixed border its size as both the least and the largest size, so the
        ''' window manager cannot maximize it: a maximized form takes the working area itself.</summary>
        Protected Overrides Sub OnLoad(e As EventArgs)
            If WindowState = FormWindowState.Maximized Then Bounds = Screen.FromControl(Me).WorkingArea
            MyBase.OnLoad(e)
        End Sub
    End Class

    ''' <summary>The strings of the shell's own menus. The stand-in has no such menus, so they
    ''' are only kept.</summary>
    Public Class MetroShellSystemText
        Public Property MaximizeRibbonText As String
        Public Property MinimizeRibbonText As String
        Public Property QatAddItemText As String
        Public Property QatCustomizeMenuLabel As String
        Public Property QatCustomizeText As String
        Public Property QatDialogAddButton As String
        Public Property QatDialogCancelButton As String
        Public Property QatDialogCaption As String
        Public Property QatDialogCategoriesLabel As String
        Public Property QatDialogOkButton As String
        Public Property QatDialogPlacementCheckbox As String
        Public Property QatDialogRemoveButton As String
        Public Property QatPlaceAboveRibbonText As String
        Public Property QatPlaceBelowRibbonText As String
        Public Property QatRemoveItemText As String
    End Class

    ''' <summary>The command bar at the top of the form. It hosts a ToolStrip docked at its top
    ''' and puts one ToolStripItem on it for each of its Items.</summary>
    Public Class MetroShell
        Inherits Control

        Private ReadOnly Strip As New ToolStrip()
        Private ReadOnly mItems As SubItemsCollection

        Public Sub New()
            mItems = New SubItemsCollection(Nothing, Me)
            With Strip
                .Dock = DockStyle.Top
                .GripStyle = ToolStripGripStyle.Hidden
                .ShowItemToolTips = True
                .Padding = New Padding(2, 2, 2, 3)
                .Renderer = MetroRenderer.Instance
                .Font = Font
                .AutoSize = False
            End With
            Controls.Add(Strip)
        End Sub

        Public ReadOnly Property Items As SubItemsCollection
            Get
                Return mItems
            End Get
        End Property

        Public ReadOnly Property BackgroundStyle As New ElementStyle()
        Public ReadOnly Property SystemText As New MetroShellSystemText()

        ' Kept only: the stand-in draws no caption, help or settings button and no key tips,
        ' and the strip uses the shell's Font.
        Public Property CaptionVisible As Boolean
        Public Property HelpButtonText As String
        Public Property HelpButtonVisible As Boolean = True
        Public Property SettingsButtonVisible As Boolean = True
        Public Property KeyTipsFont As Font
        Public Property TabStripFont As Font

        ''' <summary>Builds the strip again from Items; called on every change to the items.</summary>
        Friend Sub RefreshItems()
            Strip.SuspendLayout()
            Strip.Items.Clear()
            For Each Item As BaseItem In mItems
                Strip.Items.Add(Item.CreateView(False))
            Next
            Strip.ResumeLayout(True)
            FitStrip()
        End Sub

        ''' <summary>Makes the strip as high as its highest item. The strip does not size itself:
        ''' Mono's ToolStrip keeps a one-line height even for items with 32-pixel images.</summary>
        Friend Sub FitStrip()
            Dim H = 25
            For Each T As ToolStripItem In Strip.Items
                H = Math.Max(H, T.GetPreferredSize(Size.Empty).Height + T.Margin.Vertical + Strip.Padding.Vertical)
            Next
            Strip.Height = H
        End Sub

        Protected Overrides Sub OnFontChanged(e As EventArgs)
            MyBase.OnFontChanged(e)
            Strip.Font = Font
            FitStrip()
        End Sub
    End Class

    ''' <summary>The File button. It always opens its SubItems as a drop-down; ShowSubItems only
    ''' says whether the drop-down arrow is drawn. It is drawn filled with the base colour.</summary>
    Public Class MetroAppButton
        Inherits ButtonItem

        Private mShowSubItems As Boolean = True

        Public Property AutoExpandOnClick As Boolean = True
        Public Property CanCustomize As Boolean = True

        Public Property ShowSubItems As Boolean
            Get
                Return mShowSubItems
            End Get
            Set(value As Boolean)
                mShowSubItems = value
                Dim Dd = TryCast(View, ToolStripDropDownButton)
                If Dd IsNot Nothing Then Dd.ShowDropDownArrow = value
            End Set
        End Property

        Protected Overrides ReadOnly Property HasDropDown As Boolean
            Get
                Return True
            End Get
        End Property

        Protected Friend Overrides Sub ApplyLook(InDropDown As Boolean)
            MyBase.ApplyLook(InDropDown)
            View.Tag = Me
            Dim Dd = TryCast(View, ToolStripDropDownButton)
            If Dd IsNot Nothing Then Dd.ShowDropDownArrow = mShowSubItems
        End Sub
    End Class

    ''' <summary>Draws the strip and its drop-downs flat in the StyleManager colours: canvas colour
    ''' behind, the base colour (lightened) under the item the mouse is on.</summary>
    Friend Class MetroRenderer
        Inherits ToolStripProfessionalRenderer

        Friend Shared ReadOnly Instance As New MetroRenderer()

        Private Sub New()
            RoundedEdges = False
        End Sub

        ''' <summary>Part of A mixed with the rest of B.</summary>
        Private Shared Function Mix(A As Color, B As Color, Part As Double) As Color
            Return Color.FromArgb(CInt(A.R * Part + B.R * (1 - Part)), CInt(A.G * Part + B.G * (1 - Part)), CInt(A.B * Part + B.B * (1 - Part)))
        End Function

        Private Shared Function IsAppButton(Item As ToolStripItem) As Boolean
            Return TypeOf Item.Tag Is MetroAppButton AndAlso Not Item.IsOnDropDown
        End Function

        Protected Overrides Sub OnRenderToolStripBackground(e As ToolStripRenderEventArgs)
            Using B As New SolidBrush(StyleManager.CanvasColor)
                e.Graphics.FillRectangle(B, e.AffectedBounds)
            End Using
        End Sub

        Protected Overrides Sub OnRenderImageMargin(e As ToolStripRenderEventArgs)
            Using B As New SolidBrush(Mix(StyleManager.BaseColor, StyleManager.CanvasColor, 0.08))
                e.Graphics.FillRectangle(B, e.AffectedBounds)
            End Using
        End Sub

        Protected Overrides Sub OnRenderToolStripBorder(e As ToolStripRenderEventArgs)
            Dim S = e.ToolStrip
            Using P As New Pen(StyleManager.BaseColor)
                If TypeOf S Is ToolStripDropDown Then
                    e.Graphics.DrawRectangle(P, 0, 0, S.Width - 1, S.Height - 1)
                Else
                    e.Graphics.DrawLine(P, 0, S.Height - 1, S.Width, S.Height - 1)
                End If
            End Using
        End Sub

        Protected Overrides Sub OnRenderButtonBackground(e As ToolStripItemRenderEventArgs)
            FillItem(e)
        End Sub

        Protected Overrides Sub OnRenderDropDownButtonBackground(e As ToolStripItemRenderEventArgs)
            FillItem(e)
        End Sub

        Protected Overrides Sub OnRenderMenuItemBackground(e As ToolStripItemRenderEventArgs)
            FillItem(e)
        End Sub

        Private Sub FillItem(e As ToolStripItemRenderEventArgs)
            Dim Item = e.Item
            Dim Base = StyleManager.BaseColor
            Dim Fill = Color.Empty
            If IsAppButton(Item) Then
                Fill = Base
                If Item.Selected OrElse Item.Pressed Then Fill = Mix(Base, Color.Black, 0.8)
            ElseIf Item.Enabled AndAlso Item.Pressed Then
                Fill = Mix(Base, StyleManager.CanvasColor, 0.45)
            ElseIf Item.Enabled AndAlso Item.Selected Then
                Fill = Mix(Base, StyleManager.CanvasColor, 0.2)
            End If
            If Fill.IsEmpty Then Exit Sub

            Dim R As New Rectangle(Point.Empty, Item.Size)
            If Item.IsOnDropDown Then R = New Rectangle(2, 0, Item.Width - 3, Item.Height)
            Using B As New SolidBrush(Fill)
                e.Graphics.FillRectangle(B, R)
            End Using
        End Sub

        Protected Overrides Sub OnRenderItemText(e As ToolStripItemTextRenderEventArgs)
            If IsAppButton(e.Item) Then e.TextColor = Color.White
            MyBase.OnRenderItemText(e)
        End Sub
    End Class

End Namespace

Namespace DevComponents.DotNetBar

    ''' <summary>A panel for other controls (FrmMain puts its file list in one). A plain Panel: the
    ''' extra settings are only kept.</summary>
    Public Class ItemPanel
        Inherits Panel

        Public ReadOnly Property BackgroundStyle As New ElementStyle()
        Public Property ContainerControlProcessDialogKey As Boolean
        Public Property LicenseKey As String = ""
        Public Property MultiLine As Boolean
    End Class

End Namespace
