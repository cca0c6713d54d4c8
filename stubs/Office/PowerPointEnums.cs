// Stand-in for the Office object model: PowerPoint enumerations (Microsoft.Office.Interop.PowerPoint)
// that this project's add-in (014) names, with PowerPoint's values.
namespace Microsoft.Office.Interop.PowerPoint
{
    public enum PpAutoSize { ppAutoSizeMixed = -2, ppAutoSizeNone = 0, ppAutoSizeShapeToFitText = 1, ppAutoSizeTextToFitShape = 2 }
    public enum PpViewType
    {
        ppViewSlide = 1, ppViewSlideMaster = 2, ppViewNotesPage = 3, ppViewHandoutMaster = 4, ppViewNotesMaster = 5, ppViewOutline = 6,
        ppViewSlideSorter = 7, ppViewTitleMaster = 8, ppViewNormal = 9, ppViewPrintPreview = 10, ppViewThumbnails = 11, ppViewMasterThumbnails = 12
    }
    public enum PpParagraphAlignment { ppAlignmentMixed = -2, ppAlignLeft = 1, ppAlignCenter = 2, ppAlignRight = 3, ppAlignJustify = 4, ppAlignDistribute = 5, ppAlignThaiDistribute = 6, ppAlignJustifyLow = 7 }
    public enum PpPlaceholderType
    {
        ppPlaceholderMixed = -2, ppPlaceholderTitle = 1, ppPlaceholderBody = 2, ppPlaceholderCenterTitle = 3, ppPlaceholderSubtitle = 4,
        ppPlaceholderVerticalTitle = 5, ppPlaceholderVerticalBody = 6, ppPlaceholderObject = 7, ppPlaceholderChart = 8,
        ppPlaceholderBitmap = 9, ppPlaceholderMediaClip = 10, ppPlaceholderOrgChart = 11, ppPlaceholderTable = 12,
        ppPlaceholderSlideNumber = 13, ppPlaceholderHeader = 14, ppPlaceholderFooter = 15, ppPlaceholderDate = 16,
        ppPlaceholderVerticalObject = 17, ppPlaceholderPicture = 18
    }
    public enum PpBulletType { ppBulletMixed = -2, ppBulletNone = 0, ppBulletUnnumbered = 1, ppBulletNumbered = 2, ppBulletPicture = 3 }
    public enum PpColorSchemeIndex { ppSchemeColorMixed = -2, ppNotSchemeColor = 0, ppBackground = 1, ppForeground = 2, ppShadow = 3, ppTitle = 4, ppFill = 5, ppAccent1 = 6, ppAccent2 = 7, ppAccent3 = 8 }
    public enum PpSlideLayout
    {
        ppLayoutMixed = -2, ppLayoutTitle = 1, ppLayoutText = 2, ppLayoutTwoColumnText = 3, ppLayoutTable = 4, ppLayoutTextAndChart = 5,
        ppLayoutChartAndText = 6, ppLayoutOrgchart = 7, ppLayoutChart = 8, ppLayoutTextAndClipart = 9, ppLayoutClipartAndText = 10,
        ppLayoutTitleOnly = 11, ppLayoutBlank = 12, ppLayoutTextAndObject = 13, ppLayoutObjectAndText = 14, ppLayoutLargeObject = 15,
        ppLayoutObject = 16, ppLayoutTextAndMediaClip = 17, ppLayoutMediaClipAndText = 18, ppLayoutObjectOverText = 19,
        ppLayoutTextOverObject = 20, ppLayoutTextAndTwoObjects = 21, ppLayoutTwoObjectsAndText = 22, ppLayoutTwoObjectsOverText = 23,
        ppLayoutFourObjects = 24, ppLayoutVerticalText = 25, ppLayoutClipArtAndVerticalText = 26, ppLayoutVerticalTitleAndText = 27,
        ppLayoutVerticalTitleAndTextOverChart = 28, ppLayoutTwoObjects = 29, ppLayoutObjectAndTwoObjects = 30,
        ppLayoutTwoObjectsAndObject = 31, ppLayoutCustom = 32, ppLayoutSectionHeader = 33, ppLayoutComparison = 34,
        ppLayoutContentWithCaption = 35, ppLayoutPictureWithCaption = 36
    }
    public enum PpBorderType { ppBorderTop = 1, ppBorderLeft = 2, ppBorderBottom = 3, ppBorderRight = 4, ppBorderDiagonalDown = 5, ppBorderDiagonalUp = 6 }
    public enum PpSelectionType { ppSelectionNone = 0, ppSelectionSlides = 1, ppSelectionShapes = 2, ppSelectionText = 3 }
    public enum PpTextLevelEffect
    {
        ppAnimateLevelMixed = -2, ppAnimateLevelNone = 0, ppAnimateByFirstLevel = 1, ppAnimateBySecondLevel = 2, ppAnimateByThirdLevel = 3,
        ppAnimateByFourthLevel = 4, ppAnimateByFifthLevel = 5, ppAnimateByAllLevels = 16
    }
    public enum PpSlideShowState { ppSlideShowRunning = 1, ppSlideShowPaused = 2, ppSlideShowBlackScreen = 3, ppSlideShowWhiteScreen = 4, ppSlideShowDone = 5 }
    public enum PpDirection { ppDirectionMixed = -2, ppDirectionLeftToRight = 1, ppDirectionRightToLeft = 2 }
    public enum PpSaveAsFileType
    {
        ppSaveAsPresentation = 1, ppSaveAsPowerPoint7 = 2, ppSaveAsPowerPoint4 = 3, ppSaveAsPowerPoint3 = 4, ppSaveAsTemplate = 5,
        ppSaveAsRTF = 6, ppSaveAsShow = 7, ppSaveAsAddIn = 8, ppSaveAsPowerPoint4FarEast = 10, ppSaveAsDefault = 11, ppSaveAsHTML = 12,
        ppSaveAsGIF = 16, ppSaveAsJPG = 17, ppSaveAsPNG = 18, ppSaveAsBMP = 19, ppSaveAsOpenXMLPresentation = 24, ppSaveAsPDF = 32
    }
    public enum PpNumberedBulletStyle
    {
        ppBulletStyleMixed = -2, ppBulletAlphaLCPeriod = 0, ppBulletAlphaUCPeriod = 1, ppBulletArabicParenRight = 2, ppBulletArabicPeriod = 3,
        ppBulletRomanLCParenBoth = 4, ppBulletRomanLCParenRight = 5, ppBulletRomanLCPeriod = 6, ppBulletRomanUCPeriod = 7,
        ppBulletAlphaLCParenBoth = 8, ppBulletAlphaLCParenRight = 9, ppBulletAlphaUCParenBoth = 10, ppBulletAlphaUCParenRight = 11,
        ppBulletArabicParenBoth = 12, ppBulletArabicPlain = 13
    }
    public enum PpChartUnitEffect { ppAnimateChartMixed = -2, ppAnimateBySeries = 1, ppAnimateByCategory = 2, ppAnimateBySeriesElements = 3, ppAnimateByCategoryElements = 4, ppAnimateChartAllAtOnce = 5 }
    public enum PpMouseActivation { ppMouseClick = 1, ppMouseOver = 2 }
    public enum PpEntryEffect
    {
        ppEffectMixed = -2, ppEffectNone = 0, ppEffectCut = 257, ppEffectRandom = 513, ppEffectFlyFromLeft = 3329, ppEffectFlyFromTop = 3330,
        ppEffectFlyFromRight = 3331, ppEffectFlyFromBottom = 3332, ppEffectAppear = 3844
    }
    public enum PpAdvanceMode { ppAdvanceModeMixed = -2, ppAdvanceOnClick = 1, ppAdvanceOnTime = 2 }
    public enum PpActionType
    {
        ppActionMixed = -2, ppActionNone = 0, ppActionNextSlide = 1, ppActionPreviousSlide = 2, ppActionFirstSlide = 3, ppActionLastSlide = 4,
        ppActionLastSlideViewed = 5, ppActionEndShow = 6, ppActionHyperlink = 7, ppActionRunMacro = 8, ppActionRunProgram = 9,
        ppActionNamedSlideShow = 10, ppActionOLEVerb = 11, ppActionPlay = 12
    }
    public enum PpSoundEffectType { ppSoundEffectsMixed = -2, ppSoundNone = 0, ppSoundEffectNone = 0, ppSoundStopPrevious = 1, ppSoundFile = 2 }
    public enum PpSlideShowType { ppShowTypeSpeaker = 1, ppShowTypeWindow = 2, ppShowTypeKiosk = 3, ppShowTypeWindow2 = 4 }
    public enum PpTextStyleType { ppDefaultStyle = 1, ppTitleStyle = 2, ppBodyStyle = 3 }
    public enum PpWindowState { ppWindowNormal = 1, ppWindowMinimized = 2, ppWindowMaximized = 3 }
    public enum PpSlideShowAdvanceMode { ppSlideShowManualAdvance = 1, ppSlideShowUseSlideTimings = 2, ppSlideShowRehearseNewTimings = 3 }
    public enum PpAfterEffect { ppAfterEffectMixed = -2, ppAfterEffectNothing = 0, ppAfterEffectHide = 1, ppAfterEffectDim = 2, ppAfterEffectHideOnClick = 3 }
    public enum PpTransitionSpeed { ppTransitionSpeedMixed = -2, ppTransitionSpeedSlow = 1, ppTransitionSpeedMedium = 2, ppTransitionSpeedFast = 3 }
    public enum PpSlideSizeType { ppSlideSizeOnScreen = 1, ppSlideSizeLetterPaper = 2, ppSlideSizeA4Paper = 3, ppSlideSizeCustom = 7 }
    public enum MsoAnimEffect
    {
        msoAnimEffectCustom = 0, msoAnimEffectAppear = 1, msoAnimEffectFly = 2, msoAnimEffectBlinds = 3, msoAnimEffectBox = 4,
        msoAnimEffectCheckerboard = 5, msoAnimEffectCircle = 6, msoAnimEffectCrawl = 7, msoAnimEffectDiamond = 8, msoAnimEffectDissolve = 9,
        msoAnimEffectFade = 10, msoAnimEffectFlashOnce = 11, msoAnimEffectPeek = 12, msoAnimEffectPlus = 13, msoAnimEffectRandomBars = 14,
        msoAnimEffectSpiral = 15, msoAnimEffectSplit = 16, msoAnimEffectStretch = 17, msoAnimEffectStrips = 18, msoAnimEffectSwivel = 19,
        msoAnimEffectWedge = 20, msoAnimEffectWheel = 21, msoAnimEffectWipe = 22, msoAnimEffectZoom = 23, msoAnimEffectRandomEffects = 24,
        msoAnimEffectBoomerang = 25, msoAnimEffectBounce = 26, msoAnimEffectColorReveal = 27, msoAnimEffectCredits = 28,
        msoAnimEffectEaseIn = 29, msoAnimEffectFloat = 30, msoAnimEffectGrowAndTurn = 31, msoAnimEffectLightSpeed = 32,
        msoAnimEffectPinwheel = 33, msoAnimEffectRiseUp = 34, msoAnimEffectSwish = 35, msoAnimEffectThinLine = 36, msoAnimEffectUnfold = 37,
        msoAnimEffectWhip = 38, msoAnimEffectAscend = 39, msoAnimEffectCenterRevolve = 40, msoAnimEffectFadedSwivel = 41,
        msoAnimEffectDescend = 42, msoAnimEffectSling = 43, msoAnimEffectSpinner = 44, msoAnimEffectStretchy = 45, msoAnimEffectZip = 46,
        msoAnimEffectArcUp = 47, msoAnimEffectFadedZoom = 48, msoAnimEffectGlide = 49, msoAnimEffectExpand = 50, msoAnimEffectFlip = 51,
        msoAnimEffectShimmer = 52, msoAnimEffectFold = 53, msoAnimEffectChangeFillColor = 54, msoAnimEffectChangeFont = 55,
        msoAnimEffectChangeFontColor = 56, msoAnimEffectChangeFontSize = 57, msoAnimEffectChangeFontStyle = 58, msoAnimEffectGrowShrink = 59,
        msoAnimEffectChangeLineColor = 60, msoAnimEffectSpin = 61, msoAnimEffectTransparency = 62, msoAnimEffectBoldFlash = 63,
        msoAnimEffectBlast = 64, msoAnimEffectBoldReveal = 65, msoAnimEffectBrushOnColor = 66, msoAnimEffectBrushOnUnderline = 67,
        msoAnimEffectColorBlend = 68, msoAnimEffectColorWave = 69, msoAnimEffectComplementaryColor = 70, msoAnimEffectComplementaryColor2 = 71,
        msoAnimEffectContrastingColor = 72, msoAnimEffectDarken = 73, msoAnimEffectDesaturate = 74, msoAnimEffectFlashBulb = 75,
        msoAnimEffectFlicker = 76, msoAnimEffectGrowWithColor = 77, msoAnimEffectLighten = 78, msoAnimEffectStyleEmphasis = 79,
        msoAnimEffectTeeter = 80, msoAnimEffectVerticalGrow = 81, msoAnimEffectWave = 82, msoAnimEffectMediaPlay = 83,
        msoAnimEffectMediaPause = 84, msoAnimEffectMediaStop = 85, msoAnimEffectPathCircle = 86, msoAnimEffectPathDown = 127,
        msoAnimEffectPathLeft = 120, msoAnimEffectPathUp = 148, msoAnimEffectPathRight = 149
    }
    public enum MsoAnimTriggerType { msoAnimTriggerMixed = -1, msoAnimTriggerNone = 0, msoAnimTriggerOnPageClick = 1, msoAnimTriggerWithPrevious = 2, msoAnimTriggerAfterPrevious = 3, msoAnimTriggerOnShapeClick = 4 }
    public enum MsoAnimateByLevel
    {
        msoAnimateLevelMixed = -1, msoAnimateLevelNone = 0, msoAnimateTextByAllLevels = 1, msoAnimateTextByFirstLevel = 2,
        msoAnimateTextBySecondLevel = 3, msoAnimateTextByThirdLevel = 4, msoAnimateTextByFourthLevel = 5, msoAnimateTextByFifthLevel = 6,
        msoAnimateChartAllAtOnce = 7, msoAnimateChartByCategory = 8, msoAnimateChartByCategoryElements = 9, msoAnimateChartBySeries = 10,
        msoAnimateChartBySeriesElements = 11
    }
    public enum MsoAnimEffectRestart { msoAnimEffectRestartNever = 0, msoAnimEffectRestartAlways = 1, msoAnimEffectRestartWhenOff = 2 }
    public enum MsoAnimDirection
    {
        msoAnimDirectionNone = 0, msoAnimDirectionUp = 1, msoAnimDirectionRight = 2, msoAnimDirectionDown = 3, msoAnimDirectionLeft = 4,
        msoAnimDirectionOrdinalMask = 5, msoAnimDirectionUpLeft = 6, msoAnimDirectionUpRight = 7, msoAnimDirectionDownRight = 8,
        msoAnimDirectionDownLeft = 9, msoAnimDirectionTop = 10, msoAnimDirectionBottom = 11, msoAnimDirectionTopLeft = 12,
        msoAnimDirectionTopRight = 13, msoAnimDirectionBottomRight = 14, msoAnimDirectionBottomLeft = 15
    }
    public enum MsoAnimAfterEffect { msoAnimAfterEffectMixed = -1, msoAnimAfterEffectNone = 0, msoAnimAfterEffectDim = 1, msoAnimAfterEffectHide = 2, msoAnimAfterEffectHideOnNextClick = 3 }
    public enum MsoAnimTextUnitEffect { msoAnimTextUnitEffectMixed = -1, msoAnimTextUnitEffectByParagraph = 0, msoAnimTextUnitEffectByCharacter = 1, msoAnimTextUnitEffectByWord = 2 }
}
