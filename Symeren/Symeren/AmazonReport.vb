' Signs in to a seller portal through a hidden WebBrowser and cuts the notice section out of the
' page HTML. It writes that section, with a timestamp, to amazon.html in Shift_JIS. When the cut
' text differs from the copy saved in AmazonPreOriginal.txt, main prepends it to AmazonLog.txt and
' replaces the saved copy. Every page load goes through GoURL, which blocks while pumping window
' messages until the browser reports it is done. main discards all exceptions.
Option Explicit On
Option Strict On
Imports System.IO
Imports System.Threading

Namespace Symeren
Module AmazonReport
    ''' <summary>
    ''' A single browser is shared by main and GoURL. Its Document holds whatever page the latest
    ''' GoURL call reached.
    ''' </summary>
    Private Browser As New System.Windows.Forms.WebBrowser

    Public Sub main()
        Try
            GoURL(Nothing, "https://sellercentral.amazon.co.jp/gp/homepage.html")
            Dim Html As String = Browser.Document.Body.InnerHtml
            ' The password label in the page is taken as the sign of a login form. When it is
            ' absent, the session is treated as signed in and scraping starts directly.
            If Html.Contains("パスワード:") Then
                Dim eFEmail, ePassword, eFbutton, e As HtmlElement
                ' Fields are matched on both Name and Id. If one isn't found, its variable stays
                ' Nothing and the later SetAttribute call throws, which the outer Catch discards.
                For Each e In Browser.Document.GetElementsByTagName("INPUT")
                    If e.Name = "email" And e.Id = "email" Then
                        eFEmail = e
                    ElseIf e.Name = "password" And e.Id = "password" Then
                        ePassword = e
                    End If
                Next
                For Each e In Browser.Document.GetElementsByTagName("BUTTON")
                    If e.Name = "sign-in-button" And e.Id = "sign-in-button" Then
                        eFbutton = e
                    End If
                Next
                ' The pauses with DoEvents give the page time to settle before values are set and
                ' before the button is clicked.
                Thread.Sleep(1000)
                Application.DoEvents()
                eFEmail.SetAttribute("value", "seller@mail.example")
                ePassword.SetAttribute("value", "YOUR_PASSWORD")
                Thread.Sleep(1000)
                Application.DoEvents()
                ' Passing the button with an empty URL makes GoURL click it instead of navigating,
                ' then wait for the resulting page.
                GoURL(eFbutton, "")
            End If

            Html = Browser.Document.Body.InnerHtml
            ' Both markers are searched in the lower-cased HTML. If either one is missing (-1) or
            ' sits at index 0, nothing is written.
            Dim pos1 As Integer = Html.ToLower.IndexOf("widget notice-widget")
            Dim pos2 As Integer = Html.ToLower.IndexOf("widget-divider")

            If pos1 > 0 AndAlso pos2 > 0 Then
                ' The relative file names below resolve against this working directory, which
                ' changes for the whole process.
                System.IO.Directory.SetCurrentDirectory("E:\home\LocalUser\symerenweb00001\www")
                Dim strOriginal As String = Html.Substring(pos1 + 24, pos2 - pos1 - 35).Trim
                Dim strH As String = strOriginal.Replace("<H3>", "<H4>")
                strH = strH.Replace("</H3>", "</H4>")
                ' Headings are demoted from H3 to H4, and the current time plus an "updated" label
                ' is appended inside a smaller font.
                strH = "<font size=""-1"">" + strH + DateTime.Now.ToString + "　更新</font>"

                Dim strmOut As StreamWriter
                Dim strmIn As StreamReader
                Try
                    strmOut = New StreamWriter("amazon.html", False,
                                                            System.Text.Encoding.GetEncoding("Shift_JIS"))
                    strmOut.WriteLine(strH)
                    strmOut.Close()
                    Dim P As String = ""
                    If File.Exists("AmazonPreOriginal.txt") Then
                        strmIn = New StreamReader("AmazonPreOriginal.txt",
                                                System.Text.Encoding.GetEncoding("Shift_JIS"))
                        P = strmIn.ReadToEnd.Trim
                        strmIn.Close()
                    End If
                    ' The comparison uses the raw cut text, not strH, so the timestamp added for
                    ' amazon.html never causes a log entry by itself. A missing
                    ' AmazonPreOriginal.txt always counts as a change.
                    If P <> strOriginal Then
                        Dim Log As String = ""
                        If File.Exists("AmazonLog.txt") Then
                            strmIn = New StreamReader("AmazonLog.txt",
                                                    System.Text.Encoding.GetEncoding("Shift_JIS"))
                            Log = strmIn.ReadToEnd.Trim
                            strmIn.Close()
                        End If
                        ' The newest entry goes first, so cutting the log to 100000 characters
                        ' drops the oldest text at the end.
                        Log = DateTime.Now.ToString + vbCrLf + strOriginal + vbCrLf + vbCrLf + Log
                        If Log.Length > 100000 Then
                            Log = Log.Substring(0, 100000)
                        End If
                        strmOut = New StreamWriter("AmazonLog.txt", False,
                                   System.Text.Encoding.GetEncoding("Shift_JIS"))
                        strmOut.WriteLine(Log)
                        strmOut.Close()
                        strmOut = New StreamWriter("AmazonPreOriginal.txt", False,
                                            System.Text.Encoding.GetEncoding("Shift_JIS"))
                        strmOut.WriteLine(strOriginal)
                        strmOut.Close()
                    End If
                Catch ex As Exception
                Finally
                    ' These closes run again if an exception interrupted the file work. Closing an
                    ' already closed reader or writer has no effect, and the empty Catch swallows
                    ' the exception itself.
                    If strmIn IsNot Nothing Then
                        strmIn.Close()
                    End If
                    If strmOut IsNot Nothing Then
                        strmOut.Close()
                    End If
                End Try
            End If

        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' With a Nothing element it navigates to _URL; otherwise it clicks the element and ignores
    ''' _URL. Either way it then waits for the page to load.
    ''' </summary>
    Public Sub GoURL(ByVal ClickElement As HtmlElement, _URL As String)
        If ClickElement Is Nothing Then
            Browser.Navigate(_URL)
        ElseIf ClickElement IsNot Nothing Then
            ClickElement.InvokeMember("click")
        Else
            Throw New ApplicationException("GoURLエラー")
        End If
        ' The loop polls up to 2001 times at 100 ms, pumping messages between polls, which allows
        ' about 200 seconds. Only the final iteration, i = 2000, throws the timeout.
        For i As Integer = 0 To 2000
            Threading.Thread.Sleep(100)
            Application.DoEvents()
            If Browser.IsBusy = False AndAlso _
                Browser.ReadyState = WebBrowserReadyState.Complete AndAlso _
                Browser.Document IsNot Nothing Then
                Exit For
            ElseIf i = 2000 Then
                Throw New ApplicationException("Time Out GoURL")
            End If
        Next
    End Sub

End Module
End Namespace
