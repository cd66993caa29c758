Option Explicit On
Option Infer Off
Imports System.Windows.Forms

Public Module ModAd

    Public Sub AdShow()

        'show an ad maybe

        If Not SettingsGlobal(0, EnumSettingsGlobal.FirstRunAdShown).Bool Then
            'did not show


            Dim PublicUrl As String = String.Empty

            If PublicUrl <> "" Then
                'have an ad

                With FrmAd
                    'display the ad
                    .PublicUrl = InternetSite(EnumInternetPage.Shop)
                    ' ShowDialog does not dispose the form on close, so it is disposed once the
                    ' dialog returns.
                    .ShowDialog()
                    .Dispose()
                End With
            End If

        End If

    End Sub
End Module
