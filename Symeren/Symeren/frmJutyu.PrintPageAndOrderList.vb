' Code-behind for the order window: it handles links, clipboard and selection helpers, prints
' delivery slips with barcodes, and searches, deletes, suspends and releases orders. It also
' exports the shipping list to Excel and fetches orders in the background. Printing runs through
' shared fields (printingText, printingPosition, printFont, AsinBarcodeList) that pd_PrintPage
' reads and advances page by page. Order changes write through ReportOrder or UpdateIsSuspended,
' then rebuild with Sales.init and SetHeaderInfo. Fetching must go StartGetOrderMWS, then
' BackgroundWorker1_DoWork, then RunWorkerCompleted; the GET_ORDER_REPORT_DATA_SHIPPING marker
' claimed at the start is released on every exit path.
Imports System.ComponentModel
Imports System.Drawing.Printing
Imports JalvoRia.VBReport

Namespace Symeren
Partial Public Class frmJutyu
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Resets the shipment-notice inputs to blank, sets the ship date to the current time and hides
    ''' the COD and Prom labels, so nothing from the previous order carries over.
    ''' </summary>
    Private Sub CleraSyukaTuti()

        lblTitle.Text = ""

        txtOrderId.Text = ""
        txtOrderItemId.Text = ""

        txtQuantity.Text = ""
        dtpShipDate.Value = Now
        txtCarrierCode.Text = ""
        txtTrackingNumber.Text = ""
        txtShipMethod.Text = ""
        txtCarrierName.Text = ""

        lblCOD.Visible = False
        lblProm.Visible = False

    End Sub


    Private Sub txtMailBody_LinkClicked(sender As Object, e As LinkClickedEventArgs) Handles _
        txtMailBody.LinkClicked, txtOrderConfirmMailBody.LinkClicked, txtShipmentBody.LinkClicked, txtOrderSheet.LinkClicked
        OpenLink(e.LinkText)
    End Sub
    Private Sub txtShipmentBody_LinkClicked(sender As Object, e As LinkClickedEventArgs) Handles _
        txtShipmentBody.LinkClicked
        OpenLink(e.LinkText)
    End Sub

    ''' <summary>
    ''' Only text that parses as an absolute URI with an http, https or mailto scheme is handed to
    ''' the system's default handler. Anything else, such as text with no scheme, is silently
    ''' ignored.
    ''' </summary>
    Private Shared Sub OpenLink(ByVal linkText As String)
        Dim linkUri As Uri = Nothing
        If Not Uri.TryCreate(linkText, UriKind.Absolute, linkUri) Then
            Return
        End If
        If linkUri.Scheme = Uri.UriSchemeHttp OrElse linkUri.Scheme = Uri.UriSchemeHttps OrElse
            linkUri.Scheme = Uri.UriSchemeMailto Then
            ' Process.Start with a URI string opens it with the shell's registered handler, such
            ' as the default browser or mail client.
            System.Diagnostics.Process.Start(linkUri.AbsoluteUri)
        End If
    End Sub

    Private Sub rdoDateSKU_CheckedChanged(sender As Object, e As EventArgs) Handles _
        rdoSKU.CheckedChanged, rdoDate.CheckedChanged
        'R4.6.3 SKU順グルーピング
        If rdoSKU.Checked = True Then
            ' The flag is read by the list-building code that tbcSelles_Click triggers, so it must
            ' be set before that call.
            Parameters.isSKUSort = True
        Else
            Parameters.isSKUSort = False
        End If
        'R4.9.5 詳細リストのソート機能
        Call Me.tbcSelles_Click(sender, e)

    End Sub
    'R2.2.0 手数料カット操作の改良　貼り付け
    Private Sub TextCopy_Click(sender As Object, e As EventArgs) Handles TextCopy.Click
        ' Only the text box holding the keyboard focus is copied from. If none of the four has
        ' focus, the clipboard is left unchanged.
        If txtShipmentBody.Focused Then
            Clipboard.SetDataObject(txtShipmentBody.SelectedText)
        ElseIf txtOrderConfirmMailBody.Focused Then
            Clipboard.SetDataObject(txtOrderConfirmMailBody.SelectedText)
        ElseIf txtMailBody.Focused Then
            Clipboard.SetDataObject(txtMailBody.SelectedText)
        ElseIf txtOrderSheet.Focused Then
            Clipboard.SetDataObject(txtOrderSheet.SelectedText)
        End If

    End Sub
    'R2.2.0 手数料カット操作の改良　貼り付け
    Private Sub TextPaste_Click(sender As Object, e As EventArgs) Handles TextPaste.Click
        ' The clipboard is read as plain text and replaces the selection of whichever of the four
        ' boxes has focus.
        Dim data As Object = Clipboard.GetDataObject.GetData(DataFormats.Text)
        If txtShipmentBody.Focused Then
            txtShipmentBody.SelectedText = data
        ElseIf txtOrderConfirmMailBody.Focused Then
            txtOrderConfirmMailBody.SelectedText = data
        ElseIf txtMailBody.Focused Then
            txtMailBody.SelectedText = data
        ElseIf txtOrderSheet.Focused Then
            txtOrderSheet.SelectedText = data
        End If

    End Sub

    ''' <summary>
    ''' Prints one page per call. On the first page (printingPosition = 0) it draws the address, the
    ''' sender name and a blank line. Then it lays out printingText line by line until the page
    ''' bottom, and keeps its place in printingPosition between calls. Setting e.HasMorePages makes
    ''' the print system call again for the next page.
    ''' </summary>
    Private Shared Sub pd_PrintPage(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs)

        Dim marginLeft = Parameters.NohinshoMarginLeft
        Dim marginTop = Parameters.NohinshoMarginTop

        Dim printWidth As Integer
        Dim printBottom As Integer

        ''ページに印字する幅と下端 
        printWidth = e.MarginBounds.Right - marginLeft
        printBottom = e.MarginBounds.Bottom

        ' Counts how many entries of AsinBarcodeList have been drawn. It is Static so it survives
        ' between page calls, and it is reset only at the start of a new print job.
        Static asinlabelCounr As Integer = 0

        '現在の印字位置が印字開始位置の時は、
        '印字開始位置の設定
        If printingPosition = 0 Then
            asinlabelCounr = 0
            '文字列内にある改行を統一しておく
            printingText = printingText.Replace(vbCrLf, vbLf)
            printingText = printingText.Replace(vbCr, vbLf)

            'R3.1.6 御送り先が複数行に対応
            printingAddress = printingAddress.Replace(vbCrLf, vbLf)
            printingAddress = printingAddress.Replace(vbCr, vbLf)
            ' Each address line is drawn on its own row, so a multi-line delivery address keeps
            ' its layout.
            Dim lineAddress = printingAddress.Split(vbLf)

            'タイトルの印字
            If printingLabelCount > 0 Then
                'R3.6.1 御送り先名が印刷されない際があるので対策

                Dim forCount As Integer
                ' With more than one label the header block is drawn twice (i1 = 0 and 1); with
                ' one label it is drawn once.
                If printingLabelCount > 1 Then
                    forCount = 1
                Else
                    forCount = 0
                End If

                For i1 As Integer = 0 To forCount
                    '住所入力
                    printFont.Dispose()
                    ' The previous font is disposed before each reassignment, because printFont is
                    ' a shared field and is replaced three times per header.
                    printFont = New Font("ＭＳ Ｐゴシック", 14)
                    For Each txt As String In lineAddress
                        e.Graphics.DrawString(txt, printFont,
                                      Brushes.Black,
                                      marginLeft, marginTop)
                        '印字が終わった時の印字位置の計算
                        marginTop = marginTop + printFont.GetHeight(e.Graphics) * 1.1
                    Next
                    '印字が終わった時の印字位置の計算
                    marginTop = marginTop + printFont.GetHeight(e.Graphics) * 1.1


                    '名前入力
                    Dim txtprintingHassoName As String = printingHassoName
                    printFont.Dispose()
                    printFont = New Font("ＭＳ Ｐゴシック", 20)
                    e.Graphics.DrawString(txtprintingHassoName, printFont,
                                  Brushes.Black,
                                  marginLeft, marginTop)
                    '印字が終わった時の印字位置の計算
                    marginTop = marginTop + printFont.GetHeight(e.Graphics) * 1.1

                    'SKU入力
                    printFont.Dispose()
                    ' Ends the header with the 10-point body font; the body loop and BarcodeDraw
                    ' go on to use this same font.
                    printFont = New Font("ＭＳ Ｐゴシック", 10)

                    '印字が終わった時の印字位置の計算
                    marginTop = marginTop + printFont.GetHeight(e.Graphics) * 1.1

                Next

            End If

        End If
        '既に印刷しているテキストの印字
        Do While marginTop + printFont.Height < printBottom AndAlso _
        printingPosition < printingText.Length
            ' Builds one printed line a character at a time, ending at an LF or just before the
            ' character that would overflow printWidth.
            Dim textLine As String = ""
            Do While printingPosition < printingText.Length
                '印刷する文字がReturn文字の時は印字をやめる
                If printingText(printingPosition) = vbLf Then
                    ' The LF is consumed so the next line starts after it.
                    printingPosition = printingPosition + 1
                    Exit Do
                End If
                '現在までの印刷文字列の幅を取得し、印字可能な幅をこえたら
                'ループを抜ける
                textLine = textLine + printingText(printingPosition)
                If e.Graphics.MeasureString(textLine, printFont).Width >
                printWidth Then
                    ' The overflowing character is dropped and printingPosition is not advanced,
                    ' so that character begins the next line.
                    textLine = textLine.Substring(0, textLine.Length - 1)
                    Exit Do
                End If
                printingPosition = printingPosition + 1
            Loop
            '印刷可能な幅まで印字
            Dim AsinBarcodeIndex As Integer
            Dim strAsin As String = ""
            ' A line containing the marker prints the text before the marker, followed by the next
            ' barcode from AsinBarcodeList. The marker and anything after it on that line are not
            ' printed.
            If textLine.Contains("■■ASINバーコード■■") = True Then

                AsinBarcodeIndex = textLine.IndexOf("■■ASINバーコード■■")

                ' Turns the marker's position into the last index to copy. Example: in
                ' "xyz■■ASINバーコード■■" the marker is at 3, so characters 0 to 2 give "xyz". A marker
                ' at 0 gives an empty prefix, and the barcode starts at the left margin.
                AsinBarcodeIndex = AsinBarcodeIndex - 1

                For i2 As Integer = 0 To AsinBarcodeIndex
                    strAsin = strAsin & textLine(i2)
                Next

                e.Graphics.DrawString(strAsin, printFont,
                                  Brushes.Black,
                                  marginLeft, marginTop)

                ' The barcode is placed immediately to the right of the drawn prefix.
                Dim asinXPoint As Integer = e.Graphics.MeasureString(strAsin, printFont).Width

                ' Barcodes are used in marker order. Once the list runs out, further markers print
                ' only their prefix.
                If AsinBarcodeList.Length > asinlabelCounr Then
                    BarcodeDraw(e, marginLeft + asinXPoint, marginTop, AsinBarcodeList(asinlabelCounr))
                    asinlabelCounr = asinlabelCounr + 1
                End If

            Else
                e.Graphics.DrawString(textLine, printFont,
                  Brushes.Black,
                  marginLeft, marginTop)
            End If

            '印字が終わった時の印字位置の計算
            marginTop = marginTop + printFont.GetHeight(e.Graphics) * 1.1
        Loop
        If printingPosition >= printingText.Length Then
            ' No more text. 
            e.HasMorePages = False
            ' Resetting to 0 lets the next print job start over with the header and a fresh
            ' barcode counter.
            printingPosition = 0
        Else
            e.HasMorePages = True
        End If

    End Sub

    Private Shared Sub BarcodeDraw(ByRef e As System.Drawing.Printing.PrintPageEventArgs, ByVal BarcodeX As Integer, ByRef y As Integer, ByRef AsinBarcode As String)
        Dim BarcodeHeigt = 24 'バーコードの高さ
        Dim BarcodeLongWidth = 3
        Dim BarcodeShortWidth = 1
        Dim BarcodePen As New System.Drawing.Pen(Color.Black, BarcodeShortWidth)


        Dim BarcodeInfo As String
        Dim BarcodeColor = 1

        For barcodeCount As Integer = 0 To AsinBarcode.Length - 1

            BarcodeColor = 1
            ' GetCode39Data is called once per character of AsinBarcode, and its result string is
            ' read one element at a time.
            BarcodeInfo = GetCode39Data(AsinBarcode.Substring(barcodeCount, 1))

            For CodeCount As Integer = 0 To BarcodeInfo.Length - 1
                If BarcodeInfo.Substring(CodeCount, 1) = "0" Then
                    If BarcodeColor = 1 Then
                        e.Graphics.DrawLine(BarcodePen, BarcodeX, y, BarcodeX, y + BarcodeHeigt) '描画
                        BarcodeX = BarcodeX + BarcodeShortWidth
                    Else
                        BarcodeX = BarcodeX + BarcodeShortWidth
                    End If
                Else
                    ' A wide element is drawn as three adjacent 1-pixel lines, or skipped as three
                    ' pixels of white space.
                    For k As Integer = 1 To BarcodeLongWidth
                        If BarcodeColor = 1 Then
                            e.Graphics.DrawLine(BarcodePen, BarcodeX, y, BarcodeX, y + BarcodeHeigt) '描画
                            BarcodeX = BarcodeX + BarcodeShortWidth
                        Else
                            BarcodeX = BarcodeX + BarcodeShortWidth
                        End If
                    Next
                End If
                ' Flips between 1 (black) and -1 (white) after every element.
                BarcodeColor = BarcodeColor * -1
            Next
            'R3.6.1 Asinコードの隙間を開ける
            BarcodeX = BarcodeX + BarcodeShortWidth
            'R3.6.1 Asinコードの隙間を開ける
        Next
        BarcodePen.Dispose()
        ' Moves y down by the bar height and back up by one line step. The caller then adds that
        ' line step again, so the next text line lands just below the bars: net movement is 24
        ' pixels plus the normal spacing.
        y = y + BarcodeHeigt
        y = y - printFont.GetHeight(e.Graphics) * 1.1
    End Sub

    ''' <summary>
    ''' Draws the start character "Ｓ", then AsinBarcode, then a check character and the end
    ''' character "Ｅ", as bars 16 pixels tall. Each digit in a pattern from GetCode128Data is a run
    ''' width in pixels, and the runs alternate black and white starting with black. y moves down by
    ''' the bar height when done.
    ''' </summary>
    Private Shared Sub Barcode128Draw(ByRef e As System.Drawing.Printing.PrintPageEventArgs, ByVal BarcodeX As Integer, ByRef y As Integer, ByRef AsinBarcode As String)
        Dim BarcodeHeigt = 16 'バーコードの高さ
        Dim BarcodeLongWidth = 1
        Dim BarcodeShortWidth = 1
        Dim BarcodePen As New System.Drawing.Pen(Color.Black, BarcodeLongWidth)


        Dim BarcodeInfo As String
        Dim BarcodeColor = 1

        'スタート文字の描画
        Dim strAsin As String = "Ｓ" + AsinBarcode

        'チェックデジット用の合計を計算する
        Dim intAsciiNo As Integer
        Dim intSum As Integer = 0

        For barcodeCount As Integer = 0 To strAsin.Length - 1

            BarcodeColor = 1
            ' Besides the pattern, GetCode128Data leaves the symbol's number in intAsciiNo, which
            ' feeds the check sum.
            BarcodeInfo = GetCode128Data(strAsin.Substring(barcodeCount, 1), intAsciiNo)

            'チェックデジットの計算...（文字コードに対応する番号＊背番号）の総和を103で割った剰余
            If barcodeCount <= 1 Then
                intSum = intSum + intAsciiNo
            Else
                intSum = intSum + (intAsciiNo * barcodeCount)
            End If


            For CodeCount As Integer = 0 To BarcodeInfo.Length - 1

                ' The pattern digit is the loop bound, so a "3" draws or skips three 1-pixel
                ' columns.
                For k As Integer = 1 To BarcodeInfo.Substring(CodeCount, 1)
                    If BarcodeColor = 1 Then
                        e.Graphics.DrawLine(BarcodePen, BarcodeX, y, BarcodeX, y + BarcodeHeigt) '描画
                        BarcodeX = BarcodeX + BarcodeShortWidth
                    Else
                        BarcodeX = BarcodeX + BarcodeShortWidth
                    End If
                Next

                BarcodeColor = BarcodeColor * -1
            Next

        Next

        'チェックデジットの描画
        BarcodeColor = 1
        intSum = intSum Mod 103
        ' The check character is looked up by the remainder 0 to 102; its pattern is read as six
        ' runs.
        BarcodeInfo = GetCode128Data("CheckDigit", intSum)

        For CodeCount As Integer = 0 To 5

            For k As Integer = 1 To BarcodeInfo.Substring(CodeCount, 1)
                If BarcodeColor = 1 Then
                    e.Graphics.DrawLine(BarcodePen, BarcodeX, y, BarcodeX, y + BarcodeHeigt) '描画
                    BarcodeX = BarcodeX + BarcodeShortWidth
                Else
                    BarcodeX = BarcodeX + BarcodeShortWidth
                End If
            Next

            BarcodeColor = BarcodeColor * -1
        Next

        'エンドキャラをかく
        BarcodeColor = 1
        BarcodeInfo = GetCode128Data("Ｅ", intAsciiNo)

        ' The end pattern is read as seven runs, one more than a normal character.
        For CodeCount As Integer = 0 To 6

            For k As Integer = 1 To BarcodeInfo.Substring(CodeCount, 1)
                If BarcodeColor = 1 Then
                    e.Graphics.DrawLine(BarcodePen, BarcodeX, y, BarcodeX, y + BarcodeHeigt) '描画
                    BarcodeX = BarcodeX + BarcodeShortWidth
                Else
                    BarcodeX = BarcodeX + BarcodeShortWidth
                End If
            Next

            BarcodeColor = BarcodeColor * -1
        Next

        y = y + BarcodeHeigt
    End Sub

    ''' <summary>
    ''' Opens frmJutyuSearch modally, then selects every row of lstOrder whose text contains
    ''' SearchStr. txtMailBody and NowSelectOrder are reloaded after each match. It runs only when
    ''' both the SP-API setting and the scheduled-report setting are on; otherwise it asks for those
    ''' settings to be completed.
    ''' </summary>
    Private Sub btnSearch_Click(sender As Object, e As EventArgs) Handles btnSearch.Click
        'R2.0.0 受注の検索機能



        Try
            If Parameters.isSPAPI AndAlso Parameters.isTeikiReport Then
                Me.Cursor = Cursors.WaitCursor
                Dim searchForm As New frmJutyuSearch
                Call searchForm.ShowDialog()
                ' Lets the list repaint after the dialog closes, before the selection is changed.
                System.Windows.Forms.Application.DoEvents()
                ' Clears the current selection first, so only rows matching this search end up
                ' selected.
                Me.lstOrder.SelectedItem = -1
                Me.lstOrder.SelectedIndex = -1
                If Not SearchStr = "" Then
                    For i As Integer = 0 To Me.lstOrder.Items.Count - 1
                        ' IndexOf is a case-sensitive substring test on each row's ToString text.
                        If lstOrder.Items(i).ToString.IndexOf(SearchStr) >= 0 Then
                            Me.lstOrder.SelectedIndex = i
                            If Not IsNothing(lstOrder.SelectedItem) Then
                                NowSelectOrder = CType(lstOrder.SelectedItem, ReportOrder)
                                txtMailBody.Text = CType(lstOrder.SelectedItem, ReportOrder).TostringAll()
                            End If
                        End If
                    Next
                End If
            Else
                MsgBox("情報設定の" & vbCrLf & vbCrLf &
                       "SP-API設定" & vbCrLf &
                       "と、" & vbCrLf &
                       "定期レポート設定" & vbCrLf & vbCrLf &
                       "を完了してください。", , "SP-API確認メッセージ")
                Exit Sub
            End If
        Catch ex As Exception
            MsgBox(ex.ToString())
            ErrorLog(ex.ToString(), False)
        Finally
            ' Runs on every path, including the settings message and any error, so the wait cursor
            ' never stays.
            Me.Cursor = Cursors.Default
        End Try

    End Sub

    ''' <summary>
    ''' Builds one ShippingReport row per order in the shipping-mail list and passes them to the
    ''' save dialog. An empty list does nothing. An IOException, such as the target file being open,
    ''' gets an extra hint to close the file.
    ''' </summary>
    Private Sub btnShippingExcel_Click(sender As Object, e As EventArgs) Handles btnShippingExcel.Click
        Cursor.Current = Cursors.WaitCursor

        Try
            If lstShippingMail.Items.Count < 1 Then
                Return
            End If

            Dim listExportData As New List(Of CoreComponent.DataModel.ShippingReport)
            Dim report As CoreComponent.DataModel.ShippingReport
            For Each itm As Object In lstShippingMail.Items
                Dim tmpOrder As ReportOrder = CType(itm, ReportOrder)
                Dim soryo = 0
                Dim totalPrice = 0
                Dim totalLandedPrice = 0
                ' ListingPrice adds up the item prices. LandedPrice also adds, per item, the
                ' stored shipping and commission under SP-API, or otherwise an estimated shipping
                ' amount.
                For Each tmpGoods As OrderReportGoods In tmpOrder.OrderGoodsList
                    '送料はバーコードの出荷伝票の送料に合わせる
                    totalPrice = totalPrice + tmpGoods.Price
                    'SP-APIの場合はすでに取得済みの送料を利用
                    If Parameters.isSPAPI Then
                        totalLandedPrice = totalLandedPrice + tmpGoods.Price + tmpGoods.ShippingPrice + tmpGoods.Commission
                    Else
                        ' Without SP-API the shipping amount is estimated from ShippingPrice:
                        ' SouryouDVD less 80, SouryouBook less 60, or 260 for any other value.
                        If tmpGoods.ShippingPrice = SouryouDVD Then
                            soryo = SouryouDVD - 80
                        ElseIf tmpGoods.ShippingPrice = SouryouBook Then
                            soryo = SouryouBook - 60
                        Else
                            soryo = 260
                        End If
                        totalLandedPrice = totalLandedPrice + tmpGoods.Price + soryo
                    End If
                Next
                '手数料を計算
                soryo = totalPrice * 0.15

                Dim title As String = tmpOrder.getTitle()
                Dim shippingName As String = tmpOrder.ReceiverName
                Dim shipNo As String = tmpOrder.ShippmentNo
                Dim listPrice As String = totalPrice
                'SP-APIの場合は手数料を加味しない
                Dim landedPrice As String
                If Parameters.isSPAPI Then
                    landedPrice = totalLandedPrice
                Else
                    landedPrice = totalLandedPrice - soryo
                End If

                report = New CoreComponent.DataModel.ShippingReport
                report.Title = title
                report.ShippingName = shippingName
                report.ShippingNo = shipNo
                report.ListingPrice = listPrice
                report.LandedPrice = landedPrice
                listExportData.Add(report)
            Next

            ShowDaialogSave(listExportData)
        Catch ex As Exception
            If TypeOf ex Is System.IO.IOException Then
                Call ErrorHandler.ProcessError(ex, "出荷票Excel出力でエラーが発生しました。" & vbCrLf &
                                               "保存先ファイルを開いている場合は閉じてください。", "ExportExcelError")
            Else
                Call ErrorHandler.ProcessError(ex, "出荷票Excel出力でエラーが発生しました。", "ExportExcelError")
            End If
        Finally
            Cursor.Current = Cursors.Default
        End Try

    End Sub

    ''' <summary>
    ''' Asks for an .xlsx path, removes any existing file at that path, and has ShippingExcelCreator
    ''' write the rows. Cancelling the dialog writes nothing and shows no message.
    ''' </summary>
    Private Sub ShowDaialogSave(listDeliver As List(Of CoreComponent.DataModel.ShippingReport))
        Dim sfdData As New SaveFileDialog()

        'はじめのファイル名を指定する
        'はじめに「ファイル名」で表示される文字列を指定する
        sfdData.FileName = String.Empty
        '[ファイルの種類]に表示される選択肢を指定する
        sfdData.Filter = "Excelファイル(*.xlsx)|*.xlsx"

        sfdData.FilterIndex = 2

        sfdData.Title = "保存ファイルを選択してください"

        'ダイアログを閉じる前に現在のディレクトリを復元するようにする
        sfdData.RestoreDirectory = True

        If sfdData.ShowDialog() = DialogResult.OK Then
            ' The old file is removed before export, so a locked file fails here with an
            ' IOException, which the caller reports.
            If System.IO.File.Exists(sfdData.FileName) Then
                System.IO.File.Delete(sfdData.FileName)
            End If
            CoreComponent.Excel.ShippingExcelCreator.ExportSheet(listDeliver, sfdData.FileName)

            MsgBox("出荷票Excelを保存しました。", , "出荷票Excel")
        End If
    End Sub

    Private Sub lstOrder_SelectedIndexChanged(sender As Object, e As EventArgs) Handles lstOrder.SelectedIndexChanged
        ' With several orders selected, the text keeps showing the last single selection.
        If lstOrder.SelectedItems.Count <= 1 AndAlso Not IsNothing(lstOrder.SelectedItem) Then
            NowSelectOrder = CType(lstOrder.SelectedItem, ReportOrder)
            txtMailBody.Text = NowSelectOrder.TostringAll()
        End If
    End Sub

    Private Sub btnMailDelete_Click(sender As Object, e As EventArgs) Handles btnMailDelete.Click
        Try
            If lstOrder.SelectedItems.Count < 1 Then Exit Sub

            ' The selection is copied first, since removing items changes SelectedItems.
            Dim DeliteOrderList As New List(Of ReportOrder)
            For Each order As ReportOrder In lstOrder.SelectedItems
                DeliteOrderList.Add(order)
            Next
            ' Cancel aborts before anything is removed; OK deletes every copied order.
            If MsgBox(DeliteOrderList.Count & "件の受注データを完全に削除しますか？", MsgBoxStyle.OkCancel, "確認メッセージ") = MsgBoxResult.Cancel Then
                Exit Sub
            End If

            For Each order As ReportOrder In DeliteOrderList
                ' Each order is deleted in storage by its OrderID and then removed from the list.
                ' Sales.init and SetHeaderInfo afterwards rebuild the totals from what remains.
                ReportOrder.Delite(order.OrderID)
                lstOrder.Items.Remove(order)
            Next
            txtMailBody.Text = ""
            Call Sales.init()
            SetHeaderInfo()
        Catch ex As Exception
            MsgBox(ex.ToString)
            ErrorLog(ex.ToString, False)
        End Try
    End Sub

    ''' <summary>注文キャンセル（返金処理）: opens the selected order's page, where it is cancelled and refunded.</summary>
    Private Sub btnPayBack_Click(sender As Object, e As EventArgs) Handles btnPayBack.Click
        Try
            Dim order As ReportOrder = TryCast(lstOrder.SelectedItem, ReportOrder)
            If order Is Nothing Then Exit Sub
            ' Only the order at SelectedItem is used, even when several rows are selected.
            UtilSymeren.PayBack(order.OrderID)
        Catch ex As Exception
            MsgBox(ex.ToString)
            ErrorLog(ex.ToString, False)
        End Try
    End Sub

    Private Sub btnNeedsTrackingNo_Click(sender As Object, e As EventArgs) Handles btnNeedsTrackingNo.Click
        SelectTrackingNoRows(True)
    End Sub

    Private Sub btnNoNeedTrackingNo_Click(sender As Object, e As EventArgs) Handles btnNoNeedTrackingNo.Click
        SelectTrackingNoRows(False)
    End Sub

    ''' <summary>
    ''' Selects every row whose needsTrackingNo equals the argument and deselects all others, so the
    ''' result replaces the current selection. Rows are read as Object, so needsTrackingNo is
    ''' resolved at run time.
    ''' </summary>
    Private Sub SelectTrackingNoRows(needsTrackingNo As Boolean)
        Me.Cursor = Cursors.WaitCursor
        ' BeginUpdate and EndUpdate hold back repainting while every row's selection is set.
        lstOrder.BeginUpdate()

        For i As Integer = 0 To lstOrder.Items.Count - 1
            lstOrder.SetSelected(i, lstOrder.Items(i).needsTrackingNo = needsTrackingNo)
        Next

        lstOrder.EndUpdate()
        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Marks the selected orders as suspended, removes them from the order list, rebuilds the sales
    ''' data and clears the selection. The selection is copied first, because removing items changes
    ''' SelectedItems.
    ''' </summary>
    Private Sub btnReserveAnOrder_Click(sender As Object, e As EventArgs) Handles btnReserveAnOrder.Click

        Try
            Me.Cursor = Cursors.WaitCursor

            If lstOrder.SelectedItems.Count < 1 Then
                Return
            End If

            Dim selectItems As New List(Of ReportOrder)
            For Each itm As Object In lstOrder.SelectedItems
                Dim targetOrder As ReportOrder = CType(itm, ReportOrder)
                selectItems.Add(targetOrder)
            Next

            lstOrder.BeginUpdate()
            For i As Integer = 0 To selectItems.Count - 1
                Dim targetOrder As ReportOrder = selectItems(i)
                If Not IsNothing(targetOrder) Then

                    ' The stored suspended flag is written before the row leaves the list.
                    Call UpdateIsSuspended(targetOrder.OrderID, True)
                    lstOrder.Items.Remove(targetOrder)

                End If
            Next

            Call Sales.init()
            SetHeaderInfo()

            For i As Integer = 0 To lstOrder.Items.Count - 1
                lstOrder.SetSelected(i, False)
            Next

        Catch ex As Exception
            MsgBox(ex.ToString)
            ErrorLog(ex.ToString(), False)
        Finally
            ' EndUpdate and the cursor reset are in Finally, so they run even after an error.
            lstOrder.EndUpdate()
            Me.Cursor = Cursors.Default
        End Try


    End Sub

    ''' <summary>
    ''' Moves each selected suspended order back into Sales.listOrders and out of
    ''' Sales.listSuspended, clears its stored suspended flag, then redraws the header, the
    ''' suspended list and the order list.
    ''' </summary>
    Private Sub btnReleaseAnOrder_Click(sender As Object, e As EventArgs) Handles btnReleaseAnOrder.Click

        If lstReserveAnOrder.SelectedItems.Count < 1 Then
            Return
        End If

        Me.Cursor = Cursors.WaitCursor
        Try
            ' Only the Sales lists change inside the loop; lstReserveAnOrder itself is rebuilt
            ' afterwards, so SelectedItems keeps its indexes during the loop.
            For i As Integer = 0 To lstReserveAnOrder.SelectedItems.Count - 1
                Dim targetOrder As ReportOrder = lstReserveAnOrder.SelectedItems(i)
                Call UpdateIsSuspended(targetOrder.OrderID, False)
                Sales.listOrders.Add(targetOrder)
                Sales.listSuspended.Remove(targetOrder)
            Next

            SetHeaderInfo()
            ReserveAnOrderDisp()
            OrderMailDisp()

        Catch ex As Exception
            MsgBox(ex.ToString)
            ErrorLog(ex.ToString(), False)
        Finally
            Me.Cursor = Cursors.Default
        End Try


    End Sub

    ''' <summary>
    ''' Refills the suspended list from Sales.listSuspended, showing it in that list's order.
    ''' </summary>
    Private Sub ReserveAnOrderDisp()

        lstReserveAnOrder.Items.Clear()

        lstReserveAnOrder.BeginUpdate()

        For Each item As ReportOrder In Sales.listSuspended
            lstReserveAnOrder.Items.Add(item)
        Next

        lstReserveAnOrder.EndUpdate()
    End Sub

    Private Sub btnSelectAllSuspended_Click(sender As Object, e As EventArgs) Handles btnSelectAllSuspended.Click

        lstReserveAnOrder.BeginUpdate()
        For i As Integer = 0 To lstReserveAnOrder.Items.Count - 1
            lstReserveAnOrder.SetSelected(i, True)
        Next
        lstReserveAnOrder.EndUpdate()
    End Sub

    'キャリアコードの設定
    Private Function GetCarrierName(ByVal deliveryName As String) As String
        Dim retCarrier As String = String.Empty
        Select Case deliveryName
            Case DeliveryCompany(DELIVERY_YAMATO)
                retCarrier = CARRIER_YAMATO
            Case DeliveryCompany(DELIVERY_SASHI), DeliveryCompany(DELIVERY_YUPACK), DeliveryCompany(DELIVERY_500), DeliveryCompany(DELIVERY_CLICKPOST), DeliveryCompany(DELIVERY_YUPACKET)
                retCarrier = CARRIER_JAPANPOST
            Case DeliveryCompany(DELIVERY_SAGAWA)
                retCarrier = CARRIER_SAGAWA
            Case DeliveryCompany(DELIVERY_OTHER1)
                retCarrier = If(String.IsNullOrEmpty(Parameters.ShipCompany), CARRIER_OTHER, Parameters.ShipCompany)
            Case DeliveryCompany(DELIVERY_OTHER2)
                retCarrier = If(String.IsNullOrEmpty(Parameters.ShipCompany2), CARRIER_OTHER, Parameters.ShipCompany2)
            Case DeliveryCompany(DELIVERY_OTHER3)
                retCarrier = If(String.IsNullOrEmpty(Parameters.ShipCompany3), CARRIER_OTHER, Parameters.ShipCompany3)
            Case "クロネコメール便"
                retCarrier = CARRIER_YAMATO
            Case "佐川メール便"
                retCarrier = CARRIER_SAGAWA
            Case Else
                retCarrier = CARRIER_OTHER
        End Select
        Return retCarrier
    End Function

    ''' <summary>
    ''' Runs on a timer thread once a second and only reports progress; the label change happens in
    ''' the ProgressChanged handler.
    ''' </summary>
    Private Sub blinkTimerEvent()
        BackgroundWorker1.ReportProgress(0, "")
    End Sub

    ''' <summary>
    ''' Starts the one-second blink timer, fetches the orders, and sets isGetOrderMWSDone only if
    ''' getOrderMWS returns without an exception. RunWorkerCompleted uses that flag to decide
    ''' whether to refresh.
    ''' </summary>
    Private Sub BackgroundWorker1_DoWork(ByVal sender As System.Object,
                                         ByVal e As System.ComponentModel.DoWorkEventArgs) Handles BackgroundWorker1.DoWork
        Try
            blinkTimer = New System.Timers.Timer
            blinkTimer.Interval = 1000
            blinkTimer.AutoReset = True
            AddHandler blinkTimer.Elapsed, AddressOf blinkTimerEvent
            blinkTimer.Enabled = True

            ' The second argument is False for the normal receive (type 2) and True for the other
            ' types, such as the all-days fetch (type 1).
            getOrderMWS(getOrderMWSParam, IIf(getOrderMWSParamType = 2, False, True))
            isGetOrderMWSDone = True
        Catch ex As Exception
            ErrorLog("Exception at BackgroundWorker1_DoWork() " & ex.ToString(), True)
            RaiseEvent Message("自己発送受注エラー")
        Finally
            ' Finally stops the blink, clears the label, releases the running marker and
            ' re-enables the buttons whether or not the fetch failed. Invoke is used because this
            ' runs on the worker thread.
            blinkTimer.Enabled = False
            Me.Invoke(New SetResultDeligate(AddressOf SetResult), "")
            MainFrm.SetProcessingFinised("GET_ORDER_REPORT_DATA_SHIPPING")
            Me.Invoke(New SetBtnStateDeligate(AddressOf SetBtnState), True)
        End Try
    End Sub

    Private Sub BackgroundWorker1_ProgressChanged(ByVal sender As Object,
                                                  ByVal e As ProgressChangedEventArgs) Handles BackgroundWorker1.ProgressChanged
        Try
            ' Switches LabelInfo between "受注処理中…" and empty on each tick, so the label blinks
            ' while the fetch runs.
            If String.IsNullOrEmpty(CType(Me.Invoke(New GetResultDeligate(AddressOf GetResult)), String)) Then
                Me.Invoke(New SetResultDeligate(AddressOf SetResult), "受注処理中…")
            Else
                Me.Invoke(New SetResultDeligate(AddressOf SetResult), "")
            End If

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Skips all refreshing after a cancel from closing the form, and clears the flag. After a
    ''' successful fetch it rebuilds the sales data and every tab, then raises a completion message
    ''' that depends on the fetch type.
    ''' </summary>
    Private Sub BackgroundWorker1_RunWorkerCompleted(ByVal sender As System.Object,
                                                     ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles BackgroundWorker1.RunWorkerCompleted
        If isCanceled Then
            isCanceled = False
        Else
            If isGetOrderMWSDone Then
                Call Sales.init()
                SetHeaderInfo()
                Call OrderMailDisp()
                Call OrderSheetDisp()
                Call OrderConfirmDisp()
                ShippingMailDisp()
                If getOrderMWSParamType = 1 Then
                    RaiseEvent Message("自己発送全件受注処理が完了しました。")
                ElseIf getOrderMWSParamType = 2 Then
                    RaiseEvent Message("自己発送受注処理(手動)が完了しました。 受注")
                Else
                    ' Example: type 1 with 7 days gives "…7日分", and 0 days gives "通常受信".
                    RaiseEvent Message("自己発送受注処理(手動)が完了しました。 " & IIf(getOrderMWSParam > 0, CStr(getOrderMWSParam) & "日分", "通常受信"))
                End If
                Call SetBtnState(True)
            End If
        End If
    End Sub

    Private Function GetResult() As String
        Return LabelInfo.Text
    End Function

    Private Sub SetResult(txt As String)
        LabelInfo.Text = txt
    End Sub

    ''' <summary>
    ''' Turns both fetch buttons on or off together, so a second fetch cannot start while one runs.
    ''' </summary>
    Private Sub SetBtnState(onoff As Boolean)
        btnRecieve.Enabled = onoff
        btnGetAllMail.Enabled = onoff
    End Sub

    ''' <summary>
    ''' When a fetch is still running, it requests cancellation, sets isCanceled so
    ''' RunWorkerCompleted skips refreshing the closed form, and releases the running marker. It
    ''' then stops the blink timer.
    ''' </summary>
    Private Sub frmJutyu_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        If BackgroundWorker1.IsBusy Then
            BackgroundWorker1.CancelAsync()
            isCanceled = True
            MainFrm.SetProcessingFinised("GET_ORDER_REPORT_DATA_SHIPPING")
        End If

        If blinkTimer IsNot Nothing Then
            blinkTimer.Stop()
        End If
        ' frmMain opens a new window next time instead of focusing this closed one.
        MainFrm.Jutyu = Nothing
    End Sub

    Private Sub frmJutyu_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' The carriers in the order of the DELIVERY_ codes: a code is its combo position + 1.
        cmbShippmentCompany.Items.Clear()
        For Each no As Integer In DeliveryCompany.Keys.OrderBy(Function(k) k)
            cmbShippmentCompany.Items.Add(DeliveryCompany(no))
        Next
        ' Neither sort button is checked yet, so checking one runs rdoDateSKU_CheckedChanged, which
        ' reads the orders and fills the tab shown.
        If Parameters.isSKUSort Then
            rdoSKU.Checked = True
        Else
            rdoDate.Checked = True
        End If
    End Sub

    Private Sub btnQuit_Click(sender As Object, e As EventArgs) Handles btnQuit.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' 受注: takes the orders of the scheduled reports that came after the last one taken
    ''' (Parameters.LastReportID).
    ''' </summary>
    Private Sub btnRecieve_Click(sender As Object, e As EventArgs) Handles btnRecieve.Click
        StartGetOrderMWS(2, 0)
    End Sub

    ''' <summary>
    ''' 全注文取得: frmZenJutu asks for the number of past days; every report of those days is
    ''' taken again. Its cancel leaves ZenjutyDays at 0 and nothing is fetched.
    ''' </summary>
    Private Sub btnGetAllMail_Click(sender As Object, e As EventArgs) Handles btnGetAllMail.Click
        ' Reset before the dialog, so a cancel leaves 0 and the fetch below is skipped.
        ZenjutyDays = 0
        Using frm As New frmZenJutu(Me)
            frm.ShowDialog(Me)
        End Using
        If ZenjutyDays > 0 Then
            StartGetOrderMWS(1, ZenjutyDays)
        End If
    End Sub

    ''' <summary>
    ''' Starts BackgroundWorker1 with getOrderMWS's arguments. The running marker claimed here is
    ''' released by DoWork's Finally.
    ''' </summary>
    Private Sub StartGetOrderMWS(paramType As Integer, param As Integer)
        Try
            ' A busy worker or a marker that MainFrm does not grant ends here without any other
            ' change.
            If BackgroundWorker1.IsBusy Then Exit Sub
            If Not MainFrm.CheckReportExecCondition("GET_ORDER_REPORT_DATA_SHIPPING") Then
                MsgBox("既に自己発送受注が実行中か待機時間中です。しばらく時間を空けて再実行をお願いします。", MsgBoxStyle.Information, "確認")
                Exit Sub
            End If
            getOrderMWSParamType = paramType
            getOrderMWSParam = param
            ' Cleared so RunWorkerCompleted refreshes only after this run's DoWork succeeds.
            isGetOrderMWSDone = False
            SetBtnState(False)
            BackgroundWorker1.RunWorkerAsync()
        Catch ex As Exception
            MsgBox("自己発送受注エラー" & vbCrLf & ex.Message, MsgBoxStyle.Exclamation, "受注エラー")
            ErrorLog("Ex at StartGetOrderMWS: " & ex.ToString, True)
            ' If RunWorkerAsync throws, DoWork never runs its Finally, so the marker and buttons
            ' are restored here.
            MainFrm.SetProcessingFinised("GET_ORDER_REPORT_DATA_SHIPPING")
            SetBtnState(True)
        End Try
    End Sub

    ''' <summary>
    ''' Clears a visible preview window, points CellReport1 at SymerenReport.xls in SymerenFolder,
    ''' and starts the report in ReportMode.None before calling File.
    ''' </summary>
    Private Sub startPrint()
        If previewForm IsNot Nothing Then
            If previewForm.Visible Then
                previewForm.Clear()
            End If
        End If
        CellReport1.FileName = SymerenFolder & "\SymerenReport.xls"
        CellReport1.Report.Start(ReportMode.None)
        CellReport1.Report.File()
    End Sub

End Class

End Namespace
