' Runs a modal wizard that connects to a license-management web service, lets the user pick one of
' their faculty classes and can import that class's roster. ShowWizard seeds the server, user and
' password fields, preferring a server saved in a per-user XML file, then shows the form and
' returns sOutPrep once it closes. btnNext_Click and btnBack_Click move between pages tracked by
' iStep, sharing the connection object m_oEMI and the class list sClasses across steps. Finishing
' saves the server address, records the chosen class code and sets m_bEMConnected, while
' cancelling clears it.
Imports System.Xml
Namespace TurningPoint
  Public Class frmEntMan

    ''' <summary>
    ''' Holds one row of two columns: the selected list text and the flattened roster. It is left
    ''' unchanged when import is unchecked and becomes Nothing when the import fails.
    ''' </summary>
    Public sOutPrep(,) As String
    Public sServer As String
    Public sUname As String
    Public sPW As String

    ''' <summary>
    ''' Current wizard page, from 1 to 3. The Load handler starts it at 2, so the form opens on the
    ''' login page.
    ''' </summary>
    Dim iStep As Integer = 1
    ''' <summary>
    ''' Filled on the login step and indexed by cboList.SelectedIndex later, so the combo order must
    ''' match this array's order.
    ''' </summary>
    Dim sClasses() As LicenseManager.FacultyClass

    Public Sub New()
      MyBase.New()

      'This call is required by the Windows Form Designer.
      InitializeComponent()
      Language.RTLAlignForm(Me)

      'Add any initialization after the InitializeComponent() call
      SetFormText()
      Try
        ' Formatting failures are ignored so the form still opens.
        ControlModule.FormatFormButtons(Me)
      Catch ex As Exception
      End Try

    End Sub

#Region " Dictioanry Functions "
    ''' <summary>
    ''' Captions come from DISPLAYTEXT by key so the form follows the current language. Next's
    ''' caption is swapped to Finish on the last page.
    ''' </summary>
    Private Sub SetFormText()
      btnCancel.Text = CStr(DISPLAYTEXT.Item("Cancel"))
      btnBack.Text = CStr(DISPLAYTEXT.Item("Back"))
      btnNext.Text = CStr(DISPLAYTEXT.Item("Next"))
      lblLogIn.Text = CStr(DISPLAYTEXT.Item("TBar-Login"))
      lblPass.Text = CStr(DISPLAYTEXT.Item("EntMan-Pwd"))
      lblUName.Text = CStr(DISPLAYTEXT.Item("EntMan-User"))
      lblServer.Text = CStr(DISPLAYTEXT.Item("EntMan-Server"))
      cbxImport.Text = CStr(DISPLAYTEXT.Item("EntMan-Import"))
      Label2.Text = CStr(DISPLAYTEXT.Item("EntMan-CurClass"))
      Label14.Text = CStr(DISPLAYTEXT.Item("EntMan-EMClassSel"))
      Me.Text = CStr("TurningPoint - " & DISPLAYTEXT.Item("TBar-EM"))
    End Sub
