Imports System.IO
Imports ICSharpCode.SharpZipLib.Zip

Namespace Symeren
Partial Public Class UtilSymeren
    ''' <summary>
    ''' Updates the start program: downloads ZIPURL (set by SetStartPGInfo or the VERUP start),
    ''' unpacks it over the program folder and removes the old start program OldStartPGName.exe.
    ''' A failed download or unpack is logged and leaves the installed start program as it was.
    ''' </summary>
    Public Shared Sub StartVersionUp()
        Dim appDir As String = My.Application.Info.DirectoryPath
        Dim zipPath As String = Path.Combine(appDir, "TempStartPG.zip")
        Try
            If File.Exists(zipPath) Then File.Delete(zipPath)
            Using wc As New Net.WebClient()
                wc.DownloadFile(ZIPURL, zipPath)
            End Using
            Dim fz As New FastZip()
            fz.ExtractZip(zipPath, appDir, FastZip.Overwrite.Always, Nothing, Nothing, Nothing, False)
            If Not String.IsNullOrEmpty(OldStartPGName) Then
                Dim oldPG As String = Path.Combine(appDir, OldStartPGName & ".exe")
                If File.Exists(oldPG) Then File.Delete(oldPG)
            End If
        Catch ex As Exception
            ErrorLog("スタートアップPGの更新に失敗しました。" & ex.Message, False)
        Finally
            If File.Exists(zipPath) Then File.Delete(zipPath)
        End Try
    End Sub
End Class
End Namespace
