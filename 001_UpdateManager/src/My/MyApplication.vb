Namespace My

Partial Friend Class MyApplication
    ''' <summary>
    ''' Sets the application to shut down when its main form, FrmStart, closes; at startup it
    ''' records the program id and organisation codes, then runs the common start-up and loads
    ''' exception settings; unhandled exceptions go to ExceptionHandler and end the run.
    ''' </summary>
    Public Sub New()
        MyBase.New(Global.Microsoft.VisualBasic.ApplicationServices.AuthenticationMode.ApplicationDefined)
        Me.EnableVisualStyles = True
        Me.SaveMySettingsOnExit = True
        Me.ShutDownStyle = Global.Microsoft.VisualBasic.ApplicationServices.ShutdownMode.AfterMainFormCloses
    End Sub

    Protected Overrides Sub OnCreateMainForm()
        Me.MainForm = My.Forms.FrmStart
    End Sub

    Private Sub MyApplicationStartup(sender As Object, e As Microsoft.VisualBasic.ApplicationServices.StartupEventArgs) Handles Me.Startup
        ProgInfo.Id = EnumProgId.UpdateManager
        ProgInfo.Orgcodes = "/BBT/BBB/AG/UPCJR/UPCSR/AACS/PH/FM/BQF/CMA/"
        CommonStart(False)
        SettingsExceptionInit()
        ' Only row-0 entries that already have a Key are filled; keys missing from the file keep
        ' their current values.
        SettingsRead(0, SettingsExceptionFile, SettingsException)
    End Sub

    Private Sub MyApplication_UnhandledException(sender As Object, e As Microsoft.VisualBasic.ApplicationServices.UnhandledExceptionEventArgs) Handles Me.UnhandledException
        ExceptionHandler(e.Exception)
        e.ExitApplication = True
    End Sub
End Class
End Namespace
