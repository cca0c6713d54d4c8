Imports Microsoft.Office.Core
Imports System.Management
Imports Microsoft.Win32
Imports Microsoft.Office.Interop
Imports System.Windows.Forms

Imports System.Threading

Namespace TurningPoint
Partial Class ToolBarMenus
    Inherits Object

#Region "TP Automation Toolbar Declarations"
    ''' <summary>
    ''' Every control in this class is held in a class-level WithEvents field. The field keeps the
    ''' COM wrapper for the button reachable, so its Click handler keeps firing for as long as this
    ''' object lives. A button kept only in a local variable can be collected, and its events then
    ''' stop. Assigning a new button to a field moves any Handles clauses onto the new object, and
    ''' assigning Nothing detaches them.
    ''' </summary>
    Private WithEvents btnExportSess As Microsoft.Office.Core.CommandBarButton 'Export Session
    ''' <summary>
    ''' Each field here starts as Nothing and stays Nothing until a control is assigned to it. Until
    ''' then, reading or setting a property through it throws NullReferenceException, which is the
    ''' same risk the DemoteItemsVisible setter at the end of this class runs.
    ''' </summary>
    Private WithEvents btnMergeSess As Microsoft.Office.Core.CommandBarButton 'Merge sessions
    ''' <summary>
    ''' btnExtractPList, btnExtractPPT and btnExtractXML are three separate fields, so each raises
    ''' Click on its own. Because all three share the CommandBarButton type, one handler could still
    ''' list all three in a single Handles clause.
    ''' </summary>
    Private WithEvents btnExtractPList As Microsoft.Office.Core.CommandBarButton
    Private WithEvents btnExtractPPT As Microsoft.Office.Core.CommandBarButton
    Private WithEvents btnExtractXML As Microsoft.Office.Core.CommandBarButton
    ''' <summary>
    ''' A CommandBarButton Click passes the clicked button as Ctrl together with a ByRef
    ''' CancelDefault flag. A handler shared by several of these fields can use Ctrl to tell which
    ''' entry was pressed.
    ''' </summary>
    Private WithEvents btnSendSess As Microsoft.Office.Core.CommandBarButton

    ''' <summary>
    ''' The Help entry is declared with the same type and modifiers as the export and merge buttons
    ''' above it. Its Click arrives through the same CommandBarButton event as theirs.
    ''' </summary>
    Private WithEvents btnHelp As Microsoft.Office.Core.CommandBarButton 'Help display
#End Region

#Region "TurningPoint - Participant Mgmt & Response Processing Toolbar Declarations"
    ''' <summary>
    ''' The buttons in this group are all Private except btnDemoteSlide at the end. Code outside
    ''' this class can reach only that one, through this object.
    ''' </summary>
    Private WithEvents btnEditSess As Microsoft.Office.Core.CommandBarButton
    Private WithEvents btnPartMerge As Microsoft.Office.Core.CommandBarButton
    Private WithEvents btnExportCSV As Microsoft.Office.Core.CommandBarButton
    Private WithEvents btnUpgrade As Microsoft.Office.Core.CommandBarButton
    ''' <summary>
    ''' The three reset entries, for the session, all slides and one slide, are separate fields.
    ''' Each can be wired to its own handler, so no handler has to inspect Ctrl to find out which
    ''' reset was asked for.
    ''' </summary>
    Private WithEvents btnResetSession As Microsoft.Office.Core.CommandBarButton
    Private WithEvents btnResetAllSlides As Microsoft.Office.Core.CommandBarButton
    Private WithEvents btnResetSlide As Microsoft.Office.Core.CommandBarButton
    ''' <summary>
    ''' Like the other Private buttons, btnSave can be assigned or read only by code inside this
    ''' partial class, in any of its files.
    ''' </summary>
    Private WithEvents btnSave As Microsoft.Office.Core.CommandBarButton
    ''' <summary>
    ''' This button is Public, unlike most buttons here, so other classes can read or replace it.
    ''' Replacing it moves any handlers declared with Handles in this class onto the new object, and
    ''' the old button no longer raises them here.
    ''' </summary>
    Public WithEvents btnDemoteSlide As Microsoft.Office.Core.CommandBarButton
#End Region

