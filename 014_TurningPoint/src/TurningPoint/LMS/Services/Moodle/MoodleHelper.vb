Imports System.Web.Services.Protocols
Imports System
Imports System.Xml

Imports TurningPoint.XmlUtils
Imports System.Collections.Generic

Namespace TurningPoint.LMS.Services.Moodle
    Public Class MoodleHelper
        ''' <summary>
        ''' Key bytes that the constructor passes, together with iv, to the single AESEncryption
        ''' instance; every value this helper encrypts uses this pair.
        ''' </summary>
        Dim key As Byte() = Convert.FromBase64String("UExBQ0VIT0xERVJLRVkxMg==")
        Dim iv As Byte() = {&H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0}
        ''' <summary>
        ''' Created once in New and reused by encrypt. MoodleServiceAdapter builds one helper, so
        ''' all of its credential encryption goes through this one instance.
        ''' </summary>
        Dim cryptoManager As AESEncryption
        Sub New()
            cryptoManager = New AESEncryption(key, iv)
            ' Puts the manager into ECB mode before any encrypt call. PMHelper builds its manager
            ' the same way but does not make this call.
            cryptoManager.UseECBChipher()
        End Sub


        ''' <summary>
        ''' Returns the manager's encrypted form of the string. MoodleServiceAdapter calls it for
        ''' the user name and for the password before every service call.
        ''' </summary>
        Public Function encrypt(ByVal toEncrypt As String) As String
            Return cryptoManager.Encrypt(toEncrypt)
        End Function

        ''' <summary>
        ''' Builds participant-list XML from the students and loads it into a new TPParticipantList.
        ''' Every item must be a MoodleLMSStudent, because the For Each variable has that type and
        ''' any other ILMSStudent fails the cast; Username, read below, exists only on that class.
        ''' </summary>
        Function createParticipantList(ByVal students As List(Of API.ILMSStudent)) As TPSessionLibrary.TPParticipantList
            Const MOODLE As String = "Moodle"
            Dim newList As New TPSessionLibrary.TPParticipantList()
            Dim doc = New XmlDocument()
            Dim DocParent As XmlDocumentFragment
            DocParent = doc.CreateDocumentFragment()


            Dim element1 As XmlElement
            ' Create the root element of the document.
            element1 = doc.CreateElement("participantlist")
            element1.SetAttribute("plistversion", "2008")
            ' The root is added first so that doc.DocumentElement refers to it at the end. The
            ' header and participant elements are collected in DocParent and attached to the root
            ' in one step, headeritems before participants.
            doc.AppendChild(element1)

            'create the header items
            element1 = doc.CreateElement("headeritems")
            ' Fixed at 5, matching the five item elements appended below.
            element1.SetAttribute("count", 5)

            Dim subitem As XmlElement
            subitem = doc.CreateElement("item")
            subitem.InnerText = "Device ID"
            subitem.SetAttribute("type", "field")
            element1.AppendChild(subitem)

            subitem = doc.CreateElement("item")
            ' These two custom header names are the keys that
            ' MoodleServiceAdapter.convertToStudentList reads back through Header, so changing
            ' this text breaks that lookup.
            subitem.InnerText = MOODLE + " User Id"
            subitem.SetAttribute("type", "field")
            element1.AppendChild(subitem)

            subitem = doc.CreateElement("item")
            subitem.InnerText = MOODLE + " Login Id"
            subitem.SetAttribute("type", "field")
            element1.AppendChild(subitem)

            subitem = doc.CreateElement("item")
            subitem.InnerText = "Last Name"
            subitem.SetAttribute("type", "field")
            element1.AppendChild(subitem)

            subitem = doc.CreateElement("item")
            subitem.InnerText = "First Name"
            subitem.SetAttribute("type", "field")
            element1.AppendChild(subitem)


            DocParent.AppendChild(element1)

            ' Create and insert into the document the participants
            element1 = doc.CreateElement("participants")

            Dim student As MoodleLMSStudent
            For Each student In students
                subitem = doc.CreateElement("participant")
                ' The device ID keys each participant. Two custom values, then first name, then
                ' last name follow as child elements, while the header lists last name before
                ' first name.
                subitem.SetAttribute("id", student.DeviceId)
                element1.AppendChild(subitem)

                Dim subPropItem As XmlElement
                subPropItem = doc.CreateElement("custom")
                subPropItem.SetAttribute("name", MOODLE + " User Id")
                subPropItem.InnerText = student.Id
                subitem.AppendChild(subPropItem)

                subPropItem = doc.CreateElement("custom")
                subPropItem.SetAttribute("name", MOODLE + " Login Id")
                subPropItem.InnerText = student.Username
                subitem.AppendChild(subPropItem)

                subPropItem = doc.CreateElement("firstname")
                subPropItem.InnerText = student.FirstName
                subitem.AppendChild(subPropItem)

                subPropItem = doc.CreateElement("lastname")
                subPropItem.InnerText = student.LastName
                subitem.AppendChild(subPropItem)

            Next

            ' Set after the loop from students.Count. For example, two students give count "2" and
            ' two participant elements; an empty list still gives an empty participants element.
            element1.SetAttribute("count", students.Count)
            DocParent.AppendChild(element1)
            doc.DocumentElement.AppendChild(DocParent)

            newList.Load(doc)
            Return newList
        End Function
    End Class
End Namespace
