' A user control that pairs a title label with a value label and exposes their text, sizes and
' border through wrapper properties. Clicks on the value label are re-raised as LabMouseClick.
Option Explicit On
Option Strict On
Option Infer Off

Public Class LabelEx

  'Event
  Public Event LabMouseClick(sender As Object, e As EventArgs)

  'Property Title
  Public Property LabTitleText As String
    Get
      Return LabTitle.Text
    End Get
    Set(value As String)
      LabTitle.Text = value
    End Set
  End Property

  Public Property LabTitleWidth As Integer
    Get
      Return LabTitle.Width
    End Get
    Set(value As Integer)
      LabTitle.Width = value
      ' Changing the title width re-lays out the value label one pixel to its right, filling the
      ' remaining client width. For example, a client width of 200 and a title width of 60 give
      ' Lab.Width 139.
      Lab.Left = LabTitle.Left + LabTitle.Width + 1
      Lab.Width = ClientSize.Width - LabTitle.Width - 1
    End Set
  End Property

  'Property - Lab
  Public Property LabBorderStyle As BorderStyle
    Get
      Return Lab.BorderStyle
    End Get
    Set(value As BorderStyle)
      Lab.BorderStyle = value
    End Set
  End Property

  Public Property LabText As String
    Get
      Return Lab.Text
    End Get
    Set(value As String)
      Lab.Text = value
    End Set
  End Property

  Public Property LabWidth As Integer
    Get
      Return Lab.Width
    End Get
    Set(value As Integer)
      Lab.Width = value
    End Set
  End Property

  Public Property LabHeight As Integer
    Get
      Return Lab.Height
    End Get
    Set(value As Integer)
      Lab.Height = value
      ' Keeps both labels the same height.
      LabTitle.Height = value
    End Set
  End Property

  Private Sub Lab_MouseClick(sender As Object, e As MouseEventArgs) Handles Lab.MouseClick
    ' Passes on the inner Lab as sender, not this control.
    RaiseEvent LabMouseClick(sender, e)
  End Sub

End Class
