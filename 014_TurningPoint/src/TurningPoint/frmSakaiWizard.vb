' Logs into a Sakai server through SakaiServiceAdapter, then either saves each chosen course's
' participant list as a .tpl file or uploads session scores into a course gradebook column.
' btnNext_Click and btnBack_Click drive the wizard. curStep counts the step, each branch swaps
' which panel is in front, and a step advances only when its branch finishes without Exit Sub.
' sakaiCredentials, sakaiService and session carry the login, the connection and the loaded
' session from one step to the next. Session archives are unpacked into the TempSession folder,
' which is emptied on load and on closing, and the last server name is kept in loginfo.xml between
' runs.
Imports System.IO
Imports System.Text
Imports System.Xml
Imports System.Runtime.InteropServices
Imports System.Security.Cryptography

Imports Chilkat

Imports TurningPoint.LMS
Imports TurningPoint.LMS.API
Imports TurningPoint.LMS.Services.Sakai
Imports TurningPoint.TPSessionLibrary

Namespace TurningPoint
Public Class frmSakaiWizard
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Login descriptor shared by every service call. Step 2 overwrites its URL, user name and
    ''' password before connecting, so the values given here only matter until then.
    ''' </summary>
    Private sakaiCredentials As New TurningPoint.LMS.LMSDescriptor(0, "Sakai", "2.5", "A great LMS", Nothing)
    ''' <summary>
    ''' One adapter for the form's lifetime. connect at step 2 must succeed before getCourses,
    ''' getParticipantList, getGradebookDescriptors or addGrades are reached.
    ''' </summary>
    Private sakaiService As New SakaiServiceAdapter
    ''' <summary>
    ''' Loaded from the extracted TPSession.xml at export step 4 and handed to addGrades at step 5,
    ''' so step 5 depends on step 4 having run on this instance.
    ''' </summary>
    Private session As New TPSession
    Private sessionDate As Date = Nothing

    ''' <summary>
    ''' Per-user roaming folder that holds the current session file and the temporary export area.
    ''' </summary>
    Dim APPDATA As String = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\AlvaTra\TurningPoint"

    ''' <summary>
    ''' Scratch folder for the session being exported. At step 4 archives are extracted here, or the
    ''' current session file is copied here. SakaiExp_Load and showWizard create or empty it, and
    ''' closing the form deletes its files.
    ''' </summary>
    Dim TempSession As String = APPDATA & "\Temp\TempExport"

    ''' <summary>
    ''' The 26 column letters, one per index from 0 to 25.
    ''' </summary>
    Public Const ExcelColumns As String = "ABCDEFGHIJKLMNOPQRSTUVWXYZ"

    Private m_bInitialized As Boolean = False
    Private m_bStopExportStep As Boolean
    Public m_oHeaderDefs As Hashtable = New Hashtable
    Public m_oHeaderFieldDefs As Hashtable = New Hashtable
    Private m_ExportVersion As String
    Private Structure KPInfo
        Dim BuiltResponses As String
        Dim RespInfo As RInfo()
    End Structure
    Private Structure RInfo
        Dim Port As Long
        Dim StartKey As Long
        Dim EndKey As Long
        Dim Responses As String
        Dim RespType As String
    End Structure

    Private Structure MResps
        Dim Use As Boolean
        Dim StartKey As Long
        Dim EndKey As Long
        Dim Results As String
    End Structure
    Private Structure DBInfo ' holds question data
        Dim Used As Boolean
        Dim order As Long
        Dim uniqueid As String
        Dim presuniqueid As String
        Dim answergrp As Long
        Dim SlideType As String
        Dim pptpresdir As String
        Dim pptpresnam As String
        Dim quesvalue As String
        Dim numanswers As Long
        Dim Question As String
        Dim Title As String
        Dim datetime As String
        Dim Dt As String
        Dim tm As String
        Dim Responses As String
        Dim answertable() As DBAInfo
    End Structure
    Private Structure DBAInfo ' holds the answer
        Dim recid As Long
        Dim answergrp As Long
        Dim answer As String
        Dim chartlabel As String
        Dim answervalu As String
    End Structure

    Private Structure SHFILEOPSTRUCT
        Dim hwnd As IntPtr
        Dim wFunc As Integer
        Dim pFrom As String
        Dim pTo As String
        Dim fFlags As Short
        Dim fAnyOperationsAborted As Boolean
        Dim hNameMappings As Integer
        Dim lpszProgressTitle As String
    End Structure

    ''' <summary>
    ''' Operation code and flag bits for SHFileOperation: 3 is delete, &amp;H40 is allow-undo and
    ''' &amp;H10 is no-confirmation. Recycle combines the two flags into &amp;H50.
    ''' </summary>
    Private Const FO_DELETE As Int16 = 3
    Private Const FOF_ALLOWUNDO As Int16 = &H40
    Private Const FOF_NOCONFIRMATION As Int16 = &H10

    Public Declare Function OpenIcon Lib "user32" (ByVal hwnd As Long) As Long
    Public Declare Function SetForegroundWindow Lib "user32" (ByVal hwnd As Long) As Long
    Private Declare Function SHFileOperation Lib "shell32.dll" Alias "SHFileOperationA" (ByRef lpFileOp As SHFILEOPSTRUCT) As Integer

    Public m_iCTotal As Integer
    Dim m_bGoToReports As Boolean
    ''' <summary>
    ''' Set while DeleteSession is removing files, so a second delete request only beeps.
    ''' </summary>
    Dim m_bInDelete As Boolean
    Dim m_bTipClosed As Boolean
    Dim m_bUnloaded As Boolean
    Dim m_bExportLaunched As Boolean
    Dim m_bHasCurrentSession As Boolean
    Dim m_bHasText As Boolean
    Dim m_bCheckedCmdLine As Boolean
    Dim m_iLastRSortIndex As Integer
    Dim m_iLastColClicked As Integer
    Dim m_iRSortDirection As Integer
    Dim m_iTipTime As Integer
    Dim m_iSortOrder As Integer
    Dim m_sCurData As String
    Dim m_sMSaveName As String
    Dim m_iLastMSortIndex As Integer
    Dim m_iMSortDirection As Integer
    ''' <summary>
    ''' VB array bounds are inclusive upper bounds, so this is 33 rows by 2 columns.
    ''' </summary>
    Dim m_lGPlist(32, 1) As Long
    ''' <summary>
    ''' Base folder for the Sessions and Sessions\Backup folders that the session lists,
    ''' LoadSession, CopySession and DeleteSession all use.
    ''' </summary>
    Public m_sMyDocs As String = Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments)
    ''' <summary>
    ''' True while LoadSession runs. ToolBar5_ButtonClick ignores Delete while it is set.
    ''' </summary>
    Public m_bOnHold As Boolean

    ''' <summary>
    ''' Taken from the constructor argument. FillSessions shows the current-session row only when
    ''' this is True.
    ''' </summary>
    Dim curSess As Boolean = False
    ''' <summary>
    ''' Wizard position. 1 is the import/export choice and 2 is login. Steps 3 to 5 depend on the
    ''' chosen path. Only btnNext_Click and btnBack_Click change it.
    ''' </summary>
    Dim curStep As Integer = 1
    ''' <summary>
    ''' Server read from loginfo.xml by the constructor. It stays empty when the file is missing or
    ''' has no ip value.
    ''' </summary>
    Dim sSavedServer As String
    Dim p As String
    'get the values of the 2 combo boxes and convert them into good data.
    Public sHost As String
    Public sSSL As String
    Public sUser As String
    Public sPass As String

    Public plists(,) As Object

    ''' <summary>
    ''' These are Shared, so settings stored by SetShibboleth survive into any later instance of
    ''' this form. showWizard reapplies them to the controls.
    ''' </summary>
    Friend Shared sShibServer As String = ""
    Friend Shared bSSL As Boolean = False
    Friend Shared ShibbolethUser As String = ""
    Friend Shared bAuthenticatedCredentials As Boolean = False

    ''' <summary>
    ''' Stores the Shibboleth user together with the current server text and SSL choice, then locks
    ''' the four login controls. With an empty user name the values are still stored but the
    ''' controls stay editable. The password box is filled with the user name, so step 2 never
    ''' substitutes its default password for such a user.
    ''' </summary>
    Friend Sub SetShibboleth(ByVal sUser As String)
        ShibbolethUser = sUser
        bSSL = Me.chkUseSSL.Checked
        sShibServer = Me.server.Text
        If ShibbolethUser.Length > 0 Then
            Me.uname.Enabled = False
            Me.uname.Text = ShibbolethUser
            Me.pass.Enabled = False
            Me.pass.Text = ShibbolethUser
            Me.server.Enabled = False
            Me.server.Text = sShibServer
            Me.chkUseSSL.Enabled = False
            Me.chkUseSSL.Checked = bSSL
        End If
    End Sub

    ''' <summary>
    ''' Certificate-validation callback shape. It accepts a server certificate only when the policy
    ''' reports no errors at all, so a name mismatch or an untrusted chain makes it return False.
    ''' </summary>
    Public Function ValidateAll(ByVal sender As Object, ByVal certificate As System.Security.Cryptography.X509Certificates.X509Certificate, ByVal chain As System.Security.Cryptography.X509Certificates.X509Chain, ByVal sslPolicyErrors As System.Net.Security.SslPolicyErrors) As Boolean
        Return sslPolicyErrors = System.Net.Security.SslPolicyErrors.None
    End Function

    ''' <summary>
    ''' curSession decides whether FillSessions offers the live session as a red first row. Language
    ''' must be initialised before SetFormText reads DISPLAYTEXT. SetFormText must follow
    ''' InitializeComponent because it writes captions into controls that call creates.
    ''' </summary>
    Public Sub New(Optional ByVal curSession As Boolean = False)
        MyBase.New()

        curSess = curSession

        Language.InitLanguage()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        SetFormText()   'Language Text 

        ' Add any initialization after the InitializeComponent() call.

        Dim sAppPath, sFile As String
        sSavedServer = ""
        p = ""

        Try

            'use roaming path for preferences
            sAppPath = System.Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\AlvaTra\TurningPoint\"

            ' The folder is created here as well, so a later WriteToXML has somewhere to save even
            ' when loading below fails.
            If Not System.IO.Directory.Exists(sAppPath) Then
                System.IO.Directory.CreateDirectory(sAppPath)
            End If

            sFile = sAppPath & "loginfo.xml"

            Dim myDoc = New XmlDocument
            ' With no resolver, the preference file cannot pull in external DTDs or entities while
            ' it loads.
            myDoc.XmlResolver = Nothing
            ' Load throws when the file is missing or malformed. The outer Catch swallows that, so
            ' the form still opens with an empty server box.
            myDoc.Load(sFile)
            Dim myNode As XmlNode
            myNode = myDoc.DocumentElement
            ' Expected shape is tplogin > Sakai > ip. Any other root, or a Sakai element without
            ' an ip child, leaves the saved server empty. If several ip elements exist, the last
            ' one read wins because each assignment overwrites the previous one.
            If myNode.Name = "tplogin" Then
                If myNode.HasChildNodes Then    'set what XML equivalent they are.
                    For Each xN As XmlNode In myNode.ChildNodes
                        If xN.Name = "Sakai" Then
                            If xN.HasChildNodes Then    'set what XML equivalent they are.
                                For Each xNT As XmlNode In xN.ChildNodes
                                    Select Case xNT.Name
                                        Case "ip"
                                            sSavedServer = xNT.InnerText
                                    End Select
                                Next
                            End If
                        End If
                    Next

                End If

            End If

        Catch ex As Exception
            'do nothing
        End Try


        ' A missing or unreadable file leaves sSavedServer empty, so the server box starts blank.
        ' User name and password are never restored from the file.
        Me.server.Text = sSavedServer
        Me.uname.Text = ""
        Me.pass.Text = ""

    End Sub

    ''' <summary>
    ''' Hashes the ASCII bytes of the text with MD5 and returns the 16-byte digest as 32 uppercase
    ''' hex digits. ASCII encoding turns each non-ASCII character into '?' first, so different
    ''' non-ASCII inputs can give the same result.
    ''' </summary>
    Public Function GenPass_ASCII(ByVal NewValue As String) As String
        Dim x() As Byte
        Dim md5 As New MD5CryptoServiceProvider
        x = md5.ComputeHash(Encoding.ASCII.GetBytes(NewValue))
        Dim s As New System.Text.StringBuilder(32)
        Dim i As Integer
        For i = 0 To x.Length - 1
            ' X2 pads each byte to two uppercase digits, so byte 10 becomes 0A and byte 255
            ' becomes FF, and 16 bytes always give 32 characters.
            s.AppendFormat("{0,2:X2}", x(i))
        Next
        Return s.ToString
    End Function
    ''' <summary>
    ''' Same digest-to-hex routine as GenPass_ASCII, but over the UTF-16 little-endian bytes, two
    ''' per character. The two functions therefore differ for the same text. For "A", this one
    ''' hashes bytes 65 and 0, while GenPass_ASCII hashes the single byte 65.
    ''' </summary>
    Public Function GenPass(ByVal NewValue As String) As String
        Dim x() As Byte
        Dim md5 As New MD5CryptoServiceProvider
        x = md5.ComputeHash(Encoding.Unicode.GetBytes(NewValue))
        Dim s As New System.Text.StringBuilder(32)
        Dim i As Integer
        For i = 0 To x.Length - 1
            s.AppendFormat("{0,2:X2}", x(i))
        Next
        Return s.ToString
    End Function
    ''' <summary>
    ''' Reads every caption from the language table by key. The Name and Date keys are reused for
    ''' both session list views, and the window title puts the product name before the wizard
    ''' caption.
    ''' </summary>
    Private Sub SetFormText()

        'Set the text of the form objects
        btnCancel.Text = DISPLAYTEXT("Cancel")
        btnBack.Text = DISPLAYTEXT("Back")
        btnNext.Text = DISPLAYTEXT("Next")
        Label4.Text = DISPLAYTEXT("SakaiExp-SakaiLogin")
        Label9.Text = DISPLAYTEXT("SakaiExp-Pwd")
        Label8.Text = DISPLAYTEXT("SakaiExp-User")
        Label5.Text = DISPLAYTEXT("SakaiExp-Server")
        lblCourse.Text = DISPLAYTEXT("SakaiExp-SelCourse")
        Label3.Text = DISPLAYTEXT("SakaiExp-WCTCourse")
        optBackup.Text = DISPLAYTEXT("SakaiExp-MyBackup")
        optSessions.Text = DISPLAYTEXT("SakaiExp-MySessions")
        Label6.Text = DISPLAYTEXT("SakaiExp-WCTSession")
        ColumnHeader1.Text = DISPLAYTEXT("SakaiExp-Name")
        ColumnHeader2.Text = DISPLAYTEXT("SakaiExp-Date")
        ColumnHeader3.Text = DISPLAYTEXT("SakaiExp-Name")
        ColumnHeader4.Text = DISPLAYTEXT("SakaiExp-Date")
        ToolBarButton11.ToolTipText = DISPLAYTEXT("SakaiExp-TTipImpSess")
        ToolBarButton12.ToolTipText = DISPLAYTEXT("SakaiExp-TTipDelSess")
        lblAddGrade.Text = DISPLAYTEXT("SakaiExp-AddGrades")
        DeviceID.Text = DISPLAYTEXT("FieldDevID")
        Name1.Text = DISPLAYTEXT("SakaiExp-Name")
        Score.Text = DISPLAYTEXT("SakaiExp-Score")
        Label10.Text = DISPLAYTEXT("SakaiExp-WCTPreview")
        lblMax.Text = DISPLAYTEXT("SakaiExp-MaxVal")
        rdoNewEntry.Text = DISPLAYTEXT("SakaiExp-NewColHeader")
        rdoExistingEntry.Text = DISPLAYTEXT("SakaiExp-ExistingColHeader")
        GroupBox1.Text = DISPLAYTEXT("SakaiExp-WhatToDo")
        rdExp.Text = DISPLAYTEXT("SakaiExp-ExportToGradebook")
        rdImp.Text = DISPLAYTEXT("SakaiExp-ImpPartList")
        lblHeader.Text = DISPLAYTEXT("SakaiExp-WCTWiz")
        lblImpSec.Text = DISPLAYTEXT("SakaiExp-SelCourseImp")
        lblCourseHead.Text = DISPLAYTEXT("SakaiExp-WCTCourse")
        Text = "TurningPoint - " & DISPLAYTEXT("SakaiExp-WCTWiz")
        chkUseSSL.Text = DISPLAYTEXT("SakaiExp-UseSSL")
        Me.gbExpOpts.Text = DISPLAYTEXT("SakaiExp-ExpOpts")
        btnSelAll.Text = DISPLAYTEXT("SakaiExp-SelAll")
        btnDSelAll.Text = DISPLAYTEXT("SakaiExp-DSelAll")

    End Sub

    ''' <summary>
    ''' Saves the current server text to loginfo.xml while keeping other sections: an existing Sakai
    ''' element is removed and a fresh one with a single ip child is appended. If loading or saving
    ''' the existing file fails for any reason, the inner Catch overwrites the whole file with a
    ''' document holding only the Sakai section. The user sees the save error only when that
    ''' fallback fails as well.
    ''' </summary>
    Public Sub WriteToXML()
        Try
            'use roaming path for preferences
            Dim sAppPath As String = System.Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\AlvaTra\TurningPoint\"

            If Not System.IO.Directory.Exists(sAppPath) Then
                System.IO.Directory.CreateDirectory(sAppPath)
            End If

            Dim sFile As String = sAppPath & "loginfo.xml"

            Dim myDoc = New XmlDocument
            Try
                myDoc.XmlResolver = Nothing
                myDoc.Load(sFile)
                ' SelectSingleNode returns only the first match, so this removes one Sakai
                ' element. Any further Sakai elements in a hand-edited file stay where they are.
                If Not myDoc.DocumentElement.SelectSingleNode("Sakai") Is Nothing Then
                    myDoc.DocumentElement.RemoveChild(myDoc.DocumentElement.SelectSingleNode("Sakai"))
                End If
                Dim rootnode As XmlNode = myDoc.CreateElement("Sakai")

                Dim xEIp As XmlNode = myDoc.CreateElement("ip")
                xEIp.InnerText = Me.server.Text
                rootnode.AppendChild(xEIp)

                myDoc.DocumentElement.AppendChild(rootnode)

                myDoc.Save(sFile)
            Catch ex As Exception
                Dim xml As String = ""
                ' Escape turns characters such as < and & into entities, so any server text still
                ' yields well-formed XML for LoadXml.
                xml = "<tplogin>" _
                    & "<Sakai>" _
                    & "<ip>" & System.Security.SecurityElement.Escape(Me.server.Text) & "</ip>" _
                    & "</Sakai>" _
                    & "</tplogin>"
                myDoc.LoadXml(xml)

                Dim xmlWriter As XmlTextWriter = New XmlTextWriter(sFile, Nothing)
                xmlWriter.Formatting = Formatting.None

                myDoc.Save(xmlWriter)

                xmlWriter.WriteEndDocument()
                xmlWriter.Close()
                xmlWriter = Nothing
            End Try


        Catch ex As Exception
            TPMessageBox(DISPLAYTEXT("SakaiExp-MsgErrSaving"), "TurningPoint", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
        End Try

    End Sub

    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Returns the ASCII bytes padded to an even count with one trailing zero. For "abc", 3 bytes
    ''' grow to 4 and the new last byte is 0. "ab" comes back as its 2 bytes unchanged.
    ''' </summary>
    Private Function MakeBytes(ByVal sData As String) As Byte()

        Dim b As Byte() = Encoding.ASCII.GetBytes(sData)
        If b.Length Mod 2 = 1 Then
            ' ReDim takes an upper bound, so passing the old length adds exactly one element at
            ' the end.
            ReDim Preserve b(b.Length)
            b(b.Length - 1) = 0
        End If
        Return b

    End Function

    ''' <summary>
    ''' Performs the work of the current step and then advances. Both buttons are disabled on entry
    ''' so a step cannot start twice. Every failure path re-enables them, shows a warning label and
    ''' exits before curStep is incremented, so pressing Next again retries the same step. Import
    ''' uses steps 2 and 3, export uses steps 2 to 5, and step 1 only brings the login panel
    ''' forward.
    ''' </summary>
    Private Sub btnNext_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnNext.Click

        btnNext.Enabled = False
        btnBack.Enabled = False

        ' Step 1 needs no checks. It replaces the import/export choice with the login panel and
        ' falls through to the increment at the end.
        If curStep = 1 Then
            pnlOpts.Visible = False
            pnlOpts.Enabled = False
            ''sendtoback
            pnlOpts.SendToBack()

            pnlLogin.Visible = True
            pnlLogin.Enabled = True
            ''bring to front
            pnlLogin.BringToFront()


        End If


        If Me.rdImp.Checked Then
            If curStep = 2 Then

                Try

                    ' Four progress ticks for connecting and listing courses: 1 once the URL is
                    ' built, 3 after the courses arrive, and the maximum when the panel switches.
                    PBar.Maximum = 4

                    ' The SSL box only chooses the scheme letter. The scheme is rebuilt from this
                    ' value a few lines below.
                    If Me.chkUseSSL.Checked Then
                        sSSL = "s"
                    Else
                        sSSL = ""
                    End If

                    sHost = Me.server.Text

                    sHost = sHost.ToLower
                    ' Whatever scheme the user typed is cut off at the first "//", so a typed
                    ' secure prefix with the box unchecked still ends up as plain http.
                    ' Lower-casing first makes the check case-insensitive, and it also lower-cases
                    ' any path in the entry.
                    If sHost.IndexOf("http://") > -1 OrElse sHost.IndexOf("https://") > -1 Then
                        sHost = sHost.Substring(sHost.IndexOf("//") + 2)
                    End If

                    sUser = Me.uname.Text
                    sPass = Me.pass.Text

                    ' An empty password is replaced by a fixed non-empty value before login.
                    If sPass = "" Then
                        sPass = "AlvaTra"
                    End If


                    PBar.Value = 1

                    sHost = "http" & Me.sSSL & "://" & sHost
                    ' Only one trailing slash is trimmed, so an entry ending in two slashes keeps
                    ' one.
                    If sHost.EndsWith("/") Then sHost = sHost.Substring(0, sHost.Length - 1)

                    ' Stored on the shared descriptor that every later service call in this form
                    ' reuses.
                    With sakaiCredentials
                        .URL = sHost
                        .UserName = sUser
                        .Password = sPass
                    End With

                    Dim bLogin As Boolean = False

                    Cursor.Current = Cursors.WaitCursor
                    PBar.Value = 0
                    PBar.Visible = True

                    PBar.Value = 1

                    'Initialize the SakaiServiceAdaptor object and try to connect to the Sakai server
                    Try
                        ' A thrown connect leaves bLogin False. The warning set in this Catch is
                        ' then shown again by the Else branch below, which is what actually stops
                        ' the step.
                        bLogin = sakaiService.connect(sakaiCredentials, Nothing)
                    Catch ex As Exception
                        lblWarning.Text = DISPLAYTEXT("SakaiExp-LoginError")
                        lblWarning.Visible = True
                        PBar.Visible = False
                        Cursor.Current = Cursors.Default
                        btnBack.Enabled = True
                        btnNext.Enabled = True
                    End Try


                    If bLogin Then

                        'Initialize the list of Courses
                        Dim aCourses As List(Of ILMSCourse) = sakaiService.getCourses(sakaiCredentials, Nothing)

                        'Set progressbar to 75%
                        PBar.Value = 3

                        'Refresh the listbox to show the list of courses
                        lstSections.BeginUpdate()
                        lstSections.Items.Clear()

                        ' Courses are added already checked, so the next Next downloads every
                        ' course unless the user unchecks some.
                        For Each objSection As ILMSCourse In aCourses
                            lstSections.Items.Add(objSection, True)
                        Next
                        lstSections.EndUpdate()

                        ' An empty course list stops the step here with the no-courses message.
                        ' The login panel stays in front and curStep is unchanged.
                        If aCourses Is Nothing OrElse aCourses.Count < 1 Then
                            lblWarning.Text = DISPLAYTEXT("SakaiExp-NoCourses")
                            lblWarning.Visible = True
                            PBar.Visible = False
                            Cursor.Current = Cursors.Default
                            btnBack.Enabled = True
                            btnNext.Enabled = True
                            Exit Sub
                        End If


                    Else

                        lblWarning.Text = DISPLAYTEXT("SakaiExp-LoginError")
                        lblWarning.Visible = True
                        PBar.Visible = False
                        Cursor.Current = Cursors.Default
                        btnBack.Enabled = True
                        btnNext.Enabled = True
                        Exit Sub
                    End If

                Catch ex As Exception
                    lblWarning.Text = DISPLAYTEXT("SakaiExp-LoginError")
                    lblWarning.Visible = True
                    PBar.Visible = False
                    Cursor.Current = Cursors.Default
                    btnBack.Enabled = True
                    btnNext.Enabled = True
                    Exit Sub
                End Try

                ' Reached only after a successful login with at least one course. The caption
                ' becomes Finish because the import path ends at the next step.
                PBar.Value = PBar.Maximum ' Set the progressbar to the maximum value

                btnNext.Text = DISPLAYTEXT("Finish")
                Cursor.Current = Cursors.Default
                pnlSectionImp.Visible = True
                pnlSectionImp.Enabled = True
                'bring to front
                pnlSectionImp.BringToFront()
                PBar.Visible = False

            ElseIf curStep = 3 Then


                lblWarning5.Visible = False
                PBar.Visible = True
                ' One progress tick per checked course.
                PBar.Maximum = lstSections.CheckedIndices.Count


                ' Checked courses are copied into their own list first. The download loop takes
                ' each course's position from this list to advance the bar.
                Dim courses As New List(Of ILMSCourse)

                For intIndex As Integer = 0 To lstSections.CheckedIndices.Count - 1
                    Dim course As ILMSCourse = CType(lstSections.CheckedItems(intIndex), ILMSCourse)
                    courses.Add(course)
                Next

                'Return an error message if no classes are checked
                If lstSections.CheckedIndices.Count < 1 Then ''atleast one of the classes must be checked

                    lblWarning5.Text = DISPLAYTEXT("SakaiExp-MustChkSectionImp")
                    lblWarning5.Visible = True
                    btnBack.Enabled = True
                    btnNext.Enabled = True
                    PBar.Visible = False
                    Cursor.Current = Cursors.Default
                    Exit Sub

                End If


                ' Each course is downloaded on its own by passing this one-element list, so every
                ' course gets its own participant file.
                Dim temp As New List(Of ILMSCourse)

                Dim aList As TPParticipantList

                'Create the Participant List.

                'Download and create a participant list for each class that is checked
                For Each mcourse As ILMSCourse In courses


                    Try
                        temp.Add(mcourse)

                        ' A download failure ends the whole step. Files already saved for earlier
                        ' courses stay on disk.
                        aList = sakaiService.getParticipantList(sakaiCredentials, Nothing, temp)

                        ' Emptied so the next pass sends only the next course.
                        temp.Clear()
                    Catch ex As Exception
                        lblWarning5.Text = DISPLAYTEXT("SakaiExp-ErrDownload")
                        lblWarning5.Visible = True
                        btnBack.Enabled = True
                        btnNext.Enabled = True
                        PBar.Visible = False
                        Cursor.Current = Cursors.Default
                        Exit Sub
                    End Try

                    ' PBar.Maximum is the number of checked courses, so the bar advances one step
                    ' per course.
                    PBar.Value = courses.IndexOf(mcourse) + 1

                    Try

                        ' Save returns the participant list as an XmlDocument, which is written to
                        ' the file the user picks below.
                        Dim myDoc As XmlDocument = aList.Save
                        Dim objSaveFileDlg As New SaveFileDialog
                        objSaveFileDlg.InitialDirectory = Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments) & "\TurningPoint\Participants"
                        ' The suggested name joins course name, date and time. Slashes in the date
                        ' and colons in the time become dots, because Windows does not allow
                        ' either in file names.
                        objSaveFileDlg.FileName = mcourse.Name & " " & Microsoft.VisualBasic.Now.ToShortDateString.Replace("/", ".") & " " & Microsoft.VisualBasic.Now.ToShortTimeString.Replace(":", ".") & ".tpl"

                        objSaveFileDlg.Filter = DISPLAYTEXT("SakaiExp-Plist") & " (*.tpl)|*.tpl|" & DISPLAYTEXT("SakaiExp-AllFiles") & " (*.*)|*.*"
                        objSaveFileDlg.FilterIndex = 1
                        objSaveFileDlg.RestoreDirectory = True
                        Dim sFile As String = Nothing

                        ' Cancelling leaves sFile as Nothing. File.Exists then returns False, and
                        ' opening the writer throws, so the Catch below reports the create-list
                        ' error and skips the remaining courses.
                        If objSaveFileDlg.ShowDialog() = DialogResult.OK Then
                            sFile = objSaveFileDlg.FileName
                        End If

                        If File.Exists(sFile) Then File.Delete(sFile)

                        Dim xmlWriter As XmlTextWriter = New XmlTextWriter(sFile, Nothing)
                        xmlWriter.Formatting = Formatting.None

                        myDoc.Save(xmlWriter)

                        xmlWriter.WriteEndDocument()
                        xmlWriter.Close()
                        xmlWriter = Nothing


                    Catch ex As Exception
                        lblWarning5.Text = DISPLAYTEXT("SakaiExp-ErrCreatePList")
                        lblWarning5.Visible = True
                        btnBack.Enabled = True
                        btnNext.Enabled = True
                        PBar.Visible = False
                        Cursor.Current = Cursors.Default
                        Exit Sub
                    End Try
                Next

                PBar.Visible = False
                lblWarning5.Visible = False
                ' The import path ends here: the form closes once every checked course has been
                ' saved.
                Me.Close()


            End If
        End If

        ' Export path. Step 2 repeats the import login but fills lstCourses, from which step 3
        ' requires exactly one selected course.
        If Me.rdExp.Checked Then
            If curStep = 2 Then
                Try
                    Cursor.Current = Cursors.WaitCursor
                    PBar.Maximum = 4
                    PBar.Value = 0
                    PBar.Visible = True

                    If Me.chkUseSSL.Checked Then
                        Me.sSSL = "s"
                    Else
                        Me.sSSL = ""
                    End If

                    sHost = Me.server.Text

                    sHost = sHost.ToLower
                    If sHost.IndexOf("http://") > -1 OrElse sHost.IndexOf("https://") > -1 Then
                        sHost = sHost.Substring(sHost.IndexOf("//") + 2)
                    End If

                    sUser = Me.uname.Text
                    sPass = Me.pass.Text

                    If sPass = "" Then
                        sPass = "AlvaTra"
                    End If

                    PBar.Value = 1


                    sHost = "http" & Me.sSSL & "://" & sHost
                    If sHost.EndsWith("/") Then sHost = sHost.Substring(0, sHost.Length - 1)

                    With sakaiCredentials
                        .URL = sHost
                        .UserName = sUser
                        .Password = sPass

                    End With

                    Dim loginSuccess As Boolean = False

                    'Initialize the SakaiServiceAdaptor object and try to connect to the Sakai server
                    Try
                        ' As with import, a thrown connect only sets the warning. loginSuccess
                        ' stays False, and the Else below exits the step.
                        loginSuccess = sakaiService.connect(sakaiCredentials, Nothing)
                    Catch ex As Exception
                        lblWarning.Text = DISPLAYTEXT("SakaiExp-LoginError")
                        lblWarning.Visible = True
                        PBar.Visible = False
                        Cursor.Current = Cursors.Default
                        btnBack.Enabled = True
                        btnNext.Enabled = True
                    End Try

                    If loginSuccess Then

                        'Initialize the list of Courses
                        Dim aCourses As List(Of ILMSCourse) = sakaiService.getCourses(sakaiCredentials, Nothing)

                        'Set progressbar to 75%
                        PBar.Value = 3

                        'Refresh the listbox to show the list of courses
                        lstCourses.BeginUpdate()
                        lstCourses.Items.Clear()

                        ' Courses are added without check boxes. Step 3 reads the selected row
                        ' instead.
                        For Each objSection As ILMSCourse In aCourses
                            lstCourses.Items.Add(objSection)
                        Next
                        lstCourses.EndUpdate()

                        If aCourses Is Nothing OrElse aCourses.Count < 1 Then
                            lblWarning.Text = DISPLAYTEXT("SakaiExp-NoCourses")
                            lblWarning.Visible = True
                            PBar.Visible = False
                            Cursor.Current = Cursors.Default
                            btnBack.Enabled = True
                            btnNext.Enabled = True
                            Exit Sub
                        End If


                    Else

                        lblWarning.Text = DISPLAYTEXT("SakaiExp-LoginError")
                        lblWarning.Visible = True
                        PBar.Visible = False
                        Cursor.Current = Cursors.Default
                        btnBack.Enabled = True
                        btnNext.Enabled = True
                        Exit Sub
                    End If

                Catch ex As Exception
                    lblWarning.Text = DISPLAYTEXT("SakaiExp-LoginError")
                    lblWarning.Visible = True
                    PBar.Visible = False
                    Cursor.Current = Cursors.Default
                    btnBack.Enabled = True
                    btnNext.Enabled = True
                    Exit Sub
                End Try

                PBar.Value = PBar.Maximum ' Set the progressbar to the maximum value 

                pnlSection.Visible = True
                Cursor.Current = Cursors.Default
                pnlSection.Enabled = True
                ''bring to front
                pnlSection.BringToFront()
                PBar.Visible = False

            ElseIf curStep = 3 Then
                lblWarning2.Visible = False
                ' Exactly one course must be selected. Zero and several selections both give the
                ' same message.
                If lstCourses.SelectedIndices.Count < 1 Or lstCourses.SelectedIndices.Count > 1 Then
                    lblWarning2.Text = DISPLAYTEXT("SakaiExp-MustSelCourseExp")
                    lblWarning2.Visible = True
                    btnBack.Enabled = True
                    btnNext.Enabled = True
                    Exit Sub
                End If
                pnlSection.Visible = False
                pnlSection.Enabled = False
                ''sendtoback
                pnlSection.SendToBack()
                pnlSessions.Visible = True
                pnlSessions.Enabled = True
                ''bring to front
                pnlSessions.BringToFront()
            ElseIf curStep = 4 Then
                lblWarning3.Visible = False

                ' Ten progress ticks: 1 once the session file is in TempSession, 9 before the
                ' gradebook lookup, and 10 when the preview is ready.
                PBar.Maximum = 10
                PBar.Value = 0
                PBar.Visible = True


                Cursor.Current = Cursors.WaitCursor

                ' Only the regular list's selection is checked here. When the backup list is
                ' shown, its selection is checked further down.
                If SessionView.Visible AndAlso SessionView.SelectedItems.Count = 0 Then
                    lblWarning3.Text = DISPLAYTEXT("SakaiExp-MustSelSessionExp")
                    lblWarning3.Visible = True
                    PBar.Visible = False
                    btnBack.Enabled = True
                    btnNext.Enabled = True
                    Cursor.Current = Cursors.Default
                    Exit Sub
                End If

                'Get the CURRENT session or the selected backup session
                Try
                    ' Three sources: a .tpz archive from the Sessions folder, a .tpz archive from
                    ' the Backup folder, or the live session file. The live file is used only when
                    ' the regular list is visible and its selected row is the current-session row.
                    ' A hidden regular list means the backup list is showing, and the inner If
                    ' sends that case to the Backup branch.
                    If Not SessionView.Visible OrElse Not SessionView.SelectedItems(0).Text = DISPLAYTEXT("SakaiExp-CurSess") Then

                        If SessionView.Visible Then

                            'Make sure at least one session is selected and proceed.
                            If SessionView.SelectedIndices.Count = 1 Then

                                Dim sPath As String

                                'Set the session path
                                sPath = m_sMyDocs & "\TurningPoint\Sessions\"

                                ' The archive is unpacked straight into TempSession, and the
                                ' preview code further down looks for TPSession.xml at its top
                                ' level.
                                Dim zipIt As New Zip
                                Dim zipFiles As New StringArray

                                zipIt.UnlockComponent("CHILKAT_ZIP_UNLOCK_CODE")

                                zipIt.OpenZip(sPath & SessionView.SelectedItems(0).Text)

                                zipIt.Extract(TempSession)
                                PBar.Value = 1


                                'Return an error message if there is a problem with the session
                                If lblWarning3.Visible = True And lblWarning.Text = "" <> True Then
                                    Exit Sub
                                End If


                            Else
                                lblWarning3.Text = DISPLAYTEXT("SakaiExp-MustSelSessionExp")
                                lblWarning3.Visible = True
                                PBar.Visible = False
                                Cursor.Current = Cursors.Default
                                btnBack.Enabled = True
                                btnNext.Enabled = True
                                Exit Sub

                            End If


                        Else

                            If BackupView.SelectedIndices.Count = 1 Then

                                Dim sPath As String


                                'Set the session path
                                sPath = m_sMyDocs & "\TurningPoint\Sessions\Backup\"

                                Dim zipIt As New Zip
                                Dim zipFiles As New StringArray

                                zipIt.UnlockComponent("CHILKAT_ZIP_UNLOCK_CODE")

                                zipIt.OpenZip(sPath & BackupView.SelectedItems(0).Text)

                                zipIt.Extract(TempSession)
                                PBar.Value = 1

                                'Return an error message if there is a problem with the session
                                If lblWarning3.Visible = True And lblWarning.Text = "" <> True Then
                                    PBar.Visible = False
                                    Cursor.Current = Cursors.Default
                                    Exit Sub
                                End If

                            Else
                                lblWarning3.Text = DISPLAYTEXT("SakaiExp-MustSelSessionExp")
                                lblWarning3.Visible = True
                                PBar.Visible = False
                                Cursor.Current = Cursors.Default
                                btnBack.Enabled = True
                                btnNext.Enabled = True
                                Exit Sub

                            End If

                        End If
                    Else
                        ' Any TPSession.xml left from an earlier attempt is deleted first, because
                        ' File.Copy without the overwrite flag throws when the target exists.
                        If IO.File.Exists(TempSession & "\TPSession.xml") Then
                            IO.File.Delete(TempSession & "\TPSession.xml")
                        End If
                        IO.File.Copy(APPDATA & "\Current Session\TPSession.xml", TempSession & "\TPSession.xml")
                        PBar.Value = 1
                        If lblWarning3.Visible = True And lblWarning.Text = "" <> True Then Exit Sub
                    End If
                Catch ex As Exception
                    lblWarning3.Text = DISPLAYTEXT("SakaiExp-ErrRetrievingSess")
                    lblWarning3.Visible = True
                    PBar.Visible = False
                    Cursor.Current = Cursors.Default
                    btnBack.Enabled = True
                    btnNext.Enabled = True
                    Exit Sub
                End Try

                PBar.Value = PBar.Maximum - 1


                ' The course chosen at step 3 is still the selected item, because hiding its panel
                ' does not clear the selection.
                Dim mcourse As ILMSCourse = CType(lstCourses.SelectedItem, ILMSCourse)
                Dim gradeEntries As List(Of ILMSGradebookDescriptor)

                'Get gradebook entries
                Try
                    ' Any failure while fetching the gradebook is reported as the course having no
                    ' gradebook.
                    gradeEntries = sakaiService.getGradebookDescriptors(sakaiCredentials, Nothing, mcourse)
                Catch ex As Exception
                    lblWarning3.Text = DISPLAYTEXT("SakaiExp-NoGradebook")
                    lblWarning3.Visible = True
                    PBar.Visible = False
                    Cursor.Current = Cursors.Default
                    btnBack.Enabled = True
                    btnNext.Enabled = True
                    Exit Sub
                End Try

                'Add the gradebook entries to the list
                cboGradebookEntries.BeginUpdate()
                ' Clearing also drops the item added by InitValues, so the combo ends up holding
                ' only this course's entries.
                cboGradebookEntries.Items.Clear()


                For Each GradeEntry As ILMSGradebookDescriptor In gradeEntries
                    cboGradebookEntries.Items.Add(GradeEntry)
                Next

                cboGradebookEntries.EndUpdate()

                'Verify that an overwrite name is selected if the radio button to overwrite is selected.
                If rdoExistingEntry.Checked AndAlso cboGradebookEntries.SelectedItem Is Nothing Then
                    ' After the refill nothing is selected. If an existing entry was requested,
                    ' the maximum box is reopened until the user picks one; the combo's selection
                    ' handler then fills and locks it.
                    txtMax.Enabled = True
                End If


                ' Starts empty so that convertToStudentList always receives a list, even when the
                ' session file is missing or fails to load.
                Dim participantList As New TPParticipantList

                'Get the list of students to check names for previews
                If IO.File.Exists(TempSession & "\TPSession.xml") Then

                    Cursor.Current = Cursors.WaitCursor
                    Try
                        ' Loads into the form-level session that step 5 uploads. On failure the
                        ' exception text is shown, but the step goes on with the empty participant
                        ' list.
                        session.LoadFile(TempSession & "\TPSession.xml")
                        'Set the Participant List for the current session
                        participantList = session.ParticipantList
                    Catch ex As Exception
                        TPMessageBox(ex.ToString, "TurningPoint", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                        lblWarning3.Text = DISPLAYTEXT("SakaiExp-ErrRetrievingSess")
                        lblWarning3.Visible = True
                        btnBack.Enabled = True
                        btnNext.Enabled = True
                    End Try
                End If


                'Retrieve the preview of the participant names

                Dim students As List(Of ILMSStudent) = sakaiService.convertToStudentList(participantList, True)
                Dim intIndex As Integer
                Dim bNoId As Boolean = False


                ' With no students the preview cannot be built and the step stops. Otherwise each
                ' row shows the ID, "Last, First" and the score.
                If students.Count > 0 Then
                    lstPreview.BeginUpdate()

                    'Begin the conversion of session results
                    lstPreview.Items.Clear()

                    For intIndex = 0 To students.Count - 1

                        ' In VB a Nothing string compares equal to "", so both a missing and an
                        ' empty ID set the flag. Or evaluates both sides, which is harmless here.
                        If students(intIndex).Id Is Nothing Or students(intIndex).Id = "" Then bNoId = True

                        Dim mList As ListViewItem = lstPreview.Items.Add(students(intIndex).Id)
                        mList.SubItems.Add(students(intIndex).LastName & ", " & students(intIndex).FirstName)
                        mList.SubItems.Add(students(intIndex).Score)

                    Next

                    lstPreview.EndUpdate()
                Else
                    lblWarning3.Text = DISPLAYTEXT("SakaiExp-NoData")
                    lblWarning3.Visible = True
                    PBar.Visible = False
                    Cursor.Current = Cursors.Default
                    btnBack.Enabled = True
                    btnNext.Enabled = True
                    Exit Sub
                End If

                ' A missing ID only warns. The user can still finish the export from the preview
                ' panel.
                If bNoId Then
                    lblWarning4.Text = DISPLAYTEXT("SakaiExp-MsgWarning")
                    lblWarning4.Visible = True
                End If

                PBar.Value = PBar.Maximum

                lblWarning3.Visible = False

                pnlSessions.Visible = False
                pnlSessions.Enabled = False
                ''sendtoback
                pnlSessions.SendToBack()
                pnlPreview.Visible = True
                pnlPreview.Enabled = True
                ''bring to front
                pnlPreview.BringToFront()
                PBar.Visible = False
                Cursor.Current = Cursors.Default

                ' The preview panel is the last export step, so Next becomes Finish. btnBack_Click
                ' resets the caption.
                btnNext.Text = DISPLAYTEXT("Finish")
            ElseIf curStep = 5 Then

                PBar.Value = 0
                PBar.Visible = True


                ' Either the chosen existing entry's name or the typed new name. It is Nothing
                ' when an existing entry was requested but none is selected.
                Dim GradeEntry As String = GetGradeEntry()

                If Not GradeEntry Is Nothing Then

                    ' Names longer than 255 characters are refused before anything is sent to the
                    ' server.
                    If GradeEntry.Length > 255 Then
                        lblWarning4.Text = DISPLAYTEXT("SakaiExp-ColNameMaxVal")
                        lblWarning4.Visible = True
                        PBar.Visible = False
                        Cursor.Current = Cursors.Default
                        btnBack.Enabled = True
                        btnNext.Enabled = True
                        Exit Sub
                    End If

                End If

                Dim MaxVal As Double = 0

                If GradeEntry Is Nothing OrElse GradeEntry.Trim = "" Or txtMax.Text = "" Then
                    lblWarning4.Text = DISPLAYTEXT("SakaiExp-MustColNameMaxVal")
                    lblWarning4.Visible = True
                    PBar.Visible = False
                    Cursor.Current = Cursors.Default
                    btnBack.Enabled = True
                    btnNext.Enabled = True
                    Exit Sub
                End If

                Try
                    ' CDbl parses using the current culture. Text it cannot parse throws, and the
                    ' Catch reports it and keeps the preview open.
                    MaxVal = CDbl(txtMax.Text)
                Catch ex As Exception
                    lblWarning4.Text = DISPLAYTEXT("SakaiExp-MaxValInteger")
                    lblWarning4.Visible = True
                    PBar.Visible = False
                    Cursor.Current = Cursors.Default
                    btnBack.Enabled = True
                    btnNext.Enabled = True
                    Exit Sub
                End Try


                'Code to export grades to Sakai Gradebook

                Dim mCourse As ILMSCourse = lstCourses.SelectedItem
                ' The descriptor carries the entry name and the maximum. The flag passed after it
                ' to addGrades is True exactly when txtMax is disabled, which the combo and radio
                ' handlers arrange when an existing entry is in use.
                Dim gradebookDesc As New LMS.LMSGradebookDescriptor(GradeEntry, MaxVal, Nothing)
                Try
                    PBar.Value = 2
                    Cursor.Current = Cursors.WaitCursor
                    ' Uploads the session loaded at step 4. On success the wizard closes. On any
                    ' exception the raw message is shown and the preview stays open for another
                    ' try.
                    sakaiService.addGrades(sakaiCredentials, Nothing, mCourse, session, gradebookDesc, Not txtMax.Enabled, True)

                    'Indicate that the export is complete
                    TPMessageBox(DISPLAYTEXT("SakaiExp-MsgExpSuccess"), "TurningPoint", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                    Cursor.Current = Cursors.Default
                    Me.Close()
                Catch ex As Exception
                    Cursor.Current = Cursors.Default
                    TPMessageBox(ex.Message, "TurningPoint", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                    lblWarning4.Visible = True
                    PBar.Visible = False

                    lblWarning4.Text = DISPLAYTEXT("SakaiExp-ErrUpload")
                    btnBack.Enabled = True
                    btnNext.Enabled = True
                    Exit Sub
                End Try


            End If
        End If

        ' Reached only when the step did not exit early. Moving curStep here is what makes the
        ' next click run the following step.
        btnBack.Enabled = True
        btnNext.Enabled = True
        curStep = curStep + 1

    End Sub


    ''' <summary>
    ''' Undoes the panel swap of the step just passed, then decrements curStep. The caption goes
    ''' back to Next because only the last step of each path shows Finish.
    ''' </summary>
    Private Sub btnBack_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnBack.Click
        btnNext.Text = DISPLAYTEXT("Next")

        ' Step 2 returns to the import/export choice and disables Back, since there is no earlier
        ' step.
        If curStep = 2 Then
            btnBack.Enabled = False
            pnlOpts.Visible = True
            pnlOpts.Enabled = True
            ''bring to front
            pnlOpts.BringToFront()
            pnlLogin.Visible = False
            pnlLogin.Enabled = False
            ''sendtoback
            pnlLogin.SendToBack()
        End If

        If Me.rdImp.Checked Then
            ' Import at step 3 means the course list is showing, so the login panel is brought
            ' back in front of it.
            If curStep = 3 Then
                pnlLogin.Visible = True
                pnlLogin.Enabled = True
                ''bring to front
                pnlLogin.BringToFront()
            ElseIf curStep = 4 Then

                pnlSectionImp.Visible = False
                pnlSectionImp.Enabled = False
                ''sendtoback
                pnlSectionImp.SendToBack()
            End If

        End If

        If Me.rdExp.Checked Then
            ' Export steps 3 to 5 each bring back the panel shown one step earlier.
            If curStep = 3 Then
                pnlLogin.Visible = True
                pnlLogin.Enabled = True
                ''bring to front
                pnlLogin.BringToFront()
            ElseIf curStep = 4 Then
                pnlSection.Visible = True
                pnlSection.Enabled = True
                ''bring to front
                pnlSection.BringToFront()
                pnlSessions.Visible = False
                pnlSessions.Enabled = False
                ''sendtoback
                pnlSessions.SendToBack()
            ElseIf curStep = 5 Then

                pnlSessions.Visible = True
                pnlSessions.Enabled = True
                ''bring to front
                pnlSessions.BringToFront()
                pnlPreview.Visible = False
                pnlPreview.Enabled = False
                ''sendtoback
                pnlPreview.SendToBack()
            End If

        End If

        ' Runs for every step, including steps whose branch above did nothing.
        curStep = curStep - 1

    End Sub

    ''' <summary>
    ''' Puts the choice panel in front with every other panel hidden and disabled, readies an empty
    ''' TempSession folder and fills the header tables. Only files are deleted from TempSession, not
    ''' its subfolders.
    ''' </summary>
    Private Sub SakaiExp_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        'Allow only 1 session to be selected at one time from the Listview
        SessionView.MultiSelect = False
        BackupView.MultiSelect = False

        pnlOpts.Visible = True
        pnlOpts.Enabled = True
        ''bring to front
        pnlOpts.BringToFront()

        pnlLogin.Visible = False
        pnlLogin.Enabled = False
        ''sendtoback
        pnlLogin.SendToBack()

        'hide each control
        pnlSection.Visible = False
        pnlSection.Enabled = False
        ''sendtoback
        pnlSection.SendToBack()

        pnlSectionImp.Visible = False
        pnlSectionImp.Enabled = False
        ''sendtoback
        pnlSectionImp.SendToBack()

        pnlSessions.Visible = False
        pnlSessions.Enabled = False
        ''sendtoback
        pnlSessions.SendToBack()

        pnlPreview.Visible = False
        pnlPreview.Enabled = False
        ''sendtoback
        pnlPreview.SendToBack()

        'Code to create the temporary directory for exporting.
        If System.IO.Directory.Exists(TempSession) = False Then
            'Create the temp directory
            System.IO.Directory.CreateDirectory(TempSession)
        Else
            'Delete all the files in the temp directory
            Dim filelist As String() = System.IO.Directory.GetFiles(TempSession)
            Dim fList As String
            For Each fList In filelist
                System.IO.File.Delete(fList)
            Next
        End If

        InitValues()
    End Sub

    ''' <summary>
    ''' Same panel setup as SakaiExp_Load, plus Shibboleth handling, then shows the form modally and
    ''' saves the server to loginfo.xml once it closes. ShowDialog raises Load, so the panel setup,
    ''' the TempSession clean-up and InitValues run a second time.
    ''' </summary>
    Public Sub showWizard()

        'Allow only 1 session to be selected at one time from the Listview
        SessionView.MultiSelect = False
        BackupView.MultiSelect = False

        pnlOpts.Visible = True
        pnlOpts.Enabled = True
        ''bring to front
        pnlOpts.BringToFront()

        pnlLogin.Visible = False
        pnlLogin.Enabled = False
        ''sendtoback
        pnlLogin.SendToBack()

        'hide each control
        pnlSection.Visible = False
        pnlSection.Enabled = False
        ''sendtoback
        pnlSection.SendToBack()

        pnlSectionImp.Visible = False
        pnlSectionImp.Enabled = False
        ''sendtoback
        pnlSectionImp.SendToBack()

        pnlSessions.Visible = False
        pnlSessions.Enabled = False
        ''sendtoback
        pnlSessions.SendToBack()

        pnlPreview.Visible = False
        pnlPreview.Enabled = False
        ''sendtoback
        pnlPreview.SendToBack()

        'for Shib
        If ShibbolethUser.Length > 0 Then
            ' This first block locks only name and password. The block after InitValues also locks
            ' the server and SSL box, using the values stored by SetShibboleth.
            Me.uname.Enabled = False
            Me.uname.Text = ShibbolethUser
            Me.pass.Enabled = False
            Me.pass.Text = ShibbolethUser
        End If

        'Code to create the temporary directory for exporting.
        If System.IO.Directory.Exists(TempSession) = False Then
            'Create the temp directory
            System.IO.Directory.CreateDirectory(TempSession)
        Else
            'Delete all the files in the temp directory
            Dim filelist As String() = System.IO.Directory.GetFiles(TempSession)
            Dim fList As String
            For Each fList In filelist
                System.IO.File.Delete(fList)
            Next
        End If

        InitValues()

        'for Shib
        If ShibbolethUser.Length > 0 Then
            Me.uname.Enabled = False
            Me.uname.Text = ShibbolethUser
            Me.pass.Enabled = False
            Me.pass.Text = ShibbolethUser
            Me.server.Enabled = False
            Me.server.Text = sShibServer
            Me.chkUseSSL.Enabled = False
            Me.chkUseSSL.Checked = bSSL
        End If
        Me.ShowDialog()

        ' Runs however the dialog was closed, so the server text is saved even after Cancel.
        WriteToXML()

    End Sub

    ''' <summary>
    ''' The backup list is hidden before the refill because FillSessions picks its folder from
    ''' BackupView.Visible.
    ''' </summary>
    Private Sub optSessions_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optSessions.CheckedChanged

        If optSessions.Checked Then
            SessionView.Visible = True
            BackupView.Visible = False
            FillSessions()
        End If

    End Sub

    ''' <summary>
    ''' Rebuilds the shown session list from the .tpz files in its folder. The list is chosen by
    ''' optSessions but the folder by BackupView.Visible; the two option handlers keep these in
    ''' agreement.
    ''' </summary>
    Private Sub FillSessions()
        Dim iCnt As Integer
        Dim mItem As ListViewItem
        Dim sSess As String()
        Dim sList As ListView

        If optSessions.Checked Then
            sList = SessionView
        Else
            sList = BackupView
        End If

        sList.Items.Clear()
        sList.ListViewItemSorter = Nothing 'uses the Collection rather than the entire listview
        ' The live session is offered only when the form was created with curSession True and only
        ' in the regular list, and it is always the first row.
        If curSess = True And BackupView.Visible = False Then
            mItem = sList.Items.Add(DISPLAYTEXT("SakaiExp-CurSess"))
            mItem.ForeColor = Color.Red
        End If

        'Build a list of all current sessions.
        Dim sPath As String = IIf(BackupView.Visible, m_sMyDocs & "\TurningPoint\Sessions\Backup", m_sMyDocs & "\TurningPoint\Sessions")
        ' GetFiles is outside the Try, so a missing folder raises to the caller.
        sSess = System.IO.Directory.GetFiles(sPath)


        For iCnt = 0 To UBound(sSess)
            Try
                ' The extension is taken from the last dot and compared case-sensitively, so
                ' ".TPZ" is skipped. A name with no dot makes Substring(-1) throw, and the empty
                ' Catch skips that file.
                If sSess(iCnt).Substring(sSess(iCnt).LastIndexOf(".")) = ".tpz" Then
                    ' The row text is the bare file name. DeleteSession and export step 4 join it
                    ' back onto the folder path. 10 is the image index.
                    mItem = sList.Items.Add(sSess(iCnt).Substring(sSess(iCnt).LastIndexOf("\") + 1), 10)
                    mItem.SubItems.Add(Convert.ToString(IO.File.GetCreationTime(sSess(iCnt))))
                End If
            Catch
            End Try
        Next

        mItem = Nothing

    End Sub
    ''' <summary>
    ''' Copies one or more .tpz files picked by the user into the shown folder, refreshes the list
    ''' and selects the row named like the first file. m_bOnHold is set for the whole run, so
    ''' ToolBar5 ignores Delete meanwhile.
    ''' </summary>
    Private Sub LoadSession()
        Dim iCnt As Integer
        Dim i As Integer
        Dim sSess As String()
        Dim sName As String = ""
        Dim sDisp As String = ""
        Dim sLName As String = ""

        m_bOnHold = True

        Me.Cursor = Cursors.WaitCursor
        ' DoEvents lets the wait cursor paint before the dialog opens.
        Application.DoEvents()

        OpenFileDialog1.Title = DISPLAYTEXT("SakaiExp-OpenSessDlgTitle")
        OpenFileDialog1.DefaultExt = ".tpz"
        OpenFileDialog1.Filter = "TurningPoint " & DISPLAYTEXT("SakaiExp-OpenSessDlgFilter") & " (*.tpz) |*.tpz"
        OpenFileDialog1.FilterIndex = 0
        OpenFileDialog1.InitialDirectory = Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments)
        If OpenFileDialog1.ShowDialog() = DialogResult.Cancel Then
            m_bOnHold = False
            Me.Cursor = Cursors.Default
            Exit Sub
        Else
            sSess = OpenFileDialog1.FileNames
        End If


        ' UBound is 0 when exactly one file was picked.
        If UBound(sSess) = 0 Then
            sLName = OpenFileDialog1.FileName
            sName = sLName
            sLName = sLName.Substring(sLName.LastIndexOf("\") + 1)
            CopySession(sSess(0), sLName)
            sDisp = OpenFileDialog1.FileName
        Else
            For iCnt = 0 To UBound(sSess)
                If iCnt = 0 Then
                    sName = sSess(iCnt)
                End If
                sLName = sSess(iCnt)
                sLName = sLName.Substring(sLName.LastIndexOf("\") + 1)
                CopySession(sSess(iCnt), sLName)
                If iCnt = 1 Then
                    sDisp = sSess(iCnt)
                End If
            Next
        End If

        FillSessions()

        Dim sList As ListView = SessionView
        If BackupView.Visible Then sList = BackupView

        For i = 0 To sList.Items.Count - 1
            ' The match uses the source file's name. If CopySession had to rename the copy, the
            ' already existing file of that name is selected instead.
            If sList.Items(i).Text = sName.Substring(sName.LastIndexOf("\") + 1) Then
                sList.Items(i).Selected = True
                iCnt = i
            Else
                sList.Items(i).Selected = False
            End If
        Next

        Me.Cursor = Cursors.Default
        Application.DoEvents()
        m_bOnHold = False

    End Sub

    ''' <summary>
    ''' Copies a session into the regular or backup folder without overwriting. A name already in
    ''' use gets the localised "Copy of" prefix until it is free: with a.tpz and "Copy of a.tpz"
    ''' present, the copy becomes "Copy of Copy of a.tpz". Only the unrenamed copy reports errors in
    ''' a message box; a failing renamed copy raises to the caller.
    ''' </summary>
    Private Sub CopySession(ByVal SourcePath As String, ByVal SessionName As String)
        Dim bEx As Boolean
        Dim sName As String
        Dim path As String = IIf(BackupView.Visible, m_sMyDocs & "\TurningPoint\Sessions\Backup", m_sMyDocs & "\TurningPoint\Sessions")

        If System.IO.File.Exists(path & "\" & SessionName) Then
            bEx = True
            sName = DISPLAYTEXT("SakaiExp-CopyOf") & " " & SessionName
            Do While IO.File.Exists(path & "\" & sName)
                sName = DISPLAYTEXT("SakaiExp-CopyOf") & " " & sName
            Loop
            System.IO.File.Copy(SourcePath, path & "\" & sName, True)
        Else
            Try
                System.IO.File.Copy(SourcePath, path & "\" & SessionName, True)
            Catch ex As Exception
                TPMessageBox(ex.ToString, "TurningPoint", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
            End Try
        End If

    End Sub

    ''' <summary>
    ''' Button index 0 opens sessions and 1 deletes. Delete is ignored while LoadSession is running.
    ''' </summary>
    Private Sub ToolBar5_ButtonClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs) Handles ToolBar5.ButtonClick

        Select Case ToolBar5.Buttons.IndexOf(e.Button)
            Case 0 '.... Open Session
                System.Threading.Thread.Sleep(200)
                LoadSession()
            Case 1 '.... Delete
                If m_bOnHold Then Exit Sub
                DeleteSession()
        End Select

    End Sub

    ''' <summary>
    ''' Sends the selected session files of the shown list to the Recycle Bin after a yes/no prompt,
    ''' then refreshes. m_bInDelete blocks a second delete while one is in progress and only beeps.
    ''' </summary>
    Public Sub DeleteSession()
        Dim iCnt As Integer
        Dim sSelSessName As String
        Dim sLV As ListView
        Dim sPath As String

        If optSessions.Checked Then
            sLV = SessionView
            sPath = m_sMyDocs & "\TurningPoint\Sessions"
        Else
            sLV = BackupView
            sPath = m_sMyDocs & "\TurningPoint\Sessions\Backup"
        End If

        Application.DoEvents()

        System.Threading.Thread.Sleep(200)

        If sLV.SelectedItems.Count = 0 Then
            TPMessageBox(DISPLAYTEXT("SakaiExp-MsgNoSelForDel"), "TurningPoint", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
            Exit Sub
        End If
        If sLV.SelectedItems Is Nothing Then
            Exit Sub
        Else
            If m_bInDelete Then
                Beep()
                Exit Sub
            End If
            If TPMessageBox(DISPLAYTEXT("SakaiExp-MsgAreYouSureDel"), "TurningPoint", MessageBoxButtons.YesNo, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1) = DialogResult.No Then Exit Sub


            m_bInDelete = True

            For iCnt = 0 To sLV.SelectedItems.Count - 1
                sSelSessName = sLV.SelectedItems(iCnt).Text
                ' Rows with no matching file, such as the current-session row, are passed over.
                If System.IO.File.Exists(sPath & "\" & sSelSessName) Then Recycle(sPath & "\" & sSelSessName)
            Next

            Application.DoEvents()
            FillSessions()
            m_bInDelete = False

        End If

    End Sub

    ''' <summary>
    ''' Deletes one file through the shell so it goes to the Recycle Bin without the shell's own
    ''' prompt. Returns -1 when the file is missing and 0 otherwise, whatever the shell reports.
    ''' </summary>
    Public Function Recycle(ByRef sPath As String) As Integer
        Dim SHFile As SHFILEOPSTRUCT
        Dim ex As Exception

        If Not File.Exists(sPath) Then
            TPMessageBox(DISPLAYTEXT("SakaiExp-MsgCouldNotFind") & " " & sPath & "." & vbCrLf & DISPLAYTEXT("SakaiExp-MsgPleaseVerifyPath"), "TurningPoint", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
            Return (-1)
        End If

        SHFile.wFunc = FO_DELETE
        ' The shell reads pFrom as a list ended by two null characters. Marshalling adds one, and
        ' this appended vbNullChar supplies the other.
        SHFile.pFrom = sPath & vbNullChar
        SHFile.pTo = vbNullChar
        ' Allow-undo sends the delete to the Recycle Bin. No-confirmation suppresses the shell
        ' prompt, since DeleteSession has already asked.
        SHFile.fFlags = FOF_ALLOWUNDO Or FOF_NOCONFIRMATION
        SHFile.lpszProgressTitle = DISPLAYTEXT("SakaiExp-Sending") & " " & sPath & " " & DISPLAYTEXT("SakaiExp-MsgRecycleBin")
        Try
            Call SHFileOperation(SHFile)
        Catch ex
            TPMessageBox(ex.Message, "TurningPoint", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
        End Try

        Return 0

    End Function

    ''' <summary>
    ''' Handles Click, unlike the regular-list option, which handles CheckedChanged. Either way the
    ''' other list is hidden before FillSessions runs.
    ''' </summary>
    Private Sub optBackup_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optBackup.Click

        If optBackup.Checked Then
            BackupView.Visible = True
            SessionView.Visible = False
            FillSessions()
        End If

    End Sub

    ''' <summary>
    ''' Appends one "-;" per response: 3 gives "-;-;-;", and 0 or a negative count gives an empty
    ''' string.
    ''' </summary>
    Public Function GetBlankResponses(ByVal NumResponses As Integer) As String
        Dim iCnt As Integer
        Dim sResponses As String = ""

        For iCnt = 1 To NumResponses
            sResponses &= "-;"
        Next
        Return sResponses

    End Function

    ''' <summary>
    ''' Fills two inverse lookup tables between field keys and English display headers; for example
    ''' "unitid" maps to "Device #" and back. The Count checks stop a second call from throwing on
    ''' duplicate Hashtable keys, but the combo item below is added on every call.
    ''' </summary>
    Public Sub InitValues()

        ' fill the table with the column names for a Results export file
        ' mcolhead2 table gets the names that the user will see
        ' mcolhead table gets the database field names, two tables are needed in cases like the location field

        If m_oHeaderDefs.Count = 0 Then
            ' fill the table with the headers definitions
            ' this is used to display the display names
            m_oHeaderDefs.Add("location", "Location")
            m_oHeaderDefs.Add("unitid", "Device #")
            m_oHeaderDefs.Add("firstname", "First Name")
            m_oHeaderDefs.Add("lastname", "Last Name")
            m_oHeaderDefs.Add("weight", "Voting Weight")
            m_oHeaderDefs.Add("company", "Company")
            m_oHeaderDefs.Add("title", "Title")
            m_oHeaderDefs.Add("address1", "Address 1")
            m_oHeaderDefs.Add("address2", "Address 2")
            m_oHeaderDefs.Add("city", "City")
            m_oHeaderDefs.Add("stateprovince", "State/Province")
            m_oHeaderDefs.Add("zippostalcode", "Zip/Postale Code")
            m_oHeaderDefs.Add("country", "Country")
            m_oHeaderDefs.Add("phone1", "Phone")
            m_oHeaderDefs.Add("mobile", "Mobile")
            m_oHeaderDefs.Add("fax", "Fax")
            m_oHeaderDefs.Add("email", "Email")
            m_oHeaderDefs.Add("department", "Department")
            m_oHeaderDefs.Add("id", "Student ID")
        End If

        If m_oHeaderFieldDefs.Count = 0 Then
            ' fill the table with the headers definitions
            ' this is used to get the field names for the header display names
            m_oHeaderFieldDefs.Add("Location", "location")
            m_oHeaderFieldDefs.Add("Device #", "unitid")
            m_oHeaderFieldDefs.Add("First Name", "firstname")
            m_oHeaderFieldDefs.Add("Last Name", "lastname")
            m_oHeaderFieldDefs.Add("Voting Weight", "weight")
            m_oHeaderFieldDefs.Add("Company", "company")
            m_oHeaderFieldDefs.Add("Title", "title")
            m_oHeaderFieldDefs.Add("Address 1", "address1")
            m_oHeaderFieldDefs.Add("Address 2", "address2")
            m_oHeaderFieldDefs.Add("City", "city")
            m_oHeaderFieldDefs.Add("State/Province", "stateprovince")
            m_oHeaderFieldDefs.Add("Zip/Postale Code", "zippostalcode")
            m_oHeaderFieldDefs.Add("Country", "country")
            m_oHeaderFieldDefs.Add("Phone", "phone1")
            m_oHeaderFieldDefs.Add("Mobile", "mobile")
            m_oHeaderFieldDefs.Add("Fax", "fax")
            m_oHeaderFieldDefs.Add("Email", "email")
            m_oHeaderFieldDefs.Add("Department", "department")
            m_oHeaderFieldDefs.Add("Student ID", "id")
        End If

        ' Export step 4 clears the combo before filling it, so this item does not reach the
        ' preview panel.
        cboGradebookEntries.Items.Add("Add New Entry")

    End Sub

    ''' <summary>
    ''' Deletes the top-level files left in TempSession whenever the form closes. Folders created by
    ''' an extracted archive are left in place.
    ''' </summary>
    Private Sub SakaiExp_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing

        Dim fileList As String() = System.IO.Directory.GetFiles(TempSession)

        For Each fList As String In fileList
            System.IO.File.Delete(fList)
        Next

    End Sub

    ''' <summary>
    ''' Replaces each listed character with an underscore: "a/b:c" with "/" and ":" gives "a_b_c".
    ''' An empty list returns the input unchanged.
    ''' </summary>
    Public Function ClearChars(ByVal Original As String, ByVal NotAllowed() As Char) As String
        Dim cnt As Integer

        For cnt = 0 To NotAllowed.Length - 1
            Original = Original.Replace(NotAllowed(cnt), "_")
        Next
        Return Original

    End Function


    ''' <summary>
    ''' Fixed numeric values for Office automation constants, grouped by the comments inside.
    ''' </summary>
    Public Enum OfficeConst As Integer
        '/* Excel scrolling constant End
        xlBottom = -4107
        xlleft = -4131
        xlcenter = -4108
        xlRight = -4152
        xlDown = -4121

        '/* End Excel scrolling constant definitions

        '/* Excel Text import constants
        xlDelimited = 1
        '/* End Excel Text import constants

        '/* Page orientation constants
        xlLandscape = 2
        '/* End Page orientation constants

        '/* Excel cell merging and border constants
        xlContinuous = 1
        xlEdgeLeft = 7
        xlEdgeRight = 10
        xlEdgeTop = 8
        xlEdgeBottom = 9
        wdPageNumberStyleArabic = 0
        wdSeparatorHyphen = 0
        wdAlignPageNumberCenter = 1
        msoPropertyTypeString = 4
        xlInsideHorizontal = 12
        xlInsideVertical = 11
        '/* End Excel cell merging and border constants
    End Enum

    Private Sub chkCmnMsg_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub

    Private Sub chkReports_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub

    Private Sub GroupBox2_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles gbExpOpts.Enter

    End Sub

    ''' <summary>
    ''' Rebuilds the list so every course is re-added with its box ticked, keeping the original
    ''' order.
    ''' </summary>
    Private Sub btnSelAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSelAll.Click
        Dim alItems As New ArrayList
        Dim i As Integer
        For i = 0 To lstSections.Items.Count - 1
            alItems.Add(lstSections.Items(i))
        Next i
        lstSections.BeginUpdate()
        lstSections.Items.Clear()
        For i = 0 To alItems.Count - 1
            lstSections.Items.Add(alItems(i), True)
        Next i
        lstSections.EndUpdate()
    End Sub

    ''' <summary>
    ''' Same rebuild as btnSelAll_Click, with every box cleared.
    ''' </summary>
    Private Sub btnDSelAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDSelAll.Click
        Dim alItems As New ArrayList
        Dim i As Integer
        For i = 0 To lstSections.Items.Count - 1
            alItems.Add(lstSections.Items(i))
        Next i
        lstSections.BeginUpdate()
        lstSections.Items.Clear()
        For i = 0 To alItems.Count - 1
            lstSections.Items.Add(alItems(i), False)
        Next i
        lstSections.EndUpdate()
    End Sub

    Private Sub btnNext_ClientSizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnNext.ClientSizeChanged

    End Sub

    ''' <summary>
    ''' Picking an existing entry copies its maximum into txtMax and locks the box. That lock makes
    ''' the flag step 5 passes to addGrades True.
    ''' </summary>
    Private Sub cboGradebookEntries_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboGradebookEntries.SelectedIndexChanged
        Dim objGPZone As LMS.API.ILMSGradebookDescriptor
        objGPZone = CType(cboGradebookEntries.SelectedItem, LMS.API.ILMSGradebookDescriptor)

        If Not objGPZone Is Nothing Then
            txtMax.Text = objGPZone.MaximumValue
            txtMax.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Any change to the combo text reopens and empties the maximum box, so a typed value counts as
    ''' new until an item is picked.
    ''' </summary>
    Private Sub cboGradebookEntries_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboGradebookEntries.TextChanged


        'Enable the fields necessary to create a new Gradebook Entry
        txtMax.Enabled = True
        txtMax.Text = ""
    End Sub

    ''' <summary>
    ''' Trims spaces so the name rebuilt at step 2 and saved by WriteToXML has none at either end.
    ''' </summary>
    Private Sub server_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles server.LostFocus
        server.Text = Trim(server.Text)
    End Sub
    ''' <summary>
    ''' The two radio handlers keep exactly one of the combo and the maximum box enabled.
    ''' </summary>
    Private Sub rdoExistingEntry_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rdoExistingEntry.Click

        'Enable/disable controls based on the selected radio button
        txtMax.Enabled = Not rdoExistingEntry.Checked
        cboGradebookEntries.Enabled = rdoExistingEntry.Checked
    End Sub

    Private Sub rdoNewEntry_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rdoNewEntry.Click

        'Enable/disable controls based on the selected radio button
        cboGradebookEntries.Enabled = Not rdoNewEntry.Checked
        txtMax.Enabled = rdoNewEntry.Checked
    End Sub
    ''' <summary>
    ''' For an existing entry, returns the selected item's EntryName through late binding, or
    ''' Nothing when none is picked. For a new entry, returns the typed text, which may be empty;
    ''' step 5 then refuses it.
    ''' </summary>
    Private Function GetGradeEntry() As String
        'Get the Gradebook Entry based on the selected radio button
        If rdoExistingEntry.Checked Then
            If Not cboGradebookEntries.SelectedItem Is Nothing Then
                Return cboGradebookEntries.SelectedItem.EntryName
            Else
                Return Nothing
            End If
        Else
            Return txtNewEntry.Text
        End If
    End Function

End Class
End Namespace
