' Builds per-user folder paths, makes sure the template and application data folders exist, then
' reads a saved path from settings.xml in the application data folder. The constructor calls
' GetSettings, so TPSavePath is filled as soon as the object exists. If the file is missing, or it
' has no tpsavepath element, the property stays Nothing.
Imports System.IO
Imports System.Xml

Class Settings
    Public APPDATA As String = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\AlvaTra\TurningPoint"
    Public TEMPLATEPATH As String = Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments) & "\TurningPoint\Participants\Templates"
    Public PARTPATH As String = Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments) & "\TurningPoint\Participants"
    Private _TPSavePath As String
    Public ReadOnly Property TPSavePath() As String
        Get
            Return _TPSavePath
        End Get
    End Property

    Sub New()
        ' CreateDirectory also builds each missing parent, so this creates PARTPATH too.
        If IO.Directory.Exists(TEMPLATEPATH) = False Then IO.Directory.CreateDirectory(TEMPLATEPATH)
        If IO.Directory.Exists(APPDATA) = False Then IO.Directory.CreateDirectory(APPDATA)
        GetSettings()
    End Sub

    Public Sub GetSettings()
        Dim oXmlDoc As New XmlDocument
        Dim xmlNode As XmlElement
        Dim child As XmlNode
        Dim attrib As XmlAttribute
        If File.Exists(APPDATA & "\settings.xml") Then
            Try
                ' With no resolver, Load does not fetch external DTDs or entities.
                oXmlDoc.XmlResolver = Nothing
                oXmlDoc.Load(APPDATA & "\settings.xml")
                ' Only direct children of the root element are checked, and if several are named
                ' tpsavepath the last one wins.
                For Each child In oXmlDoc.DocumentElement.ChildNodes
                    If child.Name = "tpsavepath" Then _TPSavePath = child.InnerText
                Next
            Catch ex As Exception
                ' Errors are shown, not rethrown, so construction still completes and TPSavePath
                ' keeps whatever was set before the failure.
                DataMethods.TPMessageBox(ex.ToString, "DraleZa", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
            End Try
        End If
        oXmlDoc = Nothing
        child = Nothing
        xmlNode = Nothing
        attrib = Nothing
    End Sub
End Class
