Imports System.IO
Imports System.Data.OleDb
Imports System.Security.Cryptography
Imports Symeren.CoreComponent
Imports Symeren.CoreComponent.Mail
Imports Symeren.DataBase
Imports Symeren.DataBase.dbEnvironment
Imports System.Runtime.InteropServices
Imports Symeren.SedConst
Imports System.Management
Imports System.Text

Namespace Symeren
Partial Public Class UtilSymeren

    ''' <summary>
    ''' Decrypts a Base64 string with DES and returns the UTF-8 text, or "" when the input is
    ''' Nothing or any step fails. The key and the IV both come from the UTF-8 bytes of the shared
    ''' Key. Because a DES key and a DES IV are both 8 bytes long, the two derived arrays are
    ''' identical. CreateSmtpMailSending uses this to recover the stored SMTP password.
    ''' </summary>
    Public Shared Function DecryptString(ByVal str As String) As String
        Dim memStream As MemoryStream = Nothing
        Dim cryptoStream As CryptoStream = Nothing
        Dim strmRead As StreamReader = Nothing
        Try
            Dim des As New DESCryptoServiceProvider()
            Dim bytes As Byte() = System.Text.Encoding.UTF8.GetBytes(Key)
            ' Key is fitted to the provider's key length by zero-padding or XOR folding, so a Key
            ' of any length gives a usable DES key.
            des.Key = ResizeBytesArray(bytes, des.Key.Length)
            des.IV = ResizeBytesArray(bytes, des.IV.Length)
            ' The null check comes after the key setup, so a Nothing input still builds the
            ' provider before returning "".
            If str Is Nothing Then
                Return ""
            End If
            ' Text that is not valid Base64 throws here and ends in the Catch, which returns "".
            Dim memory As Byte() = System.Convert.FromBase64String(str)
            memStream = New MemoryStream(memory)
            Dim encryptor As ICryptoTransform = des.CreateDecryptor
            cryptoStream = New CryptoStream(memStream, encryptor, CryptoStreamMode.Read)
            strmRead = New StreamReader(cryptoStream, System.Text.Encoding.UTF8)
            ' Decryption runs while ReadToEnd pulls bytes through the CryptoStream. A wrong key or
            ' bad padding surfaces here as an exception, which also ends as "".
            Return strmRead.ReadToEnd
        Catch objException As Exception
            Return ""
        Finally
            ' The streams are closed in reverse order of creation. Each Close has its own Try so
            ' that one failing Close does not skip the others.
            If Not strmRead Is Nothing Then
                Try
                    strmRead.Close()
                Catch objException As Exception
                End Try
            End If
            If Not cryptoStream Is Nothing Then
                Try
                    cryptoStream.Close()
                Catch objException As Exception
                End Try
            End If
            If Not memStream Is Nothing Then
                Try
                    memStream.Close()
                Catch objException As Exception
                End Try
            End If
        End Try
    End Function

    ''' <summary>
    ''' Fits a byte array to exactly newSize bytes. A shorter or equal input is copied and
    ''' zero-padded. A longer input is folded: each extra byte is XORed back in from position 0.
    ''' Example: 10 bytes into 8 puts bytes 0 to 7 in place, then XORs byte 8 into slot 0 and byte 9
    ''' into slot 1.
    ''' </summary>
    Private Shared Function ResizeBytesArray(ByVal bytes As Byte(), ByVal newSize As Integer) As Byte()
        Dim newBytes(newSize - 1) As Byte
        If bytes.Length <= newSize Then
            For i As Integer = 0 To bytes.Length - 1
                newBytes(i) = bytes(i)
            Next
        Else
            Dim pos As Integer = 0
            For i As Integer = 0 To bytes.Length - 1
                ' newBytes starts as all zeros, so on the first pass the XOR amounts to a plain
                ' copy.
                newBytes(pos) = CByte(newBytes(pos) Xor bytes(i))
                pos += 1
                ' Wraps the write position so the folding cycles over the target as many times as
                ' needed.
                If pos >= newBytes.Length Then
                    pos = 0
                End If
            Next
        End If
        Return newBytes
    End Function

    ''' <summary>
    ''' Sends one mail per order through a single SMTP sender and returns the orders that were
    ''' actually sent. A failed send is retried on the same order with a fresh sender and growing
    ''' pauses. After the fourth consecutive failure the error is reported and the method returns
    ''' the partial list.
    ''' </summary>
    Public Shared Function MailBatchSend(ByVal MailList As List(Of IMail)) As ArrayList
        Dim SendList As New ArrayList

        Dim mailInfo As SendMailInfo
        Dim msg As String
        Dim i As Integer = 0
        ' If the server, account or password is empty, a message is shown and an empty list comes
        ' back without any connection attempt. Or evaluates all three tests.
        If dbEnvironment.Environment.SMTPServer = "" _
            Or dbEnvironment.Environment.MailAccount = "" _
            Or dbEnvironment.Environment.MailPassWd = "" Then
            MsgAndHelp("メールの設定がないので送信できません。")
            Return SendList
        End If
        ' The sender is created once before the loop and replaced only after a failure.
        Dim objSmtpMailSending As SmtpMailSending = CreateSmtpMailSending()

        Try
            For c As Integer = 0 To MailList.Count - 1
                ' Every item must be a ReportOrder. The cast sits outside the inner Try, so an
                ' InvalidCastException leaves the method once the Finally has disposed the sender.
                Dim CODReportOrder As ReportOrder = CType(MailList(c), ReportOrder)

                Try
                    ' The order's Email and the environment MailAddress both receive the mail.
                    ' That environment address is also the From address in CreateSendMailInfo.
                    mailInfo = CreateSendMailInfo(CODReportOrder.Subject, CODReportOrder.MailBody, CODReportOrder.Email, dbEnvironment.Environment.MailAddress)
                    objSmtpMailSending.Send(mailInfo)

                    ' An order is added only after Send returns, so the result list matches the
                    ' mails that went out.
                    SendList.Add(CODReportOrder)
                    Application.DoEvents()
                    ' i counts consecutive failures. Resetting it on success gives each new
                    ' failure streak a fresh retry budget.
                    i = 0
                Catch ex As Exception
                    objSmtpMailSending.Dispose()
                    Application.DoEvents()
                    Threading.Thread.Sleep(1000)
                    i += 1
                    ' i > 3 stops on the fourth consecutive failure. GoTo exitSub leaves the Try,
                    ' so the Finally still runs before the partial list is returned.
                    If i > 3 Then
                        msg = "メール送信に失敗しました。" + vbNewLine _
                            + "設定値が正しい場合、" + vbNewLine _
                            + "大量にメールを送付すると、メールサーバがエラーを返す可能性があります。" + vbNewLine _
                            + "時間をおいて再送してください。"
                        ErrorHandler.ProcessError(ex, msg, "送信メール情報 " + mailInfo.ToString)
                        GoTo exitSub
                    End If
                    ' Decrementing c makes the For loop's increment land on the same order again,
                    ' so it is retried.
                    c -= 1
                    Application.DoEvents()
                    ' The pauses add 1 s plus 10 s × i. The first failure waits 11 s, the second
                    ' 21 s and the third 31 s; the fourth waits 1 s and then aborts.
                    Threading.Thread.Sleep(10000 * i)
                    objSmtpMailSending = CreateSmtpMailSending()

                End Try
            Next
        Finally
            ' Disposes whichever sender is current when the loop ends or is left.
            objSmtpMailSending.Dispose()
        End Try
