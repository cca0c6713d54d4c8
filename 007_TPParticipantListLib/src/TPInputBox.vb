Imports System.Windows.Forms

Public Class TPInputBox

    Private _ValueToReturn As String
    Private _OriginalValue As String
    Private _AllowBlank As Boolean

    ''' <summary>
    ''' Show the form - if they say cancel then return a blank string. Can be used to get user input
    ''' </summary>
    ''' <param name="Title">Title of the form</param>
    ''' <param name="Description">Description of the form</param>
    ''' <param name="DefaultValue">The Default Value that goes in the text box, and will be returned if they say OK</param>
    ''' <param name="AllowBlank">Allow the user to have a blank string returned?</param>
    ''' <returns>returns the NEW value (can be different from DefaultValue if user changes the TextBox UI), a blank string ("Don't" or "X"-ed out to close you), or Nothing/Null if Title or Description is blank</returns>
    ''' <remarks></remarks>
    Public Shared Function ShowForm(ByVal Title As String, ByVal Description As String, Optional ByVal DefaultValue As String = "", Optional ByVal AllowBlank As Boolean = False) As String
        ' Returns Nothing without showing the form when the title or description is missing.
        If Title Is Nothing OrElse _
        Title = "" OrElse _
        Description Is Nothing OrElse _
        Description = "" Then
            Return Nothing
        End If

        If DefaultValue Is Nothing Then
            DefaultValue = ""
        End If

        Dim frminput As New TPInputBox(Title, Description, DefaultValue, AllowBlank)

        frminput.ShowDialog()

        Dim ReturnString As String = frminput.ValueToReturn

        ' ShowDialog does not dispose the form, so the value is read first and the form is
        ' released here.
        frminput.Dispose()
        Return ReturnString
    End Function

    Private Sub New(ByVal Title As String, ByVal Description As String, ByVal DefaultValue As String, ByVal bAllowBlank As Boolean)

        InitializeComponent()

        Language.RTLAlignForm(Me)
        Me.Text = Title

        lblDescription.Text = Description
        txtInput.Text = DefaultValue
        _ValueToReturn = DefaultValue
        _OriginalValue = DefaultValue
        _AllowBlank = bAllowBlank

        ' Escape clicks btnCancel and Enter clicks btnOk, so both keys also run the Click
        ' handlers.
        Me.CancelButton = btnCancel
        Me.AcceptButton = btnOk
        btnOk.DialogResult = DialogResult.OK
        SetFormText()
    End Sub

    Private Sub SetFormText()
        ' Localized captions replace the designer texts, so those are never shown.
        btnOk.Text = CStr(Language.DISPLAYTEXT("OK"))
        btnCancel.Text = CStr(Language.DISPLAYTEXT("Cancel"))
    End Sub

    Public ReadOnly Property ValueToReturn() As String
        Get
            Return _ValueToReturn
        End Get
    End Property

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOk.Click
        ReturnInput()
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        ReturnCancel()
    End Sub

    Private Sub TPInputBox_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        ' Closing from the X counts as cancel. If blank is not allowed, a blank value vetoes the
        ' close and the form is only hidden.
        ' Mono reports the close that follows OK as UserClosing too, so OK is told apart by its
        ' DialogResult.
        If e.CloseReason = CloseReason.UserClosing AndAlso Me.DialogResult <> DialogResult.OK Then
            _ValueToReturn = ""
        End If

        If _AllowBlank = False Then
            'We can not return null or blank
            If _ValueToReturn = Nothing OrElse _ValueToReturn = "" Then
                e.Cancel = True
                Me.Hide()
            End If
        End If
    End Sub

    Private Sub TPInputBox_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        If e.KeyCode = Keys.Escape Then
            ReturnCancel()
        End If
    End Sub

    'For both the ESC and the Don't button
    Private Sub ReturnCancel()
        _ValueToReturn = ""
        Me.Hide()
    End Sub

    Private Sub txtInput_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtInput.KeyDown
        If e.KeyCode = Keys.Return OrElse e.KeyCode = Keys.Enter Then
            ReturnInput()
        End If
    End Sub

    'OK or Enter key 
    Private Sub ReturnInput()
        'Allow Blank OR the string is valid
        If _AllowBlank OrElse txtInput.Text IsNot Nothing AndAlso txtInput.Text <> "" Then
            _ValueToReturn = txtInput.Text
        End If

        Me.Hide()
    End Sub

End Class
