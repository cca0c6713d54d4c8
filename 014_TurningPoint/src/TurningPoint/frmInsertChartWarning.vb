' Shows a yes/no warning before a chart is inserted and reports the answer through DialogResult:
' Yes gives OK and No gives Cancel. The message and button captions come from the DISPLAYTEXT
' table. A checkbox lets the user turn the warning off in the presentation settings when the form
' closes.
Option Explicit On 

Imports System

Imports PowerPointXP = Microsoft.Office.Interop.PowerPoint
Imports PowerPoint = Microsoft.Office.Interop.PowerPoint

Namespace TurningPoint
Public Class frmInsertChartWarning

    Dim oWebPadHost As WebPadHost

    Sub New()
        InitializeComponent()
        Call Language.RTLAlignForm(Me)
        SetFormText()
    End Sub

    Private Sub SetFormText()
        Dim sTitleText As String

        ' Hosts above version 11 use the "TitleContent" wording and older ones "TitleText"; the
        ' chosen wording replaces the {1} placeholder in the warning message.
        If (Val(PPApp.Version) > 11) Then
            sTitleText = DISPLAYTEXT.Item("TitleContent")
        Else
            sTitleText = DISPLAYTEXT.Item("TitleText")
        End If

        Me.Text = "TurningPoint"
        Me.Label1.Text = DISPLAYTEXT.Item("InsertChartWarning").ToString.Replace("{1}", sTitleText)
        Me.btnYes.Text = CStr(DISPLAYTEXT.Item("Slides-Yes"))
        Me.btnNo.Text = CStr(DISPLAYTEXT.Item("Slides-No"))
    End Sub

    Private Sub frmInsertChartWarning_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed

        ' This runs on every close, whichever button was used, so a checked box turns the warning
        ' off even after No; this form only ever clears the setting and never sets it back to
        ' True.
        If Me.CheckBox1.Checked = True Then
            m_oSettings.PresentationSettings.ShowInsertChartWarning = False
        End If

    End Sub

    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnNo.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub btnConvert_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnYes.Click
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

End Class
End Namespace
