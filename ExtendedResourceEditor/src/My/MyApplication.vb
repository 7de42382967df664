' Logs any exception left unhandled, shows its message in an error box, and keeps the application
' running rather than closing it.
Namespace My
Partial Friend Class MyApplication
    Private Sub MyApplication_UnhandledException(ByVal sender As Object, ByVal e As Microsoft.VisualBasic.ApplicationServices.UnhandledExceptionEventArgs) Handles Me.UnhandledException
        My.Application.Log.WriteException(e.Exception)
        Dim text As String = e.Exception.Message
        ' Only one level of inner exception is shown, on a new line in parentheses.
        If e.Exception.InnerException IsNot Nothing Then
            text = text & ControlChars.CrLf & "(" & e.Exception.InnerException.Message & ")"
        End If

        MessageBox.Show(text, My.Application.Info.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
        e.ExitApplication = False
    End Sub
End Class
End Namespace
