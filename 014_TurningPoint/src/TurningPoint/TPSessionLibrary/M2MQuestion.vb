Imports System.Xml

Namespace TurningPoint.TPSessionLibrary
    ''' <summary>
    ''' Represents a single M2M question in a session
    ''' </summary>
    Public Class M2MQuestion
        Inherits TPQuestion

        ' The time interval between data points
        Public Period As Integer = 1000 ' milliseconds
        ' The maxumum number of samples we take
        Public MaxPeriods As Integer = 120
        ' The list of averaged results coming from the devices
        Public Results As New List(Of Double)

#Region "Private Members"

        ''' <summary>
        ''' Per-device value read for the slot being averaged, keyed by device id and kept between
        ''' CalcResults calls.
        ''' </summary>
        Private oLastResponses As New Dictionary(Of String, Integer)
        ''' <summary>
        ''' Set once Load has read saved m2mdata. From then on Results is used as loaded and never
        ''' recalculated.
        ''' </summary>
        Private bLoaded As Boolean = False

#End Region

#Region "Constructors"

        Public Sub New(ByVal oParent As TPSession)
            MyBase.New(oParent)
        End Sub

#End Region

#Region "Properties"

        Public Overrides ReadOnly Property TPQuestionType() As eQuestionType
            Get
                Return eQuestionType.M2M
            End Get
        End Property

#End Region

#Region "Public Methods"

        Public Overrides Function GetResults(ByVal oList As System.Collections.Generic.ICollection(Of TPParticipant)) As TPResults
            Return Nothing
        End Function

        Public Overrides Function GetResults() As TPResults
            Return Nothing
        End Function


        ''' <summary>
        ''' Returns the M2M results list
        ''' </summary>
        Public Function GetM2MResults() As List(Of Double)
            If bLoaded Then
                Return Results
            End If
            CalcResults()
            Return Results
        End Function

        Public Overrides Function Score(ByVal Response As TPResponse) As Double
            Return 0
        End Function

        Public Overrides Function AddResponse(ByVal DeviceID As String, ByVal Response As String, ByVal TimeStamp As Date) As TPResponse
            '-- 01.28.05 : Change parent reference to a session

            'mark this questions as having been asked
            Asked = True

            'do not allow leading zeros in device id, clean if necessary
            DeviceID = LTrimZeros(DeviceID)

            'fix for a remote control sending 0 5min after devices powered off
            'keep from crashing on integer conversion and storing in string with [Response]
            If Not "12345".Contains(Response) Then
                Return Nothing
            End If

            ' Calculate the position in the recording window
            Dim iPosition As Integer = CInt((Now - StartTime).TotalMilliseconds \ Period)

            ' reset timer post-stop from start fix
            If iPosition >= MaxPeriods Then
                ' Slot = milliseconds elapsed since StartTime \ Period, taken from the clock
                ' rather than TimeStamp. For example, 2,500 ms with a Period of 1000 is slot 2,
                ' character 3. Slots from MaxPeriods on (120 s at the defaults) fall outside the
                ' response string and are dropped.
                Return Nothing
            End If

            Dim oResp As TPResponse

            If oResponses.ContainsKey(DeviceID) Then
                'If we already have a response from this user for this question, update it
                oResp = oResponses(DeviceID)
                ' One character per slot, so a second press in the same slot replaces the first.
                Mid$(oResp.Response, iPosition + 1, 1) = Response
                oResp.Time = TimeStamp
                Return oResp
            End If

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
            ' Fixed width of MaxPeriods spaces, and a space marks a slot with no press. Mid$ only
            ' overwrites within this length and never grows the string.
            oResp.Response = Space(MaxPeriods)
            Mid$(oResp.Response, iPosition + 1, 1) = Response

            oResp.Participant.oResponses.Add(Me.Key, oResp)
            oResp.Time = TimeStamp
            oResponses.Add(DeviceID, oResp)

            Return oResp

        End Function

        Private Sub CalcResults()
            ' Loop over the dataset and retrieve averaged results
            Dim I As Integer
            ' Slot count = recorded duration \ Period, e.g. 30,500 ms at 1000 ms gives 30. The
            ' loop starts from Results.Count, so a repeat call only appends the missing slots.
            While Results.Count < (EndTime - StartTime).TotalMilliseconds \ Period
                I = Results.Count

                For Each Response As TPResponse In oResponses.Values
                    If Response.Response.Length > Results.Count AndAlso Response.Response(I) <> " "c Then
                        If oLastResponses.ContainsKey(Response.Participant.DeviceID) Then
                            oLastResponses(Response.Participant.DeviceID) = Val(Response.Response(I))
                        Else
                            oLastResponses.Add(Response.Participant.DeviceID, Val(Response.Response(I)))
                        End If
                    End If
                Next

                'average all responses
                Dim oResp As Integer
                Dim iTotalResp As Integer = 0
                For Each oResp In oLastResponses.Values
                    iTotalResp = iTotalResp + oResp
                Next
                ' Subtracting 3 centres the 1–5 scale on zero, giving -2 to +2. For ratings 4, 5
                ' and 5: 14 / 3 - 3 = 1.67. With no responses this is 0 / 0, and the slot is NaN.
                Results.Add(Math.Round((iTotalResp / oLastResponses.Count - 3), 2, MidpointRounding.AwayFromZero))

            End While
        End Sub

