' Holds one party's name and a postal address as plain string properties, and renders the address
' part as one labeled text block. Each property reads and writes its own backing field directly
' with no validation, so callers may fill the fields in any order. AllAddress reads whatever
' values are current when it is called and never includes Name.
Namespace Symeren
''' <summary>
''' NameAddress
''' </summary>
Public Class NameAddress
    ''' <summary>
    ''' Every field starts as a single space rather than Nothing, so an address whose fields were
    ''' never set still prints each label followed by a space.
    ''' </summary>
    Private strName As String = " "
    Private strPostNo As String = " "
    Private strPref As String = " "
    Private strCity As String = " "
    Private strAddress1 As String = " "
    Private strAddress2 As String = " "
    Private strAddress3 As String = " "
    Private strCountry As String = " "

    Public ReadOnly Property AllAddress As String
        Get
            ' Joins seven labeled lines with CRLF between them and no trailing break, in the field
            ' order PostNo, Pref, City, Address1 to Address3, Country; a field set to Nothing
            ' concatenates as empty text.
            Return "郵便番号: " & strPostNo & vbCrLf & _
                   "都道府県: " & strPref & vbCrLf & _
                   "市区町村: " & strCity & vbCrLf & _
                   "住所1: " & strAddress1 & vbCrLf & _
                   "住所2: " & strAddress2 & vbCrLf & _
                   "住所3: " & strAddress3 & vbCrLf & _
                   "国名: " & strCountry
        End Get
    End Property

    Public Property Name() As String
        Get
            Return strName
        End Get
        Set(ByVal value As String)
            strName = value
        End Set
    End Property

    Public Property PostNo() As String
        Get
            Return Me.strPostNo
        End Get
        Set(ByVal value As String)
            Me.strPostNo = value
        End Set
    End Property

    Public Property Pref() As String
        Get
            Return Me.strPref
        End Get
        Set(ByVal value As String)
            Me.strPref = value
        End Set
    End Property

    Public Property City() As String
        Get
            Return Me.strCity
        End Get
        Set(ByVal value As String)
            Me.strCity = value
        End Set
    End Property

    Public Property Address1() As String
        Get
            Return Me.strAddress1
        End Get
        Set(ByVal value As String)
            Me.strAddress1 = value
        End Set
    End Property

    Public Property Address2() As String
        Get
            Return Me.strAddress2
        End Get
        Set(ByVal value As String)
            Me.strAddress2 = value
        End Set
    End Property

    Public Property Address3() As String
        Get
            Return Me.strAddress3
        End Get
        Set(ByVal value As String)
            Me.strAddress3 = value
        End Set
    End Property

    Public Property Country() As String
        Get
            Return Me.strCountry
        End Get
        Set(ByVal value As String)
            Me.strCountry = value
        End Set
    End Property

End Class
End Namespace
