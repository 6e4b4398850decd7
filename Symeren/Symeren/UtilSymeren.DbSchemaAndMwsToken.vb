' Gathers machine and memory details into the error log, runs one-off DDL statements that create
' or alter tables in the shared OleDb database, fetches an Amazon MWS authorization token through
' a signed POST request, and turns text into bar pattern strings for Code 39 and Code 128. The
' schema methods lock objLock and send their statement through the shared myAdapter and
' myConnection by way of Fill, so they reuse adapter state and are serialized with other users of
' that lock. Token retrieval runs from getMWSToken into MakeAmazonRequest_GetMWSToken. That method
' sorts and percent-encodes the parameters, signs them with HMAC-SHA256 and returns a full URL.
' getMWSToken then splits the URL back into an endpoint and a POST body.
Imports System.Xml
Imports System.IO
Imports System.Data.OleDb

Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq
Imports System.Windows.Forms
Imports System.Collections.Generic
Imports System.Text
Imports System.Net
Imports System.Security.Cryptography

Imports System.Diagnostics
Imports System.Web

Namespace Symeren
Partial Public Class UtilSymeren


#Region "AmazonMWS関連"


  ''' <summary>
  ''' Writes the message followed by one block per Win32_OperatingSystem instance to the error log.
  ''' Each call replaces PerCnts(0) with a new available-memory counter.
  ''' </summary>
  Public Shared Sub PCInfo(message As String)
    PerCnts(0) = New System.Diagnostics.PerformanceCounter()
    PerCnts(0).CategoryName = "Memory"
    PerCnts(0).CounterName = "Available KBytes"
    ' The first NextValue of a performance counter returns 0, so the counter is read once here to
    ' prime it before the loop reads it.
    PerCnts(0).NextValue()

    Dim mc As New System.Management.ManagementClass("Win32_OperatingSystem")

    '... "win32_OperatingSystem" で検索したものを取得する
    Dim mcc As System.Management.ManagementObjectCollection = mc.GetInstances()
    Dim mo As System.Management.ManagementObject

    Dim outMonitor As String = ""
    '... mcc から 1つずつ mo に取り出しプロパティの内容を表示
    For Each mo In mcc
      ' mo.Item returns an Object and VB's & treats Nothing as empty text, so a property with no
      ' value appears as its label alone.
      outMonitor &= "Name:" & mo.Item("Name") & vbCrLf
      outMonitor &= "Caption:" & mo.Item("Caption") & vbCrLf
      outMonitor &= "Description:" & mo.Item("Description") & vbCrLf
      outMonitor &= "Version:" & mo.Item("Version") & vbCrLf
      outMonitor &= "BuildNumber:" & mo.Item("BuildNumber") & vbCrLf
      outMonitor &= "Manufacturer:" & mo.Item("Manufacturer") & vbCrLf
      outMonitor &= "Locale:" & mo.Item("Locale") & vbCrLf
      outMonitor &= "OSLanguage:" & mo.Item("OSLanguage") & vbCrLf
      outMonitor &= "SerialNumber:" & mo.Item("SerialNumber") & vbCrLf
      outMonitor &= "InstallDate:" & mo.Item("InstallDate") & vbCrLf
      outMonitor &= "LastBootUpTime:" & mo.Item("LastBootUpTime") & vbCrLf
      outMonitor &= "WindowsDirectory:" & mo.Item("WindowsDirectory") & vbCrLf
      outMonitor &= "SystemDevice:" & mo.Item("SystemDevice") & vbCrLf          '個々だけ、VISTAでトラブり
      outMonitor &= "SystemDrive:" & mo.Item("SystemDrive") & vbCrLf
      outMonitor &= "BootDevice:" & mo.Item("BootDevice") & vbCrLf

      outMonitor &= "PlusProductID:" & mo.Item("PlusProductID") & vbCrLf        'VB6用VS2O05はない
      outMonitor &= "PlusVersionNumber:" & mo.Item("PlusVersionNumber") & vbCrLf        'VB6用VS2O05はない

      ' WorkingSet is in bytes, so it is divided twice by 1024 to get MB; 52,428,800 bytes prints
      ' as 50.0MB.
      outMonitor &= String.Format(versionInformation & "  [メモリ情報] 使用: {0,6:#,##0.0}MB", My.Application.Info.WorkingSet / 1024 / 1024)
      ' The counter reports KB and is formatted with group separators. The division converts that
      ' string back to a number, so 1,048,576 KB shows as 1,024.0MB.
      outMonitor &= String.Format("  空き: {0,6:#,##0.0}MB", Val(PerCnts(0).NextValue).ToString("#,###") / 1024)

      ' 後始末
      mo.Dispose()
    Next

    ' The log is written once, after all instances have been appended.
    ErrorLog(message & vbCrLf & outMonitor, False)

    ' 後始末
    mcc.Dispose()
    mc.Dispose()

  End Sub

  ''' <summary>
  ''' Runs a CREATE TABLE through the adapter's Fill, which executes the statement even though it
  ''' returns no rows. True means the statement ran. On failure, for example when the table already
  ''' exists, a message box shows the error and the result is False.
  ''' </summary>
  Public Shared Function CreateRakuGoodsDataBase() As Boolean
    SyncLock objLock
      Dim DBQurry As String
      Dim table As String
      Dim dbCmd As OleDbCommand
      Dim dbDataSet As DataSet
      ' GoodsId is an auto-number starting at 1 and is kept unique by a named constraint.
      DBQurry = "create table RakuGoods (GoodsId Counter(1),Title char(150),SKU char(100), CurrentPrice Money, CONSTRAINT GoodsId UNIQUE (GoodsId) )"
      table = "RakuGoods"
      dbCmd = New OleDbCommand(DBQurry, myConnection)
      ' This replaces the SelectCommand on the shared adapter. Later Fill calls on myAdapter use
      ' it until they set their own.
      myAdapter.SelectCommand = dbCmd
      dbDataSet = New DataSet
      Try
        myAdapter.Fill(dbDataSet, table)
        dbDataSet = Nothing
        Return True
      Catch ex As Exception
        MsgBox(ex.Message)
        Return False
      End Try



    End SyncLock
  End Function

  ''' <summary>
  ''' Follows the same pattern as CreateRakuGoodsDataBase but shows no message box, so a failure
  ''' appears only as False.
  ''' </summary>
  Public Shared Function CreateBusinessDataBase() As Boolean
    SyncLock objLock
      Dim DBQurry As String
      Dim table As String
      Dim dbCmd As OleDbCommand
      Dim dbDataSet As DataSet
      ' Stores a business price, a price type and five Bound/Price integer pairs. Both GoodsId and
      ' SKU are unique, so a second row with the same SKU is rejected.
      DBQurry = "create table Business (GoodsId Counter(1), SKU char(100), BusinessPrice Money, PriceType integer, Bound1 integer, Price1 integer, Bound2 integer, Price2 integer, Bound3 integer, Price3 integer, Bound4 integer, Price4 integer, Bound5 integer, Price5 integer, CONSTRAINT GoodsId UNIQUE (GoodsId) , CONSTRAINT SKU UNIQUE (SKU) )"
      table = "business"
      dbCmd = New OleDbCommand(DBQurry, myConnection)
      myAdapter.SelectCommand = dbCmd
      dbDataSet = New DataSet
      Try
        myAdapter.Fill(dbDataSet, table)
        dbDataSet = Nothing
        Return True
      Catch ex As Exception
        Return False
      End Try



    End SyncLock
  End Function

  ''' <summary>
  ''' Changes Goods.[Item-note] to a MEMO column; the brackets are needed because the name contains
  ''' a hyphen. Returns False if the statement fails, for example when Goods does not exist.
  ''' </summary>
  Public Shared Function ChgMemoItemnoteGoodsTable() As Boolean
    SyncLock objLock
      Dim DBQurry As String
      Dim table As String
      Dim dbCmd As OleDbCommand
      Dim dbDataSet As DataSet

      DBQurry = "Alter Table Goods Alter Column [Item-note] MEMO "

      table = "Goods"
      dbCmd = New OleDbCommand(DBQurry, myConnection)
      myAdapter.SelectCommand = dbCmd
      dbDataSet = New DataSet
      Try
        myAdapter.Fill(dbDataSet, table)
        dbDataSet = Nothing
        Return True
      Catch ex As Exception
        Return False
      End Try

    End SyncLock
  End Function

  ''' <summary>
  ''' Adds the MEMO columns A, B and C to Parameters in one statement. The table name is bracketed
  ''' because PARAMETERS is also a keyword in Access SQL.
  ''' </summary>
  Public Shared Function AddAParametersTable() As Boolean
    SyncLock objLock
      Dim DBQurry As String
      Dim table As String
      Dim dbCmd As OleDbCommand
      Dim dbDataSet As DataSet

      DBQurry = "Alter Table [Parameters] Add Column [A] MEMO,[B] MEMO,[C] MEMO "
      table = "Parameters"
      dbCmd = New OleDbCommand(DBQurry, myConnection)
      myAdapter.SelectCommand = dbCmd
      dbDataSet = New DataSet
      Try
        myAdapter.Fill(dbDataSet, table)
        dbDataSet = Nothing
        Return True
      Catch ex As Exception
        Return False
      End Try

    End SyncLock
  End Function

  ''' <summary>
  ''' Creates ReserveAnOrder with OrderID as its primary key, so two orders with the same ID cannot
  ''' both be stored.
  ''' </summary>
  Public Shared Function AddReserveAnOrderTable() As Boolean
    SyncLock objLock
      Dim DBQurry As String
      Dim table As String
      Dim dbCmd As OleDbCommand
      Dim dbDataSet As DataSet

      ' The statement is built from several appends. Each piece ends with a comma except the last,
      ' which closes the column list with the primary key.
      DBQurry = "CREATE TABLE ReserveAnOrder (OrderID CHAR(50),Status CHAR(50),OrderReceptDate DATETIME,CustomerName CHAR(50),"
      DBQurry &= "ReceiverName CHAR(50),EMail CHAR(200),Address1 CHAR(200),Address2 CHAR(200),Address3 CHAR(200),City CHAR(200),"
      DBQurry &= "Pref CHAR(20),Post CHAR(20),Country CHAR(10),Comment CHAR(200),UPC CHAR(50),OrderGoodsList MEMO,CustomerID INTEGER,"
      ' The first BIT column name ends in a full-width character, so any query on that column must
      ' spell it exactly as it is written here.
      DBQurry &= "isDeliverysheetPrinｔ BIT,isShippingLavelPrint BIT,isOrderMailSend BIT,isShippingMailSend BIT,OrderMail MEMO,"
      DBQurry &= "ShippingMail MEMO,OrderMailTitle CHAR(200),ShippingMailTitle CHAR(200),ShippmentNo CHAR(20),ShippmentCompany CHAR(20),"
      DBQurry &= "PRIMARY KEY(OrderID) );"
      table = "ReserveAnOrder"
      dbCmd = New OleDbCommand(DBQurry, myConnection)
      myAdapter.SelectCommand = dbCmd
      dbDataSet = New DataSet
      Try
        myAdapter.Fill(dbDataSet, table)
        dbDataSet = Nothing
        Return True
      Catch ex As Exception
        Return False
      End Try

    End SyncLock
  End Function

  ''' <summary>
  ''' Changes StoreJudge01 through StoreJudge10 in Environment to NUMBER, one column at a time. A
  ''' failing column is reported through ErrorHandler and the loop continues. The result is True
  ''' only if all ten succeeded.
  ''' </summary>
  Public Shared Function AlterNumberStoreJudge() As Boolean
    Dim allSucceeded As Boolean = True
    SyncLock objLock
      Dim DBQurry As String
      Dim table As String
      Dim dbCmd As OleDbCommand
      Dim dbDataSet As DataSet
      Dim judgeCount As Integer

      ' One DataSet serves all ten Fill calls, since ALTER statements return no rows to store.
      dbDataSet = New DataSet

      For judgeCount = 1 To 10
        ' ToString("00") pads the counter, so judgeCount 3 produces [StoreJudge03].
        DBQurry = "ALTER TABLE [Environment] ALTER COLUMN [StoreJudge" & judgeCount.ToString("00") & "] NUMBER "

        table = "Environment"
        myAdapter.SelectCommand = New OleDbCommand(DBQurry, myConnection)
        Try
          myAdapter.Fill(dbDataSet, table)

        Catch ex As Exception
          ErrorHandler.ProcessError(ex, String.Empty, "AlterTableエラー")
          allSucceeded = False

        End Try
      Next
    End SyncLock
    Return allSucceeded
  End Function

  ''' <summary>
  ''' Returns the MWSAuthToken text from the service response. If the request, the response or the
  ''' XML parsing fails, it returns an empty string and writes the exception to the error log
  ''' instead of throwing.
  ''' </summary>
  Public Shared Function getMWSToken() As String
    Dim str As String = SellerID
    Dim token As String = ""

    Try
      ' Gets the full signed URL for SellerID; only its query part is sent, as the POST body.
      Dim GetMWSTokenURL As String = MakeAmazonRequest_GetMWSToken(str)

      Dim resst As StreamReader

      Dim webstr As String
      Dim strUrl As String
      Dim sendString As String

      Dim encoding As System.Text.Encoding

      strUrl = "https://mws.amazonservices.jp/Sellers/2011-07-01?AWSAccessKeyId=" & awsAccessKeyId
      ' Mid is 1-based, so starting at strUrl.Length + 1 keeps everything after the prefix. This
      ' lines up only when the canonical query begins with AWSAccessKeyId and the key needed no
      ' percent-encoding. In that case the body starts with the & before the next parameter.
      sendString = Mid(GetMWSTokenURL, strUrl.Length + 1)

      ' ASCII is enough here because every key and value in the query has already been
      ' percent-encoded.
      Dim postBuffer() As Byte = System.Text.Encoding.ASCII.GetBytes(sendString)

      'WebRequestを作成する
      Dim myReq As System.Net.WebRequest = System.Net.WebRequest.Create(strUrl)
      'URIに関する情報を設定する
      myReq.Method = "POST"
      myReq.ContentType = "application/x-www-form-urlencoded"
      ' ContentLength must equal the number of bytes written to the request stream below.
      myReq.ContentLength = postBuffer.Length

      ' With Proxy set to Nothing the request goes straight to the host, ignoring any system
      ' proxy.
      myReq.Proxy = Nothing

      'ポストデータを書き込む
      Dim reqStream As System.IO.Stream = myReq.GetRequestStream()
      reqStream.Write(postBuffer, 0, postBuffer.Length)
      ' The request stream is closed before GetResponse so that the body is complete when the
      ' request is sent.
      reqStream.Close()

      'サーバーからの応答を受信するためのWebResponseを取得
      Using myRes As System.Net.WebResponse = myReq.GetResponse()

      'データを取得するためのStreamを取得
      Dim resStream As System.IO.Stream = myRes.GetResponseStream()

      'Get Response Data with UTF-8 Encoding
      encoding =
              System.Text.Encoding.GetEncoding("utf-8")

      Dim reader As New System.IO.StreamReader(resStream, encoding)

      ' Reads the whole response as UTF-8 text before the Using block disposes the response.
      webstr = reader.ReadToEnd()
      reader.Close()
      End Using

      ' XML文字列を解析し、XMLDocumentオブジェクトを作成
      Dim xmlDoc As New XmlDataDocument()
      ' A response that is not well-formed XML throws here and ends in the Catch, leaving token
      ' empty.
      xmlDoc.LoadXml(webstr)

      ' If several MWSAuthToken elements exist, the last one wins; if there are none, token stays
      ' empty.
      For Each element As XmlElement In xmlDoc.GetElementsByTagName("MWSAuthToken")
        token = element.InnerXml
      Next

    Catch e As Exception
      ErrorLog(e.ToString(), False)
    End Try

    Return token

  End Function

  ''' <summary>
  ''' Builds a Signature Version 2 request URL. The parameters, including a UTC timestamp, are
  ''' sorted with ParamComparer2 and joined into a canonical query. The method, host, path and that
  ''' query are signed, and the encoded signature is appended last.
  ''' </summary>
  Public Shared Function MakeAmazonRequest_GetMWSToken(ByVal SellerId As String) As String
    Dim accessKeyid As String = awsAccessKeyId
    Dim secretKey As String = awsSecretAccessKey

    'パラメータ
    Dim dic As New Dictionary(Of String, String)
    dic("AWSAccessKeyId") = accessKeyid
    dic("Action") = "GetAuthToken"
    dic("SellerId") = SellerId
    dic("SignatureVersion") = "2"


    'UTC (Universal Time Coordinated, 協定世界時)での 2009-01-01T12:00:00Z
    Dim requestedOn As DateTime = DateTime.UtcNow
    ' T and Z are not format specifiers, so they are copied literally. Precision is whole seconds.
    Dim tim As String = requestedOn.ToString("yyyy-MM-ddTHH:mm:ssZ")
    dic("Timestamp") = tim

    dic("Version") = "2011-07-01"
    dic("SignatureMethod") = "HmacSHA256"


    ' The same sorted order is used both for signing and for the URL. If the two orders differed,
    ' the service would compute a different signature.
    Dim comparer As System.Collections.Generic.IComparer(Of String) = New ParamComparer2()

    Dim sorted As New SortedDictionary(Of String, String)(dic, comparer)

    'パラメータを&でつないだ標準化されたやつを作る
    Dim str As String = ConstructCanonicalQueryString(sorted)

    'To Sign the Request
    Dim sb As New StringBuilder()
    ' Method, lower-cased host and path each end with one LF, and the query comes last with no
    ' trailing newline. Changing any of these pieces changes the signature.
    sb.Append("POST").Append(vbLf)
    sb.Append("mws.amazonservices.jp".ToLower()).Append(vbLf)     '--->必要
    '2014-01-20 B. START 1-2. Product WebService(WebAPI)へのリクエスト方法(HTTPメソッド)について ---->
    sb.Append("/Sellers/2011-07-01").Append(vbLf)
    '2014-01-20 B. END   1-2. Product WebService(WebAPI)へのリクエスト方法(HTTPメソッド)について  ---->
    sb.Append(str)
    Dim stringToSign As String = sb.ToString()   'ハッシュ化前のstrをstringToSignに代入

    Dim data As Byte() = System.Text.Encoding.UTF8.GetBytes(stringToSign)    'ハッシュ化前のstrをUTF8で表現したbyte配列に変換しdataに代入
    Dim secret As Byte() = System.Text.Encoding.UTF8.GetBytes(secretKey)
    Dim hasher As HMACSHA256 = New HMACSHA256(secret)                        'HMACSHA256にシークレットキーを渡す
    ' The UTF-8 bytes of the secret key are the HMAC key. The 32-byte hash becomes a 44-character
    ' Base64 string.
    Dim signature As String = System.Convert.ToBase64String(hasher.ComputeHash(data)) 'base64でハッシュ化してsignatureに代入


    'シグネチャをURLエンコードする
    'パラメータにURL-エンコードされたsignatureを追加する。このとき、パラメータは値ではなくキーによって連結されていることに注意する。
    'リクエストを送信するためのURLを作成する
    Dim sb2 As New StringBuilder()
    '2014-01-20 B. START 1-2. Product WebService(WebAPI)へのリクエスト方法(HTTPメソッド)について ---->
    sb2.Append("https://mws.amazonservices.jp/Sellers/2011-07-01").Append("?")

    '2014-01-20 B. END   1-2. Product WebService(WebAPI)へのリクエスト方法(HTTPメソッド)について  ---->
    sb2.Append(str)
    ' Base64 output can contain +, / and =, which the encoder turns into %2B, %2F and %3D.
    sb2.Append("&Signature=").Append(PercentEncodeRfc3986(signature))

    Return sb2.ToString()

  End Function

  ''' <summary>
  ''' UrlEncode leaves some characters unescaped and writes spaces as +. The replacements escape ' (
  ''' ) * and !, restore ~, and turn the remaining + into %20. The loop then upper-cases the two hex
  ''' digits after each %. Example: "a b*" becomes "a+b*" after UrlEncode and "a%20b%2A" at the end.
  ''' </summary>
  Private Shared Function PercentEncodeRfc3986(ByVal str As String) As String '--->使ってる

    str = HttpUtility.UrlEncode(str, System.Text.Encoding.UTF8)
    ' A literal + in the input has already become %2b by this point, so only the + signs that
    ' stood for spaces become %20.
    str = str.Replace("'", "%27").Replace("(", "%28").Replace(")", "%29").Replace("*", "%2A").Replace("!", "%21").Replace("%7e", "~").Replace("+", "%20")

    Dim sbuilder As StringBuilder = New StringBuilder(str)

    ' Every % in the string comes from an escape and is followed by two hex digits, so i + 1 and i
    ' + 2 stay in range; "%2b" becomes "%2B".
    For i As Integer = 0 To sbuilder.Length - 1
      If sbuilder(i) = "%"c Then
        sbuilder(i + 1) = Char.ToUpper(sbuilder(i + 1))
        sbuilder(i + 2) = Char.ToUpper(sbuilder(i + 2))
      End If
    Next

    Return sbuilder.ToString()
  End Function

  ''' <summary>
  ''' CanonicalQueryStringを作成する
  ''' </summary>
  ''' <param name="sortedParamMap"></param>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Private Shared Function ConstructCanonicalQueryString(ByVal sortedParamMap As SortedDictionary(Of String, String)) As String
    ' An empty map returns early, because trimming the last character below would fail on a
    ' zero-length string.
    If sortedParamMap.Count = 0 Then
      Return ""
    End If

    'パラメータをURLエンコードする

    Dim builder As New StringBuilder()
    ' Keys and values are both encoded, and pairs are joined in the comparer's sort order.
    For Each kvp As KeyValuePair(Of String, String) In sortedParamMap
      builder.Append(PercentEncodeRfc3986(kvp.Key))
      builder.Append("=")
      builder.Append(PercentEncodeRfc3986(kvp.Value))
      builder.Append("&")     '--->必要
    Next

    Dim canonicalParamString As String = builder.ToString()
    ' Drops the trailing &, so "A=1&B=2&" becomes "A=1&B=2".
    canonicalParamString = canonicalParamString.Substring(0, canonicalParamString.Length - 1)

    Return canonicalParamString
  End Function

  ''' <summary>
  ''' Concatenates the nine-character pattern of each input character, so n input characters give 9n
  ''' characters. No start or stop characters are added here, so an input such as "*A*" gives 27. A
  ''' character not in the table adds nothing, because the lookup returns Nothing and CStr turns
  ''' that into an empty string.
  ''' </summary>
  Public Shared Function GetCode39Data(ByVal str As String) As String
    Dim resultStr As String = ""
    Dim numHash As New Hashtable

    numHash("*") = "010010100"

    numHash("0") = "000110100"
    numHash("1") = "100100001"
    numHash("2") = "001100001"
    numHash("3") = "101100000"
    numHash("4") = "000110001"
    numHash("5") = "100110000"
    numHash("6") = "001110000"
    numHash("7") = "000100101"
    numHash("8") = "100100100"
    numHash("9") = "001100100"

    numHash("A") = "100001001"
    numHash("B") = "001001001"
    numHash("C") = "101001000"
    numHash("D") = "000011001"
    numHash("E") = "100011000"
    numHash("F") = "001011000"
    numHash("G") = "000001101"
    numHash("H") = "100001100"
    numHash("I") = "001001100"
    numHash("J") = "000011100"
    numHash("K") = "100000011"
    numHash("L") = "001000011"
    numHash("M") = "101000010"
    numHash("N") = "000010011"
    numHash("O") = "100010010"
    numHash("P") = "001010010"
    numHash("Q") = "000000111"
    numHash("R") = "100000110"
    numHash("S") = "001000110"
    numHash("T") = "000010110"
    numHash("U") = "110000001"
    numHash("V") = "011000001"
    numHash("W") = "111000000"
    numHash("X") = "010010001"
    numHash("Y") = "110010000"
    numHash("Z") = "011010000"

    numHash("-") = "010000101"
    numHash(".") = "110000100"
    numHash(" ") = "011000100"
    numHash("$") = "010101000"
    numHash("/") = "010100010"
    numHash("+") = "010001010"
    numHash("%") = "000101010"

    For i As Integer = 0 To str.Length - 1
      resultStr &= CStr(numHash(str.Substring(i, 1)))
    Next

    Return resultStr

  End Function

  ''' <summary>
  ''' Normally appends the six-digit pattern of each character and leaves key set to the symbol
  ''' value of the last one; "AB" gives 12 digits and key 34. Given the literal "CheckDigit", it
  ''' instead returns the single pattern whose value equals key.
  ''' </summary>
  Public Shared Function GetCode128Data(ByVal str As String, ByRef key As Integer) As String
    Dim resultStr As String = ""
    Dim numHash As New Hashtable()

    numHash(" ") = "0:212222"
    numHash("!") = "1:222122"
    numHash("""") = "2:222221"
    numHash("#") = "3:121223"
    numHash("$") = "4:121322"
    numHash("%") = "5:131222"
    numHash("&") = "6:122213"
    numHash("'") = "7:122312"
    numHash("(") = "8:132212"
    numHash(")") = "9:221213"

    numHash("*") = "10:221312"
    numHash("+") = "11:231212"
    numHash(",") = "12:112232"
    numHash("-") = "13:122132"
    numHash(".") = "14:122231"
    numHash("/") = "15:113222"
    numHash("0") = "16:123122"
    numHash("1") = "17:123221"
    numHash("2") = "18:223211"
    numHash("3") = "19:221132"

    numHash("4") = "20:221231"
    numHash("5") = "21:213212"
    numHash("6") = "22:223112"
    numHash("7") = "23:312131"
    numHash("8") = "24:311222"
    numHash("9") = "25:321122"
    numHash(":") = "26:321221"
    numHash(";") = "27:312212"
    numHash("<") = "28:322112"
    numHash("=") = "29:322211"

    numHash(">") = "30:212123"
    numHash("?") = "31:212321"
    numHash("@") = "32:232121"
    numHash("A") = "33:111323"
    numHash("B") = "34:131123"
    numHash("C") = "35:131321"
    numHash("D") = "36:112313"
    numHash("E") = "37:132113"
    numHash("F") = "38:132311"
    numHash("G") = "39:211313"

    numHash("H") = "40:231113"
    numHash("I") = "41:231311"
    numHash("J") = "42:112133"
    numHash("K") = "43:112331"
    numHash("L") = "44:132131"
    numHash("M") = "45:113123"
    numHash("N") = "46:113321"
    numHash("O") = "47:133121"
    numHash("P") = "48:313121"
    numHash("Q") = "49:211331"

    numHash("R") = "50:231131"
    numHash("S") = "51:213113"
    numHash("T") = "52:213311"
    numHash("U") = "53:213131"
    numHash("V") = "54:311123"
    numHash("W") = "55:311321"
    numHash("X") = "56:331121"
    numHash("Y") = "57:312113"
    numHash("Z") = "58:312311"
    numHash("[") = "59:332111"

    numHash("\") = "60:314111"
    numHash("]") = "61:221411"
    numHash("^") = "62:431111"
    numHash("_") = "63:111224"
    numHash("`") = "64:111422"
    numHash("a") = "65:121124"
    numHash("b") = "66:121421"
    numHash("c") = "67:141122"
    numHash("d") = "68:141221"
    numHash("e") = "69:112214"

    numHash("f") = "70:112412"
    numHash("g") = "71:122114"
    numHash("h") = "72:122411"
    numHash("i") = "73:142112"
    numHash("j") = "74:142211"
    numHash("k") = "75:241211"
    numHash("l") = "76:221114"
    numHash("m") = "77:413111"
    numHash("n") = "78:241112"
    numHash("o") = "79:134111"

    numHash("p") = "80:111242"
    numHash("q") = "81:121142"
    numHash("r") = "82:121241"
    numHash("s") = "83:114212"
    numHash("t") = "84:124112"
    numHash("u") = "85:124211"
    numHash("v") = "86:411212"
    numHash("w") = "87:421112"
    numHash("x") = "88:421211"
    numHash("y") = "89:212141"

    numHash("z") = "90:214121"
    numHash("{") = "91:412121"
    numHash("|") = "92:111143"
    numHash("}") = "93:111341"
    numHash("~") = "94:131141"
    numHash("DEL") = "95:114113"
    numHash("FNC3") = "96:114311"
    numHash("FNC2") = "97:411113"
    numHash("SHIFT") = "98:411311"
    numHash("CODE C") = "99:113141"

    numHash("FNC4") = "100:114131"
    numHash("CODE A") = "101:311141"
    numHash("FNC1") = "102:411131"
    numHash("Ｓ1") = "103:211412"
    numHash("Ｓ") = "104:211214"
    numHash("Ｓ3") = "105:211232"
    numHash("Ｅ") = "106:2331112"

    ' Entries with multi-character names such as "CODE A" are reachable only through the
    ' CheckDigit lookup, because the loop looks up one character at a time.
    If str <> "CheckDigit" Then
      For i As Integer = 0 To str.Length - 1

        ' Each table value is stored as "value:pattern", so Split puts the symbol value in item(0)
        ' and the widths in item(1). A character that is not in the table makes Split throw.
        Dim item As String() = CType(numHash(str.Substring(i, 1)), String).Split(":"c)
        key = CInt(item(0))
        resultStr = resultStr & item(1)

      Next

    Else

      ' Hashtable order is not fixed, but every symbol value appears once, so at most one entry
      ' matches. With no match the result stays empty.
      For Each sKey As String In numHash.Keys
        Dim item As String() = CType(numHash(sKey), String).Split(":"c)
        If item(0) = key.ToString Then
          resultStr = item(1)
        End If
      Next

    End If


    ' In normal mode the result is the concatenated patterns; in CheckDigit mode it is the single
    ' matching pattern or an empty string.
    Return resultStr
  End Function
#End Region

End Class
End Namespace
