Imports System.Collections.Generic
Imports System.Xml
Imports System.Xml.XPath
Imports TurningPoint.LMS.API
Imports TurningPoint.TPSessionLibrary


Namespace TurningPoint.LMS.Services.D2L
Public Class D2LHelper

    ''' <summary>
    ''' The key and iv arrays are handed to AESEncryption once, in the constructor. Changing either
    ''' one changes what encrypt returns for every caller of this helper.
    ''' </summary>
    Private key As Byte() = Convert.FromBase64String("AAAAAAAAAAAAAAAAAAAAAA==")
    ''' <summary>
    ''' Byte(15) declares an upper bound of 15, giving 16 bytes.
    ''' </summary>
    Private iv As Byte() = New Byte(15) {}
    Private cryptoManager As AESEncryption

    Public Sub New()
        cryptoManager = New AESEncryption(key, iv)
    End Sub

    ''' <summary>
    ''' Delegates entirely to the AESEncryption instance built in the constructor, so the output
    ''' depends only on the key and iv above.
    ''' </summary>
    Public Function encrypt(ByVal toEncrypt As String) As String
        Return cryptoManager.Encrypt(toEncrypt)
    End Function

    ''' <summary>
    ''' Builds a participantlist XML document and loads it into a new TPParticipantList. The root
    ''' holds a headeritems block of five column names, then a participants block with one
    ''' participant per student in list order.
    ''' </summary>
    Public Function createParticipantList(ByVal students As List(Of D2LLMSStudent)) As TPParticipantList
        Dim newParticipantList As New TPParticipantList()
        Dim parRoot As XmlElement
        Dim parFrag As XmlDocumentFragment
        Dim elem, child As XmlElement
        Dim provider As String = "Desire2Learn"
        Dim plistdoc As New XmlDocument
        ' The fragment collects headeritems and participants so both are attached under the root
        ' in one step at the end, keeping that order.
        parFrag = plistdoc.CreateDocumentFragment()

        parRoot = plistdoc.CreateElement("participantlist")
        parRoot.SetAttribute("plistversion", "2008")

        ' The root must be attached now, so that DocumentElement is available when the fragment is
        ' appended.
        plistdoc.AppendChild(parRoot)

        parRoot = plistdoc.CreateElement("headeritems")
        ' The count of 5 is fixed and matches the five item elements added below. Adding or
        ' removing a column means updating it by hand.
        parRoot.SetAttribute("count", 5)
        child = plistdoc.CreateElement("item")
        child.InnerText = "Device ID"
        child.SetAttribute("type", "field")
        parRoot.AppendChild(child)

        child = plistdoc.CreateElement("item")
        child.InnerText = "Last Name"
        child.SetAttribute("type", "field")
        parRoot.AppendChild(child)

        child = plistdoc.CreateElement("item")
        child.InnerText = "First Name"
        child.SetAttribute("type", "field")
        parRoot.AppendChild(child)

        child = plistdoc.CreateElement("item")
        child.InnerText = "User ID"
        child.SetAttribute("type", "field")
        parRoot.AppendChild(child)

        child = plistdoc.CreateElement("item")
        ' This gives the header "Desire2Learn Student ID", the same text used as the custom
        ' element's name attribute, which ties that column to the custom value.
        child.InnerText = provider & " Student ID"
        child.SetAttribute("type", "field")
        parRoot.AppendChild(child)

        parFrag.AppendChild(parRoot)

        parRoot = plistdoc.CreateElement("participants")

        ' A Nothing list throws NullReferenceException here. An empty list gives a participants
        ' element with count 0 and no children.
        For Each student As D2LLMSStudent In students
            child = plistdoc.CreateElement("participant")
            ' DeviceId becomes the id attribute, matching the "Device ID" header.
            child.SetAttribute("id", student.DeviceId)
            parRoot.AppendChild(child)

            elem = plistdoc.CreateElement("lastname")
            elem.InnerText = student.LastName
            child.AppendChild(elem)

            elem = plistdoc.CreateElement("firstname")
            elem.InnerText = student.FirstName
            child.AppendChild(elem)

            elem = plistdoc.CreateElement("userdata")
            ' Username fills userdata, the value shown under the "User ID" header.
            elem.InnerText = student.Username
            child.AppendChild(elem)

            elem = plistdoc.CreateElement("custom")
            elem.SetAttribute("name", provider & " Student ID")
            elem.InnerText = student.Id
            child.AppendChild(elem)
        Next
        ' The count is taken from students.Count after the loop. For example, three students give
        ' count="3", which always equals the number of participant elements added.
        parRoot.SetAttribute("count", students.Count)
        parFrag.AppendChild(parRoot)
        plistdoc.DocumentElement.AppendChild(parFrag)

        ' The finished XmlDocument is handed to TPParticipantList.Load, which turns the XML into
        ' the returned list.
        newParticipantList.Load(plistdoc)
        Return newParticipantList
    End Function

