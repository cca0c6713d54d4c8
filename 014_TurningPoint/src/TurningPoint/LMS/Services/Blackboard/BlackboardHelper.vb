Imports System.Collections.Generic
Imports System.Xml
Imports TurningPoint
Imports TurningPoint.LMS.API

Namespace TurningPoint
Namespace LMS
Namespace Services
Namespace Blackboard
Public Class BlackboardHelper

    Public Sub New()

    End Sub

    ''' <summary>
    ''' Create a Session Participant List from a list of LMS students.
    ''' </summary>
    ''' <param name="students">List of Students of type ILMSStudent</param>
    ''' <returns>A TP ParticipantList object with the given List's elements.</returns>
    Public Function createParticipantList(ByVal students As List(Of ILMSStudent)) As TPSessionLibrary.TPParticipantList
        ' lms feeds both the header item and each participant's custom field name, so the two must
        ' stay identical. The "Blackboard User ID" text in the NoBBIDHeader message must match as
        ' well.
        Dim lms As String = "Blackboard"
        Dim plist As New TurningPoint.TPSessionLibrary.TPParticipantList()
        Dim doc As New XmlDocument()
        Dim frag As XmlDocumentFragment = doc.CreateDocumentFragment()
        Dim root As XmlElement = doc.CreateElement("participantlist")
        root.SetAttribute("plistversion", "2008")
        doc.AppendChild(root)
        ' root now points at headeritems. The document element is still participantlist, which
        ' receives the whole fragment at the end.
        root = doc.CreateElement("headeritems")
        root.SetAttribute("count", 4)
        Dim node As XmlElement
        Dim child As XmlElement
        child = doc.CreateElement("item")
        child.InnerText = "Device ID"
        child.SetAttribute("type", "field")
        root.AppendChild(child)
        child = doc.CreateElement("item")
        child.InnerText = "Last Name"
        child.SetAttribute("type", "field")
        root.AppendChild(child)
        child = doc.CreateElement("item")
        child.InnerText = "First Name"
        child.SetAttribute("type", "field")
        root.AppendChild(child)
        child = doc.CreateElement("item")
        child.InnerText = lms & " User ID" 'field header unique to this login
        child.SetAttribute("type", "field")
        root.AppendChild(child)
        root.AppendChild(child)
        frag.AppendChild(root)
        Dim student As BbLMSStudent
        root = doc.CreateElement("participants")
        ' Each element is converted to BbLMSStudent, so a list holding any other ILMSStudent type
        ' throws InvalidCastException.
        For Each student In students
            node = doc.CreateElement("participant")
            child = doc.CreateElement("lastname")
            child.InnerText = student.LastName
            node.AppendChild(child)
            child = doc.CreateElement("firstname")
            child.InnerText = student.FirstName
            node.AppendChild(child)
            child = doc.CreateElement("custom")
            child.SetAttribute("name", lms & " User ID") 'we're creating a custom field
            child.InnerText = student.Id  'we're setting the value of our custom field to the value of our students user id
            node.AppendChild(child)
            node.SetAttribute("id", student.DeviceId)
            root.AppendChild(node)
        Next
        ' Set after the loop from the list size. An empty list yields count 0 and no participant
        ' elements.
        root.SetAttribute("count", students.Count)
        frag.AppendChild(root)
        doc.DocumentElement.AppendChild(frag)
        plist.Load(doc)
        Return plist
    End Function

End Class
End Namespace
End Namespace
End Namespace
End Namespace
