Imports Symeren

' frmAmtsToSymeren turns each line of another tool's export into a record (New X(word)) and
' writes the record's values into the goods table.
Public Class ImportRecordTests
    <Fact>
    Public Sub AmtsPremiumLineGivesTheGoodsValues()
        ' The first field starts with an LF, as a CRLF file split on CR leaves it, yet SKU still
        ' reads SKU-9; the nine padding fields bring the 16 given ones to 25.
        Dim line As String = vbLf & "SKU-9" & vbTab & "4001234567" & vbTab & "本のタイトル" & vbTab & "Book" & vbTab & "2" & vbTab &
            "美品です" & vbTab & "1,280" & vbTab & "300" & vbTab & "1" & vbTab & "2024/05/06" & vbTab & "12000" & vbTab & "8000" & vbTab &
            "1" & vbTab & "900" & vbTab & "5000" & vbTab & "1" & String.Concat(Enumerable.Repeat(vbTab & "x", 9))
        Dim word As String() = line.Split(vbTab)
        Assert.True(word.Length >= 25)
        Dim r As New AmtsPremium(word)
        Assert.Equal("SKU-9", r.SKU)
        Assert.Equal("4001234567", r.ASIN)
        Assert.Equal("本のタイトル", r.Title)
        Assert.Equal("Book", r.ProductGroup)
        Assert.Equal(2, r.Condition)
        Assert.Equal("美品です", r.Comment)
        ' The price field "1,280" has a thousands comma and still reads as 1280.
        Assert.Equal(1280, r.SyuppinKakaku)
        Assert.Equal(300, r.Siire)
        Assert.Equal(1, r.SyuppinnSu)
        Assert.Equal(New Date(2024, 5, 6), r.SyuppinBi)
        Assert.Equal(12000, r.SyuppinRanking)
        Assert.Equal(8000, r.GenzaiRanking)
        Assert.Equal(1, r.Kaigai)
        Assert.Equal(900, r.Kagen)
        Assert.Equal(5000, r.Jogen)
        ' The last given field is 1, and isNotPriceChange comes out True.
        Assert.True(r.isNotPriceChange)
    End Sub

    <Fact>
    Public Sub GagaLineGivesTheGoodsValues()
        ' The quoted first field loses its quotes, and the twelve trailing commas give 8 + 12 = 20
        ' fields. The field after 上限 is 0, so isNotPriceChange is False.
        Dim word As String() = ("""G-1"",CD,4500,200,980,700,3000,0" & String.Concat(Enumerable.Repeat(",", 12))).Split(","c)
        Assert.True(word.Length >= 20)
        Dim r As New GAGA(word)
        Assert.Equal("G-1", r.SKU)
        Assert.Equal("CD", r.Genre)
        Assert.Equal(4500, r.Rank)
        Assert.Equal(200, r.Siire)
        Assert.Equal(980, r.SyuppinKakaku)
        Assert.Equal(700, r.Kagen)
        Assert.Equal(3000, r.Jogen)
        Assert.False(r.isNotPriceChange)
    End Sub

    <Fact>
    Public Sub SixPlanLineGivesSkuAndPurchasePrice()
        ' The 6Plan file is split on LF only, so a CRLF file leaves a CR on the last field.
        Dim word As String() = ("P-7" & vbTab & "450" & String.Concat(Enumerable.Repeat(vbTab & "-", 11)) & vbCr).Split(vbTab)
        ' The CR sits on the thirteenth field only, so the SKU and purchase price, read from the
        ' first two fields, are unaffected.
        Dim r As New SixPlan(word)
        Assert.Equal("P-7", r.SKU)
        Assert.Equal(450, r.Siirene)
    End Sub

    <Fact>
    Public Sub EmptyOrTextNumbersReadAsZero()
        ' One 13-field line feeds both records: the empty second field and the "abc" fields read
        ' as 0 without an exception.
        Dim word As String() = ("S" & vbTab & "" & String.Concat(Enumerable.Repeat(vbTab & "abc", 12))).Split(vbTab)
        Assert.Equal(0, New SixPlan(word).Siirene)
        Assert.Equal(0, New AmtsPremium(word).SyuppinKakaku)
    End Sub
End Class
