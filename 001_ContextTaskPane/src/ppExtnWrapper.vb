Namespace Global.ContextTaskPaneWrapper

    ''' <summary>
    ''' Named by the add-in only as an Imports alias (014 ControlModule.ChartStrings.vb); nothing in
    ''' it is called, so the class has no members.
    ''' </summary>
    Public Class ppExtnWrapper
    End Class

End Namespace
