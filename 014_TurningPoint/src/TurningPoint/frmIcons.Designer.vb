Namespace TurningPoint
Partial Class frmIcons
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso Not components Is Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents CountdownImages As System.Windows.Forms.ImageList
    Friend WithEvents AnswerNowImages As System.Windows.Forms.ImageList
    Friend WithEvents ResponseCounterImages As System.Windows.Forms.ImageList
    Friend WithEvents InsertSlide As System.Windows.Forms.ImageList
    Friend WithEvents InsertObject As System.Windows.Forms.ImageList
    Friend WithEvents Tools As System.Windows.Forms.ImageList
    Friend WithEvents Reset As System.Windows.Forms.ImageList
    Friend WithEvents Participants As System.Windows.Forms.ImageList
    Friend WithEvents MainImages As System.Windows.Forms.ImageList

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmIcons))
        Me.MainImages = New System.Windows.Forms.ImageList(Me.components)
        Me.CountdownImages = New System.Windows.Forms.ImageList(Me.components)
        Me.AnswerNowImages = New System.Windows.Forms.ImageList(Me.components)
        Me.ResponseCounterImages = New System.Windows.Forms.ImageList(Me.components)
        Me.InsertSlide = New System.Windows.Forms.ImageList(Me.components)
        Me.InsertObject = New System.Windows.Forms.ImageList(Me.components)
        Me.Tools = New System.Windows.Forms.ImageList(Me.components)
        Me.Reset = New System.Windows.Forms.ImageList(Me.components)
        Me.Participants = New System.Windows.Forms.ImageList(Me.components)
        Me.SuspendLayout()
        '
        'MainImages
        '
        Me.MainImages.ImageStream = CType(resources.GetObject("MainImages.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.MainImages.TransparentColor = System.Drawing.Color.Magenta
        Me.MainImages.Images.SetKeyName(0, "tp_2008.ico")
        Me.MainImages.Images.SetKeyName(1, "")
        Me.MainImages.Images.SetKeyName(2, "")
        Me.MainImages.Images.SetKeyName(3, "")
        Me.MainImages.Images.SetKeyName(4, "rc_small.bmp")
        Me.MainImages.Images.SetKeyName(5, "continue_session_16.ico")
        Me.MainImages.Images.SetKeyName(6, "save_session_16.ico")
        Me.MainImages.Images.SetKeyName(7, "convert_to_picture_16.ico")
        Me.MainImages.Images.SetKeyName(8, "question_mark.ico")
        Me.MainImages.Images.SetKeyName(9, "turningtalk.ico")
        '
        'CountdownImages
        '
        Me.CountdownImages.ImageStream = CType(resources.GetObject("CountdownImages.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.CountdownImages.TransparentColor = System.Drawing.Color.Magenta
        Me.CountdownImages.Images.SetKeyName(0, "BallDrop_2.bmp")
        Me.CountdownImages.Images.SetKeyName(1, "Letter_2.bmp")
        Me.CountdownImages.Images.SetKeyName(2, "Clock_2.bmp")
        Me.CountdownImages.Images.SetKeyName(3, "Hourglass_2.bmp")
        Me.CountdownImages.Images.SetKeyName(4, "Timer_2.bmp")
        Me.CountdownImages.Images.SetKeyName(5, "Candle_2.bmp")
        Me.CountdownImages.Images.SetKeyName(6, "Sunset_2.bmp")
        Me.CountdownImages.Images.SetKeyName(7, "NoVote_2.bmp")
        Me.CountdownImages.Images.SetKeyName(8, "Logo_2.bmp")
        Me.CountdownImages.Images.SetKeyName(9, "SecondHand_2.bmp")
        Me.CountdownImages.Images.SetKeyName(10, "Gemstone_2.bmp")
        '
        'AnswerNowImages
        '
        Me.AnswerNowImages.ImageStream = CType(resources.GetObject("AnswerNowImages.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.AnswerNowImages.TransparentColor = System.Drawing.Color.Magenta
        Me.AnswerNowImages.Images.SetKeyName(0, "Bevel.bmp")
        Me.AnswerNowImages.Images.SetKeyName(1, "LeftExplosion.bmp")
        Me.AnswerNowImages.Images.SetKeyName(2, "RightExplosion.bmp")
        Me.AnswerNowImages.Images.SetKeyName(3, "Scroll.bmp")
        Me.AnswerNowImages.Images.SetKeyName(4, "Bolt.bmp")
        Me.AnswerNowImages.Images.SetKeyName(5, "Prompt.bmp")
        Me.AnswerNowImages.Images.SetKeyName(6, "Moon.bmp")
        Me.AnswerNowImages.Images.SetKeyName(7, "Sun.bmp")
        Me.AnswerNowImages.Images.SetKeyName(8, "Banner.bmp")
        Me.AnswerNowImages.Images.SetKeyName(9, "Marquis.bmp")
        Me.AnswerNowImages.Images.SetKeyName(10, "Smiley.bmp")
        Me.AnswerNowImages.Images.SetKeyName(11, "Twilight.bmp")
        '
        'ResponseCounterImages
        '
        Me.ResponseCounterImages.ImageStream = CType(resources.GetObject("ResponseCounterImages.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ResponseCounterImages.TransparentColor = System.Drawing.Color.Magenta
        Me.ResponseCounterImages.Images.SetKeyName(0, "FlagPole.bmp")
        Me.ResponseCounterImages.Images.SetKeyName(1, "Meter.bmp")
        Me.ResponseCounterImages.Images.SetKeyName(2, "Bubble.bmp")
        Me.ResponseCounterImages.Images.SetKeyName(3, "Gauge.bmp")
        Me.ResponseCounterImages.Images.SetKeyName(4, "Liquid.bmp")
        Me.ResponseCounterImages.Images.SetKeyName(5, "Tube.bmp")
        '
        'InsertSlide
        '
        Me.InsertSlide.ImageStream = CType(resources.GetObject("InsertSlide.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.InsertSlide.TransparentColor = System.Drawing.Color.Magenta
        Me.InsertSlide.Images.SetKeyName(0, "VerticalSlide.bmp")
        Me.InsertSlide.Images.SetKeyName(1, "HorizontalSlide.bmp")
        Me.InsertSlide.Images.SetKeyName(2, "3DPieSlide.bmp")
        Me.InsertSlide.Images.SetKeyName(3, "DistributedPieSlide.bmp")
        Me.InsertSlide.Images.SetKeyName(4, "OffsetSlide.bmp")
        Me.InsertSlide.Images.SetKeyName(5, "DoughnutSlide.bmp")
        Me.InsertSlide.Images.SetKeyName(6, "TeamAssignment.bmp")
        Me.InsertSlide.Images.SetKeyName(7, "ParticipantLeaderBoard.bmp")
        Me.InsertSlide.Images.SetKeyName(8, "TeamLeaderBoard.bmp")
        Me.InsertSlide.Images.SetKeyName(9, "FastestResponders.bmp")
        Me.InsertSlide.Images.SetKeyName(10, "Slide.bmp")
        Me.InsertSlide.Images.SetKeyName(11, "ChannelSlide.bmp")
        Me.InsertSlide.Images.SetKeyName(12, "vPadLogIn.bmp")
        Me.InsertSlide.Images.SetKeyName(13, "FIBSlide.bmp")
        Me.InsertSlide.Images.SetKeyName(14, "EssaySlide.bmp")
        Me.InsertSlide.Images.SetKeyName(15, "DemoCompare.bmp")
        Me.InsertSlide.Images.SetKeyName(16, "M2MSlide.bmp")
        Me.InsertSlide.Images.SetKeyName(17, "ChuckIcon.gif")
        Me.InsertSlide.Images.SetKeyName(18, "balloon_icon.bmp")
        Me.InsertSlide.Images.SetKeyName(19, "horse_icon.bmp")
        Me.InsertSlide.Images.SetKeyName(20, "mvp_icon.bmp")
        Me.InsertSlide.Images.SetKeyName(21, "wager.bmp")
        Me.InsertSlide.Images.SetKeyName(22, "responses.bmp")
        Me.InsertSlide.Images.SetKeyName(23, "NumericResponse.ico")
        '
        'InsertObject
        '
        Me.InsertObject.ImageStream = CType(resources.GetObject("InsertObject.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.InsertObject.TransparentColor = System.Drawing.Color.Magenta
        Me.InsertObject.Images.SetKeyName(0, "FixedTable.bmp")
        Me.InsertObject.Images.SetKeyName(1, "RotatingTable.bmp")
        Me.InsertObject.Images.SetKeyName(2, "Rectangle.bmp")
        Me.InsertObject.Images.SetKeyName(3, "Checkmark.bmp")
        Me.InsertObject.Images.SetKeyName(4, "SmileyFace.bmp")
        Me.InsertObject.Images.SetKeyName(5, "Star.bmp")
        Me.InsertObject.Images.SetKeyName(6, "Arrow.bmp")
        Me.InsertObject.Images.SetKeyName(7, "BlinkingRectangle.bmp")
        Me.InsertObject.Images.SetKeyName(8, "CustomIndicator.bmp")
        Me.InsertObject.Images.SetKeyName(9, "StatObject.bmp")
        Me.InsertObject.Images.SetKeyName(10, "TextMessage.bmp")
        Me.InsertObject.Images.SetKeyName(11, "3d_column.ico")
        Me.InsertObject.Images.SetKeyName(12, "2d_column.ico")
        Me.InsertObject.Images.SetKeyName(13, "3d_pie.ico")
        Me.InsertObject.Images.SetKeyName(14, "2d_pie.ico")
        Me.InsertObject.Images.SetKeyName(15, "3d_doughnut.ico")
        Me.InsertObject.Images.SetKeyName(16, "2d_doughnut.ico")
        Me.InsertObject.Images.SetKeyName(17, "2d_bar.ico")
        Me.InsertObject.Images.SetKeyName(18, "respgrid.bmp")
        Me.InsertObject.Images.SetKeyName(19, "nonrespgrid.bmp")
        Me.InsertObject.Images.SetKeyName(20, "countdown_timer.ico")
        '
        'Tools
        '
        Me.Tools.ImageStream = CType(resources.GetObject("Tools.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.Tools.TransparentColor = System.Drawing.Color.Magenta
        Me.Tools.Images.SetKeyName(0, "TurningReports.bmp")
        Me.Tools.Images.SetKeyName(1, "ExportSessionData.bmp")
        Me.Tools.Images.SetKeyName(2, "ParticipantMerge.bmp")
        Me.Tools.Images.SetKeyName(3, "MergeSessions.bmp")
        Me.Tools.Images.SetKeyName(4, "ExtractParticipantList.bmp")
        Me.Tools.Images.SetKeyName(5, "ExtractPresentation.bmp")
        Me.Tools.Images.SetKeyName(6, "ExtractSessionXML.bmp")
        Me.Tools.Images.SetKeyName(7, "SendSession.bmp")
        Me.Tools.Images.SetKeyName(8, "EditSession.bmp")
        Me.Tools.Images.SetKeyName(9, "Standards.bmp")
        Me.Tools.Images.SetKeyName(10, "ComparativeLinks.bmp")
        Me.Tools.Images.SetKeyName(11, "ConditionalBranching.bmp")
        Me.Tools.Images.SetKeyName(12, "TestingPointImport.bmp")
        Me.Tools.Images.SetKeyName(13, "TurningPointParser.bmp")
        Me.Tools.Images.SetKeyName(14, "UpdateParserTemplate.bmp")
        Me.Tools.Images.SetKeyName(15, "RankingWizard.bmp")
        Me.Tools.Images.SetKeyName(16, "WebCT.bmp")
        Me.Tools.Images.SetKeyName(17, "Blackboard.bmp")
        Me.Tools.Images.SetKeyName(18, "ZalveFen.bmp")
        Me.Tools.Images.SetKeyName(19, "QuestionPoint.bmp")
        Me.Tools.Images.SetKeyName(20, "TurningPoint.bmp")
        Me.Tools.Images.SetKeyName(21, "office_2003_settings_16x16.png")
        Me.Tools.Images.SetKeyName(22, "UpgradeReceiver.bmp")
        Me.Tools.Images.SetKeyName(23, "SettingsPane.png")
        Me.Tools.Images.SetKeyName(24, "Qti.png")
        Me.Tools.Images.SetKeyName(25, "Word_doc.png")
        Me.Tools.Images.SetKeyName(26, "Xls.png")
        Me.Tools.Images.SetKeyName(27, "Xml.png")
        Me.Tools.Images.SetKeyName(28, "sakai.bmp")
        Me.Tools.Images.SetKeyName(29, "ExportCSV.ico")
        Me.Tools.Images.SetKeyName(30, "import_button.png")
        '
        'Reset
        '
        Me.Reset.ImageStream = CType(resources.GetObject("Reset.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.Reset.TransparentColor = System.Drawing.Color.Magenta
        Me.Reset.Images.SetKeyName(0, "Session.bmp")
        Me.Reset.Images.SetKeyName(1, "Slide.bmp")
        Me.Reset.Images.SetKeyName(2, "AllSlides.bmp")
        '
        'Participants
        '
        Me.Participants.ImageStream = CType(resources.GetObject("Participants.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.Participants.TransparentColor = System.Drawing.Color.Magenta
        Me.Participants.Images.SetKeyName(0, "DisplayParticipantMonitor.bmp")
        Me.Participants.Images.SetKeyName(1, "ParticipantListWizard.bmp")
        Me.Participants.Images.SetKeyName(2, "ImportParticipantList.bmp")
        Me.Participants.Images.SetKeyName(3, "EditParticipant.bmp")
        Me.Participants.Images.SetKeyName(4, "DeleteParticipantList.bmp")
        Me.Participants.Images.SetKeyName(5, "ParticipantListDisplay.ico")
        Me.Participants.Images.SetKeyName(6, "Realtime_Registration_tool.ico")
        '
        'frmIcons
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(3, 3)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Name = "frmIcons"
        Me.ShowInTaskbar = False
        Me.Text = "frmIcons"
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace
