' Wraps a set of backend HTTP endpoints that upload feed files, request and download reports, page
' through inventory supply records and read upload statuses and results, most of them in an MWS
' form and an SP-API form chosen by SpApiOAuthFlag. Each call builds a multipart or URL-encoded
' body from the shared SellerID, MWSAuthToken and SpApiRefreshToken values. It posts that body
' synchronously by blocking on .Result and retries after a non-OK reply or an exception, pausing
' with Thread.Sleep and Application.DoEvents, then throws ApplicationException once its failure
' budget is spent. Reports are fetched in a fixed order: request an ID, poll its status until it
' is terminal, then download by ID. Inventory pages are chained through a NextToken response
' header. MainFrm must be assigned before SP-API inventory paging, which keeps its throttle
' timestamp there.
Imports System.IO
Imports System.Net
Imports System.Net.Http
Imports System.Text
Imports System.Xml

Namespace Symeren
''' <summary>
''' Every member is Shared, so all callers share the three HttpClient fields and the endpoint
''' configuration; nothing here is kept per instance.
''' </summary>
Public Class UtilAzure
    ''' <summary>
    ''' Read only by SpApiSetFBAInventoryStream through its lastExecTimeDic. If it is still Nothing
    ''' there, the exception is caught as an ordinary failure and retried, so five such passes end
    ''' in the inventory timeout exception instead of a clear error.
    ''' </summary>
    Public Shared MainFrm As frmMain

    ''' <summary>
    ''' Each instance holds three HttpClient objects, and three instances are built in advance. The
    ''' outer class takes HttpClient from the first instance, HttpClient2 from the second and
    ''' HttpClient3 from the third, so the three clients it uses belong to separate instances.
    ''' </summary>
    Public Class HttpClientSingleton

        ''' <summary>
        ''' Each field is created in the private constructor and can be replaced only through the
        ''' matching property setter.
        ''' </summary>
        Private _httpClient As HttpClient
        Private _httpClient2 As HttpClient
        Private _httpClient3 As HttpClient
        'Checking instance as soon as application launches
        Private Shared _instance As New HttpClientSingleton
        ''' <summary>
        ''' Shared initializers run once, when the type is first touched, so all three instances and
        ''' all nine clients exist before any GetInstance or Current call can return.
        ''' </summary>
        Private Shared _instance2 As New HttpClientSingleton
        Private Shared _instance3 As New HttpClientSingleton

        ''' <summary>
        ''' The setters replace a client on one instance only. UtilAzure copies its three clients
        ''' into its own shared fields when it initializes, so a replacement made later does not
        ''' reach those fields.
        ''' </summary>
        Public Property HttpClient As HttpClient
            Get
                Return _httpClient
            End Get
            Set(ByVal value As HttpClient)
                _httpClient = value
            End Set
        End Property

        Public Property HttpClient2 As HttpClient
            Get
                Return _httpClient2
            End Get
            Set(ByVal value As HttpClient)
                _httpClient2 = value
            End Set
        End Property

        Public Property HttpClient3 As HttpClient
            Get
                Return _httpClient3
            End Get
            Set(ByVal value As HttpClient)
                _httpClient3 = value
            End Set
        End Property

        ''' <summary>
        ''' Being private, the constructor is called only by the three shared initializers. Each
        ''' client takes its timeout from HTTP_CLIENT_TIMEOUT, which is declared in the enclosing
        ''' class.
        ''' </summary>
        Private Sub New()
            _httpClient = New HttpClient
            _httpClient.Timeout = TimeSpan.FromMilliseconds(HTTP_CLIENT_TIMEOUT)

            _httpClient2 = New HttpClient
            _httpClient2.Timeout = TimeSpan.FromMilliseconds(HTTP_CLIENT_TIMEOUT)

            _httpClient3 = New HttpClient
            _httpClient3.Timeout = TimeSpan.FromMilliseconds(HTTP_CLIENT_TIMEOUT)
        End Sub

        ''' <summary>
        ''' GetInstance, GetInstance2 and GetInstance3 return the same objects as Current, Current2
        ''' and Current3, so either form reaches the same clients.
        ''' </summary>
        Public Shared Function GetInstance() As HttpClientSingleton
            Return _instance
        End Function

        Public Shared Function GetInstance2() As HttpClientSingleton
            Return _instance2
        End Function

        Public Shared Function GetInstance3() As HttpClientSingleton
            Return _instance3
        End Function

        'This replaces GetInstance()
        Public Shared ReadOnly Property Current() As HttpClientSingleton
            Get
                Return _instance
            End Get
        End Property

        Public Shared ReadOnly Property Current2() As HttpClientSingleton
            Get
                Return _instance2
            End Get
        End Property

        Public Shared ReadOnly Property Current3() As HttpClientSingleton
            Get
                Return _instance3
            End Get
        End Property

    End Class

    ''' <summary>
    ''' 3,600,000 ms is one hour and applies to each request on every shared client. A ten-failure
    ''' retry loop below can therefore block its caller for up to about ten hours if every attempt
    ''' runs to the timeout.
    ''' </summary>
    Private Const HTTP_CLIENT_TIMEOUT As Integer = 3600000
    ' Azureの各API
    Private Shared AzureFunctionCreateReportURL As String = UtilAzure.VendorUrl("https://functions.example/api/Function1?code=<FUNCTION_KEY>")
    ''' <summary>
    ''' Unlike the endpoint properties further down, these two Function URLs are computed once, when
    ''' the shared fields initialize, so a VendorServer value changed later does not affect them.
    ''' Their query strings hold the code parameter, which is why log lines print only the part
    ''' before '?'.
    ''' </summary>
    Private Shared AzureFunctionGetReportIdURL As String = UtilAzure.VendorUrl("https://functions.example/api/SpApiGetReportIdListFunction?code=<FUNCTION_KEY>")

    ''' <summary>
    ''' httpClient serves most calls. httpClient2 serves the SP-API upload status and result calls
    ''' and the two product calls. httpClient3 is used only for SP-API inventory pages, so those
    ''' pages never share a client with the other calls.
    ''' </summary>
    Private Shared httpClient As HttpClient = HttpClientSingleton.Current.HttpClient
    Private Shared httpClient2 As HttpClient = HttpClientSingleton.Current2.HttpClient2
    Private Shared httpClient3 As HttpClient = HttpClientSingleton.Current3.HttpClient3

    ''' <summary>
    ''' The value is recomputed on each read, and every endpoint property below appends a path to
    ''' it, so each request URL goes through VendorUrl when the call is made.
    ''' </summary>
    Public Shared ReadOnly Property AZURE_DOMAIN() As String
        Get
            Return UtilAzure.VendorUrl("https://backend.example/")
        End Get
    End Property

    ''' <summary>
    ''' Setting VendorServer (appSettings in srk.exe.config): when it holds a base address such as
    ''' http://127.0.0.1:5091/, every vendor host is reached there as <base><host>/<path>; when it is
    ''' empty or missing, the URL stays as written. The setting named by key (VendorFtpServer for the
    ''' FTP host, e.g. ftp://127.0.0.1:2121/) works the same way.
    ''' </summary>
    Public Shared Function VendorUrl(ByVal url As String, Optional ByVal key As String = "VendorServer") As String
        Dim server As String = System.Configuration.ConfigurationManager.AppSettings(key)
        ' IsNullOrEmpty treats a missing key and an empty value alike, and both leave the URL
        ' exactly as passed.
        If String.IsNullOrEmpty(server) Then Return url
        ' Only the scheme and its '://' are dropped; host, port, path and query are kept after the
        ' base, so a code= query value in a Function URL is kept when the address is rewritten.
        Return server.TrimEnd("/"c) & "/" & url.Substring(url.IndexOf("://") + 3)
    End Function

    ''' <summary>
    ''' Returns on the first 200 reply. Any other status or any exception counts one failure with a
    ''' 100 ms pause, and the tenth failure ends in an ApplicationException whose message names the
    ''' file. The form is rebuilt, and the file read again, on every attempt.
    ''' </summary>
    Public Shared Sub ExcuteFileUploadWmsApi(ByVal filePath As String, ByVal feedType As String)
        ' フォルダを除いたファイル名
        Dim fileName As String = Path.GetFileName(filePath)

        Dim ErrorCount As Integer = 0
        Do
            Try
                ' アップロード処理
                Using Response As HttpResponseMessage = httpClient.PostAsync(AZURE_UPLOAD_API_URL, CreateFormFileUpload(filePath, feedType)).Result
                    ' Only 200 counts as success; another 2xx status such as 201 or 204 is logged
                    ' and retried like an error.
                    If Response.StatusCode.Equals(HttpStatusCode.OK) Then
                        ' アップロード成功
                        Return
                    Else
                        ErrorCount += 1
                        ' The short sleep and DoEvents let the UI thread handle queued messages
                        ' between attempts, because this call blocks that thread while it waits.
                        Threading.Thread.Sleep(100)
                        Application.DoEvents()
                        ErrorLog("AzureのAPIでエラーが発生しました。(18) HttpStatusCode=" & CType(Response.StatusCode, String), True)

                        ' リトライ
                    End If
                End Using
            Catch ex As Exception
                ' Blocking on .Result wraps network failures and client timeouts in an
                ' AggregateException, so they land in this Catch and count the same as a bad
                ' status.
                ErrorCount += 1
                Threading.Thread.Sleep(100)
                Application.DoEvents()
                ErrorLog(ex.ToString, True)

                ' リトライ
            End Try
        Loop While (ErrorCount < 10)

        ' アップロードが失敗した場合、例外を発生させる
        Throw New ApplicationException("アップロードにてエラーが発生しました。" & vbNewLine & "Amazonのウェブサービスにて不具合が発生している可能性があります。時間をあけてから再度アップロードを行うか、手動アップロードを行ってください。" & vbNewLine & "ファイル名：" & fileName)
    End Sub

    ''' <summary>
    ''' Uses the same ten-failure, 100 ms scheme as ExcuteFileUploadWmsApi. It posts the SP-API
    ''' form, which adds the refresh token, to the SP-API upload endpoint, and it logs the path and
    ''' feed type before the first attempt.
    ''' </summary>
    Public Shared Sub ExcuteFileUploadSpApi(ByVal filePath As String, ByVal feedType As String)
        Dim fileName As String = Path.GetFileName(filePath)
        Dim ErrorCount As Integer = 0
        ErrorLog("[SP-API] ExcuteFileUploadSpApi() filePath: " & filePath & ", feedType: " & feedType, True)
        Do
            Try
                ' アップロード処理
                Using Response As HttpResponseMessage = httpClient.PostAsync(AZURE_SP_API_UPLOAD_API_URL, SpCreateFormFileUpload(filePath, feedType)).Result
                    If Response.StatusCode.Equals(HttpStatusCode.OK) Then
                        ' アップロード成功
                        Return
                    Else
                        ErrorCount += 1
                        Threading.Thread.Sleep(100)
                        Application.DoEvents()
                        ErrorLog("AzureのAPIでエラーが発生しました。(19) HttpStatusCode=" & CType(Response.StatusCode, String), True)

                        ' リトライ
                    End If
                End Using
            Catch ex As Exception
                ErrorCount += 1
                Threading.Thread.Sleep(100)
                Application.DoEvents()
                ErrorLog("[SP-API] Exception at ExcuteFileUploadSpApi() " & ex.ToString, True)

                ' リトライ
            End Try
        Loop While (ErrorCount < 10)
        ' アップロードが失敗した場合、例外を発生させる
        Throw New ApplicationException("アップロードにてエラーが発生しました。" & vbNewLine & "Amazonのウェブサービスにて不具合が発生している可能性があります。時間をあけてから再度アップロードを行うか、手動アップロードを行ってください。" & vbNewLine & "ファイル名：" & fileName)
    End Sub
    ''' <summary>
    ''' Starts a report and waits for it. It gets a request ID from the side chosen by
    ''' SpApiOAuthFlag, then polls that ID's status about once per second until the first
    ''' comma-separated field is a terminal status. It returns the whole last status reply, so the
    ''' caller parses any fields after the first.
    ''' </summary>
    Public Shared Function ExcuteGetReportStatusIdMwsApi(ByVal reportType As String, ByVal startDate As String, ByVal endDate As String) As String
        Dim requestReportId As String
        ' The flag is read again inside the polling loop, so the request and the polls go to the
        ' same side only while the flag stays unchanged during the call.
        If SpApiOAuthFlag Then
            ErrorLog("[SP-API] 1-ExcuteGetReportStatusIdMwsApi reportType:" & reportType & ", startDate: " & startDate & ", endDate: " & endDate, True)
            requestReportId = ExcuteSpApiGetRequestReportId(reportType, startDate, endDate)
            ErrorLog("[SP-API] 2-ExcuteGetReportStatusIdMwsApi requestReportId:[" & requestReportId & "]", True)
        Else
            requestReportId = ExcuteGetRequestReportIdMwsApi(reportType, startDate, endDate)
        End If
        ' ReportStatusIDが出力されるまであきらめず繰り返し取得
        Dim responseMsg As String = String.Empty
        Dim firstMsg As String
        Dim finishFlg As Boolean
        ' This loop has no pass limit. It ends only on a terminal status, or when a poll call
        ' throws after spending its own retry budget.
        Do
            If SpApiOAuthFlag Then
                responseMsg = ExcuteSpApiGetReportId(requestReportId)
                ' Example: a reply "DONE,123" gives firstMsg "DONE" and ends the loop. A reply
                ' with no comma is taken whole as the status, and any other first field keeps
                ' polling.
                firstMsg = responseMsg.Split(",")(0)
                finishFlg = firstMsg.Equals("DONE") Or firstMsg.Equals("FATAL") Or firstMsg.Equals("CANCELLED")
            Else
                responseMsg = ExcuteGetReportIdMwsApi(requestReportId)
                firstMsg = responseMsg.Split(",")(0)
                ' The MWS statuses are wrapped in underscores and include a done-without-data
                ' case, so the two sides use separate sets of terminal values.
                finishFlg = firstMsg.Equals("_DONE_") Or firstMsg.Equals("_DONE_NO_DATA_") Or firstMsg.Equals("_CANCELLED_")
            End If
            Application.DoEvents()
            ' The sleep also follows the poll that finishes, so a completed report still costs
            ' about one more second before the method returns.
            Threading.Thread.Sleep(1000)
        Loop Until finishFlg
        If SpApiOAuthFlag = True Then
            ErrorLog("[SP-API] 3-ExcuteGetReportStatusIdMwsApi requestReportId:" & requestReportId & ", reportStatusId: " & responseMsg, True)
        End If
        Return responseMsg
    End Function

    ''' <summary>
    ''' Posts a report request ID and returns the status body on 200. Ten counted failures, each
    ''' followed by a one-second pause, end in a timeout exception.
    ''' </summary>
    Public Shared Function ExcuteGetReportIdMwsApi(ByVal requestReportId As String) As String
        Dim ErrorCount As Integer = 0
        Do
            Try
                Using Response As HttpResponseMessage = httpClient.PostAsync(AZURE_GET_REPORT_STATUS_ID_API_URL, CreateFormReportId(requestReportId)).Result
                    ' The body is read before the status check so that an error reply can be
                    ' logged with its text.
                    Dim readResult As String = Response.Content.ReadAsStringAsync.Result
                    If Response.StatusCode.Equals(HttpStatusCode.OK) Then
                        ' レポートURL取得成功
                        Return readResult
                    Else
                        ' リトライ
                        ErrorCount += 1
                        Threading.Thread.Sleep(1000)
                        Application.DoEvents()
                        ErrorLog("AzureのAPIでエラーが発生しました。(1) ErrorMessage=" & readResult, True)
                    End If
                End Using
            Catch ex As Exception
                ' A ThreadAbortException is neither counted nor logged. Under .NET Framework the
                ' runtime raises it again at the end of the Catch block, so an abort still leaves
                ' the loop.
                If TypeOf ex Is System.Threading.ThreadAbortException = False Then
                    ' リトライ
                    ErrorCount += 1
                    Threading.Thread.Sleep(1000)
                    Application.DoEvents()
                    ErrorLog(ex.ToString, True)
                End If
            End Try
        Loop While (ErrorCount < 10)

        ' URL取得が失敗した場合、例外を発生させる
        Throw New ApplicationException("レポート要求タイムアウトエラー")
    End Function
    ''' <summary>
    ''' Uses the same scheme against the SP-API status endpoint, with the limit of ten held in
    ''' LoopLimit. Every exception message is logged before the abort check, and the final count is
    ''' logged before the throw.
    ''' </summary>
    Public Shared Function ExcuteSpApiGetReportId(ByVal requestReportId As String) As String
        Dim ErrorCount As Integer = 0
        Dim LoopLimit As Integer = 10
        Do
            Try
                Using Response As HttpResponseMessage = httpClient.PostAsync(AZURE_SP_API_GET_REPORT_STATUS_ID_API_URL, CreateFormReportId(requestReportId)).Result
                    Dim readResult As String = Response.Content.ReadAsStringAsync.Result
                    If Response.StatusCode.Equals(HttpStatusCode.OK) Then
                        ' レポートURL取得成功
                        Return readResult
                    Else
                        ' リトライ
                        ErrorCount += 1
                        Threading.Thread.Sleep(1000)
                        Application.DoEvents()
                        ErrorLog("AzureのAPIでエラーが発生しました。(20) ExcuteSpApiGetReportId(), ErrorMessage=" & readResult, True)
                    End If
                End Using
            Catch ex As Exception
                ErrorLog("[SP-API]ExcuteSpApiGetReportId  Exception ex.Message:" & ex.Message, True)
                If TypeOf ex Is System.Threading.ThreadAbortException = False Then
                    ' リトライ
                    ErrorCount += 1
                    Threading.Thread.Sleep(1000)
                    Application.DoEvents()
                End If
            End Try
        Loop While (ErrorCount < LoopLimit)

        ErrorLog("[SP-API] ExcuteSpApiGetReportId() requestReportId: " & requestReportId & ", レポート要求タイムアウトエラー errorCount:" & ErrorCount.ToString, True)
        ' URL取得が失敗した場合、例外を発生させる
        Throw New ApplicationException("レポート状態取得(SP-API)タイムアウトエラー")
    End Function
    ''' <summary>
    ''' Downloads a report body by ID. Up to ten failures are allowed, each followed by a one-second
    ''' pause, and the error body is logged for non-OK replies.
    ''' </summary>
    Public Shared Function ExcuteGetReportMwsApi(ByVal reportId As String) As Stream
        Dim ErrorCount As Integer = 0
        Do
            Try
                Using response As HttpResponseMessage = httpClient.PostAsync(AZURE_GET_REPORT_API_URL, CreateFormReport(reportId)).Result
                    Using responseStream As Stream = response.Content.ReadAsStreamAsync.Result
                        If response.StatusCode.Equals(HttpStatusCode.OK) Then
                            ' The Using blocks dispose the response and its stream on return, so
                            ' the body is copied into a MemoryStream, which the caller then owns
                            ' and must dispose.
                            Dim memoryStream As Stream = New MemoryStream()
                            responseStream.CopyTo(memoryStream)
                            ' CopyTo leaves the position at the end of the copy, so without this
                            ' rewind a reader would see an empty stream.
                            memoryStream.Position = 0
                            Return memoryStream
                        Else
                            ' リトライ
                            ErrorCount += 1
                            Threading.Thread.Sleep(1000)
                            Application.DoEvents()
                            Dim readResult As String = response.Content.ReadAsStringAsync.Result
                            ErrorLog("AzureのAPIでエラーが発生しました。(2) ErrorMessage=" & readResult, True)
                        End If
                    End Using
                End Using
            Catch ex As Exception
                ' リトライ
                ErrorCount += 1
                Threading.Thread.Sleep(1000)
                Application.DoEvents()
                ErrorLog(ex.ToString, True)
            End Try
        Loop While (ErrorCount < 10)

        ' URL取得が失敗した場合、例外を発生させる
        Throw New ApplicationException("レポート要求タイムアウトエラー")
    End Function
    ''' <summary>
    ''' Returns the whole report decoded as UTF-8, downloaded from the side chosen by
    ''' SpApiOAuthFlag. The nested Using blocks dispose the MemoryStream that the download call
    ''' handed over.
    ''' </summary>
    Public Shared Function ExcuteGetReportStringMwsApi(ByVal reportId As String) As String
        If SpApiOAuthFlag Then
            ErrorLog("[SP-API] ExcuteGetReportStringMwsApi reportId:" & reportId, True)
            Using responseStream As Stream = ExcuteSpApiGetReport(reportId)
                Using responseReader As StreamReader = New StreamReader(responseStream, Encoding.GetEncoding("utf-8"))
                    Dim reportStr As String = responseReader.ReadToEnd()
                    ' Logs a line count for the SP-API report. Text with two line feeds splits
                    ' into three pieces and logs 3, while text with no line feed logs "null".
                    ErrorLog("[SP-API] ExcuteGetReportStatusIdMwsApi reportStr.split(\n).Length:" & IIf(reportStr IsNot Nothing AndAlso reportStr.Contains(vbLf), reportStr.Split(ControlChars.Lf).Length.ToString(), "null"), True)
                    Return reportStr
                End Using
            End Using
        Else
            Using responseStream As Stream = ExcuteGetReportMwsApi(reportId)
                Using responseReader As StreamReader = New StreamReader(responseStream, Encoding.GetEncoding("utf-8"))
                    Return responseReader.ReadToEnd()
                End Using
            End Using
        End If
    End Function
    ''' <summary>
    ''' Allows three failures here, against ten for the MWS download, each with a one-second pause.
    ''' The report ID is logged with every error body so that failures can be matched to a request.
    ''' </summary>
    Public Shared Function ExcuteSpApiGetReport(ByVal reportId As String) As Stream
        Dim ErrorCount As Integer = 0
        Dim LoopLimit As Integer = 3
        ErrorLog("[SP-API] ExcuteSpApiGetReport reportId:" & reportId, True)
        Do
            Try
                Using response As HttpResponseMessage = httpClient.PostAsync(AZURE_SP_API_GET_REPORT_API_URL, CreateFormReport(reportId)).Result
                    Using responseStream As Stream = response.Content.ReadAsStreamAsync.Result
                        If response.StatusCode.Equals(HttpStatusCode.OK) Then
                            Dim memoryStream As Stream = New MemoryStream()
                            responseStream.CopyTo(memoryStream)
                            memoryStream.Position = 0
                            Return memoryStream
                        Else
                            ' リトライ
                            Threading.Thread.Sleep(1000)
                            Application.DoEvents()
                            Dim readResult As String = response.Content.ReadAsStringAsync.Result
                            ErrorLog("AzureのAPIでエラーが発生しました。(3) reportId: " & reportId & ", ErrorMessage=" & readResult, True)
                            ErrorCount += 1
                        End If
                    End Using
                End Using
            Catch ex As Exception
                ErrorCount += 1
                Threading.Thread.Sleep(1000)
                Application.DoEvents()
                ErrorLog("ExcuteSpApiGetReport: " & ex.ToString, True)
            End Try
        Loop While (ErrorCount < LoopLimit)
        ErrorLog("[SP-API]レポート要求タイムアウトエラー", True)
        ' URL取得が失敗した場合、例外を発生させる
        Throw New ApplicationException("レポート要求タイムアウトエラー")
    End Function

    ''' <summary>
    ''' Asks the MWS side to start a report of the given type and date range, and returns the
    ''' request ID body on 200. Five failures, one second apart, end in a timeout exception.
    ''' </summary>
    Private Shared Function ExcuteGetRequestReportIdMwsApi(ByVal reportType As String, ByVal startDate As String, ByVal endDate As String) As String
        Dim ErrorCount As Integer = 0
        Dim LoopLimit As Integer = 5
        Do
            Try
                Using Response As HttpResponseMessage = httpClient.PostAsync(AZURE_GET_REQUEST_REPORTID_API_URL, CreateFormRequestId(reportType, startDate, endDate)).Result
                    Dim readResult As String = Response.Content.ReadAsStringAsync.Result
                    If Response.StatusCode.Equals(HttpStatusCode.OK) Then
                        ' レポートURL取得成功
                        Return readResult
                    Else
                        ' リトライ
                        ErrorCount += 1
                        Threading.Thread.Sleep(1000)
                        Application.DoEvents()
                        ErrorLog("AzureのAPIでエラーが発生しました。(4) errorCount:" & ErrorCount.ToString & ", ErrorMessage=" & readResult, True)
                    End If
                End Using
            Catch ex As Exception
                ' リトライ
                ErrorCount += 1
                Threading.Thread.Sleep(1000)
                Application.DoEvents()
                ErrorLog(ex.ToString, True)
            End Try
        Loop While (ErrorCount < LoopLimit)

        ' URL取得が失敗した場合、例外を発生させる
        Throw New ApplicationException("レポート要求タイムアウトエラー")
    End Function

    ''' <summary>
    ''' Creates a report through the Function URL and returns its body on 200. The pause before the
    ''' next attempt depends on the status and the error text, and one kind of reply is thrown at
    ''' once instead of retried.
    ''' </summary>
    Private Shared Function ExcuteSpApiGetRequestReportId(ByVal reportType As String, ByVal startDate As String, ByVal endDate As String) As String
        Dim ErrorCount As Integer = 0
        Dim LoopLimit As Integer = 3
        Do
            Try
                Using response As HttpResponseMessage = httpClient.PostAsync(AzureFunctionCreateReportURL, CreateFormRequestId(reportType, startDate, endDate)).Result
                    Dim readResult As String = response.Content.ReadAsStringAsync.Result
                    Dim statusCode As HttpStatusCode = response.StatusCode
                    ' Splitting at '?' logs only the base address, so the code query value in the
                    ' URL is kept out of the log.
                    ErrorLog("[SP-API] ExcuteSpApiGetRequestReportId() url: " & AzureFunctionCreateReportURL.Split("?"c)(0) & " code:" & CStr(statusCode) & ", message:" & readResult, True)
                    ' レポートURL取得成功
                    If statusCode.Equals(HttpStatusCode.OK) Then
                        ErrorLog("[SP-API] AzureのAPI " & AzureFunctionCreateReportURL.Split("?"c)(0) & " code:" & CStr(statusCode), True)
                        Return readResult
                    ElseIf statusCode.Equals(HttpStatusCode.InternalServerError) Then
                        ' A quota error waits 65 seconds, the longest pause in this file. A 500
                        ' whose text matches none of the three phrases falls through with no pause
                        ' and is only counted.
                        If readResult.Contains("You exceeded your quota for the requested resource.") Then
                            Threading.Thread.Sleep(65000)
                            Application.DoEvents()
                            ErrorLog("[SP-API] AzureのAPIでスロットル発生 code:" & CStr(statusCode) & ", ErrorMessage=" & readResult & ", errorCount:" & ErrorCount.ToString(), True)
                        ElseIf readResult.Contains("The request timed out") Then
                            Threading.Thread.Sleep(1000)
                            Application.DoEvents()
                            ErrorLog("[SP-API] AzureのAPI " & AzureFunctionCreateReportURL.Split("?"c)(0) & " でTime Outが発生。 statusCd:" & CStr(statusCode) & ", errorCount:" & ErrorCount.ToString() & ", message:" & readResult, True)
                        ElseIf readResult.Contains("Access to requested resource is denied.") Then
                            ' Access denied is not retried. The exception thrown next leaves the
                            ' Try and is passed on by the filtered Catch below.
                            ErrorLog("[SP-API] AzureのAPIでエラーが発生しました。(5-0) statusCd:" & CStr(statusCode) & ", ErrorMessage=" & readResult & ", errorCount:" & ErrorCount.ToString(), True)
                            Throw New ApplicationException("レポート要求アクセス拒否エラー " & readResult)
                        End If
                    ElseIf statusCode.Equals(HttpStatusCode.BadGateway) Then
                        ' A 502 waits one second before the next attempt; any status not handled
                        ' above waits five seconds in the Else branch.
                        Threading.Thread.Sleep(1000)
                        Application.DoEvents()
                        ErrorLog("[SP-API] AzureのAPIでエラーが発生しました。(5-502) statusCd:" & CStr(statusCode) & ", errorCount:" & ErrorCount.ToString(), True)
                    Else
                        ' リトライ
                        Threading.Thread.Sleep(5000)
                        Application.DoEvents()
                        ErrorLog("[SP-API] AzureのAPIでエラーが発生しました。(5) statusCd:" & CStr(statusCode) & ", ErrorMessage=" & readResult & ", errorCount:" & ErrorCount.ToString(), True)
                    End If
                End Using
            Catch ex As ApplicationException When ex.Message.StartsWith("レポート要求アクセス拒否エラー")
                ' The filter on the message prefix keeps the denied-access exception away from the
                ' general Catch, which would count it and retry. Throw with no argument keeps the
                ' original stack trace.
                Throw
            Catch ex As Exception
                ' リトライ
                Threading.Thread.Sleep(3000)
                Application.DoEvents()
                ' Exceptions, including a timeout of the one-hour client, wait three seconds and
                ' are then counted by the shared increment after the Try.
                ErrorLog(" 00:" & ex.ToString, True)
            End Try
            ' Every pass that does not return counts once, whatever the branch, so LoopLimit 3
            ' allows at most three requests. Only a denied-access reply is thrown on at once.
            ' Example: quota, quota, timeout spends about 65 + 65 + 1 s before the exception.
            ErrorCount += 1
            If ErrorCount >= LoopLimit Then
                ' URL取得が失敗した場合、例外を発生させる
                Throw New ApplicationException("レポート要求タイムアウトエラー errorCount:" & ErrorCount.ToString)
            End If
            Application.DoEvents()
        Loop
    End Function
    ''' <summary>
    ''' Fetches the order report ID list from the side chosen by SpApiOAuthFlag and turns it into
    ''' OrderReport objects. The SP-API side returns a JSON object and the MWS side returns XML, and
    ''' CreateOrderReport reads the format that matches the same flag.
    ''' </summary>
    Public Shared Function ExcuteGetReportIdListMwsApi(ByVal Count As Integer, Optional days As Integer = 0) As List(Of OrderReport)
        Dim reportIdList As String
        If SpApiOAuthFlag Then
            ' period is fixed at 0 here, so this path never sends a CreatedUntil bound. A days
            ' value above 0 adds a CreatedSince bound.
            reportIdList = ExcuteSpApiGetReportIdList(Count, days, 0)
        Else
            reportIdList = ExcuteGetReportIdListXmlMwsApi(Count)
        End If
        Dim orderReportList As List(Of OrderReport) = CreateOrderReport(reportIdList)
        Return orderReportList
    End Function

    ''' <summary>
    ''' Returns the raw XML list on 200; every failure pauses only 100 ms before the next attempt.
    ''' </summary>
    Private Shared Function ExcuteGetReportIdListXmlMwsApi(ByVal count As Integer) As String
        Dim ErrorCount As Integer = 0
        Do
            Try
                Using Response As HttpResponseMessage = httpClient.PostAsync(AZURE_GET_REPORTIDLIST_API_URL, CreateFormReportIdList()).Result
                    Dim readResult As String = Response.Content.ReadAsStringAsync.Result
                    If Response.StatusCode.Equals(HttpStatusCode.OK) Then
                        ' レポートURL取得成功
                        Return readResult
                    Else
                        ' リトライ
                        ErrorCount += 1
                        Threading.Thread.Sleep(100)
                        Application.DoEvents()
                        ErrorLog("AzureのAPIでエラーが発生しました。(6) ErrorMessage=" & readResult, True)
                    End If
                End Using
            Catch ex As Exception
                ' リトライ
                ErrorCount += 1
                Threading.Thread.Sleep(100)
                Application.DoEvents()
                ErrorLog(ex.ToString, True)
            End Try
        Loop While (ErrorCount < 100) ' 手動実行時、通信が途切れる現象が頻発していた時のリトライ回数

        ' URL取得が失敗した場合、例外を発生させる
        Throw New ApplicationException("MWS注文レポートID取得エラー")
    End Function

    ''' <summary>
    ''' Asks the Function endpoint for up to count shipping-order reports. Five failures end in an
    ''' exception, with a pause that depends on the error text.
    ''' </summary>
    Public Shared Function ExcuteSpApiGetReportIdList(ByVal count As Integer, Optional ByVal days As Integer = 0, Optional ByVal period As Integer = 0) As String
        Dim ErrorCount As Integer = 0
        Dim LoopLimit As Integer = 5
        ErrorLog("[SP-API] ExcuteSpApiGetReportIdList param count(report max):" & CStr(count) & ", days:" & days.ToString() & ", period:" & CStr(period), True)
        Do
            Try
                Using response As HttpResponseMessage = httpClient.PostAsync(AzureFunctionGetReportIdURL, CreateFormReportIdList("GET_ORDER_REPORT_DATA_SHIPPING", count, days, period)).Result
                    Dim readResult As String = response.Content.ReadAsStringAsync.Result
                    Dim statusCode As HttpStatusCode = response.StatusCode
                    If statusCode.Equals(HttpStatusCode.OK) Then
                        ' レポートURL取得成功
                        ErrorLog("[SP-API] ExcuteSpApiGetReportIdList AzureFunctionGetReportIdURL:" & AzureFunctionGetReportIdURL.Split("?"c)(0) & ", response.StatusCode:" & statusCode.ToString() & ", errorCount:" & CStr(ErrorCount) & ", message:" & readResult, True)
                        Return readResult
                    Else
                        ' A throttled reply waits 44 seconds, so five throttled replies in a row
                        ' spend about 220 seconds before the exception. LWA errors and other
                        ' failures wait 500 ms.
                        If readResult.Contains("throttled") Then
                            ErrorCount += 1
                            Threading.Thread.Sleep(44000)
                            Application.DoEvents()
                            ErrorLog("[SP-API] AzureのAPIでエラーが発生しました。(7-throttled) code:" & statusCode.ToString() & ", ErrorMessage=" & readResult, True)
                        ElseIf readResult.Contains("LWA error") Then
                            ErrorCount += 1
                            Threading.Thread.Sleep(500)
                            Application.DoEvents()
                            ErrorLog("[SP-API] AzureのAPIでエラーが発生しました。(7-LWA) code:" & statusCode.ToString() & ", ErrorMessage=" & readResult, True)
                        Else
                            ' リトライ
                            ErrorCount += 1
                            Threading.Thread.Sleep(500)
                            Application.DoEvents()
                            ErrorLog("[SP-API] AzureのAPIでエラーが発生しました。(7) code:" & statusCode.ToString() & ", ErrorMessage=" & readResult, True)
                        End If
                    End If
                End Using
            Catch ex As Exception
                ' リトライ
                ErrorCount += 1
                Threading.Thread.Sleep(500)
                Application.DoEvents()
                ErrorLog("Exception with unhandled. ex.Msg:" & ex.Message, True)
            End Try
        Loop While (ErrorCount < LoopLimit)

        ' URL取得が失敗した場合、例外を発生させる
        Throw New ApplicationException("SP-API注文レポートID取得エラー")
    End Function
    ''' <summary>
    ''' Sends one fixed product query with the given seller ID and refresh token, or the stored ones
    ''' when an argument is Nothing. It returns "OK" on a 200 reply and "NO" once the failure count
    ''' reaches three. It uses HttpWebRequest instead of the shared clients, so that class's own
    ''' default timeout applies rather than the one-hour setting.
    ''' </summary>
    Public Shared Function ExcuteSpApiGetProductTest(Optional SellerID As String = Nothing, Optional RefreshToken As String = Nothing) As String
        Dim ErrorCount As Integer = 0
        Do
            Try
                'Language Set B/W
                Dim enc As System.Text.Encoding = System.Text.UTF8Encoding.UTF8

                '送信時のデータ生成、POST送信
                'APIの呼び出し
                'ヘッダの設定
                Dim url As String = ""
                ' The MWSName value 6 is the same one SearchCatalogItems sends to this endpoint.
                Dim MWSName As Integer = 6
                Dim str As String = ""

                url = AZURE_DOMAIN & "api/SpApiProduct/"


                Dim Params As New Hashtable
                Params("MWSName") = MWSName
                Params("applicationVersion") = My.Application.Info.Version.ToString
                ' Each argument falls back on its own, so passing only a seller ID still sends the
                ' stored refresh token.
                If (SellerID IsNot Nothing) Then
                    Params("SellerId") = SellerID
                Else
                    Params("SellerId") = UtilSymeren.SellerID
                End If
                Params("content") = "花"
                If (RefreshToken IsNot Nothing) Then
                    Params("SpApiRefreshToken") = RefreshToken
                Else
                    Params("SpApiRefreshToken") = SpApiRefreshToken
                End If

                For Each key As String In Params.Keys
                    ' Keys and values are percent-encoded before joining, and Hashtable order is
                    ' unspecified, so the pairs can go out in any order.
                    str &= String.Format("{0}={1}&", Uri.EscapeDataString(key), Uri.EscapeDataString(Convert.ToString(Params(key))))
                Next

                '末尾の"&"を削除する  
                str = str.TrimEnd("&"c)

                ' The body is encoded once, and its byte count becomes ContentLength, which must
                ' equal the number of bytes written to the request stream below.
                Dim postBytes As Byte() = Encoding.UTF8.GetBytes(str)


                ' ''ヘッダーの設定
                Dim req As HttpWebRequest = DirectCast(WebRequest.Create(url), HttpWebRequest)
                req.Method = "POST"
                req.ContentType = "application/x-www-form-urlencoded"
                req.ContentLength = postBytes.Length
                ' With Proxy set to Nothing, the request skips proxy detection and connects
                ' directly.
                req.Proxy = Nothing
                req.Accept = "gzip, deflate, br"
                ' ''requestStreamを取得
                Using reqStream As System.IO.Stream = req.GetRequestStream()
                ' ''POST送信
                reqStream.Write(postBytes, 0, postBytes.Length)
                End Using

                ' GetResponse blocks until the reply headers arrive, and disposing the response
                ' releases the connection for the next attempt.
                Using response As HttpWebResponse = DirectCast(req.GetResponse(), HttpWebResponse)

                ' レポートの取得
                If response.StatusCode.Equals(HttpStatusCode.OK) Then
                    ' 正常終了
                    Return "OK"
                Else
                    ' A 500 handled here adds three, which reaches the limit after that single
                    ' attempt. Other non-OK statuses and exceptions add one, allowing up to three
                    ' attempts with 100 ms pauses.
                    If response.StatusCode.Equals(HttpStatusCode.InternalServerError) Then
                        ' エラー終了 
                        ErrorCount += 3
                        Threading.Thread.Sleep(100)
                        Application.DoEvents()
                        ErrorLog("[SP-API] AzureのAPIでエラー(500)が発生しました。", True)
                    Else
                        ErrorCount += 1
                        Threading.Thread.Sleep(100)
                        Application.DoEvents()
                        ErrorLog("[SP-API] AzureのAPIでエラーが発生しました。", True)
                    End If
                End If
                End Using
            Catch ex As Exception
                ErrorCount += 1
                Threading.Thread.Sleep(100)
                Application.DoEvents()
                ErrorLog(ex.ToString, True)
            End Try
        Loop While (ErrorCount < 3)

        ' Reached only after the failure count reaches three; callers get a plain string rather
        ' than an exception.
        Return "NO"

    End Function
    ''' <summary>
    ''' Posts the cancel-report form and returns on 200. Ten failures, one second apart, end in an
    ''' exception.
    ''' </summary>
    Public Shared Sub ExcuteCancelReportMwsApi()
        Dim ErrorCount As Integer = 0
        Do
            Try
                Using Response As HttpResponseMessage = httpClient.PostAsync(AZURE_CANCEL_REPORT_API_URL, CreateFormCancelReport()).Result
                    If Response.StatusCode.Equals(HttpStatusCode.OK) Then
                        ' 正常終了
                        Return
                    Else
                        ' リトライ
                        ErrorCount += 1
                        Threading.Thread.Sleep(1000)
                        Application.DoEvents()
                        Dim readResult As String = Response.Content.ReadAsStringAsync.Result
                        ErrorLog("AzureのAPIでエラーが発生しました。(9) ErrorMessage=" & readResult, True)
                    End If
                End Using
            Catch ex As Exception
                ' リトライ
                ErrorCount += 1
                Threading.Thread.Sleep(1000)
                Application.DoEvents()
                ErrorLog(ex.ToString, True)
            End Try
        Loop While (ErrorCount < 10)

        ' 失敗した場合、例外を発生させる
        Throw New ApplicationException("FBA出荷レポートのキャンセルリクエストエラー")
    End Sub
    ''' <summary>
    ''' CreateFormCancelReport adds the refresh token only while SpApiOAuthFlag is set, so this
    ''' SP-API call sends it only in that state. Otherwise it matches the MWS cancel call.
    ''' </summary>
    Public Shared Sub ExcuteSpApiCancelReport()
        Dim ErrorCount As Integer = 0
        Do
            Try
                Using Response As HttpResponseMessage = httpClient.PostAsync(AZURE_SP_API_CANCEL_REPORT_API_URL, CreateFormCancelReport()).Result
                    If Response.StatusCode.Equals(HttpStatusCode.OK) Then
                        ' 正常終了
                        Return
                    Else
                        ' リトライ
                        ErrorCount += 1
                        Threading.Thread.Sleep(1000)
                        Application.DoEvents()
                        Dim readResult As String = Response.Content.ReadAsStringAsync.Result
                        ErrorLog("[SP-API] AzureのAPIでエラーが発生しました。(10) ErrorMessage=" & readResult, True)
                    End If
                End Using
            Catch ex As Exception
                ' リトライ
                ErrorCount += 1
                Threading.Thread.Sleep(1000)
                Application.DoEvents()
                ErrorLog(ex.ToString, True)
            End Try
        Loop While (ErrorCount < 10)

        ' 失敗した場合、例外を発生させる
        Throw New ApplicationException("FBA出荷レポートのキャンセルリクエストエラー")
    End Sub

    ''' <summary>
    ''' Downloads the inventory body for the given start time as one rewound MemoryStream, which the
    ''' caller owns. Ten failures, one second apart, end in an exception.
    ''' </summary>
    Public Shared Function ExcuteGetFBAInventoryMwsApi(ByVal queryStartDateTime As Date) As Stream
        Dim ErrorCount As Integer = 0
        Do
            Try
                Using response As HttpResponseMessage = httpClient.PostAsync(AZURE_GET_FBA_INVENTORY_API_URL, CreateFormFbaInventory(queryStartDateTime)).Result
                    Using responseStream As Stream = response.Content.ReadAsStreamAsync.Result
                        If response.StatusCode.Equals(HttpStatusCode.OK) Then
                            Dim memoryStream As Stream = New MemoryStream()
                            responseStream.CopyTo(memoryStream)
                            memoryStream.Position = 0
                            Return memoryStream
                        Else
                            ' リトライ
                            ErrorCount += 1
                            Threading.Thread.Sleep(1000)
                            Application.DoEvents()
                            Dim readResult As String = response.Content.ReadAsStringAsync.Result
                            ErrorLog("AzureのAPIでエラーが発生しました。(11) ErrorMessage=" & readResult, True)
                        End If
                    End Using
                End Using
            Catch ex As Exception
                ' リトライ
                ErrorCount += 1
                Threading.Thread.Sleep(1000)
                Application.DoEvents()
                ErrorLog(ex.ToString, True)
            End Try
        Loop While (ErrorCount < 10)

        ' 失敗した場合、例外を発生させる
        Throw New ApplicationException("FBA出荷レポート要求タイムアウトエラー")
    End Function

    ''' <summary>
    ''' Gathers every SP-API inventory page into one list. Example: a reply set of three pages means
    ''' one first call and two loop passes, so loopCnt logs 2 and the count logged is the total
    ''' across all pages.
    ''' </summary>
    Public Shared Function ExcuteGetFBAInventoryListSPApi(ByVal queryStartDateTime As Date) As List(Of FBAInventorySupply)
        ErrorLog("[SP-API] ExcuteGetFBAInventoryListSPApi queryStartDateTime:" & queryStartDateTime.ToString(), True)
        Dim returnData As List(Of FBAInventorySupply) = New List(Of FBAInventorySupply)
        ' The first call passes an empty token. Each call returns the token from the reply header,
        ' and an empty token stops the loop.
        Dim nextToken As String = SpApiSetFBAInventoryStream(returnData, queryStartDateTime, String.Empty)
        Dim loopCnt As Integer = 0
        Do Until String.IsNullOrEmpty(nextToken)
            nextToken = SpApiSetFBAInventoryStream(returnData, queryStartDateTime, nextToken)
            loopCnt += 1
        Loop
        ErrorLog("[SP-API] ExcuteGetFBAInventoryListSPApi setList.Count: " & CStr(returnData.Count) & ", loop cnt:" & CStr(loopCnt), True)
        Return returnData
    End Function

    ''' <summary>
    ''' Conditional("DEBUG") makes the compiler drop calls to this method in builds without DEBUG.
    ''' It rewrites test.txt in the working directory, one line per record, sorted by SellerSKU.
    ''' </summary>
    <Diagnostics.Conditional("DEBUG")>
    Private Shared Sub SPApiDebugListFileOutPut(ByVal list As List(Of FBAInventorySupply))
        ' OrderBy builds a new list, so the caller's list keeps its order.
        list = list.OrderBy(Function(x) x.SellerSKU).ToList
        System.IO.File.Delete("test.txt")
        For Each item As FBAInventorySupply In list
            Dim output As String = String.Concat(item.SellerSKU, " ", item.ASIN, " ", item.FNSKU, " ", item.Condition, " ", item.InStockSupplyQuantity, " ", item.TotalSupplyQuantity, vbCrLf)
            System.IO.File.AppendAllText("test.txt", output)
        Next
    End Sub
    ''' <summary>
    ''' Fetches one inventory page through httpClient3, appends its records to setList and returns
    ''' the next-page token, or an empty string when paging ends. Five failures end in an exception,
    ''' and requests are spaced by the throttle check at the top of each pass.
    ''' </summary>
    Private Shared Function SpApiSetFBAInventoryStream(ByVal setList As List(Of FBAInventorySupply), ByVal queryStartDateTime As Date, ByVal nextToken As String) As String
        Dim ErrorCount As Integer = 0
        Dim LoopLimit As Integer = 5

        ' スロットル決定
        Const EXECUTE_NAME As String = "getInventorySummaries"
        Const THROTTLE As Integer = 500 ' TPSが2なので500msec間隔
        ' スロットル制御
        Dim lastExec As Date
        Do
            Try
                ' The time of the last start is kept in MainFrm.lastExecTimeDic under
                ' EXECUTE_NAME, so the gap is kept across pages and across separate calls, not
                ' only within this loop.
                If MainFrm.lastExecTimeDic.TryGetValue(EXECUTE_NAME, lastExec) Then
                    ' A request goes out only when more than 500 ms have passed. Example: with
                    ' lastExec 10:00:00.200 and now 10:00:00.800, now minus 500 ms is
                    ' 10:00:00.300, which is later than lastExec, so the stored time is updated
                    ' and the request is sent.
                    If 0 < DateTime.Now.AddMilliseconds(-THROTTLE).CompareTo(lastExec) Then
                        ' 前回実行から指定秒数(THROTTLE秒)超で、更新可能
                        ' 前回実行時間の更新
                        MainFrm.lastExecTimeDic.TryUpdate(EXECUTE_NAME, DateTime.Now, lastExec)
                        ErrorLog("[" & EXECUTE_NAME & "] Nowで更新", True)
                    Else
                        ' まだ更新できない
                        Dim waitMsec As Integer = CInt(lastExec.AddMilliseconds(THROTTLE).Ticks / 10000 - DateTime.Now.Ticks / 10000)
                        ' waitMsec is the time left until lastExec plus 500 ms, in milliseconds,
                        ' because ticks are 100 ns and ticks/10000 is milliseconds. With lastExec
                        ' 10:00:00.200 and now 10:00:00.500 it is 200.
                        ErrorLog("[" & EXECUTE_NAME & "] sleep " & waitMsec.ToString() & " msec.", True)
                        Threading.Thread.Sleep(waitMsec)
                        ' Continue Do jumps straight back to the throttle check and skips the
                        ' limit test at the bottom, so waiting never counts as a failure.
                        Continue Do
                    End If
                Else
                    ' 追加発生
                    MainFrm.lastExecTimeDic.TryAdd(EXECUTE_NAME, DateTime.Now)
                    ErrorLog("[" & EXECUTE_NAME & "] Nowで登録", True)
                End If

                ' SPApiCreateFormFbaInventoryList sends the start time and the token together on
                ' every page, with empty token text on the first page.
                Using response As HttpResponseMessage = httpClient3.PostAsync(AZURE_SP_API_GET_FBA_INVENTORY_LIST_API_URL, SPApiCreateFormFbaInventoryList(queryStartDateTime, nextToken)).Result
                    Using responseStream As Stream = response.Content.ReadAsStreamAsync.Result
                        ErrorLog("1. httpClient3.PostAsync.Result end.", True)
                        Dim returnCode As HttpStatusCode = response.StatusCode
                        ' The content is read a second time as text so that error replies can be
                        ' matched against known phrases and logged.
                        Dim returnContent As String = response.Content.ReadAsStringAsync.Result
                        ErrorLog("2. response.Content.ReadAsStringAsync().Result end.", True)
                        If returnCode.Equals(HttpStatusCode.OK) Then
                            Application.DoEvents()
                            ' システムのリフレッシュを促し、既存ExcuteGetInventory()側のProgress Formを正常に更新されることをサポートする
                            SetFBAInventoryList(responseStream, setList)
                            ' The call above is the Stream overload of SetFBAInventoryList. A page
                            ' with no records is logged but still returns its token, so paging
                            ' continues.
                            If (0 < setList.Count) Then
                                ErrorLog("[SP-API] SpApiSetFBAInventoryStream exit Do. setList.Count : " & setList.Count & ", errorCount:" & ErrorCount.ToString(), True)
                            Else
                                ErrorLog("[SP-API] SetFBAInventoryList setList.Count is zero, errorCount:" & ErrorCount.ToString(), True)
                            End If
                            Return GetNextToken(response)
                        ElseIf (returnCode.Equals(HttpStatusCode.InternalServerError) And returnContent.Contains("Invalid request, please check your input")) Then
                            ErrorLog("[SP-API] SpApiSetFBAInventoryStream exit Do.  Message:An error has occurred. ExceptionMessage:Invalid request, please check your input.", True)
                            ' 無事に処理を終えた
                            Return String.Empty
                        Else
                            ' リトライ
                            ErrorCount += 1
                            ' Errors have no sleep of their own here; the throttle check at the
                            ' top of the next pass gives the only gap before a retry.
                            Application.DoEvents()
                            ErrorLog("[SP-API] AzureのAPIでエラーが発生しました。(12) code:" & CStr(returnCode) & ", ErrorMessage=" & returnContent, True)
                        End If
                    End Using

                End Using

            Catch ex As Exception
                ' リトライ
                ErrorCount += 1
                Application.DoEvents()
                ErrorLog("SpApiSetFBAInventoryStream " & ex.ToString, True)
            End Try

            ' Checked after every pass that does not return. The fifth failure ends paging with an
            ' exception, and records already added to setList stay in the caller's list.
            If ErrorCount >= LoopLimit Then
                ErrorLog("[SP-API] SpApiSetFBAInventoryStream: FBA出荷レポート要求タイムアウトエラー", True)
                Throw New ApplicationException("FBA出荷レポート要求タイムアウトエラー")
            End If
        Loop

    End Function

    ''' <summary>
    ''' Copies the stream into memory and builds records until the end, like the Stream overload of
    ''' SetFBAInventoryList. It has no per-record exception handling, so a record that fails to
    ''' build ends the method with that exception.
    ''' </summary>
    Private Shared Sub SPApiSetFBAInventoryList(ByVal fbaStream As Stream, ByVal setList As List(Of FBAInventorySupply))
        ErrorLog("[SP-API]SPApiSetFBAInventoryList setList.Count : " & setList.Count, True)
        Dim memoryStream As Stream = New MemoryStream
        fbaStream.CopyTo(memoryStream)
        memoryStream.Position = 0

        Do While memoryStream.Position < memoryStream.Length
            Dim fbaInventory As FBAInventorySupply = New FBAInventorySupply(memoryStream)
            setList.Add(fbaInventory)
        Loop
    End Sub

    ''' <summary>
    ''' Pages the same way as ExcuteGetFBAInventoryListSPApi, but through SetFBAInventoryList on
    ''' httpClient, with no throttle and no page count logging.
    ''' </summary>
    Public Shared Function ExcuteGetFBAInventoryListMwsApi(ByVal queryStartDateTime As Date) As List(Of FBAInventorySupply)
        Dim returnData As List(Of FBAInventorySupply) = New List(Of FBAInventorySupply)
        Dim nextToken As String = SetFBAInventoryList(returnData, queryStartDateTime, String.Empty)
        Do Until String.IsNullOrEmpty(nextToken)
            nextToken = SetFBAInventoryList(returnData, queryStartDateTime, nextToken)
        Loop
        Return returnData
    End Function

    ''' <summary>
    ''' Produces the same output as SPApiDebugListFileOutPut, and calls to it are likewise removed
    ''' from builds without DEBUG.
    ''' </summary>
    <Diagnostics.Conditional("DEBUG")>
    Private Shared Sub DebugListFileOutPut(ByVal list As List(Of FBAInventorySupply))
        list = list.OrderBy(Function(x) x.SellerSKU).ToList
        System.IO.File.Delete("test.txt")
        For Each item As FBAInventorySupply In list
            Dim output As String = String.Concat(item.SellerSKU, " ", item.ASIN, " ", item.FNSKU, " ", item.Condition, " ", item.InStockSupplyQuantity, " ", item.TotalSupplyQuantity, vbCrLf)
            System.IO.File.AppendAllText("test.txt", output)
        Next
    End Sub
    ''' <summary>
    ''' Fetches one MWS inventory page, appends its records and returns the next token from the
    ''' reply header. Ten failures, one second apart, end in an exception.
    ''' </summary>
    Private Shared Function SetFBAInventoryList(ByVal setList As List(Of FBAInventorySupply), ByVal queryStartDateTime As Date, ByVal nextToken As String) As String
        Dim ErrorCount As Integer = 0
        Do
            Try
                Dim httpClientHandler As HttpClientHandler = New HttpClientHandler()
                httpClientHandler.UseCookies = True
                ' CreateFormFbaInventoryList sends QueryStartDateTime on the first page and
                ' NextToken after that, never both.
                Using response As HttpResponseMessage = httpClient.PostAsync(AZURE_GET_FBA_INVENTORY_LIST_API_URL, CreateFormFbaInventoryList(queryStartDateTime, nextToken)).Result
                    Using responseStream As Stream = response.Content.ReadAsStreamAsync.Result
                        If response.StatusCode.Equals(HttpStatusCode.OK) Then
                            Application.DoEvents()
                            ' システムのリフレッシュを促し、既存ExcuteGetInventory()側のProgress Formを正常に更新されることをサポートする
                            SetFBAInventoryList(responseStream, setList)
                            ErrorLog("SetFBAInventoryList() setList.Count : " & setList.Count & ", errorCount:" & ErrorCount.ToString(), False)
                            Return GetNextToken(response)
                        Else
                            ' リトライ
                            ErrorCount += 1
                            Threading.Thread.Sleep(1000)
                            Application.DoEvents()
                            Dim readResult As String = response.Content.ReadAsStringAsync.Result
                            ErrorLog("AzureのAPIでエラーが発生しました。(13) ErrorMessage=" & readResult, True)
                        End If
                    End Using
                End Using
            Catch ex As Exception
                ' リトライ
                ErrorCount += 1
                Threading.Thread.Sleep(1000)
                Application.DoEvents()
                ErrorLog(ex.ToString, True)
            End Try
        Loop While (ErrorCount < 10)

        ' 失敗した場合、例外を発生させる
        Throw New ApplicationException("FBA出荷レポート要求タイムアウトエラー")
    End Function
    ''' <summary>
    ''' Takes the first value of the FbaInventory-NextToken response header. A missing header gives
    ''' an empty string, which both paging loops treat as the last page.
    ''' </summary>
    Private Shared Function GetNextToken(ByVal response As HttpResponseMessage) As String
        Dim values As IEnumerable(Of String)
        If response.Headers.TryGetValues("FbaInventory-NextToken", values) Then
            Return values.First()
        End If

        Return String.Empty
    End Function

    ''' <summary>
    ''' Copies the response stream into memory so that its length and position can be read, then
    ''' builds one record per pass until the position reaches the end.
    ''' </summary>
    Private Shared Sub SetFBAInventoryList(ByVal fbaStream As Stream, ByVal setList As List(Of FBAInventorySupply))

        Dim memoryStream As Stream = New MemoryStream
        fbaStream.CopyTo(memoryStream)
        memoryStream.Position = 0

        ' The loop relies on each FBAInventorySupply construction moving the position forward; an
        ' empty stream adds nothing.
        Do While memoryStream.Position < memoryStream.Length
            ' A record that fails to build is logged, and the loop goes on from the current
            ' position instead of dropping the rest of the page.
            Try
                Dim fbaInventory As FBAInventorySupply = New FBAInventorySupply(memoryStream)
                setList.Add(fbaInventory)
            Catch ex As Exception
                ' 連休明けに発生した謎エラー？ 旧データの残留では？
                ErrorLog("FBAInventorySupply 生成、リスト追加時に例外発生 " & ex.Message & IIf(fbaStream Is Nothing, "", ", fbaStream.Length:" & fbaStream.Length.ToString()), True)
            End Try
        Loop
    End Sub

    ''' <summary>
    ''' Returns the MWS upload status body on 200. Ten failures, one second apart, end in an
    ''' exception.
    ''' </summary>
    Public Shared Function ExcuteGetUploadStatusesMwsApi() As String
        Dim ErrorCount As Integer = 0
        Do
            Try
                Using Response As HttpResponseMessage = httpClient.PostAsync(AZURE_GET_UPLOAD_STATUSES_API_URL, CreateFormUploadStatuses()).Result
                    If Response.StatusCode.Equals(HttpStatusCode.OK) Then
                        Return Response.Content.ReadAsStringAsync.Result
                    Else
                        ' リトライ
                        ErrorCount += 1
                        Threading.Thread.Sleep(1000)
                        Application.DoEvents()
                        Dim readResult As String = Response.Content.ReadAsStringAsync.Result
                        ErrorLog("AzureのAPIでエラーが発生しました。(14) ErrorMessage=" & readResult, True)
                    End If
                End Using
            Catch ex As Exception
                ' リトライ
                ErrorCount += 1
                Threading.Thread.Sleep(1000)
                Application.DoEvents()
                ErrorLog(ex.ToString, True)
            End Try
        Loop While (ErrorCount < 10)

        ' 失敗した場合、例外を発生させる
        Throw New ApplicationException("アップロードステータス取得タイムアウトエラー")
    End Function
    ''' <summary>
    ''' Reads upload statuses through httpClient2 with a three-failure budget, where some 500
    ''' replies use up the whole budget at once. The body is read before the status check so that
    ''' error text can be matched.
    ''' </summary>
    Public Shared Function ExcuteSpApiGetUploadStatuses() As String
        ErrorLog("[SP-API] ExcuteSpApiGetUploadStatuses", True)
        Dim ErrorCount As Integer = 0
        Dim LoopLimit As Integer = 3
        Do
            Try
                Using Response As HttpResponseMessage = httpClient2.PostAsync(AZURE_SP_API_GET_UPLOAD_STATUSES_API_URL, CreateFormUploadStatuses()).Result
                    Dim readResult As String = Response.Content.ReadAsStringAsync.Result
                    If Response.StatusCode.Equals(HttpStatusCode.OK) Then
                        Return readResult
                    Else
                        If Response.StatusCode.Equals(HttpStatusCode.InternalServerError) Then
                            ' A 500 that reports a timeout, denied access or an exceeded quota
                            ' adds LoopLimit, so the check after the Try throws right away.
                            ' Example: a 502 (count 1) followed by a 500 with "Time out:" (count
                            ' 4) ends after two requests.
                            If readResult.Contains("The request timed out") OrElse readResult.Contains("Time out:") Then
                                ErrorCount += LoopLimit
                                Application.DoEvents()
                                ErrorLog("[SP-API] AzureのAPI " & AZURE_SP_API_GET_UPLOAD_STATUSES_API_URL & "でTime Outが発生。", True)
                            ElseIf readResult.Contains("Access to requested resource is denied") OrElse readResult.Contains("You exceeded your quota for the requested resource") Then
                                ErrorCount += LoopLimit
                                Application.DoEvents()
                                ErrorLog("[SP-API] AzureのAPI " & AZURE_SP_API_GET_UPLOAD_STATUSES_API_URL & "でThrottleが発生。 ", True)
                            Else
                                ErrorCount += 1
                                Threading.Thread.Sleep(500)
                                Application.DoEvents()
                                ErrorLog("[SP-API] AzureのAPIでエラーが発生しました。(15-500) response.StatusCode:" & CStr(Response.StatusCode) & ", ErrorMessage=" & readResult & ", errorCount:" & ErrorCount.ToString(), True)
                                ' リトライ
                            End If
                        Else
                            ' リトライ
                            ErrorCount += 1
                            Threading.Thread.Sleep(500)
                            Application.DoEvents()
                            ErrorLog("[SP-API] AzureのAPIでエラーが発生しました。(15) response.StatusCode:" & CStr(Response.StatusCode) & ", ErrorMessage=" & readResult & ", errorCount:" & ErrorCount.ToString(), True)
                        End If
                    End If
                End Using
            Catch ex As Exception
                ' リトライ
                ErrorCount += 1
                ' Exceptions count one with no pause; the DoEvents after the limit check is the
                ' only gap before the next request.
                Application.DoEvents()
                ErrorLog("[SP-API] ExcuteSpApiGetUploadStatuses " & ex.ToString, True)
            End Try
            If ErrorCount >= LoopLimit Then
                ' 失敗した場合、例外を発生させる
                ErrorLog("[SP-API] ExcuteSpApiGetUploadStatuses: アップロードステータス取得でリトライ回数超過", True)
                Throw New ApplicationException("アップロードステータス取得でリトライ回数超過")
            End If
            Application.DoEvents()
        Loop

    End Function
    ''' <summary>
    ''' Returns an MWS upload result body for the given submission ID. A non-OK reply waits 2.5
    ''' seconds and an exception waits one second, and ten failures end in an exception.
    ''' </summary>
    Public Shared Function ExcuteGetUploadResultMwsApi(ByVal id As String) As String
        Dim ErrorCount As Integer = 0
        Do
            Try
                Using Response As HttpResponseMessage = httpClient.PostAsync(AZURE_GET_UPLOAD_RESULT_API_URL, CreateFormUploadResult(id)).Result
                    If Response.StatusCode.Equals(HttpStatusCode.OK) Then
                        Return Response.Content.ReadAsStringAsync.Result
                    Else
                        ' リトライ
                        ErrorCount += 1
                        Threading.Thread.Sleep(2500)
                        Application.DoEvents()
                        Dim readResult As String = Response.Content.ReadAsStringAsync.Result
                        ErrorLog("AzureのAPIでエラーが発生しました。(16) ErrorMessage=" & readResult, True)
                    End If
                End Using
            Catch ex As Exception
                ' リトライ
                ErrorCount += 1
                Threading.Thread.Sleep(1000)
                Application.DoEvents()
                ErrorLog(ex.ToString, True)
            End Try
        Loop While (ErrorCount < 10)

        ' 失敗した場合、例外を発生させる
        Throw New ApplicationException("アップロード結果取得タイムアウトエラー")
    End Function
    ''' <summary>
    ''' The SP-API form sends the ID as FeedId with the refresh token and no MWSAuthToken. It uses
    ''' the same ten-failure, one-second scheme through httpClient2.
    ''' </summary>
    Public Shared Function ExcuteSpApiGetUploadResult(ByVal id As String) As String
        ErrorLog("[SP-API] ExcuteSpApiGetUploadResultMwsApi id: " & id, True)
        Dim ErrorCount As Integer = 0
        Do
            Try
                Using Response As HttpResponseMessage = httpClient2.PostAsync(AZURE_SP_API_GET_UPLOAD_RESULT_API_URL, SPCreateFormUploadResult(id)).Result
                    If Response.StatusCode.Equals(HttpStatusCode.OK) Then
                        Return Response.Content.ReadAsStringAsync.Result
                    Else
                        ' リトライ
                        ErrorCount += 1
                        Threading.Thread.Sleep(1000)
                        Application.DoEvents()
                        Dim readResult As String = Response.Content.ReadAsStringAsync.Result
                        ErrorLog("AzureのAPIでエラーが発生しました。(17) ErrorMessage=" & readResult, True)
                    End If
                End Using
            Catch ex As Exception
                ' リトライ
                ErrorCount += 1
                Threading.Thread.Sleep(1000)
                Application.DoEvents()
                ErrorLog("ExcuteSpApiGetUploadResultMwsApi " & ex.ToString, True)
            End Try
        Loop While (ErrorCount < 10)
        ErrorLog("[SP-API] ExcuteSpApiGetUploadResultMwsApi アップロード結果取得タイムアウトエラー id: " & id, True)
        ' 失敗した場合、例外を発生させる
        Throw New ApplicationException("アップロード結果取得(SP-API)タイムアウトエラー")
    End Function

    ''' <summary>
    ''' Turns the ID list reply into OrderReport objects, each with ReportID and StartTime taken
    ''' from one entry, in the reverse of the order the entries appear. The expected format follows
    ''' SpApiOAuthFlag, so the flag must match the one in force when the list was fetched.
    ''' </summary>
    Public Shared Function CreateOrderReport(ByVal reportIdListXml As String) As List(Of OrderReport)
        Dim orderReportList As List(Of OrderReport) = New List(Of OrderReport)
        If SpApiOAuthFlag Then
            ' SP-API用変換
            Dim data As Dictionary(Of String, String) = New System.Web.Script.Serialization.JavaScriptSerializer().Deserialize(Of Dictionary(Of String, String))(reportIdListXml)
            ' The reply must be a flat JSON object mapping report IDs to date strings, and a parse
            ' failure above happens outside the Try, so it is not wrapped. Keys and Values come
            ' from the same dictionary, so index i in both arrays refers to the same entry.
            Dim reportIdList() As String = data.Keys.ToArray()
            Dim availableDate() As String = data.Values.ToArray()
            ErrorLog("[SP-API] CreateOrderReport() reportIdList.Count: " & CStr(reportIdList.Count()), True)
            ' 注文インポートレポートを抽出
            Try
                ' An empty JSON object returns an empty list instead of an error.
                If (reportIdList.Count = 0) Then
                    Return orderReportList
                End If

                ' Example: entries A, B and C produce reports C, B and A.
                For i As Integer = (reportIdList.Count - 1) To 0 Step -1
                    Dim orderReport As New OrderReport With {
                        .ReportID = Long.Parse(reportIdList(i))
                    }
                    ' DateTime.Parse uses the current culture. A value whose Kind is UTC is
                    ' shifted to local time, so StartTime holds local time in that case.
                    Dim dateTmp As DateTime = DateTime.Parse(availableDate(i))
                    If dateTmp.Kind = DateTimeKind.Utc Then
                        dateTmp = TimeZoneInfo.ConvertTimeFromUtc(dateTmp, TimeZoneInfo.Local)
                    End If
                    orderReport.StartTime = dateTmp
                    orderReportList.Add(orderReport)
                Next
                ErrorLog("[SP-API] CreateOrderReport() orderReportList.Count: " & CStr(orderReportList.Count), True)
            Catch ex As Exception
                ' An ID that fails Long.Parse or a date that fails DateTime.Parse aborts the whole
                ' list with this wrapped exception, and no partial list is returned.
                Throw New ApplicationException("SP-API注文レポートID取得エラー", ex)
            End Try
        Else
            ' MWS-API用変換
            Dim xmlDoc As XmlDocument = New XmlDocument()
            ' With no resolver, DTDs and external entities in the reply are not fetched while the
            ' document loads.
            xmlDoc.XmlResolver = Nothing
            xmlDoc.LoadXml(reportIdListXml)

            Dim xmlNamespaceManager As XmlNamespaceManager = New XmlNamespaceManager(xmlDoc.NameTable)
            ' The prefix maps the reply's namespace so the XPath below can match its elements;
            ' without it, SelectNodes would find nothing.
            xmlNamespaceManager.AddNamespace("smpl", "http://mws.amazonaws.com/doc/2009-01-01/")


            ' The ID and date lists are paired by index, so every ReportInfo must carry both a
            ' ReportId and an AvailableDate.
            Dim xmlNodeListReportId As XmlNodeList = xmlDoc.SelectNodes("/smpl:GetReportListResponse/smpl:GetReportListResult/smpl:ReportInfo/smpl:ReportId", xmlNamespaceManager)
            Dim xmlNodeListStartTime As XmlNodeList = xmlDoc.SelectNodes("/smpl:GetReportListResponse/smpl:GetReportListResult/smpl:ReportInfo/smpl:AvailableDate", xmlNamespaceManager)

            ' 注文インポートレポートを抽出
            Try
                If (xmlNodeListReportId.Count = 0) Then
                    Return orderReportList
                End If

                For i As Integer = (xmlNodeListReportId.Count - 1) To 0 Step -1
                    Dim orderReport As New OrderReport With {
                        .ReportID = Long.Parse(xmlNodeListReportId(i).InnerText),
                        .StartTime = DateTime.Parse(xmlNodeListStartTime(i).InnerText)
                    }
                    orderReportList.Add(orderReport)
                Next
            Catch ex As Exception
                Throw New ApplicationException("MWS注文レポートID取得エラー", ex)
            End Try
        End If

        Return orderReportList
    End Function

    ''' <summary>
    ''' Posts an offers query for one ID to the product endpoint and returns the body. A non-OK
    ''' status, or an empty JSON array "[]" with any status, counts as a failure, and three failures
    ''' end in an exception.
    ''' </summary>
    Public Shared Function GetItemOffersBatch(ByVal id As String, ByVal IdType As String, itemCondition As String) As String
        ' The Dictionary(Of String, String) turns CInt(3) into the string "3". This MWSName value
        ' differs from the 6 that SearchCatalogItems sends to the same endpoint.
        Dim params As New Dictionary(Of String, String) From {
            {"SellerID", SellerID},
            {"SpApiRefreshToken", SpApiRefreshToken},
            {"MWSName", CInt(3)},
            {"content", id},
            {"ItemCondition", itemCondition},
            {"IdType", IdType}
        }

        Dim httpContent = New FormUrlEncodedContent(params)
        Dim loopLimit As Integer = 3
        Dim code As HttpStatusCode
        Dim errorCount As Integer = 0
        Dim bodyContent As String = ""

        ' code starts at 0, which is not OK, so the first request always runs, and the loop ends
        ' only on a 200 whose body is not "[]". Example: "[]" three times throws after about 5.4
        ' seconds of sleeps.
        Do While Not code.Equals(HttpStatusCode.OK) Or bodyContent = "[]"
            Try
                ' A new FormUrlEncodedContent is built from the same params for each attempt.
                Using Response As HttpResponseMessage = httpClient2.PostAsync(AZURE_DOMAIN &
                                                                        "api/SpApiProduct/",
                                                                        New FormUrlEncodedContent(params)).Result
                    bodyContent = Response.Content.ReadAsStringAsync.Result
                    code = Response.StatusCode
                    If bodyContent = "[]" OrElse Not code.Equals(HttpStatusCode.OK) Then
                        ' リトライ
                        errorCount += 1
                        Threading.Thread.Sleep(1800)
                        Application.DoEvents()
                        ErrorLog("AzureのAPIでエラーが発生しました。(20) HttpCode: " & CInt(code) & ", ErrorMessage=" & bodyContent, True)
                    End If
                End Using
            Catch ex As Exception
                errorCount += 1
                System.Threading.Thread.Sleep(1000)
                Application.DoEvents()
                ErrorLog("Ex. GetItemOffersBatch " & ex.Message, True)
            End Try

            If errorCount >= loopLimit Then
                ErrorLog("[SP-API] GetItemOffersBatch リトライ回数超過エラー id: " & id, True)
                Throw New ApplicationException("SP-API(GetItemOffersBatch) リトライ回数超過エラー")
            End If
        Loop

        Return bodyContent

    End Function


    ''' <summary>
    ''' Uses the same loop as GetItemOffersBatch, without ItemCondition, with MWSName 6 and a 400 ms
    ''' pause. Here a 200 with an empty "[]" body is returned as it is.
    ''' </summary>
    Public Shared Function SearchCatalogItems(ByVal id As String, ByVal IdType As String) As String

        Dim params As New Dictionary(Of String, String) From {
            {"SellerID", SellerID},
            {"SpApiRefreshToken", SpApiRefreshToken},
            {"MWSName", CInt(6)},
            {"content", id},
            {"IdType", IdType}
        }

        Dim httpContent = New FormUrlEncodedContent(params)
        Dim loopLimit As Integer = 3
        Dim code As HttpStatusCode
        Dim errorCount As Integer = 0
        Dim bodyContent As String = ""

        Do While Not code.Equals(HttpStatusCode.OK)
            Try
                Using Response As HttpResponseMessage = httpClient2.PostAsync(AZURE_DOMAIN &
                                                                        "api/SpApiProduct/",
                                                                        New FormUrlEncodedContent(params)).Result
                    bodyContent = Response.Content.ReadAsStringAsync.Result
                    code = Response.StatusCode
                    If Not code.Equals(HttpStatusCode.OK) Then
                        ' リトライ
                        errorCount += 1
                        Threading.Thread.Sleep(400)
                        Application.DoEvents()
                        ErrorLog("AzureのAPIでエラーが発生しました。(21) HttpCode: " & CInt(code) & ", ErrorMessage=" & bodyContent, True)
                    End If
                End Using
            Catch ex As Exception
                errorCount += 1
                System.Threading.Thread.Sleep(1000)
                Application.DoEvents()
                ErrorLog("Ex. SearchCatalogItems " & ex.Message, True)
            End Try

            If errorCount >= loopLimit Then
                ErrorLog("[SP-API] SearchCatalogItems リトライ回数超過エラー id: " & id, True)
                Throw New ApplicationException("SP-API(SearchCatalogItems) リトライ回数超過エラー")
            End If
        Loop

        Return bodyContent

    End Function

    ''' <summary>
    ''' Each endpoint property joins a path to AZURE_DOMAIN on every read, so the address follows
    ''' VendorUrl at call time.
    ''' </summary>
    Private Shared ReadOnly Property AZURE_UPLOAD_API_URL() As String
        Get
            Return AZURE_DOMAIN & "/api/SymerenFileUpload"
        End Get
    End Property
    Private Shared ReadOnly Property AZURE_SP_API_UPLOAD_API_URL() As String
        Get
            Return AZURE_DOMAIN & "/api/SpApiSymerenFileUpload"
        End Get
    End Property
    Private Shared ReadOnly Property AZURE_GET_WEB_CONFIG_API_URL() As String
        Get
            Return AZURE_DOMAIN & "/api/SpApiMdbFilePath"
        End Get
    End Property

    Private Shared ReadOnly Property AZURE_GET_REPORTID_API_URL() As String
        Get
            Return AZURE_DOMAIN & "/api/GetReportId"
        End Get
    End Property
    Private Shared ReadOnly Property AZURE_GET_REQUEST_REPORTID_API_URL() As String
        Get
            Return AZURE_DOMAIN & "/api/GetReportRequestId"
        End Get
    End Property

    Private Shared ReadOnly Property AZURE_SP_API_GET_REQUEST_REPORTID_API_URL() As String
        Get
            Return AZURE_DOMAIN & "/api/SpApiGetReportRequestId"
        End Get
    End Property

    Private Shared ReadOnly Property AZURE_GET_REPORT_STATUS_ID_API_URL() As String
        Get
            Return AZURE_DOMAIN & "/api/GetReportStatusId"
        End Get
    End Property
    Private Shared ReadOnly Property AZURE_SP_API_GET_REPORT_STATUS_ID_API_URL() As String
        Get
            Return AZURE_DOMAIN & "/api/SpApiGetReportStatusId"
        End Get
    End Property

    Private Shared ReadOnly Property AZURE_GET_REPORTIDLIST_API_URL() As String
        Get
            Return AZURE_DOMAIN & "/api/GetReportIdList"
        End Get
    End Property
    Private Shared ReadOnly Property AZURE_SP_API_GET_REPORTIDLIST_API_URL() As String
        Get
            Return AZURE_DOMAIN & "/api/SpApiGetReportIdList"
        End Get
    End Property
    Private Shared ReadOnly Property AZURE_GET_REPORT_API_URL() As String
        Get
            Return AZURE_DOMAIN & "/api/GetReport"
        End Get
    End Property
    Private Shared ReadOnly Property AZURE_SP_API_GET_REPORT_API_URL() As String
        Get
            Return AZURE_DOMAIN & "/api/SpApiGetReport"
        End Get
    End Property
    Private Shared ReadOnly Property AZURE_CANCEL_REPORT_API_URL() As String
        Get
            Return AZURE_DOMAIN & "/api/CancelReport"
        End Get
    End Property
    Private Shared ReadOnly Property AZURE_SP_API_CANCEL_REPORT_API_URL() As String
        Get
            Return AZURE_DOMAIN & "/api/SpApiCancelReport"
        End Get
    End Property
    Private Shared ReadOnly Property AZURE_GET_FBA_INVENTORY_API_URL() As String
        Get
            Return AZURE_DOMAIN & "/api/GetFBAInventory"
        End Get
    End Property
    Private Shared ReadOnly Property AZURE_GET_FBA_INVENTORY_LIST_API_URL() As String
        Get
            Return AZURE_DOMAIN & "/api/GetFBAInventoryList"
        End Get
    End Property

    Private Shared ReadOnly Property AZURE_SP_API_GET_FBA_INVENTORY_LIST_API_URL() As String
        Get
            Return AZURE_DOMAIN & "/api/SpApiGetFBAInventory"
        End Get
    End Property
    Private Shared ReadOnly Property AZURE_GET_UPLOAD_STATUSES_API_URL() As String
        Get
            Return AZURE_DOMAIN & "/api/GetUploadStatuses"
        End Get
    End Property
    Private Shared ReadOnly Property AZURE_SP_API_GET_UPLOAD_STATUSES_API_URL() As String
        Get
            Return AZURE_DOMAIN & "/api/SpApiGetUploadStatuses"
        End Get
    End Property
    Private Shared ReadOnly Property AZURE_GET_UPLOAD_RESULT_API_URL() As String
        Get
            Return AZURE_DOMAIN & "/api/GetUploadResult"
        End Get
    End Property
    Private Shared ReadOnly Property AZURE_SP_API_GET_UPLOAD_RESULT_API_URL() As String
        Get
            Return AZURE_DOMAIN & "/api/SpApiGetUploadResult"
        End Get
    End Property

    ''' <summary>
    ''' Builds the multipart upload body: the version, seller ID, auth token and feed type as text
    ''' parts, then the file bytes under UploadFileName, with the file name as the part's filename.
    ''' </summary>
    Private Shared Function CreateFormFileUpload(ByVal filePath As String, ByVal feedType As String) As MultipartFormDataContent
        ' フォルダを除いたファイル名
        Dim fileName As String = Path.GetFileName(filePath)

        Dim httpContent = New MultipartFormDataContent

        httpContent.Add(New StringContent(My.Application.Info.Version.ToString), "AppVer")
        httpContent.Add(New StringContent(SellerID), "SellerID")
        httpContent.Add(New StringContent(MWSAuthToken), "MWSAuthToken")
        httpContent.Add(New StringContent(feedType), "FeedType")

        ' ファイルをフォームに追加
        Using Stream As FileStream = File.OpenRead(filePath)
            ' The whole file is read into one buffer sized from its length, so its size must fit
            ' an Integer and fit in memory. An empty file gives a zero-length array, since an
            ' upper bound of -1 declares no elements.
            Dim Buffer(CInt(Stream.Length) - 1) As Byte
            Stream.Read(Buffer, 0, Buffer.Length)
            httpContent.Add(New ByteArrayContent(Buffer, 0, Buffer.Length), "UploadFileName", fileName)
        End Using

        Return httpContent

    End Function

    ''' <summary>
    ''' Builds the same parts as CreateFormFileUpload, plus a SpApiRefreshToken part for the SP-API
    ''' upload endpoint.
    ''' </summary>
    Private Shared Function SpCreateFormFileUpload(ByVal filePath As String, ByVal feedType As String) As MultipartFormDataContent
        ' フォルダを除いたファイル名
        Dim fileName As String = Path.GetFileName(filePath)

        Dim httpContent = New MultipartFormDataContent

        httpContent.Add(New StringContent(My.Application.Info.Version.ToString), "AppVer")
        httpContent.Add(New StringContent(SellerID), "SellerID")
        httpContent.Add(New StringContent(MWSAuthToken), "MWSAuthToken")
        httpContent.Add(New StringContent(feedType), "FeedType")
        httpContent.Add(New StringContent(SpApiRefreshToken), "SpApiRefreshToken")

        ' ファイルをフォームに追加
        Using Stream As FileStream = File.OpenRead(filePath)
            Dim Buffer(CInt(Stream.Length) - 1) As Byte
            Stream.Read(Buffer, 0, Buffer.Length)
            httpContent.Add(New ByteArrayContent(Buffer, 0, Buffer.Length), "UploadFileName", fileName)
        End Using

        Return httpContent

    End Function

    ''' <summary>
    ''' Builds a two-part form with the app version and the given file path, with no seller
    ''' credentials.
    ''' </summary>
    Private Shared Function SPWebConfig(ByVal FilePath As String) As HttpContent

        Dim httpContent = New MultipartFormDataContent

        httpContent.Add(New StringContent(My.Application.Info.Version.ToString), "AppVer")
        httpContent.Add(New StringContent(FilePath), "FilePath")
        Return httpContent
    End Function
    ''' <summary>
    ''' Like the form builders below, it adds the version, seller ID and auth token first, then the
    ''' call's own value. The refresh token is added only while SpApiOAuthFlag is set.
    ''' </summary>
    Private Shared Function CreateFormReportId(ByVal requestReportId As String) As HttpContent
        Dim httpContent = New MultipartFormDataContent

        httpContent.Add(New StringContent(My.Application.Info.Version.ToString), "AppVer")
        httpContent.Add(New StringContent(SellerID), "SellerID")
        httpContent.Add(New StringContent(MWSAuthToken), "MWSAuthToken")
        httpContent.Add(New StringContent(requestReportId), "ReportRequestId")
        If SpApiOAuthFlag Then
            httpContent.Add(New StringContent(SpApiRefreshToken), "SpApiRefreshToken")
        End If

        Return httpContent
    End Function

    Private Shared Function CreateFormReport(ByVal reportId As String) As HttpContent
        Dim httpContent = New MultipartFormDataContent

        httpContent.Add(New StringContent(My.Application.Info.Version.ToString), "AppVer")
        httpContent.Add(New StringContent(SellerID), "SellerID")
        httpContent.Add(New StringContent(MWSAuthToken), "MWSAuthToken")
        httpContent.Add(New StringContent(reportId), "ReportId")
        If SpApiOAuthFlag Then
            httpContent.Add(New StringContent(SpApiRefreshToken), "SpApiRefreshToken")
        End If

        Return httpContent
    End Function

    ''' <summary>
    ''' The dates are sent as the caller's strings, with no parsing or reformatting here.
    ''' </summary>
    Private Shared Function CreateFormRequestId(ByVal reportType As String, ByVal startDate As String, ByVal endDate As String) As HttpContent
        Dim httpContent = New MultipartFormDataContent

        httpContent.Add(New StringContent(My.Application.Info.Version.ToString), "AppVer")
        httpContent.Add(New StringContent(SellerID), "SellerID")
        httpContent.Add(New StringContent(MWSAuthToken), "MWSAuthToken")
        httpContent.Add(New StringContent(startDate), "StartDate")
        httpContent.Add(New StringContent(endDate), "EndDate")
        httpContent.Add(New StringContent(reportType), "ReportType")
        If SpApiOAuthFlag Then
            httpContent.Add(New StringContent(SpApiRefreshToken), "SpApiRefreshToken")
        End If

        Return httpContent
    End Function

    ''' <summary>
    ''' With SpApiOAuthFlag off, only the three common parts are sent; the page size, report type
    ''' and date bounds are sent to the SP-API side only.
    ''' </summary>
    Private Shared Function CreateFormReportIdList(Optional ByVal reportType As String = "GET_ORDER_REPORT_DATA_SHIPPING", Optional ByVal count As Integer = 90, Optional ByVal days As Integer = 0, Optional ByVal period As Integer = 0) As HttpContent
        Dim httpContent = New MultipartFormDataContent

        httpContent.Add(New StringContent(My.Application.Info.Version.ToString), "AppVer")
        httpContent.Add(New StringContent(SellerID), "SellerID")
        httpContent.Add(New StringContent(MWSAuthToken), "MWSAuthToken")
        If SpApiOAuthFlag Then
            httpContent.Add(New StringContent(SpApiRefreshToken), "SpApiRefreshToken")
            httpContent.Add(New StringContent(count.ToString), "PageSize")
            httpContent.Add(New StringContent(reportType), "ReportType")
            If days > 0 Then
                ' CreatedSince is the current time minus days, converted to UTC and written in the
                ' culture's default DateTime text.
                httpContent.Add(New StringContent(DateTime.Now.AddDays(-days).ToUniversalTime.ToString), "CreatedSince")
            End If
            ' Example: days 10 and period 3 give CreatedSince now minus 10 days and CreatedUntil
            ' now minus 7 days. A days value of 1 or less, or a period of 0, leaves out the upper
            ' bound.
            If days > 1 And period > 0 Then
                httpContent.Add(New StringContent(DateTime.Now.AddDays(-(days - period)).ToUniversalTime.ToString), "CreatedUntil")
            End If
        End If

        Return httpContent
    End Function

    Private Shared Function CreateFormCancelReport() As HttpContent
        Dim httpContent = New MultipartFormDataContent

        httpContent.Add(New StringContent(My.Application.Info.Version.ToString), "AppVer")
        httpContent.Add(New StringContent(SellerID), "SellerID")
        httpContent.Add(New StringContent(MWSAuthToken), "MWSAuthToken")
        If SpApiOAuthFlag Then
            httpContent.Add(New StringContent(SpApiRefreshToken), "SpApiRefreshToken")
        End If

        Return httpContent
    End Function

    Private Shared Function CreateFormFbaInventory(ByVal queryStartDateTime As Date) As HttpContent
        Dim httpContent = New MultipartFormDataContent

        httpContent.Add(New StringContent(My.Application.Info.Version.ToString), "AppVer")
        httpContent.Add(New StringContent(SellerID), "SellerID")
        httpContent.Add(New StringContent(MWSAuthToken), "MWSAuthToken")
        ' The Date is turned into text by VB's implicit conversion, so its format follows the
        ' current culture.
        httpContent.Add(New StringContent(queryStartDateTime), "QueryStartDateTime")

        Return httpContent
    End Function

    Private Shared Function CreateFormFbaInventoryList(ByVal queryStartDateTime As Date, ByVal nextToken As String) As HttpContent
        Dim httpContent = New MultipartFormDataContent

        httpContent.Add(New StringContent(My.Application.Info.Version.ToString), "AppVer")
        httpContent.Add(New StringContent(SellerID), "SellerID")
        httpContent.Add(New StringContent(MWSAuthToken), "MWSAuthToken")
        If String.IsNullOrEmpty(nextToken) Then
            httpContent.Add(New StringContent(queryStartDateTime), "QueryStartDateTime")
        Else
            httpContent.Add(New StringContent(nextToken), "NextToken")
        End If

        Return httpContent
    End Function

    ''' <summary>
    ''' Unlike CreateFormFbaInventoryList, this sends the start time and the token together and has
    ''' no MWSAuthToken; on the first page the token part holds empty text.
    ''' </summary>
    Private Shared Function SPApiCreateFormFbaInventoryList(ByVal queryStartDateTime As Date, ByVal nextToken As String) As HttpContent
        Dim httpContent = New MultipartFormDataContent

        httpContent.Add(New StringContent(My.Application.Info.Version.ToString), "AppVer")
        httpContent.Add(New StringContent(queryStartDateTime), "QueryStartDateTime")
        httpContent.Add(New StringContent(SpApiRefreshToken), "SpApiRefreshToken")
        httpContent.Add(New StringContent(SellerID), "SellerID")
        httpContent.Add(New StringContent(nextToken), "NextToken")

        Return httpContent
    End Function

    Private Shared Function CreateFormUploadStatuses() As HttpContent
        Dim httpContent = New MultipartFormDataContent

        httpContent.Add(New StringContent(My.Application.Info.Version.ToString), "AppVer")
        httpContent.Add(New StringContent(SellerID), "SellerID")
        httpContent.Add(New StringContent(MWSAuthToken), "MWSAuthToken")
        If SpApiOAuthFlag Then
            httpContent.Add(New StringContent(SpApiRefreshToken), "SpApiRefreshToken")
        End If

        Return httpContent
    End Function

    ''' <summary>
    ''' The MWS form sends the submission ID as FeedSubmissionId and never adds a refresh token.
    ''' </summary>
    Private Shared Function CreateFormUploadResult(ByVal id As String) As HttpContent
        Dim httpContent = New MultipartFormDataContent

        httpContent.Add(New StringContent(My.Application.Info.Version.ToString), "AppVer")
        httpContent.Add(New StringContent(SellerID), "SellerID")
        httpContent.Add(New StringContent(MWSAuthToken), "MWSAuthToken")
        httpContent.Add(New StringContent(id), "FeedSubmissionId")

        Return httpContent
    End Function
    Private Shared Function SPCreateFormUploadResult(ByVal id As String) As HttpContent
        Dim httpContent = New MultipartFormDataContent

        httpContent.Add(New StringContent(My.Application.Info.Version.ToString), "AppVer")
        httpContent.Add(New StringContent(SellerID), "SellerID")
        httpContent.Add(New StringContent(SpApiRefreshToken), "SpApiRefreshToken")
        httpContent.Add(New StringContent(id), "FeedId")
        Return httpContent
    End Function

End Class
End Namespace
