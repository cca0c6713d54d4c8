Namespace TurningPoint
''' <summary>
''' A wizard that signs in to a web service, lets the user pick a term, content area and assessment,
''' then uploads a TurningPoint session file. Each step is a panel shown by DisplayStep and advanced
''' by btnNext_Click, and every step signs in again before it calls the service.
''' </summary>
Public Class frmZalveFen

#Region "Globals"

    ''' <summary>
    ''' The values run 1 to 4 with no gaps, so btnBack_Click can go back one step by subtracting 1.
    ''' Login is 1 and hides Back, so the step never drops below Login.
    ''' </summary>
    Enum eVPStep
        Login = 1
        Context = 2
        Assessment = 3
        Success = 4
    End Enum

    ''' <summary>
    ''' Web service proxy, replaced by each Login call and then used by GetContextInfo,
    ''' GetAssessmentInfo and SendData.
    ''' </summary>
    Dim oVP As ZalveFen.VPService
    ''' <summary>
    ''' Second pipe-separated field of a VP_OK login reply. It is passed to every later service call
    ''' and cleared when a login is rejected.
    ''' </summary>
    Dim sAuthBlock As String
    ''' <summary>
    ''' Set only by SendData on a VP_OK upload reply. btnNext_Click reads it, resets it and closes
    ''' the form.
    ''' </summary>
    Dim m_bSuccess As Boolean = False
    Dim bKey() As Byte = {0, 0, 0, 0, 0, 0, 0, 0}
    Dim bIV() As Byte = {0, 0, 0, 0, 0, 0, 0, 0}

    ''' <summary>
    ''' One DES instance built from bKey and bIV. It encrypts both the login string and the uploaded
    ''' session XML.
    ''' </summary>
    Dim DES As DESEncryption = New DESEncryption(bKey, bIV)
    ''' <summary>
    ''' Set only inside DisplayStep, after its warning check, so a step that fails leaves the
    ''' previous step current.
    ''' </summary>
    Dim CurrentStep As eVPStep
    Dim iContextID As Integer
    ''' <summary>
    ''' saContext, saTerm and saAssessment hold split service replies: index 0 is the status, then
    ''' ID and name pairs. For example "VP_OK|7|Fall|9|Spring" lists Fall and Spring, and choosing
    ''' Spring (index 4) gives ID saTerm(3) = 9.
    ''' </summary>
    Dim saContext() As String
    Dim iTermID As Integer
    Dim saTerm() As String
    Dim iAssessmentID As Integer
    Dim saAssessment() As String

#End Region

