Namespace Symeren
''' <summary>
''' The fields of one line of another tool's export, as frmAmtsToSymeren reads them. Each record
''' takes the line split into its fields; empty or non-numeric numbers read as 0.
''' </summary>
Friend Module ImportField
    Friend Function Text(word As String(), index As Integer) As String
        If index >= word.Length Then Return ""
        Return word(index).Trim().Trim(""""c)
    End Function

    Friend Function Number(word As String(), index As Integer) As Integer
        Dim value As Double
        If Double.TryParse(Text(word, index).Replace(",", ""), value) Then Return CInt(value)
        Return 0
    End Function

    Friend Function Flag(word As String(), index As Integer) As Boolean
        Dim t As String = Text(word, index)
        Return t = "1" OrElse String.Equals(t, "True", StringComparison.OrdinalIgnoreCase)
    End Function

    Friend Function Day(word As String(), index As Integer) As Date
        Dim value As Date
        If Date.TryParse(Text(word, index), value) Then Return value
        Return Now.Date
    End Function
End Module

''' <summary>
''' A line of an AMTS-Premium listing export (tab-separated, at least 25 fields): SKU, ASIN, title,
''' product group, condition, comment, listing price, purchase price, quantity, listing date,
''' ranking at listing, current ranking, ships abroad, lower limit, upper limit, no price change.
''' </summary>
Public Class AmtsPremium
    Public SKU, ASIN, Title, ProductGroup, Comment As String
    Public Condition, SyuppinKakaku, Siire, SyuppinnSu, SyuppinRanking, GenzaiRanking, Kaigai, Kagen, Jogen As Integer
    Public SyuppinBi As Date
    Public isNotPriceChange As Boolean

    Public Sub New(word As String())
        SKU = Text(word, 0)
        ASIN = Text(word, 1)
        Title = Text(word, 2)
        ProductGroup = Text(word, 3)
        Condition = Number(word, 4)
        Comment = Text(word, 5)
        SyuppinKakaku = Number(word, 6)
        Siire = Number(word, 7)
        SyuppinnSu = Number(word, 8)
        SyuppinBi = Day(word, 9)
        SyuppinRanking = Number(word, 10)
        GenzaiRanking = Number(word, 11)
        Kaigai = Number(word, 12)
        Kagen = Number(word, 13)
        Jogen = Number(word, 14)
        isNotPriceChange = Flag(word, 15)
    End Sub
End Class

''' <summary>
''' A line of a GAGA listing export (comma-separated, at least 20 fields): SKU, genre, ranking,
''' purchase price, listing price, lower limit, upper limit, no price change.
''' </summary>
Public Class GAGA
    Public SKU, Genre As String
    Public Rank, Siire, SyuppinKakaku, Kagen, Jogen As Integer
    Public isNotPriceChange As Boolean

    Public Sub New(word As String())
        SKU = Text(word, 0)
        Genre = Text(word, 1)
        Rank = Number(word, 2)
        Siire = Number(word, 3)
        SyuppinKakaku = Number(word, 4)
        Kagen = Number(word, 5)
        Jogen = Number(word, 6)
        isNotPriceChange = Flag(word, 7)
    End Sub
End Class

''' <summary>A line of a 6Plan (APC-PRO) export (tab-separated, at least 13 fields): SKU, purchase price.</summary>
Public Class SixPlan
    Public SKU As String
    Public Siirene As Integer

    Public Sub New(word As String())
        SKU = Text(word, 0)
        Siirene = Number(word, 1)
    End Sub
End Class
End Namespace
