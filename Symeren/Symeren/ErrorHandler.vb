' Installs process-wide handlers for exceptions left unhandled on the Windows Forms UI thread and
' elsewhere in the app domain, and each handler logs a report and then ends the application. The
' handlers only fire once Register has been called. Both handlers, and any caller that catches its
' own exception, go through ProcessError. ProcessError fills _errorFormat with the exception and
' environment details, sends the text to UtilSymeren.ErrorLog, and can then show a critical
' message box.
Imports System.Threading
Imports System.Windows.Forms
Imports System.Reflection
Imports System.Globalization

Namespace Symeren
Public Class ErrorHandler

    ''' <summary>
    ''' Placeholders 0 to 7 follow ProcessError's arguments in order: heading, name and version, OS,
    ''' culture, CLR, target site, source, full exception text.
    ''' </summary>
    Private Shared _errorFormat As String = "{0} " & vbCrLf & _
     "Version    : {1}" & vbCrLf & _
     "OS         : {2}" & vbCrLf & _
     "Language   : {3}" & vbCrLf & _
     "CLR        : {4}" & vbCrLf & _
     "Target     : {5}" & vbCrLf & _
     "Source     : {6}" & vbCrLf & _
     "ToString :" & vbCrLf & _
     "{7}" & vbCrLf & _
     " " & vbCrLf
    Public Shared Sub Register()
        AddHandler Application.ThreadException, AddressOf Application_ThreadException
        AddHandler AppDomain.CurrentDomain.UnhandledException, AddressOf CurrentDomain_UnhandledException
    End Sub '...Register

    Private Shared Sub Application_ThreadException(ByVal sender As Object, ByVal e As System.Threading.ThreadExceptionEventArgs)
        Try
            ProcessError(e.Exception, "エラーが発生したので、せど楽を終了します。", "ThreadExceptionエラー発生")
        Finally
            ' Finally makes the application exit even if logging or the message box throws.
            Application.Exit()
        End Try
    End Sub '...Application_ThreadException

    Private Shared Sub CurrentDomain_UnhandledException(ByVal sender As Object, ByVal e As UnhandledExceptionEventArgs)
        Try
            ProcessError(DirectCast(e.ExceptionObject, Exception), "エラーが発生したので、せど楽を終了します。", "UnhandledExceptionエラー発生")
        Finally
            ' Exit code 1 reports failure, and Environment.Exit ends the process at once rather
            ' than closing forms as Application.Exit does.
            Environment.Exit(1)
        End Try
    End Sub '...CurrentDomain_UnhandledException

    Public Shared Sub ProcessError(ByVal ex As Exception, ByVal showError As String, ByVal logError As String)
        ' A Nothing exception still logs, because the ?. operator leaves the target, source and
        ' text fields empty; the version label joins the entry assembly's name with the executing
        ' assembly's version.
        UtilSymeren.ErrorLog(String.Format(_errorFormat,
                                     logError, Assembly.GetEntryAssembly.GetName.Name + " ver" & Assembly.GetExecutingAssembly.GetName().Version.ToString,
                                     Environment.OSVersion.VersionString,
                                     CultureInfo.CurrentCulture.Name,
                                     Environment.Version.ToString(),
                                     ex?.TargetSite,
                                     ex?.Source,
                                     ex?.ToString()), False)

        ' An empty or whitespace-only showError logs silently with no dialog.
        If Not String.IsNullOrWhiteSpace(showError) Then
            MsgBox(showError, MsgBoxStyle.Critical, "せど楽")
        End If

    End Sub '...ProcessError

End Class
End Namespace
