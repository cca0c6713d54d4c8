' Lets the user assign slide-show functions to five remote presenter buttons and saves the choices
' in settings.xml under the user's application data folder. Load builds two lookup tables between
' display text and command tokens. It fills five combo boxes from them, shows six fixed commands
' in text boxes, and then reads the saved tokens back into the boxes. An array of the text chosen
' in each box keeps one function from being assigned to two buttons. Done writes the tokens and
' device ID back to the XML, updates the shared settings object, and switches the presenter timer
' on or off.
Namespace TurningPoint
Public Class frmPresenter
    Dim m_oFunctionHash As New Hashtable 'maps function names to commands
    Dim m_oCommandsHash As New Hashtable 'maps commands to function names
    ''' <summary>
    ''' Holds the display text currently chosen in each box, indexed like m_oBoxes; the duplicate
    ''' check in cbo_SelectionChangeCommitted searches this array rather than the boxes themselves.
    ''' </summary>
    Dim m_cboVals(4) As String
    Dim m_sPresCmds As String 'contains all of the acceptable commands for the presenter
    Dim m_oFunctionsList As New List(Of String)
    ''' <summary>
    ''' Index order is B7, B8, B9, B0, BQ; the token positions in the saved file and the index
    ''' derived from each box's name both depend on this order.
    ''' </summary>
    Dim m_oBoxes(4) As ComboBox
    Dim APPDATA As String = System.Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\AlvaTra\TurningPoint"

    Private Sub frmPresenter_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim oFunctions As ICollection
        Dim oCmd As Object

        m_oBoxes(0) = cboB7
        m_oBoxes(1) = cboB8
        m_oBoxes(2) = cboB9
        m_oBoxes(3) = cboB0
        m_oBoxes(4) = cboBQ

        ' Keys are the texts shown in the boxes and values are the tokens written to the file;
        ' Hashtable.Add throws on a duplicate key, so every text and every token must be distinct
        ' for both tables to build.
        m_oFunctionHash.Add(DISPLAYTEXT("Pres-NotAssigned"), "none")
        m_oFunctionHash.Add(DISPLAYTEXT("Pres-Showbar"), "showturningtoolbar")
        m_oFunctionHash.Add(DISPLAYTEXT("Pres-RespGrid"), "showresponsegrid")
        m_oFunctionHash.Add(DISPLAYTEXT("Pres-NonRespGrid"), "shownonresponsegrid")
        m_oFunctionHash.Add(DISPLAYTEXT("Pres-NextSlide"), "gotonextslide")
        m_oFunctionHash.Add(DISPLAYTEXT("Pres-ViewShow"), "viewshow")
        m_oFunctionHash.Add(DISPLAYTEXT("Pres-EndShow"), "endshow")
        m_oFunctionHash.Add(DISPLAYTEXT("Pres-PrevAnim"), "previous")
        m_oFunctionHash.Add(DISPLAYTEXT("Pres-NextAnim"), "next")
        m_oFunctionHash.Add(DISPLAYTEXT("Pres-BlkScreen"), "blackscreen")
        m_oFunctionHash.Add(DISPLAYTEXT("Pres-WhtScreen"), "whitescreen")
        m_oFunctionHash.Add(DISPLAYTEXT("Pres-PauseCD"), "keypause")
        m_oFunctionHash.Add(DISPLAYTEXT("Pres-InsYesNo"), "yesno")
        m_oFunctionHash.Add(DISPLAYTEXT("Pres-InsTrueFalse"), "truefalse")
        m_oFunctionHash.Add(DISPLAYTEXT("Pres-InsYesNoAbstain"), "yesnoabstain")
        m_oFunctionHash.Add(DISPLAYTEXT("Pres-InsLikert4"), "likert4")
        m_oFunctionHash.Add(DISPLAYTEXT("Pres-InsLikert5"), "likert5")
        m_oFunctionHash.Add(DISPLAYTEXT("Pres-InsLikert7"), "likert7")
        m_oFunctionHash.Add(DISPLAYTEXT("Pres-InsGeneric2"), "gen2")
        m_oFunctionHash.Add(DISPLAYTEXT("Pres-InsGeneric3"), "gen3")
        m_oFunctionHash.Add(DISPLAYTEXT("Pres-InsGeneric4"), "gen4")
        m_oFunctionHash.Add(DISPLAYTEXT("Pres-InsGeneric5"), "gen5")
        m_oFunctionHash.Add(DISPLAYTEXT("Pres-InsGeneric6"), "gen6")
        m_oFunctionHash.Add(DISPLAYTEXT("Pres-InsGeneric7"), "gen7")
        m_oFunctionHash.Add(DISPLAYTEXT("Pres-InsGeneric8"), "gen8")
        m_oFunctionHash.Add(DISPLAYTEXT("Pres-InsGeneric9"), "gen9")
        m_oFunctionHash.Add(DISPLAYTEXT("Pres-InsGeneric10"), "gen10")
        m_oFunctionHash.Add(DISPLAYTEXT("Pres-InsFillBlank"), "fillblank")
        m_oFunctionHash.Add(DISPLAYTEXT("Pres-InsEssay"), "essay")
        m_oFunctionHash.Add(DISPLAYTEXT("Pres-PercentCnt"), "togglepercentscounts")
        m_oFunctionHash.Add(DISPLAYTEXT("Pres-ShowOrigChart"), "showorginalchart")
        m_oFunctionHash.Add(DISPLAYTEXT("Pres-RepollSlide"), "repoll")
        m_oFunctionHash.Add(DISPLAYTEXT("Pres-InsvPadLogin"), "vpadlogin")
        m_oFunctionHash.Add(DISPLAYTEXT("Pres-PartMon"), "showpartmonitor")

        'make the opposite lookup table
        oFunctions = m_oFunctionHash.Keys
        ' Every box gets the same items, in the Hashtable's enumeration order rather than the
        ' order in which they were added above.
        For Each oCmd In oFunctions
            m_oCommandsHash.Add(m_oFunctionHash.Item(oCmd), oCmd)
            For i As Integer = 0 To 4
                m_oBoxes(i).Items.Add(oCmd)
            Next
        Next

        ' These six commands are fixed rather than chosen; m_sPresCmds starts as Nothing, which VB
        ' concatenation treats as empty, so it ends as
        ' "viewshow,previous,next,repoll,yesno,gen10,".
        txtStart.Text = m_oCommandsHash.Item("viewshow")
        m_sPresCmds += "viewshow,"
        txtPrev.Text = m_oCommandsHash.Item("previous")
        m_sPresCmds += "previous,"
        txtNext.Text = m_oCommandsHash.Item("next")
        m_sPresCmds += "next,"
        txtRepoll.Text = m_oCommandsHash.Item("repoll")
        m_sPresCmds += "repoll,"
        txtYesNo.Text = m_oCommandsHash.Item("yesno")
        m_sPresCmds += "yesno,"
        txtGen10.Text = m_oCommandsHash.Item("gen10")
        m_sPresCmds += "gen10,"

        ' Has to run after the tables and box items exist, because it maps saved tokens through
        ' m_oCommandsHash and selects items already in the boxes.
        LoadRDPresenterSettings()
    End Sub

    Public Sub SetRDPresenterDefaults()
        For i As Integer = 0 To 4
            ' Records the same first item in m_cboVals so the duplicate check stays in step with
            ' what the boxes show.
            m_oBoxes(i).SelectedItem = m_oBoxes(i).Items(0)
            m_cboVals(i) = CStr(m_oBoxes(i).Items(0))
        Next
    End Sub

    Private Sub btnClearAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClearAll.Click
        'this method, when triggered, will reset all of the combo boxes to their defaults
        If TPMessageBox(DISPLAYTEXT("Pres-MsgClearSettings"), DISPLAYTEXT("Pres-TitleClearSettings"), MessageBoxButtons.YesNo, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1) = Windows.Forms.DialogResult.Yes Then
            SetRDPresenterDefaults()
        End If
    End Sub

    Private Sub btnDone_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDone.Click
        ' Settings are written only on this path; Cancel closes without saving.
        SaveRDPresenterSettings()
        Me.Close()
    End Sub

    Private Sub LoadRDPresenterSettings()
        'this method will load the RDPresenter settings from the XML file into the combo boxes in the form
        Dim oXMLdoc As New Xml.XmlDocument
        Dim oSettings As Xml.XmlElement
        Dim oPresenterCmds As Xml.XmlElement
        Dim sCmds() As String
        Dim i As Integer
        Dim oException As Exception

        Try
            ' Any failure to read the file shows a warning and returns before the boxes are
            ' touched.
            oXMLdoc.Load(APPDATA & "\settings.xml")
        Catch ex As Exception
            oException = ex
            TPMessageBox(APPDATA & "\settings.xml " & DISPLAYTEXT("Pres-MsgFileNotFndLoad"), DISPLAYTEXT("Pres-TitleFileNotFndLoad"), MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
            Exit Sub
        End Try

        oSettings = oXMLdoc.SelectSingleNode("settings")
        oPresenterCmds = oSettings.SelectSingleNode("rdpresentercommands")
        If Not oPresenterCmds Is Nothing Then
            ' The saved text holds five comma-separated tokens, where position i belongs to box i;
            ' for example "none,next,none,none,none" selects the text mapped to "next" in cboB8.
            sCmds = Split(oPresenterCmds.InnerText, ",")
            For i = 0 To 4
                m_oBoxes(i).SelectedItem = m_oCommandsHash.Item(sCmds(i))
                m_cboVals(i) = CStr(m_oCommandsHash.Item(sCmds(i)))
            Next
            'also populate the device id that can control the slide show
            txtDeviceID.Text = oPresenterCmds.GetAttribute("rdpresenterid")
        Else
            ' When the file has no saved commands element, every box falls back to its first item.
            SetRDPresenterDefaults()
        End If

    End Sub

    Private Sub SaveRDPresenterSettings()
        'this method will save the RDPresenterIDs into the settings XML file
        Dim oXMLdoc As New Xml.XmlDocument
        Dim oPresenterCmds As Xml.XmlElement
        Dim oSettings As Xml.XmlElement
        Dim i As Integer
        Dim oException As Exception

        ' Spaces are stripped from the device ID, so "12 34" is stored as "1234".
        m_oSettings.RDPresenterID = txtDeviceID.Text.Replace(" ", "")
        ' The timer stays on if a device ID is set or the presenter vPad option is enabled.
        If m_oSettings.RDPresenterID = "" And Not m_oSettings.PresentationSettings.EnablePresentervPad Then
            m_oPresenterTimer.Enabled = False
        Else
            m_oPresenterTimer.Enabled = True
        End If


        Try
            oXMLdoc.Load(APPDATA & "\settings.xml")
            oSettings = oXMLdoc.SelectSingleNode("settings")
        Catch ex As Exception
            oException = ex
            TPMessageBox(APPDATA & "\settings.xml " & DISPLAYTEXT("Pres-MsgFileNotFndSave"), DISPLAYTEXT("Pres-TitleFileNotFnd"), MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
            Exit Sub
        End Try

        oPresenterCmds = oSettings.SelectSingleNode("rdpresentercommands")
        ' Setting InnerText empties an existing element but keeps its attribute, which is
        ' overwritten below; a new element gets the attribute and is appended under settings.
        If Not oPresenterCmds Is Nothing Then
            oPresenterCmds.InnerText = ""
        Else
            oPresenterCmds = oXMLdoc.CreateElement("rdpresentercommands")
            oPresenterCmds.SetAttribute("rdpresenterid", txtDeviceID.Text.Replace(" ", ""))
            oSettings.AppendChild(oPresenterCmds)
        End If

        For i = 0 To 4
            ' Each box's visible text is mapped back to its token and followed by a comma.
            oPresenterCmds.InnerText += m_oFunctionHash.Item(m_oBoxes(i).Text) & ","
        Next

        ' Drops the trailing comma, leaving for example "none,next,none,none,none"; with the fixed
        ' prefix, RDPresenterCommands then carries eleven tokens.
        oPresenterCmds.InnerText = oPresenterCmds.InnerText.Remove(oPresenterCmds.InnerText.LastIndexOf(","))
        m_oSettings.RDPresenterCommands = m_sPresCmds & oPresenterCmds.InnerText

        'also set the device id that can control the slide show
        oPresenterCmds.SetAttribute("rdpresenterid", txtDeviceID.Text.Replace(" ", ""))

        ' Overwrites the whole settings file, including any other settings read in above.
        oXMLdoc.Save(APPDATA & "\settings.xml")
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

    Public Sub New()
        ' This call is required by the windows form designer.
        InitializeComponent()
        ' Alignment and localized captions are applied once at construction, before Load runs.
        RTLAlignForm(Me)
        SetFormText()
        ' Add any initialization after the InitializeComponent() call
    End Sub

    Private Sub SetFormText()

        'Set text in the form with data from the XML file with the correct language settings 

        'Labels and Buttons
        Me.lblSlides.Text = DISPLAYTEXT("Pres-Slides")
        Me.btnClearAll.Text = DISPLAYTEXT("Pres-ClearAll")
        Me.lblSelect.Text = DISPLAYTEXT("Pres-AssignBtns")
        Me.btnDone.Text = DISPLAYTEXT("Done")
        Me.btnCancel.Text = DISPLAYTEXT("Cancel")
        Me.Text = "TurningPoint - " & DISPLAYTEXT("Pres-RDPresSetup")

    End Sub

    Private Sub cbo_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboB7.SelectionChangeCommitted, cboB8.SelectionChangeCommitted, cboB9.SelectionChangeCommitted, cboB0.SelectionChangeCommitted, cboBQ.SelectionChangeCommitted
        Dim oCurrentBox As ComboBox
        Dim oBoxNum As String
        Dim nIndex As Integer

        oCurrentBox = DirectCast(sender, ComboBox)
        ' The box index comes from the last character of the box name: "7", "8" and "9" minus 7
        ' give 0 to 2, "0" gives 3, and the non-numeric "Q" gives 4, matching m_oBoxes.
        oBoxNum = oCurrentBox.Name.Substring(oCurrentBox.Name.Length - 1)
        If IsNumeric(oBoxNum) Then
            If CDbl(oBoxNum) = 0 Then
                oBoxNum = 3
            Else
                oBoxNum = CDbl(oBoxNum) - 7
            End If
        Else
            oBoxNum = 4
        End If

        If oCurrentBox.SelectedItem = oCurrentBox.Items(0) Then
            'if NotAssigned is selected, it never gets highlighted
            m_cboVals(oBoxNum) = oCurrentBox.SelectedItem.ToString
        Else
            ' Looks for the same text already recorded for any box.
            nIndex = Array.IndexOf(m_cboVals, oCurrentBox.SelectedItem.ToString)

            ' A match at this box's own index means the value was picked again and is not a
            ' conflict.
            If nIndex <> -1 AndAlso CInt(oBoxNum) <> nIndex Then
                'if the object selected is already selected on a different presenter command, the current presenter command is set to "NOT ASSIGNED".
                If TPMessageBox(DISPLAYTEXT("Pres-SwitchSet"), DISPLAYTEXT("Pres-DupSet"), MessageBoxButtons.YesNo, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1) = Windows.Forms.DialogResult.Yes Then
                    ' On Yes, the other box drops to its first item and this box keeps the new
                    ' choice.
                    m_oBoxes(nIndex).SelectedItem = m_oBoxes(nIndex).Items(0)
                    m_cboVals(nIndex) = CStr(m_oBoxes(nIndex).Items(0))
                    m_cboVals(oBoxNum) = oCurrentBox.SelectedItem.ToString
                Else 'switch back to old setting
                    ' On No, the box goes back to the text recorded before the change, and
                    ' m_cboVals stays as it was.
                    m_oBoxes(oBoxNum).SelectedItem = m_cboVals(oBoxNum)
                End If
            Else
                m_cboVals(oBoxNum) = oCurrentBox.SelectedItem.ToString
            End If

        End If
    End Sub

End Class
End Namespace
