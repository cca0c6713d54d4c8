' Places response-grid pictures on slides and keeps a numbered table in which each cell stands for
' one responding device, filling a cell when that device answers. AddRespTable builds the table,
' and ValidateRespTable decides whether to rebuild it or reset it through ClearRespTable. Both
' paths leave m_oCurrentTable pointing at the table and size the per-device state array that
' MarkResponse then updates. A fixed table shows every number at once in rows of up to 20, while a
' rotating table is a 2-by-20 grid whose 40-number page is advanced by the rotate timer, with the
' page start kept in the shape's CurrentStart tag. The fill colour in iColor is read when a table
' is built or reset and reused whenever a cell is marked.
Imports PPT = Microsoft.Office.Interop.PowerPoint
Imports System.Runtime.InteropServices
Imports MSPowerPoint = Microsoft.Office.Interop.PowerPoint
Imports MSOffice = Microsoft.Office.Core


Namespace TurningPoint
Public Class ResponseTable
    Enum ReponseTableStyle

        ''' <summary>
        ''' None
        ''' </summary>
        Style_None = -1
        ''' <summary>
        '''  Fixed format
        ''' </summary>
        Style_Fixed = 0
        ''' <summary>
        ''' Rotate data
        ''' </summary>
        Style_Rotate = 1
    End Enum

    Enum GridStyle
        ''' <summary>
        ''' None
        ''' </summary>
        Style_None = -1
        ''' <summary>
        ''' Use A B C D or 1 2 3 4
        ''' </summary>
        Style_Response = 0
        ''' <summary>
        ''' Use AB C D E
        ''' </summary>
        Syle_NonResponse = 1
    End Enum

    ''' <summary>
    ''' Per-device display state, one element per table number. HasResponse records that the device
    ''' has answered at least once, HasPattern records which of the two fills (solid or confetti)
    ''' the cell shows, and LastResponse holds the last answer text so that repeating the same
    ''' answer does not toggle the fill.
    ''' </summary>
    Private Structure TPRespTableInfo
        Dim HasPattern As Boolean
        Dim HasResponse As Boolean
        Dim LastResponse As String
        ''' <summary>
        ''' Resets an element to its unanswered state; called on each element right after the array
        ''' is resized.
        ''' </summary>
        Public Sub Clear()
            HasPattern = False
            HasResponse = False
            LastResponse = ""
        End Sub
    End Structure

  

    ''' <summary>
    ''' Table shape that MarkResponse, both timers and ValidateRespTable act on; set by AddRespTable
    ''' and ClearRespTable. While it is Nothing, marking and rotating do nothing.
    ''' </summary>
    Public m_oCurrentTable As PPT.Shape
    ''' <summary>
    ''' True between StartRotating and StopRotating. The rotate tick re-arms its timer only while it
    ''' is set, and MarkResponse skips the refresh timer while it is set, since each rotate tick
    ''' redraws every cell from the state array.
    ''' </summary>
    Private m_bRotating As Boolean = False
    ''' <summary>
    ''' First and last device numbers of the current range; ValidateRespTable resets them to 1 and
    ''' GetRange(). Device number minus m_iStart gives the index into m_oRespTableInfo.
    ''' </summary>
    Private m_iStart As Integer = 1
    Private m_iEnd As Integer = 5
    Private iShapeIndex As Integer = 0

    ''' <summary>
    ''' Upper-cased device IDs that answered but are not in the current participant list;
    ''' MarkResponse numbers them after the listed devices, in the order first seen. ClearRespTable
    ''' empties it.
    ''' </summary>
    Private oExtraDevices As New ArrayList
    ''' <summary>
    ''' Per-device state indexed by device number minus m_iStart, sized to the range by AddRespTable
    ''' and ClearRespTable; MarkResponse ignores devices whose index falls past its upper bound.
    ''' </summary>
    Private m_oRespTableInfo() As TPRespTableInfo

    ''' <summary>
    ''' Switches a cell between the two answered fills and records which one it now shows. It is
    ''' called only when a device's answer differs from its last one, so each changed answer
    ''' alternates the cell between solid and confetti, both using the shared iColor as foreground.
    ''' </summary>
    Private Sub ChangePattern(ByVal DeviceID As Integer, ByVal CurShape As PPT.Shape)
        ' MarkResponse sets HasResponse only after this call, so a device's first answer finds
        ' HasResponse False and takes the solid branch. A second, different answer finds
        ' HasResponse True and HasPattern False and gets confetti, and a third switches back to
        ' solid.
        If Not m_oRespTableInfo(DeviceID - m_iStart).HasPattern And m_oRespTableInfo(DeviceID - m_iStart).HasResponse Then
            CurShape.Fill.Patterned(MSOffice.MsoPatternType.msoPatternLargeConfetti)
            ' Versions above 11 use the theme colour Accent 3 for the pattern background; earlier
            ' versions use the colour-scheme Accent 3 entry.
            If Val(PPApp.Version) > 11 Then
                CurShape.Fill.BackColor.ObjectThemeColor = Microsoft.Office.Core.MsoThemeColorIndex.msoThemeColorAccent3
            Else
                CurShape.Fill.BackColor.SchemeColor = PPT.PpColorSchemeIndex.ppAccent3
            End If
            CurShape.Fill.ForeColor.RGB = iColor
            m_oRespTableInfo(DeviceID - m_iStart).HasPattern = True
        Else
            CurShape.Fill.Solid()
            CurShape.Fill.ForeColor.RGB = iColor
            m_oRespTableInfo(DeviceID - m_iStart).HasPattern = False
        End If
    End Sub

    ''' <summary>
    ''' Same state toggle as ChangePattern, for a rotating table whose device number is not on the
    ''' page now shown; only the flag changes, and the rotate tick applies it when that number's
    ''' page is drawn.
    ''' </summary>
    Private Sub ChangePatternRotate(ByVal DeviceID As Integer)

        If Not m_oRespTableInfo(DeviceID - m_iStart).HasPattern And m_oRespTableInfo(DeviceID - m_iStart).HasResponse Then

            m_oRespTableInfo(DeviceID - m_iStart).HasPattern = True
        Else
            m_oRespTableInfo(DeviceID - m_iStart).HasPattern = False

        End If
    End Sub



    ''' <summary>
    ''' Places the response-grid picture in the lower-right corner of a slide, replacing an existing
    ''' response or non-response grid. AddNonResponseGrid follows the same steps with the other
    ''' image, and the two grouped variants add a caption under the picture.
    ''' </summary>
    Public Sub AddRespGrid(ByRef oSlide As PPT.Slide)
        Dim iShapeIndex As Integer
        Dim iSlideHeight As Integer
        Dim iSlideWidth As Integer
        Dim oResponseGrid As MSPowerPoint.Shape

        ' Slides without a SlideGUID tag, and slides tagged TB, PB or V, get nothing; the same
        ' test guards every Add method in this class.
        If oSlide.Tags("SlideGUID") = "" Or oSlide.Tags("SlideType") = "TB" _
           Or oSlide.Tags("SlideType") = "PB" Or oSlide.Tags("SlideType") = "V" Then
            Exit Sub
        End If

        ' Slide size is held in Integer variables, so fractional point sizes are rounded before
        ' positioning.
        iSlideHeight = PPApp.ActivePresentation.PageSetup.SlideHeight
        iSlideWidth = PPApp.ActivePresentation.PageSetup.SlideWidth

        ' Screen updating is off while the shape is built and is switched back on as the last
        ' step.
        ShowScreenUpdating = False

        ' Removes the first shape named ResponseGrid or NonResponseGrid, compared
        ' case-insensitively. Exit For is needed because deleting shifts later shapes down by one
        ' while the loop bound was fixed at the start; any further matching shapes stay.
        For iShapeIndex = 1 To oSlide.Shapes.Count
            If oSlide.Shapes.Item(iShapeIndex).Name.ToUpper = "RESPONSEGRID" Or _
               oSlide.Shapes.Item(iShapeIndex).Name.ToUpper = "NONRESPONSEGRID" Then
                oSlide.Shapes.Item(iShapeIndex).Delete()
                Exit For
            End If
        Next

        ' The picture is inserted off the slide at -1000, -1000, 70 by 90 points, and moved into
        ' place afterwards; its path comes from the configured placeholders folder.
        oResponseGrid = oSlide.Shapes.AddPicture(m_oSettings.GetPath(Settings.TurningPointPaths.Placeholders) _
                           & "\responsegrid.png", Microsoft.Office.Core.MsoTriState.msoFalse, _
                           Microsoft.Office.Core.MsoTriState.msoTrue, -1000, -1000, _
                           70, 90)
        ' Kept hidden while it is moved, renamed and passed to RTLAlignShape, and shown only
        ' afterwards.
        oResponseGrid.Visible = Microsoft.Office.Core.MsoTriState.msoFalse
        ' The bottom edge sits 100 points above the slide bottom and the right edge on the slide's
        ' right edge; on a 540-point-high slide a 90-point picture gets Top 350.
        oResponseGrid.Top = iSlideHeight - (oResponseGrid.Height + 100)
        oResponseGrid.Left = iSlideWidth - oResponseGrid.Width
        oResponseGrid.Name = "ResponseGrid"
        oResponseGrid.Tags.Add("IsRespGrid", "True")

        Language.RTLAlignShape(oSlide, oResponseGrid)


        oResponseGrid.Visible = Microsoft.Office.Core.MsoTriState.msoTrue

        ShowScreenUpdating = True
    End Sub

    ''' <summary>
    ''' Variant of AddRespGrid that adds a caption from DISPLAYTEXT over the picture and groups the
    ''' two into one shape named ResponseGrid, so the delete loop in any of the four Add methods
    ''' removes both at once.
    ''' </summary>
    Public Sub AddTransRespGrid(ByRef oSlide As PPT.Slide)
        Dim iShapeIndex As Integer
        Dim iSlideHeight As Integer
        Dim iSlideWidth As Integer
        Dim oRespGroup As MSPowerPoint.Shape
        Dim oRGShape As MSPowerPoint.Shape
        Dim oTextShape As MSPowerPoint.Shape

        If oSlide.Tags("SlideGUID") = "" Or oSlide.Tags("SlideType") = "TB" _
           Or oSlide.Tags("SlideType") = "PB" Or oSlide.Tags("SlideType") = "V" Then
            Exit Sub
        End If

        iSlideHeight = PPApp.ActivePresentation.PageSetup.SlideHeight
        iSlideWidth = PPApp.ActivePresentation.PageSetup.SlideWidth

        ShowScreenUpdating = False

        For iShapeIndex = 1 To oSlide.Shapes.Count
            If oSlide.Shapes.Item(iShapeIndex).Name.ToUpper = "RESPONSEGRID" Or _
               oSlide.Shapes.Item(iShapeIndex).Name.ToUpper = "NONRESPONSEGRID" Then
                oSlide.Shapes.Item(iShapeIndex).Delete()
                Exit For
            End If
        Next

        oRGShape = oSlide.Shapes.AddPicture(m_oSettings.GetPath(Settings.TurningPointPaths.Placeholders) _
                           & "\responsegrid.png", Microsoft.Office.Core.MsoTriState.msoFalse, _
                           Microsoft.Office.Core.MsoTriState.msoTrue, -1000, -1000, _
                           100, 80)
        ' In right-to-left mode the picture is mirrored horizontally before positioning.
        If m_bRightToLeft Then oRGShape.Flip(Microsoft.Office.Core.MsoFlipCmd.msoFlipHorizontal)
        oRGShape.Visible = Microsoft.Office.Core.MsoTriState.msoFalse
        oRGShape.Top = iSlideHeight - (oRGShape.Height + 100)
        oRGShape.Left = iSlideWidth - oRGShape.Width
        oRGShape.Name = "RGShape"

        ' The caption box starts off-slide at 200 by 50 points; with autosize off, the 100-by-40
        ' size set below holds whatever the text length.
        oTextShape = oSlide.Shapes.AddTextbox(Microsoft.Office.Core.MsoTextOrientation.msoTextOrientationHorizontal, -1000, -1000, 200, 50)
        oTextShape.Name = "RGTransText"
        oTextShape.TextFrame.TextRange.ParagraphFormat.Bullet.Type = PPT.PpBulletType.ppBulletNone
        oTextShape.TextFrame.AutoSize = PPT.PpAutoSize.ppAutoSizeNone
        oTextShape.TextFrame.TextRange.Text = DISPLAYTEXT.Item("TBar-ResponseGrid")
        oTextShape.TextFrame.TextRange.Paragraphs(1, 1).ParagraphFormat.Alignment = PPT.PpParagraphAlignment.ppAlignCenter
        oTextShape.TextFrame.TextRange.Font.Size = 18
        oTextShape.ZOrder(Microsoft.Office.Core.MsoZOrderCmd.msoBringToFront)
        With oTextShape.TextFrame.TextRange
            .Font.Name = "Tahoma"
            .Font.Size = 9
            .Font.Bold = Microsoft.Office.Core.MsoTriState.msoTrue
            .Font.Color.RGB = RGB(0, 0, 0)
            .Font.Shadow = Microsoft.Office.Core.MsoTriState.msoTrue
        End With
        oTextShape.Height = 40
        oTextShape.Width = 100
        ' The caption is placed 40 points below the picture's top and aligned with its left edge,
        ' so it overlays the lower half of the 80-point picture.
        oTextShape.Top = oRGShape.Top + 40
        oTextShape.Left = oRGShape.Left
        ' The two shapes are selected by the names just assigned and grouped, then the group is
        ' positioned by the same bottom-right rule used for a single picture.
        oRespGroup = oSlide.Shapes.Range(New String() {"RGShape", "RGTransText"}).Group()
        oRespGroup.Visible = Microsoft.Office.Core.MsoTriState.msoFalse
        oRespGroup.Top = iSlideHeight - oRespGroup.Height - 100
        oRespGroup.Left = iSlideWidth - oRespGroup.Width
        oRespGroup.Visible = Microsoft.Office.Core.MsoTriState.msoTrue
        ' The group takes the ResponseGrid name, so later calls treat it like the plain picture.
        oRespGroup.Name = "ResponseGrid"
        oRespGroup.Tags.Add("IsRespGrid", "True")
        oRespGroup.ZOrder(Microsoft.Office.Core.MsoZOrderCmd.msoBringToFront)

        Language.RTLAlignShape(oSlide, oRespGroup)

        ' The picture was hidden before grouping; it is switched back on here so it shows inside
        ' the now-visible group.
        oRGShape.Visible = Microsoft.Office.Core.MsoTriState.msoTrue

        ShowScreenUpdating = True
    End Sub

    ''' <summary>
    ''' Same steps as AddRespGrid with nonresponsegrid.png and the name NonResponseGrid; the delete
    ''' loop checks both names, so it replaces whichever kind of grid it finds first.
    ''' </summary>
    Public Sub AddNonResponseGrid(ByRef oSlide As PPT.Slide)
        Dim iShapeIndex As Integer
        Dim iSlideHeight As Integer
        Dim iSlideWidth As Integer
        Dim oNonResponseGrid As MSPowerPoint.Shape

        If oSlide.Tags("SlideGUID") = "" Or oSlide.Tags("SlideType") = "TB" _
           Or oSlide.Tags("SlideType") = "PB" Or oSlide.Tags("SlideType") = "V" Then
            Exit Sub
        End If

        iSlideHeight = PPApp.ActivePresentation.PageSetup.SlideHeight
        iSlideWidth = PPApp.ActivePresentation.PageSetup.SlideWidth

        ShowScreenUpdating = False

        For iShapeIndex = 1 To oSlide.Shapes.Count
            If oSlide.Shapes.Item(iShapeIndex).Name.ToUpper = "NONRESPONSEGRID" Or _
               oSlide.Shapes.Item(iShapeIndex).Name.ToUpper = "RESPONSEGRID" Then
                oSlide.Shapes.Item(iShapeIndex).Delete()
                Exit For
            End If
        Next

        oNonResponseGrid = oSlide.Shapes.AddPicture(m_oSettings.GetPath(Settings.TurningPointPaths.Placeholders) _
                           & "\nonresponsegrid.png", Microsoft.Office.Core.MsoTriState.msoFalse, _
                           Microsoft.Office.Core.MsoTriState.msoTrue, -1000, -1000, _
                           70, 90)
        oNonResponseGrid.Visible = Microsoft.Office.Core.MsoTriState.msoFalse
        oNonResponseGrid.Top = iSlideHeight - (oNonResponseGrid.Height + 100)
        oNonResponseGrid.Left = iSlideWidth - oNonResponseGrid.Width
        oNonResponseGrid.Name = "NonResponseGrid"
        oNonResponseGrid.Tags.Add("IsRespGrid", "True")

        Language.RTLAlignShape(oSlide, oNonResponseGrid)

        oNonResponseGrid.Visible = Microsoft.Office.Core.MsoTriState.msoTrue

        ShowScreenUpdating = True
    End Sub

    ''' <summary>
    ''' Grouped caption-and-picture variant of AddNonResponseGrid; the caption reads the
    ''' TBar-NonResponseGrid display text and the group is named NonResponseGrid.
    ''' </summary>
    Public Sub AddTransNonResponseGrid(ByRef oSlide As PPT.Slide)
        Dim iShapeIndex As Integer
        Dim iSlideHeight As Integer
        Dim iSlideWidth As Integer
        Dim oNonRespGroup As MSPowerPoint.Shape
        Dim oNonRGShape As MSPowerPoint.Shape
        Dim oTextShape As MSPowerPoint.Shape

        If oSlide.Tags("SlideGUID") = "" Or oSlide.Tags("SlideType") = "TB" _
           Or oSlide.Tags("SlideType") = "PB" Or oSlide.Tags("SlideType") = "V" Then
            Exit Sub
        End If

        iSlideHeight = PPApp.ActivePresentation.PageSetup.SlideHeight
        iSlideWidth = PPApp.ActivePresentation.PageSetup.SlideWidth

        ShowScreenUpdating = False

        For iShapeIndex = 1 To oSlide.Shapes.Count
            If oSlide.Shapes.Item(iShapeIndex).Name.ToUpper = "NONRESPONSEGRID" Or _
               oSlide.Shapes.Item(iShapeIndex).Name.ToUpper = "RESPONSEGRID" Then
                oSlide.Shapes.Item(iShapeIndex).Delete()
                Exit For
            End If
        Next

        oNonRGShape = oSlide.Shapes.AddPicture(m_oSettings.GetPath(Settings.TurningPointPaths.Placeholders) _
                           & "\nonresponsegrid.png", Microsoft.Office.Core.MsoTriState.msoFalse, _
                           Microsoft.Office.Core.MsoTriState.msoTrue, -1000, -1000, _
                           100, 80)
        If m_bRightToLeft Then oNonRGShape.Flip(Microsoft.Office.Core.MsoFlipCmd.msoFlipHorizontal)
        oNonRGShape.Visible = Microsoft.Office.Core.MsoTriState.msoFalse
        oNonRGShape.Top = iSlideHeight - (oNonRGShape.Height + 100)
        oNonRGShape.Left = iSlideWidth - oNonRGShape.Width
        oNonRGShape.Name = "NonRGShape"

        oTextShape = oSlide.Shapes.AddTextbox(Microsoft.Office.Core.MsoTextOrientation.msoTextOrientationHorizontal, -1000, -1000, 200, 50)
        oTextShape.Name = "RGTransText"
        oTextShape.TextFrame.TextRange.ParagraphFormat.Bullet.Type = PPT.PpBulletType.ppBulletNone
        oTextShape.TextFrame.AutoSize = PPT.PpAutoSize.ppAutoSizeNone
        oTextShape.TextFrame.TextRange.Text = DISPLAYTEXT.Item("TBar-NonResponseGrid")
        oTextShape.TextFrame.TextRange.Paragraphs(1, 1).ParagraphFormat.Alignment = PPT.PpParagraphAlignment.ppAlignCenter
        oTextShape.TextFrame.TextRange.Font.Size = 18
        oTextShape.ZOrder(Microsoft.Office.Core.MsoZOrderCmd.msoBringToFront)
        With oTextShape.TextFrame.TextRange
            .Font.Name = "Tahoma"
            .Font.Size = 9
            .Font.Bold = Microsoft.Office.Core.MsoTriState.msoTrue
            ' Caption text is white here, where the response-grid caption is black.
            .Font.Color.RGB = RGB(255, 255, 255)
            .Font.Shadow = Microsoft.Office.Core.MsoTriState.msoTrue
        End With
        oTextShape.Height = 40
        oTextShape.Width = 100
        oTextShape.Top = oNonRGShape.Top + 40
        oTextShape.Left = oNonRGShape.Left
        oNonRespGroup = oSlide.Shapes.Range(New String() {"NonRGShape", "RGTransText"}).Group()
        oNonRespGroup.Visible = Microsoft.Office.Core.MsoTriState.msoFalse
        oNonRespGroup.Top = iSlideHeight - oNonRespGroup.Height - 100
        oNonRespGroup.Left = iSlideWidth - oNonRespGroup.Width
        oNonRespGroup.Visible = Microsoft.Office.Core.MsoTriState.msoTrue
        oNonRespGroup.Tags.Add("IsRespGrid", "True")
        oNonRespGroup.Name = "NonResponseGrid"
        oNonRespGroup.ZOrder(Microsoft.Office.Core.MsoZOrderCmd.msoBringToFront)

        Language.RTLAlignShape(oSlide, oNonRespGroup)

        ' As in AddTransRespGrid, the picture hidden before grouping is made visible inside the
        ' group.
        oNonRGShape.Visible = Microsoft.Office.Core.MsoTriState.msoTrue

        ShowScreenUpdating = True
    End Sub

   
    ''' <summary>
    ''' Add Responses table
    ''' </summary>
    ''' <param name="oSlide">The Slide</param>
    ''' <param name="IsFixed">if true to fixed , if false to rotate</param>
    Public Sub AddRespTable(ByRef oSlide As PPT.Slide, ByVal IsFixed As Boolean)


        ' Resets the per-device state, deletes the tagged table already on the slide (keeping its
        ' position when it is large enough) and adds a new table numbered 1 to GetRange(). Fixed
        ' tables hold every number at once; rotating tables are 2 rows of 20 that the rotate timer
        ' pages through.
        Dim iShapeIndex As Integer
        Dim iCount As Integer
        Dim iRowIndex As Integer
        Dim iColIndex As Integer
        Dim iRange As Integer

        Dim oTable As PPT.Table
        Dim oTableShape As PPT.Shape
        Dim iCellSize As Double
        Dim iStart As Integer = 1
        Dim iTop As Integer, iLeft As Integer
        Dim iOldNumber As Integer

        ' GetRange() gives the highest device number; numbering always starts at the local iStart
        ' of 1.
        iRange = GetRange()
        If oSlide.Tags("SlideGUID") = "" Or oSlide.Tags("SlideType") = "TB" _
           Or oSlide.Tags("SlideType") = "PB" Or oSlide.Tags("SlideType") = "V" Then
            Exit Sub
        End If

        ' The array gets iRange elements, indices 0 to iRange - 1, one per table number; with 45
        ' devices, ReDim(44) gives 45 entries.
        ReDim m_oRespTableInfo(iRange - iStart)
        For iShapeIndex = 0 To UBound(m_oRespTableInfo)
            m_oRespTableInfo(iShapeIndex).Clear()
        Next


        ' Only the first shape holding a table tagged IsRespTable = True is replaced; Exit For
        ' stops the scan, since deleting shifts later shape indices.
        For iShapeIndex = 1 To oSlide.Shapes.Count
            If oSlide.Shapes.Item(iShapeIndex).HasTable = Microsoft.Office.Core.MsoTriState.msoTrue Then
                If oSlide.Shapes.Item(iShapeIndex).Tags.Item("IsRespTable") = "True" Then
                    ' A table with fewer cells than devices is deleted without saving its place,
                    ' so the new table gets the default position set further down.
                    If oSlide.Shapes.Item(iShapeIndex).Table.Columns.Count * oSlide.Shapes.Item(iShapeIndex).Table.Rows.Count < iRange - iStart + 1 Then 'Delete existing table
                        oSlide.Shapes.Item(iShapeIndex).Delete()
                    Else 'Save position but delete existing table.
                        ' Otherwise its Top, Left and row count are kept; the new table reuses Top
                        ' and Left only when it ends up with the same row count.
                        iTop = oSlide.Shapes.Item(iShapeIndex).Top
                        iLeft = oSlide.Shapes.Item(iShapeIndex).Left
                        iOldNumber = oSlide.Shapes.Item(iShapeIndex).Table.Rows.Count
                        oSlide.Shapes.Item(iShapeIndex).Delete()

                    End If
                    Exit For
                End If


            End If
        Next

        ' iCount is the number of cells that need a number, e.g. 45 for a range of 1 to 45.
        iCount = iRange - iStart + 1

        ' Starts as a single cell at Left equal to one 22nd of the master width, Top 500, with
        ' that same width; columns and rows are added below. Both version branches make the same
        ' call.
        If Val(PPApp.Version) < 12 Then
            oTableShape = oSlide.Shapes.AddTable(1, 1, oSlide.Master.Width / 22, 500, oSlide.Master.Width / 22, 12)
        Else
            oTableShape = oSlide.Shapes.AddTable(1, 1, oSlide.Master.Width / 22, 500, oSlide.Master.Width / 22, 12)
        End If

        ' IsFixed is stored as a tag string that ValidateRespTable, MarkResponse and
        ' ClearRespTable compare with "True" or "False"; the IsRespTable tag is how ClearRespTable
        ' and this method find the table again.
        oTableShape.Tags.Add("IsFixed", IsFixed)
        oTableShape.Tags.Add("IsRespTable", True)
        oTableShape.Name = "ResponseTable"
        oTable = oTableShape.Table
        ' The new shape becomes the current table at once, so ValidateRespTable can tag it after
        ' this returns.
        m_oCurrentTable = oTableShape

        If Val(PPApp.Version) < 12 Then
            oTable.Cell(1, 1).Shape.TextFrame.TextRange.Font.Name = "Times New Roman"
            oTable.Cell(1, 1).Shape.TextFrame.TextRange.Font.Bold = MSOffice.MsoTriState.msoTrue
            ' Cell 1,1 is formatted while it holds a single space and is then emptied; before
            ' version 12 this is all the per-cell formatting the table receives, because the
            ' styling loop below runs only from version 12.
            oTable.Cell(1, 1).Shape.TextFrame.TextRange.Text = " "
            oTable.Cell(1, 1).Shape.TextFrame.TextRange.Font.Size = 12
            oTable.Cell(1, 1).Shape.TextFrame.TextRange.Text = ""
            oTable.Cell(1, 1).Shape.TextFrame.TextRange.ParagraphFormat.Alignment = PPT.PpParagraphAlignment.ppAlignCenter
        Else
            oTable.Cell(1, 1).Shape.TextFrame2.TextRange.Font.Name = "Times New Roman"
            oTable.Cell(1, 1).Shape.TextFrame2.TextRange.Font.Bold = MSOffice.MsoTriState.msoTrue
            oTable.Cell(1, 1).Shape.TextFrame2.TextRange.Text = " "
            oTable.Cell(1, 1).Shape.TextFrame2.TextRange.Font.Size = 12
            oTable.Cell(1, 1).Shape.TextFrame2.TextRange.Text = ""
            oTable.Cell(1, 1).Shape.TextFrame2.TextRange.ParagraphFormat.Alignment = Microsoft.Office.Core.MsoParagraphAlignment.msoAlignCenter
        End If

        ' iColor takes the new cell's default fill colour; ChangePattern and the version-12 rotate
        ' tick paint answered cells with it.
        iColor = oTable.Cell(1, 1).Shape.Fill.ForeColor.RGB

        oTable.TableDirection = PPT.PpDirection.ppDirectionLeftToRight
        ' Fixed layout: up to 20 numbers go in one row of iCount cells; above 20 the table is 20
        ' columns wide with enough rows for every number. For 45, Int(45 / 20) = 2 rows are added
        ' to the first, giving 3 rows and 60 cells; for 40, 40 / 20 - 1 = 1 row is added, giving
        ' exactly 2 rows.
        If IsFixed Then
            If iCount > 20 Then
                For iColIndex = 1 To 19
                    oTable.Columns.Add()
                Next

                If iCount Mod 20 = 0 Then
                    For iRowIndex = 1 To iCount / 20 - 1
                        oTable.Rows.Add()
                    Next
                Else
                    For iRowIndex = 1 To Int(iCount / 20)
                        oTable.Rows.Add()
                    Next
                End If
            Else
                For iColIndex = 1 To iCount - 1
                    oTable.Columns.Add()
                Next
            End If

        Else
            ' The rotating layout is always 20 columns by 2 rows, one 40-number page, whatever the
            ' range; the CurrentStart tag starts the page at 1.
            For iColIndex = 1 To 19
                oTable.Columns.Add()
            Next

            oTable.Rows.Add()
            oTableShape.Tags.Add("CurrentStart", 1)
        End If

        'Set its position.
        If oTable.Rows.Count = iOldNumber Then
            ' Same row count as the deleted table, so the new one takes the saved position. With
            ' no saved table iOldNumber is 0, which never matches, since the table has at least
            ' one row.
            oTableShape.Top = iTop
            oTableShape.Left = iLeft
        Else
            ' Otherwise the table is placed with Top at 522 minus 22 points per row; 3 rows give
            ' Top 456.
            oTableShape.Top = 522 - (oTable.Rows.Count * 22)
        End If

        ' Cells are numbered row by row from 1 to iRange; surplus cells in the last row stay
        ' empty, e.g. cells 46 to 60 of a 3-row table for 45 devices.
        iCount = iStart
        For iRowIndex = 1 To oTable.Rows.Count
            For iColIndex = 1 To oTable.Columns.Count
                ' From version 12 each cell gets its own styling: text in the foreground scheme
                ' colour, a solid background fill that is then hidden, visible borders and bold
                ' text. Fill.Visible False is the unanswered look that MarkResponse reverses.
                If (Val(PPApp.Version) < 12) Then
                Else
                    oTable.Cell(iRowIndex, iColIndex).Shape.TextFrame2.TextRange.Font.Fill.ForeColor.SchemeColor = Microsoft.Office.Interop.PowerPoint.PpColorSchemeIndex.ppForeground
                    oTable.Cell(iRowIndex, iColIndex).Shape.Fill.Solid()
                    oTable.Cell(iRowIndex, iColIndex).Shape.Fill.BackColor.SchemeColor = Microsoft.Office.Interop.PowerPoint.PpColorSchemeIndex.ppBackground
                    oTable.Cell(iRowIndex, iColIndex).Shape.Fill.Visible = Microsoft.Office.Core.MsoTriState.msoFalse
                    oTable.Cell(iRowIndex, iColIndex).Borders(Microsoft.Office.Interop.PowerPoint.PpBorderType.ppBorderRight).Visible = Microsoft.Office.Core.MsoTriState.msoCTrue
                    oTable.Cell(iRowIndex, iColIndex).Borders(Microsoft.Office.Interop.PowerPoint.PpBorderType.ppBorderTop).Visible = Microsoft.Office.Core.MsoTriState.msoCTrue
                    oTable.Cell(iRowIndex, iColIndex).Borders(Microsoft.Office.Interop.PowerPoint.PpBorderType.ppBorderBottom).Visible = Microsoft.Office.Core.MsoTriState.msoCTrue
                    oTable.Cell(iRowIndex, iColIndex).Borders(Microsoft.Office.Interop.PowerPoint.PpBorderType.ppBorderBottom).Weight = 1
                    oTable.Cell(iRowIndex, iColIndex).Borders(Microsoft.Office.Interop.PowerPoint.PpBorderType.ppBorderLeft).Visible = Microsoft.Office.Core.MsoTriState.msoCTrue
                    oTable.Cell(iRowIndex, iColIndex).Shape.TextFrame2.TextRange.Font.Bold = Microsoft.Office.Core.MsoTriState.msoTrue
                End If
                If iCount <= iRange Then
                    If Val(PPApp.Version) < 12 Then
                        ' Before version 12 the text goes through TextFrame and is made bold per
                        ' cell; from 12, TextFrame2 is used and bold was already set in the
                        ' styling block.
                        oTable.Cell(iRowIndex, iColIndex).Shape.TextFrame.TextRange.Text = iCount
                        iCount = iCount + 1
                        oTable.Cell(iRowIndex, iColIndex).Shape.TextFrame.TextRange.Font.Bold = Microsoft.Office.Core.MsoTriState.msoTrue
                    Else
                        oTable.Cell(iRowIndex, iColIndex).Shape.TextFrame2.TextRange.Text = iCount
                        iCount = iCount + 1
                    End If

                End If

            Next
        Next

        ' Width is recomputed as one 22nd of the master width per column; 20 columns on a
        ' 720-point master give about 654.5 points.
        iCellSize = oSlide.Master.Width / 22
        oTableShape.Width = iCellSize * oTable.Columns.Count

        Language.RTLAlignShape(oSlide, oTableShape)

        ' Local COM references are dropped here; the shape stays reachable through
        ' m_oCurrentTable.
        oTableShape = Nothing
        oTable = Nothing
    End Sub

    ''' <summary>
    ''' Reuses the tagged table on the slide instead of rebuilding it: clears the per-device state
    ''' and the extra-device list, renumbers cells from m_iStart to m_iEnd, hides every fill and
    ''' makes the table current again. ValidateRespTable calls it when the existing table's shape
    ''' still fits the range.
    ''' </summary>
    Private Sub ClearRespTable(ByRef oSlide As PPT.Slide, Optional ByVal bFromReset As Boolean = False)
        Dim iRowIndex As Int32
        Dim iColIndex As Int32
        Dim iAnswer As Int32
        Dim iShapeIndex As Integer = -1

        Dim oTable As PPT.Table
        ' The state array is resized to m_iEnd - m_iStart + 1 elements, matching AddRespTable when
        ' m_iStart is 1.
        ReDim m_oRespTableInfo(m_iEnd - m_iStart)
        For iShapeIndex = 0 To UBound(m_oRespTableInfo)
            m_oRespTableInfo(iShapeIndex).Clear()
        Next

        ' Finds the first shape tagged IsRespTable = True; if there is none the method returns
        ' with only the state reset done.
        iShapeIndex = -1
        For iRowIndex = 1 To oSlide.Shapes.Count
            If oSlide.Shapes.Item(iRowIndex).Tags.Item("IsRespTable") = "True" Then
                iShapeIndex = iRowIndex
                Exit For
            End If
        Next
        If iShapeIndex = -1 Then Exit Sub
        ' Extra device numbers are dropped only when a table is found, so unknown devices get
        ' fresh numbers after the reset. The GC calls run the finalizers of released COM wrappers
        ' before the table is touched.
        oExtraDevices.Clear()
        System.GC.Collect()
        System.GC.WaitForPendingFinalizers()

        ' The fill colour of cell 1,1 is re-read into iColor; 0 (black) or 16777215 (white,
        ' &HFFFFFF) falls back to the slide colour scheme's fill colour.
        iColor = oSlide.Shapes(iShapeIndex).Table.Cell(1, 1).Shape.Fill.ForeColor.RGB
        If iColor = 0 Or iColor = 16777215 Then
            iColor = oSlide.ColorScheme.Colors(Microsoft.Office.Interop.PowerPoint.PpColorSchemeIndex.ppFill).RGB
        End If
        If Val(PPApp.Version) < 12 Then
            If Not oSlide.Shapes.Item(iShapeIndex) Is Nothing Then
                oTable = oSlide.Shapes.Item(iShapeIndex).Table
                iAnswer = m_iStart
                For iRowIndex = 1 To oSlide.Shapes.Item(iShapeIndex).Table.Rows.Count
                    For iColIndex = 1 To oSlide.Shapes.Item(iShapeIndex).Table.Columns.Count
                        If iAnswer <= m_iEnd Then
                            oSlide.Shapes.Item(iShapeIndex).Table.Cell(iRowIndex, iColIndex).Shape.TextFrame.TextRange.Text = iAnswer
                            iAnswer = iAnswer + 1
                        Else
                            oSlide.Shapes.Item(iShapeIndex).Table.Cell(iRowIndex, iColIndex).Shape.TextFrame.TextRange.Text = ""
                        End If

                        ' Before version 12 the fill changes are wrapped in Try, so a cell that
                        ' rejects them is still renumbered.
                        Try
                            oSlide.Shapes.Item(iShapeIndex).Table.Cell(iRowIndex, iColIndex).Shape.Fill.Solid()
                            oSlide.Shapes.Item(iShapeIndex).Table.Cell(iRowIndex, iColIndex).Shape.Fill.BackColor.SchemeColor = PPT.PpColorSchemeIndex.ppBackground
                            oSlide.Shapes.Item(iShapeIndex).Table.Cell(iRowIndex, iColIndex).Shape.Fill.Visible = MSOffice.MsoTriState.msoFalse

                        Catch ex As Exception
                        End Try

                    Next
                Next
                ' For a rotating table the page is reset to m_iStart, and if cell 1,1 does not
                ' already show m_iStart the two rows are rewritten explicitly.
                If oSlide.Shapes.Item(iShapeIndex).Tags.Item("IsFixed") = "False" Then
                    oSlide.Shapes.Item(iShapeIndex).Tags.Add("CurrentStart", m_iStart)
                    If Not (oSlide.Shapes.Item(iShapeIndex).Table.Cell(1, 1).Shape.TextFrame.TextRange.Text = CStr(m_iStart)) Then
                        iColIndex = 1
                        ' Row 1 takes m_iStart to m_iStart + 19, blanking numbers past m_iEnd.
                        ' When the loop ends iAnswer is one past its limit, m_iStart + 20, so row
                        ' 2 starts there; with m_iStart 1 and m_iEnd 30, row 2 shows 21 to 30 and
                        ' then ten blanks.
                        For iAnswer = CInt(CStr(m_iStart)) To CStr(m_iStart) + 19
                            If iAnswer <= m_iEnd Then
                                oSlide.Shapes.Item(iShapeIndex).Table.Cell(1, iColIndex).Shape.TextFrame.TextRange.Text = iAnswer
                            Else
                                oSlide.Shapes.Item(iShapeIndex).Table.Cell(1, iColIndex).Shape.TextFrame.TextRange.Text = ""
                            End If
                            iColIndex = iColIndex + 1
                        Next
                        iColIndex = 1
                        For iAnswer = iAnswer To iAnswer + 19
                            If iAnswer <= m_iEnd Then
                                oSlide.Shapes.Item(iShapeIndex).Table.Cell(2, iColIndex).Shape.TextFrame.TextRange.Text = iAnswer
                            Else
                                oSlide.Shapes.Item(iShapeIndex).Table.Cell(2, iColIndex).Shape.TextFrame.TextRange.Text = ""
                            End If
                            iColIndex = iColIndex + 1
                        Next
                    End If
                End If
            End If
        Else
            If Not oSlide.Shapes.Item(iShapeIndex) Is Nothing Then
                oTable = oSlide.Shapes.Item(iShapeIndex).Table
                iAnswer = m_iStart
                For iRowIndex = 1 To oSlide.Shapes.Item(iShapeIndex).Table.Rows.Count
                    For iColIndex = 1 To oSlide.Shapes.Item(iShapeIndex).Table.Columns.Count
                        oSlide.Shapes.Item(iShapeIndex).Table.Cell(iRowIndex, iColIndex).Shape.Fill.Solid()
                        oSlide.Shapes.Item(iShapeIndex).Table.Cell(iRowIndex, iColIndex).Shape.Fill.BackColor.SchemeColor = PPT.PpColorSchemeIndex.ppBackground
                        oSlide.Shapes.Item(iShapeIndex).Table.Cell(iRowIndex, iColIndex).Shape.Fill.Visible = MSOffice.MsoTriState.msoFalse
                        If iAnswer <= m_iEnd Then
                            oSlide.Shapes.Item(iShapeIndex).Table.Cell(iRowIndex, iColIndex).Shape.TextFrame2.TextRange.Text = iAnswer
                            iAnswer = iAnswer + 1
                        Else
                            oSlide.Shapes.Item(iShapeIndex).Table.Cell(iRowIndex, iColIndex).Shape.TextFrame2.TextRange.Text = ""
                        End If

                    Next
                Next
                ' Same rotating-page reset as in the earlier branch, read and written through
                ' TextFrame2.
                If oSlide.Shapes.Item(iShapeIndex).Tags.Item("IsFixed") = "False" Then
                    oSlide.Shapes.Item(iShapeIndex).Tags.Add("CurrentStart", m_iStart)
                    If Not (oSlide.Shapes.Item(iShapeIndex).Table.Cell(1, 1).Shape.TextFrame2.TextRange.Text = CStr(m_iStart)) Then
                        iColIndex = 1
                        For iAnswer = CInt(CStr(m_iStart)) To CStr(m_iStart) + 19
                            If iAnswer <= m_iEnd Then
                                oSlide.Shapes.Item(iShapeIndex).Table.Cell(1, iColIndex).Shape.TextFrame2.TextRange.Text = iAnswer
                            Else
                                oSlide.Shapes.Item(iShapeIndex).Table.Cell(1, iColIndex).Shape.TextFrame2.TextRange.Text = ""
                            End If
                            iColIndex = iColIndex + 1
                        Next
                        iColIndex = 1
                        For iAnswer = iAnswer To iAnswer + 19
                            If iAnswer <= m_iEnd Then
                                oSlide.Shapes.Item(iShapeIndex).Table.Cell(2, iColIndex).Shape.TextFrame2.TextRange.Text = iAnswer
                            Else
                                oSlide.Shapes.Item(iShapeIndex).Table.Cell(2, iColIndex).Shape.TextFrame2.TextRange.Text = ""
                            End If
                            iColIndex = iColIndex + 1
                        Next
                    End If
                End If
            End If
        End If


        ' The table is made visible and, unless called during a reset, brought to the front; then
        ' it becomes m_oCurrentTable.
        oSlide.Shapes.Item(iShapeIndex).Visible = Microsoft.Office.Core.MsoTriState.msoTrue
        If bFromReset = False Then
            oSlide.Shapes.Item(iShapeIndex).ZOrder(Microsoft.Office.Core.MsoZOrderCmd.msoBringToFront)
        End If

        m_oCurrentTable = oSlide.Shapes.Item(iShapeIndex)
    End Sub


    ''' <summary>
    ''' To validate the slide which contains the ResponseTable.
    ''' When user recall , insert sides , delete sides make the responsetable invalidate.
    ''' </summary>
    ''' <param name="oSlide"></param>
    Public Sub ValidateRespTable(ByRef oSlide As PPT.Slide, Optional ByVal bFromReset As Boolean = False)

        ' Re-checks the current table against the range from GetRange(), then either rebuilds it
        ' with AddRespTable or resets it with ClearRespTable. It acts only when m_oCurrentTable is
        ' already set, so a table must have been built or cleared once before; m_iStart and m_iEnd
        ' are reset to 1 and GetRange() on every run.
        Dim addnew As Boolean
        Dim iRowIndex As Integer
        Dim iColIndex As Integer
        ' Before version 12 only rotating tables get their fonts reapplied; from 12 every table
        ' does. Errors while restyling are ignored.
        If Val(PPApp.Version) < 12 Then
            If Not m_oCurrentTable Is Nothing Then
                Try
                    If m_oCurrentTable.Tags.Item("IsFixed") = "False" Then
                        For iColIndex = 1 To m_oCurrentTable.Table.Columns.Count
                            For iRowIndex = 1 To m_oCurrentTable.Table.Rows.Count
                                m_oCurrentTable.Table.Cell(iRowIndex, iColIndex).Shape.TextFrame.TextRange.Font.Name = "Times New Roman"
                                m_oCurrentTable.Table.Cell(iRowIndex, iColIndex).Shape.TextFrame.TextRange.Font.Size = 12
                                m_oCurrentTable.Table.Cell(iRowIndex, iColIndex).Shape.TextFrame.TextRange.Font.Bold = Microsoft.Office.Core.MsoTriState.msoTrue
                            Next
                        Next
                    End If
                Catch ex As Exception
                    'do nothing;
                End Try

                m_iStart = 1
                m_iEnd = GetRange()
                If m_oCurrentTable.Tags.Item("IsFixed") = "True" Then
                    ' A fixed table is rebuilt when it cannot hold every number, when it is a
                    ' single row wider than the count, or when it has more rows than needed. For
                    ' 30 devices a 1-by-20 table is too small; for 15 a 1-by-20 row is too wide;
                    ' for 25 a 3-row table exceeds Ceiling(25 / 20) = 2. Otherwise the cells are
                    ' just renumbered.
                    If m_oCurrentTable.Table.Columns.Count * m_oCurrentTable.Table.Rows.Count < m_iEnd - m_iStart + 1 Then 'Create New
                        addnew = True
                    ElseIf m_oCurrentTable.Table.Rows.Count = 1 And m_oCurrentTable.Table.Columns.Count > m_iEnd - m_iStart + 1 Then
                        addnew = True
                    ElseIf System.Math.Ceiling((m_iEnd - m_iStart + 1) / 20) < m_oCurrentTable.Table.Rows.Count Then
                        addnew = True
                    End If


                    If addnew = True Then
                        AddRespTable(oSlide, True)
                    Else
                        ClearRespTable(oSlide, bFromReset)
                    End If
                Else 'rotate table
                    ' A rotating table keeps its shape only at exactly 20 columns by 2 rows. After
                    ' a rebuild m_oCurrentTable already refers to the new table, so the
                    ' CurrentStart tag lands on it.
                    If m_oCurrentTable.Table.Columns.Count <> 20 Or m_oCurrentTable.Table.Rows.Count <> 2 Then
                        AddRespTable(oSlide, False)
                        m_oCurrentTable.Tags.Add("CurrentStart", m_iStart)
                    Else
                        ClearRespTable(oSlide, bFromReset)
                    End If
                End If
            End If
        Else

            If Not m_oCurrentTable Is Nothing Then

                Try

                    For iColIndex = 1 To m_oCurrentTable.Table.Columns.Count
                        For iRowIndex = 1 To m_oCurrentTable.Table.Rows.Count
                            m_oCurrentTable.Table.Cell(iRowIndex, iColIndex).Shape.TextFrame2.TextRange.Font.Name = "Times New Roman"
                            m_oCurrentTable.Table.Cell(iRowIndex, iColIndex).Shape.TextFrame2.TextRange.Font.Size = 12
                            m_oCurrentTable.Table.Cell(iRowIndex, iColIndex).Shape.TextFrame2.TextRange.Font.Bold = Microsoft.Office.Core.MsoTriState.msoTrue
                        Next
                    Next

                Catch ex As Exception
                    'do nothing;
                End Try

                m_iStart = 1
                m_iEnd = GetRange()
                ' From version 12 the table is also shown before the checks.
                m_oCurrentTable.Visible = Microsoft.Office.Core.MsoTriState.msoTrue
                If m_oCurrentTable.Tags.Item("IsFixed") = "True" Then
                    If m_oCurrentTable.Table.Columns.Count * m_oCurrentTable.Table.Rows.Count < m_iEnd - m_iStart + 1 Then 'Create New
                        addnew = True
                    ElseIf m_oCurrentTable.Table.Rows.Count = 1 And m_oCurrentTable.Table.Columns.Count > m_iEnd - m_iStart + 1 Then
                        addnew = True
                    ElseIf System.Math.Ceiling((m_iEnd - m_iStart + 1) / 20) < m_oCurrentTable.Table.Rows.Count Then
                        addnew = True
                    End If


                    If addnew = True Then
                        AddRespTable(oSlide, True)
                    Else
                        ClearRespTable(oSlide, bFromReset)
                    End If
                Else 'rotate table
                    If m_oCurrentTable.Table.Columns.Count <> 20 Or m_oCurrentTable.Table.Rows.Count <> 2 Then
                        AddRespTable(oSlide, False)
                        m_oCurrentTable.Tags.Add("CurrentStart", m_iStart)
                    Else
                        ClearRespTable(oSlide, bFromReset)
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Turns the device ID into a 1-based device number, shows the fill of that number's cell and
    ''' alternates the fill pattern whenever the answer differs from the device's last one. Devices
    ''' outside the state array are ignored; outside rotation the refresh timer is started.
    ''' </summary>
    Public Sub MarkResponse(ByVal DeviceID As String, ByVal Response As String)

        Dim lColIndex As Integer
        Dim lRowIndex As Integer
        Dim iCurrentDevice As Integer
        Dim iStartCell As Integer
        Dim iCurrentCell As Integer

        ' Listed participants are numbered by their position in DeviceIDs; a device not listed is
        ' looked up in, or added to, oExtraDevices and numbered after the whole list. With 10
        ' listed IDs, the first unknown device has extra index 0, becomes 10, then device number
        ' 11 after the +1 below.
        iCurrentDevice = m_oData.m_oCurrentParticipantList.DeviceIDs.IndexOf(UCase$(DeviceID))
        If iCurrentDevice = -1 Then
            iCurrentDevice = oExtraDevices.IndexOf(UCase$(DeviceID))

            If iCurrentDevice = -1 Then
                iCurrentDevice = oExtraDevices.Add(UCase$(DeviceID))
            End If

            iCurrentDevice = iCurrentDevice + m_oData.m_oCurrentParticipantList.DeviceIDs.Count
        End If
        iCurrentDevice = iCurrentDevice + 1

        If Not m_oCurrentTable Is Nothing Then
            ' Device numbers below 1 or past the state array are skipped, e.g. device 46 when the
            ' array holds 45 entries.
            If iCurrentDevice > 0 And iCurrentDevice - m_iStart <= UBound(m_oRespTableInfo) Then

                If m_oCurrentTable.Tags.Item("IsFixed") = "True" Then
                    ' Fixed table, number past the first row: row and column come from the offset
                    ' d - m_iStart. For device 45 with m_iStart 1, the row is Int((44 + 20) / 20)
                    ' = 3 and the column 44 Mod 20 + 1 = 5, the fifth cell of the row holding 41
                    ' to 60.
                    If iCurrentDevice > m_iStart + 19 Then
                        lRowIndex = Int((iCurrentDevice - m_iStart + 20) / 20)
                        lColIndex = (iCurrentDevice - m_iStart) Mod 20 + 1
                        ' A failed fill change is swallowed after a garbage-collection pass; the
                        ' pattern step below still runs.
                        Try
                            m_oCurrentTable.Table.Cell(lRowIndex, lColIndex).Shape.Fill.Visible = Microsoft.Office.Core.MsoTriState.msoTrue
                        Catch ex As Exception
                            System.GC.Collect()
                            System.GC.WaitForPendingFinalizers()
                        End Try

                        ' LastResponse being Nothing or a different answer triggers ChangePattern;
                        ' repeating the same answer leaves the fill as it is.
                        If (m_oRespTableInfo(iCurrentDevice - m_iStart).LastResponse Is Nothing OrElse _
                            Response <> m_oRespTableInfo(iCurrentDevice - m_iStart).LastResponse) Then
                            m_oRespTableInfo(iCurrentDevice - m_iStart).LastResponse = Response
                            ChangePattern(iCurrentDevice, m_oCurrentTable.Table.Cell(lRowIndex, lColIndex).Shape)
                        End If
                    Else
                        ' Numbers in the first row map straight to a column: device 7 with
                        ' m_iStart 1 is column 7.
                        lColIndex = iCurrentDevice - m_iStart + 1
                        Try
                            m_oCurrentTable.Table.Cell(1, lColIndex).Shape.Fill.Visible = Microsoft.Office.Core.MsoTriState.msoTrue
                        Catch ex As Exception
                            System.GC.Collect()
                            System.GC.WaitForPendingFinalizers()
                        End Try

                        If (m_oRespTableInfo(iCurrentDevice - m_iStart).LastResponse Is Nothing OrElse _
                                   Response <> m_oRespTableInfo(iCurrentDevice - m_iStart).LastResponse) Then
                            m_oRespTableInfo(iCurrentDevice - m_iStart).LastResponse = Response
                            ChangePattern(iCurrentDevice, m_oCurrentTable.Table.Cell(1, lColIndex).Shape)
                        End If
                    End If
                Else
                    ' A rotating table reads its page start from the number shown in cell 1,1,
                    ' through TextFrame in every version. A device on the visible 40-number page
                    ' goes to offset d - start + 1: with start 41, device 65 is cell 25, i.e. row
                    ' 2, column 5.
                    iStartCell = Val(m_oCurrentTable.Table.Cell(1, 1).Shape.TextFrame.TextRange.Text)
                    If iCurrentDevice >= iStartCell And iCurrentDevice <= iStartCell + 39 Then
                        iCurrentCell = iCurrentDevice - iStartCell + 1

                        If iCurrentCell > 20 Then
                            lRowIndex = 2
                            lColIndex = iCurrentCell - 20
                        Else
                            lRowIndex = 1
                            lColIndex = iCurrentCell
                        End If


                        m_oCurrentTable.Table.Cell(lRowIndex, lColIndex).Shape.Fill.Visible = Microsoft.Office.Core.MsoTriState.msoTrue

                        If (m_oRespTableInfo(iCurrentDevice - m_iStart).LastResponse Is Nothing OrElse _
                           Response <> m_oRespTableInfo(iCurrentDevice - m_iStart).LastResponse) Then
                            m_oRespTableInfo(iCurrentDevice - m_iStart).LastResponse = Response
                            ChangePattern(iCurrentDevice, m_oCurrentTable.Table.Cell(lRowIndex, lColIndex).Shape)
                        End If
                    Else
                        ' A device on another page only has its pattern flag toggled; the rotate
                        ' tick draws it when that page comes round.
                        If (m_oRespTableInfo(iCurrentDevice - m_iStart).LastResponse Is Nothing OrElse _
                           Response <> m_oRespTableInfo(iCurrentDevice - m_iStart).LastResponse) Then
                            m_oRespTableInfo(iCurrentDevice - m_iStart).LastResponse = Response
                            ChangePatternRotate(iCurrentDevice)
                        End If
                    End If
                End If
                ' HasResponse is set after the pattern step, which is why a device's first answer
                ' always shows a solid fill.
                m_oRespTableInfo(iCurrentDevice - m_iStart).HasResponse = True
            End If

            If Not m_oCurrentTable Is Nothing Then
                ' Outside rotation the refresh timer is started only if idle, so a burst of
                ' answers within 2 seconds leads to a single refresh.
                If Not m_bRotating Then
                    If m_oRefreshTimer.Enabled = False Then
                        m_oRefreshTimer.Enabled = True
                    End If

                End If
            End If

        End If

    End Sub

    ''' <summary>
    ''' The rotate timer's interval is set by StartRotating; the refresh timer is a 2-second
    ''' one-shot set up in New.
    ''' </summary>
    Public WithEvents m_oRotateTimer As New System.Windows.Forms.Timer
    Public WithEvents m_oRefreshTimer As New System.Windows.Forms.Timer
    ''' <summary>
    ''' Disables itself first, so each start gives one tick. Moving the table down 0.01 points and
    ''' back leaves its position unchanged while still modifying the shape after its cell fills
    ''' changed.
    ''' </summary>
    Private Sub m_oRefreshTimer_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles m_oRefreshTimer.Tick
        m_oRefreshTimer.Enabled = False
        If Not m_oCurrentTable Is Nothing Then
            m_oCurrentTable.IncrementTop(0.01)
            m_oCurrentTable.IncrementTop(-0.01)
        End If
    End Sub

    ''' <summary>
    ''' Sets the refresh timer to 2000 ms and leaves it off until MarkResponse starts it.
    ''' </summary>
    Public Sub New()
        m_oRefreshTimer.Interval = 2000
        m_oRefreshTimer.Enabled = False
    End Sub

    ''' <summary>
    ''' Converts the current table's IsFixed tag string to Boolean; needs m_oCurrentTable to be set.
    ''' </summary>
    Public ReadOnly Property IsFixed() As Boolean
        Get
            Return m_oCurrentTable.Tags.Item("IsFixed")
        End Get
    End Property

    ''' <summary>
    ''' Fill colour for answered cells, shared by ChangePattern and the version-12 rotate tick; set
    ''' in AddRespTable and ClearRespTable.
    ''' </summary>
    Private iColor As Integer
    ''' <summary>
    ''' Starts paging a rotating table: the interval is RotationInterval seconds in milliseconds,
    ''' the rotating flag is set, and CurrentStart is moved before the timer starts.
    ''' </summary>
    Public Sub StartRotating()
        Dim iCurrentStart As Integer
        m_oRotateTimer.Interval = m_oSettings.PresentationSettings.RotationInterval * 1000
        m_bRotating = True
        If Not m_oCurrentTable Is Nothing Then


            iCurrentStart = Val(m_oCurrentTable.Tags.Item("CurrentStart"))
            ' If keypads remain after the 40-keypad page now in the tag, this moves past that page;
            ' otherwise it goes back to m_iStart. The first tick draws from the new value.
            If iCurrentStart + 39 < m_iEnd Then
                m_oCurrentTable.Tags.Add("CurrentStart", iCurrentStart + 40)
            Else
                m_oCurrentTable.Tags.Add("CurrentStart", m_iStart)
            End If

        End If

        m_oRotateTimer.Start()
    End Sub

    ''' <summary>
    ''' The flag is cleared before stopping, so a tick already running does not re-enable the timer
    ''' when it finishes.
    ''' </summary>
    Public Sub StopRotating()
        m_bRotating = False
        m_oRotateTimer.Stop()
    End Sub

    ''' <summary>
    ''' Draws one 40-number page of the rotating table from CurrentStart, restores each number's
    ''' fill from the state array, then stores the next page's start. The page ends at CurrentStart
    ''' + 39 or at m_iEnd, whichever is lower.
    ''' </summary>
    Private Sub m_oRotateTimer_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles m_oRotateTimer.Tick
        ' The timer stays off while drawing and is re-enabled at the end only if m_bRotating is
        ' still set, so ticks cannot overlap and StopRotating takes effect.
        m_oRotateTimer.Enabled = False

        Dim oTable As PPT.Table
        Dim iCurrentStart As Integer
        Dim iEnd As Integer
        Dim iCurrentAnswer As Integer
        Dim iRowIndex As Integer
        Dim iColIndex As Integer
        Dim iChartColor As Integer

        If Val(PPApp.Version) < 12 Then
            If Not m_oCurrentTable Is Nothing Then
                Try
                    iCurrentStart = Val(m_oCurrentTable.Tags.Item("CurrentStart"))
                    oTable = m_oCurrentTable.Table
                    ' With m_iEnd 95 the pages run 1 to 40, 41 to 80, 81 to 95 and then back to 1,
                    ' because a page ending at m_iEnd resets CurrentStart to m_iStart.
                    If iCurrentStart + 39 <= m_iEnd Then
                        iEnd = iCurrentStart + 39
                    Else
                        iEnd = m_iEnd
                    End If

                    iCurrentAnswer = iCurrentStart
                    For iRowIndex = 1 To oTable.Rows.Count
                        For iColIndex = 1 To oTable.Columns.Count
                            If iCurrentAnswer <= iEnd Then
                                oTable.Cell(iRowIndex, iColIndex).Shape.TextFrame.TextRange.Text = iCurrentAnswer
                                'Format the table
                                'Figure out the color 
                                oTable.Cell(iRowIndex, iColIndex).Shape.TextFrame.TextRange.Font.Name = "Times New Roman"
                                oTable.Cell(iRowIndex, iColIndex).Shape.TextFrame.TextRange.Font.Size = 12
                                oTable.Cell(iRowIndex, iColIndex).Shape.TextFrame.TextRange.Font.Bold = Microsoft.Office.Core.MsoTriState.msoTrue
                                ' State is read at number minus 1, the same index as number minus
                                ' m_iStart, since m_iStart is only ever set to 1 in this class.
                                If m_oRespTableInfo(iCurrentAnswer - 1).HasResponse Then
                                    If Not m_oRespTableInfo(iCurrentAnswer - 1).HasPattern Then
                                        ' Before version 12 the cell's own foreground colour is
                                        ' read and re-applied after switching to solid or
                                        ' confetti, rather than using iColor.
                                        iChartColor = oTable.Cell(iRowIndex, iColIndex).Shape.Fill.ForeColor.RGB
                                        oTable.Cell(iRowIndex, iColIndex).Shape.Fill.Solid()
                                        oTable.Cell(iRowIndex, iColIndex).Shape.Fill.ForeColor.RGB = iChartColor
                                    Else
                                        iChartColor = oTable.Cell(iRowIndex, iColIndex).Shape.Fill.ForeColor.RGB
                                        oTable.Cell(iRowIndex, iColIndex).Shape.Fill.Patterned(MSOffice.MsoPatternType.msoPatternLargeConfetti)
                                        If Val(PPApp.Version) > 11 Then
                                            oTable.Cell(iRowIndex, iColIndex).Shape.Fill.BackColor.ObjectThemeColor = Microsoft.Office.Core.MsoThemeColorIndex.msoThemeColorAccent3
                                        Else
                                            oTable.Cell(iRowIndex, iColIndex).Shape.Fill.BackColor.SchemeColor = PPT.PpColorSchemeIndex.ppAccent3
                                        End If

                                        oTable.Cell(iRowIndex, iColIndex).Shape.Fill.ForeColor.RGB = iChartColor
                                    End If
                                Else
                                    ' Unanswered numbers get a hidden fill; cells past the page
                                    ' end are also blanked.
                                    oTable.Cell(iRowIndex, iColIndex).Shape.Fill.Visible = Microsoft.Office.Core.MsoTriState.msoFalse
                                End If
                                iCurrentAnswer = iCurrentAnswer + 1
                            Else
                                oTable.Cell(iRowIndex, iColIndex).Shape.TextFrame.TextRange.Text = ""
                                oTable.Cell(iRowIndex, iColIndex).Shape.Fill.Visible = Microsoft.Office.Core.MsoTriState.msoFalse
                            End If
                        Next
                    Next

                    If (iEnd = m_iEnd) Then
                        m_oCurrentTable.Tags.Add("CurrentStart", m_iStart)
                    Else
                        m_oCurrentTable.Tags.Add("CurrentStart", iEnd + 1)
                    End If

                Catch ex As Exception
                    ' Any COM error ends this tick's drawing and is only written to the console;
                    ' the timer is still re-armed below.
                    Console.WriteLine(ex.ToString)
                End Try
            End If

            If m_bRotating Then
                m_oRotateTimer.Enabled = True
            End If
        Else
            If Not m_oCurrentTable Is Nothing Then
                Try
                    iCurrentStart = Val(m_oCurrentTable.Tags.Item("CurrentStart"))
                    oTable = m_oCurrentTable.Table
                    If iCurrentStart + 39 <= m_iEnd Then
                        iEnd = iCurrentStart + 39
                    Else
                        iEnd = m_iEnd
                    End If

                    iCurrentAnswer = iCurrentStart
                    For iRowIndex = 1 To oTable.Rows.Count
                        For iColIndex = 1 To oTable.Columns.Count
                            If iCurrentAnswer <= iEnd Then
                                oTable.Cell(iRowIndex, iColIndex).Shape.TextFrame2.TextRange.Text = iCurrentAnswer
                                'Format the table
                                'Figure out the color 
                                oTable.Cell(iRowIndex, iColIndex).Shape.TextFrame2.TextRange.Font.Name = "Times New Roman"
                                oTable.Cell(iRowIndex, iColIndex).Shape.TextFrame2.TextRange.Font.Size = 12
                                oTable.Cell(iRowIndex, iColIndex).Shape.TextFrame2.TextRange.Font.Bold = Microsoft.Office.Core.MsoTriState.msoTrue
                                ' From version 12 answered cells are shown with iColor as
                                ' foreground, in confetti or solid according to HasPattern.
                                If m_oRespTableInfo(iCurrentAnswer - 1).HasResponse Then
                                    oTable.Cell(iRowIndex, iColIndex).Shape.Fill.Visible = Microsoft.Office.Core.MsoTriState.msoTrue
                                    If m_oRespTableInfo(iCurrentAnswer - 1).HasPattern Then
                                        oTable.Cell(iRowIndex, iColIndex).Shape.Fill.Patterned(MSOffice.MsoPatternType.msoPatternLargeConfetti)
                                        If Val(PPApp.Version) > 11 Then
                                            oTable.Cell(iRowIndex, iColIndex).Shape.Fill.BackColor.ObjectThemeColor = Microsoft.Office.Core.MsoThemeColorIndex.msoThemeColorAccent3
                                        Else
                                            oTable.Cell(iRowIndex, iColIndex).Shape.Fill.BackColor.SchemeColor = PPT.PpColorSchemeIndex.ppAccent3
                                        End If
                                    Else
                                        oTable.Cell(iRowIndex, iColIndex).Shape.Fill.Solid()
                                    End If
                                    oTable.Cell(iRowIndex, iColIndex).Shape.Fill.ForeColor.RGB = iColor
                                Else
                                    oTable.Cell(iRowIndex, iColIndex).Shape.Fill.Visible = Microsoft.Office.Core.MsoTriState.msoFalse
                                End If
                                iCurrentAnswer = iCurrentAnswer + 1
                            Else
                                oTable.Cell(iRowIndex, iColIndex).Shape.TextFrame2.TextRange.Text = ""
                                oTable.Cell(iRowIndex, iColIndex).Shape.Fill.Visible = Microsoft.Office.Core.MsoTriState.msoFalse
                            End If
                        Next
                    Next

                    If (iEnd = m_iEnd) Then
                        m_oCurrentTable.Tags.Add("CurrentStart", m_iStart)
                    Else
                        m_oCurrentTable.Tags.Add("CurrentStart", iEnd + 1)
                    End If

                    ' Same zero-net nudge of the table's Top as in the refresh tick, made after
                    ' the page is redrawn.
                    m_oCurrentTable.IncrementTop(0.01)
                    m_oCurrentTable.IncrementTop(-0.01)
                Catch ex As Exception

                    Console.WriteLine(ex.ToString)
                End Try
            End If

            If m_bRotating Then
                m_oRotateTimer.Enabled = True
            End If
        End If

    End Sub

End Class
End Namespace
