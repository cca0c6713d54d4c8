' Shows a list of device IDs held in m_oResponseDevices.DeviceData, switching between the licensed
' and unlicensed lists with two option buttons. The constructor builds the designer controls,
' passes the form to RTLAlignForm, and then sets the captions from DISPLAYTEXT keys. Changing
' either option rebuilds the list box and shows a "no devices" label when the chosen list is
' empty.
Namespace TurningPoint
Public Class frmDevices

    Public Sub New()
        MyBase.New()
        'This call is required by the Windows Form Designer.
        InitializeComponent()
        RTLAlignForm(Me)
        'Added any initialization after the InitializeComponent() call
        SetFormText()
    End Sub

#Region " Windows Form Designer generated code "

#End Region

    Private Sub SetFormText()
        btnDone.Text = DISPLAYTEXT("Done")
        lblNo.Text = DISPLAYTEXT("Devices-NoDevs")
        optLicensed.Text = DISPLAYTEXT("Devices-Licensed")
        optUnlicensed.Text = DISPLAYTEXT("Devices-Unlicensed")
        Me.Text = "TurningPoint - " & DISPLAYTEXT("Devices-EMDevList")
    End Sub

    Private Sub btnDone_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDone.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' This runs on CheckedChanged for both buttons, so one switch can raise it twice. Clearing
    ''' first means each run rebuilds the list rather than adding to it.
    ''' </summary>
    Private Sub FillDevices(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optLicensed.CheckedChanged, optUnlicensed.CheckedChanged
        Dim i As Integer
        lstDevices.Items.Clear()
        ' BeginUpdate and EndUpdate stop the list box from repainting while the items are added.
        lstDevices.BeginUpdate()
        If optLicensed.Checked Then
            For i = 0 To m_oResponseDevices.DeviceData.DeviceIDs.Count - 1
                lstDevices.Items.Add(m_oResponseDevices.DeviceData.DeviceIDs.Item(i))
            Next i
        Else
            For i = 0 To m_oResponseDevices.DeviceData.UnlicensedDeviceIDs.Count - 1
                lstDevices.Items.Add(m_oResponseDevices.DeviceData.UnlicensedDeviceIDs.Item(i))
            Next i
        End If
        lstDevices.EndUpdate()
        ' The label shows only when the selected list has no IDs, for example when Count is 0.
        If lstDevices.Items.Count = 0 Then
            lblNo.Visible = True
        Else
            lblNo.Visible = False
        End If
    End Sub

    Private Sub Panel1_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Panel1.Paint

    End Sub
End Class
End Namespace
