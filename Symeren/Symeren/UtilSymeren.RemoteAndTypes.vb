' Helpers in the partial UtilSymeren class: calls to a remote HTTP service that read a remote
' program setting and report order, PC and category status; a hidden-browser lookup that finds a
' replacement product code on a search page; shipping-mail text and carrier-name mapping; date
' parsing; and application-relative paths. The remote calls build their query strings from
' Parameters.PasswordID and the shared RemoteSessionID, and turn any exception into a False
' result. GetRemote stores what it reads in the shared RemoteProgram field and, when that is
' non-empty, calls PutRemoteOrderStatus, which first fetches a token and then sends the status
' with it. GetDefaultDeliveryMailBody relies on GetCarrierName for the carrier named in its
' tracking paragraph.
Imports System.IO
Imports System.Net
Imports System.Text
Imports System.ComponentModel
Imports Newtonsoft.Json
Imports System.Threading
Imports System.Net.Mail
Imports System.Text.RegularExpressions
Imports System.Data.SqlClient
Imports Symeren.Symeren
Imports IWshRuntimeLibrary
Imports System.Net.Http
Imports System.Runtime.InteropServices

Namespace Symeren
Partial Public Class UtilSymeren

    '配達会社

    Public Enum ExitWindows As Integer
        ''' <summary>
        ''' Values follow the Win32 ExitWindowsEx flags; EWX_FORCE and EWX_FORCEIFHUNG are modifiers
        ''' combined with Or onto one of the action values.
        ''' </summary>
        EWX_LOGOFF = 0
        EWX_SHUTDOWN = 1
        EWX_REBOOT = 2
        EWX_POWEROFF = 8
        EWX_RESTARTAPPS = 64
        EWX_FORCE = 4
        EWX_FORCEIFHUNG = 16
        ''' <summary>
        ''' PowerOff and ForceOthers hold the same numbers as EWX_POWEROFF and EWX_FORCE, so either
        ''' name can be used and both compare equal.
        ''' </summary>
        PowerOff = EWX_POWEROFF
        ForceOthers = EWX_FORCE
    End Enum

    ''' <summary>
    ''' Pack:=1 keeps the fields contiguous (4 + 8 + 4 = 16 bytes), matching the native
    ''' token-privileges layout with room for exactly one LUID and attribute pair.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=1)>
    Private Structure TOKEN_PRIVILEGES
        Public PrivilegeCount As Integer
        Public Luid As Long
        Public Attributes As Integer
    End Structure

    Public Delegate Sub setTextCallback(obj As Object, Ctrl As Object)

    Public Class OrderReport
        Public ReportID As Long                             'Reportテーブルのキー
        Public TotalMinutes As Integer                      '作業時間
        Public StartTime As Date                            '開始時間
        Public EndTime As Date                              '終了時間
        Public ReportType As String                         '作業レポート種類
        Public ReportDocumentId As String                   '注文書ID

        Public Sub New()
            '空コンストラクタ
        End Sub

        ''' <summary>
        ''' Parses a line of space-separated key=value tokens; only the first three tokens are read,
        ''' by position (start, end, report ID), so keys are ignored and a short or malformed line
        ''' throws. ReportType and ReportDocumentId are left unset.
        ''' </summary>
        Public Sub New(ByVal Line As String)
            Dim Day = Line.Split(" ")
            ' Each value has a date part, a colon, then a time written with hyphens; the hyphens
            ' become colons so Date can parse it. A time written with colons would be cut off at
            ' its first colon by the Split.
            StartTime = (Day(0).Split("=")(1).Split(":")(0) & " " & Day(0).Split("=")(1).Split(":")(1).Replace("-", ":"))
            EndTime = (Day(1).Split("=")(1).Split(":")(0) & " " & Day(1).Split("=")(1).Split(":")(1).Replace("-", ":"))
            ' The Double minute difference is narrowed to Integer; a start time of 10-30 and an
            ' end time of 12-00 on the same day give 90.
            TotalMinutes = EndTime.Subtract(StartTime).TotalMinutes
            ' The text after "=" is converted implicitly to Long, so a non-numeric ID throws.
            ReportID = Day(2).Split("=")(1)

        End Sub

    End Class
    ''' <summary>
    ''' 返品取り込み時に呼ばれるので、LocalSetting経由でパラメータを読み込まないようにする
    ''' </summary>
    Public Shared Function GetRemote() As Boolean

        ' Any failure, including the one-second timeout, returns False and leaves RemoteProgram as
        ' it was.
        Try

            'URLの作成
            Dim request As HttpWebRequest = WebRequest.Create(UtilAzure.VendorUrl("https://www.remote-service.example/getremote.php?passwordid=") & Parameters.PasswordID & "&sessionid=" & RemoteSessionID)

            request.Timeout = 1000

            'サーバーからの応答を受け取る
            Using response As HttpWebResponse = request.GetResponse()
                Dim resStream As Stream = response.GetResponseStream()
                Dim sr As StreamReader = New StreamReader(resStream, System.Text.Encoding.UTF8)
                Dim contents As String()
                ' The body is split on LF only, so a CR from CRLF endings stays on each line;
                ' Contains and Trim still tolerate it.
                contents = sr.ReadToEnd().Split(vbLf)

                For Each line As String In contents


                    ' Each NG marker ends the scan at once with False; returning inside Using
                    ' still disposes the response.
                    If line.Contains("CONNECT NG") Then
                        Return False
                    End If
                    If line.Contains("LICENSE NG") Then
                        Return False
                    End If
                    If line.Contains("SESSION NG") Then
                        ' A rejected session is recorded in RemoteProgram, which makes the shared
                        ' field non-empty even though the call fails.
                        RemoteProgram = "SESSION NG"
                        Return False
                    End If
                    If line.Contains("REMOTE") Then
                        ' Substring(7) drops the six-letter marker and one separator, so "REMOTE
                        ' abc" gives "abc"; a later REMOTE line overwrites an earlier one.
                        RemoteProgram = line.Substring(7).Trim()
                    End If

                Next
                sr.Close()
                resStream.Close()
                response.Close()
            End Using

            ' RemoteProgram is not cleared at the start of the call, so a value left by an earlier
            ' call also triggers the status report here.
            If RemoteProgram <> "" Then
                ' Reports order status 2; its result is ignored, so a failed report does not
                ' change this method's True.
                PutRemoteOrderStatus(2)
            End If

            Return True

        Catch ex As Exception

            Return False

        End Try

    End Function

    ''' <summary>
    ''' Works in two steps: it fetches a token, then sends the status with it. The first step's
    ''' errors are swallowed, leaving the token Nothing, and the status request is still sent with
    ''' an empty token value.
    ''' </summary>
    Public Shared Function PutRemoteOrderStatus(OrderStatus As Integer) As Boolean

        Dim retStatus As Boolean

        Dim getStatus As String = Nothing

        Try


            Dim wc As WebClient = New WebClient()

            wc.Headers.Add("User-Agent", "Sedozilla/4.0 (compatible; MSIE 6.0; Windows XP)")

            Parameters.PasswordID.ToString()

            Using Stream As Stream = wc.OpenRead(UtilAzure.VendorUrl("https://www.remote-service.example/putremote.php?cmd=gettoken&passwordid=") & Parameters.PasswordID & "&sessionid=" & RemoteSessionID)

                ' The token response is decoded as Shift_JIS, unlike the other replies here, which
                ' are read as UTF-8.
                Dim e As System.Text.Encoding = System.Text.Encoding.GetEncoding("Shift_JIS")
                Dim sr As StreamReader = New StreamReader(Stream, e)
                Dim html As String = sr.ReadToEnd()

                sr.Close()
                Stream.Close()

                Dim sr2 As New System.IO.StringReader(html)

                Dim line As String

                Dim arr() As String

                Do
                    line = sr2.ReadLine()
                    If line Is Nothing Then
                        Exit Do
                    End If

                    ' Expects tab-separated lines; a TOKENID line with no tab makes arr(1) throw,
                    ' which ends the token read through the empty Catch.
                    arr = line.Split(vbTab)

                    If arr(0) = "TOKENID" Then
                        If IsNumeric(arr(1)) Then
                            ' Only numeric tokens of at least 1000 are accepted: "TOKENID<tab>999"
                            ' is skipped and "TOKENID<tab>1234" is kept; the last accepted line
                            ' wins.
                            If CDbl(arr(1)) >= 1000 Then
                                getStatus = arr(1)
                            End If
                        End If
                    End If

                Loop

                sr2.Close()
            End Using

        Catch ex As Exception

        End Try


        Try

            'URLの作成
            Dim request As HttpWebRequest = WebRequest.Create(UtilAzure.VendorUrl("https://www.remote-service.example/putremote.php?token=") & getStatus & "&passwordid=" & Parameters.PasswordID & "&orderstatus=" & OrderStatus & "&sessionid=" & RemoteSessionID)

            request.Timeout = 1000

            'サーバーからの応答を受け取る
            Using response As HttpWebResponse = request.GetResponse()
                Dim resStream As Stream = response.GetResponseStream()
                Dim sr As StreamReader = New StreamReader(resStream, System.Text.Encoding.UTF8)

                ' The reply is read fully but not inspected; success means only that the request
                ' and read raised no exception.
                Dim resText = sr.ReadToEnd() '読み込みが終わらないと取得できない

                sr.Close()
                resStream.Close()
                response.Close()
            End Using

            retStatus = True

        Catch ex As Exception

            retStatus = False

        End Try

        Return retStatus
    End Function

    Public Shared Function PutRemotePCStatus(PCStatus As String) As Boolean

        Try

            ' With no session, Exit Try leaves the method without reaching a Return, so the
            ' Boolean default False is returned and no request is made.
            If RemoteSessionID = 0 Then
                Exit Try
            End If

            'URLの作成
            Dim request As HttpWebRequest = WebRequest.Create(UtilAzure.VendorUrl("https://www.remote-service.example/putremotepc.php?passwordid=") & Parameters.PasswordID & "&pcstatus=" & PCStatus & "&sessionid=" & RemoteSessionID)

            request.Timeout = 1000

            'サーバーからの応答を受け取る
            Using response As HttpWebResponse = request.GetResponse()
                Dim resStream As Stream = response.GetResponseStream()
                Dim sr As StreamReader = New StreamReader(resStream, System.Text.Encoding.UTF8)

                Dim resText = sr.ReadToEnd() '読み込みが終わらないと取得できない

                sr.Close()
                resStream.Close()
                response.Close()
            End Using

            Return True

        Catch ex As Exception

            Return False

        End Try

    End Function

    ''' <summary>
    ''' Sends the category list, appended to the query exactly as given, and scans the reply the
    ''' same way GetRemote does, adding PUT NG as a failure.
    ''' </summary>
    Public Shared Function PutRemoteCategory(categotylist As String) As Boolean

        Try

            'URLの作成
            Dim request As HttpWebRequest = WebRequest.Create(UtilAzure.VendorUrl("https://www.remote-service.example/putcategory.php?passwordid=") & Parameters.PasswordID & "&sessionid=" & RemoteSessionID & "&category=" & categotylist)

            request.Timeout = 1000

            'サーバーからの応答を受け取る
            Using response As HttpWebResponse = request.GetResponse()
                Dim resStream As Stream = response.GetResponseStream()
                Dim sr As StreamReader = New StreamReader(resStream, System.Text.Encoding.UTF8)
                Dim contents As String()
                contents = sr.ReadToEnd().Split(vbLf)

                For Each line As String In contents
                    If line.Contains("CONNECT NG") Then
                        Return False
                    End If
                    If line.Contains("LICENSE NG") Then
                        Return False
                    End If
                    If line.Contains("SESSION NG") Then
                        Return False
                    End If
                    If line.Contains("PUT NG") Then
                        Return False
                    End If
                    ' PUT OK and PUT NO are both accepted outcomes; neither changes the result,
                    ' which stays True unless an NG marker appears.
                    If line.Contains("PUT OK") Then
                        'nop
                    ElseIf line.Contains("PUT NO") Then
                        'nop
                    End If

                Next
                sr.Close()
                resStream.Close()
                response.Close()
            End Using

            Return True

        Catch ex As Exception

            Return False

        End Try

    End Function

    ''' <summary>
    ''' Loads a search page for the code in a hidden WebBrowser and takes the product code of the
    ''' result with data-index 1. It returns "" when the page shows a no-results message or nothing
    ''' matches, and Nothing after an exception, which is logged.
    ''' </summary>
    Public Shared Function GetNewAsin(ByVal asin As String) As String

        Try

            Dim strURL As String = UtilAzure.VendorUrl("https://www.amazon.co.jp/s?k=") & asin

            Using WebBrowser As New WebBrowser
                Dim strNewASIN As String = ""
                Dim strHtml As String
                Dim r As System.Text.RegularExpressions.MatchCollection
                Dim rs As System.Text.RegularExpressions.MatchCollection
                Dim rs2 As System.Text.RegularExpressions.MatchCollection

                '例外を防ぐ
                WebBrowser.ScriptErrorsSuppressed = True
                WebBrowser.Visible = False

                WebBrowser.Navigate(strURL)

                Dim i As Integer = 0

                Do

                    ' DoEvents pumps the message queue so the browser can keep loading while this
                    ' thread sleeps between readiness checks.
                    Threading.Thread.Sleep(UtilSymeren.BACKUP_FILE_MAX_COUNT)
                    Application.DoEvents()

                    If WebBrowser.IsBusy = False AndAlso
                    WebBrowser.ReadyState = WebBrowserReadyState.Complete AndAlso
                    WebBrowser.Document IsNot Nothing Then
                        Exit Do
                    End If

                    i += 1

                    ' The counter is raised after each failed check, so the throw comes on the
                    ' 41st unsuccessful poll; it is caught below.
                    If i > 40 Then '最大20秒待つ
                        Throw New ApplicationException("Time Out GoURL")
                    End If

                Loop

                Threading.Thread.Sleep(UtilSymeren.BACKUP_FILE_MAX_COUNT)
                Application.DoEvents()

                strHtml = WebBrowser.Document.Body.InnerHtml

                ' Matches a 10-character code: alphanumeric, a digit, a digit or B/b, then seven
                ' alphanumerics.
                Dim pat As String = "data-index=""1"" data-asin=""[0-9A-Za-z][0-9][0-9Bb][0-9A-Za-z]{7}"""
                Dim pat2 As String = "キーワードを絞るか、以下をお試しください"
                Dim pat3 As String = asin & "</SPAN><SPAN class=""a-size-base a-color-base"">の検索に一致する商品はありませんでした"

                r = System.Text.RegularExpressions.Regex.Matches(strHtml, pat)
                rs = Regex.Matches(strHtml, pat2)
                rs2 = Regex.Matches(strHtml, pat3)

                ' A result is taken only when both no-results phrases are absent, so a page that
                ' carries suggestions yields "".
                If rs.Count = 0 AndAlso rs2.Count = 0 AndAlso r.Count > 0 Then

                    strNewASIN = System.Text.RegularExpressions.Regex.Match(r(0).Value, "[0-9A-Za-z][0-9][0-9Bb][0-9A-Za-z]{7}").Value

                End If

                Return strNewASIN
            End Using


        Catch ex As Exception

            ErrorLog(ex.ToString(), False)

        End Try

    End Function

    ''' <summary>
    ''' Builds the shipping notice body from a delivery number. For the three "other" slots, the
    ''' configured ship method replaces the generic name. Carriers with a known tracking page get a
    ''' link paragraph ending in the literal placeholder [[追跡番号]].
    ''' </summary>
    Public Shared Function GetDefaultDeliveryMailBody(deliveryNo As Integer) As String
        Dim deliveryName As String = (DeliveryCompany.Item(deliveryNo))

        ' Only DELIVERY_OTHER1 to 3 have a substitute; another entry containing SONOTA keeps its
        ' name and falls to the generic opening below.
        If deliveryName.Contains(SONOTA) Then
            Select Case deliveryNo
                Case DELIVERY_OTHER1
                    deliveryName = Parameters.ShipMethod
                Case DELIVERY_OTHER2
                    deliveryName = Parameters.ShipMethod2
                Case DELIVERY_OTHER3
                    deliveryName = Parameters.ShipMethod3
            End Select
        End If

        Dim mailBody As String

        mailBody = String.Empty

        ' An empty or still-generic name gives the opening that names no method.
        If String.IsNullOrEmpty(deliveryName) OrElse deliveryName.Contains(SONOTA) Then
            mailBody = "商品をお送りしました。" + vbCrLf + vbCrLf
        Else
            mailBody = String.Format("商品は{0}にてお送りしました。", deliveryName) + vbCrLf + vbCrLf
        End If

        mailBody += "通常2～5日以内に届きますので、到着まで今しばらくお待ちください。" + vbCrLf
        mailBody += "万が一、１週間経っても届かない場合は、こちらで配送状況を確認しますので、" + vbCrLf
        mailBody += "大変お手数おかけ致しますが、その旨ご連絡ください。" + vbCrLf
        mailBody += "また何か不備等ございましたら、お申し出いただけますようお願いします。" + vbCrLf + vbCrLf + vbCrLf

        Dim trackingPartOfMailBody As String = String.Empty

        Dim trackingURL As String = String.Empty

        Select Case deliveryNo

            Case DELIVERY_YAMATO
                trackingURL = "http://jizen.kuronekoyamato.co.jp/jizen/servlet/crjz.b.NQ0010?id="

            Case DELIVERY_YUPACK, DELIVERY_500, DELIVERY_YUPACKET, DELIVERY_CLICKPOST
                trackingURL = "https://trackings.post.japanpost.jp/services/srv/search/?search=%E8%BF%BD%E8%B7%A1%E3%82%B9%E3%82%BF%E3%83%BC%E3%83%88&requestNo1="

            Case DELIVERY_SAGAWA
                trackingURL = "http://k2k.sagawa-exp.co.jp/p/web/okurijosearch.do?okurijoNo="

        End Select

        If Not String.IsNullOrEmpty(trackingURL) Then
            ' The carrier is looked up from the original table entry, not the substituted ship
            ' method, so the tracking paragraph names the carrier.
            Dim companyName = GetCarrierName(DeliveryCompany(deliveryNo))

            trackingPartOfMailBody = String.Format("配達状況は以下「{0}」サイトより確認いただけます。", companyName) + vbCrLf +
                            trackingURL + "[[追跡番号]]" + vbCrLf + vbCrLf + vbCrLf
        End If

        Dim triggerpartOfMailBody As String = "また機会があればよろしくお願いします。" + vbCrLf

        Return mailBody + trackingPartOfMailBody + triggerpartOfMailBody

    End Function

    ''' <summary>
    ''' Select Case here compares against table entries evaluated in order, so the first case whose
    ''' entry equals the name wins. For the "other" slots, the configured company is used when set
    ''' and CARRIER_OTHER otherwise.
    ''' </summary>
    Public Shared Function GetCarrierName(deliveryName As String) As String
        Dim carrierName = String.Empty
        Select Case deliveryName
            Case DeliveryCompany(DELIVERY_YAMATO)
                carrierName = CARRIER_YAMATO
            Case DeliveryCompany(DELIVERY_SASHI), DeliveryCompany(DELIVERY_YUPACK), DeliveryCompany(DELIVERY_500), DeliveryCompany(DELIVERY_CLICKPOST), DeliveryCompany(DELIVERY_YUPACKET)
                carrierName = CARRIER_JAPANPOST
            Case DeliveryCompany(DELIVERY_SAGAWA)
                carrierName = CARRIER_SAGAWA

            Case DeliveryCompany(DELIVERY_OTHER1)
                carrierName = If(String.IsNullOrEmpty(Parameters.ShipCompany), CARRIER_OTHER, Parameters.ShipCompany)
            Case DeliveryCompany(DELIVERY_OTHER2)
                carrierName = If(String.IsNullOrEmpty(Parameters.ShipCompany2), CARRIER_OTHER, Parameters.ShipCompany2)
            Case DeliveryCompany(DELIVERY_OTHER3)
                carrierName = If(String.IsNullOrEmpty(Parameters.ShipCompany3), CARRIER_OTHER, Parameters.ShipCompany3)

            ' These two literal names are matched directly because they are not looked up through
            ' DeliveryCompany.
            Case "クロネコメール便"
                carrierName = CARRIER_YAMATO
            Case "佐川メール便"
                carrierName = CARRIER_SAGAWA
            Case Else
                carrierName = CARRIER_OTHER
        End Select
        Return carrierName
    End Function

    ''' <summary>
    ''' When the text contains "JST" and starts with a 10-character token and an 8-character token
    ''' such as 12:34:56, only those two are kept, which drops the zone marker and anything after
    ''' it. Otherwise the whole text is parsed as is, using the current culture.
    ''' </summary>
    Public Shared Function ConvertDate(ByVal dateValue As String) As DateTime
        Dim date_text As String = dateValue

        If dateValue.Contains("JST") Then
            Dim date_values() As String = dateValue.Split()
            If date_values.Length > 1 AndAlso date_values(0).Length = 10 AndAlso date_values(1).Length = 8 Then
                date_text = date_values(0) + " " + date_values(1)
            End If
        End If

        Try
            Return DateTime.Parse(date_text)
        Catch ex As Exception
            ' Rethrows with Throw alone, so the caller sees the original parse exception and
            ' stack.
            Throw

        End Try

    End Function

    Public Shared Function InputFilePath(ByVal fileName As String) As String

        ' アプリケーション配下のinputフォルダを基準とした絶対パス
        Return RootFilePath("Input\" + fileName)

    End Function

    Public Shared Function RootFilePath(ByVal fileName As String) As String

        ' One leading backslash is removed so the joined path does not contain a doubled
        ' separator.
        If fileName.StartsWith("\") Then
            fileName = fileName.Substring(1)
        End If
        ' Resolves two folders above the startup folder: with a startup folder X\bin\Debug,
        ' "Input\a.csv" becomes X\Input\a.csv once GetFullPath collapses the "..".
        Return System.IO.Path.GetFullPath(Application.StartupPath + "\..\..\" + fileName)

    End Function

End Class

''' <summary>
''' Orders strings by ordinal comparison, independent of culture.
''' </summary>
Class ParamComparer2
    Implements IComparer(Of String)

    ''' <summary>
    ''' クエリ名の比較関数
    ''' </summary>
    Public Function Compare(p1 As String, p2 As String) As Integer Implements System.Collections.Generic.IComparer(Of String).Compare
        ' CompareOrdinal compares UTF-16 code units, so "B" sorts before "a", and Nothing sorts
        ' before any string.
        Return [String].CompareOrdinal(p1, p2)
    End Function

End Class

End Namespace
