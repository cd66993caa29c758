' Recolours a WinForms ToolTip's native window. CustomBalloon reaches the window through
' reflection, adds TTS_NOPREFIX to its style, then sends the tooltip background and text colour
' messages. Win32 declares the ANSI user32 entry points, with SendMessageA declared twice so
' lParam can be passed as a string or as an integer.
Imports System.Drawing
Imports System.Reflection
Imports System.Runtime.InteropServices

Public Class CustomTip

  Private Enum EnumToolTipIcon
    TTI_INFO = 1
    TTI_WARNING = 2
    TTI_ERROR = 3
  End Enum

  ''' <summary>
  ''' The TTM_ entries are message numbers, &amp;H400 plus an offset; for example, TTM_SETTIPBKCOLOR
  ''' is &amp;H413. TTM_SETTITLE at &amp;H420 is the ANSI form, matching SendMessageA.
  ''' </summary>
  Private Enum EnumToolTipStyle
    TTS_BALLOON = &H40
    WS_BORDER = &H800000
    TTS_NOPREFIX = 2
    TTM_SETTITLE = &H400 + 32
    TTM_UPDATETIPTEXT = &H400 + 12
    TTM_SETTIPBKCOLOR = &H400 + 19
    TTM_SETTIPTEXTCOLOR = &H400 + 20
  End Enum

  Sub CustomBalloon(Tip As ToolTip, forecolor As Color, backcolor As Color, Optional style As Int32 = 0)

    ' Reads ToolTip's non-public field "window"; if GetField finds no such field it returns
    ' Nothing and this line throws.
    Dim Tipw As NativeWindow = CType(GetType(ToolTip).GetField("window", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(Tip), NativeWindow)

    style = Win32.GetWindowLong(Tipw.Handle, -16)
    style = style Or EnumToolTipStyle.TTS_NOPREFIX
    Win32.SetWindowLong(Tipw.Handle, -16, style)

    SetToolTipBackColor(Tipw, backcolor)
    SetToolTipForeColor(Tipw, forecolor)

  End Sub

  Private Sub SetToolTipCaption(ByVal Tip As NativeWindow, ByVal Caption As String)
    Win32.SendMessage(Tip.Handle, EnumToolTipStyle.TTM_SETTITLE, 2, Caption)
  End Sub

  Private Sub SetToolTipBackColor(ByVal Tip As NativeWindow, ByVal c As Color)
    ' Alpha is dropped and ToWin32 packs the colour as &H00BBGGRR, so pure red (255, 0, 0) becomes
    ' &HFF.
    Dim clr As Integer = ColorTranslator.ToWin32(Color.FromArgb(Convert.ToInt32(c.R), Convert.ToInt32(c.G), Convert.ToInt32(c.B)))
    Win32.SetToolColors(Tip.Handle, EnumToolTipStyle.TTM_SETTIPBKCOLOR, clr, 0)
  End Sub

  Private Sub SetToolTipForeColor(ByVal Tip As NativeWindow, ByVal c As Color)
    Dim clr As Integer = ColorTranslator.ToWin32(Color.FromArgb(Convert.ToInt32(c.R), Convert.ToInt32(c.G), Convert.ToInt32(c.B)))
    Win32.SetToolColors(Tip.Handle, EnumToolTipStyle.TTM_SETTIPTEXTCOLOR, clr, 0)
  End Sub

End Class

Public Class Win32

  Public Const GWL_STYLE As Int32 = -16


  Declare Function SendMessage Lib "user32.dll" Alias "SendMessageA" (ByVal Hwnd As IntPtr, ByVal wMsg As Int32, ByVal wParam As Int32, ByVal lParam As String) As Int32
  Declare Function SetToolColors Lib "user32.dll" Alias "SendMessageA" (ByVal Hwnd As IntPtr, ByVal wMsg As Int32, ByVal wParam As Int32, ByVal lParam As Int32) As Int32
  Declare Function GetWindowLong Lib "user32" Alias "GetWindowLongA" (ByVal Hwnd As IntPtr, ByVal nIndex As Int32) As Int32
  Declare Function SetWindowLong Lib "user32" Alias "SetWindowLongA" (ByVal Hwnd As IntPtr, ByVal nIndex As Int32, ByVal dwNewLong As Int32) As Int32

End Class
