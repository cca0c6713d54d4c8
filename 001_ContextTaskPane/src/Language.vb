''' <summary>
''' Keeps the program's current interface language and a table of display strings, and mirrors
''' Windows Forms layouts when that language reads right to left. InitLanguage loads the built-in
''' English strings through SetEnglish, then overlays strings from a per-user Language.xml or, only
''' if that file is absent, a machine-wide one, and sets m_eLangSelection from the file's Type
''' attribute. That selection drives m_bRightToLeft, which RTLAlignForm and RTLAlignContainer check
''' before changing anything, so InitLanguage must run before forms are aligned. CreateLanguageXML
''' writes the current table to TP-Language.xml in the per-user folder.
''' </summary>
Module Language
    'Language Selection Value
    Enum LangSelection
        English = 1
        Dutch = 2
        French = 3
        Japanese = 4
        Korean = 5
        Portuguese = 6
        Spanish = 7
        Czech = 8
        German = 9
        Russian = 10
        Arabic = 11
    End Enum
    'Static data
    Public Const TURNINGNAME As String = "DraleZa"
    ''' <summary>
    ''' Per-user folder under roaming application data, with no trailing separator, so every use
    ''' appends "\Language.xml" or "\TP-Language.xml".
    ''' </summary>
    Private APPDATA As String = System.Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) + "\AlvaTra\TurningPoint"
    ''' <summary>
    ''' Machine-wide folder, read by InitLanguage only when the per-user Language.xml does not
    ''' exist.
    ''' </summary>
    Private COMMONAPPDATA As String = System.Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) + "\AlvaTra\TurningPoint"
    ''' <summary>
    ''' Stays English when no language file exists; a Type value that no Case matches leaves
    ''' whatever value it already had.
    ''' </summary>
    Public m_eLangSelection As LangSelection = LangSelection.English
    ''' <summary>
    ''' Maps string keys to display text; SetEnglish fills it with Add, which throws on duplicate
    ''' keys, while the file loaders assign by key and so replace or add entries.
    ''' </summary>
    Public DISPLAYTEXT As New Hashtable
    ''' <summary>
    ''' True only for Arabic; for every other selection both alignment routines return without
    ''' touching the form.
    ''' </summary>
    Public ReadOnly Property m_bRightToLeft() As Boolean
        Get
            Return m_eLangSelection = LangSelection.Arabic
        End Get
    End Property

    ''' <summary>
    ''' Sets the form's own right-to-left flags, then handles each top-level control and recurses
    ''' into it; an exception from one control is caught so the rest are still processed. Layout
    ''' stays suspended for the whole pass. The mirroring is not idempotent: a second call moves
    ''' controls back to their original positions.
    ''' </summary>
    Public Sub RTLAlignForm(ByVal oForm As System.Windows.Forms.Form)
        If m_bRightToLeft Then
            oForm.SuspendLayout()
            Dim oControl As System.Windows.Forms.Control
            oForm.RightToLeftLayout = True
            oForm.RightToLeft = System.Windows.Forms.RightToLeft.Yes
            For Each oControl In oForm.Controls
                Try
                    oControl.RightToLeft = System.Windows.Forms.RightToLeft.Yes
                    RTLAlignContainer(oControl)
                Catch ex As Exception
                    Application.DoEvents()
                End Try
            Next

            oForm.ResumeLayout()
        End If
    End Sub

    ''' <summary>
    ''' Mirrors a control's children within its width, recursing depth-first through the whole tree.
    ''' ListView, TreeView and TabControl also need RightToLeftLayout set, because the RightToLeft
    ''' flag alone does not mirror their layout.
    ''' </summary>
    Public Sub RTLAlignContainer(ByVal oContainer As System.Windows.Forms.Control)
        If m_bRightToLeft Then
            ' Before we switch the control's order around, we need to set the Rtl flag on listviews and tabcontrols
            If TypeOf oContainer Is System.Windows.Forms.ListView Then
                Dim oLView As System.Windows.Forms.ListView
                oLView = CType(oContainer, System.Windows.Forms.ListView)
                oLView.RightToLeftLayout = True
            ElseIf TypeOf oContainer Is System.Windows.Forms.TreeView Then
                Dim oTView As System.Windows.Forms.TreeView
                oTView = CType(oContainer, System.Windows.Forms.TreeView)
                oTView.RightToLeftLayout = True
            ElseIf TypeOf oContainer Is System.Windows.Forms.TabControl Then
                Dim oTCont As System.Windows.Forms.TabControl
                oTCont = CType(oContainer, System.Windows.Forms.TabControl)
                oTCont.RightToLeftLayout = True
            End If

            ' Leaf controls end the recursion here, after their own type-specific flag has been
            ' set.
            If oContainer.HasChildren = False Then Return

            Dim oControl As System.Windows.Forms.Control
            For Each oControl In oContainer.Controls
                'Set child control's RTL flag
                oControl.RightToLeft = System.Windows.Forms.RightToLeft.Yes
                ' Only a one-sided horizontal anchor is flipped, so Top|Left becomes Top|Right and
                ' the reverse. A control anchored both Left and Right stretches with its parent,
                ' so it is left unchanged.
                If (oControl.Anchor And System.Windows.Forms.AnchorStyles.Left) = System.Windows.Forms.AnchorStyles.Left Then
                    'Exchange the left and right anchor settings
                    If (oControl.Anchor And System.Windows.Forms.AnchorStyles.Right) <> System.Windows.Forms.AnchorStyles.Right Then
                        oControl.Anchor = (oControl.Anchor Or System.Windows.Forms.AnchorStyles.Right) And Not System.Windows.Forms.AnchorStyles.Left
                    End If
                ElseIf (oControl.Anchor And System.Windows.Forms.AnchorStyles.Right) = System.Windows.Forms.AnchorStyles.Right Then
                    'Exchange the right anchor setting for the left 
                    oControl.Anchor = (oControl.Anchor Or System.Windows.Forms.AnchorStyles.Left) And Not System.Windows.Forms.AnchorStyles.Right
                End If

                'Switch the horizontal ordering of the controls in the window
                oControl.Left = oContainer.Width - oControl.Left - oControl.Width

                ' Position was mirrored within the parent's width just above. For example, with a
                ' parent Width of 300, a child at Left 20 and Width 100 moves to Left 180. Docking
                ' is swapped the same way, and Fill, Top, Bottom and None are kept.
                If oControl.Dock = System.Windows.Forms.DockStyle.Left Then
                    oControl.Dock = System.Windows.Forms.DockStyle.Right
                ElseIf oControl.Dock = System.Windows.Forms.DockStyle.Right Then
                    oControl.Dock = System.Windows.Forms.DockStyle.Left
                End If

                'Now do container setup for child controls
                RTLAlignContainer(oControl)
            Next
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds DISPLAYTEXT and m_eLangSelection from the built-in defaults and at most one
    ''' language file. Every path through the per-user block exits the method, so the machine-wide
    ''' file is consulted only when the per-user file is missing.
    ''' </summary>
    Public Sub InitLanguage()
        Dim xmlDoc As New Xml.XmlDocument
        ' With no resolver, external DTDs and entities referenced by the file are not fetched
        ' during Load.
        xmlDoc.XmlResolver = Nothing
        Dim nl1 As Xml.XmlElement

        DISPLAYTEXT.Clear()
        ' Set Default English Values
        SetEnglish()

        ' first, check user path info
        If IO.File.Exists(APPDATA & "\Language.xml") Then
            Try
                xmlDoc.Load(APPDATA & "\Language.xml")
                ' The Type check uppercases the value, so its case does not matter. An English
                ' file keeps the built-in strings and ignores its own entries, and it does not
                ' reset m_eLangSelection.
                If xmlDoc.DocumentElement.GetAttribute("Type").ToUpper = "ENGLISH-US" Then
                    Exit Sub

                Else
                    ' get the language drop down setting
                    Select Case xmlDoc.DocumentElement.GetAttribute("Type").ToUpper
                        Case "ENGLISH-US"
                            m_eLangSelection = LangSelection.English
                            Exit Sub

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

                    ' Get Language Text Strings
                    Dim oText As String

                    ' Only element children of "taskpane" are read, so comments are skipped. A
                    ' missing "taskpane" node raises an exception; the catch below then discards
                    ' the whole file and reverts to English text.
                    For Each nl1 In xmlDoc.DocumentElement.SelectSingleNode("taskpane").SelectNodes("*")
                        ' Each element's Key attribute names the entry and its text replaces that
                        ' entry; keys absent from the file keep their English default. A Type that
                        ' no Case matched still loads its strings while leaving the selection
                        ' unchanged.
                        oText = nl1.GetAttribute("Key")
                        DISPLAYTEXT(oText) = nl1.InnerText
                    Next
                    ' Leaving here skips the machine-wide file, so a valid per-user file always
                    ' takes precedence.
                    Exit Sub

                End If

            Catch ex As Exception
                ' Any failure reverts to the complete English set and selection: malformed XML, a
                ' missing root, or a missing taskpane node. Strings copied before the error are
                ' discarded by the clear inside SetEnglish.
                Console.WriteLine(ex.ToString)
                SetEnglish()
                m_eLangSelection = LangSelection.English
                Exit Sub
            End Try
        End If

        ' see if we have system path info for language file
        If IO.File.Exists(COMMONAPPDATA & "\Language.xml") Then
            ' Same parsing as the per-user file. The text loop carries the same rules: only
            ' element children are read, and a missing taskpane node sends control to the catch.
            Try
                xmlDoc.Load(COMMONAPPDATA & "\Language.xml")
                If xmlDoc.DocumentElement.GetAttribute("Type").ToUpper = "ENGLISH-US" Then
                    'do nothing
                    Exit Sub
                Else
                    Select Case xmlDoc.DocumentElement.GetAttribute("Type").ToUpper
                        Case "ENGLISH-US"
                            m_eLangSelection = LangSelection.English
                            Exit Sub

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

                    ' Get Language Text Strings
                    Dim oText As String

                    ' Entries override the English defaults key by key, as in the per-user branch.
                    For Each nl1 In xmlDoc.DocumentElement.SelectSingleNode("taskpane").SelectNodes("*")
                        oText = nl1.GetAttribute("Key")
                        DISPLAYTEXT(oText) = nl1.InnerText
                    Next

                End If
            Catch ex As Exception
                ' As above, a failure restores English and leaves no partial translation behind.
                Console.WriteLine(ex.ToString)
                SetEnglish()
                m_eLangSelection = LangSelection.English
                Exit Sub
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Built-in text and the full key set that InitLanguage starts from; language files can only
    ''' replace these values or add keys. The table is cleared first because Add throws on existing
    ''' keys.
    ''' </summary>
    Public Sub SetEnglish()
        DISPLAYTEXT.Clear()
        DISPLAYTEXT.Add("ClearAnsVal", "Clear All Answer Values")
        DISPLAYTEXT.Add("Answer", "Answer")
        DISPLAYTEXT.Add("AnswerValue", "Answer Value")
        DISPLAYTEXT.Add("AnswerValues", "Answer Values")
        DISPLAYTEXT.Add("FIBOpts", "Fill in the Blank Options")
        DISPLAYTEXT.Add("FIBVal", "Value:")
        DISPLAYTEXT.Add("FIBKeyword", "Keywords:")
        DISPLAYTEXT.Add("PromptPoints", "Please enter a point value +/- 10000.")
        DISPLAYTEXT.Add("InvalidPoints", "Invalid point value. A point value must be a number +/- 10000.")
        DISPLAYTEXT.Add("SessionOptions", "Session Options")
        DISPLAYTEXT.Add("ParticipantList", "Participant List")
        DISPLAYTEXT.Add("Correct", "Correct")
        DISPLAYTEXT.Add("Correct-Colon", "Correct:")
        DISPLAYTEXT.Add("Incorrect", "Incorrect")
        DISPLAYTEXT.Add("Incorrect-Colon", "Incorrect:")
        DISPLAYTEXT.Add("DefaultPointVals", "Default Point Values")
        DISPLAYTEXT.Add("TT-DemoSlide", "Mark slide as a demographic slide.")
        DISPLAYTEXT.Add("TT-ViewStandards", "View slide standards.")
        DISPLAYTEXT.Add("TT-ViewPresSets", "View presentation settings.")
        DISPLAYTEXT.Add("AnonList", "(Anonymous)")
        DISPLAYTEXT.Add("AutoList", "(Auto)")
        DISPLAYTEXT.Add("SetRange", "Set Range")
        DISPLAYTEXT.Add("OK", "OK")
        DISPLAYTEXT.Add("Cancel", "Cancel")
        DISPLAYTEXT.Add("EVImp-MultiResp", "Multiple Response")
        DISPLAYTEXT.Add("TBar-PriorityRank", "Priority Ranking")
        DISPLAYTEXT.Add("TT-PriorityRanking", "Mark slide as a priority ranking slide.")
    End Sub

    ''' <summary>
    ''' Writes every DISPLAYTEXT entry as a "String" element with a Key attribute under "taskpane",
    ''' the shape InitLanguage reads. Exceptions from loading or writing are not caught here and
    ''' reach the caller.
    ''' </summary>
    Public Sub CreateLanguageXML()

        Dim data As Object
        Dim oCol As ICollection
        ' XMLTextWriter For text file save
        Dim oWriter As Xml.XmlTextWriter = Nothing
        Dim xmlDoc As New Xml.XmlDocument
        xmlDoc.XmlResolver = Nothing
        Dim docFragment As Xml.XmlDocumentFragment
        Dim TPTaskPane As Xml.XmlElement
        Dim xmlElem As Xml.XmlElement

        ' An existing export is reloaded so the rest of its document is kept; only the taskpane
        ' contents are replaced.
        If IO.File.Exists(APPDATA & "\TP-Language.xml") Then
            xmlDoc.Load(APPDATA & "\TP-Language.xml")
            TPTaskPane = xmlDoc.DocumentElement.SelectSingleNode("taskpane")

            ' An existing file without a taskpane node gets one appended to its root before the
            ' strings are written.
            If TPTaskPane Is Nothing = True Then
                TPTaskPane = xmlDoc.CreateElement("taskpane")
                xmlDoc.DocumentElement.AppendChild(TPTaskPane)
            End If

        Else
            'Set instance of the XMLDocument
            xmlDoc = New Xml.XmlDocument

            ' Start with whitespace
            xmlDoc.PreserveWhitespace = True

            'Create top root element
            xmlElem = xmlDoc.CreateElement("Language")
            ' A newly created file is always labelled English-US, whatever m_eLangSelection
            ' currently is.
            xmlElem.SetAttribute("Type", "English-US")
            xmlDoc.AppendChild(xmlElem)

            ' Save the start element
            TPTaskPane = xmlDoc.CreateElement("taskpane")
            xmlElem.AppendChild(TPTaskPane)

        End If

        ' Save strings
        docFragment = xmlDoc.CreateDocumentFragment
        ' Hashtable key order is unspecified, so the keys are copied out and sorted to give a
        ' repeatable element order in the file.
        oCol = DISPLAYTEXT.Keys

        Dim nl1 As Xml.XmlElement
        Dim oText As String
        Dim sortArr As New ArrayList
        For Each data In oCol
            sortArr.Add(data.ToString)
        Next
        ' The default comparer sorts the keys as strings, e.g. "Answer" before "AnswerValue"
        ' before "AnonList".
        sortArr.Sort()
        For Each oText In sortArr
            nl1 = xmlDoc.CreateElement("String")
            nl1.SetAttribute("Key", oText)
            nl1.InnerText = DISPLAYTEXT(oText)
            docFragment.AppendChild(nl1)
        Next

        ' Add End Elements
        If TPTaskPane.HasChildNodes Then
            ' RemoveAll drops the old String elements and also any attributes on the taskpane
            ' element itself.
            TPTaskPane.RemoveAll()
        End If
        ' Appending a fragment moves all of its children into taskpane in one step, leaving the
        ' fragment empty.
        TPTaskPane.AppendChild(docFragment)

        ' Create UTF-8 Text XML
        oWriter = New Xml.XmlTextWriter(APPDATA & "\TP-Language.xml", System.Text.Encoding.UTF8)

        oWriter.Formatting = Xml.Formatting.Indented
        oWriter.IndentChar = ChrW(32)
        xmlDoc.Save(oWriter)
        oWriter.WriteEndDocument()
        oWriter.Flush()
        ' Closing the writer releases the file handle, so the file can be reopened once this
        ' method returns.
        oWriter.Close()

        xmlDoc = Nothing
        docFragment = Nothing
        xmlElem = Nothing
        TPTaskPane = Nothing
        nl1 = Nothing
        oCol = Nothing
        data = Nothing
    End Sub
End Module
