' Declares a Button subclass whose empty constructor adds nothing to the base Button.
Imports System.Drawing.Drawing2D

Public Class ButtonEx
    Inherits Button

    Public Sub New()

    End Sub

End Class
