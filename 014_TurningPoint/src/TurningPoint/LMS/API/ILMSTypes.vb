' Property-only contracts for the data exchanged with an LMS: a descriptor with a back end's
' identity, address, credentials and options, institution and course identifiers, students with
' scores, gradebook entries and email report settings.
Namespace TurningPoint.LMS.API


    Public Interface ILMSDescriptor
        Property Name() As String
        Property Version() As String
        Property Description() As String
        Property Id() As String
        Property Service() As String
        ''' <summary>
        ''' Credentials travel with the descriptor, so any object holding it also holds the
        ''' password.
        ''' </summary>
        Property UserName() As String
        Property Password() As String
        Property URL() As String
        Property CanChangeURL() As Boolean
        Property LanguageID() As String
        Property AllowInvalidSSL() As Boolean

    End Interface

    Public Interface ILMSInstitution

        Property Name() As String
        Property Id() As String

    End Interface

    Public Interface ILMSCourse
        Property Name() As String
        Property Id() As String

    End Interface

    Public Interface ILMSStudent
        Property FirstName() As String
        Property LastName() As String
        Property DeviceId() As String
        ''' <summary>
        ''' Score is text, as is MaximumValue below, so callers must parse and format numeric values
        ''' themselves.
        ''' </summary>
        Property Score() As String
        Property Id() As String

    End Interface

    Public Interface ILMSGradebookDescriptor
        Property EntryName() As String
        Property MaximumValue() As String
        Property EntryID() As String

    End Interface

    Public Interface ILMSReportDescriptor
        Property EmailFrom() As String
        Property EmailHeader() As String
        Property EmailFooter() As String

    End Interface
End Namespace
