Option Strict On
Imports System.Web

Namespace Symeren
''' <summary>
''' Writes one delivery-sheet page through a VBReport spreadsheet control.
''' </summary>
Public Class DeliverySheetPrint

    ''' <summary>
    ''' The template sheet is picked by label count. A count above 1 uses 納品書2, exactly 1 uses 納品書1,
    ''' and 0 or a negative count uses 納品書0. For example, 3 labels selects 納品書2.
    ''' </summary>
    Public Shared Sub Print(ByVal strAddress As String, ByVal strName As String, ByVal strBody As String, ByVal isAuto As Boolean, ByVal intLabelCount As Integer, ByVal XlsReport As UserControl)
        Dim strLabelIndex As Integer
        If intLabelCount > 1 Then
            strLabelIndex = 2
        ElseIf intLabelCount = 1 Then
            strLabelIndex = 1
        Else
            strLabelIndex = 0
        End If
        Dim strSheetName As String = "納品書" + CStr(strLabelIndex)
        ' XlsReport must actually be an XlsReportCtrl, or every CType throws. Page.Begin has to
        ' come before the cell writes and Page.End after them.
        CType(XlsReport, VBReport.XlsReportCtrl.XlsReportCtrl).Page.Begin(strSheetName, "1")

        CType(XlsReport, VBReport.XlsReportCtrl.XlsReportCtrl).Cell("**address").Value = strAddress
        CType(XlsReport, VBReport.XlsReportCtrl.XlsReportCtrl).Cell("**name").Value = strName
        CType(XlsReport, VBReport.XlsReportCtrl.XlsReportCtrl).Cell("**Body").Value = strBody
        CType(XlsReport, VBReport.XlsReportCtrl.XlsReportCtrl).Page.Attr.Center = CType(0, VBReport.XlsReportCtrl.xlPageCenter)
        CType(XlsReport, VBReport.XlsReportCtrl.XlsReportCtrl).Page.End()
    End Sub
End Class
End Namespace
