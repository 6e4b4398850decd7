' Holds one listing record parsed from a single tab-separated line and exposes each column through
' a read/write property. The constructor reads twelve columns by fixed position and substitutes
' defaults where price, quantity, date, ID type or stock can't be parsed. ToString pads the title
' so SKUs line up in a fixed-width list. Stock is kept as an integer but read and written as a
' string.
Namespace Symeren
Public Class AmazonGoods
    Private strTitle As String
    Private strExhibitId As String
    Private strSKU As String
    Private intPrice As Integer
    Private intQuantity As Integer
    Private datExhibitDate As DateTime
    Private intProductIdType As Integer
    Private strCommment As String
    Private intCondition As Integer
    Private strOverSeaShip As String
    Private strProductid As String
    Private intStock As Integer

    Public Sub New(Line As String)
        ' The line needs at least 12 tab-separated columns (indices 0 to 11). A shorter line
        ' throws IndexOutOfRangeException here in the constructor.
        Dim TempStr() As String = Split(Line, vbTab)
        strTitle = TempStr(0)
        strExhibitId = TempStr(1)
        strSKU = TempStr(2)
        ' A non-numeric price becomes 0, but a non-numeric quantity becomes 1. For example, "abc"
        ' in column 4 gives Quantity 1.
        If IsNumeric(TempStr(3)) = True Then
            intPrice = CInt(TempStr(3))
        Else
            intPrice = 0
        End If
        If IsNumeric(TempStr(4)) = True Then
            intQuantity = CInt(TempStr(4))
        Else
            intQuantity = 1
        End If

        ' Only the text before the first space is parsed, so a date followed by a time keeps just
        ' the date. An unparseable value becomes today's date at midnight.
        If IsDate(Split(TempStr(5), " ", -1, CompareMethod.Text)(0)) = True Then
            datExhibitDate = CDate(Split(TempStr(5), " ", -1, CompareMethod.Text)(0))
        Else
            datExhibitDate = CDate(Now.ToShortDateString)
        End If

        If IsNumeric(TempStr(6)) = True Then
            intProductIdType = CInt(TempStr(6))
        Else
            intProductIdType = 1    'JAN
        End If
        strCommment = TempStr(7)
        ' Condition has no fallback, so a non-numeric column 8 makes CInt throw.
        intCondition = CInt(TempStr(8))
        strOverSeaShip = TempStr(9)
        ' Only the product ID is trimmed. The other text columns keep any surrounding spaces.
        strProductid = TempStr(10).Trim
        If IsNumeric(TempStr(11)) = True Then
            intStock = CInt(TempStr(11))
        Else
            intStock = 0
        End If

    End Sub

    Public Overrides Function ToString() As String
        ' A title shorter than 65 characters is padded with spaces to 65, and a longer one is left
        ' whole. So "Pen" is followed by 62 spaces and then the SKU, while a 70-character title
        ' pushes its SKU further right.
        Dim tempChar As Char = Convert.ToChar(" ")
        Return (strTitle.PadRight(65, tempChar)) & strSKU

    End Function

    Public Property Title() As String
        Get
            Title = strTitle
        End Get
        Set(value As String)
            strTitle = value
        End Set
    End Property

    Public Property ExhibitId() As String
        Get
            ExhibitId = strExhibitId
        End Get
        Set(value As String)
            strExhibitId = value
        End Set
    End Property

    Public Property SKU() As String
        Get
            SKU = strSKU
        End Get
        Set(value As String)
            strSKU = value
        End Set
    End Property

    Public Property Price() As Integer
        Get
            Price = intPrice
        End Get
        Set(value As Integer)
            intPrice = value
        End Set
    End Property

    Public Property Quantity() As Integer
        Get
            Quantity = intQuantity
        End Get
        Set(value As Integer)
            intQuantity = value
        End Set
    End Property

    Public Property ExhibitDate() As DateTime
        Get
            ExhibitDate = datExhibitDate
        End Get
        Set(value As DateTime)
            datExhibitDate = value
        End Set
    End Property

    Public Property ProductIdType() As Integer
        Get
            ProductIdType = intProductIdType
        End Get
        Set(value As Integer)
            intProductIdType = value
        End Set
    End Property

    Public Property Comment() As String
        Get
            Comment = strCommment
        End Get
        Set(value As String)
            strCommment = value
        End Set
    End Property

    Public Property Condition() As Integer
        Get
            Condition = intCondition
        End Get
        Set(value As Integer)
            intCondition = value
        End Set
    End Property

    Public Property OverSeaShip() As String
        Get
            OverSeaShip = strOverSeaShip
        End Get
        Set(value As String)
            strOverSeaShip = value
        End Set
    End Property

    Public Property ProductId() As String
        Get
            ProductId = strProductid
        End Get
        Set(value As String)
            strProductid = value
        End Set
    End Property


    ''' <summary>
    ''' The getter returns the integer as text. The setter converts with CInt, so a non-numeric
    ''' string throws InvalidCastException.
    ''' </summary>
    Public Property Stock() As String
        Get
            Stock = CStr(intStock)
        End Get
        Set(value As String)
            intStock = CInt(value)
        End Set
    End Property

End Class
End Namespace
