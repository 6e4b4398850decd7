' Hooks two application-level events to show message boxes: one when the application is launched
' again, one for an unhandled exception.
Imports Microsoft.VisualBasic.ApplicationServices

Namespace My

    Partial Friend Class MyApplication

        ''' <summary>
        ''' Runs in the already running instance, so the notice appears there rather than in the new
        ''' launch.
        ''' </summary>
        Private Sub MyApplication_StartupNextInstance(sender As Object, e As StartupNextInstanceEventArgs) Handles Me.StartupNextInstance
            MsgBox("すでに起動しています", MsgBoxStyle.OkOnly)
        End Sub

        ''' <summary>
        ''' e.ExitApplication is left unchanged, so the application still ends after the box closes.
        ''' </summary>
        Private Sub MyApplication_UnhandledException(sender As Object, e As UnhandledExceptionEventArgs) Handles Me.UnhandledException
            MsgBox(e.Exception.ToString(), MsgBoxStyle.OkOnly)
        End Sub

    End Class

End Namespace
