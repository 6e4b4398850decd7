Namespace Symeren.CoreComponent.Mail
''' <summary>One mail read from the POP3 server.</summary>
Public Class ReciveMailModel
    Public Property MessageID As String
    ''' <summary>
    ''' Local time of the mail's Date header, or DateTime.MinValue when the mail has none.
    ''' ReceiveMails filters and sorts by this value.
    ''' </summary>
    Public Property ReceiveDate As DateTime
    Public Property FromAddress As String
    Public Property ToAddress As List(Of String)
    Public Property Subject As String
    Public Property Body As String
End Class
End Namespace
