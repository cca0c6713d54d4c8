' Runs a modal challenge dialog in which the user must enter a four-digit code that matches the
' code held by m_oResponseDevices.oIPadPresHost. The constructor fills four digit combo boxes and
' caches the expected digits. Key and selection events all go to ValidateCode, which enables
' Accept only when every digit matches and otherwise moves focus forward. Accept marks the client
' authenticated. Every other way of closing marks it unauthenticated and disconnects the host in
' FormClosing, which also refreshes the presenter ribbon or menu.
Namespace TurningPoint
Public Class frmAuthentication
    ''' <summary>
    ''' Holds four elements (indices 0 to 3), one expected digit per combo box.
    ''' </summary>
    Private m_sAuthentication(3) As Integer
    ''' <summary>
    ''' Only Accept sets this to True, so FormClosing treats Deny, the close box or any other close
    ''' as a denial and disconnects.
    ''' </summary>
    Private m_bAuthenticated As Boolean = False
    Public Sub New()
        InitializeComponent()

        SetFormText()

        For sNum As Integer = 0 To 9
            Me.cmbCode1.Items.Add(sNum)
            Me.cmbCode2.Items.Add(sNum)
            Me.cmbCode3.Items.Add(sNum)
            Me.cmbCode4.Items.Add(sNum)
        Next


        ' Val reads the leading number of each code entry, so "7" becomes 7 and a non-numeric
        ' entry becomes 0.
        m_sAuthentication(0) = CInt(Val(m_oResponseDevices.oIPadPresHost.AuthenticationCode(0)))
        m_sAuthentication(1) = CInt(Val(m_oResponseDevices.oIPadPresHost.AuthenticationCode(1)))
        m_sAuthentication(2) = CInt(Val(m_oResponseDevices.oIPadPresHost.AuthenticationCode(2)))
        m_sAuthentication(3) = CInt(Val(m_oResponseDevices.oIPadPresHost.AuthenticationCode(3)))

    End Sub
    Private Sub btnDeny_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDeny.Click
        Me.DialogResult = Windows.Forms.DialogResult.No
        m_bAuthenticated = False
        Me.Close()
    End Sub
    Private Sub btnAccept_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAccept.Click
        m_bAuthenticated = True
        Me.DialogResult = Windows.Forms.DialogResult.Yes
        m_oResponseDevices.oIPadPresHost.oClient.Authenticated = True
        Me.Close()
    End Sub
    Private Function ValidateCode(ByVal SenderName As String) As Boolean
        Dim bValidated As Boolean = False
        ' An empty box means the code is incomplete, so focus moves to the next box (or to Deny
        ' after the fourth) and False is returned without changing Accept.
        If Me.cmbCode1.Text = "" OrElse Me.cmbCode2.Text = "" OrElse _
            Me.cmbCode3.Text = "" OrElse Me.cmbCode4.Text = "" Then
            Select Case SenderName.ToUpper
                Case "CMBCODE1"
                    Me.cmbCode2.Focus()
                Case "CMBCODE2"
                    Me.cmbCode3.Focus()
                Case "CMBCODE3"
                    Me.cmbCode4.Focus()
                Case "CMBCODE4"
                    Me.btnDeny.Focus()
            End Select
            Return bValidated
        End If

        ' The comparison is numeric through Val, so typed text such as "07" still matches an
        ' expected 7.
        If Val(Me.cmbCode1.Text) = Val(m_sAuthentication(0)) AndAlso _
            Val(Me.cmbCode2.Text) = Val(m_sAuthentication(1)) AndAlso _
            Val(Me.cmbCode3.Text) = Val(m_sAuthentication(2)) AndAlso _
            Val(Me.cmbCode4.Text) = Val(m_sAuthentication(3)) Then
            Me.btnAccept.TabStop = True
            Me.btnAccept.Enabled = True
            Me.btnAccept.Select()
            bValidated = True
        Else
            ' Disabling on a mismatch stops Accept from staying enabled after a correct code is
            ' edited.
            Me.btnAccept.TabStop = False
            Me.btnAccept.Enabled = False
            Select Case SenderName.ToUpper
                Case "CMBCODE1"
                    Me.cmbCode2.Focus()
                Case "CMBCODE2"
                    Me.cmbCode3.Focus()
                Case "CMBCODE3"
                    Me.cmbCode4.Focus()
                Case "CMBCODE4"
                    Me.btnDeny.Focus()
            End Select
        End If

        Return bValidated
    End Function
    Private Sub frmAuthentication_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        If Not m_bAuthenticated Then
            m_oResponseDevices.oIPadPresHost.oClient.Authenticated = False
            m_oResponseDevices.oIPadPresHost.Disconnect()
        End If

        m_bShowPresenterMenu = False
        ' When the host version is above 11, the ribbon control is invalidated; otherwise the
        ' toolbar presenter menu is shown again.
        If Val(PPApp.Version) > 11 Then
            TPRibbon.InvalidateControl("AcceptDevice")
        Else
            If Not m_oToolBarMenus Is Nothing Then
                m_oToolBarMenus.ShowHidePresenterMenu(True)
            End If
        End If
    End Sub

    Private Sub cmbCode1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles cmbCode4.KeyPress, cmbCode3.KeyPress, cmbCode2.KeyPress, cmbCode1.KeyPress
        ' Char.IsNumber rejects any other character, including Backspace, so a box can only be
        ' retyped or picked from its list.
        If Not Char.IsNumber(e.KeyChar) Then
            e.Handled = True
        End If
    End Sub
    Private Sub cmbCode1_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles cmbCode4.KeyUp, cmbCode3.KeyUp, cmbCode2.KeyUp, cmbCode1.KeyUp

        ' Selecting the text on Tab lets the next digit typed replace the existing one.
        If e.KeyCode = Keys.Tab Then
            sender.selectall()
        ElseIf (e.KeyValue >= 48 AndAlso e.KeyValue <= 57) OrElse (e.KeyValue >= 96 AndAlso e.KeyValue <= 105) Then
            ValidateCode(sender.name.ToString)
        End If

    End Sub
    Private Sub cmbCode1_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbCode4.SelectedIndexChanged, cmbCode3.SelectedIndexChanged, cmbCode2.SelectedIndexChanged, cmbCode1.SelectedIndexChanged
        ValidateCode(sender.name.ToString)
    End Sub

    Private Sub SetFormText()
        Me.Text = "TurningPoint"

        Me.lblDirections.Text = DISPLAYTEXT("ChallengeDirections")
        Me.btnAccept.Text = DISPLAYTEXT("RWW-Accept")
        Me.btnDeny.Text = DISPLAYTEXT("RWW-Deny")
    End Sub

    Private Sub frmAuthentication_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Gives focus to the first code box when the dialog opens, so typing starts there.
        Me.cmbCode1.Select()

    End Sub

End Class
End Namespace
