Namespace Symeren.DataBase
''' <summary>
''' Shared helpers that map between the customer table and Customer objects by building SQL text and
''' passing it to UtilSymeren.ReadDB or WriteDB; they hold no state of their own.
''' </summary>
Public Class dbCustomer

    ''' <summary>
    ''' Returns a new Customer even when ReadDB returns Nothing, so callers get an object with unset
    ''' fields rather than Nothing.
    ''' </summary>
    Public Shared Function getCustomer(ByVal intCustomerId As Integer) As Customer

        '受け取ったCustomerIDの顧客情報を返す

        Dim retCustomer As New Customer

        ' The ID is an Integer, so it is concatenated without quotes or escaping.
        Dim strQuery = "Select * From customer where CustomerId = " & intCustomerId

        Dim i As System.Data.DataSet = UtilSymeren.ReadDB(strQuery, "customer")

        If i Is Nothing = False Then

            ' Columns are read by position 0 to 9, so the customer table's column order must match
            ' this mapping. Any DBNull becomes an empty string.
            retCustomer.CustomerID = IIf(IsDBNull(i.Tables(0).Rows(0)(0)), "", i.Tables(0).Rows(0)(0))
            retCustomer.CustomerName = IIf(IsDBNull(i.Tables(0).Rows(0)(1)), "", i.Tables(0).Rows(0)(1))
            retCustomer.MailAddress = IIf(IsDBNull(i.Tables(0).Rows(0)(2)), "", i.Tables(0).Rows(0)(2))
            retCustomer.PostNo = IIf(IsDBNull(i.Tables(0).Rows(0)(3)), "", i.Tables(0).Rows(0)(3))
            retCustomer.Pref = IIf(IsDBNull(i.Tables(0).Rows(0)(4)), "", i.Tables(0).Rows(0)(4))
            retCustomer.City = IIf(IsDBNull(i.Tables(0).Rows(0)(5)), "", i.Tables(0).Rows(0)(5))
            retCustomer.Address1 = IIf(IsDBNull(i.Tables(0).Rows(0)(6)), "", i.Tables(0).Rows(0)(6))
            retCustomer.Address2 = IIf(IsDBNull(i.Tables(0).Rows(0)(7)), "", i.Tables(0).Rows(0)(7))
            retCustomer.Address3 = IIf(IsDBNull(i.Tables(0).Rows(0)(8)), "", i.Tables(0).Rows(0)(8))
            retCustomer.Country = IIf(IsDBNull(i.Tables(0).Rows(0)(9)), "", i.Tables(0).Rows(0)(9))

            i.Dispose()

        End If

        Return retCustomer

    End Function

    ''' <summary>
    ''' Returns 0 when the address is blank or ReadDB returns Nothing, so 0 acts as the "not found"
    ''' value.
    ''' </summary>
    Public Shared Function getCustomerId(ByVal MailAddress As String) As Integer

        '顧客のメールアドレスから顧客のＩＤを返す

        Dim intCustomerId = 0
        ' Trim makes an all-space address count as blank, so no query is run for it.
        If MailAddress.Trim = "" Then Return intCustomerId

        Dim strQuery As String
        ' Each single quote is doubled to stay inside the SQL literal, so a'b becomes 'a''b'.
        strQuery = "SELECT customer.CustomerId FROM customer WHERE customer.MailAddress='" & Replace(MailAddress, "'", "''") & "'"
        Dim i As System.Data.DataSet = UtilSymeren.ReadDB(strQuery, "customer")

        If i Is Nothing = False Then
            ' Only the first column of the first row is used. If several rows match, whichever
            ' comes first is returned.
            intCustomerId = i.Tables(0).Rows(0)(0)
        End If

        Return intCustomerId

    End Function

    Public Shared Function getCustomerId2(ByVal strCustomerName As String) As Integer

        '顧客名から顧客のＩＤを返す

        Dim intCustomerId = 0

        Dim strQuery As String
        ' Unlike getCustomerId, a blank name is not screened out, so the query still runs with an
        ' empty literal.
        strQuery = "SELECT customer.CustomerId FROM customer WHERE customer.CustomerName='" & Replace(strCustomerName, "'", "''") & "'"
        Dim i As System.Data.DataSet = UtilSymeren.ReadDB(strQuery, "customer")

        If i Is Nothing = False Then
            intCustomerId = i.Tables(0).Rows(0)(0)
        End If

        Return intCustomerId

    End Function

    Public Shared Sub UpdateCustomer(ByVal objCustomer As Customer)

        '顧客情報の更新

        With objCustomer

            Dim strQuery As String
            ' CustomerID only selects the row and is never updated. CInt throws on a non-numeric
            ' ID before WriteDB is called.
            strQuery = "Update customer" & _
                        " Set [CustomerName] = '" & Replace(.CustomerName, "'", "''") & "'" & _
                            ",[MailAddress] = '" & Replace(.MailAddress, "'", "''") & "'" & _
                            ",[PostNo] = '" & Replace(.PostNo, "'", "''") & "'" & _
                            ",[Pref] = '" & Replace(.Pref, "'", "''") & "'" & _
                            ",[City] = '" & Replace(.City, "'", "''") & "'" & _
                            ",[Address1] = '" & Replace(.Address1, "'", "''") & "'" & _
                            ",[Address2] = '" & Replace(.Address2, "'", "''") & "'" & _
                            ",[Address3] = '" & Replace(.Address3, "'", "''") & "'" & _
                            ",[Country] = '" & Replace(.Country, "'", "''") & "'" & _
                        " Where [CustomerId] = " & CInt(.CustomerID)
            UtilSymeren.WriteDB(strQuery)

        End With

    End Sub

End Class
End Namespace
