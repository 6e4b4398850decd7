Namespace Symeren
Partial Class frmSyuppin
    Inherits System.Windows.Forms.Form

End Class
End Namespace
