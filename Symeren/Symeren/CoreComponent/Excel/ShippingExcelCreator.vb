Imports System.IO
Imports NPOI.SS.UserModel
Imports NPOI.XSSF.UserModel
Imports Symeren.CoreComponent.DataModel

Namespace Symeren.CoreComponent.Excel
''' <summary>Writes the shipping list as one .xlsx sheet (NPOI): a header row, then one row per order.</summary>
Public Class ShippingExcelCreator
    ''' <summary>
    ''' Column titles of the header row. Their count also sets how many columns get auto-sized, so a
    ''' new column needs its title added here.
    ''' </summary>
    Private Shared ReadOnly Headers As String() = {"商品名", "お届け先", "お問い合わせ番号", "販売価格", "受取金額"}

    Public Shared Sub ExportSheet(list As List(Of ShippingReport), fileName As String)
        Dim book As New XSSFWorkbook()
        Dim sheet As ISheet = book.CreateSheet("出荷票")
        Dim header As IRow = sheet.CreateRow(0)
        For c As Integer = 0 To Headers.Length - 1
            header.CreateCell(c).SetCellValue(Headers(c))
        Next
        Dim r As Integer = 1
        For Each item As ShippingReport In list
            Dim row As IRow = sheet.CreateRow(r)
            row.CreateCell(0).SetCellValue(item.Title)
            row.CreateCell(1).SetCellValue(item.ShippingName)
            row.CreateCell(2).SetCellValue(item.ShippingNo)
            ' Prices go through SetNumber so that Excel can sum them as numbers. For example,
            ' "1980" becomes the number 1980. Text that Double.TryParse rejects under the current
            ' culture stays text.
            SetNumber(row.CreateCell(3), item.ListingPrice)
            SetNumber(row.CreateCell(4), item.LandedPrice)
            r += 1
        Next
        For c As Integer = 0 To Headers.Length - 1
            sheet.AutoSizeColumn(c)
        Next
        ' FileMode.Create replaces any existing file at fileName. The Using block closes the
        ' stream even when book.Write throws.
        Using fs As New FileStream(fileName, FileMode.Create, FileAccess.Write)
            book.Write(fs)
        End Using
    End Sub

    Private Shared Sub SetNumber(cell As ICell, text As String)
        Dim value As Double
        If Double.TryParse(text, value) Then
            cell.SetCellValue(value)
        Else
            cell.SetCellValue(text)
        End If
    End Sub
End Class
End Namespace
