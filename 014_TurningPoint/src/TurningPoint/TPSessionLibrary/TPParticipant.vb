' Holds one session participant: a device ID kept in step with its parent list's lookup and count
' dictionaries, header values keyed by name, and responses keyed by string. The name properties
' read and write through the string Header indexer, so the header list is where those values live.
' Points come from CalculatePoints, which starts from the "Initial Points" header and adds each
' response's points, unless an override has been set. Load fills headers from an XML element and
' then recalculates points. Save writes back only the headers that the parent list defines.
Imports System.Xml

Namespace TurningPoint.TPSessionLibrary
    Public Class TPParticipant
        Public Parent As TPParticipantList
        Public AnonymousName As String
        friend bFromParticipantFile As Boolean = False
        Friend sDeviceID As String
        Friend bUnassignedAnonymous As Boolean = False
        Friend sFirstName As String = ""
        Friend sLastName As String = ""
        Friend sUserInfo As String = ""
        Friend Score As Double = 0
        Friend Wager As Double = 0
        Private dOverridePoints As Double = 0
        Private bOverridePoints As Boolean = false
        ''' <summary>
        ''' Set back to True by Remove when another participant sharing this device ID becomes the
        ''' last holder of that ID.
        ''' </summary>
        Friend bValid as Boolean = true
        ''' <summary>
        ''' Keys are strings; the integer Responses overload converts with CStr, so entries are
        ''' found by the decimal text of an integer key.
        ''' </summary>
        Friend oResponses As New Dictionary(Of String,TPResponse)
        ''' <summary>
        ''' The Header setter sends "Device ID" to sDeviceID instead of storing it here.
        ''' </summary>
        Friend oHeaders As New SortedList(Of String, String)

        ''' <summary>
        ''' Succeeds only when no ID is set yet and the new ID is in neither parent dictionary. It
        ''' then registers this participant in the lookup with a count of 1. Any other case returns
        ''' False and changes nothing.
        ''' </summary>
        Public Function AssignDeviceID(ByVal sNewDeviceID As String) as Boolean
            If (sDeviceID Is Nothing OrElse sDeviceID = "") then
	            if Parent.oParticipantLookup.ContainsKey(sNewDeviceID) then Return False
	            if Parent.oExistingDeviceIDCounts.Containskey(sNewDeviceID) Then Return false
	            sDeviceID = sNewDeviceID
	            Parent.oParticipantLookup.add(sNewDeviceID, Me)
	            Parent.oExistingDeviceIDCounts.add(sNewDeviceID, 1)
	            Return True
            Else
                Return False
            End If
        End Function

        ''' <summary>
        ''' Drops the ID from both parent dictionaries outright, without decrementing the count. If
        ''' the ID is not in the lookup, the function reaches its end and returns the default False.
        ''' </summary>
        public Function RemoveDeviceID() AS Boolean
            if (sDeviceID is nothing OrElse sDeviceID = "" ) THEN RETURN FALSE
            IF Parent.oParticipantLookup.ContainsKey(sDeviceID) THEN
                Parent.oParticipantLookup.Remove(sDeviceID)
                Parent.oExistingDeviceIDCounts.Remove(sDeviceID)
                sDeviceID = ""
                RETURN TRUE
            END IF
        End Function

        Public ReadOnly Property DeviceID As String
        get
            Return sDeviceID
        end get
        end property

        Public ReadOnly Property FormatedDeviceID as String
            Get
                ' Pads to six characters with leading zeros, e.g. "1A2" becomes "0001A2". IDs of
                ' six or more characters are returned unchanged.
                If sDeviceID.Length >= 6 Then
		            Return sDeviceID
	            Else
		            Return sDeviceID.PadLeft(6,"0"c)
	            End If
            End Get
        End Property

        Public Property FirstName() as String
            Get
                return Header("First Name")
            End Get
            Set(Value as String)
                Header("First Name") = value
            end Set
        end Property

        Public Property LastName() as String
            Get
                return Header("Last Name")
            End Get
            Set(Value as String)
                Header("Last Name") = value
            end Set
        end Property

        Public property Userinfo() as string
            get
                return Header("User ID")
            end get
            Set(value as String)
                Header("User ID") = value
            end Set
        end Property

        Public ReadOnly Property PercentCorrect as Double
            Get
                ' The names are swapped: iCorrect counts graded responses and iCount counts
                ' correct ones. The result is a fraction from 0 to 1, e.g. 3 correct of 4 graded
                ' gives 0.75.
                Dim iCount as Int32 = 0
                Dim iCorrect as Int32 = 0
                for each oResponse as TPResponse in Responses
                    if oResponse.Question.IsGraded then
                        iCorrect += 1
                        If oResponse.State = eValueType.Correct then iCount += 1
                    end if
                next
                ' Also covers the case of no graded responses, which avoids dividing by zero.
                if iCount = 0 Then Return 0
                Return iCount/iCorrect
            End Get
        End Property

        Public ReadOnly Property TotalCorrect as Int32
            Get
                Dim iCount as Int32 = 0
                for each oResponse as TPResponse in Responses
                    If oResponse.Question.IsGraded AndAlso oResponse.State = eValueType.Correct then iCount += 1
                Next
                return iCount
            end Get
        End Property

        Public ReadOnly Property Points As Double
            Get
                ' The override is tracked by its own flag, so an override of 0 still replaces
                ' Score until ClearOverridePoints is called.
                If bOverridePoints Then
                    Return dOverridePoints
                Else
                    Return Score
                End If
            end Get
        end Property

        Public Sub ClearOverridePoints()
            bOverridePoints = false
            dOverridePoints = 0
        end Sub

        Public Property OverridePoints As Double
            Get
                return dOverridePoints
            End Get
            Set(Value as double)
                bOverridePoints = true
                dOverridePoints = value
            End Set
        end Property

        ''' <summary>
        ''' Recomputes Score from scratch each call. For example, an "Initial Points" header of "50"
        ''' and responses worth 10 and -5 give 55. A non-numeric or missing header starts from 0. An
        ''' active override still wins in Points.
        ''' </summary>
        Public Function CalculatePoints() as Double
            Dim sHeaderText As String = Header("Initial Points")
            If IsNumeric(sHeaderText) Then
                Score = CDbl(Header("Initial Points"))
            Else
                Score = 0
            End If
            For each oResponse as TPResponse in Responses
                Score = Score + oResponse.Points
            next
            return Score
        end Function

        Public ReadOnly Property Valid as Boolean
            Get
                return bValid
            End Get
        end property

        public sub Remove()
			' Responses are cleared before the participant is detached from the parent.
			ClearResponses()
            Parent.oParticipants.Remove(Me)
			Parent.oParticipantLookup.Remove(sDeviceID)
			' The count tracks how many participants share the ID. At 0 the entry is dropped. At 1
			' the remaining holder is marked valid and re-added to the lookup under the ID with
			' leading zeros trimmed.
			If Parent.oExistingDeviceIDCounts.ContainsKey(sDeviceID) Then
                Dim d as Dictionary(Of string, Int32) = Parent.oExistingDeviceIDCounts
				d(sDeviceID) -= 1
				Select case Parent.oExistingDeviceIDCounts(sDeviceID)
					Case 0
						Parent.oExistingDeviceIDCounts.Remove(sDeviceID)
					Case 1
                        Dim oParticipant as TPParticipant
						For each oParticipant in Parent.oParticipants
							If oParticipant.DeviceID = sDeviceID Then
								oParticipant.bValid = True
								Parent.oParticipantLookup.Add(Common.LTrimZeros(sDeviceID), oParticipant)
								Exit Sub
							End If
						Next
				End Select
			End If
		end sub

        Public sub ClearResponses()
            ' Works from a copy, so the loop does not depend on oResponses staying unchanged while
            ' each response's Remove runs.
            Dim oResponseList As New List(Of TPResponse)
            For each oResponse as TPResponse in oResponses.Values
                oResponseList.Add(oResponse)
            next
            while oResponseList.Count > 0
                oResponseList(0).Remove()
                oResponseList.RemoveAt(0)
            End While
        end Sub

        Public ReadOnly Property Responses as IEnumerable(Of TPResponse)
        get
            Return oResponses.Values
        end get
        end property

        Public ReadOnly Property Responses(ByVal Key As Int32) As TPResponse
        get
            IF oResponses.ContainsKey(CStr(Key)) Then
                Return oResponses(CStr(Key))
            Else
                Return Nothing
            End if
        end get
        end property

        public ReadOnly property ResponseCount as Int32
        get
            Return oResponses.Count
        End Get
        end property

''' <summary>
''' "Device ID" is skipped because it is already written as the id attribute. Standard headers use
''' their mapped element name. Custom headers become "custom" elements. Group headers become "group"
''' elements and are written only when their value is "true" in any case, so false or empty groups
''' are left out.
''' </summary>
Public Sub Save(oPart As XmlElement)
    oPart.SetAttribute("id", DeviceID)
    Dim oElement as XmlElement
	For Each oHeader As TPParticipantHeader In Parent.oHeaders
        Dim eField as TPStandardHeaders
        If oHeader.Name = "Device ID" then continue For
		eField = Common.LookupFieldText(oHeader.Name)
		if eField = TPStandardHeaders.Custom Then
            If oHeader.bGroup = False Then
                oElement = oPart.OwnerDocument.CreateElement("custom")
                oElement.SetAttribute("name", oHeader.Name)
                oElement.InnerText = Header(oHeader.Name)
                oPart.AppendChild(oElement)
            Else
                oElement = oPart.OwnerDocument.CreateElement("group")
                oElement.SetAttribute("name", oHeader.Name)
                oElement.InnerText = Header(oHeader.Name)
                If UCase(oElement.InnerText) = "TRUE" Then oPart.AppendChild(oElement)
            End If
		else
            oElement = oPart.OwnerDocument.CreateElement(common.GetFieldName(eField))
            oElement.InnerText = Header(oHeader.Name)
            oPart.AppendChild(oElement)
		End If
	Next
End Sub

Public Function Load(oPart As XmlElement) as Boolean
    dim dValue As Double
' Assigns the trimmed ID directly, without registering it in the parent's lookup or count
' dictionaries as AssignDeviceID does.
sDeviceID = Common.LTrimZeros(oPart.Attributes("id").Value)
For each oSubPart As XmlNode In oPart.ChildNodes
    Select Case oSubPart.Name
        Case "custom"
            Header(oSubPart.Attributes("name").Value) = oSubPart.InnerText
        Case "group"
            Header(oSubPart.Attributes("name").Value) = oSubPart.InnerText
        Case "initialpoints"
            Try
	            ' Val reads the leading numeric part of the text, so text that does not start with
	            ' a number gives 0. Values are clamped to the range -10000 to 10000, e.g.
	            ' "12345.6" becomes 10000.
	            dValue = Val(oSubPart.InnerText)
	            If dValue > 10000 Then
	                dValue = 10000
		            Exit Try
	            Else If dValue < -10000 Then
	                dValue = -10000
		            Exit Try
	            End If
	        Catch ex As Exception
	            dValue = 0
	        End Try
            ' CLng rounds to a whole number, to the nearest even value on .5, so "2.5" is stored
            ' as "2".
            Header(Common.GetFieldText(Common.LookupFieldName(oSubPart.Name))) = CStr(CLng(dValue))
        Case Else
            ' Other element names are mapped back to their standard header text.
            Header(Common.GetFieldText(Common.LookupFieldName(oSubPart.Name))) = oSubPart.InnerText
    End Select
Next
' Score is recomputed so it reflects the loaded initial points.
CalculatePoints()
RETURN TRUE
End Function

''' <summary>
''' Resolves the position through the parent's header list, then uses the name-keyed indexer.
''' </summary>
Public Property Header(ByVal Index As Int32) as String
	Get
		Return Header(Parent.Headers(Index).Name)
	End Get
	Set(value As String)
        Header(Parent.Headers(Index).Name) = value
	End Set
