Namespace TurningPoint.TPSessionLibrary
Public Class TPParticipantHeader
    Public Name As String

    ''' <summary>
    ''' These Friend fields can be set by code in this assembly, while other assemblies see them
    ''' only through the read-only Standard and Group properties.
    ''' </summary>
    Friend bGroup As Boolean = False
    Public Checked As Boolean = False
    Friend bStandard As Boolean = False

    Public ReadOnly Property Standard As Boolean
        Get
            Return bStandard
        End Get
    End Property
    Public ReadOnly Property Group As Boolean
        Get
            Return bGroup
        End Get
    End Property

    ''' <summary>
    ''' Standard is derived from sName once, here, so assigning Name later does not recompute it.
    ''' </summary>
    Public Sub New(ByVal sName As String, Optional ByVal Group As Boolean = False, Optional ByVal bChecked As Boolean = False)
        ' A header is standard when its name resolves to any known field other than Custom.
        If Common.LookupFieldText(sName) <> TPStandardHeaders.Custom Then
            bStandard = True
        End If
        Me.Name = sName
        bGroup = Group
        Me.Checked = bChecked
    End Sub
End Class
End Namespace
