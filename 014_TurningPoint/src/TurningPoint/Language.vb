' Provides fixed product-name strings, right-to-left mirroring for Windows Forms controls and
' PowerPoint slide shapes, and loading of the display-text table from a language XML file.
' InitLanguage clears ControlModule.DISPLAYTEXT, fills it with English defaults through
' SetEnglish, then overlays entries from the per-user file, or from the machine-wide file when the
' per-user one is absent, and sets ControlModule.m_eLangSelection. Every mirroring routine returns
' at once unless ControlModule.m_bRightToLeft is set, so that flag must be set before they are
' called. RTLAlignForm hands each top-level control to the recursive RTLAlignContainer, and
' RTLAlignSlide passes grouped question shapes to RTLAlignShape.
Imports Microsoft.Office.Interop.PowerPoint
Imports System.Drawing
Imports System.IO
Imports System.Reflection
Imports System.Resources
Imports System.Xml
Imports Microsoft.Win32
Imports System.Windows.Forms

Namespace TurningPoint
Partial Module Language
#Region "Properties"

    ''' <summary>
    ''' Public name strings; several share the same text, for example VPADNAME, WEBPADNAME and
    ''' RWARENAME are all "ResponseWare", so comparing against one of them also matches the others.
    ''' </summary>
    Public Const TURNINGNAME As String = "TurningPoint"
    Public Const TTECHLLCNAME As String = "AlvaTra, LLC"
    Public Const TTECHNAME As String = "AlvaTra"
    Public Const BBNAME As String = "Blackboard"
    Public Const WCTNAME As String = "WebCT"
    Public Const SAKAINAME As String = "Sakai"
    Public Const MOODLENAME As String = "Moodle"
    Public Const D2LNAME As String = "Desire2Learn"
    Public Const PMNAME As String = "Performance Matters"
    Public Const CE41NAME As String = "Campus Edition 4.1"
    Public Const CE60NAME As String = "Campus Edition 6.0/Vista 3, 4"
    Public Const EMANNAME As String = "Enterprise Manager"
    Public Const VPNAME As String = "ZalveFen"
    Public Const QPNAME As String = "QuestionPoint"
    Public Const VPADNAME As String = "ResponseWare"
    Public Const VPADOLDNAME As String = "vPad"
    Public Const VPRESNAME As String = "vPad Presenter"
    Public Const WEBPADNAME As String = "ResponseWare"
    Public Const TESTPNAME As String = "TestingPoint"
    Public Const RWARENAME As String = "ResponseWare"
    Public Const RPNAME As String = "RemotePoll"
    Public Const REPORTSNAME As String = "Reports"
    Public Const TURNINGTALKNAME As String = "TurningTalk"
    Public Const TURNING As String = "Turning"
    Public Const BONJOUR As String = "Bonjour"
    Public Const PROGBOOK As String = "ProgressBook"
    Public Const GRADESPEED As String = "GradeSpeed"
    Public Const PRESENTERCARDNAME As String = "PresenterCard"
    Public Const PRESENTERWARENAME As String = "PresenterWare"
    Public Const RPMONITOR As String = "RemotePoll Monitor"
    Public Const EVNAME As String = "ExamView"
    Public Const A2ZNAME As String = "A2Z"
    Public Const RC As String = "ResponseCard"
    Public Const RCRF As String = "ResponseCard RF"
    Public Const RCXR As String = "ResponseCard XR"
    Public Const RC_R_RF As String = "ResponseCard(R) RF"
    Public Const RCNXT As String = "ResponseCard NXT"


    ''' <summary>
    ''' Per-user folder, built once when the module is first used; InitLanguage looks for
    ''' Language.xml here before the machine-wide folder.
    ''' </summary>
    Private APPDATA As String = System.Environment.GetFolderPath(System.Environment.SpecialFolder.ApplicationData) & "\AlvaTra\TurningPoint"
    ''' <summary>
    ''' Machine-wide folder, consulted by InitLanguage only when the per-user Language.xml does not
    ''' exist.
    ''' </summary>
    Private COMMONAPPDATA As String = System.Environment.GetFolderPath(System.Environment.SpecialFolder.CommonApplicationData) & "\AlvaTra\TurningPoint"
#End Region

