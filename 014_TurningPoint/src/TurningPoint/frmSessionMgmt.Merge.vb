Imports System.IO
Imports System.Xml

Namespace TurningPoint
Partial Public Class frmSessionMgmt

    ''' <summary>
    ''' Merges the sessions selected in IOList into the one session file sSaveName. Each session is
    ''' extracted to Temp\1 .. Temp\n (the current session is copied from Current Session) and
    ''' brought to the 2008 format. The merged TPSession.xml is built in Temp\Master on the first
    ''' session: the questions of the others follow its own (numbered on), and the participant
    ''' lists are joined as MergePlists joins them (a header once by name, a participant once by
    ''' device ID, the first session holding an ID supplies its fields). With ChkIncludePPT checked
    ''' the sessions' presentations go in too (MergePPTs). bRefresh fills the session list again.
    ''' </summary>
    Private Function MergeSessions(ByVal bRefresh As Boolean, ByVal sSaveName As String, ByVal IOList As ListView) As Boolean
        Dim sTemp As String = USERAPPDATA & "\Temp"
        Dim sFolder As String = IIf(IOList.Name = "BackupView", m_sMyDocs & "\Sessions\Backup", m_sMyDocs & "\Sessions")
        Dim nSessions As Integer = IOList.SelectedItems.Count
        Dim oMaster As XmlDocument = Nothing
        Dim sDir As String

        m_bHold = True
        Me.Cursor = Cursors.WaitCursor
        Try
            For i As Integer = 0 To nSessions
                sDir = sTemp & "\" & IIf(i = 0, "Master", CStr(i))
                If Directory.Exists(sDir) Then Directory.Delete(sDir, True)
                Directory.CreateDirectory(sDir)
            Next

            For i As Integer = 1 To nSessions
                sDir = sTemp & "\" & i
                If IOList.SelectedItems(i - 1).Text = DISPLAYTEXT("CurSess") Then
                    File.Copy(USERAPPDATA & "\Current Session\TPSession.xml", sDir & "\TPSession.xml")
                Else
                    ControlModule.UnZipFile(sFolder & "\" & IOList.SelectedItems(i - 1).Text, sDir, False)
                End If
                If GetXMLVersion(sDir & "\TPSession.xml") <> "2008" Then ConvertTPSessionTo2008Format(sDir, "", True)

                Dim oDoc As New XmlDocument
                oDoc.Load(sDir & "\TPSession.xml")
                If oMaster Is Nothing Then
                    oMaster = oDoc
                    Continue For
                End If

                Dim oQuestions As XmlElement = oMaster.DocumentElement.SelectSingleNode("questions")
                If oQuestions Is Nothing Then oQuestions = oMaster.DocumentElement.AppendChild(oMaster.CreateElement("questions"))
                For Each oQ As XmlElement In oDoc.DocumentElement.SelectNodes("questions/question")
                    oQuestions.AppendChild(oMaster.ImportNode(oQ, True))
                Next

                Dim oPList As XmlElement = oMaster.DocumentElement.SelectSingleNode("participantlist")
                Dim oOther As XmlElement = oDoc.DocumentElement.SelectSingleNode("participantlist")
                If oOther IsNot Nothing AndAlso oPList Is Nothing Then
                    oMaster.DocumentElement.InsertBefore(oMaster.ImportNode(oOther, True), oQuestions)
                ElseIf oOther IsNot Nothing Then
                    Dim oHeaders As XmlElement = oPList.SelectSingleNode("headeritems")
                    Dim oParts As XmlElement = oPList.SelectSingleNode("participants")
                    For Each oItem As XmlElement In oOther.SelectNodes("headeritems/item")
                        Dim bFound As Boolean = False
                        For Each oMine As XmlElement In oHeaders.SelectNodes("item")
                            If oMine.InnerText = oItem.InnerText Then bFound = True
                        Next
                        If Not bFound Then oHeaders.AppendChild(oMaster.ImportNode(oItem, True))
                    Next
                    For Each oPart As XmlElement In oOther.SelectNodes("participants/participant")
                        Dim bFound As Boolean = False
                        For Each oMine As XmlElement In oParts.SelectNodes("participant")
                            If LTrimZeros(oMine.GetAttribute("id")).ToUpper = LTrimZeros(oPart.GetAttribute("id")).ToUpper Then bFound = True
                        Next
                        If Not bFound Then oParts.AppendChild(oMaster.ImportNode(oPart, True))
                    Next
                    oHeaders.SetAttribute("count", oHeaders.SelectNodes("item").Count)
                    oParts.SetAttribute("count", oParts.SelectNodes("participant").Count)
                End If

                Dim oFeedback As XmlElement = oDoc.DocumentElement.SelectSingleNode("userfeedback")
                If oFeedback IsNot Nothing Then
                    Dim oMineFb As XmlElement = oMaster.DocumentElement.SelectSingleNode("userfeedback")
                    If oMineFb Is Nothing Then
                        oMaster.DocumentElement.AppendChild(oMaster.ImportNode(oFeedback, True))
                    Else
                        For Each oFb As XmlNode In oFeedback.ChildNodes
                            oMineFb.AppendChild(oMaster.ImportNode(oFb, True))
                        Next
                    End If
                End If
            Next

            ' The questions of all sessions are numbered on from 1, so ids and order stay unique.
            Dim n As Integer = 0
            For Each oQ As XmlElement In oMaster.DocumentElement.SelectNodes("questions/question")
                n += 1
                oQ.SetAttribute("id", n)
                oQ.SetAttribute("order", n)
            Next
            CType(oMaster.DocumentElement.SelectSingleNode("questions"), XmlElement).SetAttribute("count", n)
            Dim sName As String = Path.GetFileName(sSaveName)
            If sName.ToLower.EndsWith(".tpz") Then sName = sName.Substring(0, sName.Length - 4)
            oMaster.DocumentElement.SetAttribute("name", sName)
            oMaster.Save(sTemp & "\Master\TPSession.xml")

            If ChkIncludePPT.Checked Then MergePPTs(nSessions, Nothing)
            m_sMSaveName = sSaveName
            SaveSession(sTemp & "\Master")
        Catch ex As Exception
            LogNewEvent("MergeSessions " & ex.Message)
            TPMessageBox(ex.Message, DISPLAYTEXT("TP-Reps"), MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
            Return False
        Finally
            m_bHold = False
            Me.Cursor = Cursors.Default
        End Try

        If bRefresh Then FillSessions(True)
        Return True
    End Function

End Class
End Namespace
