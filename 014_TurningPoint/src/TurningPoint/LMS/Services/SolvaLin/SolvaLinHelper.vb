Imports System.Xml
Imports TurningPoint.LMS.API

Namespace TurningPoint.LMS.Services.SolvaLin

    ''' <summary>
    ''' The single institution the web registration roster service offers.
    ''' </summary>
    Public Class SolvaLinInstitution
        Implements ILMSInstitution

        Public Sub New(ByVal newId As String, ByVal newName As String)
            Id = newId
            Name = newName
        End Sub

        Public Property Name() As String Implements ILMSInstitution.Name
        Public Property Id() As String Implements ILMSInstitution.Id
    End Class

    ''' <summary>
    ''' A course of the roster list ("id|name").
    ''' </summary>
    Public Class SolvaLinCourse
        Implements ILMSCourse

        Public Sub New(ByVal newId As String, ByVal newName As String)
            Id = newId
            Name = newName
        End Sub

        Public Property Name() As String Implements ILMSCourse.Name
        Public Property Id() As String Implements ILMSCourse.Id
    End Class

    Public Class SolvaLinHelper
        Const IDLABEL As String = "Web Registration ID"

        ''' <summary>
        ''' Builds a participant list (2008 format) from the roster's students: device ID, last and
        ''' first name, and the registration ID as a custom field.
        ''' </summary>
        Public Function createParticipantList(ByVal students As List(Of ILMSStudent)) As TPSessionLibrary.TPParticipantList
            Dim newList As New TPSessionLibrary.TPParticipantList()
            Dim doc As New XmlDocument()
            Dim root As XmlElement = doc.CreateElement("participantlist")
            root.SetAttribute("plistversion", "2008")
            doc.AppendChild(root)

            Dim headers As XmlElement = doc.CreateElement("headeritems")
            Dim header As XmlElement
            For Each name As String In New String() {"Device ID", "Last Name", "First Name", IDLABEL}
                header = doc.CreateElement("item")
                header.InnerText = name
                header.SetAttribute("type", "field")
                headers.AppendChild(header)
            Next
            headers.SetAttribute("count", "4")
            root.AppendChild(headers)

            Dim participants As XmlElement = doc.CreateElement("participants")
            Dim participant, item As XmlElement
            For Each student As ILMSStudent In students
                participant = doc.CreateElement("participant")
                participant.SetAttribute("id", student.DeviceId)
                item = doc.CreateElement("lastname")
                item.InnerText = student.LastName
                participant.AppendChild(item)
                item = doc.CreateElement("firstname")
                item.InnerText = student.FirstName
                participant.AppendChild(item)
                item = doc.CreateElement("custom")
                item.SetAttribute("name", IDLABEL)
                item.InnerText = student.Id
                participant.AppendChild(item)
                participants.AppendChild(participant)
            Next
            participants.SetAttribute("count", CStr(students.Count))
            root.AppendChild(participants)

            newList.Load(doc)
            Return newList
        End Function
    End Class

End Namespace
