''' <summary>
''' The participant list editor's Add Field / Add Group dialog. Names are typed (fields may also be
''' picked from the known fields not yet in the list) and collected in a list; OK hands them back
''' in that order, keyed by their upper-cased name like the editor's header table. A group checked
''' in the list is included in team competition.
''' </summary>
Public Class frmAddFieldGroup

    Private m_oHeaders As Hashtable
    Private m_aCheckedGroups As ArrayList
    Private m_bGroup As Boolean
    Private m_oNewHeaders As Hashtable
    Private m_aHeaderOrder As ArrayList

    ''' <summary>
    ''' Headers: upper-cased name to displayed name of every column in the list. CheckedGroups:
    ''' upper-cased names of the groups in team competition. Kind: "field" or "group".
    ''' </summary>
    Public Sub New(ByVal Headers As Hashtable, ByVal CheckedGroups As ArrayList, ByVal Kind As String)
        InitializeComponent()

        m_oHeaders = Headers
        m_aCheckedGroups = CheckedGroups
        m_bGroup = (Kind = "group")

        Language.RTLAlignForm(Me)
        If DataMethods.ValidFields.Count = 0 Then DataMethods.FillValidFieldsHash()

        btnAdd.Text = Language.DISPLAYTEXT("Add")
        btnRemove.Text = Language.DISPLAYTEXT("plwiz-Remove")
        btnOk.Text = Language.DISPLAYTEXT("OK")
        btnCancel.Text = Language.DISPLAYTEXT("Cancel")
        lblTeam.Text = Language.DISPLAYTEXT("InfoDlg-IncludeTeam")

        If m_bGroup Then
            Me.Text = Language.DISPLAYTEXT("InfoDlg-AddGrp")
            lblName.Text = Language.DISPLAYTEXT("plwiz-CreateGrp")
            lblTeam.Visible = True
            lvNew.CheckBoxes = True
        Else
            Me.Text = Language.DISPLAYTEXT("InfoDlg-AddField")
            lblName.Text = Language.DISPLAYTEXT("plwiz-AddCustom")
            ' The known fields the list does not have yet are offered in the drop-down.
            For Each oValue As Object In DataMethods.ValidFields.Values
                If Not m_oHeaders.ContainsKey(oValue.ToString.ToUpper) Then cboName.Items.Add(oValue)
            Next
            cboName.Sorted = True
        End If
        lblTitle.Text = Me.Text
    End Sub

    ''' <summary>
    ''' The new headers, upper-cased name to displayed name; Nothing when the dialog was cancelled.
    ''' </summary>
    Public ReadOnly Property ReturnNewHeaders() As Hashtable
        Get
            Return m_oNewHeaders
        End Get
    End Property

    ''' <summary>
    ''' The upper-cased names of the new headers in the order they were listed.
    ''' </summary>
    Public ReadOnly Property ReturnHeaderOrder() As ArrayList
        Get
            Return m_aHeaderOrder
        End Get
    End Property

    ''' <summary>
    ''' Adds the typed name to the list. Returns False, after a message, when the name is taken:
    ''' Device ID, a column of the list, a name already listed, or (for a group) a known field.
    ''' </summary>
    Private Function AddName() As Boolean
        Dim sName As String = Trim(cboName.Text)
        If sName = "" Then Return True

        If sName.ToUpper = "DEVICE ID" OrElse sName.ToUpper = Language.DISPLAYTEXT("Device ID").ToString.ToUpper Then
            DataMethods.TPMessageBox("""" & sName & """ " & Language.DISPLAYTEXT(IIf(m_bGroup, "plwiz-MsgGrpUsed", "plwiz-MsgFieldUsed")), Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
            Return False
        End If

        ' A known field's own spelling is used, so it is saved as that field.
        For Each oValue As Object In DataMethods.ValidFields.Values
            If oValue.ToString.ToUpper = sName.ToUpper Then
                If m_bGroup Then
                    DataMethods.TPMessageBox(String.Format(Language.DISPLAYTEXT("InvalidGroup"), sName), Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                    Return False
                End If
                sName = oValue.ToString
                Exit For
            End If
        Next

        Dim bTaken As Boolean = m_oHeaders.ContainsKey(sName.ToUpper)
        For Each oItem As ListViewItem In lvNew.Items
            If oItem.Text.ToUpper = sName.ToUpper Then bTaken = True
        Next
        If bTaken Then
            Dim sMsg As String
            If DataMethods.m_oGroupNames.Contains(sName.ToUpper) Then
                sMsg = Language.DISPLAYTEXT("plwiz-MsgGrpExists1")
            Else
                sMsg = Language.DISPLAYTEXT("plwiz-MsgFieldExists1")
            End If
            sMsg = sMsg & " """ & sName & """. " & Language.DISPLAYTEXT(IIf(m_bGroup, "plwiz-MsgGrpExists2", "plwiz-MsgFieldExists2"))
            DataMethods.TPMessageBox(sMsg, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
            Return False
        End If

        lvNew.Items.Add(sName)
        If cboName.Items.Contains(sName) Then cboName.Items.Remove(sName)
        cboName.Text = ""
        cboName.Select()
        Return True
    End Function

    Private Sub btnAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAdd.Click
        AddName()
    End Sub

    Private Sub btnRemove_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRemove.Click
        For i As Integer = lvNew.SelectedIndices.Count - 1 To 0 Step -1
            Dim sName As String = lvNew.Items(lvNew.SelectedIndices(i)).Text
            lvNew.Items.RemoveAt(lvNew.SelectedIndices(i))
            If Not m_bGroup AndAlso DataMethods.ValidFields.ContainsValue(sName) Then cboName.Items.Add(sName)
        Next
    End Sub

    Private Sub btnOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOk.Click
        ' A name typed but not yet added counts as added.
        If Not AddName() Then Exit Sub

        m_oNewHeaders = New Hashtable
        m_aHeaderOrder = New ArrayList
        For Each oItem As ListViewItem In lvNew.Items
            m_oNewHeaders.Add(oItem.Text.ToUpper, oItem.Text)
            m_aHeaderOrder.Add(oItem.Text.ToUpper)
            If m_bGroup AndAlso oItem.Checked AndAlso Not m_aCheckedGroups.Contains(oItem.Text.ToUpper) Then
                m_aCheckedGroups.Add(oItem.Text.ToUpper)
            End If
        Next
        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        m_oNewHeaders = Nothing
        m_aHeaderOrder = Nothing
        Me.Close()
    End Sub

    Private Sub frmAddFieldGroup_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            FormatFormButtons(Me)
        Catch
        End Try
    End Sub

End Class
