Namespace TurningPoint
Partial Class frmSessionMgmt
    Inherits System.Windows.Forms.Form

End Class
End Namespace
