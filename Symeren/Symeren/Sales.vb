' Loads the orders with an empty status from the OrderByReport table into shared lists, prints a
' delivery slip (納品書) for each one and sends order-confirmation mails, saving each order's flags
' through ReportOrder.update. Slips go through one of two printing paths. In the cell-report path,
' startAllPrint opens one report file, Print (with prPrintFormat and prCellFormat) adds a page
' block per order, and endAllPrint prints the file. In the PrintDocument path, pbPrintMethod_N
' loads shared printing fields that pd_PrintPage consumes page by page, with BarcodeDraw drawing
' Code 39 barcodes. init must run first, because BatchPrint and BatchSendConfirmMail fall back to
' listOrders.
Imports System.Drawing.Printing
Imports JalvoRia
Namespace Symeren
Public Class Sales
    ''' <summary>
    ''' Raised at the end of BatchPrint and BatchSendConfirmMail with a Japanese summary of how many
    ''' slips or mails were handled.
    ''' </summary>
    Public Shared Event Message As EventHandler

    ''' <summary>
    ''' Orders that are not suspended, in the order init produced. The SKU-sort branch of init
    ''' refills this list in place, while the other branch replaces the reference, so code holding
    ''' the old list object does not see the new contents.
    ''' </summary>
    Friend Shared listOrders As New List(Of ReportOrder)
    ''' <summary>
    ''' Orders whose isSuspended is true; init clears this list and refills it on every call.
    ''' </summary>
    Friend Shared listSuspended As New List(Of ReportOrder)


    ''' <summary>
    ''' Each row is inserted at index 0 of its list, so the newest-first query order ends up
    ''' reversed: rows read with dates 3, 2, 1 become 1, 2, 3, oldest first.
    ''' </summary>
    Public Shared Sub init()
        Dim DS As DataSet
        Dim Order As ReportOrder
        Dim strSQL As String

        ''注文情報を取得する
        strSQL = "Select * From OrderByReport Where Status = '' ORDER BY OrderByReport.OrderReceptDate DESC"
        DS = UtilSymeren.ReadDB(strSQL, "OrderByReport")
        ''Orderリストに変換する

        Dim tmpListOrders As New List(Of ReportOrder)

        ' If ReadDB returns Nothing, no rows are added, so listSuspended stays empty and
        ' listOrders ends up empty as well.
        listSuspended.Clear()
        If DS IsNot Nothing Then
            For Each DR As DataRow In DS.Tables(0).Rows
                Order = New ReportOrder(DR)
                If Order.isSuspended Then
                    listSuspended.Insert(0, Order)
                Else
                    tmpListOrders.Insert(0, Order)
                End If
            Next
        End If

        ' Orders with exactly one goods line come first, then all other orders. Each group is
        ' ordered by the default string comparer on the SKU of the order's first goods line, so
        ' OrderGoodsList must have at least one entry.
        If Parameters.isSKUSort Then
            ''中一個, 中複数
            Dim tmpList1 As New SortedList(Of String, ReportOrder)
            Dim tmpList2 As New SortedList(Of String, ReportOrder)
            Dim order1 As ReportOrder
            For Each order1 In tmpListOrders
                If order1.OrderGoodsList.Count = 1 Then
                    AddSortedList(tmpList1, order1.OrderGoodsList(0).SKU, order1)
                Else
                    AddSortedList(tmpList2, order1.OrderGoodsList(0).SKU, order1)
                End If
            Next

            listOrders.Clear()
            For Each order1 In tmpList1.Values
                listOrders.Add(order1)
            Next
            For Each order1 In tmpList2.Values
                listOrders.Add(order1)
            Next
        Else
            listOrders = tmpListOrders
        End If
    End Sub

    ''' <summary>
    ''' Adds Order under a key derived from SKU, changing the key until the SortedList accepts it.
    ''' The first clash raises the last character by one, so a clash on "AB1" retries "AB2", then
    ''' "AB3". When the raised character becomes "`", a counter suffix starts: the next keys are
    ''' "AB`", then "ABa1", then "ABb2". After more than 1000 counted attempts the loop stops, and
    ''' the order is not added.
    ''' </summary>
    Private Shared Sub AddSortedList(ByRef SList As SortedList(Of String, ReportOrder), ByVal SKU As String, ByVal Order As ReportOrder)
        Dim Count As Integer = 0
        Dim SKUChar As Char

        Do
            Try
                ''ここでエラーが発生した場合　SKUに最後の文字に1アップした文字列を設定し、
                ''SList.Keys にもう一回主キーがないか確認する
                SList.Add(SKU, Order)
                Exit Do
            Catch ex As ArgumentException
                ''SKUを１つあげる
                SKUChar = Convert.ToChar(Asc(SKU(Order.OrderGoodsList(0).SKU.Length - 1)) + 1)
                If Count = 0 Then
                    SKU = Order.OrderGoodsList(0).SKU.Substring(0, Order.OrderGoodsList(0).SKU.Length - 1) & SKUChar
                Else
                    SKU = Order.OrderGoodsList(0).SKU.Substring(0, Order.OrderGoodsList(0).SKU.Length - 1) & SKUChar & Count.ToString("D")
                End If

                If SKUChar = "`"c Or Count > 0 Then
                    Count += 1

                    ''永久ループにならないように1000を超えるとループを中断する
                    If Count > 1000 Then Exit Do
                End If
            End Try
        Loop
    End Sub

    ''' <summary>
    ''' Printing state for the PrintDocument path. pbPrintMethod_N sets these fields before printing
    ''' starts. printingPosition is the index of the next character of printingText, and it carries
    ''' over from one PrintPage call to the next.
    ''' </summary>
    Private Shared printingText As String = ""
    Private Shared printingAddress As String = ""
    Private Shared printingHassoName As String = ""
    Private Shared printingPosition As Integer
    Private Shared printingLabelCount As Integer
    ''' <summary>
    ''' pd_PrintPage replaces this font while drawing labels and leaves it at 10pt for the body
    ''' text; pbPrintMethod_N disposes it and creates a new one for each order.
    ''' </summary>
    Private Shared printFont As Drawing.Font

    ''' <summary>
    ''' One entry per goods line, each holding the ASIN wrapped in the Code 39 start/stop asterisks.
    ''' pd_PrintPage uses the entries in sequence, one for each barcode marker it meets.
    ''' </summary>
    Private Shared AsinBarcodeList() As String

    ''' <summary>
    ''' Writes one slip into the open cell report: intLabelCount address labels, then the body text
    ''' one line per row. Body lines longer than intPageSize characters are cut into rows of that
    ''' width.
    ''' </summary>
    Public Shared Sub Print(ByVal strAddress As String, ByVal strHassoName As String, ByVal strBody As String, ByVal isAuto As Boolean, ByVal intLabelCount As Integer, ByVal cReport As Object)
        Dim intPageSize As Integer
        Dim intAt_No As Integer
        Dim intLineCount As Integer
        Dim intRow As Integer
        Dim intBKRow As Integer
        Dim strTemp As String
        Dim strSheetName As String

        strSheetName = "納品書"

        ' Sets the maximum characters per body row. Any size other than A5 or B5 is treated as A4,
        ' which matches the fallback in prPrintFormat.
        Select Case Parameters.NohinshoSize
            Case "A5"
                intPageSize = 35
            Case "B5"
                intPageSize = 43
            Case Else '"A4"
                intPageSize = 52
        End Select

        ' Opens a page block on the sheet named 納品書; the Page.End call at the end of this method
        ' closes it.
        cReport.Page.Start(strSheetName, "1-9999")

        ''プリント設定メソッド
        prPrintFormat(cReport)

        ' The attribute number is read once and passed to Value2 for every label row that follows.
        intAt_No = cReport.Cell("**Atesaki").AttrNo

        intRow = 0
        intBKRow = 0
        ' Each label uses two rows: the address (10.5pt, height 52) and the name (11.5pt, height
        ' 23). With two labels, rows 0 to 3 hold the two address/name pairs, and the extra step
        ' after the last label leaves intBKRow at 4.
        If intLabelCount > 0 Then
            For intRow = 0 To intLabelCount - 1
                If intRow > 0 Then
                    intBKRow = intBKRow + 1
                End If
                cReport.Cell("**Atesaki", 0, intBKRow).Attr.FontName = "HG丸ｺﾞｼｯｸM-PRO"
                cReport.Cell("**Atesaki", 0, intBKRow).Attr.FontPoint = 10.5
                cReport.Cell("**Atesaki", 0, intBKRow).Attr.FontStyle = VBReport.FontStyle.Bold
                cReport.Cell("**Atesaki", 0, intBKRow).RowHeight = 52
                cReport.Cell("**Atesaki", 0, intBKRow).Value2("", intAt_No)
                cReport.Cell("**Atesaki", 0, intBKRow).Value = strAddress ''住所記入欄
                intBKRow = intBKRow + 1
                cReport.Cell("**Atesaki", 0, intBKRow).Attr.FontName = "HG丸ｺﾞｼｯｸM-PRO"
                cReport.Cell("**Atesaki", 0, intBKRow).Attr.FontPoint = 11.5
                cReport.Cell("**Atesaki", 0, intBKRow).Attr.FontStyle = VBReport.FontStyle.Bold
                cReport.Cell("**Atesaki", 0, intBKRow).RowHeight = 23

                cReport.Cell("**Atesaki", 0, intBKRow).Value2("", intAt_No)
                cReport.Cell("**Atesaki", 0, intBKRow).Value = strHassoName ''送り先記入欄（名前）
                If intLabelCount > 1 And intRow = intLabelCount - 1 Then
                    intBKRow = intBKRow + 1 ''ラベル複数印刷の時に最後のラベルの後で一行開ける
                End If
            Next
        Else
            ' With no labels, the address cell's row height is set to 0.
            cReport.Cell("**Atesaki").RowHeight = 0
        End If

        ''本文部分の印刷処理
        intAt_No = cReport.Cell("**Body").AttrNo

        intLineCount = 0
        strTemp = ""
        ' The body is split on LF only, and the same split is repeated for each line index.
        For intLineCount = 0 To strBody.Split(Chr(10)).Length - 1
            ''基本プロパティ設定メソッド
            prCellFormat(cReport, intBKRow, intAt_No)
            strTemp = strBody.Split(Chr(10))(intLineCount)

            If strTemp.Contains("  ") Then
                strTemp = strTemp.Replace("  ", Chr(&H8140S))
            End If

            ' Lines that contain "--" or "- -" after narrowing are never cut, even when they are
            ' longer than intPageSize. This keeps such lines on a single row.
            If strTemp.Length > intPageSize And StrConv(strTemp, VbStrConv.Narrow).Contains("--") = False And StrConv(strTemp, VbStrConv.Narrow).Contains("- -") = False Then
                ' Each pass writes up to intPageSize characters starting at j, then moves j ahead
                ' by a full chunk. With length 80 and intPageSize 35, the chunks start at 1, 36
                ' and 71 and hold 35, 35 and 10 characters.
                For j = 1 To strTemp.Length
                    ''基本プロパティ設定メソッド
                    prCellFormat(cReport, intBKRow, intAt_No)
                    cReport.Cell("**Body", 0, intBKRow).Value = Mid(strTemp, j, intPageSize)
                    j = j + intPageSize - 1
                    intBKRow = intBKRow + 1
                Next
            Else
                ''基本プロパティ設定メソッド
                prCellFormat(cReport, intBKRow, intAt_No)
                cReport.Cell("**Body", 0, intBKRow).Value = strTemp
            End If
            intBKRow = intBKRow + 1
        Next

        cReport.Page.End() ''Pageブロックの終了
    End Sub

    Public Shared Sub prCellFormat(ByVal cReport As Object, ByVal intRow As Integer, ByVal At_No As Integer)
        ''納品書本文設定
        cReport.Cell("**Body", 0, intRow).Attr.FontName = "HG丸ｺﾞｼｯｸM-PRO"
        cReport.Cell("**Body", 0, intRow).Attr.FontPoint = 10
        cReport.Cell("**Body", 0, intRow).RowHeight = 12
        cReport.Cell("**Body", 0, intRow).Value2("", At_No)
    End Sub
    ''' <summary>
    ''' With no argument, prints every order in listOrders that has no slip printed yet. A list
    ''' passed in is printed as given. Each order's flags are saved right after that order is
    ''' printed.
    ''' </summary>
    Public Shared Sub BatchPrint(Optional ByVal Sheets As ArrayList = Nothing)
        Dim intOffset As Integer = 1
        Dim printOrders As ArrayList
        Dim cReport As VBReport.CellReport
        Dim strMethodString As String = String.Empty

        If Sheets Is Nothing Then
            printOrders = New ArrayList
            For Each Order As ReportOrder In listOrders
                If Order.isDeliverySheetPrint = False Then printOrders.Add(Order)
            Next
        Else
            printOrders = Sheets
        End If

        ' An empty selection returns early, so neither a report nor a Message event is created.
        If printOrders.Count = 0 Then Exit Sub

        cReport = New VBReport.CellReport

        ''一括印刷
        If Parameters.NohinshoType <> "新方式" Then
            strMethodString = "従来式"

            ''一括印刷-開始
            startAllPrint(cReport)

            Dim order1 As ReportOrder
            For Each order1 In printOrders
                Dim strAddress As String = ""
                Dim strHassoName As String = ""
                Dim strBody As String = ""

                ''納品書データの作成
                getNohinsho(order1, strAddress, strHassoName, strBody)

                ''納品書印刷開始
                printingLabelCount = getLabelCount(order1)
                Print(strAddress, strHassoName, strBody, True, getLabelCount(order1), cReport)

                order1.isDeliverySheetPrint = True
                ''クリックポストの場合、納品書と同時に宛名シールを印刷する
                If DataBase.dbEnvironment.Environment.OSMargePrint Then
                    order1.isShippingLavelPrint = True
                End If

                ReportOrder.update(order1.OrderID, order1.isDeliverySheetPrint, order1.isShippingLavelPrint, order1.isOrderMailSend, order1.isShippingMailSend, order1.ShippingMail, order1.ShippingMailTitle)
            Next

            ''一括印刷-終了
            endAllPrint(cReport)
        Else
            strMethodString = "新方式"
            ' The new path prints each order as its own PrintDocument job. intOffset is 1, so
            ' pbPrintMethod_N prints directly instead of showing a preview.
            For Each order1 As ReportOrder In printOrders
                Dim strAddress As String = ""
                Dim strHassoName As String = ""
                Dim strBody As String = ""

                ''納品書データの作成処理
                getNohinsho(order1, strAddress, strHassoName, strBody)

                ''納品書印刷開始
                printingLabelCount = getLabelCount(order1)
                pbPrintMethod_N(strBody, strAddress, strHassoName, order1, intOffset)

                order1.isDeliverySheetPrint = True

                ''クリックポストの場合、納品書と同時に宛名シールを印刷する
                If DataBase.dbEnvironment.Environment.OSMargePrint Then
                    order1.isShippingLavelPrint = True
                End If

                ReportOrder.update(order1.OrderID, order1.isDeliverySheetPrint, order1.isShippingLavelPrint, order1.isOrderMailSend, order1.isShippingMailSend, order1.ShippingMail, order1.ShippingMailTitle)
            Next
        End If

        ' The count reported is the number of orders selected for printing.
        RaiseEvent Message("納品書を" & printOrders.Count & "枚印刷しました。（" & strMethodString & "）")
        MainFrm.OperationLog("S:納品書を" & printOrders.Count & "枚印刷しました。" & strMethodString & "：" & Parameters.NohinshoSize & " 余白(上)" & Parameters.NohinshoMarginTop & " 余白(左)" & Parameters.NohinshoMarginLeft)

    End Sub

    ''' <summary>
    ''' Builds the slip's three texts through the ByRef arguments. A JP order gives "〒" + postcode,
    ''' a line break and the address lines. Other countries add a prefix, so Country "US" with Post
    ''' "12345" starts "US 〒12345". A second address line is added only when it is not empty.
    ''' </summary>
    Public Shared Sub getNohinsho(ByVal Order As ReportOrder, ByRef strAddress As String, ByRef strHassoName As String, ByRef strBody As String)
        ''住所の作成
        Dim strAddress1 As String
        Dim strAddress2 As String
        Dim strNohinsho As String
        Dim strGoods As String

        Order.getAddress12(strAddress1, strAddress2)
        If Order.Country = "JP" Then
            strAddress = "〒" & Order.Post & vbCrLf & strAddress1 & IIf(strAddress2 = "", "", vbCrLf & strAddress2)
        Else
            strAddress = Order.Country & " 〒" & Order.Post & vbCrLf & strAddress1 & IIf(strAddress2 = "", "", vbCrLf & strAddress2)
        End If

        If Parameters.isLabelPhonePrint AndAlso Order.ship_phone_number <> "" Then
            strAddress = strAddress & vbCrLf & "TEL " & Order.ship_phone_number
        End If

        ''宛名の作成処理
        strHassoName = Order.ReceiverName & " 様"
        If Order.isCOD Then
            ' A cash-on-delivery order gets an ideographic space and 【代引き】 after the name.
            strHassoName = strHassoName & ChrW(&H3000) & "【代引き】"
        End If
        strNohinsho = Parameters.Nohinsho
        strGoods = UtilSymeren.setGoods(Order, strNohinsho)

        ''納品書の作成処理
        strBody = DataBase.dbEnvironment.Environment.OSGreeting & vbCrLf
        strBody = strBody & strGoods & vbCrLf

        ''納品書了承事項が使われていた場合
        If Parameters.isRyosyusyo Then
            strBody = strBody & Parameters.Ryosyusyo
        End If
        strBody = UtilSymeren.ReplaceTag(strBody, Order)
        strBody = UtilSymeren.setGoods(Order, strBody)

    End Sub

    ''' <summary>
    ''' Returns 0 when merged label printing is off, which hides the label rows. Otherwise it
    ''' returns 1, or the number of goods lines when OSMultiOrder is set: an order with 3 goods
    ''' lines gives 3.
    ''' </summary>
    Public Shared Function getLabelCount(ByVal Order As ReportOrder) As Integer
        If DataBase.dbEnvironment.Environment.OSMargePrint Then
            If DataBase.dbEnvironment.Environment.OSMultiOrder Then
                Return Order.OrderGoodsList.Count
            Else
                Return 1
            End If
        Else
            Return 0
        End If
    End Function

    ''' <summary>
    ''' With no list, picks the orders in listOrders whose confirmation mail has not been sent and
    ''' that either have a printed slip or are covered by automatic processing with state 3. When
    ''' isMailBodySet is true, the bodies and subjects already set on the orders are used as they
    ''' are.
    ''' </summary>
    Public Shared Sub BatchSendConfirmMail(ByVal listMails As ArrayList, ByVal isAuto As Boolean, ByVal isMailBodySet As Boolean)
        Dim sendMails As New ArrayList
        Dim Mails As List(Of IMail)

        If listMails Is Nothing Then
            For Each Order As ReportOrder In listOrders
                If Order.isOrderMailSend = False And (Order.isDeliverySheetPrint Or (DataBase.dbEnvironment.Environment.OOrderProcAutoFlg And DataBase.dbEnvironment.Environment.OOrderProcState = 3)) Then sendMails.Add(Order)
            Next
        Else
            sendMails = listMails
        End If

        If sendMails.Count <> 0 Then
            Dim resultMails As ArrayList
            Mails = New List(Of IMail)

            For Each Order As ReportOrder In sendMails
                If Not isMailBodySet Then
                    ' Each minus sign character in the body is replaced with an ASCII hyphen.
                    Order.MailBody = getConfirmMailDetail(Order).Replace("−", "-")
                    Order.Subject = getMailTitle(Order, True)
                End If
                ' ReportOrder objects are sent as IMail, and the results are read back as
                ' ReportOrder.
                Mails.Add(Order)
            Next

            ''受注連絡メールの送信処理
            resultMails = UtilSymeren.MailBatchSend(Mails)

            ' Only the orders returned by MailBatchSend are flagged as mailed and saved, and the
            ' reported count comes from that result.
            For Each Order As ReportOrder In resultMails
                Order.isOrderMailSend = True
                ReportOrder.update(Order.OrderID, Order.isDeliverySheetPrint, Order.isShippingLavelPrint, Order.isOrderMailSend, Order.isShippingMailSend, Order.ShippingMail, Order.ShippingMailTitle)
            Next

            ' When the caller passed listMails, sendMails is that same ArrayList, so clearing it
            ' also empties the caller's list.
            sendMails.Clear()
            RaiseEvent Message("受注連絡メールを" & resultMails.Count & "通送りました。")
        End If
    End Sub

    ''' <summary>
    ''' Fills the goods tags first and then the other tags of the confirmation greeting. The
    ''' signature is appended after tag replacement, so any tags inside it are left as written.
    ''' </summary>
    Public Shared Function getConfirmMailDetail(ByVal Order As ReportOrder) As String
        Dim AcName As String
        Dim strMailBody As String
        AcName = Order.CustomerName

        strMailBody = DataBase.dbEnvironment.Environment.OrderConfirmNewGreeting
        ''御注文確認メールのタグに当てはめる処理
        strMailBody = UtilSymeren.setGoods(Order, strMailBody)
        strMailBody = UtilSymeren.ReplaceTag(strMailBody, Order)
        strMailBody = strMailBody & DataBase.dbEnvironment.Environment.MailSigneture

        Return strMailBody
    End Function

    Public Shared Function getMailTitle(ByVal Order As ReportOrder, ByVal isOrderMail As Boolean) As String
        Dim strSubject As String

        ' Empty titles are replaced with defaults stored back into Parameters, so the change lasts
        ' beyond this call.
        If Parameters.OrderMailTitle = "" Then
            Parameters.OrderMailTitle = "【マーケットプレイス】[[購入者氏名]]様ご注文ありがとうございます（[[商品名]]）"
        End If
        If Parameters.ShippingMailTitle = "" Then
            Parameters.ShippingMailTitle = "【マーケットプレイス】[[購入者氏名]]様本日発送いたしました。（[[商品名]]）"
        End If

        If isOrderMail Then
            strSubject = Parameters.OrderMailTitle
        Else
            strSubject = Parameters.ShippingMailTitle
        End If

        If Not strSubject Is Nothing Then
            ' [[商品名]] is rewritten to [[代表商品名]] before ReplaceTag, so the subject gets that tag's
            ' value.
            strSubject = strSubject.Replace("[[商品名]]", "[[代表商品名]]")
            strSubject = UtilSymeren.ReplaceTag(strSubject, Order)
        Else
            strSubject = ""
        End If
        Return strSubject
    End Function

    ''' <summary>
    ''' PrintPage handler that draws as many lines as fit on the page and sets HasMorePages. The
    ''' line breaks are normalized and the labels are drawn only on the first page, when
    ''' printingPosition is 0. X is the widest line allowed before a character moves to the next
    ''' line.
    ''' </summary>
    Private Shared Sub pd_PrintPage(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs)

        Dim intLeftMargin As Integer = Parameters.NohinshoMarginLeft
        Dim intTopMargin As Integer = Parameters.NohinshoMarginTop
        Dim X As Integer
        Dim Top As Integer
        Dim strBody As String = ""
        ' Static, so the barcode index carries over from one page to the next; it is reset at the
        ' start of each document.
        Static intBarcodeCount As Integer = 0

        X = e.MarginBounds.Right - intLeftMargin
        Top = e.MarginBounds.Bottom

        If printingPosition = 0 Then
            intBarcodeCount = 0
            printingText = printingText.Replace(vbCrLf, Chr(10))
            printingText = printingText.Replace(vbCr, Chr(10))

            printingAddress = printingAddress.Replace(vbCrLf, Chr(10))
            printingAddress = printingAddress.Replace(vbCr, Chr(10))
            Dim s() As String = printingAddress.Split(Chr(10))

            ''ラベル印刷
            If printingLabelCount > 0 Then
                ' Draws one label, or two when printingLabelCount is above 1, so a count of 3
                ' still gives two labels. Each label has the address lines at 14pt bold, a blank
                ' gap, the name at 20pt bold and a 10pt gap. printFont ends at 10pt for the body.
                For j As Integer = 0 To If(printingLabelCount > 1, 1, 0)
                    printFont.Dispose()
                    printFont = New Font("ＭＳ Ｐゴシック", 14, FontStyle.Bold)
                    For Each ln As String In s
                        e.Graphics.DrawString(ln, printFont, Brushes.Black, intLeftMargin, intTopMargin)
                        intTopMargin += printFont.GetHeight(e.Graphics) * 1.1
                    Next
                    intTopMargin += printFont.GetHeight(e.Graphics) * 1.1

                    printFont.Dispose()
                    printFont = New Font("ＭＳ Ｐゴシック", 20, FontStyle.Bold)
                    e.Graphics.DrawString(printingHassoName, printFont, Brushes.Black, intLeftMargin, intTopMargin)
                    intTopMargin += printFont.GetHeight(e.Graphics) * 1.1

                    printFont.Dispose()
                    printFont = New Font("ＭＳ Ｐゴシック", 10)
                    intTopMargin += printFont.GetHeight(e.Graphics) * 1.1

                Next
            End If
        End If

        ' The fit test uses the integer Height, while each line moves down by 1.1 times GetHeight.
        Do While Top > intTopMargin + printFont.Height

            If printingPosition >= printingText.Length Then Exit Do

            ''改行文字または特定のサイズを超える場合改行
            strBody = ""
            Do While True
                ' An LF ends the line and is consumed without being drawn.
                If printingPosition >= printingText.Length OrElse printingText(printingPosition) = vbLf Then
                    printingPosition = printingPosition + 1
                    Exit Do
                Else
                    strBody = strBody & CStr(printingText(printingPosition))
                    ' The character that makes the line too wide is dropped from strBody, and
                    ' printingPosition is not advanced, so that character begins the next line.
                    If e.Graphics.MeasureString(strBody, printFont).Width > X Then
                        strBody = strBody.Substring(0, strBody.Length - 1)
                        Exit Do
                    End If

                    printingPosition = printingPosition + 1
                End If
            Loop

            Dim intPosition As Integer

            ' Text before the marker is drawn, and a barcode is drawn right after it; anything
            ' after the marker on that line is not drawn. A marker with no barcode entry left gets
            ' only the text before it.
            If strBody.Contains("■■ASINバーコード■■") Then
                Dim strBefour As String = ""
                Dim intWidth As Integer
                intPosition = strBody.IndexOf("■■ASINバーコード■■")

                intPosition = intPosition - 1
                For i As Integer = 0 To intPosition
                    strBefour = strBefour & strBody(i)
                Next

                e.Graphics.DrawString(strBefour, printFont, Brushes.Black, intLeftMargin, intTopMargin)
                intWidth = e.Graphics.MeasureString(strBefour, printFont).Width

                If AsinBarcodeList.Length > intBarcodeCount Then
                    BarcodeDraw(e, intLeftMargin + intWidth, intTopMargin, AsinBarcodeList(intBarcodeCount))
                    intBarcodeCount += 1
                End If
            Else
                e.Graphics.DrawString(strBody, printFont, Brushes.Black, intLeftMargin, intTopMargin)
            End If
            ' After a barcode, BarcodeDraw has already changed intTopMargin through ByRef by 30
            ' minus this same step. The net move is therefore 30 units below the barcode's top.
            intTopMargin += printFont.GetHeight(e.Graphics) * 1.1

        Loop

        ''ページは終わったか？
        If printingPosition >= printingText.Length Then
            ''印刷終了
            e.HasMorePages = False
            printingPosition = 0
            ''印刷時にポジションをリセットしないとリトライできない
        Else
            ''まだデータあり
            e.HasMorePages = True
        End If

    End Sub

    ''' <summary>
    ''' Draws one Code 39 symbol. Each character's pattern from GetCode39Data is read as a string of
    ''' elements that alternate bar and space, starting with a bar. A "0" element is 1 unit wide and
    ''' any other element is BarHigh (3) units wide. One extra unit follows each character. The
    ''' pattern "010" plus that gap takes 6 units.
    ''' </summary>
    Private Shared Sub BarcodeDraw(ByRef e As System.Drawing.Printing.PrintPageEventArgs, ByVal BarcodeX As Integer, ByRef y As Integer, ByRef AsinBarcode As String)
        Dim Code39Data As String
        Dim Flg As Integer
        Dim BarcodeYAxis As Integer = 30
        Dim LineWidth As Integer = 1
        Dim BarHigh As Integer = 3
        Dim p As New Pen(Drawing.Color.Black, LineWidth)

        For i As Integer = 0 To AsinBarcode.Length - 1
            Flg = 1

            Code39Data = UtilSymeren.GetCode39Data(AsinBarcode.Substring(i, 1))

            For j As Integer = 0 To Code39Data.Length - 1
                If Code39Data.Substring(j, 1) = "0" Then
                    If Flg = 1 Then
                        e.Graphics.DrawLine(p, BarcodeX, y, BarcodeX, y + BarcodeYAxis)
                        BarcodeX = BarcodeX + LineWidth
                    Else
                        BarcodeX = BarcodeX + LineWidth
                    End If
                Else
                    For k As Integer = 1 To BarHigh
                        If Flg = 1 Then
                            e.Graphics.DrawLine(p, BarcodeX, y, BarcodeX, y + BarcodeYAxis)
                            BarcodeX = BarcodeX + LineWidth
                        Else
                            BarcodeX = BarcodeX + LineWidth
                        End If
                    Next
                End If
                Flg = Flg * -1
            Next
            BarcodeX = BarcodeX + LineWidth
        Next
        p.Dispose()
        ' y is set so that the caller's usual line step lands exactly 30 units below the barcode's
        ' top.
        y = y + BarcodeYAxis
        y = y - printFont.GetHeight(e.Graphics) * 1.1
    End Sub

    ''' <summary>
    ''' Starts the report in file mode, writing to SymerenReport.xls in SymerenFolder. Print calls
    ''' for each order follow, and endAllPrint closes the report.
    ''' </summary>
    Public Shared Sub startAllPrint(ByVal cReport As Object)

        cReport.FileName = UtilSymeren.SymerenFolder & "\SymerenReport.xls"

        ''一括印刷-開始
        cReport.Report.Start(VBReport.ReportMode.ReportFile)
        cReport.Report.File()
    End Sub

    Public Shared previewForm As frmPreview
    Public Shared PrintAllForm As frmPrintAll
    ''' <summary>
    ''' The form is reused while it is visible and created new otherwise. It receives the finished
    ''' document, prints it and is then closed, including when it was reused.
    ''' </summary>
    Public Shared Sub endAllPrint(ByVal cReport As Object)
        ''一括印刷 - 終了
        cReport.Report.End()

        ''新しい印刷プレビューを開く
        If PrintAllForm Is Nothing OrElse PrintAllForm.Visible = False Then PrintAllForm = New frmPrintAll

        PrintAllForm.Document = cReport.document
        PrintAllForm.ViewerControl1.PrintOut()

        PrintAllForm.Close()
    End Sub

    ''' <summary>
    ''' Loads the shared printing fields for one order, then runs a PrintDocument whose PrintPage
    ''' handler is pd_PrintPage. Setting printingPosition back to 0 makes the first page draw the
    ''' labels. h_mode 0 shows a preview; any other value prints directly.
    ''' </summary>
    Public Shared Sub pbPrintMethod_N(h_PrintBody As String, h_strAddress As String,
       h_strHassoName As String, h_Order As ReportOrder, h_mode As Integer)

        printingText = h_PrintBody

        printingAddress = h_strAddress
        printingHassoName = h_strHassoName

        printingPosition = 0
        If printFont IsNot Nothing Then printFont.Dispose()
        printFont = New Font("ＭＳ Ｐゴシック", 10)

        Dim PD As New PrintDocument
        AddHandler PD.PrintPage, AddressOf pd_PrintPage '印刷中の処理
        ' PrintDocument margins are in hundredths of an inch. The bottom margin reuses the top
        ' value, and the right margin is the left value plus 20.
        PD.DefaultPageSettings.Margins.Top = Parameters.NohinshoMarginTop
        PD.DefaultPageSettings.Margins.Bottom = Parameters.NohinshoMarginTop
        PD.DefaultPageSettings.Margins.Left = Parameters.NohinshoMarginLeft
        PD.DefaultPageSettings.Margins.Right = Parameters.NohinshoMarginLeft + 20
        Dim pk As PaperKind
        ' Unlike prPrintFormat, any size other than A4 or B5 maps to A5 here.
        If Parameters.NohinshoSize = "A4" Then
            pk = PaperKind.A4
        ElseIf Parameters.NohinshoSize = "B5" Then
            pk = PaperKind.B5
        Else
            pk = PaperKind.A5
        End If
        ' The last printer paper size whose Kind matches is used. If none matches, the default
        ' page size stays unchanged.
        For Each ps As PaperSize In PD.PrinterSettings.PaperSizes
            If ps.Kind = pk Then
                ' 用紙サイズの設定
                PD.DefaultPageSettings.PaperSize = ps
            End If
        Next

        ' With no goods lines this gives an empty array, so no barcodes are drawn.
        ReDim AsinBarcodeList(h_Order.OrderGoodsList.Count - 1)
        For i As Integer = 0 To h_Order.OrderGoodsList.Count - 1
            AsinBarcodeList(i) = "*" & h_Order.OrderGoodsList(i).ASIN & "*"
        Next

        If h_mode = 0 Then
            Dim dlg As PrintPreviewDialog = New PrintPreviewDialog
            dlg.Document = PD
            dlg.ShowDialog()
        Else ''　初期設定　or ダイレクト印刷
            PD.Print()
        End If
    End Sub

    ''' <summary>
    ''' Sets portrait paper at 100% scale for the cell report. The right, bottom and header margins
    ''' are fixed at 10 and the footer at 0.
    ''' </summary>
    Public Shared Sub prPrintFormat(ByVal cReport As Object)
        If Parameters.NohinshoSize = "A5" Then
            '用紙を A5 縦向きで設定 100→倍率
            cReport.Page.Attr.Size(VBReport.PageOrientation.Portrait, 100, Printing.PaperKind.A5)
        ElseIf Parameters.NohinshoSize = "B5" Then
            '用紙を B5縦向きで設定 100→倍率
            cReport.Page.Attr.Size(VBReport.PageOrientation.Portrait, 100, Printing.PaperKind.B5)
        Else
            '用紙を A4縦向きで設定 100→倍率
            cReport.Page.Attr.Size(VBReport.PageOrientation.Portrait, 100, Printing.PaperKind.A4)
        End If

        '印刷範囲は、最初の数字が左余白
        '次の数字は右マージン
        '次の数字は上マージン
        '次の数字は下マージン
        '次の数字はヘッダー
        '次の数字はフッダー
        cReport.Page.Attr.Margin(Parameters.NohinshoMarginLeft, 10, Parameters.NohinshoMarginTop, 10, 10, 0)
    End Sub

End Class
End Namespace
