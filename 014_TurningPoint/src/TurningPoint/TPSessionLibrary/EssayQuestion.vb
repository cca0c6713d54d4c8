Namespace TurningPoint.TPSessionLibrary
    ''' <summary>
    ''' Represents a single essay question in a session
    ''' </summary>
    Public Class EssayQuestion
        Inherits TPQuestion

#Region "Properties"

        Public Overrides ReadOnly Property TPQuestionType() As eQuestionType
            Get
                Return eQuestionType.Essay
            End Get
        End Property

#End Region

#Region "Constructors"

        '-- 10.25.2004 : Base constructor - should not be used alone
        '-- 01.28.05 : Change parent reference to a TPSession
        '-- 02.03.05 : Be consistent - keep parent always as TPSession
        Public Sub New(ByVal oParent As TPSession)
            MyBase.New(oParent)
        End Sub

#End Region

#Region "Public Methods"

        ''' <summary>
        ''' The question is marked asked before any check, so it stays asked even when the response
        ''' is ignored. Each device keeps one response, and a later one overwrites its text and
        ''' time.
        ''' </summary>
        Public Overrides Function AddResponse(ByVal DeviceID As String, ByVal Response As String, ByVal TimeStamp As Date) As TPResponse
            '-- 01.28.05 : Change parent reference to a session

            'mark this questions as having been asked
            Asked = True

            'do not allow leading zeros in device id, clean if necessary
            DeviceID = LTrimZeros(DeviceID)

            Dim oResp As TPResponse

            If oResponses.ContainsKey(DeviceID) Then
                'If we already have a response from this user for this question, update it
                oResp = oResponses(DeviceID)
                oResp.Response = Response
                oResp.Time = TimeStamp
                Return oResp
            End If

            ' Existing responders return above, so this check only gates a device's first
            ' response.
            If Not Parent.ParticipantList.oParticipantLookup.ContainsKey(DeviceID) Then
                If Parent.AcceptNewDevices Then
                    'if response is to a poll, add a new participant
                    Parent.ParticipantList.InternalAddParticipant(DeviceID)
                Else
                    'ignore any devices not in the participant list
                    Return Nothing
                End If
            End If

            oResp = New TPResponse
            oResp.Participant = Parent.ParticipantList.Participants(DeviceID)
            oResp.Question = Me
            oResp.Response = Response

            ' The response is registered with the participant under this question's Key and with
            ' the question under the cleaned device id.
            oResp.Participant.oResponses.Add(Key, oResp)
            oResp.Time = TimeStamp
            oResponses.Add(DeviceID, oResp)

            Return oResp
        End Function

        ''' <summary>
        ''' Free-text answers produce no tally, and callers get Nothing.
        ''' </summary>
        Public Overrides Function GetResults() As TPResults
            Return Nothing
        End Function

        Public Overrides Function GetResults(ByVal oList As System.Collections.Generic.ICollection(Of TPParticipant)) As TPResults
            Return Nothing
        End Function

        Public Overrides Function Score(ByVal Response As TPResponse) As Double
            Return 0
        End Function

#End Region

    End Class
End Namespace
