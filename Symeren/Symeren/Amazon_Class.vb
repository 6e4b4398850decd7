' Parses an XML inventory-supply response into typed records. The response class keeps the raw
' body, loads it as XML and turns each element named member, in document order, into one record.
' Each record reads its fields from the first descendant with the matching tag name and falls back
' to zero for empty quantities. A separate comparer orders strings by ordinal character codes.
Namespace Symeren

#Region "Module"
    Class ParamComparer
        Implements IComparer(Of [String])

        ''' <summary>
        ''' Ordinal comparison ignores culture, so for example "B" sorts before "a" because
        ''' uppercase code points are lower.
        ''' </summary>
        Public Function Compare(p1 As [String], p2 As [String]) As Integer Implements IComparer(Of [String]).Compare
            Return [String].CompareOrdinal(p1, p2)
        End Function
    End Class



#End Region

#Region "MWS FBA Stock"
#Region "get list inventory"

#Region "list inventory"
    Public Class ListInventorySupplyResponse
        Public responseBody As String
        Public InventorySupply As List(Of ListInventorySupply) = New List(Of ListInventorySupply)
        Sub New(_responseBody As String, input As String)
            Dim Pattern As New System.Text.RegularExpressions.Regex("[a-zA-Z0-9]{10,10}")
            If input.Trim.Length = 10 Then
                Pattern.IsMatch(input)
            End If
            Me.responseBody = _responseBody
            Dim xmlDoc As Xml.XmlDocument = New Xml.XmlDataDocument
            ' Malformed XML makes LoadXml throw, so no list is built.
            xmlDoc.LoadXml(_responseBody)

            ' GetElementsByTagName matches member elements at any depth, so nested ones are
            ' included too.
            For Each result As Xml.XmlElement In xmlDoc.GetElementsByTagName("member")
                Dim _result As New ListInventorySupply(result)

                Dim a = InventorySupply.Count
                InventorySupply.Add(_result)
            Next
        End Sub
    End Class
    Public Class ListInventorySupply
        Public SellerSKU As String
        Public TotalSupplyQuantity As Integer
        Public ASIN As String
        Public FNSKU As String
        Public Condition As String
        Public InStockSupplyQuantity As Integer
        Sub New()

        End Sub
        Sub New(result As Xml.XmlElement)
            SellerSKU = result.GetElementsByTagName("SellerSKU")(0).InnerText
            ' An empty quantity becomes 0, but non-numeric text makes CInt throw, and a missing
            ' tag fails on the indexed lookup.
            If result.GetElementsByTagName("TotalSupplyQuantity")(0).InnerText Is Nothing OrElse result.GetElementsByTagName("TotalSupplyQuantity")(0).InnerText = "" Then
                TotalSupplyQuantity = 0
            Else
                TotalSupplyQuantity = CInt(result.GetElementsByTagName("TotalSupplyQuantity")(0).InnerText)
            End If

            ASIN = result.GetElementsByTagName("ASIN")(0).InnerText
            FNSKU = result.GetElementsByTagName("FNSKU")(0).InnerText
            Condition = result.GetElementsByTagName("Condition")(0).InnerText
            If result.GetElementsByTagName("InStockSupplyQuantity")(0).InnerText Is Nothing OrElse result.GetElementsByTagName("InStockSupplyQuantity")(0).InnerText = "" Then
                InStockSupplyQuantity = 0
            Else
                InStockSupplyQuantity = CInt(result.GetElementsByTagName("InStockSupplyQuantity")(0).InnerText)
            End If
        End Sub
    End Class
#End Region
#End Region


#End Region

End Namespace
