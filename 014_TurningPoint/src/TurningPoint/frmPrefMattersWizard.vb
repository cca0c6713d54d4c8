Imports System.net
Imports System.Xml
Imports System.IO
Imports System.Threading
Imports System.Text
Imports System.Threading.Thread
Imports TurningPoint.LMS
Imports TurningPoint.Device
Imports TurningPoint.TPSessionLibrary
Imports System.Runtime.InteropServices
Imports System.Security.Cryptography.X509Certificates


Namespace TurningPoint

Public Class frmPrefMattersWizard

    Public Const PREFMATTERS_NAME As String = "Performance Matters"

    Private PrefMattersCredentials As New TurningPoint.LMS.LMSDescriptor(0, "PrefMatters", "2.5", "A great LMS", Nothing)
    Private prefMattersService As New LMS.Services.PerformanceMatters.PMServiceAdapter
    Dim session As New TPSessionLibrary.TPSession
    Dim sessionDate As DateTime = New DateTime()
    Private APPDATA As String = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\AlvaTra\TurningPoint"
    Private TempSession As String = APPDATA & "\Temp\TempExport"
    ''' <summary>
    ''' Index 0 is "A" and index 25 is "Z".
    ''' </summary>
    Public Const ExcelColumns As String = "ABCDEFGHIJKLMNOPQRSTUVWXYZ"
    Private m_bInitialized As Boolean = False
    Private m_bStopExportStep As Boolean
    Public m_oHeaderDefs As New Hashtable
    Public m_oHeaderFieldDefs As New Hashtable
    Private m_ExportVersion As String
    Private strHost As String
    Private strUser As String

    ''' <summary>
    ''' These are Shared, so once SetShibboleth has run, every later wizard in the process shows the
    ''' same locked fields.
    ''' </summary>
    Friend Shared sShibServer As String = ""
    Friend Shared bSSL As Boolean = False
    Friend Shared ShibbolethUser As String = ""
    Friend Shared bAuthenticatedCredentials As Boolean = False

    ''' <summary>
    ''' The server and SSL values are read from the controls before they are locked. The shared
    ''' fields therefore hold what this form showed at the time of the call.
    ''' </summary>
    Friend Sub SetShibboleth(ByVal sUser As String)
        ShibbolethUser = sUser
        bSSL = chkUseSSL.Checked
        sShibServer = server.Text
        If ShibbolethUser.Length > 0 Then
            uname.Enabled = False
            uname.Text = ShibbolethUser
            pass.Enabled = False
            pass.Text = ShibbolethUser
            server.Enabled = False
            server.Text = sShibServer
            chkUseSSL.Enabled = False
            chkUseSSL.Checked = bSSL
        End If
    End Sub

    ''' <summary>
    ''' Matches the certificate validation callback signature. It returns True only when there are
    ''' no SSL policy errors.
    ''' </summary>
    Public Function ValidateAll(ByVal sender As Object, ByVal certificate As X509Certificate, ByVal chain As X509Chain, ByVal sslPolicyErrors As System.Net.Security.SslPolicyErrors) As Boolean
        Return sslPolicyErrors = System.Net.Security.SslPolicyErrors.None
    End Function

    ''' <summary>
    ''' curSession decides whether FillSessions adds the current-session row.
    ''' </summary>
    Public Sub New(Optional ByVal curSession As Boolean = False)
        MyBase.New()

        curSess = curSession

        Language.InitLanguage()

        'This call is required by the Windows Form Designer.
        InitializeComponent()
        Language.RTLAlignForm(Me)
        SetFormText()
        strHost = ""
        strUser = ""
        Dim xDoc As XmlDocument
        ' A missing or unreadable loginfo.xml is ignored and leaves the server box empty. Only the
        ' host is restored, never the user name or password.
        Try
            Dim directory As String = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\AlvaTra\TurningPoint\"

            If (Not System.IO.Directory.Exists(directory)) Then
                System.IO.Directory.CreateDirectory(directory)
            End If
            Dim path As String = directory & "loginfo.xml"
            xDoc = New XmlDocument
            ' With no resolver, no DTD or external reference named in the file is fetched while
            ' loading.
            xDoc.XmlResolver = Nothing
            xDoc.Load(path)
            Dim elLogins As XmlNode

            elLogins = xDoc.DocumentElement
            If elLogins.Name = "tplogin" Then
                If elLogins.HasChildNodes Then
                    Dim eLogin As XmlNode
                    For Each eLogin In elLogins.ChildNodes
                        ' XML names cannot contain spaces, so the element name is the encoded form
                        ' of the constant, e.g. "Performance Matters" becomes
                        ' "Performance_x0020_Matters". WriteToXML must use the same encoding or
                        ' the saved host is never found.
                        If eLogin.Name = XmlConvert.EncodeName(PREFMATTERS_NAME) Then
                            If eLogin.HasChildNodes Then
                                Dim child As XmlNode
                                For Each child In eLogin.ChildNodes
                                    Select Case child.Name
                                        Case "ip"
                                            strHost = child.InnerText
                                    End Select
                                Next
                            End If
                        End If
                    Next
                End If
            End If
        Catch ex As Exception

        End Try
        server.Text = strHost
        uname.Text = ""
        pass.Text = ""
    End Sub

    Public m_iCTotal As Integer
    Private m_bGoToReports As Boolean

    Private m_bInDelete As Boolean
    Private m_bTipClosed As Boolean

    Private m_bUnloaded As Boolean
    Private m_bExportLaunched As Boolean
    Private m_bHasCurrentSession As Boolean

    Private m_bHasText As Boolean
    Private m_bCheckedCmdLine As Boolean

    Private m_iLastRSortIndex As Integer
    Private m_iLastColClicked As Integer
    Private m_iRSortDirection As Integer
    Private m_iTipTime As Integer
    Private m_iSortOrder As Integer

    Private m_sCurData As String
    Private m_sMSaveName As String

    Private m_iLastMSortIndex As Integer
    Private m_iMSortDirection As Integer

    Private m_lGPlist(32, 1) As Long
    Private Structure MResps
        Dim Use As Boolean
        Dim StartKey As Long
        Dim EndKey As Long
        Dim Results As String
    End Structure

    Private Structure KPInfo
        Dim BuiltResponses As String
        Dim RespInfo() As RInfo
    End Structure

    Public m_sMyDocs As String = (System.Environment.GetFolderPath(System.Environment.SpecialFolder.Personal))
    Dim curSess As Boolean = False ' Was a session open at start?
    Public sHost As String
    Public sSSL As String
    Public sUser As String
    Public sPass As String
    Public plists(,) As Object
    Dim curStep As Integer = 1

#Region " WinAPI to Minimize to System Tray "

    Private Declare Function SHFileOperation Lib "shell32.dll" Alias "SHFileOperationA" (ByRef lpFileOp As SHFILEOPSTRUCT) As Integer

    'constants used to manage the action taken on the file/folder
    Private Const FO_DELETE As Short = &H3
    'multiple operations can be specified by oring (|) the following flags together
    Private Const FOF_ALLOWUNDO As Short = &H40
    Private Const FOF_NOCONFIRMATION As Short = &H10


    ''' <summary>
    ''' Field order must match the native structure. Declare marshals strings as ANSI by default,
    ''' which matches the SHFileOperationA entry point.
    ''' </summary>
    Private Structure SHFILEOPSTRUCT

        Public hwnd As IntPtr     'handle to the window where the dialog box
        ' will be displayed
        Public wFunc As Integer      'specifies which operation to perform.
        ' <FO_xxxx Operations> 

        'pointer to the name of the source
        Public pFrom As String

        'pointer to the destination directory
        Public pTo As String

        'flags that sepcify how the operation is
        'performed <FOF_xxxx files>
        Public fFlags As Short

        'Receives true if the user aborted any
        ' file operations before completion
        Public fAnyOperationsAborted As Boolean

        'A handle to special name mapping struct
        Public hNameMappings As Integer

        'pointer to the title of the progress meter
        Public lpszProgressTitle As String

    End Structure

    Public Declare Function OpenIcon Lib "user32" (ByVal hwnd As Long) As Long
    Public Declare Function SetForegroundWindow Lib "user32" (ByVal hwnd As Long) As Long

