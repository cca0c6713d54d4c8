Namespace TurningPoint
Partial Public Class frmBranchingRules

    ''' <summary>
    ''' The condition chooser (m_frmAdd): lists the names of the condition templates. Returns the
    ''' index of the template picked, or -1 when nothing was picked or the chooser was cancelled.
    ''' </summary>
    Private Function showAdd() As Integer
        m_frmAdd = New Form
        m_frmAdd.Width = 260
        m_frmAdd.Height = 180
        m_frmAdd.Text = ControlModule.DISPLAYTEXT("Branch-lblCond")
        m_frmAdd.FormBorderStyle = FormBorderStyle.FixedDialog
        m_frmAdd.StartPosition = FormStartPosition.CenterParent
        m_frmAdd.MinimizeBox = False
        m_frmAdd.MaximizeBox = False
        m_frmAdd.ShowInTaskbar = False

        m_lAdd = New Label()
        m_lAdd.Text = ControlModule.DISPLAYTEXT("Branch-lblDefCond")
        m_lAdd.SetBounds(10, 10, 230, 20)

        m_lbAdd = New ListBox()
        For i As Integer = 0 To Templates.Length - 1
            m_lbAdd.Items.Add(Templates(i).sName)
        Next
        m_lbAdd.SetBounds(10, 35, 230, 60)
        AddHandler m_lbAdd.DoubleClick, AddressOf m_lbAdd_DoubleClick

        m_bAddOK = New Button()
        m_bAddCancel = New Button()
        m_bAddOK.Text = ControlModule.DISPLAYTEXT("OK")
        m_bAddCancel.Text = ControlModule.DISPLAYTEXT("Cancel")
        m_bAddOK.SetBounds(75, 105, 80, 24)
        m_bAddCancel.SetBounds(160, 105, 80, 24)
        AddHandler m_bAddOK.Click, AddressOf m_bAddOK_Click
        AddHandler m_bAddCancel.Click, AddressOf m_bAddCancel_Click

        m_frmAdd.AcceptButton = m_bAddOK
        m_frmAdd.CancelButton = m_bAddCancel
        m_frmAdd.Controls.Add(m_lAdd)
        m_frmAdd.Controls.Add(m_lbAdd)
        m_frmAdd.Controls.Add(m_bAddOK)
        m_frmAdd.Controls.Add(m_bAddCancel)
        Language.RTLAlignForm(m_frmAdd)
        m_frmAdd.ShowDialog()
        m_frmAdd.Dispose()

        Return m_lbAdd.SelectedIndex
    End Function

    ''' <summary>
    ''' The fixed operator of a template (majority: 3, equal), else none ("").
    ''' </summary>
    Private Function templateCompOp(ByVal iTemplate As Integer) As String
        If Templates(iTemplate).sCompOp = "-1" Then Return ""
        Return Templates(iTemplate).sCompOp
    End Function

    ''' <summary>
    ''' Picks the kind of condition item of the selected rule in the chooser. The condition starts
    ''' empty in that kind (answer and value unset) and keeps its logical operator; the rule's row
    ''' mirrors it (5 answer, 6 value, 7 operator, 8 template ID). Returns the template index, or
    ''' -1 when nothing was picked.
    ''' </summary>
    Private Function getRule(ByVal item As Integer) As Integer
        Dim iTemplate As Integer = showAdd()
        If iTemplate = -1 Then Return -1

        Dim iLogOp As Integer = 0
        If m_acrtCurrent(m_iLastRule).oRule Is Nothing Then
            ReDim m_acrtCurrent(m_iLastRule).oRule(item)
        ElseIf m_acrtCurrent(m_iLastRule).oRule.Length <= item Then
            ReDim Preserve m_acrtCurrent(m_iLastRule).oRule(item)
        Else
            iLogOp = m_acrtCurrent(m_iLastRule).oRule(item).iLogOp
        End If
        If m_acrtCurrent(m_iLastRule).iCount <= item Then m_acrtCurrent(m_iLastRule).iCount = item + 1
        m_acrtCurrent(m_iLastRule).oRule(item) = New CompoundRule(Templates(iTemplate).sTemplate, iTemplate, "", -1, templateCompOp(iTemplate), iLogOp)

        With lvCBRules.Items(m_iLastRule)
            .SubItems(5).Text = "-1"
            .SubItems(6).Text = "-1"
            .SubItems(7).Text = IIf(templateCompOp(iTemplate) = "", "0", templateCompOp(iTemplate))
            .SubItems(8).Text = CStr(iTemplate)
        End With
        Return iTemplate
    End Function

    ''' <summary>
    ''' Adds a rule to the selected source slide. The kind of its condition is picked in the
    ''' chooser and the rule is named after it; its destinations, answer and value start unset.
    ''' The rule being left must be complete first.
    ''' </summary>
    Private Sub bAddRule_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If cboSlides.SelectedItem Is Nothing Then Return
        Dim bEmpty As Boolean = lvCBRules.Items.Count = 0 OrElse lvCBRules.Items(0).Text = " "
        If Not bEmpty AndAlso Not ValidateLastRule() Then Return
        If bEmpty Then lvCBRules.Items.Clear()

        ' The row exists while the chooser is open: its OK writes the source slide into subitem 1.
        Dim listItem As New ListViewItem(" ")
        For i As Integer = 1 To 9
            listItem.SubItems.Add(" ")
        Next
        lvCBRules.Items.Add(listItem)
        Dim iTemplate As Integer = showAdd()
        If iTemplate = -1 Then
            listItem.Remove()
            emptyRules()
            Return
        End If

        Dim iNew As Integer = listItem.Index
        If m_acrtCurrent Is Nothing Then
            ReDim m_acrtCurrent(iNew)
        ElseIf m_acrtCurrent.Length <= iNew Then
            ReDim Preserve m_acrtCurrent(iNew)
        End If
        Dim crt As New CompoundRuleTemplate
        crt.sName = Templates(iTemplate).sName
        crt.iConditionalSlideID = CInt(Split(cboSlides.SelectedItem.ToString, " ")(0))
        crt.sTemplate = ControlModule.DISPLAYTEXT("Branch-If") & " ""^" & ControlModule.DISPLAYTEXT("Branch-lblCond") & """ " & ControlModule.DISPLAYTEXT("Branch-GoTo") & " ""^" & ControlModule.DISPLAYTEXT("Branch-SlideSelection") & """"
        crt.iTemplateID = iTemplate
        crt.iCount = 1
        ReDim crt.oRule(0)
        crt.oRule(0) = New CompoundRule(Templates(iTemplate).sTemplate, iTemplate, "", -1, templateCompOp(iTemplate), 0)
        m_acrtCurrent(iNew) = crt

        listItem.Text = crt.sName
        listItem.SubItems(1).Text = CStr(crt.iConditionalSlideID)
        listItem.SubItems(2).Text = "0"
        listItem.SubItems(3).Text = "0"
        listItem.SubItems(4).Text = crt.sTemplate
        listItem.SubItems(5).Text = "-1"
        listItem.SubItems(6).Text = "-1"
        listItem.SubItems(7).Text = IIf(templateCompOp(iTemplate) = "", "0", templateCompOp(iTemplate))
        listItem.SubItems(8).Text = CStr(iTemplate)

        m_iLastRule = iNew
        listItem.Focused = True
        listItem.Selected = True
        bDeleteRule.Enabled = True
        bRenameRule.Enabled = True
        bAndRule.Enabled = True
        bOrRule.Enabled = True
        createLabel()
        lvCBRules.Select()
    End Sub

    Private Sub bAndRule_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        addCondition(1, ControlModule.DISPLAYTEXT("CtlMod-and"))
    End Sub

    Private Sub bOrRule_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        addCondition(2, ControlModule.DISPLAYTEXT("Setup-or"))
    End Sub

    ''' <summary>
    ''' Joins one more condition to the selected rule with a logical operator (1 AND, 2 OR): the
    ''' rule's last condition placeholder is split in two around the operator word, as the loader
    ''' in cboSlides_SelectedIndexChanged builds it and saveData reads it. The new condition has no
    ''' kind yet; clicking its link picks one.
    ''' </summary>
    Private Sub addCondition(ByVal iLogOp As Integer, ByVal sWord As String)
        If lvCBRules.SelectedItems.Count = 0 OrElse isEmptyRule() Then
            ControlModule.TPMessageBox(ControlModule.DISPLAYTEXT("Branch-EmptyRule"), "TurningPoint", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
            Return
        End If
        Dim sCond As String = """^" & ControlModule.DISPLAYTEXT("Branch-lblCond") & """"
        Dim start As Integer = m_acrtCurrent(m_iLastRule).sTemplate.LastIndexOf(sCond)
        If start < 0 Then Return
        m_acrtCurrent(m_iLastRule).sTemplate = m_acrtCurrent(m_iLastRule).sTemplate.Remove(start, sCond.Length).Insert(start, sCond & " " & sWord & " " & sCond)
        Dim n As Integer = m_acrtCurrent(m_iLastRule).iCount
        ReDim Preserve m_acrtCurrent(m_iLastRule).oRule(n)
        m_acrtCurrent(m_iLastRule).oRule(n) = New CompoundRule("", -1, "", -1, "", iLogOp)
        m_acrtCurrent(m_iLastRule).iCount = n + 1
        lvCBRules.Items(m_iLastRule).SubItems(4).Text = m_acrtCurrent(m_iLastRule).sTemplate
        createLabel()
    End Sub

    ''' <summary>
    ''' Deletes the condition being edited (m_iCondition) from the selected rule: a joined condition
    ''' goes with its operator word (the next one becomes the first when the first goes); the only
    ''' condition of a rule is emptied instead. The editor closes.
    ''' </summary>
    Private Sub m_bCompoundDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim sCond As String = """^" & ControlModule.DISPLAYTEXT("Branch-lblCond") & """"
        Dim n As Integer = m_acrtCurrent(m_iLastRule).iCount
        If n > 1 AndAlso m_iCondition < n Then
            Dim sTemplate As String = m_acrtCurrent(m_iLastRule).sTemplate
            Dim pos As Integer = -1
            For i As Integer = 0 To m_iCondition
                pos = sTemplate.IndexOf(sCond, pos + 1)
            Next
            If pos >= 0 Then
                If m_iCondition = 0 Then
                    ' "^c1" and "^c2"  ->  "^c2"
                    Dim nextPos As Integer = sTemplate.IndexOf(sCond, pos + sCond.Length)
                    sTemplate = sTemplate.Remove(pos, nextPos - pos)
                Else
                    ' "^c1" and "^c2"  ->  "^c1"
                    Dim prevEnd As Integer = sTemplate.LastIndexOf(sCond, pos - 1) + sCond.Length
                    sTemplate = sTemplate.Remove(prevEnd, pos + sCond.Length - prevEnd)
                End If
                m_acrtCurrent(m_iLastRule).sTemplate = sTemplate
            End If
            For i As Integer = m_iCondition To n - 2
                m_acrtCurrent(m_iLastRule).oRule(i) = m_acrtCurrent(m_iLastRule).oRule(i + 1)
            Next
            ReDim Preserve m_acrtCurrent(m_iLastRule).oRule(n - 2)
            m_acrtCurrent(m_iLastRule).iCount = n - 1
            m_acrtCurrent(m_iLastRule).oRule(0).iLogOp = 0
            lvCBRules.Items(m_iLastRule).SubItems(4).Text = m_acrtCurrent(m_iLastRule).sTemplate
        ElseIf m_acrtCurrent(m_iLastRule).oRule IsNot Nothing AndAlso m_iCondition < m_acrtCurrent(m_iLastRule).oRule.Length Then
            m_acrtCurrent(m_iLastRule).oRule(m_iCondition) = New CompoundRule("", -1, "", -1, "", 0)
        End If
        m_bNew = False
        m_bClosing = True
        m_frmCompound.Close()
    End Sub

    ''' <summary>
    ''' Changes the kind of the condition being edited: the editor closes, the chooser picks the new
    ''' kind (the condition starts empty in it) and the editor opens again on it.
    ''' </summary>
    Private Sub m_bCompoundChange_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim item As Integer = m_iCondition
        m_bNew = False
        m_bClosing = True
        m_frmCompound.Close()
        If getRule(item) <> -1 Then
            compoundCondition(Templates(m_acrtCurrent(m_iLastRule).oRule(item).iTemplateID).sTemplate, item)
        End If
    End Sub

End Class
End Namespace
