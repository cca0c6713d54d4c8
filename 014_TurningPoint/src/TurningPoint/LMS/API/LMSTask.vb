Namespace TurningPoint
Namespace LMS
Namespace API

    ''' <summary>
    ''' This class is used to define possible Tasks that can be accessed from within the program
    ''' <example>
    ''' The example below shows how to retrieve a task using one of the static members of this class.  For a full listing
    ''' of static members, see the detailed Public Members list below.
    ''' <code>
    '''     Dim theTask As LMSTask
    '''     theTask = LMSTask.ImportParticipantList
    '''     If (theTask.TaskType = LMSTask.Type.ImportParticipantList) Then
    '''         MsgBox(theTask.name())
    '''     End If
    ''' </code>
    ''' </example>
    ''' </summary>
    Public Class LMSTask

#Region "Members"
        Private _name As String
        ''' <summary>
        ''' Always overwritten by the constructor; None is only the declared default.
        ''' </summary>
        Private _type As Type = Type.None
#End Region

        ''' <summary>
        ''' Import a participant list.
        ''' </summary>
        Public Shared ImportParticipantList As New LMSTask("Import Participant List", Type.ImportParticipantList)

        ''' <summary>
        ''' Email the grades.
        ''' </summary>
        Public Shared EmailGrades As New LMSTask("Email Grades", Type.EmailGrades)

        ''' <summary>
        ''' Export the grades.
        ''' </summary>
        Public Shared ExportGrades As New LMSTask("Export Grades", Type.ExportGrades)

        ''' <summary>
        ''' Lookup Tests
        ''' </summary>
        Public Shared LookupTests As New LMSTask("Lookup Tests", Type.LookupTests)

        ''' <summary>
        ''' Validate Instituions
        ''' </summary>
        Public Shared ValidateInstitutions As New LMSTask("Validate Institutions", Type.ValidateInstitutions)

        ''' <summary>
        ''' Private, so the shared fields below are the only instances, and tasks can be compared by
        ''' reference as well as by TaskType.
        ''' </summary>
        Private Sub New(ByVal sName As String, ByVal tType As Type)
            _name = sName
            _type = tType
        End Sub

        ''' <summary>
        ''' The Name of the Task 
        ''' e.g.
        '''   Import participant list OR Export grades
        ''' </summary>
        Public ReadOnly Property name() As String
            Get
                Return _name
            End Get
        End Property

        ''' <summary>
        ''' A read only property of this Task's Type
        ''' e.g.
        ''' Importparticipantlist or Exportgrades
        ''' </summary>
        Public ReadOnly Property TaskType() As Type
            Get
                Return _type
            End Get
        End Property

        ''' <summary>
        ''' An enumeration of possible task types.
        ''' </summary>
        Public Enum Type
            ''' <summary>
            ''' Numbering starts at 1, so an uninitialised Type value (0) matches no member, not
            ''' even None.
            ''' </summary>
            None = 1
            ImportParticipantList = 2
            ExportGrades = 3
            EmailGrades = 4
            LookupTests = 5
            ValidateInstitutions = 6
        End Enum

        Public Shared cun As Object

        ''' <summary>
        ''' Builds a new list on each call, in the order Import, Email, Export. LookupTests and
        ''' ValidateInstitutions are never included, so callers listing tasks from here never see
        ''' them.
        ''' </summary>
        Public Shared Function AllTasks() As System.Collections.Generic.List(Of LMSTask)
            Dim tasks As New System.Collections.Generic.List(Of LMSTask)
            tasks.Add(ImportParticipantList)
            tasks.Add(EmailGrades)
            tasks.Add(ExportGrades)

            Return tasks
        End Function

    End Class

End Namespace
End Namespace
End Namespace
