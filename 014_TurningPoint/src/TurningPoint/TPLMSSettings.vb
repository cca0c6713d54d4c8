' Holds the learning-management-system connection settings in one Integration object, exposed as
' properties for editing. UpdateSettingsXML saves through m_oSettings rather than through this
' object.
Namespace TurningPoint
Class TPLMSSettings
    ''' <summary>
    ''' Created once; IntegrationSettings hands out this same instance, so changes made through it
    ''' persist here.
    ''' </summary>
    Private iSettings As Integration = New Integration()

    ''' <summary>
    ''' Only forwards to m_oSettings.UpdateSettings with False, which rewrites the user's file; it reads
    ''' nothing from iSettings itself.
    ''' </summary>
    Public Sub UpdateSettingsXML()
        m_oSettings.UpdateSettings(False)
    End Sub

    Public ReadOnly Property IntegrationSettings() As Integration
        Get
            Return iSettings
        End Get
    End Property

    Friend Class Integration
        Inherits GlobalizedObject

#Region "Constructor"
        Public Sub New()

        End Sub
#End Region

#Region "Private Members"
        ''' <summary>
        ''' These fields are public, so callers can change them without going through the
        ''' properties; both routes share the same storage.
        ''' </summary>
        Public _ManagementSystem As TPMgmtSystem
        Public _ServerName As String
        Public _Institution As String
        Public _Username As String
        Public _SaveLMSInfo As Boolean
        Public m_bInitializing As Boolean = False
#End Region

#Region "Enums"
        ''' <summary>
        ''' ManagementSystem starts as Blackboard, because an unset enum field is 0.
        ''' </summary>
        Public Enum TPMgmtSystem
            Blackboard = 0
            WebCT6 = 1
        End Enum
#End Region

#Region "Properties"

        Public Property ManagementSystem() As TPMgmtSystem
            Get
                Return _ManagementSystem
            End Get
            Set(ByVal value As TPMgmtSystem)
                _ManagementSystem = value
            End Set
        End Property

        ''' <summary>
        ''' The string settings are Nothing, not empty, until they are assigned; SaveLMSInfo starts
        ''' as False.
        ''' </summary>
        Public Property ServerName() As String
            Get
                Return _ServerName
            End Get
            Set(ByVal value As String)
                _ServerName = value
            End Set
        End Property

        Public Property Institution() As String
            Get
                Return _Institution
            End Get
            Set(ByVal value As String)
                _Institution = value
            End Set
        End Property

        Public Property Username() As String
            Get
                Return _Username
            End Get
            Set(ByVal value As String)
                _Username = value
            End Set
        End Property

        Public Property SaveLMSInfo() As Boolean
            Get
                Return _SaveLMSInfo
            End Get
            Set(ByVal value As Boolean)
                _SaveLMSInfo = value
            End Set
        End Property

#End Region

    End Class

End Class
End Namespace
