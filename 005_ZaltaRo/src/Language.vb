' Keeps the user-interface strings for the activation, proxy, privacy and wizard screens in one
' shared key-to-text table, and mirrors forms for right-to-left languages. The table stays empty
' until SetEnglish or InitLanguage runs. InitLanguage seeds it with English and then overlays
' strings from a per-user or else machine-wide Language.xml, which also sets the selected
' language. That selection drives m_bRightToLeft, which gates RTLAlignForm, RTLAlignContainer and
' TPMessageBox, so the language must be loaded before forms are aligned or boxes shown.
' CreateLanguageXML writes the current table, in the same XML layout, to a separate file in the
' per-user folder.
Imports Microsoft.VisualBasic
Imports System.Collections
Imports System.Xml
Imports System.Windows.Forms
Imports System.IO
Imports System.data
Imports System.drawing

Module Language

    ''' <summary>
    ''' Per-user roaming application data folder with a fixed two-level subfolder appended.
    ''' InitLanguage looks for Language.xml here first, and CreateLanguageXML writes here. This
    ''' module never creates the folder.
    ''' </summary>
    Private APPDATA As String = _
    Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) + "\AlvaTra\DraleZa"
    ''' <summary>
    ''' Machine-wide counterpart of APPDATA. Only InitLanguage reads it, and only when the per-user
    ''' Language.xml does not exist.
    ''' </summary>
    Private COMMONAPPDATA As String = _
    Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) + "\AlvaTra\DraleZa"

    ''' <summary>
    ''' Frees the native icon handle that Bitmap.GetHicon allocates in RTLAlignForm. The Icon built
    ''' from that handle does not own it, so it has to be released by hand.
    ''' </summary>
    Private Declare Function DestroyIcon Lib "user32.dll" (ByVal hIcon As IntPtr) As Boolean

#Region "Public Shared Properties"
    ''' <summary>
    ''' Numbering starts at 1 and runs in declaration order, so Arabic is 11. InitLanguage maps each
    ''' Type attribute of the language file to one of these members.
    ''' </summary>
    Public Enum LangSelection
        English = 1
        Dutch
        French
        Japanese
        Korean
        Portuguese
        Spanish
        Czech
        German
        Russian
        Arabic
    End Enum
    ''' <summary>
    ''' Maps string keys such as Activate-Name to display text. Hashtable string keys compare
    ''' case-sensitively, and reading an absent key through Item returns Nothing rather than
    ''' throwing.
    ''' </summary>
    Public DISPLAYTEXT As New Hashtable
    ''' <summary>
    ''' Current language. Only InitLanguage changes it here, and it keeps its previous value when
    ''' the file says English-US or names a Type not matched there.
    ''' </summary>
    Public m_eLangSelection As LangSelection = LangSelection.English
    ''' <summary>
    ''' True for Arabic alone. The right-to-left routines and TPMessageBox read this on every call,
    ''' so a change to m_eLangSelection takes effect on the next form aligned or box shown.
    ''' </summary>
    Public ReadOnly Property m_bRightToLeft() As Boolean
        Get
            Select Case m_eLangSelection
                Case LangSelection.Arabic
                    Return True
            End Select
            Return False
        End Get
    End Property
#End Region