#Region "TurningPoint - benchmark Session Designer"
    ''' <summary>
    ''' A #Region only groups lines for the editor and changes nothing when the code compiles or
    ''' runs. Moving a field from one region to another leaves its behaviour unchanged.
    ''' </summary>
    Private WithEvents btnContSession As Microsoft.Office.Core.CommandBarButton
#End Region

#Region "TurningPoint - Vertical Bar Text Slide Dialog Box Toolbar Declarations"
    ''' <summary>
    ''' These chart style fields run parallel to the slide summary group (btnSSVertical and on) and
    ''' the chart default group (btnCVertical and on). Each set has its own fields, so wiring one
    ''' set does not wire the others.
    ''' </summary>
    Private WithEvents btnVertical As Microsoft.Office.Core.CommandBarButton
    Private WithEvents btnHorizontal As Microsoft.Office.Core.CommandBarButton
    Private WithEvents btn3D As Microsoft.Office.Core.CommandBarButton
    Private WithEvents btnD3D As Microsoft.Office.Core.CommandBarButton
    Private WithEvents btnOffset As Microsoft.Office.Core.CommandBarButton
    Private WithEvents btnDoughnut As Microsoft.Office.Core.CommandBarButton
    Private WithEvents btnResponsesOnly As Microsoft.Office.Core.CommandBarButton
    ''' <summary>
    ''' btnResponsesOnly and btnResponsesOnlyChart are distinct fields. A Handles clause naming one
    ''' of them does not fire for the other.
    ''' </summary>
    Private WithEvents btnResponsesOnlyChart As Microsoft.Office.Core.CommandBarButton
#End Region

#Region "TurningPoint - Team Toolbar Declarations"
    ''' <summary>
    ''' The five team fields share this region but nothing else binds them together. Each is
    ''' assigned and hooked on its own.
    ''' </summary>
    Private WithEvents btnTeamAssign As Microsoft.Office.Core.CommandBarButton
    Private WithEvents btnPartBoard As Microsoft.Office.Core.CommandBarButton
    Private WithEvents btnWagerSlide As Microsoft.Office.Core.CommandBarButton
    Private WithEvents btnTeamBoard As Microsoft.Office.Core.CommandBarButton
    Private WithEvents btnTeamMVP As Microsoft.Office.Core.CommandBarButton
#End Region

#Region "TurningPoint - YN Question Type Toolbar Declarations"
    ''' <summary>
    ''' Every WithEvents field makes Visual Basic generate a hidden property with a setter. That
    ''' setter removes handlers from the old object and adds them to the new one, and this applies
    ''' to each of the many entries in this group.
    ''' </summary>
    Private WithEvents btnYN As Microsoft.Office.Core.CommandBarButton
    Private WithEvents btnTF As Microsoft.Office.Core.CommandBarButton
    Private WithEvents btnYNA As Microsoft.Office.Core.CommandBarButton
    Private WithEvents btnL4 As Microsoft.Office.Core.CommandBarButton
    Private WithEvents btnL5 As Microsoft.Office.Core.CommandBarButton
    Private WithEvents btnL7 As Microsoft.Office.Core.CommandBarButton
    ''' <summary>
    ''' btnG2 through btnG10 are numbered fields, not an array, because a WithEvents variable cannot
    ''' be declared as an array. Each control that must raise events into this class needs a named
    ''' field like these.
    ''' </summary>
    Private WithEvents btnG2 As Microsoft.Office.Core.CommandBarButton
    Private WithEvents btnG3 As Microsoft.Office.Core.CommandBarButton
    Private WithEvents btnG4 As Microsoft.Office.Core.CommandBarButton
    Private WithEvents btnG5 As Microsoft.Office.Core.CommandBarButton
    Private WithEvents btnG6 As Microsoft.Office.Core.CommandBarButton
    Private WithEvents btnG7 As Microsoft.Office.Core.CommandBarButton
    Private WithEvents btnG8 As Microsoft.Office.Core.CommandBarButton
    Private WithEvents btnG9 As Microsoft.Office.Core.CommandBarButton
    Private WithEvents btnG10 As Microsoft.Office.Core.CommandBarButton
    Private WithEvents btnAnalogy As Microsoft.Office.Core.CommandBarButton
    Private WithEvents btnWordScramble As Microsoft.Office.Core.CommandBarButton
    Private WithEvents btnLogIn As Microsoft.Office.Core.CommandBarButton
    Private WithEvents btnFillInBlank As Microsoft.Office.Core.CommandBarButton
    Private WithEvents btnNumericResponse As Microsoft.Office.Core.CommandBarButton
    Private WithEvents btnEssay As Microsoft.Office.Core.CommandBarButton
    ''' <summary>
    ''' btnM2M ends this group. An entry added here needs its own field and its own Handles clause
    ''' or AddHandler before its clicks reach this class.
    ''' </summary>
    Private WithEvents btnM2M As Microsoft.Office.Core.CommandBarButton
#End Region

#Region "TurningPoint - Slide Summary Toolbar Declarations"
    ''' <summary>
    ''' These five summary fields mirror the first five chart style fields, but no field is shared
    ''' between the two groups. Assigning one group leaves the other as it was.
    ''' </summary>
    Private WithEvents btnSSVertical As Microsoft.Office.Core.CommandBarButton
    Private WithEvents btnSSHorizontal As Microsoft.Office.Core.CommandBarButton
    Private WithEvents btnSS3D As Microsoft.Office.Core.CommandBarButton
    Private WithEvents btnSSD3D As Microsoft.Office.Core.CommandBarButton
    Private WithEvents btnSSOffset As Microsoft.Office.Core.CommandBarButton
#End Region

#Region "TurningPoint - Parser Toolbar Declarations"
    ''' <summary>
    ''' Each field in this group is declared with the same CommandBarButton type. A single handler
    ''' may serve several of them, and Ctrl in the Click event then tells them apart.
    ''' </summary>
    Private WithEvents btnQTIParser As Microsoft.Office.Core.CommandBarButton
    Private WithEvents btnWordParser As Microsoft.Office.Core.CommandBarButton
    Private WithEvents btnExcelParser As Microsoft.Office.Core.CommandBarButton
    Private WithEvents btnXMLParser As Microsoft.Office.Core.CommandBarButton
    Private WithEvents btnQPParser As Microsoft.Office.Core.CommandBarButton
    Private WithEvents btnTXLTImp As Microsoft.Office.Core.CommandBarButton
    ''' <summary>
    ''' btnUpdateParser sits with the parser buttons, but as a field it is independent of them.
    ''' </summary>
    Private WithEvents btnUpdateParser As Microsoft.Office.Core.CommandBarButton
