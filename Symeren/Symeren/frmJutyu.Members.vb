Imports Symeren.DataBase

Namespace Symeren
Partial Public Class frmJutyu
    Inherits Form

    ' Text, address and sender of the delivery sheet that pd_PrintPage draws.
    Private Shared printingText As String = ""
    Private Shared printingAddress As String = ""
    Private Shared printingHassoName As String = ""

    Public Sub New(_MainFrm As frmMain)

        ' この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

        MainFrm = _MainFrm

    End Sub

    ''' <summary>
    ''' Shows how many orders wait in each step: all orders, delivery sheet not printed, address
    ''' label not printed, confirmation mail not sent, shipping mail not sent, shipping notice, held.
    ''' </summary>
    Private Sub SetHeaderInfo()
        Dim orders As List(Of ReportOrder) = Sales.listOrders
        txtRecMail.Text = CStr(orders.Count)
        txtOrderSheetPrint.Text = CStr(orders.Where(Function(o) Not o.isDeliverySheetPrint).Count())
        txtAddressLetter.Text = CStr(orders.Where(Function(o) Not o.isShippingLavelPrint).Count())
        txtOrderConfirm.Text = CStr(orders.Where(Function(o) o.isDeliverySheetPrint And Not o.isOrderMailSend).Count())
        txtDeliveryAttention.Text = CStr(orders.Where(Function(o) o.isOrderMailSend And Not o.isShippingMailSend).Count())
        txtSyukaTuti.Text = CStr(orders.Where(Function(o) o.isShippingMailSend).Count())
        txtSuspended.Text = CStr(Sales.listSuspended.Count)
    End Sub

    ''' <summary>
    ''' The carrier set as default in the settings (Environment.DeliveryMailDefault, 1-based like
    ''' the carrier combo), or "" when the combo has no such entry.
    ''' </summary>
    Private Function getDefaultShippmentCompany() As String
        Dim no As Integer
        If Integer.TryParse(dbEnvironment.Environment.DeliveryMailDefault, no) AndAlso no >= 1 AndAlso no <= cmbShippmentCompany.Items.Count Then
            Return CStr(cmbShippmentCompany.Items(no - 1))
        End If
        Return ""
    End Function

    ''' <summary>
    ''' Keys of every order list: Ctrl+A selects all; Shift+Up/Down extends the selection by one
    ''' row above the first or below the last selected row.
    ''' </summary>
    Private Sub lst_KeyDown(sender As Object, e As KeyEventArgs) Handles lstOrder.KeyDown, lstOrderSheet.KeyDown, lstConfirm.KeyDown, lstShippingMail.KeyDown, lstSyukaTuti.KeyDown
        Dim lst As ListBox = TryCast(sender, ListBox)
        If lst Is Nothing Then
            lst = {lstOrder, lstOrderSheet, lstConfirm, lstShippingMail, lstSyukaTuti}.FirstOrDefault(Function(l) l.Focused)
        End If
        If lst Is Nothing OrElse lst.SelectionMode = SelectionMode.None OrElse lst.Items.Count = 0 Then Return

        If e.KeyCode = Keys.A AndAlso e.Control AndAlso lst.SelectionMode <> SelectionMode.One Then
            lst.BeginUpdate()
            For i As Integer = 0 To lst.Items.Count - 1
                lst.SetSelected(i, True)
            Next
            lst.EndUpdate()
            e.Handled = True
        ElseIf e.Shift AndAlso (e.KeyCode = Keys.Up OrElse e.KeyCode = Keys.Down) AndAlso lst.SelectionMode <> SelectionMode.One Then
            If lst.SelectedIndices.Count = 0 Then
                lst.SetSelected(0, True)
            ElseIf e.KeyCode = Keys.Up Then
                Dim first As Integer = lst.SelectedIndices(0)
                If first > 0 Then lst.SetSelected(first - 1, True)
            Else
                Dim last As Integer = lst.SelectedIndices(lst.SelectedIndices.Count - 1)
                If last < lst.Items.Count - 1 Then lst.SetSelected(last + 1, True)
            End If
            e.Handled = True
        End If
    End Sub

    ''' <summary>Reloads the orders and refreshes the counts and the list of the tab shown.</summary>
    Private Sub tbcSelles_Click(sender As Object, e As EventArgs) Handles tbcSelles.Click
        Call Sales.init()
        SetHeaderInfo()
        Select Case True
            Case tbcSelles.SelectedTab Is tbpOrderMail
                OrderMailDisp()
            Case tbcSelles.SelectedTab Is tbpOrderSheet
                OrderSheetDisp()
            Case tbcSelles.SelectedTab Is tbpOrderConfirm
                OrderConfirmDisp()
            Case tbcSelles.SelectedTab Is tbpDeliveryAttention
                ShippingMailDisp()
            Case tbcSelles.SelectedTab Is tbpSyukkaTuti
                SyukaTutiDisp()
            Case tbcSelles.SelectedTab Is tbpReserveAnOrder
                ReserveAnOrderDisp()
        End Select
    End Sub

    ''' <summary>Lists every order not on hold and shows the selected one in full.</summary>
    Private Sub OrderMailDisp()
        FillOrderList(lstOrder, Function(report) True)
        If lstOrder.SelectedItem Is Nothing Then
            txtMailBody.Text = ""
        Else
            txtMailBody.Text = CType(lstOrder.SelectedItem, ReportOrder).TostringAll()
        End If
    End Sub

    ''' <summary>Lists the orders whose delivery sheet is not printed yet and shows the selected sheet.</summary>
    Private Sub OrderSheetDisp()
        FillOrderList(lstOrderSheet, Function(report) Not report.isDeliverySheetPrint)
        If lstOrderSheet.SelectedItem Is Nothing Then
            txtOrderSheet.Text = ""
        Else
            Dim strAddress As String = "", strHassoName As String = "", strBody As String = ""
            Sales.getNohinsho(CType(lstOrderSheet.SelectedItem, ReportOrder), strAddress, strHassoName, strBody)
            txtOrderSheet.Text = strBody
        End If
    End Sub

    ''' <summary>
    ''' Fills the list with the orders of Sales.listOrders that it shows, and selects the order selected
    ''' before (NowSelectOrder, taken again from the fresh list), else the first.
    ''' </summary>
    Private Sub FillOrderList(lst As ListBox, shows As Func(Of ReportOrder, Boolean))
        lst.BeginUpdate()
        lst.Items.Clear()
        For Each report As ReportOrder In Sales.listOrders
            If shows(report) Then
                If (Not NowSelectOrder Is Nothing AndAlso report.OrderID = NowSelectOrder.OrderID) Then
                    NowSelectOrder = report
                End If
                lst.Items.Add(report)
            End If
        Next
        lst.EndUpdate()
        If (Not NowSelectOrder Is Nothing AndAlso lst.Items.Contains(NowSelectOrder)) Then
            lst.SelectedItem = NowSelectOrder
        ElseIf lst.Items.Count > 0 Then
            lst.SelectedIndex = 0
        End If
    End Sub
End Class
End Namespace