#Region "RTL Functions"
    ''' <summary>
    ''' Mirrors the image horizontally in place and returns the same instance. A Nothing image
    ''' passes straight through, and flipping the same image twice restores it. An image object
    ''' shared by several controls is flipped for all of them.
    ''' </summary>
    Public Function FlipImage(ByVal oSource As System.Drawing.Image) As System.Drawing.Image
        If oSource Is Nothing Then Return oSource
        oSource.RotateFlip(RotateFlipType.RotateNoneFlipX)
        Return oSource
    End Function

    'This function assumes that pictures are anchored left-center(double check)
    Public Sub RTLAlignForm(ByVal oForm As Form)
        If Not m_bRightToLeft Then Exit Sub 'bail if not right-to-left format 
        ' Layout is suspended so the flag changes and per-control edits below lead to a single
        ' layout pass at ResumeLayout.
        oForm.SuspendLayout()
        ' RightToLeftLayout mirrors the form's own client area. For that reason the loop below
        ' does not recompute positions of the form's direct children; it only hands each one to
        ' RTLAlignContainer to mirror that child's own contents.
        oForm.RightToLeftLayout = True          'set flag for form's elements to be reversed
        oForm.RightToLeft = RightToLeft.Yes     'set flag for form's text to be reversed and right-to-left
        Try
            ' The icon is round-tripped through a bitmap and a native handle. Clone gives the form
            ' an Icon that does not depend on hIcon, so the handle can be destroyed right after.
            Dim bIcon As Bitmap = oForm.Icon.ToBitmap() 'reverse form icon
            Dim hIcon As IntPtr = bIcon.GetHicon()
            oForm.Icon = CType(System.Drawing.Icon.FromHandle(hIcon).Clone(), System.Drawing.Icon)
            bIcon.Dispose()
            ' Mono has no user32 DestroyIcon; the icon is set by then, so the call may fail alone.
            Try
                DestroyIcon(hIcon)
            Catch excDestroy As Exception
            End Try
        Catch excIcon As Exception
            ' Any failure while converting the icon leaves the form's icon unchanged, and
            ' alignment continues with the controls.
            Application.DoEvents()
        End Try
        Dim oControl As Control
        ' Each direct child is handled in its own Try, so an exception on one control does not
        ' stop the rest.
        For Each oControl In oForm.Controls
            Try
                oControl.RightToLeft = RightToLeft.Yes      'set control individual setting for rtl
                RTLAlignContainer(oControl)             'recurse into control children, wrap with rtl
                ' Top-level picture boxes get both Image and BackgroundImage flipped; inside
                ' containers, RTLAlignContainer flips Image only.
                If TypeOf oControl Is System.Windows.Forms.PictureBox Then
                    Dim oPictureBox As System.Windows.Forms.PictureBox = CType(oControl, System.Windows.Forms.PictureBox)
                    oPictureBox.Image = Language.FlipImage(oPictureBox.Image)
                    oPictureBox.BackgroundImage = Language.FlipImage(oPictureBox.BackgroundImage)
                End If
            Catch excControl As Exception
                Application.DoEvents()
            End Try
        Next
        oForm.ResumeLayout()
    End Sub
    ''' <summary>
    ''' Recursively mirrors the children of one control within that control's width. For each child
    ''' it sets RightToLeft, swaps left and right anchors and docks, recomputes Left, flips picture
    ''' images, then descends. It also turns on RightToLeftLayout for the container itself when it
    ''' is a ListView, TreeView or TabControl.
    ''' </summary>
    Public Sub RTLAlignContainer(ByVal oContainer As Control)
        If Not m_bRightToLeft Then Exit Sub 'bail if not right-to-left format 
        If TypeOf oContainer Is ListView Then
            Dim oListView As ListView = CType(oContainer, ListView)
            oListView.RightToLeftLayout = True
        ElseIf TypeOf oContainer Is TreeView Then
            Dim oTreeView As TreeView = CType(oContainer, TreeView)
            oTreeView.RightToLeftLayout = True
        ElseIf TypeOf oContainer Is TabControl Then
            Dim oTabControl As TabControl = CType(oContainer, TabControl)
            oTabControl.RightToLeftLayout = True
        End If

        If Not oContainer.HasChildren Then Exit Sub 'bail if no children, nothing to do
        Dim oControl As Control
        For Each oControl In oContainer.Controls
            oControl.RightToLeft = RightToLeft.Yes  'this piece checks out for all controls
            If (oControl.Anchor And AnchorStyles.Left) = AnchorStyles.Left Then 'Anchored Left? ReAnchor Anchor Right
                If (oControl.Anchor And AnchorStyles.Right) <> AnchorStyles.Right Then
                    ' Swaps Left for Right and keeps the other sides, e.g. Top|Left becomes
                    ' Top|Right. A control anchored Left|Right keeps both anchors.
                    oControl.Anchor = (oControl.Anchor Or AnchorStyles.Right) And Not AnchorStyles.Left
                End If
            Else
                ' Reached by controls not anchored Left. ANDing with every bit tests for any
                ' anchor at all. Bottom|Right becomes Bottom|Left, Top alone gains Left and
                ' becomes Top|Left, and an anchor of None is left as is.
                If (oControl.Anchor And CType(-1, AnchorStyles)) <> 0 Then
                    oControl.Anchor = (oControl.Anchor Or AnchorStyles.Left) And Not AnchorStyles.Right
                End If
            End If

            ' Mirrors the horizontal position inside the parent. With a parent 300 wide, a control
            ' at Left 20 that is 100 wide moves to 300 - 20 - 100 = 180, so its right edge now
            ' sits 20 from the parent's right edge.
            oControl.Left = oContainer.Width - oControl.Left - oControl.Width
            ' The layout engine places docked controls, so swapping Left and Right docks overrides
            ' the recomputed Left for them. Top, Bottom and Fill docks are unchanged.
            If oControl.Dock = DockStyle.Left Then 'If docked left move to right
                oControl.Dock = DockStyle.Right
            ElseIf oControl.Dock = DockStyle.Right Then 'If docked right move to left
                oControl.Dock = DockStyle.Left
            End If

            If TypeOf oControl Is System.Windows.Forms.PictureBox Then                  'If a Picture Box
                Dim oPictureBox As System.Windows.Forms.PictureBox = CType(oControl, System.Windows.Forms.PictureBox)
                oPictureBox.Image = FlipImage(oPictureBox.Image)
            End If

            ' Recursion is depth-first. Each nested control is mirrored against its own parent's
            ' width, not the form's.
            RTLAlignContainer(oControl)             'recurse into control children, wrap with rtl

        Next

    End Sub
#End Region

#Region "UI Language Functions"
    ''' <summary>
    ''' Rebuilds DISPLAYTEXT from scratch. English defaults are loaded first, so any key missing
    ''' from the language file keeps its English text; file entries then overwrite or add keys. The
    ''' per-user file wins. The machine-wide file is read only when no per-user file exists, not
    ''' when the per-user file fails to load.
    ''' </summary>
    Public Sub InitLanguage()
        Dim oDOM As New XmlDocument()
        ' With no resolver, external DTDs and entities referenced by the file are not fetched.
        oDOM.XmlResolver = Nothing
        DISPLAYTEXT.Clear()
        SetEnglish()

        'Check for user's language first, then move to default
        If (File.Exists(APPDATA & "\Language.xml")) Then
            Try
                oDOM.Load(APPDATA & "\Language.xml")
                ' Type is compared upper-cased, so English-US in any letter case ends here. The
                ' English defaults are already in place and m_eLangSelection is left untouched.
                If oDOM.DocumentElement.GetAttribute("Type").ToUpper() = "ENGLISH-US" Then
                    Exit Sub
                Else
                    Dim oNode As XmlElement

                    ' An unrecognised Type matches no case and leaves m_eLangSelection as it was,
                    ' but the strings below are still loaded.
                    Select Case oDOM.DocumentElement.GetAttribute("Type").ToUpper()
                        Case "ENGLISH-US"
                            m_eLangSelection = LangSelection.English
                        Case "DUTCH-NL"
                            m_eLangSelection = LangSelection.Dutch
                        Case "FRENCH-EU"
                            m_eLangSelection = LangSelection.French
                        Case "JAPANESE-JP"
                            m_eLangSelection = LangSelection.Japanese
                        Case "KOREAN-KR"
                            m_eLangSelection = LangSelection.Korean
                        Case "PORTUGUESE-BR"
                            m_eLangSelection = LangSelection.Portuguese
                        Case "SPANISH-ES"
                            m_eLangSelection = LangSelection.Spanish
                        Case "CZECH-CZ"
                            m_eLangSelection = LangSelection.Czech
                        Case "GERMAN-DE"
                            m_eLangSelection = LangSelection.German
                        Case "RUSSIAN-RU"
                            m_eLangSelection = LangSelection.Russian
                        Case "ARABIC-SA"
                            m_eLangSelection = LangSelection.Arabic
                    End Select

                    ' Only element children are read, so comments are skipped. A missing
                    ' activate element throws, and the catch restores English.
                    For Each oNode In (oDOM.DocumentElement.SelectSingleNode("activate")).SelectNodes("*")
                        ' Item assignment adds or replaces. A key repeated in the file keeps its
                        ' last value, and keys that SetEnglish does not define are added.
                        DISPLAYTEXT.Item(oNode.GetAttribute("Key")) = oNode.InnerText
                    Next
                End If
            Catch ex As Exception
                ' A failure such as malformed XML, a missing root or a missing activate section
                ' can leave the table partly overwritten. SetEnglish clears and reloads it, so the
                ' text is wholly English again.
                Console.WriteLine(ex.ToString())
                m_eLangSelection = LangSelection.English
                SetEnglish()
            End Try
        ElseIf File.Exists(COMMONAPPDATA & "\Language.xml") Then
            Try
                oDOM.Load(COMMONAPPDATA & "\Language.xml")
                If oDOM.DocumentElement.GetAttribute("Type").ToUpper() = "ENGLISH-US" Then
                    Exit Sub
                Else
                    Dim oNode As XmlElement

                    Select Case oDOM.DocumentElement.GetAttribute("Type").ToUpper()
                        Case "ENGLISH-US"
                            m_eLangSelection = LangSelection.English
                        Case "DUTCH-NL"
                            m_eLangSelection = LangSelection.Dutch
                        Case "FRENCH-EU"
                            m_eLangSelection = LangSelection.French
                        Case "JAPANESE-JP"
                            m_eLangSelection = LangSelection.Japanese
                        Case "KOREAN-KR"
                            m_eLangSelection = LangSelection.Korean
                        Case "PORTUGUESE-BR"
                            m_eLangSelection = LangSelection.Portuguese
                        Case "SPANISH-ES"
                            m_eLangSelection = LangSelection.Spanish
                        Case "CZECH-CZ"
                            m_eLangSelection = LangSelection.Czech
                        Case "GERMAN-DE"
                            m_eLangSelection = LangSelection.German
                        Case "RUSSIAN-RU"
                            m_eLangSelection = LangSelection.Russian
                        Case "ARABIC-SA"
                            m_eLangSelection = LangSelection.Arabic
                    End Select

                    For Each oNode In (oDOM.DocumentElement.SelectSingleNode("activate")).SelectNodes("*")
                        DISPLAYTEXT.Item(oNode.GetAttribute("Key")) = oNode.InnerText
                    Next
                End If
            Catch ex As Exception
                Console.WriteLine(ex.ToString())
                m_eLangSelection = LangSelection.English
                SetEnglish()
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Clears first because Add throws ArgumentException on an existing key. For the same reason, a
    ''' key listed twice below would make this throw, and so would the call at the start of
    ''' InitLanguage, which sits outside any Try.
    ''' </summary>
    Public Sub SetEnglish()
        DISPLAYTEXT.Clear()
        ' Keys are grouped by a screen prefix. A language file must use these exact keys, letter
        ' case included, to replace a string.
        DISPLAYTEXT.Add("Activate-MultipleStorageFnd", "Please select the device you wish to save the license information to and be sure to keep the device plugged in throughout the activation process.")
        DISPLAYTEXT.Add("Activate-ByPhone", "Upgrade License by Phone")
        DISPLAYTEXT.Add("Activate-ByWeb", "Upgrade License over the Web")
        DISPLAYTEXT.Add("Activate-ChooseActMethod", "Please choose an activation method")
        DISPLAYTEXT.Add("Activate-WhatisEvalMode", "(What is evaluation mode?)")
        DISPLAYTEXT.Add("Activate-PurchasedLic", "I have purchased a license of DraleZa")
        DISPLAYTEXT.Add("Activate-AuthorContent", "I only want to author content or generate reports from this computer")
        DISPLAYTEXT.Add("Activate-Evaluate", "I want to evaluate DraleZa")
        DISPLAYTEXT.Add("Activate-ChooseOpt", "Please choose an option")
        DISPLAYTEXT.Add("Activate-AllFieldsReq", "(All fields are required)")
        DISPLAYTEXT.Add("Activate-Country", "Country:")
        DISPLAYTEXT.Add("Activate-LicCode", "License Code:")
        DISPLAYTEXT.Add("Activate-Postal", "Zip/Postal Code:")
        DISPLAYTEXT.Add("Activate-Organization", "Organization:")
        DISPLAYTEXT.Add("Activate-Email", "Email:")
        DISPLAYTEXT.Add("Activate-Phone", "Phone:")
        DISPLAYTEXT.Add("Activate-Name", "Name:")
        DISPLAYTEXT.Add("Activate-WhatisDongle", "(What is a dongle?)")
        DISPLAYTEXT.Add("Activate-HaveLicCode", "I have a 16 character license code")
        DISPLAYTEXT.Add("Activate-HaveDongle", "I have a dongle")
        DISPLAYTEXT.Add("Activate-FilloutInfo", "Please fill out the following information")
        DISPLAYTEXT.Add("Activate-Privacy", "(Privacy Information)")
        DISPLAYTEXT.Add("Activate-ClickFinish", "Click ""Finish"" to activate DraleZa")
        DISPLAYTEXT.Add("Activate-Welcome", "Welcome to the future of group interactivity. Thank you for taking the time to activate DraleZa.")
        DISPLAYTEXT.Add("Activate-EntActCode", "Once you enter the Activation Code click ""Finish"" to activate DraleZa")
        DISPLAYTEXT.Add("Activate-ActCode", "Activation Code")
        DISPLAYTEXT.Add("Activate-KeyCode", "Key Code:")
        DISPLAYTEXT.Add("Activate-CallToActivate", "To activate DraleZa by telephone, call 1.555.010.0199.  You will be required to have the License Code and Key Code below.")
        DISPLAYTEXT.Add("Activate", "Activate License")
        DISPLAYTEXT.Add("Activate-Receiver", "Receiver")
        DISPLAYTEXT.Add("Activate-HardwareDongle", "Hardware Dongle")
        DISPLAYTEXT.Add("Activate-MsgActFailed", "Activation failed.  The license code could not be verified or your DraleZa software has reached the maximum number of activations permitted.")
        DISPLAYTEXT.Add("Activate-MsgInvalidActCode", "The Activation Code you entered is invalid.")
        DISPLAYTEXT.Add("Activate-MsgThankYou", "Thank you for activating DraleZa.")
        DISPLAYTEXT.Add("Activate-MsgServerConnectFailed", "Unable to contact the DraleZa Activation Server.  Please try again later or activate by phone.")
        DISPLAYTEXT.Add("Activate-ErrLicCodeLength", "License code must consist of 16 characters")
        DISPLAYTEXT.Add("Activate-ErrLicCodeInvalid", "License code is not valid")
        DISPLAYTEXT.Add("Activate-ErrNameBlank", "Name field must not be blank")
        DISPLAYTEXT.Add("Activate-ErrPhoneBlank", "Phone field must not be blank")
        DISPLAYTEXT.Add("Activate-ErrEmailBlank", "Email field must not be blank")
        DISPLAYTEXT.Add("Activate-ErrEmailInvalid", "Email field does not appear to be valid")
        DISPLAYTEXT.Add("Activate-ErrOrgBlank", "Organization field must not be blank")
        DISPLAYTEXT.Add("Activate-ErrZipBlank", "Zip/Postal Code field must not be blank")
        DISPLAYTEXT.Add("Activate-ErrCountryBlank", "Country field must not be blank")
        DISPLAYTEXT.Add("Activate-MsgPleaseCorrect", "Please correct the following:")
        DISPLAYTEXT.Add("Activate-Computer", "Computer")
        DISPLAYTEXT.Add("Activate-Settings", "Settings")
        DISPLAYTEXT.Add("Activate-UseProxy", "I connect to the internet through a proxy server")
        DISPLAYTEXT.Add("Activate-ReceiverRequired", "You must have a receiver plugged in before continuing")
        DISPLAYTEXT.Add("Activate-RecUnplugged", "The receiver you are trying to activate could not be found by DraleZa.")

        'Strings to be used on the "What is..." pages
        DISPLAYTEXT.Add("Dongle-Define", "A dongle is a hardware key that contains your DraleZa license code information.  " +
            "The dongle can either be a USB key (top left) or a Parallel key (bottom left).")
        DISPLAYTEXT.Add("Dongle-Whatis", "What is a dongle?")

        'Strings to be used on the "What is..." pages
        DISPLAYTEXT.Add("Evaluate-Whatis", "What is evaluation mode?")
        DISPLAYTEXT.Add("Evaluate-Define", "Evaluation mode allows a user to experience all of DraleZa's features with limited polling of 5 or less Response Devices.  " +
            "If a user does not currently have Response Devices, DraleZa can accept data by using ""Simulated"" or ""Keyboard Keys"".")
        DISPLAYTEXT.Add("Evaluate", "Evaluation Mode")

        'Strings to be used on the "Privacy Statement" pages
        DISPLAYTEXT.Add("Privacy-SharingUsage", "Sharing and Usage")
        DISPLAYTEXT.Add("Privacy-PrivacyStatement", "We will never share, sell, or rent individual personal information with anyone without your advance permission or unless ordered by a court of law.  " +
            "Information submitted to us is only available to employees and contracted service providers managing this information for purposes " +
            "of contacting you or sending you emails based on your request for information and purposes of providing services relating to our communications with you.")
        DISPLAYTEXT.Add("Privacy-StopEmail", "How can you stop receiving email from us?")
        DISPLAYTEXT.Add("Privacy-EmailStatement", "Each email sent contains an easy, automated way for you to stop receiving email from us, or to change your expressed interests.  " +
            "If you wish to do this, simply follow the instructions at the end of any email.")
        DISPLAYTEXT.Add("Privacy", "Privacy Information")

        'Strings to be used on the "Proxy Settings" pages
        DISPLAYTEXT.Add("Proxy-Test", "Test")
        DISPLAYTEXT.Add("Proxy-Auth", "Authentication")
        DISPLAYTEXT.Add("Proxy-Domain", "Domain")
        DISPLAYTEXT.Add("Proxy-Pwd", "Password")
        DISPLAYTEXT.Add("Proxy-User", "Username")
        DISPLAYTEXT.Add("Proxy-Manual", "Manually configure proxy settings")
        DISPLAYTEXT.Add("Proxy-Auto", "Automatically detect proxy settings")
        DISPLAYTEXT.Add("Proxy-ProxySettings", "Proxy Server Settings")
        DISPLAYTEXT.Add("Proxy-ReqAuth", "My proxy requires authentication")
        DISPLAYTEXT.Add("Proxy-Port", "Port:")
        DISPLAYTEXT.Add("Proxy-Address", "Address:")
        DISPLAYTEXT.Add("Proxy-MsgTestSuccess", "Test Completed Successfully.")
        DISPLAYTEXT.Add("Proxy-MsgTestFailed", "Test Failed. Please check your proxy and internet settings and try again")

        'Wizard Buttons
        DISPLAYTEXT.Add("Cancel", "Cancel")
        DISPLAYTEXT.Add("Back", "Back")
        DISPLAYTEXT.Add("Next", "Next")
        DISPLAYTEXT.Add("Finish", "Finish")

        'Misc - strings used as search keywords
        DISPLAYTEXT.Add("NA", "NA")
        DISPLAYTEXT.Add("Done", "Done")
    End Sub

    ''' <summary>
    ''' Exports every current DISPLAYTEXT entry, sorted by key, into TP-Language.xml in the per-user
    ''' folder. It uses the root, Type attribute, activate section and Key attributes that
    ''' InitLanguage reads. After InitLanguage has loaded a translation, the exported text is that
    ''' translation. Nothing is caught here, so load or write errors reach the caller.
    ''' </summary>
    Public Sub CreateLanguageXML()

        Dim oKey
        Dim oDOM As New XmlDocument()
        Dim oWriter As XmlTextWriter = Nothing
        Dim oDocFrag As XmlDocumentFragment
        Dim oRoot As XmlElement
        Dim oSection As XmlElement
        Dim oAttribute As XmlAttribute

        Dim oKeys As ICollection
        Dim oElement As XmlElement
        Dim sKey As String

        ' An existing file keeps its root, Type attribute and any other sections. An activate
        ' section is added only when the file lacks one.
        If (File.Exists(APPDATA + "\TP-Language.xml")) Then
            oDOM.XmlResolver = Nothing
            oDOM.Load(APPDATA + "\TP-Language.xml")
            oSection = oDOM.DocumentElement.SelectSingleNode("activate")
            If oSection Is Nothing Then
                oSection = oDOM.CreateElement("activate")
                oDOM.DocumentElement.AppendChild(oSection)
            End If
        Else
            ' A new document starts with a Language root marked English-US and an empty activate
            ' section.
            oDOM = New XmlDocument()
            oDOM.PreserveWhitespace = True
            oRoot = oDOM.CreateElement("Language")
            oRoot.SetAttribute("Type", "English-US")
            oDOM.AppendChild(oRoot)
            oSection = oDOM.CreateElement("activate")
            oRoot.AppendChild(oSection)
        End If

        ' Elements are gathered in a fragment so they can be appended to the section in one step,
        ' after the old content is removed.
        oDocFrag = oDOM.CreateDocumentFragment()
        oKeys = DISPLAYTEXT.Keys

        'Sort the Keys
        Dim aKeys As New ArrayList
        For Each oKey In oKeys
            aKeys.Add(oKey.ToString())
        Next
        aKeys.Sort()

        For Each sKey In aKeys
            'Create elements and appendChild
            oElement = oDOM.CreateElement("String")
            oElement.SetAttribute("Key", sKey)
            ' Values are stored as Object in the Hashtable and are converted to String when
            ' assigned to InnerText.
            oElement.InnerText = DISPLAYTEXT.Item(sKey)
            oDocFrag.AppendChild(oElement)
        Next

        'If one already exists then take care of it
        If oSection.HasChildNodes Then
            ' XmlElement.RemoveAll drops attributes as well as child nodes, so any attribute on an
            ' existing activate element is lost.
            oSection.RemoveAll()
        End If

        oSection.AppendChild(oDocFrag)

        ' Create a writer and save the entire XmlDocument to disk.
        oWriter = New XmlTextWriter(APPDATA + "\TP-Language.xml", System.Text.Encoding.UTF8)
        ' Write out with indentation.
        oWriter.Formatting = System.Xml.Formatting.Indented
        ' With the writer's default indentation of two, each nesting level is indented by two
        ' spaces.
        oWriter.IndentChar = (" ")

        'Save the document to disk.
        oDOM.Save(oWriter)
        oWriter.WriteEndDocument()
        oWriter.Flush()
        ' Close releases the file handle. Until then the XML is not guaranteed to be on disk.
        oWriter.Close()

        'NULL for garbage collection cleanup
        oDOM = Nothing
        oDocFrag = Nothing
        oRoot = Nothing
        oSection = Nothing
        oElement = Nothing
        oKeys = Nothing
        oKey = Nothing

    End Sub

    ''' <summary>
    ''' Shows a message box with the current reading direction and returns the button pressed. The
    ''' caption defaults to DraleZa.
    ''' </summary>
    Public Function TPMessageBox(ByVal text As String, _
                                 Optional ByVal caption As String = "DraleZa", _
                                 Optional ByVal buttons As MessageBoxButtons = MessageBoxButtons.OK,
                                 Optional ByVal icon As MessageBoxIcon = MessageBoxIcon.Asterisk, _
                                 Optional ByVal defaultButton As MessageBoxDefaultButton = MessageBoxDefaultButton.Button1) As DialogResult

        Dim result As DialogResult

        If m_bRightToLeft Then
            ' RtlReading lays the box text out right to left. The other branch passes no
            ' options, so the two differ only by direction.
            result = MessageBox.Show(text, caption, buttons, icon, defaultButton, MessageBoxOptions.RtlReading, False)
        Else
            result = MessageBox.Show(text, caption, buttons, icon, defaultButton)
        End If

        Return result

    End Function
#End Region

    ''' <summary>
    ''' TURNINGNAME holds the same text as TPMessageBox's default caption and as the final folder of
    ''' both data paths. Neither is built from it, so changing the constant alone changes neither.
    ''' </summary>
    Public Const TURNINGNAME As String = "DraleZa"
    Public Const TTECHNAME As String = "AlvaTra"
    Public Const TTECHLLCNAME As String = "AlvaTra, LLC"

End Module
