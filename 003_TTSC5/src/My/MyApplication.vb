' Catches any exception no handler dealt with and shows its message in a critical box. It then
' stops the program, so execution never continues after the failure.
Namespace My

    Partial Friend Class MyApplication

        Private Sub MyApplication_UnhandledException(ByVal sender As Object, _
                                                     ByVal e As Microsoft.VisualBasic.ApplicationServices.UnhandledExceptionEventArgs) _
                                                     Handles Me.UnhandledException
            ' The End statement after this box ends the process at once, so no further form events
            ' or cleanup run.
            MsgBox("Произошла непредусмотренная ошибка. Пожалуйста, свяжитесь с автором программы" & vbNewLine & vbNewLine & _
                e.Exception.Message & vbNewLine & vbNewLine & "Аварийный останов программы", MsgBoxStyle.Critical, )
            End
        End Sub

    End Class

End Namespace