#End Region

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        ' Marks the session as not connected, which callers can read after ShowWizard returns.
        m_bEMConnected = False
        Me.Close()
    End Sub

    Private Sub btnNext_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNext.Click
        Dim i As Integer
        Dim sServerUrl As String

        Try
            ' ActiveForm is Nothing when the application has no active window, so each cursor
            ' change is wrapped and its failure ignored.
            ActiveForm.Cursor = Cursors.WaitCursor
        Catch ex As Exception
        End Try

        Select Case iStep
            ' Page 1 restores the fields from the values ShowWizard stored. It is reached only
            ' after pressing Back on page 2.
            Case 1
                btnBack.Enabled = True
                pnlPage2.Visible = True
                pnlPage3.Visible = False
                server.Text = sServer
                uname.Text = sUname
                pass.Text = sPW
                iStep = 2
            Case 2
                ' Checks server, user and password in that order. The first empty field stops the
                ' step with its message and leaves iStep at 2.
                lblBad.Text = ""
                If server.Text = "" Then
                    lblBad.Text = CStr(DISPLAYTEXT.Item("EntMan-MsgEntServer"))
                    Try
                        ActiveForm.Cursor = Cursors.Default
                    Catch ex As Exception
                    End Try
                    Exit Sub
                End If
                If uname.Text = "" Then
                    lblBad.Text = CStr(DISPLAYTEXT.Item("EntMan-MsgEntUser"))
                    Try
                        ActiveForm.Cursor = Cursors.Default
                    Catch ex As Exception
                    End Try
                    Exit Sub
                End If
                If pass.Text = "" Then
                    lblBad.Text = CStr(DISPLAYTEXT.Item("EntMan-MsgEntPwd"))
                    Try
                        ActiveForm.Cursor = Cursors.Default
                    Catch ex As Exception
                    End Try
                    Exit Sub
                End If

                ' Credentials are off while testing the settings and are switched on once
                ' ConnectionSettings accepts them, before any data call.
                m_oEMI.UseClientCredentials = False
                sServerUrl = server.Text
                ' The service endpoint is appended when missing: "server1" becomes
                ' "server1/tplicman.asmx", while a value that already contains it is used
                ' unchanged.
                If sServerUrl.IndexOf("/tplicman.asmx") < 0 Then
                    sServerUrl += "/tplicman.asmx"
                End If
                If Not m_oEMI.ConnectionSettings(uname.Text, pass.Text, sServerUrl) Then
                    lblBad.Text = CStr(DISPLAYTEXT.Item("EntMan-ConnectFail"))
                    Try
                        ActiveForm.Cursor = Cursors.Default
                    Catch ex As Exception
                    End Try
                    Exit Sub
                Else
                    m_oEMI.UseClientCredentials = True
                    Try
                        sClasses = m_oEMI.GetFacultyClasses
                    Catch ex As Exception
                        ' A failed fetch shows the full exception text and leaves sClasses at its
                        ' earlier value. If that value is Nothing, the Length check below throws
                        ' into the handler that reports a connection failure.
                        TPMessageBox(ex.ToString, "TurningPoint", MessageBoxButtons.OK, MessageBoxIcon.Asterisk, MessageBoxDefaultButton.Button1)
                    End Try

                    Try
                        If sClasses.Length < 1 Then
                            TPMessageBox(CStr(DISPLAYTEXT.Item("EntMan-AddClass")), "TurningPoint", MessageBoxButtons.OK, MessageBoxIcon.Asterisk, MessageBoxDefaultButton.Button1)
                            Me.Close()
                        End If

                        i = 0
                        cboList.Items.Clear()
                        cboList.BeginUpdate()
                        ' Each entry is "code name" in array order, so a combo index is also an
                        ' index into sClasses.
                        For i = 0 To sClasses.Length - 1
                            cboList.Items.Add(sClasses(i).m_ClassCode & " " & sClasses(i).m_ClassName)
                        Next
                        cboList.EndUpdate()
                        cboList.SelectedIndex = 0
                    Catch ex As Exception
                        lblBad.Text = CStr(DISPLAYTEXT.Item("EntMan-ConnectFail"))
                        Try
                            ActiveForm.Cursor = Cursors.Default
                        Catch exx As Exception
                        End Try
                        Exit Sub
                    End Try
                End If
                ' Reaching here means classes were listed, so the button becomes Finish for the
                ' class page.
                btnNext.Text = CStr(DISPLAYTEXT.Item("Finish"))
                btnBack.Enabled = True
                pnlPage3.Visible = True
                pnlPage2.Visible = False
                iStep = 3
            Case 3
                If cbxImport.Checked = True Then
                    Try
                        ' ReDim Preserve on a Nothing array simply creates a 1 by 2 array. Only
                        ' row 0 is ever written.
                        ReDim Preserve sOutPrep(0, 1)
                        Dim j As Integer = 0
                        Dim sInfoString As String = ""
                        Dim k As Integer = 0
                        Dim fNames(), lNames(), enroll() As String
                        Dim iCounter As Integer
                        Dim x As Integer

                        ' Parse out the roster from the DOM
                        Dim doc As New Xml.XmlDocument()
                        doc.XmlResolver = Nothing
                        iCounter = cboList.SelectedIndex

                        ' The roster XML is read as a root whose child records hold Device,
                        ' LastName and FirstName elements. Other element names are ignored.
                        doc.LoadXml(m_oEMI.GetRoster(sClasses(iCounter).m_ClassCode))
                        Dim rootNode As Xml.XmlNode = doc.DocumentElement
                        If rootNode.HasChildNodes Then
                            For Each oNode As XmlNode In rootNode.ChildNodes
                                If oNode.HasChildNodes Then
                                    ' Three parallel arrays grow by one for each record that has
                                    ' children. A record missing an element leaves that slot
                                    ' Nothing, which concatenates as empty.
                                    ReDim Preserve lNames(k)
                                    ReDim Preserve fNames(k)
                                    ReDim Preserve enroll(k)

                                    For Each parts As XmlNode In oNode.ChildNodes
                                        Select Case parts.Name
                                            Case "Device"
                                                enroll(k) = parts.InnerText
                                            Case "LastName"
                                                lNames(k) = parts.InnerText
                                            Case "FirstName"
                                                fNames(k) = parts.InnerText
                                        End Select
                                    Next
                                    k += 1
                                End If
                            Next
                        End If
                        'Loop through the names
                        For x = 0 To k - 1
                            ' Every field gets a trailing comma: records (Lee, Ann, D1) and (Ng,
                            ' Bo, D2) give "Lee,Ann,D1,Ng,Bo,D2,".
                            sInfoString += lNames(x) & "," & fNames(x) & "," & enroll(x) & ","
                        Next

                        sOutPrep(j, 0) = CStr(cboList.SelectedItem)
                        sOutPrep(j, 1) = sInfoString
                        Label1.Text = CStr(DISPLAYTEXT.Item("EntMan-ImpSuccess"))
                        System.Windows.Forms.Application.DoEvents()

                    Catch ex As Exception
                        ' Any parse or service error discards the output so ShowWizard returns
                        ' Nothing, and the wizard stays open on page 3.
                        sOutPrep = Nothing
                        Try
                            ActiveForm.Cursor = Cursors.Default
                        Catch exx As Exception
                        End Try
                        TPMessageBox(ex.ToString, "TurningPoint", MessageBoxButtons.OK, MessageBoxIcon.Asterisk, MessageBoxDefaultButton.Button1)
                        Exit Sub
                    End Try
                End If
                ' The server address is saved whether or not a roster was imported.
                WriteToXML()
                System.Threading.Thread.Sleep(200)

                Try
                    ' Reads the ClassCode member rather than m_ClassCode. Any failure leaves an
                    ' empty code instead of stopping the finish.
                    m_sClassCode = sClasses(cboList.SelectedIndex).ClassCode
                Catch ex As Exception
                    m_sClassCode = ""
                End Try

                m_bEMConnected = True
                Me.Close()
        End Select

        Try
            ActiveForm.Cursor = Cursors.Default
        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Starts on the login page, so page 1 is shown only through Back.
    ''' </summary>
    Private Sub frmEntMan_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        server.Text = sServer
        uname.Text = sUname
        pass.Text = sPW
        iStep = 2
    End Sub

    Private Sub btnBack_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBack.Click
        Select Case iStep
            Case 2
                btnBack.Enabled = False
                ' Page 2 stays visible but is sent behind the other controls to uncover page 1.
                pnlPage2.SendToBack()
                iStep = 1
                lblBad.Text = ""
            Case 3
                ' Back from the class page returns to the login page and disables Back. A second
                ' press therefore does nothing until Next is used.
                btnBack.Enabled = False
                btnNext.Text = CStr(DISPLAYTEXT.Item("Next"))
                pnlPage2.Visible = True
                pnlPage3.Visible = False
                iStep = 2
        End Select
    End Sub

    ''' <summary>
    ''' Returns sOutPrep after the modal dialog closes. It is Nothing unless a roster import on this
    ''' form instance has succeeded. The owner argument is only read, even though it is passed
    ''' ByRef.
    ''' </summary>
    Public Function ShowWizard(Optional ByRef owner As System.Windows.Forms.IWin32Window = Nothing, Optional ByVal sServe As String = "", Optional ByVal sUN As String = "", Optional ByVal sPass As String = "") As String(,)
        sServer = sServe
        sUname = sUN
        sPW = sPass
        ' Reset so a caller sees True only after Finish.
        m_bEMConnected = False

        'LOAD SAVED SERVER IP
        Try
            ' Uses the same folder and file as WriteToXML, and creates the folder if it is absent.
            Dim sLogInPath As String = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\AlvaTra\TurningPoint\"
            If Not IO.Directory.Exists(sLogInPath) Then IO.Directory.CreateDirectory(sLogInPath)
            Dim sLogIn As String = sLogInPath & "loginfo.xml"

            ' Load the xml doc
            Dim xDoc As XmlDocument = New XmlDocument
            xDoc.XmlResolver = Nothing
            xDoc.Load(sLogIn)

            Dim xRoot As XmlNode = xDoc.DocumentElement
            ' Only tplogin/TPEM/ip is read, and its value replaces the sServe argument. If several
            ' ip nodes exist, the last one wins. Any read error, including a missing file, is
            ' swallowed and the passed values remain.
            If xRoot.Name = "tplogin" Then
                If xRoot.HasChildNodes Then
                    For Each pNode As XmlNode In xRoot.ChildNodes
                        Select Case pNode.Name
                            Case "TPEM"
                                If pNode.HasChildNodes Then
                                    For Each loginNode As XmlNode In pNode.ChildNodes
                                        Select Case loginNode.Name
                                            Case "ip"
                                                sServer = loginNode.InnerText
                                        End Select
                                    Next
                                End If
                        End Select
                    Next
                End If
            End If
        Catch ex As Exception

        End Try
        'LOAD SAVED SERVER IP

        If owner Is Nothing Then
            Me.ShowDialog()
        Else
            Me.ShowDialog(owner)
        End If

        Return sOutPrep

    End Function

    ''' <summary>
    ''' Saves server.Text as tplogin/TPEM/ip in the settings file. It replaces an existing TPEM
    ''' element and keeps the file's other elements.
    ''' </summary>
    Public Sub WriteToXML()
        Try
            Dim sLogInPath As String = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\AlvaTra\TurningPoint\"
            If Not IO.Directory.Exists(sLogInPath) Then IO.Directory.CreateDirectory(sLogInPath)
            Dim sLogIn As String = sLogInPath & "loginfo.xml"
            Dim xmlDoc As New XmlDocument
            xmlDoc.XmlResolver = Nothing
            Dim parentNode, serverNode As XmlNode
            Try
                'Open existing formatted xml 
                xmlDoc.Load(sLogIn)
                ' SelectSingleNode finds only the first TPEM child, so any further TPEM elements
                ' stay.
                If Not xmlDoc.DocumentElement.SelectSingleNode("TPEM") Is Nothing Then
                    xmlDoc.DocumentElement.RemoveChild(xmlDoc.DocumentElement.SelectSingleNode("TPEM"))
                End If
                parentNode = xmlDoc.CreateElement("TPEM")
                serverNode = xmlDoc.CreateElement("ip")

                serverNode.InnerText = server.Text
                parentNode.AppendChild(serverNode)

                xmlDoc.DocumentElement.AppendChild(parentNode)

                xmlDoc.Save(sLogIn)

            Catch ex As Exception
                ' If the file cannot be loaded or updated, a new document holding only the server
                ' is written, replacing any other content. The address is escaped so characters
                ' such as & stay well-formed.
                Dim docString As String = ""
                docString = "<tplogin><TPEM><ip>" & System.Security.SecurityElement.Escape(server.Text) & "</ip></TPEM></tplogin>"
                xmlDoc.LoadXml(docString)

                ' A Nothing encoding makes the writer produce UTF-8.
                Dim textWriter As New XmlTextWriter(sLogIn, Nothing)
                textWriter.Formatting = Formatting.None
                xmlDoc.Save(textWriter)
                textWriter.WriteEndDocument()
                textWriter.Close()
                textWriter = Nothing
            End Try
        Catch ex As Exception
            ' Shown only when even the fallback write fails.
            TPMessageBox(CStr(DISPLAYTEXT.Item("EntMan-WriteSettingsFail")), "TurningPoint", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
        End Try

    End Sub

    Private Sub frmEntMan_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        ' Puts the caret in the first field still needing input: the server box when it is empty,
        ' otherwise the user name.
        If server.Text = "" Then
            server.Focus()
        Else
            uname.Focus()
        End If
    End Sub

  End Class
End Namespace