End Property

Public Property Header(ByVal Key as String) as String
    Get
        ' Unknown keys read as an empty string. "Device ID" falls back to sDeviceID only when no
        ' stored entry has that name.
        If oHeaders.ContainsKey(Key) Then
            Return oHeaders(Key)
        Elseif Key = "Device ID" then 
            Return sDeviceID
        End If
        Return ""
    End Get
    Set(value as String)
        If Key = "Device ID" Then
            sDeviceID = value
        Else If oHeaders.ContainsKey(Key) Then
            oHeaders(Key) = value
        Else
            oHeaders.Add(Key, value)
        End If
    End Set
end Property

''' <summary>
''' Each participant takes the parent's next anonymous index and advances it, so names in one list
''' run 5, 6, 7 and so on. The device ID is stored but not added to the parent's lookup.
''' </summary>
Friend Sub New(ByVal oParent as TPParticipantList, ByVal DeviceID as String)
    Me.Parent = oParent
    Me.sDeviceID = DeviceID
    Me.AnonymousName = CStr(oParent.NextAnonymousIndex)
    oParent.NextAnonymousIndex += 1
End Sub

End Class

Friend Class TPUserData
    Public DeviceID As String
    Public FirstName As String
    Public LastName As String
    Public UserInfo As String
End Class
End Namespace
