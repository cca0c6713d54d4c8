' Runs a dialog for choosing twelve chart colours, kept as a comma-separated list of colour
' indices: ten swatches lblColor1 to lblColor10, then lblColorCor and lblColorIncor, always in
' that order. The constructor or a button passes a list to FillLabels, which paints each swatch
' with GetRGB and stores the raw index text in its Tag. Clicking a swatch opens frmColors and
' overwrites that swatch's colour and Tag. Done joins the twelve Tags into ColorIndices and closes
' the form, so the property is only filled after Done.
Namespace TurningPoint
Public Class frmChartColors
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Stays empty if the form is closed any way other than Done, because only btnDone_Click
    ''' appends to it.
    ''' </summary>
    Private _Indices As String = ""
    Public ReadOnly Property ColorIndices() As String
        Get
            Return _Indices
        End Get
    End Property

    ''' <summary>
    ''' Twelve entries, matched by position to the swatches. For example, entry 11 is "10", so
    ''' GetRGB(10) gives the correct-answer swatch (0,128,0). Entry 12 is "3", so the incorrect
    ''' swatch gets (255,0,0).
    ''' </summary>
    Private m_sDefaults As String = "10,3,11,14,13,23,46,9,5,16,10,3"
    ''' <summary>
    ''' Holds the list the dialog opened with, so Undo can return to it after any number of picks or
    ''' a Defaults reset.
    ''' </summary>
    Private m_sCurInd As String

    Public Sub New(ByVal ColorIndices As String)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()
        Language.RTLAlignForm(Me)
        Me.SetFormText()

        m_sCurInd = ColorIndices
        ' An empty list falls back to the defaults. A non-empty list must still have at least
        ' twelve comma-separated entries, or FillLabels throws when it indexes past the end of the
        ' split array.
        If ColorIndices <> "" Then

            FillLabels(m_sCurInd)

        Else

            FillLabels(m_sDefaults)

        End If

        ' A failure while styling the buttons is swallowed so the dialog still opens with its
        ' colours filled.
        Try
            ControlModule.FormatFormButtons(Me)
        Catch ex As Exception

        End Try
    End Sub

    Private Sub SetFormText()
        btnDone.Text = DISPLAYTEXT("Done")
        Button2.Text = DISPLAYTEXT("Colors-Defaults")
        btnUndo.Text = DISPLAYTEXT("Colors-Undo")
        lblInCortxt.Text = DISPLAYTEXT("Colors-Incorrect")
        lblCorrtxt.Text = DISPLAYTEXT("Colors-Correct")
        Me.Text = DISPLAYTEXT("Colors-SetColors")

    End Sub

    ''' <summary>
    ''' One handler serves all twelve swatches and uses the late-bound sender to set the clicked
    ''' label. A ColorIndex of -1 or below means nothing was picked, so the swatch keeps its colour
    ''' and Tag. The Tag here becomes an Integer, while FillLabels stores a String; btnDone_Click
    ''' calls ToString, so both give the same text.
    ''' </summary>
    Private Sub lblAnswers_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblColor9.Click, lblColor8.Click, lblColor7.Click, lblColor6.Click, lblColor5.Click, lblColor4.Click, lblColor3.Click, lblColor2.Click, lblColor10.Click, lblColor1.Click, lblColorIncor.Click, lblColorCor.Click
        Dim oColorForm As New frmColors
        oColorForm.ShowDialog()
        If oColorForm.ColorIndex > -1 Then
            sender.backcolor = oColorForm.SelectedColor
            sender.tag = oColorForm.ColorIndex
        End If
        oColorForm.Dispose()
        oColorForm = Nothing
    End Sub

    ''' <summary>
    ''' Maps a colour index to a fixed RGB colour. Some colours have two indices, for example 5 and
    ''' 32 both give (0,0,255). Indices with no Case, such as 0, 17 to 24 or anything above 56, fall
    ''' out of the Select and return the default Color value.
    ''' </summary>
    Private Function GetRGB(ByVal ColorIndex As Integer) As System.Drawing.Color

        Select Case ColorIndex
            Case 1
                'Black
                Return System.Drawing.Color.FromArgb(0, 0, 0)
            Case 2
                'White
                Return System.Drawing.Color.FromArgb(255, 255, 255)
            Case 3
                'Red
                Return System.Drawing.Color.FromArgb(255, 0, 0)
            Case 4
                'Lime
                Return System.Drawing.Color.FromArgb(0, 255, 0)
            Case 5, 32
                'Blue
                Return System.Drawing.Color.FromArgb(0, 0, 255)
            Case 6, 27
                'Yellow
                Return System.Drawing.Color.FromArgb(255, 255, 0)
            Case 7, 26
                'Magenta
                Return System.Drawing.Color.FromArgb(255, 0, 255)
            Case 8, 28
                'Cyan
                Return System.Drawing.Color.FromArgb(0, 255, 255)
            Case 9, 30
                'Dark red
                Return System.Drawing.Color.FromArgb(128, 0, 0)
            Case 10
                'Dark green
                Return System.Drawing.Color.FromArgb(0, 128, 0)
            Case 11, 25
                'Dark blue
                Return System.Drawing.Color.FromArgb(0, 0, 128)
            Case 12
                'Dark yellow
                Return System.Drawing.Color.FromArgb(128, 128, 0)
            Case 13, 29
                'Dark magenta
                Return System.Drawing.Color.FromArgb(128, 0, 128)
            Case 14, 31
                'Dark cyan
                Return System.Drawing.Color.FromArgb(0, 128, 128)
            Case 15
                'Gray-25%
                Return System.Drawing.Color.FromArgb(192, 192, 192)
            Case 16
                'Gray-50%
                Return System.Drawing.Color.FromArgb(128, 128, 128)
            Case 33
                'Sky Blue
                Return System.Drawing.Color.FromArgb(0, 204, 255)
            Case 34
                'Pale Turquoise
                Return System.Drawing.Color.FromArgb(204, 255, 255)
            Case 35
                'Pale Green
                Return System.Drawing.Color.FromArgb(204, 255, 204)
            Case 36
                'Pale Yellow
                Return System.Drawing.Color.FromArgb(255, 255, 153)
            Case 37
                'Pale Blue
                Return System.Drawing.Color.FromArgb(153, 204, 255)
            Case 38
                'Pale Pink
                Return System.Drawing.Color.FromArgb(255, 153, 204)
            Case 39
                'Pale Purple
                Return System.Drawing.Color.FromArgb(204, 153, 255)
            Case 40
                'Pale Tan
                Return System.Drawing.Color.FromArgb(255, 204, 153)
            Case 41
                'Bright blue
                Return System.Drawing.Color.FromArgb(51, 102, 255)
            Case 42
                'Turquoise
                Return System.Drawing.Color.FromArgb(51, 204, 204)
            Case 43
                'Bright green
                Return System.Drawing.Color.FromArgb(153, 204, 0)
            Case 44
                'Gold
                Return System.Drawing.Color.FromArgb(255, 204, 0)
            Case 45
                'Amber
                Return System.Drawing.Color.FromArgb(255, 153, 0)
            Case 46
                'Orange
                Return System.Drawing.Color.FromArgb(255, 102, 0)
            Case 47
                'Blue-gray
                Return System.Drawing.Color.FromArgb(102, 102, 153)
            Case 48
                'Gray-40%
                Return System.Drawing.Color.FromArgb(150, 150, 150)
            Case 49
                'Dark teal
                Return System.Drawing.Color.FromArgb(0, 51, 102)
            Case 50
                'Sea green
                Return System.Drawing.Color.FromArgb(51, 153, 102)
            Case 51
                'Dark green
                Return System.Drawing.Color.FromArgb(0, 51, 0)
            Case 52
                'Olive green
                Return System.Drawing.Color.FromArgb(51, 51, 0)
            Case 53
                'Brown
                Return System.Drawing.Color.FromArgb(153, 51, 0)
            Case 54
                'Plum
                Return System.Drawing.Color.FromArgb(153, 51, 102)
            Case 55
                'Indigo
                Return System.Drawing.Color.FromArgb(51, 51, 153)
            Case 56
                'Gray-80%
                Return System.Drawing.Color.FromArgb(51, 51, 51)
        End Select

    End Function

    ''' <summary>
    ''' The Tag order here must match the CI positions in FillLabels, or colours would move between
    ''' swatches on the next open. Every swatch must hold a Tag, which FillLabels guarantees.
    ''' </summary>
    Private Sub btnDone_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDone.Click

        'Done click, build the color info and close form
        _Indices &= lblColor1.Tag.ToString & ","
        _Indices &= lblColor2.Tag.ToString & ","
        _Indices &= lblColor3.Tag.ToString & ","
        _Indices &= lblColor4.Tag.ToString & ","
        _Indices &= lblColor5.Tag.ToString & ","
        _Indices &= lblColor6.Tag.ToString & ","
        _Indices &= lblColor7.Tag.ToString & ","
        _Indices &= lblColor8.Tag.ToString & ","
        _Indices &= lblColor9.Tag.ToString & ","
        _Indices &= lblColor10.Tag.ToString & ","
        _Indices &= lblColorCor.Tag.ToString & ","
        _Indices &= lblColorIncor.Tag.ToString

        Me.Close()

    End Sub

    ''' <summary>
    ''' Val reads the leading number of each entry and ignores spaces; text with no number gives 0,
    ''' which GetRGB does not map. The Tag keeps the entry exactly as split. For example, "10, 3"
    ''' yields " 3": the swatch shows red, and btnDone_Click writes " 3" back unchanged.
    ''' </summary>
    Private Sub FillLabels(ByVal ColorIndices As String)

        Dim CI() As String

        CI = Split(ColorIndices, ",")


        lblColor1.BackColor = GetRGB(CInt(Val(CI(0))))
        lblColor1.Tag = CI(0)

        lblColor2.BackColor = GetRGB(CInt(Val(CI(1))))
        lblColor2.Tag = CI(1)

        lblColor3.BackColor = GetRGB(CInt(Val(CI(2))))
        lblColor3.Tag = CI(2)

        lblColor4.BackColor = GetRGB(CInt(Val(CI(3))))
        lblColor4.Tag = CI(3)

        lblColor5.BackColor = GetRGB(CInt(Val(CI(4))))
        lblColor5.Tag = CI(4)

        lblColor6.BackColor = GetRGB(CInt(Val(CI(5))))
        lblColor6.Tag = CI(5)

        lblColor7.BackColor = GetRGB(CInt(Val(CI(6))))
        lblColor7.Tag = CI(6)

        lblColor8.BackColor = GetRGB(CInt(Val(CI(7))))
        lblColor8.Tag = CI(7)

        lblColor9.BackColor = GetRGB(CInt(Val(CI(8))))
        lblColor9.Tag = CI(8)

        lblColor10.BackColor = GetRGB(CInt(Val(CI(9))))
        lblColor10.Tag = CI(9)

        lblColorCor.BackColor = GetRGB(CInt(Val(CI(10))))
        lblColorCor.Tag = CI(10)

        lblColorIncor.BackColor = GetRGB(CInt(Val(CI(11))))
        lblColorIncor.Tag = CI(11)

    End Sub

    Private Sub btnUndo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnUndo.Click

        ' Restores the colours the dialog opened with and discards every pick made since.
        If m_sCurInd <> "" Then FillLabels(m_sCurInd) Else FillLabels(m_sDefaults)

    End Sub

    ''' <summary>
    ''' Resets every swatch to the defaults. It leaves m_sCurInd untouched, so Undo can still return
    ''' to the colours the dialog opened with.
    ''' </summary>
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click

        FillLabels(m_sDefaults)

    End Sub

    ''' <summary>
    ''' Moves the single shared highlight label 2 pixels up and left of the hovered series swatch so
    ''' it frames that swatch. Only one series swatch can be highlighted at a time.
    ''' </summary>
    Private Sub lblColor1_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblColor2.MouseEnter, lblColor1.MouseEnter, lblColor10.MouseEnter, lblColor9.MouseEnter, lblColor8.MouseEnter, lblColor7.MouseEnter, lblColor6.MouseEnter, lblColor5.MouseEnter, lblColor4.MouseEnter, lblColor3.MouseEnter

        lblHighlight1.Top = sender.top - 2
        lblHighlight1.Left = sender.left - 2
        lblHighlight1.Visible = True

    End Sub

    ''' <summary>
    ''' Hides the frame when the pointer leaves any series swatch; the next MouseEnter places it
    ''' again.
    ''' </summary>
    Private Sub lblColor1_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblColor9.MouseLeave, lblColor8.MouseLeave, lblColor7.MouseLeave, lblColor6.MouseLeave, lblColor5.MouseLeave, lblColor4.MouseLeave, lblColor3.MouseLeave, lblColor2.MouseLeave, lblColor10.MouseLeave, lblColor1.MouseLeave
        lblHighlight1.Visible = False
    End Sub

    ''' <summary>
    ''' Uses a second highlight label, so the correct and incorrect swatches are framed apart from
    ''' the series swatches, again offset by 2 pixels.
    ''' </summary>
    Private Sub lblColorCor_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblColorIncor.MouseEnter, lblColorCor.MouseEnter

        lblHighlight2.Top = sender.top - 2
        lblHighlight2.Left = sender.left - 2
        lblHighlight2.Visible = True

    End Sub

    ''' <summary>
    ''' Hides the answer-swatch frame when the pointer leaves either the correct or the incorrect
    ''' swatch.
    ''' </summary>
    Private Sub lblColorCor_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblColorIncor.MouseLeave, lblColorCor.MouseLeave
        lblHighlight2.Visible = False
    End Sub

End Class
End Namespace