End Class

Public Class D2LLMSCourse
    Implements ILMSCourse

    Private iId As String
    Private iName As String

    Public Sub New(ByVal newId As String, ByVal newName As String)
        iId = newId
        iName = newName
    End Sub

    Public Property Name As String Implements ILMSCourse.Name
        Get
            Return iName
        End Get
        Set(ByVal value As String)
            iName = value
        End Set
    End Property

    Public Property Id As String Implements ILMSCourse.Id
        Get
            Return iId
        End Get
        Set(ByVal value As String)
            iId = value
        End Set
    End Property

End Class

Public Class D2LLMSInstitution
    Implements ILMSInstitution

    Private iId As String
    Private iName As String

    Public Sub New(ByVal newId As String, ByVal newName As String)
        iId = newId
        iName = newName
    End Sub
    Public Property Name As String Implements ILMSInstitution.Name
        Get
            Return iName
        End Get
        Set(ByVal value As String)
            iName = value
        End Set
    End Property
    Public Property Id As String Implements ILMSInstitution.Id
        Get
            Return iId
        End Get
        Set(ByVal value As String)
            iId = value
        End Set
    End Property
End Class

Public Class D2LLMSStudent
    Implements ILMSStudent

    ''' <summary>
    ''' d2lScore is not set by the constructor, so Score stays Nothing until it is assigned.
    ''' </summary>
    Private sId, dId, fName, lName, d2lScore, uname As String

    ''' <summary>
    ''' The parameters come in the order device id, last name, first name, username, then student
    ''' id. All are strings, so a swapped argument compiles without complaint.
    ''' </summary>
    Public Sub New(ByVal newDeviceId As String, ByVal newLastName As String, ByVal newFirstName As String, ByVal newUsername As String, ByVal newStudentId As String)
        sId = newStudentId
        dId = newDeviceId
        fName = newFirstName
        lName = newLastName
        uname = newUsername
    End Sub

    Public Property FirstName As String Implements ILMSStudent.FirstName
        Get
            Return fName
        End Get
        Set(ByVal value As String)
            fName = value
        End Set
    End Property

    Public Property LastName As String Implements ILMSStudent.LastName
        Get
            Return lName
        End Get
        Set(ByVal value As String)
            lName = value
        End Set
    End Property

    Public Property DeviceId As String Implements ILMSStudent.DeviceId
        Get
            Return dId
        End Get
        Set(ByVal value As String)
            dId = value
        End Set
    End Property

    Public Property Id As String Implements ILMSStudent.Id
        Get
            Return sId
        End Get
        Set(ByVal value As String)
            sId = value
        End Set
    End Property

    Public Property Score As String Implements ILMSStudent.Score
        Get
            Return d2lScore
        End Get
        Set(ByVal value As String)
            d2lScore = value
        End Set
    End Property

    ''' <summary>
    ''' Username has no Implements clause, so it is reachable only through a D2LLMSStudent
    ''' reference, as createParticipantList uses it, not through ILMSStudent.
    ''' </summary>
    Public Property Username As String
        Get
            Return uname
        End Get
        Set(ByVal value As String)
            uname = value
        End Set
    End Property

End Class
End Namespace
