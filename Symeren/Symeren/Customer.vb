Option Strict Off
Imports System.Data.OleDb
Imports Symeren.DataBase
Imports System.Web

Namespace Symeren
''' <summary>
''' Customer holds one row of the customer table. The constructor that takes a ReportOrder either
''' inserts a new row or reuses the row already stored for the order's email. The parameterless
''' constructor fills nothing and never touches the database.
''' </summary>
Public Class Customer
    Private intCustomerID As Integer
    Private strCustomerName As String
    Private strMailAddress As String
    Private strPostNo As String
    Private strPref As String
    Private strCity As String
    Private strAddress1 As String
    Private strAddress2 As String
    Private strAddress3 As String
    Private strCountry As String
    ''' <summary>
    ''' Starts True. The ReportOrder constructor sets it explicitly on both branches, so only an
    ''' instance made with the parameterless New keeps this default.
    ''' </summary>
    Private blIsFirst As Boolean = True

    ''' <summary>
    ''' Looks up the customer by email through dbCustomer.getCustomerId. A result of 0 means no row
    ''' was found, so a new row is inserted and its id is read back. Otherwise the existing id is
    ''' kept, and the stored address is overwritten only when the orderer is also the receiver.
    ''' </summary>
    Public Sub New(ByVal Order As ReportOrder)
        Dim dbCustId As Integer = dbCustomer.getCustomerId(Order.Email)
        strCustomerName = Order.CustomerName
        strPostNo = Order.Post
        ' Quotes in the address fields are doubled here, so the SQL below concatenates these
        ' fields without EscapeSql; passing them through it as well would double each quote twice.
        ' For example, O'Hara becomes O''Hara.
        strAddress1 = Replace(Order.Address1, "'", "''", 1, -1, CompareMethod.Text)
        strAddress2 = Replace(Order.Address2, "'", "''", 1, -1, CompareMethod.Text)
        strAddress3 = Replace(Order.Address3, "'", "''", 1, -1, CompareMethod.Text)
        ' Replace returns Nothing for an empty or Nothing address, so these guards turn it back
        ' into "" and the SQL gets '' instead of a missing value.
        If strAddress1 Is Nothing Then
            strAddress1 = ""
        End If
        If strAddress2 Is Nothing Then
            strAddress2 = ""
        End If
        If strAddress3 Is Nothing Then
            strAddress3 = ""
        End If
        strPref = Order.Pref
        strCity = Order.City
        strCountry = Order.Country
        strMailAddress = Order.Email

        ' CustomerIDを取得する
        Dim strSql As String
        If dbCustId = 0 Then
            'insertする
            blIsFirst = True
            strSql = "Insert into customer (CustomerName,MailAddress,PostNo,Pref,City,Address1,Address2,Address3,Country)"
            strSql = strSql & " values ('" & EscapeSql(strCustomerName) & "','" & EscapeSql(strMailAddress) & "','"
            strSql = strSql & EscapeSql(strPostNo) & "','" & EscapeSql(strPref) & "','" & EscapeSql(strCity) & "','" & strAddress1 & "','"
            strSql = strSql & strAddress2 & "','" & strAddress3 & "','" & EscapeSql(strCountry) & "')"
            UtilSymeren.WriteDB(strSql)
            ' Reads back the highest CustomerId matching both name and email, taken to be the row
            ' just inserted. If ids 7 and 12 both match, 12 is used.
            Dim dsCustomer As DataSet = UtilSymeren.ReadDB("select max(CustomerId) from customer where customer.CustomerName='" & EscapeSql(strCustomerName) & "' and customer.MailAddress='" & EscapeSql(strMailAddress) & "'", "customer")
            ' Assigning the cell's Object value straight to an Integer relies on Option Strict
            ' Off.
            intCustomerID = dsCustomer.Tables(0).Rows(0).Item(0)
        Else
            blIsFirst = False
            intCustomerID = dbCustId
            'update する
            If UtilSymeren.RemoveSpace(strCustomerName) = UtilSymeren.RemoveSpace(Order.ReceiverName) Then
                strSql = "Update customer Set customer.MailAddress='" & EscapeSql(strMailAddress) & "',customer.PostNo='" & EscapeSql(strPostNo) & "',customer.Pref='" & EscapeSql(strPref)
                strSql = strSql & "',customer.City='" & EscapeSql(strCity) & "',customer.Address1='" & strAddress1 & "',customer.Address2='" & strAddress2
                strSql = strSql & "',customer.Address3='" & strAddress3 & "',customer.Country ='" & EscapeSql(strCountry) & "'"
                ' The id is appended as a bare number, with no quotes, because CustomerId is
                ' compared numerically.
                strSql = strSql & " where customer.CustomerId=" & intCustomerID
                UtilSymeren.WriteDB(strSql)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Doubles single quotes so the value can sit inside a '...' SQL literal. For example, it's
    ''' becomes it''s.
    ''' </summary>
    Private Shared Function EscapeSql(ByVal value As String) As String
        Return Replace(value, "'", "''")
    End Function
    ''' <summary>
    ''' Shared, so a row can be removed by id without building a Customer first.
    ''' </summary>
    Shared Sub Delete(ByVal customerId As Integer)
        UtilSymeren.WriteDB("DELETE FROM [customer] WHERE CustomerId=" & customerId)
        Return
    End Sub
    Public Sub New()
    End Sub
    Public Property CustomerID() As Integer
        Get
            Return intCustomerID
        End Get
        Set(ByVal strRHS As Integer)
            intCustomerID = strRHS
        End Set
    End Property

    Public Property CustomerName() As String
        Get
            Return strCustomerName
        End Get
        Set(ByVal strRHS As String)
            strCustomerName = strRHS
        End Set
    End Property
    Public Property MailAddress() As String
        Get
            Return strMailAddress
        End Get
        Set(ByVal strRHS As String)
            strMailAddress = strRHS
        End Set
    End Property
    Public Property PostNo() As String
        Get
            Return strPostNo
        End Get
        Set(ByVal strRHS As String)
            strPostNo = strRHS
        End Set
    End Property
    Public Property Pref() As String
        Get
            Return strPref
        End Get
        Set(ByVal strRHS As String)
            strPref = strRHS
        End Set
    End Property
    Public Property City() As String
        Get
            Return strCity
        End Get
        Set(ByVal strRHS As String)
            strCity = strRHS
        End Set
    End Property
    Public Property Address1() As String
        Get
            Return strAddress1
        End Get
        Set(ByVal strRHS As String)
            strAddress1 = strRHS
        End Set
    End Property
    Public Property Address2() As String
        Get
            Return strAddress2
        End Get
        Set(ByVal strRHS As String)
            strAddress2 = strRHS
        End Set
    End Property
    Public Property Address3() As String
        Get
            Return strAddress3
        End Get
        Set(ByVal strRHS As String)
            strAddress3 = strRHS
        End Set
    End Property
    Public Property Country() As String
        Get
            Return strCountry
        End Get
        Set(ByVal strRHS As String)
            strCountry = strRHS
        End Set
    End Property
    ''' <summary>
    ''' True after the constructor inserted a new customer, False when an existing id was reused.
    ''' </summary>
    Public ReadOnly Property IsFirst() As Boolean
        Get
            Return blIsFirst
        End Get
    End Property
End Class
End Namespace
