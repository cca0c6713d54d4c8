' Keeps the presentation-level options of a PowerPoint add-in as properties that a property grid
' can show, using Category, Description and Editor attributes. Most setters validate or clamp the
' value, store it in a backing field and call UpdatePresSettingXML. Unless m_bLoadingSettings is
' set, that call saves the value to the user's settings.xml and as a tag on the active
' presentation. WritePresentationTags copies a fixed list of fields into a presentation's tags.
' LoadFromPresentationTags and RestorePresDefaults feed tag or XML text back through SetFromText,
' which finds the property by reflection so the same setter rules apply on load. A few setters
' also reach outside the settings, into the registry, a backup file watcher, a network host or a
' folder dialog.
Imports Microsoft.win32.Registry
Imports System.Drawing.Design
Imports System.Windows.Forms.Design
Imports System.ComponentModel
Namespace TurningPoint
Friend Class TPPresentationSettings
    Inherits GlobalizedObject
    Private Delegate Sub NotifyCheckForUpdates(ByVal Check As Boolean)
    ''' <summary>
    ''' Per-user folder that holds settings.xml: the ApplicationData path plus a fixed two-level
    ''' subfolder. UpdatePresSettingXML does nothing when the file is not already there, so this
    ''' class never creates it.
    ''' </summary>
    Dim APPDATA As String = System.Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) + "\AlvaTra\TurningPoint"
    Public Enum TPIncludeNonResp
        Include
        Exclude
        Auto
    End Enum
    ''' <summary>
    ''' Backs MultiRespDivisor. Its values are saved as numbers, Responses as "0" and Devices as
    ''' "1", so reordering the members changes what existing settings.xml files and presentation
    ''' tags load as.
    ''' </summary>
    Public Enum TPMultiRespDivisor
        Responses
        Devices
    End Enum
    ''' <summary>
    ''' Numbering starts at 1, so the saved "inputsource" tag for ResponseDevices is "1".
    ''' SetFromText turns any number back into this type without checking that it names a member.
    ''' </summary>
    Public Enum TPInputSource
        ResponseDevices = 1
        KeyboardKeys = 2
        SimulatedData = 3
    End Enum
    Public Enum TPGridPosition
        Top
        Bottom
        Left
        Right
        Center
        TopLeft
        TopRight
        BottomLeft
        BottomRight
    End Enum
    ''' <summary>
    ''' Saved by number in the "chartcolors" tag, for example CorrectIncorrect as "2", so the member
    ''' order is part of the stored format.
    ''' </summary>
    Public Enum TPChartColors
        ColorScheme
        UserDefined
        CorrectIncorrect
        Defaults
    End Enum
    Public Enum TPChartLabels
        Aliases
        Bullets
    End Enum
    ''' <summary>
    ''' Saved by number under the "stdchart" tag. Horizontal through Offset are 0 to 4 and Doughnut
    ''' is fixed at 17, so a loaded "17" selects Doughnut and that explicit value must stay as it
    ''' is.
    ''' </summary>
    Public Enum TPStdCharts
        Horizontal
        Vertical
        Pie
        DistributedPie
        Offset
        Doughnut = 17
    End Enum
    ''' <summary>
    ''' The values are explicit and not in declaration order. The "bullettype" tag stores the
    ''' number, for example DecPeriod as "3", and SetFromText maps it back through the
    ''' AnswerBulletType property.
    ''' </summary>
    Public Enum TPAnswerBulletType
        RaceStandings = 11

        DecPeriod = 3
        DecParenth = 2
        RomanUCasePeriod = 7
        RomanLCasePeriod = 6
        AlphaUCasePeriod = 1
        AlphaLCaseParenth = 9
        AlphaLCasePeriod = 0

    End Enum
    ''' <summary>
    ''' Saved by number in the "csvformat" tag, from None as "0" up to A2Z as "9". Appending a
    ''' member keeps old saved values valid; inserting one shifts them.
    ''' </summary>
    Public Enum CSVSaveFormat
        None
        Blackboard
        WebCT
        Sakai
        Custom
        D2L
        GradeSpeed
        Progressbook
        Moodle
        A2Z
    End Enum

    ''' <summary>
    ''' Copies the current field values, not the property getters, into CurPres's tags under the
    ''' names listed in kTagNames. Values reach Tags.Add as strings by implicit conversion: Booleans
    ''' become "True" or "False" and enums become their numbers, which is the text SetFromText reads
    ''' back. Settings outside the list, such as TPSavePath, the vPad options and CheckForUpdates,
    ''' are not copied. A tag added here must also go into kTagNames and map to a property in
    ''' SetFromText, or it is written but never loaded.
    ''' </summary>
    Public Sub WritePresentationTags(ByRef CurPres As Microsoft.Office.Interop.PowerPoint.Presentation)
        CurPres.Tags.Add("showbarvisible", _ShowbarVisible)
        CurPres.Tags.Add("expandshowbar", _ExpandShowbar)
        CurPres.Tags.Add("usesecondarymonitor", _UseSecondaryMonitor)
        CurPres.Tags.Add("savecsvwithsession", _SaveCSVWithSession)
        CurPres.Tags.Add("csvformat", _CSVFormat)
        ' Stored under "bullettype" while the property is AnswerBulletType, one of the short keys
        ' SetFromText renames before its reflection lookup.
        CurPres.Tags.Add("bullettype", _BulletType)
        CurPres.Tags.Add("answernowstyle", _ANStyle)
        CurPres.Tags.Add("answernowtext", _ANText)
        CurPres.Tags.Add("countdownstyle", _CDStyle)
        CurPres.Tags.Add("respcounterstyle", _RCStyle)
        CurPres.Tags.Add("respcounterformat", _RCFormat)
        CurPres.Tags.Add("resptablestyle", _RTStyle)
        CurPres.Tags.Add("countdownseconds", _CountdownSeconds)
        CurPres.Tags.Add("inputsource", _InputSource)
        CurPres.Tags.Add("numresponses", _NumResponses)
        CurPres.Tags.Add("allowduplicates", _AllowDuplicates.ToString)
        CurPres.Tags.Add("backupsessions", _BackupSessions)
        CurPres.Tags.Add("backupmaintenance", _BackupMaintenance)
        CurPres.Tags.Add("chartvalueformat", _ChartValueFormat)
        CurPres.Tags.Add("autoadvance", _AutoAdvance)
        CurPres.Tags.Add("reviewonly", _ReviewOnly)
        CurPres.Tags.Add("rotationinterval", _RotationInterval)
        CurPres.Tags.Add("autoupdatealiases", _AutoUpdateAliases)
        CurPres.Tags.Add("stdchart", _StandardChartType)
        CurPres.Tags.Add("raceendpoints", _RaceEndPoints)
        ' Written from the field, so a value below 1 is written as it is; the substitution of 5
        ' made by the RacersMaxDisplayed getter does not apply here.
        CurPres.Tags.Add("racersmaxdisplayed", _RacersMaxDisplayed)
        CurPres.Tags.Add("raceanimationspeed", _RaceAnimationSpeed)
        CurPres.Tags.Add("skipremainingraceslides", _SkipRemainingRaceSlides)
        CurPres.Tags.Add("participantsinleaderboard", _ParticipantsInLeaderboard)
        CurPres.Tags.Add("teamsinleaderboard", _TeamsInLeaderboard)
        CurPres.Tags.Add("maxresponders", _MaxResponders)
        CurPres.Tags.Add("bubblenamevisible", _BubbleNameVisible)
        CurPres.Tags.Add("bubblesizevisible", _BubbleSizeVisible)
        CurPres.Tags.Add("bubblevalueformat", _BubbleValueFormat)
        CurPres.Tags.Add("bubblegrouping", _BubbleGrouping)
        CurPres.Tags.Add("defaultnumteams", _DefaultNumTeams)
        ' ToArgb packs alpha, red, green and blue into one signed Int32, so opaque colours come
        ' out negative. Opaque white is written as "-1", and SetFromText rebuilds it with
        ' Color.FromArgb.
        CurPres.Tags.Add("customgridbackcolor", _CustomGridBackColor.ToArgb().ToString)
        CurPres.Tags.Add("customcellforecolor", _CustomCellForeColor.ToArgb().ToString)
        CurPres.Tags.Add("customcellbackcolor1", _CustomCellBackColor1.ToArgb.ToString)
        CurPres.Tags.Add("customcellbackcolor2", _CustomCellBackColor2.ToArgb.ToString)
        CurPres.Tags.Add("customcellbackcolor3", _CustomCellBackColor3.ToArgb.ToString)
        CurPres.Tags.Add("customcellbackcolor4", _CustomCellBackColor4.ToArgb.ToString)
        CurPres.Tags.Add("useschemecolors", _UseSchemeColors)
        CurPres.Tags.Add("displayname", _DisplayName)
        CurPres.Tags.Add("displaydevicenumber", _DisplayDeviceNumber)
        CurPres.Tags.Add("displaydeviceid", _DisplayDeviceID)
        CurPres.Tags.Add("gridopacity", _GridOpacity)
        CurPres.Tags.Add("gridrotationinterval", _GridRotationInterval)
        CurPres.Tags.Add("autosizegrid", _AutoSizeGrid)
        ' Size.ToString gives text like "{Width=320, Height=240}", which SetFromText parses with a
        ' regular expression rather than a numeric conversion.
        CurPres.Tags.Add("gridsize", _GridSize.ToString)
        ' The tag name follows the property GridPosition rather than the field, because
        ' SetFromText looks up properties by name.
        CurPres.Tags.Add("gridposition", _GridPostion)
        CurPres.Tags.Add("gridfontsize", _GridFontSize)
        CurPres.Tags.Add("pollingcycle", _PollingCycle)
        CurPres.Tags.Add("chartcolors", _ChartColors)
        CurPres.Tags.Add("chartlabels", _ChartLabels)
        CurPres.Tags.Add("resetcharts", _ResetCharts)
        CurPres.Tags.Add("includenonresponders", _IncludeNonResponders)
        CurPres.Tags.Add("multirespdivisor", _MultiRespDivisor)
        CurPres.Tags.Add("includeppt", _IncludePPT)
        CurPres.Tags.Add("allowuserfeedback", _AllowUserFeedback)
        CurPres.Tags.Add("correctpointvalue", _CorrectPointValue)
        CurPres.Tags.Add("incorrectpointvalue", _IncorrectPointValue)
        CurPres.Tags.Add("realtimebackup", _RealTimeBackup)
        ' The field can hold the text DISPLAYTEXT returns for None rather than a path, and that
        ' text is what goes into the tag when no folder is chosen.
        CurPres.Tags.Add("realtimebackuppath", _RealTimeBackupPath)
        CurPres.Tags.Add("zerobased", _ZeroBased)
        CurPres.Tags.Add("autoadjustpartrange", _AutoAdjustPartRange)
        CurPres.Tags.Add("chartscale", _ChartScale)
        CurPres.Tags.Add("advancedsettingsview", _AdvancedSettingsView)
        CurPres.Tags.Add("fibdisplayresults", _FIBDisplayResults)
        CurPres.Tags.Add("fibnumresults", _FIBNumResults)
        CurPres.Tags.Add("fibincludeother", _FIBIncludeOther)
        CurPres.Tags.Add("fibdisplaykeywords", _FIBDisplayKeywords)
        CurPres.Tags.Add("prresponse1", _PRResponse1)
        CurPres.Tags.Add("prresponse2", _PRResponse2)
        CurPres.Tags.Add("prresponse3", _PRResponse3)
        CurPres.Tags.Add("prresponse4", _PRResponse4)
        CurPres.Tags.Add("prresponse5", _PRResponse5)
        CurPres.Tags.Add("prresponse6", _PRResponse6)
        CurPres.Tags.Add("prresponse7", _PRResponse7)
        CurPres.Tags.Add("prresponse8", _PRResponse8)
        CurPres.Tags.Add("prresponse9", _PRResponse9)
        CurPres.Tags.Add("prresponse10", _PRResponse10)

        CurPres.Tags.Add("showflashwarning", _ShowFlashWarning)
        CurPres.Tags.Add("alwaysopenpoll", _AlwaysOpenPoll)

    End Sub

    ''' <summary>
    ''' Reads back the tags WritePresentationTags stored on CurPres. A tag that is missing or does not
    ''' convert keeps the current value. m_bLoadingSettings stops the setters writing the values
    ''' back to settings.xml and the tags while they are read.
    ''' </summary>
    Public Sub LoadFromPresentationTags(ByRef CurPres As Microsoft.Office.Interop.PowerPoint.Presentation)
        Dim bWasLoading As Boolean = m_bLoadingSettings
        ' Mutes only UpdatePresSettingXML. Setters still do their other work, so ZeroBased and
        ' AutoAdjustPartRange still write their tags directly, and RealTimeBackup can still open
        ' its folder dialog or start the file watcher.
        m_bLoadingSettings = True
        Try
            ' Tags are applied in kTagNames order, so realtimebackup is set before
            ' realtimebackuppath and its setter sees the path held before this load.
            For Each sKey As String In kTagNames
                ' A tag that is not on the presentation comes back as an empty string, which the
                ' next line treats as absent. As a result, no tag can set a String property to
                ' empty.
                Dim sValue As String = CurPres.Tags.Item(sKey)
                If sValue <> "" Then SetFromText(sKey, sValue)
            Next
        Finally
            ' Restored in Finally so that an exception from the Tags calls does not leave every
            ' later setter skipping its save.
            m_bLoadingSettings = bWasLoading
        End Try
    End Sub

    ''' <summary>
    ''' Puts back the settings the add-in was installed with: the shared settings.xml under
    ''' CommonAppData. Each value goes through its setter, so it is saved to the user's settings.xml
    ''' and the active presentation's tags.
    ''' </summary>
    Public Sub RestorePresDefaults()
        ' The installed defaults are read from the common application-data folder given by
        ' m_oSettings, not from APPDATA, which holds the user's own copy.
        Dim sFile As String = m_oSettings.GetPath(Settings.TurningPointPaths.CommonAppData) & "\settings.xml"
        ' Without the shared file nothing changes and no error is raised.
        If Not System.IO.File.Exists(sFile) Then Exit Sub
        Dim oDoc As New Xml.XmlDocument
        ' Clearing the resolver stops the loader fetching external DTDs or entities referenced by
        ' the file.
        oDoc.XmlResolver = Nothing
        oDoc.Load(sFile)
        For Each oNode As Xml.XmlNode In oDoc.DocumentElement.ChildNodes
            ' Applies only element children of the root whose name exactly matches a tag name. The
            ' match is case-sensitive, and other settings in the file, such as tpsavepath or
            ' checkforupdates, are left alone.
            If TypeOf oNode Is Xml.XmlElement AndAlso Array.IndexOf(kTagNames, oNode.Name) >= 0 Then
                ' m_bLoadingSettings is not raised here, so each applied value is written back to
                ' the user's settings.xml and to the active presentation's tags.
                SetFromText(oNode.Name, oNode.InnerText)
            End If
        Next
    End Sub

    ''' <summary>The tag names WritePresentationTags writes.</summary>
    Private Shared ReadOnly kTagNames() As String = {"showbarvisible", "expandshowbar", "usesecondarymonitor", "savecsvwithsession", _
        "csvformat", "bullettype", "answernowstyle", "answernowtext", "countdownstyle", "respcounterstyle", "respcounterformat", _
        "resptablestyle", "countdownseconds", "inputsource", "numresponses", "allowduplicates", "backupsessions", "backupmaintenance", _
        "chartvalueformat", "autoadvance", "reviewonly", "rotationinterval", "autoupdatealiases", "stdchart", "raceendpoints", _
        "racersmaxdisplayed", "raceanimationspeed", "skipremainingraceslides", "participantsinleaderboard", "teamsinleaderboard", _
        "maxresponders", "bubblenamevisible", "bubblesizevisible", "bubblevalueformat", "bubblegrouping", "defaultnumteams", _
        "customgridbackcolor", "customcellforecolor", "customcellbackcolor1", "customcellbackcolor2", "customcellbackcolor3", _
        "customcellbackcolor4", "useschemecolors", "displayname", "displaydevicenumber", "displaydeviceid", "gridopacity", _
        "gridrotationinterval", "autosizegrid", "gridsize", "gridposition", "gridfontsize", "pollingcycle", "chartcolors", _
        "chartlabels", "resetcharts", "includenonresponders", "multirespdivisor", "includeppt", "allowuserfeedback", _
        "correctpointvalue", "incorrectpointvalue", "realtimebackup", "realtimebackuppath", "zerobased", "autoadjustpartrange", _
        "chartscale", "advancedsettingsview", "fibdisplayresults", "fibnumresults", "fibincludeother", "fibdisplaykeywords", _
        "prresponse1", "prresponse2", "prresponse3", "prresponse4", "prresponse5", "prresponse6", "prresponse7", "prresponse8", _
        "prresponse9", "prresponse10", "showflashwarning", "alwaysopenpoll"}

    ''' <summary>
    ''' Sets the property stored under the tag Key from its text. Tags are the lower-case property
    ''' names except for the short keys mapped here. Colours are ARGB numbers, GridSize is
    ''' Size.ToString text, enums are their numbers.
    ''' </summary>
    Private Sub SetFromText(ByVal Key As String, ByVal Value As String)
        Dim sName As String
        ' A key without a case here must equal a property name, ignoring case; for example
        ' "gridposition" finds GridPosition. The listed keys are the ones whose stored name
        ' differs from their property.
        Select Case Key
            Case "bullettype" : sName = "AnswerBulletType"
            Case "answernowstyle" : sName = "ANStyle"
            Case "answernowtext" : sName = "ANText"
            Case "countdownstyle" : sName = "CDStyle"
            Case "respcounterstyle" : sName = "RCStyle"
            Case "respcounterformat" : sName = "RCFormat"
            Case "resptablestyle" : sName = "RTStyle"
            Case "stdchart" : sName = "StandardChartType"
            Case Else : sName = Key
        End Select
        ' IgnoreCase lets lower-case tag names match the mixed-case property names. Only public
        ' instance properties are searched.
        Dim oProp As Reflection.PropertyInfo = Me.GetType.GetProperty(sName, Reflection.BindingFlags.Public Or Reflection.BindingFlags.Instance Or Reflection.BindingFlags.IgnoreCase)
        ' An unknown key or a read-only property is skipped silently.
        If oProp Is Nothing OrElse Not oProp.CanWrite Then Exit Sub
        Try
            Dim t As Type = oProp.PropertyType
            If t Is GetType(Boolean) Then
                ' CBool accepts the "True" or "False" text written for Boolean settings. Other
                ' non-numeric text throws and is caught below.
                oProp.SetValue(Me, CBool(Value), Nothing)
            ElseIf t Is GetType(String) Then
                oProp.SetValue(Me, Value, Nothing)
            ElseIf t Is GetType(Color) Then
                ' CInt("-1") gives -1, and Color.FromArgb(-1) is opaque white, which reverses the
                ' ToArgb text written for the colour tags.
                oProp.SetValue(Me, Color.FromArgb(CInt(Value)), Nothing)
            ElseIf t Is GetType(Size) Then
                ' For "{Width=320, Height=240}" the groups give 320 and 240. Text without both
                ' parts leaves the property unchanged, and the GridSize setter then raises any
                ' value under 150 by 76.
                Dim m As System.Text.RegularExpressions.Match = System.Text.RegularExpressions.Regex.Match(Value, "Width=(-?\d+).*Height=(-?\d+)")
                If m.Success Then oProp.SetValue(Me, New Size(CInt(m.Groups(1).Value), CInt(m.Groups(2).Value)), Nothing)
            ElseIf t.IsEnum Then
                ' Val reads the leading number and yields 0 for non-numeric text. So "17" becomes
                ' Doughnut for the chart type and "abc" becomes 0. Enum.ToObject also accepts
                ' numbers that no member names.
                oProp.SetValue(Me, [Enum].ToObject(t, CInt(Val(Value))), Nothing)
            Else
                ' The remaining types, Integer and Byte here, go through Val as a Double and then
                ' Convert.ChangeType, which rounds to even: "2.5" becomes 2 and "3.5" becomes 4. A
                ' value outside the target's range, such as "300" for the Byte RaceAnimationSpeed,
                ' throws OverflowException.
                oProp.SetValue(Me, Convert.ChangeType(Val(Value), t), Nothing)
            End If
        Catch ex As Exception
        End Try
    End Sub