#End Region

#Region "TurningPoint - Ranking Toolbar Declarations"
    ''' <summary>
    ''' The one-button regions from here on each hold a single field. The region label is the only
    ''' grouping they have.
    ''' </summary>
    Private WithEvents btnRanking As Microsoft.Office.Core.CommandBarButton
#End Region

#Region "TurningPoint - Question Mark Toolbar Declarations"
    Private WithEvents btnQMark As Microsoft.Office.Core.CommandBarButton
#End Region

#Region "TurningPoint - Picture Slide Toolbar Declarations"
    Private WithEvents btnPicSlide As Microsoft.Office.Core.CommandBarButton
#End Region

#Region "TurningPoint - Response Device Wizard Toolbar Declarations"
    Private WithEvents btnRespDeviceWiz As Microsoft.Office.Core.CommandBarButton
#End Region

#Region "TurningPoint - Settings Toolbar Declarations"
    Private WithEvents btnSettings As Microsoft.Office.Core.CommandBarButton
#End Region

#Region "TurningPoint - Accept Device Toolbar Declarations"
    Private WithEvents btnAcceptDevice As Microsoft.Office.Core.CommandBarButton
#End Region

#Region "TurningPoint - Countdown Toolbar Declarations"
    Private WithEvents btnCountdown As Microsoft.Office.Core.CommandBarButton
#End Region

#Region "TurningPoint - non-Response Slide Toolbar Declarations"
#Region "TurningPoint - Response Grid Label Toolbar Declarations"
    ''' <summary>
    ''' Nested regions, as here, only affect how the editor folds the text. The two grid fields
    ''' behave like any other field in this class.
    ''' </summary>
    Private WithEvents btnResponseGrid As Microsoft.Office.Core.CommandBarButton
#End Region

#Region "TurningPoint - non-Response Grid Label Toolbar Declarations"
    Private WithEvents btnNonResponseGrid As Microsoft.Office.Core.CommandBarButton
#End Region
#End Region

#Region "TurningPoint - Animations Toolbar Declarations"
#Region "Bevel Animations"
    ''' <summary>
    ''' The animation fields below fall into many small regions. Visual Basic treats them all as
    ''' plain class-level fields in one flat list.
    ''' </summary>
    Private WithEvents btnBevel As Microsoft.Office.Core.CommandBarButton
#End Region

#Region "Explode Type Animations"
    Private WithEvents btnLExplosion As Microsoft.Office.Core.CommandBarButton
    Private WithEvents btnRExplosion As Microsoft.Office.Core.CommandBarButton
#End Region

#Region "Scroll Type Animations"
    Private WithEvents btnScroll As Microsoft.Office.Core.CommandBarButton
#End Region

#Region "Creative Animations"
    Private WithEvents btnBolt As Microsoft.Office.Core.CommandBarButton
    Private WithEvents btnPrompt As Microsoft.Office.Core.CommandBarButton
    Private WithEvents btnMoon As Microsoft.Office.Core.CommandBarButton
    Private WithEvents btnSun As Microsoft.Office.Core.CommandBarButton
    Private WithEvents btnBanner As Microsoft.Office.Core.CommandBarButton
    Private WithEvents btnMarquis As Microsoft.Office.Core.CommandBarButton
    Private WithEvents btnSmiley As Microsoft.Office.Core.CommandBarButton
    ''' <summary>
    ''' btnTwilight closes the group of eight creative animation fields. Each one holds one control.
    ''' </summary>
    Private WithEvents btnTwilight As Microsoft.Office.Core.CommandBarButton
#End Region

#Region "Ball Drop Animation"
    Private WithEvents btnBallDrop As Microsoft.Office.Core.CommandBarButton
#End Region

#Region "Letter Logo Animations"
    Private WithEvents btnLetter As Microsoft.Office.Core.CommandBarButton
#End Region

#Region "Time Countdown Animations"
    Private WithEvents btnClock As Microsoft.Office.Core.CommandBarButton
    Private WithEvents btnHourglass As Microsoft.Office.Core.CommandBarButton
    ''' <summary>
    ''' The three time countdown fields are separate from btnCountdown further up. Setting any one
    ''' of them changes nothing in the others.
    ''' </summary>
    Private WithEvents btnTimer As Microsoft.Office.Core.CommandBarButton
#End Region

#Region "Candle Burn Down Animations"
    Private WithEvents btnCandle As Microsoft.Office.Core.CommandBarButton
#End Region

#Region "Sunset Animations"
    Private WithEvents btnSunset As Microsoft.Office.Core.CommandBarButton
#End Region

#Region "No Vote Animations"
    Private WithEvents btnNoVote As Microsoft.Office.Core.CommandBarButton
#End Region

#Region "TurningPoint Logo Animations"
    Private WithEvents btnTPLogo As Microsoft.Office.Core.CommandBarButton
#End Region

#Region "Thermometer Animations"
    Private WithEvents btnSecondHand As Microsoft.Office.Core.CommandBarButton
    Private WithEvents btnGemstone As Microsoft.Office.Core.CommandBarButton
    Private WithEvents btnFlagPole As Microsoft.Office.Core.CommandBarButton
#End Region

#Region "Gauge Animations"
    Private WithEvents btnMeter As Microsoft.Office.Core.CommandBarButton
#End Region

#Region "Tube Animations"
    Private WithEvents btnBubble As Microsoft.Office.Core.CommandBarButton
    Private WithEvents btnGuage As Microsoft.Office.Core.CommandBarButton
    Private WithEvents btnLiquid As Microsoft.Office.Core.CommandBarButton
    ''' <summary>
    ''' btnTube closes the animation group.
    ''' </summary>
    Private WithEvents btnTube As Microsoft.Office.Core.CommandBarButton
#End Region
#End Region

#Region "TurningPoint - PPT Table Options Toolbar Declarations"
    ''' <summary>
    ''' The two table fields are Private, so their controls are reached only from inside this
    ''' partial class.
    ''' </summary>
    Private WithEvents btnFixTable As Microsoft.Office.Core.CommandBarButton
    Private WithEvents btnRotTable As Microsoft.Office.Core.CommandBarButton
#End Region


