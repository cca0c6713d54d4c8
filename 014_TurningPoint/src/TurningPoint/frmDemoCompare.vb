' Lets the user pair a demographic question slide with another question slide from the active
' presentation, and exposes each chosen slide's SlideGUID tag. The constructor sorts tagged
' question slides into two combo boxes, and each entry begins with the slide index. The selection
' handlers parse that index back out, look up the slide and read its GUID. btnOK_Click closes with
' OK only when both boxes have text, and the caller then reads DemoGUID and SlideGUID.
Imports Microsoft.Office.Core
Imports Microsoft.Office.Interop.PowerPoint

Namespace TurningPoint
Public Class frmDemoCompare

    Private m_bHasPres As Boolean = True
    Private m_bHasSlides As Boolean = False
    ''' <summary>
    ''' Both GUIDs start empty and change only when a selection is made in the matching combo box.
    ''' </summary>
    Private _DemoGUID As String = ""
    Private _SlideGUID As String = ""


    Public ReadOnly Property DemoGUID() As String
        Get
            Return _DemoGUID
        End Get
    End Property

    Public ReadOnly Property SlideGUID() As String
        Get
            Return _SlideGUID
        End Get
    End Property

    Public Sub New()

        ' This call is required by the Windows form designer.
        InitializeComponent()
        RTLAlignForm(Me)

        SetFormText()

        'Search for slides containing demographics
        Dim oSlide As Slide
        If PPApp.Presentations.Count > 0 Then
            m_bHasPres = True

            If PPApp.ActivePresentation.Slides.Count > 0 Then
                For Each oSlide In PPApp.ActivePresentation.Slides

                    ' Only slides that carry a SlideGUID tag and have SlideType "Q" are
                    ' considered. A slide counts as demographic when its Demographic tag is
                    ' non-empty and converts to True; otherwise it goes to the question list.
                    If oSlide.Tags("SlideGUID") <> "" Then
                        Select Case oSlide.Tags("SlideType")
                            Case "Q"
                                m_bHasSlides = True

                                If oSlide.Tags("Demographic") <> "" AndAlso CBool(oSlide.Tags("Demographic")) = True Then
                                    Try
                                        ' Entries read "index  text", with tabs and vertical tabs
                                        ' turned into spaces so each entry stays on one line. A
                                        ' slide with no TPQuestion shape throws here and is left
                                        ' out of the list.
                                        cboDemoSlides.Items.Add(oSlide.SlideIndex & "  " & oSlide.Shapes.Item("TPQuestion").TextFrame.TextRange.Text.Replace(vbVerticalTab, " ").Replace(vbTab, " "))
                                    Catch ex As Exception

                                    End Try
                                Else
                                    Try
                                        cboQuesSlides.Items.Add(oSlide.SlideIndex & "  " & oSlide.Shapes.Item("TPQuestion").TextFrame.TextRange.Text.Replace(vbVerticalTab, " ").Replace(vbTab, " "))
                                    Catch ex As Exception

                                    End Try
                                End If

                        End Select
                    End If

                Next oSlide
                oSlide = Nothing

            End If

        End If

    End Sub

    Private Sub SetFormText()
        lblDemoSlide.Text = DISPLAYTEXT("DemoComp-ChooseDemoSlide")
        lblQuesSlide.Text = DISPLAYTEXT("DemoComp-ChooseQues")

        Me.Text = DISPLAYTEXT("DemoComp")

        btnOK.Text = DISPLAYTEXT("OK")
        btnCancel.Text = DISPLAYTEXT("Cancel")

    End Sub

    'If the user hits OK
    Private Sub btnOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOK.Click
        ' Trim makes a blank or whitespace-only selection count as missing.
        If Trim(cboDemoSlides.Text) = "" OrElse Trim(cboQuesSlides.Text) = "" Then
            TPMessageBox(DISPLAYTEXT("DemoComp-MsgSpecifySlides"), "TurningPoint", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
        Else
            Me.DialogResult = Windows.Forms.DialogResult.OK
            Me.Close()
        End If
    End Sub

    Private Sub cboDemoSlides_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboDemoSlides.SelectedIndexChanged
        ' The slide index is everything before the first space; for example "12  How old are you?"
        ' gives Substring(0, 2) = "12", Val turns it into 12, and Slides.Item(12) supplies the
        ' GUID.
        _DemoGUID = PPApp.ActivePresentation.Slides.Item(Val(cboDemoSlides.Text.Substring(0, cboDemoSlides.Text.IndexOf(" ")))).Tags("SlideGUID")
    End Sub

    Private Sub cboQuesSlides_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboQuesSlides.SelectedIndexChanged
        ' Same parsing as the demographic box, but this fills SlideGUID from the chosen question
        ' slide.
        _SlideGUID = PPApp.ActivePresentation.Slides.Item(Val(cboQuesSlides.Text.Substring(0, cboQuesSlides.Text.IndexOf(" ")))).Tags("SlideGUID")
    End Sub

End Class
End Namespace