#Region "internal variables"
    ''' <summary>
    ''' Backing fields. Setters write them after validation, and WritePresentationTags reads them
    ''' directly, bypassing any defaults the getters apply.
    ''' </summary>
    Private _ShowbarVisible As Boolean
    Private _ExpandShowbar As Boolean
    Private _UseSecondaryMonitor As Boolean
    Private _SaveCSVWithSession As Boolean
    Private _CSVFormat As CSVSaveFormat
    ''' <summary>
    ''' Not persisted: its setter neither saves nor tags the value.
    ''' </summary>
    Private _CSVCustomScheme As String
    Private _EnablePresentervPad As Boolean
    Private _DefaultPort As Integer
    Private _PresentervPadPassword As String
    Private _RequirePassword As Boolean
    Private _BulletType As TPAnswerBulletType
    Private _ANStyle As ResponseReminders.AnswerNowStyle
    Private _ANText As String
    Private _CDStyle As ResponseReminders.CountdownStyle
    Private _RCStyle As ResponseReminders.RespCounterStyle
    Private _RCFormat As ResponseReminders.RespCounterFormat
    Private _RTStyle As ResponseTable.ReponseTableStyle
    Private _CountdownSeconds As Integer
    Private _InputSource As TPInputSource
    Private _Countdown As Boolean
    Private _GridStyle As ResponseTable.GridStyle
    Private _NumResponses As Integer
    Private _AllowDuplicates As Boolean
    Private _BackupSessions As Boolean
    Private _BackupMaintenance As Integer
    Private _ChartValueFormat As String
    Private _AutoAdvance As Boolean
    Private _ReviewOnly As Boolean
    Private _RotationInterval As Integer
    Private _AutoUpdateAliases As Boolean
    Private _StandardChartType As TPStdCharts
    Private _ParticipantsInLeaderboard As Integer
    Private _TeamsInLeaderboard As Integer
    Private _MaxResponders As Integer
    Private _BubbleNameVisible As Boolean
    Private _BubbleSizeVisible As Boolean
    Private _BubbleValueFormat As String
    Private _BubbleGrouping As Integer
    Private _DefaultNumTeams As Integer
    Private _CustomGridBackColor As Color
    Private _CustomCellForeColor As Color
    Private _CustomCellBackColor1 As Color
    Private _CustomCellBackColor2 As Color
    Private _CustomCellBackColor3 As Color
    Private _CustomCellBackColor4 As Color
    Private _UseSchemeColors As Boolean
    Private _DisplayName As Boolean
    Private _DisplayDeviceNumber As Boolean
    Private _DisplayDeviceID As Boolean
    Private _GridOpacity As Integer
    Private _GridRotationInterval As Integer
    Private _AutoSizeGrid As Boolean
    Private _GridSize As Size
    Private _GridPostion As TPGridPosition
    ''' <summary>
    ''' Starts at 14 until loaded; every other field here starts at its type's default, such as 0,
    ''' False or Nothing.
    ''' </summary>
    Private _GridFontSize As Integer = 14
    Private _PollingCycle As Integer
    Private _ChartColors As TPChartColors
    Private _ChartLabels As TPChartLabels
    Private _ResetCharts As Boolean
    Private _IncludeNonResponders As Boolean
    Private _MultiRespDivisor As TPMultiRespDivisor
    Private _IncludePPT As Boolean
    Private _AllowUserFeedback As Boolean
    Private _CorrectPointValue As String
    Private _IncorrectPointValue As String
    Private _RealTimeBackup As Boolean
    Private _RealTimeBackupPath As String
    Private _AddInAlwaysLoaded As Boolean
    Private _CheckForUpdates As Boolean
    Private _ZeroBased As Boolean
    Private _AutoAdjustPartRange As Boolean
    Private _ChartScale As Boolean
    Private _TPSavePath As String
    Private _AdvancedSettingsView As Boolean
    Private _LuidiaEnabled As Boolean
    ''' <summary>
    ''' Kept in memory only, because its setter saves nothing.
    ''' </summary>
    Private _CountdownLocation As Point
    Private _FIBDisplayResults As Boolean
    Private _FIBNumResults As Integer
    Private _FIBIncludeOther As Boolean
    Private _FIBDisplayKeywords As Boolean
    Private _PRResponse1 As Integer
    Private _PRResponse2 As Integer
    Private _PRResponse3 As Integer
    Private _PRResponse4 As Integer
    Private _PRResponse5 As Integer
    Private _PRResponse6 As Integer
    Private _PRResponse7 As Integer
    Private _PRResponse8 As Integer
    Private _PRResponse9 As Integer
    Private _PRResponse10 As Integer

    Private _RaceEndPoints As String
    Private _RacersMaxDisplayed As Integer
    ''' <summary>
    ''' Integer field behind the Byte property RaceAnimationSpeed, so values are widened when stored
    ''' and narrowed when read.
    ''' </summary>
    Private _RaceAnimationSpeed As Integer
    Private _SkipRemainingRaceSlides As Boolean
    Private _ShowFlashWarning As Boolean
    Private _ShowInsertChartWarning As Boolean
    Private _SilentSave As Boolean
    Private _AlwaysOpenPoll As Boolean

