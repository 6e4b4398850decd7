Imports Symeren.CoreComponent.Text

' frmFBADataImport reads a listing report in the encoding CharCode.DetectFileEncoding tells.
Public Class CharCodeTests
    Private Const Sample As String = "出品詳細レポート	SKU-001	日本語のタイトル"

    ''' <summary>
    ''' DetectFileEncoding takes a path, so the bytes go through a temporary file, which the Finally
    ''' deletes even when detection throws.
    ''' </summary>
    Private Shared Function Detect(bytes As Byte()) As Encoding
        Dim path As String = IO.Path.GetTempFileName()
        Try
            File.WriteAllBytes(path, bytes)
            Return CharCode.DetectFileEncoding(path)
        Finally
            File.Delete(path)
        End Try
    End Function

    <Theory>
    <InlineData("utf-8-bom", 65001)>
    <InlineData("utf-8", 65001)>
    <InlineData("utf-16", 1200)>
    <InlineData("utf-16BE", 1201)>
    <InlineData("shift_jis", 932)>
    <InlineData("euc-jp", 51932)>
    <InlineData("iso-2022-jp", 50220)>
    Public Sub TellsTheEncodingAndTheTextReadsBack(name As String, codePage As Integer)
        ' The two UTF-8 cases are built by hand so that one has a byte-order mark and one does
        ' not; the plain one must be told from its bytes alone.
        Dim enc As Encoding = If(name = "utf-8-bom", New UTF8Encoding(True), If(name = "utf-8", New UTF8Encoding(False), Encoding.GetEncoding(name)))
        ' The preamble puts a byte-order mark on the UTF-16 cases; Shift_JIS, EUC-JP and
        ' ISO-2022-JP have none, so they are told by content only.
        Dim bytes As Byte() = enc.GetPreamble().Concat(enc.GetBytes(Sample)).ToArray()
        Dim found As Encoding = Detect(bytes)
        Assert.Equal(codePage, found.CodePage)
        Dim path As String = IO.Path.GetTempFileName()
        Try
            File.WriteAllBytes(path, bytes)
            ' Reading back with the encoding found checks that the text decodes exactly, not just
            ' that the code page matches.
            Using sr As New StreamReader(path, found)
                Assert.Equal(Sample, sr.ReadToEnd())
            End Using
        Finally
            File.Delete(path)
        End Try
    End Sub

    <Fact>
    Public Sub PlainAsciiReadsAsUtf8()
        ' Pure ASCII bytes are also valid in the other encodings tested; the rule checked is that
        ' they come back as UTF-8.
        Assert.Equal(65001, Detect(Encoding.ASCII.GetBytes("sku,price" & vbCrLf & "A-1,100")).CodePage)
    End Sub
End Class
