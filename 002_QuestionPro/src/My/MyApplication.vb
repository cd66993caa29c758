'-------------------------------------------------------------------------------
'   Module:     Main
'   Date:       13.01.19 (Sun)
'-------------------------------------------------------------------------------

Namespace My

Partial Class MyApplication
#Region "Methods"
    ''' <summary>
    ''' Startup runs in a fixed order: the program identity is set before CommonStart, each settings
    ''' group is initialised and then read from its file, and the splash stays up during user check,
    ''' text and question loading.
    ''' </summary>
    Private Sub MyapplicationStartup(sender As Object, e As Microsoft.VisualBasic.ApplicationServices.StartupEventArgs) Handles Me.Startup
        ProgInfo.Id = EnumProgId.QuestionPro
        ProgInfo.Orgcodes = "/BBT/BBB/AG/UPCJR/UPCSR/AACS/PH/FM/BQF/CMA/"
        CommonStart(False, 0, "", "", "")
        SettingsExceptionInit()
        SettingsRead(0, SettingsExceptionFile, SettingsException)
        SettingsQuesInit()
        SettingsRead(0, SettingsQuesFile, SettingsQues)
        SettingsLocalInit()
        SettingsRead(0, SettingsLocalFile, SettingsLocal)
        SettingsStart()
        ' Placed after SettingsStart, so the DriverGet result replaces any Division value the
        ' settings held.
        SettingsGlobal(0, EnumSettingsGlobal.Division).Str = DriverGet(True)
        SplashShow()
        UserCheck(My.Forms.FrmUser, False)
        TextStart()
        QuesStart()
        SplashClose()
        AdShow()
    End Sub

    Private Sub MyApplication_UnhandledException(sender As Object, e As Microsoft.VisualBasic.ApplicationServices.UnhandledExceptionEventArgs) Handles Me.UnhandledException
        ExceptionHandler(e.Exception)
        ' Ends the application after ExceptionHandler has run.
        e.ExitApplication = True
    End Sub

#End Region
End Class
End Namespace