#Region "TurningPoint - Counts Results Options Toolbar Declarations"
    ''' <summary>
    ''' btnCustomMsg stands apart from the four statistic buttons that follow, separated by a blank
    ''' line but inside the same region.
    ''' </summary>
    Private WithEvents btnCustomMsg As Microsoft.Office.Core.CommandBarButton

    Private WithEvents btnMean As Microsoft.Office.Core.CommandBarButton
    Private WithEvents btnMedian As Microsoft.Office.Core.CommandBarButton
    Private WithEvents btnVariance As Microsoft.Office.Core.CommandBarButton
    ''' <summary>
    ''' btnMean, btnMedian, btnVariance and btnStdDeviation are four distinct controls. Whatever
    ''' ties their state together has to be written in code that handles them.
    ''' </summary>
    Private WithEvents btnStdDeviation As Microsoft.Office.Core.CommandBarButton
#End Region

#Region "TurningPoint - Chart Default Options Toolbar Declarations"
    ''' <summary>
    ''' The chart default fields carry a C after btn and so are distinct from the chart style fields
    ''' of the same name further up. A handler written for btnVertical does not fire for
    ''' btnCVertical.
    ''' </summary>
    Private WithEvents btnCVertical As Microsoft.Office.Core.CommandBarButton
    Private WithEvents btnCHorizontal As Microsoft.Office.Core.CommandBarButton
    Private WithEvents btnC3D As Microsoft.Office.Core.CommandBarButton
    Private WithEvents btnCD3D As Microsoft.Office.Core.CommandBarButton
    Private WithEvents btnCOffset As Microsoft.Office.Core.CommandBarButton
    Private WithEvents btnCDoughnut As Microsoft.Office.Core.CommandBarButton
#End Region

#Region "TurningPoint - Chart Options Toolbar Declarations"
    Private WithEvents btn3DColumnChart As Microsoft.Office.Core.CommandBarButton
    Private WithEvents btn2DColumnChart As Microsoft.Office.Core.CommandBarButton
    Private WithEvents btn3DPieChart As Microsoft.Office.Core.CommandBarButton
    Private WithEvents btn2DPieChart As Microsoft.Office.Core.CommandBarButton
    Private WithEvents btn3DDoughnutChart As Microsoft.Office.Core.CommandBarButton
    Private WithEvents btn2DDoughnutChart As Microsoft.Office.Core.CommandBarButton
    Private WithEvents btn2DBarChart As Microsoft.Office.Core.CommandBarButton
    ''' <summary>
    ''' btnSampleCharts is grouped with the chart type buttons but, as a field, is independent of
    ''' them.
    ''' </summary>
    Private WithEvents btnSampleCharts As Microsoft.Office.Core.CommandBarButton
#End Region

#Region "TurningPoint - Input Source & Participant List Toolbar Declarations"
    ''' <summary>
    ''' Both combo boxes are Public, so other parts of the add-in can fill or read them directly.
    ''' Because they are WithEvents fields, replacing either one moves any Handles clauses in this
    ''' class onto the new control.
    ''' </summary>
    Public WithEvents cboInputSource As Microsoft.Office.Core.CommandBarComboBox
    ''' <summary>
    ''' A CommandBarComboBox raises Change rather than Click, and passes the combo box itself as its
    ''' argument. A handler for cboPList therefore reads the chosen entry from that control, for
    ''' example through its Text or ListIndex.
    ''' </summary>
    Public WithEvents cboPList As Microsoft.Office.Core.CommandBarComboBox
    ''' <summary>
    ''' The participant list buttons beside the combo boxes are Private, while the two combo boxes
    ''' are Public. Outside code can change the list shown but cannot reach these buttons.
    ''' </summary>
    Private WithEvents btnPartMon As Microsoft.Office.Core.CommandBarButton
    Private WithEvents btnCPList As Microsoft.Office.Core.CommandBarButton
    Private WithEvents btnIPList As Microsoft.Office.Core.CommandBarButton
    Private WithEvents btnEPList As Microsoft.Office.Core.CommandBarButton
    Private WithEvents btnDPList As Microsoft.Office.Core.CommandBarButton
#End Region

#Region "TurningPoint - Reports Toolbar Declarations"
    Private WithEvents btnReports As Microsoft.Office.Core.CommandBarButton
#End Region

#Region "TurningPoint - Jump To Button Toolbar Declarations"
    Private WithEvents btnJumpTo As Microsoft.Office.Core.CommandBarButton
#End Region

#Region "TurningPoint - WebCT Toolbar Button"
    Private WithEvents btnWebCT As Microsoft.Office.Core.CommandBarButton
#End Region

#Region "TurningPoint - RD Presenter Help"
    Private WithEvents btnRDPresenter As Microsoft.Office.Core.CommandBarButton
#End Region

#Region "TurningPoint - WebCT AV Toolbar Button"
    Private WithEvents btnWebCTAV As Microsoft.Office.Core.CommandBarButton
#End Region

#Region "TurningPoint - Standards Toolbar Button"
    Private WithEvents btnStandards As Microsoft.Office.Core.CommandBarButton
#End Region

#Region "TurningPoint - Call Ins Toolbar Declarations"
    ''' <summary>
    ''' Seven call-in fields follow. Each has its own field so that each shape choice can raise its
    ''' own Click.
    ''' </summary>
    Private WithEvents btnCIRectangle As Microsoft.Office.Core.CommandBarButton
    Private WithEvents btnCICheckmark As Microsoft.Office.Core.CommandBarButton
    Private WithEvents btnCISmiley As Microsoft.Office.Core.CommandBarButton
    Private WithEvents btnCIStar As Microsoft.Office.Core.CommandBarButton
    Private WithEvents btnCIArrow As Microsoft.Office.Core.CommandBarButton
    Private WithEvents btnCICustom As Microsoft.Office.Core.CommandBarButton
    Private WithEvents btnCIRectBlink As Microsoft.Office.Core.CommandBarButton
#End Region

#Region "TurningPoint - Fastest Toolbar Declarations"
    Private WithEvents btnFastest As Microsoft.Office.Core.CommandBarButton
#End Region

#Region "TurningPoint - Match Pairs Toolbar Declarationos"
    Private WithEvents btnCompare As Microsoft.Office.Core.CommandBarButton
#End Region

#Region "TurningPoint - Branching Questions Toolbar Declarations"
    Private WithEvents btnBranching As Microsoft.Office.Core.CommandBarButton

#End Region

#Region "TurningPoint - IWB Support Toolbar Declarations"
    Private WithEvents btnBlkBrd As Microsoft.Office.Core.CommandBarButton
#End Region

#Region "TurningPoint - Sakai Toolbar Declarations"
    Private WithEvents btnSakai As Microsoft.Office.Core.CommandBarButton
#End Region

#Region "TurningPoint - LMS Toolbar Declarations"
    Private WithEvents btnLMS As Microsoft.Office.Core.CommandBarButton
    Private WithEvents btnVntgPnt As Microsoft.Office.Core.CommandBarButton
#End Region

#Region "TurningPoint - Emergency Mode Toolbar Declarations"
    Private WithEvents btnEM As Microsoft.Office.Core.CommandBarButton
    ''' <summary>
    ''' btnEM and btnEMDevices are separate controls in one region. Showing or hiding one does not
    ''' affect the other.
    ''' </summary>
    Private WithEvents btnEMDevices As Microsoft.Office.Core.CommandBarButton
#End Region

    'code for keypad channel question type
    Private WithEvents btnKPChannel As Microsoft.Office.Core.CommandBarButton

    ''' <summary>
    ''' btnKPMatching sits outside any region, like btnKPChannel above it. This has no effect beyond
    ''' how the editor groups the lines.
    ''' </summary>
    Private WithEvents btnKPMatching As Microsoft.Office.Core.CommandBarButton

#Region "TurningPoint - Stacked Ranking Toolbar Declarations"
    Private WithEvents btnStackedRanking As Microsoft.Office.Core.CommandBarButton
#End Region

#Region "TurningPoint - Priority Ranking Toolbar Declarations"
    Private WithEvents btnPriorityRanking As Microsoft.Office.Core.CommandBarButton
#End Region

    ''' <summary>
    ''' The five fields from here to btnResponseWareWeb have no region around them, but they are
    ''' declared the same way as every other Private button in this class.
    ''' </summary>
    Private WithEvents btnDemoCompare As Microsoft.Office.Core.CommandBarButton
    Private WithEvents btnCheckForUpdate As Microsoft.Office.Core.CommandBarButton
    Private WithEvents btnActivateReceiver As Microsoft.Office.Core.CommandBarButton
    Private WithEvents btnRealTimeRegister As Microsoft.Office.Core.CommandBarButton
    Private WithEvents btnResponseWareWeb As Microsoft.Office.Core.CommandBarButton

#Region "TurningPoint - Demote Slide Toolbar Declarations"
    ''' <summary>
    ''' These three entries are shown and hidden together through DemoteItemsVisible below. A fourth
    ''' entry added here would not follow them unless the property sets it too.
    ''' </summary>
    Private WithEvents btnDemote1 As Microsoft.Office.Core.CommandBarButton
    Private WithEvents btnDemote2 As Microsoft.Office.Core.CommandBarButton
    Private WithEvents btnDemote3 As Microsoft.Office.Core.CommandBarButton
#End Region

#Region "TurningPoint - Demographic Data Toolbar Declarations"
    ''' <summary>
    ''' The demographic group follows the same split as the preset response and annotation groups
    ''' below. The first entry is Public and the three numbered entries are Private, so only the
    ''' first can be reached from outside this class.
    ''' </summary>
    Public WithEvents btnDemographic As Microsoft.Office.Core.CommandBarButton
    Private WithEvents btnDemographic1 As Microsoft.Office.Core.CommandBarButton
    Private WithEvents btnDemographic2 As Microsoft.Office.Core.CommandBarButton
    Private WithEvents btnDemographic3 As Microsoft.Office.Core.CommandBarButton
