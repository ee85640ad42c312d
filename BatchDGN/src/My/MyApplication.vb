' Catches unhandled exceptions application-wide, formats their text, then keeps running.
Namespace My

    Partial Friend Class MyApplication

        Private Sub MyApplication_UnhandledException(ByVal sender As Object, ByVal e As Microsoft.VisualBasic.ApplicationServices.UnhandledExceptionEventArgs) Handles Me.UnhandledException
            Base.clsError.FormatErrorText(e.Exception, "")
            ' Setting False keeps the process alive after the error.
            e.ExitApplication = False
        End Sub

    End Class
End Namespace
