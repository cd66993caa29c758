' Renders highlighted text into a picture box inside a scrollable panel and turns pointer activity
' over it into events for the owner. Hilite draws the text and stores the returned tag list, which
' the mouse handlers hit-test against pointer coordinates. Clicking a verse tag requests a text
' popup, and hovering a list tag shows a tooltip. Mouse down, move and up on the picture, and
' clicks on the panel, are also passed on to the owner.
Imports System
Imports System.Drawing

Friend Class PictureBoxHilite

    Dim Htags() As StructHtag

    Public Event NewMouseDown(sender As Object, e As System.Windows.Forms.MouseEventArgs)
    Public Event NewMouseMove(sender As Object, e As System.Windows.Forms.MouseEventArgs)
    Public Event NewMouseUp(sender As Object, e As System.Windows.Forms.MouseEventArgs)
    Public Event Clicked(sender As Object, e As System.Windows.Forms.MouseEventArgs)
    Public Event ShowText(ByVal StartPosition As FormStartPosition, ByVal Location As Point, ByVal Refx As Integer)

    Public Sub Clear()
        PicText.Image = Nothing
    End Sub

    Public Sub Hilite(ByVal Arg As String, ByVal ListTipsFlag As Boolean, ByVal Bible As String)
        Clear()
        ' HilitePic both draws into PicText and returns the tag regions used later for
        ' hit-testing.
        Dim Lhtags() As StructHtag = HilitePic(PanText, PicText, Arg, Bible, False)
        ' Tags are kept only when ListTipsFlag is set; otherwise the list is emptied.
        If ListTipsFlag Then Htags = Lhtags Else Htags = Nothing
    End Sub

    Private Sub PicText_MouseDown(sender As System.Object, e As System.Windows.Forms.MouseEventArgs) Handles PicText.MouseDown
        ' Only the first matching verse tag is used, and a Refx of zero or less raises no
        ' ShowText.
        Dim Ilist() As Integer = HtagGraXy(Htags, ModRtz.EnumHtagCode.Verse, e.X, e.Y)
        If Not Ilist Is Nothing Then
            Dim Ix As Integer = Htags(Ilist(0)).Location.Refx
            If Ix > 0 Then
                ' The popup point adds the parent offset, this control's offset and the click
                ' position, so parent Left 100, Left 20 and X 5 give 125.
                RaiseEvent ShowText(Windows.Forms.FormStartPosition.Manual, New Point(Me.Parent.Left + Me.Left + e.X, Me.Parent.Top + Me.Top + e.Y), Htags(Ilist(0)).Location.Refx)
            End If
        End If
        RaiseEvent NewMouseDown(Me, e)
    End Sub
    Private Sub PicText_MouseMove(sender As System.Object, e As System.Windows.Forms.MouseEventArgs) Handles PicText.MouseMove
        If Not Htags Is Nothing Then
            Dim Ilist() As Integer = HtagGraXy(Htags, ModRtz.EnumHtagCode.List, e.X, e.Y)
            If Not Ilist Is Nothing Then
                Dim StrPop As String = HtagPop(Htags, Ilist)
                HtagShow(TtpHtag, PicText, EnumHtagCode.List, StrPop)
            Else
                ' When the pointer is over no list tag, the tooltip is switched off and disposed.
                With TtpHtag
                    .Active = False
                    .Dispose()
                End With
            End If
        End If
        RaiseEvent NewMouseMove(Me, e)
    End Sub
    Private Sub PicText_MouseUp(sender As System.Object, e As System.Windows.Forms.MouseEventArgs) Handles PicText.MouseUp
        RaiseEvent NewMouseUp(Me, e)
    End Sub

    Private Sub PanText_MouseClick(sender As System.Object, e As Windows.Forms.MouseEventArgs) Handles PanText.MouseClick
        RaiseEvent Clicked(Me, e)
    End Sub

    Private Sub VscManual_Scroll(sender As Object, e As ScrollEventArgs) Handles VscManual.Scroll
        ' Negating the value moves the picture upward, so a value of 40 puts its top at -40. Both
        ' scroll handlers do this, so changes made in code also move the picture.
        PicText.Top = VscManual.Value * -1
    End Sub

    Private Sub VscManual_ValueChanged(sender As Object, e As EventArgs) Handles VscManual.ValueChanged
        PicText.Top = VscManual.Value * -1
    End Sub
End Class