#Region "Functions"
    ''' <summary>
    ''' Reads only the language selection, not m_bRightToLeft, so it can be true while mirroring is
    ''' switched off.
    ''' </summary>
    Public ReadOnly Property IsArabic() As Boolean
        Get
            Return (ControlModule.m_eLangSelection = ControlModule.LangSelection.Arabic)
        End Get
    End Property

    ''' <summary>
    ''' RotateFlip changes the passed image in place, so the caller's image is altered and the same
    ''' object is returned; flipping it twice restores the original.
    ''' </summary>
    Public Function FlipImage(ByVal oSource As Image) As Image
        oSource.RotateFlip(RotateFlipType.RotateNoneFlipX) ' flip horizontal
        Return oSource
    End Function

    ''' <summary>
    ''' Sets right-to-left on the form and its top-level controls, then lets RTLAlignContainer
    ''' mirror positions, anchors and docking below each of them.
    ''' </summary>
    Public Sub RTLAlignForm(ByVal oForm As Form)
        If Not ControlModule.m_bRightToLeft Then Return
        ' Layout is suspended so the many position changes below produce one layout pass at
        ' ResumeLayout instead of one per control.
        oForm.SuspendLayout()
        oForm.RightToLeftLayout = True
        oForm.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        For Each oCtrl As Control In oForm.Controls
            ' An exception from one top-level control is swallowed and the loop moves to the next
            ' control, so a failure part-way leaves that control's subtree partly mirrored.
            Try
                oCtrl.RightToLeft = System.Windows.Forms.RightToLeft.Yes
                RTLAlignContainer(oCtrl)
            Catch ex As Exception
                System.Windows.Forms.Application.DoEvents()
            End Try
        Next
        oForm.ResumeLayout()
    End Sub

    ''' <summary>
    ''' Mirrors the children of a control within its width and recurses; the container's own
    ''' RightToLeft is left to the caller, only its RightToLeftLayout is set for list, tree and tab
    ''' controls.
    ''' </summary>
    Public Sub RTLAlignContainer(ByVal oContainer As Control)
        If Not ControlModule.m_bRightToLeft Then Return
        If TypeOf oContainer Is ListView Then
            Dim oListView As ListView = oContainer
            oListView.RightToLeftLayout = True
        ElseIf TypeOf oContainer Is TreeView Then
            Dim oTreeView As TreeView = oContainer
            oTreeView.RightToLeftLayout = True
        ElseIf TypeOf oContainer Is TabControl Then
            Dim tab As TabControl = oContainer
            tab.RightToLeftLayout = True
        End If
        If Not oContainer.HasChildren Then Return
        For Each oCtrl As Control In oContainer.Controls
            ' WebBrowser children keep their reading order but are still moved, re-anchored and
            ' recursed into below.
            If TypeOf oCtrl IsNot WebBrowser Then oCtrl.RightToLeft = System.Windows.Forms.RightToLeft.Yes
            ' Controls anchored to both left and right stretch with the container and need no
            ' swap; otherwise a Top|Left anchor becomes Top|Right and a Right anchor becomes Left.
            If Not (oCtrl.Anchor And (AnchorStyles.Left Or AnchorStyles.Right)) = (AnchorStyles.Left Or AnchorStyles.Right) Then
                If oCtrl.Anchor And AnchorStyles.Left Then
                    oCtrl.Anchor = (oCtrl.Anchor Or AnchorStyles.Right) And (Not AnchorStyles.Left)
                ElseIf oCtrl.Anchor And AnchorStyles.Right Then
                    oCtrl.Anchor = (oCtrl.Anchor Or AnchorStyles.Left) And (Not AnchorStyles.Right)
                End If
            End If
            ' Reflects the child's left edge across the container: width 400, Left 10, Width 100
            ' gives Left 290, so the child keeps the same gap from the opposite side.
            oCtrl.Left = oContainer.Width - oCtrl.Left - oCtrl.Width
            ' Docked children swap sides too; Top, Bottom, Fill and None are left unchanged.
            If oCtrl.Dock = DockStyle.Left Then
                oCtrl.Dock = DockStyle.Right
            ElseIf oCtrl.Dock = DockStyle.Right Then
                oCtrl.Dock = DockStyle.Left
            End If
            ' No exception handling here, so an error anywhere below propagates to RTLAlignForm's
            ' catch and stops that top-level subtree.
            RTLAlignContainer(oCtrl)
        Next
    End Sub

    ''' <summary>
    ''' The "RTLAligned" tag makes the move happen once per shape, so calling this again for the
    ''' same shape does not mirror it back.
    ''' </summary>
    Public Sub RTLAlignShape(ByVal oSlide As Slide, ByVal oParent As Shape)
        If Not ControlModule.m_bRightToLeft Then Return
        Try
            If oParent.Type = Microsoft.Office.Core.MsoShapeType.msoGroup Then
                For Each oShape As Shape In oParent.GroupItems
                    If Not oShape.Tags("RTLAligned") = "true" Then
                        oShape.Tags.Add("RTLAligned", "true")
                        ' Slide width is taken from the master: master width 720, Left 50, Width
                        ' 200 gives Left 470.
                        oShape.Left = (CType(oSlide, _Slide)).Master.Width - oShape.Left - oShape.Width
                        ' Nested groups are walked the same way, each item tagged before it is
                        ' moved.
                        If oShape.Type = Microsoft.Office.Core.MsoShapeType.msoGroup Then
                            RTLAlignShape(oSlide, oShape)
                        End If
                    End If
                Next
            Else
                If Not oParent.Tags("RTLAligned") = "true" Then
                    oParent.Tags.Add("RTLAligned", "true")
                    oParent.Left = (CType(oSlide, _Slide)).Master.Width - oParent.Left - oParent.Width
                End If
            End If
        Catch ex As Exception
            System.Windows.Forms.Application.DoEvents()
        End Try
    End Sub


    ''' <summary>
    ''' Only shapes named tpquestion, tpanswers or tppercentages, compared case-insensitively, are
    ''' mirrored; all other shapes on the slide keep their positions. No exception handling, so
    ''' errors reach the caller.
    ''' </summary>
    Public Sub RTLAlignSlide(ByVal oSlide As Slide)
        If Not ControlModule.m_bRightToLeft Then Return
        For Each oShape As Shape In CType(oSlide, _Slide).Shapes
            If Not oShape.Tags("RTLAligned") = "true" Then
                If oShape.Name.ToLower = "tpquestion" OrElse oShape.Name.ToLower = "tpanswers" OrElse oShape.Name.ToLower = "tppercentages" Then
                    ' The tag is set before the move, so a shape counts as aligned even if the
                    ' move below then fails.
                    oShape.Tags.Add("RTLAligned", "true")
                    ' A group shape is not moved itself; each item inside it is mirrored
                    ' on its own and tagged once.
                    If oShape.Type = Microsoft.Office.Core.MsoShapeType.msoGroup Then
                        RTLAlignShape(oSlide, oShape)
                    Else
                        oShape.Left = (CType(oSlide, _Slide)).Master.Width - oShape.Left - oShape.Width
                    End If
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Rebuilds the display-text table and language selection; keys absent from the language file
    ''' keep the English text written by SetEnglish, because the file only overwrites entries.
    ''' </summary>
    Public Sub InitLanguage()

        Dim iTotalCount As Integer
        Dim xDoc As New XmlDocument

        ControlModule.DISPLAYTEXT.Clear()

        'English Default Values
        SetEnglish()

        Dim xElem As XmlElement

        'Language file may not be created during upgrade depending on how that AlvaTra Update Tool was ran. 
        'If a language other than English was previously selected, the language file will be replaced after upgrade.
        '1. If the file exists, load the values
        '2. If the file doesn't exist, use the default English values
        '     The values are set in SetEnglish
        If File.Exists(APPDATA & "\Language.xml") Then
            ' A missing root, missing Type attribute or malformed XML throws and lands in the
            ' catch below.
            Try
                xDoc.Load(APPDATA & "\Language.xml")

                'Check Language and set the LangSelection appropriately
                Select Case xDoc.DocumentElement.GetAttribute("Type").ToUpper
                    ' The match is case-insensitive because the attribute is upper-cased first.
                    ' English returns without reading the file's entries, so edits in an English
                    ' file have no effect, and CurLanguage is not taken from it.
                    Case "ENGLISH-US"
                        ControlModule.m_eLangSelection = ControlModule.LangSelection.English
                        Return 'Don't set Default English, use existing defaults
                    Case "DUTCH-NL"
                        ControlModule.m_eLangSelection = ControlModule.LangSelection.Dutch
                    Case "FRENCH-EU"
                        ControlModule.m_eLangSelection = ControlModule.LangSelection.French
                    Case "JAPANESE-JP"
                        ControlModule.m_eLangSelection = ControlModule.LangSelection.Japanese
                    Case "KOREAN-KR"
                        ControlModule.m_eLangSelection = ControlModule.LangSelection.Korean
                    Case "PORTUGUESE-BR"
                        ControlModule.m_eLangSelection = ControlModule.LangSelection.Portuguese
                    Case "SPANISH-ES"
                        ControlModule.m_eLangSelection = ControlModule.LangSelection.Spanish
                    Case "CZECH-CZ"
                        ControlModule.m_eLangSelection = ControlModule.LangSelection.Czech
                    Case "GERMAN-DE"
                        ControlModule.m_eLangSelection = ControlModule.LangSelection.German
                    Case "RUSSIAN-RU"
                        ControlModule.m_eLangSelection = ControlModule.LangSelection.Russian
                    Case "ARABIC-SA"
                        ControlModule.m_eLangSelection = ControlModule.LangSelection.Arabic
                    Case "HUNGARIAN-HU"
                        ControlModule.m_eLangSelection = ControlModule.LangSelection.Hungarian
                    Case "ITALIAN-IT"
                        ControlModule.m_eLangSelection = ControlModule.LangSelection.Italian
                    Case "SWEDISH-SE"
                        ControlModule.m_eLangSelection = ControlModule.LangSelection.Swedish
                    Case "DANISH-DK"
                        ControlModule.m_eLangSelection = ControlModule.LangSelection.Danish

                End Select
                ' An unrecognised Type matches no case, so m_eLangSelection keeps its earlier
                ' value while the file's text is still loaded and CurLanguage records the raw
                ' attribute.
                ControlModule.DISPLAYTEXT("CurLanguage") = xDoc.DocumentElement.GetAttribute("Type")

                ' If the "turningpoint" node is missing, SelectSingleNode gives Nothing and the
                ' loop throws. The catch below then reapplies English. Only element children are
                ' read, so comments between the entries are skipped.
                For Each xElem In xDoc.DocumentElement.SelectSingleNode("turningpoint").SelectNodes("*")
                    ' Later elements overwrite earlier ones with the same Key, both here and in
                    ' the reports section below.
                    ControlModule.DISPLAYTEXT(xElem.GetAttribute("Key")) = xElem.InnerText
                Next

                ' The reports section writes into the same table without a prefix, so a reports
                ' key equal to a turningpoint key replaces that text.
                For Each xElem In xDoc.DocumentElement.SelectSingleNode("reports").SelectNodes("*")
                    ControlModule.DISPLAYTEXT(xElem.GetAttribute("Key")) = xElem.InnerText
                Next

                ' Participant-list columns are stored under a "plist-" prefix and only for the
                ' twenty listed keys; other keys in this section are ignored.
                For Each xElem In xDoc.DocumentElement.SelectSingleNode("partlist").SelectNodes("*")
                    Select Case xElem.GetAttribute("Key")
                        Case "Device ID", "Location", "First Name", "Last Name", "Device #", "Voting Weight", _
                        "Address 1", "Address 2", "City", "State/Province", "Zip/Postal Code", "Country", _
                        "Phone", "Mobile", "Fax", "Company", "Title", "Email", "Department", "Student ID"
                            ControlModule.DISPLAYTEXT("plist-" & xElem.GetAttribute("Key")) = xElem.InnerText
                            ' The counter starts at zero and counts accepted entries, not distinct
                            ' keys: the loop stops after the twentieth match, so a repeated key
                            ' can end it before every listed column has been read.
                            iTotalCount += 1
                            If iTotalCount > 19 Then Exit For
                    End Select
                Next

            Catch ex As Exception
                ' Any load or parse failure is written to the console, and the English defaults
                ' and selection are applied again.
                Console.WriteLine(ex.ToString)
                ' SetEnglish writes the English defaults again, replacing entries the file had
                ' loaded before the failure.
                SetEnglish()
                ' The Select above may already have switched the selection before the failure, so
                ' it is put back to English to match the restored text.
                ControlModule.m_eLangSelection = ControlModule.LangSelection.English
            End Try
            'this happens when we open participant list on the server,
        ElseIf File.Exists(COMMONAPPDATA & "\Language.xml") Then
            ' Reached only when the per-user file is missing, and its steps match the per-user
            ' branch one for one, so a change to either must be made in both. When neither file
            ' exists, only the English defaults apply and m_eLangSelection is left as it was.
            Try
                xDoc.Load(COMMONAPPDATA & "\Language.xml")

                'Check Language and set the LangSelection appropriately
                Select Case xDoc.DocumentElement.GetAttribute("Type").ToUpper
                    Case "ENGLISH-US"
                        ControlModule.m_eLangSelection = ControlModule.LangSelection.English
                        Return 'Don't set Default English, use existing defaults
                    Case "DUTCH-NL"
                        ControlModule.m_eLangSelection = ControlModule.LangSelection.Dutch
                    Case "FRENCH-EU"
                        ControlModule.m_eLangSelection = ControlModule.LangSelection.French
                    Case "JAPANESE-JP"
                        ControlModule.m_eLangSelection = ControlModule.LangSelection.Japanese
                    Case "KOREAN-KR"
                        ControlModule.m_eLangSelection = ControlModule.LangSelection.Korean
                    Case "PORTUGUESE-BR"
                        ControlModule.m_eLangSelection = ControlModule.LangSelection.Portuguese
                    Case "SPANISH-ES"
                        ControlModule.m_eLangSelection = ControlModule.LangSelection.Spanish
                    Case "CZECH-CZ"
                        ControlModule.m_eLangSelection = ControlModule.LangSelection.Czech
                    Case "GERMAN-DE"
                        ControlModule.m_eLangSelection = ControlModule.LangSelection.German
                    Case "RUSSIAN-RU"
                        ControlModule.m_eLangSelection = ControlModule.LangSelection.Russian
                    Case "ARABIC-SA"
                        ControlModule.m_eLangSelection = ControlModule.LangSelection.Arabic
                    Case "HUNGARIAN-HU"
                        ControlModule.m_eLangSelection = ControlModule.LangSelection.Hungarian
                    Case "ITALIAN-IT"
                        ControlModule.m_eLangSelection = ControlModule.LangSelection.Italian
                    Case "SWEDISH-SE"
                        ControlModule.m_eLangSelection = ControlModule.LangSelection.Swedish
                    Case "DANISH-DK"
                        ControlModule.m_eLangSelection = ControlModule.LangSelection.Danish

                End Select
                ControlModule.DISPLAYTEXT("CurLanguage") = xDoc.DocumentElement.GetAttribute("Type")

                For Each xElem In xDoc.DocumentElement.SelectSingleNode("turningpoint").SelectNodes("*")
                    ControlModule.DISPLAYTEXT(xElem.GetAttribute("Key")) = xElem.InnerText
                Next

                For Each xElem In xDoc.DocumentElement.SelectSingleNode("reports").SelectNodes("*")
                    ControlModule.DISPLAYTEXT(xElem.GetAttribute("Key")) = xElem.InnerText
                Next

                For Each xElem In xDoc.DocumentElement.SelectSingleNode("partlist").SelectNodes("*")
                    Select Case xElem.GetAttribute("Key")
                        Case "Device ID", "Location", "First Name", "Last Name", "Device #", "Voting Weight", _
                        "Address 1", "Address 2", "City", "State/Province", "Zip/Postal Code", "Country", _
                        "Phone", "Mobile", "Fax", "Company", "Title", "Email", "Department", "Student ID"
                            ControlModule.DISPLAYTEXT("plist-" & xElem.GetAttribute("Key")) = xElem.InnerText
                            iTotalCount += 1
                            If iTotalCount > 19 Then Exit For
                    End Select
                Next

            Catch ex As Exception
                Console.WriteLine(ex.ToString)
                SetEnglish()
                ControlModule.m_eLangSelection = ControlModule.LangSelection.English
            End Try
        End If
        ' Reached on every path except the early English returns, which end the method before this
        ' point.
        xDoc = Nothing
        xElem = Nothing
    End Sub
#End Region
End Module
End Namespace
