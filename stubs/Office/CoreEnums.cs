// Stand-in for the Office object model: Microsoft.Office.Core drawing enumerations used by this
// project's PowerPoint add-in (014), with Office's values.
namespace Microsoft.Office.Core
{
    public enum MsoAutoShapeType
    {
        msoShapeMixed = -2, msoShapeNotPrimitive = 138, msoShapeRectangle = 1, msoShapeParallelogram = 2, msoShapeTrapezoid = 3,
        msoShapeDiamond = 4, msoShapeRoundedRectangle = 5, msoShapeOctagon = 6, msoShapeIsoscelesTriangle = 7,
        msoShapeRightTriangle = 8, msoShapeOval = 9, msoShapeHexagon = 10, msoShapeCross = 11, msoShapeRegularPentagon = 12,
        msoShapeCan = 13, msoShapeCube = 14, msoShapeBevel = 15, msoShapeFoldedCorner = 16, msoShapeSmileyFace = 17,
        msoShapeDonut = 18, msoShapeNoSymbol = 19, msoShapeBlockArc = 20, msoShapeHeart = 21, msoShapeLightningBolt = 22,
        msoShapeSun = 23, msoShapeMoon = 24, msoShapeArc = 25, msoShapeDoubleBracket = 26, msoShapeDoubleBrace = 27,
        msoShapePlaque = 28, msoShapeLeftBracket = 29, msoShapeRightBracket = 30, msoShapeLeftBrace = 31, msoShapeRightBrace = 32,
        msoShapeRightArrow = 33, msoShapeLeftArrow = 34, msoShapeUpArrow = 35, msoShapeDownArrow = 36, msoShapeLeftRightArrow = 37,
        msoShapeUpDownArrow = 38, msoShapeQuadArrow = 39, msoShapeLeftRightUpArrow = 40, msoShapeBentArrow = 41,
        msoShapeUTurnArrow = 42, msoShapeLeftUpArrow = 43, msoShapeBentUpArrow = 44, msoShapeCurvedRightArrow = 45,
        msoShapeCurvedLeftArrow = 46, msoShapeCurvedUpArrow = 47, msoShapeCurvedDownArrow = 48, msoShapeStripedRightArrow = 49,
        msoShapeNotchedRightArrow = 50, msoShapePentagon = 51, msoShapeChevron = 52, msoShapeRightArrowCallout = 53,
        msoShapeLeftArrowCallout = 54, msoShapeUpArrowCallout = 55, msoShapeDownArrowCallout = 56,
        msoShapeLeftRightArrowCallout = 57, msoShapeUpDownArrowCallout = 58, msoShapeQuadArrowCallout = 59,
        msoShapeCircularArrow = 60, msoShapeFlowchartProcess = 61, msoShapeFlowchartAlternateProcess = 62,
        msoShapeFlowchartDecision = 63, msoShapeFlowchartData = 64, msoShapeFlowchartPredefinedProcess = 65,
        msoShapeFlowchartInternalStorage = 66, msoShapeFlowchartDocument = 67, msoShapeFlowchartMultidocument = 68,
        msoShapeFlowchartTerminator = 69, msoShapeFlowchartPreparation = 70, msoShapeFlowchartManualInput = 71,
        msoShapeFlowchartManualOperation = 72, msoShapeFlowchartConnector = 73, msoShapeFlowchartOffpageConnector = 74,
        msoShapeFlowchartCard = 75, msoShapeFlowchartPunchedTape = 76, msoShapeFlowchartSummingJunction = 77,
        msoShapeFlowchartOr = 78, msoShapeFlowchartCollate = 79, msoShapeFlowchartSort = 80, msoShapeFlowchartExtract = 81,
        msoShapeFlowchartMerge = 82, msoShapeFlowchartStoredData = 83, msoShapeFlowchartDelay = 84,
        msoShapeFlowchartSequentialAccessStorage = 85, msoShapeFlowchartMagneticDisk = 86,
        msoShapeFlowchartDirectAccessStorage = 87, msoShapeFlowchartDisplay = 88, msoShapeExplosion1 = 89,
        msoShapeExplosion2 = 90, msoShape4pointStar = 91, msoShape5pointStar = 92, msoShape8pointStar = 93,
        msoShape16pointStar = 94, msoShape24pointStar = 95, msoShape32pointStar = 96, msoShapeUpRibbon = 97,
        msoShapeDownRibbon = 98, msoShapeCurvedUpRibbon = 99, msoShapeCurvedDownRibbon = 100, msoShapeVerticalScroll = 101,
        msoShapeHorizontalScroll = 102, msoShapeWave = 103, msoShapeDoubleWave = 104, msoShapeRectangularCallout = 105,
        msoShapeRoundedRectangularCallout = 106, msoShapeOvalCallout = 107, msoShapeCloudCallout = 108
    }
    public enum MsoShapeType
    {
        msoShapeTypeMixed = -2, msoAutoShape = 1, msoCallout = 2, msoChart = 3, msoComment = 4, msoFreeform = 5, msoGroup = 6,
        msoEmbeddedOLEObject = 7, msoFormControl = 8, msoLine = 9, msoLinkedOLEObject = 10, msoLinkedPicture = 11,
        msoOLEControlObject = 12, msoPicture = 13, msoPlaceholder = 14, msoTextEffect = 15, msoMedia = 16, msoTextBox = 17,
        msoScriptAnchor = 18, msoTable = 19, msoCanvas = 20, msoDiagram = 21, msoInk = 22, msoInkComment = 23, msoSmartArt = 24
    }
    public enum MsoAutoSize { msoAutoSizeMixed = -2, msoAutoSizeNone = 0, msoAutoSizeShapeToFitText = 1, msoAutoSizeTextToFitShape = 2 }
    public enum MsoEditingType { msoEditingAuto = 0, msoEditingCorner = 1, msoEditingSmooth = 2, msoEditingSymmetric = 3 }
    public enum MsoSegmentType { msoSegmentLine = 0, msoSegmentCurve = 1 }
    public enum MsoFillType { msoFillMixed = -2, msoFillSolid = 1, msoFillPatterned = 2, msoFillGradient = 3, msoFillTextured = 4, msoFillBackground = 5, msoFillPicture = 6 }
    public enum MsoFlipCmd { msoFlipHorizontal = 0, msoFlipVertical = 1 }
    public enum MsoHorizontalAnchor { msoHorizontalAnchorMixed = -2, msoAnchorNone = 1, msoAnchorCenter = 2 }
    public enum MsoVerticalAnchor { msoVerticalAnchorMixed = -2, msoAnchorTop = 1, msoAnchorTopBaseline = 2, msoAnchorMiddle = 3, msoAnchorBottom = 4, msoAnchorBottomBaseLine = 5 }
    public enum MsoLineDashStyle
    {
        msoLineDashStyleMixed = -2, msoLineSolid = 1, msoLineSquareDot = 2, msoLineRoundDot = 3, msoLineDash = 4, msoLineDashDot = 5,
        msoLineDashDotDot = 6, msoLineLongDash = 7, msoLineLongDashDot = 8
    }
    public enum MsoLineStyle { msoLineStyleMixed = -2, msoLineSingle = 1, msoLineThinThin = 2, msoLineThinThick = 3, msoLineThickThin = 4, msoLineThickBetweenThin = 5 }
    public enum MsoParagraphAlignment { msoAlignMixed = -2, msoAlignLeft = 1, msoAlignCenter = 2, msoAlignRight = 3, msoAlignJustify = 4, msoAlignDistribute = 5, msoAlignThaiDistribute = 6, msoAlignJustifyLow = 7 }
    public enum MsoPatternType
    {
        msoPatternMixed = -2, msoPattern5Percent = 1, msoPattern10Percent = 2, msoPattern20Percent = 3, msoPattern25Percent = 4,
        msoPattern30Percent = 5, msoPattern40Percent = 6, msoPattern50Percent = 7, msoPattern60Percent = 8, msoPattern70Percent = 9,
        msoPattern75Percent = 10, msoPattern80Percent = 11, msoPattern90Percent = 12, msoPatternDarkHorizontal = 13,
        msoPatternDarkVertical = 14, msoPatternDarkDownwardDiagonal = 15, msoPatternDarkUpwardDiagonal = 16,
        msoPatternSmallCheckerBoard = 17, msoPatternTrellis = 18, msoPatternLightHorizontal = 19, msoPatternLightVertical = 20,
        msoPatternLightDownwardDiagonal = 21, msoPatternLightUpwardDiagonal = 22, msoPatternSmallGrid = 23,
        msoPatternDottedDiamond = 24, msoPatternWideDownwardDiagonal = 25, msoPatternWideUpwardDiagonal = 26,
        msoPatternDashedUpwardDiagonal = 27, msoPatternDashedDownwardDiagonal = 28, msoPatternNarrowVertical = 29,
        msoPatternNarrowHorizontal = 30, msoPatternDashedVertical = 31, msoPatternDashedHorizontal = 32,
        msoPatternLargeConfetti = 33, msoPatternLargeGrid = 34, msoPatternHorizontalBrick = 35, msoPatternLargeCheckerBoard = 36,
        msoPatternSmallConfetti = 37, msoPatternZigZag = 38, msoPatternSolidDiamond = 39, msoPatternDiagonalBrick = 40,
        msoPatternOutlinedDiamond = 41, msoPatternPlaid = 42, msoPatternSphere = 43, msoPatternWeave = 44, msoPatternDottedGrid = 45,
        msoPatternDivot = 46, msoPatternShingle = 47, msoPatternWave = 48
    }
    public enum MsoPresetExtrusionDirection
    {
        msoPresetExtrusionDirectionMixed = -2, msoExtrusionBottomRight = 1, msoExtrusionBottom = 2, msoExtrusionBottomLeft = 3,
        msoExtrusionRight = 4, msoExtrusionNone = 5, msoExtrusionLeft = 6, msoExtrusionTopRight = 7, msoExtrusionTop = 8, msoExtrusionTopLeft = 9
    }
    public enum MsoPresetGradientType
    {
        msoPresetGradientMixed = -2, msoGradientEarlySunset = 1, msoGradientLateSunset = 2, msoGradientNightfall = 3,
        msoGradientDaybreak = 4, msoGradientHorizon = 5, msoGradientDesert = 6, msoGradientOcean = 7, msoGradientCalmWater = 8,
        msoGradientFire = 9, msoGradientFog = 10, msoGradientMoss = 11, msoGradientPeacock = 12, msoGradientWheat = 13,
        msoGradientParchment = 14, msoGradientMahogany = 15, msoGradientRainbow = 16, msoGradientRainbowII = 17,
        msoGradientGold = 18, msoGradientGoldII = 19, msoGradientBrass = 20, msoGradientChrome = 21, msoGradientChromeII = 22,
        msoGradientSilver = 23, msoGradientSapphire = 24
    }
    public enum MsoPresetMaterial { msoPresetMaterialMixed = -2, msoMaterialMatte = 1, msoMaterialPlastic = 2, msoMaterialMetal = 3, msoMaterialWireFrame = 4 }
    public enum MsoScaleFrom { msoScaleFromTopLeft = 0, msoScaleFromMiddle = 1, msoScaleFromBottomRight = 2 }
    public enum MsoShadowType
    {
        msoShadowMixed = -2, msoShadow1 = 1, msoShadow2 = 2, msoShadow3 = 3, msoShadow4 = 4, msoShadow5 = 5, msoShadow6 = 6,
        msoShadow7 = 7, msoShadow8 = 8, msoShadow9 = 9, msoShadow10 = 10, msoShadow11 = 11, msoShadow12 = 12, msoShadow13 = 13,
        msoShadow14 = 14, msoShadow15 = 15, msoShadow16 = 16, msoShadow17 = 17, msoShadow18 = 18, msoShadow19 = 19, msoShadow20 = 20
    }
    public enum MsoTextOrientation
    {
        msoTextOrientationMixed = -2, msoTextOrientationHorizontal = 1, msoTextOrientationUpward = 2, msoTextOrientationDownward = 3,
        msoTextOrientationVerticalFarEast = 4, msoTextOrientationVertical = 5, msoTextOrientationHorizontalRotatedFarEast = 6
    }
    public enum MsoThemeColorIndex
    {
        msoThemeColorMixed = -2, msoNotThemeColor = 0, msoThemeColorDark1 = 1, msoThemeColorLight1 = 2, msoThemeColorDark2 = 3,
        msoThemeColorLight2 = 4, msoThemeColorAccent1 = 5, msoThemeColorAccent2 = 6, msoThemeColorAccent3 = 7,
        msoThemeColorAccent4 = 8, msoThemeColorAccent5 = 9, msoThemeColorAccent6 = 10, msoThemeColorHyperlink = 11,
        msoThemeColorFollowedHyperlink = 12, msoThemeColorText1 = 13, msoThemeColorBackground1 = 14, msoThemeColorText2 = 15,
        msoThemeColorBackground2 = 16
    }
    public enum MsoZOrderCmd { msoBringToFront = 0, msoSendToBack = 1, msoBringForward = 2, msoSendBackward = 3, msoBringInFrontOfText = 4, msoSendBehindText = 5 }
    public enum MsoColorType { msoColorTypeMixed = -2, msoColorTypeRGB = 1, msoColorTypeScheme = 2, msoColorTypeCMYK = 3, msoColorTypeCMS = 4, msoColorTypeInk = 5 }
}
