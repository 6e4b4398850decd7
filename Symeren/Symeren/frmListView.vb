' Shows a downloaded book price list in a grid with title and price-range filtering. It also
' builds signed POST requests to a remote products and inventory service. Load adds the table
' columns; Shown then downloads a CSV, fills the shared DataTable, deletes the file and binds the
' grid; the search button rebinds the grid to a filtered DataView over that same table. Each
' PhysicalMWS_* function asks its MakeAmazonRequest_* partner for a signed URL, posts the query
' part of that URL as a form body, and wraps the XML reply in a response object. Inventory paging
' depends on the NextToken field, which each inventory call overwrites and the outer loop reads
' until it is empty.
Imports System.Net
Imports System.IO
Imports System.Xml
Imports System.Text
Imports System.Security.Cryptography

Namespace Symeren
''' <summary>
''' The form keeps a reference to the main form so that it can clear the main form's pointer to
''' itself when it closes.
''' </summary>
Public Class frmListView

    ''' <summary>
    ''' Shared by Load (which defines the columns), Shown (which adds the rows) and the search
    ''' button (which wraps the table in DataViews), so Load must run before Shown adds any rows.
    ''' </summary>
    Dim dt As New DataTable
    Dim MainFrm As frmMain
    ''' <summary>
    ''' Paging cursor for the inventory calls: each call writes the last NextToken element of its
    ''' reply here, or "" when there is none, and the outer loop stops on "".
    ''' </summary>
    Dim NextToken As String = ""

    Public Sub New(ByVal _MainFrm As frmMain)
        ' この呼び出しはデザイナーで必要です。
        InitializeComponent()

        ' InitializeComponent() 呼び出しの後で初期化を追加します。
        Me.MainFrm = _MainFrm

    End Sub

    ''' <summary>
    ''' Clears the main form's reference so that it no longer points at this closed form.
    ''' </summary>
    Private Sub frmListView_FormClosed(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed

        MainFrm.ListViewFrm = Nothing

    End Sub

    ''' <summary>
    ''' The grid sizing uses the same offsets as SizeChanged. The column types matter later: the
    ''' three price columns are Integer, so the numeric comparisons in the search filter work and
    ''' Rows.Add converts the values it is given.
    ''' </summary>
    Private Sub frmListView_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        DGViewList.Width = Me.Width - 16
        DGViewList.Height = Me.Height - 112

        Dim datacolumn As New DataColumn("URL", GetType(String))
        dt.Columns.Add(datacolumn)

        dt.Columns.Add("タイトル", GetType(String))
        dt.Columns.Add("定価", GetType(Integer))
        dt.Columns.Add("中古価格", GetType(Integer))
        dt.Columns.Add("コレクター価格", GetType(Integer))
        dt.Columns.Add("ランク", GetType(String))


    End Sub

    ''' <summary>
    ''' Runs after Load has defined the columns. The CSV goes to a fixed name in the application
    ''' folder, so two open list forms would share the same file.
    ''' </summary>
    Private Sub frmListView_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown


        Dim wc1 As New System.Net.WebClient
        wc1.DownloadFile("http://data.example/book_list.csv", My.Application.Info.DirectoryPath & "\bl.csv")
        wc1.Dispose()


        ' Any download failure throws before the Try is entered, so the delete in Finally only
        ' runs once the file exists and the reader is open.
        Dim sStreamReader As New StreamReader(My.Application.Info.DirectoryPath & "\" & "bl.csv", System.Text.Encoding.GetEncoding("UTF-8"))
        Dim aryRecord As String
        Dim aryField() As String

        Try
        ' The first line is read and discarded as the header row.
        aryRecord = sStreamReader.ReadLine()
        Do

            aryRecord = sStreamReader.ReadLine()
            If aryRecord Is Nothing Then
                Exit Do
            End If
            ' Fields are split on every comma with no quote handling, so each record needs at
            ' least nine fields and no commas inside a field; otherwise the indexes below shift or
            ' go out of range.
            aryField = aryRecord.Split(","c)

            dt.Rows.Add(aryField(8), aryField(2), CInt(aryField(3)), CInt(IIf(aryField(4) = "", 0, aryField(4))), CInt(IIf(aryField(5) = "", 0, aryField(5))), aryField(7))


        Loop

        DGViewList.DataSource = dt

        Finally
        ' The Finally block closes the reader and deletes the temporary file even when a bad
        ' record throws; the exception still leaves the handler, and the grid binding and URL
        ' hiding are then skipped.
        sStreamReader.Close()

        My.Computer.FileSystem.DeleteFile(My.Application.Info.DirectoryPath & "\bl.csv", Microsoft.VisualBasic.FileIO.UIOption.OnlyErrorDialogs, Microsoft.VisualBasic.FileIO.RecycleOption.DeletePermanently)
        End Try

        '------------------------ データグリッドビュー　レイアウト -------------------------------

        DGViewList.Columns("URL").Visible = False

    End Sub

    ''' <summary>
    ''' Clicks on header rows (RowIndex -1) are ignored, and any exception is swallowed, so a bad
    ''' cell never reaches the user.
    ''' </summary>
    Private Sub DGViewList_CellContentClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DGViewList.CellContentClick

        Try
            If e.RowIndex < 0 Then
                Exit Sub
            End If

            ' Only clicks in the column named "detail" act; the URL is taken from the row's cell
            ' at index 1.
            If e.ColumnIndex = Me.DGViewList.Columns.Item("detail").Index Then
                Dim detailUrl As String = Convert.ToString(Me.DGViewList.Rows(e.RowIndex).Cells(1).Value)
                If detailUrl <> "" Then
                    Dim detailUri As Uri = Nothing
                    ' The text must parse as an absolute URI with an http or https scheme before
                    ' it is handed to the shell. Relative paths, file URIs and other schemes are
                    ' dropped silently.
                    If Uri.TryCreate(detailUrl, UriKind.Absolute, detailUri) AndAlso _
                       (detailUri.Scheme = Uri.UriSchemeHttp OrElse detailUri.Scheme = Uri.UriSchemeHttps) Then
                        Process.Start(detailUri.AbsoluteUri)
                    End If
                End If
            End If

        Catch ex As Exception
            Exit Sub

        End Try

    End Sub

    ''' <summary>
    ''' Uses the same offsets as Load so the grid and panel follow the form's size, and the close
    ''' button stays 128 pixels in from the right edge.
    ''' </summary>
    Private Sub frmListView_SizeChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.SizeChanged

        DGViewList.Width = Me.Width - 16
        DGViewList.Height = Me.Height - 112
        Panel1.Width = Me.Width - 16

        Button2.Left = Me.Width - 128

    End Sub

    ''' <summary>
    ''' A new DataView is built over the full table on each click, so filters from earlier clicks
    ''' never stack. The filter is grown clause by clause, with every later clause starting with "
    ''' and".
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click

        Dim dv As New DataView(dt)

        If txtTitle.Text <> "" Then
            ' Single quotes are doubled and LIKE wildcards bracketed, so the title matches literally.
            dv.RowFilter = "タイトル LIKE '%" & EscapeLikeValue(txtTitle.Text) & "%'"
        Else
            ' An empty title still yields a LIKE clause, so the string is never empty and each
            ' price clause can be appended with a leading " and"; '%%' matches every title that is
            ' not null.
            dv.RowFilter = "タイトル LIKE '%%'"
        End If

        ' The price boxes are inserted as typed, so they must hold plain numbers; other text makes
        ' the RowFilter assignment throw, and the filter is then left as it was.
        Try
        If txtTeiMax.Text <> "" Then
            dv.RowFilter = dv.RowFilter & " and 定価 <= " & txtTeiMax.Text
        End If

        If txtTeiMin.Text <> "" Then
            dv.RowFilter = dv.RowFilter & " and 定価 >= " & txtTeiMin.Text
        End If

        If txtChuMax.Text <> "" Then
            dv.RowFilter = dv.RowFilter & " and 中古価格 <= " & txtChuMax.Text
        End If

        If txtChuMin.Text <> "" Then
            dv.RowFilter = dv.RowFilter & " and 中古価格 >= " & txtChuMin.Text
        End If

        If txtColMax.Text <> "" Then
            dv.RowFilter = dv.RowFilter & " and コレクター価格 <= " & txtColMax.Text
        End If

        If txtColMin.Text <> "" Then
            dv.RowFilter = dv.RowFilter & " and コレクター価格 >= " & txtColMin.Text
        End If
        Catch ex As DataException
            MessageBox.Show("価格には数値を入力してください。")
            Exit Sub
        End Try

        ' The grid is rebound only after the whole filter string has been accepted.
        DGViewList.DataSource = dv

    End Sub

    ''' <summary>
    ''' Puts each LIKE wildcard and bracket in brackets and doubles single quotes. For example "50%"
    ''' becomes "50[%]" and "a'b" becomes "a''b", so both match literally inside the quoted pattern.
    ''' </summary>
    Private Function EscapeLikeValue(ByVal value As String) As String
        Dim sb As New StringBuilder()
        For Each c As Char In value
            If c = "*"c OrElse c = "%"c OrElse c = "["c OrElse c = "]"c Then
                sb.Append("[").Append(c).Append("]")
            ElseIf c = "'"c Then
                sb.Append("''")
            Else
                sb.Append(c)
            End If
        Next
        Return sb.ToString()
    End Function

    ''' <summary>
    ''' Closing the form also raises FormClosed, which clears the main form's reference.
    ''' </summary>
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click

        Me.Close()

    End Sub

    ''' <summary>
    ''' SelectAll comes first because GetClipboardContent copies only selected cells; afterwards the
    ''' whole grid is left selected.
    ''' </summary>
    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click

        With DGViewList
            .SelectAll()  ' 全てを選択
            Clipboard.SetDataObject(.GetClipboardContent)

        End With

    End Sub

    ''' <summary>
    ''' Posts a signed lookup for one JAN code and parses the reply. Any network or HTTP error from
    ''' GetRequestStream or GetResponse propagates to the caller.
    ''' </summary>
    Public Function PhysicalMWS_GetMatchingProductForId(ByVal SearchKeyword As String) As ListMatchingProductsResponse

        Dim strSellerId As String
        Dim request As String
        Dim apiUrl As String
        Dim postString As String
        Dim postData As Byte()
        Dim strResult As String
        Dim lmpRes As ListMatchingProductsResponse

        strSellerId = UtilSymeren.SellerID

        request = MakeAmazonRequest_GetMatchingProductForId(strSellerId, SearchKeyword)

        apiUrl = "https://mws.amazonservices.jp/Products/2011-10-01?AWSAccessKeyId=" & UtilSymeren.awsAccessKeyId
        ' Mid is 1-based, so starting at apiUrl.Length + 1 keeps everything after the apiUrl
        ' prefix. This relies on the signed URL starting with exactly apiUrl, that is, with
        ' AWSAccessKeyId as its first sorted pair and an access key that needs no percent
        ' escaping. The body then begins with "&Action=…" and ends with the Signature pair.
        postString = Mid(request, apiUrl.Length + 1)
        postData = System.Text.Encoding.ASCII.GetBytes(postString)

        Dim request1 As System.Net.WebRequest = System.Net.WebRequest.Create(apiUrl)

        request1.Method = "POST"
        request1.ContentType = "application/x-www-form-urlencoded"
        ' The body is ASCII because every character left after percent encoding is ASCII, so the
        ' byte count equals the string length.
        request1.ContentLength = postData.Length
        request1.Proxy = Nothing

        Dim reqstream As System.IO.Stream
        reqstream = request1.GetRequestStream()

        reqstream.Write(postData, 0, postData.Length)
        reqstream.Close()

        Dim res As System.Net.WebResponse = request1.GetResponse()
        Dim responseStream As System.IO.Stream = res.GetResponseStream()
        Dim enc As System.Text.Encoding = System.Text.Encoding.GetEncoding("utf-8")
        Dim reader As StreamReader
        reader = New StreamReader(responseStream, enc)

        strResult = reader.ReadToEnd()

        reader.Close()

        ' The raw XML and the search keyword are both handed to the response object for parsing.
        lmpRes = New ListMatchingProductsResponse(strResult, SearchKeyword)

        Return lmpRes

    End Function

    ''' <summary>
    ''' Returns a full signed URL. The parameters are sorted, joined into a canonical query, then
    ''' prefixed by method, host and path lines and signed; the base64 HMAC is percent-encoded and
    ''' appended as the Signature pair.
    ''' </summary>
    Function MakeAmazonRequest_GetMatchingProductForId(ByVal SellerId As String, ByVal sSearchKeyWord As String) As String

        Dim AWSAccessKeyId As String
        Dim secretKey As String
        AWSAccessKeyId = UtilSymeren.awsAccessKeyId
        secretKey = UtilSymeren.awsSecretAccessKey

        Dim requestUrl As String

        ' All signed parameters go into one map so that they can be sorted together; the Signature
        ' itself is added only after signing.
        Dim paramMap As New Dictionary(Of String, String)

        ' Add required parameters. Change these as needed.
        paramMap("AWSAccessKeyId") = AWSAccessKeyId
        paramMap("Action") = "GetMatchingProductForId"
        paramMap("SellerId") = SellerId
        paramMap("SignatureVersion") = "2"
        Dim utcNow As Date = Date.UtcNow
        ' UtcNow with literal T and Z gives a UTC stamp such as 2020-01-02T03:04:05Z; the stamp
        ' becomes part of the signed text, so it is taken once and reused.
        Dim timestamp As String = utcNow.ToString("yyyy-MM-ddTHH:mm:ssZ")
        paramMap("Timestamp") = timestamp
        paramMap("Version") = "2011-10-01"
        paramMap("SignatureMethod") = "HmacSHA256"
        paramMap("IdType") = "JAN"
        paramMap("IdList.Id.1") = sSearchKeyWord
        paramMap("MarketplaceId") = "A1VC38T7YXB528"

        ' The parameters need to be processed in lexicographical order, so
        ' we'll use a SortedDictionary that implements IDictionary.
        Dim cmp As New ParamComparer

        'Method, URI, host, ＆パラメータ を一覧化
        Dim sortedParamMap As New SortedDictionary(Of String, String)(paramMap, cmp)

        ' The same canonical string is both signed and placed in the URL, so the signed text and
        ' the sent query cannot differ.
        Dim CanonicalizedQueryString As String = ConstructCanonicalQueryString( _
                                                                          sortedParamMap)

        Dim stringToSign As New StringBuilder()
        ' The string to sign is four lines joined by LF: method, lower-case host, path and the
        ' canonical query. A change to the host, path or method here must also be made in the URL
        ' below and in the caller's apiUrl.
        stringToSign.Append("POST").Append(ControlChars.Lf).Append("mws.amazonservices.jp".ToLower()).Append(ControlChars.Lf).Append("/Products/2011-10-01").Append(ControlChars.Lf).Append(CanonicalizedQueryString)
        Dim sig As String = stringToSign.ToString

        Dim sigBytes As Byte() = System.Text.Encoding.UTF8.GetBytes(sig)
        ' The secret key's UTF-8 bytes are the HMAC key; ComputeHash returns 32 bytes, which
        ' base64 turns into a 44-character string ending in "=".
        Dim hasher As New HMACSHA256(System.Text.Encoding.UTF8.GetBytes(secretKey))
        Dim rfc2104Digest As String = Convert.ToBase64String(hasher.ComputeHash(sigBytes))

        Dim url As New StringBuilder()
        ' Base64 can hold "+", "/" and "=", so the signature is percent-encoded to %2B, %2F and
        ' %3D before it joins the query.
        url.Append("https://mws.amazonservices.jp" & _
                   "/Products/2011-10-01").Append("?"). _
                   Append(CanonicalizedQueryString). _
                   Append("&Signature="). _
                   Append(PercentEncodeRfc3986(rfc2104Digest))
        requestUrl = url.ToString

        Return requestUrl

    End Function

    ''' <summary>
    ''' Uses the same post-and-parse flow as the JAN lookup, but sends a free-text Query through the
    ''' ListMatchingProducts action.
    ''' </summary>
    Public Function PhysicalMWS_ListMatchingProducts(ByVal SearchKeyword As String) As ListMatchingProductsResponse

        Dim strSellerId As String
        Dim request As String
        Dim apiUrl As String
        Dim postString As String
        Dim postData As Byte()
        Dim strResult As String
        Dim lmpRes As ListMatchingProductsResponse

        strSellerId = UtilSymeren.SellerID

        request = MakeAmazonRequest_ListMatchingProducts(strSellerId, SearchKeyword)

        apiUrl = "https://mws.amazonservices.jp/Products/2011-10-01?AWSAccessKeyId=" & UtilSymeren.awsAccessKeyId
        ' Strips the apiUrl prefix the same way as the JAN lookup, so the same rule about the
        ' first sorted pair applies here.
        postString = Mid(request, apiUrl.Length + 1)
        postData = System.Text.Encoding.ASCII.GetBytes(postString)

        Dim request1 As System.Net.WebRequest = System.Net.WebRequest.Create(apiUrl)

        request1.Method = "POST"
        request1.ContentType = "application/x-www-form-urlencoded"
        request1.ContentLength = postData.Length
        request1.Proxy = Nothing

        Dim reqstream As System.IO.Stream
        reqstream = request1.GetRequestStream()

        reqstream.Write(postData, 0, postData.Length)
        reqstream.Close()

        Dim res As System.Net.WebResponse = request1.GetResponse()
        Dim responseStream As System.IO.Stream = res.GetResponseStream()
        Dim enc As System.Text.Encoding = System.Text.Encoding.GetEncoding("utf-8")
        Dim reader As StreamReader
        reader = New StreamReader(responseStream, enc)

        strResult = reader.ReadToEnd()

        reader.Close()

        lmpRes = New ListMatchingProductsResponse(strResult, SearchKeyword)

        Return lmpRes

    End Function

    ''' <summary>
    ''' Builds the signed URL for a keyword search; only the Action and the Query parameter differ
    ''' from the JAN lookup builder.
    ''' </summary>
    Function MakeAmazonRequest_ListMatchingProducts(ByVal SellerId As String, ByVal sSearchKeyWord As String) As String

        Dim AWSAccessKeyId As String
        Dim secretKey As String
        AWSAccessKeyId = UtilSymeren.awsAccessKeyId
        secretKey = UtilSymeren.awsSecretAccessKey

        Dim requestUrl As String

        Dim paramMap As New Dictionary(Of String, String)

        ' Add required parameters. Change these as needed.
        paramMap("AWSAccessKeyId") = AWSAccessKeyId
        paramMap("Action") = "ListMatchingProducts"
        paramMap("SellerId") = SellerId
        paramMap("SignatureVersion") = "2"
        Dim utcNow As Date = Date.UtcNow
        Dim timestamp As String = utcNow.ToString("yyyy-MM-ddTHH:mm:ssZ")
        paramMap("Timestamp") = timestamp
        paramMap("Version") = "2011-10-01"
        paramMap("SignatureMethod") = "HmacSHA256"
        paramMap("Query") = sSearchKeyWord
        paramMap("MarketplaceId") = "A1VC38T7YXB528"

        ' The parameters need to be processed in lexicographical order, so
        ' we'll use a SortedDictionary that implements IDictionary.
        Dim cmp As New ParamComparer

        'Method, URI, host, ＆パラメータ を一覧化
        Dim sortedParamMap As New SortedDictionary(Of String, String)(paramMap, cmp)

        Dim CanonicalizedQueryString As String = ConstructCanonicalQueryString( _
                                                                          sortedParamMap)

        Dim stringToSign As New StringBuilder()
        stringToSign.Append("POST").Append(ControlChars.Lf).Append("mws.amazonservices.jp".ToLower()).Append(ControlChars.Lf).Append("/Products/2011-10-01").Append(ControlChars.Lf).Append(CanonicalizedQueryString)
        Dim sig As String = stringToSign.ToString

        Dim sigBytes As Byte() = System.Text.Encoding.UTF8.GetBytes(sig)
        Dim hasher As New HMACSHA256(System.Text.Encoding.UTF8.GetBytes(secretKey))
        Dim rfc2104Digest As String = Convert.ToBase64String(hasher.ComputeHash(sigBytes))

        Dim url As New StringBuilder()
        url.Append("https://mws.amazonservices.jp" & _
                   "/Products/2011-10-01").Append("?"). _
                   Append(CanonicalizedQueryString). _
                   Append("&Signature="). _
                   Append(PercentEncodeRfc3986(rfc2104Digest))
        requestUrl = url.ToString

        Return requestUrl

    End Function

    ''' <summary>
    ''' Fetches the first inventory page, then keeps calling the NextToken variant and appends each
    ''' page's InventorySupply items to the first response's list, which is returned as the single
    ''' merged result.
    ''' </summary>
    Public Function PhysicalMWS_ListInventorySupply(ByVal SearchKeyword As String) As ListInventorySupplyResponse

        Dim request As String
        Dim apiUrl As String
        Dim postString As String
        Dim postData As Byte()
        Dim strResult As String
        Dim lmpRes As ListInventorySupplyResponse
        Dim xdd As XmlDocument
        Dim lmpRes1 As ListInventorySupplyResponse

        ' The keyword is passed to the builder, but the signed parameters come only from settings
        ' and constants.
        request = MakeAmazonRequest_ListInventorySupply(SearchKeyword)

        apiUrl = "https://mws.amazonservices.jp/FulfillmentInventory/2010-10-01?AWSAccessKeyId=" & UtilSymeren.awsAccessKeyId
        postString = Mid(request, apiUrl.Length + 1)
        postData = System.Text.Encoding.ASCII.GetBytes(postString)

        Dim request1 As System.Net.WebRequest = System.Net.WebRequest.Create(apiUrl)

        request1.Method = "POST"
        request1.ContentType = "application/x-www-form-urlencoded"
        request1.ContentLength = postData.Length
        request1.Proxy = Nothing

        Dim reqstream As System.IO.Stream
        reqstream = request1.GetRequestStream()

        reqstream.Write(postData, 0, postData.Length)
        reqstream.Close()

        Dim res As System.Net.WebResponse = request1.GetResponse()
        Dim responseStream As System.IO.Stream = res.GetResponseStream()
        Dim enc As System.Text.Encoding = System.Text.Encoding.GetEncoding("utf-8")
        Dim reader As StreamReader
        reader = New StreamReader(responseStream, enc)

        strResult = reader.ReadToEnd()

        reader.Close()

        ' The reply is parsed twice, once here only to read NextToken and once inside the response
        ' object; malformed XML throws from LoadXml.
        xdd = New XmlDataDocument
        xdd.LoadXml(strResult)

        'NextToken リストを取り出す
        lmpRes = New ListInventorySupplyResponse(strResult, "")

        NextToken = ""
        ' If several NextToken elements exist, the last one wins; if none exist the field stays
        ' "", and the loop below is skipped.
        For Each currentNode As System.Xml.XmlElement In xdd.GetElementsByTagName("NextToken")
            NextToken = currentNode.InnerXml
        Next

        ' The loop ends only when a later page carries no NextToken, because each paging call
        ' resets the field and then refills it from its own reply.
        Do
            If NextToken = "" Then
                Exit Do
            End If
            ' This call reads the NextToken field and overwrites it, so the order of reading,
            ' calling and testing here is what moves the paging forward.
            lmpRes1 = PhysicalMWS_ListInventorySupplyByNextToken()

            For i = 0 To lmpRes1.InventorySupply.Count - 1
                lmpRes.InventorySupply.Add(lmpRes1.InventorySupply(i))
            Next
        Loop

        Return lmpRes

    End Function

    ''' <summary>
    ''' Builds the signed URL for the first inventory page against the FulfillmentInventory path and
    ''' version; the start time is a fixed constant rather than one derived from the argument.
    ''' </summary>
    Function MakeAmazonRequest_ListInventorySupply(ByVal sSearchKeyWord As String) As String

        Dim AWSAccessKeyId As String
        Dim SellerId As String
        Dim secretKey As String
        AWSAccessKeyId = UtilSymeren.awsAccessKeyId
        secretKey = UtilSymeren.awsSecretAccessKey
        SellerId = UtilSymeren.SellerID

        Dim requestUrl As String

        Dim paramMap As New Dictionary(Of String, String)

        ' Add required parameters. Change these as needed.
        paramMap("AWSAccessKeyId") = AWSAccessKeyId
        paramMap("Action") = "ListInventorySupply"
        paramMap("SellerId") = SellerId
        paramMap("SignatureVersion") = "2"
        Dim utcNow As Date = Date.UtcNow
        Dim timestamp As String = utcNow.ToString("yyyy-MM-ddTHH:mm:ssZ")
        paramMap("Timestamp") = timestamp
        paramMap("Version") = "2010-10-01"
        paramMap("SignatureMethod") = "HmacSHA256"
        paramMap("QueryStartDateTime") = "2014-08-31T15:00:00Z"

        ' The parameters need to be processed in lexicographical order, so
        ' we'll use a SortedDictionary that implements IDictionary.
        Dim cmp As New ParamComparer

        'Method, URI, host, ＆パラメータ を一覧化
        Dim sortedParamMap As New SortedDictionary(Of String, String)(paramMap, cmp)

        Dim CanonicalizedQueryString As String = ConstructCanonicalQueryString( _
                                                                          sortedParamMap)

        Dim stringToSign As New StringBuilder()
        stringToSign.Append("POST").Append(ControlChars.Lf).Append("mws.amazonservices.jp".ToLower()).Append(ControlChars.Lf).Append("/FulfillmentInventory/2010-10-01").Append(ControlChars.Lf).Append(CanonicalizedQueryString)
        Dim sig As String = stringToSign.ToString

        Dim sigBytes As Byte() = System.Text.Encoding.UTF8.GetBytes(sig)
        Dim hasher As New HMACSHA256(System.Text.Encoding.UTF8.GetBytes(secretKey))
        Dim rfc2104Digest As String = Convert.ToBase64String(hasher.ComputeHash(sigBytes))

        Dim url As New StringBuilder()
        url.Append("https://mws.amazonservices.jp" & _
                   "/FulfillmentInventory/2010-10-01").Append("?"). _
                   Append(CanonicalizedQueryString). _
                   Append("&Signature="). _
                   Append(PercentEncodeRfc3986(rfc2104Digest))
        requestUrl = url.ToString

        Return requestUrl

    End Function

    ''' <summary>
    ''' Fetches one follow-up inventory page using the current NextToken field. It sets the field to
    ''' "" and then to the reply's last NextToken, so the caller's loop can see when paging ends.
    ''' </summary>
    Public Function PhysicalMWS_ListInventorySupplyByNextToken() As ListInventorySupplyResponse

        Dim request As String
        Dim apiUrl As String
        Dim postString As String
        Dim postData As Byte()
        Dim strResult As String
        Dim lmpRes As ListInventorySupplyResponse
        Dim xdd As XmlDocument

        ' The token is passed by value, so the builder's parameter of the same name hides the
        ' field without changing it.
        request = MakeAmazonRequest_ListInventorySupplyByNextToken(NextToken)

        apiUrl = "https://mws.amazonservices.jp/FulfillmentInventory/2010-10-01?AWSAccessKeyId=" & UtilSymeren.awsAccessKeyId
        postString = Mid(request, apiUrl.Length + 1)
        postData = System.Text.Encoding.ASCII.GetBytes(postString)

        Dim request1 As System.Net.WebRequest = System.Net.WebRequest.Create(apiUrl)

        request1.Method = "POST"
        request1.ContentType = "application/x-www-form-urlencoded"
        request1.ContentLength = postData.Length
        request1.Proxy = Nothing

        Dim reqstream As System.IO.Stream
        reqstream = request1.GetRequestStream()

        reqstream.Write(postData, 0, postData.Length)
        reqstream.Close()

        Dim res As System.Net.WebResponse = request1.GetResponse()
        Dim responseStream As System.IO.Stream = res.GetResponseStream()
        Dim enc As System.Text.Encoding = System.Text.Encoding.GetEncoding("utf-8")
        Dim reader As StreamReader
        reader = New StreamReader(responseStream, enc)

        strResult = reader.ReadToEnd()

        reader.Close()

        xdd = New XmlDataDocument
        xdd.LoadXml(strResult)

        'NextToken リストを取り出す
        lmpRes = New ListInventorySupplyResponse(strResult, "")

        ' The field is reset before the scan, so a page without a token ends the caller's loop
        ' instead of requesting the same page again.
        NextToken = ""
        For Each currentNode As System.Xml.XmlElement In xdd.GetElementsByTagName("NextToken")
            NextToken = currentNode.InnerXml
        Next

        Return lmpRes

    End Function

    ''' <summary>
    ''' Builds the signed paging URL; the token goes into the sorted map, so it is percent-encoded
    ''' and signed like any other value.
    ''' </summary>
    Function MakeAmazonRequest_ListInventorySupplyByNextToken(ByVal NextToken As String) As String

        Dim AWSAccessKeyId As String
        Dim SellerId As String
        Dim secretKey As String
        AWSAccessKeyId = UtilSymeren.awsAccessKeyId
        secretKey = UtilSymeren.awsSecretAccessKey
        SellerId = UtilSymeren.SellerID

        Dim requestUrl As String

        Dim paramMap As New Dictionary(Of String, String)

        ' Add required parameters. Change these as needed.
        paramMap("AWSAccessKeyId") = AWSAccessKeyId
        paramMap("Action") = "ListInventorySupplyByNextToken"
        paramMap("SellerId") = SellerId
        paramMap("SignatureVersion") = "2"
        Dim utcNow As Date = Date.UtcNow
        Dim timestamp As String = utcNow.ToString("yyyy-MM-ddTHH:mm:ssZ")
        paramMap("Timestamp") = timestamp
        paramMap("Version") = "2010-10-01"
        paramMap("SignatureMethod") = "HmacSHA256"
        ' The token is stored raw here and encoded only while the canonical string is built, so it
        ' must not be encoded beforehand.
        paramMap("NextToken") = NextToken

        ' The parameters need to be processed in lexicographical order, so
        ' we'll use a SortedDictionary that implements IDictionary.
        Dim cmp As New ParamComparer

        'Method, URI, host, ＆パラメータ を一覧化
        Dim sortedParamMap As New SortedDictionary(Of String, String)(paramMap, cmp)

        Dim CanonicalizedQueryString As String = ConstructCanonicalQueryString( _
                                                                          sortedParamMap)

        Dim stringToSign As New StringBuilder()
        stringToSign.Append("POST").Append(ControlChars.Lf).Append("mws.amazonservices.jp".ToLower()).Append(ControlChars.Lf).Append("/FulfillmentInventory/2010-10-01").Append(ControlChars.Lf).Append(CanonicalizedQueryString)
        Dim sig As String = stringToSign.ToString

        Dim sigBytes As Byte() = System.Text.Encoding.UTF8.GetBytes(sig)
        Dim hasher As New HMACSHA256(System.Text.Encoding.UTF8.GetBytes(secretKey))
        Dim rfc2104Digest As String = Convert.ToBase64String(hasher.ComputeHash(sigBytes))

        Dim url As New StringBuilder()
        url.Append("https://mws.amazonservices.jp" & _
                   "/FulfillmentInventory/2010-10-01").Append("?"). _
                   Append(CanonicalizedQueryString). _
                   Append("&Signature="). _
                   Append(PercentEncodeRfc3986(rfc2104Digest))
        requestUrl = url.ToString

        Return requestUrl

    End Function

    ''' <summary>
    ''' Builds a signed URL the same way as the other inventory builders, using the
    ''' GetFulfillmentPreview action, the inventory path and the fixed start time.
    ''' </summary>
    Function MakeAmazonRequest_GetFulfillmentPreview(ByVal sSearchKeyWord As String) As String
        Dim AWSAccessKeyId As String
        Dim SellerId As String
        Dim secretKey As String
        AWSAccessKeyId = UtilSymeren.awsAccessKeyId
        secretKey = UtilSymeren.awsSecretAccessKey
        SellerId = UtilSymeren.SellerID

        Dim requestUrl As String

        Dim paramMap As New Dictionary(Of String, String)

        ' Add required parameters. Change these as needed.
        paramMap("AWSAccessKeyId") = AWSAccessKeyId
        paramMap("Action") = "GetFulfillmentPreview"
        paramMap("SellerId") = SellerId
        paramMap("SignatureVersion") = "2"
        Dim utcNow As Date = Date.UtcNow
        Dim timestamp As String = utcNow.ToString("yyyy-MM-ddTHH:mm:ssZ")
        paramMap("Timestamp") = timestamp
        paramMap("Version") = "2010-10-01"
        paramMap("SignatureMethod") = "HmacSHA256"
        paramMap("QueryStartDateTime") = "2014-08-31T15:00:00Z"

        ' The parameters need to be processed in lexicographical order, so
        ' we'll use a SortedDictionary that implements IDictionary.
        Dim cmp As New ParamComparer

        'Method, URI, host, ＆パラメータ を一覧化
        Dim sortedParamMap As New SortedDictionary(Of String, String)(paramMap, cmp)

        Dim CanonicalizedQueryString As String = ConstructCanonicalQueryString( _
                                                                          sortedParamMap)


        Dim stringToSign As New StringBuilder()
        stringToSign.Append("POST").Append(ControlChars.Lf).Append("mws.amazonservices.jp".ToLower()).Append(ControlChars.Lf).Append("/FulfillmentInventory/2010-10-01").Append(ControlChars.Lf).Append(CanonicalizedQueryString)
        Dim sig As String = stringToSign.ToString

        Dim sigBytes As Byte() = System.Text.Encoding.UTF8.GetBytes(sig)
        Dim hasher As New HMACSHA256(System.Text.Encoding.UTF8.GetBytes(secretKey))
        Dim rfc2104Digest As String = Convert.ToBase64String(hasher.ComputeHash(sigBytes))

        Dim url As New StringBuilder()
        url.Append("https://mws.amazonservices.jp" & _
                   "/FulfillmentInventory/2010-10-01").Append("?"). _
                   Append(CanonicalizedQueryString). _
                   Append("&Signature="). _
                   Append(PercentEncodeRfc3986(rfc2104Digest))
        requestUrl = url.ToString
        Return requestUrl
    End Function

    ' RFC3986 methods
    Private Function PercentEncodeRfc3986(ByVal str As String) As String
        ' UrlEncode writes spaces as "+" and lower-case hex, and it leaves ' ( ) * ! unescaped.
        ' The replacements escape those five marks, restore "~", and turn "+" into %20; a literal
        ' "+" in the input is already %2b, so only spaces are affected.
        str = Web.HttpUtility.UrlEncode(str, Encoding.UTF8)
        str = str.Replace("'", "%27").Replace("(", "%28").Replace(")", "%29").Replace("*", "%2A").Replace("!", "%21").Replace("%7e", "~").Replace("+", "%20")

        Dim sbuilder As New StringBuilder(str)
        Dim i As Integer = 0
        ' Upper-cases the two hex digits after each "%". For example "a b/c" becomes "a+b%2fc",
        ' then "a%20b%2fc", then "a%20b%2Fc". Each "%" here begins a three-character escape, so i
        ' + 1 and i + 2 stay in range.
        Do While i < sbuilder.Length
            If sbuilder(i) = "%"c Then
                sbuilder(i + 1) = Char.ToUpper(sbuilder(i + 1))
                sbuilder(i + 2) = Char.ToUpper(sbuilder(i + 2))
            End If
            i += 1
        Loop
        Return sbuilder.ToString()
    End Function '// PercentEncodeRfc3986

    ' Amazon *actually* requires this Rfc3986 UrlEncode.
    ' Reference: http://docs.amazonwebservices.com/AWSEC2/2010-08-31/DeveloperGuide/index.html?using-query-api.html
    Private Function ConstructCanonicalQueryString(ByVal sortedParamMap As SortedDictionary(Of String, String)) As String
        ' An empty map returns "" before the trailing-character trim, which would otherwise take
        ' Substring of an empty string with length -1.
        If sortedParamMap.Count = 0 Then
            Dim sbuilder As New StringBuilder("")
            Return sbuilder.ToString
        End If

        Dim sb As New StringBuilder()
        Dim pair As KeyValuePair(Of String, String)
        ' Keys and values are both encoded and emitted in the map's sorted order. For example {A:
        ' "1", B: "x y"} gives "A=1&B=x%20y&", and the final "&" is trimmed below.
        For Each pair In sortedParamMap
            sb.Append(PercentEncodeRfc3986(pair.Key))
            sb.Append("=")
            sb.Append(PercentEncodeRfc3986(pair.Value))
            sb.Append("&")
        Next pair
        Dim st As String = sb.ToString
        Dim st1 As String = st.Substring(0, st.Length - 1)
        Return st1
    End Function '// constructCanonicalQueryString

End Class
End Namespace