#End Region

#Region "Save/Load"

        Public Overrides Sub Load(ByVal oNode As System.Xml.XmlNode)
            Dim oAttr As XmlNode
            For Each oAttr In oNode.Attributes
                LoadAttribute(oAttr)
            Next
            Dim oCurNode As XmlNode
            For Each oCurNode In oNode.ChildNodes
                Select Case LCase(oCurNode.Name)
                    Case "responses"
                        EndTime = Date.FromBinary(oCurNode.Attributes("endtime").Value)
                        StartTime = Date.FromBinary(oCurNode.Attributes("starttime").Value)

                        ' Loop over child nodes of data node
                        Dim oChild As Xml.XmlElement
                        For Each oChild In oCurNode.ChildNodes
                            If oChild.Name = "m2mdata" Then
                                ' The denominator is stored in tenths of a second, so 10 becomes
                                ' 1000 ms.
                                Period = oChild.GetAttribute("denominator") * 100

                                ' Split the data into separate numbers
                                Dim SplitData() As String = Split(Trim(oChild.InnerText), vbTab)
                                ' Clear out any existing data
                                Results.Clear()

                                ' Loop over items in split array
                                Dim sSData As String
                                For Each sSData In SplitData
                                    ' Make sure item is a number
                                    If IsNumeric(sSData) Then
                                        ' Save puts a tab before every value, and Trim removes
                                        ' only spaces, so the leading empty item is skipped by
                                        ' IsNumeric.
                                        Results.Add(sSData)
                                    End If
                                Next
                                ' We are loaded, set the bool to true
                                bLoaded = True
                            End If
                        Next
                        ' Skips LoadChild, so the responses node is read only here.
                        Continue For
                End Select
                LoadChild(oCurNode)
            Next
        End Sub

        Public Overrides Sub Save(ByVal oNode As System.Xml.XmlElement)
            Dim sData As String = ""

            ' Save the container
            MyBase.Save(oNode)
            ' Get the node responses node and create new node for data
            Dim responses As XmlElement = oNode.GetElementsByTagName("responses").Item(0)
            Dim oChild As XmlElement = oNode.OwnerDocument.CreateElement("m2mdata")
            ' Relies on MyBase.Save having written a responses element, and throws without one.
            responses.AppendChild(oChild)
            ' Set the counter
            oChild.SetAttribute("counter", ((EndTime - StartTime).TotalMilliseconds) \ 100)
            ' Stored in tenths of a second, e.g. 30,500 ms gives a counter of 305 and a Period of
            ' 1000 gives 10. Load multiplies by 100, so any part of a period below 100 ms is lost.
            oChild.SetAttribute("denominator", Period \ 100)

            ' Calculate results if we havent been calculated yet
            If Not bLoaded Then
                CalcResults()
            End If

            ' Loop over results and append them all together
            Dim Result As Double
            For Each Result In Results
                sData = sData & vbTab & Result
            Next
            ' Add the text in
            oChild.InnerText = sData
        End Sub

#End Region

    End Class
End Namespace
