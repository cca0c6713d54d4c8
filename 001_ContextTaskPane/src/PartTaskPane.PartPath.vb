Partial Public Class PartTaskPane

    ''' <summary>
    ''' The participants folder this pane lists, so the answer pane's list combo shows the same
    ''' rosters.
    ''' </summary>
    Friend ReadOnly Property PartPath() As String
        Get
            Return m_sPartPath
        End Get
    End Property

End Class
