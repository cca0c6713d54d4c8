' Lets the user pick two different question slides from the active PowerPoint presentation and
' exposes the picked slides' "SlideGUID" tags. The constructor fills two combo boxes with
' identical entries, one per question slide, and each entry starts with the slide index. The
' selection handlers read that leading index back to look up the slide and store its tag. The
' caller reads LinkGUID and SlideGUID once the dialog closes with DialogResult.OK.
Imports PowerPoint = Microsoft.Office.Interop.PowerPoint

Namespace TurningPoint
Public Class frmCompareSlide
    Private m_bHasPres As Boolean = True
    ''' <summary>
    ''' Becomes True once any tagged question slide is found while the lists are filled.
    ''' </summary>
    Private m_bHasSlides As Boolean = False

#Region "Properties"
    ''' <summary>
    ''' Stays empty until an item is chosen in cboLinkSlides.
    ''' </summary>
    Private _LinkGUID As String = ""
    Public ReadOnly Property LinkGUID() As String
        Get
            Return _LinkGUID
        End Get
    End Property

    Private _SlideGUID As String = ""
    Public ReadOnly Property SlideGUID() As String
        Get
            Return _SlideGUID
        End Get
    End Property
#End Region

    Public Sub New()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        Language.RTLAlignForm(Me)
        ' Add any initialization after the InitializeComponent() call.
        'Code that reads ppt slides and associated slides
        'If student edits form text ensure these values are updated
        SetFormText()
        Dim oGUID As ArrayList
        Dim oSlideID As ArrayList
        Dim oSlide As PowerPoint.Slide
        ' An empty presentation leaves both combo boxes empty.
        If PPApp.ActivePresentation.Slides.Count > 0 Then
            oGUID = New ArrayList
            oSlideID = New ArrayList
            For Each oSlide In PPApp.ActivePresentation.Slides
                ' Only slides carrying a non-empty "SlideGUID" tag and a "SlideType" of "Q" are
                ' listed.
                If oSlide.Tags("SlideGUID") <> "" Then
                    If oSlide.Tags("SlideType") = "Q" Then
                        m_bHasSlides = True
                        ' A slide whose "TPQuestion" shape cannot be read is skipped silently, so
                        ' the form still opens.
                        Try
                            ' Each entry is the slide index, two spaces, then the question text
                            ' with tabs flattened, for example "7  What is 2+2?"; the selection
                            ' handlers depend on that leading number.
                            cboSlides.Items.Add(oSlide.SlideIndex & "  " & oSlide.Shapes("TPQuestion").TextFrame.TextRange.Text.Replace(vbVerticalTab, " ").Replace(vbTab, " "))
                            cboLinkSlides.Items.Add(oSlide.SlideIndex & "  " & oSlide.Shapes("TPQuestion").TextFrame.TextRange.Text.Replace(vbVerticalTab, " ").Replace(vbTab, " "))
                            oGUID.Add(oSlide.Tags("SlideGUID"))
                            oSlideID.Add(oSlide.SlideIndex)
                        Catch ex As Exception

                        End Try
                    End If
                End If
            Next
            oSlide = Nothing
        End If
        Try
            ' Button formatting errors are ignored so they cannot stop the dialog from appearing.
            FormatFormButtons(Me)
        Catch ex As Exception

        End Try

    End Sub
    Private Sub SetFormText()
        lblSlides.Text = DISPLAYTEXT("Compare-SecondSlide-Colon")
        lblLinkToSlide.Text = DISPLAYTEXT("Compare-FirstSlide-Colon")
        Me.Text = DISPLAYTEXT("TBar-CompLinks")
        btnOK.Text = DISPLAYTEXT("OK")
        btnCancel.Text = DISPLAYTEXT("Cancel")
    End Sub
    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        ' Check For a Comp Link Selection before Ok is Clicked
        If cboLinkSlides.SelectedIndex = -1 Or cboSlides.SelectedIndex = -1 Then
            TPMessageBox(DISPLAYTEXT("Compare-NoSelLinks"), "DraleZa", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
        Else
            ' Both lists hold the same entries in the same order, so equal indices mean the same
            ' slide was picked twice.
            If cboLinkSlides.SelectedIndex = cboSlides.SelectedIndex Then
                TPMessageBox(DISPLAYTEXT("Compare-LinkWarning"), "DraleZa", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
            Else
                ' The caller should read LinkGUID and SlideGUID only after this OK result.
                Me.DialogResult = DialogResult.OK
                Me.Close()
            End If
        End If
    End Sub
    Private Sub cboSlides_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboSlides.SelectedIndexChanged
        ' Takes the text before the first space as the slide index, so "7  What is 2+2?" gives
        ' Val("7") = 7, and stores slide 7's tag.
        _SlideGUID = PPApp.ActivePresentation.Slides(Val(Me.cboSlides.Text.Substring(0, cboSlides.Text.IndexOf(" ")))).Tags("SlideGUID")
    End Sub
    Private Sub cboLinkSlides_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboLinkSlides.SelectedIndexChanged
        _LinkGUID = PPApp.ActivePresentation.Slides(Val(Me.cboLinkSlides.Text.Substring(0, cboLinkSlides.Text.IndexOf(" ")))).Tags("SlideGUID")
    End Sub
    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        ' Cancel tells the caller to ignore any GUIDs already stored.
        Me.DialogResult = DialogResult.Cancel
        Me.Close()
    End Sub

End Class
End Namespace
