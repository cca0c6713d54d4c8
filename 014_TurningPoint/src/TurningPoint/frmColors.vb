' Presents a palette of 48 colour labels as a modal picker and reports the one the user clicks.
' All 48 labels share one click handler and one pair of hover handlers, which use late binding on
' the sender to read its BackColor and Tag. ShowColorDialog blocks until the form closes and then
' returns the colour stored by the click handler, while ColorIndex exposes the number read from
' the clicked label's Tag.
Namespace TurningPoint
Public Class frmColors

    Private _SelectedColor As Color
    ''' <summary>
    ''' Stays -1 until a swatch is clicked. Neither field is reset when the dialog is shown again,
    ''' so a reused instance still reports the previous pick if the user closes it without clicking.
    ''' </summary>
    Private _ColorIndex As Integer = -1

    Public ReadOnly Property SelectedColor() As Color
        Get
            Return _SelectedColor
        End Get
    End Property

    Public ReadOnly Property ColorIndex() As Integer
        Get
            Return _ColorIndex
        End Get
    End Property

    ''' <summary>
    ''' RTL alignment and the title are applied after InitializeComponent, because the form and its
    ''' controls must exist before they can be adjusted.
    ''' </summary>
    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Language.RTLAlignForm(Me)
        Call SetFormText()

    End Sub

    Private Sub SetFormText()

        Text = DISPLAYTEXT("Colors-SelectColor")

    End Sub

    ''' <summary>
    ''' ShowDialog returns only after the form closes. If the user closes the window without
    ''' picking, the result is the default Color value (Color.Empty), unless an earlier pick on this
    ''' instance is still stored.
    ''' </summary>
    Public Function ShowColorDialog() As Color

        Me.ShowDialog()
        Return _SelectedColor

    End Function

    ''' <summary>
    ''' The colour comes straight from the clicked label's BackColor, so changing a swatch's colour
    ''' in the designer changes what is returned.
    ''' </summary>
    Private Sub lblPalette1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblPalette1.Click, lblPalette2.Click, lblPalette3.Click, lblPalette4.Click, lblPalette5.Click, lblPalette6.Click, lblPalette7.Click, lblPalette8.Click, lblPalette9.Click, lblPalette10.Click, lblPalette11.Click, lblPalette12.Click, lblPalette13.Click, lblPalette14.Click, lblPalette15.Click, lblPalette16.Click, lblPalette17.Click, lblPalette18.Click, lblPalette19.Click, lblPalette20.Click, lblPalette21.Click, lblPalette22.Click, lblPalette23.Click, lblPalette24.Click, lblPalette25.Click, lblPalette26.Click, lblPalette27.Click, lblPalette28.Click, lblPalette29.Click, lblPalette30.Click, lblPalette31.Click, lblPalette32.Click, lblPalette33.Click, lblPalette34.Click, lblPalette35.Click, lblPalette36.Click, lblPalette37.Click, lblPalette38.Click, lblPalette39.Click, lblPalette40.Click, lblPalette41.Click, lblPalette42.Click, lblPalette43.Click, lblPalette44.Click, lblPalette45.Click, lblPalette46.Click, lblPalette47.Click, lblPalette48.Click

        _SelectedColor = sender.backcolor
        ' Val parses the Tag as a number, so a tag of "7" gives index 7 and non-numeric text gives
        ' 0. Closing the form here is what lets ShowColorDialog return.
        _ColorIndex = Val(sender.tag)
        Me.Close()

    End Sub

    ''' <summary>
    ''' Hover feedback switches the swatch to a flat single-line border while the pointer is over
    ''' it.
    ''' </summary>
    Private Sub color_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblPalette1.MouseEnter, lblPalette2.MouseEnter, lblPalette3.MouseEnter, lblPalette4.MouseEnter, lblPalette5.MouseEnter, lblPalette6.MouseEnter, lblPalette7.MouseEnter, lblPalette8.MouseEnter, lblPalette9.MouseEnter, lblPalette10.MouseEnter, lblPalette11.MouseEnter, lblPalette12.MouseEnter, lblPalette13.MouseEnter, lblPalette14.MouseEnter, lblPalette15.MouseEnter, lblPalette16.MouseEnter, lblPalette17.MouseEnter, lblPalette18.MouseEnter, lblPalette19.MouseEnter, lblPalette20.MouseEnter, lblPalette21.MouseEnter, lblPalette22.MouseEnter, lblPalette23.MouseEnter, lblPalette24.MouseEnter, lblPalette25.MouseEnter, lblPalette26.MouseEnter, lblPalette27.MouseEnter, lblPalette28.MouseEnter, lblPalette29.MouseEnter, lblPalette30.MouseEnter, lblPalette31.MouseEnter, lblPalette32.MouseEnter, lblPalette33.MouseEnter, lblPalette34.MouseEnter, lblPalette35.MouseEnter, lblPalette36.MouseEnter, lblPalette37.MouseEnter, lblPalette38.MouseEnter, lblPalette39.MouseEnter, lblPalette40.MouseEnter, lblPalette41.MouseEnter, lblPalette42.MouseEnter, lblPalette43.MouseEnter, lblPalette44.MouseEnter, lblPalette45.MouseEnter, lblPalette46.MouseEnter, lblPalette47.MouseEnter, lblPalette48.MouseEnter

        sender.BorderStyle = BorderStyle.FixedSingle

    End Sub

    ''' <summary>
    ''' Sets the swatch to Fixed3D on leave, whatever border style the label had before the pointer
    ''' entered.
    ''' </summary>
    Private Sub color_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblPalette1.MouseLeave, lblPalette2.MouseLeave, lblPalette3.MouseLeave, lblPalette4.MouseLeave, lblPalette5.MouseLeave, lblPalette6.MouseLeave, lblPalette7.MouseLeave, lblPalette8.MouseLeave, lblPalette9.MouseLeave, lblPalette10.MouseLeave, lblPalette11.MouseLeave, lblPalette12.MouseLeave, lblPalette13.MouseLeave, lblPalette14.MouseLeave, lblPalette15.MouseLeave, lblPalette16.MouseLeave, lblPalette17.MouseLeave, lblPalette18.MouseLeave, lblPalette19.MouseLeave, lblPalette20.MouseLeave, lblPalette21.MouseLeave, lblPalette22.MouseLeave, lblPalette23.MouseLeave, lblPalette24.MouseLeave, lblPalette25.MouseLeave, lblPalette26.MouseLeave, lblPalette27.MouseLeave, lblPalette28.MouseLeave, lblPalette29.MouseLeave, lblPalette30.MouseLeave, lblPalette31.MouseLeave, lblPalette32.MouseLeave, lblPalette33.MouseLeave, lblPalette34.MouseLeave, lblPalette35.MouseLeave, lblPalette36.MouseLeave, lblPalette37.MouseLeave, lblPalette38.MouseLeave, lblPalette39.MouseLeave, lblPalette40.MouseLeave, lblPalette41.MouseLeave, lblPalette42.MouseLeave, lblPalette43.MouseLeave, lblPalette44.MouseLeave, lblPalette45.MouseLeave, lblPalette46.MouseLeave, lblPalette47.MouseLeave, lblPalette48.MouseLeave

        sender.BorderStyle = BorderStyle.Fixed3D

    End Sub

End Class
End Namespace
