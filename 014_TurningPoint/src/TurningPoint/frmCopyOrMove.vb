' Asks whether to copy or move and records the clicked button as a Byte command value, which the
' caller reads through ReturnCmdVal after the form closes. The value starts as Cancel (0), so
' closing the window without pressing a button also reports Cancel.
Namespace TurningPoint
Public Class frmCopyOrMove
    'Return values for different commands
    Private Enum CmdVals
        Cancel = 0
        Copy = 1
        Move = 2
    End Enum

    Private m_ReturnVal As Byte = CmdVals.Cancel

    Public Function ReturnCmdVal() As Byte
        Return m_ReturnVal
    End Function

    ''' <summary>
    ''' One handler serves all three buttons and tells them apart by the sender's control Name, so
    ''' the names in the Case lines must match the designer's button names.
    ''' </summary>
    Private Sub Buttons_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCopy.Click, _
        btnMove.Click, btnCancel.Click
        Select Case sender.name.ToString
            Case "btnCopy"
                m_ReturnVal = CmdVals.Copy
            Case "btnCancel"
                m_ReturnVal = CmdVals.Cancel
            Case "btnMove"
                m_ReturnVal = CmdVals.Move
        End Select
        Me.Close()

    End Sub

    Private Sub FillFormText()
        btnCopy.Text = DISPLAYTEXT("btnCopy")
        btnCancel.Text = DISPLAYTEXT("btnCancel")
        btnMove.Text = DISPLAYTEXT("btnMove")
    End Sub

    Public Sub New()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        Language.RTLAlignForm(Me)
        ' Add any initialization after the InitializeComponent() call.
        FillFormText()

    End Sub
End Class
End Namespace
