Namespace TurningPoint
''' <summary>
''' Told before a question import goes on: how many questions the file holds, how many of each
''' type are skipped and their original numbers. OK continues the import, Cancel stops it.
''' </summary>
Public Class frmParserMsg
    Inherits System.Windows.Forms.Form

    Public Enum RespondusQType
        MultipleChoice
        MultipleResponse
        TrueFalse
        FillInBlank
        Essay
        Matching
        Algorithmic
    End Enum

    Friend WithEvents lblQuestCount As New Label
    Friend WithEvents lblSkipped As New Label
    Friend WithEvents lblHeaders As New Label
    Friend WithEvents lstSkipped As New ListBox
    Friend WithEvents lblContinue As New Label
    Friend WithEvents btnOK As New Button
    Friend WithEvents btnCancel As New Button

    Public Sub New()
        Me.Text = "TurningPoint"
        Me.FormBorderStyle = Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.StartPosition = FormStartPosition.CenterScreen
        Me.ClientSize = New Size(480, 300)
        lblQuestCount.SetBounds(12, 12, 456, 20)
        lblSkipped.SetBounds(12, 36, 456, 20)
        lblHeaders.SetBounds(12, 64, 456, 20)
        lblHeaders.Font = New Font(FontFamily.GenericMonospace, 9)
        lstSkipped.SetBounds(12, 86, 456, 130)
        lstSkipped.Font = lblHeaders.Font
        lblContinue.SetBounds(12, 222, 456, 36)
        btnOK.SetBounds(292, 264, 84, 26)
        btnCancel.SetBounds(384, 264, 84, 26)
        btnOK.Text = DISPLAYTEXT("OK")
        btnCancel.Text = DISPLAYTEXT("Cancel")
        btnOK.DialogResult = Windows.Forms.DialogResult.OK
        btnCancel.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.AcceptButton = btnOK
        Me.CancelButton = btnCancel
        Me.Controls.AddRange(New Control() {lblQuestCount, lblSkipped, lblHeaders, lstSkipped, lblContinue, btnOK, btnCancel})
    End Sub

    ''' <summary>
    ''' One line per skipped type, in the columns of lblHeaders: count, type, original numbers.
    ''' </summary>
    Public Sub SetType(ByVal QuestionType As RespondusQType, ByVal Count As Integer, ByVal Numbers As String)
        Dim sLine As String = Count.ToString.PadRight(20) & QuestionType.ToString
        lstSkipped.Items.Add(sLine.PadRight(40) & Numbers)
    End Sub
End Class
End Namespace