#End Region

#Region "TurningPoint - Preset Response Toolbar Declarations"
    ''' <summary>
    ''' btnPR is Public, so outside code may assign it. Assigning it moves this class's Handles
    ''' clauses for btnPR onto the new button, while btnPR1 to btnPR3 stay as they were.
    ''' </summary>
    Public WithEvents btnPR As Microsoft.Office.Core.CommandBarButton
    Private WithEvents btnPR1 As Microsoft.Office.Core.CommandBarButton
    Private WithEvents btnPR2 As Microsoft.Office.Core.CommandBarButton
    Private WithEvents btnPR3 As Microsoft.Office.Core.CommandBarButton
#End Region
#Region "TurningPoint - Annotation Toolbar Declarations"
    ''' <summary>
    ''' btnMR follows the same pattern: a Public first entry with three Private numbered entries.
    ''' </summary>
    Public WithEvents btnMR As Microsoft.Office.Core.CommandBarButton
    Private WithEvents btnMR1 As Microsoft.Office.Core.CommandBarButton
    Private WithEvents btnMR2 As Microsoft.Office.Core.CommandBarButton
    Private WithEvents btnMR3 As Microsoft.Office.Core.CommandBarButton
#End Region

    ''' <summary>
    ''' The four set buttons of the first scoring group are Private. Only btnResetValues in this
    ''' group can be reached from outside.
    ''' </summary>
    Private WithEvents btnSetCorrect As Microsoft.Office.Core.CommandBarButton
    Private WithEvents btnSetIncorrect As Microsoft.Office.Core.CommandBarButton
    Private WithEvents btnSetPoints As Microsoft.Office.Core.CommandBarButton
    Private WithEvents btnSetNoValue As Microsoft.Office.Core.CommandBarButton
    ''' <summary>
    ''' In this scoring group the reset button is Public while the set buttons beside it are
    ''' Private, so only the reset entry can be reached from outside this class.
    ''' </summary>
    Public WithEvents btnResetValues As Microsoft.Office.Core.CommandBarButton

    ''' <summary>
    ''' This is a second, separate set of the scoring buttons above. Each WithEvents field holds
    ''' exactly one control, so a second copy of an entry needs its own field to raise events into
    ''' this class.
    ''' </summary>
    Private WithEvents btnSetCorrect2 As Microsoft.Office.Core.CommandBarButton
    ''' <summary>
    ''' btnSetIncorrect2 to btnSetNoValue2 mirror the first group entry for entry. A handler must
    ''' name the field with the 2 suffix to react to this copy.
    ''' </summary>
    Private WithEvents btnSetIncorrect2 As Microsoft.Office.Core.CommandBarButton
    Private WithEvents btnSetPoints2 As Microsoft.Office.Core.CommandBarButton
    Private WithEvents btnSetNoValue2 As Microsoft.Office.Core.CommandBarButton
    ''' <summary>
    ''' This button follows the same split as the first group: only the reset entry is Public.
    ''' </summary>
    Public WithEvents btnResetValues2 As Microsoft.Office.Core.CommandBarButton

    ''' <summary>
    ''' Both countdown sound buttons are Public. Another class can read them or assign them, and a
    ''' new assignment carries this class's Handles clauses with it.
    ''' </summary>
    Public WithEvents btnCountdownAddSound As Microsoft.Office.Core.CommandBarButton
    Public WithEvents btnCountdownDeleteSound As Microsoft.Office.Core.CommandBarButton

    ''' <summary>
    ''' The three default correct value buttons are Public, as are the three incorrect value buttons
    ''' after them. The number at the end of each name keeps them as separate fields.
    ''' </summary>
    Public WithEvents btnSetDefCorVal1 As Microsoft.Office.Core.CommandBarButton
    Public WithEvents btnSetDefCorVal2 As Microsoft.Office.Core.CommandBarButton
    Public WithEvents btnSetDefCorVal3 As Microsoft.Office.Core.CommandBarButton

    ''' <summary>
    ''' btnSetDefICorVal1 to btnSetDefICorVal3 are distinct from the correct value buttons above. A
    ''' handler on one set does not fire for the other.
    ''' </summary>
    Public WithEvents btnSetDefICorVal1 As Microsoft.Office.Core.CommandBarButton
    Public WithEvents btnSetDefICorVal2 As Microsoft.Office.Core.CommandBarButton
    Public WithEvents btnSetDefICorVal3 As Microsoft.Office.Core.CommandBarButton

#Region "TurningPoint - Horserace Animation"
    ''' <summary>
    ''' The horse race and balloon race fields sit in their own regions and are otherwise plain
    ''' Private buttons.
    ''' </summary>
    Private WithEvents btnHorseRaceSlide As Microsoft.Office.Core.CommandBarButton
#End Region
#Region "TurningPoint - Balloon Race Animation"
    Private WithEvents btnBalloonRaceSlide As Microsoft.Office.Core.CommandBarButton
#End Region

#Region "TurningPoint - Connected Toolbar Declarations"
    Private WithEvents btnTurningTalk As Microsoft.Office.Core.CommandBarButton
#End Region

#Region "TurningPoint - PList Control Declarations"
    ''' <summary>
    ''' btnPListDisplay is separate from cboPList and the participant list buttons. It changes
    ''' nothing in them unless code written for it does.
    ''' </summary>
    Private WithEvents btnPListDisplay As Microsoft.Office.Core.CommandBarButton
#End Region

#Region "TurningPoint - Default Correct/Incorrect Values"
    ''' <summary>
    ''' btnSetDefaultCorrectValue and btnSetDefaultIncorrectValue are Public and distinct from the
    ''' numbered default value buttons above. Each raises events only for its own control.
    ''' </summary>
    Public WithEvents btnSetDefaultCorrectValue As Microsoft.Office.Core.CommandBarButton
    Public WithEvents btnSetDefaultIncorrectValue As Microsoft.Office.Core.CommandBarButton
#End Region

#Region "TurningPoint - Timer for Insert Toolbar"
#End Region


    ''' <summary>
    ''' Shows or hides the three demote entries as one group, so they always end up with the same
    ''' visibility. There is no getter, so code that needs the current state has to read Visible
    ''' from one of the buttons. btnDemoteSlide is a separate button, and this property leaves it as
    ''' it is.
    ''' </summary>
    Public WriteOnly Property DemoteItemsVisible() As Boolean
        Set(ByVal Value As Boolean)
            ' All three buttons must already exist before this setter runs. If a field is still
            ' Nothing, the cast yields Nothing and the Visible assignment throws
            ' NullReferenceException. Any entries before it have already changed by then. For
            ' example, if btnDemote3 is Nothing, btnDemote1 and btnDemote2 are switched and
            ' btnDemote3 is not. The cast only picks the interop interface the setter is called
            ' through, and the same button object is changed.
            CType(btnDemote1, Microsoft.Office.Core._CommandBarButton).Visible = Value
            ' Each of these lines is a separate COM property call into Office. The group does not
            ' change in one step, and the controls change one at a time in declaration order.
            CType(btnDemote2, Microsoft.Office.Core._CommandBarButton).Visible = Value
            ' The setter does not compare Value against the current Visible state. Every call
            ' makes all three assignments, even when the buttons already have that visibility.
            CType(btnDemote3, Microsoft.Office.Core._CommandBarButton).Visible = Value
        End Set
    End Property
End Class
End Namespace
