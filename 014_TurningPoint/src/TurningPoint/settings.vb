' Manages the program's folder layout and its saved preferences. Building an object creates the
' per-user, machine-wide and document folders, strips the file-URI prefix from the assembly
' folder, and then runs InitLanguage, GetSettings and GetUserInformation in that order.
' GetSettings fills PresentationSettings and the shared integration settings from settings.xml,
' preferring the per-user copy over the machine-wide one. UpdateSettings writes the same values
' back to the per-user copy. GetPath turns a TurningPointPaths value into a folder string, and its
' document-based answers follow whichever root SetPath or the saved tpsavepath last chose. Loading
' also raises ControlModule.m_bLoadingSettings and copies loaded elements into tags on the active
' presentation.
Imports TurningPoint
Imports System.IO
Imports System.Xml

Namespace TurningPoint
''' <summary>
''' Creating an instance touches the file system and reads settings.xml and user.xml, so
''' construction can fail or show a message box wherever folders cannot be created or the files
''' cannot be parsed.
''' </summary>
Class Settings
    ''' <summary>
    ''' Per-user roaming application-data folder plus a vendor and product subfolder. It is fixed
    ''' once the object is built and is the root for settings.xml, language.xml, Current Session,
    ''' Current Report and Temp.
    ''' </summary>
    Private APPDATA As String = System.Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) + "\AlvaTra\TurningPoint"
    ''' <summary>
    ''' Machine-wide counterpart of APPDATA. GetSettings falls back to its settings.xml and
    ''' language.xml when the per-user ones are absent, and user.xml is read from its Common
    ''' subfolder.
    ''' </summary>
    Private COMMONAPPDATA As String = System.Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) + "\AlvaTra\TurningPoint"
    ''' <summary>
    ''' Root for the document folders. It starts as the user's Documents folder and can be replaced
    ''' by SetPath and at the end of GetSettings, so the Sessions, Participants and Export Schemes
    ''' paths move with it.
    ''' </summary>
    Private MYDOCS As String = System.Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments)
    ''' <summary>
    ''' Folder of the executing assembly, taken from CodeBase, which is a file URI. The constructor
    ''' strips the leading file prefix before GetPath hands the value out.
    ''' </summary>
    Private APPPATH As String = Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly.CodeBase.ToString)
    ''' <summary>
    ''' Filled element by element in GetSettings and serialized by UpdateSettings. Each Settings
    ''' object has its own instance, unlike the two shared fields below.
    ''' </summary>
    Public PresentationSettings As New TPPresentationSettings()
    ''' <summary>
    ''' Shared, so every Settings object reads and writes the same integration values through it.
    ''' </summary>
    Public Shared TPAppSettings As New TPLMSSettings
    ''' <summary>
    ''' Declared without a type, so this field is an Object and its ManagementSystem, ServerName and
    ''' other members are bound at run time. It is taken from TPAppSettings once, when the shared
    ''' fields are initialized.
    ''' </summary>
    Public Shared IntegrationSettings = TPAppSettings.IntegrationSettings

    ''' <summary>
    ''' Moves the document root to the given folder and makes sure its Sessions, Sessions\Backup and
    ''' Participants subfolders exist. GetSettings calls it as soon as it reads a tpsavepath
    ''' element.
    ''' </summary>
    Public Sub SetPath(ByVal Path As String)
        MYDOCS = Path
        ' One trailing backslash is dropped so the concatenations below do not double it. For
        ' example, "D:\Data\" becomes "D:\Data", and Sessions then resolves to D:\Data followed by
        ' the fixed subfolders with single separators.
        If MYDOCS.EndsWith("\") Then
            MYDOCS = MYDOCS.Substring(0, MYDOCS.Length - 1)
        End If

        ' CreateDirectory also creates missing parents, so the intermediate product folder appears
        ' with the first call. A path on a drive that does not exist makes it throw back to the
        ' caller.
        If Not System.IO.Directory.Exists(MYDOCS & "\TurningPoint\Sessions") Then
            System.IO.Directory.CreateDirectory(MYDOCS & "\TurningPoint\Sessions")
        End If
        If Not System.IO.Directory.Exists(MYDOCS & "\TurningPoint\Sessions\Backup") Then
            System.IO.Directory.CreateDirectory(MYDOCS & "\TurningPoint\Sessions\Backup")
        End If
        If Not System.IO.Directory.Exists(MYDOCS & "\TurningPoint\Participants") Then
            System.IO.Directory.CreateDirectory(MYDOCS & "\TurningPoint\Participants")
        End If
    End Sub

    ''' <summary>
    ''' GetPath maps members to folder strings. The enum is nested in Settings, so callers outside
    ''' the class write Settings.TurningPointPaths.
    ''' </summary>
    Public Enum TurningPointPaths
        UserAppData
        CommonAppData
        CurrentSession
        CurrentReport
        Common
        Temp
        Sessions
        BackupSessions
        ApplicationPath
        Participants
        AlvaTra
        Standards
        QuestionPoint
        ''' <summary>
        ''' The implicit members above take 0 to 12, from UserAppData as 0 through QuestionPoint as
        ''' 12. Numbering resumes here at 14, so no member has the value 13. An implicit member
        ''' appended after Placeholders would take 17.
        ''' </summary>
        FusionCharts = 14
        ExportSchemes = 15
        Placeholders = 16
    End Enum

    ''' <summary>
    ''' Members number 0 for Slowest to 4 for Fastest, in declaration order.
    ''' </summary>
    Public Enum AnimationSpeed
        Slowest
        Slow
        Medium
        Fast
        Fastest
    End Enum

    ''' <summary>
    ''' Members number 0 to 2 in declaration order.
    ''' </summary>
    Public Enum EndRaceSlideChoices
        CurAccumPoints
        CurSlidePoints
        UserDefinedPoints
    End Enum

    ''' <summary>
    ''' Paths built from MYDOCS follow SetPath and tpsavepath, while the APPDATA and COMMONAPPDATA
    ''' ones are fixed when the object is created. AlvaTra, Standards and QuestionPoint read the
    ''' system folders afresh on each call. Any value without a case, such as 13, gets
    ''' MYDOCS\TurningPoint. The AlvaTra, Standards, QuestionPoint and Export Schemes folders are
    ''' not created by this class.
    ''' </summary>
    Public Function GetPath(ByVal Path As Settings.TurningPointPaths) As String
        Select Case Path
            Case TurningPointPaths.CommonAppData
                Return COMMONAPPDATA
            Case TurningPointPaths.UserAppData
                Return APPDATA
            Case TurningPointPaths.Common
                ' Common is the folder from which GetUserInformation reads user.xml.
                Return COMMONAPPDATA & "\Common"
            Case TurningPointPaths.CurrentReport
                Return APPDATA & "\Current Report"
            Case TurningPointPaths.CurrentSession
                ' Current Session, Current Report and Temp are per-user folders that the
                ' constructor creates, so they exist once an instance has been built.
                Return APPDATA & "\Current Session"
            Case TurningPointPaths.Temp
                Return APPDATA & "\Temp"
            Case TurningPointPaths.Sessions
                ' Sessions, BackupSessions and Participants match the folders that SetPath and the
                ' constructor create under the current root, so they exist once either has run for
                ' that root.
                Return MYDOCS & "\TurningPoint\Sessions"
            Case TurningPointPaths.BackupSessions
                Return MYDOCS & "\TurningPoint\Sessions\Backup"
            Case TurningPointPaths.ApplicationPath
                Return APPPATH
            Case TurningPointPaths.Participants
                Return MYDOCS & "\TurningPoint\Participants"
            Case TurningPointPaths.AlvaTra
                ' SpecialFolder.ProgramFiles reports the Program Files folder that matches the
                ' bitness of the process, so a 32-bit process on 64-bit Windows gets the x86
                ' folder.
                Return System.Environment.GetFolderPath(Environment.SpecialFolder.ProgramFiles) & "\AlvaTra"
            Case TurningPointPaths.Standards
                ' Standards and QuestionPoint sit next to the product folder under the
                ' machine-wide vendor folder, not inside COMMONAPPDATA itself.
                Return System.Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & "\AlvaTra\Standards"
            Case TurningPointPaths.QuestionPoint
                Return System.Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & "\AlvaTra\QuestionPoint"
            Case TurningPointPaths.FusionCharts
                ' With APPPATH cleaned to "C:\Apps\Tool", FusionCharts resolves to
                ' "C:\Apps\Tool\FusionCharts" and Placeholders to "C:\Apps\Tool\Placeholders".
                ' Before the constructor strips the URI prefix, these answers would carry it.
                Return APPPATH & "\FusionCharts"
            Case TurningPointPaths.ExportSchemes
                Return MYDOCS & "\TurningPoint\Export Schemes"
            Case TurningPointPaths.Placeholders
                Return APPPATH & "\Placeholders"
            Case Else
                Return MYDOCS & "\TurningPoint"
        End Select
    End Function
    ''' <summary>
    ''' Registration details default to "NA", and only GetUserInformation changes them. A field
    ''' whose element is absent from user.xml keeps "NA".
    ''' </summary>
    Dim m_sLicense As String = "NA"
    Dim m_sUser As String = "NA"
    Dim m_sPhone As String = "NA"
    Dim m_sEmail As String = "NA"
    Dim m_sOrg As String = "NA"
    Dim m_sZip As String = "NA"
    Dim m_sCountry As String = "NA"
    ''' <summary>
    ''' Comma-separated list of twelve integers kept as a single string. GetSettings and
    ''' UpdateSettings pass it through unchanged, and nothing in this class splits it.
    ''' </summary>
    Private _ChartColorIndices As String = "10,3,11,14,13,23,46,9,5,16,10,3"
    ''' <summary>
    ''' Loaded from and saved to the updatenotification element of settings.xml.
    ''' </summary>
    Private _UpdateNotification As Boolean = False
    ''' <summary>
    ''' Starts empty and is set from an rdpresenterid element when GetSettings finds one.
    ''' </summary>
    Private _RDPresenterID As String = ""
    ''' <summary>
    ''' Set from the text of the rdpresentercommands element when GetSettings reads it.
    ''' </summary>
    Private _RDPresenterCommands As String = ""
    Public DEL1 As String = "|smicln|"
    Public DEL2 As String = "|cma|"
    Public DEL3 As String = "|slsh|"
    Public CustomCommands As String() = New String() {"repoll", "togglepercentscounts", "showturningtoolbar", "showresponsegrid", "shownonresponsegrid", "showtimer", "anonymous", "showconninfo", "donothing"}

    ''' <summary>
    ''' Changing the value affects settings.xml only when UpdateSettings next writes the file.
    ''' </summary>
    Public Property UpdateNotification() As Boolean
        Get
            Return _UpdateNotification
        End Get
        Set(ByVal Value As Boolean)
            _UpdateNotification = Value
        End Set
    End Property

    ''' <summary>
    ''' Read-only view of a registration field. The constructor has already run GetUserInformation,
    ''' so after construction this returns the user.xml value or "NA".
    ''' </summary>
    Public ReadOnly Property User() As String
        Get
            Return m_sUser
        End Get
    End Property
    Public ReadOnly Property License() As String
        Get
            Return m_sLicense
        End Get
    End Property
    Public ReadOnly Property Phone() As String
        Get
            Return m_sPhone
        End Get
    End Property
    Public ReadOnly Property Email() As String
        Get
            Return m_sEmail
        End Get
    End Property
    Public ReadOnly Property Org() As String
        Get
            Return m_sOrg
        End Get
    End Property
    Public ReadOnly Property Zip() As String
        Get
            Return m_sZip
        End Get
    End Property
    Public ReadOnly Property Country() As String
        Get
            Return m_sCountry
        End Get
    End Property

    ''' <summary>
    ''' The setter changes memory only. The new list reaches settings.xml through the
    ''' chartcolorindices element that UpdateSettings writes.
    ''' </summary>
    Public Property ChartColorIndices() As String
        Get
            Return _ChartColorIndices
        End Get
        Set(ByVal value As String)
            _ChartColorIndices = value
        End Set
    End Property

    Public Property RDPresenterID() As String
        Get
            Return _RDPresenterID
        End Get
        Set(ByVal value As String)
            _RDPresenterID = value
        End Set
    End Property

    ''' <summary>
    ''' The setter changes memory only. UpdateSettings copies the rdpresentercommands element from
    ''' the existing file instead of writing this value.
    ''' </summary>
    Public Property RDPresenterCommands() As String
        Get
            Return _RDPresenterCommands
        End Get
        Set(ByVal value As String)
            _RDPresenterCommands = value
        End Set
    End Property

    Public Sub GetUserInformation()
        Dim docXML = New XmlDocument
        ' With no resolver, Load does not fetch external DTDs or entities that the file refers to.
        docXML.XmlResolver = Nothing
        If File.Exists(COMMONAPPDATA + "\Common\user.xml") Then
            Try
                docXML.Load(COMMONAPPDATA + "\Common\user.xml")
                ' Every child of the root is cast to XmlElement, so a comment or text node
                ' directly under the root raises a cast error that ends the loop in the Catch.
                ' Fields set before that point keep their new values.
                For Each nodeXML As XmlElement In docXML.DocumentElement.ChildNodes
                    Select Case nodeXML.Name
                        Case "license"
                            m_sLicense = nodeXML.InnerText
                        Case "name"
                            m_sUser = nodeXML.InnerText
                        Case "phone"
                            m_sPhone = nodeXML.InnerText
                        Case "email"
                            m_sEmail = nodeXML.InnerText
                        Case "org"
                            m_sOrg = nodeXML.InnerText
                        Case "zip"
                            m_sZip = nodeXML.InnerText
                        Case "country"
                            m_sCountry = nodeXML.InnerText
                    End Select
                Next
            Catch ex As Exception
                ' The full exception text goes to TPMessageBox and the method then returns
                ' normally, so construction carries on after an unreadable user.xml.
                TPMessageBox(ex.ToString(), "TurningPoint", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
            End Try
        End If
        docXML = Nothing
    End Sub

    ''' <summary>
    ''' Field initializers have already set the four folder fields before this body runs. Folders
    ''' are created first so that later reads and writes find them; then the URI prefix is removed;
    ''' then language, settings and registration details are loaded.
    ''' </summary>
    Public Sub New()
        'Creates directories if they don't exist
        If Not System.IO.Directory.Exists(APPDATA) Then
            ' CreateDirectory also creates missing parents, so the vendor folder above APPDATA is
            ' made here as well.
            System.IO.Directory.CreateDirectory(APPDATA)
        End If

        If Not System.IO.Directory.Exists(COMMONAPPDATA) Then
            System.IO.Directory.CreateDirectory(COMMONAPPDATA)
        End If

        If Not System.IO.Directory.Exists(APPDATA & "\Current Session") Then
            System.IO.Directory.CreateDirectory(APPDATA & "\Current Session")
        End If

        If Not System.IO.Directory.Exists(APPDATA & "\Current Report") Then
            System.IO.Directory.CreateDirectory(APPDATA & "\Current Report")
        End If

        If Not System.IO.Directory.Exists(APPDATA & "\Temp") Then
            System.IO.Directory.CreateDirectory(APPDATA & "\Temp")
        End If

        If Not System.IO.Directory.Exists(COMMONAPPDATA & "\Common") Then
            System.IO.Directory.CreateDirectory(COMMONAPPDATA & "\Common")
        End If

        ' MYDOCS still holds the Documents folder at this point. This tree is therefore created
        ' there even when settings.xml later moves the root, and SetPath then builds the same tree
        ' under the new root.
        If Not System.IO.Directory.Exists(MYDOCS & "\TurningPoint\Sessions") Then
            System.IO.Directory.CreateDirectory(MYDOCS & "\TurningPoint\Sessions")
        End If

        If Not System.IO.Directory.Exists(MYDOCS & "\TurningPoint\Sessions\Backup") Then
            System.IO.Directory.CreateDirectory(MYDOCS & "\TurningPoint\Sessions\Backup")
        End If

        If Not System.IO.Directory.Exists(MYDOCS & "\TurningPoint\Participants") Then
            System.IO.Directory.CreateDirectory(MYDOCS & "\TurningPoint\Participants")
        End If


        'Removes file protocol from APPPATH if it exists
        If APPPATH.IndexOf("file:\") = 0 Then
            ' A value such as "file:\C:\Apps\Tool" loses its six-character prefix and becomes
            ' "C:\Apps\Tool". A path that starts with neither prefix is left as it is.
            APPPATH = APPPATH.Substring(6)
        ElseIf APPPATH.IndexOf("file:/") = 0 Then
            ' Outside Windows the folder is "file:/opt/TP": dropping "file:" leaves "/opt/TP".
            APPPATH = APPPATH.Substring(5)
        End If

        'INITIALIZE LANGUAGE FIRST
        InitLanguage()
        ' InitLanguage has run just before this call, and GetSettings looks up DISPLAYTEXT while
        ' reading answernowtext. GetUserInformation reads a separate file and uses none of the
        ' values loaded here.
        GetSettings()
        GetUserInformation()

    End Sub

    ''' <summary>
    ''' Loads settings.xml into PresentationSettings, the shared integration settings and a few
    ''' private fields. Each recognized element overwrites one value and absent elements leave the
    ''' current value in place, so a call layers the file over what is already in memory rather than
    ''' resetting to defaults.
    ''' </summary>
    Public Sub GetSettings()
        Dim sPath As String
        Dim docXML = New XmlDocument
        docXML.XmlResolver = Nothing
        ' The shared flag is raised for the whole load. It is lowered on both the failure path and
        ' the normal path below, so other code can read it while the load runs.
        ControlModule.m_bLoadingSettings = True
        ' The per-user file wins. With settings.xml in both folders the machine-wide one is
        ' ignored; with neither, the load is skipped and the current values stay.
        If System.IO.File.Exists(APPDATA + "\settings.xml") Then
            sPath = APPDATA + "\settings.xml"
        ElseIf System.IO.File.Exists(COMMONAPPDATA + "\settings.xml") Then
            sPath = COMMONAPPDATA & "\settings.xml"
        Else
            sPath = ""
        End If

        If sPath <> "" Then
            Try
                docXML.Load(sPath)
                ' An element whose name matches no case changes no setting, but it is still passed
                ' to the tagging step after the Select.
                For Each nodeXML As XmlElement In docXML.DocumentElement.ChildNodes
                    Select Case nodeXML.Name
                        Case "bullettype"
                            ' Val never throws on text: Val("3") gives 3, Val("12px") gives 12,
                            ' and Val("") or Val("abc") gives 0. CBool, CInt and CByte throw on
                            ' text they cannot convert, which jumps to the Catch and skips every
                            ' element after the failing one.
                            PresentationSettings.AnswerBulletType = Val(nodeXML.InnerText)
                        Case "stdchart"
                            PresentationSettings.StandardChartType = Val(nodeXML.InnerText)
                        Case "answernowstyle"
                            PresentationSettings.ANStyle = Val(nodeXML.InnerText)
                        Case "answernowtext"
                            ' The language file is looked up in the same
                            ' per-user-then-machine-wide order as settings.xml.
                            Dim docLanguage = New XmlDocument
                            docLanguage.XmlResolver = Nothing
                            If System.IO.File.Exists(APPDATA & "\language.xml") Then
                                docLanguage.Load(APPDATA & "\language.xml")
                            ElseIf System.IO.File.Exists(COMMONAPPDATA & "\language.xml") Then
                                docLanguage.Load(COMMONAPPDATA & "\language.xml")
                            Else
                                docLanguage = Nothing
                            End If

                            If Not docLanguage Is Nothing Then
                                ' GetAttribute returns an empty string when Type is absent, so
                                ' such a file counts as not English-US.
                                If docLanguage.DocumentElement.GetAttribute("Type") <> "English-US" Then
                                    ' Under another language, a stored "Answer Now" is replaced by
                                    ' the localized ANStyle text, and a stored value equal to that
                                    ' localized text is not assigned, so ANText keeps its previous
                                    ' value. Any other text is kept, so a stored "Vote!" becomes
                                    ' ANText as written.
                                    If nodeXML.InnerText = "Answer Now" Then
                                        PresentationSettings.ANText = DISPLAYTEXT("ANStyle")
                                    ElseIf nodeXML.InnerText <> DISPLAYTEXT("ANStyle") Then
                                        PresentationSettings.ANText = nodeXML.InnerText
                                    End If
                                Else
                                    PresentationSettings.ANText = nodeXML.InnerText
                                End If
                                docLanguage = Nothing
                            Else
                                ' Without a language file, the stored text is used unchanged, as
                                ' in the English-US branch.
                                PresentationSettings.ANText = nodeXML.InnerText
                            End If
                        Case "countdown"
                            PresentationSettings.Countdown = CBool(nodeXML.InnerText)
                        Case "countdownstyle"
                            PresentationSettings.CDStyle = Val(nodeXML.InnerText)
                        Case "respcounterstyle"
                            PresentationSettings.RCStyle = Val(nodeXML.InnerText)
                        Case "respcounterformat"
                            PresentationSettings.RCFormat = Val(nodeXML.InnerText)
                        Case "countdownseconds"
                            PresentationSettings.CountdownSeconds = Val(nodeXML.InnerText)
                        Case "gridstyle"
                            PresentationSettings.GridStyle = Val(nodeXML.InnerText)
                        Case "showbarvisible"
                            PresentationSettings.ShowbarVisible = CBool(nodeXML.InnerText)
                        Case "expandshowbar"
                            PresentationSettings.ExpandShowbar = CBool(nodeXML.InnerText)
                        Case "csvformat"
                            PresentationSettings.CSVFormat = Val(nodeXML.InnerText)
                        Case "csvcustomscheme"
                            PresentationSettings.CSVCustomScheme = nodeXML.InnerText
                        Case "enablepresentervpad"
                            PresentationSettings.EnablePresentervPad = CBool(nodeXML.InnerText)
                        Case "defaultport"
                            PresentationSettings.DefaultPort = Val(nodeXML.InnerText)
                        Case "requirepassword"
                            PresentationSettings.RequirePassword = CBool(nodeXML.InnerText)
                        Case "presentervpadpassword"
                            PresentationSettings.PresentervPadPassword = nodeXML.InnerText
                        Case "inputsource"
                            PresentationSettings.InputSource = Val(nodeXML.InnerText)
                        Case "numresponses"
                            PresentationSettings.NumResponses = Val(nodeXML.InnerText)
                        Case "allowduplicates"
                            PresentationSettings.AllowDuplicates = CBool(nodeXML.InnerText)
                        Case "resptablestyle"
                            PresentationSettings.RTStyle = Val(nodeXML.InnerText)
                        Case "backupsessions"
                            PresentationSettings.BackupSessions = CBool(nodeXML.InnerText)
                        Case "backupmaintenance"
                            PresentationSettings.BackupMaintenance = Val(nodeXML.InnerText)
                        Case "chartvalueformat"
                            PresentationSettings.ChartValueFormat = nodeXML.InnerText
                        Case "autoadvance"
                            PresentationSettings.AutoAdvance = CBool(nodeXML.InnerText)
                        Case "reviewonly"
                            PresentationSettings.ReviewOnly = CBool(nodeXML.InnerText)
                        Case "rotationinterval"
                            PresentationSettings.RotationInterval = Val(nodeXML.InnerText)
                        Case "autoupdatealiases"
                            PresentationSettings.AutoUpdateAliases = CBool(nodeXML.InnerText)
                        Case "participantsinleaderboard"
                            PresentationSettings.ParticipantsInLeaderboard = Val(nodeXML.InnerText)
                        Case "teamsinleaderboard"
                            PresentationSettings.TeamsInLeaderboard = Val(nodeXML.InnerText)
                        Case "maxresponders"
                            PresentationSettings.MaxResponders = Val(nodeXML.InnerText)
                        Case "bubblesizevisible"
                            PresentationSettings.BubbleSizeVisible = CBool(nodeXML.InnerText)
                        Case "bubblenamevisible"
                            PresentationSettings.BubbleNameVisible = CBool(nodeXML.InnerText)
                        Case "bubblegrouping"
                            PresentationSettings.BubbleGrouping = Val(nodeXML.InnerText)
                        Case "bubblevalueformat"
                            PresentationSettings.BubbleValueFormat = nodeXML.InnerText
                        Case "defaultnumteams"
                            PresentationSettings.DefaultNumTeams = Val(nodeXML.InnerText)
                        Case "useschemecolors"
                            PresentationSettings.UseSchemeColors = CBool(nodeXML.InnerText)
                        Case "customgridbackcolor"
                            ' Colours travel as signed ARGB integers. Opaque white is written as
                            ' -1 by ToArgb, and Val("-1") passed to FromArgb gives opaque white
                            ' again.
                            PresentationSettings.CustomGridBackColor = Drawing.Color.FromArgb(Val(nodeXML.InnerText))
                        Case "customcellforecolor"
                            PresentationSettings.CustomCellForeColor = Drawing.Color.FromArgb(Val(nodeXML.InnerText))
                        Case "customcellbackcolor1"
                            PresentationSettings.CustomCellBackColor1 = Drawing.Color.FromArgb(Val(nodeXML.InnerText))
                        Case "customcellbackcolor2"
                            PresentationSettings.CustomCellBackColor2 = Drawing.Color.FromArgb(Val(nodeXML.InnerText))
                        Case "customcellbackcolor3"
                            PresentationSettings.CustomCellBackColor3 = Drawing.Color.FromArgb(Val(nodeXML.InnerText))
                        Case "customcellbackcolor4"
                            PresentationSettings.CustomCellBackColor4 = Drawing.Color.FromArgb(Val(nodeXML.InnerText))
                        Case "displayname"
                            PresentationSettings.DisplayName = CBool(nodeXML.InnerText)
                        Case "displaydevicenumber"
                            PresentationSettings.DisplayDeviceNumber = CBool(nodeXML.InnerText)
                        Case "displaydeviceid"
                            PresentationSettings.DisplayDeviceID = CBool(nodeXML.InnerText)
                        Case "gridopacity"
                            PresentationSettings.GridOpacity = Val(nodeXML.InnerText)
                        Case "autosizegrid"
                            PresentationSettings.AutoSizeGrid = CBool(nodeXML.InnerText)
                        Case "gridposition"
                            PresentationSettings.GridPosition = Val(nodeXML.InnerText)
                        Case "gridsize"
                            ' UpdateSettings writes Size.ToString, for example "{Width=800,
                            ' Height=600}". Removing the braces and splitting on the comma gives
                            ' "Width=800" and " Height=600". Stripping the labels leaves 800 and "
                            ' 600", which Val reads as 800 and 600, so New Size gets width 800 and
                            ' height 600. Text without exactly one comma falls back to 800 by 600.
                            Dim sValues() As String = Split(nodeXML.InnerText.Replace("{", "").Replace("}", ""), ",")
                            Dim iHeight As Integer
                            Dim iWidth As Integer
                            If sValues.Length = 2 Then
                                iHeight = Val(sValues(0).Replace("Width=", ""))
                                iWidth = Val(sValues(1).Replace("Height=", ""))
                            Else
                                iHeight = 800
                                iWidth = 600
                            End If
                            PresentationSettings.GridSize = New Size(iHeight, iWidth)
                        Case "gridrotationinterval"
                            PresentationSettings.GridRotationInterval = Val(nodeXML.InnerText)
                        Case "pollingcycle"
                            PresentationSettings.PollingCycle = Val(nodeXML.InnerText)
                        Case "chartcolors"
                            PresentationSettings.ChartColors = Val(nodeXML.InnerText)
                        Case "chartlabels"
                            PresentationSettings.ChartLabels = Val(nodeXML.InnerText)
                        Case "chartcolorindices"
                            ' Stored as the raw text, with no check on its contents.
                            _ChartColorIndices = nodeXML.InnerText
                        Case "resetcharts"
                            PresentationSettings.ResetCharts = CBool(nodeXML.InnerText)
                        Case "includenonresponders"
                            PresentationSettings.IncludeNonResponders = CBool(nodeXML.InnerText)
                        Case "updatenotification"
                            _UpdateNotification = CBool(nodeXML.InnerText)
                        Case "multirespdivisor"
                            PresentationSettings.MultiRespDivisor = Val(nodeXML.InnerText)
                        Case "includeppt"
                            PresentationSettings.IncludePPT = CBool(nodeXML.InnerText)
                        Case "allowuserfeedback"
                            PresentationSettings.AllowUserFeedback = CBool(nodeXML.InnerText)
                        Case "correctpointvalue"
                            PresentationSettings.CorrectPointValue = nodeXML.InnerText
                        Case "incorrectpointvalue"
                            PresentationSettings.IncorrectPointValue = nodeXML.InnerText
                        Case "realtimebackup"
                            PresentationSettings.RealTimeBackup = CBool(nodeXML.InnerText)
                        Case "realtimebackuppath"
                            PresentationSettings.RealTimeBackupPath = nodeXML.InnerText
                        Case "addinalwaysloaded"
                            PresentationSettings.AddInAlwaysLoaded = CBool(nodeXML.InnerText)
                        Case "checkforupdates"
                            PresentationSettings.CheckForUpdates = CBool(nodeXML.InnerText)
                        Case "usesecondarymonitor"
                            PresentationSettings.UseSecondaryMonitor = CBool(nodeXML.InnerText)
                        Case "zerobased"
                            PresentationSettings.ZeroBased = CBool(nodeXML.InnerText)
                        Case "autoadjustpartrange"
                            PresentationSettings.AutoAdjustPartRange = CBool(nodeXML.InnerText)
                        Case "chartscale"
                            PresentationSettings.ChartScale = CBool(nodeXML.InnerText)
                        Case "rdpresenterid"
                            ' The private fields behind RDPresenterID and RDPresenterCommands are
                            ' filled directly, bypassing the property setters.
                            _RDPresenterID = nodeXML.InnerText
                        Case "rdpresentercommands"
                            _RDPresenterCommands = nodeXML.InnerText
                        Case "tpsavepath"
                            PresentationSettings.TPSavePath = nodeXML.InnerText
                            ' When the folder cannot be created, for example on a drive that does
                            ' not exist, the exception goes to the Catch and the rest of the file
                            ' is not read.
                            SetPath(PresentationSettings.TPSavePath)
                        Case "advancedsettingsview"
                            PresentationSettings.AdvancedSettingsView = CBool(nodeXML.InnerText)
                        Case "useschemecolors"
                            PresentationSettings.UseSchemeColors = CBool(nodeXML.InnerText)
                        Case "fibdisplaykeywords"
                            PresentationSettings.FIBDisplayKeywords = CBool(nodeXML.InnerText)
                        Case "fibdisplayresults"
                            PresentationSettings.FIBDisplayResults = CBool(nodeXML.InnerText)
                        Case "fibincludeother"
                            PresentationSettings.FIBIncludeOther = CBool(nodeXML.InnerText)
                        Case "fibnumresults"
                            ' CInt rounds halves to the even neighbour, so "2.5" gives 2 and "3.5"
                            ' gives 4. Empty or non-numeric text throws.
                            PresentationSettings.FIBNumResults = CInt(nodeXML.InnerText)
                        Case "prresponse1"
                            PresentationSettings.PRResponse1 = CInt(nodeXML.InnerText)
                        Case "prresponse2"
                            PresentationSettings.PRResponse2 = CInt(nodeXML.InnerText)
                        Case "prresponse3"
                            PresentationSettings.PRResponse3 = CInt(nodeXML.InnerText)
                        Case "prresponse4"
                            PresentationSettings.PRResponse4 = CInt(nodeXML.InnerText)
                        Case "prresponse5"
                            PresentationSettings.PRResponse5 = CInt(nodeXML.InnerText)
                        Case "prresponse6"
                            PresentationSettings.PRResponse6 = CInt(nodeXML.InnerText)
                        Case "prresponse7"
                            PresentationSettings.PRResponse7 = CInt(nodeXML.InnerText)
                        Case "prresponse8"
                            PresentationSettings.PRResponse8 = CInt(nodeXML.InnerText)
                        Case "prresponse9"
                            PresentationSettings.PRResponse9 = CInt(nodeXML.InnerText)
                        Case "prresponse10"
                            PresentationSettings.PRResponse10 = CInt(nodeXML.InnerText)
                        Case "raceanimationspeed"
                            ' CByte accepts 0 to 255. A value such as "300" or "-1" overflows and
                            ' ends the load in the Catch.
                            PresentationSettings.RaceAnimationSpeed = CByte(nodeXML.InnerText)
                        Case "raceendpoints"
                            PresentationSettings.RaceEndPoints = Val(nodeXML.InnerText)
                        Case "customraceimagepath"
                            'empty so we don't update the old path.  Value now lives in racedata.xml.
                        Case "racersmaxdisplayed"
                            PresentationSettings.RacersMaxDisplayed = nodeXML.InnerText
                        Case "skipremainingraceslides"
                            PresentationSettings.SkipRemainingRaceSlides = nodeXML.InnerText
                        Case "showflashwarning"
                            PresentationSettings.ShowFlashWarning = CBool(nodeXML.InnerText)
                        Case "showinsertchartwarning"
                            PresentationSettings.ShowInsertChartWarning = CBool(nodeXML.InnerText)
                        Case "silentsave"
                            PresentationSettings.SilentSave = CBool(nodeXML.InnerText)
                        Case "alwaysopenpoll"
                            PresentationSettings.AlwaysOpenPoll = CBool(nodeXML.InnerText)
                        Case "countdownlocation"
                            ' "120,45" gives Point(120, 45), and parts after the second are
                            ' ignored. Text without a comma, including an empty element, resets
                            ' the location to (0, 0).
                            Dim iValues() As String = Split(nodeXML.InnerText, ",")
                            If iValues.Length > 1 Then
                                PresentationSettings.CountdownLocation = New Point(Val(iValues(0)), Val(iValues(1)))
                            Else
                                PresentationSettings.CountdownLocation = New Point()
                            End If
                        Case "lmsmanagementsystem"
                            ' IntegrationSettings is an Object, so these member names are bound at
                            ' run time. A member the object lacks fails only when its element is
                            ' reached, and then lands in the Catch.
                            IntegrationSettings.ManagementSystem = CInt(nodeXML.InnerText)
                        Case "lmsservername"
                            IntegrationSettings.ServerName = nodeXML.InnerText
                        Case "lmsinstitution"
                            IntegrationSettings.Institution = nodeXML.InnerText
                        Case "lmsusername"
                            IntegrationSettings.Username = nodeXML.InnerText
                        Case "lmssavelmsinfo"
                            IntegrationSettings.SaveLMSInfo = CBool(nodeXML.InnerText)

                    End Select
                    ' Every element apart from presentervpadpassword, recognised or not, is also
                    ' stored as a tag on the active presentation with its raw text. An element
                    ' whose value failed to convert
                    ' never reaches this point. Presentations.Count is checked first so
                    ' ActivePresentation is not read while nothing is open.
                    If Not PPApp Is Nothing AndAlso PPApp.Presentations.Count > 0 AndAlso nodeXML.Name <> "presentervpadpassword" Then
                        If Not PPApp.ActivePresentation Is Nothing Then
                            PPApp.ActivePresentation.Tags.Add(nodeXML.Name, nodeXML.InnerText)
                        End If
                    End If
                Next
            Catch ex As Exception
                ' Elements read before the failure keep their new values, and the rest of the file
                ' is left unread.
                TPMessageBox(ex.ToString(), "TurningPoint", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                ControlModule.m_bLoadingSettings = False
            End Try
        End If

        ' Lowered here for the missing-file and successful cases; on failure, the Catch has
        ' already lowered it.
        ControlModule.m_bLoadingSettings = False

        docXML = Nothing

        ' If TPSavePath names an existing folder, it becomes the document root for GetPath. An
        ' empty or absent path leaves MYDOCS as SetPath or the default left it.
        If System.IO.Directory.Exists(PresentationSettings.TPSavePath) Then
            MYDOCS = PresentationSettings.TPSavePath
        End If

    End Sub

    ''' <summary>
    ''' Rebuilds settings.xml in APPDATA from the in-memory values. With the default argument it
    ''' writes only when no per-user file exists yet, so a first call seeds that file from the
    ''' values loaded from the machine-wide copy or from the defaults. Passing False overwrites an
    ''' existing file.
    ''' </summary>
    Public Sub UpdateSettings(Optional ByVal CheckForXML As Boolean = True)
        If (Not CheckForXML) OrElse Not File.Exists(APPDATA + "\settings.xml") Then ' might be an issue with UAC on Vista and Office.  The program can't write to the program files directory.
            Dim docXML = New XmlDocument
            docXML.PreserveWhitespace = False
            ' The root is named settings because the carry-over of rdpresentercommands below
            ' selects settings/rdpresentercommands from the previous file. GetSettings reads the
            ' children of whatever the root is.
            Dim nodeRoot = docXML.CreateElement("settings")
            docXML.AppendChild(nodeRoot)

            ' Elements are written in a different order from the cases in GetSettings. The reader
            ' does not depend on order, apart from tpsavepath calling SetPath the moment it is
            ' read. The reader also accepts rdpresenterid and customraceimagepath, which are not
            ' among the elements written here.
            Dim nodeNew = docXML.CreateElement("bullettype")
            ' Assigning a number or Boolean to InnerText converts it to text, so Booleans are
            ' written as True or False, which CBool in GetSettings reads back.
            nodeNew.InnerText = PresentationSettings.AnswerBulletType
            nodeRoot.AppendChild(nodeNew)

            nodeNew = docXML.CreateElement("stdchart")
            nodeNew.InnerText = PresentationSettings.StandardChartType
            nodeRoot.AppendChild(nodeNew)

            nodeNew = docXML.CreateElement("answernowstyle")
            nodeNew.InnerText = PresentationSettings.ANStyle
            nodeRoot.AppendChild(nodeNew)

            nodeNew = docXML.CreateElement("answernowtext")
            nodeNew.InnerText = PresentationSettings.ANText
            nodeRoot.AppendChild(nodeNew)

            nodeNew = docXML.CreateElement("countdown")
            nodeNew.InnerText = PresentationSettings.Countdown
            nodeRoot.AppendChild(nodeNew)

            nodeNew = docXML.CreateElement("countdownstyle")
            nodeNew.InnerText = PresentationSettings.CDStyle
            nodeRoot.AppendChild(nodeNew)

            nodeNew = docXML.CreateElement("respcounterstyle")
            nodeNew.InnerText = PresentationSettings.RCStyle
            nodeRoot.AppendChild(nodeNew)

            nodeNew = docXML.CreateElement("respcounterformat")
            nodeNew.InnerText = PresentationSettings.RCFormat
            nodeRoot.AppendChild(nodeNew)

            nodeNew = docXML.CreateElement("countdownseconds")
            nodeNew.InnerText = PresentationSettings.CountdownSeconds
            nodeRoot.AppendChild(nodeNew)

            nodeNew = docXML.CreateElement("gridstyle")
            nodeNew.InnerText = PresentationSettings.GridStyle
            nodeRoot.AppendChild(nodeNew)

            nodeNew = docXML.CreateElement("showbarvisible")
            nodeNew.InnerText = PresentationSettings.ShowbarVisible
            nodeRoot.AppendChild(nodeNew)

            nodeNew = docXML.CreateElement("expandshowbar")
            nodeNew.InnerText = PresentationSettings.ExpandShowbar
            nodeRoot.AppendChild(nodeNew)

            nodeNew = docXML.CreateElement("csvformat")
            nodeNew.InnerText = PresentationSettings.CSVFormat
            nodeRoot.AppendChild(nodeNew)

            nodeNew = docXML.CreateElement("csvcustomscheme")
            nodeNew.InnerText = PresentationSettings.CSVCustomScheme
            nodeRoot.AppendChild(nodeNew)

            nodeNew = docXML.CreateElement("enablepresentervpad")
            nodeNew.InnerText = PresentationSettings.EnablePresentervPad
            nodeRoot.AppendChild(nodeNew)

            nodeNew = docXML.CreateElement("defaultport")
            nodeNew.InnerText = PresentationSettings.DefaultPort
            nodeRoot.AppendChild(nodeNew)

            nodeNew = docXML.CreateElement("requirepassword")
            nodeNew.InnerText = PresentationSettings.RequirePassword
            nodeRoot.AppendChild(nodeNew)

            nodeNew = docXML.CreateElement("presentervpadpassword")
            nodeNew.InnerText = PresentationSettings.PresentervPadPassword
            nodeRoot.AppendChild(nodeNew)

            nodeNew = docXML.CreateElement("inputsource")
            nodeNew.InnerText = PresentationSettings.InputSource
            nodeRoot.AppendChild(nodeNew)

            nodeNew = docXML.CreateElement("numresponses")
            nodeNew.InnerText = PresentationSettings.NumResponses
            nodeRoot.AppendChild(nodeNew)

            nodeNew = docXML.CreateElement("allowduplicates")
            ' ToString yields the same True or False text as the implicit conversion used for the
            ' other Booleans.
            nodeNew.InnerText = PresentationSettings.AllowDuplicates.ToString
            nodeRoot.AppendChild(nodeNew)

            nodeNew = docXML.CreateElement("resptablestyle")
            nodeNew.InnerText = PresentationSettings.RTStyle
            nodeRoot.AppendChild(nodeNew)

            nodeNew = docXML.CreateElement("backupsessions")
            nodeNew.InnerText = PresentationSettings.BackupSessions
            nodeRoot.AppendChild(nodeNew)

            nodeNew = docXML.CreateElement("backupmaintenance")
            nodeNew.InnerText = PresentationSettings.BackupMaintenance
            nodeRoot.AppendChild(nodeNew)

            nodeNew = docXML.CreateElement("chartvalueformat")
            nodeNew.InnerText = PresentationSettings.ChartValueFormat
            nodeRoot.AppendChild(nodeNew)

            nodeNew = docXML.CreateElement("autoadvance")
            nodeNew.InnerText = PresentationSettings.AutoAdvance
            nodeRoot.AppendChild(nodeNew)

            nodeNew = docXML.CreateElement("reviewonly")
            nodeNew.InnerText = PresentationSettings.ReviewOnly
            nodeRoot.AppendChild(nodeNew)

            nodeNew = docXML.CreateElement("rotationinterval")
            nodeNew.InnerText = PresentationSettings.RotationInterval
            nodeRoot.AppendChild(nodeNew)

            nodeNew = docXML.CreateElement("autoupdatealiases")
            nodeNew.InnerText = PresentationSettings.AutoUpdateAliases
            nodeRoot.AppendChild(nodeNew)

            nodeNew = docXML.CreateElement("participantsinleaderboard")
            nodeNew.InnerText = PresentationSettings.ParticipantsInLeaderboard
            nodeRoot.AppendChild(nodeNew)

            nodeNew = docXML.CreateElement("teamsinleaderboard")
            nodeNew.InnerText = PresentationSettings.TeamsInLeaderboard
            nodeRoot.AppendChild(nodeNew)

            nodeNew = docXML.CreateElement("maxresponders")
            nodeNew.InnerText = PresentationSettings.MaxResponders
            nodeRoot.AppendChild(nodeNew)

            nodeNew = docXML.CreateElement("raceanimationspeed")
            nodeNew.InnerText = PresentationSettings.RaceAnimationSpeed
            nodeRoot.AppendChild(nodeNew)

            nodeNew = docXML.CreateElement("raceendpoints")
            nodeNew.InnerText = PresentationSettings.RaceEndPoints
            nodeRoot.AppendChild(nodeNew)

            nodeNew = docXML.CreateElement("racersmaxdisplayed")
            nodeNew.InnerText = PresentationSettings.RacersMaxDisplayed
            nodeRoot.AppendChild(nodeNew)

            nodeNew = docXML.CreateElement("skipremainingraceslides")
            nodeNew.InnerText = PresentationSettings.SkipRemainingRaceSlides
            nodeRoot.AppendChild(nodeNew)

            nodeNew = docXML.CreateElement("bubblenamevisible")
            nodeNew.InnerText = PresentationSettings.BubbleNameVisible
            nodeRoot.AppendChild(nodeNew)

            nodeNew = docXML.CreateElement("bubblesizevisible")
            nodeNew.InnerText = PresentationSettings.BubbleSizeVisible
            nodeRoot.AppendChild(nodeNew)

            nodeNew = docXML.CreateElement("bubblegrouping")
            nodeNew.InnerText = PresentationSettings.BubbleGrouping
            nodeRoot.AppendChild(nodeNew)

            nodeNew = docXML.CreateElement("bubblevalueformat")
            nodeNew.InnerText = PresentationSettings.BubbleValueFormat
            nodeRoot.AppendChild(nodeNew)

            nodeNew = docXML.CreateElement("defaultnumteams")
            nodeNew.InnerText = PresentationSettings.DefaultNumTeams
            nodeRoot.AppendChild(nodeNew)

            nodeNew = docXML.CreateElement("useschemecolors")
            nodeNew.InnerText = PresentationSettings.UseSchemeColors
            nodeRoot.AppendChild(nodeNew)

            nodeNew = docXML.CreateElement("customgridbackcolor")
            ' ToArgb gives the signed 32-bit form that GetSettings passes back to FromArgb, so
            ' opaque black is written as -16777216.
            nodeNew.InnerText = PresentationSettings.CustomGridBackColor.ToArgb
            nodeRoot.AppendChild(nodeNew)

            nodeNew = docXML.CreateElement("customcellforecolor")
            nodeNew.InnerText = PresentationSettings.CustomCellForeColor.ToArgb
            nodeRoot.AppendChild(nodeNew)

            nodeNew = docXML.CreateElement("customcellbackcolor1")
            nodeNew.InnerText = PresentationSettings.CustomCellBackColor1.ToArgb
            nodeRoot.AppendChild(nodeNew)

            nodeNew = docXML.CreateElement("customcellbackcolor2")
            nodeNew.InnerText = PresentationSettings.CustomCellBackColor2.ToArgb
            nodeRoot.AppendChild(nodeNew)

            nodeNew = docXML.CreateElement("customcellbackcolor3")
            nodeNew.InnerText = PresentationSettings.CustomCellBackColor3.ToArgb
            nodeRoot.AppendChild(nodeNew)

            nodeNew = docXML.CreateElement("customcellbackcolor4")
            nodeNew.InnerText = PresentationSettings.CustomCellBackColor4.ToArgb
            nodeRoot.AppendChild(nodeNew)

            nodeNew = docXML.CreateElement("displayname")
            nodeNew.InnerText = PresentationSettings.DisplayName
            nodeRoot.AppendChild(nodeNew)

            nodeNew = docXML.CreateElement("displaydevicenumber")
            nodeNew.InnerText = PresentationSettings.DisplayDeviceNumber
            nodeRoot.AppendChild(nodeNew)

            nodeNew = docXML.CreateElement("displaydeviceid")
            nodeNew.InnerText = PresentationSettings.DisplayDeviceID
            nodeRoot.AppendChild(nodeNew)

            nodeNew = docXML.CreateElement("gridopacity")
            nodeNew.InnerText = PresentationSettings.GridOpacity
            nodeRoot.AppendChild(nodeNew)

            nodeNew = docXML.CreateElement("autosizegrid")
            nodeNew.InnerText = PresentationSettings.AutoSizeGrid
            nodeRoot.AppendChild(nodeNew)

            nodeNew = docXML.CreateElement("gridsize")
            ' Size.ToString produces "{Width=W, Height=H}", the format that the gridsize case in
            ' GetSettings takes apart.
            nodeNew.InnerText = PresentationSettings.GridSize.ToString
            nodeRoot.AppendChild(nodeNew)

            nodeNew = docXML.CreateElement("gridposition")
            nodeNew.InnerText = PresentationSettings.GridPosition
            nodeRoot.AppendChild(nodeNew)

            nodeNew = docXML.CreateElement("gridrotationinterval")
            nodeNew.InnerText = PresentationSettings.GridRotationInterval
            nodeRoot.AppendChild(nodeNew)

            nodeNew = docXML.CreateElement("pollingcycle")
            nodeNew.InnerText = PresentationSettings.PollingCycle
            nodeRoot.AppendChild(nodeNew)

            nodeNew = docXML.CreateElement("chartcolors")
            nodeNew.InnerText = PresentationSettings.ChartColors
            nodeRoot.AppendChild(nodeNew)

            nodeNew = docXML.CreateElement("chartlabels")
            nodeNew.InnerText = PresentationSettings.ChartLabels
            nodeRoot.AppendChild(nodeNew)

            nodeNew = docXML.CreateElement("chartcolorindices")
            nodeNew.InnerText = _ChartColorIndices
            nodeRoot.AppendChild(nodeNew)

            nodeNew = docXML.CreateElement("resetcharts")
            nodeNew.InnerText = PresentationSettings.ResetCharts
            nodeRoot.AppendChild(nodeNew)

            nodeNew = docXML.CreateElement("includenonresponders")
            nodeNew.InnerText = PresentationSettings.IncludeNonResponders
            nodeRoot.AppendChild(nodeNew)

            nodeNew = docXML.CreateElement("updatenotification")
            nodeNew.InnerText = _UpdateNotification
            nodeRoot.AppendChild(nodeNew)

            nodeNew = docXML.CreateElement("multirespdivisor")
            nodeNew.InnerText = PresentationSettings.MultiRespDivisor
            nodeRoot.AppendChild(nodeNew)

            nodeNew = docXML.CreateElement("includeppt")
            nodeNew.InnerText = PresentationSettings.IncludePPT
            nodeRoot.AppendChild(nodeNew)

            nodeNew = docXML.CreateElement("allowuserfeedback")
            nodeNew.InnerText = PresentationSettings.AllowUserFeedback
            nodeRoot.AppendChild(nodeNew)

            nodeNew = docXML.CreateElement("correctpointvalue")
            nodeNew.InnerText = PresentationSettings.CorrectPointValue.ToString
            nodeRoot.AppendChild(nodeNew)

            nodeNew = docXML.CreateElement("incorrectpointvalue")
            nodeNew.InnerText = PresentationSettings.IncorrectPointValue.ToString
            nodeRoot.AppendChild(nodeNew)

            nodeNew = docXML.CreateElement("realtimebackup")
            nodeNew.InnerText = PresentationSettings.RealTimeBackup.ToString
            nodeRoot.AppendChild(nodeNew)

            nodeNew = docXML.CreateElement("realtimebackuppath")
            ' When the path equals the localized None label, an empty element is written, so the
            ' label text is not saved as a folder. Any other path is written as it stands.
            If PresentationSettings.RealTimeBackupPath.ToString = DISPLAYTEXT("None") Then
                nodeNew.InnerText = ""
            Else
                nodeNew.InnerText = PresentationSettings.RealTimeBackupPath.ToString
            End If
            nodeRoot.AppendChild(nodeNew)

            nodeNew = docXML.CreateElement("addinalwaysloaded")
            nodeNew.InnerText = PresentationSettings.AddInAlwaysLoaded
            nodeRoot.AppendChild(nodeNew)

            nodeNew = docXML.CreateElement("checkforupdates")
            nodeNew.InnerText = PresentationSettings.CheckForUpdates
            nodeRoot.AppendChild(nodeNew)

            nodeNew = docXML.CreateElement("usesecondarymonitor")
            nodeNew.InnerText = PresentationSettings.UseSecondaryMonitor
            nodeRoot.AppendChild(nodeNew)

            nodeNew = docXML.CreateElement("zerobased")
            nodeNew.InnerText = PresentationSettings.ZeroBased
            nodeRoot.AppendChild(nodeNew)

            nodeNew = docXML.CreateElement("autoadjustpartrange")
            nodeNew.InnerText = PresentationSettings.AutoAdjustPartRange
            nodeRoot.AppendChild(nodeNew)

            nodeNew = docXML.CreateElement("chartscale")
            nodeNew.InnerText = PresentationSettings.ChartScale
            nodeRoot.AppendChild(nodeNew)

            nodeNew = docXML.CreateElement("tpsavepath")
            nodeNew.InnerText = PresentationSettings.TPSavePath
            nodeRoot.AppendChild(nodeNew)

            nodeNew = docXML.CreateElement("advancedsettingsview")
            nodeNew.InnerText = PresentationSettings.AdvancedSettingsView
            nodeRoot.AppendChild(nodeNew)

            nodeNew = docXML.CreateElement("prresponse1")
            nodeNew.InnerText = PresentationSettings.PRResponse1
            nodeRoot.AppendChild(nodeNew)

            nodeNew = docXML.CreateElement("prresponse2")
            nodeNew.InnerText = PresentationSettings.PRResponse2
            nodeRoot.AppendChild(nodeNew)

            nodeNew = docXML.CreateElement("prresponse3")
            nodeNew.InnerText = PresentationSettings.PRResponse3
            nodeRoot.AppendChild(nodeNew)

            nodeNew = docXML.CreateElement("prresponse4")
            nodeNew.InnerText = PresentationSettings.PRResponse4
            nodeRoot.AppendChild(nodeNew)

            nodeNew = docXML.CreateElement("prresponse5")
            nodeNew.InnerText = PresentationSettings.PRResponse5
            nodeRoot.AppendChild(nodeNew)

            nodeNew = docXML.CreateElement("prresponse6")
            nodeNew.InnerText = PresentationSettings.PRResponse6
            nodeRoot.AppendChild(nodeNew)

            nodeNew = docXML.CreateElement("prresponse7")
            nodeNew.InnerText = PresentationSettings.PRResponse7
            nodeRoot.AppendChild(nodeNew)

            nodeNew = docXML.CreateElement("prresponse8")
            nodeNew.InnerText = PresentationSettings.PRResponse8
            nodeRoot.AppendChild(nodeNew)

            nodeNew = docXML.CreateElement("prresponse9")
            nodeNew.InnerText = PresentationSettings.PRResponse9
            nodeRoot.AppendChild(nodeNew)

            nodeNew = docXML.CreateElement("prresponse10")
            nodeNew.InnerText = PresentationSettings.PRResponse10
            nodeRoot.AppendChild(nodeNew)

            nodeNew = docXML.CreateElement("showflashwarning")
            nodeNew.InnerText = PresentationSettings.ShowFlashWarning
            nodeRoot.AppendChild(nodeNew)

            nodeNew = docXML.CreateElement("showinsertchartwarning")
            nodeNew.InnerText = PresentationSettings.ShowInsertChartWarning
            nodeRoot.AppendChild(nodeNew)

            nodeNew = docXML.CreateElement("alwaysopenpoll")
            nodeNew.InnerText = PresentationSettings.AlwaysOpenPoll
            nodeRoot.AppendChild(nodeNew)

            ' The location comes from the shared ControlModule.m_oSettings object. (0, 0) is not
            ' written at all, so on reload the absent element leaves CountdownLocation at whatever
            ' it already holds. A location of (120, 45) is written as "120,45".
            If ControlModule.m_oSettings.PresentationSettings.CountdownLocation <> New Point Then
                nodeNew = docXML.CreateElement("countdownlocation")
                nodeNew.InnerText = ControlModule.m_oSettings.PresentationSettings.CountdownLocation.X & "," & ControlModule.m_oSettings.PresentationSettings.CountdownLocation.Y
                nodeRoot.AppendChild(nodeNew)
            End If

            nodeNew = docXML.CreateElement("lmsmanagementsystem")
            ' These values come from the shared integration object, so they are the same whichever
            ' Settings instance saves them.
            nodeNew.InnerText = IntegrationSettings.ManagementSystem
            nodeRoot.AppendChild(nodeNew)

            nodeNew = docXML.CreateElement("lmsservername")
            nodeNew.InnerText = IntegrationSettings.ServerName
            nodeRoot.AppendChild(nodeNew)

            nodeNew = docXML.CreateElement("lmsinstitution")
            nodeNew.InnerText = IntegrationSettings.Institution
            nodeRoot.AppendChild(nodeNew)

            nodeNew = docXML.CreateElement("lmsusername")
            nodeNew.InnerText = IntegrationSettings.Username
            nodeRoot.AppendChild(nodeNew)

            nodeNew = docXML.CreateElement("lmssavelmsinfo")
            ' SaveLMSInfo is read through TPAppSettings directly, while the other integration
            ' elements go through the IntegrationSettings field.
            nodeNew.InnerText = TPAppSettings.IntegrationSettings.SaveLMSInfo
            nodeRoot.AppendChild(nodeNew)

            ' The presenter window (frmPresenter) keeps its keys and presenter ID in its own
            ' rdpresentercommands element (commands as text, ID as attribute): carried over.
            If File.Exists(APPDATA + "\settings.xml") Then
                ' The previous file has to be read here, before the writer below opens the same
                ' path and replaces its contents. Any failure while reading it is swallowed, and
                ' the element is simply not carried over. If the old file has no such element,
                ' nothing is added.
                Try
                    Dim docOld As New XmlDocument
                    docOld.XmlResolver = Nothing
                    docOld.Load(APPDATA + "\settings.xml")
                    Dim nodeOld = docOld.SelectSingleNode("settings/rdpresentercommands")
                    ' ImportNode with deep set to True copies the element's attributes and
                    ' children into the new document, so the attribute travels along with the
                    ' commands text.
                    If Not nodeOld Is Nothing Then nodeRoot.AppendChild(docXML.ImportNode(nodeOld, True))
                Catch ex As Exception
                End Try
            End If

            nodeNew = docXML.CreateElement("silentsave")
            nodeNew.InnerText = PresentationSettings.SilentSave
            nodeRoot.AppendChild(nodeNew)

            nodeNew = docXML.CreateElement("fibdisplaykeywords")
            nodeNew.InnerText = PresentationSettings.FIBDisplayKeywords
            nodeRoot.AppendChild(nodeNew)

            nodeNew = docXML.CreateElement("fibdisplayresults")
            nodeNew.InnerText = PresentationSettings.FIBDisplayResults
            nodeRoot.AppendChild(nodeNew)

            nodeNew = docXML.CreateElement("fibincludeother")
            nodeNew.InnerText = PresentationSettings.FIBIncludeOther
            nodeRoot.AppendChild(nodeNew)

            nodeNew = docXML.CreateElement("fibnumresults")
            nodeNew.InnerText = PresentationSettings.FIBNumResults
            nodeRoot.AppendChild(nodeNew)

            ' Creating the writer replaces any existing file. Nothing here catches errors, so a
            ' failure to open or write the file propagates to the caller. Formatting.None writes
            ' the document without indentation.
            Dim twXML = New XmlTextWriter(APPDATA + "\settings.xml", Nothing)
            twXML.Formatting = Formatting.None
            docXML.Save(twXML)
            twXML.WriteEndDocument()
            ' Close flushes the output and releases the file, so a later GetSettings can load it.
            twXML.Close()

            'nullify variables explicity for memory management 
            twXML = Nothing
            nodeRoot = Nothing
            nodeNew = Nothing
            docXML = Nothing
        End If
    End Sub

End Class
End Namespace
