Namespace TurningPoint
''' <summary>
''' Modal text prompt. The answer is read from ValueToReturn after the form hides.
''' </summary>
Public Class TPInputBox

    Private _ValueToReturn As String
    Private _OriginalValue As String
    Private _AllowBlank As Boolean
    Private _UserCancelled As Boolean

    ''' <summary>
    ''' Shows the form and returns the input provided. If the user cancels,
    ''' this function returns an empty string. Does NOT try to catch exceptions.
    ''' </summary>
    Public Shared Function ShowForm(ByVal Title As String, ByVal Description As String, Optional ByVal DefaultValue As String = "", Optional ByVal AllowBlank As Boolean = False) As String
        ' Returns Nothing, not an empty string, without showing anything when the title or
        ' description is missing.
        If Title Is Nothing OrElse Title = "" OrElse Description Is Nothing OrElse Description = "" Then Return Nothing
        If DefaultValue Is Nothing Then DefaultValue = ""
        Dim OBox As New TPInputBox(Title, Description, DefaultValue, AllowBlank)
        ' The buttons and Escape only hide the form; the value is read before Dispose.
        OBox.ShowDialog()
        ShowForm = OBox.ValueToReturn
        OBox.Dispose()
    End Function

    Public Sub New(ByVal Title As String, ByVal Description As String, ByVal DefaultValue As String, ByVal bAllowBlank As Boolean)

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

        Language.RTLAlignForm(Me)
        Me.Text = Title
        Me.lblDescription.Text = Description
        Me.txtInput.Text = DefaultValue
        ' Starting from the default means OK with blank text keeps the default when blanks are not
        ' allowed.
        _ValueToReturn = DefaultValue
        _OriginalValue = DefaultValue
        _AllowBlank = bAllowBlank
        Me.CancelButton = Me.btnCancel
        Me.AcceptButton = Me.btnOk

        ' Need to explicitly set this so ENTER key will acknowledge same as OK button does
        Me.btnOk.DialogResult = Windows.Forms.DialogResult.OK
        SetFormText()
        Me.txtInput.Select()

    End Sub

    Private Sub SetFormText()
        Me.btnOk.Text = DISPLAYTEXT("OK")
        Me.btnCancel.Text = DISPLAYTEXT("Cancel")
    End Sub

    Public ReadOnly Property ValueToReturn() As String
        Get
            Return _ValueToReturn
        End Get
    End Property

    Public ReadOnly Property UserCancelled() As Boolean
        Get
            Return _UserCancelled
        End Get
    End Property

    Private Sub btnOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOk.Click
        Me.ReturnInput()
    End Sub

    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.ReturnCancel()
    End Sub

    Private Sub TPInputBox_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Under Mono the OK button's DialogResult closes the form (as UserClosing) before OK's Click
        ' runs, so the typed text is taken here.
        If Me.DialogResult = DialogResult.OK Then Me.ReturnInput()
        ' Closing from the title bar counts as a cancel and clears the value.
        If e.CloseReason = CloseReason.UserClosing AndAlso Me.DialogResult <> DialogResult.OK Then _ValueToReturn = ""

        ' When blanks are not allowed, an empty result cancels the close and hides the form
        ' instead.
        If _AllowBlank = False Then
            If _ValueToReturn = Nothing OrElse _ValueToReturn = "" Then
                e.Cancel = True
                Me.Hide()
            End If
        End If
    End Sub

    Private Sub TPInputBox_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.Escape Then Me.ReturnCancel()
    End Sub

    Private Sub ReturnCancel()
        _UserCancelled = True
        ' Cancel always empties the value, even when blanks are not allowed.
        _ValueToReturn = ""
        Me.Hide()
    End Sub

    Private Sub txtInput_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtInput.KeyDown
        If e.KeyCode = Keys.Enter OrElse e.KeyCode = Keys.Return Then
            Me.ReturnInput()
        End If
    End Sub

    Private Sub ReturnInput()
        ' Blank text is taken only when AllowBlank is set; otherwise the previous value stays.
        If _AllowBlank OrElse (txtInput.Text IsNot Nothing AndAlso txtInput.Text <> "") Then
            _ValueToReturn = txtInput.Text
        End If
        Me.Hide()
    End Sub


End Class
End Namespace
