' Shows the LMS form modally, owned by the host window from PPApp.HWND, disposes it, then returns
' True.
Imports TurningPoint.LMS.API


Namespace TurningPoint
Namespace LMSForm
Public Module TPLMS
    Public Function DisplayForm(ByVal ProductName As String)
        Dim f As New frmLMS(ProductName)
        f.ShowDialog(New IWin32WindowWrapper(PPApp.HWND))
        f.Dispose()
        Return True
    End Function
End Module
End Namespace
End Namespace
