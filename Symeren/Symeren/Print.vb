' Fills report templates through a report object passed in by the caller: shipping labels for
' orders, a delivery list, and a picking list. Each method opens a page or section on that object,
' writes values into template cells named by "**" markers, and moves to the next slot, row or
' page. DirectPrintString is separate and draws word-wrapped text straight onto a print page.
' Option Strict Off is needed because cReport is typed Object, so its calls are late bound and the
' string-to-number conversions are implicit.
Option Strict Off
Option Explicit On
Imports Symeren.CoreComponent
Imports VBReport.Shared
Imports VBReport.CellReport
Imports System.Drawing.Printing


Namespace Symeren

''' <summary>
''' Each Shared method works only on its arguments, so the class holds no state between calls.
''' </summary>
Public Class Print

    ''' <summary>
    ''' ラベル印刷
    ''' </summary>
    ''' <param name="lblPrintFirst">最初の１枚が使える場合</param>
    ''' <param name="listOrderLabel">アイテムのコレクション</param>
    ''' <param name="cReport">レポートオブジェクト</param>
    Public Shared Sub PrintLabel(ByVal lblPrintFirst As Boolean _
            , ByVal listOrderLabel As ArrayList, ByVal intStartPos As Integer, ByVal isMulti As Boolean _
            , ByVal OSLabelPrintSheet As Integer, ByVal cReport As Object
    )
        Dim e As ReportOrder
        Dim label_name As String
        Dim label_max As Integer
        Dim label_part_count As String
        Dim strTitle() As String
        Dim checkCount As Integer
        Dim strAddress1, strAddress2, strAddress3, strCountry As String
        Dim strPartCnt As String
        Dim strZip As String
        Dim strAddr As String
        Dim strPrint As String
        Dim intPos As Integer
        Dim intKosu As Integer

        Try
            ' Chooses the template sheet and the number of label slots per page. Case 100 uses its
            ' own template but has 10 slots, like case 10.
            Select Case OSLabelPrintSheet
                Case 8
                    label_name = "タックシール８"
                    label_max = 8
                Case 10
                    label_name = "タックシール１０"
                    label_max = 10
                Case 12
                    label_name = "タックシール１２"
                    label_max = 12
                Case 100
                    label_name = "タックシールゆうメール"
                    label_max = 10
                Case 9

                Case 11

            End Select

            intPos = intStartPos

            ' When the first sheet cannot be used from the start position, labels are filled
            ' backward. This loop counts every label to be printed, so the last label lands on
            ' intStartPos. Example: 10 slots, intStartPos 3, two single-label orders: 3+2=5, then
            ' (5-1) Mod 10 = 4, so slots 4 and 3 are used.
            If lblPrintFirst = False Then

                For Each e In listOrderLabel

                    If isMulti = True Then
                        checkCount = e.OrderGoodsList.Count
                    Else
                        checkCount = 1
                    End If

                    'check count
                    For i As Integer = 1 To checkCount
                        intPos = intPos + 1
                    Next
                Next

                intPos = (intPos - 1) Mod label_max


                ' A result of 0 means the count ended exactly on a page boundary, so the first
                ' label goes in the last slot.
                If intPos = 0 Then
                    intPos = label_max
                End If

            End If

            For Each e In listOrderLabel


                ' The counter numbers labels one after another across all orders. It goes up once
                ' per order here and once per label in the loop, and comes back down by one after
                ' the loop.
                Dim total_cnt As Integer = listOrderLabel.Count
                label_part_count += 1
                With e
                    cReport.Page.Start(label_name, "1")

                    'set country name
                    If .Country = "JP" Then
                        strCountry = "〒 " & .Post
                    Else
                        strCountry = .Country & " 〒 " & .Post
                    End If

                    'set ship add

                    e.getAddress123(strAddress1, strAddress2, strAddress3)

                    If strAddress3 Is Nothing OrElse strAddress3.Trim() = "" Then
                        strAddr = strAddress1.Trim() & vbCrLf & strAddress2.Trim()

                    Else
                        strAddr = strAddress1.Trim() & vbCrLf & strAddress2.Trim() & vbCrLf & strAddress3.Trim()

                    End If

                    '----------optional |2017/8/13
                    '---ship phone
                    If Parameters.isLabelPhonePrint = True AndAlso .ship_phone_number <> "" Then
                        strAddr = strAddr & vbCrLf & "TEL " & .ship_phone_number
                    End If
                    '--------------------------------------
                    'set name
                    strPrint = .ReceiverName & "　様"

                    ' In multi mode an order gets one label per goods item. Otherwise only the
                    ' first item is printed.
                    If isMulti Then
                        checkCount = .OrderGoodsList.Count
                    Else
                        checkCount = 1
                    End If

                    'check count
                    For i As Integer = 1 To checkCount
                        'point
                        strPartCnt = label_part_count.ToString & " " & .OrderGoodsList.Item(i - 1).SKU _
                                    & " " & .OrderGoodsList.Item(i - 1).ASIN _
                                    & IIf(checkCount = 1, "", " 他" & CStr(checkCount - 1) & "点") _
                                    & IIf(.OrderGoodsList.Item(i - 1).CODShippingPrice > 0, "【代引き】", "")


                        ' The 8-label sheet has smaller fonts and a narrower name column than the
                        ' other sheets.
                        If OSLabelPrintSheet = 8 Then

                            cReport.Cell("**Post" & intPos).Attr.FontPoint = 18
                            cReport.Cell("**Address" & intPos).Attr.FontPoint = 18
                            cReport.Cell("**Name" & intPos).Attr.FontPoint = 22
                            cReport.Cell("**Name" & intPos).ColWidth = 15
                            cReport.Cell("**No" & intPos).Attr.FontPoint = 12
                        Else
                            cReport.Cell("**Post" & intPos).Attr.FontPoint = 22
                            cReport.Cell("**Address" & intPos).Attr.FontPoint = 22
                            cReport.Cell("**Name" & intPos).Attr.FontPoint = 28
                            cReport.Cell("**Name" & intPos).ColWidth = 21
                            cReport.Cell("**No" & intPos).Attr.FontPoint = 18

                        End If

                        ' The cell names end with the slot number, so intPos picks which label on
                        ' the sheet gets the values.
                        cReport.Cell("**Post" & intPos).Value = strCountry
                        cReport.Cell("**Address" & intPos).Value = strAddr

                        cReport.Cell("**Address" & intPos).Attr.WrapText = True

                        cReport.Cell("**Name" & intPos).Value = strPrint
                        cReport.Cell("**Name" & intPos).Attr.WrapText = True
                        cReport.Cell("**No" & intPos).Value = strPartCnt

                        ' In forward mode the page changes when intPos goes past the last slot.
                        ' With 10 slots, printing slot 10 makes intPos 11, (11-1) Mod 10 = 0, so a
                        ' new page starts at slot 1.
                        If lblPrintFirst = True Then

                            intPos = intPos + 1
                            label_part_count += 1
                            If (intPos - 1) Mod label_max = 0 Then
                                cReport.Page.Next(True)
                                cReport.Page.End()
                                intPos = 1
                            End If
                        Else

                            ' In backward mode the page changes when intPos reaches 0 (or any
                            ' multiple of label_max). The next page then restarts at the last
                            ' slot.
                            intPos = intPos - 1
                            label_part_count += 1
                            If intPos Mod label_max = 0 Then
                                cReport.Page.Next(True)
                                cReport.Page.End()
                                intPos = label_max
                            End If

                        End If


                    Next

                    label_part_count -= 1
                    ' The order is flagged as printed only after all its labels are written. If an
                    ' exception occurs, the orders before it stay flagged and the rest are not
                    ' printed.
                    .isShippingLavelPrint = True

                End With
            Next
        Catch ex As Exception
            ' Every error ends with a message box, so the caller is never told the printing
            ' failed.
            MessageBox.Show(ex.ToString())
        End Try

    End Sub

    ''' <summary>
    ''' Each list entry is a string array: title, name, shipping number, price and total price.
    ''' Header rows are 1 to 5, the detail template is row 6 and the footer is row 7, with at most
    ''' 30 detail rows per page.
    ''' </summary>
    Public Shared Sub PrintDeliverList(ByVal DeliverList As ArrayList, ByVal cReport As Object, ByVal DispSumUriage As Integer, ByVal DispSumAmazonFurikomi As Integer)
        Dim maxPage As Integer = 30
        Dim section_title As String = "出荷票"

        '---cell position define
        Const intNoCell = "**No"
        Const intTitleCell = "**Title"
        Const intNameCell = "**Name"
        Const intShipNoCell = "**ShipNo"
        Const intPriceCell = "**price"
        Const intTotalPriceCell = "**totalPrice"

        cReport.Section.Start(section_title, True)
        cReport.Section.Header("1:5")
        cReport.Section.Footer("7:7")
        cReport.Section.ReportToFill = True
        cReport.Section.MaxDetailCount = maxPage
        ' The "###,0" format groups thousands, so 1234567 prints as "1,234,567".
        cReport.Cell("**SUM").Value = "売り上げ \" & Strings.Format(DispSumUriage, "###,0")
        cReport.Cell("**TotalSUM").Value = "アマゾン振込み額合計　\" & Strings.Format(DispSumAmazonFurikomi, "###,0")
        Dim detail As JalvoRia.VBReport.SectionDetail = cReport.Section.Detail("A6:M6")

        Dim lineNo As Integer = 1
        For Each element As String() In DeliverList
            detail.Start()
            detail.Cell(intNoCell).Value = lineNo
            detail.Cell(intTitleCell).Value = element(0)
            detail.Cell(intNameCell).Value = element(1)
            detail.Cell(intShipNoCell).Value = element(2)
            ' The price strings are converted to Double implicitly. A value that is not numeric
            ' throws, and nothing catches it here.
            Dim dblPrice As Double = element(3)
            detail.Cell(intPriceCell).Value = Strings.Format(dblPrice, "#,##0")
            Dim dblTotalPrice As Double = element(4)
            detail.Cell(intTotalPriceCell).Value = Strings.Format(dblTotalPrice, "#,##0")
            lineNo += 1
            detail.Next()
        Next
        cReport.Section.End()

    End Sub
    ''' <summary>
    ''' Each entry holds SKU, ISBN, title, name and quantity at indexes 0 to 4. For multi-order
    ''' rows, index 5 holds the order count. PickingTanaWidth 0 keeps plain line numbers.
    ''' </summary>
    Public Shared Sub PrintPickingList(ByVal PickingList As ArrayList, ByVal cReport As Object _
            , Optional ByVal PickingTanaWidth As Integer = 0)
        Dim maxPage As Integer = 30
        Dim section_title As String = "ピッキングリスト"
        Dim intPickingTanaWidth As Integer = PickingTanaWidth

        '---cell position define
        Const intNoCell = "**No"
        Const intTitleCell = "**Title"
        Const intNameCell = "**Name"
        Const intSKUCell = "**SKU"
        Const intISBNCell = "**ISBN"
        Const intSuryoCell = "**Suryo"

        cReport.Section.Start(section_title, True)
        cReport.Section.Header("1:4")
        cReport.Section.Footer("6:6")
        cReport.Section.ReportToFill = True
        cReport.Section.MaxDetailCount = maxPage
        Dim detail As JalvoRia.VBReport.SectionDetail = cReport.Section.Detail("A5:M5")

        Dim lineNo As Integer = 1
        For Each element As String() In PickingList
            detail.Start()
            ' A multi-order marker row shows only the marker and its count. It has no number and
            ' does not advance lineNo, so the numbering of the other rows stays continuous.
            If element(2) = "複数注文" Then
                detail.Cell(intNoCell).Value = ""
                detail.Cell(intTitleCell).Value = element(2) & " " & element(5) & "件"
            Else
                If intPickingTanaWidth = 0 Then
                    '---標準
                    detail.Cell(intNoCell).Value = lineNo

                Else
                    '---棚順対応
                    'HA003は「HA」が棚番号「003」が番号
                    detail.Cell(intNoCell).Value = Microsoft.VisualBasic.Left(element(0), intPickingTanaWidth)

                End If


                detail.Cell(intTitleCell).Value = element(2)
                detail.Cell(intNameCell).Value = element(3)
                detail.Cell(intSKUCell).Value = element(0)
                detail.Cell(intISBNCell).Value = element(1)
                detail.Cell(intSuryoCell).Value = element(4)
                lineNo += 1
            End If

            detail.Next()
        Next
        cReport.Section.End()
    End Sub

    ''' <summary>
    ''' Text is drawn from (x, y) in lines no wider than x_max. Drawing stops once another line
    ''' would reach y_max. y is ByRef, so the caller gets back the position below the last line
    ''' unless isCR is False.
    ''' </summary>
    Public Shared Sub DirectPrintString(ByVal e As Printing.PrintPageEventArgs _
                        , ByVal x_max As Integer, ByVal y_max As Integer, ByVal line_max As Integer _
                        , ByVal PrintStr As String, ByVal printFont As Font _
                        , ByVal x As Integer, ByRef y As Integer _
                        , ByVal isCR As Boolean _
                        , ByVal CR_margin As Double)

        Dim pos As Integer = 0 'index
        Dim linecnt As Integer = 0
        Dim one As String = ""
        Dim cnty As Integer = 0
        Dim currentY As Integer = y


        ' Each pass of the outer loop draws one line. It ends when the text is used up or when the
        ' next line would not fit above y_max.
        Do Until y_max <= y + printFont.Height OrElse pos >= PrintStr.Length
            one = ""
            ' Characters are added one at a time. A line feed ends the line and is skipped over,
            ' so it is not drawn.
            Do
                If pos >= PrintStr.Length Then
                    pos += 1
                    Exit Do
                End If
                If PrintStr(pos) = vbLf Then
                    pos += 1
                    Exit Do
                End If
                one = one & PrintStr(pos)
                ' When the width goes over x_max, the last character is removed. pos does not move
                ' forward, so that character starts the next line.
                If e.Graphics.MeasureString(one, printFont).Width > x_max Then
                    one = one.Substring(0, one.Length - 1)
                    linecnt += 1
                    ' linecnt counts only lines broken by width. Once it goes past line_max, pos
                    ' jumps to the end, so the rest of the text is dropped after this line.
                    If linecnt > line_max Then
                        Do Until pos >= PrintStr.Length
                            pos += 1
                        Loop
                        linecnt = 0
                        Exit Do
                    End If
                    Exit Do
                End If
                pos += 1
            Loop
            e.Graphics.DrawString(one, printFont, Brushes.Black, x, y)

            ' CR_margin scales the line spacing. For example, 1.5 moves each line down by one and
            ' a half font heights.
            y = y + printFont.GetHeight(e.Graphics) * CR_margin


        Loop

        ' With isCR False, y is put back to its starting value, so the caller's next output starts
        ' at the same height.
        If isCR = False Then

            y = currentY

        End If

    End Sub

End Class

End Namespace