#End Region

    Public m_bOnHold As Boolean

    ''' <summary>
    ''' MD5 of the ASCII bytes, written as 32 uppercase hex characters. Characters outside ASCII are
    ''' encoded as "?" before hashing, so different inputs can give the same result.
    ''' </summary>
    Function GenPass_ASCII(ByVal NewValue As String) As String

        Dim encodedBytes As Byte()
        Dim md5Hasher As New System.Security.Cryptography.MD5CryptoServiceProvider()
        encodedBytes = md5Hasher.ComputeHash(System.Text.Encoding.ASCII.GetBytes(NewValue))

        Dim sBuilder As New System.Text.StringBuilder(32)
        Dim n As Integer


        For n = 0 To encodedBytes.Length - 1
            sBuilder.AppendFormat("{0,2:X2}", encodedBytes(n))
        Next n

        'Return the hexadecimal string.

        Return sBuilder.ToString()

    End Function ' End GenPass_ASCII

    ''' <summary>
    ''' Same as GenPass_ASCII but hashes UTF-16LE bytes. "a" hashes as two bytes here and one byte
    ''' there, so the two functions never agree on the same text.
    ''' </summary>
    Function GenPass(ByVal NewValue As String) As String

        Dim encodedBytes As Byte()
        Dim md5Hasher As New System.Security.Cryptography.MD5CryptoServiceProvider()
        encodedBytes = md5Hasher.ComputeHash(System.Text.Encoding.Unicode.GetBytes(NewValue))

        Dim sBuilder As New System.Text.StringBuilder(32)
        Dim n As Integer


        For n = 0 To encodedBytes.Length - 1 Step 1
            sBuilder.AppendFormat("{0,2:X2}", encodedBytes(n))
        Next n

        'Return the hexadecimal string.

        Return sBuilder.ToString()

    End Function ' End GenPass

    Private Sub SetFormText()

        ' Sets text for all the form objects (except checked lists)
        ' Gets displaytext values from DISPLAYTEXT hash table set on initial 
        ' form load so value is correct for selected language DLL

        ' Command buttons 
        btnCancel.Text = DISPLAYTEXT.Item("Cancel")
        btnBack.Text = DISPLAYTEXT.Item("Back")
        btnNext.Text = DISPLAYTEXT.Item("Next")
        Label4.Text = DISPLAYTEXT.Item("PrefMattersExp-PrefMattersLogin")
        Label9.Text = DISPLAYTEXT.Item("PrefMattersExp-Pwd")
        Label8.Text = DISPLAYTEXT.Item("PrefMattersExp-User")
        Label5.Text = DISPLAYTEXT.Item("PrefMattersExp-Server")
        lblCourse.Text = DISPLAYTEXT.Item("PrefMattersExp-SelCourse")
        Label3.Text = DISPLAYTEXT.Item("PrefMattersExp-WCTCourse")
        optBackup.Text = DISPLAYTEXT.Item("PrefMattersExp-MyBackup")
        optSessions.Text = DISPLAYTEXT.Item("PrefMattersExp-MySessions")
        Label6.Text = DISPLAYTEXT.Item("PrefMattersExp-WCTSession")
        ColumnHeader1.Text = DISPLAYTEXT.Item("PrefMattersExp-Name")
        ColumnHeader2.Text = DISPLAYTEXT.Item("PrefMattersExp-Date")
        ColumnHeader3.Text = DISPLAYTEXT.Item("PrefMattersExp-Name")
        ColumnHeader4.Text = DISPLAYTEXT.Item("PrefMattersExp-Date")
        ToolBarButton11.ToolTipText = DISPLAYTEXT.Item("PrefMattersExp-TTipImpSess")
        ToolBarButton12.ToolTipText = DISPLAYTEXT.Item("PrefMattersExp-TTipDelSess")
        lblAddGrade.Text = DISPLAYTEXT.Item("PrefMattersExp-AddGrades")
        DeviceID.Text = DISPLAYTEXT.Item("FieldDevID")
        Name1.Text = DISPLAYTEXT.Item("PrefMattersExp-Name")
        Score.Text = DISPLAYTEXT.Item("PrefMattersExp-Score")
        Label10.Text = DISPLAYTEXT.Item("PrefMattersExp-WCTPreview")
        lblMax.Text = DISPLAYTEXT.Item("PrefMattersExp-MaxVal")
        rdoNewEntry.Text = DISPLAYTEXT.Item("PrefMattersExp-NewColHeader")
        rdoExistingEntry.Text = DISPLAYTEXT.Item("PrefMattersExp-ExistingColHeader")
        GroupBox1.Text = DISPLAYTEXT.Item("PrefMattersExp-WhatToDo")
        rdExp.Text = DISPLAYTEXT.Item("PrefMattersExp-ExportToGradebook")
        rdImp.Text = DISPLAYTEXT.Item("PrefMattersExp-ImpPartList")
        lblHeader.Text = DISPLAYTEXT.Item("PrefMattersExp-WCTWiz")
        lblImpSec.Text = DISPLAYTEXT.Item("PrefMattersExp-SelCourseImp")

        lblCourseHead.Text = DISPLAYTEXT.Item("PrefMattersExp-WCTCourse")

        Me.Text = "TurningPoint - " & DISPLAYTEXT.Item("PrefMattersExp-WCTWiz")
        Me.chkUseSSL.Text = DISPLAYTEXT.Item("PrefMattersExp-UseSSL")
        gbExpOpts.Text = DISPLAYTEXT.Item("PrefMattersExp-ExpOpts")
        Me.btnSelAll.Text = DISPLAYTEXT.Item("PrefMattersExp-SelAll")
        Me.btnDSelAll.Text = DISPLAYTEXT.Item("PrefMattersExp-DSelAll")

    End Sub
    ''' <summary>
    ''' Replaces this system's node in loginfo.xml and leaves any other nodes as they are.
    ''' </summary>
    Public Sub WriteToXML()
        Try


            Dim directory As String = (Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\AlvaTra\TurningPoint\")

            If (Not System.IO.Directory.Exists(directory)) Then
                System.IO.Directory.CreateDirectory(directory)
            End If
            Dim path As String = directory & "loginfo.xml"
            Dim xDoc As New XmlDocument
            xDoc.XmlResolver = Nothing
            Dim nodeName As String = XmlConvert.EncodeName(PREFMATTERS_NAME)
            Try
                xDoc.Load(path)
                ' The encoded name is a plain XML name, so it also works as the XPath for
                ' SelectSingleNode.
                If Not xDoc.DocumentElement.SelectSingleNode(nodeName) Is Nothing Then
                    xDoc.DocumentElement.RemoveChild(xDoc.DocumentElement.SelectSingleNode(nodeName))
                End If
                Dim parent As XmlNode = xDoc.CreateElement(nodeName)
                Dim child As XmlNode = xDoc.CreateElement("ip")
                child.InnerText = server.Text
                parent.AppendChild(child)
                xDoc.DocumentElement.AppendChild(parent)
                xDoc.Save(path)

            Catch ex As Exception

                Dim sXML As String = ""
                ' If loginfo.xml is missing or cannot be loaded, the file is rebuilt holding only
                ' this node, so any other entries are lost.
                sXML = "<tplogin>" & "<" & nodeName & ">" & "<ip>" & System.Security.SecurityElement.Escape(server.Text) & "</ip></" & nodeName & "></tplogin>"
                xDoc.LoadXml(sXML)
                Dim myXmlTextWriter As XmlTextWriter
                myXmlTextWriter = New XmlTextWriter(path, Nothing)
                myXmlTextWriter.Formatting = Formatting.None
                xDoc.Save(myXmlTextWriter)
                myXmlTextWriter.WriteEndDocument()
                myXmlTextWriter.Close()
                myXmlTextWriter = Nothing

            End Try
        Catch ex As Exception

            TPMessageBox(DISPLAYTEXT("PrefMattersExp-MsgErrSaving"), "TurningPoint", MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)

        End Try

    End Sub
    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Pads to an even length, e.g. "abc" gives 3 bytes and is returned as 4 with a trailing zero.
    ''' ReDim to the old Length adds exactly one element.
    ''' </summary>
    Private Function MakeBytes(ByVal sData As String) As Byte()

        ' Converts a String to a Byte array, padding it with a zero byte
        ' in order to avoid wide character arrays
        MakeBytes = System.Text.Encoding.ASCII.GetBytes(sData)
        If MakeBytes.Length Mod 2 = 1 Then
            ReDim Preserve MakeBytes(MakeBytes.Length)
            MakeBytes.SetValue(CByte(0), MakeBytes.Length - 1)
        End If

    End Function ' End MakeBytes

    Private Sub btnNext_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNext.Click

        ' Both buttons are disabled while a step runs, so a second click cannot start the same
        ' network call again. Every early Exit Sub below must turn them back on, or the wizard is
        ' left with no way forward or back.
        btnNext.Enabled = False
        btnBack.Enabled = False
        ' Step 1 is shared by both modes. It only swaps the options panel for the login panel,
        ' then falls through to the increment at the end.
        If curStep = 1 Then
            pnlOpts.Visible = False
            pnlOpts.Enabled = False
            pnlOpts.SendToBack()
            pnlLogin.Visible = True
            pnlLogin.Enabled = True
            pnlLogin.BringToFront()
        End If

        ' Import runs login and course listing at step 2, then download and save at step 3. Export
        ' runs login at step 2, course choice at step 3, session load and preview at step 4, and
        ' upload at step 5.
        If Me.rdImp.Checked = True Then
            If curStep = 2 Then
                Try
                    PBar.Maximum = 4

                    If chkUseSSL.Checked Then
                        sSSL = "s"
                    Else
                        sSSL = ""
                    End If

                    sHost = Me.server.Text
                    sHost = sHost.ToLower
                    If sHost.IndexOf("http://") > -1 Or sHost.IndexOf("https://") > -1 Then
                        sHost = sHost.Substring(sHost.IndexOf("//") + 2)
                    End If
                    sUser = Me.uname.Text
                    sPass = Me.pass.Text
                    If sPass = "" Then sPass = "AlvaTra"
                    PBar.Value = 1

                    sHost = "http" + sSSL + "://" & sHost
                    ' Only one trailing slash is removed.
                    If sHost.EndsWith("/") Then sHost = sHost.Substring(0, sHost.Length - 1)

                    PrefMattersCredentials.URL = sHost
                    PrefMattersCredentials.UserName = sUser
                    PrefMattersCredentials.Password = sPass


                    Dim bLoginSuc As Boolean = False
                    Cursor.Current = Cursors.WaitCursor
                    PBar.Value = 0
                    PBar.Visible = True
                    Dim iError As Integer = 0
                    PBar.Value = 1
                    Dim url As String = sPass
                    ' A throw from connect only sets the warning here and does not exit. bLoginSuc
                    ' stays False, so the Else branch below shows the same warning and exits.
                    Try
                        bLoginSuc = prefMattersService.connect(PrefMattersCredentials, Nothing)
                    Catch ex As Exception
                        lblWarning.Text = DISPLAYTEXT.Item("PrefMattersExp-LoginError")
                        lblWarning.Visible = True
                        PBar.Visible = False
                        Cursor.Current = Cursors.Default
                        btnBack.Enabled = True
                        btnNext.Enabled = True
                    End Try

                    If bLoginSuc Then
                        Dim lstProfile As List(Of API.ILMSCourse) = prefMattersService.getCourses(PrefMattersCredentials, Nothing)
                        PBar.Value = 3
                        lstSections.BeginUpdate()
                        lstSections.Items.Clear()
                        For Each p As LMS.API.ILMSCourse In lstProfile
                            ' Courses are added already checked, so every course is selected for
                            ' import by default.
                            lstSections.Items.Add(p, True)
                        Next
                        lstSections.EndUpdate()
                        ' With no courses the wizard stays on the login step. This path sets no
                        ' warning text.
                        If lstProfile Is Nothing OrElse lstProfile.Count < 1 Then
                            PBar.Visible = False
                            Cursor.Current = Cursors.Default
                            btnBack.Enabled = True
                            btnNext.Enabled = True
                            Exit Sub
                        End If
                    Else
                        lblWarning.Text = DISPLAYTEXT.Item("PrefMattersExp-LoginError")
                        lblWarning.Visible = True
                        PBar.Visible = False
                        Cursor.Current = Cursors.Default
                        btnBack.Enabled = True
                        btnNext.Enabled = True
                        Exit Sub
                    End If
                Catch ex As Exception
                    lblWarning.Text = DISPLAYTEXT.Item("PrefMattersExp-LoginError")
                    lblWarning.Visible = True
                    PBar.Visible = False
                    Cursor.Current = Cursors.Default
                    btnBack.Enabled = True
                    btnNext.Enabled = True
                    Exit Sub
                End Try
                PBar.Value = PBar.Maximum
                btnNext.Text = DISPLAYTEXT.Item("Finish")
                Cursor.Current = Cursors.Default
                pnlSectionImp.Visible = True
                pnlSectionImp.Enabled = True
                pnlSectionImp.BringToFront()
                PBar.Visible = False
            ElseIf curStep = 3 Then
                lblWarning5.Visible = False
                PBar.Visible = True
                PBar.Maximum = lstSections.CheckedIndices.Count

                Dim lstCheckedLMSCourse As New List(Of API.ILMSCourse)

                For i As Integer = 0 To lstSections.CheckedIndices.Count - 1
                    Dim oChecked As API.ILMSCourse = lstSections.CheckedItems(i)
                    lstCheckedLMSCourse.Add(oChecked)
                Next

                ' The check for an empty selection comes after the copy, so an empty list is
                ' simply copied and then rejected here.
                If lstSections.CheckedIndices.Count < 1 Then
                    lblWarning5.Text = DISPLAYTEXT("PrefMattersExp-MustChkSectionImp")
                    lblWarning5.Visible = True
                    btnBack.Enabled = True
                    btnNext.Enabled = True
                    PBar.Visible = False
                    Cursor.Current = Cursors.Default
                    Exit Sub
                End If

                Dim lstImportList As New List(Of API.ILMSCourse)

                ' Each checked course is downloaded and saved with its own Save dialog. The first
                ' failure stops the loop, and files saved for earlier courses stay on disk.
                For Each c As API.ILMSCourse In lstCheckedLMSCourse
                    Dim participantList As TPSessionLibrary.TPParticipantList
                    Try

                        lstImportList.Add(c)

                        participantList = prefMattersService.getParticipantList(PrefMattersCredentials, Nothing, c)

                        lstImportList.Clear()

                    Catch ex As Exception
                        lblWarning5.Text = DISPLAYTEXT.Item("PrefMattersExp-ErrDownload")
                        lblWarning5.Visible = True
                        btnBack.Enabled = True
                        btnNext.Enabled = True
                        PBar.Visible = False
                        Cursor.Current = Cursors.Default
                        Exit Sub
                    End Try


                    PBar.Value = PBar.Maximum
                    Try


                        Dim xDoc As XmlDocument = participantList.Save

                        Dim fDiag As New SaveFileDialog
                        fDiag.InitialDirectory = Environment.GetFolderPath(Environment.SpecialFolder.Personal) & "\TurningPoint\Participants"
                        ' The suggested name is the course name plus the short date and time of
                        ' the current culture. "/" and ":" are not allowed in Windows file names,
                        ' so they become "." (e.g. "9:05" becomes "9.05").
                        fDiag.FileName = c.Name & " " & Now().ToShortDateString.Replace("/", ".") & " " & Now().ToShortTimeString.Replace(":", ".") & ".tpl"
                        fDiag.Filter = DISPLAYTEXT.Item("PrefMattersExp-Plist") & " (*.tpl)|*.tpl|" & DISPLAYTEXT.Item("PrefMattersExp-AllFiles") & " (*.*)|*.*"
                        fDiag.FilterIndex = 1
                        fDiag.RestoreDirectory = True


                        Dim sFile As String

                        If fDiag.ShowDialog() = DialogResult.OK Then sFile = fDiag.FileName

                        If File.Exists(sFile) Then File.Delete(sFile)
                        Dim myXmlTextWriter As XmlTextWriter
                        ' With no encoding given, the writer emits UTF-8. Formatting.None writes
                        ' the list without indentation.
                        myXmlTextWriter = New XmlTextWriter(sFile, Nothing)
                        myXmlTextWriter.Formatting = Formatting.None
                        xDoc.Save(myXmlTextWriter)
                        myXmlTextWriter.WriteEndDocument()
                        myXmlTextWriter.Close()
                        myXmlTextWriter = Nothing

                    Catch ex As Exception
                        lblWarning5.Text = DISPLAYTEXT.Item("PrefMattersExp-ErrCreatePList")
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
                ' Import ends here by closing the form, so curStep is never advanced past 3 on
                ' this path.
                Me.Close()
            End If
        End If

        If Me.rdExp.Checked = True Then
            If curStep = 2 Then
                Try
                    Cursor.Current = Cursors.WaitCursor
                    PBar.Maximum = 4
                    PBar.Value = 0
                    PBar.Visible = True

                    If chkUseSSL.Checked Then
                        sSSL = "s"
                    Else
                        sSSL = ""
                    End If

                    sHost = Me.server.Text
                    sHost = sHost.ToLower
                    ' Same host normalisation as the import path. Both must stay in step so the
                    ' two modes reach the same URL.
                    If sHost.IndexOf("http://") > -1 Or sHost.IndexOf("https://") > -1 Then
                        sHost = sHost.Substring(sHost.IndexOf("//") + 2)
                    End If
                    sUser = Me.uname.Text
                    sPass = Me.pass.Text
                    If sPass = "" Then sPass = "AlvaTra"
                    PBar.Value = 1

                    sHost = "http" + sSSL + "://" & sHost
                    If sHost.EndsWith("/") Then sHost = sHost.Substring(0, sHost.Length - 1)

                    PrefMattersCredentials.URL = sHost
                    PrefMattersCredentials.UserName = sUser
                    PrefMattersCredentials.Password = sPass

                    Dim bLoginSuc As Boolean = False
                    Try
                        bLoginSuc = prefMattersService.connect(PrefMattersCredentials, Nothing)
                    Catch ex As Exception
                        lblWarning.Text = DISPLAYTEXT.Item("PrefMattersExp-LoginError")
                        lblWarning.Visible = True
                        PBar.Visible = False
                        Cursor.Current = Cursors.Default
                        btnBack.Enabled = True
                        btnNext.Enabled = True
                    End Try

                    If bLoginSuc Then
                        Dim lstProfile As List(Of API.ILMSCourse) = prefMattersService.getCourses(PrefMattersCredentials, Nothing)
                        PBar.Value = 3
                        lstCourses.BeginUpdate()
                        lstCourses.Items.Clear()
                        For Each p As LMS.API.ILMSCourse In lstProfile
                            lstCourses.Items.Add(p)
                        Next
                        lstCourses.EndUpdate()
                        If lstProfile Is Nothing OrElse lstProfile.Count < 1 Then
                            lblWarning.Text = DISPLAYTEXT.Item("PrefMattersExp-NoCourses")
                            lblWarning.Visible = True
                            PBar.Visible = False
                            Cursor.Current = Cursors.Default
                            btnBack.Enabled = True
                            btnNext.Enabled = True
                            Exit Sub
                        End If
                    Else
                        lblWarning.Text = DISPLAYTEXT.Item("PrefMattersExp-LoginError")
                        lblWarning.Visible = True
                        PBar.Visible = False
                        Cursor.Current = Cursors.Default
                        btnBack.Enabled = True
                        btnNext.Enabled = True
                        Exit Sub
                    End If
                Catch ex As Exception
                    lblWarning.Text = DISPLAYTEXT.Item("PrefMattersExp-LoginError")
                    lblWarning.Visible = True
                    PBar.Visible = False
                    Cursor.Current = Cursors.Default
                    btnBack.Enabled = True
                    btnNext.Enabled = True
                    Exit Sub
                End Try
                PBar.Value = PBar.Maximum
                pnlSection.Visible = True
                Cursor.Current = Cursors.Default
                pnlSection.Enabled = True
                pnlSection.BringToFront()
                PBar.Visible = False
            ElseIf curStep = 3 Then
                lblWarning2.Visible = False
                ' Grades go to a single course, so exactly one selected course is required.
                If lstCourses.SelectedIndices.Count < 1 Or lstCourses.SelectedIndices.Count > 1 Then
                    lblWarning2.Text = DISPLAYTEXT.Item("PrefMattersExp-MustSelCourseExp")
                    lblWarning2.Visible = True
                    btnBack.Enabled = True
                    btnNext.Enabled = True
                    Exit Sub
                End If
                pnlSection.Visible = False
                pnlSection.Enabled = False
                pnlSection.SendToBack()
                pnlSessions.Visible = True
                pnlSessions.Enabled = True
                pnlSessions.BringToFront()

            ElseIf curStep = 4 Then
                lblWarning3.Visible = False
                PBar.Maximum = 10
                PBar.Value = 0
                PBar.Visible = True
                Cursor.Current = Cursors.WaitCursor
                If SessionView.SelectedItems.Count = 0 Then
                    PBar.Visible = False
                    btnBack.Enabled = True
                    btnNext.Enabled = True
                    Cursor.Current = Cursors.Default
                    Exit Sub
                End If

                Try

                    ' The current-session row is recognised only by its localized label, the one
                    ' marker FillSessions gives it.
                    If Not (SessionView.SelectedItems(0).Text = DISPLAYTEXT.Item("PrefMattersExp-CurSess")) AndAlso SessionView.Visible = True Then

                        If SessionView.Visible Then

                            If SessionView.SelectedIndices.Count = 1 Then

                                ' The chosen .tpz archive is unpacked into TempSession. Load and
                                ' Closing empty that folder, so it holds one session's files at a
                                ' time.
                                Dim sBackup As String = m_sMyDocs & "\TurningPoint\Sessions\"

                                Dim z As New Chilkat.Zip
                                Dim Files As New Chilkat.StringArray
                                z.UnlockComponent("CHILKAT_UNLOCK_CODE")

                                z.OpenZip(sBackup + SessionView.SelectedItems(0).Text)

                                z.Extract(TempSession)
                                PBar.Value = 1

                                If lblWarning3.Visible And lblWarning.Text <> "" Then Exit Sub

                            Else
                                lblWarning3.Text = DISPLAYTEXT("PrefMattersExp-MustSelSessionExp")
                                lblWarning3.Visible = True
                                PBar.Visible = False
                                Cursor.Current = Cursors.Default
                                btnBack.Enabled = True
                                btnNext.Enabled = True
                                Exit Sub
                            End If

                        Else

                            If BackupView.SelectedIndices.Count = 1 Then

                                Dim sBackup As String = m_sMyDocs & "\TurningPoint\Sessions\Backup\"

                                Dim z As New Chilkat.Zip
                                Dim Files As New Chilkat.StringArray
                                z.UnlockComponent("CHILKAT_UNLOCK_CODE")

                                z.OpenZip(sBackup + BackupView.SelectedItems(0).Text)

                                z.Extract(TempSession)

                                PBar.Value = 1

                                If lblWarning3.Visible And lblWarning.Text <> "" Then
                                    PBar.Visible = False
                                    Cursor.Current = Cursors.Default
                                    Exit Sub
                                End If

                            Else
                                lblWarning3.Text = DISPLAYTEXT("PrefMattersExp-MustSelSessionExp")
                                lblWarning3.Visible = True
                                PBar.Visible = False
                                Cursor.Current = Cursors.Default
                                btnBack.Enabled = True
                                btnNext.Enabled = True
                                Exit Sub
                            End If

                        End If


                    Else
                        ' File.Copy without overwrite throws if the target exists, so any earlier
                        ' copy is removed first.
                        If File.Exists(TempSession & "\TPSession.xml") Then
                            File.Delete(TempSession & "\TPSession.xml")
                        End If
                        File.Copy(APPDATA & "\Current Session\TPSession.xml", TempSession & "\TPSession.xml")
                        PBar.Value = 1
                        If lblWarning3.Visible And lblWarning.Text <> "" Then Exit Sub
                    End If

                Catch ex As Exception
                    lblWarning3.Text = DISPLAYTEXT.Item("PrefMattersExp-ErrRetrievingSess")
                    lblWarning3.Visible = True
                    PBar.Visible = False
                    Cursor.Current = Cursors.Default
                    btnBack.Enabled = True
                    btnNext.Enabled = True
                    Exit Sub
                End Try
                PBar.Value = PBar.Maximum - 1

                ' Step 3 guaranteed exactly one selected course, so SelectedItem is set here.
                Dim selCourse As API.ILMSCourse = CType(lstCourses.SelectedItem, API.ILMSCourse)


                Dim lstGradebook As List(Of API.ILMSGradebookDescriptor)

                Try

                    lstGradebook = prefMattersService.getGradebookDescriptors(PrefMattersCredentials, Nothing, selCourse)


                Catch ex As Exception
                    lblWarning3.Text = DISPLAYTEXT("PrefMattersExp-NoGradebook")
                    lblWarning3.Visible = True
                    PBar.Visible = False
                    Cursor.Current = Cursors.Default
                    btnBack.Enabled = True
                    btnNext.Enabled = True
                    Exit Sub
                End Try


                cboGradebookEntries.BeginUpdate()
                ' Clear also drops the "Add New Entry" text item that InitValues adds. From here
                ' the combo holds only gradebook descriptors, which GetGradeEntry relies on for
                ' EntryName.
                cboGradebookEntries.Items.Clear()
                For Each GradebookItem As API.ILMSGradebookDescriptor In lstGradebook
                    cboGradebookEntries.Items.Add(GradebookItem)
                Next
                cboGradebookEntries.EndUpdate()

                ' In existing mode with no column chosen, the maximum stays editable.
                If rdoExistingEntry.Checked AndAlso cboGradebookEntries.SelectedItem Is Nothing Then
                    txtMax.Enabled = True
                End If

                ' If TPSession.xml is missing or fails to load, tppart stays the empty list
                ' created here.
                Dim tppart As New TPParticipantList
                If File.Exists(TempSession & "\TPSession.xml") Then
                    Cursor.Current = Cursors.WaitCursor
                    ' The catch reports the error but does not exit, so the step carries on with
                    ' whatever tppart holds.
                    Try
                        session.LoadFile(TempSession & "\TPSession.xml")
                        tppart = session.ParticipantList
                    Catch ex As Exception
                        TPMessageBox(ex.ToString, "TurningPoint", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                        lblWarning3.Text = DISPLAYTEXT.Item("PrefMattersExp-ErrRetrievingSess")
                        lblWarning3.Visible = True
                        btnBack.Enabled = True
                        btnNext.Enabled = True
                    End Try
                End If

                Dim students As List(Of API.ILMSStudent)
                students = prefMattersService.convertToStudentList(tppart, True)

                Dim badids As Boolean
                badids = False

                If students.Count > 0 Then
                    lstPreview.BeginUpdate()
                    lstPreview.Items.Clear()

                    For x As Integer = 0 To students.Count - 1
                        ' Students with no ID are still listed. They only raise the warning below.
                        If students(x).Id Is Nothing Or students(x).Id = "" Then
                            badids = True
                        End If
                        Dim iPrev As ListViewItem = lstPreview.Items.Add(students(x).Id)
                        iPrev.SubItems.Add(students(x).LastName & ", " & students(x).FirstName)
                        iPrev.SubItems.Add(students(x).Score)
                    Next
                    lstPreview.EndUpdate()
                Else
                    lblWarning3.Text = DISPLAYTEXT("PrefMattersExp-NoData")
                    lblWarning3.Visible = True
                    PBar.Visible = False
                    Cursor.Current = Cursors.Default
                    btnBack.Enabled = True
                    btnNext.Enabled = True
                    Exit Sub
                End If

                ' A missing ID only warns. It does not block moving on to the upload step.
                If badids = True Then
                    lblWarning4.Text = DISPLAYTEXT.Item("PrefMattersExp-MsgWarning")
                    lblWarning4.Visible = True
                End If

                PBar.Value = PBar.Maximum
                lblWarning3.Visible = False
                pnlSessions.Visible = False
                pnlSessions.Enabled = False
                pnlSessions.SendToBack()
                pnlPreview.Visible = True
                pnlPreview.Enabled = True
                pnlPreview.BringToFront()
                PBar.Visible = False
                Cursor.Current = Cursors.Default
                ' Step 5 uploads and closes, so Next is relabelled Finish here.
                btnNext.Text = DISPLAYTEXT.Item("Finish")
            ElseIf curStep = 5 Then
                PBar.Value = 0
                PBar.Visible = True

                Dim GradeEntry As Object = GetGradeEntry()
                ' Column names longer than 255 characters are rejected before any upload.
                If GradeEntry IsNot Nothing AndAlso GradeEntry.Length > 255 Then
                    lblWarning4.Text = DISPLAYTEXT("PrefMattersExp-ColNameMaxVal")
                    lblWarning4.Visible = True
                    PBar.Visible = False
                    Cursor.Current = Cursors.Default
                    btnBack.Enabled = True
                    btnNext.Enabled = True
                    Exit Sub
                End If

                Dim iMaxVal As Double = 0

                ' Both a non-blank column name and a maximum value are required. A Nothing name
                ' comes from existing mode with no column chosen.
                If GradeEntry Is Nothing OrElse GradeEntry.Trim = "" Or txtMax.Text = "" Then
                    lblWarning4.Text = DISPLAYTEXT.Item("PrefMattersExp-MustColNameMaxVal")
                    lblWarning4.Visible = True
                    PBar.Visible = False
                    Cursor.Current = Cursors.Default
                    btnBack.Enabled = True
                    btnNext.Enabled = True
                    Exit Sub
                End If

                Try
                    ' The conversion follows the current culture, so "12.5" is accepted where "."
                    ' is the decimal separator. Anything that does not convert shows the integer
                    ' message.
                    iMaxVal = CType(txtMax.Text, Double)
                Catch
                    lblWarning4.Text = DISPLAYTEXT.Item("PrefMattersExp-MaxValInteger")
                    lblWarning4.Visible = True
                    PBar.Visible = False
                    Cursor.Current = Cursors.Default
                    btnBack.Enabled = True
                    btnNext.Enabled = True
                    Exit Sub
                End Try

                Dim selCourse As API.ILMSCourse = CType(lstCourses.SelectedItem, API.ILMSCourse)


                Dim gradebookDescriptor As API.ILMSGradebookDescriptor = New LMSGradebookDescriptor(GradeEntry, iMaxVal, Nothing)

                Try
                    PBar.Value = 2
                    Cursor.Current = Cursors.WaitCursor

                    ' The last flag is whether txtMax is locked. The existing-item radio and a
                    ' combo selection lock it, and typing in the combo unlocks it. Any handler
                    ' that changes txtMax.Enabled therefore also changes what is sent here.
                    prefMattersService.addGrades(PrefMattersCredentials, Nothing, selCourse, session, gradebookDescriptor, _
                                                 Not txtMax.Enabled, True)

                    TPMessageBox(DISPLAYTEXT.Item("PrefMattersExp-MsgExpSuccess"), "TurningPoint", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                    Cursor.Current = Cursors.Default
                    Me.Close()
                Catch ex As Exception
                    Cursor.Current = Cursors.Default
                    TPMessageBox(ex.Message, "TurningPoint", MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)

                    lblWarning4.Visible = True
                    PBar.Visible = False
                    lblWarning4.Text = DISPLAYTEXT.Item("PrefMattersExp-ErrUpload")
                    btnBack.Enabled = True
                    btnNext.Enabled = True
                    Exit Sub
                End Try

            End If
        End If

        btnBack.Enabled = True
        btnNext.Enabled = True
        ' curStep only advances when a step runs to the end. Every failure path above re-enables
        ' Back and Next and exits first, so the user stays on the same step and can retry it.
        curStep += 1
    End Sub

    Private Sub btnBack_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBack.Click
        ' Finish is set at import step 2 and export step 4, so every Back restores the Next label.
        btnNext.Text = DISPLAYTEXT.Item("Next")
        ' Leaving step 2 goes back to the options panel. Back is disabled because step 1 has no
        ' earlier step.
        If curStep = 2 Then
            btnBack.Enabled = False
            pnlOpts.Visible = True
            pnlOpts.Enabled = True
            pnlOpts.BringToFront()
            pnlLogin.Visible = False
            pnlLogin.Enabled = False
            pnlLogin.SendToBack()
        End If
        If Me.rdImp.Checked = True Then
            If curStep = 3 Then
                ' All panels share one location. Bringing a panel to the front is enough to show
                ' it over the others.
                pnlLogin.Visible = True
                pnlLogin.Enabled = True
                pnlLogin.BringToFront()
            ElseIf curStep = 4 Then
                pnlSectionImp.Visible = False
                pnlSectionImp.Enabled = False
                pnlSectionImp.SendToBack()
            End If
        End If

        If Me.rdExp.Checked = True Then
            If curStep = 3 Then
                pnlLogin.Visible = True
                pnlLogin.Enabled = True
                pnlLogin.BringToFront()
            ElseIf curStep = 4 Then
                pnlSection.Visible = True
                pnlSection.Enabled = True
                pnlSection.BringToFront()
                pnlSessions.Visible = False
                pnlSessions.Enabled = False
                pnlSessions.SendToBack()
            ElseIf curStep = 5 Then
                pnlSessions.Visible = True
                pnlSessions.Enabled = True
                pnlSessions.BringToFront()
                pnlPreview.Visible = False
                pnlPreview.Enabled = False
                pnlPreview.SendToBack()
            End If
        End If
        curStep -= 1
    End Sub

    Private Sub PrefMattersExp_Load(ByVal sender As System.Object, _
    ByVal e As System.EventArgs) Handles MyBase.Load

        Me.SessionView.MultiSelect = False
        Me.BackupView.MultiSelect = False

        pnlOpts.Visible = True
        pnlOpts.Enabled = True
        pnlOpts.BringToFront()
        pnlLogin.Visible = False
        pnlLogin.Enabled = False
        pnlLogin.SendToBack()

        pnlSection.Visible = False
        pnlSection.Enabled = False
        pnlSection.SendToBack()
        pnlSectionImp.Visible = False
        pnlSectionImp.Enabled = False
        pnlSectionImp.SendToBack()
        pnlSessions.Visible = False
        pnlSessions.Enabled = False
        pnlSessions.SendToBack()
        pnlPreview.Visible = False
        pnlPreview.Enabled = False
        pnlPreview.SendToBack()

        ' This section eliminates files from the previous time if it was closed down in a way that bypassed
        ' the Form_Closing code

        If Not Directory.Exists(TempSession) Then
            Directory.CreateDirectory(TempSession)
        Else
            ' Only top-level files are removed. Subfolders left by an extracted archive remain.
            Dim Files As String() = Directory.GetFiles(TempSession)
            For i As Integer = 0 To Files.Length - 1
                File.Delete(Files(i))
            Next i
        End If

        InitValues()
    End Sub

    ''' <summary>
    ''' Load still runs when ShowDialog is called, so this setup and InitValues run twice. The
    ''' header tables are guarded by their Count checks for that reason.
    ''' </summary>
    Public Sub showWizard()

        Me.SessionView.MultiSelect = False
        Me.BackupView.MultiSelect = False

        pnlOpts.Visible = True
        pnlOpts.Enabled = True
        pnlOpts.BringToFront()
        pnlLogin.Visible = False
        pnlLogin.Enabled = False
        pnlLogin.SendToBack()
        pnlSection.Visible = False
        pnlSection.Enabled = False
        pnlSection.SendToBack()
        pnlSectionImp.Visible = False
        pnlSectionImp.Enabled = False
        pnlSectionImp.SendToBack()
        pnlSessions.Visible = False
        pnlSessions.Enabled = False
        pnlSessions.SendToBack()
        pnlPreview.Visible = False
        pnlPreview.Enabled = False
        pnlPreview.SendToBack()

        If ShibbolethUser.Length > 0 Then
            uname.Enabled = False
            uname.Text = ShibbolethUser
            pass.Enabled = False
            pass.Text = ShibbolethUser
        End If
        ' This section eliminates files from the previous time if it was closed down in a way that bypassed
        ' the Form_Closing code

        If Not Directory.Exists(TempSession) Then
            Directory.CreateDirectory(TempSession)
        Else
            Dim Files As String() = Directory.GetFiles(TempSession)
            For i As Integer = 0 To Files.Length - 1
                File.Delete(Files(i))
            Next i
        End If
        InitValues()

        ' The Shibboleth lock is applied after InitValues so the shared user, server and SSL
        ' values are what the form ends up showing.
        If ShibbolethUser.Length > 0 Then
            uname.Enabled = False
            uname.Text = ShibbolethUser
            pass.Enabled = False
            pass.Text = ShibbolethUser
            server.Enabled = False
            server.Text = sShibServer
            chkUseSSL.Enabled = False
            chkUseSSL.Checked = bSSL
        End If
        Me.ShowDialog()
        ' The server text is saved after the dialog closes, whether the wizard finished or was
        ' cancelled.
        WriteToXML()
    End Sub


    Private Sub optSessions_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optSessions.CheckedChanged

        If optSessions.Checked Then
            SessionView.Visible = True
            BackupView.Visible = False

            FillSessions()

        End If

    End Sub

    ''' <summary>
    ''' The target list and folder follow the option buttons and BackupView.Visible. Only .tpz files
    ''' are listed, with their creation time as the date.
    ''' </summary>
    Private Sub FillSessions()
        ' Fills Session List on start up or when new session is imported
        ' SessionList is listview
        ' sMyDocs public variable

        Dim i As Integer
        Dim sFiles() As String
        Dim lv As ListView

        If optSessions.Checked = True Then
            lv = SessionView
        Else
            lv = BackupView
        End If

        lv.Items.Clear()

        lv.ListViewItemSorter = Nothing

        ' The current-session row is added only to the main session list, never to the backup
        ' list.
        If curSess = True And BackupView.Visible = False Then
            Dim iCurSess As ListViewItem = lv.Items.Add(DISPLAYTEXT.Item("PrefMattersExp-CurSess"))
            iCurSess.ForeColor = Color.Red

        End If

        Dim sPath As String = CType(IIf(BackupView.Visible = True, _
            m_sMyDocs & "\TurningPoint\Sessions\Backup", _
            m_sMyDocs & "\TurningPoint\Sessions"), String)

        sFiles = Directory.GetFiles(sPath)

        For i = 0 To sFiles.Length - 1
            Try
                ' A name with no "." makes LastIndexOf return -1, so Substring throws. The empty
                ' Catch then skips that file.
                If sFiles(i).Substring(sFiles(i).LastIndexOf(".")) = ".tpz" Then

                    With lv.Items.Add(sFiles(i).Substring((sFiles(i).LastIndexOf("\") + 1)), 10)

                        .SubItems.Add(Convert.ToString(System.IO.File.GetCreationTime(sFiles(i))))

                    End With

                End If
            Catch

            End Try
        Next i

        Dim lst As ListViewItem = Nothing

    End Sub
    ''' <summary>
    ''' m_bOnHold is set while the Open dialog is up, so the Delete button does nothing meanwhile.
    ''' DoEvents lets the wait cursor show before the dialog opens.
    ''' </summary>
    Private Sub LoadSession()
        ' This procedure loads/copies the session(s) into the current user's session folder.

        Dim sFiles() As String
        Dim i, j As Integer
        Dim sFile As String = ""
        Dim sSaveName As String = ""
        Dim sLoadName As String = ""

        m_bOnHold = True

        Cursor = Cursors.WaitCursor
        System.Windows.Forms.Application.DoEvents()

        Try
        With OpenFileDialog1

            .Title = DISPLAYTEXT.Item("PrefMattersExp-OpenSessDlgTitle")
            .DefaultExt = ".tpz"
            .Filter = "TurningPoint " & DISPLAYTEXT.Item("PrefMattersExp-OpenSessDlgFilter") & " (*.tpz) |*.tpz"
            .FilterIndex = 0
            .InitialDirectory = Environment.GetFolderPath(Environment.SpecialFolder.Personal)


            If .ShowDialog() = DialogResult.Cancel Then
                m_bOnHold = False
                Me.Cursor = Cursors.Default
                Exit Sub
            End If

            sFiles = .FileNames

            ' UBound is 0 when exactly one file was chosen in the multi-select dialog.
            If UBound(sFiles) = 0 Then

                sFile = .FileName
                sLoadName = sFile

                sFile = sFile.Substring(sFile.LastIndexOf("\") + 1)
                CopySession(sFiles(0), sFile)
                sSaveName = OpenFileDialog1.FileName

            Else

                For i = 0 To UBound(sFiles)
                    If i = 0 Then
                        sLoadName = sFiles(i)
                    End If

                    sFile = sFiles(i)
                    sFile = sFile.Substring(sFile.LastIndexOf("\") + 1)
                    CopySession(sFiles(i), sFile)
                    If i = 1 Then
                        sSaveName = sFiles(i)
                    End If
                Next i

            End If

        End With
        FillSessions()

        ' Select newly loaded session in lv
        Dim lv As ListView = CType(IIf(optSessions.Checked, SessionView, BackupView), ListView)
        For i = 0 To lv.Items.Count - 1

            ' The first chosen file is matched by its original name. If CopySession saved it under
            ' a "Copy of" name, nothing is selected.
            If lv.Items(i).Text = sLoadName.Substring(sLoadName.LastIndexOf("\") + 1) Then
                lv.Items(i).Selected = True
                j = i
            Else
                lv.Items(i).Selected = False
            End If

        Next i

        Finally
        Cursor = Cursors.Default
        System.Windows.Forms.Application.DoEvents()
        m_bOnHold = False
        End Try

    End Sub


    ''' <summary>
    ''' The destination folder follows BackupView.Visible, the same as FillSessions, so the copy
    ''' shows in the list being viewed.
    ''' </summary>
    Private Sub CopySession(ByVal SourcePath As String, ByVal SessionName As String)
        Dim sPath As String = CType(IIf(BackupView.Visible = True, _
            m_sMyDocs & "\TurningPoint\Sessions\Backup", _
            m_sMyDocs & "\TurningPoint\Sessions"), String)

        Dim bDup As Boolean

        If System.IO.File.Exists(sPath & "\" & SessionName) Then

            bDup = True
            Dim sCopyName As String = DISPLAYTEXT.Item("PrefMattersExp-CopyOf") & " " & SessionName

            ' The localized prefix is repeated until the name is free, e.g. "a.tpz", then "Copy of
            ' a.tpz", then "Copy of Copy of a.tpz".
            While System.IO.File.Exists(sPath & "\" & sCopyName)
                sCopyName = DISPLAYTEXT.Item("PrefMattersExp-CopyOf") & " " & sCopyName
            End While
            System.IO.File.Copy(SourcePath, sPath & "\" & sCopyName, True)

        Else
            Try
                System.IO.File.Copy(SourcePath, sPath & "\" & SessionName, True)
            Catch ex As Exception
                TPMessageBox(ex.ToString, "TurningPoint", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
            End Try
        End If

    End Sub

    Private Sub ToolBar5_ButtonClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs) Handles ToolBar5.ButtonClick

        Select Case ToolBar5.Buttons.IndexOf(e.Button)

            Case 0  ' Open Session button
                Thread.Sleep(200)
                LoadSession()

            Case 1 ' Delete Session button
                ' Delete is ignored while LoadSession holds m_bOnHold.
                If m_bOnHold Then
                    Exit Sub
                End If

                DeleteSession()

        End Select

    End Sub

    ''' <summary>
    ''' Selected files in the visible list are sent to the Recycle Bin, then the list is refilled.
    ''' </summary>
    Public Sub DeleteSession()
        Dim i As Integer
        Dim lV As ListView
        Dim sSession As String
        Dim sPath As String

        If optSessions.Checked = True Then
            lV = SessionView
            sPath = m_sMyDocs & "\TurningPoint\Sessions"
        Else
            lV = BackupView
            sPath = m_sMyDocs & "\TurningPoint\Sessions\Backup"
        End If

        Application.DoEvents()
        Thread.Sleep(200)

        If lV.SelectedItems.Count = 0 Then
            TPMessageBox(DISPLAYTEXT.Item("PrefMattersExp-MsgNoSelForDel"), "TurningPoint", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
            Exit Sub
        End If

        If Not (lV.SelectedItems) Is Nothing Then

            ' DoEvents above can run a second click. m_bInDelete stops a second delete from
            ' starting while one is in progress.
            If m_bInDelete Then
                Beep()
                Exit Sub
            End If

            If TPMessageBox(DISPLAYTEXT.Item("PrefMattersExp-MsgAreYouSureDel"), "TurningPoint", MessageBoxButtons.YesNo, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1) = Windows.Forms.DialogResult.No Then
                Exit Sub
            End If

            m_bInDelete = True

            For i = 0 To lV.SelectedItems.Count - 1

                sSession = lV.SelectedItems(i).Text

                ' The current-session row's text is not a file name, so File.Exists skips it.
                If File.Exists(sPath & "\" & sSession) Then
                    Recycle(sPath & "\" & sSession)
                End If
            Next i

            Application.DoEvents()
            FillSessions()
            m_bInDelete = False

        End If


    End Sub

    ' Pass full path and filename to Recycle. TO SEND A FOLDER TO THE RECYCLE BIN,
    ' THE PATH MUST NOT END WITH A BACKSLASH "\". 
    ' A NULL END CHARACTER MUST END sPath!

    Public Function Recycle(ByRef sPath As String) As Integer
        Dim op As New SHFILEOPSTRUCT
        ' Folders fail this File.Exists check and return -1, so only files reach the shell call.
        If Not File.Exists(sPath) Then
            TPMessageBox(DISPLAYTEXT.Item("PrefMattersExp-MsgCouldNotFind") & " " & sPath & "." & vbCrLf & DISPLAYTEXT.Item("PrefMattersExp-MsgPleaseVerifyPath"), "TurningPoint", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
            Return -1
        End If

        ' FOF_ALLOWUNDO sends the file to the Recycle Bin instead of deleting it.
        ' FOF_NOCONFIRMATION suppresses the shell prompt, since DeleteSession has already asked.
        ' The result of SHFileOperation is not checked, so 0 is returned whenever the file
        ' existed.
        op.wFunc = CType(FO_DELETE, Integer)
        ' SHFileOperation reads pFrom as a list ended by two null characters. This one, plus the
        ' terminator added when the string is marshalled, ends a list of one path.
        op.pFrom = sPath & vbNullChar
        op.pTo = "" & vbNullChar
        op.fFlags = FOF_ALLOWUNDO + FOF_NOCONFIRMATION

        op.lpszProgressTitle = DISPLAYTEXT.Item("PrefMattersExp-Sending") & " " & sPath & " " & DISPLAYTEXT.Item("PrefMattersExp-MsgRecycleBin")

        Try
            SHFileOperation(op)
        Catch ex As Exception
            TPMessageBox(ex.Message, "TurningPoint", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
        End Try
        Return 0
    End Function


    Private Sub optBackup_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optBackup.Click
        If optBackup.Checked Then
            BackupView.Visible = True
            SessionView.Visible = False
            FillSessions()
        End If
    End Sub

    ''' <summary>
    ''' Returns one "-;" per response, e.g. 3 gives "-;-;-;". Zero or a negative count gives "".
    ''' </summary>
    Public Function GetBlankResponses(ByVal NumResponses As Integer) As String
        Dim i As Integer
        Dim sTemp As String

        sTemp = ""
        For i = 1 To NumResponses
            sTemp = sTemp & "-" + ";"
        Next i
        Return sTemp
    End Function

    ''' <summary>
    ''' The two tables are inverses: each key in one is the value in the other. A new field must be
    ''' added to both. Hashtable.Add throws on a duplicate key, which the Count checks prevent on
    ''' repeat calls.
    ''' </summary>
    Public Sub InitValues()

        If m_oHeaderDefs.Count = 0 Then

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

        ' This text item is removed when step 4 clears the combo and fills it with descriptors.
        cboGradebookEntries.Items.Add("Add New Entry")


    End Sub

    ''' <summary>
    ''' Empties the extracted or copied session files. Load also does this in case Closing was
    ''' skipped.
    ''' </summary>
    Private Sub PrefMattersExp_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing

        Dim Files As String() = Directory.GetFiles(TempSession)
        For i As Integer = 0 To Files.Length - 1
            File.Delete(Files(i))
        Next i

    End Sub

    ''' <summary>
    ''' Each listed character becomes "_", e.g. "a/b:c" with "/" and ":" gives "a_b_c".
    ''' </summary>
    Public Function ClearChars(ByVal Original As String, ByVal NotAllowed() As Char) As String
        Dim i As Integer

        For i = 0 To NotAllowed.Length - 1
            Original = Original.Replace(CType(NotAllowed(i), String), "_")
        Next i

        Return Original
    End Function


    Private Sub chkCmnMsg_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub

    Private Sub chkReports_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub

    Private Sub GroupBox2_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles gbExpOpts.Enter

    End Sub

    ''' <summary>
    ''' Every item is re-added with its check state set to True. Select and deselect differ only in
    ''' that flag.
    ''' </summary>
    Private Sub btnSelAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSelAll.Click

        Dim lItems As New ArrayList
        For x As Integer = 0 To Me.lstSections.Items.Count - 1
            lItems.Add(Me.lstSections.Items.Item(x))
        Next
        Me.lstSections.BeginUpdate()
        Me.lstSections.Items.Clear()
        For x As Integer = 0 To lItems.Count - 1
            Me.lstSections.Items.Add(lItems(x), True)
        Next
        Me.lstSections.EndUpdate()

    End Sub

    Private Sub btnDSelAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDSelAll.Click
        Dim lItems As New ArrayList
        For x As Integer = 0 To Me.lstSections.Items.Count - 1
            lItems.Add(Me.lstSections.Items.Item(x))
        Next
        Me.lstSections.BeginUpdate()
        Me.lstSections.Items.Clear()
        For x As Integer = 0 To lItems.Count - 1
            Me.lstSections.Items.Add(lItems(x), False)
        Next
        Me.lstSections.EndUpdate()
    End Sub

    Private Sub btnNext_ClientSizeChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNext.ClientSizeChanged

    End Sub

    ''' <summary>
    ''' Choosing an existing column copies its maximum and locks the field, so that column's maximum
    ''' is sent unchanged.
    ''' </summary>
    Private Sub cboGradebookEntries_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboGradebookEntries.SelectedIndexChanged
        Dim objGradebook As LMS.API.ILMSGradebookDescriptor = cboGradebookEntries.SelectedItem
        If objGradebook IsNot Nothing Then
            txtMax.Text = objGradebook.MaximumValue
            txtMax.Enabled = False

        End If
    End Sub

    ''' <summary>
    ''' Any text change unlocks and clears the maximum, so a stale value from another column is not
    ''' reused.
    ''' </summary>
    Private Sub cboGradebookEntries_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboGradebookEntries.TextChanged
        txtMax.Enabled = True
        txtMax.Text = ""
    End Sub

    Private Sub server_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles server.LostFocus
        server.Text = Trim(server.Text)
    End Sub

    Private Sub rdoExistingEntry_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles rdoExistingEntry.Click
        txtMax.Enabled = Not rdoExistingEntry.Checked
        cboGradebookEntries.Enabled = rdoExistingEntry.Checked
    End Sub

    Private Sub rdoNewEntry_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles rdoNewEntry.Click
        cboGradebookEntries.Enabled = Not rdoNewEntry.Checked
        txtMax.Enabled = rdoNewEntry.Checked

    End Sub

    ''' <summary>
    ''' In existing mode this returns the chosen descriptor's EntryName, or Nothing when none is
    ''' chosen. Step 5 treats Nothing as a missing name.
    ''' </summary>
    Private Function GetGradeEntry() As String
        If rdoExistingEntry.Checked Then
            If cboGradebookEntries.SelectedItem IsNot Nothing Then
                Return cboGradebookEntries.SelectedItem.EntryName
            End If
            Return Nothing
        End If
        Return txtNewEntry.Text
    End Function

    Private Structure DBInfo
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

    Private Structure DBAInfo
        Dim recid As Long
        Dim answergrp As Long
        Dim answer As String
        Dim chartlabel As String
        Dim answervalu As String
    End Structure

    Private Structure RInfo
        Dim Port As Long
        Dim StartKey As Long
        Dim EndKey As Long
        Dim Responses As String
        Dim RespType As String
    End Structure

    ' ****************************************************************
    '
    ' These are the constants used by Office.  All Office
    ' constants are preceded by "xl" for Excel. Constants used
    ' are just the ones needed for this project.

    Enum OfficeConst

        xlBottom = -4107
        xlleft = -4131
        xlcenter = -4108
        xlRight = -4152
        xlDown = -4121
        xlDelimited = 1
        xlLandscape = 2
        xlContinuous = 1
        xlEdgeLeft = 7
        xlEdgeRight = 10
        xlEdgeTop = 8
        xlEdgeBottom = 9

        ' Word Constants

        wdPageNumberStyleArabic = 0
        wdSeparatorHyphen = 0
        wdAlignPageNumberCenter = 1

        'File Properties

        msoPropertyTypeString = 4
        xlInsideHorizontal = 12
        xlInsideVertical = 11

    End Enum

End Class

End Namespace
