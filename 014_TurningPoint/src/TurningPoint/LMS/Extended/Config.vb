Imports TurningPoint.LMS.Services
Imports TurningPoint.LMS.API

Namespace TurningPoint.LMS.Extended
    ''' <summary>
    '''     Holds the LMS service configuration that is loaded from the embedded lms_properties.xml
    ''' </summary>
    ''' <remarks></remarks>
    Module Config
        ''' <summary>
        ''' Created by the first call to Registry and shared by every caller afterwards.
        ''' </summary>
        Dim _config As TPLMSServiceConfiguration
        Public Function Registry() As TPLMSServiceConfiguration
            If _config Is Nothing Then
                _config = New TPLMSServiceConfiguration
            End If
            Return _config
        End Function
        Public Function getLMSServiceAdapter(ByVal lms As ILMSDescriptor) As ILMSServiceAdapter
            Return Registry().getLMSService(lms)
        End Function
    End Module
End Namespace
