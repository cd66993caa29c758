' Stand-in for DevComponents DotNetBar, written for this project from the way FrmMain uses it.
' This file: the enums, the BackgroundStyle object and the StyleManager with its Metro colours.
Imports System.ComponentModel

Namespace DevComponents.DotNetBar

    Public Enum eStyle
        [Default]
        Metro
    End Enum

    ''' <summary>What a ButtonItem shows: Default and ImageAndText show image and text.</summary>
    Public Enum eButtonStyle
        [Default]
        ImageAndText
        TextOnlyAlways
    End Enum

    Public Enum eButtonColor
        [Default]
        Flat
    End Enum

    Public Enum eCornerType
        [Default]
        Square
        Rounded
    End Enum

    ''' <summary>Where the image of a ButtonItem sits against its text.</summary>
    Public Enum eImagePosition
        Left
        Right
        Top
        Bottom
    End Enum

    ''' <summary>The BackgroundStyle of MetroShell and ItemPanel. Only kept: the controls draw
    ''' square corners and a flat background whatever is set here.</summary>
    Public Class ElementStyle
        Public Property [Class] As String = ""
        Public Property CornerType As eCornerType = eCornerType.Default
    End Class

    ''' <summary>Holds the colours of the Metro look for the whole program. The MetroShell draws
    ''' with the colours of the last MetroColorParameters set on any StyleManager.</summary>
    Public Class StyleManager
        Inherits Component

        Private Shared mCurrent As New Metro.ColorTables.MetroColorGeneratorParameters(Color.White, Color.SteelBlue)

        Public Sub New()
        End Sub

        Public Sub New(Container As IContainer)
            If Container IsNot Nothing Then Container.Add(Me)
        End Sub

        ' Kept only: the look is always the flat Metro one.
        Public Property ManagerStyle As eStyle = eStyle.Metro
        Public Property ManagerColorTint As Color = Color.Empty

        Public Property MetroColorParameters As Metro.ColorTables.MetroColorGeneratorParameters
            Get
                Return mCurrent
            End Get
            Set(value As Metro.ColorTables.MetroColorGeneratorParameters)
                mCurrent = value
                RepaintForms()
            End Set
        End Property

        Friend Shared ReadOnly Property CanvasColor As Color
            Get
                If mCurrent.CanvasColor.IsEmpty Then Return Color.White
                Return mCurrent.CanvasColor
            End Get
        End Property

        Friend Shared ReadOnly Property BaseColor As Color
            Get
                If mCurrent.BaseColor.IsEmpty Then Return Color.SteelBlue
                Return mCurrent.BaseColor
            End Get
        End Property

        Private Shared Sub RepaintForms()
            For Each F As Form In Application.OpenForms
                F.Invalidate(True)
            Next
        End Sub
    End Class

End Namespace

Namespace DevComponents.DotNetBar.Metro.ColorTables

    ''' <summary>The two colours the Metro look is made from: the canvas (background) and the
    ''' base colour used for highlights.</summary>
    Public Structure MetroColorGeneratorParameters
        Public Property CanvasColor As Color
        Public Property BaseColor As Color

        Public Sub New(CanvasColor As Color, BaseColor As Color)
            Me.CanvasColor = CanvasColor
            Me.BaseColor = BaseColor
        End Sub
    End Structure

End Namespace