#Region "Form Behavior"

    ''' <summary>
    ''' A non-empty lblWarning stops the step change and just shows the warning. Callers clear it
    ''' first, and the Get...Info methods set it on failure, so a failed fetch keeps the wizard
    ''' where it was.
    ''' </summary>
    Public Sub DisplayStep(ByVal iStep As eVPStep)

        If lblWarning.Text <> "" Then
            lblWarning.Visible = True
            Exit Sub
        End If

        ' Hide all panels and reset the buttons before showing the one panel for iStep. Success
        ' shows no panel and hides Next.
        pnlAssessment.Visible = False
        pnlLogin.Visible = False
        pnlContext.Visible = False

        btnNext.Visible = True
        btnNext.Enabled = True
        btnBack.Visible = True

        CurrentStep = iStep

        Select Case iStep
            Case eVPStep.Login
                pnlLogin.Visible = True
                btnBack.Visible = False
                btnNext.Text = DISPLAYTEXT("VntPnt-Login")
            Case eVPStep.Context
                pnlContext.Visible = True
                btnNext.Text = DISPLAYTEXT("Next")
            Case eVPStep.Assessment
                pnlAssessment.Visible = True
                ' Rebuilt on every visit. The current-session entry is added and selected only
                ' when TPSession.xml exists in the CurrentSession directory. Otherwise nothing is
                ' selected, and btnNext_Click's check on SelectedIndex asks for a session.
                cboSession.Items.Clear()
                If System.IO.File.Exists(m_oSettings.GetPath(Settings.TurningPointPaths.CurrentSession) & "\TPSession.xml") Then _
                    cboSession.SelectedIndex = cboSession.Items.Add("<< " & DISPLAYTEXT("CurSess") & " >>")
                cboSession.Items.Add("<< " & DISPLAYTEXT("Setup-Change") & " >>")

                btnNext.Text = DISPLAYTEXT("VntPnt-Upload")

            Case eVPStep.Success
                btnNext.Visible = False

        End Select
        
    End Sub

    ''' <summary>
    ''' Fills txtServer and txtUsername from loginfo.xml, read as root tplogin, then ZalveFen, then
    ''' server and username; no password is stored. A missing or malformed file is ignored and the
    ''' fields stay as they are. If several ZalveFen nodes exist, the last values read win.
    ''' </summary>
    Public Sub LoadSettings()

        Try

            'Read XML doc in the users settings directory, if ENode is ZalveFen then read this VP Account
            'Username and Server since we don't keep a password.
            Dim sSettings As String = m_oSettings.GetPath(Settings.TurningPointPaths.UserAppData)
            If Not System.IO.Directory.Exists(sSettings) Then System.IO.Directory.CreateDirectory(sSettings)

            Dim sSettingsFile As String = sSettings & "\loginfo.xml"
            Dim oXdoc As New System.Xml.XmlDocument
            oXdoc.Load(sSettingsFile)
            Dim nodeLogin As System.Xml.XmlNode = oXdoc.DocumentElement

            If nodeLogin.Name = "tplogin" Then
                If nodeLogin.HasChildNodes Then
                    For Each oNode As System.Xml.XmlNode In nodeLogin.ChildNodes
                        If oNode.Name = "ZalveFen" Then
                            If oNode.HasChildNodes Then
                                For Each oExportNode As System.Xml.XmlNode In oNode.ChildNodes
                                    Select Case oExportNode.Name
                                        Case "server"
                                            txtServer.Text = oExportNode.InnerText
                                        Case "username"
                                            txtUsername.Text = oExportNode.InnerText
                                    End Select
                                Next
                            End If
                        End If
                    Next
                End If
            End If

        Catch ex As Exception

            'Didn't Load - it's ok...might not exist.
            Exit Sub

        End Try

    End Sub

    ''' <summary>
    ''' Tries to update the existing loginfo.xml and keep its other children. If loading or updating
    ''' fails, it rewrites the file holding only this entry, which drops anything else it held. If
    ''' that also fails, a warning box is shown.
    ''' </summary>
    Public Sub SaveSettings()
        Try

            'Write XML doc in the users settings directory, 
            Dim sSettings As String = m_oSettings.GetPath(Settings.TurningPointPaths.UserAppData)
            If Not System.IO.Directory.Exists(sSettings) Then System.IO.Directory.CreateDirectory(sSettings)
            Dim sSettingsFile As String = sSettings & "\loginfo.xml"
            Dim oXdoc As System.Xml.XmlDocument = New System.Xml.XmlDocument
            Try
                oXdoc.Load(sSettingsFile)
                'We need to remove & rewrite the ZalveFen node, since it will come in at a different
                'place depending on what other items were selected.
                If Not oXdoc.DocumentElement.SelectSingleNode("ZalveFen") Is Nothing Then _
                    oXdoc.DocumentElement.RemoveChild(oXdoc.DocumentElement.SelectSingleNode("ZalveFen"))

                Dim oVPNode, oSet As System.Xml.XmlNode
                oVPNode = oXdoc.CreateElement("ZalveFen")

                oSet = oXdoc.CreateElement("server")
                oSet.InnerText = txtServer.Text
                oVPNode.AppendChild(oSet)

                oSet = oXdoc.CreateElement("username")
                oSet.InnerText = txtUsername.Text
                oVPNode.AppendChild(oSet)

                oXdoc.DocumentElement.AppendChild(oVPNode)
                oXdoc.Save(sSettingsFile)

            Catch ex As Exception
                ' Fallback document built by hand. SecurityElement.Escape turns <, >, &, quotes
                ' and apostrophes into entities so the server or username text cannot break the
                ' markup.
                Dim sXML As String = ""
                sXML = "<tplogin><ZalveFen><server>" & System.Security.SecurityElement.Escape(txtServer.Text) & "</server><username>" & _
                    System.Security.SecurityElement.Escape(txtUsername.Text) & "</username></ZalveFen></tplogin>"
                oXdoc.LoadXml(sXML)
                Dim oWriter As New System.Xml.XmlTextWriter(sSettingsFile, Nothing)
                oWriter.Formatting = Xml.Formatting.None
                oXdoc.Save(oWriter)
                oWriter.WriteEndDocument()
                oWriter.Close()
                oWriter = Nothing
            End Try

        Catch ex As Exception
            TPMessageBox(DISPLAYTEXT("EntMan-WriteSettingsFail"), "TurningPoint", MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
        End Try
       
    End Sub


    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

    Public Sub SetFormText()
        Me.Text = "TurningPoint - ZalveFen"
        Me.lblHeader.Text = DISPLAYTEXT("TBar-VntgPnt")
        Me.lblPassword.Text = DISPLAYTEXT("EntMan-Pwd")
        Me.lblUsername.Text = DISPLAYTEXT("EntMan-User")
        Me.lblServer.Text = DISPLAYTEXT("EntMan-Server")
        Me.lblTerm.Text = DISPLAYTEXT("VntPnt-Term")
        Me.lblContext.Text = DISPLAYTEXT("VntPnt-ContentArea")
        Me.lblAssessment.Text = DISPLAYTEXT("VntPnt-Assessment")
        Me.btnCancel.Text = DISPLAYTEXT("Cancel")
        Me.btnNext.Text = DISPLAYTEXT("Finish")
        Me.btnBack.Text = DISPLAYTEXT("Back")

        Me.Label1.Text = DISPLAYTEXT("CtlMod-Session") & ":"

    End Sub

    ''' <summary>
    ''' SetFormText runs before LoadSettings fills the fields. DisplayStep(Login) then replaces the
    ''' Next caption that SetFormText set.
    ''' </summary>
    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        'add any initialization after the InitializeComponent() call.
        Language.RTLAlignForm(Me)
        SetFormText()
        LoadSettings()
        DisplayStep(eVPStep.Login)

    End Sub


    ''' <summary>
    ''' Needs GetContextInfo to have filled saTerm and saContext, with the combo boxes showing names
    ''' from them. Each ID is the element just before the chosen name, and with duplicate names
    ''' IndexOf resolves to the first. iTermID is kept for the later upload.
    ''' </summary>
    Sub GetAssessmentInfo()

        iContextID = CInt(saContext(Array.IndexOf(saContext, cboContext.Text) - 1))
        iTermID = CInt(saTerm(Array.IndexOf(saTerm, cboTerm.Text) - 1))

        Try

            'Get assessments available for the term/context
            Dim sResult As String
            sResult = oVP.GetAssessments(sAuthBlock, iTermID, iContextID)

            'Put results in an array
            saAssessment = Split(sResult, "|")
            cboAssessment.Items.Clear()

            ' Any status other than VP_OK sets a generic error, which keeps the wizard on the
            ' Context step.
            If saAssessment(0) = "VP_OK" Then
                For iCount As Integer = 2 To UBound(saAssessment) Step 2
                    cboAssessment.Items.Add(saAssessment(iCount))
                Next
                ' VP_OK with no pairs leaves the list empty. The warning then blocks the move to
                ' the Assessment step.
                If cboAssessment.Items.Count = 0 Then
                    lblWarning.Text = DISPLAYTEXT("VntPnt-NoAssessments")
                Else
                    cboAssessment.Text = saAssessment(2)
                End If
            Else
                lblWarning.Text = DISPLAYTEXT("VntPnt-Error")
            End If



        Catch ex As Exception

            ' Any exception from the service call or from parsing the reply lands here.
            lblWarning.Text = DISPLAYTEXT("VntPnt-NotFound")
            Exit Sub

        End Try

    End Sub

    ''' <summary>
    ''' Two calls in a row, terms then content areas, parsed with the same status, ID and name
    ''' layout. The content areas are fetched even if the terms failed. A later warning can replace
    ''' an earlier one, but either way the non-empty text stops DisplayStep.
    ''' </summary>
    Sub GetContextInfo()

        Try

            'Get list of accessible terms and contexts;

            Dim sResult As String
            Dim iCount As Integer
            sResult = oVP.GetTerm(sAuthBlock)

            'Put results in an array
            saTerm = Split(sResult, "|")
            cboTerm.Items.Clear()

            'First field should be VP_OK, and is succeeding '|' name '|' ID '|'
            If saTerm(0) = "VP_OK" Then
                For iCount = 2 To UBound(saTerm) Step 2
                    cboTerm.Items.Add(saTerm(iCount))
                Next
                If cboTerm.Items.Count = 0 Then
                    lblWarning.Text = DISPLAYTEXT("VntPnt-NoTerms")
                Else
                    cboTerm.Text = saTerm(2)
                End If
            Else
                lblWarning.Text = DISPLAYTEXT("VntPnt-Error")
            End If

            sResult = oVP.GetContentArea(sAuthBlock)

            'Put results in an array
            saContext = Split(sResult, "|")
            cboContext.Items.Clear()

            'First field should be VP_OK, and is succeeding '|' name '|' ID '|'
            If saContext(0) = "VP_OK" Then
                For iCount = 2 To UBound(saContext) Step 2
                    cboContext.Items.Add(saContext(iCount))
                Next
                If cboContext.Items.Count = 0 Then
                    lblWarning.Text = DISPLAYTEXT("VntPnt-NoContexts")
                Else
                    cboContext.Text = saContext(2)
                End If
            Else
                lblWarning.Text = DISPLAYTEXT("VntPnt-Error")
            End If

        Catch ex As Exception

            lblWarning.Text = DISPLAYTEXT("VntPnt-NotFound")
            Exit Sub

        End Try

    End Sub

#End Region

    ''' <summary>
    ''' Unzips the chosen .tpz into the Temp directory and converts older package layouts. It then
    ''' makes sure Temp\TPSession.xml is in the "2008" format, which is the file btnNext_Click
    ''' uploads.
    ''' </summary>
    Sub PrepFile(ByVal sFile As String)

        UnZipFile(sFile, m_oSettings.GetPath(Settings.TurningPointPaths.Temp), False)
        Dim sShortFileName As String = sFile.Substring(sFile.LastIndexOf("\") + 1)
        '---added to convert old versions of .tpz file to new ones
        If tpzNeedsConverted(m_oSettings.GetPath(Settings.TurningPointPaths.Temp)) Then
            'convert the file
            tpzConvert(m_oSettings.GetPath(Settings.TurningPointPaths.Temp))
        End If

        If System.IO.File.Exists(m_oSettings.GetPath(Settings.TurningPointPaths.Temp) & "\TPSession.xml") Then
            If Not GetXMLVersion(m_oSettings.GetPath(Settings.TurningPointPaths.Temp) & "\TPSession.xml") = "2008" Then
                ConvertTPSessionTo2008Format(m_oSettings.GetPath(Settings.TurningPointPaths.Temp), "TPSession.xml", False)
            End If
        End If


    End Sub

    ''' <summary>
    ''' Clears the warning first so DisplayStep can advance unless this step sets a new one. Each
    ''' step calls Login again to get a fresh auth block before its service calls.
    ''' </summary>
    Private Sub btnNext_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNext.Click

        lblWarning.Text = ""

        Select Case CurrentStep
            Case eVPStep.Login
                If txtServer.Text.Trim = "" Then
                    lblWarning.Text = DISPLAYTEXT("EntMan-MsgEntServer")
                    lblWarning.Visible = True
                    Exit Sub
                End If
                If txtUsername.Text.Trim = "" Then
                    lblWarning.Text = DISPLAYTEXT("EntMan-MsgEntUser")
                    lblWarning.Visible = True
                    Exit Sub
                End If
                If txtPassword.Text.Trim = "" Then
                    lblWarning.Text = DISPLAYTEXT("EntMan-MsgEntPwd")
                    lblWarning.Visible = True
                    Exit Sub
                End If

 
                'Check the server Url - attempt to make it correct.
                txtServer.Text = Trim(txtServer.Text)
                If Not txtServer.Text.StartsWith("http://") AndAlso Not txtServer.Text.StartsWith("https://") Then _
                    txtServer.Text = "http://" & txtServer.Text
                If Not txtServer.Text.EndsWith("/") AndAlso Not txtServer.Text.EndsWith(".asmx") Then txtServer.Text = txtServer.Text & "/"
                
                If Not System.Uri.IsWellFormedUriString(txtServer.Text, UriKind.Absolute) Then
                    lblWarning.Text = DISPLAYTEXT("VntPnt-BadURL")
                    lblWarning.Visible = True
                    Exit Sub
                End If

                If Login() Then
                    GetContextInfo()
                    DisplayStep(eVPStep.Context)
                End If

            Case eVPStep.Context
                If Login() Then
                    GetAssessmentInfo()
                    DisplayStep(eVPStep.Assessment)
                End If
            Case eVPStep.Assessment

                If Login() Then

                    System.Windows.Forms.Cursor.Current = Cursors.WaitCursor

                    'If this is set to the current session, get the session file
                    'from the CurrentSession dir in the Temp director, else, prep the tpz
                    If cboSession.SelectedIndex >= 0 AndAlso cboSession.Items(cboSession.SelectedIndex) = "<< " & DISPLAYTEXT("CurSess") & " >>" Then

                        If System.IO.File.Exists(m_oSettings.GetPath(Settings.TurningPointPaths.CurrentSession) & "\TPSession.xml") Then _
                            System.IO.File.Copy(m_oSettings.GetPath(Settings.TurningPointPaths.CurrentSession) & "\TPSession.xml", m_oSettings.GetPath(Settings.TurningPointPaths.Temp) & "\TPSession.xml", True)

                    Else

                        ' No selection or a blank item: warn, restore the cursor and stay on this
                        ' step.
                        If cboSession.SelectedIndex < 0 OrElse Trim(cboSession.Items(cboSession.SelectedIndex)) = "" Then
                            lblWarning.Text = DISPLAYTEXT("VntPnt-MsgEntSession")
                            lblWarning.Visible = True
                            System.Windows.Forms.Cursor.Current = Cursors.Default
                            Exit Sub
                        Else
                            PrepFile(cboSession.Text)
                        End If

                    End If


                    ' Both branches end at Temp\TPSession.xml. If it is not there, for example
                    ' because the .tpz held no such file, an error box is shown instead of
                    ' uploading.
                    If System.IO.File.Exists(m_oSettings.GetPath(Settings.TurningPointPaths.Temp) & "\TPSession.xml") Then
                        'Get the file, make sure it is in the proper format and convert if necessary
                        Dim sr As System.IO.StreamReader = _
                            System.IO.File.OpenText(m_oSettings.GetPath(Settings.TurningPointPaths.Temp) & "\TPSession.xml")
                        ' The whole file is sent as one string, and SendData DES-encrypts it.
                        Dim sData As String = sr.ReadToEnd()

                        If Not SendData(sData) Then
                            lblWarning.Text = DISPLAYTEXT("VntPnt-UploadFailed")
                        Else
                            lblWarning.Text = ""
                        End If

                        ' The reader is closed before the temporary copy is deleted. The copy is
                        ' deleted whether or not the upload succeeded.
                        sr.Close()

                        System.Threading.Thread.Sleep(100)
                        System.IO.File.Delete(m_oSettings.GetPath(Settings.TurningPointPaths.Temp) & "\TPSession.xml")
                        System.Windows.Forms.Cursor.Current = Cursors.Default

                        ' Only a VP_OK reply closes the form. A VP_WARNING reply counts as sent
                        ' but leaves the form open.
                        If m_bSuccess Then
                            m_bSuccess = False
                            Me.Close()
                        End If

                    Else
                        TPMessageBox(DISPLAYTEXT("VntPnt-BadData"), DISPLAYTEXT("TBar-VntgPnt"), MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
                    End If

                End If
        End Select

    End Sub

    ''' <summary>
    ''' Builds a new proxy. A URL ending in .asmx is used as given; otherwise "vpservice.asmx" is
    ''' appended after the slash that btnNext_Click added. It fetches an authentication key, then
    ''' sends the username with DES-encrypted "key|password". A "VP_OK|auth" reply stores the auth
    ''' block and saves the server and username.
    ''' </summary>
    Private Function Login() As Boolean

        oVP = New ZalveFen.VPService

        If txtServer.Text.EndsWith(".asmx") Then
            oVP.Url = txtServer.Text
        Else
            oVP.Url = txtServer.Text & "vpservice.asmx"
        End If

        Try

            Dim sResult As String = oVP.GetAuthenticationKey
            sResult = oVP.Login(txtUsername.Text, DES.Encrypt(sResult & "|" & txtPassword.Text))
            Dim s() As String = Split(sResult, "|")

            ' A bare "VP_OK" with no second field makes s(1) throw, which lands in the Catch below
            ' as a not-found message.
            If s(0) = "VP_OK" Then
                sAuthBlock = s(1)
                SaveSettings()
                Return True
            Else
                sAuthBlock = ""
                lblWarning.Text = DISPLAYTEXT("VntPnt-Invalid")
                ' Exit Function returns the default False, so callers do not advance.
                Exit Function
            End If

        Catch ex As Exception
            TPMessageBox(DISPLAYTEXT("VntPnt-NotFound"), DISPLAYTEXT("TBar-VntgPnt"), MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
            Return False
        End Try

    End Function

    ''' <summary>
    ''' The assessment ID is looked up inside the Try, so a failed lookup shows the communication
    ''' error and returns False. The reply is split at its first pipe into a status and a message,
    ''' and the status is compared case-insensitively via UCase.
    ''' </summary>
    Private Function SendData(ByVal sData As String) As Boolean

        Dim sMessage As String

        Try

            iAssessmentID = CInt(saAssessment(Array.IndexOf(saAssessment, cboAssessment.Text) - 1))
            sMessage = oVP.UploadSession(sAuthBlock, DES.Encrypt(sData), iAssessmentID, iTermID)

        Catch ex As Exception

            TPMessageBox(DISPLAYTEXT("VntPnt-CommError"), "ZalveFen", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
            Return False

        End Try


        'If we get anything back from the server...
        If sMessage.Contains("|") Then

            ' Text after the first pipe is shown as the message. For example "VP_ERROR|x|y" gives
            ' status "VP_ERROR" and message "x|y".
            Dim sTitle As String = sMessage.Substring(sMessage.IndexOf("|") + 1)
            sMessage = sMessage.Substring(0, sMessage.IndexOf("|"))

            Select Case UCase(sMessage)

                Case "VP_ERROR"
                    TPMessageBox(sTitle, "ZalveFen", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
                    Return False


                Case "VP_WARNING"
                    TPMessageBox(sTitle, "ZalveFen", MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
                    Return True

                ' The success box uses the localised text and ignores any message after the pipe.
                Case "VP_OK"
                    TPMessageBox(DISPLAYTEXT("VntPnt-ExpSuccess"), "ZalveFen", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                    m_bSuccess = True
                    Return True

                Case Else
                    TPMessageBox(sTitle, "ZalveFen", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
                    Return False

            End Select

        Else
            ' A reply with no pipe counts as success only when it is exactly VP_OK, in any letter
            ' case.
            If UCase(sMessage) = "VP_OK" Then
                TPMessageBox(DISPLAYTEXT("VntPnt-ExpSuccess"), "ZalveFen", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                m_bSuccess = True
                Return True
            Else
                TPMessageBox(DISPLAYTEXT("VntPnt-CommError"), "ZalveFen", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
                Return False
            End If

        End If


    End Function

    ''' <summary>
    ''' Clears the warning so DisplayStep is not blocked, then goes back one step. The combo boxes
    ''' keep the lists fetched earlier.
    ''' </summary>
    Private Sub btnBack_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBack.Click

        lblWarning.Text = ""
        DisplayStep(CurrentStep - 1)
        btnCancel.Text = DISPLAYTEXT("Cancel")


    End Sub

    ''' <summary>
    ''' Also fires when code sets SelectedIndex. Choosing the change entry disables Next and opens a
    ''' .tpz picker. Choosing OK adds and selects the file path, which runs this handler again and
    ''' re-enables Next. Cancelling selects index 0: that is the current-session entry when it
    ''' exists, otherwise the change entry itself, which is already selected, so Next stays
    ''' disabled.
    ''' </summary>
    Private Sub cboSession_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboSession.SelectedIndexChanged

        If cboSession.Items(cboSession.SelectedIndex) = "<< " & DISPLAYTEXT("Setup-Change") & " >>" Then
            btnNext.Enabled = False

            dlgSession.Filter = "TurningPoint " & DISPLAYTEXT("VntPnt-SessionFiles") _
                & " (*.tpz)|*.tpz"
            dlgSession.InitialDirectory = m_oSettings.GetPath(Settings.TurningPointPaths.Sessions)
            Dim result As DialogResult = dlgSession.ShowDialog()
            If result = Windows.Forms.DialogResult.OK Then
                cboSession.SelectedIndex = cboSession.Items.Add(dlgSession.FileName)
                btnNext.Enabled = True
            Else
                cboSession.SelectedIndex = 0
            End If

        Else
            btnNext.Enabled = True
        End If

    End Sub


End Class
End Namespace
