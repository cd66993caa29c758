Imports System.Windows.Forms

Public Class WebBrowserEx

    Private HoldMessageFlag As Boolean
    Private NavigatingStarted As Date 'when last navigating started

    ''' <summary>
    ''' When set, DocumentCompleted later swaps the label for the browser; clearing it only hides
    ''' the label.
    ''' </summary>
    Public Property ShowLoadingMessage As Boolean
        Get
            'show loading message when loading page. dont show when done loading
            Return HoldMessageFlag 'tell user page still loading
        End Get
        Set(value As Boolean)
            HoldMessageFlag = value
            If HoldMessageFlag Then
                'hide the web browser, show progress message
                WebBro.Visible = False
                LabLoading.Visible = True
            Else
                'hide the progress message
                LabLoading.Visible = False
            End If
        End Set
    End Property

    Private Sub WebBro_DocumentCompleted(sender As Object, e As WebBrowserDocumentCompletedEventArgs) Handles WebBro.DocumentCompleted
        If HoldMessageFlag Then

            'showing message while loading a page

            'dont hide the message too fast
            While CInt(Now.Subtract(NavigatingStarted).TotalSeconds) < 2
                ' CInt rounds, so the wait ends about 1.5 seconds after Navigating; DoEvents keeps
                ' the label drawn meanwhile.
                Application.DoEvents()
            End While

            'show results
            LabLoading.Visible = False
            WebBro.Visible = True

        End If

    End Sub

    Private Sub WebBro_Navigating(sender As Object, e As WebBrowserNavigatingEventArgs) Handles WebBro.Navigating
        ' Start time for the minimum display wait in DocumentCompleted.
        NavigatingStarted = Date.Now
    End Sub

End Class
