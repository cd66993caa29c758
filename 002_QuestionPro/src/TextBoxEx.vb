''' <summary>
''' Combines a caption control, Lab, and a text box, Txt, into one control. Pass-through properties
''' expose their text, size and style, and Txt's focus-loss and text-change events are raised again
''' as this control's own. Every typed key goes through Txt_KeyPress. In single-line mode it turns
''' Enter into the ReturnPressed event. Otherwise it drops characters outside the TxtFilter set and
''' converts the rest to the TxtFilterCase case. Filter and case are kept in HoldFilter and HoldCase
''' and act only on keystrokes, so text assigned through TxtText is never filtered or converted.
''' </summary>
Public Class TextBoxEx

    Public Delegate Sub TxtLostFocusEventHandler(sender As Object, e As System.EventArgs)
    Public Event TxtLostFocus As TxtLostFocusEventHandler

    Public Delegate Sub TxtTextChangedEventHandler(sender As Object, e As EventArgs)
    Public Event TxtTextChanged As TxtTextChangedEventHandler

    'Pressing <Enter> in a single line textbox yields a beep.
    'This event allows to trap it and even change focus.
    Public Delegate Sub ReturnPressedEventHandler(sender As Object)
    Public Event ReturnPressed As ReturnPressedEventHandler

    ''' <summary>
    ''' Each value selects which characters Txt_KeyPress accepts, and None lets every key through.
    ''' </summary>
    Public Enum EnumTextBoxExFilter
        None
        Alpha   'Only letters and dashes
        Numeric 'Only numbers
        File    'Only AlphaNumeric, Underscore, Dash and Plus characters allowed
        Email   'A@B.C - only Emails allowed
        Tags    '#_tags_like_these
    End Enum
    Public Enum EnumTextBoxExCase
        None
        Lower
        Upper
    End Enum

    Public Property LabText() As String
        Get
            Return Lab.Text
        End Get
        Set(value As String)
            Lab.Text = value
        End Set
    End Property

    Public Property LabWidth() As Integer
        Get
            Return Lab.Width
        End Get
        Set(value As Integer)
            Lab.Width = value
            ' Txt starts one pixel right of Lab and fills the rest of the client width; with
            ' client width 300, Lab.Left 0 and a new width of 100, Txt.Left becomes 101 and
            ' Txt.Width 199. A later TxtWidth assignment overrides this width.
            Txt.Left = Lab.Left + Lab.Width + 1
            Txt.Width = Me.ClientSize.Width - Lab.Width - 1
        End Set
    End Property

    Public Property LabHeight() As Integer
        Get
            Return Lab.Height
        End Get
        Set(value As Integer)
            Lab.Height = value
        End Set
    End Property

    Public Property LabTextAlign() As System.Drawing.ContentAlignment
        Get
            Return Lab.TextAlign
        End Get
        Set(value As System.Drawing.ContentAlignment)
            Lab.TextAlign = value
        End Set
    End Property

    Public Property LabBorderStyle() As System.Windows.Forms.BorderStyle
        Get
            Return Lab.BorderStyle
        End Get
        Set(value As System.Windows.Forms.BorderStyle)
            Lab.BorderStyle = value
        End Set
    End Property

    Public Property TxtText() As String
        Get
            Return Txt.Text
        End Get
        Set(value As String)
            Txt.Text = value
        End Set
    End Property

    Public Property TxtForecolor() As System.Drawing.Color
        Get
            Return Txt.ForeColor
        End Get
        Set(value As System.Drawing.Color)
            Txt.ForeColor = value
        End Set
    End Property

    Public Property TxtWidth() As Integer
        Get
            Return Txt.Width
        End Get
        Set(value As Integer)
            Txt.Width = value
        End Set
    End Property

    Public Property TxtHeight() As Integer
        Get
            Return Txt.Height
        End Get
        Set(value As Integer)
            Txt.Height = value
        End Set
    End Property

    Public Property TxtMaxLength() As Integer
        Get
            Return Txt.MaxLength
        End Get
        Set(value As Integer)
            Txt.MaxLength = value
        End Set
    End Property

    Public Property TxtMultiline() As Boolean
        Get
            Return Txt.Multiline
        End Get
        Set(value As Boolean)
            Txt.Multiline = value
            ' The heights are fixed at 50 or 20, replacing any earlier TxtHeight, so TxtHeight
            ' must be set after TxtMultiline to stick. The control then becomes 51 or 21 tall.
            If Txt.Multiline = True Then
                Txt.Height = 50
            Else
                Txt.Height = 20
            End If
            Me.Height = Txt.Height + 1
        End Set
    End Property

    Public Property TxtScrollbars() As System.Windows.Forms.ScrollBars
        Get
            Return Txt.ScrollBars
        End Get
        Set(value As System.Windows.Forms.ScrollBars)
            Txt.ScrollBars = value
        End Set
    End Property

    Dim HoldMultiline As Boolean
    Dim HoldFilter As EnumTextBoxExFilter
    Dim HoldCase As EnumTextBoxExCase

    Public Property TxtFilter() As EnumTextBoxExFilter
        Get
            Return HoldFilter
        End Get
        Set(value As EnumTextBoxExFilter)
            HoldFilter = value
        End Set
    End Property

    Public Property TxtFilterCase() As EnumTextBoxExCase
        Get
            Return HoldCase
        End Get
        Set(value As EnumTextBoxExCase)
            HoldCase = value
        End Set
    End Property

    Private Sub Txt_KeyPress(sender As Object, e As KeyPressEventArgs) Handles Txt.KeyPress
        If e.KeyChar = ChrW(Keys.Enter) AndAlso Not Txt.Multiline Then

            ' In a single line textbox Enter is consumed and the sub exits here, so it never
            ' reaches the filter or case code below.
            e.Handled = True
            RaiseEvent ReturnPressed(Me)
            Exit Sub
        End If

        With e
            Select Case .KeyChar
                ' Backspace, Ctrl+V (code 22), Ctrl+C (code 3), Ctrl+X (code 24) and a multiline
                ' Enter skip both the filter and the case conversion, so they always reach the textbox.
                Case ChrW(Keys.Back), ChrW(22), ChrW(3), ChrW(24), ChrW(Keys.Enter)

                Case Else

                    ' The filter only marks a rejected key as handled and does not return, so the
                    ' case conversion below still runs on it; a handled key is discarded anyway.
                    Select Case HoldFilter
                        Case EnumTextBoxExFilter.Alpha
                            ' Letters and the dash are kept; digits, spaces and all other symbols
                            ' are rejected.
                            If Char.IsLetter(.KeyChar) = False And .KeyChar <> "-" Then
                                .Handled = True
                            End If
                        Case EnumTextBoxExFilter.Numeric
                            If Char.IsDigit(.KeyChar) = False Then
                                .Handled = True
                            End If
                        Case EnumTextBoxExFilter.File
                            ' Letters, digits, dash, underscore and plus are kept; a space or a
                            ' dot is rejected.
                            If Char.IsDigit(.KeyChar) = False AndAlso Char.IsLetter(.KeyChar) = False AndAlso .KeyChar <> "-" AndAlso .KeyChar <> "_" AndAlso .KeyChar <> "+" Then
                                .Handled = True
                            End If
                        Case EnumTextBoxExFilter.Email
                            ' Each key is judged alone against letters, digits, space, '@', '.'
                            ' and '-', so the address as a whole is never checked and input such
                            ' as "a@@b" is accepted.
                            If .KeyChar <> "@" AndAlso Char.IsDigit(.KeyChar) = False AndAlso Char.IsLetter(.KeyChar) = False AndAlso .KeyChar <> Chr(32) AndAlso .KeyChar <> "." AndAlso .KeyChar <> "-" Then
                                .Handled = True
                            End If
                        Case EnumTextBoxExFilter.Tags
                            ' Letters, digits, space, dash and '#' are kept, while underscore is
                            ' rejected.
                            If Char.IsDigit(.KeyChar) = False AndAlso Char.IsLetter(.KeyChar) = False AndAlso .KeyChar <> Chr(32) AndAlso .KeyChar <> "-" AndAlso .KeyChar <> "#" Then
                                .Handled = True
                            End If
                    End Select

                    ' This also runs under the None and Numeric filters, where it has no effect on
                    ' digits.
                    Select Case HoldCase
                        Case EnumTextBoxExCase.Lower
                            ' ToLower returns a String, and assigning it to KeyChar keeps only its
                            ' first character.
                            .KeyChar = .KeyChar.ToString.ToLower
                        Case EnumTextBoxExCase.Upper
                            .KeyChar = .KeyChar.ToString.ToUpper
                    End Select
            End Select
        End With
    End Sub

    Private Sub Txt_LostFocus(sender As Object, e As System.EventArgs) Handles Txt.LostFocus
        ' Txt, not this control, is passed on as sender, unlike ReturnPressed, which passes Me.
        RaiseEvent TxtLostFocus(sender, e)
    End Sub

    Private Sub Txt_TextChanged(sender As Object, e As System.EventArgs) Handles Txt.TextChanged
        ' Fires on every change to Txt.Text, including assignments through TxtText, and again
        ' passes Txt as sender.
        RaiseEvent TxtTextChanged(sender, e)
    End Sub
End Class
