' A serializable holder of four public string fields with a parameterless constructor.
Namespace Symeren
<Serializable>
Public Class NetworkInfo
    Public NetworkFolder As String
    Public UserID As String

    Public SKUpre As String
    Public SKUpost As String

    Public Sub New()
    End Sub

End Class
End Namespace
