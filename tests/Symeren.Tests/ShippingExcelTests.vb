Imports NPOI.XSSF.UserModel
Imports Symeren.CoreComponent.DataModel
Imports Symeren.CoreComponent.Excel

' frmJutyu's 出荷票Excel button saves the shipped orders with ShippingExcelCreator.ExportSheet.
Public Class ShippingExcelTests
    <Fact>
    Public Sub ExportSheetWritesOneRowPerOrder()
        ' A fresh file name in the temp folder for each run, so runs never share or overwrite an
        ' output file.
        Dim file As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N") & ".xlsx")
        Dim list As New List(Of ShippingReport) From {
            New ShippingReport With {.Title = "本のタイトル", .ShippingName = "山田 太郎", .ShippingNo = "1234-5678-9012", .ListingPrice = "1280", .LandedPrice = "1088"},
            New ShippingReport With {.Title = "CD", .ShippingName = "佐藤 花子", .ShippingNo = "", .ListingPrice = "500", .LandedPrice = "425"}}
        Try
            ShippingExcelCreator.ExportSheet(list, file)
            Using fs As New FileStream(file, FileMode.Open, FileAccess.Read)
                Dim sheet = New XSSFWorkbook(fs).GetSheetAt(0)
                ' LastRowNum is zero-based: a header in row 0 plus the two orders in rows 1 and 2
                ' gives 2.
                Assert.Equal(2, sheet.LastRowNum)
                Assert.Equal("本のタイトル", sheet.GetRow(1).GetCell(0).StringCellValue)
                Assert.Equal("山田 太郎", sheet.GetRow(1).GetCell(1).StringCellValue)
                Assert.Equal("1234-5678-9012", sheet.GetRow(1).GetCell(2).StringCellValue)
                ' The prices go in as strings but are read back as numeric cells, so the export
                ' converts them to numbers.
                Assert.Equal(1280.0, sheet.GetRow(1).GetCell(3).NumericCellValue)
                Assert.Equal(425.0, sheet.GetRow(2).GetCell(4).NumericCellValue)
            End Using
        Finally
            ' The file is removed even when an assertion fails, and only if it was made.
            If IO.File.Exists(file) Then IO.File.Delete(file)
        End Try
    End Sub
End Class
