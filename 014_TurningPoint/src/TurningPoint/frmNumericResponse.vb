' A dialog that collects a numeric correct answer, an optional min/max range, or both. Callers
' construct it, either empty or prefilled, then show it and read Cancel, SetCorrectAnswer,
' CorrectAnswer, Min, Max or ReturnValuesArray. The OK button and the Enter key both run
' UpdateProperties, which strips spaces, validates, stores the fields, clears Cancel and hides the
' form. A failed check shows a message and returns with the form still open and Cancel unchanged.
Namespace TurningPoint
Public Class frmNumericResponse

    ''' <summary>
    ''' Starts True and is set False only at the end of a fully validated UpdateProperties, so
    ''' hiding the form any other way reports a cancel.
    ''' </summary>
    Private _Cancel As Boolean = True
    Private _SetCorrectAnswer As Boolean = False
    Private _CorrectAnswer As String
    Private _Min As String
    Private _Max As String

    Private Sub SetFormText()

        ' Captions are looked up through DISPLAYTEXT by key and cast to String.
        Me.btnOK.Text = CType(DISPLAYTEXT("OK"), String)
        Me.btnCancel.Text = CType(DISPLAYTEXT("Cancel"), String)
        Me.lblCorrectAnswer.Text = CType(DISPLAYTEXT("NRCorrectAnswer"), String)
        Me.lblMin.Text = CType(DISPLAYTEXT("frmNumResp-Min"), String)
        Me.lblMax.Text = CType(DISPLAYTEXT("frmNumResp-Max"), String)
        Me.chkSetRange.Text = CType(DISPLAYTEXT("frmNumResp-SetRange"), String)

    End Sub

    Public ReadOnly Property Cancel() As Boolean
        Get
            Return _Cancel
        End Get
    End Property

    Public ReadOnly Property CorrectAnswer() As String
        Get
            Return _CorrectAnswer
        End Get
    End Property

    Public ReadOnly Property Min() As String
        Get
            Return _Min
        End Get
    End Property

    Public ReadOnly Property Max() As String
        Get
            Return _Max
        End Get
    End Property

    Public ReadOnly Property SetCorrectAnswer() As Boolean
        Get
            Return _SetCorrectAnswer
        End Get
    End Property

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        ' Hides without touching _Cancel, so Cancel still reads True afterwards.
        Me.Hide()
    End Sub

    Private Sub chkSetRange_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkSetRange.CheckedChanged

        ' The min and max boxes are editable only while the range box is checked. Checking it in
        ' the prefilling constructor also raises this handler.
        If chkSetRange.Checked = True Then
            Me.txtMax.Enabled = True
            Me.txtMin.Enabled = True
        Else
            Me.txtMax.Enabled = False
            Me.txtMin.Enabled = False

        End If
    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        UpdateProperties()
    End Sub

    Private Sub UpdateProperties()
        Dim maxValue As String
        Dim minValue As String

        'strip spaces
        Me.txtCorrectAnswer.Text = Me.txtCorrectAnswer.Text.Replace(" ", "")
        ' The stripped text is written back to the boxes, so the later checks and
        ' ReturnValuesArray see it. For example, "1 000" becomes "1000".
        Me.txtMin.Text = Me.txtMin.Text.Replace(" ", "")
        Me.txtMax.Text = Me.txtMax.Text.Replace(" ", "")

        ' A blank answer is allowed only with a complete, valid range, and SetCorrectAnswer is
        ' then False.
        If Me.txtCorrectAnswer.Text = "" Then
            'Blank correct value error
            _SetCorrectAnswer = False
            If chkSetRange.Checked = False Then
                TPMessageBox(DISPLAYTEXT("NumericNoData"), "TurningPoint", MessageBoxButtons.OK, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1)
                Exit Sub
            ElseIf Trim(Me.txtMin.Text) = "" OrElse Trim(Me.txtMax.Text) = "" Then
                TPMessageBox(DISPLAYTEXT("MinMaxSet"), "TurningPoint", MessageBoxButtons.OK, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1)
                Exit Sub
            ElseIf Not IsNumeric(Me.txtMin.Text) Or Not IsNumeric(Me.txtMax.Text) Then
                TPMessageBox(DISPLAYTEXT("NumericOnlyData"), "TurningPoint", MessageBoxButtons.OK, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1)
                Exit Sub
            ElseIf CType(Me.txtMin.Text, Double) > CType(Me.txtMax.Text, Double) Then
                TPMessageBox(DISPLAYTEXT("MinLessMax"), "TurningPoint", MessageBoxButtons.OK, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1)
                Exit Sub

            Else
                ' _CorrectAnswer is stored as the empty text here.
                _CorrectAnswer = Me.txtCorrectAnswer.Text
                _Min = Me.txtMin.Text
                _Max = Me.txtMax.Text
            End If
        Else
            _SetCorrectAnswer = True
            If Not IsNumeric(Me.txtCorrectAnswer.Text) Then
                TPMessageBox(DISPLAYTEXT("NumericOnlyData"), "TurningPoint", MessageBoxButtons.OK, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1)
                Exit Sub
            End If
            _CorrectAnswer = Me.txtCorrectAnswer.Text
            ' Comparing the String with 0 converts it to a number, so zero in any spelling, such
            ' as "0.00" or "-0", is stored as "0".
            If _CorrectAnswer = 0 Then _CorrectAnswer = "0"
            If chkSetRange.Checked = True Then
                minValue = Me.txtMin.Text
                maxValue = Me.txtMax.Text

                ' A non-numeric bound is reported here only when both boxes are filled. For
                ' example, min "" with max "abc" falls through to the MinMaxSet message below.
                If Not IsNumeric(minValue) OrElse Not IsNumeric(maxValue) Then
                    If Not minValue = "" AndAlso Not maxValue = "" Then
                        TPMessageBox(DISPLAYTEXT("NumericOnlyData"), "TurningPoint", MessageBoxButtons.OK, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1)
                        Exit Sub
                    End If

                End If

                If Trim(minValue) = "" OrElse Trim(maxValue) = "" Then
                    TPMessageBox(DISPLAYTEXT("MinMaxSet"), "TurningPoint", MessageBoxButtons.OK, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1)
                    Exit Sub
                ElseIf CType(minValue, Double) > CType(maxValue, Double) Then
                    TPMessageBox(DISPLAYTEXT("MinLessMax"), "TurningPoint", MessageBoxButtons.OK, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1)
                    Exit Sub
                ElseIf CType(Me.txtCorrectAnswer.Text, Double) > CType(maxValue, Double) OrElse _
                       CType(Me.txtCorrectAnswer.Text, Double) < CType(minValue, Double) Then
                    TPMessageBox(DISPLAYTEXT("NumericCorrectBounds"), "TurningPoint", MessageBoxButtons.OK, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1)
                    Exit Sub
                End If
                _Min = minValue
                _Max = maxValue
                ' Zero bounds are normalised the same way as the answer, so "0.0" is stored as
                ' "0".
                If _Min = 0 Then _Min = "0"
                If _Max = 0 Then _Max = "0"

            End If
        End If

        ' With the range unchecked, any text left in the min and max boxes is discarded.
        If chkSetRange.Checked = False Then
            _Min = Nothing
            _Max = Nothing

        End If

        ' Reached only after every check on the chosen branch has passed.
        _Cancel = False
        Me.Hide()
    End Sub

    Private Function StripTrailingChar(ByVal Value As String, ByVal str As String) As String
        ' Cuts Value at the last occurrence of str, dropping it and everything after it. For
        ' example, "1.50" with "0" gives "1.5".
        Value = Value.Remove(Value.LastIndexOf(str))
        Return Value
    End Function

    ''' <summary>
    ''' The array's shape comes from the box text and its values from the stored fields. It returns
    ''' [answer] when there is no range, [min, max] when the answer is blank, and [answer, min, max]
    ''' when all are filled. Any other combination returns Nothing.
    ''' </summary>
    Public Function ReturnValuesArray() As String()
        Dim rsval() As String
        If Not Me.txtCorrectAnswer.Text = "" AndAlso chkSetRange.Checked = False Then
            ReDim rsval(0)

            rsval(0) = _CorrectAnswer

            Return rsval
        ElseIf Me.txtCorrectAnswer.Text = "" AndAlso Not Me.txtMin.Text = "" AndAlso Not Me.txtMax.Text = "" Then
            ReDim rsval(1)

            rsval(0) = _Min
            rsval(1) = _Max

            Return rsval
        ElseIf Not Me.txtCorrectAnswer.Text = "" AndAlso Not Me.txtMin.Text = "" AndAlso Not Me.txtMax.Text = "" Then

            ReDim rsval(2)

            rsval(0) = _CorrectAnswer
            rsval(1) = _Min
            rsval(2) = _Max

            Return rsval
        End If
        Return Nothing
    End Function

    'constructor
    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Language.RTLAlignForm(Me)
        ' Captions are set after InitializeComponent, because the controls exist only from then
        ' on.
        SetFormText()
    End Sub

    Public Sub New(ByVal cval As String, ByVal minValue As String, ByVal maxValue As String)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Language.RTLAlignForm(Me)
        SetFormText()

        ' Prefills the boxes without validating; checks happen only when UpdateProperties runs.
        Me.txtCorrectAnswer.Text = cval
        Me.txtMin.Text = minValue
        Me.txtMax.Text = maxValue
        ' VB string comparison treats Nothing as "", so a missing minValue leaves the range
        ' unchecked.
        If Not minValue = "" Then
            Me.chkSetRange.Checked = True

        End If
    End Sub
    Private Sub frmNumericResponse_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        ' Enter runs the same validation and hiding path as the OK button.
        If e.KeyCode = Keys.Enter OrElse e.KeyCode = Keys.Return Then
            UpdateProperties()
        End If
    End Sub
End Class
End Namespace
