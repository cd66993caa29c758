Option Explicit On
Option Strict On
Option Infer Off

Imports System.IO

Module ModException


  Enum EnumSettingsException
    Name
    Email
  End Enum

  ''' <summary>
  ''' The second bound is the member count minus one, so each enum member has its own slot and a new
  ''' member grows the array.
  ''' </summary>
  Public SettingsException(0, EnumSettingsException.GetNames(GetType(EnumSettingsException)).Length - 1) As ModSettingsFile.StructSettings, SettingsExceptionFile As String
  Public Sub SettingsExceptionInit()

    'ExceptionFile
    SettingsExceptionFile = PathAppDataSettings & "\Exception" & ExtWithDot(EnumExt.txt)
    SettingsField(0, SettingsException, EnumSettingsException.Name, ModSettingsFile.EnumSettingsType.Str, "")
    SettingsField(0, SettingsException, EnumSettingsException.Email, ModSettingsFile.EnumSettingsType.Str, "")

  End Sub


  ''' <summary>
  ''' Every exception shows the exception form, except a locked file in Update Manager, which gets
  ''' only a message box.
  ''' </summary>
  Public Sub ExceptionHandler(Ex As Exception)

    'Description: For normal exceptions, I want to always display the exception form.
    '             However, if the user wants to update (90% chance), and he forgot to close a program
    '             (common mistake for beginners),
    '             Update manager cannot easily update. In this case, I do not want to display the exception form
    '             When I first wanted to solve this problem, Update Manager could not update at all
    '             because because the framework checks and prevents the update before the app runs.
    '             But I've used a workaround by naming the update manager exe file vbhost.exe
    '             This allows me to place code in the main subroutine to kill the underlying framework.
    '             And the framework doesn't check until after it runs, so I then have a chance to handle exceptions.
    Dim Continue1 As Boolean = True

    If ProgInfo.Id = EnumProgId.UpdateManager Then
      ' Only message text is matched, so any other wording falls through to the exception form.
      If Ex.Message.Contains("because it is being used by another process.") Then
        MessageBox.Show("You must close all programs before attempting to update with Update Manager.", ProgTitle, MessageBoxButtons.OK, MessageBoxIcon.Error)
        Continue1 = False
      End If
    End If

    If Continue1 Then
      Dim FrmEx As New FrmException
      With FrmEx
        .PublicException = Ex
        .ShowDialog()
        ' A form shown with ShowDialog is not disposed on close, so it is disposed here.
        .Dispose()
      End With
    End If

  End Sub


End Module