#End Region

    ''' <summary>
    ''' Saves one setting as text. Name is both the element under the settings root of the user's
    ''' settings.xml and the tag name on the active presentation. Callers pass Booleans, numbers and
    ''' enums, which VB converts on the call to text such as "True" or "3".
    ''' </summary>
    Public Sub UpdatePresSettingXML(ByVal Name As String, ByVal value As String)
        ' When the user's file does not exist, neither the file nor the tag is written.
        If System.IO.File.Exists(APPDATA & "\settings.xml") Then
            ' Returns before touching the file or the tag, so loads from presentation tags write
            ' nothing at all.
            If m_bLoadingSettings = True Then Exit Sub

            Dim omyNode As System.Xml.XmlElement
            Dim oPPDoc As New Xml.XmlDocument
            Dim osettings As System.Xml.XmlElement
            Dim sXMLFile As String = APPDATA & "\settings.xml"
            oPPDoc.XmlResolver = Nothing
            oPPDoc.Load(sXMLFile)
            ' The root element must be named settings. Name is used as a relative XPath, so it
            ' must be a plain element name, like the lower-case keys the setters pass.
            osettings = oPPDoc.SelectSingleNode("settings")
            omyNode = DirectCast(osettings.SelectSingleNode(Name), System.Xml.XmlElement)
            If omyNode Is Nothing Then
                ' A setting missing from the file is appended on its first save, so a new property
                ' needs no change to existing files.
                omyNode = oPPDoc.CreateElement(Name)
                omyNode.InnerText = value
                osettings.AppendChild(omyNode)
            Else
                omyNode.InnerText = value
            End If
            ' The whole document is rewritten on every property change.
            oPPDoc.Save(sXMLFile)
            ' With no presentation open, ActivePresentation throws. That exception is ignored
            ' after the file has already been saved.
            Try
                If Not PPApp.ActivePresentation Is Nothing Then
                    PPApp.ActivePresentation.Tags.Add(Name, value)
                    ' Marking the presentation unsaved makes PowerPoint treat the tag change as an
                    ' edit, so the changed setting is offered for saving with the file.
                    PPApp.ActivePresentation.Saved = Microsoft.Office.Core.MsoTriState.msoFalse
                End If
            Catch ex As Exception
            End Try
            osettings = Nothing
            omyNode = Nothing
            oPPDoc = Nothing
        End If

    End Sub

    <Description("PRResponseDes")> _
    <Category("PRsettings")> _
    Public Property PRResponse1() As Integer
        Get
            Return _PRResponse1
        End Get
        Set(ByVal value As Integer)
            ' Values from -100000 to 100000 inclusive are kept and saved. Anything outside is
            ' ignored and the previous value stays. The other nine PRResponse properties use the
            ' same range and save under their own numbered key.
            If value >= -100000 And value <= 100000 Then
                _PRResponse1 = value
                UpdatePresSettingXML("prresponse1", value)
            End If
        End Set
    End Property

    <Description("PRResponseDes")> _
    <Category("PRsettings")> _
    Public Property PRResponse2() As Integer
        Get
            Return _PRResponse2
        End Get
        Set(ByVal value As Integer)
            If value >= -100000 And value <= 100000 Then
                _PRResponse2 = value
                UpdatePresSettingXML("prresponse2", value)
            End If
        End Set
    End Property

    <Description("PRResponseDes")> _
    <Category("PRsettings")> _
    Public Property PRResponse3() As Integer
        Get
            Return _PRResponse3
        End Get
        Set(ByVal value As Integer)
            If value >= -100000 And value <= 100000 Then
                _PRResponse3 = value
                UpdatePresSettingXML("prresponse3", value)
            End If
        End Set
    End Property

    <Description("PRResponseDes")> _
    <Category("PRsettings")> _
    Public Property PRResponse4() As Integer
        Get
            Return _PRResponse4
        End Get
        Set(ByVal value As Integer)
            If value >= -100000 And value <= 100000 Then
                _PRResponse4 = value
                UpdatePresSettingXML("prresponse4", value)
            End If
        End Set
    End Property

    <Description("PRResponseDes")> _
    <Category("PRsettings")> _
    Public Property PRResponse5() As Integer
        Get
            Return _PRResponse5
        End Get
        Set(ByVal value As Integer)
            If value >= -100000 And value <= 100000 Then
                _PRResponse5 = value
                UpdatePresSettingXML("prresponse5", value)
            End If
        End Set
    End Property
    <Description("PRResponseDes")> _
    <Category("PRsettings")> _
    Public Property PRResponse6() As Integer
        Get
            Return _PRResponse6
        End Get
        Set(ByVal value As Integer)
            If value >= -100000 And value <= 100000 Then
                _PRResponse6 = value
                UpdatePresSettingXML("prresponse6", value)
            End If
        End Set
    End Property

    <Description("PRResponseDes")> _
    <Category("PRsettings")> _
    Public Property PRResponse7() As Integer
        Get
            Return _PRResponse7
        End Get
        Set(ByVal value As Integer)
            If value >= -100000 And value <= 100000 Then
                _PRResponse7 = value
                UpdatePresSettingXML("prresponse7", value)
            End If
        End Set
    End Property

    <Description("PRResponseDes")> _
    <Category("PRsettings")> _
    Public Property PRResponse8() As Integer
        Get
            Return _PRResponse8
        End Get
        Set(ByVal value As Integer)
            If value >= -100000 And value <= 100000 Then
                _PRResponse8 = value
                UpdatePresSettingXML("prresponse8", value)
            End If
        End Set
    End Property
    <Description("PRResponseDes")> _
    <Category("PRsettings")> _
    Public Property PRResponse9() As Integer
        Get
            Return _PRResponse9
        End Get
        Set(ByVal value As Integer)
            If value >= -100000 And value <= 100000 Then
                _PRResponse9 = value
                UpdatePresSettingXML("prresponse9", value)
            End If
        End Set
    End Property

    <Description("PRResponseDes")> _
    <Category("PRsettings")> _
    Public Property PRResponse10() As Integer
        Get
            Return _PRResponse10
        End Get
        Set(ByVal value As Integer)
            If value >= -100000 And value <= 100000 Then
                _PRResponse10 = value
                UpdatePresSettingXML("prresponse10", value)
            End If
        End Set
    End Property

    <Description("TPSavePathDes")> _
    <Editor(GetType(FolderNameEditor), GetType(UITypeEditor))> _
    Public Property TPSavePath() As String
        Get
            ' Reading an empty path fills in My Documents and keeps it, so the getter never
            ' returns an empty string.
            If _TPSavePath = "" Then
                _TPSavePath = System.Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments)
            End If
            Return _TPSavePath
        End Get
        Set(ByVal value As String)
            _TPSavePath = value
            ' A folder that does not exist, for example one on a removed drive, is replaced by My
            ' Documents before saving.
            If _TPSavePath = "" OrElse Not System.IO.Directory.Exists(_TPSavePath) Then
                _TPSavePath = System.Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments)
            End If
            ' "tpsavepath" is saved and tagged here but is not in kTagNames, so presentations
            ' never load it back.
            UpdatePresSettingXML("tpsavepath", _TPSavePath)
        End Set
    End Property
    <Category("chartsettings")> _
    <Description("ChartScaleDes")> _
    Public Property ChartScale() As Boolean
        Get
            Return _ChartScale
        End Get
        Set(ByVal value As Boolean)
            _ChartScale = value
            UpdatePresSettingXML("chartscale", value)
        End Set
    End Property
    <Description("FIBDisplayResultsDes")> _
    <Category("fibsettings")> _
    Public Property FIBDisplayResults() As Boolean
        Get
            Return _FIBDisplayResults
        End Get
        Set(ByVal value As Boolean)
            _FIBDisplayResults = value
            UpdatePresSettingXML("fibdisplayresults", value)
        End Set
    End Property
    <Description("FIBNumResultsDes")> _
    <Category("fibsettings")> _
    Public Property FIBNumResults() As Integer
        Get
            Return _FIBNumResults
        End Get
        Set(ByVal value As Integer)
            ' Only 1 through 10 are kept. A 0 or an 11 is ignored rather than clamped, unlike most
            ' numeric settings here.
            If value > 0 And value < 11 Then
                _FIBNumResults = value
                UpdatePresSettingXML("fibnumresults", value)
            End If
        End Set
    End Property

    <Category("fibsettings")> _
    <Description("FIBIncludeOtherDes")> _
    Public Property FIBIncludeOther() As Boolean
        Get
            Return _FIBIncludeOther
        End Get
        Set(ByVal value As Boolean)
            _FIBIncludeOther = value
            UpdatePresSettingXML("fibincludeother", value)
        End Set
    End Property
    <Description("FIBDisplayKeywordsDes")> _
    <Category("fibsettings")> _
    Public Property FIBDisplayKeywords() As Boolean
        Get
            Return _FIBDisplayKeywords
        End Get
        Set(ByVal value As Boolean)
            _FIBDisplayKeywords = value
            UpdatePresSettingXML("fibdisplaykeywords", value)
        End Set
    End Property
    <Category("advancedsettingsview")> _
    <Description("advancedsettingsviewDes")> _
    Public Property AdvancedSettingsView() As Boolean
        Get
            Return _AdvancedSettingsView
        End Get
        Set(ByVal value As Boolean)
            _AdvancedSettingsView = value
            UpdatePresSettingXML("advancedsettingsview", value)
        End Set
    End Property

    <Description("ZeroBasedDes")> _
    Public Property ZeroBased() As Boolean
        Get
            Return _ZeroBased
        End Get
        Set(ByVal value As Boolean)
            _ZeroBased = value
            UpdatePresSettingXML("zerobased", value)
            ' Also writes the tag directly, which still happens when UpdatePresSettingXML returns
            ' early because settings are loading or settings.xml is missing. With no open
            ' presentation the call throws, and that is ignored.
            Try
                PPApp.ActivePresentation.Tags.Add("zerobased", value.ToString)
            Catch ex As Exception

            End Try
        End Set
    End Property
    <Description("AutoAdjustPartRangeDes")> _
    Public Property AutoAdjustPartRange() As Boolean
        Get
            Return _AutoAdjustPartRange
        End Get
        Set(ByVal value As Boolean)
            _AutoAdjustPartRange = value
            UpdatePresSettingXML("autoadjustpartrange", value)
            ' Writes the tag directly, as ZeroBased does and for the same reason.
            Try
                PPApp.ActivePresentation.Tags.Add("autoadjustpartrange", value.ToString)
            Catch ex As Exception

            End Try

        End Set
    End Property
    Public Property LuidiaEnabled() As Boolean
        Get
            Return _LuidiaEnabled
        End Get
        Set(ByVal value As Boolean)
            _LuidiaEnabled = value
            ' Saved to settings.xml and tagged, but not in kTagNames, so it is neither copied by
            ' WritePresentationTags nor read from presentations.
            UpdatePresSettingXML("luidiaenabled", value)
        End Set
    End Property
    Public Property CountdownLocation() As Point
        Get
            Return _CountdownLocation
        End Get
        Set(ByVal value As Point)
            ' Memory only: nothing is saved, so the location lasts only for the life of this
            ' object.
            _CountdownLocation = value
        End Set
    End Property

    <Description("CheckForUpdatesDes")> _
    Public Property CheckForUpdates() As Boolean
        Get
            Return _CheckForUpdates
        End Get
        Set(ByVal value As Boolean)
            _CheckForUpdates = value
            ' Saved, but not in kTagNames, so it follows the user's settings.xml rather than the
            ' presentation.
            UpdatePresSettingXML("checkforupdates", value)
        End Set
    End Property
    <Description("AddInAlwaysLoadedDes")> _
    Public Property AddInAlwaysLoaded() As Boolean
        Get
            Return _AddInAlwaysLoaded
        End Get
        Set(ByVal value As Boolean)
            _AddInAlwaysLoaded = value
            UpdatePresSettingXML("addinalwaysloaded", value)
            If _AddInAlwaysLoaded Then
                ' CurrentUser comes from the Registry import at the top. Turning the option on
                ' creates or opens the per-user PowerPoint add-in key and writes its descriptive
                ' values.
                Dim RegKey As Microsoft.Win32.RegistryKey = CurrentUser.CreateSubKey("Software\Microsoft\Office\PowerPoint\Addins\_TurningPoint.Connect")
                RegKey.SetValue("Description", "TurningPoint 2008")
                RegKey.SetValue("FriendlyName", "TurningPoint")
                ' LoadBehavior must be a DWORD; 3 is the Office value for an add-in that is
                ' connected and loaded at startup.
                RegKey.SetValue("LoadBehavior", 3, Microsoft.Win32.RegistryValueKind.DWord)
                RegKey.Close()
                RegKey = Nothing
            Else
                Try
                    ' Turning the option off removes the key. A missing key or denied access
                    ' throws, and that is ignored.
                    CurrentUser.DeleteSubKey("Software\Microsoft\Office\PowerPoint\Addins\_TurningPoint.Connect")
                Catch ex As Exception
                End Try
            End If
        End Set

    End Property
    <Description("RealTimeBackupDes")> _
    <Category("backupsettings")> _
    Public Property RealTimeBackup() As Boolean
        Get
            Return _RealTimeBackup
        End Get
        Set(ByVal value As Boolean)
            ' The requested value is saved before the checks below, which can set it back to False
            ' and save again.
            _RealTimeBackup = value
            UpdatePresSettingXML("realtimebackup", value)
            ' Without m_oSettings only the stored value changes; no dialog opens and no watcher is
            ' started or stopped.
            If Not m_oSettings Is Nothing Then
                If _RealTimeBackup Then
                    ' The None display text marks "no folder chosen". Enabling without a folder
                    ' asks for one, and cancelling the dialog turns the option back off.
                    If _RealTimeBackupPath = DISPLAYTEXT("None") Then

                        Dim oFBD As New FolderBrowserDialog
                        oFBD.RootFolder = Environment.SpecialFolder.DesktopDirectory
                        ' A chosen folder becomes the backup path. The realtimebackuppath setting
                        ' is updated directly rather than through RealTimeBackupPath, so that
                        ' setter's watcher start does not run here.
                        If oFBD.ShowDialog = Windows.Forms.DialogResult.OK Then
                            _RealTimeBackupPath = oFBD.SelectedPath
                            UpdatePresSettingXML("realtimebackuppath", _RealTimeBackupPath)
                        Else
                            _RealTimeBackupPath = DISPLAYTEXT("None")
                            _RealTimeBackup = False
                            UpdatePresSettingXML("realtimebackup", False)
                        End If
                    End If
                    ' Failures starting the watcher turn the option back off.
                    Dim bStarted As Boolean = False
                    Try
                        bStarted = StartFileWatcher()
                    Catch ex As Exception
                    End Try
                    If Not bStarted Then
                        _RealTimeBackup = False
                        UpdatePresSettingXML("realtimebackup", False)
                    End If
                ElseIf Not m_oSessionWatcher Is Nothing Then
                    ' Turning the option off only stops the existing watcher raising events; the
                    ' watcher object is kept.
                    m_oSessionWatcher.EnableRaisingEvents = False
                End If
            End If
        End Set
    End Property

    <Category("backupsettings")> _
    <Description("RealTimeBackupPathDes")> _
    <Editor(GetType(FolderNameEditor), GetType(UITypeEditor))> _
    Public Property RealTimeBackupPath() As String
        Get
            ' An empty path reads as the None display text, so callers and the property grid never
            ' see an empty string.
            If _RealTimeBackupPath = "" Then
                _RealTimeBackupPath = DISPLAYTEXT("None")
            End If
            Return _RealTimeBackupPath
        End Get
        Set(ByVal value As String)
            _RealTimeBackupPath = value
            ' The None display text is saved as an empty string, so settings.xml holds "" when no
            ' folder is set while the field holds the display text.
            If value = DISPLAYTEXT("None") Then
                UpdatePresSettingXML("realtimebackuppath", "")
            Else
                UpdatePresSettingXML("realtimebackuppath", value)
            End If
            ' An empty value is turned into the None text after saving, matching what the getter
            ' would show.
            If _RealTimeBackupPath = "" Then
                _RealTimeBackupPath = DISPLAYTEXT("None")
            End If
            ' Calls StartFileWatcher for any existing folder, whether RealTimeBackup is on or off.
            If Not m_oSettings Is Nothing And IO.Directory.Exists(_RealTimeBackupPath) Then
                Try
                    StartFileWatcher()
                Catch
                End Try
            End If
        End Set
    End Property
    <Description("CorrectPointValueDes")> _
    Public Property CorrectPointValue() As String
        Get
            Return _CorrectPointValue
        End Get
        Set(ByVal value As String)
            ' The text is read with CDbl, so it must be numeric; non-numeric text throws before
            ' anything is stored. Values from -10000 to 10000 are kept as typed, for example
            ' "2.5". Anything outside, such as "20000", becomes "1".
            If CDbl(value) >= -10000.0 And CDbl(value) <= 10000.0 Then
                _CorrectPointValue = value
            Else
                'otherwise default to 1
                value = 1
                _CorrectPointValue = value
            End If
            ' Saves the stored text, not the rejected input.
            UpdatePresSettingXML("correctpointvalue", _CorrectPointValue)
        End Set
    End Property
    <Description("IncorrectPointValueDes")> _
    Public Property IncorrectPointValue() As String
        Get
            Return _IncorrectPointValue
        End Get
        Set(ByVal value As String)
            ' Uses the same range as CorrectPointValue, but an out-of-range value such as "-20000"
            ' becomes "0".
            If CDbl(value) >= -10000.0 And CDbl(value) <= 10000.0 Then
                _IncorrectPointValue = value
            Else
                'otherwise default to 0
                value = 0
                _IncorrectPointValue = value
            End If
            UpdatePresSettingXML("incorrectpointvalue", _IncorrectPointValue)
        End Set
    End Property
    <Description("AllowUserFeedbackDes")> _
    Public Property AllowUserFeedback() As Boolean
        Get
            Return _AllowUserFeedback
        End Get
        Set(ByVal value As Boolean)
            _AllowUserFeedback = value
            UpdatePresSettingXML("allowuserfeedback", value)
        End Set
    End Property
    <Description("IncludePPTDes")> _
    Public Property IncludePPT() As Boolean
        Get
            Return _IncludePPT
        End Get
        Set(ByVal value As Boolean)
            _IncludePPT = value
            UpdatePresSettingXML("includeppt", value)
        End Set
    End Property
    <Description("MultiRespDivisorDes")> _
    Public Property MultiRespDivisor() As TPMultiRespDivisor
        Get
            Return _MultiRespDivisor
        End Get
        Set(ByVal value As TPMultiRespDivisor)
            _MultiRespDivisor = value
            UpdatePresSettingXML("multirespdivisor", value)
        End Set
    End Property
    <Description("IncludeNonRespondersDes")> _
    <Category("leaderboardsettings")> _
    Public Property IncludeNonResponders() As Boolean
        Get
            Return _IncludeNonResponders
        End Get
        Set(ByVal value As Boolean)
            _IncludeNonResponders = value
            UpdatePresSettingXML("includenonresponders", value)
        End Set
    End Property
    <Category("chartsettings")> _
    <Description("ResetChartsDes")> _
    Public Property ResetCharts() As Boolean
        Get
            Return _ResetCharts
        End Get
        Set(ByVal value As Boolean)
            _ResetCharts = value
            UpdatePresSettingXML("resetcharts", value)
        End Set
    End Property
    <Description("PollingCycleDes")> _
    <Category("m2msettings")> _
    Public Property PollingCycle() As Integer
        Get
            Return _PollingCycle
        End Get
        Set(ByVal value As Integer)
            ' Clamped to 1 through 60, so 0 is saved as 1 and 90 as 60.
            If value < 1 Then
                value = 1
            End If
            If value > 60 Then
                value = 60
            End If
            _PollingCycle = value
            UpdatePresSettingXML("pollingcycle", value)
        End Set
    End Property
    <Description("GridPositionDes")> _
    <Category("gridsettings")> _
    Public Property GridPosition() As TPGridPosition
        Get
            Return _GridPostion
        End Get
        Set(ByVal value As TPGridPosition)
            _GridPostion = value
            UpdatePresSettingXML("gridposition", value)
        End Set
    End Property
    <Description("AutoSizeGridDes")> _
    <Category("gridsettings")> _
    Public Property AutoSizeGrid() As Boolean
        Get
            Return _AutoSizeGrid
        End Get
        Set(ByVal value As Boolean)
            _AutoSizeGrid = value
            UpdatePresSettingXML("autosizegrid", value)
        End Set
    End Property
    <Description("GridSizeDes")> _
    <Category("gridsettings")> _
    Public Property GridSize() As Size
        Get
            Return _GridSize
        End Get
        Set(ByVal value As Size)
            ' Width is raised to at least 150 and height to at least 76, with no upper limit; for
            ' example 100 by 200 becomes 150 by 200. Size is a structure, so this changes only the
            ' local copy.
            If value.Width < 150 Then value.Width = 150
            If value.Height < 76 Then value.Height = 76
            _GridSize = value
            ' Saved as Size.ToString text so that SetFromText can parse it back.
            UpdatePresSettingXML("gridsize", value.ToString)
        End Set
    End Property
    <Description("GridFontSizeDes")> _
    <Category("gridsettings")> _
    Public Property GridFontSize() As Integer
        Get
            Return _GridFontSize
        End Get
        Set(ByVal value As Integer)
            ' Clamped to 8 through 48, so 6 is saved as 8 and 60 as 48.
            If value < 8 Then value = 8
            If value > 48 Then value = 48
            _GridFontSize = value
            UpdatePresSettingXML("gridfontsize", value)
        End Set
    End Property
    <Category("gridsettings")> _
    <Description("GridRotationIntervalDes")> _
    Public Property GridRotationInterval() As Integer
        Get
            Return _GridRotationInterval
        End Get
        Set(ByVal value As Integer)
            ' Clamped to 1 through 10.
            If value < 1 Then value = 1
            If value > 10 Then value = 10
            _GridRotationInterval = value
            UpdatePresSettingXML("gridrotationinterval", value)
        End Set
    End Property
    <Category("gridsettings")> _
    <Description("GridOpacityDes")> _
    Public Property GridOpacity() As Integer
        Get
            Return _GridOpacity
        End Get
        Set(ByVal value As Integer)
            ' Clamped to 1 through 100, so 0 is raised to 1 and can never be stored.
            If value < 1 Then value = 1
            If value > 100 Then value = 100
            _GridOpacity = value
            UpdatePresSettingXML("gridopacity", value)
        End Set
    End Property
    <Category("gridsettings")> _
    <Description("DisplayNameDes")> _
    Public Property DisplayName() As Boolean
        Get
            Return _DisplayName
        End Get
        Set(ByVal value As Boolean)
            _DisplayName = value
            UpdatePresSettingXML("displayname", value)

        End Set
    End Property
    <Description("DisplayDeviceNumberDes")> _
    <Category("gridsettings")> _
    Public Property DisplayDeviceNumber() As Boolean
        Get
            Return _DisplayDeviceNumber
        End Get
        Set(ByVal value As Boolean)
            _DisplayDeviceNumber = value
            UpdatePresSettingXML("displaydevicenumber", value)

        End Set
    End Property
    <Description("DisplayDeviceIDDes")> _
    <Category("gridsettings")> _
    Public Property DisplayDeviceID() As Boolean
        Get
            Return _DisplayDeviceID
        End Get
        Set(ByVal value As Boolean)
            _DisplayDeviceID = value
            UpdatePresSettingXML("displaydeviceid", value)

        End Set
    End Property
    <Category("gridsettings")> _
    <Description("UseSchemeColorsDes")> _
    Public Property UseSchemeColors() As Boolean
        Get
            Return _UseSchemeColors
        End Get
        Set(ByVal value As Boolean)
            _UseSchemeColors = value
            UpdatePresSettingXML("useschemecolors", value)
        End Set
    End Property
    <Description("CustomGridBackColorDes")> _
    <Category("gridsettings")> _
    Public Property CustomGridBackColor() As Color
        Get
            Return _CustomGridBackColor
        End Get
        Set(ByVal value As Color)
            _CustomGridBackColor = value
            ' Saved as ToArgb text, the same format WritePresentationTags writes and SetFromText
            ' reads. The other custom colour properties do the same.
            UpdatePresSettingXML("customgridbackcolor", value.ToArgb.ToString)

        End Set
    End Property
    <Category("gridsettings")> _
    <Description("CustomCellForeColorDes")> _
    Public Property CustomCellForeColor() As Color
        Get
            Return _CustomCellForeColor
        End Get
        Set(ByVal value As Color)
            _CustomCellForeColor = value
            UpdatePresSettingXML("customcellforecolor", value.ToArgb.ToString)

        End Set
    End Property
    <Description("CustomCellBackColor1Des")> _
    <Category("gridsettings")> _
    Public Property CustomCellBackColor1() As Color
        Get
            Return _CustomCellBackColor1
        End Get
        Set(ByVal value As Color)
            _CustomCellBackColor1 = value
            UpdatePresSettingXML("customcellbackcolor1", value.ToArgb.ToString)

        End Set
    End Property
    <Description("CustomCellBackColor2Des")> _
    <Category("gridsettings")> _
    Public Property CustomCellBackColor2() As Color
        Get
            Return _CustomCellBackColor2
        End Get
        Set(ByVal value As Color)
            _CustomCellBackColor2 = value
            UpdatePresSettingXML("customcellbackcolor2", value.ToArgb.ToString)

        End Set
    End Property
    <Category("gridsettings")> _
    <Description("CustomCellBackColor3Des")> _
    Public Property CustomCellBackColor3() As Color
        Get
            Return _CustomCellBackColor3
        End Get
        Set(ByVal value As Color)
            _CustomCellBackColor3 = value
            UpdatePresSettingXML("customcellbackcolor3", value.ToArgb.ToString)

        End Set
    End Property
    <Description("CustomCellBackColor4Des")> _
    <Category("gridsettings")> _
    Public Property CustomCellBackColor4() As Color
        Get
            Return _CustomCellBackColor4
        End Get
        Set(ByVal value As Color)
            _CustomCellBackColor4 = value
            UpdatePresSettingXML("customcellbackcolor4", value.ToArgb.ToString)

        End Set
    End Property
    <Category("rankingsettings")> _
    <Description("BubbleGroupingDes")> _
    Public Property BubbleGrouping() As Integer
        Get
            Return _BubbleGrouping
        End Get
        Set(ByVal value As Integer)
            ' Clamped to 1 through 10.
            If value < 1 Then value = 1
            If value > 10 Then value = 10
            _BubbleGrouping = value
            UpdatePresSettingXML("bubblegrouping", value)
        End Set
    End Property
    <Description("BubbleValueFormatDes")> _
    <Category("rankingsettings")> _
    Public Property BubbleValueFormat() As String
        Get
            Return _BubbleValueFormat
        End Get
        Set(ByVal value As String)
            ' Only the three patterns "0", "0.0" and "0.00" are kept; anything else, including
            ' "0.000", becomes "0.0".
            If value = "0" Or value = "0.0" Or value = "0.00" Then
                _BubbleValueFormat = value
            Else
                _BubbleValueFormat = "0.0"
            End If
            UpdatePresSettingXML("bubblevalueformat", _BubbleValueFormat)
        End Set
    End Property
    <Description("BubbleSizeVisibleDes")> _
    <Category("rankingsettings")> _
    Public Property BubbleSizeVisible() As Boolean
        Get
            Return _BubbleSizeVisible
        End Get
        Set(ByVal value As Boolean)
            _BubbleSizeVisible = value
            UpdatePresSettingXML("bubblesizevisible", value)
        End Set
    End Property
    <Description("BubbleNameVisibleDes")> _
    <Category("rankingsettings")> _
    Public Property BubbleNameVisible() As Boolean
        Get
            Return _BubbleNameVisible
        End Get
        Set(ByVal value As Boolean)
            _BubbleNameVisible = value
            UpdatePresSettingXML("bubblenamevisible", value)
        End Set
    End Property
    <Category("leaderboardsettings")> _
    <Description("ParticipantsInLeaderboardDes")> _
    Public Property ParticipantsInLeaderboard() As Integer
        Get
            Return _ParticipantsInLeaderboard
        End Get
        Set(ByVal value As Integer)
            ' Clamped to 1 through 20; TeamsInLeaderboard and MaxResponders use the same range.
            If value < 1 Then value = 1
            If value > 20 Then value = 20
            _ParticipantsInLeaderboard = value
            UpdatePresSettingXML("participantsinleaderboard", value)

        End Set
    End Property
    <Category("leaderboardsettings")> _
    <Description("TeamsInLeaderboardDes")> _
    Public Property TeamsInLeaderboard() As Integer
        Get
            Return _TeamsInLeaderboard
        End Get
        Set(ByVal value As Integer)
            If value < 1 Then value = 1
            If value > 20 Then value = 20
            _TeamsInLeaderboard = value
            UpdatePresSettingXML("teamsinleaderboard", value)
        End Set
    End Property
    <Description("DefaultNumTeamsDes")> _
    <Category("leaderboardsettings")> _
    Public Property DefaultNumTeams() As Integer
        Get
            Return _DefaultNumTeams
        End Get
        Set(ByVal value As Integer)
            ' Clamped to 2 through 10, so 1 is saved as 2.
            If value < 2 Then value = 2
            If value > 10 Then value = 10

            _DefaultNumTeams = value
            UpdatePresSettingXML("defaultnumteams", value)

        End Set
    End Property
    <Category("leaderboardsettings")> _
    <Description("MaxRespondersDes")> _
    Public Property MaxResponders() As Integer
        Get
            Return _MaxResponders
        End Get
        Set(ByVal value As Integer)
            If value < 1 Then value = 1
            If value > 20 Then value = 20
            _MaxResponders = value
            UpdatePresSettingXML("maxresponders", value)
        End Set
    End Property
    <Category("racesettings")> _
    <Description("SkipRemainingRaceSlidesDes")> _
    Public Property SkipRemainingRaceSlides() As Boolean
        Get
            Return _SkipRemainingRaceSlides
        End Get
        Set(ByVal value As Boolean)
            _SkipRemainingRaceSlides = value
            UpdatePresSettingXML("skipremainingraceslides", value)
        End Set
    End Property

    <Category("racesettings")> _
    <Description("RaceEndPointsDes")> _
    Public Property RaceAnimationSpeed() As Byte
        Get
            Return _RaceAnimationSpeed
        End Get
        Set(ByVal value As Byte)
            ' A Byte cannot be negative, so this keeps 0 through 4 and ignores anything larger.
            ' Through SetFromText, text above 255 fails conversion before reaching here.
            If value >= 0 AndAlso value <= 4 Then
                _RaceAnimationSpeed = value
                UpdatePresSettingXML("raceanimationspeed", value)
            End If
        End Set
    End Property


    <Description("RaceEndPointsDes")> _
    <Category("racesettings")> _
    Public Property RaceEndPoints() As String
        Get
            Return _RaceEndPoints
        End Get
        Set(ByVal value As String)
            ' The text must be numeric and above 0. A "0" or "-5" is ignored, and non-numeric text
            ' makes CDbl throw before anything is stored.
            If CDbl(value) > 0 Then
                _RaceEndPoints = value
                UpdatePresSettingXML("raceendpoints", value)
            End If
        End Set
    End Property

    <Category("racesettings")> _
    <Description("RacersMaxDisplayedDes")> _
    Public Property RacersMaxDisplayed() As Integer
        Get
            ' A value below 1, including the field's initial 0, reads as 5 and replaces the field.
            If _RacersMaxDisplayed < 1 Then _RacersMaxDisplayed = 5
            Return _RacersMaxDisplayed
        End Get
        Set(ByVal value As Integer)
            ' Any value is accepted. A value below 1 is stored and saved as given, and only the
            ' next read changes it to 5.
            _RacersMaxDisplayed = value
            UpdatePresSettingXML("racersmaxdisplayed", value)
        End Set
    End Property

    <Description("StandardChartTypeDes")> _
    <Category("chartsettings")> _
    Public Property StandardChartType() As TPStdCharts
        Get
            Return _StandardChartType
        End Get
        Set(ByVal value As TPStdCharts)
            _StandardChartType = value
            ' Saved under the short key "stdchart", which SetFromText maps back to this property.
            UpdatePresSettingXML("stdchart", value)
        End Set
    End Property
    <Description("AutoUpdateAliasesDes")> _
    Public Property AutoUpdateAliases() As Boolean
        Get
            Return _AutoUpdateAliases
        End Get
        Set(ByVal value As Boolean)
            _AutoUpdateAliases = value
            UpdatePresSettingXML("autoupdatealiases", value)
        End Set
    End Property
    <Description("RotationIntervalDes")> _
    <Category("rrsettings")> _
    Public Property RotationInterval() As Integer
        Get
            Return _RotationInterval
        End Get
        Set(ByVal value As Integer)
            ' Clamped to 1 through 10.
            If value < 1 Then value = 1
            If value > 10 Then value = 10
            _RotationInterval = value
            UpdatePresSettingXML("rotationinterval", value)

        End Set
    End Property
    <Description("ReviewOnlyDes")> _
    <Category("chartsettings")> _
    Public Property ReviewOnly() As Boolean
        Get
            Return _ReviewOnly
        End Get
        Set(ByVal value As Boolean)
            _ReviewOnly = value
            UpdatePresSettingXML("reviewonly", value)
        End Set
    End Property
    <Category("chartsettings")> _
    <Description("ChartColorsDes")> _
    Public Property ChartColors() As TPChartColors
        Get
            Return _ChartColors
        End Get
        Set(ByVal value As TPChartColors)
            _ChartColors = value
            UpdatePresSettingXML("chartcolors", value)
        End Set
    End Property
    <Category("chartsettings")> _
    <Description("ChartLabelsDes")> _
    Public Property ChartLabels() As TPChartLabels
        Get
            Return _ChartLabels
        End Get
        Set(ByVal value As TPChartLabels)
            _ChartLabels = value
            UpdatePresSettingXML("chartlabels", value)
        End Set
    End Property

    <Description("AutoAdvanceDes")> _
    <Category("rrsettings")> _
    Public Property AutoAdvance() As Boolean
        Get
            Return _AutoAdvance
        End Get
        Set(ByVal value As Boolean)
            _AutoAdvance = value
            UpdatePresSettingXML("autoadvance", value)
        End Set
    End Property
    <Description("ChartValueFormatDes")> _
    <Category("chartsettings")> _
    Public Property ChartValueFormat() As String
        Get
            Return _ChartValueFormat
        End Get
        Set(ByVal value As String)
            ' Only "0", "0%", "0.0%" and "0.00%" are kept; anything else becomes "0%".
            If value = "0" Or value = "0%" Or value = "0.0%" Or value = "0.00%" Then
                _ChartValueFormat = value
            Else
                _ChartValueFormat = "0%"
            End If
            UpdatePresSettingXML("chartvalueformat", _ChartValueFormat)
        End Set
    End Property
    <Category("backupsettings")> _
    <Description("BackupMaintenanceDes")> _
    Public Property BackupMaintenance() As Integer
        Get
            Return _BackupMaintenance
        End Get
        Set(ByVal value As Integer)
            ' Clamped to 1 through 90.
            If value < 1 Then value = 1
            If value > 90 Then value = 90
            _BackupMaintenance = value
            UpdatePresSettingXML("backupmaintenance", value)
        End Set
    End Property
    <Category("backupsettings")> _
    <Description("BackupSessionsDes")> _
    Public Property BackupSessions() As Boolean
        Get
            Return _BackupSessions
        End Get
        Set(ByVal value As Boolean)
            _BackupSessions = value
            UpdatePresSettingXML("backupsessions", value)
        End Set
    End Property

    <Description("AllowDuplicatesDes")> _
    Public Property AllowDuplicates() As Boolean
        Get
            Return _AllowDuplicates
        End Get
        Set(ByVal value As Boolean)
            _AllowDuplicates = value
            UpdatePresSettingXML("allowduplicates", value)
        End Set
    End Property
    <Description("NumResponsesDes")> _
    Public Property NumResponses() As Integer
        Get
            Return _NumResponses
        End Get
        Set(ByVal value As Integer)
            ' Clamped to 1 through 10.
            If value < 1 Then value = 1
            If value > 10 Then value = 10
            _NumResponses = value
            UpdatePresSettingXML("numresponses", value)
        End Set
    End Property
    <Description("InputSourceDes")> _
    Public Property InputSource() As TPInputSource
        Get
            Return _InputSource
        End Get
        Set(ByVal value As TPInputSource)
            _InputSource = value
            UpdatePresSettingXML("inputsource", value)
        End Set
    End Property
    ''' <summary>
    ''' DefaultValue only informs designers and the property grid; it does not set the field, which
    ''' starts False until loaded.
    ''' </summary>
    <Category("showbarsettings")> _
    <Description("ShowbarVisibleDes")> _
    <DefaultValue(True)> _
    Public Property ShowbarVisible() As Boolean
        Get
            Return (_ShowbarVisible)
        End Get
        Set(ByVal Value As Boolean)
            _ShowbarVisible = Value
            UpdatePresSettingXML("showbarvisible", Value)
        End Set
    End Property
    <Category("showbarsettings")> _
    <DefaultValue(False)> _
    <Description("ExpandShowbarDes")> _
    Public Property ExpandShowbar() As Boolean
        Get
            Return (_ExpandShowbar)
        End Get
        Set(ByVal Value As Boolean)
            _ExpandShowbar = Value
            UpdatePresSettingXML("expandshowbar", Value)
        End Set
    End Property
    <Description("UseSecondaryMonitorDes")> _
    <Category("showbarsettings")> _
    <DefaultValue(True)> _
    Public Property UseSecondaryMonitor() As Boolean
        Get
            Return (_UseSecondaryMonitor)
        End Get
        Set(ByVal Value As Boolean)
            _UseSecondaryMonitor = Value
            UpdatePresSettingXML("usesecondarymonitor", Value)
        End Set
    End Property
    <Category("CSVExportGroup")> _
    <Description("CSVFormatDesc")> _
    <DefaultValue("")> _
    Public Property CSVFormat() As CSVSaveFormat
        Get
            Return (_CSVFormat)
        End Get
        Set(ByVal Value As CSVSaveFormat)
            _CSVFormat = Value
            UpdatePresSettingXML("csvformat", Value)
        End Set
    End Property
    <Description("CSVCustom")> _
    <Category("CSVExportGroup")> _
    <DefaultValue("")> _
    Public Property CSVCustomScheme() As String
        Get
            Return _CSVCustomScheme
        End Get
        Set(ByVal value As String)
            ' Not saved or tagged, so the scheme lasts only for the life of this object.
            _CSVCustomScheme = value

        End Set
    End Property
    <Category("pvpadsettings")> _
    <Description("EnablePresentervPadDes")> _
    <DefaultValue(False)> _
    Public Property EnablePresentervPad() As Boolean
        Get
            Return (_EnablePresentervPad)
        End Get
        Set(ByVal Value As Boolean)
            _EnablePresentervPad = Value
            ' The host is switched and the value saved only when vPadPresHost exists. Otherwise
            ' only the field changes and nothing is saved.
            If Not vPadPresHost Is Nothing Then
                ' Receiving data and being active are switched together from the one value.
                vPadPresHost.AcceptData = Value
                vPadPresHost.Active = Value
                UpdatePresSettingXML("enablepresentervpad", Value)
            End If
        End Set
    End Property
    <Description("DefaultPortDes")> _
    <Category("pvpadsettings")> _
    <DefaultValue(1001)> _
    Public Property DefaultPort() As Integer
        Get
            Return (_DefaultPort)
        End Get
        Set(ByVal Value As Integer)
            ' Ports 1 through 65535 are kept; anything else, including 0, becomes 1001.
            If Value >= 1 And Value <= 65535 Then
                _DefaultPort = Value
            Else
                _DefaultPort = 1001
            End If
            UpdatePresSettingXML("defaultport", _DefaultPort)
            If Not vPadPresHost Is Nothing Then
                ' Both the listening and the sending port follow this one setting.
                vPadPresHost.LocalPort = _DefaultPort
                vPadPresHost.RemotePort = _DefaultPort
            End If
        End Set
    End Property
    <DefaultValue(False)> _
    <Description("RequirePasswordDes")> _
    <Category("pvpadsettings")> _
    Public Property RequirePassword() As Boolean
        Get
            Return (_RequirePassword)
        End Get
        Set(ByVal Value As Boolean)
            _RequirePassword = Value
            UpdatePresSettingXML("requirepassword", Value)
        End Set
    End Property
    <Description("PresentervPadPasswordDes")> _
    <Category("pvpadsettings")> _
    Public Property PresentervPadPassword() As String
        Get
            Return (_PresentervPadPassword)
        End Get
        Set(ByVal Value As String)
            _PresentervPadPassword = Value
            UpdatePresSettingXML("presentervpadpassword", Value)
            Try
                ' UpdatePresSettingXML has just added the password as a tag. Deleting it right
                ' away keeps the password in settings.xml only and out of the presentation file.
                PPApp.ActivePresentation.Tags.Delete("presentervpadpassword")
            Catch ex As Exception
            End Try
        End Set
    End Property
    <Category("answersettings")> _
    <Description("AnswerBulletTypeDes")> _
    Public Property AnswerBulletType() As TPAnswerBulletType
        Get
            Return (_BulletType)
        End Get
        Set(ByVal Value As TPAnswerBulletType)
            _BulletType = Value
            ' The key "bullettype" differs from the property name, and SetFromText maps it back.
            UpdatePresSettingXML("bullettype", Value)
        End Set
    End Property
    <Category("rrsettings")> _
    <Description("ANStyleDes")> _
    Public Property ANStyle() As ResponseReminders.AnswerNowStyle
        Get
            Return (_ANStyle)
        End Get
        Set(ByVal Value As ResponseReminders.AnswerNowStyle)
            _ANStyle = Value
            UpdatePresSettingXML("answernowstyle", Value)
        End Set
    End Property
    <DefaultValue("Answer Now")> _
    <Description("ANTextDes")> _
    <Category("rrsettings")> _
    Public Property ANText() As String
        Get
            Return (_ANText)
        End Get
        Set(ByVal Value As String)
            _ANText = Value
            ' Saved under "answernowtext", one of the renamed keys in SetFromText.
            UpdatePresSettingXML("answernowtext", Value)
        End Set
    End Property
    <Description("CDStyleDes")> _
    <Category("rrsettings")> _
    Public Property CDStyle() As ResponseReminders.CountdownStyle
        Get
            Return (_CDStyle)
        End Get
        Set(ByVal Value As ResponseReminders.CountdownStyle)
            _CDStyle = Value
            UpdatePresSettingXML("countdownstyle", Value)
        End Set
    End Property
    <Category("rrsettings")> _
    <Description("Countdown")> _
    Public Property Countdown() As Boolean
        Get
            Return (_Countdown)
        End Get
        Set(ByVal value As Boolean)
            _Countdown = value
            ' "countdown" is saved and tagged but is not in kTagNames, so presentations never load
            ' it back.
            UpdatePresSettingXML("countdown", value)
        End Set
    End Property
    <Description("RCStyleDes")> _
    <Category("rrsettings")> _
    Public Property RCStyle() As ResponseReminders.RespCounterStyle
        Get
            Return (_RCStyle)
        End Get
        Set(ByVal Value As ResponseReminders.RespCounterStyle)
            _RCStyle = Value
            UpdatePresSettingXML("respcounterstyle", Value)
        End Set
    End Property
    <Description("RTStyleDes")> _
    <Category("rrsettings")> _
    Public Property RTStyle() As ResponseTable.ReponseTableStyle
        Get
            Return (_RTStyle)
        End Get
        Set(ByVal Value As ResponseTable.ReponseTableStyle)
            _RTStyle = Value
            UpdatePresSettingXML("resptablestyle", Value)
        End Set
    End Property
    <Description("GridSytleDes")> _
    <Category("rrsettings")> _
    Public Property GridStyle() As ResponseTable.GridStyle
        Get
            Return (_GridStyle)
        End Get
        Set(ByVal Value As ResponseTable.GridStyle)
            _GridStyle = Value
            ' "gridstyle" is saved and tagged but is not in kTagNames, so presentations never load
            ' it back.
            UpdatePresSettingXML("gridstyle", Value)
        End Set
    End Property

    <Category("rrsettings")> _
    <Description("RCFormatDes")> _
    Public Property RCFormat() As ResponseReminders.RespCounterFormat
        Get
            Return (_RCFormat)
        End Get
        Set(ByVal Value As ResponseReminders.RespCounterFormat)
            _RCFormat = Value
            UpdatePresSettingXML("respcounterformat", Value)
        End Set
    End Property
    <Description("CountdownSecondsDes")> _
    <Category("rrsettings")> _
    <DefaultValue(10)> _
    Public Property CountdownSeconds() As Integer
        Get
            Return (_CountdownSeconds)
        End Get
        Set(ByVal Value As Integer)
            ' Values 1 through 999 are kept. Anything else, such as 0 or 1000, becomes 10 rather
            ' than the nearest limit.
            If Value > 0 And Value < 1000 Then
                _CountdownSeconds = Value
            Else
                _CountdownSeconds = 10
            End If
            UpdatePresSettingXML("countdownseconds", _CountdownSeconds)
        End Set
    End Property
    <Description("ShowFlashWarningDes")> _
    Public Property ShowFlashWarning() As Boolean
        Get
            Return _ShowFlashWarning
        End Get
        Set(ByVal value As Boolean)
            _ShowFlashWarning = value
            UpdatePresSettingXML("showflashwarning", value)

        End Set
    End Property
    <Description("ShowInsertChartWarningDes")> _
    Public Property ShowInsertChartWarning() As Boolean
        Get
            Return _ShowInsertChartWarning
        End Get
        Set(ByVal value As Boolean)
            _ShowInsertChartWarning = value
            ' Not in kTagNames, so it follows the user's settings.xml only; SilentSave is handled
            ' the same way.
            UpdatePresSettingXML("showinsertchartwarning", value)

        End Set
    End Property
    <Description("SilentSaveDes")> _
    Public Property SilentSave() As Boolean
        Get
            Return _SilentSave
        End Get
        Set(ByVal value As Boolean)
            _SilentSave = value
            UpdatePresSettingXML("silentsave", value)

        End Set
    End Property
    <Description("AlwaysOpenPollDes")> _
    Public Property AlwaysOpenPoll() As Boolean
        Get
            Return _AlwaysOpenPoll
        End Get
        Set(ByVal value As Boolean)
            _AlwaysOpenPoll = value
            ' Last entry in kTagNames. Adding a setting means extending WritePresentationTags and
            ' kTagNames, and also SetFromText if the key differs from the property name.
            UpdatePresSettingXML("alwaysopenpoll", value)
        End Set
    End Property
End Class
End Namespace
