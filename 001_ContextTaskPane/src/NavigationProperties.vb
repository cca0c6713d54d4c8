''' <summary>
''' Named by the add-in only in an Imports line (014 ControlModule.SlideShowBeginEnd.vb); nothing in it is called,
''' so the class has no members.
''' </summary>
Public Class NavigationProperties
End Class
