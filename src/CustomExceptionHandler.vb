' Handles an unhandled UI-thread exception by showing an error dialog, and exits the application
' if the user picks Abort or if the dialog itself fails.
Option Strict On
Imports Kofax.Shared

Class CustomExceptionHandler

    'Method to handle thread exception
    Public Sub OnThreadException(sender As Object, t As Threading.ThreadExceptionEventArgs)
        Dim rc As DialogResult = DialogResult.Cancel
        Try
            rc = dlgErrorMessage.ShowErrorEx(t.Exception, "", "")
        Catch
            Try
                MessageBox.Show("Fatal Error", "Fatal Error", MessageBoxButtons.AbortRetryIgnore, MessageBoxIcon.Stop)
            Finally
                ' Runs even if the fallback message box throws, so a failing error dialog always
                ' ends the application.
                Application.Exit()
            End Try
        End Try
        ' Exits the program when the user clicks Abort.
        If rc = DialogResult.Abort Then
            Application.Exit()
        End If
    End Sub
End Class