exitSub:
        Return SendList
    End Function

    ''' <summary>
    ''' Joins two recipients as "a, b". An empty second address yields only the first. Nothing also
    ''' counts as empty here, because VB's &lt;&gt; treats Nothing as "".
    ''' </summary>
    Private Shared Function CreateSendMailInfo(ByVal subject As String, ByVal body As String, ByVal toAddress1 As String, ByVal toAddress2 As String) As SendMailInfo
        Dim toAddress As String
        If toAddress2 <> "" Then
            toAddress = toAddress1 & ", " & toAddress2
        Else
            toAddress = toAddress1
        End If
        Return CreateSendMailInfo(subject, body, toAddress)

    End Function

    Private Shared Function CreateSendMailInfo(ByVal subject As String, ByVal body As String, ByVal toAddress As String) As SendMailInfo
        ' The sender address is always the environment MailAddress, whatever recipients are
        ' passed.
        Return New SendMailInfo(dbEnvironment.Environment.MailAddress, toAddress, String.Empty, subject, body)
    End Function

    ''' <summary>
    ''' Builds an SMTP sender from the environment server and Parameters.intB port and SSL settings.
    ''' With bolBeforePOP set, it runs PopLogon and passes no credentials. With bolA and bolB set,
    ''' it uses the environment account. With bolA set and bolB not set, it uses Parameters.strB and
    ''' the decrypted strC. With neither flag set, both credentials stay Nothing.
    ''' </summary>
    <CLSCompliant(False)>
    Public Shared Function CreateSmtpMailSending() As SmtpMailSending
        Dim smtpUser As String, smtpPasswd As String
        If Parameters.bolBeforePOP Then
            PopLogon()
        ElseIf Parameters.bolA Then
            If Parameters.bolB Then
                smtpUser = dbEnvironment.Environment.MailAccount
                smtpPasswd = dbEnvironment.Environment.MailPassWd
            Else
                smtpUser = Parameters.strB
                ' If decryption fails, DecryptString gives "", so the sender gets an empty
                ' password rather than an error.
                smtpPasswd = DecryptString(Parameters.strC)
            End If
        End If
        Return New SmtpMailSending(dbEnvironment.Environment.SMTPServer, Parameters.intB, smtpUser, smtpPasswd, Parameters.SmtpUseSsl)
    End Function

    ''' <summary>
    ''' Reports whether any character takes more than one byte in Shift_JIS by comparing the byte
    ''' count with the character count. "ab" gives 2 bytes for 2 chars, so False. "aあ" gives 3 bytes
    ''' for 2 chars, so True. Nothing and "" both give False. Half-width katakana encode as one
    ''' byte, so they count as not full-width.
    ''' </summary>
    Public Shared Function IsZenkaku(ByVal Value As String) As Boolean
        If Value Is Nothing Then Return False

        Dim Result As Integer = System.Text.Encoding.GetEncoding("Shift_JIS") _
                                        .GetByteCount(Value)
        If Len(Value) = Result Then Return False Else Return True
    End Function

    ''' <summary>
    ''' 全角スペース、半角スペース、タブを削除するメソッド
    ''' </summary>
    ''' <param name="Text">変換する文字列</param>
    Public Shared Function RemoveSpace(ByVal Text As String) As String
        '値がnullか空白の場合は、早期リターンする
        If Text Is Nothing Or String.IsNullOrEmpty(Text) Then Return Text
        ' The final Trim also strips other whitespace such as CR and LF at both ends. Line breaks
        ' inside the text are kept.
        Return Text.Replace(" ", "").Replace("　", "").Replace(vbTab, "").Trim()
    End Function

    ''' <summary>
    ''' Fills order placeholders in a mail template and returns the result. OrderGoodsList must hold
    ''' at least one item, because several values come from Item(0). If the first item's COD fee,
    ''' collectible amount or paid amount is not positive, each line that carries that placeholder
    ''' is removed entirely.
    ''' </summary>
    Public Shared Function ReplaceTag(ByVal OriginalText As String, ByVal Order As ReportOrder) As String
        OriginalText = OriginalText.Replace("[[購入日時]]", Order.OrderReceptDate.ToLongDateString + Order.OrderReceptDate.ToString("HH:mm:ss:JST"))
        OriginalText = OriginalText.Replace("[[購入日]]", Order.OrderReceptDate.ToLongDateString)
        OriginalText = OriginalText.Replace("[[発送先氏名]]", Order.ReceiverName)
        OriginalText = OriginalText.Replace("[[発送先住所]]", (Order.Post + vbNewLine + Order.getAddress))
        OriginalText = OriginalText.Replace("[[発送先電話]]", Order.ship_phone_number)
        OriginalText = OriginalText.Replace("[[購入者氏名]]", Order.CustomerName)
        OriginalText = OriginalText.Replace("[[注文番号]]", Order.OrderID)
        OriginalText = OriginalText.Replace("[[納品書署名]]", dbEnvironment.Environment.OSSheetSigneture)
        OriginalText = OriginalText.Replace("[[購入金額]]", (Order.getToll + Order.getCODToll + Order.getPromToll).ToString + "　円A1AB1B")
        If Order.isCOD Then
            ' Replace acts on the whole text, so every A1A in the template is affected, not only
            ' the one just inserted.
            OriginalText = OriginalText.Replace("A1A", "(代引き手数料　" + Order.getCODToll.ToString + "　円)")
        Else
            OriginalText = OriginalText.Replace("A1A", "")
        End If
        If Order.isProm Then
            OriginalText = OriginalText.Replace("B1B", "(プロモーション値引き額　" + Order.getPromToll.ToString + "　円)")
        Else
            OriginalText = OriginalText.Replace("B1B", "")
        End If
        OriginalText = OriginalText.Replace("[[代表商品名]]", getGoodsTitle(Order))
        OriginalText = OriginalText.Replace("[[本日日付]]", Now.ToLongDateString)
        ' Detects an unset schedule by comparing with DateTime's default value as formatted in the
        ' current culture. The literal matches only a culture that prints that value exactly this
        ' way.
        If Order.OrderGoodsList.Item(0).ScheduleStartDate.ToString <> "0001/01/01 0:00:00" Then
            OriginalText = OriginalText.Replace("<<お届け日時指定　時間帯>>", (Order.OrderGoodsList.Item(0).ScheduleStartDate.ToString + "～" + Order.OrderGoodsList.Item(0).ScheduleEndDate.ToString))
        End If
        ' A positive first-item COD fee replaces the placeholder. Otherwise the text is split on
        ' LF and rejoined with LF without the lines that contain the placeholder. Example:
        ' "A\n<<代引き手数料>>\nB" becomes "A\nB".
        If Order.OrderGoodsList.Item(0).CODShippingPrice > 0 Then
            OriginalText = OriginalText.Replace("<<代引き手数料>>", Order.OrderGoodsList.Item(0).CODShippingPrice.ToString + "円")
        Else
            Dim NewcollapsedText As String = ""
            Dim TextList As String() = OriginalText.Split(ControlChars.Lf)
            Dim i As Integer = 0
            For Each address1 In TextList
                If Not address1.Contains("<<代引き手数料>>") Then
                    If i < TextList.Length Then
                        If NewcollapsedText <> "" Then
                            NewcollapsedText += vbLf & address1
                        Else
                            NewcollapsedText += address1
                        End If
                    Else
                        NewcollapsedText += address1
                    End If
                End If
                i += 1
            Next
            OriginalText = NewcollapsedText
        End If
        ' Same line-removal rule as above, for the COD collectible amount.
        If Order.OrderGoodsList.Item(0).CODCollectibleAmount > 0 Then
            OriginalText = OriginalText.Replace("<<代引き回収金額>>", Order.OrderGoodsList.Item(0).CODCollectibleAmount.ToString + "円")
        Else
            Dim NewcollapsedText As String = ""
            Dim TextList As String() = OriginalText.Split(ControlChars.Lf)
            Dim i As Integer = 0
            For Each address1 In TextList
                If Not address1.Contains("<<代引き回収金額>>") Then
                    If i < TextList.Length Then
                        If NewcollapsedText <> "" Then
                            NewcollapsedText += vbLf & address1
                        Else
                            NewcollapsedText += address1
                        End If
                    Else
                        NewcollapsedText += address1
                    End If
                End If
                i += 1
            Next
            OriginalText = NewcollapsedText
        End If
        ' Same line-removal rule as above, for the amount already paid.
        If Order.OrderGoodsList.Item(0).AlreadyPaid > 0 Then
            OriginalText = OriginalText.Replace("<<支払済み金額>>", Order.OrderGoodsList.Item(0).AlreadyPaid.ToString + "円")
        Else
            Dim NewcollapsedText As String = ""
            Dim TextList As String() = OriginalText.Split(ControlChars.Lf)
            Dim i As Integer = 0
            For Each address1 In TextList
                If Not address1.Contains("<<支払済み金額>>") Then
                    If i < TextList.Length Then
                        If NewcollapsedText <> "" Then
                            NewcollapsedText += vbLf & address1
                        Else
                            NewcollapsedText += address1
                        End If
                    Else
                        NewcollapsedText += address1
                    End If
                End If
                i += 1
            Next
            OriginalText = NewcollapsedText
        End If
        Return OriginalText
    End Function

    ''' <summary>
    ''' Expands a template's goods section once per ordered item. Lines that hold goods tags form a
    ''' block that is repeated for each item. Promotion and schedule lines are pulled out and
    ''' appended per item only when they apply. All other lines stay as body. The joined item blocks
    ''' then replace [[商品情報]] at the spot where the first goods line stood.
    ''' </summary>
    Public Shared Function setGoods(ByVal Order As ReportOrder, ByVal OriginalText As String) As String
        If OriginalText Is Nothing OrElse OriginalText = "" Then
            Return ""
        End If
        Dim goodslines As String
        Dim bodylines As String
        Dim promslines As String = ""
        Dim shippromslines As String = ""
        Dim schedules As String = ""
        Dim itemstr As String
        Dim FlagPrimoItem As Boolean
        ' Splitting on CR alone keeps the LF at the start of each following piece. Concatenating
        ' the pieces therefore yields LF-only line breaks.
        For Each itemstr In OriginalText.Split(ControlChars.Cr)
            If itemstr.Contains("[[商品名]]") Or itemstr.Contains("[[出品ID]]") Or itemstr.Contains("[[SKU]]") _
            Or itemstr.Contains("[[ISBN]]") Or itemstr.Contains("[[数量]]") Or itemstr.Contains("[[商品代金]]") _
            Or itemstr.Contains("[[コメント]]") Or itemstr.Contains("[[コンディション]]") Or itemstr.Contains("[[配送料]]") Or itemstr.Contains("[[単価]]") Then
                ' goodslines and bodylines start as Nothing, which VB's += treats as "". The
                ' [[商品情報]] marker goes into the body only once, at the first goods line.
                goodslines += itemstr
                If FlagPrimoItem = False Then
                    bodylines += "[[商品情報]]"
                    FlagPrimoItem = True
                End If
            ElseIf itemstr.Contains("[[ASINバーコード]]") Then
                If FlagPrimoItem Then
                    goodslines += itemstr.Replace("[[ASINバーコード]]", "■■ASINバーコード■■")
                Else
                    bodylines += itemstr.Replace("[[ASINバーコード]]", "■■ASINバーコード■■")
                End If
            Else
                ' Promotion and schedule template lines are taken out of the body. If several
                ' lines match the same pattern, only the last is kept.
                Select Case True
                    Case itemstr Like "*<<プロモーション　商品代金値引き>>*"
                        promslines = itemstr
                    Case itemstr Like "*<<プロモーション　配送料値引き>>*"
                        shippromslines = itemstr
                    Case itemstr Like "*<<お届け日時指定　時間帯>>*"
                        schedules = itemstr
                    Case Else
                        bodylines += itemstr
                End Select
            End If
        Next
        For i As Integer = 0 To Order.OrderGoodsList.Count - 1
            Dim OrderLine As String
            OrderLine = New String(goodslines)
            Dim orderGoods As OrderReportGoods = Order.OrderGoodsList.Item(i)
            ' The SKU lookup result is used without a Nothing check. The comment is read only when
            ' the found goods has a ProductId.
            Dim goodsItem As Goods = dbGoods.getGoodsBySKU(orderGoods.SKU, False)
            Dim comment As String
            If Not goodsItem.ProductId Is Nothing Then
                comment = goodsItem.Comment
            End If
            Dim condition As String
            ' Codes 1 to 8, 10 and 11 have labels. Any other code, 9 included, leaves the
            ' condition empty.
            Select Case goodsItem.Condition
                Case 1
                    condition = "ユーズド　ほぼ新品"
                Case 2
                    condition = "ユーズド　非常に良い"
                Case 3
                    condition = "ユーズド　良い"
                Case 4
                    condition = "ユーズド　可"
                Case 5
                    condition = "コレクター　ほぼ新品"
                Case 6
                    condition = "コレクター　非常に良い"
                Case 7
                    condition = "コレクター　良い"
                Case 8
                    condition = "コレクター　可"
                Case 10
                    condition = "再生品"
                Case 11
                    condition = "新品"
                Case Else
                    condition = ""
            End Select
            OrderLine = OrderLine.Replace("[[商品名]]", orderGoods.GoodsName)
            OrderLine = OrderLine.Replace("[[出品ID]]", orderGoods.SyuppinID)
            OrderLine = OrderLine.Replace("[[SKU]]", orderGoods.SKU)
            OrderLine = OrderLine.Replace("[[ISBN]]", orderGoods.ASIN)
            OrderLine = OrderLine.Replace("[[数量]]", CStr(orderGoods.Count))
            OrderLine = OrderLine.Replace("[[商品代金]]", orderGoods.Price.ToString + "　円")
            OrderLine = OrderLine.Replace("[[コメント]]", comment)
            OrderLine = OrderLine.Replace("[[コンディション]]", condition)
            OrderLine = OrderLine.Replace("[[配送料]]", CStr(orderGoods.ShippingPrice) + "　円")
            OrderLine = OrderLine.Replace("[[単価]]", ((CType(orderGoods.Price, Double) / CType(orderGoods.Count, Double)).ToString + "　円"))

            If Not orderGoods.PrmData Is Nothing AndAlso orderGoods.PrmData <> "" Then
                ' PrmData holds entries separated by 区. Within each entry, "Principal" and
                ' "Shipping" become commas, so "XPrincipal-100Shipping-50" turns into fields X,
                ' -100 and -50. A line is added only for a numeric, negative amount, and shows the
                ' amount and the name in field 0.
                For Each strPromData As String In orderGoods.PrmData.Split("区"c)
                    If strPromData <> "" Then
                        strPromData = strPromData.Replace("Principal", ",").Replace("Shipping", ",")
                        ' The Split index is evaluated only after promslines is found non-empty.
                        ' An entry with too few fields throws only when that template line exists.
                        If Not promslines Is Nothing AndAlso promslines <> "" AndAlso IsNumeric(strPromData.Split(","c)(1)) AndAlso (CType(strPromData.Split(","c)(1), Integer) < 0) Then
                            OrderLine += promslines.Replace("<<プロモーション　商品代金値引き>>", strPromData.Split(","c)(1)) _
                                + "　円(" + strPromData.Split(","c)(0) + ")"
                        End If
                        If Not shippromslines Is Nothing AndAlso shippromslines <> "" AndAlso IsNumeric(strPromData.Split(","c)(2)) AndAlso (CType(strPromData.Split(","c)(2), Integer) < 0) Then
                            OrderLine += shippromslines.Replace("<<プロモーション　配送料値引き>>", strPromData.Split(","c)(2)) _
                                + "　円(" + strPromData.Split(","c)(0) + ")"
                        End If
                    End If
                Next
            End If


            ' Uses the same culture-dependent default-date check as ReplaceTag. If there was no
            ' schedule line, schedules is "" and nothing visible is added.
            If orderGoods.ScheduleStartDate.ToString <> "0001/01/01 0:00:00" Then
                OrderLine += schedules.Replace("<<お届け日時指定　時間帯>>", (orderGoods.ScheduleStartDate.ToString + "～" + orderGoods.ScheduleEndDate.ToString))
            End If
            ' The function name serves as the accumulator. Items are joined with CRLF and no break
            ' follows the last one.
            setGoods += OrderLine
            If i < Order.OrderGoodsList.Count - 1 Then
                setGoods += vbCrLf
            End If
        Next
        ' If the template had no goods tags, the body has no marker and the per-item text is
        ' discarded.
        bodylines = bodylines.Replace("[[商品情報]]", setGoods)
        Return bodylines
    End Function

    ''' <summary>
    ''' Returns the first item's name, followed by " 他N点" when there are more items. Three items
    ''' give "Name 他2点". An empty list throws on Item(0).
    ''' </summary>
    Public Shared Function getGoodsTitle(ByVal Order As ReportOrder) As String
        If Order.OrderGoodsList.Count = 1 Then
            Return Order.OrderGoodsList.Item(0).GoodsName
        Else
            Return Order.OrderGoodsList.Item(0).GoodsName + " 他" + (Order.OrderGoodsList.Count - 1).ToString + "点"
        End If
    End Function

    ''' <summary>
    ''' Derives an 8-digit string from the system drive's volume serial number read through WMI. The
    ''' hex serial is turned into a decimal string. Longer results keep their last 8 digits; shorter
    ''' ones are right-padded with zeros, so hex 1A2B gives 6699 and then "66990000". If no
    ''' VolumeSerialNumber property is found, the result is Nothing.
    ''' </summary>
    Public Shared Function getPassword() As String
        Dim result As String

        ' Only the drive letter is kept, and ":" is added back in the WMI key.
        Dim systemDeviceName As String = System.Environment.ExpandEnvironmentVariables("%SystemDrive%").Substring(0, 1)

        Dim props As PropertyDataCollection.PropertyDataEnumerator = New ManagementObject("Win32_LogicalDisk.DeviceID=""" + systemDeviceName + ":""").Properties.GetEnumerator

        Do While props.MoveNext()

            Dim pd As PropertyData = props.Current

            If pd.Name = "VolumeSerialNumber" Then

                Dim encHex As String = pd.Value.ToString()
                ' The "&H" prefix makes Val read the serial as hexadecimal. CStr then gives its
                ' decimal digits.
                Dim decStr As String = CStr(Val("&H" + encHex))

                If decStr.Length >= 8 Then
                    result = decStr.Substring(decStr.Length - 8, 8)
                Else
                    Dim append As New StringBuilder

                    For i As Integer = 1 To 8 - decStr.Length
                        append.Append("0")
                    Next

                    result = decStr + append.ToString()
                End If
            End If
        Loop

        Return result
    End Function

    ''' <summary>
    ''' Runs a query on the fixed SQL Server database and returns the rows in a DataSet under the
    ''' given table name. Query failures are logged and return Nothing. Open is outside the Try, so
    ''' a connection failure propagates to the caller.
    ''' </summary>
    Public Shared Function ReadDBRam(ByVal SQL As String, ByVal Table As String) As DataSet

        Dim connection As New SqlClient.SqlConnection("Data Source=db-server.example;Initial Catalog=symerenweb00001;Persist Security Info=True;User ID=<db-user-1>;Password=<db-password-1>")
        connection.Open()
        Try
            Dim command As New SqlClient.SqlCommand(SQL, connection)
            Dim dataAdapter As New SqlClient.SqlDataAdapter()
            dataAdapter.SelectCommand = command
            Dim dataSet As New DataSet
            ' Fill opens no new connection here because the connection is already open, and the
            ' Finally closes it.
            dataAdapter.Fill(dataSet, Table)
            Return dataSet
        Catch ex As Exception
            ErrorLog(ex.ToString, False)
            Return Nothing
        Finally
            If Not connection Is Nothing Then
                connection.Close()
            End If
        End Try
    End Function

    ''' <summary>
    ''' Executes a non-query statement on the fixed database and returns the affected row count, or
    ''' -1 after logging a failure. As in ReadDBRam, a failure in Open is not caught.
    ''' </summary>
    Public Shared Shadows Function WriteDBRam(ByVal SQL As String) As Integer
        Dim connection As New SqlClient.SqlConnection("Data Source=db-server.example;Initial Catalog=symerenweb00001;Persist Security Info=True;User ID=<db-user-1>;Password=<db-password-1>")
        Dim command As SqlClient.SqlCommand = connection.CreateCommand()
        connection.Open()
        Try
            command.CommandText = SQL
            Return command.ExecuteNonQuery()
        Catch ex As Exception
            ErrorLog(ex.ToString, False)
            Return -1
        Finally
            If Not connection Is Nothing Then
                connection.Close()
            End If
        End Try
    End Function

    ''' <summary>
    ''' number picks one of databases 2 to 5. Any other value, 1 included, uses the same database as
    ''' WriteDBRam. It returns rows affected, or -1 on a logged failure.
    ''' </summary>
    Public Shared Shadows Function WriteDBRam25(ByVal SQL As String, number As Integer) As Integer
        Dim connectStr As String
        Select Case number
            Case 2
                connectStr = "Data Source=db-server.example;Initial Catalog=symerenweb00002;Persist Security Info=True;User ID=<db-user-2>;Password=<db-password-2>"
            Case 3
                connectStr = "Data Source=db-server.example;Initial Catalog=symerenweb00003;Persist Security Info=True;User ID=<db-user-3>;Password=<db-password-3>"
            Case 4
                connectStr = "Data Source=db-server.example;Initial Catalog=symerenweb00004;Persist Security Info=True;User ID=<db-user-4>;Password=<db-password-4>"
            Case 5
                connectStr = "Data Source=db-server.example;Initial Catalog=symerenweb00005;Persist Security Info=True;User ID=<db-user-5>;Password=<db-password-5>"
            Case Else
                connectStr = "Data Source=db-server.example;Initial Catalog=symerenweb00001;Persist Security Info=True;User ID=<db-user-1>;Password=<db-password-1>"
        End Select

        Dim connection As New SqlClient.SqlConnection(connectStr)

        Dim command As SqlClient.SqlCommand = connection.CreateCommand()
        connection.Open()
        Try
            command.CommandText = SQL
            Return command.ExecuteNonQuery()
        Catch ex As Exception
            ErrorLog(ex.ToString, False)
            Return -1
        Finally
            If Not connection Is Nothing Then
                connection.Close()
            End If
        End Try
    End Function

    ''' <summary>
    ''' Writes to the shared OleDb connection under objLock, so only one thread uses myConnection
    ''' and myCmd at a time. It retries until success, sorting errors by their localized message
    ''' text. Path and not-found errors show a message box and return without writing, and the
    ''' caller gets no signal. Query-expression and duplicate-key errors are rethrown. Other errors
    ''' pause and retry.
    ''' </summary>
    Public Shared Shadows Sub WriteDB(ByVal SQL As String)
        Dim Counter As Integer
        SyncLock objLock
            Do
                Try
                    ' The connection is opened per attempt and closed before returning. A Return
                    ' inside SyncLock still releases the lock.
                    myConnection.Open()
                    myCmd.CommandText = SQL
                    myCmd.Connection = myConnection
                    ' The scalar result is discarded; the statement is run only for its effect.
                    myCmd.ExecuteScalar()
                    myConnection.Close()
                    Return

                Catch ex As Exception
                    ' Closing before the message is sorted keeps a thrown exception from leaving
                    ' the shared connection open.
                    myConnection.Close()
                    If ex.Message Like "*パス名に間違いがないこと*" Or ex.Message Like "*が見つかりませんでした*" Then
                        MsgBox("SymerenDatabase.mdbのあるＰＣとのネットワーク接続を確認してください。" & vbCrLf & ex.Message, MsgBoxStyle.Exclamation, "確認メッセージ")
                        Return
                    ElseIf ex.Message Like "*クエリ式*" Then
                        Throw New ApplicationException("データベース登録エラー！ " & vbCrLf & ex.Message)
                    ElseIf ex.Message Like "*インデックス、主キー、またはリレーションシップで値が重複している*" Then
                        Throw New ApplicationException("データベース重複登録エラー！ " & vbCrLf & ex.Message)
                    Else
                        ' The constant MaxFree100 sets both the pause in milliseconds and the
                        ' retry limit.
                        Threading.Thread.Sleep(MaxFree100)
                        myConnection.Close()     'エラーのために常にオープンなる状況を防ぐ
                        Application.DoEvents()  'DoEvents 省くとDead Lockになる
                        Counter += 1
                        ' Counter > MaxFree100 allows MaxFree100 + 1 failed attempts, each
                        ' followed by a pause, before the error is thrown.
                        If Counter > MaxFree100 Then
                            Throw New ApplicationException("データベース書き込みでエラーが発生しました。" & vbCrLf & ex.Message)
                        End If
                    End If
                End Try
            Loop
        End SyncLock
    End Sub

End Class
End Namespace
