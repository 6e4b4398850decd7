Imports JalvoRia.VBReport
Imports System.Data.SqlClient
Namespace Symeren
Partial Public Class frmJutyu
    Inherits System.Windows.Forms.Form

    Public Delegate Function GetResultDeligate() As String
    Public Delegate Sub SetBtnStateDeligate(onoff As Boolean)
    Public Delegate Sub SetResultDeligate(txt As String)

    ' End メソッドが必要な場合の対応


    ' EndPrint
    '
    Private Sub endPrint()

        CellReport1.Report.End()

        If previewForm Is Nothing OrElse previewForm.Visible = False Then
            previewForm = New frmPreview
        End If

        previewForm.ViewZoom = -2
        previewForm.Document = CellReport1.Document

        previewForm.Show()
    End Sub

    Private Sub CellReport1_SectionNewPage(sender As Object, e As SectionNewPageEventArgs) Handles CellReport1.SectionNewPage
        ' Read on every new page, so a job that crosses midnight can show different dates on
        ' different pages.
        Dim dtmToday As DateTime = Now()
        ' Only the first character of the weekday name is kept, giving "yyyy/MM/dd (X)".
        e.Header.Cell("**Date").Value = dtmToday.ToString("yyyy/MM/dd") & " (" & WeekdayName(Weekday(dtmToday)).Substring(0, 1) & ")"
    End Sub


    Private Sub CellReport1_SectionEndPage(sender As Object, e As SectionEndPageEventArgs) Handles CellReport1.SectionEndPage
        e.Footer.Cell("**Page").Value = e.PageNo
        e.Footer.Cell("B9").Attr.Box(BoxType.Ltc, BorderStyle.Thin, xlColor.Black)
    End Sub

    ''' <summary>
    ''' ピッキング票: the goods of every order waiting for its delivery sheet. One-item orders come
    ''' first, a row each; then a 複数注文 heading with the number of such orders and a row per goods
    ''' line. With 棚コード numbering the rows are numbered by the shelf part of the SKU.
    ''' </summary>
    Private Sub btnPickingList_Click(sender As Object, e As EventArgs) Handles btnPickingList.Click
        Try
            If lstOrderSheet.Items.Count < 1 Then Exit Sub

            Dim Singles As New ArrayList
            Dim Multiples As New ArrayList
            PickingListMultipleCount = 0
            For Each Order As ReportOrder In lstOrderSheet.Items
                If Order.OrderGoodsList.Count > 1 Then PickingListMultipleCount += 1
                For Each Goods As OrderReportGoods In Order.OrderGoodsList
                    Dim Row() As String = {Goods.SKU, Goods.ASIN, Goods.GoodsName, Order.ReceiverName, CStr(Goods.Count), ""}
                    If Order.OrderGoodsList.Count > 1 Then
                        Multiples.Add(Row)
                    Else
                        Singles.Add(Row)
                    End If
                Next
            Next
            PickingListPrintCount = Singles.Count + Multiples.Count

            Dim PickingList As New ArrayList(Singles)
            If Multiples.Count > 0 Then
                PickingList.Add(New String() {"", "", "複数注文", "", "", CStr(PickingListMultipleCount)})
                PickingList.AddRange(Multiples)
            End If

            startPrint()
            Print.PrintPickingList(PickingList, CellReport1, If(Parameters.PickingIndex = "棚コード", Parameters.PickingTanaWidth, 0))
            endPrint()
        Catch ex As Exception
            MsgBox(ex.ToString)
            ErrorLog(ex.ToString, False)
        End Try
    End Sub

    ''' <summary>宛名ラベル 印刷: the labels of every order whose label is not printed yet.</summary>
    Private Sub btnAddressLetterPrint_Click(sender As Object, e As EventArgs) Handles btnAddressLetterPrint.Click
        Try
            Dim Orders As New ArrayList
            For Each Order As ReportOrder In Sales.listOrders
                If Not Order.isShippingLavelPrint Then Orders.Add(Order)
            Next
            PrintLabels(Orders)
        Catch ex As Exception
            MsgBox(ex.ToString)
            ErrorLog(ex.ToString, False)
        End Try
    End Sub

    ''' <summary>ラベル再印刷: the labels of the orders selected in the order list, printed or not.</summary>
    Private Sub btnReLabel_Click(sender As Object, e As EventArgs) Handles btnReLabel.Click
        Try
            PrintLabels(New ArrayList(lstOrder.SelectedItems))
        Catch ex As Exception
            MsgBox(ex.ToString)
            ErrorLog(ex.ToString, False)
        End Try
    End Sub

    ''' <summary>
    ''' Prints the labels on the sheet set in the settings (8, 10, 12 or ゆうメール), from the position
    ''' chosen on the 宛名ラベル tab, and stores the orders that PrintLabel marked as printed.
    ''' </summary>
    Private Sub PrintLabels(Orders As ArrayList)
        If Orders.Count < 1 Then Exit Sub
        Dim Sheet As Integer = DataBase.dbEnvironment.Environment.OSLabelPrintSheet

        startPrint()
        Print.PrintLabel(rdbFirst.Checked, Orders, LabelStartPosition(Sheet), DataBase.dbEnvironment.Environment.OSMultiOrder, Sheet, CellReport1)
        endPrint()

        For Each Order As ReportOrder In Orders
            ReportOrder.update(Order.OrderID, Order.isDeliverySheetPrint, Order.isShippingLavelPrint, Order.isOrderMailSend, Order.isShippingMailSend, Order.ShippingMail, Order.ShippingMailTitle)
        Next
        Call Sales.init()
        SetHeaderInfo()
    End Sub

    ''' <summary>
    ''' The checked position button of the sheet: rdbRabel8n for 8 labels, RadioButton12n for 12,
    ''' RadioButton10n for 10 and ゆうメール; 1 when none of them is checked.
    ''' </summary>
    Private Function LabelStartPosition(Sheet As Integer) As Integer
        Dim Prefix As String = If(Sheet = 8, "rdbRabel8", If(Sheet = 12, "RadioButton12", "RadioButton10"))
        For Each Ctl As Control In LabelSheet8.Controls
            Dim Rdb As RadioButton = TryCast(Ctl, RadioButton)
            If Rdb IsNot Nothing AndAlso Rdb.Checked AndAlso Rdb.Name.StartsWith(Prefix) Then
                Return CInt(Rdb.Name.Substring(Prefix.Length))
            End If
        Next
        Return 1
    End Function

    ''' <summary>
    ''' 納品書 印刷: the sheets of the selected orders. 従来式 fills CellReport1 and shows the preview;
    ''' 新方式 draws each sheet with pd_PrintPage. テスト印刷 leaves the orders unprinted.
    ''' </summary>
    Private Sub btnPrint_Click(sender As Object, e As EventArgs) Handles btnPrint.Click
        Try
            If lstOrderSheet.SelectedItems.Count < 1 Then Exit Sub
            Dim Orders As New List(Of ReportOrder)
            For Each Order As ReportOrder In lstOrderSheet.SelectedItems
                Orders.Add(Order)
            Next

            If Parameters.NohinshoType <> "新方式" Then
                startPrint()
                For Each Order As ReportOrder In Orders
                    Dim strAddress As String = "", strHassoName As String = "", strBody As String = ""
                    Sales.getNohinsho(Order, strAddress, strHassoName, strBody)
                    Sales.Print(strAddress, strHassoName, strBody, False, Sales.getLabelCount(Order), CellReport1)
                Next
                endPrint()
            Else
                For Each Order As ReportOrder In Orders
                    PrintNohinsho(Order)
                Next
            End If

            If Not chkTestPrint.Checked Then
                For Each Order As ReportOrder In Orders
                    Order.isDeliverySheetPrint = True
                    ' As in Sales.BatchPrint: with the label on the sheet, the label is printed too.
                    If DataBase.dbEnvironment.Environment.OSMargePrint Then Order.isShippingLavelPrint = True
                    ReportOrder.update(Order.OrderID, Order.isDeliverySheetPrint, Order.isShippingLavelPrint, Order.isOrderMailSend, Order.isShippingMailSend, Order.ShippingMail, Order.ShippingMailTitle)
                Next
                Call Sales.init()
                SetHeaderInfo()
                OrderSheetDisp()
            End If
        Catch ex As Exception
            MsgBox(ex.ToString)
            ErrorLog(ex.ToString, False)
        End Try
    End Sub

    ''' <summary>
    ''' 新方式: one delivery sheet drawn by pd_PrintPage from the shared printing fields; sent to the
    ''' printer, or to the preview for テスト印刷.
    ''' </summary>
    Private Sub PrintNohinsho(Order As ReportOrder)
        Dim strAddress As String = "", strHassoName As String = "", strBody As String = ""
        Sales.getNohinsho(Order, strAddress, strHassoName, strBody)
        printingText = strBody
        printingAddress = strAddress
        printingHassoName = strHassoName
        printingPosition = 0
        printingLabelCount = Sales.getLabelCount(Order)
        If printFont IsNot Nothing Then printFont.Dispose()
        printFont = New Font("ＭＳ Ｐゴシック", 10)
        ' Each ASIN between the Code 39 start/stop characters; the markers in the text take them in order.
        AsinBarcodeList = Order.OrderGoodsList.Select(Function(g) "*" & g.ASIN & "*").ToArray()

        Using PD As New System.Drawing.Printing.PrintDocument
            AddHandler PD.PrintPage, AddressOf pd_PrintPage
            PD.DefaultPageSettings.Margins = New System.Drawing.Printing.Margins(Parameters.NohinshoMarginLeft, Parameters.NohinshoMarginLeft + 20, Parameters.NohinshoMarginTop, Parameters.NohinshoMarginTop)
            Dim pk As System.Drawing.Printing.PaperKind = If(Parameters.NohinshoSize = "A4", System.Drawing.Printing.PaperKind.A4,
                If(Parameters.NohinshoSize = "B5", System.Drawing.Printing.PaperKind.B5, System.Drawing.Printing.PaperKind.A5))
            For Each ps As System.Drawing.Printing.PaperSize In PD.PrinterSettings.PaperSizes
                If ps.Kind = pk Then PD.DefaultPageSettings.PaperSize = ps
            Next
            If chkTestPrint.Checked Then
                Using dlg As New PrintPreviewDialog
                    dlg.Document = PD
                    dlg.ShowDialog(Me)
                End Using
            Else
                PD.Print()
            End If
        End Using
    End Sub

    ''' <summary>一括印刷: every delivery sheet not printed yet, through Sales.BatchPrint.</summary>
    Private Sub btnBatchPrint_Click(sender As Object, e As EventArgs) Handles btnBatchPrint.Click
        Try
            Cursor = Cursors.WaitCursor
            Call Sales.BatchPrint()
            Call Sales.init()
            SetHeaderInfo()
            OrderSheetDisp()
        Catch ex As Exception
            MsgBox(ex.ToString)
            ErrorLog(ex.ToString, False)
        Finally
            Cursor = Cursors.Default
        End Try
    End Sub

    ''' <summary>納品書再印刷: the sheets of the orders selected in the order list, printed or not.</summary>
    Private Sub btnReOrderSheet_Click(sender As Object, e As EventArgs) Handles btnReOrderSheet.Click
        Try
            If lstOrder.SelectedItems.Count < 1 Then Exit Sub
            Cursor = Cursors.WaitCursor
            Call Sales.BatchPrint(New ArrayList(lstOrder.SelectedItems))
            Call Sales.init()
            SetHeaderInfo()
        Catch ex As Exception
            MsgBox(ex.ToString)
            ErrorLog(ex.ToString, False)
        Finally
            Cursor = Cursors.Default
        End Try
    End Sub
End Class
End Namespace
