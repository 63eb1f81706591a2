Namespace AppLauncher

    ''' <summary>
    ''' The program's start.
    ''' </summary>
    Public Module StartupHost

        Private _webViewRuntimeDialog As NotInstalledForm

        ''' <summary>
        ''' Opens the main window and runs until it closes.
        ''' </summary>
        <STAThread>
        Public Sub Main()
            Application.Run(New HistoryForm())
        End Sub

        ''' <summary>
        ''' The dialog that HistoryForm shows when the browser runtime is missing; a new one once
        ''' the last is disposed.
        ''' </summary>
        Public ReadOnly Property WebViewRuntimeDialog As NotInstalledForm
            Get
                If _webViewRuntimeDialog Is Nothing OrElse _webViewRuntimeDialog.IsDisposed Then
                    _webViewRuntimeDialog = New NotInstalledForm()
                End If
                Return _webViewRuntimeDialog
            End Get
        End Property

    End Module

End Namespace
