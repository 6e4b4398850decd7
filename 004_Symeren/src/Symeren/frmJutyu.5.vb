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

    Private Sub CellReport1_SectionNewPage(sender As Object, e As SectionNewPageEventArgs)
        ' Read on every new page, so a job that crosses midnight can show different dates on
        ' different pages.
        Dim dtmToday As DateTime = Now()
        ' Only the first character of the weekday name is kept, giving "yyyy/MM/dd (X)".
        e.Header.Cell("**Date").Value = dtmToday.ToString("yyyy/MM/dd") & " (" & WeekdayName(Weekday(dtmToday)).Substring(0, 1) & ")"
    End Sub


    Private Sub CellReport1_SectionEndPage(sender As Object, e As SectionEndPageEventArgs)
        e.Footer.Cell("**Page").Value = e.PageNo
        e.Footer.Cell("B9").Attr.Box(BoxType.Ltc, BorderStyle.Thin, xlColor.Black)
    End Sub
End Class
End Namespace
