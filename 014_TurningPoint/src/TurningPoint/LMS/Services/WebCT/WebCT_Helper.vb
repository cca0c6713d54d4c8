Imports TurningPoint.LMS.Common
Imports System.Text
Imports System.Xml
Imports System.IO
Imports System.Net

Namespace TurningPoint.LMS.Services.WebCT

    ''' <summary>
    ''' Course built by getCourses. Id holds the WebCT learning context ID as a string, and adapter
    ''' calls convert it back to a Long.
    ''' </summary>
    Public Class WebCTLMSCourse
        Implements TurningPoint.LMS.API.ILMSCourse

        Private iId As String
        Private iName As String

        Public Sub New(ByVal newId As String, ByVal newName As String)
            iId = newId
            iName = newName
        End Sub

        Public Property Name() As String Implements TurningPoint.LMS.API.ILMSCourse.Name
            Get
                Return iName
            End Get
            Set(ByVal value As String)
                iName = value
            End Set
        End Property

        Public Property Id() As String Implements TurningPoint.LMS.API.ILMSCourse.Id
            Get
                Return iId
            End Get
            Set(ByVal value As String)
                iId = value
            End Set
        End Property

    End Class

    ''' <summary>
    ''' Institution built by getInstitutions. Id holds the glcID string that connect passes to the
    ''' Context login.
    ''' </summary>
    Public Class WebCTLMSInstitution
        Implements TurningPoint.LMS.API.ILMSInstitution

        Private iId As String
        Private iName As String

        Public Sub New(ByVal newId As String, ByVal newName As String)
            iId = newId
            iName = newName
        End Sub

        Public Property Name() As String Implements TurningPoint.LMS.API.ILMSInstitution.Name
            Get
                Return iName
            End Get
            Set(ByVal value As String)
                iName = value
            End Set
        End Property

        Public Property Id() As String Implements TurningPoint.LMS.API.ILMSInstitution.Id
            Get
                Return iId
            End Get
            Set(ByVal value As String)
                iId = value
            End Set
        End Property

    End Class

    Public Class WebCTHelper

        Public Sub New()

        End Sub

        ''' <summary>
        ''' Builds a participantlist XML document and loads it into a TPParticipantList. The
        ''' document holds five header items, then one participant element per student. Each student
        ''' must be a WebCTLMSStudent, or CType throws. The device ID goes into the participant's id
        ''' attribute, while the two WebCT IDs become custom elements. Each custom element's name
        ''' must equal its header text, so that convertToStudentList can read it back through
        ''' Header.
        ''' </summary>
        Public Function createParticipantList(ByVal students As List(Of TurningPoint.LMS.API.ILMSStudent)) As TurningPoint.TPSessionLibrary.TPParticipantList

            Dim webctIdLabel As String = "WebCT"

            'Set up list of headers for the Participant List
            Dim List As New TurningPoint.TPSessionLibrary.TPParticipantList

            'A list contains the required header DeviceID which is always column one, and
            'columns two thru five are the other fields as specified below.

            Dim xmlDoc As New XmlDocument
            Dim xmlFragment As XmlDocumentFragment = xmlDoc.CreateDocumentFragment()

            'Create the main header element
            Dim currentElement As XmlElement
            currentElement = xmlDoc.CreateElement("participantlist")
            currentElement.SetAttribute("plistversion", "2008")

            xmlDoc.AppendChild(currentElement)

            'Create the header items element
            currentElement = xmlDoc.CreateElement("headeritems")
            currentElement.SetAttribute("count", CStr(5))

            'Create and initialize the items listed in header items element
            Dim xmlHeaderItem As XmlElement

            'Define the column one item DeviceID
            xmlHeaderItem = xmlDoc.CreateElement("item")
            xmlHeaderItem.InnerText = "Device ID"
            xmlHeaderItem.SetAttribute("type", "field")
            currentElement.AppendChild(xmlHeaderItem)

            xmlHeaderItem = xmlDoc.CreateElement("item")
            xmlHeaderItem.InnerText = "Last Name"
            xmlHeaderItem.SetAttribute("type", "field")
            currentElement.AppendChild(xmlHeaderItem)

            xmlHeaderItem = xmlDoc.CreateElement("item")
            xmlHeaderItem.InnerText = "First Name"
            xmlHeaderItem.SetAttribute("type", "field")
            currentElement.AppendChild(xmlHeaderItem)

            xmlHeaderItem = xmlDoc.CreateElement("item")
            ' The header text here is "WebCT ID", the exact name convertToStudentList reads.
            xmlHeaderItem.InnerText = webctIdLabel & " ID"
            xmlHeaderItem.SetAttribute("type", "field")
            currentElement.AppendChild(xmlHeaderItem)

            xmlHeaderItem = xmlDoc.CreateElement("item")
            xmlHeaderItem.InnerText = "WCT Person ID"
            xmlHeaderItem.SetAttribute("type", "field")
            currentElement.AppendChild(xmlHeaderItem)

            xmlFragment.AppendChild(currentElement)

            'Create the participants element
            currentElement = xmlDoc.CreateElement("participants")

            Dim innerElement As XmlElement
            Dim webctStudent As WebCTLMSStudent

            For Each LMSStudent As TurningPoint.LMS.API.ILMSStudent In students

                webctStudent = CType(LMSStudent, WebCTLMSStudent)

                xmlHeaderItem = xmlDoc.CreateElement("participant")
                innerElement = xmlDoc.CreateElement("lastname")
                innerElement.InnerText = webctStudent.LastName
                xmlHeaderItem.AppendChild(innerElement)

                innerElement = xmlDoc.CreateElement("firstname")
                innerElement.InnerText = webctStudent.FirstName
                xmlHeaderItem.AppendChild(innerElement)

                innerElement = xmlDoc.CreateElement("custom")
                innerElement.SetAttribute("name", webctIdLabel & " ID")
                innerElement.InnerText = webctStudent.WebCTId
                xmlHeaderItem.AppendChild(innerElement)

                innerElement = xmlDoc.CreateElement("custom")
                innerElement.SetAttribute("name", "WCT Person ID")
                innerElement.InnerText = webctStudent.Id
                xmlHeaderItem.AppendChild(innerElement)

                ' This sets the participant's id attribute from DeviceId, which is the key the
                ' session uses for Participants lookups.
                xmlHeaderItem.SetAttribute("id", webctStudent.DeviceId)
                currentElement.AppendChild(xmlHeaderItem)

            Next

            ' The count attribute is set after the loop, so it equals the number of participant
            ' elements written.
            currentElement.SetAttribute("count", CStr(students.Count))
            xmlFragment.AppendChild(currentElement)

            ' Appending the fragment moves headeritems and participants under the root
            ' participantlist element, in that order.
            xmlDoc.DocumentElement.AppendChild(xmlFragment)
            List.Load(xmlDoc)
            Return List

        End Function

        ''' <summary>
        ''' POSTs the user IDs one per line as ASCII and reads a reply of "userID,deviceID" lines
        ''' into a map keyed by user ID. Reading stops at the first empty line or at the end of the
        ''' stream. For example, the reply "jdoe,1A2B3C" yields tpSettings("jdoe") = "1A2B3C".
        ''' </summary>
        Public Function downloadDeviceIDs(ByVal url As String, ByVal UserIDs As String()) As SortedList(Of String, String)

            Dim tpSettings As SortedList(Of String, String) = New SortedList(Of String, String)
            Dim values As String()
            Dim valuesLists As String
            Dim line As String
            Dim sWriter As StreamReader
            Dim iReq As WebRequest
            Dim iRes As WebResponse
            Dim req As StringBuilder
            Dim byteArray As Byte()

            Try

                req = New StringBuilder
                For Each line In UserIDs
                    req.AppendLine(line)
                Next

                valuesLists = req.ToString()
                iReq = System.Net.WebRequest.Create(url)
                iReq.Method = "POST"
                ' Create POST data and convert it to a byte array.
                byteArray = Encoding.ASCII.GetBytes(valuesLists)
                iReq.ContentLength = byteArray.Length
                iReq.GetRequestStream.Write(byteArray, 0, byteArray.Length)
                iReq.GetRequestStream.Close()

                ' Get the response.
                iRes = iReq.GetResponse()

                ' Get the response stream.
                sWriter = New StreamReader(iRes.GetResponseStream())
                ' Read the content.
                valuesLists = sWriter.ReadLine
                While Not valuesLists Is Nothing AndAlso valuesLists.Length > 0
                    values = Split(valuesLists, ",")
                    ' A line without a comma, or a duplicate user ID, throws here. The Catch turns
                    ' that into an LMSException.
                    tpSettings.Add(values(0), values(1))
                    valuesLists = sWriter.ReadLine
                End While
            Catch ex As Exception
                ' Every failure clears the map and throws an LMSException without the inner
                ' exception, so callers never receive a partial result.
                If tpSettings IsNot Nothing Then
                    tpSettings.Clear()
                End If
                Throw New LMSException(Messages.getMessage("LMSGUI-ErrorWebCTRegistraionServer", Nothing, Nothing, Nothing), LMSException.Type.LMSGeneral)
            Finally
                ' These null checks are needed because a failure before the response arrives
                ' leaves both the reader and the response unset.
                If sWriter IsNot Nothing Then
                    sWriter.Close()
                End If
                If iRes IsNot Nothing Then
                    iRes.Close()
                End If
            End Try

            Return tpSettings
        End Function

    End Class

End Namespace
