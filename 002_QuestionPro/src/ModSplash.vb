''' <summary>
''' Shows the splash form either as a modal about box or as a non-blocking startup screen that
''' SplashClose later closes and disposes.
''' </summary>
Module ModSplash

    Public Sub SplashAbout()
        With FrmSplash
            .ShowDialog()
            .Dispose()
        End With
    End Sub

    Public Sub SplashShow()
        With FrmSplash
            .PublicStartup = True
            .Show()
            ' Paints the form at once, since Show alone leaves drawing to a later pass of the
            ' message loop.
            .Refresh()
        End With
    End Sub

    Public Sub SplashClose()
        With FrmSplash
            .Close()
            .Dispose()
        End With
    End Sub

End Module
